' Edits the rows of ceZaruky.Zaruky that belong to the database named by STid.Database.
' frmUdaje_Load fills the table through frmMain.AdapterZaruky.FillByDatabaze and places
' BindingSource1 on the row whose ID is STid.ID. UpdateDisplay is the hub that the navigation
' buttons and row-state changes call: it rebuilds the position label, the caption-strip colour,
' the year and month split and the attachment menus. Attachment edits are staged in PrilohyMod and
' in the bak subfolder of ATTpath. Only cmdUlozit_Click applies them, through
' proModifyAttachments, before the adapter writes the table, while cancel runs proCleanAttachments
' on that folder. On close, the row's ID goes back to STid.ID and the matching item in frmMain's
' list is selected.
Imports System.Data.SqlServerCe
Imports System.IO
Public Class frmUdaje

#Region " Deklarace promìnných "
    ''' <summary>
    ''' Win32 calls that ShapeForm_MouseMove uses to let the borderless form be dragged by its
    ''' caption strip.
    ''' </summary>
    Private Declare Sub ReleaseCapture Lib "User32" ()
    Private Declare Function SendMessage Lib "User32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer

    ''' <summary>
    ''' ParseDatum sets this flag, and FormatDatum reads it and clears it. The Format that follows a
    ''' Parse then leaves the parsed value as it is instead of turning it back into a short date
    ''' string.
    ''' </summary>
    Dim FormatWrite As Boolean
    ''' <summary>
    ''' Counts rows added with cmdPridat. The save passes PocetZmen + 1 to proUpdateSecurity.
    ''' </summary>
    Dim PocetZmen As Integer

    ''' <summary>
    ''' Caption-strip colours. UpdateDisplay swaps them for each row state, and ShapeForm_MouseMove
    ''' shows colActive only while a drag runs.
    ''' </summary>
    Private colActive As Color = Color.FromKnownColor(KnownColor.ActiveCaption)
    Private colInActive As Color = Color.FromKnownColor(KnownColor.InactiveCaption)
    ''' <summary>
    ''' Holds the icons of the attachment menu entries, keyed by attachment name. UpdateDisplay
    ''' clears it before it rebuilds the menu for another row.
    ''' </summary>
    Private imgListS As New ImageList
    ''' <summary>
    ''' Set from outside through ZarukyRowsCount. cmdPridat_Click reads it for the item limit when
    ''' Verze is 2.
    ''' </summary>
    Dim TotalRows As Integer
#End Region

    Private Sub ShapeForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ShapeForm.MouseMove

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ShapeForm.BackColor = colActive
            ReleaseCapture()
            ' ReleaseCapture followed by WM_NCLBUTTONDOWN (&HA1) with HTCAPTION (2) makes Windows
            ' treat the drag as a drag of the title bar. SendMessage returns only when the drag
            ' ends, so the inactive colour comes back afterwards.
            SendMessage(Me.Handle.ToInt32, &HA1, 2, 0)
            ShapeForm.BackColor = colInActive
        End If
    End Sub

#Region " Navigace "
    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        Me.BindingSource1.Position = 0
        UpdateDisplay()
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        With Me.BindingSource1
            ' At the first row nothing changes and no refresh is done. btnNext_Click guards the
            ' last row the same way.
            If .Position <> 0 Then
                .Position -= 1
                UpdateDisplay()
            End If
        End With
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        With Me.BindingSource1
            If .Position <> (.Count - 1) Then
                .Position += 1
                UpdateDisplay()
            End If
        End With
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click

        With Me.BindingSource1
            .Position = .Count - 1
            UpdateDisplay()
        End With
    End Sub
#End Region

