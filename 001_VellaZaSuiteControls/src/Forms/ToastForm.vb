Namespace Forms

    ''' <summary>
    ''' The borderless window a toast is shown in, at the bottom right of the primary screen's
    ''' working area, on top and without taking the focus. It closes when clicked or after five
    ''' seconds.
    ''' </summary>
    Public Class ToastForm
        Inherits Form

        Private WithEvents toastControl As Controls.ToastControls.ToastBaseControl
        Private WithEvents closeTimer As New Timer With {.Interval = 5000}

        Public Sub New(ByVal toastControl As Controls.ToastControls.ToastBaseControl)
            Me.toastControl = toastControl
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            TopMost = True
            StartPosition = FormStartPosition.Manual
            ClientSize = toastControl.Size
            toastControl.Dock = DockStyle.Fill
            Me.Controls.Add(toastControl)
            Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
            ' Stacked above the toasts still open, so none covers another.
            Dim bottom As Integer = Application.OpenForms.OfType(Of ToastForm)().Select(Function(t) t.Top).DefaultIfEmpty(area.Bottom).Min()
            Location = New Point(area.Right - Width - 8, bottom - Height - 8)
        End Sub

        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            closeTimer.Start()
        End Sub

        Private Sub CloseToast(ByVal sender As Object, ByVal e As EventArgs) Handles closeTimer.Tick, toastControl.Click, toastControl.ToastClicked
            closeTimer.Stop()
            Close()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then closeTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
