Imports System.IO

''' <summary>
''' The edit form (frmUdaje) and its attachments.
''' </summary>
Public Class EditTests

    ''' <summary>
    ''' The click is posted without waiting because the edit form opens as a dialog, which is then
    ''' looked up by its caption.
    ''' </summary>
    Private Shared Function OpenEdit() As ZarukySpace.frmUdaje
        Post(Sub() Click(MainForm.tsbUpravit))
        Return CType(Dialog("Úpravy záruk"), ZarukySpace.frmUdaje)
    End Function

    ''' <summary>
    ''' Validates the fields as leaving them does, so that their values reach the row.
    ''' </summary>
    Private Shared Function Validate(ByVal udaje As ZarukySpace.frmUdaje) As Boolean
        ' ValidateChildren returns False as soon as any field's Validating handler cancels. Tests
        ' use this to check refused values that show no message.
        Return Ui(Function() udaje.ValidateChildren())
    End Function

    ''' <summary>
    ''' A new table is filled from the database on every call, so callers see saved rows rather than
    ''' the edit form's pending ones.
    ''' </summary>
    Private Shared Function Rows() As ZarukySpace.ceZaruky.ZarukyDataTable
        Dim data As New ZarukySpace.ceZaruky
        Ui(Sub() MainForm.AdapterZaruky.Fill(data.Zaruky))
        Return data.Zaruky
    End Function

    <Fact>
    Public Sub AddedItemsTakeTheEndDateFromYearsAndMonths()
        Dim app As New ProgramCopy()
        app.Run(NameOf(AddScenario))
    End Sub

    Public Shared Sub AddScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       Dim udaje As ZarukySpace.frmUdaje = OpenEdit()
                       Ui(Sub()
                              ' Pridat creates the new row first, and the field edits that follow
                              ' go into it.
                              udaje.cmdPridat.PerformClick()
                              udaje.cbxVec.Text = "Pracka"
                              udaje.txtSerNum.Text = "P-1"
                              udaje.txtPocDatum.Text = New Date(2020, 1, 15).ToShortDateString()
                              udaje.txtCena.Text = "1500"
                              udaje.txtRoky.Text = "2"
                              udaje.txtMesice.Text = "14"
                          End Sub)
                       Assert.True(Validate(udaje))
                       ' 14 months carry into a year: 3 years and 2 months after 15 January 2020.
                       Assert.Equal({"3", "2"}, Ui(Function() {udaje.txtRoky.Text, udaje.txtMesice.Text}))
                       ' The end date label is parsed with CDate in the current culture, the same
                       ' culture that formatted the start date.
                       Assert.Equal(New Date(2023, 3, 15), CDate(Ui(Function() udaje.lblKonDatum.Text)))
                       ' "nenulovat" copies the shown fields into the new item, otherwise it starts empty.
                       Ui(Sub()
                              udaje.ckbClear.Checked = True
                              udaje.cmdPridat.PerformClick()
                          End Sub)
                       ' The first character of lblPosition is the current record's number. The
                       ' copied item is the second one added, so it reads "2".
                       Assert.Equal({"Pracka", "P-1", "2"}, Ui(Function() {udaje.cbxVec.Text, udaje.txtSerNum.Text, udaje.lblPosition.Text(0).ToString()}))
                       Ui(Sub()
                              udaje.ckbClear.Checked = False
                              udaje.cmdPridat.PerformClick()
                          End Sub)
                       ' Without copying, the name box holds a single space and the serial number
                       ' box is empty.
                       Assert.Equal({" ", ""}, Ui(Function() {udaje.cbxVec.Text, udaje.txtSerNum.Text}))
                       Ui(Sub() udaje.cbxVec.Text = "Lednice")
                       Assert.True(Validate(udaje))
                       Ui(Sub() udaje.cmdUlozit.PerformClick())
                       ' The three rows are the first Pracka, its copy and Lednice.
                       WaitFor(Function() MainForm.lvwZaruky.Items.Count = 3, "the three saved items")
                       Dim saved As ZarukySpace.ceZaruky.ZarukyDataTable = Rows()
                       Assert.Equal({"Lednice", "Pracka", "Pracka"}, saved.Select(Function(r) r.Vec).OrderBy(Function(v) v))
                       ' The copy took both the serial number and the 3-year-2-month period, so
                       ' two rows end on 15 March 2023.
                       Assert.Equal(2, saved.Count(Function(r) r.DatKon = New Date(2023, 3, 15) AndAlso r.SerNum = "P-1"))
                       ' Cancel leaves the saved items as they are.
                       udaje = OpenEdit()
                       Ui(Sub()
                              udaje.cmdPridat.PerformClick()
                              udaje.cmdZpet.PerformClick()
                          End Sub)
                       ' A count of 1 means only the main window is still open.
                       WaitFor(Function() Application.OpenForms.Count = 1, "the edit form to close")
                       ' The row that was added and then cancelled is not stored, so three rows
                       ' remain.
                       Assert.Equal(3, Rows().Count)
                       ' A save that the database refuses, here of an item deleted meanwhile, keeps the
                       ' form open with its edits.
                       udaje = OpenEdit()
                       ' The ID of the record the form shows is read from the binding source's
                       ' current row.
                       Dim shown As Integer = Ui(Function() CType(CType(udaje.BindingSource1.Current, DataRowView).Row, ZarukySpace.ceZaruky.ZarukyRow).ID)
                       Dim data As ZarukySpace.ceZaruky.ZarukyDataTable = Rows()
                       ' The row is deleted through a separate table and the main form's adapter,
                       ' which leaves the form holding a row that no longer exists in the
                       ' database.
                       data.FindByID(shown).Delete()
                       Ui(Sub()
                              MainForm.AdapterZaruky.Update(data)
                              udaje.cbxVec.Text = "Zmeneno"
                          End Sub)
                       Assert.True(Validate(udaje))
                       ' The save is posted because it shows an error message that Confirm then
                       ' closes.
                       Post(Sub() udaje.cmdUlozit.PerformClick())
                       Confirm("err num: 5", "Concurrency violation")
                       ' The pause lets the save handler finish after its message before the
                       ' form's state is read.
                       Threading.Thread.Sleep(500)
                       ' The form stays visible and still shows the unsaved name.
                       Assert.Equal({"True", "Zmeneno"}, Ui(Function() {udaje.Visible.ToString(), udaje.cbxVec.Text}))
                       Ui(Sub() udaje.cmdZpet.PerformClick())
                       WaitFor(Function() Application.OpenForms.Count = 1, "the edit form to close")
                       Threading.Thread.Sleep(1000)
                   End Sub)
    End Sub

    <Fact>
    Public Sub InvalidFieldsAreRefused()
        Dim app As New ProgramCopy()
        app.Run(NameOf(ValidationScenario))
    End Sub

    Public Shared Sub ValidationScenario()
        RunProgram(Sub()
                       FirstStart()
                       Dim udaje As ZarukySpace.frmUdaje = OpenEdit()
                       Ui(Sub()
                              udaje.cmdPridat.PerformClick()
                              udaje.cbxVec.Text = ""
                          End Sub)
                       ' Validation is posted because the refusal shows a message box, and Confirm
                       ' has to close it while validation is still running.
                       Post(Sub() udaje.ValidateChildren())
                       Confirm("Úpravy záruk", "Nezadal(a) jste název/popis položky.")
                       Ui(Sub()
                              udaje.cbxVec.Text = "Pracka"
                              ' 10000000 is one more than the largest allowed amount, 9 999 999.
                              udaje.txtCena.Text = "10000000"
                          End Sub)
                       Post(Sub() udaje.ValidateChildren())
                       Confirm("Úpravy záruk", "Největší povolená částka je 9 999 999,00.")
                       Ui(Sub()
                              udaje.txtCena.Text = "100"
                              ' Month 13 does not exist, so the text cannot be parsed as a date.
                              udaje.txtPocDatum.Text = "31.13.2020"
                          End Sub)
                       Post(Sub() udaje.ValidateChildren())
                       Confirm("Úpravy záruk", "Vložte správný formát datumu")
                       ' Tab from an impossible date gives the same message and keeps the form open.
                       Ui(Sub()
                              ' 2024 is a leap year, but February still ends on the 29th, so the
                              ' 30th is impossible.
                              udaje.txtPocDatum.Text = "30.2.2024"
                              udaje.txtPocDatum.Focus()
                          End Sub)
                       ' SelectNextControl moves the focus forward the way Tab does, and leaving
                       ' the field triggers its validation.
                       Post(Sub() udaje.SelectNextControl(udaje.txtPocDatum, True, True, True, True))
                       ' The message is fetched as a form instead of passed to Confirm, so that it
                       ' can be activated before OK is pressed.
                       Dim message As Form = Dialog("Úpravy záruk")
                       Assert.Contains("Vložte správný formát datumu", MessageText(message))
                       ' Takes the focus, as it does on the user's screen.
                       Ui(Sub() message.Activate())
                       Press(message, "OK")
                       ' After OK the edit form is still open.
                       Assert.True(Ui(Function() udaje.Visible))
                       Ui(Sub() udaje.txtPocDatum.Text = Today.ToShortDateString())
                       ' A price that is no number or empty and negative years keep the focus without a message.
                       Ui(Sub() udaje.txtCena.Text = "levne")
                       ' Text that is not a number is refused without any message.
                       Assert.False(Validate(udaje))
                       Ui(Sub() udaje.txtCena.Text = "")
                       Assert.False(Validate(udaje))
                       Ui(Sub()
                              udaje.txtCena.Text = "100"
                              ' With a valid price restored, only the negative year count can
                              ' cause the refusal.
                              udaje.txtRoky.Text = "-1"
                          End Sub)
                       Assert.False(Validate(udaje))
                       Ui(Sub() udaje.txtRoky.Text = "1")
                       ' Once every field is valid, ValidateChildren returns True.
                       Assert.True(Validate(udaje))
                       Ui(Sub() udaje.cmdZpet.PerformClick())
                   End Sub)
    End Sub

    <Fact>
    Public Sub ItemsAreMarkedRestoredDeletedAndMoved()
        Dim app As New ProgramCopy()
        app.Run(NameOf(DeleteAndMoveScenario))
    End Sub

    Public Shared Sub DeleteAndMoveScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub()
                              ' The collection druha is written straight into the shared
                              ' collection table and saved, so it exists as a move target in the
                              ' form.
                              Dim collection As ZarukySpace.ceDatabaze.DatabazeRow = ZarukySpace.CeDatabaze1.Databaze.NewDatabazeRow()
                              collection.Jmeno = "druha"
                              ZarukySpace.CeDatabaze1.Databaze.AddDatabazeRow(collection)
                              MainForm.AdapterDatabaze.Update(ZarukySpace.CeDatabaze1.Databaze)
                              Click(MainForm.tsbVse)
                          End Sub)
                       ' The end dates 10, 20 and 30 days out keep the order a, b, c that the
                       ' First and Last buttons rely on.
                       Dim a As Integer = AddItem("a", "1", Today.AddDays(10))
                       Dim b As Integer = AddItem("b", "2", Today.AddDays(20))
                       Dim c As Integer = AddItem("c", "3", Today.AddDays(30))
                       Dim udaje As ZarukySpace.frmUdaje = OpenEdit()
                       ' The label reads as record 1, unchanged, out of 3.
                       Assert.StartsWith("1. záznam nezměněn z 3", Ui(Function() udaje.lblPosition.Text))
                       ' Mark flags the record as deleted and switches its menu text to "Obnovit".
                       ' A second click restores the record and switches the text back.
                       Ui(Sub() udaje.smiMark.PerformClick())
                       Assert.StartsWith("1. záznam smazán", Ui(Function() udaje.lblPosition.Text))
                       Assert.Equal("Obnovit", Ui(Function() udaje.smiMark.Text))
                       Ui(Sub() udaje.smiMark.PerformClick())
                       Assert.Equal("Označit", Ui(Function() udaje.smiMark.Text))
                       ' a is marked once more, and b is removed outright by Delete.
                       Ui(Sub()
                              udaje.smiMark.PerformClick()
                              udaje.btnNext.PerformClick()
                              udaje.smiDelete.PerformClick()
                          End Sub)
                       Ui(Sub() udaje.btnLast.PerformClick())
                       Assert.Equal("c", Ui(Function() udaje.cbxVec.Text))
                       Ui(Sub() udaje.cmsDelete.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "druha").PerformClick())
                       ' c is reported as record 2 because b is gone.
                       Assert.StartsWith("2. záznam přesunut", Ui(Function() udaje.lblPosition.Text))
                       Ui(Sub() udaje.btnFirst.PerformClick())
                       Assert.Equal("a", Ui(Function() udaje.cbxVec.Text))
                       Ui(Sub() udaje.cmdUlozit.PerformClick())
                       ' The list then shows only c: a is hidden by its mark and b no longer
                       ' exists.
                       WaitFor(Function() MainForm.lvwZaruky.Items.Count = 1, "the list without a and b")
                       Dim saved As ZarukySpace.ceZaruky.ZarukyDataTable = Rows()
                       ' The marked item a stays in the table with Smazano set, b has no row at
                       ' all, and c now belongs to druha.
                       Assert.True(saved.FindByID(a).Smazano)
                       Assert.Null(saved.FindByID(b))
                       Assert.Equal("druha", saved.FindByID(c).Databaze)
                   End Sub)
    End Sub

    <Fact>
    Public Sub EditOptionsAreKept()
        ' Both scenarios run on the same ProgramCopy, so the second one checks that the options
        ' set in the first come back.
        Dim app As New ProgramCopy()
        app.Run(NameOf(OptionsScenario))
        app.Run(NameOf(OptionsKeptScenario))
    End Sub

    Public Shared Sub OptionsScenario()
        RunProgram(Sub()
                       FirstStart()
                       Dim udaje As ZarukySpace.frmUdaje = OpenEdit()
                       Ui(Sub()
                              udaje.ckbLength.Checked = True
                              udaje.ckbClear.Checked = True
                          End Sub)
                       ' The length option raises the name box's limit to 80. Unchecking it in the
                       ' next run drops the limit to 40.
                       Assert.Equal(80, Ui(Function() udaje.cbxVec.MaxLength))
                       Ui(Sub() udaje.cmdZpet.PerformClick())
                   End Sub)
    End Sub

    Public Shared Sub OptionsKeptScenario()
        RunProgram(Sub()
                       WaitList()
                       Dim udaje As ZarukySpace.frmUdaje = OpenEdit()
                       Assert.Equal({True, True}, Ui(Function() {udaje.ckbLength.Checked, udaje.ckbClear.Checked}))
                       Assert.Equal(80, Ui(Function() udaje.cbxVec.MaxLength))
                       Ui(Sub() udaje.ckbLength.Checked = False)
                       Assert.Equal(40, Ui(Function() udaje.cbxVec.MaxLength))
                       Ui(Sub() udaje.cmdZpet.PerformClick())
                   End Sub)
    End Sub

    ''' <summary>
    ''' The stored attachment takes the source file's extension, so choosing a.txt under the name
    ''' "faktura" shows as "faktura.txt".
    ''' </summary>
    Private Shared Sub AddAttachment(ByVal udaje As ZarukySpace.frmUdaje, ByVal file As String, ByVal name As String)
        Post(Sub() udaje.smiAdd.PerformClick())
        ChooseFile("Vyberte soubor přílohy", file, "Open")
        Answer("Název přílohy", name)
        WaitFor(Function() udaje.smiRemove.DropDownItems.Cast(Of ToolStripItem)().Any(Function(i) i.Text = name & ".txt"), "the attachment " & name)
    End Sub

    ''' <summary>
    ''' smiRemove lists the attachments of the record the form currently shows.
    ''' </summary>
    Private Shared Function Attachments(ByVal udaje As ZarukySpace.frmUdaje) As String()
        Return Ui(Function() udaje.smiRemove.DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray())
    End Function

    <Fact>
    Public Sub AttachmentsAreKeptUnderTheItemID()
        Dim app As New ProgramCopy()
        app.Run(NameOf(AttachmentsScenario))
    End Sub

    Public Shared Sub AttachmentsScenario()
        ' Four source files with known contents ("obsah a" to "obsah d") are created outside the
        ' attachment store.
        Dim source As String = Path.Combine(Folder, "zdroj")
        Directory.CreateDirectory(source)
        For Each name As String In {"a", "b", "c", "d"}
            File.WriteAllText(Path.Combine(source, name & ".txt"), "obsah " & name)
        Next
        Dim store As String = Path.Combine(Folder, "prilohy zaruk")
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       ' The form opens at this old item, so the first attachment, faktura,
                       ' belongs to it.
                       Dim old As Integer = AddItem("stara", "S", Today.AddDays(10))
                       Dim udaje As ZarukySpace.frmUdaje = OpenEdit()
                       AddAttachment(udaje, Path.Combine(source, "a.txt"), "faktura")
                       Ui(Sub()
                              udaje.cmdPridat.PerformClick()
                              udaje.cbxVec.Text = "nova"
                          End Sub)
                       ' The new row's ID is read before saving, because the file names of its
                       ' attachments are built from it.
                       Dim added As Integer = Ui(Function() CInt(CType(udaje.BindingSource1.Current, DataRowView)("ID")))
                       AddAttachment(udaje, Path.Combine(source, "b.txt"), "navod")
                       AddAttachment(udaje, Path.Combine(source, "c.txt"), "foto")
                       Assert.True(Validate(udaje))
                       Ui(Sub() udaje.cmdUlozit.PerformClick())
                       WaitFor(Function() MainForm.lvwZaruky.Items.Count = 2, "the saved items")
                       ' Each stored file is named by the item's ID directly followed by the
                       ' attachment name. For example, navod.txt on an item with ID 7 is stored as
                       ' "7navod.txt".
                       Assert.Equal("obsah a", File.ReadAllText(Path.Combine(store, old & "faktura.txt")))
                       Assert.Equal("obsah b", File.ReadAllText(Path.Combine(store, added & "navod.txt")))
                       Assert.Equal("obsah c", File.ReadAllText(Path.Combine(store, added & "foto.txt")))
                       ' After a save, the "bak" folder no longer exists in the store.
                       Assert.False(Directory.Exists(Path.Combine(store, "bak")))

                       ' The form opens again at the item it closed on.
                       udaje = OpenEdit()
                       Assert.Equal({"navod.txt", "foto.txt"}, Attachments(udaje))
                       Ui(Sub() udaje.btnFirst.PerformClick())
                       ' Moving between records changes which attachments are listed.
                       Assert.Equal({"faktura.txt"}, Attachments(udaje))
                       Ui(Sub() udaje.btnLast.PerformClick())
                       ' Removing navod from the new item leaves only foto on it.
                       Ui(Sub() udaje.smiRemove.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "navod.txt").PerformClick())
                       Assert.Equal({"foto.txt"}, Attachments(udaje))
                       ' Removing an item's last attachment is saved too.
                       Ui(Sub() udaje.btnFirst.PerformClick())
                       Ui(Sub() udaje.smiRemove.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "faktura.txt").PerformClick())
                       Assert.Empty(Attachments(udaje))
                       Ui(Sub() udaje.cmdUlozit.PerformClick())
                       WaitFor(Function() Not File.Exists(Path.Combine(store, added & "navod.txt")), "the removed attachment's file to go")
                       Assert.True(File.Exists(Path.Combine(store, added & "foto.txt")))
                       ' faktura's file is deleted once the save runs, and the old item's Prilohy
                       ' becomes an empty string.
                       Assert.False(File.Exists(Path.Combine(store, old & "faktura.txt")))
                       Assert.Equal("", Rows().First(Function(r) r.ID = old).Prilohy)

                       udaje = OpenEdit()
                       AddAttachment(udaje, Path.Combine(source, "d.txt"), "zaloha")
                       ' An attachment added but not yet saved is kept in "bak" inside the store.
                       Assert.True(Directory.Exists(Path.Combine(store, "bak")))
                       Ui(Sub() udaje.cmdZpet.PerformClick())
                       WaitFor(Function() Not Directory.Exists(Path.Combine(store, "bak")), "the staged file to go")
                       ' Cancelling discards zaloha, so the store holds only the new item's foto
                       ' file.
                       Assert.Equal(1, Directory.GetFiles(store).Length)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AttachmentsAndLinksAreHandedToXdgOpen()
        Dim app As New ProgramCopy()
        ' The xdg-open stand-in writes each argument it gets on a line of its own.
        Dim stand As String = app.File("bin")
        Directory.CreateDirectory(stand)
        ' The script appends each argument it receives on its own line to opened.txt in the
        ' ProgramCopy's folder.
        File.WriteAllText(Path.Combine(stand, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" >> """ & app.File("opened.txt") & """" & vbLf)
        ' chmod makes the script executable, which it must be for PATH lookup to run it.
        Process.Start("chmod", "+x """ & Path.Combine(stand, "xdg-open") & """").WaitForExit()
        ' Putting the script's folder first in PATH makes the program find this xdg-open before
        ' the system one.
        app.Run(NameOf(OpenScenario), environment:=New Dictionary(Of String, String) From {{"PATH", stand & ":" & Environment.GetEnvironmentVariable("PATH")}})
    End Sub

    Public Shared Sub OpenScenario()
        File.WriteAllText(Path.Combine(Folder, "a.txt"), "obsah a")
        Dim opened As String = Path.Combine(Folder, "opened.txt")
        RunProgram(Sub()
                       FirstStart()
                       ' The link is stored without a scheme.
                       Dim id As Integer = AddItem("pracka", "P1", Today.AddDays(10), fill:=Sub(row) row.Optio2 = "www.zaruky.example.cz")
                       Dim udaje As ZarukySpace.frmUdaje = OpenEdit()
                       ' OnMouseDown is raised with the right button, the same as a right click on
                       ' the link box.
                       Post(Sub() Raise(udaje.txtOptio2, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
                       WaitFor(Function() File.Exists(opened), "the link handed to xdg-open")
                       Assert.Equal({"http://www.zaruky.example.cz"}, File.ReadAllLines(opened))
                       ' The file is deleted so that the next wait sees only the attachment's
                       ' write.
                       File.Delete(opened)
                       AddAttachment(udaje, Path.Combine(Folder, "a.txt"), "faktura")
                       Ui(Sub() udaje.cmdUlozit.PerformClick())
                       udaje = OpenEdit()
                       Post(Sub() udaje.cmsAttachment.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "faktura.txt").PerformClick())
                       WaitFor(Function() File.Exists(opened), "the attachment handed to xdg-open")
                       ' The opened path is the stored file, made of the item's ID and
                       ' "faktura.txt" inside "prilohy zaruk".
                       Assert.Equal({Path.Combine(Folder, "prilohy zaruk", id & "faktura.txt")}, File.ReadAllLines(opened))
                       Ui(Sub() udaje.cmdZpet.PerformClick())
                   End Sub)
    End Sub

End Class
