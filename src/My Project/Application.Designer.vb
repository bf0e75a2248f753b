Namespace My

    ' The Windows Forms application framework (MyType WindowsForms) starts the program here.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ZarukySpace.frmMain
        End Sub

    End Class

End Namespace
