' Shows an overlay over a parent control as two layers: a black layer at 0.3 target opacity that
' dims the parent, then the caller's overlay on top. ShowErrorOverlay puts a message in a centred
' label that fills an ErrorOverlay and sends it through the same path.
Imports System.Windows.Forms

Public Class Overlay

    Public Shared Sub ShowDialog(ByVal parent As Control, ByVal overlay As Forms.Overlays.BaseOverlay)
        ' A disposed parent is rejected the same way as Nothing.
        If parent Is Nothing OrElse parent.IsDisposed Then
            Throw New System.ArgumentNullException("parent", "parent is either null (Nothing in Visual Basic) or disposed.")
        End If
        Dim new_overlay As New Forms.Overlays.BaseOverlay
        new_overlay.TargetOpacity = 0.3
        new_overlay.BackColor = Color.Black
        overlay.TargetOpacity = 1
        ' Fuchsia is both the back colour and the transparency key, so the overlay's own
        ' background shows through and only its child controls appear at full opacity.
        overlay.BackColor = Color.Fuchsia
        overlay.TransparencyKey = Color.Fuchsia
        new_overlay.Start(parent)
        overlay.Start(parent)
        overlay.BringToFront()
    End Sub

    ''' <summary>
    ''' Show Error Message on Overlay
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="message"></param>
    Public Shared Sub ShowErrorOverlay(ByVal parent As Control, ByVal message As String)
        If parent Is Nothing OrElse parent.IsDisposed Then
            Throw New System.ArgumentNullException("parent", "parent is either null (Nothing in Visual Basic) or disposed.")
        End If
        Dim errorOverlay As New Forms.Overlays.ErrorOverlay
        Dim label As New Label With {
            .Text = message,
            .TextAlign = Drawing.ContentAlignment.MiddleCenter,
            .Dock = DockStyle.Fill
        }
        errorOverlay.Controls.Add(label)
        ShowDialog(parent, errorOverlay)
    End Sub

End Class
