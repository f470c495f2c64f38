Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module StringExtensions

        ''' <summary>Count the number of occurrences of a character in a string</summary>
        ''' <param name="text">this : The string to parse</param>
        ''' <param name="character">The character to count</param>
        <Extension>
        Public Function GetCharacterCount(text As String, character As Char) As Integer

            ' Nothing or an empty string counts as zero occurrences.
            If text Is Nothing OrElse text.Length = 0 Then
                Return 0
            End If

            ' Both sides are lowercased with the current culture, so counting is case-insensitive.
            ' "Abba" with 'a' gives 2.
            text = text.ToLower()
            character = Char.ToLower(character)

            Dim result As Integer

            For Each letter As Char In text
                If letter = character Then
                    result += 1
                End If
            Next

            Return result

        End Function

    End Module

End Namespace
