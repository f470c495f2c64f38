#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports System.IO

#End Region

Namespace ExtensionMethods

''' <summary>
''' Contains extension methods for <see cref="Char"/>.
''' </summary>
Public Module CharExtensions

#Region " Public Extension Methods "

    ''' <summary>  
    ''' Determines whether a specified character is considered as an invalid path character.
    ''' </summary>
    ''' <param name="aChar">
    ''' A Unicode 16 bit character.
    ''' </param>
    ''' <returns>
    ''' <c>True</c> if <paramref name="aChar"/> is considered as an invalid path character;
    ''' otherwise, <c>False</c>.
    ''' </returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsInvalidPathChar(ByVal aChar As Char) As Boolean

        ' Invalid path characters are checked first, then invalid file name characters. The second
        ' set includes separators such as '\' and '/', so those also return True.
        For Each invalidPathChar As Char In Path.GetInvalidPathChars()
            If aChar = invalidPathChar Then
                Return True
            End If
        Next

        For Each invalidFileNameChar As Char In Path.GetInvalidFileNameChars()
            If aChar = invalidFileNameChar Then
                Return True
            End If
        Next

        Return False
    End Function

#End Region

End Module

End Namespace