#Region " Pomocné procedury "
    ''' <summary>
    ''' Every keystroke in an editable field refreshes the status label and stamps Upraveno. The
    ''' label shows the row state at the time of the keystroke, before the key's text is bound to
    ''' the row.
    ''' </summary>
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxDodavatel.KeyPress, txtCena.KeyPress, cbxVec.KeyPress, txtSerNum.KeyPress, txtPocDatum.KeyPress, txtRoky.KeyPress, txtMesice.KeyPress, txtCenaOpt.KeyPress, txtOptio2.KeyPress, txtFaktura.KeyPress, txtOptio3.KeyPress, txtOptio1.KeyPress
        proUpdateStatus()
    End Sub

    ''' <summary>
    ''' Rebuilds lblPosition as UpdateDisplay does, but with only two states, and stamps the edit
    ''' time in Upraveno. Upraveno is rewritten only when its date differs from today or its hour
    ''' differs from now. For example, a value of 10:05 today stays at 10:05 at 10:40 and becomes
    ''' 11:02 at 11:02.
    ''' </summary>
    Private Sub proUpdateStatus()
        Dim Stav As String

        ' Without a current row the label is left as it is and nothing is stamped.
        If IsNothing(Me.BindingSource1.Current) Then Exit Sub

        Me.lblPosition.Text = Me.BindingSource1.Position + 1 & ". záznam "

        Select Case CType(Me.BindingSource1.Current, DataRowView).Row.RowState
            Case DataRowState.Added : Stav = "přidán"
            Case Else : Stav = "upraven"
        End Select

        Me.lblPosition.Text &= Stav & " z " & Me.BindingSource1.Count.ToString

        With CType(getCurrentRow(), ceZaruky.ZarukyRow)
            If .Upraveno.Date = Now.Date Then
                If .Upraveno.Hour <> Now.Hour Then .Upraveno = Now
            Else
                .Upraveno = Now
            End If
        End With

    End Sub


    ''' <summary>
    ''' Switches the field editors on or off together. cbxDodavatel, txtFaktura, txtOptio1, txtDatum
    ''' and btnAttachement stay disabled whenever Verze is 1, whatever Enabled is.
    ''' </summary>
    Private Sub ControlsEnable(ByVal Enabled As Boolean)
        Me.cmdSmazat.Enabled = Enabled
        Me.cbxVec.Enabled = Enabled
        Me.txtSerNum.Enabled = Enabled
        Me.txtPocDatum.Enabled = Enabled

        Me.txtMesice.Enabled = Enabled
        Me.txtRoky.Enabled = Enabled

        Me.txtCena.Enabled = Enabled
        Me.txtCenaOpt.Enabled = Enabled

        Me.txtOptio2.Enabled = Enabled
        Me.txtOptio3.Enabled = Enabled

        Dim ZVerze As Boolean = IIf(Verze = 1, False, Enabled)
        Me.cbxDodavatel.Enabled = ZVerze
        Me.txtFaktura.Enabled = ZVerze
        Me.txtOptio1.Enabled = ZVerze
        Me.txtDatum.Enabled = ZVerze
        Me.btnAttachement.Enabled = ZVerze
    End Sub

    ''' <summary>
    ''' Format handler for the date bindings. It shows the bound value as a short date string,
    ''' except just after ParseDatum, when it passes the value through once and resets FormatWrite.
    ''' </summary>
    Private Sub FormatDatum(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        If Not FormatWrite Then
            e.Value = CDate(e.Value).ToShortDateString
        End If
        FormatWrite = False
    End Sub

    ''' <summary>
    ''' Parse handler for txtPocDatum. It converts the typed text back into a Date for the row and
    ''' raises FormatWrite so that the following Format leaves it alone.
    ''' </summary>
    Private Sub ParseDatum(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        FormatWrite = True
        e.Value = CDate(e.Value)
    End Sub

    ''' <summary>
    ''' Refreshes the whole form for the current position. It sets the editors' enabled state, the
    ''' state label and colour, the years and months, the attachment menus and the four navigation
    ''' buttons.
    ''' </summary>
    Private Sub UpdateDisplay()

        Dim Stav As String
        Dim IsPrev, IsNext As Boolean
        Dim Mesice As Integer
        Dim Roky As Integer
        ' With no rows, IsPrev and IsNext keep their default False, so all four navigation buttons
        ' end up disabled.
        If Me.BindingSource1.Count = 0 Then
            Me.lblPosition.Text = "není záznam"
            Me.txtRoky.Text = ""
            Me.txtMesice.Text = ""
            ControlsEnable(False)
        Else
            ControlsEnable(True)
            Me.lblPosition.Text = Me.BindingSource1.Position + 1 & ". záznam "

            ' Added and Detached rows are shown as added in green, and modified rows in blue.
            ' Unchanged rows go back to the system caption colours, and a Deleted row keeps
            ' whatever colours were set before.
            Select Case CType(Me.BindingSource1.Current, DataRowView).Row.RowState
                Case DataRowState.Added, DataRowState.Detached
                    Stav = "přidán"
                    colInActive = Color.FromKnownColor(KnownColor.Green)
                    colActive = Color.FromKnownColor(KnownColor.DarkGreen)

                Case DataRowState.Deleted : Stav = "smazán"

                Case DataRowState.Modified
                    Stav = "upraven"
                    colInActive = Color.FromKnownColor(KnownColor.Blue)
                    colActive = Color.FromKnownColor(KnownColor.DarkBlue)

                Case Else
                    Stav = "nezměněn"
                    colActive = Color.FromKnownColor(KnownColor.ActiveCaption)
                    colInActive = Color.FromKnownColor(KnownColor.InactiveCaption)
            End Select

            With getZarukyRow()
                ' A row marked Smazano, or moved to another database by cmsDelete_ItemClicked,
                ' becomes read-only in red. cmdSmazat stays enabled, and smiMark offers to restore
                ' the row.
                If .Smazano Or .Databaze <> STid.Database Then
                    Stav = If(.Smazano, "smazán", "přesunut")
                    ControlsEnable(False)
                    cmdSmazat.Enabled = True
                    ToolTip.SetToolTip(cmdSmazat, "Obnovit záznam.")
                    smiMark.Text = "Obnovit"
                    colInActive = Color.FromKnownColor(KnownColor.Red)
                    colActive = Color.FromKnownColor(KnownColor.DarkRed)
                Else
                    ToolTip.SetToolTip(cmdSmazat, "Smazat záznam.")
                    smiMark.Text = "Označit"
                End If


                Me.lblPosition.Text &= Stav & " z " & Me.BindingSource1.Count.ToString

                ' Converts 0 or 1 to Boolean. The first row gives IsPrev False and the last row
                ' gives IsNext False, and a single row gives both False.
                IsPrev = If(Me.BindingSource1.Position = 0, 0, 1)
                IsNext = If(Me.BindingSource1.Position = Me.BindingSource1.Count - 1, 0, 1)

                ' Reads the bound text boxes, which already show this row's dates. DateDiff counts
                ' calendar month boundaries and ignores the day, so 15.1. to 14.3. counts as 2
                ' months.
                Mesice = DateDiff(DateInterval.Month, CDate(Me.txtPocDatum.Text), CDate(Me.lblKonDatum.Text))

                ' Splits the months into whole years and remaining months. For example, 30 months
                ' gives Roky 2 and Mesice 6, and anything under 12 leaves Roky at 0.
                If Mesice > 11 Then
                    Roky += Int(Mesice / 12)
                    Mesice = Mesice - 12 * Int(Mesice / 12)
                End If
                Me.txtRoky.Text = Roky
                Me.txtMesice.Text = Mesice

                'prilohy
                Me.btnAttachement.Image = My.Resources.attachmentB
                ' Resets the attachment UI to the empty state before it adds this row's entries.
                ' proNewAttachment turns the button red and enables removing again.
                Me.smiAdd.Enabled = True
                Me.smiRemove.Enabled = False
                Me.smiRemove.DropDownItems.Clear()

                ' This trims the attachment menu back to its first two items, and drops their icons,
                ' before this row's entries are rebuilt.
                Do While cmsAttachment.Items.Count <> 2
                    cmsAttachment.Items.RemoveAt(cmsAttachment.Items.Count - 1)
                Loop
                imgListS.Images.Clear()

                Dim Prilohy As String
                ' A non-empty PrilohyMod is the pending, unsaved list, so the menu shows edits
                ' that are not yet saved in preference to the saved Prilohy.
                Prilohy = If(.PrilohyMod = "", .Prilohy, .PrilohyMod)

                If Prilohy <> "" Then
                    Dim aAtt() As String = Split(Prilohy, "|")
                    Dim Att As String
                    Dim FullName As String
                    For Each Att In aAtt
                        If Att <> "" Then
                            ' Each file is named as the row ID followed by the attachment name,
                            ' and a staged copy under bak wins over the saved one. For ID 15 and
                            ' entry doc.pdf, bak\15doc.pdf in ATTpath is tried first and then
                            ' 15doc.pdf.
                            FullName = ATTpath & "bak\" & .ID.ToString & Att
                            If Not IsFile(FullName) Then FullName = ATTpath & .ID.ToString & Att
                            proNewAttachment(Att, FullName)
                        End If
                    Next
                    ' An upper bound of 8 means nine pieces. That is eight names when the list
                    ' starts with "|", as lists built by smiAdd_Click from an empty one do. Adding
                    ' is then switched off.
                    If Split(Prilohy, "|").GetUpperBound(0) = 8 Then smiAdd.Enabled = False
                End If
            End With

        End If

        btnFirst.Enabled = IsPrev
        btnPrevious.Enabled = IsPrev
        btnLast.Enabled = IsNext
        btnNext.Enabled = IsNext
        ' Paints the strip with the colour chosen for the row state above.
        ShapeForm.BackColor = colInActive
    End Sub
