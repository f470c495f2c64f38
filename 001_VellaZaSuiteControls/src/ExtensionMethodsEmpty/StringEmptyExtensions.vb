Namespace ExtensionMethodsEmpty

''' <summary>
''' Contains extension methods for <see cref="String"/>s.
''' </summary>
Public Module StringEmptyExtensions

#Region " Public Extension Methods "

    ''' <summary>
    ''' Indicates whether a specified string is null, empty, or consists only of white-space characters.
    ''' </summary>
    ''' <param name="value">The string to test.</param>
    ''' <param name="trim">
    ''' <c>True</c> to perform trim before testing string length;
    ''' otherwise, <c>False</c>.
    ''' </param>
    ''' <returns>
    ''' <c>True</c> if the value parameter is 
    ''' null or an empty string, or if string consists exclusively of white-space characters; 
    ''' otherwise, <c>False</c>.
    ''' </returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsEmpty(ByVal value As String, ByVal trim As Boolean) As Boolean
        'f(x) = x \in S
        '   S = \emptyset
        'Source: https://en.wikipedia.org/wiki/Empty_string

        If (value Is Nothing) Then
            ' Nothing is empty whether or not trim is set.
            Return True
        End If

        If (trim) Then
            ' Trim removes leading and trailing white space, so "   " is empty here but not when
            ' trim is False.
            Return (value.Trim().Length = 0)
        Else
            Return (value.Length = 0)
        End If
    End Function

    ''' <summary>
    ''' Indicates whether a specified string is null, empty.
    ''' </summary>
    ''' <param name="value">The string to test.</param>
    ''' <returns>
    ''' <c>True</c> if the value parameter is 
    ''' null or an empty string.
    ''' </returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsEmpty(ByVal value As String) As Boolean
        'f(x) = x \in S
        '   S = \emptyset
        'Source: https://en.wikipedia.org/wiki/Empty_string

        Return (value Is Nothing) OrElse (value.Length = 0)
    End Function

    ''' <summary>
    ''' Indicates whether a specified string is not null, empty, or consists only of
    ''' white-space characters.
    ''' </summary>
    ''' <param name="value">The string to test.</param>
    ''' <param name="trim">
    ''' <c>True</c> to perform trim before testing string length;
    ''' otherwise, <c>False</c>.
    ''' </param>
    ''' <returns>
    ''' <c>True</c> if the value parameter is not null
    ''' or an empty string, or if string consists exclusively of white-space characters;
    ''' otherwise, <c>False</c>.
    ''' </returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsNotEmpty(ByVal value As String, ByVal trim As Boolean) As Boolean
        ' This negates IsEmpty. Nothing gives False, and with trim True a string of only white
        ' space also gives False.
        Return Not value.IsEmpty(trim)
    End Function

    ''' <summary>
    ''' Indicates whether a specified string is not null, empty.
    ''' </summary>
    ''' <param name="value">The string to test.</param>
    ''' <returns>
    ''' <c>True</c> if the value parameter is not null
    ''' or an empty string;
    ''' otherwise, <c>False</c>.
    ''' </returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsNotEmpty(ByVal value As String) As Boolean
        ' This resolves to the one-argument IsEmpty, so white space counts as content here.
        Return Not value.IsEmpty
    End Function

#End Region

End Module

End Namespace
