<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDialog))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.lblVlozte = New System.Windows.Forms.Label()
        Me.txtHeslo = New System.Windows.Forms.TextBox()
        Me.chkHeslo = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(236, 37)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(236, 67)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 4
        Me.Cancel_Button.Text = "Storno"
        '
        'lblVlozte
        '
        Me.lblVlozte.AutoSize = True
        Me.lblVlozte.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblVlozte.Location = New System.Drawing.Point(12, 9)
        Me.lblVlozte.Name = "lblVlozte"
        Me.lblVlozte.Size = New System.Drawing.Size(76, 15)
        Me.lblVlozte.TabIndex = 1
        Me.lblVlozte.Text = "Vložte heslo:"
        '
        'txtHeslo
        '
        Me.txtHeslo.Location = New System.Drawing.Point(12, 38)
        Me.txtHeslo.Name = "txtHeslo"
        Me.txtHeslo.Size = New System.Drawing.Size(211, 20)
        Me.txtHeslo.TabIndex = 0
        '
        'chkHeslo
        '
        Me.chkHeslo.AutoSize = True
        Me.chkHeslo.Location = New System.Drawing.Point(12, 73)
        Me.chkHeslo.Name = "chkHeslo"
        Me.chkHeslo.Size = New System.Drawing.Size(115, 17)
        Me.chkHeslo.TabIndex = 2
        Me.chkHeslo.Text = "Pamatovat si heslo"
        Me.chkHeslo.UseVisualStyleBackColor = True
        '
        'frmDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(315, 100)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.chkHeslo)
        Me.Controls.Add(Me.txtHeslo)
        Me.Controls.Add(Me.lblVlozte)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Heslo databáze záruk"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblVlozte As System.Windows.Forms.Label
    Friend WithEvents txtHeslo As System.Windows.Forms.TextBox
    Friend WithEvents chkHeslo As System.Windows.Forms.CheckBox

End Class
