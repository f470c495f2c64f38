Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    Public Module GraphicsExtensions

        ''' <summary>
        ''' The size of the text drawn with TextRenderer in the font, without padding.
        ''' </summary>
        <Extension()>
        Public Function MeasureText(ByVal g As Graphics, ByVal text As String, ByVal font As Font) As Size
            Return TextRenderer.MeasureText(g, text, font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding)
        End Function

    End Module

End Namespace
