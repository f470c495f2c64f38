' Walks a directory tree with the native find calls and lazily yields a SystemItem for each file
' that matches. A stack of pending directories drives the walk. Each popped directory is listed,
' and its subdirectories are pushed when the options ask for all directories. Names are filtered
' by a regex that is built once from the options.
Imports System.IO
Imports System.ComponentModel
Imports System.Text.RegularExpressions

<DefaultEvent("ItemsDoubleClicked")>
<DefaultProperty("Path")>
Partial Public Class FileListView
    Inherits ListView

#Region "Private methods"

    ''' <summary>
    ''' Enumerates the items of a path.
    ''' </summary>
    ''' <param name="path">The path.</param>
    ''' <param name="searchOptions">The options of the search.</param>
    ''' <returns>The items found.</returns>
    Private Iterator Function GetSystemItems(ByVal path As String, ByVal searchOptions As EnumerateFileSystemInfoState) As IEnumerable(Of SystemItems.SystemItem)
        ' Initialization
        If path Is Nothing OrElse path.Length = 0 Then
            ' Because this is an Iterator function, both argument checks run on the first MoveNext
            ' and not when the function is called.
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If
        If searchOptions Is Nothing Then
            Throw New ArgumentNullException("searchOptions", "searchOptions is null (Nothing in Visual Basic) or empty.")
        End If

        ' A missing directory yields an empty sequence instead of throwing.
        If Not (Utility.Directory.Exists(path)) Then
            Return
        End If

        Dim fileDataIsUnicode As Boolean = path.StartsWith("\\")

        ' UserPath is the path that the user gave us to search in.
        Dim userPath As String = path
        If Not (fileDataIsUnicode) Then
            userPath = userPath
        End If

        ' Initialize the data structures.
        Dim pending As Stack(Of String) = New Stack(Of String)()
        Dim operationState As WIN32_FIND_DATA = New WIN32_FIND_DATA()
        Dim currentFindItem As SystemItems = New SystemItems()

        ' Push the first directory to be searched.
        pending.Push(userPath)

        ' Compile the SearchPattern to NET pattern
        Dim matchPattern As Regex = New Regex(searchOptions.SearchPatternRegEx, searchOptions.SearchPatternRegExOptions)

        While pending.Count > 0
            Dim workingDirectory As String = pending.Pop()
            ' The \\?\ prefix lets the native call accept long paths, and \* lists every entry. A
            ' directory that cannot be opened is skipped silently.
            Using findHandle = UnsafeNativeMethods.FindFirstFile("\\?\" & workingDirectory & "\*", operationState)
                If findHandle.IsInvalid Then
                    Continue While
                End If

                ' The entry returned by FindFirstFile is only checked for a subdirectory to queue.
                ' Files are yielded only from FindNextFile.
                If searchOptions.SearchOption = SearchOption.AllDirectories AndAlso Not (operationState.cFileName = ".") AndAlso Not (operationState.cFileName = "..") AndAlso (operationState.dwFileAttributes And FileAttributes.Directory) = FileAttributes.Directory AndAlso Not searchOptions.IsSystemDirectory(operationState.cFileName) Then
                    Dim searchPath As String = System.IO.Path.Combine(workingDirectory, operationState.cFileName)
                    pending.Push(searchPath)
                End If

                Dim entered As WIN32_FIND_DATA = New WIN32_FIND_DATA()

                While UnsafeNativeMethods.FindNextFile(findHandle, entered)
                    If findHandle.IsInvalid Then
                        Continue While
                    End If
                    If entered.cFileName = "." Then
                        Continue While
                    End If
                    If entered.cFileName = ".." Then
                        Continue While
                    End If
                    ' If we're searching all directories.
                    If searchOptions.SearchOption = SearchOption.AllDirectories AndAlso (entered.dwFileAttributes And FileAttributes.Directory) = FileAttributes.Directory Then
                        If searchOptions.IsSystemDirectory(entered.cFileName) Then
                            Continue While
                        End If
                        If Not searchOptions.IsSystemFile(entered.cFileName) Then
                            Dim searchPath As String = System.IO.Path.Combine(workingDirectory, entered.cFileName)
                            pending.Push(searchPath)
                        End If
                    Else
                        ' If the SearchPattern is not a *, then the file must match the pattern.
                        If searchOptions.SearchPatternRegEx <> ".*" Then
                            If matchPattern.IsMatch(entered.cFileName) Then
                                Yield New SystemItems.SystemItem(workingDirectory, entered)
                            End If
                        Else
                            ' If the SearchPattern is a *, the file automatically matches.
                            Yield New SystemItems.SystemItem(workingDirectory, entered)
                        End If
                    End If
                End While

                If Not findHandle.IsInvalid AndAlso Not findHandle.IsClosed Then
                    UnsafeNativeMethods.FindClose(findHandle)
                End If
            End Using
        End While
    End Function

#End Region

End Class
