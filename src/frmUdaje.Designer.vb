<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUdaje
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUdaje))
        Me.txtSerNum = New System.Windows.Forms.TextBox()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.CeZaruky2 = New ZarukySpace.ceZaruky()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.txtPocDatum = New System.Windows.Forms.TextBox()
        Me.txtMesice = New System.Windows.Forms.TextBox()
        Me.txtRoky = New System.Windows.Forms.TextBox()
        Me.btnLast = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtDatum = New System.Windows.Forms.TextBox()
        Me.lblKonDatum = New System.Windows.Forms.Label()
        Me.txtCena = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbxVec = New System.Windows.Forms.ComboBox()
        Me.lblDatum = New System.Windows.Forms.Label()
        Me.lblZaruka = New System.Windows.Forms.Label()
        Me.lblDelka = New System.Windows.Forms.Label()
        Me.lblNakup = New System.Windows.Forms.Label()
        Me.lblVec = New System.Windows.Forms.Label()
        Me.lblSerNum = New System.Windows.Forms.Label()
        Me.ShapeControl = New System.Windows.Forms.Label()
        Me.ShapeForm = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.txtOptio2 = New System.Windows.Forms.TextBox()
        Me.lblOptio2 = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ckbClear = New System.Windows.Forms.CheckBox()
        Me.ckbLength = New System.Windows.Forms.CheckBox()
        Me.lblUpraveno = New System.Windows.Forms.Label()
        Me.btnAttachement = New System.Windows.Forms.Button()
        Me.cmdPridat = New System.Windows.Forms.Button()
        Me.cmdZpet = New System.Windows.Forms.Button()
        Me.cmdSmazat = New System.Windows.Forms.Button()
        Me.cmdUlozit = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblMena = New System.Windows.Forms.Label()
        Me.cbxDodavatel = New System.Windows.Forms.ComboBox()
        Me.txtFaktura = New System.Windows.Forms.TextBox()
        Me.lblDodavatel = New System.Windows.Forms.Label()
        Me.lblFaktura = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.txtOptio3 = New System.Windows.Forms.TextBox()
        Me.txtOptio1 = New System.Windows.Forms.TextBox()
        Me.lblCena = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.txtCenaOpt = New System.Windows.Forms.TextBox()
        Me.lblMenaOpt = New System.Windows.Forms.Label()
        Me.lblOptio3 = New System.Windows.Forms.Label()
        Me.lblOptio1 = New System.Windows.Forms.Label()
        Me.cmsDelete = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.smiMark = New System.Windows.Forms.ToolStripMenuItem()
        Me.tss1 = New System.Windows.Forms.ToolStripSeparator()
        Me.smiDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.tss2 = New System.Windows.Forms.ToolStripSeparator()
        Me.smiMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsAttachment = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.smiAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.smiRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CeZaruky2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.cmsDelete.SuspendLayout()
        Me.cmsAttachment.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSerNum
        '
        Me.txtSerNum.AcceptsReturn = True
        Me.txtSerNum.BackColor = System.Drawing.SystemColors.Control
        Me.txtSerNum.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSerNum.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "SerNum", True))
        Me.txtSerNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtSerNum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSerNum.Location = New System.Drawing.Point(248, 6)
        Me.txtSerNum.MaxLength = 15
        Me.txtSerNum.Name = "txtSerNum"
        Me.txtSerNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSerNum.Size = New System.Drawing.Size(113, 21)
        Me.txtSerNum.TabIndex = 1
        '
        'BindingSource1
        '
        Me.BindingSource1.DataMember = "Zaruky"
        Me.BindingSource1.DataSource = Me.CeZaruky2
        '
        'CeZaruky2
        '
        Me.CeZaruky2.DataSetName = "ceZaruky"
        Me.CeZaruky2.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'lblPosition
        '
        Me.lblPosition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPosition.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblPosition.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblPosition.Location = New System.Drawing.Point(103, 289)
        Me.lblPosition.Name = "lblPosition"
        Me.lblPosition.Size = New System.Drawing.Size(200, 22)
        Me.lblPosition.TabIndex = 45
        Me.lblPosition.Text = "position"
        Me.lblPosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.lblPosition, "Stav záznamu.")
        '
        'txtPocDatum
        '
        Me.txtPocDatum.AcceptsReturn = True
        Me.txtPocDatum.BackColor = System.Drawing.SystemColors.Control
        Me.txtPocDatum.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPocDatum.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "DatPoc", True))
        Me.txtPocDatum.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtPocDatum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPocDatum.Location = New System.Drawing.Point(7, 6)
        Me.txtPocDatum.MaxLength = 10
        Me.txtPocDatum.Name = "txtPocDatum"
        Me.txtPocDatum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPocDatum.Size = New System.Drawing.Size(81, 22)
        Me.txtPocDatum.TabIndex = 3
        Me.txtPocDatum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtMesice
        '
        Me.txtMesice.AcceptsReturn = True
        Me.txtMesice.BackColor = System.Drawing.SystemColors.Control
        Me.txtMesice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMesice.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtMesice.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMesice.Location = New System.Drawing.Point(144, 6)
        Me.txtMesice.MaxLength = 2
        Me.txtMesice.Name = "txtMesice"
        Me.txtMesice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMesice.Size = New System.Drawing.Size(25, 22)
        Me.txtMesice.TabIndex = 5
        Me.txtMesice.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtRoky
        '
        Me.txtRoky.AcceptsReturn = True
        Me.txtRoky.BackColor = System.Drawing.SystemColors.Control
        Me.txtRoky.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRoky.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtRoky.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRoky.Location = New System.Drawing.Point(104, 6)
        Me.txtRoky.MaxLength = 2
        Me.txtRoky.Name = "txtRoky"
        Me.txtRoky.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRoky.Size = New System.Drawing.Size(25, 22)
        Me.txtRoky.TabIndex = 4
        Me.txtRoky.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnLast
        '
        Me.btnLast.BackColor = System.Drawing.SystemColors.Control
        Me.btnLast.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnLast.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.btnLast.Location = New System.Drawing.Point(485, 288)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(40, 23)
        Me.btnLast.TabIndex = 42
        Me.btnLast.TabStop = False
        Me.btnLast.Text = ">>|"
        Me.ToolTip.SetToolTip(Me.btnLast, "Přejít na poslední záznam.")
        Me.btnLast.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnNext.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.btnNext.Location = New System.Drawing.Point(445, 288)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(40, 23)
        Me.btnNext.TabIndex = 41
        Me.btnNext.TabStop = False
        Me.btnNext.Text = ">"
        Me.ToolTip.SetToolTip(Me.btnNext, "Přejít na další záznam.")
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'btnPrevious
        '
        Me.btnPrevious.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrevious.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnPrevious.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.btnPrevious.Location = New System.Drawing.Point(57, 288)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(40, 23)
        Me.btnPrevious.TabIndex = 40
        Me.btnPrevious.TabStop = False
        Me.btnPrevious.Text = "<"
        Me.ToolTip.SetToolTip(Me.btnPrevious, "Přejít na předchozí záznam.")
        Me.btnPrevious.UseVisualStyleBackColor = False
        '
        'btnFirst
        '
        Me.btnFirst.BackColor = System.Drawing.SystemColors.Control
        Me.btnFirst.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnFirst.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.btnFirst.Location = New System.Drawing.Point(17, 288)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(40, 23)
        Me.btnFirst.TabIndex = 39
        Me.btnFirst.TabStop = False
        Me.btnFirst.Text = "|<<"
        Me.ToolTip.SetToolTip(Me.btnFirst, "Přejít na první záznam.")
        Me.btnFirst.UseVisualStyleBackColor = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Info
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.txtDatum)
        Me.Panel2.Controls.Add(Me.txtPocDatum)
        Me.Panel2.Controls.Add(Me.txtMesice)
        Me.Panel2.Controls.Add(Me.txtRoky)
        Me.Panel2.Controls.Add(Me.lblKonDatum)
        Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel2.Location = New System.Drawing.Point(17, 110)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel2.Size = New System.Drawing.Size(369, 36)
        Me.Panel2.TabIndex = 31
        '
        'txtDatum
        '
        Me.txtDatum.AcceptsReturn = True
        Me.txtDatum.BackColor = System.Drawing.SystemColors.Control
        Me.txtDatum.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDatum.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "DatOpt", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "d"))
        Me.txtDatum.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtDatum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDatum.Location = New System.Drawing.Point(280, 6)
        Me.txtDatum.MaxLength = 10
        Me.txtDatum.Name = "txtDatum"
        Me.txtDatum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDatum.Size = New System.Drawing.Size(81, 22)
        Me.txtDatum.TabIndex = 7
        Me.txtDatum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip.SetToolTip(Me.txtDatum, "Tato datum není vidět v tisku ani exportu.")
        '
        'lblKonDatum
        '
        Me.lblKonDatum.BackColor = System.Drawing.SystemColors.Control
        Me.lblKonDatum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblKonDatum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblKonDatum.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "DatKon", True))
        Me.lblKonDatum.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblKonDatum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblKonDatum.Location = New System.Drawing.Point(184, 6)
        Me.lblKonDatum.Name = "lblKonDatum"
        Me.lblKonDatum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblKonDatum.Size = New System.Drawing.Size(81, 22)
        Me.lblKonDatum.TabIndex = 6
        Me.lblKonDatum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCena
        '
        Me.txtCena.AcceptsReturn = True
        Me.txtCena.BackColor = System.Drawing.SystemColors.Control
        Me.txtCena.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCena.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "Cena", True))
        Me.txtCena.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtCena.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCena.Location = New System.Drawing.Point(386, 5)
        Me.txtCena.MaxLength = 10
        Me.txtCena.Name = "txtCena"
        Me.txtCena.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCena.Size = New System.Drawing.Size(81, 22)
        Me.txtCena.TabIndex = 11
        Me.txtCena.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Info
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.cbxVec)
        Me.Panel1.Controls.Add(Me.txtSerNum)
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel1.Location = New System.Drawing.Point(17, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel1.Size = New System.Drawing.Size(369, 35)
        Me.Panel1.TabIndex = 30
        '
        'cbxVec
        '
        Me.cbxVec.BackColor = System.Drawing.SystemColors.Control
        Me.cbxVec.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "Vec", True))
        Me.cbxVec.FormattingEnabled = True
        Me.cbxVec.Location = New System.Drawing.Point(7, 5)
        Me.cbxVec.MaxDropDownItems = 15
        Me.cbxVec.MaxLength = 40
        Me.cbxVec.Name = "cbxVec"
        Me.cbxVec.Size = New System.Drawing.Size(233, 22)
        Me.cbxVec.Sorted = True
        Me.cbxVec.TabIndex = 0
        '
        'lblDatum
        '
        Me.lblDatum.BackColor = System.Drawing.SystemColors.Control
        Me.lblDatum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDatum.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDatum.Location = New System.Drawing.Point(297, 80)
        Me.lblDatum.Name = "lblDatum"
        Me.lblDatum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDatum.Size = New System.Drawing.Size(82, 33)
        Me.lblDatum.TabIndex = 37
        Me.lblDatum.Text = "Datum poslední úpravy"
        Me.ToolTip.SetToolTip(Me.lblDatum, "Tato datum není vidět v tisku ani exportu.")
        '
        'lblZaruka
        '
        Me.lblZaruka.BackColor = System.Drawing.SystemColors.Control
        Me.lblZaruka.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblZaruka.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZaruka.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblZaruka.Location = New System.Drawing.Point(201, 80)
        Me.lblZaruka.Name = "lblZaruka"
        Me.lblZaruka.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblZaruka.Size = New System.Drawing.Size(81, 33)
        Me.lblZaruka.TabIndex = 36
        Me.lblZaruka.Text = "Datum konce záruky"
        '
        'lblDelka
        '
        Me.lblDelka.BackColor = System.Drawing.SystemColors.Control
        Me.lblDelka.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDelka.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDelka.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDelka.Location = New System.Drawing.Point(119, 80)
        Me.lblDelka.Name = "lblDelka"
        Me.lblDelka.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDelka.Size = New System.Drawing.Size(81, 33)
        Me.lblDelka.TabIndex = 35
        Me.lblDelka.Text = "Délka záruky roky   měsíce"
        '
        'lblNakup
        '
        Me.lblNakup.BackColor = System.Drawing.SystemColors.Control
        Me.lblNakup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNakup.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNakup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblNakup.Location = New System.Drawing.Point(25, 80)
        Me.lblNakup.Name = "lblNakup"
        Me.lblNakup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNakup.Size = New System.Drawing.Size(81, 30)
        Me.lblNakup.TabIndex = 34
        Me.lblNakup.Text = "Datum pořízení věci"
        '
        'lblVec
        '
        Me.lblVec.BackColor = System.Drawing.SystemColors.Control
        Me.lblVec.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVec.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVec.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblVec.Location = New System.Drawing.Point(25, 24)
        Me.lblVec.Name = "lblVec"
        Me.lblVec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVec.Size = New System.Drawing.Size(233, 17)
        Me.lblVec.TabIndex = 33
        Me.lblVec.Text = "Věc"
        '
        'lblSerNum
        '
        Me.lblSerNum.BackColor = System.Drawing.SystemColors.Control
        Me.lblSerNum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSerNum.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSerNum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblSerNum.Location = New System.Drawing.Point(265, 24)
        Me.lblSerNum.Name = "lblSerNum"
        Me.lblSerNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSerNum.Size = New System.Drawing.Size(114, 17)
        Me.lblSerNum.TabIndex = 32
        Me.lblSerNum.Text = "Sériové číslo"
        '
        'ShapeControl
        '
        Me.ShapeControl.BackColor = System.Drawing.SystemColors.Control
        Me.ShapeControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ShapeControl.Location = New System.Drawing.Point(0, 15)
        Me.ShapeControl.Name = "ShapeControl"
        Me.ShapeControl.Size = New System.Drawing.Size(593, 309)
        Me.ShapeControl.TabIndex = 38
        '
        'ShapeForm
        '
        Me.ShapeForm.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.ShapeForm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ShapeForm.Location = New System.Drawing.Point(0, 0)
        Me.ShapeForm.Name = "ShapeForm"
        Me.ShapeForm.Size = New System.Drawing.Size(593, 341)
        Me.ShapeForm.TabIndex = 43
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Info
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.txtOptio2)
        Me.Panel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel3.Location = New System.Drawing.Point(395, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel3.Size = New System.Drawing.Size(130, 35)
        Me.Panel3.TabIndex = 33
        '
        'txtOptio2
        '
        Me.txtOptio2.AcceptsReturn = True
        Me.txtOptio2.BackColor = System.Drawing.SystemColors.Control
        Me.txtOptio2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOptio2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "Optio2", True))
        Me.txtOptio2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtOptio2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOptio2.Location = New System.Drawing.Point(7, 6)
        Me.txtOptio2.MaxLength = 15
        Me.txtOptio2.Name = "txtOptio2"
        Me.txtOptio2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOptio2.Size = New System.Drawing.Size(113, 21)
        Me.txtOptio2.TabIndex = 2
        '
        'lblOptio2
        '
        Me.lblOptio2.BackColor = System.Drawing.SystemColors.Control
        Me.lblOptio2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOptio2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptio2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblOptio2.Location = New System.Drawing.Point(403, 24)
        Me.lblOptio2.Name = "lblOptio2"
        Me.lblOptio2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOptio2.Size = New System.Drawing.Size(116, 17)
        Me.lblOptio2.TabIndex = 47
        Me.lblOptio2.Text = "2.volitelné"
        '
        'ckbClear
        '
        Me.ckbClear.AutoSize = True
        Me.ckbClear.Location = New System.Drawing.Point(17, 265)
        Me.ckbClear.Name = "ckbClear"
        Me.ckbClear.Size = New System.Drawing.Size(125, 17)
        Me.ckbClear.TabIndex = 15
        Me.ckbClear.Text = "nenulovat při přidání"
        Me.ToolTip.SetToolTip(Me.ckbClear, "Při přidání nové věci nemazat obsah kolonek.")
        Me.ckbClear.UseVisualStyleBackColor = True
        '
        'ckbLength
        '
        Me.ckbLength.AutoSize = True
        Me.ckbLength.Location = New System.Drawing.Point(148, 265)
        Me.ckbLength.Name = "ckbLength"
        Me.ckbLength.Size = New System.Drawing.Size(123, 17)
        Me.ckbLength.TabIndex = 16
        Me.ckbLength.Text = "povolit delší kolonky"
        Me.ToolTip.SetToolTip(Me.ckbLength, "Můžete napsat 2x více textu do kolonek, ale ve výstupech nebude text navíc vidět." & _
                "")
        Me.ckbLength.UseVisualStyleBackColor = True
        '
        'lblUpraveno
        '
        Me.lblUpraveno.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUpraveno.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "Upraveno", True))
        Me.lblUpraveno.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblUpraveno.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblUpraveno.Location = New System.Drawing.Point(309, 289)
        Me.lblUpraveno.Name = "lblUpraveno"
        Me.lblUpraveno.Size = New System.Drawing.Size(130, 22)
        Me.lblUpraveno.TabIndex = 57
        Me.lblUpraveno.Text = "upraveno"
        Me.lblUpraveno.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.lblUpraveno, "Naposledy upraveno.")
        '
        'btnAttachement
        '
        Me.btnAttachement.BackColor = System.Drawing.SystemColors.Control
        Me.btnAttachement.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAttachement.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnAttachement.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAttachement.Image = My.Resources.Resources.attachmentB
        Me.btnAttachement.Location = New System.Drawing.Point(541, 115)
        Me.btnAttachement.Name = "btnAttachement"
        Me.btnAttachement.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAttachement.Size = New System.Drawing.Size(40, 40)
        Me.btnAttachement.TabIndex = 58
        Me.ToolTip.SetToolTip(Me.btnAttachement, "Editovat přílohu.")
        Me.btnAttachement.UseVisualStyleBackColor = False
        '
        'cmdPridat
        '
        Me.cmdPridat.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPridat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPridat.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdPridat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPridat.Image = CType(resources.GetObject("cmdPridat.Image"), System.Drawing.Image)
        Me.cmdPridat.Location = New System.Drawing.Point(541, 25)
        Me.cmdPridat.Name = "cmdPridat"
        Me.cmdPridat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPridat.Size = New System.Drawing.Size(40, 40)
        Me.cmdPridat.TabIndex = 13
        Me.ToolTip.SetToolTip(Me.cmdPridat, "Přidat záznam.")
        Me.cmdPridat.UseVisualStyleBackColor = False
        '
        'cmdZpet
        '
        Me.cmdZpet.BackColor = System.Drawing.SystemColors.Control
        Me.cmdZpet.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdZpet.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdZpet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdZpet.Image = CType(resources.GetObject("cmdZpet.Image"), System.Drawing.Image)
        Me.cmdZpet.Location = New System.Drawing.Point(541, 275)
        Me.cmdZpet.Name = "cmdZpet"
        Me.cmdZpet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdZpet.Size = New System.Drawing.Size(41, 41)
        Me.cmdZpet.TabIndex = 18
        Me.ToolTip.SetToolTip(Me.cmdZpet, "Zpět bez uložení.")
        Me.cmdZpet.UseVisualStyleBackColor = False
        '
        'cmdSmazat
        '
        Me.cmdSmazat.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSmazat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSmazat.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdSmazat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSmazat.Image = CType(resources.GetObject("cmdSmazat.Image"), System.Drawing.Image)
        Me.cmdSmazat.Location = New System.Drawing.Point(541, 70)
        Me.cmdSmazat.Name = "cmdSmazat"
        Me.cmdSmazat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSmazat.Size = New System.Drawing.Size(40, 40)
        Me.cmdSmazat.TabIndex = 14
        Me.ToolTip.SetToolTip(Me.cmdSmazat, "Smazat záznam.")
        Me.cmdSmazat.UseVisualStyleBackColor = False
        '
        'cmdUlozit
        '
        Me.cmdUlozit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUlozit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUlozit.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cmdUlozit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUlozit.Image = CType(resources.GetObject("cmdUlozit.Image"), System.Drawing.Image)
        Me.cmdUlozit.Location = New System.Drawing.Point(541, 230)
        Me.cmdUlozit.Name = "cmdUlozit"
        Me.cmdUlozit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUlozit.Size = New System.Drawing.Size(40, 40)
        Me.cmdUlozit.TabIndex = 17
        Me.ToolTip.SetToolTip(Me.cmdUlozit, "Uložit změny.")
        Me.cmdUlozit.UseVisualStyleBackColor = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.Info
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.txtCena)
        Me.Panel4.Controls.Add(Me.lblMena)
        Me.Panel4.Controls.Add(Me.cbxDodavatel)
        Me.Panel4.Controls.Add(Me.txtFaktura)
        Me.Panel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel4.Location = New System.Drawing.Point(17, 168)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel4.Size = New System.Drawing.Size(508, 34)
        Me.Panel4.TabIndex = 32
        '
        'lblMena
        '
        Me.lblMena.AutoSize = True
        Me.lblMena.BackColor = System.Drawing.SystemColors.Info
        Me.lblMena.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMena.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblMena.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMena.Location = New System.Drawing.Point(466, 10)
        Me.lblMena.Name = "lblMena"
        Me.lblMena.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMena.Size = New System.Drawing.Size(21, 15)
        Me.lblMena.TabIndex = 57
        Me.lblMena.Text = "Kč"
        Me.lblMena.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cbxDodavatel
        '
        Me.cbxDodavatel.BackColor = System.Drawing.SystemColors.Control
        Me.cbxDodavatel.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "Dodavatel", True))
        Me.cbxDodavatel.FormattingEnabled = True
        Me.cbxDodavatel.Location = New System.Drawing.Point(7, 5)
        Me.cbxDodavatel.MaxDropDownItems = 15
        Me.cbxDodavatel.MaxLength = 40
        Me.cbxDodavatel.Name = "cbxDodavatel"
        Me.cbxDodavatel.Size = New System.Drawing.Size(233, 22)
        Me.cbxDodavatel.Sorted = True
        Me.cbxDodavatel.TabIndex = 9
        '
        'txtFaktura
        '
        Me.txtFaktura.AcceptsReturn = True
        Me.txtFaktura.BackColor = System.Drawing.SystemColors.Control
        Me.txtFaktura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFaktura.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "Faktura", True))
        Me.txtFaktura.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtFaktura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFaktura.Location = New System.Drawing.Point(248, 6)
        Me.txtFaktura.MaxLength = 15
        Me.txtFaktura.Name = "txtFaktura"
        Me.txtFaktura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFaktura.Size = New System.Drawing.Size(113, 21)
        Me.txtFaktura.TabIndex = 10
        '
        'lblDodavatel
        '
        Me.lblDodavatel.BackColor = System.Drawing.SystemColors.Control
        Me.lblDodavatel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDodavatel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDodavatel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDodavatel.Location = New System.Drawing.Point(25, 152)
        Me.lblDodavatel.Name = "lblDodavatel"
        Me.lblDodavatel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDodavatel.Size = New System.Drawing.Size(81, 17)
        Me.lblDodavatel.TabIndex = 49
        Me.lblDodavatel.Text = "Dodavatel"
        '
        'lblFaktura
        '
        Me.lblFaktura.BackColor = System.Drawing.SystemColors.Control
        Me.lblFaktura.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFaktura.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFaktura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblFaktura.Location = New System.Drawing.Point(266, 152)
        Me.lblFaktura.Name = "lblFaktura"
        Me.lblFaktura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFaktura.Size = New System.Drawing.Size(81, 17)
        Me.lblFaktura.TabIndex = 50
        Me.lblFaktura.Text = "Daňový doklad"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.SystemColors.Info
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.txtOptio3)
        Me.Panel5.Controls.Add(Me.txtOptio1)
        Me.Panel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel5.Location = New System.Drawing.Point(17, 223)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel5.Size = New System.Drawing.Size(508, 35)
        Me.Panel5.TabIndex = 35
        '
        'txtOptio3
        '
        Me.txtOptio3.AcceptsReturn = True
        Me.txtOptio3.BackColor = System.Drawing.SystemColors.Control
        Me.txtOptio3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOptio3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "Optio3", True))
        Me.txtOptio3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtOptio3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOptio3.Location = New System.Drawing.Point(385, 6)
        Me.txtOptio3.MaxLength = 15
        Me.txtOptio3.Name = "txtOptio3"
        Me.txtOptio3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOptio3.Size = New System.Drawing.Size(113, 21)
        Me.txtOptio3.TabIndex = 8
        '
        'txtOptio1
        '
        Me.txtOptio1.AcceptsReturn = True
        Me.txtOptio1.BackColor = System.Drawing.SystemColors.Control
        Me.txtOptio1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOptio1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "Optio1", True))
        Me.txtOptio1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtOptio1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOptio1.Location = New System.Drawing.Point(7, 6)
        Me.txtOptio1.MaxLength = 50
        Me.txtOptio1.Name = "txtOptio1"
        Me.txtOptio1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOptio1.Size = New System.Drawing.Size(354, 21)
        Me.txtOptio1.TabIndex = 12
        '
        'lblCena
        '
        Me.lblCena.BackColor = System.Drawing.SystemColors.Control
        Me.lblCena.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCena.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCena.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblCena.Location = New System.Drawing.Point(403, 152)
        Me.lblCena.Name = "lblCena"
        Me.lblCena.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCena.Size = New System.Drawing.Size(82, 16)
        Me.lblCena.TabIndex = 53
        Me.lblCena.Text = "Nákupní cena"
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.SystemColors.Info
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.txtCenaOpt)
        Me.Panel6.Controls.Add(Me.lblMenaOpt)
        Me.Panel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Panel6.Location = New System.Drawing.Point(395, 110)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel6.Size = New System.Drawing.Size(130, 36)
        Me.Panel6.TabIndex = 34
        '
        'txtCenaOpt
        '
        Me.txtCenaOpt.AcceptsReturn = True
        Me.txtCenaOpt.BackColor = System.Drawing.SystemColors.Control
        Me.txtCenaOpt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCenaOpt.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSource1, "CenaOpt", True))
        Me.txtCenaOpt.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtCenaOpt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCenaOpt.Location = New System.Drawing.Point(10, 6)
        Me.txtCenaOpt.MaxLength = 10
        Me.txtCenaOpt.Name = "txtCenaOpt"
        Me.txtCenaOpt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCenaOpt.Size = New System.Drawing.Size(81, 22)
        Me.txtCenaOpt.TabIndex = 12
        Me.txtCenaOpt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMenaOpt
        '
        Me.lblMenaOpt.AutoSize = True
        Me.lblMenaOpt.BackColor = System.Drawing.SystemColors.Info
        Me.lblMenaOpt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMenaOpt.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblMenaOpt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMenaOpt.Location = New System.Drawing.Point(90, 12)
        Me.lblMenaOpt.Name = "lblMenaOpt"
        Me.lblMenaOpt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMenaOpt.Size = New System.Drawing.Size(21, 15)
        Me.lblMenaOpt.TabIndex = 58
        Me.lblMenaOpt.Text = "Kč"
        Me.lblMenaOpt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblOptio3
        '
        Me.lblOptio3.BackColor = System.Drawing.SystemColors.Control
        Me.lblOptio3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOptio3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptio3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblOptio3.Location = New System.Drawing.Point(403, 208)
        Me.lblOptio3.Name = "lblOptio3"
        Me.lblOptio3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOptio3.Size = New System.Drawing.Size(114, 16)
        Me.lblOptio3.TabIndex = 55
        Me.lblOptio3.Text = "3.volitelné"
        '
        'lblOptio1
        '
        Me.lblOptio1.BackColor = System.Drawing.SystemColors.Control
        Me.lblOptio1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOptio1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptio1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblOptio1.Location = New System.Drawing.Point(25, 208)
        Me.lblOptio1.Name = "lblOptio1"
        Me.lblOptio1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOptio1.Size = New System.Drawing.Size(354, 17)
        Me.lblOptio1.TabIndex = 56
        Me.lblOptio1.Text = "1.volitelné"
        '
        'cmsDelete
        '
        Me.cmsDelete.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.smiMark, Me.tss1, Me.smiDelete, Me.tss2, Me.smiMove})
        Me.cmsDelete.Name = "cmsDelete"
        Me.cmsDelete.Size = New System.Drawing.Size(125, 82)
        '
        'smiMark
        '
        Me.smiMark.Name = "smiMark"
        Me.smiMark.Size = New System.Drawing.Size(124, 22)
        Me.smiMark.Text = "Označit"
        '
        'tss1
        '
        Me.tss1.Name = "tss1"
        Me.tss1.Size = New System.Drawing.Size(121, 6)
        '
        'smiDelete
        '
        Me.smiDelete.Name = "smiDelete"
        Me.smiDelete.Size = New System.Drawing.Size(124, 22)
        Me.smiDelete.Text = "Trvale"
        '
        'tss2
        '
        Me.tss2.Name = "tss2"
        Me.tss2.Size = New System.Drawing.Size(121, 6)
        '
        'smiMove
        '
        Me.smiMove.Enabled = False
        Me.smiMove.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.smiMove.Name = "smiMove"
        Me.smiMove.Size = New System.Drawing.Size(124, 22)
        Me.smiMove.Text = "Přesunout do"
        '
        'cmsAttachment
        '
        Me.cmsAttachment.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.smiAdd, Me.smiRemove, Me.ToolStripSeparator1})
        Me.cmsAttachment.Name = "cmsAttachment"
        Me.cmsAttachment.Size = New System.Drawing.Size(118, 54)
        '
        'smiAdd
        '
        Me.smiAdd.Name = "smiAdd"
        Me.smiAdd.Size = New System.Drawing.Size(117, 22)
        Me.smiAdd.Text = "Přidat"
        '
        'smiRemove
        '
        Me.smiRemove.Name = "smiRemove"
        Me.smiRemove.Size = New System.Drawing.Size(117, 22)
        Me.smiRemove.Text = "Odebrat"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(114, 6)
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(403, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 27)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "Prodejní cena"
        '
        'frmUdaje
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(593, 341)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnAttachement)
        Me.Controls.Add(Me.lblUpraveno)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.lblOptio1)
        Me.Controls.Add(Me.ckbLength)
        Me.Controls.Add(Me.lblCena)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.lblFaktura)
        Me.Controls.Add(Me.ckbClear)
        Me.Controls.Add(Me.lblOptio3)
        Me.Controls.Add(Me.lblDodavatel)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.lblOptio2)
        Me.Controls.Add(Me.lblPosition)
        Me.Controls.Add(Me.cmdPridat)
        Me.Controls.Add(Me.btnLast)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.btnFirst)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdZpet)
        Me.Controls.Add(Me.cmdSmazat)
        Me.Controls.Add(Me.cmdUlozit)
        Me.Controls.Add(Me.lblDatum)
        Me.Controls.Add(Me.lblZaruka)
        Me.Controls.Add(Me.lblDelka)
        Me.Controls.Add(Me.lblNakup)
        Me.Controls.Add(Me.lblVec)
        Me.Controls.Add(Me.lblSerNum)
        Me.Controls.Add(Me.ShapeControl)
        Me.Controls.Add(Me.ShapeForm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmUdaje"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Úpravy záruk"
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CeZaruky2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.cmsDelete.ResumeLayout(False)
        Me.cmsAttachment.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtSerNum As System.Windows.Forms.TextBox
    Public WithEvents cmdPridat As System.Windows.Forms.Button
    Public WithEvents cmdZpet As System.Windows.Forms.Button
    Public WithEvents cmdSmazat As System.Windows.Forms.Button
    Public WithEvents cmdUlozit As System.Windows.Forms.Button
    Friend WithEvents lblPosition As System.Windows.Forms.Label
    Public WithEvents txtPocDatum As System.Windows.Forms.TextBox
    Public WithEvents txtMesice As System.Windows.Forms.TextBox
    Public WithEvents txtRoky As System.Windows.Forms.TextBox
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents txtCena As System.Windows.Forms.TextBox
    Public WithEvents lblKonDatum As System.Windows.Forms.Label
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents lblDatum As System.Windows.Forms.Label
    Public WithEvents lblZaruka As System.Windows.Forms.Label
    Public WithEvents lblDelka As System.Windows.Forms.Label
    Public WithEvents lblNakup As System.Windows.Forms.Label
    Public WithEvents lblVec As System.Windows.Forms.Label
    Public WithEvents lblSerNum As System.Windows.Forms.Label
    Public WithEvents ShapeControl As System.Windows.Forms.Label
    Public WithEvents ShapeForm As System.Windows.Forms.Label
    Public WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents txtOptio2 As System.Windows.Forms.TextBox
    Public WithEvents lblOptio2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents cbxVec As System.Windows.Forms.ComboBox
    Public WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents cbxDodavatel As System.Windows.Forms.ComboBox
    Public WithEvents txtFaktura As System.Windows.Forms.TextBox
    Public WithEvents lblDodavatel As System.Windows.Forms.Label
    Public WithEvents lblFaktura As System.Windows.Forms.Label
    Friend WithEvents ckbClear As System.Windows.Forms.CheckBox
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents CeZaruky2 As ZarukySpace.ceZaruky
    Public WithEvents txtDatum As System.Windows.Forms.TextBox
    Public WithEvents Panel5 As System.Windows.Forms.Panel
    Public WithEvents txtOptio1 As System.Windows.Forms.TextBox
    Public WithEvents lblCena As System.Windows.Forms.Label
    Public WithEvents Panel6 As System.Windows.Forms.Panel
    Public WithEvents lblOptio3 As System.Windows.Forms.Label
    Public WithEvents lblOptio1 As System.Windows.Forms.Label
    Public WithEvents txtOptio3 As System.Windows.Forms.TextBox
    Public WithEvents lblMena As System.Windows.Forms.Label
    Friend WithEvents ckbLength As System.Windows.Forms.CheckBox
    Friend WithEvents lblUpraveno As System.Windows.Forms.Label
    Friend WithEvents cmsDelete As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents smiMark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tss1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents smiDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tss2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents smiMove As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents btnAttachement As System.Windows.Forms.Button
    Friend WithEvents cmsAttachment As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents smiAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents smiRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents txtCenaOpt As System.Windows.Forms.TextBox
    Public WithEvents lblMenaOpt As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
End Class
