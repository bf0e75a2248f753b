<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSynch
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSynch))
        Me.ckbLocal = New System.Windows.Forms.CheckBox
        Me.ckbNetwork = New System.Windows.Forms.CheckBox
        Me.txtLocal = New System.Windows.Forms.TextBox
        Me.txtNetwork = New System.Windows.Forms.TextBox
        Me.txtFTP = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbxType = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.mtbPass = New System.Windows.Forms.MaskedTextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ckbVec = New System.Windows.Forms.CheckBox
        Me.ckbSerNum = New System.Windows.Forms.CheckBox
        Me.nudPort = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.chkAttach = New System.Windows.Forms.CheckBox
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ckbLocal
        '
        Me.ckbLocal.AutoSize = True
        Me.ckbLocal.Location = New System.Drawing.Point(12, 12)
        Me.ckbLocal.Name = "ckbLocal"
        Me.ckbLocal.Size = New System.Drawing.Size(200, 17)
        Me.ckbLocal.TabIndex = 2
        Me.ckbLocal.Text = "Zálohovat databázi do místní složky:"
        Me.ckbLocal.UseVisualStyleBackColor = True
        '
        'ckbNetwork
        '
        Me.ckbNetwork.AutoSize = True
        Me.ckbNetwork.Checked = True
        Me.ckbNetwork.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckbNetwork.Location = New System.Drawing.Point(12, 94)
        Me.ckbNetwork.Name = "ckbNetwork"
        Me.ckbNetwork.Size = New System.Drawing.Size(259, 17)
        Me.ckbNetwork.TabIndex = 4
        Me.ckbNetwork.Text = "Synchronizovat s databázi umístěnou na serveru:"
        Me.ckbNetwork.UseVisualStyleBackColor = True
        '
        'txtLocal
        '
        Me.txtLocal.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtLocal.Location = New System.Drawing.Point(35, 35)
        Me.txtLocal.Name = "txtLocal"
        Me.txtLocal.ReadOnly = True
        Me.txtLocal.Size = New System.Drawing.Size(238, 20)
        Me.txtLocal.TabIndex = 3
        '
        'txtNetwork
        '
        Me.txtNetwork.Location = New System.Drawing.Point(35, 117)
        Me.txtNetwork.Name = "txtNetwork"
        Me.txtNetwork.Size = New System.Drawing.Size(238, 20)
        Me.txtNetwork.TabIndex = 5
        '
        'txtFTP
        '
        Me.txtFTP.Location = New System.Drawing.Point(35, 156)
        Me.txtFTP.Name = "txtFTP"
        Me.txtFTP.Size = New System.Drawing.Size(117, 20)
        Me.txtFTP.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "FTP server"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(155, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Uživatelské jméno"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(158, 156)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(115, 20)
        Me.txtUser.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(158, 180)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Heslo"
        '
        'cbxType
        '
        Me.cbxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxType.FormattingEnabled = True
        Me.cbxType.Items.AddRange(New Object() {"pasivní", "aktivní"})
        Me.cbxType.Location = New System.Drawing.Point(35, 195)
        Me.cbxType.Name = "cbxType"
        Me.cbxType.Size = New System.Drawing.Size(70, 21)
        Me.cbxType.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.cbxType, "Aktivní spojení je rychlejší, ale vyžaduje povolení firewallu.")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(32, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Typ spojení"
        '
        'mtbPass
        '
        Me.mtbPass.Location = New System.Drawing.Point(159, 196)
        Me.mtbPass.Name = "mtbPass"
        Me.mtbPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.mtbPass.Size = New System.Drawing.Size(113, 20)
        Me.mtbPass.TabIndex = 14
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'ckbVec
        '
        Me.ckbVec.AutoSize = True
        Me.ckbVec.Location = New System.Drawing.Point(173, 250)
        Me.ckbVec.Name = "ckbVec"
        Me.ckbVec.Size = New System.Drawing.Size(80, 17)
        Me.ckbVec.TabIndex = 32
        Me.ckbVec.Text = "Názvu věci"
        Me.ToolTip1.SetToolTip(Me.ckbVec, "První nalezené věci.")
        Me.ckbVec.UseVisualStyleBackColor = True
        '
        'ckbSerNum
        '
        Me.ckbSerNum.AutoSize = True
        Me.ckbSerNum.Location = New System.Drawing.Point(173, 229)
        Me.ckbSerNum.Name = "ckbSerNum"
        Me.ckbSerNum.Size = New System.Drawing.Size(100, 17)
        Me.ckbSerNum.TabIndex = 31
        Me.ckbSerNum.Text = "Sériového čísla"
        Me.ToolTip1.SetToolTip(Me.ckbSerNum, "Jedinečné hodnoty.")
        Me.ckbSerNum.UseVisualStyleBackColor = True
        '
        'nudPort
        '
        Me.nudPort.Location = New System.Drawing.Point(113, 195)
        Me.nudPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudPort.Name = "nudPort"
        Me.nudPort.Size = New System.Drawing.Size(39, 20)
        Me.nudPort.TabIndex = 13
        Me.nudPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudPort.Value = New Decimal(New Integer() {21, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(110, 179)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(26, 13)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Port"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(155, 251)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(16, 13)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "2."
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(155, 230)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(16, 13)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "1."
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Gray
        Me.Label8.Location = New System.Drawing.Point(39, 223)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(228, 1)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "Label8"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(39, 230)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Synchronizovat podle"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Gray
        Me.Label6.Location = New System.Drawing.Point(39, 270)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(228, 1)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Label6"
        '
        'btnApply
        '
        Me.btnApply.BackColor = System.Drawing.SystemColors.Control
        Me.btnApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnApply.Location = New System.Drawing.Point(63, 287)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnApply.Size = New System.Drawing.Size(89, 24)
        Me.btnApply.TabIndex = 28
        Me.btnApply.Text = "Nastavit"
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.SystemColors.Control
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClose.Location = New System.Drawing.Point(159, 287)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnClose.Size = New System.Drawing.Size(89, 24)
        Me.btnClose.TabIndex = 29
        Me.btnClose.Text = "Zavřít"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'chkAttach
        '
        Me.chkAttach.AutoSize = True
        Me.chkAttach.Location = New System.Drawing.Point(35, 61)
        Me.chkAttach.Name = "chkAttach"
        Me.chkAttach.Size = New System.Drawing.Size(90, 17)
        Me.chkAttach.TabIndex = 37
        Me.chkAttach.Text = "včetně příloh"
        Me.chkAttach.UseVisualStyleBackColor = True
        '
        'frmSynch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(306, 327)
        Me.Controls.Add(Me.chkAttach)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ckbVec)
        Me.Controls.Add(Me.ckbSerNum)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.nudPort)
        Me.Controls.Add(Me.mtbPass)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cbxType)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFTP)
        Me.Controls.Add(Me.txtNetwork)
        Me.Controls.Add(Me.txtLocal)
        Me.Controls.Add(Me.ckbNetwork)
        Me.Controls.Add(Me.ckbLocal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSynch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Synchronizace XML databáze"
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ckbLocal As System.Windows.Forms.CheckBox
    Friend WithEvents ckbNetwork As System.Windows.Forms.CheckBox
    Friend WithEvents txtLocal As System.Windows.Forms.TextBox
    Friend WithEvents txtNetwork As System.Windows.Forms.TextBox
    Friend WithEvents txtFTP As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbxType As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mtbPass As System.Windows.Forms.MaskedTextBox
    Friend WithEvents nudPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ckbVec As System.Windows.Forms.CheckBox
    Friend WithEvents ckbSerNum As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents btnApply As System.Windows.Forms.Button
    Public WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkAttach As System.Windows.Forms.CheckBox
End Class
