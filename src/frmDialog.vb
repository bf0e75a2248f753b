Public Class frmDialog

    Private Pass As String
    Private Remem As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' This must be set before DialogResult, which closes the form under Mono, because FormClosed
        ' encrypts this value rather than the text box.
        Heslo = txtHeslo.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Heslo = ""
        Me.Close()
    End Sub


    Public Property Heslo() As String
        Get
            Return Pass
        End Get
        Set(ByVal value As String)
            Pass = value
        End Set
    End Property

    Public Property Pamatovat() As Boolean
        Get
            Return Remem
        End Get
        Set(ByVal value As Boolean)
            Remem = value
        End Set
    End Property

    Private Sub frmDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'pokud je treba zapamatovat heslo

        With dsSet.Setting.Item(0)
            ' If the box is unchecked or the dialog is cancelled, the stored password row is left
            ' exactly as it was.
            If chkHeslo.Checked And Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
                'pokud je heslo prazdne
                If txtHeslo.Text = "" Then
                    ' An empty text box clears the stored password instead of encrypting an empty
                    ' string.
                    .SetHesloNull()
                Else
                    'zakóduj heslo
                    Dim m As StringEncryption
                    m = New StringEncryption("InstZarukyTrial.exe")
                    .Heslo = m.Encrypt(Heslo)
                End If
            End If

        End With
    End Sub

End Class
