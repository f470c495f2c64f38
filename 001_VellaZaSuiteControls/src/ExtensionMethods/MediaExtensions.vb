' Converts imaging and color values into text or bytes: a pixel format into its bit depth, a
' bitmap into PNG bytes, and a color into hex, hue/saturation/brightness or YUV text. The
' functions share no state, and brightness changes are handed to Utility.Color.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module MediaExtensions

        ''' <summary>
        ''' Returns the bits per pixel as text, with formats of the same depth sharing one case; a
        ''' format that no case matches falls back to its enum name from ToString, so callers can
        ''' get non-numeric text.
        ''' </summary>
        <Extension>
        Public Function ToPixelFormatNumber(aPixelFormat As PixelFormat) As String

            Dim result As String = aPixelFormat.ToString()

            Select Case aPixelFormat

                Case PixelFormat.Format1bppIndexed
                    result = "1"

                Case PixelFormat.Format4bppIndexed
                    result = "4"

                Case PixelFormat.Format8bppIndexed
                    result = "8"

                Case PixelFormat.Format16bppRgb555, PixelFormat.Format16bppRgb565, PixelFormat.Format16bppArgb1555, PixelFormat.Format16bppGrayScale
                    result = "16"

                Case PixelFormat.Format24bppRgb
                    result = "24"

                Case PixelFormat.Format32bppRgb, PixelFormat.Format32bppPArgb, PixelFormat.Format32bppArgb
                    result = "32"

                Case PixelFormat.Format48bppRgb
                    result = "48"

                Case PixelFormat.Format64bppArgb, PixelFormat.Format64bppPArgb
                    result = "64"

            End Select

            Return result

        End Function

        ''' <summary>
        ''' Encodes the bitmap as PNG into an in-memory stream and returns the stream's bytes from
        ''' ToArray, so the array stays usable after Using disposes the stream.
        ''' </summary>
        <Extension>
        Public Function ToByteArray(value As Bitmap) As Byte()

            Using m As New MemoryStream
                value.Save(m, ImageFormat.Png)
                Return m.ToArray()
            End Using

        End Function

        <Extension>
        Public Function ChangeColorBrightness(
            aColor As Color,
            rgbAmount As Integer) As Color

            Return Utility.Color.ChangeColorBrightness(aColor, rgbAmount)

        End Function

        ''' <summary>
        ''' Hex returns uppercase digits without padding, so each channel below 16 gets a leading
        ''' zero; R=10, G=255, B=0 gives "0AFF00", with no leading #.
        ''' </summary>
        <Extension>
        Public Function ToHtml(aColor As Color) As String

            Dim red As String = Hex(aColor.R)
            Dim green As String = Hex(aColor.G)
            Dim blue As String = Hex(aColor.B)

            If red.Length < 2 Then
                red = String.Format("0{0}", red)
            End If
            If green.Length < 2 Then
                green = String.Format("0{0}", green)
            End If
            If blue.Length < 2 Then
                blue = String.Format("0{0}", blue)
            End If

            Return String.Format("{0}{1}{2}", red, green, blue)

        End Function

        ''' <summary>
        ''' Hue stays in degrees, while saturation and brightness become percentages, each rounded
        ''' by Math.Round's default to-even rule; pure red gives "0,100,50". The variable successful
        ''' holds the brightness.
        ''' </summary>
        <Extension>
        Public Function ToHsb(aColor As Color) As String

            Dim hue As String = Math.Round(aColor.GetHue(), 0).ToString()
            Dim saturation As String = Math.Round(aColor.GetSaturation() * 100, 0).ToString()
            Dim successful As String = Math.Round(aColor.GetBrightness() * 100, 0).ToString()

            Return hue & "," & saturation & "," & successful

        End Function

        ''' <summary>
        ''' Each sum gets +128 before &gt;&gt;8 so the divide by 256 rounds, and then an offset is
        ''' added; white gives "235,128,128" and black gives "16,128,128".
        ''' </summary>
        <Extension>
        Public Function ToYuv(aColor As Color) As String

            Dim y As Integer = ((66 * aColor.R + 129 * aColor.G + 25 * aColor.B + 128) >> 8) + 16
            Dim u As Integer = ((-38 * aColor.R - 74 * aColor.G + 112 * aColor.B + 128) >> 8) + 128
            Dim v As Integer = ((112 * aColor.R - 94 * aColor.G - 18 * aColor.B + 128) >> 8) + 128

            Return String.Format("{0},{1},{2}", y.ToString(), u.ToString(), v.ToString())

        End Function

    End Module

End Namespace
