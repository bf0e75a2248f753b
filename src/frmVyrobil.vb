Imports System.Reflection
Imports System.Diagnostics

Friend Class frmVyrobil
	Inherits System.Windows.Forms.Form

    Private Sub llbMail_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbMail.LinkClicked
        llbMail.LinkVisited = True
        Try
            ' If no default mail handler exists, OpenDefault throws, and the catch copies the same
            ' text to the clipboard so the user can paste it into a mail by hand.
            OpenDefault(RegEmailString)
        Catch
            Clipboard.SetText(RegEmailString)
            MessageBox.Show("Není nastaven výchozí emailový klient v systému." & vbNewLine & vbNewLine & _
                            "Obsah emailu byl zkopírován do schránky windowsu." & vbNewLine & _
                            "Informace do Vámi vytvořeného emailu vložíte CTRL + V.", "Zaslání emailu", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub llbVb_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbVb.LinkClicked
        llbVb.LinkVisited = True
        Try
            OpenDefault(llbVb.Text)
        Catch
            MessageBox.Show("Není nastaven výchozí webový prohlížeč v systému.", "Otevření stránek", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub lblLic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLic.Click
        ' Captured before the modal dialog so that a license change can be detected after it
        ' closes.
        Dim lngOldVer As Integer = Verze
        Dim f As New frmLicense()
        f.ShowDialog(Me)
        f.Dispose()
        If lngOldVer <> Verze Then
            ' reload form
            Call ReloadForm()
            ' reload main form listview
            frmMain.proLoadListView()
        End If
    End Sub

    Private Sub frmVyrobil_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call ReloadForm()
    End Sub

    Private Sub ReloadForm()
        With System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            ' Only Verze 1 leaves out " Pro"; for example, file version 2.3.41 with Verze 4 gives
            ' "<ProductName> Pro  Version 2.3.41".
            Me.lblApp.Text = .ProductName & IIf(modMain.Verze = 1, "", " Pro") & "  Version " & .FileMajorPart & "." & .FileMinorPart & "." & .FileBuildPart
            Me.lblCop.Text = .LegalCopyright
            Me.Text = "O programu "
        End With

        lblUpgrade.Visible = True
        Select Case modMain.Verze
            Case 2

                Me.lblFree.Text = "Toto je zkušební verze,"
                Me.lblUpgrade.Text = "Pokud by jste měli zájem o plnou verzi a jste ochotni přispět na vývoj, klikněte níže na email:"

            Case 4

                Dim tmpEnc As StringEncryption
                Dim tmpStr() As String

                tmpEnc = New StringEncryption("zavinAC2")
                ' Decrypts the "textReg" resource and splits it on "#", and field 0 is shown as
                ' the licensee; without a "#" the whole decrypted text is shown.
                tmpStr = Split(tmpEnc.Decrypt(ResourceToString("textReg")), "#")

                Me.lblFree.Text = "Toto je Donationware,"
                Me.lblUpgrade.Text = "Tento produkt je licencován pro:" & vbNewLine & tmpStr(0)

            Case Else ' FreeWare

                Me.lblFree.Text = "Program je Freeware,"
                Me.lblUpgrade.Text = "Pokud by jste měli zájem vyzkoušet vylepšenou Pro verzi, stačí změnit licenci" & " viz odkaz výše."
                ' An expired trial replaces the freeware text with the email offer.
                If modMain.TrialRunOut Then Me.lblUpgrade.Text = "Pokud by jste měli zájem o plnou verzi a jste ochotni přispět na vývoj, klikněte níže na email:"

        End Select
        ' lblFree changes width with its text, so lblLic is moved to sit directly after it.
        Me.lblLic.Left = Me.lblFree.Left + Me.lblFree.Width
    End Sub

    Private Sub frmVyrobil_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyData = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub picLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLog.Click
        Me.Close()
    End Sub

End Class
