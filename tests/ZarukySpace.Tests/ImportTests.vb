Imports System.IO

''' <summary>
''' Import of another zaruky.sdf and of an old zaruky.xml.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' Source returns the path passed to the child process in ZARUKY_SOURCE, and Nothing when a
    ''' scenario is started without that variable.
    ''' </summary>
    Private Shared Function Source() As String
        Return Environment.GetEnvironmentVariable("ZARUKY_SOURCE")
    End Function

    ''' <summary>
    ''' The click is posted rather than run through Ui, because it opens a modal file dialog and Ui
    ''' would wait until that dialog closed; ChooseFile then waits for the dialog, types the path
    ''' and presses Open.
    ''' </summary>
    Private Shared Sub Import(ByVal file As String)
        Post(Sub() Click(MainForm.tsbImport))
        ChooseFile("Otevřete databázi záruk", file, "Open")
    End Sub

    ''' <summary>
    ''' The import counts as ended only when all three hold at once on the UI thread: the import
    ''' button is enabled, the title carries "-db" as WaitList expects, and exactly listed items are
    ''' shown.
    ''' </summary>
    Private Shared Sub WaitImported(ByVal listed As Integer)
        WaitFor(Function() MainForm.tsbImport.Enabled AndAlso MainForm.Text.Contains("-db") AndAlso MainForm.lvwZaruky.Items.Count = listed, _
                "the end of the import")
    End Sub

    <Fact>
    Public Sub DatabaseIsImportedWithItsPasswordAndAttachments()
        ' The source database is built first in a copy of its own, with password heslo2, so its
        ' zaruky.sdf exists before the second copy starts with ZARUKY_SOURCE pointing at it.
        Dim other As New ProgramCopy()
        other.Run(NameOf(SourceScenario))
        Dim app As New ProgramCopy()
        app.Run(NameOf(ImportDatabaseScenario), "", New Dictionary(Of String, String) From {{"ZARUKY_SOURCE", other.File("zaruky.sdf")}})
    End Sub

    Public Shared Sub SourceScenario()
        RunProgram(Sub()
                       FirstStart("heslo2")
                       ' The attachment file is named as the item's ID followed by the name in
                       ' Prilohy, which is the same form the check at the end of
                       ' ImportDatabaseScenario reads back.
                       Dim id As Integer = AddItem("pracka", "P1", Today.AddDays(100), 1500D, 0D, "hlavní", Sub(row) row.Prilohy = "|faktura.txt")
                       File.WriteAllText(Path.Combine(Folder, "prilohy zaruk", id & "faktura.txt"), "faktura pracky")
                       AddItem("lednice", "L1", Today.AddDays(200))
                       ' The Smazano row is present in the source but must not arrive in the
                       ' import.
                       AddItem("smazana", "S1", Today.AddDays(300), 0D, 0D, "hlavní", Sub(row) row.Smazano = True)
                   End Sub)
    End Sub

    Public Shared Sub ImportDatabaseScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       AddItem("moje lednice", "L1", Today.AddDays(200))
                       ' The copy's own open database is offered first; a message box titled like
                       ' the main window answers it, and Confirm presses OK before the real
                       ' import.
                       Import(Path.Combine(Folder, "zaruky.sdf"))
                       Confirm(Ui(Function() MainForm.Text), "Do této databáze se budou přidávat data.")
                       Import(Source())
                       ' The file has another password than the open one, so the program asks for it.
                       Answer("Heslo databáze záruk", "heslo2")
                       ' Of the three source rows only "pracka" is added: "lednice" shares serial
                       ' L1 with "moje lednice", and "smazana" is marked deleted.
                       WaitImported(2)
                       ' The item with the same serial number and the deleted one stay out.
                       Assert.Equal({"moje lednice", "pracka"}, Listed(1).OrderBy(Function(t) t))
                       ' Column 0 holds the ID in this database, taken from the row whose column 1
                       ' is "pracka"; the attachment must exist under that ID.
                       Dim id As String = Listed(0)(Array.IndexOf(Listed(1), "pracka"))
                       Assert.Equal("faktura pracky", File.ReadAllText(Path.Combine(Folder, "prilohy zaruk", id & "faktura.txt")))
                   End Sub)
    End Sub

    <Fact>
    Public Sub OldXmlFileIsImported()
        Dim app As New ProgramCopy()
        app.Run(NameOf(ImportXmlScenario))
    End Sub

    ''' <summary>
    ''' The rows text goes into the document as it stands, so a cut-off fragment produces XML that
    ''' is not well formed.
    ''' </summary>
    Private Shared Function OldXml(ByVal folderName As String, ByVal rows As String) As String
        Dim old As String = Path.Combine(Folder, folderName, "zaruky.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(old))
        File.WriteAllText(old, "<?xml version=""1.0"" standalone=""yes""?>" & vbLf & "<dsZaruky>" & vbLf & rows & "</dsZaruky>" & vbLf)
        Return old
    End Function

    Public Shared Sub ImportXmlScenario()
        Dim old As String = OldXml("stare", _
            "  <Zaruky><ID>1</ID><Vec>Televize</Vec><SerNum>TV-1</SerNum><DatPoc>2020-01-15T00:00:00</DatPoc>" & _
            "<DatKon>2040-01-15T00:00:00</DatKon><Cena>1500.0000</Cena></Zaruky>" & vbLf & _
            "  <Zaruky><ID>2</ID><Vec>Radio</Vec><SerNum></SerNum><DatPoc>2021-02-01T00:00:00</DatPoc>" & _
            "<DatKon>2041-02-01T00:00:00</DatKon><Cena>299.5000</Cena></Zaruky>" & vbLf)
        ' An unclosed element makes this file malformed, which the program must refuse.
        Dim broken As String = OldXml("poskozena", "  <Zaruky><ID>1</ID><Vec>Pracka")
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       ' A damaged file is refused with a message.
                       Import(broken)
                       Confirm(Ui(Function() MainForm.Text), "Toto není databáze programu Záruky nebo je poškozena.")
                       Import(old)
                       WaitImported(2)
                       Assert.Equal({"Radio", "Televize"}, Listed(1).OrderBy(Function(t) t))
                       ' Imported items are uploaded at the next close.
                       Assert.False(Ui(Function() SaveCompleted))
                       ' Column 7 shows prices in Czech format, with a space between thousands and
                       ' a decimal comma; ordering by length and reversing puts "1 500,00" (8
                       ' characters) before "299,50" (6).
                       Assert.Equal({"1 500,00", "299,50"}, Listed(7).OrderBy(Function(t) t.Length).Reverse())
                   End Sub)
    End Sub

    <Fact>
    Public Sub ExpiredDatabaseIsRefused()
        Dim other As New ProgramCopy()
        other.Run(NameOf(StartTests.FirstStartScenario))
        ' The first copy's database is opened with nothing after the prefix that Sql adds; with
        ' Mods set to 101 the import below is expected to report it as expired.
        other.Sql("", "UPDATE Security SET Mods = 101")
        Dim app As New ProgramCopy()
        app.Run(NameOf(ImportExpiredScenario), "", New Dictionary(Of String, String) From {{"ZARUKY_SOURCE", other.File("zaruky.sdf")}})
    End Sub

    Public Shared Sub ImportExpiredScenario()
        RunProgram(Sub()
                       FirstStart()
                       Import(Source())
                       ' Any failure to open the file asks for its password first; Storno gives up.
                       Press(Dialog("Heslo databáze záruk"), "Storno")
                       ' The message box title includes the program's file version as
                       ' major.minor.build, so it is built from the assembly here rather than
                       ' written out.
                       Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(GetType(ZarukySpace.frmMain).Assembly.Location)
                       Confirm("Error num.5 in Záruky " & version.FileMajorPart & "." & version.FileMinorPart & "." & version.FileBuildPart, _
                           "Vybraná databáze je prošlá.")
                       ' Nothing is listed, since this copy has no items of its own and the import
                       ' added none.
                       Assert.Equal(0, Ui(Function() MainForm.lvwZaruky.Items.Count))
                   End Sub)
    End Sub

End Class
