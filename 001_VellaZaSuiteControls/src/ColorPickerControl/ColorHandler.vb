' Converts colors between RGB and HSV, with hue, saturation and value each scaled to 0–255 rather
' than degrees and fractions, and packages a color in all three forms for change notifications.
' The integer and HSVtoColor overloads all build an HSV and route through HSVtoRGB, while RGBtoHSV
' runs the inverse math. Alpha is copied through unchanged in both directions.
Namespace ColorPickerControl
''' <summary>
''' Holds one color as a Color, an RGB and an HSV; the constructor stores them as given, without
''' checking that they describe the same color.
''' </summary>
Public Class ColorChangedEventArgs
    Inherits EventArgs
    Private _color As System.Drawing.Color
    Private _rgb As ColorHandler.RGB
    Private _hsv As ColorHandler.HSV

    Public ReadOnly Property Color() As System.Drawing.Color
        Get
            Return _color
        End Get
    End Property

    Public ReadOnly Property RGB() As ColorHandler.RGB
        Get
            Return _rgb
        End Get
    End Property

    Public ReadOnly Property HSV() As ColorHandler.HSV
        Get
            Return _hsv
        End Get
    End Property

    Public Sub New(RGB As ColorHandler.RGB, HSV As ColorHandler.HSV, color As System.Drawing.Color)
        _color = Me.Color
        _rgb = RGB
        _hsv = HSV
        Me._color = color
    End Sub
End Class

Public Class ColorHandler
    Public Shared Function HSVtoRGB(H As Integer, S As Integer, V As Integer, A As Integer) As RGB
        Return HSVtoRGB(New HSV(H, S, V, A))
    End Function

    Public Shared Function HSVtoColor(HSV As HSV) As System.Drawing.Color
        Dim RGB As RGB = HSVtoRGB(HSV)
        Return System.Drawing.Color.FromArgb(RGB.Alpha, RGB.Red, RGB.Green, RGB.Blue)
    End Function

    Public Shared Function HSVtoColor(H As Integer, S As Integer, V As Integer, A As Integer) As System.Drawing.Color
        Return HSVtoColor(New HSV(H, S, V, A))
    End Function

    Public Shared Function HSVtoRGB(HSV As HSV) As RGB
        Dim r As Decimal
        Dim g As Decimal
        Dim b As Decimal
        Dim h As Decimal
        Dim s As Decimal
        Dim v As Decimal
        ' Hue is rescaled from 0–255 to degrees, and Mod maps 255 back to 0°; for example, Hue 128
        ' gives 128 / 255 * 360, about 180.7°.
        h = CDec(HSV.Hue) / 255 * 360 Mod 360
        s = CDec(HSV.Saturation) / 255
        v = CDec(HSV.Value) / 255
        ' With no saturation the color is a gray, so hue plays no part and all three channels
        ' equal the value.
        If s = 0 Then
            r = v
            g = v
            b = v
        Else
            ' The hue circle is split into six 60° sectors; i picks the sector and f is how far
            ' into it the hue lies, so 180.7° gives i = 3 and f ≈ 0.01.
            Dim hf As Decimal = h / 60
            Dim i = Convert.ToInt32(Math.Floor(hf))
            Dim f = hf - i
            Dim pv = v * (1 - s)
            Dim qv = v * (1 - s * f)
            Dim tv = v * (1 - s * (1 - f))
            Select Case i
                Case 0
                    r = v
                    g = tv
                    b = pv
                Case 1
                    r = qv
                    g = v
                    b = pv
                Case 2
                    r = pv
                    g = v
                    b = tv
                Case 3
                    r = pv
                    g = qv
                    b = v
                Case 4
                    r = tv
                    g = pv
                    b = v
                Case 5
                    r = v
                    g = pv
                    b = qv
            End Select
        End If
        ' Convert.ToInt32 on a Decimal rounds to the nearest integer, with ties going to the even
        ' one, so a round trip through HSV can shift a channel by one.
        Return New RGB(Convert.ToInt32(r * 255), Convert.ToInt32(g * 255), Convert.ToInt32(b * 255), HSV.Alpha)
    End Function

    Public Shared Function RGBtoHSV(RGB As RGB) As HSV
        Dim h As Decimal
        Dim s As Decimal
        Dim v As Decimal
        Dim r As Decimal = CDec(RGB.Red) / 255
        Dim g As Decimal = CDec(RGB.Green) / 255
        Dim b As Decimal = CDec(RGB.Blue) / 255
        Dim min As Decimal = Math.Min(Math.Min(r, g), b)
        Dim max As Decimal = Math.Max(Math.Max(r, g), b)
        Dim delta As Decimal = max - min
        v = max
        ' Black and pure grays have no defined hue, so hue and saturation are both reported as 0.
        If max = 0 Or delta = 0 Then
            s = 0
            h = 0
        Else
            s = delta / max
            ' The channel that holds the maximum picks the sector; for pure blue (0, 0, 255), h =
            ' 4, which becomes 240° and then 170 on the 0–255 scale.
            If r = max Then
                h = (g - b) / delta
            ElseIf g = max Then
                h = 2 + (b - r) / delta
            Else
                h = 4 + (r - g) / delta
            End If
        End If
        h = h * 60
        ' A red maximum with blue above green gives a negative angle, which is wrapped into 0–360.
        If h < 0 Then h = h + 360
        Return New HSV(Convert.ToInt32(h / 360 * 255), Convert.ToInt32(s * 255), Convert.ToInt32(v * 255), RGB.Alpha)
    End Function

    ''' <summary>
    ''' Color is built only from R, G and B, so it stays opaque whatever Alpha holds, and FromArgb
    ''' throws if any channel is outside 0–255.
    ''' </summary>
    Public Structure RGB
        Dim Red As Integer
        Dim Green As Integer
        Dim Blue As Integer
        Dim Alpha As Integer
        Dim Color As System.Drawing.Color

        ''' <summary>
        ''' This overload leaves Alpha at 0.
        ''' </summary>
        Public Sub New(R As Integer, G As Integer, B As Integer)
            MyClass.New()
            Red = R
            Green = G
            Blue = B
            Color = System.Drawing.Color.FromArgb(R, G, B)
        End Sub

        Public Sub New(R As Integer, G As Integer, B As Integer, A As Integer)
            MyClass.New()
            Red = R
            Green = G
            Blue = B
            Alpha = A
            Color = System.Drawing.Color.FromArgb(R, G, B)
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("({0}, {1}, {2})", Me.Red, Me.Green, Me.Blue)
        End Function
    End Structure

    Public Structure HSV
        Dim Hue As Integer
        Dim Saturation As Integer
        Dim Value As Integer
        Dim Alpha As Integer

        Public Sub New(H As Integer, S As Integer, V As Integer, A As Integer)
            MyClass.New()
            Hue = H
            Saturation = S
            Value = V
            Alpha = A
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("({0}, {1}, {2})", Me.Hue, Me.Saturation, Me.Value)
        End Function
    End Structure
End Class
End Namespace
