Imports System.Drawing.Drawing2D

Namespace ColorPickerControl

    Friend Module ColorGrid
        ''' <summary>
        ''' A checkerboard tile of two by two cells of the given size in the two colours; drawn
        ''' tiled it shows through transparent colours.
        ''' </summary>
        Public Function CreateGrid(ByVal cellWidth As Integer, ByVal cellHeight As Integer, ByVal color1 As Color, ByVal color2 As Color) As Image
            Dim grid As New Bitmap(cellWidth * 2, cellHeight * 2)
            Using g As Graphics = Graphics.FromImage(grid), brush1 As New SolidBrush(color1), brush2 As New SolidBrush(color2)
                g.FillRectangle(brush2, 0, 0, grid.Width, grid.Height)
                g.FillRectangle(brush1, 0, 0, cellWidth, cellHeight)
                g.FillRectangle(brush1, cellWidth, cellHeight, cellWidth, cellHeight)
            End Using
            Return grid
        End Function
    End Module

    ''' <summary>
    ''' Draws the colour dialog's wheel (hue round the centre, saturation outwards), brightness bar
    ''' and alpha bar into ColorWheelImage, BrightnessImage and AlphaImage, follows the mouse on them
    ''' and raises ColorChanged when a Draw changes the colour. Hue, saturation, brightness and alpha are on

    ''' ColorHandler's 0-255 scale.
    ''' </summary>
    Public Class ColorWheel

        Public Enum MouseState
            None
            DragInColor
            ClickOnBrightness
            ClickOutsideRegion
        End Enum

        Public Event ColorChanged(ByVal sender As Object, ByVal e As ColorChangedEventArgs)

        ''' <summary>
        ''' Set by the first point of a drag on the wheel: only a drag that starts inside the wheel
        ''' changes the colour. SetMouseUp ends the drag.
        ''' </summary>
        Public currentState As MouseState = MouseState.None

        Public ReadOnly ColorWheelImage As Bitmap
        Public ReadOnly BrightnessImage As Bitmap
        Public ReadOnly AlphaImage As Bitmap

        Private ReadOnly _wheelLabel As SimpleLabel
        Private ReadOnly _brightnessLabel As Label
        Private ReadOnly _alphaPanel As GradientPanel
        Private ReadOnly _wheel As Bitmap
        Private ReadOnly _center As Point
        Private ReadOnly _radius As Integer
        Private _hsv As New ColorHandler.HSV(0, 0, 0, 255)
        Private _color As Color = Color.Black

        Public Sub New(ByVal wheelLabel As SimpleLabel, ByVal brightnessLabel As Label, ByVal alphaPanel As GradientPanel)
            _wheelLabel = wheelLabel
            _brightnessLabel = brightnessLabel
            _alphaPanel = alphaPanel
            ColorWheelImage = New Bitmap(wheelLabel.Width, wheelLabel.Height)
            BrightnessImage = New Bitmap(brightnessLabel.Width, brightnessLabel.Height)
            AlphaImage = New Bitmap(alphaPanel.Width, alphaPanel.Height)
            _center = New Point(wheelLabel.Width \ 2, wheelLabel.Height \ 2)
            _radius = Math.Min(wheelLabel.Width, wheelLabel.Height) \ 2 - 4
            ' The wheel at full brightness is drawn once; darker colours shade it.
            _wheel = New Bitmap(wheelLabel.Width, wheelLabel.Height)
            For x As Integer = 0 To _wheel.Width - 1
                For y As Integer = 0 To _wheel.Height - 1
                    Dim hsv As ColorHandler.HSV
                    If ToHueSaturation(New Point(x, y), hsv) Then _wheel.SetPixel(x, y, ColorHandler.HSVtoColor(hsv))
                Next
            Next
        End Sub

        ''' <summary>
        ''' The colour last drawn, alpha included. Setting it moves the wheel there; the Draw that
        ''' follows makes it the colour and raises ColorChanged.
        ''' </summary>
        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _hsv = ColorHandler.RGBtoHSV(New ColorHandler.RGB(value.R, value.G, value.B, value.A))

            End Set
        End Property

        ''' <summary>
        ''' The hue and saturation at a point of the wheel, at full brightness and the current
        ''' alpha; False outside the wheel.
        ''' </summary>
        Private Function ToHueSaturation(ByVal point As Point, ByRef hsv As ColorHandler.HSV) As Boolean
            Dim dx As Double = point.X - _center.X, dy As Double = _center.Y - point.Y
            Dim distance As Double = Math.Sqrt(dx * dx + dy * dy)
            Dim hue As Double = (Math.Atan2(dy, dx) * 180 / Math.PI + 360) Mod 360
            hsv = New ColorHandler.HSV(CInt(hue / 360 * 255) Mod 256, CInt(Math.Min(distance / _radius, 1) * 255), 255, _hsv.Alpha)
            Return distance <= _radius
        End Function

        Public Sub SetMouseUp()
            currentState = MouseState.None
        End Sub

        Public Sub Draw(ByVal hsv As ColorHandler.HSV)
            Apply(ColorHandler.HSVtoRGB(hsv), hsv)
        End Sub

        Public Sub Draw(ByVal rgb As ColorHandler.RGB)
            Apply(rgb, ColorHandler.RGBtoHSV(rgb))
        End Sub

        ''' <summary>
        ''' Picks the hue and saturation at the point; a drag that left the wheel keeps to its edge.
        ''' </summary>
        Public Sub Draw(ByVal point As Point)
            Dim hsv As ColorHandler.HSV
            Dim inside As Boolean = ToHueSaturation(point, hsv)
            If currentState = MouseState.None Then currentState = If(inside, MouseState.DragInColor, MouseState.ClickOutsideRegion)
            If currentState <> MouseState.DragInColor Then Return
            Draw(New ColorHandler.HSV(hsv.Hue, hsv.Saturation, _hsv.Value, _hsv.Alpha))
        End Sub

        ''' <summary>
        ''' Brightness from the point on the brightness bar: full at the top, none at the bottom.
        ''' </summary>
        Public Sub SetBrightness(ByVal point As Point)
            Draw(New ColorHandler.HSV(_hsv.Hue, _hsv.Saturation, BarValue(point, BrightnessImage), _hsv.Alpha))
        End Sub

        ''' <summary>
        ''' Alpha from the point on the alpha bar: opaque at the top, transparent at the bottom.
        ''' </summary>
        Public Sub SetAlpha(ByVal point As Point)
            Draw(New ColorHandler.HSV(_hsv.Hue, _hsv.Saturation, _hsv.Value, BarValue(point, AlphaImage)))
        End Sub

        Private Shared Function BarValue(ByVal point As Point, ByVal bar As Image) As Integer

            Return Math.Max(0, Math.Min(255, 255 - point.Y * 255 \ (bar.Height - 1)))
        End Function

        Private Sub Apply(ByVal rgb As ColorHandler.RGB, ByVal hsv As ColorHandler.HSV)
            _hsv = hsv
            Dim newColor As Color = Color.FromArgb(rgb.Alpha, rgb.Red, rgb.Green, rgb.Blue)
            UpdateDisplay()
            If newColor = _color Then Return
            _color = newColor
            RaiseEvent ColorChanged(Me, New ColorChangedEventArgs(rgb, hsv, newColor))
        End Sub

        ''' <summary>
        ''' Draws the wheel, shaded to the brightness, and both bars, each with its marker, and
        ''' repaints their controls.
        ''' </summary>
        Public Sub UpdateDisplay()
            Using g As Graphics = Graphics.FromImage(ColorWheelImage), shade As New SolidBrush(Color.FromArgb(255 - _hsv.Value, Color.Black))
                g.Clear(Color.Transparent)
                g.DrawImage(_wheel, 0, 0)
                g.FillEllipse(shade, _center.X - _radius - 1, _center.Y - _radius - 1, _radius * 2 + 2, _radius * 2 + 2)
                Dim angle As Double = _hsv.Hue / 255 * 2 * Math.PI, distance As Double = _hsv.Saturation / 255 * _radius
                Dim marker As New Point(CInt(_center.X + Math.Cos(angle) * distance), CInt(_center.Y - Math.Sin(angle) * distance))
                g.DrawEllipse(If(_hsv.Value > 128, Pens.Black, Pens.White), marker.X - 4, marker.Y - 4, 8, 8)
            End Using
            Dim hue As Color = ColorHandler.HSVtoColor(_hsv.Hue, _hsv.Saturation, 255, 255)
            DrawBar(BrightnessImage, hue, Color.Black, _hsv.Value, Nothing)
            Dim opaque As Color = ColorHandler.HSVtoColor(_hsv.Hue, _hsv.Saturation, _hsv.Value, 255)
            Using grid As Image = CreateGrid(4, 4, Color.Silver, Color.White)
                DrawBar(AlphaImage, opaque, Color.FromArgb(0, opaque), _hsv.Alpha, grid)
            End Using
            _wheelLabel.Refresh()
            _brightnessLabel.Refresh()
            _alphaPanel.Refresh()
        End Sub

        Private Shared Sub DrawBar(ByVal image As Bitmap, ByVal top As Color, ByVal bottom As Color, ByVal value As Integer, ByVal background As Image)
            Dim bounds As New Rectangle(0, 0, image.Width, image.Height)
            Using g As Graphics = Graphics.FromImage(image), brush As New LinearGradientBrush(bounds, top, bottom, LinearGradientMode.Vertical)
                g.Clear(Color.Transparent)
                If background IsNot Nothing Then
                    Using texture As New TextureBrush(background)
                        g.FillRectangle(texture, bounds)
                    End Using
                End If
                g.FillRectangle(brush, bounds)
                Dim y As Integer = (255 - value) * (image.Height - 1) \ 255
                g.DrawRectangle(Pens.Black, 0, y - 1, image.Width - 1, 2)
                g.DrawLine(Pens.White, 1, y, image.Width - 2, y)
            End Using
        End Sub

    End Class

End Namespace
