Namespace Forms.Controls.ToastControls
<System.ComponentModel.ToolboxItem(False)>
Public Class PlainToastControl
    Inherits ToastBaseControl

    Dim toastProperties As Toast.ToastProperties

    Public Sub New(toastProperties As Toast.ToastProperties)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.toastProperties = toastProperties

    End Sub

    ''' <summary>
    ''' Properties are applied on Load rather than in the constructor, so the values shown are those
    ''' current when the control first loads.
    ''' </summary>
    Private Sub PlainToastControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        picImage.Image = toastProperties.Image
        labTitle.Text = toastProperties.Title
        labText.Text = toastProperties.Body
    End Sub
End Class
End Namespace
