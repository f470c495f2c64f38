Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.ColorPickerControl
Imports VellaZa.Suite.Controls.Forms.Controls.PopupContainers
Imports VellaZa.Suite.Controls.Forms.Controls.ToolStripItems
Imports SuiteForms = VellaZa.Suite.Controls.Forms

''' <summary>
''' These tests write the dialog steps in a lambda passed to WhenShown before the blocking
''' ShowDialog call. Inside that lambda, Open fetches the open form of the given type.
''' </summary>
Public Class ColorTests

    <Fact>
    Public Sub ColorPickerDialogFollowsWheelFieldsAndSwatches()
        Dim heard As New List(Of Color)
        Dim callback As New VellaZa.Suite.Controls.ColorPicker.ColorChangingCallback()
        AddHandler callback.ColorHasChanged, Sub(c) heard.Add(c)
        Dim picker As New VellaZa.Suite.Controls.ColorPicker()
        WhenShown(Sub()
                      Dim dialog As ColorPickerControl.ColorPicker = Open(Of ColorPickerControl.ColorPicker)()
                      Dim wheel As SimpleLabel = dialog.labColorWheel
                      Raise(wheel, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, wheel.Width \ 2 + 50, wheel.Height \ 2, 0))
                      Raise(wheel, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, wheel.Width \ 2 + 50, wheel.Height \ 2, 0))
                      ' The green and hue setters each report one change. A hue of 170 on the
                      ' 0-255 scale is blue, so heard(2) must be blue-dominant.
                      dialog.updGreen.Value = 200
                      dialog.updHue.Value = 170
                      ' Picks the preset yellow swatch and skips any custom swatch that happens to
                      ' hold yellow.
                      Raise(dialog.panelSwatches.Controls.OfType(Of SimpleLabel)().First(Function(s) s.SwatchColor.ToArgb() = Color.Yellow.ToArgb() AndAlso Not s.Name.Contains("Custom")), "OnClick", EventArgs.Empty)
                      ' Button2 of the bottom panel acts as OK, which gives the DialogResult.OK
                      ' asserted below.
                      dialog.graBottom.Button2.PerformClick()
                  End Sub)
        Assert.Equal(DialogResult.OK, picker.ShowDialog(Nothing, "Pick", Color.White, callback))
        ' Four changes are expected: the wheel press, green, hue and the swatch. The mouse-up adds
        ' none.
        Assert.Equal(4, heard.Count)
        Assert.True(heard(0).R = 255 AndAlso heard(0).G = heard(0).B AndAlso heard(0).G < 200, heard(0).ToString())
        Assert.Equal(200, heard(1).G)
        Assert.True(heard(2).B > heard(2).R AndAlso heard(2).B > heard(2).G, heard(2).ToString())
        Assert.Equal(Color.Yellow.ToArgb(), heard(3).ToArgb())
        Assert.Equal(Color.Yellow.ToArgb(), picker.Color.ToArgb())

        ' The shorter overloads keep the callback that the picker holds.
        heard.Clear()
        ' This run uses the parameterless ShowDialog, so the only way heard can fill is through
        ' the callback kept from the first call.
        WhenShown(Sub()
                      Dim dialog As ColorPickerControl.ColorPicker = Open(Of ColorPickerControl.ColorPicker)()
                      dialog.updGreen.Value = 100
                      dialog.graBottom.Button2.PerformClick()
                  End Sub)
        picker.ShowDialog()
        Assert.Equal(100, heard.Single().G)
    End Sub

    ''' <summary>
    ''' Hue, saturation and value all run 0-255. For 30,120,220: value is 220, saturation is
    ''' (220-30)/220*255 ≈ 220, and the hue angle is 240 + 60*(30-120)/190 ≈ 211.6°, which scales by
    ''' 255/360 to 150.
    ''' </summary>
    <Theory>
    <InlineData(255, 0, 0, 0, 255, 255)>
    <InlineData(0, 0, 255, 170, 255, 255)>
    <InlineData(128, 128, 128, 0, 0, 128)>
    <InlineData(30, 120, 220, 150, 220, 220)>
    Public Sub ColorHandlerConvertsRgbToHsvAndBack(r As Integer, g As Integer, b As Integer, h As Integer, s As Integer, v As Integer)
        Dim hsv As ColorHandler.HSV = ColorHandler.RGBtoHSV(New ColorHandler.RGB(r, g, b, 255))
        Assert.Equal({h, s, v, 255}, {hsv.Hue, hsv.Saturation, hsv.Value, hsv.Alpha})
        Dim rgb As ColorHandler.RGB = ColorHandler.HSVtoRGB(hsv)
        ' Integer rounding on the way to HSV and back may shift the channels by up to 3 in total.
        Assert.InRange(Math.Abs(rgb.Red - r) + Math.Abs(rgb.Green - g) + Math.Abs(rgb.Blue - b), 0, 3)
    End Sub

    <Fact>
    Public Sub ColorWheelMapsPointsAndBarsToTheColour()
        ' A 176×176 wheel has its centre at (88,88). The point (88,4) lies straight up, giving 90°
        ' → 255*90/360 ≈ 64 at full saturation. The point (88,400) lies straight down, giving 270°
        ' → 191.
        Dim wheelLabel As New SimpleLabel With {.Size = New Size(176, 176)}
        Dim brightness As New Label With {.Size = New Size(16, 176)}
        Dim alpha As New GradientPanel With {.Size = New Size(16, 176)}
        Dim wheel As New ColorWheel(wheelLabel, brightness, alpha)
        Dim changes As New List(Of ColorChangedEventArgs)
        AddHandler wheel.ColorChanged, Sub(s, e) changes.Add(e)
        ' Starts from white: hue 0, saturation 0, value 255.
        wheel.Draw(New ColorHandler.HSV(0, 0, 255, 255))
        wheel.Draw(New Point(88, 4))
        Assert.Equal({64, 255, 255}, {changes.Last().HSV.Hue, changes.Last().HSV.Saturation, changes.Last().HSV.Value})
        wheel.Draw(New Point(88, 400))
        Assert.Equal(191, changes.Last().HSV.Hue)
        ' After the mouse is released, Draw with a point must raise no further ColorChanged
        ' events.
        wheel.SetMouseUp()
        Dim count As Integer = changes.Count
        wheel.Draw(New Point(0, 0))
        Assert.Equal(count, changes.Count)
        ' The bottom of the 176-pixel brightness bar gives value 0, i.e. opaque black. Together
        ' with the top-of-bar alpha below, this adds exactly one event.
        wheel.SetBrightness(New Point(5, 175))
        Assert.Equal(Color.FromArgb(255, 0, 0, 0), wheel.Color)
        wheel.SetAlpha(New Point(5, 0))
        Assert.Equal(count + 1, changes.Count)
        ' The bottom of the alpha bar gives full transparency.
        wheel.SetAlpha(New Point(5, 175))
        Assert.Equal(0, wheel.Color.A)
    End Sub

    <Fact>
    Public Sub SimpleLabelSwatchOpensThePaletteAndTheDialog()
        Dim swatch As New SimpleLabel With {.SwatchPicker = True, .SwatchColor = Color.Blue, .Size = New Size(86, 29), .Location = New Point(20, 20)}
        Dim hovered As New List(Of Color), selected As New List(Of ColorPickerContainer.ColorSelectedEventArgs)
        AddHandler swatch.ColorHover, Sub(s, e) hovered.Add(e.Color)
        AddHandler swatch.ColorSelected, Sub(s, e) selected.Add(e)
        Using form As Form = Show(swatch)
            ' With the cursor near the swatch's right end (8 px in), the click opens the palette
            ' popup. At x = 10 further down, the same click opens the full dialog instead.
            Cursor.Position = swatch.PointToScreen(New Point(swatch.Width - 8, swatch.Height \ 2))
            Raise(swatch, "OnClick", EventArgs.Empty)
            Dim popup As SuiteForms.Popup = Open(Of SuiteForms.Popup)()
            Dim container As ColorPickerContainer = DirectCast(popup.PopupContainer, ColorPickerContainer)
            Dim red As SimpleLabel = container.Swatches.First(Function(s) s.SwatchColor = Color.Red)
            Raise(red, "OnMouseEnter", EventArgs.Empty)
            ' Choosing a palette swatch reports a hover, sets the swatch colour, raises
            ' ColorSelected with old and new colours, and disposes the popup.
            Raise(red, "OnClick", EventArgs.Empty)
            Assert.Equal({Color.Red}, hovered)
            Assert.Equal(Color.Red, swatch.SwatchColor)
            Assert.Equal({Color.Blue, Color.Red}, {selected.Single().OldColor, selected.Single().NewColor})
            Assert.True(popup.IsDisposed)

            Cursor.Position = swatch.PointToScreen(New Point(10, swatch.Height \ 2))
            WhenShown(Sub()
                          Dim dialog As ColorPickerControl.ColorPicker = Open(Of ColorPickerControl.ColorPicker)()
                          dialog.updRed.Value = 10
                          dialog.graBottom.Button2.PerformClick()
                      End Sub)
            Raise(swatch, "OnClick", EventArgs.Empty)
            ' The dialog starts from the current red (255,0,0). Setting red to 10 gives (10,0,0).
            Assert.Equal(Color.FromArgb(255, 10, 0, 0).ToArgb(), swatch.SwatchColor.ToArgb())
            Assert.Equal(2, selected.Count)
        End Using
    End Sub

    <Fact>
    Public Sub StatusSwatchLabelPaintsItsColour()
        Dim label As New ToolStripStatusSwatchLabel With {.BackColor = Color.Red, .AutoSize = False, .Size = New Size(40, 20)}
        Dim strip As New StatusStrip()
        strip.Items.Add(label)
        Using form As Form = Show(strip)
            Using shot As New Bitmap(strip.Width, strip.Height)
                strip.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
                ' The point (10,8) inside the label's bounds must show its BackColor.
                Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(label.Bounds.Left + 10, label.Bounds.Top + 8).ToArgb())
            End Using
            ' Repainting the right half only still puts the light edge at the right.
            Using shot As New Bitmap(40, 20), g As Graphics = Graphics.FromImage(shot)
                g.SetClip(New Rectangle(20, 0, 20, 20))
                ' OnPaint is protected, so it is called by reflection. Painting into a 40×20
                ' bitmap puts the item at the origin, so column 39 is its last column.
                GetType(ToolStripItem).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(label, {New PaintEventArgs(g, New Rectangle(20, 0, 20, 20))})
                Assert.Equal(Color.White.ToArgb(), shot.GetPixel(39, 5).ToArgb())
            End Using
        End Using
    End Sub
End Class
