Namespace Forms.Controls.ToastControls
<System.ComponentModel.ToolboxItem(False)>
Public Class ToastBaseControl
    ''' <summary>
    ''' Shared click event for derived toasts. This class itself never raises it.
    ''' </summary>
    Public Event ToastClicked(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
End Class
End Namespace
