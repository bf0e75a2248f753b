''' <summary>
''' Collections: the switch in the Databáze drop-down and the Databáze dialog (frmDatabase).
''' </summary>
Public Class CollectionTests

    ''' <summary>
    ''' FindStringExact returns -1 when no item's text matches the name, and setting SelectedIndex
    ''' to -1 clears the selection instead of raising an error.
    ''' </summary>
    Private Shared Sub SelectCollection(ByVal dialog As ZarukySpace.frmDatabase, ByVal name As String)
        Ui(Sub() dialog.lbxDatabaze.SelectedIndex = dialog.lbxDatabaze.FindStringExact(name))
    End Sub

    <Fact>
    Public Sub CollectionsAreAddedRenamedRepricedEmptiedAndDeleted()
        ' The Fact only starts the named shared scenario through a ProgramCopy. The steps and
        ' assertions are all in CollectionsScenario.
        Dim app As New ProgramCopy()
        app.Run(NameOf(CollectionsScenario))
    End Sub

    Public Shared Sub CollectionsScenario()
        RunProgram(Sub()
                       FirstStart()
                       ' The prices 100 and 150 are the values that the 0.5 repricing below should
                       ' turn into the 50 and 75 checked after emptying druha.
                       Dim pracka As Integer = AddItem("pracka", "P", Today.AddDays(10), 100D, 150D)
                       Post(Sub() Click(MainForm.ddbDBase))
                       ' The dialog is cast to frmDatabase so that its list, grid and buttons can
                       ' be driven directly.
                       Dim dialog As ZarukySpace.frmDatabase = CType(Harness.Dialog("Databáze"), ZarukySpace.frmDatabase)
                       For Each name As String In {"druha", "treti"}
                           Post(Sub() dialog.btnAdd.PerformClick())
                           Answer("Přidání databáze", name)
                       Next
                       ' Three is the collection "hlavní", which the rename below expects to
                       ' exist, plus druha and treti.
                       WaitFor(Function() dialog.lbxDatabaze.Items.Count = 3, "three collections")
                       ' The item lednice goes into druha, so emptying druha later should remove
                       ' it and leave pracka as the only stored row.
                       AddItem("lednice", "L", Today.AddDays(20), 10D, 10D, "druha")

                       SelectCollection(dialog, "hlavní")
                       Post(Sub() dialog.btnRename.PerformClick())
                       Answer("Přejmenování databáze", "domov")
                       ' The wait ends only when the rename button is enabled again and the
                       ' selected entry reads "domov", so the caption edit below applies to the
                       ' renamed row.
                       WaitFor(Function() dialog.btnRename.Enabled AndAlso dialog.lbxDatabaze.GetItemText(dialog.lbxDatabaze.SelectedItem) = "domov", "the renamed collection")
                       ' The caption edited in the grid's cell of the selected collection.
                       Ui(Sub() dialog.dgvDatabaze.Rows(dialog.lbxDatabaze.SelectedIndex).Cells("Vec").Value = "Spotřebič")
                       Post(Sub() dialog.btnMena.PerformClick())
                       Answer("Nová měna", "EUR")
                       ' ToString uses the current culture, so the factor is typed with that
                       ' culture's decimal separator, for example "0,5" under Czech settings.
                       Answer("Nové ceny", (0.5).ToString())
                       Confirm("Přepočítání cen", "Ceny v databázích nabyly nových hodnot.")

                       SelectCollection(dialog, "druha")
                       Post(Sub() dialog.btnClear.PerformClick())
                       Confirm("Vyprázdnění databáze", "Skutečně chcete odstranit všechny záznamy", "Yes")
                       Confirm("Vyprázdnění databáze", "jsou minulostí")
                       ' Records change in the file at once.
                       Dim data As New ZarukySpace.ceZaruky
                       ' A fresh dataset is filled from the database, so the assertions see what
                       ' was written and not the dialog's in-memory tables.
                       Ui(Sub() MainForm.AdapterZaruky.Fill(data.Zaruky))
                       Assert.Equal(1, data.Zaruky.Count)
                       ' Only pracka remains, and its collection is "domov". The rename therefore
                       ' carried over to the item, and the factor 0.5 turned 100 into 50 and 150
                       ' into 75.
                       Assert.Equal({"domov", "50", "75"}, {data.Zaruky(0).Databaze, data.Zaruky(0).Cena.ToString("0"), data.Zaruky(0).CenaOpt.ToString("0")})
                       ' Both added in this session: the last deletion leaves one collection, and
                       ' under Mono the list loses its selection when the table changes.
                       For Each name As String In {"treti", "druha"}
                           SelectCollection(dialog, name)
                           Post(Sub() dialog.btnRemove.PerformClick())
                           ' The text must match exactly, including the spaces inside the quotes
                           ' around the name.
                           Confirm("Smazání databáze", "Skutečně chcete smazat databázi ' " & name & " ' ?", "Yes")
                           Confirm("Smazání databáze", "je minulostí")
                       Next
                       Post(Sub() dialog.btnAdd.PerformClick())
                       Answer("Přidání databáze", "ctvrta")
                       ' Two is domov plus the newly added ctvrta, after treti and druha were
                       ' deleted.
                       WaitFor(Function() dialog.lbxDatabaze.Items.Count = 2, "two collections")

                       ' Closing switches the main window to the selected collection.
                       Ui(Sub() dialog.btnClose.PerformClick())
                       ' The caption has two spaces between "-db" and the collection name.
                       WaitFor(Function() MainForm.Text.EndsWith("-db  domov"), "the list of domov")
                       Assert.Equal("Spotřebič", Ui(Function() MainForm.chdVec.Text))
                       ' The price of 50 in EUR is pracka's halved price, shown in domov's new
                       ' currency.
                       Assert.EndsWith("50,00 EUR", Ui(Function() MainForm.sbpPrice.Text))
                       ' "všechny" always comes first in this list, so index 2 below is ctvrta and
                       ' index 0 is all collections.
                       Assert.Equal({"všechny", "domov", "ctvrta"}, Ui(Function() MainForm.ddbDBase.DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray()))
                       Dim collections As New ZarukySpace.ceDatabaze
                       Ui(Sub() MainForm.AdapterDatabaze.Fill(collections.Databaze))
                       ' The names are sorted so that row order does not matter. ctvrta, which was
                       ' added after the repricing, keeps Kč.
                       Assert.Equal({"ctvrta Kč", "domov EUR"}, collections.Databaze.Select(Function(r) r.Jmeno & " " & r.Mena).OrderBy(Function(t) t))

                       Post(Sub() Click(MainForm.tsbUpravit))
                       Dim udaje As ZarukySpace.frmUdaje = CType(Harness.Dialog("Úpravy záruk"), ZarukySpace.frmUdaje)
                       ' The edit form takes its caption and currency from the collection that the
                       ' main window now shows.
                       Assert.Equal({"Spotřebič", "EUR"}, Ui(Function() {udaje.lblVec.Text, udaje.lblMena.Text}))
                       Ui(Sub() udaje.cmdZpet.PerformClick())

                       ' The switch in the drop-down shows one collection or all.
                       Ui(Sub() MainForm.ddbDBase.DropDownItems(2).PerformClick())
                       WaitFor(Function() MainForm.Text.EndsWith("-db  ctvrta"), "the list of ctvrta")
                       ' ctvrta holds no items.
                       Assert.Equal(0, Ui(Function() MainForm.lvwZaruky.Items.Count))
                       Ui(Sub() MainForm.ddbDBase.DropDownItems(0).PerformClick())
                       WaitFor(Function() MainForm.Text.EndsWith("-db  všechny"), "the list of all")
                       ' Under "všechny" the list shows pracka, the only stored item.
                       Assert.Equal(1, Ui(Function() MainForm.lvwZaruky.Items.Count))
                   End Sub)
    End Sub

End Class
