Namespace Forms.Overlays

    ''' <summary>
    ''' A borderless window laid over a control's client area and faded in to TargetOpacity. A click
    ''' on any overlay of a control closes all the overlays of that control.
    ''' </summary>
    Public Class BaseOverlay
        Inherits Form

        Public Property TargetOpacity As Double = 1
        Private _target As Control
        Private WithEvents fadeTimer As New Timer With {.Interval = 15}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False
        End Sub

        ''' <summary>
        ''' Lays the overlay over the target and shows it, owned by the target's form.
        ''' </summary>
        Public Sub Start(ByVal target As Control)
            _target = target
            Bounds = target.RectangleToScreen(target.ClientRectangle)
            Opacity = 0
            Show(target.FindForm())
            fadeTimer.Start()
        End Sub

        Private Sub fadeTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles fadeTimer.Tick
            Opacity = Math.Min(Opacity + 0.1, TargetOpacity)
            If Opacity >= TargetOpacity Then fadeTimer.Stop()
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            AddHandler e.Control.Click, AddressOf CloseOverlays
        End Sub

        Private Sub CloseOverlays(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
            For Each overlay As BaseOverlay In Application.OpenForms.OfType(Of BaseOverlay)().Where(Function(o) o._target Is _target).ToList()
                overlay.Close()
            Next
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            fadeTimer.Dispose()
            MyBase.OnFormClosed(e)
        End Sub

    End Class

    ''' <summary>
    ''' An overlay for an error message, in bold white over the dimmed control.
    ''' </summary>
    Public Class ErrorOverlay
        Inherits BaseOverlay

        Public Sub New()
            ForeColor = Color.White
            Font = New Font(Font.FontFamily, 12, FontStyle.Bold)
        End Sub

    End Class

End Namespace
