Option Compare Text

Imports System.IO

Public NotInheritable Class Directory

    ''' <summary>
    ''' Determines whether the given path refers to an existing directory on disk.
    ''' </summary>
    ''' <param name="path">The path to test.</param>
    ''' <returns>Whether the directory exists.</returns>
    Public Shared Function Exists(ByVal path As String) As Boolean
        ' An empty path throws here, while any error from the check itself reports False.
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If
        Try
            Return Global.System.IO.Directory.Exists(path)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks if the given path is a directory.
    ''' </summary>
    ''' <remarks>This does not take wildcard patterns.</remarks>
    Public Shared Function IsDirectory(ByVal path As String) As Boolean
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        Try
            Dim info As New Global.System.IO.FileInfo(path)
            Return (info.Attributes And FileAttributes.Directory) <> 0
        Catch ex As Exception
            ' Any failure is rethrown as IOException, with the original kept as the inner
            ' exception.
            Throw New Global.System.IO.IOException(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Tests if the current directory is writable. Also tests recursively 
    ''' down the directory tree.  Because some filesystems return 
    ''' that IO.IsReadOnly is false when in fact it is true (NTFS),
    ''' we must resort to looking for an exception.
    ''' </summary>
    Public Shared Function IsWritable(ByVal path As String, ByVal applicationName As String) As Boolean
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If
        If applicationName Is Nothing OrElse applicationName.Length = 0 Then
            Throw New ArgumentException("ApplicationName is null (Nothing in Visual Basic) or empty.", "applicationName")
        End If

        ' Inside this class, an unqualified Directory is this class, not System.IO.Directory.
        ' These calls go through the wrapper, which throws on an empty path and reports any error
        ' as "does not exist".
        If Directory.Exists(path) = False Then Return False

        Dim testFile As String = Global.System.IO.Path.Combine(path, "writable.test")
        ' Any leftover test file is removed first, so CreateText starts from a fresh file. Any
        ' failure to create, write or delete the file counts as not writable.
        File.General.Delete(testFile)
        Try
            Dim writer As Global.System.IO.TextWriter = Global.System.IO.File.CreateText(testFile)
            writer.WriteLine("This is a test by " & applicationName & " to see if this path is writable.")
            writer.WriteLine("This file should ordinarily be deleted by the program, but for some reason")
            writer.WriteLine("it wasn't, so feel free to delete it.")
            writer.Flush()
            writer.Close()
            Global.System.Windows.Forms.Application.DoEvents()
            File.General.Delete(testFile)
        Catch exc As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Test whether the directory is empty.  No files and no sub directories.
    ''' </summary>
    Public Shared Function IsEmpty(ByVal path As String) As Boolean
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        ' A missing folder is reported as empty, but a folder that cannot be listed is reported as
        ' not empty.
        If Directory.Exists(path) = False Then Return True

        Dim files() As String
        Try
            files = Global.System.IO.Directory.GetFiles(path)
            ' Files are checked first so the subfolder listing is skipped as soon as one file is
            ' found.
            If (files.Length > 0) Then Return False
        Catch exc As Exception
            'there could be other issues with the directory not freely accessale
            Return False
        End Try

        Try
            Dim dirs() As String = Global.System.IO.Directory.GetDirectories(path)
            Return dirs.Length = 0
        Catch exc As Exception
            'there could be other issues with the directory not freely accessale
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copy an entire tree of directories, files and sub directories.
    ''' </summary>
    Public Shared Function Copy(ByVal sourcePath As String, ByVal destinationPath As String, ByRef errorMessage As String) As Boolean
        If sourcePath Is Nothing OrElse sourcePath.Length = 0 Then
            Throw New ArgumentException("SourcePath is null (Nothing in Visual Basic) or empty.", "sourcePath")
        End If
        If destinationPath Is Nothing OrElse destinationPath.Length = 0 Then
            Throw New ArgumentException("DestinationPath is null (Nothing in Visual Basic) or empty.", "destinationPath")
        End If

        If Directory.Exists(sourcePath) = False Then Return False
        Try
            ' Only error dialogs are shown. DoNothing means a cancel by the user does not throw,
            ' so True can be returned after a cancelled copy.
            My.Computer.FileSystem.CopyDirectory(sourcePath, destinationPath, _
                                                 Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                                                 Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)

            Return True
        Catch exc As Exception
            ' The message is written only when the caller passes a non-Nothing string. A missing
            ' source returns False with no message.
            If errorMessage IsNot Nothing Then errorMessage = exc.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Move a directory.  
    ''' </summary>
    ''' <remarks>Will fail if destination exists and/or files are in use by other applications</remarks>
    Public Shared Function Move(ByVal sourcePath As String, ByVal destinationPath As String, ByRef errorMessage As String) As Boolean
        If sourcePath Is Nothing OrElse sourcePath.Length = 0 Then
            Throw New ArgumentException("SourcePath is null (Nothing in Visual Basic) or empty.", "sourcePath")
        End If
        If destinationPath Is Nothing OrElse destinationPath.Length = 0 Then
            Throw New ArgumentException("DestinationPath is null (Nothing in Visual Basic) or empty.", "destinationPath")
        End If

        If Directory.Exists(sourcePath) = False Then Return False

        Try
            ' Directory.Move only works within one volume. Roots are compared case-insensitively,
            ' and a move across volumes becomes a copy followed by a delete.
            If Global.System.IO.Path.GetPathRoot(sourcePath.ToLower) = Global.System.IO.Path.GetPathRoot(destinationPath.ToLower) Then
                Global.System.IO.Directory.Move(sourcePath, destinationPath)
            Else
                My.Computer.FileSystem.CopyDirectory(sourcePath, destinationPath)
                ' This is this class's Delete, which returns False instead of throwing. It runs
                ' only after the copy finished without an exception, so a failed copy leaves the
                ' source in place.
                Directory.Delete(sourcePath)
            End If
            Return True
        Catch exc As Exception
            If errorMessage IsNot Nothing Then errorMessage = exc.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Create a directory and subs of path if it doesn't already exist.
    ''' </summary>
    Public Shared Function Create(ByVal path As String) As Boolean
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        ' Existing folders count as success without touching the disk again.
        If Directory.Exists(path) = True Then Return True
        'directory already exists so return successful

        Try
            ' CreateDirectory also creates every missing parent folder.
            Global.System.IO.Directory.CreateDirectory(path)
            Return True
        Catch exc As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Does its best to delete all files and folders in this path.
    ''' </summary>
    Public Shared Sub DeleteAllFilesInDirectory(ByVal path As String)
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        If Exists(path) = False Then Exit Sub

        ' Both listings are taken outside the Try, so an unreadable folder throws to the caller
        ' instead of being consumed.
        Dim directories() As String = Global.System.IO.Directory.GetDirectories(path)
        Dim files() As String = Global.System.IO.Directory.GetFiles(path)

        ' One Try covers both loops, so the first entry that fails ends the pass silently and
        ' leaves later entries in place.
        Try
            For Each dir As String In directories
                Dim info As New Global.System.IO.DirectoryInfo(dir)
                If (info.Attributes And Global.System.IO.FileAttributes.ReadOnly) = Global.System.IO.FileAttributes.ReadOnly Then
                    ' Assigning Normal replaces every attribute, so hidden, system and archive
                    ' flags are cleared along with read-only.
                    info.Attributes = Global.System.IO.FileAttributes.Normal
                End If
                info = Nothing
                ' This calls this class's Delete, which calls back into this method. Read-only
                ' flags are cleared at every depth before System.IO.Directory.Delete removes the
                ' tree.
                Directory.Delete(dir)
            Next
            For Each fileName As String In files
                Dim info As New Global.System.IO.FileInfo(fileName)
                If (info.Attributes And Global.System.IO.FileAttributes.ReadOnly) = Global.System.IO.FileAttributes.ReadOnly Then
                    info.Attributes = Global.System.IO.FileAttributes.Normal
                End If
                info = Nothing
                File.General.Delete(fileName)
            Next

        Catch exc As Exception
            'simply consume since we're deleting it anyway.
        End Try
    End Sub

    ''' <summary>
    ''' Delete a directory.
    ''' </summary>
    ''' <returns>Whether the directory was deleted or not.  True is returned if path does not exist.</returns>
    Public Shared Function Delete(ByVal path As String) As Boolean
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        Try
            If Directory.Exists(path) = True Then
                ' Contents are cleared first so read-only entries have their flag removed, then
                ' the recursive delete takes what remains. A missing path counts as success.
                DeleteAllFilesInDirectory(path)
                Global.System.IO.Directory.Delete(path, True)
            End If
            Return True
        Catch exc As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Recycle a directory and everything under it.
    ''' </summary>
    ''' <param name="path">The path to recycle. Do not pass in wildcards.</param>
    ''' <returns>Whether the directory was recycled or not. True is returned if path does not exist.</returns>
    Public Shared Function DeleteToRecycleBin(ByVal path As String) As Boolean
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        Try
            If Directory.Exists(path) = True Then
                ' The shell recycle operation may show error dialogs. A cancel by the user is
                ' ignored rather than thrown.
                My.Computer.FileSystem.DeleteDirectory(path, _
                                                       Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                                                       Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin, _
                                                       Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
            End If
            Return True
        Catch exc As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Find the summed size of all files. Subdirectories included.
    ''' </summary>
    Public Shared Function GetSize(ByVal path As String, ByVal searchPattern As String, ByVal searchOption As SearchOption) As Long
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        ' An empty pattern means all files, unlike the other methods here, which throw on it.
        If searchPattern Is Nothing OrElse searchPattern.Length = 0 Then searchPattern = "*.*"

        'Returns fully qualified path of the files.
        Dim fileNames As List(Of String) = Directory.GetFiles(path, searchPattern, searchOption, Nothing, True)
        ' GetFiles returns Nothing when the path does not exist, which gives a size of 0 here.
        If fileNames Is Nothing Then Return 0

        Dim strFileName As String
        Dim fi As FileInfo
        Dim size As Long = 0
        For Each strFileName In fileNames
            ' Files that vanish or cannot be read add nothing. For example, files of 100 and 250
            ' bytes plus one unreadable file give 350.
            Try
                fi = New FileInfo(strFileName)
                If fi IsNot Nothing Then size += fi.Length
            Catch ex As Exception
            End Try
        Next

        Return size
    End Function

    ''' <summary>
    ''' Process all files in the directory passed in, recurse on any directories 
    ''' that are found, and process the files they contain.
    ''' </summary>
    ''' <remarks>All files included.</remarks>
    Public Overloads Shared Function RecurseDirectory(ByVal path As String, ByVal callBack As RecurseDirectoryInfo) As List(Of String)
        Return RecurseDirectory(path, callBack, "*.*")
    End Function

    ''' <summary>
    ''' Process all files in the directory passed in, recurse on any directories 
    ''' that are found, and process the files they contain.
    ''' </summary>
    ''' <remarks>Don't send in null as searchPattern, *.* is a safe input for all files.</remarks>
    Public Overloads Shared Function RecurseDirectory(ByVal path As String, ByVal callBack As RecurseDirectoryInfo, ByVal searchPattern As String) As List(Of String)
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If
        If searchPattern Is Nothing OrElse searchPattern.Length = 0 Then
            Throw New ArgumentException("SearchPattern is null (Nothing in Visual Basic) or empty. Set to *.* or another valid pattern.", "searchPattern")
        End If

        'Process the list of files found in the directory.
        Dim fileEntries As List(Of String) = New List(Of String)(1024)
        ' One list is shared through the whole recursion. The 1024 capacity is only an initial
        ' size, not a limit.
        fileEntries = ProcessDirectory(path, fileEntries, searchPattern, callBack)

        Return fileEntries
    End Function

    ''' <summary>
    ''' Processes a directory and all subdirectories.
    ''' </summary>
    Private Shared Function ProcessDirectory(ByVal path As String, ByVal entries As List(Of String), ByVal searchPattern As String, ByVal callback As RecurseDirectoryInfo) As List(Of String)
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If
        If searchPattern Is Nothing OrElse searchPattern.Length = 0 Then
            Throw New ArgumentException("SearchPattern is null (Nothing in Visual Basic) or empty. Set to *.* or another valid pattern.", "searchPattern")
        End If

        If Directory.Exists(path) = False Then Return entries

        Dim fileEntries() As String
        Try
            fileEntries = Global.System.IO.Directory.GetFiles(path, searchPattern)
        Catch exc As Exception
            Return entries
        End Try

        'Process the list of files found in the directory.
        For Each fileName As String In fileEntries
            'add file to new list in memory
            entries.Add(fileName)
        Next

        'Recurse into subdirectories of this directory.
        Dim subDirectoryStr As String
        ' This listing is outside a Try, so an error here propagates, while an unreadable file
        ' listing above only skips that folder.
        Dim subDirectories As String() = Global.System.IO.Directory.GetDirectories(path)
        For Each subDirectoryStr In subDirectories
            ' The callback fires before descending, so listeners see each folder before its files
            ' are added. The files of a folder always precede the files of its subfolders.
            If callback IsNot Nothing Then callback.EventScannedDirectory(subDirectoryStr)
            ProcessDirectory(subDirectoryStr, entries, searchPattern, callback)
        Next

        Return entries
    End Function

    Public Shared Function RecurseDirectoryForDirectories(ByVal path As String, ByVal callback As RecurseDirectoryInfo, Optional ByVal searchPattern As String = "*.*") As List(Of String)
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If
        If searchPattern Is Nothing OrElse searchPattern.Length = 0 Then
            Throw New ArgumentException("SearchPattern is null (Nothing in Visual Basic) or empty. Set to *.* or another valid pattern.", "searchPattern")
        End If

        'Process the list of files found in the directory.
        Dim directoryEntries As New List(Of String)
        directoryEntries = ProcessDirectoryForDirectories(path, directoryEntries, searchPattern, callback)

        Return directoryEntries
    End Function

    Private Shared Function ProcessDirectoryForDirectories(ByVal path As String, ByVal entries As List(Of String), ByVal searchPattern As String, ByVal callBack As RecurseDirectoryInfo) As List(Of String)
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If
        If searchPattern Is Nothing OrElse searchPattern.Length = 0 Then
            Throw New ArgumentException("SearchPattern is null (Nothing in Visual Basic) or empty. Set to *.* or another valid pattern.", "searchPattern")
        End If

        Dim directoryEntries() As String
        Try
            directoryEntries = Global.System.IO.Directory.GetDirectories(path)
        Catch exc As Exception
            Return entries
        End Try

        'Process the list of directories found in the directory.
        For Each dir As String In directoryEntries
            ' The callback fires for each folder before its subtree is scanned.
            If callBack IsNot Nothing Then callBack.EventScannedDirectory(dir)
            ProcessDirectoryForDirectories(dir, entries, searchPattern, callBack)
            ' A folder is added after all of its descendants, so the deepest entries come first.
            ' For example, A\B\C yields A\B\C, then A\B.
            entries.Add(dir)
        Next

        Return entries
    End Function

    ''' <summary>
    ''' All members are Shared, and the private constructor keeps the class from being instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Gets a list of files in the directory and/or subdirectories, if searchOption is set.
    ''' </summary>
    ''' <param name="path">The path to scan, either a parent directory only, or for all sub directories as well.</param>
    ''' <param name="searchPattern">The search pattern to use, if it is "", nothing, or *.*, then all files are returned.
    ''' Can be a ; separated list of extensions like *.avi;*.mp4;*.mpg
    ''' Also supports like wildcard characters like *? 
    ''' </param>
    ''' <param name="searchOption">Allows search of sub directories.</param>
    ''' <param name="ignorePattern">Allows a custom ignore pattern.</param>
    ''' <param name="returnFullPath">A flag to return the full path to the file.  If set to false only the filename will be returned.</param>
    ''' <remarks>The extension pattern is actually really messed up. The correct usage to ensure *.jpeg is not returned on *.jpg is:
    ''' *.jpg;*.jpg?;*.jpeg</remarks>
    Public Overloads Shared Function GetFiles(ByVal path As String, _
                                Optional ByVal searchPattern As String = "*.*", _
                                Optional ByVal searchOption As SearchOption = Global.System.IO.SearchOption.AllDirectories, _
                                Optional ByVal ignorePattern As String = Nothing, _
                                Optional ByVal returnFullPath As Boolean = True _
                                ) As List(Of String)
        Dim i As Integer
        Dim x As Integer
        Dim files As List(Of String)

        If (path Is Nothing) OrElse (path.Length = 0) Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        If searchPattern Is Nothing OrElse searchPattern.Length = 0 Then
            Throw New ArgumentException("SearchPattern is null (Nothing in Visual Basic) or empty. Set to *.* or another valid pattern.", "searchPattern")
        End If

        If Exists(path) = False Then Return Nothing

        ' Like comparisons follow Option Compare Text, so pattern matching here is
        ' case-insensitive.
        Dim searchPatternArray() As String = searchPattern.Split(";"c)

        ' Returns fully qualified path of the files.
        Dim fileNames() As String
        files = New List(Of String)
        ' Each ';' part is searched on its own, so a file matching two parts is listed twice. For
        ' example, "*.avi;*.mp4" runs two searches.
        For i = 0 To searchPatternArray.Length - 1
            fileNames = Global.System.IO.Directory.GetFiles(path, searchPatternArray(i), searchOption)
            For x = 0 To fileNames.Length - 1
                ' System.IO.Directory.GetFiles also returns longer extensions for a three-letter
                ' pattern (*.jpg finds *.jpeg), so the Like test on the bare file name keeps only
                ' names that match the pattern exactly. The dot test and the ignore test run on
                ' the full path, so a dot in a folder name also passes, and ignorePattern must be
                ' written to match a whole path.
                If (fileNames(x).LastIndexOf(".", StringComparison.CurrentCultureIgnoreCase) > 0) AndAlso _
                    Global.System.IO.Path.GetFileName(fileNames(x)) Like searchPatternArray(i) AndAlso _
                    fileNames(x) Like ignorePattern = False Then
                    If returnFullPath Then
                        files.Add(fileNames(x))
                    Else
                        files.Add(Global.System.IO.Path.GetFileName(fileNames(x)))
                    End If
                End If
            Next
        Next

        Return files

    End Function

    ''' <summary>
    ''' Validation repeats GetFiles' own checks so a missing path returns Nothing before any sorting
    ''' work is done.
    ''' </summary>
    Public Shared Function GetFilesSortedByDate(ByVal path As String, ByVal searchPattern As String, Optional ByVal searchOption As SearchOption = Global.System.IO.SearchOption.AllDirectories, Optional ByVal ignorePattern As String = Nothing, Optional ByVal returnFullPath As Boolean = False) As List(Of String)

        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        If searchPattern Is Nothing OrElse searchPattern.Length = 0 Then
            Throw New ArgumentException("SearchPattern is null (Nothing in Visual Basic) or empty. Set to *.* or another valid pattern.", "searchPattern")
        End If

        If Exists(path) = False Then Return Nothing

        Dim files As New List(Of String)
        Dim dictionaryList As New List(Of GetFilesSortedByDateContainer)
        Dim sortedList As New List(Of String)

        files = GetFiles(path, searchPattern, searchOption, ignorePattern, True)

        ' GetFiles returns Nothing only for a missing path, which was already rejected above.
        For i As Integer = 0 To files.Count - 1
            dictionaryList.Add(New GetFilesSortedByDateContainer(If(returnFullPath, files(i), Global.System.IO.Path.GetFileName(files(i))), New FileInfo(files(i)).CreationTime))

        Next

        ' List.Sort is not stable, so files with equal creation times may come back in any order.
        ' Otherwise the result is oldest first.
        dictionaryList.Sort()

        For Each item As GetFilesSortedByDateContainer In dictionaryList
            sortedList.Add(item.Filename)
        Next

        Return sortedList
    End Function

    ''' <summary>
    ''' A class to hold the date and filename of each member of files sorted by date.
    ''' </summary>
    Private Class GetFilesSortedByDateContainer
        Implements IComparable(Of Directory.GetFilesSortedByDateContainer)

        Private _fileName As String = ""
        Private _creationDate As Date

        Public Property Filename() As String
            Get
                Return (_fileName)
            End Get
            Set(ByVal value As String)
                _fileName = value
            End Set
        End Property

        Public Property CreationDate() As Date
            Get
                Return (_creationDate)
            End Get
            Set(ByVal value As Date)
                _creationDate = value
            End Set
        End Property

        Public Sub New()
        End Sub

        Public Sub New(ByVal fileName As String, ByVal creationDate As Date)
            Me.Filename = fileName
            Me.CreationDate = creationDate
        End Sub

        Public Function CompareTo(ByVal other As GetFilesSortedByDateContainer) As Integer _
            Implements IComparable(Of GetFilesSortedByDateContainer).CompareTo
            ' Orders ascending by creation time. The other item is expected not to be Nothing.
            Return Date.Compare(_creationDate, other._creationDate)
        End Function

    End Class

    Public Shared Function GetDirectories(ByVal path As String) As List(Of String)
        Return GetDirectories(path, True, "*.*", SearchOption.TopDirectoryOnly)
    End Function
    Public Shared Function GetDirectories(ByVal path As String, ByVal returnFullPath As Boolean) As List(Of String)
        Return GetDirectories(path, returnFullPath, "*.*", SearchOption.TopDirectoryOnly)
    End Function
    Public Shared Function GetDirectories(ByVal path As String, ByVal returnFullPath As Boolean, ByVal searchPattern As String) As List(Of String)
        Return GetDirectories(path, returnFullPath, searchPattern, SearchOption.TopDirectoryOnly)
    End Function
    ''' <summary>
    ''' Gets a list of directories in the path.
    ''' </summary>
    ''' <param name="path">The path to scan.</param>
    ''' <param name="returnFullPath">A flag to return the full path of the directories, such as c:\mypath\folder or just the directory name (folder).</param>
    ''' <param name="searchPattern">The search pattern, *.* is a valid wildcard.  Can set to *.txt or another search pattern to try and match subpatterns.</param>
    ''' <param name="searchOption">Allows search of sub directories.</param>
    ''' <returns>A list of directories found in the path.</returns>
    Public Shared Function GetDirectories(ByVal path As String, ByVal returnFullPath As Boolean, ByVal searchPattern As String, ByVal searchOption As SearchOption) As List(Of String)
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        If searchPattern Is Nothing OrElse searchPattern.Length = 0 Then
            Throw New ArgumentException("SearchPattern is null (Nothing in Visual Basic) or empty. Set to *.* or another valid pattern.", "searchPattern")
        End If

        ' A missing path and a listing failure both return Nothing rather than an empty list.
        If Exists(path) = False Then Return Nothing

        Dim directories() As String = {""}
        Dim mydirectory As String
        Dim finalList As New List(Of String)

        Try
            ' The search pattern is applied to folder names, not file names.
            directories = Global.System.IO.Directory.GetDirectories(path, searchPattern, searchOption)
        Catch exc As Exception
            Return Nothing
        End Try

        For Each mydirectory In directories
            If returnFullPath Then
                If finalList.Contains(mydirectory) = False Then finalList.Add(mydirectory)
            Else
                If finalList.Contains(mydirectory) = False Then finalList.Add(Global.VellaZa.Suite.FileSystem.Path.GetLastPath(mydirectory))
            End If
        Next

        Return finalList

    End Function

    ''' <summary>
    ''' If any files in directory are read only, clear the attribute.
    ''' </summary>
    Public Shared Sub RemoveReadOnlyAttribute(ByVal path As String)
        If path Is Nothing OrElse path.Length = 0 Then
            Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
        End If

        Dim files() As String = Global.System.IO.Directory.GetFiles(path)
        If files Is Nothing Then Return
        If files.Length = 0 Then Return

        Try
            Dim i As Integer
            For i = 0 To files.Length - 1
                Dim info As New Global.System.IO.FileInfo(files(i))
                ' Assigning Normal also clears hidden, system and archive flags. Only files
                ' directly in path are touched, not subfolders.
                If info.IsReadOnly = True Then info.Attributes = FileAttributes.Normal
                info = Nothing
            Next
        Catch exc As Exception
            'consume
        End Try
    End Sub

    ''' <summary>
    ''' Scanned directory event name is still under construction
    ''' </summary>
    Public Class RecurseDirectoryInfo
        Public Name As String
        Public Event ScannedDirectory(ByVal name As String)

        Public Sub EventScannedDirectory(ByVal name As String)
            ' Handlers run synchronously on the scanning thread. With no handlers attached, this
            ' does nothing.
            RaiseEvent ScannedDirectory(name)
        End Sub

    End Class

End Class
