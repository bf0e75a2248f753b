' Keeps a register of warranty records in a SQL Server Compact file and shows them in a list view,
' one category at a time or all together, filtered by how close each warranty is to its end. Load
' resolves the settings, database and attachment paths. Shown backs up, opens or creates the
' database through checkSDFConn, fills CeDatabaze1 and CeZaruky1, and builds the list through
' proLoadDatabaze and proLoadListView. Import, remote download with merge, and remote upload each
' run on a BackgroundWorker. ThreadVal carries their text and counts, areFrozen and
' proFreezeServices keep the user from starting a second job, and SaveCompleted, Synchronized and
' wasClose decide whether closing must first upload. The tray icon and timKontrola give a daily
' watch that restores the window when unmarked items near their end.
Option Explicit On
Imports System.IO
Imports System.Data.SqlServerCe
Imports System.ComponentModel

Public Class frmMain

#Region "Main main deklarace"

    ''' <summary>
    ''' Tooltip shown by lvwZaruky_ItemChecked beside the ID column when an item's check box is
    ''' clicked.
    ''' </summary>
    Private TT As New ToolTip
    ''' <summary>
    ''' Opened under the name "NORNENEX" in Load and polled by timNORNENEX; the exact text
    ''' "NORNENEX:Zaruky:EXIT" found there closes this window.
    ''' </summary>
    Private ZJShareMem As New SharedMemory

    ''' <summary>
    ''' Set once at load from whether a default printer exists; proLoadListView enables the print
    ''' button only when this is true and items are listed.
    ''' </summary>
    Private isPrinter As Boolean
    ''' <summary>
    ''' True when the Run registry value points at this executable with "-win"; while true, leaving
    ''' the window minimized switches the watch back on.
    ''' </summary>
    Private isHlidat As Boolean
    ''' <summary>
    ''' Set when the first close attempt starts an upload, so the upload's completion handler calls
    ''' Close again and that second FormClosing skips the upload.
    ''' </summary>
    Private wasClose As Boolean
    ''' <summary>
    ''' True while an import, download or upload worker runs; OpenUdaje, doUpload and
    ''' proAskSynchronize refuse to start anything while it is set.
    ''' </summary>
    Private areFrozen As Boolean
    ''' <summary>
    ''' True while proLoadDatabaze rebuilds the list, so ItemChecked events raised by filling the
    ''' items do not write Oznacil back to the database.
    ''' </summary>
    Private offChecked As Boolean

    ''' <summary>
    ''' Last text searched for; Find offers it again as the default answer.
    ''' </summary>
    Private Hledat As String
    ''' <summary>
    ''' MeCaption is the plain window title, to which status suffixes are appended; JmenoLast is the
    ''' category whose column order is on screen and is saved by UpdateDatabazePositions before
    ''' another category is shown.
    ''' </summary>
    Private MeCaption, JmenoLast As String
    ''' <summary>
    ''' Password that opened the main database; it is reused to open the import and remote copies,
    ''' which are expected to share it.
    ''' </summary>
    Private MainPass As String

    ''' <summary>
    ''' Holds every warranty row of the main database; dvZaruky below is a view over it restricted
    ''' to the chosen category.
    ''' </summary>
    Private CeZaruky1 As New ceZaruky
    Private dvZaruky As DataView
    ''' <summary>
    ''' Day of the last daily check. Load sets it to yesterday on a normal start, so the first timer
    ''' tick that finds unmarked items restores the window; with "-win" it stays today and the
    ''' window stays hidden that day.
    ''' </summary>
    Private KontrolaDnes As Date = Today

    ''' <summary>
    ''' Purchase and sale totals of the listed items, summed in proLoadListView; ShowTotal shows one
    ''' of them or their difference.
    ''' </summary>
    Private scTotal As CenyCelkem
    Structure CenyCelkem
        Dim Nakup As Decimal
        Dim Prodej As Decimal
    End Structure

    ''' <summary>
    ''' checkSDFConn replaces SdfConnection with the connection that passed its checks and points
    ''' all three adapters at it, so these instances are only the starting values.
    ''' </summary>
    Public SdfConnection As New SqlCeConnection
    Public SdfConn2 As New SqlCeConnection
    Public AdapterSecurity As New ceSecurityTableAdapters.SecurityTableAdapter
    Public AdapterDatabaze As New ceDatabazeTableAdapters.DatabazeTableAdapter
    Public AdapterZaruky As New ceZarukyTableAdapters.ZarukyTableAdapter

    ''' <summary>
    ''' Made when an .mdb file is imported: Mono's OleDbConnection constructor throws.
    ''' </summary>
    Private OleConnection As OleDb.OleDbConnection
    ''' <summary>
    ''' Used both to validate an .mdf file in checkSQLConn and to read its Zaruky table in
    ''' threadUpdate_DoWork; its connection string is rebuilt for each file.
    ''' </summary>
    Private MdfConnection As New SqlClient.SqlConnection

    ''' <summary>
    ''' NewBuild is the schema build written into new databases and the target of proUpdateDatabase.
    ''' Raising it needs a new "If iBuild &lt; n" block there.
    ''' </summary>
    Private Const NewBuild As Integer = 3
    ''' <summary>
    ''' Flipped on every column click, so clicking the same column again reverses the order.
    ''' </summary>
    Private SortAscending As Boolean = True
    ''' <summary>
    ''' Line is the list index of the first item for the next printed page, and Pages counts the
    ''' pages produced so far; Tisk resets both before each print job.
    ''' </summary>
    Private Line As Integer
    Private Pages As Integer

#End Region

#Region "Main směrování"

    '-actions-----

#Region "Form"

    Private Sub frmMain_Activated(ByVal sender As Object, _
                ByVal e As EventArgs) _
            Handles Me.Activated
        ' The list's Tag is cleared on activation and set to "updating" in Deactivate.
        lvwZaruky.Tag = ""
        ' Started minimized to the tray (-win), the check timer runs. Mono maps the window normal
        ' all the same; once it is activated it goes back to the tray.
        If Me.timKontrola.Enabled And Me.WindowState = FormWindowState.Normal Then
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    Private Sub frmMain_Deactivate(ByVal sender As Object, _
                ByVal e As EventArgs) _
            Handles Me.Deactivate
        lvwZaruky.Tag = "updating"
        ' Leaving the window while it is minimized and watching is on turns the watch back on:
        ' hidden from the taskbar, check timer running.
        If isHlidat And Me.WindowState = FormWindowState.Minimized Then
            proKontrola(True)
        End If
    End Sub

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        ' Mono raises Load again when ShowInTaskbar recreates the window handle; it runs once.
        Static Loaded As Boolean
        If Loaded Then Exit Sub
        Loaded = True
        ' Mono lays the docked list over the status bar and draws it on top unless the list is
        ' docked last, in front.
        lvwZaruky.BringToFront()
        ' Only the first argument is examined; the autostart value written by proChangeAutoStart
        ' passes "-win".
        Dim CommandLineStr As String = ""
        Dim CmdLine() As String = Environment.GetCommandLineArgs()
        If UBound(CmdLine) > 0 Then
            CommandLineStr = CmdLine(1)
        End If

        ' A normal start shows the window at once and stops the watch timer; "-win" leaves the
        ' window as it starts and the timer as Shown sets it.
        If CommandLineStr <> "-win" Then
            KontrolaDnes = DateAdd(DateInterval.Day, -1, Today)
            proKontrola(False)
        End If

        'varianty
        Dim FileVI As FileVersionInfo = FileVersionInfo.GetVersionInfo( _
            System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' The title is built from the file version, for example version 2.1.5 gives "Záruky
        ' 2.1.5", and is kept in MeCaption as the base for every later title.
        Me.Text = "Záruky " & FileVI.FileMajorPart & "." & _
            FileVI.FileMinorPart & "." & FileVI.FileBuildPart
        MeCaption = Me.Text
        FileVI = Nothing
        '--

        sbpDate.Text = Now.ToShortDateString

        ' PrinterSettings of a new dialog reports whether a default printer is set.
        isPrinter = New PrintDialog().PrinterSettings.IsDefaultPrinter

        ' The tests run in order and a later match overrides an earlier one, so a name containing
        ' both "XP" and "7" ends as "7". WinName picks the settings and database folders and the
        ' form of the SQL Server connection string.
        Dim strOSname As String = My.Computer.Info.OSFullName
        If strOSname.Contains("98") Then
            WinName = "98"
        End If
        If strOSname.Contains("2000") Then
            WinName = "2000"
        End If
        If strOSname.Contains("Me") Then
            WinName = "Me"
        End If
        If strOSname.Contains("XP") Then
            WinName = "XP"
        End If
        If strOSname.Contains("Vista") Then
            WinName = "Vista"
        End If
        If strOSname.Contains("7") Then
            WinName = "7"
        End If
        strOSname = Nothing
        '--

        'SQL Server express
        Dim ret() As String = clsNGSRegistry.QueryRegNames(4, "SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\SQL")
        If IsNothing(ret(0)) Then
            ret = clsNGSRegistry.QueryRegNames(4, "SOFTWARE\Wow6432Node\Microsoft\Microsoft SQL Server\Instance Names\SQL")
            If IsNothing(ret(0)) Then
                ReDim ret(0)
                ret(0) = ""
            End If
        End If
        SQLInstanceName = ret(0)
        If IsNothing(SQLInstanceName) Then
            SQLInstanceName = ""
        End If
        ''--

        'Setting
        INIpath = GetPath(Application.ExecutablePath) & "\ZarukySet.xml"
        ' Settings are read from beside the executable if the file is there. Otherwise, on XP,
        ' Vista and 7, they come from ApplicationData\ObvoZo, which is created if missing.
        If Not IsFile(INIpath) Then
            If (WinName = "7" Or WinName = "Vista" Or WinName = "XP") Then
                INIpath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ObvoZo\"
                If Not IsFolder(INIpath) Then
                    System.IO.Directory.CreateDirectory(INIpath)
                End If
                INIpath = INIpath & "\ZarukySet.xml"
            End If
        End If

        ' Without a settings file a single default row is added; the code everywhere reads
        ' Setting(0) and relies on exactly one row existing.
        If IsFile(INIpath) Then
            dsSet.ReadXml(INIpath)
        Else
            dsSet.Setting.AddSettingRow(dsSet.Setting.NewSettingRow)
        End If
        With dsSet.Setting(0)
            Me.Width = .FormWidth
            Me.Height = .FormHeight
            ' Applies the stored month count for "U konce" and marks the matching item of its
            ' menu.
            proMesicu(dsSet.Setting(0).DoKonce)
        End With     '--

        'databáze
        SDFpath = GetPath(Application.ExecutablePath) & "\zaruky.sdf"
        REMpath = GetPath(Application.ExecutablePath) & "\ZarukyRem.sdf"
        ATTpath = GetPath(Application.ExecutablePath) & "\prilohy zaruk\"
        ' The database, its remote copy and the attachment folder stay together, either beside the
        ' executable or in Documents\ObvoZo.
        If Not IsFile(SDFpath) Then
            If (WinName = "7" Or WinName = "Vista" Or WinName = "XP") Then
                SDFpath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\ObvoZo"
                If Not IsFolder(SDFpath) Then
                    System.IO.Directory.CreateDirectory(SDFpath)
                End If
                REMpath = SDFpath & "\ZarukyRem.sdf"
                ATTpath = SDFpath & "\prilohy zaruk\"
                SDFpath = SDFpath & "\zaruky.sdf"
            End If
        End If
        '--adresář příloh
        If Not IsFolder(ATTpath) Then
            System.IO.Directory.CreateDirectory(ATTpath)
        End If
        '--

        isHlidat = getAutoStart()
        tsbKonec.Checked = isHlidat

        'share memory
        ZJShareMem.Open("NORNENEX")
        timNORNENEX.Enabled = True
        '--

    End Sub

    ''' <summary>
    ''' Reads the serial number of drive C and compares it with each comma-separated entry of the
    ''' second "#"-separated field of the decrypted resource text; a match returns True. Without
    ''' one, the window is shown, the user may send a request by email, falling back to the
    ''' clipboard when no mail client opens, and False is returned so Shown closes the form.
    ''' </summary>
    Private Function CheckHDSerNum() As Boolean
        Dim HDSerNum As String = GetHarddiskSerialNumber("C")
        Dim sRegTextDecrypted As String
        Dim sRegText, sRegTextSplit(), sArReg() As String

        Dim se As New StringEncryption("<registration-key>")
        sRegTextDecrypted = se.Decrypt(ResourceToString("textReg"))
        sRegTextSplit = Split(sRegTextDecrypted, "#")
        sArReg = Split(sRegTextSplit(1), ",")
        For Each sRegText In sArReg
            If sRegText = HDSerNum Then
                Return True
            End If
        Next
        proKontrola(False)
        If MessageBox.Show("Donation verze programu není registrována pro váš počítač." & vbNewLine & _
                "Program bude ukončen." & vbNewLine & _
                "Chcete nyní odeslat žádost o program autoru tohoto softwaru?", _
                Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then

            Try
                OpenDefault(RegEmailString)
            Catch
                Clipboard.SetText(RegEmailString)
                MessageBox.Show("Není nastaven výchozí emailový klient v systému." & vbNewLine & vbNewLine & _
                    "Obsah emailu byl zkopírován do schránky windowsu." & vbNewLine & _
                    "Informace do Vámi vytvořeného emailu vložíte CTRL + V.", _
                    "Zaslání emailu", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End If
        Return False
    End Function

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Lets the window paint before the blocking backup and database work below.
        Application.DoEvents()

        ' Only Verze 4 requires the drive serial check; any other value skips it.
        If Verze = 4 Then
            If Not Me.CheckHDSerNum Then
                Close()
                Exit Sub
            End If
        End If

        If IsFile(SDFpath) Then

            ' A daily backup runs only outside Verze 1, with local backup enabled, when the folder
            ' exists and the archive's last write date is not today. A missing archive reports a
            ' last write time far in the past, so it counts as not today.
            If Verze <> 1 AndAlso dsSet.Setting(0).UseLocal Then
                If IsFolder(dsSet.Setting(0).LocalPath) Then
                    Dim fi As System.IO.FileInfo = New System.IO.FileInfo(dsSet.Setting(0).LocalPath & "\zaruky.sdf.zip")

                    If fi.LastWriteTime.Date <> Today Then
                        proShowInfo("Probíhá zálohování záruk")
                        ToolStrip.Enabled = False
                        ' The database backup runs on a thread but Join waits for it, so the
                        ' archive is complete before the database is opened below. The attachment
                        ' copy is not joined and keeps running in the background.
                        Dim thr As Threading.Thread = New Threading.Thread(AddressOf Backup)
                        thr.Start()
                        thr.Join()
                        If dsSet.Setting(0).BackupAttach Then
                            thr = New Threading.Thread(AddressOf BackupAttachment)
                            thr.Start()
                        End If
                        ToolStrip.Enabled = True
                    End If
                End If
            End If

        Else
            ' Without a database file a new one is created, which asks the user for a password.
            proCreateSDFDatabase(SDFpath)
        End If

        ' With SetAdapters True the adapters are bound to the opened file and an older schema is
        ' upgraded; on failure checkSDFConn has already shown the error and closed the form.
        If checkSDFConn(SDFpath, True) Then
            AdapterDatabaze.Fill(CeDatabaze1.Databaze)
            proLoadDatabazeData()
            proLoadDatabaze()

            Me.NotifyIcon.Visible = True
            ' The watch timer is started here only when the program came up minimized with the
            ' watch on, that is from autostart.
            If isHlidat And Me.WindowState = FormWindowState.Minimized Then
                Me.timKontrola.Enabled = True
            End If
            ' The remote download and merge start last, once the local data are on screen.
            proAskSynchronize()
        End If

        LicenceChanged = True

    End Sub

#End Region

#Region "BackupAttachment"

    ''' <summary>
    ''' Disables editing, category switching, import and remote merging while a worker runs, and
    ''' hides the list check boxes. Verze 1 never shows check boxes.
    ''' </summary>
    Private Sub proFreezeServices(ByVal Activate As Boolean)
        areFrozen = Activate
        lvwZaruky.CheckBoxes = Not (Verze = 1 Or Activate)
        ddbDBase.Enabled = Not Activate
        tsbUpravit.Enabled = Not Activate
        tsbImport.Enabled = Not Activate
        tsbSynch.Enabled = Not Activate

        ' Repaints the disabled controls before the caller starts its worker.
        Application.DoEvents()
    End Sub

    Private Sub Backup()
        ' Packs the current database file into the local backup folder, replacing the previous
        ' day's archive.
        CompressFile(SDFpath, dsSet.Setting(0).LocalPath & "\zaruky.sdf.zip")
    End Sub

    ''' <summary>
    ''' Copies each file of the attachment folder to "prilohy zaruk" under the backup folder,
    ''' skipping files already there with the same name and length, so unchanged attachments are not
    ''' copied again. A failure on one file is caught and the loop goes on to the next.
    ''' </summary>
    Private Sub BackupAttachment()
        ''backup přeložených příloh
        Dim diLocal As New System.IO.DirectoryInfo(dsSet.Setting(0).LocalPath & _
            "\prilohy zaruk")
        If Not (diLocal.Exists) Then
            diLocal.Create()
        End If

        Dim diSDF As New System.IO.DirectoryInfo(ATTpath)

        Dim backup As Boolean
        Dim backupFi, localFi As System.IO.FileInfo

        For Each backupFi In diSDF.GetFiles()
            backup = True
            Try
                'Vytvoření instance se souborem
                localFi = New System.IO.FileInfo(diLocal.FullName & "\" _
                    & backupFi.Name)
                ' Same length counts as unchanged; a file changed without changing its size is not
                ' copied again.
                If (localFi.Exists) AndAlso (localFi.Length = backupFi.Length) Then
                    backup = False
                End If
                If backup Then backupFi.CopyTo(localFi.FullName, True)
            Catch ex As Exception


            End Try

        Next
    End Sub

