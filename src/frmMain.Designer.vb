<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.sbpDate = New System.Windows.Forms.StatusBarPanel
        Me.sbr = New System.Windows.Forms.StatusBar
        Me.cmsTotal = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miNakup = New System.Windows.Forms.ToolStripMenuItem
        Me.miProdej = New System.Windows.Forms.ToolStripMenuItem
        Me.miCelkem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.sbpJmeno = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.sbpAll = New System.Windows.Forms.StatusBarPanel
        Me.sbpPrice = New System.Windows.Forms.StatusBarPanel
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument
        Me.chdMesic = New System.Windows.Forms.ColumnHeader
        Me.chdDen = New System.Windows.Forms.ColumnHeader
        Me.chdCena = New System.Windows.Forms.ColumnHeader
        Me.chdRok = New System.Windows.Forms.ColumnHeader
        Me.lvwZaruky = New System.Windows.Forms.ListView
        Me.chdID = New System.Windows.Forms.ColumnHeader
        Me.chdVec = New System.Windows.Forms.ColumnHeader
        Me.chdSerNum = New System.Windows.Forms.ColumnHeader
        Me.chdFaktura = New System.Windows.Forms.ColumnHeader
        Me.chdNakup = New System.Windows.Forms.ColumnHeader
        Me.chdZaruka = New System.Windows.Forms.ColumnHeader
        Me.chdProdej = New System.Windows.Forms.ColumnHeader
        Me.chdDodavatel = New System.Windows.Forms.ColumnHeader
        Me.chdOptio2 = New System.Windows.Forms.ColumnHeader
        Me.chdOptio3 = New System.Windows.Forms.ColumnHeader
        Me.chdOptio1 = New System.Windows.Forms.ColumnHeader
        Me.chdPriloha = New System.Windows.Forms.ColumnHeader
        Me.chdCenaOpt = New System.Windows.Forms.ColumnHeader
        Me.timNORNENEX = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip = New System.Windows.Forms.ToolStrip
        Me.ddbDBase = New System.Windows.Forms.ToolStripDropDownButton
        Me.tsbNeprosle = New System.Windows.Forms.ToolStripButton
        Me.tsbUkonce = New System.Windows.Forms.ToolStripButton
        Me.tsbProsle = New System.Windows.Forms.ToolStripButton
        Me.tsbVse = New System.Windows.Forms.ToolStripButton
        Me.tsbTisk = New System.Windows.Forms.ToolStripButton
        Me.tsbNajit = New System.Windows.Forms.ToolStripButton
        Me.tsbUpravit = New System.Windows.Forms.ToolStripButton
        Me.tsbImport = New System.Windows.Forms.ToolStripButton
        Me.tsbExport = New System.Windows.Forms.ToolStripButton
        Me.tsbSynch = New System.Windows.Forms.ToolStripButton
        Me.tsbInfo = New System.Windows.Forms.ToolStripButton
        Me.tsbKonec = New System.Windows.Forms.ToolStripButton
        Me.cmsUkonce = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.smi1 = New System.Windows.Forms.ToolStripMenuItem
        Me.smi2 = New System.Windows.Forms.ToolStripMenuItem
        Me.smi3 = New System.Windows.Forms.ToolStripMenuItem
        Me.myPrintDialog = New System.Windows.Forms.PrintDialog
        Me.threadSynch = New System.ComponentModel.BackgroundWorker
        Me.threadUpload = New System.ComponentModel.BackgroundWorker
        Me.threadUpdate = New System.ComponentModel.BackgroundWorker
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmsSystray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.miKonec = New System.Windows.Forms.ToolStripMenuItem
        Me.tss1 = New System.Windows.Forms.ToolStripSeparator
        Me.miWatch = New System.Windows.Forms.ToolStripMenuItem
        Me.timKontrola = New System.Windows.Forms.Timer(Me.components)
        CType(Me.sbpDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsTotal.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpJmeno, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip.SuspendLayout()
        Me.cmsUkonce.SuspendLayout()
        Me.cmsSystray.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "")
        Me.ImageList.Images.SetKeyName(1, "")
        Me.ImageList.Images.SetKeyName(2, "")
        Me.ImageList.Images.SetKeyName(3, "")
        Me.ImageList.Images.SetKeyName(4, "find.gif")
        Me.ImageList.Images.SetKeyName(5, "modify.gif")
        Me.ImageList.Images.SetKeyName(6, "import.gif")
        Me.ImageList.Images.SetKeyName(7, "export.gif")
        Me.ImageList.Images.SetKeyName(8, "")
        Me.ImageList.Images.SetKeyName(9, "end.gif")
        '
        'sbpDate
        '
        Me.sbpDate.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbpDate.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None
        Me.sbpDate.Name = "sbpDate"
        Me.sbpDate.Text = "88.88.8888"
        Me.sbpDate.ToolTipText = "Dnešní datum."
        Me.sbpDate.Width = 71
        '
        'sbr
        '
        Me.sbr.ContextMenuStrip = Me.cmsTotal
        Me.sbr.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.sbr.Location = New System.Drawing.Point(0, 342)
        Me.sbr.Name = "sbr"
        Me.sbr.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpDate, Me.StatusBarPanel1, Me.sbpJmeno, Me.StatusBarPanel2, Me.sbpAll, Me.sbpPrice})
        Me.sbr.ShowPanels = True
        Me.sbr.Size = New System.Drawing.Size(754, 24)
        Me.sbr.TabIndex = 10
        '
        'cmsTotal
        '
        Me.cmsTotal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miNakup, Me.miProdej, Me.miCelkem})
        Me.cmsTotal.Name = "cmsTotal"
        Me.cmsTotal.Size = New System.Drawing.Size(131, 70)
        '
        'miNakup
        '
        Me.miNakup.Checked = True
        Me.miNakup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.miNakup.Name = "miNakup"
        Me.miNakup.Size = New System.Drawing.Size(130, 22)
        Me.miNakup.Text = "Nákup"
        '
        'miProdej
        '
        Me.miProdej.Name = "miProdej"
        Me.miProdej.Size = New System.Drawing.Size(130, 22)
        Me.miProdej.Text = "Prodej"
        '
        'miCelkem
        '
        Me.miCelkem.Name = "miCelkem"
        Me.miCelkem.Size = New System.Drawing.Size(130, 22)
        Me.miCelkem.Text = "Rozdíl P-N"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Raised
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 10
        '
        'sbpJmeno
        '
        Me.sbpJmeno.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpJmeno.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None
        Me.sbpJmeno.Name = "sbpJmeno"
        Me.sbpJmeno.ToolTipText = "Databáze."
        Me.sbpJmeno.Width = 10
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Raised
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 10
        '
        'sbpAll
        '
        Me.sbpAll.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.sbpAll.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbpAll.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None
        Me.sbpAll.Name = "sbpAll"
        Me.sbpAll.Text = "Nákup celkem: "
        Me.sbpAll.Width = 566
        '
        'sbpPrice
        '
        Me.sbpPrice.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.sbpPrice.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpPrice.Name = "sbpPrice"
        Me.sbpPrice.Text = "88.888 Kč"
        Me.sbpPrice.ToolTipText = "Hodnota položek v seznamu."
        Me.sbpPrice.Width = 70
        '
        'chdMesic
        '
        Me.chdMesic.Tag = "integer"
        Me.chdMesic.Text = "měsíců"
        Me.chdMesic.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chdDen
        '
        Me.chdDen.Tag = "integer"
        Me.chdDen.Text = "dnů"
        Me.chdDen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chdDen.Width = 40
        '
        'chdCena
        '
        Me.chdCena.Tag = "single"
        Me.chdCena.Text = "Cena"
        Me.chdCena.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdCena.Width = 65
        '
        'chdRok
        '
        Me.chdRok.Tag = "integer"
        Me.chdRok.Text = "Zbývá roků"
        Me.chdRok.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chdRok.Width = 70
        '
        'lvwZaruky
        '
        Me.lvwZaruky.AllowColumnReorder = True
        Me.lvwZaruky.BackColor = System.Drawing.Color.Beige
        Me.lvwZaruky.CheckBoxes = True
        Me.lvwZaruky.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdID, Me.chdVec, Me.chdSerNum, Me.chdFaktura, Me.chdRok, Me.chdMesic, Me.chdDen, Me.chdCena, Me.chdNakup, Me.chdZaruka, Me.chdProdej, Me.chdDodavatel, Me.chdOptio2, Me.chdOptio3, Me.chdOptio1, Me.chdPriloha, Me.chdCenaOpt})
        Me.lvwZaruky.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwZaruky.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lvwZaruky.FullRowSelect = True
        Me.lvwZaruky.HideSelection = False
        Me.lvwZaruky.Location = New System.Drawing.Point(0, 54)
        Me.lvwZaruky.MultiSelect = False
        Me.lvwZaruky.Name = "lvwZaruky"
        Me.lvwZaruky.Size = New System.Drawing.Size(754, 312)
        Me.lvwZaruky.TabIndex = 8
        Me.lvwZaruky.UseCompatibleStateImageBehavior = False
        Me.lvwZaruky.View = System.Windows.Forms.View.Details
        '
        'chdID
        '
        Me.chdID.Tag = "integer"
        Me.chdID.Text = "ID"
        Me.chdID.Width = 30
        '
        'chdVec
        '
        Me.chdVec.Tag = "string"
        Me.chdVec.Text = "Věc"
        Me.chdVec.Width = 245
        '
        'chdSerNum
        '
        Me.chdSerNum.Tag = "string"
        Me.chdSerNum.Text = "Sériové číslo"
        Me.chdSerNum.Width = 105
        '
        'chdFaktura
        '
        Me.chdFaktura.Tag = "string"
        Me.chdFaktura.Text = "Doklad"
        '
        'chdNakup
        '
        Me.chdNakup.Tag = "date"
        Me.chdNakup.Text = "Nákup"
        Me.chdNakup.Width = 70
        '
        'chdZaruka
        '
        Me.chdZaruka.Tag = "date"
        Me.chdZaruka.Text = "Záruka"
        Me.chdZaruka.Width = 70
        '
        'chdProdej
        '
        Me.chdProdej.Tag = "date"
        Me.chdProdej.Text = "Prodej"
        Me.chdProdej.Width = 70
        '
        'chdDodavatel
        '
        Me.chdDodavatel.Tag = "string"
        Me.chdDodavatel.Text = "Dodavatel"
        Me.chdDodavatel.Width = 100
        '
        'chdOptio2
        '
        Me.chdOptio2.Tag = "string"
        Me.chdOptio2.Text = ""
        '
        'chdOptio3
        '
        Me.chdOptio3.Tag = "string"
        Me.chdOptio3.Text = ""
        '
        'chdOptio1
        '
        Me.chdOptio1.Tag = "string"
        Me.chdOptio1.Text = ""
        '
        'chdPriloha
        '
        Me.chdPriloha.Tag = "string"
        Me.chdPriloha.Text = "Příloha"
        Me.chdPriloha.Width = 15
        '
        'chdCenaOpt
        '
        Me.chdCenaOpt.Tag = "single"
        Me.chdCenaOpt.Text = "Hodnota"
        Me.chdCenaOpt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdCenaOpt.Width = 65
        '
        'timNORNENEX
        '
        Me.timNORNENEX.Interval = 1000
        '
        'ToolStrip
        '
        Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ddbDBase, Me.tsbNeprosle, Me.tsbUkonce, Me.tsbProsle, Me.tsbVse, Me.tsbTisk, Me.tsbNajit, Me.tsbUpravit, Me.tsbImport, Me.tsbExport, Me.tsbSynch, Me.tsbInfo, Me.tsbKonec})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Size = New System.Drawing.Size(754, 54)
        Me.ToolStrip.TabIndex = 12
        Me.ToolStrip.Text = "ToolStrip"
        '
        'ddbDBase
        '
        Me.ddbDBase.Image = CType(resources.GetObject("ddbDBase.Image"), System.Drawing.Image)
        Me.ddbDBase.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ddbDBase.Name = "ddbDBase"
        Me.ddbDBase.Size = New System.Drawing.Size(68, 51)
        Me.ddbDBase.Text = "Databáze"
        Me.ddbDBase.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ddbDBase.ToolTipText = "Změna databáze."
        '
        'tsbNeprosle
        '
        Me.tsbNeprosle.Image = CType(resources.GetObject("tsbNeprosle.Image"), System.Drawing.Image)
        Me.tsbNeprosle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNeprosle.Margin = New System.Windows.Forms.Padding(5, 1, 0, 2)
        Me.tsbNeprosle.Name = "tsbNeprosle"
        Me.tsbNeprosle.Size = New System.Drawing.Size(58, 51)
        Me.tsbNeprosle.Text = "Neprošlé"
        Me.tsbNeprosle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbNeprosle.ToolTipText = "Zobrazit věci se zárukou."
        '
        'tsbUkonce
        '
        Me.tsbUkonce.Checked = True
        Me.tsbUkonce.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsbUkonce.Image = CType(resources.GetObject("tsbUkonce.Image"), System.Drawing.Image)
        Me.tsbUkonce.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUkonce.Name = "tsbUkonce"
        Me.tsbUkonce.Size = New System.Drawing.Size(54, 51)
        Me.tsbUkonce.Text = "U konce"
        Me.tsbUkonce.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbUkonce.ToolTipText = "Zobrazit věci před koncem záruky."
        '
        'tsbProsle
        '
        Me.tsbProsle.Image = CType(resources.GetObject("tsbProsle.Image"), System.Drawing.Image)
        Me.tsbProsle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbProsle.Margin = New System.Windows.Forms.Padding(5, 1, 5, 0)
        Me.tsbProsle.Name = "tsbProsle"
        Me.tsbProsle.Size = New System.Drawing.Size(43, 53)
        Me.tsbProsle.Text = "Prošlé"
        Me.tsbProsle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbProsle.ToolTipText = "Zobrazit věci s prošlou zárukou."
        '
        'tsbVse
        '
        Me.tsbVse.Image = CType(resources.GetObject("tsbVse.Image"), System.Drawing.Image)
        Me.tsbVse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbVse.Name = "tsbVse"
        Me.tsbVse.Size = New System.Drawing.Size(55, 51)
        Me.tsbVse.Text = "Všechny"
        Me.tsbVse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbVse.ToolTipText = "Zobrazit všechny věci."
        '
        'tsbTisk
        '
        Me.tsbTisk.Image = CType(resources.GetObject("tsbTisk.Image"), System.Drawing.Image)
        Me.tsbTisk.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbTisk.Name = "tsbTisk"
        Me.tsbTisk.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.tsbTisk.Size = New System.Drawing.Size(56, 51)
        Me.tsbTisk.Text = "Tisk"
        Me.tsbTisk.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbTisk.ToolTipText = "Vytisknout seznam věcí."
        '
        'tsbNajit
        '
        Me.tsbNajit.Image = CType(resources.GetObject("tsbNajit.Image"), System.Drawing.Image)
        Me.tsbNajit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNajit.Name = "tsbNajit"
        Me.tsbNajit.Size = New System.Drawing.Size(36, 51)
        Me.tsbNajit.Text = "Najít"
        Me.tsbNajit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbNajit.ToolTipText = "Hledat v seznamu věcí."
        '
        'tsbUpravit
        '
        Me.tsbUpravit.Image = CType(resources.GetObject("tsbUpravit.Image"), System.Drawing.Image)
        Me.tsbUpravit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUpravit.Margin = New System.Windows.Forms.Padding(6, 1, 0, 2)
        Me.tsbUpravit.Name = "tsbUpravit"
        Me.tsbUpravit.Size = New System.Drawing.Size(49, 51)
        Me.tsbUpravit.Text = "Upravit"
        Me.tsbUpravit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbUpravit.ToolTipText = "Přidat/Upravit/Smazat věc."
        '
        'tsbImport
        '
        Me.tsbImport.Image = CType(resources.GetObject("tsbImport.Image"), System.Drawing.Image)
        Me.tsbImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbImport.Margin = New System.Windows.Forms.Padding(20, 1, 0, 2)
        Me.tsbImport.Name = "tsbImport"
        Me.tsbImport.Size = New System.Drawing.Size(47, 51)
        Me.tsbImport.Text = "Import"
        Me.tsbImport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbImport.ToolTipText = "Importovat věci z databáze Záruk."
        '
        'tsbExport
        '
        Me.tsbExport.Image = CType(resources.GetObject("tsbExport.Image"), System.Drawing.Image)
        Me.tsbExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExport.Name = "tsbExport"
        Me.tsbExport.Size = New System.Drawing.Size(44, 51)
        Me.tsbExport.Text = "Export"
        Me.tsbExport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbExport.ToolTipText = "Exportovat věci do RTF souboru."
        '
        'tsbSynch
        '
        Me.tsbSynch.Image = CType(resources.GetObject("tsbSynch.Image"), System.Drawing.Image)
        Me.tsbSynch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSynch.Name = "tsbSynch"
        Me.tsbSynch.Size = New System.Drawing.Size(54, 51)
        Me.tsbSynch.Text = "Synchro"
        Me.tsbSynch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbSynch.ToolTipText = "Nastavení synchronizace pro XML databázi."
        '
        'tsbInfo
        '
        Me.tsbInfo.Image = CType(resources.GetObject("tsbInfo.Image"), System.Drawing.Image)
        Me.tsbInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbInfo.Name = "tsbInfo"
        Me.tsbInfo.Padding = New System.Windows.Forms.Padding(35, 0, 0, 0)
        Me.tsbInfo.Size = New System.Drawing.Size(71, 51)
        Me.tsbInfo.Text = "Info"
        Me.tsbInfo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbInfo.ToolTipText = "Informace o programu."
        '
        'tsbKonec
        '
        Me.tsbKonec.Image = CType(resources.GetObject("tsbKonec.Image"), System.Drawing.Image)
        Me.tsbKonec.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbKonec.Name = "tsbKonec"
        Me.tsbKonec.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.tsbKonec.Size = New System.Drawing.Size(48, 51)
        Me.tsbKonec.Text = "Hlídat"
        Me.tsbKonec.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tsbKonec.ToolTipText = "Hlídat položky se zárukou u konce."
        '
        'cmsUkonce
        '
        Me.cmsUkonce.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.smi1, Me.smi2, Me.smi3})
        Me.cmsUkonce.Name = "cmsUkonce"
        Me.cmsUkonce.Size = New System.Drawing.Size(139, 70)
        '
        'smi1
        '
        Me.smi1.Name = "smi1"
        Me.smi1.Size = New System.Drawing.Size(138, 22)
        Me.smi1.Tag = "1"
        Me.smi1.Text = "Jeden měsíc"
        '
        'smi2
        '
        Me.smi2.Name = "smi2"
        Me.smi2.Size = New System.Drawing.Size(138, 22)
        Me.smi2.Tag = "2"
        Me.smi2.Text = "Dva měsíce"
        '
        'smi3
        '
        Me.smi3.Name = "smi3"
        Me.smi3.Size = New System.Drawing.Size(138, 22)
        Me.smi3.Tag = "3"
        Me.smi3.Text = "Tři měsíce"
        '
        'myPrintDialog
        '
        Me.myPrintDialog.UseEXDialog = True
        '
        'NotifyIcon
        '
        Me.NotifyIcon.ContextMenuStrip = Me.cmsSystray
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        Me.NotifyIcon.Text = "Zaruky"
        '
        'cmsSystray
        '
        Me.cmsSystray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miOpen, Me.miKonec, Me.tss1, Me.miWatch})
        Me.cmsSystray.Name = "cmsSystray"
        Me.cmsSystray.Size = New System.Drawing.Size(165, 76)
        '
        'miOpen
        '
        Me.miOpen.Name = "miOpen"
        Me.miOpen.Size = New System.Drawing.Size(164, 22)
        Me.miOpen.Text = "Otevřít v okně"
        '
        'miKonec
        '
        Me.miKonec.Name = "miKonec"
        Me.miKonec.Size = New System.Drawing.Size(164, 22)
        Me.miKonec.Text = "Ukončit program"
        '
        'tss1
        '
        Me.tss1.Name = "tss1"
        Me.tss1.Size = New System.Drawing.Size(161, 6)
        '
        'miWatch
        '
        Me.miWatch.Name = "miWatch"
        Me.miWatch.Size = New System.Drawing.Size(164, 22)
        Me.miWatch.Text = "Hlídání záruk"
        '
        'timKontrola
        '
        Me.timKontrola.Interval = 300000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(754, 366)
        Me.Controls.Add(Me.sbr)
        Me.Controls.Add(Me.lvwZaruky)
        Me.Controls.Add(Me.ToolStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(510, 200)
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Záruky"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.sbpDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsTotal.ResumeLayout(False)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpJmeno, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpPrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.cmsUkonce.ResumeLayout(False)
        Me.cmsSystray.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents sbpDate As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbr As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpJmeno As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpAll As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpPrice As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents chdMesic As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDen As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCena As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdRok As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwZaruky As System.Windows.Forms.ListView
    Friend WithEvents chdVec As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSerNum As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdNakup As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdZaruka As System.Windows.Forms.ColumnHeader
    Friend WithEvents timNORNENEX As System.Windows.Forms.Timer
    Friend WithEvents chdOptio1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdOptio2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdOptio3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdFaktura As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDodavatel As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbNeprosle As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbProsle As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbTisk As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbNajit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbUpravit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbKonec As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbUkonce As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmsUkonce As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents smi1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents smi2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents smi3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents myPrintDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents chdID As System.Windows.Forms.ColumnHeader
    Friend WithEvents tsbSynch As System.Windows.Forms.ToolStripButton
    Friend WithEvents threadSynch As System.ComponentModel.BackgroundWorker
    Friend WithEvents threadUpload As System.ComponentModel.BackgroundWorker
    Friend WithEvents ddbDBase As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents threadUpdate As System.ComponentModel.BackgroundWorker
    Friend WithEvents chdProdej As System.Windows.Forms.ColumnHeader
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmsSystray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miWatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tss1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miKonec As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents timKontrola As System.Windows.Forms.Timer
    Friend WithEvents chdPriloha As System.Windows.Forms.ColumnHeader
    Friend WithEvents tsbVse As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmsTotal As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miNakup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miProdej As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miCelkem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chdCenaOpt As System.Windows.Forms.ColumnHeader
End Class
