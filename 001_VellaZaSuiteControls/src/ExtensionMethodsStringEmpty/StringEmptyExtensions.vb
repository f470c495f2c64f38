' Extension functions report whether a string is null or zero-length, optionally ignoring
' surrounding whitespace, and each IsNotEmpty form negates the matching IsEmpty.
Namespace ExtensionMethodsStringEmpty
Public Module StringEmptyExtensions

#Region " Pure Code"

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsEmpty(value As String, trim As Boolean) As Boolean

        ' The null check comes first, so Trim is never called on Nothing; with trim set, "  "
        ' trims to length 0 and counts as empty.
        Return If(value Is Nothing, True, If(trim, value.Trim.Length = 0, value.Length = 0))

    End Function

#End Region

#Region " NET.Framework.X"

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsEmpty(value As String) As Boolean

        Return (value Is Nothing OrElse value.Length = 0)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsNotEmpty(value As String, trim As Boolean) As Boolean

        Return Not (value.IsEmpty(trim))

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsNotEmpty(value As String) As Boolean

        Return Not (value.IsEmpty)

    End Function

#End Region

End Module
End Namespace
