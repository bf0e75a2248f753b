Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Watching (Hlídat), the tray menu, the start with -win, the About dialog and the exit request
''' through shared memory.
''' </summary>
Public Class WatchTests

    Private Shared Function Autostart() As Object
        Using run As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            Return If(run Is Nothing, Nothing, run.GetValue("Zaruky"))
        End Using
    End Function

    <Fact>
    Public Sub WatchingRunsFromTheTrayAndChecksDaily()
        Dim app As New ProgramCopy()
        app.Run(NameOf(WatchScenario))
        app.Run(NameOf(StartedByAutostartScenario), "-win")
    End Sub

    Public Shared Sub WatchScenario()
        RunProgram(Sub()
                       FirstStart()
                       AddItem("pracka", "P1", Today.AddDays(10))
                       Ui(Sub() Click(MainForm.tsbKonec))
                       Assert.Equal(Application.ExecutablePath & " -win", Autostart())
                       WaitFor(Function() MainForm.WindowState = FormWindowState.Minimized AndAlso MainForm.timKontrola.Enabled, "the window in the tray")
                       ' The daily check brings the window back for an unticked item near its end.
                       Ui(Sub() Raise(MainForm.timKontrola, "OnTick", EventArgs.Empty))
                       WaitFor(Function() MainForm.WindowState = FormWindowState.Normal AndAlso Not MainForm.timKontrola.Enabled, "the window back")
                       ' Minimised by the user while watching, it goes back to the tray. The user's
                       ' window is active then, not the balloon tip that the check shows.
                       WaitFor(Function()
                                   MainForm.Activate()
                                   Return Form.ActiveForm Is MainForm
                               End Function, "the window active")
                       Ui(Sub() MainForm.WindowState = FormWindowState.Minimized)
                       WaitFor(Function() MainForm.timKontrola.Enabled AndAlso Not MainForm.ShowInTaskbar, "the window in the tray again")
                       Ui(Sub() MainForm.miOpen.PerformClick())
                       WaitFor(Function() MainForm.WindowState = FormWindowState.Normal, "the window opened from the tray")
                       ' Closed from the tray menu with watching still on.
                       Ui(Sub() MainForm.miKonec.PerformClick())
                   End Sub)
    End Sub

    Public Shared Sub StartedByAutostartScenario()
        RunProgram(Sub()
                       WaitList()
                       ' Started by the autostart, the window stays in the tray with the check timer on.
                       ' Mono reads the state from the X server once the window manager has taken the
                       ' window.
                       Threading.Thread.Sleep(2000)
                       Assert.True(Ui(Function() MainForm.WindowState = FormWindowState.Minimized AndAlso MainForm.timKontrola.Enabled AndAlso Not MainForm.ShowInTaskbar))
                       Ui(Sub() MainForm.miOpen.PerformClick())
                       WaitFor(Function() MainForm.WindowState = FormWindowState.Normal, "the window opened from the tray")
                       ' The tray menu's watch item turns watching off.
                       Ui(Sub() MainForm.miWatch.PerformClick())
                       Assert.Null(Autostart())
                       Assert.False(Ui(Function() MainForm.timKontrola.Enabled))
                   End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheLicenceAndChangesIt()
        Dim app As New ProgramCopy()
        app.Run(NameOf(AboutScenario))
    End Sub

    Public Shared Sub AboutScenario()
        RunProgram(Sub()
                       FirstStart()
                       Post(Sub() Click(MainForm.tsbInfo))
                       Dim about As ZarukySpace.frmVyrobil = CType(Dialog("O programu "), ZarukySpace.frmVyrobil)
                       Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(GetType(ZarukySpace.frmMain).Assembly.Location)
                       Assert.EndsWith(" Pro  Version " & version.FileMajorPart & "." & version.FileMinorPart & "." & version.FileBuildPart, _
                           Ui(Function() about.lblApp.Text))
                       Assert.Equal("Toto je zkušební verze,", Ui(Function() about.lblFree.Text))
                       Post(Sub() Raise(about.lblLic, "OnClick", EventArgs.Empty))
                       Dim licence As ZarukySpace.frmLicense = CType(Dialog("License"), ZarukySpace.frmLicense)
                       Assert.StartsWith("Licence Trial", Ui(Function() licence.txtReport.Text))
                       Ui(Sub() licence.rbnFree.Checked = True)
                       Assert.StartsWith("Licence Freeware", Ui(Function() licence.txtReport.Text))
                       Ui(Sub() licence.chkAgree.Checked = True)
                       WaitFor(Function() about.lblFree.Text = "Program je Freeware,", "the About dialog of the freeware")
                       Assert.False(Ui(Function() MainForm.tsbExport.Visible))
                       Ui(Sub() about.Close())
                   End Sub)
    End Sub

    <Fact>
    Public Sub ExitRequestInSharedMemoryClosesTheProgram()
        Dim app As New ProgramCopy()
        Try
            app.Run(NameOf(ExitRequestScenario))
        Finally
            File.Delete(Path.Combine(Path.GetTempPath(), "NORNENEX"))
        End Try
        Assert.Contains("<FormWidth>700</FormWidth>", File.ReadAllText(app.File("ZarukySet.xml")))
    End Sub

    ''' <summary>
    ''' Writes text into the shared memory as another program does.
    ''' </summary>
    Private Shared Sub Request(ByVal message As String)
        Dim data() As Byte = System.Text.Encoding.UTF8.GetBytes(message)
        Using memory As New FileStream(Path.Combine(Path.GetTempPath(), "NORNENEX"), FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
            memory.Write(BitConverter.GetBytes(data.Length), 0, 4)
            memory.Write(data, 0, data.Length)
        End Using
    End Sub

    Public Shared Sub ExitRequestScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() MainForm.Width = 700)
                       Request("NORNENEX:Zaruky:HELLO")
                       Threading.Thread.Sleep(2500)
                       Assert.True(Ui(Function() MainForm.Visible))
                       Request("NORNENEX:Zaruky:EXIT")
                       WaitEnded(5)
                   End Sub)
    End Sub

End Class