#End Region

#Region "Formclosing"

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
            Handles Me.FormClosing
        ' A running upload blocks closing; its completion handler calls Close again when wasClose
        ' is set.
        If threadUpload.IsBusy Then
            e.Cancel = True
            Exit Sub
        End If

        Dim dsR As dsSetting.SettingRow = dsSet.Setting(0)

        ' Size is stored only in the Normal state, so a minimized or maximized window does not
        ' overwrite the remembered size.
        If Me.WindowState = FormWindowState.Normal Then
            dsR.FormWidth = Me.Width
            dsR.FormHeight = Me.Height
        End If
        dsR = Nothing

        ' Settings are written on every close attempt, including the one that only starts an
        ' upload.
        dsSet.WriteXml(INIpath)

        ' The second pass, after the upload finished, or a state with nothing left to upload, lets
        ' the form close without further work.
        If SaveCompleted Or wasClose Then
            Exit Sub
        End If

        ' Column order is saved and the connection closed before the upload worker zips the
        ' database file.
        UpdateDatabazePositions()
        If SdfConnection.State <> ConnectionState.Closed Then
            SdfConnection.Close()
        End If

        ' wasClose is set before doUpload: when an upload starts, this close is cancelled and the
        ' completion handler closes again, and the check above then lets it through.
        wasClose = True
        If doUpload() Then
            e.Cancel = True
        End If

    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
            Handles Me.FormClosed
        ' Under Mono a tray icon still shown after a balloon tip crashes the process at its end.
        NotifyIcon.Visible = False
        Try
            ' Only files are counted; the folder is removed when it holds none, and any error,
            ' such as a remaining subfolder, is caught and ignored.
            If System.IO.Directory.GetFiles(ATTpath).GetUpperBound(0) = -1 Then
                System.IO.Directory.Delete(ATTpath)
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Uploading"

    ''' <summary>
    ''' Returns True only when it has started an upload, which FormClosing uses to cancel the close.
    ''' An upload needs a non-Verze 1 program, network saving on and unsaved changes (SaveCompleted
    ''' False).
    ''' </summary>
    Private Function doUpload() As Boolean
        If Verze <> 1 And dsSet.Setting(0).UseNetwork And Not SaveCompleted Then

            Dim allowToUpdate As Boolean = True

            ' Without a successful download and merge at start the upload could overwrite remote
            ' changes. When minimized it is skipped silently, otherwise the user chooses whether
            ' to skip it.
            If Not Synchronized Then
                If Me.WindowState = FormWindowState.Minimized Then
                    allowToUpdate = False
                Else
                    If MessageBox.Show("Při startu nebyla provedena vzdálená synchronizace." & vbNewLine _
                        & "Chcete uložení na vzdálený server vynechat?", "Vzdálené ukládání", MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question) = DialogResult.Yes Then
                        allowToUpdate = False
                    End If
                End If
            End If

            ' areFrozen keeps a second worker from starting while another runs.
            If allowToUpdate And Not areFrozen Then
                proShowInfo("Probíhá vzdálené ukládání")
                proFreezeServices(True)
                threadUpload.RunWorkerAsync()
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub threadUpload_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles threadUpload.DoWork
        ' Packs the database into a temporary archive, which is the file sent to the server.
        Dim TempArchive As String = My.Computer.FileSystem.SpecialDirectories.Temp & "/Zaruky.sdf.zip"

        CompressFile(SDFpath, TempArchive)

        With dsSet.Setting(0)

            ' ConnString is split on "/": the last part is the remote file name and every other
            ' part except the server name is entered as a directory in turn. For "srv/zal/db.zip"
            ' with FTPserver "srv" the worker enters "zal" and writes "db.zip".
            Dim RemoteArr() As String = Split(.ConnString, "/")
            RemoteXmlName = RemoteArr(UBound(RemoteArr))
            Dim NewKFTP As New KFTP()
            NewKFTP.CloseConnection()
            Try
                ' The stored FTP password is kept encrypted in the settings and decrypted with
                ' Passport only for this connection.
                Dim se As New StringEncryption(Passport)
                Dim decryptPass As String = se.Decrypt(.Password)

                ' ConnType 1 selects an active connection, any other value a passive one.
                If NewKFTP.ConnectToServer(.FTPserver, .ConnPort, If(.ConnType = 1, KFTP.ConnectionModes.Active, _
                    KFTP.ConnectionModes.Passive), .Username, decryptPass) Then

                    For Each val As String In RemoteArr
                        If val <> .FTPserver And val <> RemoteXmlName Then
                            If Not NewKFTP.SetWorkingDir(val) Then
                                ' An empty message makes the catch below report the generic upload
                                ' failure text.
                                Throw New Exception("")
                            End If
                        End If
                    Next

                Else
                    Throw New Exception("")
                End If

                ' The old remote file is deleted first and the new archive put under the same
                ' name. Only a successful put sets SaveCompleted.
                NewKFTP.DeleteFile(RemoteXmlName)

                If Not NewKFTP.PutFile(TempArchive, RemoteXmlName) Then
                    Throw New Exception("")
                End If
                SaveCompleted = True

            Catch ex As Exception
                ' The error text is handed to the completion handler through ThreadVal, since the
                ' worker must not show dialogs.
                ThreadVal.Text = IIf(ex.Message = "", "Vzdálené uložení databáze se nezdařilo.", ex.Message)
            End Try
            NewKFTP.CloseConnection()

        End With

    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the upload; success stores SaveCompleted in the settings file,
    ''' and failure is reported as a balloon when minimized or as a question otherwise.
    ''' </summary>
    Private Sub threadUpload_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
            Handles threadUpload.RunWorkerCompleted
        proFreezeServices(False)

        If SaveCompleted Then
            dsSet.WriteXml(INIpath)
            proShowInfo("Uloženo vzdáleně")
        ElseIf Me.WindowState = FormWindowState.Minimized Then
            Me.NotifyIcon.ShowBalloonTip(1000, "Neuloženo", ThreadVal.Text, _
                ToolTipIcon.Error)
        Else
            Me.Text = MeCaption & " -neuloženo)"
            If MessageBox.Show(ThreadVal.Text & vbNewLine & _
                    "Chcete přejít do nastavení ukládání?", "Vzdálené ukládání", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim fs As New frmSynch
                fs.ShowDialog(Me)
                ' Choosing the settings dialog clears wasClose and returns, so the form stays open
                ' instead of finishing the close.
                wasClose = False
                Exit Sub
            End If
        End If
        ' An upload started by closing the form ends by closing it; the second pass through
        ' FormClosing then skips the upload.
        If wasClose Then
            Me.Close()
        End If
    End Sub

#End Region

#Region "timNORNENEX"

    Private Sub timNORNENEX_Tick(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles timNORNENEX.Tick
        ' The timer is stopped during the check and started again only after it, so ticks never
        ' overlap. An exception leaves it stopped for good.
        timNORNENEX.Enabled = False
        Try
            If ZJShareMem.DataExists Then
                If ZJShareMem.Peek = "NORNENEX:Zaruky:EXIT" Then
                    ' If Close itself fails, End terminates the process so an external exit
                    ' request is always obeyed.
                    Try
                        Me.Close()
                    Catch
                        End
                    End Try
                End If
            End If
        Catch
            Exit Sub
        End Try
        '--
        timNORNENEX.Enabled = True
    End Sub

#End Region

#End Region

#Region "Main další funkce"

#Region "Connections"

    ''' <summary>
    ''' Closes the main connection first, because the main file may be about to be opened or created
    ''' again. An empty path means the main database file.
    ''' </summary>
    Private Function createSDFConnString(ByVal dbPath As String, Optional ByVal dbPass As String = "") As String
        If SdfConnection.State <> ConnectionState.Closed Then
            SdfConnection.Close()
        End If
        If dbPath = "" Then
            dbPath = SDFpath
        End If

        ' Autoshrink starts at 40 percent free space when the file is uploaded, keeping the
        ' archive smaller, and at 80 percent otherwise.
        Dim AutoShrinkThreshold As String = IIf(Verze <> 1 And dsSet.Setting(0).UseNetwork, "40", "80")

        ' The password given to the engine is a fixed prefix joined with the user's password, so
        ' the same rule must be used for every file this program creates or opens.
        Dim Str As String = String.Format("Autoshrink Threshold=" & AutoShrinkThreshold & "; DataSource=""{0}""; " _
            & "Password=""{1}""", dbPath, "<database-password-prefix>" & dbPass)
        Return Str
    End Function

    ''' <summary>
    ''' Tests a database by reading its Security row through a new connection. For the main file
    ''' (SetAdapters True) it keeps the connection, binds the adapters, remembers the password and
    ''' upgrades the schema or records the open. For an import or remote copy it refuses files that
    ''' look expired. Password failures are retried with a new password, and each other failure
    ''' shows the error and returns False.
    ''' </summary>
    Private Function checkSDFConn(ByVal SDFfrom As String, ByVal SetAdapters As Boolean, _
            Optional ByVal dbPass As String = "") As Boolean
        SdfConn2 = New SqlCeConnection(createSDFConnString(SDFfrom, dbPass))

        Dim AdapterSec2 As New ceSecurityTableAdapters.SecurityTableAdapter
        AdapterSec2.Connection = SdfConn2
        Dim CeSecurity1 As New ceSecurity

        Try
            AdapterSec2.Fill(CeSecurity1.Security)
            With CeSecurity1.Security(0)

                'pomocná a přenastavení adapterů v hlavní kopii db
                If SetAdapters Then
                    ' MainPass is set before proUpdateDatabase so later opens of other copies use
                    ' the same password.
                    MainPass = dbPass
                    SdfConnection = SdfConn2
                    AdapterSecurity.Connection = SdfConn2
                    AdapterDatabaze.Connection = SdfConn2
                    AdapterZaruky.Connection = SdfConn2

                    ' A database below NewBuild is upgraded in place by proUpdateDatabase.
                    If .Build < NewBuild Then
                        proUpdateDatabase(.Build)
                    Else
                        ' An up-to-date file still passes through proUpdateSecurity, with no added
                        ' changes and no new build.
                        proUpdateSecurity(0, 0)
                    End If

                Else

                    ' A copy is rejected when it has over 100 recorded changes, was modified over
                    ' two months after creation or more than a day before it, or was created over
                    ' two months ago. For example a file created on 1 January and opened on 5
                    ' March is refused. Verze 4 accepts any of these.
                    If .Mods > 100 Or _
                        .Vytvoreno.AddMonths(2) < .Upraveno Or _
                        .Vytvoreno.AddDays(-1) > .Upraveno Or _
                        .Vytvoreno.AddMonths(2) < Now Then
                        If Verze <> 4 Then
                            Throw New Exception("Vybraná databáze je prošlá.")
                        End If
                    End If
                End If
                '--
            End With
            CeSecurity1.Dispose()
            AdapterSec2.Dispose()
        Catch ex As Exception

            If SdfConn2.State <> ConnectionState.Closed Then
                SdfConn2.Close()
            End If

            ' An error with Err.Number 5 is handled as a failed password. The user is asked when
            ' no password is stored or one was already used, otherwise the stored one is
            ' decrypted, and the whole check is repeated with the new password.
            If Err.Number = 5 Then
                With dsSet.Setting(0)
                    If .IsHesloNull Or MainPass <> "" Then
                        Dim fr As New frmDialog
                        fr.ShowDialog()
                        dbPass = fr.Heslo
                        fr.Dispose()
                    Else
                        Dim se As New StringEncryption(Passport)
                        dbPass = se.Decrypt(.Heslo)
                        MainPass = dbPass
                    End If

                    ' An empty answer ends the retries and falls through to the error message
                    ' below.
                    If dbPass <> "" Then
                        Return checkSDFConn(SDFfrom, SetAdapters, dbPass)
                    End If
                End With
            End If

            Dim ErrStr As String = "Error num." & Err.Number & " in " & MeCaption
            ' A main database that cannot be opened ends the program; SaveCompleted is set so the
            ' close does not try to upload it.
            If SetAdapters Then
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & _
                    "Program bude ukončen.", ErrStr, MessageBoxButtons.OK, MessageBoxIcon.Error)
                SaveCompleted = True
                Me.Close()
            Else
                MessageBox.Show(ex.Message & vbNewLine & vbNewLine & _
                    "Databáze nebude načtena.", ErrStr, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return False

        End Try
        Return True

    End Function

    ''' <summary>
    ''' Accepts an XML file only when it reads into the dsZaruky schema and its Zaruky table has at
    ''' least one row; the data are read again by the import worker.
    ''' </summary>
    Private Function checkXMLConn(ByVal XMLfrom As String, Optional ByVal Conn12 As Integer = 1) As Boolean
        Dim dsOld As New dsZaruky
        Dim RowOld As dsZaruky.ZarukyRow
        Try
            ' A file that cannot be read, or whose Zaruky table has no first row, is rejected.
            dsOld.ReadXml(XMLfrom)
            RowOld = dsOld.Zaruky(0)

        Catch ex As Exception
            dsOld.Dispose()
            MessageBox.Show("Error-" & Err.Number & "- " & ex.Message & vbNewLine & _
                vbNewLine & "Toto není databáze programu Záruky nebo je poškozena.", _
                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        dsOld.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' Opens and closes the .mdb file to test it; the connection object stays set for
    ''' threadUpdate_DoWork to read from.
    ''' </summary>
    Private Function checkOLEConn(ByVal MDBfrom As String) As Boolean
        If OleConnection Is Nothing Then OleConnection = New OleDb.OleDbConnection
        OleConnection.ConnectionString = _
            "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & MDBfrom
        Try
            OleConnection.Open()
            OleConnection.Close()
        Catch ex As Exception
            If OleConnection.State <> ConnectionState.Closed Then
                OleConnection.Close()
            End If
            '64bit.OS
            If ex.Message.Contains("Jet.OLEDB") Then
                MessageBox.Show("Databáze: " & MDBfrom & _
                    vbNewLine & vbNewLine & ex.Message & " (64bitové systémy nepodporují rozhraní Jet.OLEDB)", _
                    Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            '--
            MessageBox.Show("Error:" & Err.Number & ": " & ex.Message, Me.Text, _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' On Windows 2000 to 7 the file is attached to a user instance; on other systems the path is
    ''' used as the catalog name with SSPI. An empty path yields a connection to the server instance
    ''' alone.
    ''' </summary>
    Private Function createSQLConnString(Optional ByVal dbPath As String = "") As String
        If MdfConnection.State <> ConnectionState.Closed Then
            MdfConnection.Close()
        End If

        Dim ConnStr As String
        If WinName = "7" Or WinName = "Vista" Or WinName = "XP" _
                Or WinName = "2000" Then
            ConnStr = "Data Source=.\" & SQLInstanceName & IIf(dbPath = "", "", ";AttachDbFilename=" & dbPath) _
                & ";Integrated Security=True;User Instance=True;"
        Else
            ConnStr = "Data Source=.\" & SQLInstanceName & IIf(dbPath = "", "", ";Initial Catalog=" & dbPath) _
                & ";Integrated Security=SSPI;"
        End If
        Return ConnStr

    End Function

    ''' <summary>
    ''' Validates an .mdf file by reading the first Setting row; columns 2 and 3 must read as dates,
    ''' otherwise the file is rejected as not a Záruky database.
    ''' </summary>
    Private Function checkSQLConn(ByVal MDFfrom As String) As Boolean
        MdfConnection.ConnectionString = createSQLConnString(MDFfrom)

        Dim MsCmd As New SqlClient.SqlCommand( _
            "SELECT * FROM Setting", MdfConnection)


        Dim rs As SqlClient.SqlDataReader
        Dim VytvorenoAPI, UpravenoAPI As Date
        Try
            MdfConnection.Open()
            rs = MsCmd.ExecuteReader()
            rs.Read()
            VytvorenoAPI = rs.GetDateTime(2)
            UpravenoAPI = rs.GetDateTime(3)
            rs.Close()
            MdfConnection.Close()

        Catch ex As Exception
            If MdfConnection.State <> ConnectionState.Closed Then
                MdfConnection.Close()
            End If
            MessageBox.Show("Error-" & Err.Number & "- " & ex.Message & vbNewLine & _
                vbNewLine & "Toto není databáze programu Záruky nebo je poškozena.", _
                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Return True
    End Function

#End Region

#Region "SQLcommands"

    Private Sub proCreateSDFDatabase(ByVal dbPath As String)
        ' Shows the window and stops the watch, since the user is about to be asked for a
        ' password.
        proKontrola(False)
        ' An existing file at the path is deleted first; if that fails, nothing is created.
        If Not KillFile(dbPath, True) Then
            Exit Sub
        End If

        Dim msg, defaultValue As String
        msg = "Chcete-li zamezit přístup do vytvářené databáze" & vbNewLine _
            & "komukoliv, máte možnost nyní nastavit heslo." & vbNewLine _
                & "Mějte prosím na paměťi, že pokud ho zapomenete," & vbNewLine _
                & "k datům už se nikdo nikdy nedostane, zejména Vy." & vbNewLine _
            & "Zvolené heslo k databázi nepůjde později změnit."
        defaultValue = ""

        Dim dbPassword As String = InputBox(msg, "Heslo databáze", defaultValue)

        Dim CreateConnStr As String = createSDFConnString(dbPath, dbPassword)

        Dim SqlEngine As SqlCeEngine = New SqlCeEngine(CreateConnStr)
        ' The engine creates the file with the same connection string that opens it, so the
        ' password rule of createSDFConnString applies from the start.
        SqlEngine.CreateDatabase()

        Dim CreateConn As SqlCeConnection = New SqlCeConnection(CreateConnStr)
        If CreateConn.State = ConnectionState.Closed Then
            CreateConn.Open()
        End If

        proSDFCmdExecute(CreateConn, _
            "CREATE TABLE Security (ID int IDENTITY NOT NULL PRIMARY KEY, " & _
            "Vytvoreno datetime NOT NULL, Upraveno datetime NOT NULL, " & _
            "Build int NOT NULL, Mods int NOT NULL, Verze int NOT NULL, UNIQUE (ID) )")
        ' The Security row starts at the current schema build with no changes, which checkSDFConn
        ' later compares with NewBuild.
        proSDFCmdExecute(CreateConn, _
            "INSERT INTO Security (Vytvoreno, Upraveno, Build, Mods, Verze) " & _
            "VALUES (GETDATE(), GETDATE(), " & NewBuild & ", 0, " & Verze & ")")

        ' The Databaze table holds one row per category with the column captions and the saved
        ' column order; new categories get these default captions.
        proSDFCmdExecute(CreateConn, _
            "CREATE TABLE Databaze (Jmeno nvarchar(20) NOT NULL PRIMARY KEY, " & _
            "Vec nvarchar(15) DEFAULT 'Položka' NULL, SerNum nvarchar(15) DEFAULT 'Sériové číslo' NULL, " & _
            "DatPoc nvarchar(15) DEFAULT 'Koupeno dne' NULL, " & _
            "DatKon nvarchar(15) DEFAULT 'Záruka končí' NULL, " & _
            "DatOpt nvarchar(15) DEFAULT 'Prodáno dne' NULL, " & _
            "Dodavatel nvarchar(15) DEFAULT 'Dodavatel' NULL, " & _
            "Faktura nvarchar(15) DEFAULT 'Doklad pořízení' NULL, " & _
            "Cena nvarchar(15) DEFAULT 'Cena nákupní' NULL, " & _
            "Optio2 nvarchar(15) DEFAULT '2.volitelné' NULL, " & _
            "Optio3 nvarchar(15) DEFAULT '3.volitelné' NULL, " & _
            "Optio1 nvarchar(15) DEFAULT '1.volitelné' NULL, " & _
            "Positions nvarchar(40) NULL, " & _
            "CenaOpt nvarchar(15) DEFAULT 'Prodejní cena', " & _
            "Mena nvarchar(3) DEFAULT 'Kč', " & _
            "UNIQUE (Jmeno) )")
        ' The first category row is named JmenoDef, with single quotes doubled so the name cannot
        ' break the statement.
        proSDFCmdExecute(CreateConn, _
            "INSERT INTO Databaze (Jmeno)VALUES ('" & Replace(JmenoDef, "'", "''") & "')")

        ' These columns must equal what proUpdateDatabase adds to older files, so created and
        ' upgraded databases share one schema.
        proSDFCmdExecute(CreateConn, _
            "CREATE TABLE Zaruky (ID int IDENTITY NOT NULL PRIMARY KEY, " & _
            "Oznacil bit DEFAULT 'False', " & _
            "Vec nvarchar(80) NOT NULL, " & _
            "SerNum nvarchar(30) NULL, " & _
            "DatPoc datetime NOT NULL, " & _
            "DatKon datetime NOT NULL, " & _
            "DatOpt datetime NULL, " & _
            "Dodavatel nvarchar(80) NULL, " & _
            "Faktura nvarchar(30) NULL, " & _
            "Cena money NOT NULL, " & _
            "Optio1 nvarchar(100) NULL, Optio2 nvarchar(30) NULL, Optio3 nvarchar(30) NULL, " & _
            "Upraveno datetime NOT NULL, " & _
            "Smazano bit DEFAULT 'False', " & _
            "Databaze nvarchar(20) NOT NULL, " & _
            "Prilohy nvarchar(150) NULL, " & _
            "PrilohyMod nvarchar(150) NULL, " & _
            "CenaOpt money NOT NULL, " & _
            "UNIQUE (ID) )")
        CreateConn.Close()

        CreateConn.Dispose()
        SqlEngine.Dispose()
    End Sub

    ''' <summary>
    ''' Runs one statement; any failure shows the message and ends the process with End, so a
    ''' half-done schema change never continues.
    ''' </summary>
    Private Sub proSDFCmdExecute(ByVal SqlConn As SqlCeConnection, ByVal SqlString As String)
        Dim cmd As SqlCeCommand = New SqlCeCommand(SqlString, SqlConn)
        Try
            cmd.ExecuteNonQuery()
        Catch exp As SqlCeException
            MessageBox.Show(exp.Message & vbNewLine & vbNewLine & _
                "Program bude ukončen.", "SQL Server Compact Database Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        Catch ex As Exception
            MessageBox.Show("Error:" & Err.Number & ": " & ex.Message & _
                vbNewLine & vbNewLine & "Program bude ukončen.", _
                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Brings the main file from build iBuild to NewBuild: each block covers builds below its
    ''' number. Build 1 runs both blocks, build 2 only the second, and proUpdateSecurity then
    ''' records NewBuild.
    ''' </summary>
    Private Sub proUpdateDatabase(ByVal iBuild As Integer)
        proKontrola(False)
        If SdfConnection.State = ConnectionState.Closed Then
            SdfConnection.Open()
        End If
        If iBuild < 2 Then
            proSDFCmdExecute(SdfConnection, "ALTER TABLE Zaruky ADD Prilohy nvarchar(150) NULL")
            proSDFCmdExecute(SdfConnection, "ALTER TABLE Zaruky ADD PrilohyMod nvarchar(150) NULL")
            ' New attachment columns are filled with empty text, since the rest of the code
            ' compares them with "".
            proSDFCmdExecute(SdfConnection, "UPDATE Zaruky SET Prilohy = ''")
            proSDFCmdExecute(SdfConnection, "UPDATE Zaruky SET PrilohyMod = ''")
        End If
        If iBuild < 3 Then
            ' Existing rows get sale price 0 and every category gets the default sale caption and
            ' the currency "Kč".
            proSDFCmdExecute(SdfConnection, "ALTER TABLE Zaruky ADD CenaOpt money DEFAULT 0 NOT NULL")
            proSDFCmdExecute(SdfConnection, "UPDATE Zaruky SET CenaOpt = 0")
            proSDFCmdExecute(SdfConnection, _
                "ALTER TABLE Databaze ADD CenaOpt nvarchar(15) DEFAULT 'Prodejní cena' NULL")
            proSDFCmdExecute(SdfConnection, _
                "ALTER TABLE Databaze ADD Mena nvarchar(3) NULL")
            proSDFCmdExecute(SdfConnection, "UPDATE Databaze SET CenaOpt = 'Prodejní cena'")
            proSDFCmdExecute(SdfConnection, "UPDATE Databaze SET Mena = 'Kč'")
        End If
        SdfConnection.Close()
        proUpdateSecurity(0, NewBuild)
    End Sub

#End Region

#Region "Import"

    ''' <summary>
    ''' Lets the user pick a database file, validates it by its three-letter extension, and starts
    ''' threadUpdate. ThreadVal.Text carries the path to the worker, and each check prepares the
    ''' connection the worker reads from.
    ''' </summary>
    Private Sub ImportDatabase()

        ThreadVal.Clear()
        Dim ofd As New OpenFileDialog
        With ofd
            .Title = "Otevřete databázi záruk"
            ' The MDF type is offered only when a SQL Server instance was found at load.
            .Filter = "Databáze Záruk (SDF" & IIf(SQLInstanceName = "", "", ";MDF") & ";XML;MDB)|zaruky.xml;zaruky.sdf;zaruky.mdb" & _
                IIf(SQLInstanceName = "", "", ";zaruky.mdf")
            .CheckFileExists = True

            If .ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ThreadVal.Text = ofd.FileName
            ' Importing the open database into itself is refused. Paths are compared without case,
            ' "\" and "/" alike.
            If LCase(.FileName.Replace("/", "\")) = LCase(SDFpath.Replace("/", "\")) Then
                MessageBox.Show("Do této databáze se budou přidávat data." & vbNewLine & SDFpath, _
                    Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End With

        ' Paths without one of these four endings pass unchecked to the worker, which then finds
        ' no known type.
        Select Case Microsoft.VisualBasic.Right(ofd.FileName, 3).ToLower
            Case "mdb"
                If Not checkOLEConn(ofd.FileName) Then
                    Exit Sub
                End If
            Case "mdf"
                If Not checkSQLConn(ofd.FileName) Then
                    Exit Sub
                End If
            Case "xml"
                If Not checkXMLConn(ofd.FileName) Then
                    Exit Sub
                End If
            Case "sdf"
                ' A Compact file must open with the main password and pass the expiry rules of
                ' checkSDFConn.
                If Not checkSDFConn(ofd.FileName, False, MainPass) Then
                    Exit Sub
                End If
        End Select
        Me.Text = MeCaption & " -probíhá import"

        proFreezeServices(True)
        threadUpdate.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Reads the source's Zaruky table into dsOld, appends each row not already present to
    ''' CeZaruky1 with defaults for columns older formats lack, and writes the new rows to the main
    ''' database. ThreadVal.Number counts the imported rows for proUpdateSecurity.
    ''' </summary>
    Private Sub threadUpdate_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles threadUpdate.DoWork
        Dim dsOld As New DataSet
        Dim ZarukyCount As Integer
        Select Case Microsoft.VisualBasic.Right(ThreadVal.Text, 3).ToLower
            Case "mdb"
                Dim OleCmd As New OleDb.OleDbCommand("SEL", OleConnection)
                OleCmd.CommandText = "SELECT * FROM Zaruky"
                Dim OleAdapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(OleCmd)
                OleAdapter.Fill(dsOld)
                OleAdapter.Dispose()
                OleCmd.Dispose()
            Case "mdf"
                Dim MsCmd As New SqlClient.SqlCommand("SEL", MdfConnection)
                MsCmd.CommandText = "SELECT * FROM Zaruky"
                Dim SqlAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(MsCmd)
                SqlAdapter.Fill(dsOld)
                SqlAdapter.Dispose()
                MsCmd.Dispose()
            Case "xml"
                dsOld.ReadXml(ThreadVal.Text)
            Case "sdf"
                ' A Compact source first gives its categories, so imported rows keep a valid
                ' category.
                proUpdateDatabase(SdfConn2)
                Dim CeCmd As New SqlCeCommand("SEL", SdfConn2)
                CeCmd.CommandText = "SELECT * FROM Zaruky"
                Dim CeAdapter As SqlCeDataAdapter = New SqlCeDataAdapter(CeCmd)
                CeAdapter.Fill(dsOld)
                CeAdapter.Dispose()
                CeCmd.Dispose()
        End Select

        ' Without a Vec column the source is no warranty table; -1 tells the completion handler to
        ' report it.
        If Not dsOld.Tables(0).Columns.Contains("Vec") Then
            dsOld.Dispose()
            ThreadVal.Number = -1
            Exit Sub
        End If

        Dim SearchedColumn As String
        Dim oldRow As DataRow
        Dim Deleted As Boolean

        Dim newRow As ceZaruky.ZarukyRow
        For Each oldRow In dsOld.Tables(0).Rows
            Deleted = False
            ' Rows marked as deleted in the source are not imported.
            If dsOld.Tables(0).Columns.Contains("Smazano") AndAlso oldRow("Smazano") Then Deleted = True
            If Not Deleted Then

                ' The duplicate test uses the serial number, or the item name when the serial is
                ' empty, within the row's category.
                SearchedColumn = "SerNum"
                If oldRow(SearchedColumn).ToString = "" Then
                    SearchedColumn = "Vec"
                End If

                If Not existRow(CeZaruky1.Zaruky, oldRow, SearchedColumn) Then
                    newRow = CeZaruky1.Zaruky.NewZarukyRow

                    newRow.Item("Vec") = oldRow("Vec")
                    newRow.Item("SerNum") = oldRow("SerNum")
                    newRow.Item("DatPoc") = oldRow("DatPoc")
                    newRow.Item("DatKon") = oldRow("DatKon")
                    ' Text that is not numeric in the current culture, such as "1500.5000" under a
                    ' comma decimal separator, is read with a decimal point, giving 1500.5.
                    newRow.Cena = If(IsNumeric(oldRow("Cena")), CDec(oldRow("Cena")), _
                                    Decimal.Parse(oldRow("Cena").ToString, Globalization.CultureInfo.InvariantCulture))

                    If dsOld.Tables(0).Columns.Contains("Optio1") Then
                        newRow.Item("Optio1") = oldRow("Optio1")
                        newRow.Item("Optio2") = oldRow("Optio2")
                        newRow.Item("Optio3") = oldRow("Optio3")
                    Else
                        ' Optional text columns missing in older formats are set to empty text
                        ' rather than left null.
                        newRow.Item("Optio1") = ""
                        newRow.Item("Optio2") = ""
                        newRow.Item("Optio3") = ""
                    End If

                    If dsOld.Tables(0).Columns.Contains("Dodavatel") Then
                        newRow.Item("Dodavatel") = oldRow("Dodavatel")
                        newRow.Item("Faktura") = oldRow("Faktura")
                    Else
                        newRow.Item("Dodavatel") = ""
                        newRow.Item("Faktura") = ""
                    End If

                    If dsOld.Tables(0).Columns.Contains("Databaze") Then
                        newRow.Item("Databaze") = oldRow("Databaze")
                        newRow.Item("Oznacil") = oldRow("Oznacil")
                        newRow.Item("Smazano") = oldRow("Smazano")
                        newRow.Item("DatOpt") = oldRow("DatOpt")
                    Else
                        ' Sources without categories go into the shown category, or the default
                        ' one when all are shown.
                        newRow.Item("Databaze") = IIf(JmenoLoad = coAll, JmenoDef, JmenoLoad)
                    End If

                    newRow.Item("Upraveno") = Now
                    newRow.Item("Prilohy") = ""
                    newRow.Item("PrilohyMod") = ""
                    If dsOld.Tables(0).Columns.Contains("Prilohy") Then
                        newRow.Item("Prilohy") = oldRow("Prilohy")
                        ' PrilohyMod keeps the source row's ID, which the completion handler uses
                        ' to find attachment files named with that ID.
                        newRow.Item("PrilohyMod") = oldRow("ID").ToString()
                    End If

                    CeZaruky1.Zaruky.AddZarukyRow(newRow)
                    ThreadVal.Number += 1
                    ZarukyCount += 1
                End If
            End If
        Next
        ' Any imported row marks the data as unsaved, so closing uploads them.
        If ZarukyCount <> 0 Then
            SaveCompleted = False
        End If

        If Microsoft.VisualBasic.Right(ThreadVal.Text, 3).ToLower() <> "sdf" Then
            If ZarukyCount > 50 Then
                ZarukyCount = 50
            End If
        End If

        dsOld.Dispose()

        AdapterZaruky.Update(CeZaruky1.Zaruky)

    End Sub

    ''' <summary>
    ''' Returns True when SearchTable already holds a row of the same category whose SearchColumn
    ''' matches case-insensitively. Deleted rows and null values are skipped; the category is taken
    ''' from FindRow, or is the current one when FindRow has none.
    ''' </summary>
    Private Function existRow(ByRef SearchTable As DataTable, ByVal FindRow As DataRow, ByVal SearchColumn As String) As Boolean

        Dim LowerValue As String = LCase(FindRow.Item(SearchColumn).ToString)
        Dim Databaze As String
        If FindRow.Table.Columns.Contains("Databaze") Then
            Databaze = FindRow.Item("Databaze").ToString
        Else
            Databaze = IIf(JmenoLoad = coAll, JmenoDef, JmenoLoad)
        End If

        For Each serRow As DataRow In SearchTable.Rows
            If serRow("Databaze").ToString = Databaze AndAlso (Not serRow.RowState = DataRowState.Deleted _
                    And Not IsDBNull(serRow.Item(SearchColumn))) _
                    AndAlso LCase(CStr(serRow.Item(SearchColumn))) = LowerValue Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Runs on the UI thread after an import: reports a failure, reloads the data, copies
    ''' attachments for imported rows, refreshes the list and records the number of imported rows.
    ''' </summary>
    Private Sub threadUpdate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles threadUpdate.RunWorkerCompleted
        ' A source that failed to import, or had no Vec column, is reported and counts no rows.
        If e.Error IsNot Nothing Or ThreadVal.Number = -1 Then
            MessageBox.Show(If(e.Error Is Nothing, "", e.Error.Message & vbNewLine & vbNewLine) & _
                "Toto není databáze programu Záruky nebo je poškozena.", _
                Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ThreadVal.Number = 0
        End If
        ' Reloading from the database gives the imported rows the IDs the attachment names are
        ' built from below.
        proLoadDatabazeData()

        Dim zarukyRow As ceZaruky.ZarukyRow
        For Each zarukyRow In CeZaruky1.Zaruky
            If zarukyRow.PrilohyMod <> "" Then
                Dim Prilohy As String() = Split(zarukyRow.Prilohy, "|")
                Dim Priloha, filSrc, filDest As String
                For Each Priloha In Prilohy
                    If Priloha <> "" Then
                        ' Source files come from "prilohy zaruk" beside the imported file.
                        ' Prilohy is split on "|", and each name is prefixed with an ID. E.g.
                        ' "12faktura.pdf" is copied as "57faktura.pdf" when the new row is 57.
                        ' Existing targets and missing sources are skipped.
                        filSrc = GetPath(ThreadVal.Text) _
                            & "\prilohy zaruk\" & zarukyRow.PrilohyMod & Priloha
                        ' The copy is named with this database's row ID in place of the source ID.
                        filDest = ATTpath & zarukyRow.ID.ToString & Priloha

                        If Not IsFile(filDest) Then
                            If IsFile(filSrc) Then
                                File.Copy(filSrc, filDest)
                            End If
                        End If
                    End If
                Next

                ' Clearing PrilohyMod marks the row's attachments as done, so they are not copied
                ' again; ThreadVal.OK asks for one save of these changes.
                zarukyRow.PrilohyMod = ""
                ThreadVal.OK = True
            End If
        Next
        If ThreadVal.OK Then
            AdapterZaruky.Update(CeZaruky1.Zaruky)
        End If

        proLoadDatabaze()
        ' The Security row gets the imported count added to its changes.
        proUpdateSecurity(ThreadVal.Number, 0)

        proFreezeServices(False)

    End Sub

#End Region

#Region "Databaze"

    ''' <summary>
    ''' Copies the categories of another database whose names are not yet in CeDatabaze1 and saves
    ''' them. Categories already present are left as they are, unlike in proSynchronize, which
    ''' overwrites them.
    ''' </summary>
    Private Sub proUpdateDatabase(ByVal conn2 As SqlCeConnection)
        Dim dsOldDatabaze As ceDatabaze = New ceDatabaze

        Dim CeCmd As New SqlCeCommand("SEL", conn2)
        CeCmd.CommandText = "SELECT * FROM Databaze"
        Dim CeAdapter As SqlCeDataAdapter = New SqlCeDataAdapter(CeCmd)
        CeAdapter.Fill(dsOldDatabaze.Databaze)
        CeAdapter.Dispose()
        CeCmd.Dispose()
        Dim OldCeDatabaze As Boolean
        For Each RowA As ceDatabaze.DatabazeRow In dsOldDatabaze.Databaze

            OldCeDatabaze = False
            For Each Rowb As ceDatabaze.DatabazeRow In CeDatabaze1.Databaze
                If Rowb.Jmeno = RowA.Jmeno Then
                    OldCeDatabaze = True
                End If
            Next
            If Not OldCeDatabaze Then
                CeDatabaze1.Databaze.AddDatabazeRow( _
                    RowA.Jmeno, RowA.Vec, RowA.SerNum, RowA.DatPoc, RowA.DatKon, _
                    RowA.DatOpt, RowA.Dodavatel, RowA.Faktura, RowA.Cena, RowA.Optio2, RowA.Optio3, _
                    RowA.Optio1, RowA.Positions, RowA.CenaOpt, RowA.Mena)
            End If

        Next

        dsOldDatabaze.Dispose()
        AdapterDatabaze.Update(CeDatabaze1.Databaze)

    End Sub

    ''' <summary>
    ''' Saves the column order of the category shown so far, rebuilds the category menu, sets
    ''' captions, column order and row filter for JmenoLoad, and rebuilds the list.
    ''' </summary>
    Public Sub proLoadDatabaze()
        offChecked = True
        UpdateDatabazePositions()

        ddbDBase.DropDownItems.Clear()
        '--načtení databáze--
        JmenoDef = CeDatabaze1.Databaze(0).Jmeno
        If Verze = 1 Then
            JmenoLoad = JmenoDef
        End If

        Dim tsmi As ToolStripMenuItem
        Dim RowA, RowB As ceDatabaze.DatabazeRow

        'everything menu
        tsmi = New ToolStripMenuItem(coAll)
        tsmi.ImageScaling = ToolStripItemImageScaling.None
        If JmenoLoad = tsmi.Text Then
            tsmi.Image = My.Resources.m24checked
        End If
        ddbDBase.DropDownItems.Add(tsmi)
        AddHandler tsmi.Click, AddressOf ddbDatabaze_ItemClicked

        For Each RowA In CeDatabaze1.Databaze
            tsmi = New ToolStripMenuItem(RowA.Jmeno)
            tsmi.ImageScaling = ToolStripItemImageScaling.None
            If JmenoLoad = tsmi.Text Then
                tsmi.Image = My.Resources.m24checked
            End If
            ddbDBase.DropDownItems.Add(tsmi)
            AddHandler tsmi.Click, AddressOf ddbDatabaze_ItemClicked
        Next
        ' Showing all categories takes captions and column order from the default category.
        RowB = CeDatabaze1.Databaze.FindByJmeno(IIf(JmenoLoad = coAll, JmenoDef, JmenoLoad))

        With RowB
            MenaDB = .Mena
            chdVec.Text = .Vec
            chdSerNum.Text = .SerNum
            chdFaktura.Text = getFirstWord(.Faktura)
            chdDodavatel.Text = .Dodavatel
            chdCena.Text = getFirstWord(.Cena)

            chdNakup.Text = getFirstWord(.DatPoc)
            chdZaruka.Text = getFirstWord(.DatKon)
            chdOptio1.Text = .Optio1
            chdOptio2.Text = .Optio2
            chdOptio3.Text = .Optio3
            chdCenaOpt.Text = getFirstWord(.CenaOpt)
        End With

        With RowB
            ' Positions holds two digits per column. Older strings of 30 or 32 characters, for 15
            ' or 16 columns, get the display indexes of the added columns, so a 30-character
            ' string becomes 34 characters.
            If Not .IsPositionsNull Then
                If .Positions.Length = 30 Then
                    .Positions = .Positions & "15"
                End If
                If .Positions.Length = 32 Then
                    .Positions = .Positions & "16"
                End If

                Dim ch As ColumnHeader
                Dim i As Integer = 0
                For Each ch In lvwZaruky.Columns
                    ' Each column takes its display index from its pair, for example "000201" puts
                    ' column 0 first, column 1 third and column 2 second.
                    ch.DisplayIndex = CInt(.Positions.Substring(2 * i, 2))
                    i += 1
                Next

            End If
        End With

        If JmenoLoad = coAll Then
            dvZaruky.RowFilter = ""
        Else
            dvZaruky.RowFilter = "Databaze = '" & JmenoLoad & "'"
        End If

        Me.Text = MeCaption & "  -db  " & JmenoLoad
        ' Remembered so the next call saves this category's column order.
        JmenoLast = JmenoLoad
        proLoadListView()
        offChecked = False
    End Sub

    ''' <summary>
    ''' Refills CeZaruky1 from the database and replaces dvZaruky with an unfiltered view; callers
    ''' set the row filter afterwards.
    ''' </summary>
    Public Sub proLoadDatabazeData()
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        AdapterZaruky.Fill(CeZaruky1.Zaruky)

        dvZaruky = New DataView(CeZaruky1.Zaruky)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub UpdateDatabazePositions()
        ' The all-categories view has no row of its own, so its column order is never stored.
        If JmenoLast <> "" And JmenoLast <> coAll Then

            Dim CeDatabaze_R As ceDatabaze.DatabazeRow = _
                CeDatabaze1.Databaze.FindByJmeno(JmenoLast)

            CeDatabaze_R.Positions = ""
            ' Each display index is written as two digits with a leading zero under ten, for
            ' example indexes 0, 2, 1 give "000201", the form proLoadDatabaze reads back.
            For Each ch As ColumnHeader In lvwZaruky.Columns
                CeDatabaze_R.Positions = CeDatabaze_R.Positions & _
                    IIf(ch.DisplayIndex > 9, "", "0") & ch.DisplayIndex
            Next

            AdapterDatabaze.Update(CeDatabaze1.Databaze)
        End If
    End Sub

#End Region

#End Region

#Region "ListViewX"

    ''' <summary>
    ''' Rebuilds the list from dvZaruky, keeping only rows that are not deleted and that pass the
    ''' active filter button, and adds the remaining time as year, month and day columns. It then
    ''' sorts by that time, reselects STid and sums the prices.
    ''' </summary>
    Public Sub proLoadListView()
        ' Until an item is selected, new records go to the shown category, or to the default one
        ' when all are shown.
        STid.Database = IIf(JmenoLoad = coAll, JmenoDef, JmenoLoad)
        sbpJmeno.Text = ""
        sbpPrice.Text = "0.00"
        lvwZaruky.Items.Clear()

        Dim SelectedData As SelectedTag
        Dim FromLastDays, SortDays As Integer

        ' Verze 1 hides several buttons and blanks invoice, sale date, supplier and first optional
        ' columns.
        Dim demoo As Boolean = IIf(Verze = 1, False, True)
        tsbVse.Visible = demoo
        tsbExport.Visible = demoo
        tsbSynch.Visible = demoo

        ddbDBase.Visible = demoo
        tsbInfo.ToolTipText = IIf(demoo, "Informace o programu.", "O Pro verzi.")


        Dim Zaruka As Date

        ' An empty view leaves the list cleared and only adding enabled.
        If dvZaruky.Count = 0 Then
            tsbTisk.Enabled = False
            tsbExport.Enabled = False
            tsbNajit.Enabled = False
            tsbUpravit.Text = "Přidat"
            Exit Sub
        End If

        tsbExport.Enabled = True

        ' A temporary column holds the numeric sort key; it is removed at the end.
        Dim DatokID As ColumnHeader = lvwZaruky.Columns.Add("dny", 100, HorizontalAlignment.Left)

        lvwZaruky.BeginUpdate()
        Dim dRow As DataRowView
        Dim zarukyRow As ceZaruky.ZarukyRow
        For Each dRow In dvZaruky
            zarukyRow = dRow.Row

            If Not zarukyRow.Smazano Then
                With SelectedData
                    .ID = zarukyRow.ID
                    .Database = zarukyRow.Databaze
                    .Vec = zarukyRow.Vec
                    .SerNum = zarukyRow.SerNum
                    .Cena = zarukyRow.Cena.ToString
                    .CenaOpt = zarukyRow.CenaOpt.ToString
                    .Dodavatel = zarukyRow.Dodavatel
                    .Faktura = zarukyRow.Faktura
                    .Optio1 = zarukyRow.Optio1
                    .Optio2 = zarukyRow.Optio2
                    .Optio3 = zarukyRow.Optio3
                    .PocDat = zarukyRow.DatPoc.ToShortDateString
                    .KonDat = zarukyRow.DatKon.ToShortDateString
                    .OptDat = If(zarukyRow.IsDatOptNull, "", zarukyRow.DatOpt.ToShortDateString)
                    If zarukyRow.IsPrilohyNull Then
                        .Priloha = "ne"
                    Else
                        .Priloha = IIf(zarukyRow.Prilohy = "", "ne", "ANO")
                    End If
                End With

                Zaruka = zarukyRow.DatPoc

                Dim data As Date = zarukyRow.DatKon
                Dim Show As Boolean = False

                ' Neprošlé shows warranties not yet ended, U konce those ending within DoKonce
                ' months, Prošlé those already ended and Všechny every row. Only one button is
                ' checked at a time.
                If tsbNeprosle.Checked And Today <= data Then
                    Show = True
                End If
                If tsbUkonce.Checked And _
                Today >= data.AddMonths(-dsSet.Setting(0).DoKonce) And Today <= data Then
                    Show = True
                End If
                If tsbProsle.Checked And Today > data Then
                    Show = True
                End If
                If tsbVse.Checked Then
                    Show = True
                End If
                '--
                If Show Then                                       'last days
                    ' The distance in days between today and the warranty end, plus one; the
                    ' unexpired filters add one more. Values beyond 32767 become 1.
                    FromLastDays = CInt(Math.Abs(DateDiff(DateInterval.Day, Today, data)) + 1)
                    If Math.Abs(FromLastDays) > 32767 Then
                        FromLastDays = 1
                    End If
                    If tsbNeprosle.Checked Or tsbUkonce.Checked Then
                        FromLastDays += 1
                    End If

                    ' DateSerial with year 1 gives a date in 2001, so the count n is laid out as
                    ' days from 1 January 2001 and split into years, months and days. For n = 400
                    ' the date is 4 February 2002: one year, one month and three days.
                    Dim dZbyva As Date = DateSerial(1, 1, FromLastDays)
                    Dim iRok As Integer = dZbyva.Year - 2001
                    Dim iMesic As Integer = dZbyva.Month - 1
                    FromLastDays = dZbyva.Day - 1

                    'nebezpečno převádět na months tam a zpět - měsíční jedy - roky
                    SortDays = iRok * 12 * 30 + iMesic * 30 + FromLastDays

                    ' SortDays is a sort key that counts 360-day years and 30-day months. For the
                    ' example above it is 360 + 30 + 3 = 393. It goes in as the last subitem,
                    ' under the temporary "dny" column.
                    Dim lvi As New ListViewItem()
                    With lvi
                        .Tag = SelectedData
                        If SelectedData.OptDat <> "" Then
                            ' Items with a sale date are shown in gray.
                            .ForeColor = Color.Gray
                        End If
                        .Checked = zarukyRow.Oznacil
                        .Text = SelectedData.ID
                        .SubItems.Add(SelectedData.Vec)
                        .SubItems.Add(SelectedData.SerNum)
                        .SubItems.Add(IIf(demoo, SelectedData.Faktura, ""))
                        .SubItems.Add(CStr(iRok))
                        .SubItems.Add(CStr(iMesic))
                        .SubItems.Add(CStr(FromLastDays))
                        .SubItems.Add(SelectedData.Cena)
                        .SubItems.Add(SelectedData.PocDat)
                        .SubItems.Add(SelectedData.KonDat)
                        .SubItems.Add(IIf(demoo, SelectedData.OptDat, ""))
                        .SubItems.Add(IIf(demoo, SelectedData.Dodavatel, ""))
                        .SubItems.Add(SelectedData.Optio2)
                        .SubItems.Add(SelectedData.Optio3)
                        .SubItems.Add(IIf(demoo, SelectedData.Optio1, ""))
                        .SubItems.Add(SelectedData.Priloha)
                        .SubItems.Add(SelectedData.CenaOpt)
                        .SubItems.Add(SortDays.ToString)
                    End With
                    lvwZaruky.Items.Add(lvi)

                    ' The previously selected record is selected again after the rebuild.
                    If SelectedData.ID = STid.ID Then
                        lvi.Selected = True
                        lvi.EnsureVisible()
                    End If

                End If
            End If
        Next

        ' Assigning ListViewItemSorter sorts the items at once, so the key column must still exist
        ' here. It is removed once the update ends, while the extra subitem stays on each item:
        ' Mono lays the new items out only then, and a column removed before fails.
        lvwZaruky.ListViewItemSorter = New ListViewItemComparer( _
            DatokID.Index, "integer", False)

        If lvwZaruky.Items.Count = 0 Then
            tsbTisk.Enabled = False
            tsbNajit.Enabled = False
            tsbUpravit.Text = "Přidat"
        Else
            'select always first item
            If lvwZaruky.SelectedItems.Count = 0 Then
                lvwZaruky.Items(0).Selected = True
            End If
            lvwZaruky.SelectedItems(0).EnsureVisible()

            ' Totals are summed from the price column (7) and the sale price column (16), which
            ' are then reformatted with digit groups; Trim removes the spaces the pattern leaves
            ' when a number has fewer digits.
            scTotal.Nakup = Nothing
            scTotal.Prodej = Nothing
            Dim nestedRow As ListViewItem
            For Each nestedRow In lvwZaruky.Items
                Dim ValueNum As Decimal = CDec(nestedRow.SubItems(7).Text)
                nestedRow.SubItems(7).Text = Trim(Format(ValueNum, "# ### ##0.00"))
                scTotal.Nakup += ValueNum

                ValueNum = CDec(nestedRow.SubItems(16).Text)
                nestedRow.SubItems(16).Text = Trim(Format(ValueNum, "# ### ##0.00"))
                scTotal.Prodej += ValueNum
            Next

            ShowTotal()

            tsbTisk.Enabled = isPrinter
            tsbNajit.Enabled = True
            tsbUpravit.Text = "Upravit"
        End If

        ' After sizing the columns to their content, the year, month and day columns are sized to
        ' their headers.
        lvwZaruky.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        chdRok.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        chdMesic.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        chdDen.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        lvwZaruky.EndUpdate()
        lvwZaruky.Columns.Remove(DatokID)
    End Sub

    '------

    Private Sub ShowTotal()
        ' Shows one total as chosen in cmsTotal: purchases, sales, or sales minus purchases, for
        ' example 1200 sold against 1000 bought gives 200, followed by the currency of the shown
        ' category.
        Dim tot As Decimal
        If miNakup.Checked Then
            tot = scTotal.Nakup
        End If
        If miProdej.Checked Then
            tot = scTotal.Prodej
        End If
        If miCelkem.Checked Then
            tot = scTotal.Prodej - scTotal.Nakup
        End If
        sbpAll.Text = GetMenuText() & " celkem:"
        sbpPrice.Text = Format(tot, "# ### ##0.00") & " " & MenaDB
    End Sub

#Region "sbrTotal"

    ''' <summary>
    ''' A left click on the status bar cycles the total shown: purchases, then sales, then the
    ''' difference, then purchases again.
    ''' </summary>
    Private Sub sbr_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles sbr.PanelClick
        If e.Button = MouseButtons.Left Then
            If miNakup.Checked Then
                miNakup.Checked = False
                miProdej.Checked = True
                ShowTotal()
            ElseIf miProdej.Checked Then
                miProdej.Checked = False
                miCelkem.Checked = True
                ShowTotal()
            ElseIf miCelkem.Checked Then
                miCelkem.Checked = False
                miNakup.Checked = True
                ShowTotal()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The three menu items act as one choice: all are cleared and the clicked one is checked.
    ''' </summary>
    Private Sub miTotal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles miCelkem.Click, miNakup.Click, miProdej.Click
        miNakup.Checked = False
        miProdej.Checked = False
        miCelkem.Checked = False
        Dim tsmi As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        tsmi.Checked = True
        ShowTotal()
    End Sub

    ''' <summary>
    ''' Returns the caption of the checked total item, or "Nákup" when none is checked.
    ''' </summary>
    Private Function GetMenuText() As String
        For Each tsmi As ToolStripMenuItem In cmsTotal.Items
            If tsmi.Checked Then
                Return tsmi.Text
            End If
        Next
        Return "Nákup"
    End Function

#End Region

#End Region

#Region "Synchronize"

    ''' <summary>
    ''' Starts the download of the remote copy once per run, only outside Verze 1, with network
    ''' saving on and no other worker running.
    ''' </summary>
    Private Sub proAskSynchronize()
        If Verze <> 1 And dsSet.Setting(0).UseNetwork And Not Synchronized And Not areFrozen Then
            proFreezeServices(True)
            proShowInfo("Probíhá vzdálená synchronizace")
            threadSynch.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Downloads the remote archive into the temp folder and unpacks it to REMpath, setting
    ''' ThreadVal.OK on success. The path is resolved as in the upload worker.
    ''' </summary>
    Private Sub threadSynch_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) _
            Handles threadSynch.DoWork

        With dsSet.Setting(0)
            ThreadVal.OK = False

            Dim RemoteArr() As String = Split(.ConnString, "/")
            RemoteXmlName = RemoteArr(UBound(RemoteArr))

            Dim RemArchive As String = My.Computer.FileSystem.SpecialDirectories.Temp & "/ZarukyRem.sdf.zip"
            ' A leftover archive is deleted first; if that fails, the worker ends with
            ' ThreadVal.OK still False.
            If Not KillFile(RemArchive, True) Then
                Exit Sub
            End If

            Dim NewKFTP As New KFTP()
            Try
                Dim se As New StringEncryption(Passport)
                Dim decryptPass As String = se.Decrypt(.Password)

                If NewKFTP.ConnectToServer(.FTPserver, .ConnPort, If(.ConnType = 1, KFTP.ConnectionModes.Active, _
                    KFTP.ConnectionModes.Passive), .Username, decryptPass) Then
                    For Each val As String In RemoteArr
                        If val <> .FTPserver And val <> RemoteXmlName Then
                            If Not NewKFTP.SetWorkingDir(val) Then
                                Throw New Exception("")
                            End If
                        End If
                    Next
                Else
                    Throw New Exception("")
                End If
                '--

                If NewKFTP.GetFile(RemArchive, RemoteXmlName) Then
                    DecompressFile(RemArchive, REMpath)
                    KillFile(RemArchive, True)
                    ThreadVal.OK = True
                Else
                    Throw New Exception("Nepodařilo se stáhnout databázi.")
                End If
            Catch ex As Exception
                ThreadVal.Text = IIf(ex.Message = "", "Synchronizace se nezdařila.", ex.Message)
            End Try
            NewKFTP.CloseConnection()

        End With
    End Sub

    ''' <summary>
    ''' Runs on the UI thread: a download merges through proSynchronize. A failure is asked about
    ''' only when the sync settings window is not open and the form is not minimized, otherwise it
    ''' is shown as a balloon.
    ''' </summary>
    Private Sub threadSynch_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
            Handles threadSynch.RunWorkerCompleted
        Me.Text = MeCaption
        If ThreadVal.OK Then
            proSynchronize()
        Else
            If Not OpenedSynchForm And Not Me.WindowState = FormWindowState.Minimized Then
                If MessageBox.Show(ThreadVal.Text & vbNewLine _
                        & "Chcete přejít do nastavení synchronizace?", "Vzdálená synchronizace", MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim fs As New frmSynch
                    fs.ShowDialog(Me)
                End If
            Else
                NotifyIcon.ShowBalloonTip(500, "", ThreadVal.Text, _
                    ToolTipIcon.Error)
            End If
        End If
        proFreezeServices(False)
    End Sub

    ''' <summary>
    ''' Merges the downloaded copy into the main data: rows are matched by serial number or item
    ''' name within their category, the newer change time wins, categories are added or overwritten,
    ''' and the changes are saved and counted. The downloaded file is then deleted and the list
    ''' reloaded.
    ''' </summary>
    Public Sub proSynchronize()
        Dim NewZaruky As ceZaruky
        Dim AdapterSdf As SqlCeDataAdapter
        Dim ZarukyCount As Integer
        Dim CeCmd As SqlCeCommand

        ' The copy must open with the main password and pass the expiry rules; otherwise the merge
        ' is skipped.
        If Not checkSDFConn(REMpath, False, MainPass) Then
            Me.Text = MeCaption & "  -db  " & JmenoLoad
            Exit Sub
        End If

        NewZaruky = New ceZaruky

        proUpdateDatabase(SdfConn2)
        CeCmd = New SqlCeCommand("SEL", SdfConn2)
        CeCmd.CommandText = "SELECT * FROM Zaruky"
        AdapterSdf = New SqlCeDataAdapter(CeCmd)
        AdapterSdf.Fill(NewZaruky.Zaruky)

        Dim OldRow, ExistRow As ceZaruky.ZarukyRow
        For Each OldRow In NewZaruky.Zaruky
            Dim Dbs As dsSetting.SettingRow = dsSet.Setting(0)
            ' With SynchSerNum the serial number is the key, otherwise the item name; with both
            ' settings on, an unmatched serial falls back to the name. Empty keys never match, so
            ' such rows always count as new.
            ExistRow = getRow(CeZaruky1, OldRow.Databaze, If(Dbs.SynchSerNum, "SerNum", "Vec"), _
                If(Dbs.SynchSerNum, OldRow.SerNum, OldRow.Vec))
            If IsNothing(ExistRow) And Dbs.SynchSerNum And Dbs.SynchVec Then
                ExistRow = getRow(CeZaruky1, OldRow.Databaze, "Vec", OldRow.Vec)
            End If
            Dbs = Nothing

            If IsNothing(ExistRow) Then
                ' Remote rows not found locally are added unless marked deleted. DatOpt passes
                ' through MinValue and is set back to null, since the row-adding method takes no
                ' null date.
                If Not OldRow.Smazano Then
                    ZarukyCount += 1
                    With OldRow
                        ExistRow = CeZaruky1.Zaruky.AddZarukyRow(.Vec, .SerNum, .DatPoc, .DatKon, _
                            .Cena, .Optio1, .Optio2, .Optio3, .Dodavatel, .Faktura, Now, _
                            False, .Databaze, If(.IsDatOptNull, DateTime.MinValue, .DatOpt), False, "", "", .CenaOpt)
                        If ExistRow.DatOpt = DateTime.MinValue Then
                            ExistRow.SetDatOptNull()
                        End If
                    End With
                End If
            Else
                ' A matched row is replaced only when the remote change time is later, for example
                ' 10:05 against a local 10:00; a remote deletion then deletes the local row.
                If OldRow.Upraveno > ExistRow.Upraveno Then
                    ZarukyCount += 1

                    If OldRow.Smazano Then
                        ExistRow.Delete()
                    Else
                        With ExistRow
                            .Oznacil = OldRow.Oznacil
                            .Upraveno = OldRow.Upraveno
                            .Vec = OldRow.Vec
                            .SerNum = OldRow.SerNum
                            .DatPoc = OldRow.DatPoc
                            .DatKon = OldRow.DatKon
                            .Cena = OldRow.Cena
                            .CenaOpt = OldRow.CenaOpt
                            .Optio1 = OldRow.Optio1
                            .Optio2 = OldRow.Optio2
                            .Optio3 = OldRow.Optio3
                            .Dodavatel = OldRow.Dodavatel
                            .Faktura = OldRow.Faktura
                            .Prilohy = OldRow.Prilohy
                            .PrilohyMod = OldRow.PrilohyMod
                            If OldRow.IsDatOptNull Then
                                .SetDatOptNull()
                            Else
                                .DatOpt = OldRow.DatOpt
                            End If
                        End With
                    End If
                End If
            End If

        Next

        ' The same command object is reused for the categories: new ones are added and existing
        ' ones take every remote caption, column order and currency.
        CeCmd.CommandText = "SELECT * FROM Databaze"
        AdapterSdf = New SqlCeDataAdapter(CeCmd)
        Dim CeDatabaze2 As New ceDatabaze
        AdapterSdf.Fill(CeDatabaze2.Databaze)

        Dim OldDatabazeRow, ExistDatabazeRow As ceDatabaze.DatabazeRow
        For Each OldDatabazeRow In CeDatabaze2.Databaze
            ExistDatabazeRow = CeDatabaze1.Databaze.FindByJmeno(OldDatabazeRow.Jmeno)
            If IsNothing(ExistDatabazeRow) Then
                ZarukyCount += 1
                With OldDatabazeRow
                    CeDatabaze1.Databaze.AddDatabazeRow( _
                        .Jmeno, .Vec, .SerNum, .DatPoc, .DatKon, _
                        .DatOpt, .Dodavatel, .Faktura, .Cena, .Optio2, .Optio3, _
                        .Optio1, .Positions, .CenaOpt, .Mena)
                End With

            Else
                With ExistDatabazeRow
                    .Vec = OldDatabazeRow.Vec
                    .SerNum = OldDatabazeRow.SerNum
                    .DatPoc = OldDatabazeRow.DatPoc
                    .DatKon = OldDatabazeRow.DatKon
                    .DatOpt = OldDatabazeRow.DatOpt
                    .Dodavatel = OldDatabazeRow.Dodavatel
                    .Faktura = OldDatabazeRow.Faktura
                    .Cena = OldDatabazeRow.Cena
                    .CenaOpt = OldDatabazeRow.CenaOpt
                    .Optio1 = OldDatabazeRow.Optio1
                    .Optio2 = OldDatabazeRow.Optio2
                    .Optio3 = OldDatabazeRow.Optio3
                    .Positions = OldDatabazeRow.Positions
                    .Mena = OldDatabazeRow.Mena
                End With
            End If
        Next

        ' Any change marks the data unsaved, so closing uploads the merged result.
        If ZarukyCount <> 0 Then
            SaveCompleted = False
        End If

        AdapterSdf.Dispose()
        CeCmd.Dispose()
        NewZaruky.Dispose()
        CeDatabaze2.Dispose()
        AdapterZaruky.Update(CeZaruky1.Zaruky)
        proUpdateSecurity(ZarukyCount, 0)

        KillFile(REMpath, True)
        proLoadDatabazeData()

        proLoadDatabaze()
        proShowInfo("Databáze synchroní")
        Me.Text = MeCaption & "  -synchroní)db  " & JmenoLoad
        ' Marks the merge as done, so doUpload no longer asks before uploading.
        Synchronized = True
    End Sub

    ''' <summary>
    ''' Returns the first row of the category whose column matches strValue case-insensitively, or
    ''' Nothing for an empty value or no match.
    ''' </summary>
    Private Function getRow(ByVal setData As ceZaruky, ByVal strDatabaze As String, _
            ByVal strColumn As String, ByVal strValue As String) As ceZaruky.ZarukyRow

        If strValue = "" Then
            Return Nothing
        End If

        ' Rows deleted by this merge are skipped.
        For Each rowA As ceZaruky.ZarukyRow In setData.Zaruky
            If rowA.RowState <> DataRowState.Deleted AndAlso rowA.Databaze = strDatabaze AndAlso _
                rowA.Item(strColumn).ToString.ToLower = strValue.ToLower Then
                Return rowA
            End If
        Next

        Return Nothing
    End Function

#End Region

#Region "actions"

#Region "ToolStrip click"

    ''' <summary>
    ''' Moves the check image to the clicked category and shows it; the menu item text is the
    ''' category name.
    ''' </summary>
    Private Sub ddbDatabaze_ItemClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim tsmi As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim oldtsmi As ToolStripMenuItem
        For Each oldtsmi In ddbDBase.DropDownItems
            oldtsmi.Image = Nothing
        Next
        tsmi.Image = My.Resources.m24checked
        JmenoLoad = tsmi.Text
        proLoadDatabaze()
    End Sub

    ''' <summary>
    ''' Buttons are told apart by their displayed text, so changing a button caption here or in the
    ''' designer breaks the dispatch. "Upravit" and "Přidat" are the two captions of one button,
    ''' changed with the selection.
    ''' </summary>
    Private Sub ToolStrip_ItemClicked(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) _
            Handles ToolStrip.ItemClicked
        Dim item As String = e.ClickedItem.Text

        If item = "Info" Or item = "Registrace" Then
            Dim fa As New frmVyrobil
            fa.ShowDialog(Me)
            fa.Dispose()

        ElseIf item = "Hlídat" Then
            ' After toggling the watch, an upload may start, since turning the watch on minimizes
            ' the window.
            proChangeAutoStart(Not isHlidat)
            doUpload()

        ElseIf item = "Prošlé" Then
            ' The filter buttons are exclusive: all are cleared and the chosen one checked before
            ' the list is rebuilt.
            proUncheckedAll()
            tsbProsle.Checked = True
            proLoadListView()

        ElseIf item = "U konce" Then
            proUncheckedAll()
            tsbUkonce.Checked = True
            proLoadListView()

        ElseIf item = "Neprošlé" Then
            proUncheckedAll()
            tsbNeprosle.Checked = True
            proLoadListView()

        ElseIf item = "Všechny" Then
            proUncheckedAll()
            tsbVse.Checked = True
            proLoadListView()

            '------------------------------

        ElseIf item = "Upravit" Or item = "Přidat" Then
            OpenUdaje()

        ElseIf item = "Tisk" Then
            Tisk()

        ElseIf item = "Export" Then
            ExportDatabase()

        ElseIf item = "Najít" Then
            Find()


            '------------------------------

        ElseIf item = "Import" Then
            ImportDatabase()

        ElseIf item = "Databáze" Then
            Dim fa As New frmDatabase
            fa.ShowDialog(Me)
            fa.Dispose()

        ElseIf item = "Synchro" Then
            Dim fa As New frmSynch
            fa.ShowDialog(Me)
            fa.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Clears all four filter buttons.
    ''' </summary>
    Private Sub proUncheckedAll()
        tsbNeprosle.Checked = False
        tsbUkonce.Checked = False
        tsbProsle.Checked = False
        tsbVse.Checked = False
    End Sub

    ''' <summary>
    ''' A left press opens the month menu under the "U konce" button.
    ''' </summary>
    Private Sub tsbUkonce_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles tsbUkonce.MouseDown
        If e.Button <> MouseButtons.Left Then
            Exit Sub
        End If
        cmsUkonce.Show(ToolStrip, _
            tsbUkonce.Bounds.Left, tsbUkonce.Bounds.Top + tsbUkonce.Bounds.Height)
    End Sub

    Private Sub smi_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles smi1.Click, smi2.Click, smi3.Click
        ' Each month item's Tag holds its month count.
        proMesicu(CInt(CType(sender, ToolStripMenuItem).Tag))
        proLoadListView()
    End Sub

    ''' <summary>
    ''' Stores the month count in the settings and marks the menu item whose position, counted from
    ''' 1, equals it, so 2 marks the second item.
    ''' </summary>
    Private Sub proMesicu(Optional ByVal pocMesicu As Integer = 2)
        dsSet.Setting(0).DoKonce = pocMesicu
        Dim i As Integer
        Dim tsm As ToolStripMenuItem
        For Each tsm In cmsUkonce.Items
            tsm.Image = Nothing
            i += 1
            If pocMesicu = i Then
                tsm.Image = My.Resources.m16checked
            End If
        Next
    End Sub

#End Region

#Region "btn_Export"

    ''' <summary>
    ''' Writes the listed category's rows to an RTF file as fixed-width text, two lines per record,
    ''' colors each record and opens the file.
    ''' </summary>
    Private Sub ExportDatabase()
        Dim recordStart(), recordLength() As Integer

        Dim sfd As New SaveFileDialog
        sfd.Filter = "RichTextFormat (*.rtf)|*.rtf"
        sfd.Title = "Vyberte umístění, kam chcete exportovat data"
        With sfd
            .FileName = "Zaruky_" & JmenoLoad & "_" & Today.ToShortDateString & ".rtf"
            If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            Dim rtb As New RichTextBox
            Dim altColor As Boolean

            ' recordStart and recordLength hold each record's span for the coloring pass below.
            ReDim recordStart(dvZaruky.Count - 1)
            ReDim recordLength(dvZaruky.Count - 1)
            Dim DRow As DataRowView
            Dim ZarukyRow As ceZaruky.ZarukyRow
            Dim i As Integer = -1
            For Each DRow In dvZaruky

                ZarukyRow = DRow.Row

                If Not ZarukyRow.Smazano Then

                    i += 1
                    ' Each record's two lines are colored alternately in Brown and Coral, in bold
                    ' Courier.
                    recordStart(i) = Len(rtb.Text) - i * 2
                    ' Item names are cut to 40 characters and padded to 43, keeping the next
                    ' column aligned in the fixed-width font.
                    If Len(ZarukyRow.Vec) > 40 Then
                        rtb.Text = rtb.Text & ZarukyRow.Vec.Substring(0, 40) _
                            & Space(43 - Len(ZarukyRow.Vec.Substring(0, 40)))
                    Else
                        rtb.Text = rtb.Text & ZarukyRow.Vec _
                            & Space(43 - Len(ZarukyRow.Vec))
                    End If
                    If ZarukyRow.IsSerNumNull Then
                        rtb.Text = rtb.Text & Space(18)
                    Else
                        ' Math.Max keeps the padding at zero when a value is longer than its
                        ' column.
                        rtb.Text = rtb.Text & ZarukyRow.SerNum _
                            & Space(Math.Max(0, 18 - Len(ZarukyRow.SerNum)))
                    End If
                    rtb.Text = rtb.Text & ZarukyRow.DatKon.ToShortDateString _
                        & Space(13 - Len(ZarukyRow.DatKon.ToShortDateString))
                    If ZarukyRow.IsOptio2Null Then
                        rtb.Text = rtb.Text & Space(13)
                    Else
                        rtb.Text = rtb.Text & ZarukyRow.Optio2 _
                            & Space(Math.Max(0, 13 - Len(ZarukyRow.Optio2)))
                    End If
                    rtb.Text = rtb.Text & vbNewLine
                    '--
                    If ZarukyRow.IsDodavatelNull Then
                        rtb.Text = rtb.Text & Space(43)
                    Else
                        rtb.Text = rtb.Text & ZarukyRow.Dodavatel _
                            & Space(Math.Max(0, 43 - Len(ZarukyRow.Dodavatel)))
                    End If
                    If ZarukyRow.IsFakturaNull Then
                        rtb.Text = rtb.Text & Space(18)
                    Else
                        rtb.Text = rtb.Text & ZarukyRow.Faktura _
                            & Space(Math.Max(0, 18 - Len(ZarukyRow.Faktura)))
                    End If
                    rtb.Text = rtb.Text & ZarukyRow.DatPoc.ToShortDateString _
                        & Space(13 - Len(ZarukyRow.DatPoc.ToShortDateString))
                    If ZarukyRow.IsOptio3Null Then
                        rtb.Text = rtb.Text & Space(13)
                    Else
                        rtb.Text = rtb.Text & ZarukyRow.Optio3 _
                            & Space(Math.Max(0, 13 - Len(ZarukyRow.Optio3)))
                    End If
                    rtb.Text = rtb.Text & vbNewLine

                    recordLength(i) = Len(rtb.Text) - recordStart(i) + i * 2
                End If
            Next

            altColor = False
            For i = 0 To dvZaruky.Count - 1
                rtb.Select(recordStart(i), recordLength(i))
                rtb.SelectionFont = New Font("Courier", 10, FontStyle.Bold)
                If altColor = True Then
                    rtb.SelectionColor = Color.Coral
                    altColor = False
                Else
                    rtb.SelectionColor = Color.Brown
                    altColor = True
                End If
            Next

            ' An existing file of the same name is deleted before saving.
            KillFile(.FileName, True)
            rtb.SaveFile(.FileName)
            rtb.Dispose()
            Me.Cursor = Cursors.Arrow


            ' The path is quoted so names with spaces reach the editor as one argument.
            System.Diagnostics.Process.Start("WordPad.exe", """" & .FileName & """")
        End With

    End Sub

#End Region

#Region "Btn_Find"

    ''' <summary>
    ''' Searches the item name, serial number and invoice columns of the listed items,
    ''' case-insensitively in the current culture. Each hit is selected and scrolled to, and the
    ''' user may change the text to continue or clear it to stop.
    ''' </summary>
    Private Sub Find()
        Dim lvi As ListViewItem
        Dim Info As String

        Info = "Text bude hledán ve třech prvních sloupcích: " & vbNewLine & _
            lvwZaruky.Columns(1).Text & ", " & _
            lvwZaruky.Columns(2).Text & ", " & _
            lvwZaruky.Columns(3).Text

        Hledat = InputBox(Info, Me.Text, Hledat)
        If Hledat = "" Then
            Exit Sub
        End If

        Dim StringDisplayType As StringComparison
        Dim sd As SelectedTag
        Dim ItemFound As Boolean
        StringDisplayType = StringComparison.CurrentCultureIgnoreCase
        For Each lvi In lvwZaruky.Items

            sd = IIf(lvi.Tag Is Nothing, Nothing, CType(lvi.Tag, SelectedTag))

            ItemFound = False
            If lvi.SubItems(1).Text.IndexOf(Hledat, StringDisplayType) <> -1 Then
                ItemFound = True
            End If
            If lvi.SubItems(2).Text.IndexOf(Hledat, StringDisplayType) <> -1 Then
                ItemFound = True
            End If
            If lvi.SubItems(3).Text.IndexOf(Hledat, StringDisplayType) <> -1 Then
                ItemFound = True
            End If

            If ItemFound Then
                lvi.Selected = True
                lvi.EnsureVisible()
                Hledat = InputBox("Pokračovat v prohledávání?" & vbNewLine & _
                    vbNewLine & "Nalezená věc:" & vbNewLine & sd.Vec, Me.Text, Hledat)
                If Hledat = "" Then
                    Exit For
                End If
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Each click sorts by the clicked column and reverses the direction of the previous click; the
    ''' comparer type comes from the column's Tag.
    ''' </summary>
    Private Sub lsvZaruky_ColumnClick(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
            Handles lvwZaruky.ColumnClick
        If lvwZaruky.Items.Count = 0 Then
            Exit Sub
        End If

        Dim isDateColumn As Boolean = IIf(IsDate(lvwZaruky.Items(0).SubItems(e.Column).Text), True, False)
        SortAscending = Not SortAscending
        lvwZaruky.ListViewItemSorter = New ListViewItemComparer( _
        e.Column, lvwZaruky.Columns(e.Column).Tag.ToString, SortAscending)
    End Sub

#End Region

#Region "Listview page"

    Private Sub lvwZaruky_ColumnReordered(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) _
            Handles lvwZaruky.ColumnReordered
        ' The ID column cannot be moved, and no other column can take the first position, so ID
        ' stays first and the check boxes stay beside it.
        If e.Header.Text = "ID" Then
            e.Cancel = True
        End If
        If e.NewDisplayIndex = 0 Then
            e.Cancel = True
        End If
    End Sub

    Private Sub lvwZaruky_DoubleClick(ByVal sender As Object, _
            ByVal e As System.EventArgs) _
            Handles lvwZaruky.DoubleClick
        Dim NestedValue As ListViewItem
        Dim LVItem As Point = lvwZaruky.PointToClient(MousePosition)
        ' The item under the pointer has its current check state stored.
        NestedValue = lvwZaruky.GetItemAt(LVItem.X, LVItem.Y)
        If Not IsNothing(NestedValue) Then
            ChangeChecked(NestedValue)
        End If
    End Sub

    ''' <summary>
    ''' Stores a check change only when it came from a click inside the ID column on the same item,
    ''' and shows a tooltip that checked items are not watched. Changes made while the list is
    ''' rebuilt are ignored.
    ''' </summary>
    Private Sub lvwZaruky_ItemChecked(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.ItemCheckedEventArgs) _
            Handles lvwZaruky.ItemChecked
        If offChecked Then
            Exit Sub
        End If

        Dim LVItem As Point = lvwZaruky.PointToClient(MousePosition)
        If LVItem.X > chdID.Width Then
            Exit Sub
        End If
        Dim NestedValue As ListViewItem = _
            lvwZaruky.GetItemAt(LVItem.X, LVItem.Y)
        If IsNothing(NestedValue) Then
            Exit Sub
        End If
        If NestedValue.Index <> e.Item.Index Then
            Exit Sub
        End If

        ' An empty tooltip is shown first, so the message appears again at the new position.
        TT.Show("", lvwZaruky)
        TT.Show("Zaškrtnutím ID nebude položka Hlídána.", lvwZaruky, _
            chdID.Width, NestedValue.Position.Y, 3000)
        ChangeChecked(NestedValue)
    End Sub

    ''' <summary>
    ''' Writes the check state to the dataset row and straight to the database, and marks the data
    ''' unsaved for the next upload.
    ''' </summary>
    Private Sub ChangeChecked(ByVal LVI As ListViewItem)
        Dim data As SelectedTag = CType(LVI.Tag, SelectedTag)
        CeZaruky1.Zaruky.FindByID(data.ID).Oznacil = LVI.Checked
        AdapterZaruky.UpdateOznacil(LVI.Checked, data.ID)
        SaveCompleted = False
    End Sub

    ''' <summary>
    ''' STid follows the selection; with nothing selected it is reset to ID 0 in the shown or
    ''' default category, and the button offers adding.
    ''' </summary>
    Private Sub lsvZaruky_SelectedIndexChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles lvwZaruky.SelectedIndexChanged
        If lvwZaruky.SelectedItems.Count = 0 Then
            tsbUpravit.Text = "Přidat"
            STid.ID = 0
            STid.Database = IIf(JmenoLoad = coAll, JmenoDef, JmenoLoad)
            sbpJmeno.Text = ""
            Exit Sub
        End If
        tsbUpravit.Text = "Upravit"

        With lvwZaruky.SelectedItems(0)
            STid = CType(.Tag, SelectedTag)
            sbpJmeno.Text = STid.Database
        End With

    End Sub

#Region "cmsUdaje"

    Private Sub lvwZaruky_MouseClick(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    Handles lvwZaruky.MouseClick
        ' A right click opens the editor for the selected item.
        If e.Button = MouseButtons.Right Then
            If lvwZaruky.SelectedItems.Count > 0 Then
                OpenUdaje()
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Opens the record editor unless a worker runs; when it reports "Save", the data are reloaded,
    ''' the category filter applied again and the list rebuilt.
    ''' </summary>
    Private Sub OpenUdaje()
        If areFrozen Then
            Exit Sub
        End If

        Dim fu As New frmUdaje
        fu.ZarukyRowsCount = CeZaruky1.Zaruky.Count
        fu.ShowDialog(Me)
        If fu.Tag.ToString = "Save" Then
            proLoadDatabazeData()
            If JmenoLoad = coAll Then
                dvZaruky.RowFilter = ""
            Else
                dvZaruky.RowFilter = "Databaze = '" & JmenoLoad & "'"
            End If
            proLoadListView()
        End If
        fu.Dispose()
        lvwZaruky.Focus()
    End Sub

#Region "btnPRINT"

    Private Sub Tisk()
        Me.Line = 0
        Me.Pages = 0
        ' Each item takes 40 units of a 920-unit page, so 50 items give 50 × 40 / 920 + 0.5 ≈
        ' 2.67, rounded to 3 pages.
        Dim iPages As Integer = CInt(lvwZaruky.Items.Count * 40 / 920 + 0.5)

        ' Both handlers are removed before one is added, so repeated printing never attaches a
        ' handler twice.
        RemoveHandler PrintDocument.PrintPage, AddressOf PrintDocument_PrintPage_Free ' Responds to the print job
        RemoveHandler PrintDocument.PrintPage, AddressOf PrintDocument_PrintPage ' Responds to the print job
        If Verze = 1 Then
            AddHandler PrintDocument.PrintPage, AddressOf PrintDocument_PrintPage_Free ' Responds to the print job
        Else
            AddHandler PrintDocument.PrintPage, AddressOf PrintDocument_PrintPage ' Responds to the print job
        End If

        With myPrintDialog
            .Document = PrintDocument
            .AllowSomePages = True
            .AllowPrintToFile = False
            .PrinterSettings.FromPage = 1
            .PrinterSettings.ToPage = iPages
        End With

        If myPrintDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' A chosen range entirely outside the estimated pages prints nothing.
        If myPrintDialog.PrinterSettings.PrintRange = Printing.PrintRange.SomePages Then
            If PrintDocument.PrinterSettings.FromPage > iPages Then
                Exit Sub
            End If
            If PrintDocument.PrinterSettings.ToPage < 1 Then
                Exit Sub
            End If
        End If

        PrintDocument.Print()
    End Sub

    ''' <summary>
    ''' The page is laid out in hundredths of an inch. Mono's print graphics place text in points
    ''' whatever the unit, so there text and lines alike are scaled to points.
    ''' </summary>
    Private Sub proPrintUnits(ByVal g As Graphics)
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            g.PageUnit = GraphicsUnit.Point
            ' One hundredth of an inch is 0.72 points, so 100 units of the layout become 72
            ' points.
            g.Transform = New Drawing2D.Matrix(0.72F, 0, 0, 0.72F, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Draws one page of the full listing: header, category, filter name and captions, then two
    ''' lines per item below listTop. A page ends when i reaches 920, which is 23 items at 40 units
    ''' each; Line and Pages carry the position to the next call.
    ''' </summary>
    Private Sub PrintDocument_PrintPage(ByVal sender As Object, _
             ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        proPrintUnits(e.Graphics)
        Dim font As New Font("Microsoft Sans Serif", 24, _
            FontStyle.Bold Or FontStyle.Italic)
        Dim fontp As New Font("Arial", 10, FontStyle.Bold)
        Dim font10b As New Font("Arial", 10, FontStyle.Regular)
        Dim font10u As New Font("Arial", 10, FontStyle.Underline)
        Dim fontpage As New Font("Arial", 12, FontStyle.Bold)

        Dim dbRow As ceDatabaze.DatabazeRow = _
            CeDatabaze1.Databaze.FindByJmeno(IIf(JmenoLoad = coAll, JmenoDef, JmenoLoad))

        Dim i As Integer = 0
        Pages += 1
        ' For a page range, the first call skips items at 40 units each, counting pages, until
        ' FromPage is reached. With FromPage 2 the first 23 items fill page 1 and printing starts
        ' at item 23.
        If Me.PrintDocument.PrinterSettings.PrintRange = Printing.PrintRange.SomePages And _
                Me.Line = 0 Then
            Dim nestedI As ListViewItem
            For Each nestedI In lvwZaruky.Items
                If Me.Pages >= Me.PrintDocument.PrinterSettings.FromPage Then
                    i = 0
                    Me.Line = nestedI.Index
                    Exit For
                End If

                i = i + 40

                If i >= 920 Then
                    Pages += 1
                    i = 0
                End If
            Next
        End If

        With e.Graphics

            .DrawString("Záruky", font, Brushes.DarkRed, 120, 75)
            .DrawImage(Me.Icon.ToBitmap, New Rectangle(50, 55, 70, 70))
            .DrawString("databáze", fontp, Brushes.Black, 595, 68)
            .DrawLine(Pens.Black, 595, 84, 750, 84)
            .DrawString(JmenoLoad, font10b, Brushes.Black, 595, 85)

            Dim s As String = ""
            If tsbNeprosle.Checked Then
                s = "Věci se zárukou"
            End If
            If tsbUkonce.Checked Then
                s = "Věci před koncem záruky"
            End If
            If tsbProsle.Checked Then
                s = "Věci s prošlou zárukou"
            End If
            If tsbVse.Checked Then
                s = "Věci všechny"
            End If
            Dim listTop As Integer = 165
            .DrawString(s, fontp, Brushes.Black, 50, 150)

            .DrawString(dbRow.Dodavatel, fontp, Brushes.Black, 50, listTop)

            .DrawString(dbRow.SerNum, fontp, Brushes.Black, 380, 150)
            .DrawString(dbRow.Faktura, fontp, Brushes.Black, 380, listTop)

            .DrawString(getFirstWord(dbRow.DatKon), fontp, Brushes.Black, 510, 150)
            .DrawString(getFirstWord(dbRow.DatPoc), fontp, Brushes.Black, 510, listTop)

            .DrawString(dbRow.Optio2, fontp, Brushes.Black, 600, 150)
            .DrawString(dbRow.Optio3, fontp, Brushes.Black, 600, listTop)

            .DrawString(getFirstWord(dbRow.Cena), fontp, Brushes.Black, 700, listTop)
            .DrawLine(Pens.Black, 50, listTop + 20, 750, listTop + 20)

            Dim nestedRow As ListViewItem
            Dim STid As SelectedTag
            For Each nestedRow In lvwZaruky.Items

                If nestedRow.Index >= Me.Line Then

                    STid = CType(nestedRow.Tag, SelectedTag)

                    i = i + 25
                    ' Only the first wrapped line of the item name and the supplier is printed.
                    Dim lstv As ArrayList = Me.ShortLines(STid.Vec, 40)
                    .DrawString(lstv(0).ToString, font10b, Brushes.Black, 50, listTop + i)
                    .DrawString(STid.SerNum, font10b, Brushes.Black, 380, listTop + i)
                    .DrawString(STid.KonDat, font10b, Brushes.Black, 510, listTop + i)
                    .DrawString(STid.Optio2, font10b, Brushes.Black, 600, listTop + i)
                    .DrawString(STid.Cena, font10b, Brushes.Black, 700, listTop + i)

                    i = i + 15
                    lstv = Me.ShortLines(STid.Dodavatel, 40)
                    .DrawString(lstv(0).ToString, font10b, Brushes.Black, 50, listTop + i)
                    .DrawString(STid.Faktura, font10b, Brushes.Black, 380, listTop + i)
                    .DrawString(STid.PocDat, font10b, Brushes.Black, 510, listTop + i)
                    .DrawString(STid.Optio3, font10b, Brushes.Black, 600, listTop + i)

                    ' The page number is printed and Line moved to the next item; printing stops
                    ' at ToPage of a range, otherwise another page is requested.
                    If i >= 920 Then
                        .DrawString(Pages, fontpage, Brushes.Black, 750, 1100)
                        Me.Line = nestedRow.Index + 1
                        If Me.PrintDocument.PrinterSettings.PrintRange = Printing.PrintRange.SomePages Then
                            If Me.Pages >= Me.PrintDocument.PrinterSettings.ToPage Then
                                Exit Sub
                            End If
                        End If

                        e.HasMorePages = True
                        Exit Sub
                    End If
                End If
            Next

            ' After the last item comes a closing line and the total from the status bar; a page
            ' number is printed only when there is more than one page.
            .DrawLine(Pens.Black, 50, listTop + i + 20, 750, listTop + i + 20)
            i = i + 25
            .DrawString(Me.sbpPrice.Text, font10u, Brushes.Black, 690, listTop + i)
            If Pages > 1 Then
                .DrawString(Pages, fontpage, Brushes.Black, 750, 1100)
            End If

        End With

    End Sub

    ''' <summary>
    ''' Draws one page of the listing for Verze 1, with larger type and fewer columns. Paging
    ''' follows the same 40-unit steps as PrintDocument_PrintPage; item names wrap at 30 characters
    ''' and a second line is printed.
    ''' </summary>
    Private Sub PrintDocument_PrintPage_Free(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        proPrintUnits(e.Graphics)
        Dim font As New Font("Microsoft Sans Serif", 24, _
            FontStyle.Bold Or FontStyle.Italic)
        Dim fontp As New Font("Arial", 11, FontStyle.Bold Or FontStyle.Underline)
        Dim font11b As New Font("Arial", 11, FontStyle.Regular)
        Dim font11u As New Font("Arial", 11, FontStyle.Underline)
        Dim fontpage As New Font("Arial", 12, FontStyle.Bold)

        Dim dbRow As ceDatabaze.DatabazeRow = _
            CeDatabaze1.Databaze.FindByJmeno(IIf(JmenoLoad = coAll, JmenoDef, JmenoLoad))

        Dim i As Integer = 0
        Pages = Pages + 1
        If Me.PrintDocument.PrinterSettings.PrintRange = Printing.PrintRange.SomePages And _
                Me.Line = 0 Then
            Dim nestedI As ListViewItem
            For Each nestedI In lvwZaruky.Items
                If Me.Pages >= Me.PrintDocument.PrinterSettings.FromPage Then
                    i = 0
                    Me.Line = nestedI.Index
                    Exit For
                End If

                i = i + 40

                If i >= 920 Then
                    Pages = Pages + 1
                    i = 0
                End If
            Next
        End If

        With e.Graphics

            .DrawString("Záruky", font, Brushes.DarkRed, 120, 75)
            .DrawImage(Me.Icon.ToBitmap, New Rectangle(50, 55, 70, 70))

            ' Every filter other than Neprošlé is headed as expired items.
            Dim s As String
            If tsbNeprosle.Checked Then
                s = "Věci se zárukou"
            Else
                s = "Věci s prošlou zárukou"
            End If

            .DrawString(s, fontp, Brushes.Black, 50, 150)
            .DrawString(dbRow.SerNum, fontp, Brushes.Black, 350, 150)
            .DrawString(getFirstWord(dbRow.DatPoc), fontp, Brushes.Black, 500, 150)
            .DrawString(getFirstWord(dbRow.DatKon), fontp, Brushes.Black, 600, 150)
            .DrawString(getFirstWord(dbRow.Cena), fontp, Brushes.Black, 700, 150)

            Dim nestedRow As ListViewItem
            Dim STid As SelectedTag
            For Each nestedRow In lvwZaruky.Items

                If nestedRow.Index >= Me.Line Then

                    STid = CType(nestedRow.Tag, SelectedTag)

                    i = i + 25
                    Dim lstv As ArrayList = Me.ShortLines(STid.Vec, 30)
                    .DrawString(lstv(0).ToString, font11b, Brushes.Black, 50, 150 + i)
                    .DrawString(STid.SerNum, font11b, Brushes.Black, 350, 150 + i)
                    .DrawString(STid.PocDat, font11b, Brushes.Black, 500, 150 + i)
                    .DrawString(STid.KonDat, font11b, Brushes.Black, 600, 150 + i)
                    .DrawString(STid.Cena, font11b, Brushes.Black, 700, 150 + i)

                    i = i + 15
                    If lstv.Count = 2 Then
                        .DrawString(lstv(1).ToString, font11b, Brushes.Black, 50, 150 + i)
                    End If
                    .DrawString(STid.Optio1, font11b, Brushes.Black, 350, 150 + i)
                    .DrawString(STid.Optio2, font11b, Brushes.Black, 500, 150 + i)
                    .DrawString(STid.Optio3, font11b, Brushes.Black, 600, 150 + i)

                    If i >= 920 Then
                        .DrawString(Pages, fontpage, Brushes.Black, 750, 1100)
                        Me.Line = nestedRow.Index + 1
                        If Me.PrintDocument.PrinterSettings.PrintRange = Printing.PrintRange.SomePages Then
                            If Me.Pages >= Me.PrintDocument.PrinterSettings.ToPage Then
                                Exit Sub
                            End If
                        End If

                        e.HasMorePages = True
                        Exit Sub
                    End If
                End If
            Next
            i = i + 25
            .DrawString(Me.sbpPrice.Text, font11u, Brushes.Black, 695, 150 + i)
            If Pages > 1 Then
                .DrawString(Pages, fontpage, Brushes.Black, 750, 1100)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Splits Text on line feeds and wraps each piece longer than Size at the last space in its
    ''' first Size - 1 characters. For "aaa bbb ccc" and Size 8 that gives "aaa " and "bbb ccc". A
    ''' piece with no space past its first character stays long.
    ''' </summary>
    Private Function ShortLines(ByVal Text As String, ByVal Size As Integer) As ArrayList
        Dim arl As New ArrayList(Split(Text, vbLf))
        Dim j As Integer
        Do While j < arl.Count
            Dim s As String = CType(arl(j), String)
            Dim pos As Integer = j
            Do While Len(s) > Size
                Dim whole As String = s
                Dim i As Integer = (Strings.Left(whole, Size - 1)).LastIndexOf(" ") + 1
                If i = 1 Or i = 0 Then
                    Exit Do
                End If
                s = Microsoft.VisualBasic.Right(whole, Len(whole) - i)
                arl(pos) = Microsoft.VisualBasic.Left(whole, i)
                pos += 1
                arl.Insert(pos, s)
            Loop
            j = pos + 1
        Loop

        Return arl
    End Function

#End Region

#End Region

#Region "Kontrola"

    ''' <summary>
    ''' Each tick switches to the "U konce" filter over all categories. When some listed items are
    ''' unchecked and the day has changed since the last check, the window is shown, once per day.
    ''' </summary>
    Private Sub timKontrola_Tick(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles timKontrola.Tick
        If JmenoLoad = coAll Then
            If Not tsbUkonce.Checked Then
                proUncheckedAll()
                tsbUkonce.Checked = True
                proLoadListView()
            End If
            GoTo Aktivace
        End If

        If Not tsbUkonce.Checked Then
            proUncheckedAll()
            tsbUkonce.Checked = True
        End If
        ' Showing all categories makes the watch cover every category, not just the one last
        ' opened.
        JmenoLoad = coAll
        proLoadDatabaze()

Aktivace:
        ' Items checked in the ID column are left out: the window is shown only when some listed
        ' item is still unchecked.
        If lvwZaruky.Items.Count > 0 And _
                lvwZaruky.Items.Count <> lvwZaruky.CheckedItems.Count Then
            If KontrolaDnes < Today Then
                KontrolaDnes = Today
                proKontrola(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Status messages appear as a tray balloon while minimized, otherwise after the base title in
    ''' lower case.
    ''' </summary>
    Private Sub proShowInfo(ByVal Vzkaz As String)
        If Me.WindowState = FormWindowState.Minimized Then
            NotifyIcon.ShowBalloonTip(500, "", Vzkaz & ".", _
                ToolTipIcon.Info)
        Else
            Me.Text = MeCaption & " -" & Vzkaz.ToLower
        End If
    End Sub

    Public Sub proKontrola(ByVal Activate As Boolean)
        Me.NotifyIcon.ShowBalloonTip(100, "", IIf(Activate, "Hlídání aktivní.", "Hlídání pozastaveno."), _
                ToolTipIcon.Info)
        Me.timKontrola.Enabled = Activate
        ' 1 is FormWindowState.Minimized and 0 is Normal. Watching means minimized, hidden from
        ' the taskbar, with the check timer on. Under Mono the taskbar change recreates the window,
        ' which forgets a state set before, and Activate restores a minimized window.
        Me.ShowInTaskbar = Not Activate
        Me.WindowState = CType(If(Activate, 1, 0), FormWindowState)
        If Not Activate Then Me.Activate()
    End Sub

#End Region

#Region "NotifyIcon"

    Private Sub NotifyIcon_MouseClick(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles NotifyIcon.MouseClick
        ' A click on the tray icon while minimized shows the window and starts the remote download
        ' if it has not yet run.
        If Me.WindowState = FormWindowState.Minimized Then
            proKontrola(False)
            proAskSynchronize()
        End If
    End Sub

    Private Sub miOpen_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles miOpen.Click
        proKontrola(False)
        proAskSynchronize()
    End Sub

    Private Sub miKonec_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles miKonec.Click
        Me.Close()
    End Sub

    Private Sub miWatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miWatch.Click
        proChangeAutoStart(False)
    End Sub

    ''' <summary>
    ''' Turns autostart and the daily watch on or off and reports it in a balloon. SetOn is forced
    ''' on whenever autostart is currently off, so a call with False toggles: on turns off, off
    ''' turns on.
    ''' </summary>
    Private Sub proChangeAutoStart(Optional ByVal SetOn As Boolean = False)
        Me.NotifyIcon.BalloonTipIcon = ToolTipIcon.Info
        SetOn = SetOn OrElse Not getAutoStart()
        Me.tsbKonec.Checked = SetOn

        If SetOn Then
            Try
                ' The Run value holds the executable path with "-win", the exact form getAutoStart
                ' compares against.
                clsNGSRegistry.CreateValue(2, _
                 "Software\Microsoft\Windows\CurrentVersion\Run", "Zaruky", _
                 Application.ExecutablePath & " -win")
                NotifyIcon.BalloonTipTitle = "Hlídání aktivní"
                NotifyIcon.BalloonTipText = "autospouštění s Windows aktivováno"
            Catch
                NotifyIcon.BalloonTipText = "nelze zapsat autospouštění Záruk s Windows do registru"
                NotifyIcon.BalloonTipIcon = ToolTipIcon.Warning
            End Try

            ' The watch starts even when the registry write failed; only the balloon text differs.
            NotifyIcon.BalloonTipText = NotifyIcon.BalloonTipText & vbNewLine & _
                "denní kontrola Záruk aktivována"
            isHlidat = True
            proKontrola(True)
        Else
            clsNGSRegistry.DeleteValue(2, _
                "Software\Microsoft\Windows\CurrentVersion\Run", "Zaruky")
            NotifyIcon.BalloonTipTitle = "Hlídání zrušeno"
            NotifyIcon.BalloonTipText = "autospouštění deaktivováno"
            NotifyIcon.BalloonTipText = NotifyIcon.BalloonTipText & vbNewLine & _
                "denní kontrola vypnuta"
            isHlidat = False
            timKontrola.Enabled = False
        End If
        NotifyIcon.ShowBalloonTip(1000)

    End Sub

    Private Sub cmsSystray_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsSystray.Opening
        ' The open item is offered only while minimized, and exit and watch are disabled while any
        ' worker runs.
        miWatch.Image = IIf(isHlidat, My.Resources.m16checked, Nothing)
        miOpen.Visible = IIf(Me.WindowState = FormWindowState.Minimized, True, False)
        Dim Active As Boolean = IIf(threadUpload.IsBusy Or threadUpdate.IsBusy Or _
            threadSynch.IsBusy, False, True)
        miKonec.Enabled = Active
        miWatch.Enabled = Active
    End Sub

    ''' <summary>
    ''' True when the Run value, compared without case, is this executable's path followed by "
    ''' -win".
    ''' </summary>
    Private Function getAutoStart() As Boolean
        Return IIf(clsNGSRegistry.QueryRegValue(2, _
                   "Software\Microsoft\Windows\CurrentVersion\Run", "Zaruky", "").ToLower _
                   = Application.ExecutablePath.ToLower & " -win", True, False)
    End Function

#End Region

End Class
