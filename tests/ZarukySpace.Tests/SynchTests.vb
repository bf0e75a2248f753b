Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' A real FTP server on a loopback port, 21 unless given (Debian's python3-pyftpdlib, run by
''' /usr/bin/python3), serving a new folder with a "zaloha" subfolder to the user zaruky.
''' </summary>
Public Class FtpServer
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own Root under a shared temp folder, so repeated servers never see
    ''' each other's files. The "zaloha" subfolder created in New is the folder that the tests'
    ''' remote paths name.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "zaruky-tests", "ftp-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Server As Process

    ''' <summary>
    ''' The server starts with user "zaruky", password "heslo", write access (-w) and Root as its
    ''' home. The constructor then polls with a TCP connect every 200 ms. After 20 seconds it
    ''' rethrows the last SocketException, so a test can use the server as soon as New returns.
    ''' </summary>
    Public Sub New(Optional ByVal port As Integer = 21)
        Directory.CreateDirectory(Path.Combine(Root, "zaloha"))
        Dim info As New ProcessStartInfo("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & port & " -u zaruky -P heslo -w -d """ & Root & """")
        info.UseShellExecute = False
        info.RedirectStandardError = True
        Server = Process.Start(info)
        ' Reading the redirected error stream asynchronously keeps the server from blocking on a
        ' full pipe.
        Server.BeginErrorReadLine()
        Dim limit As Date = Now.AddSeconds(20)
        Do
            Try
                Using client As New TcpClient("127.0.0.1", port)
                    ' A single accepted connection is enough proof that the server is listening.
                    ' Using closes that client at once.
                    Exit Do
                End Using
            Catch ex As SocketException
                If Now > limit Then Throw
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' WaitForExit after Kill makes sure the process has ended before the port is reused by the
    ''' next FtpServer.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Server.WaitForExit()
    End Sub

End Class

