' Lets the user add, rename, empty and remove rows of the Databaze table and change their Mena
' value. It works on a form-private copy, CeDatabaze2, which is filled from
' frmMain.AdapterDatabaze on load and written back through the same adapter on close. Actions on
' related records go straight through frmMain.AdapterZaruky as each one runs, while row edits wait
' in the copy until closing. FreezeForm brackets each blocking step. On close frmMain reloads its
' lists, and also its data when an action set ReloadData.
Imports System
Imports System.Data

Public Class frmDatabase
    ' promene forumlare
    Dim CeDatabaze2 As New ceDatabaze 'kopie databaze

    ' nutna obnova udaju v hlavnem okne?
    Dim ReloadData As Boolean

    ''' <summary>
    ''' Update must run before Dispose so pending rows in the copy are saved, and CeDatabaze1 is
    ''' refilled only afterwards so it sees them. JmenoLoad is taken from the list selection so
    ''' frmMain knows which row was chosen.
    ''' </summary>
    Private Sub frmDatabase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        FreezeForm(True)

        ' uprava databaze zaruky
        frmMain.AdapterDatabaze.Update(CeDatabaze2.Databaze)
        CeDatabaze2.Dispose()
        frmMain.AdapterDatabaze.Fill(CeDatabaze1.Databaze)
        JmenoLoad = CType(lbxDatabaze.SelectedItem, DataRowView)("Jmeno").ToString

        ' proLoadDatabazeData runs only when records were changed here. proLoadDatabaze runs on
        ' every close.
        If ReloadData Then frmMain.proLoadDatabazeData()
        frmMain.proLoadDatabaze()
        SaveCompleted = False
    End Sub

    Private Sub frmDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' nalezeni pevne nazvanych databazi
        frmMain.AdapterDatabaze.Fill(CeDatabaze2.Databaze)

        ' zobrazeni databazi v listboxu
        lbxDatabaze.DataSource = CeDatabaze2.Databaze
        lbxDatabaze.DisplayMember = "Jmeno"

        ' zobrazeni hodnot v dgv
        dgvDatabaze.DataSource = CeDatabaze2.Databaze
        ' Jmeno is already shown by the list. Mena is changed only through btnMena.
        dgvDatabaze.Columns.Item("Jmeno").Visible = False
        dgvDatabaze.Columns.Item("Positions").Visible = False
        dgvDatabaze.Columns.Item("Mena").Visible = False

        ' Centres btnUprava 20 pixels above the middle. For a 400x300 form and a 100x40 button
        ' this gives Left 150 and Top 150-20-20 = 110.
        btnUprava.Left = CInt(Me.Width / 2) - CInt(btnUprava.Width / 2)
        btnUprava.Top = CInt(Me.Height / 2) - CInt(btnUprava.Height / 2) - 20

        ' najdi polozku v listboxu
        lbxDatabaze.SelectedIndex = lbxDatabaze.FindString(IIf(JmenoLoad = coAll, JmenoDef, JmenoLoad))
    End Sub

    ''' <summary>
    ''' True shows btnUprava and disables the listed controls, and False reverses this. DoEvents
    ''' repaints the form before the blocking adapter call that follows.
    ''' </summary>
    Private Sub FreezeForm(ByVal Activate As Boolean)
        ' potlaceni interaktivity formulare
        btnUprava.Visible = Activate
        btnAdd.Enabled = Not Activate
        btnRemove.Enabled = Not Activate
        btnRename.Enabled = Not Activate
        btnClear.Enabled = Not Activate
        btnClose.Enabled = Not Activate
        lbxDatabaze.Enabled = Not Activate
        dgvDatabaze.Enabled = Not Activate
        Me.Cursor = IIf(Activate, Cursors.WaitCursor, Cursors.Default)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Remove is disabled while the list holds a single row.
    ''' </summary>
    Private Sub lbxDatabaze_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxDatabaze.SelectedIndexChanged
        ' mazat jde, pokud je ve vyberu vic jak jedna polozka
        btnRemove.Enabled = IIf(lbxDatabaze.Items.Count = 1, False, True)

        ' prasarna kvuli emulaci breakpointu ve find funkci
        If IsNothing(lbxDatabaze.SelectedItem) Then Exit Sub

        ' prir s menou
        btnMena.Text = "Měna: " & CType(lbxDatabaze.SelectedItem, DataRowView)("Mena").ToString
    End Sub

    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim Text As String = "Vložte nové jméno databáze:"
        ' The prompt starts with the current Jmeno. The row is fetched now because its Jmeno
        ' changes only after a new one is accepted.
        Dim NewName As String = CType(lbxDatabaze.SelectedItem, DataRowView).Row("Jmeno").ToString
        Dim Databaze As ceDatabaze.DatabazeRow = CeDatabaze2.Databaze.FindByJmeno(NewName)

        ' Loops until a name is accepted. Cancel or empty input returns "" and aborts. An
        ' apostrophe or an existing Jmeno prepends a warning, and warnings pile up on each retry.
        ' Keeping the unchanged name counts as existing, because FindByJmeno finds the row itself.
        While True
            NewName = InputBox(Text, "Přejmenování databáze", NewName)

            If NewName = "" Then Exit Sub
            If NewName.Contains("'") Then
                Text = "Zadali jste nepovolený znak ' " & vbNewLine & vbNewLine & Text
            Else
                If Not IsNothing(CeDatabaze2.Databaze.FindByJmeno(NewName)) Then
                    Text = "Databáze s jménem ' " & NewName & " ' již existuje." & vbNewLine & vbNewLine & Text
                Else
                    Exit While
                End If
            End If
        End While

        FreezeForm(True)
        ' Keeping JmenoLoad in step lets the close handler select the renamed row. The related
        ' records are updated at once with the new and old Jmeno. The row's own rename reaches the
        ' database only on close.
        If JmenoLoad = Databaze.Jmeno Then JmenoLoad = NewName
        frmMain.AdapterZaruky.UpdateDatabaze(NewName, Databaze.Jmeno)
        Databaze.Jmeno = NewName
        FreezeForm(False)
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim NewName As String
        Dim Data As ceDatabaze.DatabazeRow
        Dim Text As String = "Vložte jméno nové databáze:"
        NewName = ""
        ' Same validation as renaming, but starting from an empty name.
        While True
            NewName = InputBox(Text, "Přidání databáze", NewName)

            If NewName = "" Then Exit Sub
            If NewName.Contains("'") Then
                Text = "Zadali jste nepovolený znak ' " & vbNewLine & vbNewLine & Text
            Else
                If Not IsNothing(CeDatabaze2.Databaze.FindByJmeno(NewName)) Then
                    Text = "Databáze s jménem ' " & NewName & " ' již existuje." & vbNewLine & vbNewLine & Text
                Else
                    Exit While
                End If
            End If
        End While

        ' Only Jmeno is set. The row lives in the copy until Update saves it on close.
        Data = CeDatabaze2.Databaze.NewDatabazeRow
        Data.Jmeno = NewName
        CeDatabaze2.Databaze.AddDatabazeRow(Data)
        ' Under Mono the list loses its selection when the table changes; the current row keeps it.
        lbxDatabaze.SelectedIndex = BindingContext(CeDatabaze2.Databaze).Position
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Dim DeletedJmeno As String = CType(lbxDatabaze.SelectedItem, DataRowView).Row("Jmeno").ToString()

        ' Button2 makes No the default answer. Only the records tied to this Jmeno are deleted,
        ' and the Databaze row stays.
        If MessageBox.Show("Skutečně chcete odstranit všechny záznamy z databáze ' " & DeletedJmeno & " ' ?", "Vyprázdnění databáze", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            FreezeForm(True)
            frmMain.AdapterZaruky.DeleteByDatabaze(DeletedJmeno)
            FreezeForm(False)
            MessageBox.Show("Záznamy databáze ' " & DeletedJmeno & " ' jsou minulostí.", "Vyprázdnění databáze", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ReloadData = True
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim DeletedJmeno As String = CType(lbxDatabaze.SelectedItem, DataRowView).Row("Jmeno").ToString()
        If MessageBox.Show("Skutečně chcete smazat databázi ' " & DeletedJmeno & " ' ?", "Smazání databáze", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            FreezeForm(True)
            ' The records go first. The row is then marked deleted in the copy, so Update removes
            ' it on close, and the list takes the binding's current position.
            frmMain.AdapterZaruky.DeleteByDatabaze(DeletedJmeno)
            CeDatabaze2.Databaze.FindByJmeno(DeletedJmeno).Delete()
            lbxDatabaze.SelectedIndex = BindingContext(CeDatabaze2.Databaze).Position
            FreezeForm(False)
            MessageBox.Show("Databáze ' " & DeletedJmeno & " ' je minulostí.", "Smazání databáze", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ReloadData = True
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Saving happens in FormClosing, which Close raises.
        Me.Close()
    End Sub

    Private Sub btnMena_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMena.Click
        Dim Jmeno As String = CType(lbxDatabaze.SelectedItem, DataRowView).Row("Jmeno").ToString()
        Dim Databaze As ceDatabaze.DatabazeRow = CeDatabaze2.Databaze.FindByJmeno(Jmeno)
        Dim NewMena As String = InputBox("Vložte zkratku nové měny:", "Nová měna", Databaze.Mena)
        ' An empty Mena ends here before the factor prompt.
        If NewMena = "" Then Exit Sub
        Dim Text As String = InputBox("Pokud chcete přepočítat ceny, vložte číslo, kterým budou vynásobeny všechny ceny ve zvolené databázi (např. 0,32):", "Nové ceny")
        ' An empty factor or "1" changes only Mena, and prices stay. A numeric factor such as
        ' "0,32" is converted with CDec under the current culture and sent with Jmeno to
        ' UpdateMena. Any other text leaves both prices and Mena unchanged.
        If Text = "" Or Text = "1" Then
            Databaze.Mena = NewMena
            btnMena.Text = "Měna: " & NewMena
        ElseIf IsNumeric(Text) Then
            Dim Cislo As Decimal = CDec(Text)
            FreezeForm(True)
            frmMain.AdapterZaruky.UpdateMena(Cislo, Jmeno)
            FreezeForm(False)
            Databaze.Mena = NewMena
            btnMena.Text = "Měna: " & NewMena
            MessageBox.Show("Ceny v databázích nabyly nových hodnot.", "Přepočítání cen", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ReloadData = True
        End If
    End Sub

    Private Sub dgvDatabaze_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvDatabaze.CellValidating
        ' Cancelling the validation of an empty cell keeps the user in that cell until a value is
        ' entered.
        If e.FormattedValue.ToString = "" Then e.Cancel = True
    End Sub
End Class