#End Region

#Region " Manipulace s daty "
    ''' <summary>
    ''' With an empty binding, this returns a fresh detached row from NewZarukyRow that is never
    ''' added to the table. Callers can then read and set fields without a null check, but anything
    ''' written to that row goes nowhere.
    ''' </summary>
    Private Function getCurrentRow() As DataRow

        If Me.BindingSource1.Count = 0 Then
            Return CeZaruky2.Zaruky.NewZarukyRow
        Else
            Return CType(Me.BindingSource1.Current, DataRowView).Row
        End If

    End Function
    Private Function getZarukyRow() As ceZaruky.ZarukyRow
        Return CType(getCurrentRow(), ceZaruky.ZarukyRow)
    End Function

    Private Sub cmdUlozit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUlozit.Click
        ' Commits the pending edit of the current row so that its values are in the table before
        ' the attachments are processed and the adapter writes.
        If Me.BindingSource1.Count <> 0 Then getCurrentRow().EndEdit()

        Me.Cursor = Cursors.WaitCursor
        ' Staged attachment files are moved and deleted rows' files handled before the adapter
        ' update, outside the Try.
        proModifyAttachments()
        Try
            proUpdateSecurity(PocetZmen + 1, 0)
            frmMain.AdapterZaruky.Update(CeZaruky2.Zaruky)
            SaveCompleted = False
        Catch exp As Exception
            MessageBox.Show(exp.Message, "err num: " & Err.Number.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The form stays open with the unsaved edits, so they can be saved again.
            Me.Cursor = Cursors.Default
            Exit Sub
        End Try
        Me.Cursor = Cursors.Default
        ' Tag records how the form was left: "Save" here and "Cancel" in cmdZpet_Click.
        Me.Tag = "Save"
        Me.Close()
    End Sub

    Private Sub cmdSmazat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSmazat.Click

        ' When Verze is 1, the row is deleted at once. Otherwise cmsDelete opens below the button
        ' with its mark, delete and move-to-database entries.
        If Verze = 1 Then
            getCurrentRow().Delete()
            UpdateDisplay()
        Else
            Me.cmsDelete.Show(Me.cmdSmazat, New Drawing.Point(1, 39))
        End If
    End Sub

    Private Sub cmdZpet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdZpet.Click
        ' Drops the staged attachment copies. Row edits stay in the table and are not sent to the
        ' adapter here.
        proCleanAttachments()
        Me.Tag = "Cancel"
        Me.Close()
    End Sub

    Private Sub cmdPridat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPridat.Click
        ' With Verze 2, adding stops once more than 50 rows exist. TotalRows 51 disables the
        ' button, while 50 still allows one more row.
        If Verze = 2 And TotalRows > 50 Then
            MessageBox.Show("Zkušební verze je omezena na " & 50 & " položek." & vbNewLine & "Současný počet vašich položek je " & TotalRows & "," & vbNewLine & "proto bude tlačítko znepřístupněno.", "Záruky - zkušební verze", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.cmdPridat.Enabled = False
        Else
            ' The row being left contributes its Vec and Dodavatel values to the combo lists
            ' before the new row is made.
            AddComboItem(getCurrentRow())

            Dim ThisRow As ceZaruky.ZarukyRow
            ' With ckbClear checked, the new row copies the current fields and uses today for any
            ' date text that is not valid. Otherwise it starts blank, with a single-space Vec and
            ' today's dates.
            If Me.ckbClear.Checked Then
                Dim DatPoc, DatKon As Date
                DatPoc = Today
                DatKon = Today
                If IsDate(Me.txtPocDatum.Text) Then DatPoc = CDate(Me.txtPocDatum.Text)
                If IsDate(Me.lblKonDatum.Text) Then DatKon = CDate(Me.lblKonDatum.Text)

                'nelze do cen vkládat prázdný øetìzec pokud se nepøepíše ceZaruky.xsd :-(
                If Me.txtCena.Text = "" Then
                    Me.txtCena.Text = "0"
                End If
                If Me.txtCenaOpt.Text = "" Then
                    Me.txtCenaOpt.Text = "0"
                End If
                ' Writing STid.Database into Databaze ties the row to this database, so
                ' UpdateDisplay treats it as editable and not as moved.
                ThisRow = CeZaruky2.Zaruky.AddZarukyRow(Me.cbxVec.Text, Me.txtSerNum.Text, DatPoc, DatKon, CDec(Me.txtCena.Text), Me.txtOptio1.Text, Me.txtOptio2.Text, Me.txtOptio3.Text, Me.cbxDodavatel.Text, Me.txtFaktura.Text, Now, False, STid.Database, Nothing, False, "", "", CDec(Me.txtCenaOpt.Text))
            Else
                ThisRow = CeZaruky2.Zaruky.AddZarukyRow(" ", "", Today, Today, 0, "", "", "", "", "", Now, False, STid.Database, Nothing, False, "", "", 0)
            End If

            ' The optional date starts as null instead of the value passed to AddZarukyRow.
            ThisRow.SetDatOptNull()
            ' Expects the new row to be the last item of the binding and moves there before the
            ' refresh.
            Me.BindingSource1.Position = Me.BindingSource1.Count - 1
            UpdateDisplay()
            Me.cbxVec.Focus()
            PocetZmen = PocetZmen + 1


        End If
    End Sub


    ''' <summary>
    ''' Items from index 4 onwards are the database entries added in frmUdaje_Load. The one equal to
    ''' the row's Databaze gets a check mark. Load leaves the current database out, so only a moved
    ''' row shows a mark.
    ''' </summary>
    Private Sub cmsDelete_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsDelete.Opening
        Dim i As Integer
        With getZarukyRow()
            For i = 4 To cmsDelete.Items.Count - 1
                If cmsDelete.Items(i).Text = .Databaze Then
                    cmsDelete.Items(i).Image = My.Resources.m16checked
                Else
                    cmsDelete.Items(i).Image = Nothing
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' In its own database, the row's Smazano flag toggles. A moved row is brought back unmarked.
    ''' In both cases Databaze is reset to the current database, which undoes a move.
    ''' </summary>
    Private Sub smiMark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles smiMark.Click
        Dim ThisRow As ceZaruky.ZarukyRow
        ThisRow = getZarukyRow()
        If ThisRow.Databaze = STid.Database Then
            ThisRow.Smazano = Not ThisRow.Smazano
        Else
            ThisRow.Smazano = False
            'STid tu je kvùli datumùm ve schématu - nelze dát Nothing ani NULL
        End If
        ThisRow.Databaze = STid.Database
        UpdateDisplay()

    End Sub

    ''' <summary>
    ''' Deletes the row in the table. Its saved attachment files are dealt with in
    ''' proModifyAttachments when saving.
    ''' </summary>
    Private Sub smiDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles smiDelete.Click
        getCurrentRow().Delete()
        UpdateDisplay()
    End Sub


    ''' <summary>
    ''' Shared Click handler for the database entries created in frmUdaje_Load. It moves the row by
    ''' writing the entry's text into Databaze and clearing Smazano, and UpdateDisplay then shows
    ''' the row as moved and read-only.
    ''' </summary>
    Private Sub cmsDelete_ItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ThisRow As ceZaruky.ZarukyRow
        ThisRow = getZarukyRow()

        ThisRow.Smazano = False
        ThisRow.Databaze = CType(sender, ToolStripMenuItem).Text
        UpdateDisplay()
    End Sub
#End Region

    ''' <summary>
    ''' Stores the two check boxes in dsSet and hands the current row's ID back through STid.ID. It
    ''' then selects and scrolls to the list item in frmMain whose text, read as an integer, equals
    ''' that ID.
    ''' </summary>
    Private Sub frmUdaje_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        dsSet.Setting(0).Nenulovat = Me.ckbClear.Checked
        dsSet.Setting(0).LongerColumns = Me.ckbLength.Checked
        STid.ID = CInt(getCurrentRow()("ID"))

        Dim item As ListViewItem
        For Each item In frmMain.lvwZaruky.Items
            If CInt(item.Text) = STid.ID Then
                item.Selected = True
                item.EnsureVisible()
            End If
        Next
    End Sub

    Private Sub frmUdaje_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Optimalizace As Boolean

        ' The image list must be attached before UpdateDisplay adds attachment entries that use
        ' ImageKey.
        imgListS.ImageSize = New Size(16, 16)
        imgListS.ColorDepth = ColorDepth.Depth32Bit
        cmsAttachment.ImageList = imgListS

        ' Verze 1 turns the optional features off. The check boxes are then forced to False
        ' whatever dsSet holds.
        Optimalizace = IIf(Verze = 1, False, True)
        Me.ckbClear.Checked = IIf(Optimalizace And dsSet.Setting(0).Nenulovat, True, False)
        Me.ckbLength.Checked = IIf(Optimalizace And dsSet.Setting(0).LongerColumns, True, False)

        Me.ckbClear.Enabled = Optimalizace
        Me.ckbLength.Enabled = Optimalizace
        Me.cbxDodavatel.Enabled = Optimalizace
        Me.txtFaktura.Enabled = Optimalizace
        Me.txtOptio1.Enabled = Optimalizace

        Me.txtDatum.Enabled = Optimalizace

        Me.txtCenaOpt.Enabled = Optimalizace

        Me.btnAttachement.Enabled = Optimalizace

        Me.lblMena.Text = MenaDB
        Me.lblMenaOpt.Text = MenaDB

        ' The field labels take their captions from the Databaze row of the current database.
        LoadColumnNames()
        ' Attached here, on top of the designer bindings. txtPocDatum gets both Format and Parse,
        ' while lblKonDatum gets Format only because it is never typed into.
        AddHandler txtPocDatum.DataBindings("Text").Format, AddressOf FormatDatum
        AddHandler txtPocDatum.DataBindings("Text").Parse, AddressOf ParseDatum
        AddHandler lblKonDatum.DataBindings("Text").Format, AddressOf FormatDatum
        Dim DatabazeRows As ceDatabaze.DatabazeRow
        Dim MenuItem As ToolStripMenuItem

        ' One move target is created for each other database. The current database is skipped, so
        ' a row cannot be moved onto itself.
        For Each DatabazeRows In CeDatabaze1.Databaze
            MenuItem = New ToolStripMenuItem(DatabazeRows.Jmeno)
            If Not STid.Database = DatabazeRows.Jmeno Then
                cmsDelete.Items.Add(MenuItem)
                AddHandler MenuItem.Click, AddressOf cmsDelete_ItemClicked
            End If
        Next

        ' Loads only this database's rows, then positions the binding on the row whose ID is
        ' STid.ID.
        frmMain.AdapterZaruky.FillByDatabaze(CeZaruky2.Zaruky, STid.Database)
        Me.BindingSource1.Position = Me.BindingSource1.Find("ID", STid.ID)
        UpdateDisplay()

        Dim DatabazeRow As ceZaruky.ZarukyRow
        ' Seeds the combo lists with the distinct Vec and Dodavatel values of all loaded rows.
        For Each DatabazeRow In CeZaruky2.Zaruky
            AddComboItem(DatabazeRow)
        Next
        If Verze <> 1 Then ToolTip.SetToolTip(txtOptio1, "Tato první volitelná kolonka" & vbNewLine & "se neobjeví v tisku a exportu.")
    End Sub

    ''' <summary>
    ''' Adds a value only when FindStringExact, which ignores case, finds no equal item. An empty
    ''' Vec is still added, but an empty Dodavatel is not.
    ''' </summary>
    Private Sub AddComboItem(ByVal thisRow As DataRow)
        Dim value As String = thisRow("Vec").ToString()
        If Me.cbxVec.FindStringExact(value) = -1 Then
            Me.cbxVec.Items.Add(value)
        End If
        value = thisRow("Dodavatel").ToString()
        If (Me.cbxDodavatel.FindStringExact(value) = -1) And (value <> "") Then
            Me.cbxDodavatel.Items.Add(value)
        End If
    End Sub

    Private Sub LoadColumnNames()
        ' Expects a Databaze row named STid.Database. Every caption below is read from it.
        Dim thisRow As ceDatabaze.DatabazeRow = CeDatabaze1.Databaze.FindByJmeno(STid.Database)
        Me.lblVec.Text = thisRow.Vec
        Me.lblSerNum.Text = thisRow.SerNum
        Me.lblOptio2.Text = thisRow.Optio2
        Me.lblNakup.Text = thisRow.DatPoc
        Me.lblZaruka.Text = thisRow.DatKon
        Me.lblDatum.Text = thisRow.DatOpt
        Me.lblOptio3.Text = thisRow.Optio3
        Me.lblDodavatel.Text = thisRow.Dodavatel
        Me.lblFaktura.Text = thisRow.Faktura
        Me.lblCena.Text = thisRow.Cena
        Me.lblOptio1.Text = thisRow.Optio1
        CeDatabaze1.Dispose()
    End Sub

