Namespace Forms.Controls.PopupContainers

    ''' <summary>
    ''' The drop-down of a SimpleLabel colour swatch: a palette of swatches, a transparent one when
    ''' AllowTransparencies is set, and a link that opens the colour picker. Hovering a swatch raises
    ''' ColorHover; choosing a colour raises ColorSelected and closes the pop-up.
    ''' </summary>
    <System.ComponentModel.ToolboxItem(False)>
    Public Class ColorPickerContainer
        Inherits BaseContainer

        ''' <summary>
        ''' Tells ColorSelected handlers where the new colour came from: Palette for a swatch click,
        ''' ColorPicker for the dialog.
        ''' </summary>
        Public Enum ColorSource
            Unknown
            Palette
            ColorPicker
        End Enum

        Public Class ColorHoverEventArgs
            Inherits EventArgs
            Public ReadOnly Property Color As Color

            Public Sub New(ByVal color As Color)
                Me.Color = color
            End Sub
        End Class

        Public Class ColorSelectedEventArgs
            Inherits EventArgs
            Public ReadOnly Property OldColor As Color
            Public ReadOnly Property NewColor As Color
            Public ReadOnly Property Source As ColorSource

            Public Sub New(ByVal oldColor As Color, ByVal newColor As Color, ByVal source As ColorSource)
                Me.OldColor = oldColor
                Me.NewColor = newColor
                Me.Source = source
            End Sub
        End Class

        Public Event ColorHover(ByVal sender As Object, ByVal e As ColorHoverEventArgs)
        Public Event ColorSelected(ByVal sender As Object, ByVal e As ColorSelectedEventArgs)

        ''' <summary>
        ''' The colour currently chosen; it is the picker's starting colour and becomes OldColor in
        ''' the next ColorSelected.
        ''' </summary>
        Public Property Color As Color

        ''' <summary>
        ''' Twenty colours laid out five to a row at 24-pixel steps from (6, 6). Orange, index 7,
        ''' lands at column 2, row 1: (54, 30). The last row ends at 78 + 20 = 98, and the last
        ''' column at 102 + 20 = 122, so the width of 128 leaves a 6-pixel margin.
        ''' </summary>
        Private Shared ReadOnly PaletteColors As Color() = {
            Color.Black, Color.DimGray, Color.Gray, Color.Silver, Color.White,
            Color.Maroon, Color.Red, Color.Orange, Color.Yellow, Color.Olive,
            Color.Green, Color.Lime, Color.Teal, Color.Cyan, Color.Navy,
            Color.Blue, Color.Purple, Color.Magenta, Color.Brown, Color.Pink}
        ''' <summary>
        ''' Holds the palette swatches and, last, labTransparent, so the loop below gives every
        ''' swatch the same hover and click handlers.
        ''' </summary>
        Friend ReadOnly Swatches As New List(Of SimpleLabel)
        ''' <summary>
        ''' Hidden until AllowTransparencies is set; it sits at 106, below the last palette row, and
        ''' its width of 116 spans all five columns (6 to 122).
        ''' </summary>
        Friend WithEvents labTransparent As New SimpleLabel With {.SwatchColor = Color.Transparent, .Text = "Transparent", .TextAlign = ContentAlignment.MiddleCenter,
            .Location = New Point(6, 106), .Size = New Size(116, 20), .Visible = False}
        ''' <summary>
        ''' AllowTransparencies moves this link to 132 or 106 and sizes the pop-up from it.
        ''' </summary>
        Friend WithEvents lnkMore As New LinkLabel With {.Text = "More colours...", .AutoSize = True, .BackColor = Color.Transparent, .Location = New Point(6, 110)}

        Public Sub New()
            ' Starting size only; setting AllowTransparencies recomputes the height from the link.
            Size = New Size(128, 132)
            For i As Integer = 0 To PaletteColors.Length - 1
                Dim swatch As New SimpleLabel With {.SwatchColor = PaletteColors(i), .Size = New Size(20, 20), .Location = New Point(6 + (i Mod 5) * 24, 6 + (i \ 5) * 24)}
                Swatches.Add(swatch)
            Next
            Swatches.Add(labTransparent)
            For Each swatch As SimpleLabel In Swatches
                AddHandler swatch.MouseEnter, AddressOf Swatch_MouseEnter
                AddHandler swatch.Click, AddressOf Swatch_Click
                Controls.Add(swatch)
            Next
            Controls.Add(lnkMore)
        End Sub

        ''' <summary>
        ''' Whether the transparent swatch is offered.
        ''' </summary>
        Public Property AllowTransparencies As Boolean
            Get
                Return labTransparent.Visible
            End Get
            Set(value As Boolean)
                labTransparent.Visible = value
                ' With the transparent swatch showing (106 to 126) the link drops to 132;
                ' otherwise it takes the swatch's place at 106.
                lnkMore.Top = If(value, 132, 106)
                ' Ends the pop-up 6 pixels below the link, matching the palette's margin.
                Height = lnkMore.Bottom + 6
            End Set
        End Property

        Private Sub Swatch_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            ' Raised on each swatch entered, the transparent one included, before anything is
            ' chosen.
            RaiseEvent ColorHover(Me, New ColorHoverEventArgs(DirectCast(sender, SimpleLabel).SwatchColor))
        End Sub

        Private Sub Swatch_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' ColorSelected is raised before Close, so its handlers run while the pop-up is still
            ' open.
            Choose(DirectCast(sender, SimpleLabel).SwatchColor, ColorSource.Palette)
            Close()
        End Sub

        Private Sub lnkMore_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkMore.LinkClicked
            ' The picker is shown modal to the form that owned the pop-up; with no pop-up form the
            ' owner is Nothing and ShowDialog uses the active window.
            Dim owner As Form = If(PopupForm IsNot Nothing, PopupForm.Owner, Nothing)
            Close()
            Dim picker As New VellaZa.Suite.Controls.ColorPicker With {.Color = Color}
            ' Cancel leaves Color unchanged and raises no event.
            If picker.ShowDialog(owner) = DialogResult.OK Then Choose(picker.Color, ColorSource.ColorPicker)
        End Sub

        Private Sub Choose(ByVal newColor As Color, ByVal source As ColorSource)
            ' Taken before Color is overwritten. The event is raised even when the new colour
            ' equals the old one.
            Dim oldColor As Color = Color
            Color = newColor
            RaiseEvent ColorSelected(Me, New ColorSelectedEventArgs(oldColor, newColor, source))
        End Sub

    End Class

End Namespace
