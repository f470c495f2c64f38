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
                    resourceMan = New Global.System.Resources.ResourceManager("VellaZa.Suite.Controls.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property about() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("about"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property add() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("add"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cd() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cd"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property check() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("check"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property copy() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("copy"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cpu() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cpu"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cut() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cut"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_edit() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_edit"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder_closed() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder_closed"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property hard_drive() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("hard_drive"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property hard_drive_network() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("hard_drive_network"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property hard_drive_system() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("hard_drive_system"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property memorystick() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("memorystick"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property palette() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("palette"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property paste() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("paste"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property undo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("undo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property workstation() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("workstation"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_about128() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_about128"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_error128() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_error128"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_question128() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_question128"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_redo128() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_redo128"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_warning128() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icon_warning128"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
