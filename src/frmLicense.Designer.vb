<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmLicense
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.sfdReport = New System.Windows.Forms.SaveFileDialog()
        Me.txtReport = New System.Windows.Forms.TextBox()
        Me.rbnFree = New System.Windows.Forms.RadioButton()
        Me.rbnFull = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rbnTrial = New System.Windows.Forms.RadioButton()
        Me.chkAgree = New System.Windows.Forms.CheckBox()
        Me.timClose = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'txtReport
        '
        Me.txtReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReport.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtReport.HideSelection = False
        Me.txtReport.Location = New System.Drawing.Point(0, 30)
        Me.txtReport.Multiline = True
        Me.txtReport.Name = "txtReport"
        Me.txtReport.ReadOnly = True
        Me.txtReport.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReport.Size = New System.Drawing.Size(497, 244)
        Me.txtReport.TabIndex = 4
        Me.txtReport.Text = "TextBox1"
        '
        'rbnFree
        '
        Me.rbnFree.AutoSize = True
        Me.rbnFree.Checked = True
        Me.rbnFree.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.rbnFree.Location = New System.Drawing.Point(172, 7)
        Me.rbnFree.Name = "rbnFree"
        Me.rbnFree.Size = New System.Drawing.Size(69, 17)
        Me.rbnFree.TabIndex = 5
        Me.rbnFree.TabStop = True
        Me.rbnFree.Text = "Freeware"
        Me.rbnFree.UseVisualStyleBackColor = True
        '
        'rbnFull
        '
        Me.rbnFull.AutoSize = True
        Me.rbnFull.Location = New System.Drawing.Point(359, 7)
        Me.rbnFull.Name = "rbnFull"
        Me.rbnFull.Size = New System.Drawing.Size(91, 17)
        Me.rbnFull.TabIndex = 6
        Me.rbnFull.Text = "Donationware"
        Me.rbnFull.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(40, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Vyberte si licenci:"
        '
        'rbnTrial
        '
        Me.rbnTrial.AutoSize = True
        Me.rbnTrial.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.rbnTrial.Location = New System.Drawing.Point(267, 7)
        Me.rbnTrial.Name = "rbnTrial"
        Me.rbnTrial.Size = New System.Drawing.Size(68, 17)
        Me.rbnTrial.TabIndex = 8
        Me.rbnTrial.Text = "Trialware"
        Me.rbnTrial.UseVisualStyleBackColor = True
        '
        'chkAgree
        '
        Me.chkAgree.AutoSize = True
        Me.chkAgree.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.chkAgree.Location = New System.Drawing.Point(43, 278)
        Me.chkAgree.Name = "chkAgree"
        Me.chkAgree.Size = New System.Drawing.Size(294, 17)
        Me.chkAgree.TabIndex = 9
        Me.chkAgree.Text = "Souhlasím s uvedenými podmínkami (licenční smlouvou)"
        Me.chkAgree.UseVisualStyleBackColor = True
        '
        'timClose
        '
        Me.timClose.Interval = 200
        '
        'frmLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 299)
        Me.Controls.Add(Me.chkAgree)
        Me.Controls.Add(Me.rbnTrial)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rbnFull)
        Me.Controls.Add(Me.rbnFree)
        Me.Controls.Add(Me.txtReport)
        Me.MinimizeBox = False
        Me.Name = "frmLicense"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "License"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents sfdReport As System.Windows.Forms.SaveFileDialog
    Friend WithEvents txtReport As System.Windows.Forms.TextBox
    Friend WithEvents rbnFree As System.Windows.Forms.RadioButton
    Friend WithEvents rbnFull As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbnTrial As System.Windows.Forms.RadioButton
    Friend WithEvents chkAgree As System.Windows.Forms.CheckBox
    Friend WithEvents timClose As System.Windows.Forms.Timer
End Class
