' Shows the license text for the free, trial or full level and records the user's choice in the
' shared Verze value. Load enables only the radio buttons that fit the current Verze and
' TrialRunOut, then calls LoadLicense to show the matching text and check the matching button.
' Ticking the agreement box stores the choice, lowers the opacity and starts timClose, which fades
' the form out and closes it. FormClosed uses the timer's state to tell a close after agreement
' from any other close.
Imports System.Drawing.Printing
Friend Class frmLicense

#Region " Deklarace "

    ''' <summary>
    ''' This stays True until Load finishes, so the Checked changes made by LoadLicense don't run
    ''' the radio handlers or clear the agreement box.
    ''' </summary>
    Private Loading As Boolean = True 'Zda se jedna o nacitani

#End Region 'Deklarace

#Region " Udalosti formulare "

    Private Sub frmLicense_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Only the agreement handler enables the timer, so an enabled timer marks a fade close;
        ' any other close without a prior license change resets Verze to 0 unless it is 4.
        If timClose.Enabled Then
            timClose.Enabled = False
        Else
            If Not LicenceChanged Then
                If Verze <> 4 Then 'pokud nemá donationware
                    Verze = 0
                End If
            End If
        End If
        LicenceChanged = True
    End Sub

    Private Sub frmReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'pokud se jedna o prvni spusteni
        If LicenceChanged Then chkAgree.Checked = True

        If Verze = 4 Then 'pokud má donationware
            rbnFree.Enabled = False
            rbnTrial.Enabled = False
            chkAgree.Visible = False
        Else
            rbnFull.Enabled = False
            If TrialRunOut Then
                Verze = 1 'aktivuj Freeware
                rbnTrial.Enabled = False 'zakázej Trial
                If LicenceChanged Then chkAgree.Visible = False 'a vypni podpis
            End If
        End If

        LoadLicense(Verze)

        Loading = False
    End Sub

    Private Sub rbnFree_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnFree.CheckedChanged
        If rbnFree.Checked And Not Loading Then
            LoadLicense(1)
            chkAgree.Checked = False 'zrus zaskrtnuti souhlasu
        End If
    End Sub

    Private Sub rbnTrial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnTrial.CheckedChanged
        If rbnTrial.Checked And Not Loading Then
            LoadLicense(2)
            chkAgree.Checked = False 'zrus zaskrtnuti souhlasu
        End If
    End Sub

    Private Sub rbnFull_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnFull.CheckedChanged
        ' Unlike the other radio handlers, this one runs whether the button became checked or
        ' unchecked.
        If Not Loading Then
            If Verze <> 4 Then
                rbnTrial.Checked = True
                rbnFull.Visible = False
            Else
                LoadLicense(4)
            End If
        End If
    End Sub

    Private Sub chkAgree_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAgree.CheckedChanged
        If chkAgree.Checked And Not Loading Then
            If rbnFree.Checked Then Verze = 1
            If rbnTrial.Checked Then Verze = 2
            If rbnFree.Checked Then rbnTrial.Enabled = False
            If rbnTrial.Checked Then rbnFree.Enabled = False
            ' The first 0.1 step starts the fade; each tick removes another 0.1 until the opacity
            ' drops below 0.7 and the form closes.
            Me.Opacity -= 0.1
            timClose.Enabled = True
        End If
    End Sub

    Private Sub timClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timClose.Tick
        If Me.Opacity < 0.7 Then Me.Close()
        Me.Opacity -= 0.1
    End Sub

#End Region 'Udalosti formulare

#Region " Metody formulare "

    Private Sub LoadLicense(ByVal iLicense As Integer)

        'vyber, jakou zobrazit sestavu
        Dim sResource As String
        ' Any value other than 2 or 4, including 0 and 1, shows the free text.
        Select Case iLicense
            Case 2 : sResource = "textTrial" : rbnTrial.Checked = True
            Case 4 : sResource = "textFull" : rbnFull.Checked = True
            Case Else
                sResource = "textFree" : rbnFree.Checked = True
        End Select

        'nacti sestavu
        txtReport.Text = ResourceToString(sResource)

        ' This places the caret at the start with no text selected.
        txtReport.SelectionStart = 0
        txtReport.SelectionLength = 0
    End Sub

#End Region 'Metody formulare

End Class
