Imports System.IO

''' <summary>
''' Export to RTF, opened in the WordPad stand-in, and printing to the CUPS PDF printer in the
''' trial and freeware layouts, whole and as a page range.
''' </summary>
Public Class ExportPrintTests

    <Fact>
    Public Sub ExportWritesEachItemOnTwoLines()
        Dim app As New ProgramCopy()
        ' Run returns the scenario's output. That output must report the exported file being
        ' opened from the ProgramCopy's folder under ExportName.
        Dim output As String = app.Run(NameOf(ExportScenario))
        Assert.Contains("WordPad stand-in: asked to open " & app.File(ExportName), output)
    End Sub

    ''' <summary>
    ''' The file name the export offers for all collections today.
    ''' </summary>
    Private Shared ReadOnly ExportName As String = "Zaruky_všechny_" & Today.ToShortDateString() & ".rtf"

    Public Shared Sub ExportScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       For Each name As String In {"pracka", "lednice", "televize"}
                           ' Each end date lies the name's length in days ahead: pracka 6, lednice
                           ' 7, televize 8.
                           AddItem(name, "SN-" & name, Today.AddDays(name.Length), fill:=Sub(row)
                                                                                           row.Dodavatel = "obchod " & name
                                                                                           row.Faktura = "F-" & name
                                                                                           ' Longer than its column of 13.
                                                                                           row.Optio2 = "www." & name & ".com"
                                                                                           row.Optio3 = "o3 " & name
                                                                                       End Sub)
                       Next
                       Post(Sub() Click(MainForm.tsbExport))
                       ' The offered name is kept; only the folder is put in front of it.
                       Assert.Equal(ExportName, ChooseFile("Vyberte umístění, kam chcete exportovat data", Path.Combine(Folder, ExportName), "Save"))
                       WaitFor(Function() File.Exists(Path.Combine(Folder, ExportName)), "the exported file")
                       ' A RichTextBox created on the UI thread reads the RTF file and returns its
                       ' plain text line by line.
                       Dim lines() As String = Ui(Function()
                                                      Using rtb As New RichTextBox()
                                                          rtb.LoadFile(Path.Combine(Folder, ExportName))
                                                          Return rtb.Lines
                                                      End Using
                                                  End Function)
                       Dim expected As New List(Of String)
                       ' The list is sorted by the remaining time, so by the name's length here.
                       For Each name As String In {"pracka", "lednice", "televize"}
                           Dim datKon As String = Today.AddDays(name.Length).ToShortDateString()
                           ' The second line of each item expects a start date one year before
                           ' today.
                           Dim datPoc As String = Today.AddYears(-1).ToShortDateString()
                           ' The first line holds name, serial number, end date and link in
                           ' columns of 43, 18 and 13. The link comes last and is not padded. The
                           ' second line holds supplier, invoice, start date and Optio3, with
                           ' Optio3 padded to 13.
                           expected.Add(name.PadRight(43) & ("SN-" & name).PadRight(18) & datKon.PadRight(13) & "www." & name & ".com")
                           expected.Add(("obchod " & name).PadRight(43) & ("F-" & name).PadRight(18) & datPoc.PadRight(13) & ("o3 " & name).PadRight(13))
                       Next
                       ' Empty lines in the export are ignored in the comparison.
                       Assert.Equal(expected, lines.Where(Function(l) l <> ""))
                   End Sub)
    End Sub

    ''' <summary>
    ''' Prints through Tisk and its print dialog, for a page range when fromPage is given, and
    ''' waits for the program to hand the job over.
    ''' </summary>
    Private Shared Sub PrintList(Optional ByVal fromPage As Integer = 0, Optional ByVal toPage As Integer = 0)
        Post(Sub() Click(MainForm.tsbTisk))
        Dim dialog As Form = Harness.Dialog("Print")
        If fromPage > 0 Then
            Ui(Sub()
                   ' "Pages" enables the range boxes. The first TextBox in the "Print range" group
                   ' takes the start page and the second takes the end page.
                   FindControl(Of RadioButton)(dialog, "Pa&ges").Checked = True
                   Dim range() As TextBox = FindControl(Of GroupBox)(dialog, "Print range").Controls.OfType(Of TextBox)().ToArray()
                   range(0).Text = CStr(fromPage)
                   range(1).Text = CStr(toPage)
               End Sub)
        End If
        Press(dialog, "OK")
        ' Printing runs on the UI thread; this returns once it is done.
        Ui(Sub() Application.DoEvents())
    End Sub

    ''' <summary>
    ''' The text of each PDF that the CUPS PDF printer writes after since, oldest first.
    ''' </summary>
    Private Shared Function Printed(ByVal since As Date, ByVal count As Integer) As List(Of String)
        ' The CUPS PDF printer writes its files to the PDF folder in the home directory.
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "PDF")
        ' Polling stops after 60 seconds. If the expected count has not been reached by then, the
        ' assertion below fails.
        Dim limit As Date = Now.AddSeconds(60)
        Dim files As New List(Of FileInfo)
        Do
            Threading.Thread.Sleep(1000)
            If Directory.Exists(folder) Then
                ' Only PDFs written at or after since are counted, ordered by write time, so the
                ' first print job comes first.
                files = New DirectoryInfo(folder).GetFiles("*.pdf").Where(Function(f) f.LastWriteTime >= since) _
                    .OrderBy(Function(f) f.LastWriteTime).ToList()
            End If
        Loop Until files.Count >= count OrElse Now > limit
        Assert.Equal(count, files.Count)
        Threading.Thread.Sleep(1000)
        Return files.Select(Function(f)
                                ' pdftotext -layout keeps the printed columns and writes the text
                                ' to standard output ("-"). The output is read as UTF-8 so the
                                ' Czech letters survive.
                                Dim info As New ProcessStartInfo("pdftotext", "-layout """ & f.FullName & """ -")
                                info.UseShellExecute = False
                                info.StandardOutputEncoding = Text.Encoding.UTF8
                                info.RedirectStandardOutput = True
                                Using pdftotext As Process = Process.Start(info)
                                    Dim text As String = pdftotext.StandardOutput.ReadToEnd()
                                    pdftotext.WaitForExit()
                                    Return text
                                End Using
                            End Function).ToList()
    End Function

    <Fact>
    Public Sub PrintsTheListInTheTrialLayoutAndAPageRange()
        ' since is taken before the program starts, so PDFs left by earlier runs are not counted.
        Dim since As Date = Now.AddSeconds(-1)
        Dim app As New ProgramCopy()
        app.Run(NameOf(PrintTrialScenario))
        Dim pdfs As List(Of String) = Printed(since, 2)
        ' Thirty items take two pages of 23 items; the whole list first, then page 2 alone.
        Assert.Contains("Věci všechny", pdfs(0))
        Assert.Contains("Dodavatel", pdfs(0))
        For i As Integer = 1 To 30
            Assert.Contains("vec" & i.ToString("00"), pdfs(0))
            Assert.Contains("SN" & i.ToString("00"), pdfs(0))
        Next
        Assert.Contains("300,00 Kč", pdfs(0))
        ' pdftotext separates pages with a form feed, character 12. The whole list fills two
        ' non-empty pages.
        Assert.Equal(2, pdfs(0).Split(ChrW(12)).Count(Function(page) page.Trim() <> ""))
        Assert.Equal(1, pdfs(1).Split(ChrW(12)).Count(Function(page) page.Trim() <> ""))
        ' The page range printed only page 2, which starts at vec24 because page 1 holds 23 items.
        Assert.DoesNotContain("vec23", pdfs(1))
        Assert.Contains("vec24", pdfs(1))
        Assert.Contains("vec30", pdfs(1))
        ' The total of 30 × 10 = 300 appears on page 2 as well.
        Assert.Contains("300,00 Kč", pdfs(1))
    End Sub

    Public Shared Sub PrintTrialScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       For i As Integer = 1 To 30
                           ' The end dates of 1 to 30 days ahead keep the items in the order vec01
                           ' to vec30, each priced at 10.
                           AddItem("vec" & i.ToString("00"), "SN" & i.ToString("00"), Today.AddDays(i), 10D)
                       Next
                       Assert.True(Ui(Function() MainForm.tsbTisk.Enabled))
                       PrintList()
                       PrintList(2, 2)
                   End Sub)
    End Sub

    <Fact>
    Public Sub PrintsTheFreewareLayout()
        Dim since As Date = Now.AddSeconds(-1)
        Dim app As New ProgramCopy()
        app.Run(NameOf(PrintFreewareScenario))
        Dim pdf As String = Printed(since, 1)(0)
        Assert.Contains("Věci se zárukou", pdf)
        Assert.Contains("pracka", pdf)
        Assert.Contains("poznamka", pdf)
        Assert.Contains("1 500,00 Kč", pdf)
        ' The item's end date, one year ahead, is printed.
        Assert.Contains(Today.AddYears(1).ToShortDateString(), pdf)
    End Sub

    Public Shared Sub PrintFreewareScenario()
        RunProgram(Sub()
                       FirstStart(freeware:=True)
                       Ui(Sub() Click(MainForm.tsbNeprosle))
                       ' Optio1 is set so that its text "poznamka" can be found in the freeware
                       ' layout.
                       AddItem("pracka", "P1", Today.AddYears(1), 1500D, fill:=Sub(row) row.Optio1 = "poznamka")
                       PrintList()
                   End Sub)
    End Sub

End Class
