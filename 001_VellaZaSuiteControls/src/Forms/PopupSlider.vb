Namespace Forms

    ''' <summary>
    ''' A borderless window under a control holding a vertical slider. Every move of the slider
    ''' calls the caller's callback with the value. It closes when it loses the focus.
    ''' </summary>
    Public Class PopupSlider
        Inherits Form

        Public Delegate Sub ValueChangedCallback(ByVal value As Integer)

        Private ReadOnly _valueChangedCallback As ValueChangedCallback
        Friend trkValue As New TrackBar With {.Orientation = Orientation.Vertical, .Dock = DockStyle.Fill, .TickStyle = TickStyle.None}

        Public Sub New(ByVal parentControl As Control, ByVal valueChangedCallback As ValueChangedCallback, ByVal minimum As Integer, ByVal maximum As Integer, ByVal value As Integer)
            _valueChangedCallback = valueChangedCallback
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False
            Size = New Size(45, 120)
            trkValue.Minimum = minimum
            trkValue.Maximum = maximum
            trkValue.Value = value
            AddHandler trkValue.ValueChanged, AddressOf trkValue_ValueChanged
            Controls.Add(trkValue)
            Location = parentControl.PointToScreen(New Point(0, parentControl.Height))
        End Sub

        Private Sub trkValue_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            _valueChangedCallback(trkValue.Value)
        End Sub

        Protected Overrides Sub OnDeactivate(ByVal e As EventArgs)
            MyBase.OnDeactivate(e)
            Close()
        End Sub

    End Class

End Namespace
