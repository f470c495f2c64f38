Imports System.IO
Imports System.Runtime.ConstrainedExecution
Imports System.Security
Imports System.Text.RegularExpressions
Imports VellaZa.Suite.FileSystem.Security
Imports Microsoft.Win32.SafeHandles
Imports Microsoft.VisualBasic.CompilerServices

Namespace IO

Partial Public NotInheritable Class Directory

  ''' <summary>
  ''' Retrieve the <see cref="FileItems.FileItem"/>s of files in the specified directory
  ''' </summary>
  ''' <returns>Returns all the <see cref="FileItems.FileItem"/>s of files from the current root Directory and their sub Directories</returns>
  ''' <param name="path">The relative or absolute path to the directory to search. This string is Not case-sensitive.</param>
  ''' <param name="searchOptions">The <see cref="SearchOption"/> to find all the Files</param>
  Private Shared Iterator Function EnumerateFileItem(ByVal path As String, ByVal searchOptions As SearchOption) As IEnumerable(Of FileItems.FileItem)

    If path Is Nothing OrElse path.Length = 0 Then Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
    If searchOptions Is Nothing Then Throw New ArgumentNullException("searchOptions is null (Nothing in Visual Basic) or empty.", "searchOptions")

    If Not Directory.Exists(path) Then Return

    Dim internalIndex As Integer

    ' Keep track of whether or not we are searching a network path.
    Dim isPathNetwork As Boolean = path.StartsWith("\\")

    ' We assume we have a root, relative or absolute path; a local one is made absolute for the extended-length prefix.
    Dim relativeOrAbsoluteRoot As String = path
    If Not isPathNetwork Then relativeOrAbsoluteRoot = Global.System.IO.Path.GetFullPath(relativeOrAbsoluteRoot)

    ' Stack used for search paths.
    Dim stack = New Stack(Of String)()

    Dim lpFindFileData = New WIN32_FIND_DATA()

    ' Push the root to the path for our initial candidate.
    stack.Push(relativeOrAbsoluteRoot)

    ' File names are matched against this pattern.
    Dim searchPatternRegEx As Regex = New Regex(searchOptions.SearchPatternRegEx, searchOptions.SearchPatternRegExOptions)

    Do While stack.Count > 0

      ' No checks for null or whitespace here. Not possible to push in anything but valid values.
      Dim currentPath As String = stack.Pop()

      ' Windows CreateFileApi requires extended local path prefix to extend the MAX_PATH limit and support unicode.
      ' Add this prefix only if needed.
      Dim formattedCurrentPath As String = If(Not isPathNetwork, "\\?\" & currentPath & "\*", currentPath & "\*")

      ' Create a safe handle to safely dispose of the handle.
      Using handle = UnsafeNativeMethods.FindFirstFileEx(formattedCurrentPath, _fIndexSearchLevels, lpFindFileData, FINDEX_SEARCH_OPS.FindExSearchNameMatch, IntPtr.Zero, _fIndexSearchFlags)

        If handle.IsInvalid Then Continue Do

        ' Check for dots in the directory name, they refer to the current and parent directory respectively.
        If searchOptions.SearchOption = Global.System.IO.SearchOption.AllDirectories AndAlso lpFindFileData.cFileName <> "." AndAlso lpFindFileData.cFileName <> ".." AndAlso (lpFindFileData.dwFileAttributes And CType(FileAttributes.Directory, UInteger)) = CType(FileAttributes.Directory, UInteger) AndAlso Not searchOptions.IsSystemDirectory(lpFindFileData.cFileName) Then

          ' We've found a directory. Push it so that it is searched later.
          Dim foundDirectory = Global.System.IO.Path.Combine(path, lpFindFileData.cFileName)
          stack.Push(foundDirectory)

        End If

        Dim lpNextFindFileData = New WIN32_FIND_DATA()

        Do While UnsafeNativeMethods.FindNextFile(handle, lpNextFindFileData)

          If handle.IsInvalid Then Continue Do

          ' Skip the current and parent directory entries.
          If lpNextFindFileData.cFileName = "." Then Continue Do
          If lpNextFindFileData.cFileName = ".." Then Continue Do

          If searchOptions.SearchOption = Global.System.IO.SearchOption.AllDirectories AndAlso (lpNextFindFileData.dwFileAttributes And CType(FileAttributes.Directory, UInteger)) = CType(FileAttributes.Directory, UInteger) Then

            If searchOptions.IsSystemDirectory(lpNextFindFileData.cFileName) Then Continue Do

            If Not searchOptions.IsSystemFile(lpNextFindFileData.cFileName) Then
              ' We've found a sub directory. Push it so that it is searched later.
              Dim foundSubDirectory = Global.System.IO.Path.Combine(currentPath, lpNextFindFileData.cFileName)
              stack.Push(foundSubDirectory)
            End If

            Continue Do
          End If

          If searchOptions.SearchPatternRegEx <> ".*" Then
            If Not searchPatternRegEx.IsMatch(lpNextFindFileData.cFileName) Then Continue Do
            Yield New FileItems.FileItem(currentPath, lpNextFindFileData) With {._index = internalIndex}
          Else
            Yield New FileItems.FileItem(currentPath, lpNextFindFileData) With {._index = internalIndex}
          End If

        Loop
      End Using

    Loop

  End Function

End Class
End Namespace
