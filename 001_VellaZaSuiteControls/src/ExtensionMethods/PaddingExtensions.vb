' Tests whether a Padding has all four sides at zero.
Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module PaddingExtensions

        ''' <summary>
        ''' Empty only when every side is zero, so a Padding with only Left = 1 is not empty;
        ''' IsNotEmpty simply negates this result.
        ''' </summary>
        <Extension>
        Public Function IsEmpty(value As System.Windows.Forms.Padding) As Boolean

            Return (value.Top = 0 AndAlso
                value.Right = 0 AndAlso
                value.Bottom = 0 AndAlso
                value.Left = 0)

        End Function

        <Extension>
        Public Function IsNotEmpty(value As System.Windows.Forms.Padding) As Boolean
            Return Not IsEmpty(value)
        End Function

    End Module

End Namespace
