Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module NumberExtensions

#Region "Integers"

        ''' <summary>Converts decimal value to integer value.</summary>
        <Extension>
        Public Function ToInteger(value As Decimal) As Integer
            ' Rounds to the nearest integer with ties to even, so 2.5 gives 2 and 3.5 gives 4.
            ' Out-of-range values throw OverflowException.
            Return Convert.ToInt32(value)
        End Function

        ''' <summary>Converts integer value to boolean value.</summary>
        ''' <remarks>-1 is True, 0 is False</remarks>
        <Extension>
        Public Function ToBoolean(value As Integer) As Boolean
            ' Only -1 maps to True; 1 and every other non-zero value give False.
            Return (value = -1)
        End Function

        ''' <summary>Converts integer value to short value.</summary>
        <Extension>
        Public Function ToInteger(value As Integer) As Short
            ' Under Visual Basic's default overflow checking, values outside the Short range throw
            ' OverflowException instead of wrapping.
            Return CType(value, Short)
        End Function

        ''' <summary>Converts long value to integer value.</summary>
        <Extension>
        Public Function ToInteger(value As Long) As Integer
            ' Under the same checking, a Long outside the Integer range throws OverflowException.
            Return CType(value, Integer)
        End Function

        ''' <summary>Converts long value to short value.</summary>
        <Extension>
        Public Function ToShort(value As Long) As Short
            Return CType(value, Short)
        End Function

#End Region

    End Module

End Namespace
