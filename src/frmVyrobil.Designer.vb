<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVyrobil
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVyrobil))
        Me.llbMail = New System.Windows.Forms.LinkLabel
        Me.llbVb = New System.Windows.Forms.LinkLabel
        Me.lblLic = New System.Windows.Forms.Label
        Me.lblFree = New System.Windows.Forms.Label
        Me.lblCop = New System.Windows.Forms.Label
        Me.lblApp = New System.Windows.Forms.Label
        Me.picLog = New System.Windows.Forms.PictureBox
        Me.lblUpgrade = New System.Windows.Forms.Label
        CType(Me.picLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'llbMail
        '
        Me.llbMail.ActiveLinkColor = System.Drawing.Color.MediumVioletRed
        Me.llbMail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.llbMail.LinkColor = System.Drawing.Color.MediumSlateBlue
        Me.llbMail.Location = New System.Drawing.Point(98, 112)
        Me.llbMail.Name = "llbMail"
        Me.llbMail.Size = New System.Drawing.Size(162, 24)
        Me.llbMail.TabIndex = 22
        Me.llbMail.TabStop = True
        Me.llbMail.Text = "mailto:author@vendor.example"
        Me.llbMail.VisitedLinkColor = System.Drawing.Color.MediumPurple
        '
        'llbVb
        '
        Me.llbVb.ActiveLinkColor = System.Drawing.Color.MediumVioletRed
        Me.llbVb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.llbVb.LinkColor = System.Drawing.Color.MediumSlateBlue
        Me.llbVb.Location = New System.Drawing.Point(274, 112)
        Me.llbVb.Name = "llbVb"
        Me.llbVb.Size = New System.Drawing.Size(120, 24)
        Me.llbVb.TabIndex = 21
        Me.llbVb.TabStop = True
        Me.llbVb.Text = "http://vb.vendor.example"
        Me.llbVb.VisitedLinkColor = System.Drawing.Color.MediumPurple
        '
        'lblLic
        '
        Me.lblLic.AutoSize = True
        Me.lblLic.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblLic.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblLic.ForeColor = System.Drawing.Color.MediumSlateBlue
        Me.lblLic.Location = New System.Drawing.Point(239, 47)
        Me.lblLic.Name = "lblLic"
        Me.lblLic.Size = New System.Drawing.Size(144, 13)
        Me.lblLic.TabIndex = 20
        Me.lblLic.Text = "čtěte licenční ujednání."
        '
        'lblFree
        '
        Me.lblFree.AutoSize = True
        Me.lblFree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblFree.ForeColor = System.Drawing.Color.MediumSlateBlue
        Me.lblFree.Location = New System.Drawing.Point(98, 47)
        Me.lblFree.Name = "lblFree"
        Me.lblFree.Size = New System.Drawing.Size(142, 13)
        Me.lblFree.TabIndex = 18
        Me.lblFree.Text = "Toto je zkušební verze,"
        '
        'lblCop
        '
        Me.lblCop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblCop.ForeColor = System.Drawing.Color.MediumSlateBlue
        Me.lblCop.Location = New System.Drawing.Point(98, 23)
        Me.lblCop.Name = "lblCop"
        Me.lblCop.Size = New System.Drawing.Size(288, 24)
        Me.lblCop.TabIndex = 17
        Me.lblCop.Text = "Copyright © 2003-2006 by Jan Novák. "
        '
        'lblApp
        '
        Me.lblApp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblApp.ForeColor = System.Drawing.Color.MediumSlateBlue
        Me.lblApp.Location = New System.Drawing.Point(98, 7)
        Me.lblApp.Name = "lblApp"
        Me.lblApp.Size = New System.Drawing.Size(296, 24)
        Me.lblApp.TabIndex = 16
        Me.lblApp.Text = "ObvoZo   Záruky   Version 3.0.1"
        '
        'picLog
        '
        Me.picLog.Image = CType(resources.GetObject("picLog.Image"), System.Drawing.Image)
        Me.picLog.Location = New System.Drawing.Point(10, 15)
        Me.picLog.Name = "picLog"
        Me.picLog.Size = New System.Drawing.Size(80, 80)
        Me.picLog.TabIndex = 19
        Me.picLog.TabStop = False
        '
        'lblUpgrade
        '
        Me.lblUpgrade.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblUpgrade.ForeColor = System.Drawing.Color.MediumSlateBlue
        Me.lblUpgrade.Location = New System.Drawing.Point(98, 71)
        Me.lblUpgrade.Name = "lblUpgrade"
        Me.lblUpgrade.Size = New System.Drawing.Size(296, 26)
        Me.lblUpgrade.TabIndex = 23
        Me.lblUpgrade.Text = "Pokud by jste měli zájem o plnou verzi a jste ochotni přispět malou částkou na vý" & _
            "voj, mailujte:"
        '
        'frmVyrobil
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(404, 136)
        Me.Controls.Add(Me.lblUpgrade)
        Me.Controls.Add(Me.llbMail)
        Me.Controls.Add(Me.llbVb)
        Me.Controls.Add(Me.lblLic)
        Me.Controls.Add(Me.lblFree)
        Me.Controls.Add(Me.lblCop)
        Me.Controls.Add(Me.lblApp)
        Me.Controls.Add(Me.picLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmVyrobil"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        CType(Me.picLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents llbMail As System.Windows.Forms.LinkLabel
    Friend WithEvents llbVb As System.Windows.Forms.LinkLabel
    Friend WithEvents lblLic As System.Windows.Forms.Label
    Friend WithEvents lblFree As System.Windows.Forms.Label
    Friend WithEvents lblCop As System.Windows.Forms.Label
    Friend WithEvents lblApp As System.Windows.Forms.Label
    Friend WithEvents picLog As System.Windows.Forms.PictureBox
    Friend WithEvents lblUpgrade As System.Windows.Forms.Label
End Class
