<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabase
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatabase))
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnRename = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnMena = New System.Windows.Forms.Button
        Me.lbxDatabaze = New System.Windows.Forms.ListBox
        Me.dgvDatabaze = New System.Windows.Forms.DataGridView
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnUprava = New System.Windows.Forms.Button
        CType(Me.dgvDatabaze, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnAdd.Location = New System.Drawing.Point(191, 12)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "Přidat"
        Me.ToolTip.SetToolTip(Me.btnAdd, "Přidat novou databázi.")
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRemove.Location = New System.Drawing.Point(294, 54)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 2
        Me.btnRemove.Text = "Smazat"
        Me.ToolTip.SetToolTip(Me.btnRemove, "Smazat vybranou databázi.")
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnRename
        '
        Me.btnRename.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRename.Location = New System.Drawing.Point(191, 54)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(75, 23)
        Me.btnRename.TabIndex = 3
        Me.btnRename.Text = "Přejmenovat"
        Me.ToolTip.SetToolTip(Me.btnRename, "Přejmenovat vybranou databázi.")
        Me.btnRename.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnClear.Location = New System.Drawing.Point(294, 12)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 6
        Me.btnClear.Text = "Vyprázdnit"
        Me.ToolTip.SetToolTip(Me.btnClear, "Vymazat položky ve vybrané databázi.")
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnClose.Location = New System.Drawing.Point(422, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 23)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "Zavřít"
        Me.ToolTip.SetToolTip(Me.btnClose, "Zavřít nastavení databází.")
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnMena
        '
        Me.btnMena.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnMena.Location = New System.Drawing.Point(422, 54)
        Me.btnMena.Name = "btnMena"
        Me.btnMena.Size = New System.Drawing.Size(88, 23)
        Me.btnMena.TabIndex = 11
        Me.btnMena.Text = "Měna: Kč"
        Me.ToolTip.SetToolTip(Me.btnMena, "Změnit měnu a přepočítat ceny v databázích.")
        Me.btnMena.UseVisualStyleBackColor = True
        '
        'lbxDatabaze
        '
        Me.lbxDatabaze.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbxDatabaze.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lbxDatabaze.ItemHeight = 16
        Me.lbxDatabaze.Location = New System.Drawing.Point(12, 12)
        Me.lbxDatabaze.Name = "lbxDatabaze"
        Me.lbxDatabaze.Size = New System.Drawing.Size(164, 66)
        Me.lbxDatabaze.TabIndex = 0
        '
        'dgvDatabaze
        '
        Me.dgvDatabaze.AllowUserToAddRows = False
        Me.dgvDatabaze.AllowUserToDeleteRows = False
        Me.dgvDatabaze.AllowUserToResizeColumns = False
        Me.dgvDatabaze.AllowUserToResizeRows = False
        Me.dgvDatabaze.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvDatabaze.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvDatabaze.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvDatabaze.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDatabaze.Location = New System.Drawing.Point(12, 99)
        Me.dgvDatabaze.MultiSelect = False
        Me.dgvDatabaze.Name = "dgvDatabaze"
        Me.dgvDatabaze.RowHeadersVisible = False
        Me.dgvDatabaze.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.dgvDatabaze.Size = New System.Drawing.Size(498, 57)
        Me.dgvDatabaze.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Pojmenování sloupců"
        '
        'btnUprava
        '
        Me.btnUprava.Location = New System.Drawing.Point(324, 137)
        Me.btnUprava.Name = "btnUprava"
        Me.btnUprava.Size = New System.Drawing.Size(204, 30)
        Me.btnUprava.TabIndex = 9
        Me.btnUprava.Text = "Čekejte, aplikují se změny..."
        Me.btnUprava.UseVisualStyleBackColor = True
        Me.btnUprava.Visible = False
        '
        'frmDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(523, 166)
        Me.Controls.Add(Me.btnMena)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUprava)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvDatabaze)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnRename)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lbxDatabaze)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDatabase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Databáze"
        CType(Me.dgvDatabaze, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lbxDatabaze As System.Windows.Forms.ListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnRename As System.Windows.Forms.Button
    Friend WithEvents dgvDatabaze As System.Windows.Forms.DataGridView
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnUprava As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnMena As System.Windows.Forms.Button

End Class
