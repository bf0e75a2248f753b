Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program keeps its files beside the executable that started the process, and under
''' dotnet test that is the test host. So each test runs the program in a process of its own:
''' ProgramCopy copies the program and this test assembly into a new folder and starts
''' ZarukySpace.Tests.exe there, which runs one scenario (a Shared Sub of a test class) with the
''' program's own forms in that folder.
''' </summary>
Public Class ProgramCopy

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "zaruky-tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Folder)
        For Each file As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            IO.File.Copy(file, Path.Combine(Folder, Path.GetFileName(file)))
        Next
    End Sub

    Public Function File(ByVal name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    ''' <summary>
    ''' Runs scenario in this folder, with programArgument as the program's command line, and
    ''' fails with the scenario's output when it fails. Returns the output.
    ''' </summary>
    Public Function Run(ByVal scenario As String, Optional ByVal programArgument As String = "", _
            Optional ByVal environment As Dictionary(Of String, String) = Nothing) As String
        Dim info As New ProcessStartInfo("mono", """" & File("ZarukySpace.Tests.exe") & """ " & programArgument)
        info.WorkingDirectory = Folder
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        ' Under cs_CZ.UTF-8 without that system locale Mono takes ASCII as the default encoding.
        info.StandardOutputEncoding = Text.Encoding.UTF8
        info.StandardErrorEncoding = Text.Encoding.UTF8
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("ZARUKY_SCENARIO") = scenario
        info.EnvironmentVariables("PATH") = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, _
            "..", "..", "..", "..", "..", "stubs")) & ":" & info.EnvironmentVariables("PATH")
        If environment IsNot Nothing Then
            For Each pair In environment
                info.EnvironmentVariables(pair.Key) = pair.Value
            Next
        End If
        Using child As Process = Process.Start(info)
            Dim errors As Task(Of String) = child.StandardError.ReadToEndAsync()
            Dim output As Task(Of String) = child.StandardOutput.ReadToEndAsync()
            If Not child.WaitForExit(90000) Then
                ' Mono writes the stacks of all threads on SIGQUIT.
                Process.Start("kill", "-QUIT " & child.Id).WaitForExit()
                Threading.Thread.Sleep(2000)
                child.Kill()
                Throw New Xunit.Sdk.XunitException(scenario & " did not end within 90 seconds." & vbLf & output.Result & errors.Result)
            End If
            ' A program that ends itself with End leaves exit code 0 before the scenario is done.
            If child.ExitCode <> 0 OrElse Not output.Result.Contains("Scenario done.") Then
                Throw New Xunit.Sdk.XunitException(scenario & " failed:" & vbLf & output.Result & errors.Result)
            End If
            Return output.Result
        End Using
    End Function

    ''' <summary>
    ''' Runs SQL statements on this copy's database, opened with the password the program gives.
    ''' </summary>
    Public Sub Sql(ByVal password As String, ByVal ParamArray statements() As String)
        Using conn As New System.Data.SqlServerCe.SqlCeConnection("DataSource=""" & File("zaruky.sdf") & _
                """; Password=""<database-password-prefix>" & password & """")
            conn.Open()
            For Each statement As String In statements
                Using cmd As New System.Data.SqlServerCe.SqlCeCommand(statement, conn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

End Class

''' <summary>
''' The side of the scenario: runs the program's main form on this thread and the scenario's
''' script on another, which acts on the forms through the UI thread as a user would.
''' </summary>
Public Module Harness

    Private Context As SynchronizationContext
    Private Running As Boolean
    Private PostFailure As Exception
    Private ReadOnly Handled As New HashSet(Of Form)
    Public MainForm As ZarukySpace.frmMain

    ''' <summary>
    ''' The folder of the program copy this process runs in.
    ''' </summary>
    Public ReadOnly Property Folder() As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    <STAThread>
    Public Function Main() As Integer
        Dim name As String = Environment.GetEnvironmentVariable("ZARUKY_SCENARIO")
        Dim scenario As MethodInfo = (From t In GetType(Harness).Assembly.GetTypes()
                                      Let m = t.GetMethod(name, BindingFlags.Public Or BindingFlags.Static)
                                      Where m IsNot Nothing Select m).First()
        Try
            scenario.Invoke(Nothing, Nothing)
            Console.WriteLine("Scenario done.")
            Return 0
        Catch ex As TargetInvocationException
            Console.Error.WriteLine(ex.InnerException.ToString())
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Starts the program through its application framework, runs script against it, and
    ''' returns once the program has ended. Whatever the script leaves open is closed at its end.
    ''' </summary>
    Public Sub RunProgram(ByVal script As Action)
        Dim failure As Exception = Nothing
        MainForm = ZarukySpace.My.MyProject.Forms.frmMain
        Context = SynchronizationContext.Current
        Dim worker As New Thread(Sub()
                                     Try
                                         script()
                                     Catch ex As Exception
                                         failure = ex
                                         ' Written at once, since a dialog left open may keep the program from ending.
                                         Console.Error.WriteLine(ex.ToString())
                                     End Try
                                     Try
                                         CloseAll()
                                     Catch
                                     End Try
                                 End Sub)
        worker.IsBackground = True
        Running = True
        worker.Start()
        ' The application framework, as the program's own start runs it, with frmMain as its main form.
        ZarukySpace.My.MyProject.Application.Run(Environment.GetCommandLineArgs().Skip(1).ToArray())
        Running = False
        If Not worker.Join(60000) Then failure = If(failure, New TimeoutException("The script did not end."))
        failure = If(failure, PostFailure)
        MainForm.Dispose()
        If failure IsNot Nothing Then Throw New Exception("Scenario failed", failure)
    End Sub

    ''' <summary>
    ''' Closes open dialogs, modal ones first, then the main window, until the program has ended.
    ''' </summary>
    Public Sub CloseAll()
        Do While Running
            Post(Sub()
                     ' A modal dialog first, then any other window such as a balloon tip, then the main window.
                     Dim forms As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
                     Dim modal As Form = forms.LastOrDefault(Function(f) f.Modal)
                     If modal Is Nothing Then modal = forms.LastOrDefault(Function(f) f IsNot MainForm)
                     If modal IsNot Nothing Then modal.Close() Else MainForm.Close()
                 End Sub)
            Thread.Sleep(500)
        Loop
    End Sub

    ''' <summary>
    ''' Waits for the program to end by itself.
    ''' </summary>
    Public Sub WaitEnded(ByVal seconds As Integer)
        Dim limit As Date = Now.AddSeconds(seconds)
        Do While Running
            If Now > limit Then Throw New TimeoutException("The program did not end.")
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' Runs f on the UI thread and returns its result, also while a modal dialog is open.
    ''' </summary>
    Public Function Ui(Of T)(ByVal f As Func(Of T)) As T
        Dim result As T
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            Context.Post(Sub()
                             Try
                                 result = f()
                             Catch ex As Exception
                                 failure = ex
                             End Try
                             done.Set()
                         End Sub, Nothing)
            If Not done.Wait(30000) Then Throw New TimeoutException("The UI thread did not answer.")
        End Using
        If failure IsNot Nothing Then Throw New Exception("On the UI thread: " & failure.Message, failure)
        Return result
    End Function

    Public Sub Ui(ByVal a As Action)
        Ui(Function()
               a()
               Return True
           End Function)
    End Sub

    ''' <summary>
    ''' Runs a on the UI thread without waiting, for an action that opens a modal dialog.
    ''' </summary>
    Public Sub Post(ByVal a As Action)
        Context.Post(Sub()
                         Try
                             a()
                         Catch ex As Exception
                             ' Mono drops an exception of a posted action, where the program would end.
                             PostFailure = ex
                             Console.Error.WriteLine(ex.ToString())
                         End Try
                     End Sub, Nothing)
    End Sub

    Public Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal what As String, Optional ByVal seconds As Integer = 30)
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until Ui(condition)
            If Now > limit Then Throw New TimeoutException("Waited in vain for: " & what)
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' Waits for a new visible dialog with this title and returns it.
    ''' </summary>
    Public Function Dialog(ByVal title As String) As Form
        Dim found As Form = Nothing
        WaitFor(Function()
                    found = Application.OpenForms.Cast(Of Form)().LastOrDefault( _
                        Function(f) f.Text = title AndAlso f.Visible AndAlso f IsNot MainForm AndAlso Not Handled.Contains(f))
                    Return found IsNot Nothing
                End Function, "a dialog titled " & title)
        Handled.Add(found)
        Return found
    End Function

    Public Function FindControl(Of T As Control)(ByVal parent As Control, Optional ByVal text As String = Nothing) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso (text Is Nothing OrElse c.Text = text) Then Return CType(c, T)
            Dim inner As T = FindControl(Of T)(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clicks the button captioned buttonText in the dialog.
    ''' </summary>
    Public Sub Press(ByVal form As Form, ByVal buttonText As String)
        Post(Sub() FindControl(Of Button)(form, buttonText).PerformClick())
        WaitFor(Function() Not form.Visible, "the dialog " & form.Text & " to close")
        ' A dialog that is shown again, such as the print dialog, counts as new then.
        Handled.Remove(form)
    End Sub

    ''' <summary>
    ''' Answers a dialog with one text box, such as InputBox or the password dialog, and presses OK.
    ''' </summary>
    Public Sub Answer(ByVal title As String, ByVal text As String)
        Dim form As Form = Dialog(title)
        Ui(Sub() FindControl(Of TextBox)(form).Text = text)
        Press(form, "OK")
    End Sub

    ''' <summary>
    ''' Gives a file path to Mono's open or save file dialog and presses its button. Returns the
    ''' file name that the dialog offered.
    ''' </summary>
    Public Function ChooseFile(ByVal title As String, ByVal file As String, ByVal buttonText As String) As String
        Dim chooser As Form = Dialog(title)
        Dim offered As String = Ui(Function()
                                       Dim box As ComboBox = chooser.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                       Dim text As String = box.Text
                                       box.Text = file
                                       Return text
                                   End Function)
        Press(chooser, buttonText)
        Return offered
    End Function

    ''' <summary>
    ''' The text of a message box, as Mono's MessageBoxForm keeps it.
    ''' </summary>
    Public Function MessageText(ByVal form As Form) As String
        Return Ui(Function() CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
    End Function

    ''' <summary>
    ''' Waits for a message box with this title, checks that its text contains expected, and
    ''' presses buttonText.
    ''' </summary>
    Public Sub Confirm(ByVal title As String, ByVal expected As String, Optional ByVal buttonText As String = "OK")
        Dim form As Form = Dialog(title)
        Assert.Contains(expected, MessageText(form))
        Press(form, buttonText)
        ' Under Mono the focus coming back may validate the field again and repeat the message.
        Thread.Sleep(300)
        Dim again As Form = Ui(Function() Application.OpenForms.Cast(Of Form)().LastOrDefault( _
            Function(f) f.Text = title AndAlso f.Visible AndAlso f IsNot form AndAlso f.Modal AndAlso f.GetType().Name = form.GetType().Name))
        If again IsNot Nothing AndAlso MessageText(again).Contains(expected) Then Press(again, buttonText)
    End Sub

    ''' <summary>
    ''' The first start of a new user: the database password asked for by InputBox (and then by
    ''' the password dialog when one is given), the licence chosen and agreed to, the main list.
    ''' </summary>
    Public Sub FirstStart(Optional ByVal password As String = "", Optional ByVal freeware As Boolean = False)
        Answer("Heslo databáze", password)
        If password <> "" Then Answer("Heslo databáze záruk", password)
        Dim licence As ZarukySpace.frmLicense = CType(Dialog("License"), ZarukySpace.frmLicense)
        Ui(Sub()
               If freeware Then licence.rbnFree.Checked = True
               licence.chkAgree.Checked = True
           End Sub)
        WaitList()
    End Sub

    Public Sub WaitList()
        WaitFor(Function() MainForm.Text.Contains("-db"), "the main list")
    End Sub

    ''' <summary>
    ''' Adds an item through the program's own table adapter, with what fill sets, and reloads the
    ''' main list.
    ''' </summary>
    Public Function AddItem(ByVal vec As String, ByVal serNum As String, ByVal datKon As Date, _
            Optional ByVal cena As Decimal = 0, Optional ByVal cenaOpt As Decimal = 0, _
            Optional ByVal databaze As String = "hlavní", _
            Optional ByVal fill As Action(Of ZarukySpace.ceZaruky.ZarukyRow) = Nothing) As Integer
        Return Ui(Function()
                      Dim data As New ZarukySpace.ceZaruky
                      MainForm.AdapterZaruky.Fill(data.Zaruky)
                      Dim row As ZarukySpace.ceZaruky.ZarukyRow = data.Zaruky.AddZarukyRow(vec, serNum, Today.AddYears(-1), datKon, _
                          cena, "", "", "", "", "", Now, False, databaze, Date.MinValue, False, "", "", cenaOpt)
                      row.SetDatOptNull()
                      If fill IsNot Nothing Then fill(row)
                      MainForm.AdapterZaruky.Update(data.Zaruky)
                      MainForm.proLoadDatabazeData()
                      MainForm.proLoadDatabaze()
                      Return row.ID
                  End Function)
    End Function

    ''' <summary>
    ''' The texts of the listed items' columns, column index by index.
    ''' </summary>
    Public Function Listed(ByVal column As Integer) As String()
        Return Ui(Function() MainForm.lvwZaruky.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(column).Text).ToArray())
    End Function

    ''' <summary>
    ''' Clicks a button of the main window's tool bar, which dispatches by ItemClicked.
    ''' </summary>
    Public Sub Click(ByVal item As ToolStripItem)
        Raise(item.Owner, "OnItemClicked", New ToolStripItemClickedEventArgs(item))
    End Sub

    ''' <summary>
    ''' Calls a protected or private method, such as a control's On... event raiser.
    ''' </summary>
    Public Sub Raise(ByVal target As Object, ByVal method As String, ByVal ParamArray args() As Object)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public, Nothing, _
            args.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(target, args)
    End Sub

End Module