#Region " Validace "
    Private Sub cbxVec_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cbxVec.Validating
        ' Disabled editors, as on read-only rows, skip all checks. The other Validating handlers
        ' do the same.
        If Not Me.cbxVec.Enabled Then Exit Sub
        ' An empty name shows a message and puts the focus back, but e.Cancel is not set.
        If Me.cbxVec.Text = "" Then
            MsgBox("Nezadal(a) jste název/popis položky.", MsgBoxStyle.Exclamation, Me.Text)
            Me.cbxVec.Focus()
        End If
    End Sub

    Private Sub txtCena_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCena.Validating, txtCenaOpt.Validating
        Dim TestCena As TextBox
        TestCena = CType(eventSender, TextBox)
        If Not TestCena.Enabled Then Exit Sub
        ' Non-numeric or empty text keeps the focus without a message (Mono's IsNumeric takes ""
        ' for a number). The cap is 9 999 999.
        If TestCena.Text = "" OrElse Not IsNumeric(TestCena.Text) Then
            e.Cancel = True
            Exit Sub
        End If
        ' CLng rounds to an integer first, so 9999999.4 passes while 9999999.6 becomes 10000000
        ' and is refused.
        If CLng(TestCena.Text) > 9999999 Then
            MsgBox("Největší povolená částka je 9 999 999,00.", MsgBoxStyle.Exclamation, Me.Text)
            e.Cancel = True
            TestCena.Focus()
        End If
    End Sub

    Private Sub txtMesice_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMesice.Validating
        If Not Me.txtMesice.Enabled Then Exit Sub
        If Me.txtMesice.Text = "" OrElse Not IsNumeric(Me.txtMesice.Text) Then
            e.Cancel = True
            Exit Sub
        End If
        ' Negative months are refused. Twelve or more carry into years: Roky 1 with Mesice 27
        ' becomes Roky 3 with Mesice 3. KonDatum then recomputes the end date.
        If CInt(Me.txtMesice.Text) < 0 Then
            e.Cancel = True
        Else
            Dim Roky, Mesice As Integer
            Roky = CInt(Me.txtRoky.Text)
            Mesice = CInt(Me.txtMesice.Text)

            If Mesice > 11 Then
                Roky = Roky + Int(Mesice / 12)
                Mesice = Mesice - 12 * Int(Mesice / 12)
            End If

            Me.txtRoky.Text = Roky
            Me.txtMesice.Text = Mesice
            KonDatum()
        End If

    End Sub

    Private Sub txtPocDatum_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPocDatum.Validating
        If Not Me.txtPocDatum.Enabled Then Exit Sub
        If Not IsDate(Me.txtPocDatum.Text) Then
            MsgBox("Vložte správný formát datumu, např: " & Today.ToShortDateString, MsgBoxStyle.Exclamation, Me.Text)
            e.Cancel = True
        Else
            ' DateDiff counts calendar year boundaries. A date more than 80 of them from today is
            ' replaced by today with a warning instead of being refused, and the end date follows
            ' the replaced value.
            If Math.Abs(DateDiff(DateInterval.Year, CDate(Me.txtPocDatum.Text), Today)) > 80 Then
                MsgBox("Rozdíl mezi dnešním a vkládaným datem může být max. 80 let.", MsgBoxStyle.Exclamation, Me.Text)
                Me.txtPocDatum.Text = Today
            End If
            KonDatum()
        End If
    End Sub

    Private Sub txtDatum_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDatum.Validating
        If Not Me.txtDatum.Enabled Then Exit Sub
        ' Empty text clears DatOpt directly on the row. A valid date needs nothing here, and
        ' invalid text keeps the focus.
        If Me.txtDatum.Text = "" Then
            CType(getCurrentRow(), ceZaruky.ZarukyRow).SetDatOptNull()
        ElseIf Not IsDate(Me.txtDatum.Text) Then
            MsgBox("Vložte správný formát datumu, např: " & Today.ToShortDateString, MsgBoxStyle.Exclamation, Me.Text)
            e.Cancel = True
            Me.txtDatum.Focus()
        End If
    End Sub

    Private Sub txtRoky_Validating(ByVal eventSender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRoky.Validating
        If Not Me.txtRoky.Enabled Then Exit Sub
        If Me.txtRoky.Text = "" OrElse Not IsNumeric(Me.txtRoky.Text) Then
            e.Cancel = True
        ElseIf CInt(Me.txtRoky.Text) < 0 Then
            e.Cancel = True
        Else
            Dim Roky As Integer = CInt(Me.txtRoky.Text)
            ' Years over 85 are capped at 85 with a message. The capped value is written back and
            ' used for the end date.
            If Roky > 85 Then
                MsgBox("85 let je maximum.", MsgBoxStyle.Exclamation, Me.Text)
                Roky = 85
                Me.txtRoky.Focus()
            End If
            Me.txtRoky.Text = Roky
            KonDatum()
        End If
    End Sub

    ''' <summary>
    ''' Computes the end date as the start date plus years × 12 + months months. DateAdd keeps to
    ''' the end of the month, so 31.1. plus 1 month gives the last day of February. The result goes
    ''' both into the label and straight into the row's DatKon, and all three text boxes must hold
    ''' numbers or a date.
    ''' </summary>
    Private Sub KonDatum()
        Dim DobaExpirace As Integer = CInt(Me.txtRoky.Text) * 12 + CInt(Me.txtMesice.Text)
        Me.lblKonDatum.Text = CStr(DateAdd(DateInterval.Month, DobaExpirace, CDate(Me.txtPocDatum.Text)))
        getCurrentRow()("DatKon") = CDate(Me.lblKonDatum.Text)
    End Sub
#End Region

    ''' <summary>
    ''' Doubles or halves MaxLength on each toggle, with the Double result converted back to
    ''' Integer. For example, 25 halves to 12 and doubles back to 24. Setting Checked in
    ''' frmUdaje_Load also fires this when the value changes.
    ''' </summary>
    Private Sub ckbLength_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbLength.CheckedChanged
        Dim Pomer As Double
        Pomer = If(Me.ckbLength.Checked, 2, 0.5)
        Me.cbxVec.MaxLength *= Pomer
        Me.txtSerNum.MaxLength *= Pomer
        Me.txtOptio2.MaxLength *= Pomer
        Me.txtOptio3.MaxLength *= Pomer
        Me.txtOptio1.MaxLength *= Pomer
        Me.txtCena.MaxLength *= Pomer
        Me.cbxDodavatel.MaxLength *= Pomer
        Me.txtFaktura.MaxLength *= Pomer
    End Sub

#Region " Pøílohy "
    Private Sub btnAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttachement.Click
        Me.cmsAttachment.Show(Me.btnAttachement, New Drawing.Point(1, 39))
    End Sub

    ''' <summary>
    ''' Copies the chosen file to the bak folder under ATTpath as ID + name + extension, and appends
    ''' the name to PrilohyMod. Nothing reaches the final folder until the save.
    ''' </summary>
    Private Sub smiAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles smiAdd.Click
        Dim ThisRow As ceZaruky.ZarukyRow
        Dim FileParts As New OpenFileDialog
        Dim ThisFile As System.IO.FileInfo
        FileParts.Title = "Vyberte soubor přílohy"
        FileParts.Filter = "Všechny soubory (*.*)|*.*|Portable Document Format (*.PDF)|*.pdf|Joint Photographic Experts Group (*.JPEG)|*.jpg;*.jpeg"

        FileParts.CheckFileExists = True
        If Not FileParts.ShowDialog = DialogResult.OK Then Exit Sub
        ThisFile = New System.IO.FileInfo(FileParts.FileName)

        Dim ErrMsg As String = ""
        Dim AttName, AttFull As String
        AttName = GetName(ThisFile.FullName, False)
        ThisRow = getZarukyRow()

        ' Asks again until the name is empty, which ends the add, or is not yet in the row's
        ' pending or saved list. The comparison includes the extension and ignores case. Longer
        ' names are cut to 9 characters before the check.
        Do
            AttName = InputBox(ErrMsg & "Zvolte název přílohy max. délky 9 znaků:", "Název přílohy", AttName)
            If AttName = "" Then Exit Sub
            If AttName.Length > 9 Then AttName = AttName.Substring(0, 9)
            Dim JeAtt As Boolean = False
            If ThisRow.PrilohyMod = "" Then
                JeAtt = isPriloha(ThisRow.Prilohy, AttName & ThisFile.Extension)
            Else
                JeAtt = isPriloha(ThisRow.PrilohyMod, AttName & ThisFile.Extension)
            End If
            ErrMsg = ""
            If JeAtt Then
                ErrMsg = "Zadaný název přílohy již existuje." & vbNewLine & vbNewLine
            End If
        Loop Until ErrMsg = ""

        AttName &= ThisFile.Extension

        AttFull = ATTpath & "bak\" & ThisRow.ID.ToString & AttName

        ' If KillFile returns False for the staging path, the add ends without copying.
        If Not KillFile(AttFull, True) Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ToolTip.Show("Příloha přidána.", btnAttachement, 1000)

        Directory.CreateDirectory(ATTpath & "bak")
        ThisFile.CopyTo(AttFull)
        ' The first change copies the saved list into PrilohyMod so that it then holds the full
        ' pending list. For example, Prilohy "a.pdf" becomes "a.pdf|b.jpg".
        If ThisRow.PrilohyMod = "" Then ThisRow.PrilohyMod = ThisRow.Prilohy
        ThisRow.PrilohyMod &= "|" & AttName
        proNewAttachment(AttName, AttFull)
        If Split(ThisRow.PrilohyMod, "|").GetUpperBound(0) = 8 Then smiAdd.Enabled = False
        Me.Cursor = Cursors.Default
        proUpdateStatus()
    End Sub

    ''' <summary>
    ''' Adds one entry to the open menu and one to the remove submenu, both named AttName. The open
    ''' entry gets the file's associated icon, or is disabled when the file is missing. Any entry
    ''' turns the button red.
    ''' </summary>
    Private Sub proNewAttachment(ByVal AttName As String, ByVal FileName As String)
        Dim MenuItemA As ToolStripItem
        Dim MenuItemR As ToolStripItem

        MenuItemA = cmsAttachment.Items.Add(AttName)
        If IsFile(FileName) Then
            imgListS.Images.Add(AttName, System.Drawing.Icon.ExtractAssociatedIcon(FileName))
            MenuItemA.ImageKey = AttName
        Else
            MenuItemA.Enabled = False
        End If

        Try
            ' A failure to create the bold font is ignored, and the entry keeps the menu's font.
            MenuItemA.Font = New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 9, FontStyle.Bold)
        Catch : End Try
        AddHandler MenuItemA.Click, AddressOf smiRunAttachment_Click


        MenuItemR = smiRemove.DropDownItems.Add(AttName)
        AddHandler MenuItemR.Click, AddressOf smiRemoveAttachment_Click
        smiRemove.Enabled = True

        btnAttachement.Image = My.Resources.attachmentR
    End Sub

    ''' <summary>
    ''' Exact, case-insensitive match against the "|"-separated names, skipping empty pieces. When
    ''' nothing matches, the function's default False is returned.
    ''' </summary>
    Private Function isPriloha(ByVal sPrilohy As String, ByVal sPriloha As String) As Boolean
        Dim PrilohaItem() As String = Split(sPrilohy, "|")

        Dim Item As String
        For Each Item In PrilohaItem
            If Item <> "" AndAlso Item.ToLower = sPriloha.ToLower Then
                isPriloha = True
                Exit For
            End If
        Next
    End Function


    ''' <summary>
    ''' Opens the staged copy when one exists, and otherwise the saved file. Errors from OpenDefault
    ''' are shown in a message box.
    ''' </summary>
    Private Sub smiRunAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ThisRow As ceZaruky.ZarukyRow
        ThisRow = getZarukyRow()
        Dim AttName As String = CType(sender, ToolStripItem).Text
        Dim FullName, TempFullName As String
        FullName = ATTpath & ThisRow.ID.ToString & AttName
        TempFullName = ATTpath & "bak\" & ThisRow.ID.ToString & AttName
        Try
            OpenDefault(If(IsFile(TempFullName), TempFullName, FullName))
        Catch exp As Exception
            MessageBox.Show(exp.Message, "Příloha", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the entry from both menus by its text and rewrites PrilohyMod without it. The saved
    ''' file stays until the save, when proModifyAttachments passes names missing from PrilohyMod to
    ''' KillFile.
    ''' </summary>
    Private Sub smiRemoveAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim AttName As String = CType(sender, ToolStripItem).Text
        CType(sender, ToolStripItem).Dispose()
        Dim MenuItem As ToolStripItem
        Dim ThisRow As ceZaruky.ZarukyRow
        ' Leaves the loop right after disposing the matching item, because disposing takes it out
        ' of the collection being enumerated.
        For Each MenuItem In cmsAttachment.Items
            If MenuItem.Text = AttName Then
                MenuItem.Dispose()
                Exit For
            End If
        Next

        ThisRow = getZarukyRow()
        Dim Prilohy, att As String
        Prilohy = If(ThisRow.PrilohyMod = "", ThisRow.Prilohy, ThisRow.PrilohyMod)

        Dim aAtt() As String = Split(Prilohy, "|")
        Dim sAtt As String = ""

        For Each att In aAtt
            ' Every piece equal to AttName is dropped, not only the first one.
            If att <> "" And att <> AttName Then
                If sAtt <> "" Then sAtt &= "|"
                sAtt &= att
            End If
        Next

        ' The rebuilt list has no leading separator. An emptied list is a lone separator, since an
        ' empty PrilohyMod means no pending change.
        ThisRow.PrilohyMod = If(sAtt = "", "|", sAtt)

        If sAtt = "" Then
            smiRemove.Enabled = False
            btnAttachement.Image = My.Resources.attachmentB
        Else
            ' Adding is allowed again once fewer than nine pieces remain.
            If Split(sAtt, "|").GetUpperBound(0) < 8 Then
                smiAdd.Enabled = True
            End If
        End If
        proUpdateStatus()

    End Sub

    ''' <summary>
    ''' Applies the staged attachment state of every row in the table before the adapter update,
    ''' then empties the staging folder.
    ''' </summary>
    Private Sub proModifyAttachments()
        For Each ThisRow As ceZaruky.ZarukyRow In CeZaruky2.Zaruky
            ' A deleted row's values cannot be read, so the delete is undone for a moment. This
            ' lets each saved name reach KillFile, and then the row is deleted again.
            If ThisRow.RowState = DataRowState.Deleted Then
                ThisRow.RejectChanges()
                For Each AttName As String In Split(ThisRow.Prilohy, "|")
                    If AttName <> "" Then KillFile(ATTpath & ThisRow.ID.ToString & AttName, False)
                Next
                ThisRow.Delete()
            ElseIf Not ThisRow.IsPrilohyModNull AndAlso ThisRow.PrilohyMod <> "" Then
                Dim aPrilohyMod() As String = Split(ThisRow.PrilohyMod, "|")
                Dim aPrilohy() As String = Split(ThisRow.Prilohy, "|")
                'presun pridanych ze dvou adresaru
                Dim AttName As String
                Dim ThisFile As System.IO.FileInfo
                Dim FullName As String
                For Each AttName In aPrilohyMod
                    If AttName <> "" Then
                        ThisFile = New System.IO.FileInfo(ATTpath & "bak\" & ThisRow.ID.ToString & AttName)
                        FullName = ATTpath & ThisRow.ID.ToString & AttName
                        If ThisFile.Exists Then
                            ' Moves the staged file only when KillFile returns True for the final
                            ' path.
                            If KillFile(FullName, True) Then
                                ThisFile.MoveTo(FullName)
                            End If
                        End If
                    End If
                Next

                'smazani odebranych
                For Each AttName In aPrilohy
                    If AttName <> "" Then
                        If Not isPriloha(ThisRow.PrilohyMod, AttName) Then KillFile(ATTpath & ThisRow.ID.ToString & AttName, False)
                    End If
                Next
                ' A lone "|" marks a list that was emptied, and it becomes an empty Prilohy.
                ' Clearing PrilohyMod ends the pending state.
                ThisRow.Prilohy = If(ThisRow.PrilohyMod = "|", "", ThisRow.PrilohyMod)
                ThisRow.PrilohyMod = ""
            End If
        Next
        proCleanAttachments()
    End Sub

    ''' <summary>
    ''' Passes each file of the bak folder to KillFile and then tries to remove the folder.
    ''' Directory.Delete throws when the folder is not empty, and that error is ignored.
    ''' </summary>
    Private Sub proCleanAttachments()
        Dim FullName As String
        Dim AttName As String
        FullName = ATTpath & "bak"
        If IsFolder(FullName) Then
            For Each AttName In Directory.GetFiles(FullName)
                KillFile(AttName, False)
            Next
            Try
                Directory.Delete(FullName)
            Catch : End Try
        End If


    End Sub
#End Region

    Private Sub txtOptio1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtOptio1.MouseDown, txtOptio2.MouseDown, txtOptio3.MouseDown
        Dim ThisTextBox As TextBox
        ThisTextBox = CType(sender, System.Windows.Forms.TextBox)

        ' A right click on a field that looks like a link opens it with OpenDefault. Any exception
        ' is reported as a missing default web or mail client.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso IsHyperlink(ThisTextBox.Text) Then
            Try
                OpenDefault(ThisTextBox.Text)
            Catch exp As Exception
                MessageBox.Show("Není nastaven výchozí webový nebo emailový klient v systému.", "Spuštění odkazu", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If

    End Sub

    Private Sub txtOptio1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOptio1.TextChanged, txtOptio2.TextChanged, txtOptio3.TextChanged
        Dim ThisTextBox As TextBox
        ThisTextBox = CType(sender, System.Windows.Forms.TextBox)

        ' A new font is made only when the text turns into a link or back, not on every keystroke.
        If IsHyperlink(ThisTextBox.Text) = ThisTextBox.Font.Underline Then Exit Sub
        ' Links get an underlined Arial 9 font in the highlight colour, and other text gets
        ' regular Arial 9 in the window text colour.
        If IsHyperlink(ThisTextBox.Text) Then
            ThisTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Underline)
            ThisTextBox.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Highlight)
        Else
            ThisTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
            ThisTextBox.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
        End If
    End Sub

    Private Function IsHyperlink(ByVal Text As String) As Boolean
        If Text.ToLower.StartsWith("www.") Or Text.ToLower.StartsWith("http://") Or Text.ToLower.StartsWith("mailto:") Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Receives the total row count that cmdPridat_Click checks against its limit.
    ''' </summary>
    Public WriteOnly Property ZarukyRowsCount() As Integer
        Set(ByVal value As Integer)
            TotalRows = value
        End Set
    End Property

End Class
