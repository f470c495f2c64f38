Namespace ExtensionMethodsEmpty

''' <summary>
''' Contains extension methods for arrays.
''' </summary>
Public Module ArrayExtensions

#Region " Public Extension Methods "

    ''' <summary>
    ''' Indicates whether specified collection is null or an System.Collections.IList
    ''' with no elements.
    ''' </summary>
    ''' <param name="value">The collection to test.</param>
    ''' <returns>value parameter is  null or an empty collection.</returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsEmpty(ByVal value As IList) As Boolean
        ' Nothing counts as empty in every overload here, so IsNotEmpty returns False for Nothing
        ' instead of throwing.
        Return (value Is Nothing) OrElse (value.Count = 0)
    End Function

    ''' <summary>
    ''' Indicates whether specified collection is neither null nor an System.Collections.IList
    ''' with no elements.
    ''' </summary>
    ''' <param name="value">The collection to test.</param>
    ''' <returns>value parameter is not null nor an empty collection.</returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsNotEmpty(ByVal value As IList) As Boolean
        Return (value IsNot Nothing) AndAlso (value.Count <> 0)
    End Function

    ''' <summary>
    ''' Indicates whether specified array is null or has a length of zero.
    ''' </summary>
    ''' <param name="value">The array to test.</param>
    ''' <returns>value parameter is null or an empty array.</returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsEmpty(ByVal value As [Array]) As Boolean
        ' An array of any rank is tested by its total element count, so a 0 x 5 array is empty.
        Return (value Is Nothing) OrElse (value.Length = 0)
    End Function

    ''' <summary>
    ''' Indicates whether specified array is neither null nor an empty array.
    ''' </summary>
    ''' <param name="value">The array to test.</param>
    ''' <returns>value parameter is not null nor an empty array.</returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsNotEmpty(ByVal value As [Array]) As Boolean
        Return (value IsNot Nothing) AndAlso (value.Length <> 0)
    End Function

    ''' <summary>
    ''' Indicates whether specified collection is null or has no entry.
    ''' </summary>
    ''' <param name="value">The collection to test.</param>
    ''' <returns>value parameter is null or an empty collection.</returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsEmpty(ByVal value As ICollection) As Boolean
        Return (value Is Nothing) OrElse (value.Count = 0)
    End Function

    ''' <summary>
    ''' Indicates whether specified collection is neither null nor has no entry.
    ''' </summary>
    ''' <param name="value">The collection to test.</param>
    ''' <returns>value parameter is not null nor an empty collection.</returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsNotEmpty(ByVal value As ICollection) As Boolean
        ' Extension calls on Nothing still run, and this resolves to the ICollection overload of
        ' IsEmpty. A null collection therefore gives False.
        Return Not value.IsEmpty
    End Function

#End Region

End Module

End Namespace
