Namespace My

    ''' <summary>
    ''' The table adapters' InitConnection reads ceConnString. frmMain hands every adapter its
    ''' opened connection before any use, so this file name is never opened.
    ''' </summary>
    Friend NotInheritable Class MySettings

        Public Shared ReadOnly Property [Default]() As New MySettings

        Public ReadOnly Property ceConnString() As String = "Data Source=|DataDirectory|\zaruky.sdf"

    End Class

End Namespace
