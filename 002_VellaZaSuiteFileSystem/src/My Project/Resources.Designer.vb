Namespace My.Resources

    ''' <summary>
    ''' The project's resources (My Project\Resources.resx), read through a ResourceManager.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("VellaZa.Suite.FileSystem.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _16_Chrome() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_16_Chrome"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_Firefox() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_16_Firefox"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_InternetExplorer() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_16_InternetExplorer"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_Opera() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_16_Opera"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _16_MicrosoftEdge() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_16_MicrosoftEdge"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property symbol_questionmark_faded() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("symbol_questionmark_faded"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
