' Wraps one entry of a native file search as its full path and attributes.
Namespace IO.FileItems

    ''' <summary>
    ''' A file found by IO.Directory's enumeration.
    ''' </summary>
    Public Class FileItem
        Friend _index As Integer
        Public ReadOnly FullName As String
        Public ReadOnly Attributes As Global.System.IO.FileAttributes

        Friend Sub New(ByVal folder As String, ByVal data As Directory.WIN32_FIND_DATA)
            ' Folder C:\Data and cFileName a.txt give C:\Data\a.txt.
            FullName = Global.System.IO.Path.Combine(folder, data.cFileName)
            Attributes = CType(data.dwFileAttributes, Global.System.IO.FileAttributes)
        End Sub
    End Class

End Namespace
