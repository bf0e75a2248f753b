Namespace My.Resources

    ''' <summary>
    ''' The images of Resources.resx: menu check marks and the attachment button states.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ZarukySpace.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property m24checked() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("m24checked"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property m16checked() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("m16checked"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property attachmentB() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("attachmentB"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property attachmentR() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("attachmentR"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
