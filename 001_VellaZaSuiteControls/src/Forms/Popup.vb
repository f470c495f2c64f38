Imports VellaZa.Suite.Controls.Forms.Controls.PopupContainers

Namespace Forms

    ''' <summary>
    ''' The borderless window that shows the container of a root Popup. It closes on Escape and,
    ''' when the Popup's CloseOnDeactivation is set and StayOpen is not, when it loses the focus.
    ''' </summary>
    Public Class Popup
        Inherits Form

        Private ReadOnly _popup As VellaZa.Suite.Controls.Popup
        Private ReadOnly _showWithoutActivation As Boolean
        Private _popupContainer As BaseContainer

        Public Sub New(ByVal popup As VellaZa.Suite.Controls.Popup, ByVal showWithoutActivation As Boolean)
            _popup = popup
            _showWithoutActivation = showWithoutActivation
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False
            KeyPreview = True
        End Sub

        ''' <summary>
        ''' The container shown, filling the window; it closes the window through PopupForm.
        ''' </summary>
        Public Property PopupContainer As BaseContainer
            Get
                Return _popupContainer
            End Get
            Set(value As BaseContainer)
                If _popupContainer IsNot Nothing Then Me.Controls.Remove(_popupContainer)
                _popupContainer = value
                If value Is Nothing Then Return
                value.Dock = DockStyle.Fill
                value.PopupForm = Me
                Me.Controls.Add(value)
            End Set
        End Property

        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return _showWithoutActivation
            End Get
        End Property

        Protected Overrides Sub OnDeactivate(ByVal e As EventArgs)
            MyBase.OnDeactivate(e)
            If _popup.CloseOnDeactivation AndAlso Not _popup.StayOpen Then Close()
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If keyData = Keys.Escape Then
                DialogResult = DialogResult.Cancel
                Close()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

    End Class

End Namespace
