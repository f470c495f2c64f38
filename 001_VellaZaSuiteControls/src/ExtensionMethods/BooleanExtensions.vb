Namespace ExtensionMethods

''' <summary>
''' Contains extension methods for <see cref="Boolean"/>.
''' </summary>
Public Module BooleanExtensions

#Region " Public Extension Methods "

    ''' <summary>
    ''' Converts the value of a specified <see cref="Boolean"/> to its <see cref="Integer"/> equivalent.
    ''' </summary>
    ''' <param name="value">The value to convert.</param>
    ''' <returns>
    ''' The converted value of the <see cref="Boolean"/>.
    ''' </returns>
    <Runtime.CompilerServices.Extension>
    Public Function ToInteger(ByVal value As [Boolean]) As Integer
        ' This returns 1 for True, whereas CInt(True) in Visual Basic gives -1. Callers expecting
        ' 1 should use this method.
        Return If(value, 1, 0)
    End Function

#End Region

End Module

End Namespace
