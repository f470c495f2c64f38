Namespace ExtensionMethods
Public Module ArrayExtensions

#Region " IList"

    ' *NOTE 20170120: Note the term "Empty" would mean the object has NOT been inherently instantiated.

    ''' <summary>
    ''' Returns a value indicating whether the <see cref="System.Collections.IList"/> is null or has no elements.
    ''' </summary>
    ''' <param name="aList">A <see cref="System.Collections.IList"/>.</param>
    ''' <returns>True if the <see cref="System.Collections.IList"/> is null or has no elements.</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsEmpty(ByVal aList As System.Collections.IList) As Boolean

        ' A List(Of T) fits both this overload and the ICollection one. Both give the same answer,
        ' so the one that binds doesn't change the result.
        Return (aList Is Nothing OrElse aList.Count = 0)

    End Function

    ''' <summary>
    ''' Returns a value indicating whether the <see cref="System.Collections.IList"/> has elements.
    ''' </summary>
    ''' <param name="aList">A <see cref="System.Collections.IList"/>.</param>
    ''' <returns>True if the IList has elements.</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsNotEmpty(ByVal aList As System.Collections.IList) As Boolean

        ' AndAlso stops before Count is read, so Nothing returns False instead of throwing.
        Return (aList IsNot Nothing AndAlso aList.Count <> 0)

    End Function

#End Region

#Region " Array"

    ''' <summary>
    ''' Returns a value indicating whether the <see cref="System.Array"/> is null or has no <see cref="System.Array.Length"/>.
    ''' </summary>
    ''' <param name="aArray">A <see cref="System.Array"/>.</param>
    ''' <returns>True if the Array is null or has no Length</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsEmpty(ByVal aArray As System.Array) As Boolean

        ' Length counts elements across all dimensions, so a 3-by-4 array gives 12 and a 0-by-4
        ' array counts as empty.
        Return (aArray Is Nothing OrElse aArray.Length = 0)

    End Function

    ''' <summary>
    ''' Returns a value indicating whether the <see cref="System.Array"/> has <see cref="System.Array.Length"/>.
    ''' </summary>
    ''' <param name="aArray">A <see cref="System.Array"/>.</param>
    ''' <returns>True if the Array has Length</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsNotEmpty(ByVal aArray As System.Array) As Boolean

        ' This is the inverse of the Array IsEmpty, and Nothing returns False.
        Return (aArray IsNot Nothing AndAlso aArray.Length <> 0)

    End Function

#End Region

#Region " List(Of T) & ICollection"

    ' *NOTE 20170120: Note the term "Empty" would mean the object has NOT been inherently instantiated.

    ''' <summary>
    ''' Returns a value indicating whether the List or <see cref="System.Collections.ICollection"/> is either null or has no elements.
    ''' </summary>
    ''' <param name="aList">A <see cref="System.Collections.ICollection"/>.</param>
    ''' <returns>True if the <see cref="System.Collections.ICollection"/> is null or has no elements.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsEmpty(ByVal aList As System.Collections.ICollection) As Boolean

        ' OrElse skips Count when aList is Nothing, so no NullReferenceException is raised.
        Return (aList Is Nothing OrElse aList.Count = 0)

    End Function

    ''' <summary>
    ''' Returns a value indicating whether the <see cref="System.Collections.ICollection"/> has elements.
    ''' </summary>
    ''' <param name="aList">A <see cref="System.Collections.ICollection"/>.</param>
    ''' <returns>True if the collection has elements.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsNotEmpty(ByVal aList As System.Collections.ICollection) As Boolean

        ' This goes through the ICollection IsEmpty, so Nothing returns False, the same as the
        ' other IsNotEmpty overloads.
        Return Not (aList.IsEmpty)

    End Function

#End Region

End Module
End Namespace
