''' <summary>
''' The main list: filters, remaining time, totals, sorting, ticking and Find.
''' </summary>
Public Class ListTests

    <Fact>
    Public Sub FiltersShowItemsByTheirWarrantyEnd()
        ' Run starts one child process for the scenario and throws with its output if the scenario
        ' fails or never prints "Scenario done.".
        Dim app As New ProgramCopy()
        app.Run(NameOf(FiltersScenario))
    End Sub

    Public Shared Sub FiltersScenario()
        RunProgram(Sub()
                       FirstStart()
                       ' End dates relative to today: one expired 10 days ago, then 20, 50 and 80
                       ' days ahead, and two years ahead.
                       AddItem("prosla", "A", Today.AddDays(-10))
                       AddItem("za 20 dni", "B", Today.AddDays(20))
                       AddItem("za 50 dni", "C", Today.AddDays(50))
                       AddItem("za 80 dni", "D", Today.AddDays(80))
                       AddItem("za 2 roky", "E", Today.AddYears(2))
                       ' U konce is checked at start, with two months.
                       Assert.Equal({"za 20 dni", "za 50 dni"}, Listed(1).OrderBy(Function(t) t))
                       ' After smi1 only the 20-day item is listed; after smi3, the items at 20,
                       ' 50 and 80 days are listed, while the expired item and the two-year item
                       ' stay out.
                       Ui(Sub() MainForm.smi1.PerformClick())
                       Assert.Equal({"za 20 dni"}, Listed(1))
                       Ui(Sub() MainForm.smi3.PerformClick())
                       Assert.Equal(3, Listed(1).Length)
                       ' tsbProsle lists only the expired item, tsbNeprosle the four not yet
                       ' expired, and tsbVse all five.
                       Ui(Sub() Click(MainForm.tsbProsle))
                       Assert.Equal({"prosla"}, Listed(1))
                       Ui(Sub() Click(MainForm.tsbNeprosle))
                       Assert.Equal(4, Listed(1).Length)
                       Ui(Sub() Click(MainForm.tsbVse))
                       Assert.Equal(5, Listed(1).Length)
                   End Sub)
    End Sub

    <Fact>
    Public Sub RemainingTimeAndTotals()
        Dim app As New ProgramCopy()
        app.Run(NameOf(RemainingTimeAndTotalsScenario))
    End Sub

    Public Shared Sub RemainingTimeAndTotalsScenario()
        RunProgram(Sub()
                       FirstStart()
                       ' All items are listed, so the new ones show regardless of how far away
                       ' their end date is.
                       Ui(Sub() Click(MainForm.tsbVse))
                       ' frmMain's own example: 400 days give 1 year, 1 month and 3 days.
                       AddItem("pracka", "P1", Today.AddDays(399), 1500D, 2000D)
                       AddItem("lednice", "L1", Today.AddYears(3), 1000.5D, 1200D)
                       ' Row 0 is pracka, the item ending sooner, because the list opens sorted by
                       ' remaining time; its columns 4, 5 and 6 hold years, months and days.
                       Assert.Equal({"1", "1", "3"}, {Listed(4)(0), Listed(5)(0), Listed(6)(0)})
                       ' The total of the first prices: 1500 + 1000.50 gives 2 500,50 Kč.
                       Assert.Equal("2 500,50 Kč", Ui(Function() MainForm.sbpPrice.Text.Trim()))
                       ' A left click on the price panel switches the total to the second prices:
                       ' 2000 + 1200 gives 3 200,00 Kč.
                       Ui(Sub() Raise(MainForm.sbr, "OnPanelClick", New StatusBarPanelClickEventArgs(MainForm.sbpPrice, MouseButtons.Left, 1, 0, 0)))
                       Assert.Equal("3 200,00 Kč", Ui(Function() MainForm.sbpPrice.Text.Trim()))
                       ' miCelkem shows the difference of the two totals: 3 200,00 − 2 500,50
                       ' gives 699,50 Kč.
                       Ui(Sub() MainForm.miCelkem.PerformClick())
                       Assert.Equal("Rozdíl P-N celkem:", Ui(Function() MainForm.sbpAll.Text))
                       Assert.Equal("699,50 Kč", Ui(Function() MainForm.sbpPrice.Text.Trim()))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ColumnClickSortsAndTurnsTheOrder()
        Dim app As New ProgramCopy()
        app.Run(NameOf(SortScenario))
    End Sub

    Public Shared Sub SortScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       ' By end date the order is c (10 days), a (20 days), b (30 days), which is
                       ' the opening order checked below.
                       AddItem("b", "2", Today.AddDays(30), 5400D)
                       AddItem("c", "3", Today.AddDays(10), 12000D)
                       AddItem("a", "1", Today.AddDays(20), 100000D)
                       ' The list opens sorted by the remaining time.
                       Assert.Equal({"c", "a", "b"}, Listed(1))
                       Ui(Sub() Raise(MainForm.lvwZaruky, "OnColumnClick", New ColumnClickEventArgs(1)))
                       Assert.Equal({"a", "b", "c"}, Listed(1))
                       Ui(Sub() Raise(MainForm.lvwZaruky, "OnColumnClick", New ColumnClickEventArgs(1)))
                       Assert.Equal({"c", "b", "a"}, Listed(1))
                       ' The order turns at every click, even when the column changes: ascending,
                       ' then descending on column 1, then ascending on column 7. Prices sort by
                       ' value, 5400 < 12000 < 100000, whereas a text order of the formatted
                       ' strings would start with "100 000,00".
                       Ui(Sub() Raise(MainForm.lvwZaruky, "OnColumnClick", New ColumnClickEventArgs(7)))
                       Assert.Equal({"b", "c", "a"}, Listed(1))
                       ' Items without a sale date rank before every date, and the dates keep their order.
                       AddItem("d", "4", Today.AddDays(40), 0D, 0D, "hlavní", Sub(row) row.DatOpt = New Date(2021, 5, 1))
                       AddItem("e", "5", Today.AddDays(50), 0D, 0D, "hlavní", Sub(row) row.DatOpt = New Date(2020, 5, 1))
                       ' This fourth click sorts descending, so the two dates come first, newest
                       ' first, and the three empty cells follow.
                       Ui(Sub() Raise(MainForm.lvwZaruky, "OnColumnClick", New ColumnClickEventArgs(10)))
                       Assert.Equal({"01.05.2021", "01.05.2020", "", "", ""}, Listed(10))
                       Ui(Sub() Raise(MainForm.lvwZaruky, "OnColumnClick", New ColumnClickEventArgs(10)))
                       Assert.Equal({"", "", "", "01.05.2020", "01.05.2021"}, Listed(10))
                   End Sub)
    End Sub

    <Fact>
    Public Sub TickedItemIsSavedAtOnce()
        Dim app As New ProgramCopy()
        app.Run(NameOf(TickScenario))
        ' The second run uses the same folder and database, so it sees what the first run stored.
        app.Run(NameOf(StillTickedScenario))
    End Sub

    Public Shared Sub TickScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       AddItem("pracka", "P1", Today.AddDays(30))
                       AddItem("lednice", "L1", Today.AddDays(60))
                       ' A click in the ID column's check box, as ItemChecked takes it from the mouse.
                       Ui(Sub()
                              ' Item 1 is lednice, the later-ending item. The cursor goes 8 pixels
                              ' in from the row's left edge and halfway down the row, onto the
                              ' check box, before Checked is set, so the handler finds the mouse
                              ' there.
                              Dim item As ListViewItem = MainForm.lvwZaruky.Items(1)
                              Dim box As Rectangle = item.GetBounds(ItemBoundsPortion.Entire)
                              Cursor.Position = MainForm.lvwZaruky.PointToScreen(New Point(box.Left + 8, box.Top + box.Height \ 2))
                              item.Checked = True
                          End Sub)
                   End Sub)
    End Sub

    Public Shared Sub StillTickedScenario()
        RunProgram(Sub()
                       ' No FirstStart here: this folder was already set up by TickScenario, so
                       ' the first-start dialogs are not expected and only the list is awaited.
                       WaitList()
                       Ui(Sub() Click(MainForm.tsbVse))
                       ' Only lednice is still ticked after the restart, which shows that the tick
                       ' was stored in the database.
                       Assert.Equal({False, True}, Ui(Function() MainForm.lvwZaruky.Items.Cast(Of ListViewItem)().Select(Function(i) i.Checked).ToArray()))
                   End Sub)
    End Sub

    <Fact>
    Public Sub FindGoesFromHitToHit()
        Dim app As New ProgramCopy()
        app.Run(NameOf(FindScenario))
    End Sub

    Public Shared Sub FindScenario()
        RunProgram(Sub()
                       FirstStart()
                       Ui(Sub() Click(MainForm.tsbVse))
                       AddItem("Pracka Bosch", "X1", Today.AddDays(10))
                       AddItem("Lednice", "bosch-2", Today.AddDays(20))
                       AddItem("Televize", "T3", Today.AddDays(30))
                       ' Find's input dialog bears the main window's title, so the title is read
                       ' before the click.
                       Dim title As String = Ui(Function() MainForm.Text)
                       ' The click is posted because it opens a modal input dialog.
                       Post(Sub() Click(MainForm.tsbNajit))
                       ' Lower case: Mono's Czech comparison does not match the letter "CH" with "ch" ignoring case.
                       Answer(title, "bosch")
                       ' The first hit matches the name "Pracka Bosch". The second answer must
                       ' reach "Lednice" through its serial number "bosch-2", since its name does
                       ' not contain the word.
                       WaitFor(Function() MainForm.lvwZaruky.SelectedItems(0).SubItems(1).Text = "Pracka Bosch", "the first hit")
                       Answer(title, "bosch")
                       WaitFor(Function() MainForm.lvwZaruky.SelectedItems.Cast(Of ListViewItem)().Any(Function(i) i.SubItems(1).Text = "Lednice"), "the second hit")
                       ' The last dialog is answered with an empty text and OK; no result is
                       ' checked for it.
                       Answer(title, "")
                   End Sub)
    End Sub

End Class
