Namespace My.Resources
    ''' <summary>
    ''' The images in My Project/Resources.resx.
    ''' </summary>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("getContentDownload.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ColorsHead() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ColorsHead"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