''' <summary>
''' The Synchro dialog, the upload at close, the download and merge at start in passive and
''' active mode, the merge rules and the local backup.
''' </summary>
Public Class SynchTests

    ''' <summary>
    ''' Fills the Synchro dialog for the loopback server and presses Apply.
    ''' </summary>
    Private Shared Function ApplySynchro(ByVal password As String, ByVal remote As String, Optional ByVal port As Integer = 21) As ZarukySpace.frmSynch
        ' Every field is filled in one step, and the network box is ticked. Apply is pressed
        ' through Post, and each caller then answers a "Test připojení" box with Confirm, so the
        ' box is left open for the caller to handle.
        Dim synch As ZarukySpace.frmSynch = CType(Dialog("Synchronizace XML databáze"), ZarukySpace.frmSynch)
        Ui(Sub()
               synch.ckbNetwork.Checked = True
               synch.txtFTP.Text = "127.0.0.1"
               synch.txtUser.Text = "zaruky"
               synch.mtbPass.Text = password
               synch.txtNetwork.Text = remote
               synch.nudPort.Value = port
           End Sub)
        Post(Sub() synch.btnApply.PerformClick())
        Return synch
    End Function

    ''' <summary>
    ''' Port 87 is used instead of the default 21, so the saved ConnPort proves that the port field
    ''' is stored. Since "heslo" must not appear anywhere in the settings, the FTP password is never
    ''' written in plain text.
    ''' </summary>
    <Fact>
    Public Sub SynchroDialogTestsTheConnectionAndSavesIt()
        Using server As New FtpServer(87)
            Dim app As New ProgramCopy()
            app.Run(NameOf(SynchroDialogScenario))
            Dim settings As String = File.ReadAllText(app.File("ZarukySet.xml"))
            Assert.Contains("<UseNetwork>true</UseNetwork>", settings)
            Assert.Contains("<ConnString>127.0.0.1/zaloha/ZarukyRem.zip</ConnString>", settings)
            Assert.Contains("<ConnPort>87</ConnPort>", settings)
            Assert.DoesNotContain("heslo", settings)
        End Using
    End Sub

    ''' <summary>
    ''' Three tries are made through one dialog. The wrong password fails to connect. The right
    ''' password with the missing folder "chybi" is reported as a missing folder. The right folder
    ''' succeeds. Once Apply turns disabled, the settings have been saved.
    ''' </summary>
    Public Shared Sub SynchroDialogScenario()
        RunProgram(Sub()
                       FirstStart()
                       Post(Sub() Click(MainForm.tsbSynch))
                       Dim synch As ZarukySpace.frmSynch = ApplySynchro("spatne", "127.0.0.1/zaloha/ZarukyRem.zip", 87)
                       Confirm("Test připojení", "Nepodařilo se připojit k FTP serveru.")
                       Ui(Sub() synch.mtbPass.Text = "heslo")
                       Ui(Sub() synch.txtNetwork.Text = "127.0.0.1/chybi/ZarukyRem.zip")
                       Post(Sub() synch.btnApply.PerformClick())
                       Confirm("Test připojení", "Adresář ´chybi´ na FTP serveru neexistuje.")
                       Ui(Sub() synch.txtNetwork.Text = "127.0.0.1/zaloha/ZarukyRem.zip")
                       Post(Sub() synch.btnApply.PerformClick())
                       Confirm("Test připojení", "Test připojení byl úspěšný.")
                       WaitFor(Function() Not synch.btnApply.Enabled, "the settings saved")
                       Ui(Sub() synch.Close())
                   End Sub)
    End Sub

    ''' <summary>
    ''' A's first run must create the remote file, and B's run must write it again later. The
    ''' ConnType in A's settings is then switched from 0 to 1. After A's next run, the 1 must still
    ''' be there, and no ZarukyRem.sdf may be left in A's folder.
    ''' </summary>
    <Fact>
    Public Sub TwoCopiesShareTheRemoteDatabaseInBothModes()
        Using server As New FtpServer()
            Dim remote As String = Path.Combine(server.Root, "zaloha", "ZarukyRem.zip")
            Dim copyA As New ProgramCopy()
            Dim copyB As New ProgramCopy()
            copyA.Run(NameOf(FirstCopyScenario))
            Assert.True(File.Exists(remote))
            Dim uploadedByA As Date = File.GetLastWriteTime(remote)
            copyB.Run(NameOf(SecondCopyScenario))
            Assert.True(File.GetLastWriteTime(remote) > uploadedByA)
            ' The next start of A downloads and uploads in active mode.
            File.WriteAllText(copyA.File("ZarukySet.xml"), File.ReadAllText(copyA.File("ZarukySet.xml")) _
                .Replace("<ConnType>0</ConnType>", "<ConnType>1</ConnType>"))
            copyA.Run(NameOf(FirstCopyAgainScenario))
            Assert.Contains("<ConnType>1</ConnType>", File.ReadAllText(copyA.File("ZarukySet.xml")))
            Assert.False(File.Exists(copyA.File("ZarukyRem.sdf")))
        End Using
    End Sub

    ''' <summary>
    ''' A adds "pracka" at price 100 after the connection test, so the upload on close carries this
    ''' item.
    ''' </summary>
    Public Shared Sub FirstCopyScenario()
        RunProgram(Sub()
                       FirstStart()
                       Post(Sub() Click(MainForm.tsbSynch))
                       Dim synch As ZarukySpace.frmSynch = ApplySynchro("heslo", "127.0.0.1/zaloha/ZarukyRem.zip")
                       Confirm("Test připojení", "Test připojení byl úspěšný.")
                       Ui(Sub() synch.Close())
                       AddItem("pracka", "P1", Today.AddYears(1), 100D)
                       ' Closing uploads the database and closes once the upload ends.
                       Ui(Sub() MainForm.Close())
                       WaitEnded(30)
                   End Sub)
    End Sub

    ''' <summary>
    ''' "Yes" to the message that the location already holds a database takes in the remote data.
    ''' Afterwards the list shows only A's item "pracka".
    ''' </summary>
    Public Shared Sub SecondCopyScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       Post(Sub() Click(MainForm.tsbSynch))
                       Dim synch As ZarukySpace.frmSynch = ApplySynchro("heslo", "127.0.0.1/zaloha/ZarukyRem.zip")
                       Confirm("Test připojení", "Umístění již obsahuje databázi.", "Yes")
                       WaitFor(Function() MainForm.lvwZaruky.Items.Count = 1, "the item of the other copy")
                       Assert.Equal({"pracka"}, Listed(1))
                       Ui(Sub() synch.Close())
                       ' Edited here later, the item is newer than the copy of A.
                       Ui(Sub()
                              ' The price change goes straight through the form's adapter, not
                              ' through the item dialog. Only Cena = 250 and the new Upraveno
                              ' matter to the upload on close.
                              Dim data As New ZarukySpace.ceZaruky
                              MainForm.AdapterZaruky.Fill(data.Zaruky)
                              data.Zaruky(0).Cena = 250D
                              data.Zaruky(0).Upraveno = Now
                              MainForm.AdapterZaruky.Update(data.Zaruky)
                          End Sub)
                       Ui(Sub() MainForm.Close())
                       WaitEnded(30)
                   End Sub)
    End Sub

    Public Shared Sub FirstCopyAgainScenario()
        RunProgram(Sub()
                       ' "-synchroní" in the window title marks the sync at start. Column 7 must
                       ' then show B's 250,00 instead of A's 100.
                       WaitFor(Function() MainForm.Text.Contains("-synchroní"), "the sync at start")
                       Ui(Sub() Click(MainForm.tsbVse))
                       Assert.Equal({"250,00"}, Listed(7))
                       Ui(Sub() MainForm.Close())
                       WaitEnded(30)
                   End Sub)
    End Sub

    ''' <summary>
    ''' No FTP server is used here. Another copy's zaruky.sdf serves as the remote database and is
    ''' passed in through ZARUKY_REMOTE. After the merge, ZarukyRem.sdf must be gone.
    ''' </summary>
    <Fact>
    Public Sub MergeRulesOfTheSynchronisation()
        Dim remoteCopy As New ProgramCopy()
        remoteCopy.Run(NameOf(RemoteDatabaseScenario))
        Dim app As New ProgramCopy()
        app.Run(NameOf(MergeScenario), environment:=New Dictionary(Of String, String) From {{"ZARUKY_REMOTE", remoteCopy.File("zaruky.sdf")}})
        Assert.False(File.Exists(app.File("ZarukyRem.sdf")))
    End Sub

    ''' <summary>
    ''' The remote database gets a "chata" database row, copied from "hlavní" with a changed Cena
    ''' caption. It also gets five items: pracka 999 dated now, lednice 5 dated two days back,
    ''' televize marked deleted, KOLO with an empty serial, and stan in "chata".
    ''' </summary>
    Public Shared Sub RemoteDatabaseScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub()
                              Dim main As ZarukySpace.ceDatabaze.DatabazeRow = ZarukySpace.CeDatabaze1.Databaze.FindByJmeno("hlavní")
                              Dim chata As ZarukySpace.ceDatabaze.DatabazeRow = ZarukySpace.CeDatabaze1.Databaze.NewDatabazeRow()
                              chata.ItemArray = main.ItemArray
                              chata.Jmeno = "chata"
                              chata.Cena = "Cena chaty"
                              ZarukySpace.CeDatabaze1.Databaze.AddDatabazeRow(chata)
                              MainForm.AdapterDatabaze.Update(ZarukySpace.CeDatabaze1.Databaze)
                          End Sub)
                       AddItem("pracka", "P1", Today.AddYears(1), 999D)
                       AddItem("lednice", "L1", Today.AddYears(1), 5D, fill:=Sub(row) row.Upraveno = Now.AddDays(-2))
                       AddItem("televize", "T1", Today.AddYears(1), fill:=Sub(row) row.Smazano = True)
                       AddItem("KOLO", "", Today.AddYears(1), 77D)
                       AddItem("stan", "S1", Today.AddYears(1), databaze:="chata")
                   End Sub)
    End Sub

    ''' <summary>
    ''' Every local item is one day old. Trace: pracka P1 matches by serial, and the newer remote
    ''' wins with 999. lednice L1 keeps 50, because its remote row is two days old. televize is
    ''' replaced by the newer deleted row and disappears. kolo has no serial, so with SynchVec it
    ''' matches KOLO by name regardless of case and becomes "KOLO 77,00". stan is added with a price
    ''' of 0,00.
    ''' </summary>
    Public Shared Sub MergeScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       Dim older As Action(Of ZarukySpace.ceZaruky.ZarukyRow) = Sub(row) row.Upraveno = Now.AddDays(-1)
                       AddItem("pracka", "P1", Today.AddYears(1), 100D, fill:=older)
                       AddItem("lednice", "L1", Today.AddYears(1), 50D, fill:=older)
                       AddItem("televize", "T1", Today.AddYears(1), 30D, fill:=older)
                       AddItem("kolo", "", Today.AddYears(1), 10D, fill:=older)
                       ' Matched by serial number first, then by name.
                       Ui(Sub() ZarukySpace.dsSet.Setting(0).SynchVec = True)
                       ' The remote file is copied under the name ZarukyRem.sdf, and
                       ' proSynchronize is called directly instead of through FTP.
                       File.Copy(Environment.GetEnvironmentVariable("ZARUKY_REMOTE"), Path.Combine(Folder, "ZarukyRem.sdf"))
                       Ui(Sub() MainForm.proSynchronize())
                       ' Columns 1 and 7 come from two separate reads of the list, and Zip pairs
                       ' them by position.
                       Dim items = Listed(1).Zip(Listed(7), Function(vec, cena) vec & " " & cena).OrderBy(Function(t) t)
                       Assert.Equal({"KOLO 77,00", "lednice 50,00", "pracka 999,00", "stan 0,00"}, items)
                       Assert.NotNull(Ui(Function() ZarukySpace.CeDatabaze1.Databaze.FindByJmeno("chata")))
                   End Sub)
    End Sub

    ''' <summary>
    ''' The backup folder exists before the first run. That run turns on the local backup with
    ''' attachments. The next start must then leave today's zip, whose unpacked database is equal
    ''' byte for byte to the database file after the run, along with the attachment copy.
    ''' </summary>
    <Fact>
    Public Sub LocalBackupOncePerDay()
        Dim app As New ProgramCopy()
        Dim backup As String = app.File("zaloha")
        Directory.CreateDirectory(backup)
        app.Run(NameOf(LocalBackupSettingScenario))
        app.Run(NameOf(LocalBackupScenario))
        Assert.True(File.Exists(Path.Combine(backup, "zaruky.sdf.zip")))
        Assert.Equal(File.ReadAllBytes(app.File("zaruky.sdf")), File.ReadAllBytes(Path.Combine(backup, "zaruky.sdf")))
        Assert.Equal("priloha", File.ReadAllText(Path.Combine(backup, "prilohy zaruk", "1_a.txt")))
    End Sub

    Public Shared Sub LocalBackupSettingScenario()
        RunProgram(Sub()
                       FirstStart()
                       Post(Sub() Click(MainForm.tsbSynch))
                       Dim synch As ZarukySpace.frmSynch = CType(Dialog("Synchronizace XML databáze"), ZarukySpace.frmSynch)
                       Ui(Sub()
                              ' Unlike ApplySynchro, Apply is pressed in the same step, no box is
                              ' answered afterwards, and the network box stays unticked.
                              synch.txtLocal.Text = Path.Combine(Folder, "zaloha")
                              synch.ckbLocal.Checked = True
                              synch.chkAttach.Checked = True
                              synch.btnApply.PerformClick()
                          End Sub)
                       Ui(Sub() synch.Close())
                       AddItem("pracka", "P1", Today.AddYears(1))
                       ' The attachment is written straight into the program's "prilohy zaruk"
                       ' folder. File.WriteAllText creates no folders, so that folder must already
                       ' exist at this point.
                       File.WriteAllText(Path.Combine(Folder, "prilohy zaruk", "1_a.txt"), "priloha")
                   End Sub)
    End Sub

    Public Shared Sub LocalBackupScenario()
        RunProgram(Sub()
                       WaitList()
                       Dim archive As String = Path.Combine(Folder, "zaloha", "zaruky.sdf.zip")
                       Assert.Equal(Today, File.GetLastWriteTime(archive).Date)
                       ZarukySpace.DecompressFile(archive, Path.Combine(Folder, "zaloha", "zaruky.sdf"))
                       ' The zip is checked once, but the attachment copy is waited for, because
                       ' the copy may finish after the list appears.
                       WaitFor(Function() File.Exists(Path.Combine(Folder, "zaloha", "prilohy zaruk", "1_a.txt")), "the copied attachment")
                   End Sub)
    End Sub

End Class
