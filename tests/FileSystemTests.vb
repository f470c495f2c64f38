Imports System.Security
Imports Newtonsoft.Json
Imports FS = VellaZa.Suite.FileSystem
Imports VellaZa.Suite.FileSystem.Archiving
Imports VellaZa.Suite.FileSystem.IO.JsonConverters

''' <summary>
''' xUnit creates a fresh instance per test, so each test gets its own uniquely named temp folder,
''' created in the constructor and deleted recursively in Dispose.
''' </summary>
Public Class FileSystemTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "fs-tests-" & Guid.NewGuid().ToString("N"))

    Sub New()
        Global.System.IO.Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Global.System.IO.Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Takes a folder-relative name such as "in/a.txt", creates any parent folders, and returns the
    ''' full path of the written file.
    ''' </summary>
    Private Function Write(ByVal name As String, Optional ByVal text As String = "x") As String
        Dim file As String = Path.Combine(folder, name)
        Global.System.IO.Directory.CreateDirectory(Path.GetDirectoryName(file))
        Global.System.IO.File.WriteAllText(file, text)
        Return file
    End Function

    <Fact>
    Public Sub ArchiveBuildsA7zFromItemsAndUnpacksIt()
        Dim archive As New Archive("7z") With {.Filename = Path.Combine(folder, "out.7z")}
        archive.Items.Add(Write("in/a.txt", "alpha"))
        archive.Items.Add(Write("in/b.txt", "beta"))
        Assert.True(archive.Compress(), archive.OutputError)

        archive.DecompressionDestination = Path.Combine(folder, "unpacked")
        ' With ExtractionType.Extract, b.txt must land directly in unpacked, without the "in"
        ' folder it was archived from.
        archive.ExtractionMethod = Archive.ExtractionType.Extract
        Assert.True(archive.Decompress(), archive.OutputError)
        Assert.Equal("beta", Global.System.IO.File.ReadAllText(Path.Combine(folder, "unpacked", "b.txt")))
    End Sub

    <Fact>
    Public Sub ArchiveReportsFailureWithTheArchiversError()
        Dim archive As New Archive("7z") With {.Filename = Path.Combine(folder, "missing.7z"), .DecompressionDestination = folder}
        ' Opening an archive that does not exist fails, with the archiver's message in
        ' OutputError.
        Assert.False(archive.Decompress())
        Assert.NotEmpty(archive.OutputError)
        ' Many warnings fill the error pipe while the output is read.
        archive.Filename = Path.Combine(folder, "warned.7z")
        archive.Items.Add(Write("a.txt"))
        archive.Items.AddRange(Enumerable.Range(1, 1000).Select(Function(i) Path.Combine(folder, "missing-" & i)))
        ' Running Compress on a task with a 60-second wait turns a stalled archiver into a failed
        ' assertion instead of a hung test run. Finding the last name, missing-1000, shows the
        ' whole error text was collected.
        Dim compress As Task(Of Boolean) = Task.Run(Function() archive.Compress())
        Assert.True(compress.Wait(60000))
        Assert.False(compress.Result)
        Assert.Contains("missing-1000", archive.OutputError)
    End Sub

    <Fact>
    Public Sub DirectoryHelpersCreateListSizeCopyMoveAndDelete()
        Dim root As String = Path.Combine(folder, "tree")
        Assert.True(FS.Directory.Create(Path.Combine(root, "sub")))
        Assert.True(FS.Directory.IsEmpty(Path.Combine(root, "sub")))
        Write("tree/a.txt", "12345")
        Write("tree/sub/b.log", "123")
        Write("tree/sub/c.jpeg")

        ' 5 + 3 + 1 bytes: Write's default content "x" gives c.jpeg one byte, so the total is 9.
        Assert.Equal(9, FS.Directory.GetSize(root, "*.*", SearchOption.AllDirectories))
        Dim scanned As New List(Of String)
        Dim callback As New FS.Directory.RecurseDirectoryInfo()
        AddHandler callback.ScannedDirectory, Sub(name) scanned.Add(name)
        ' Three files are found, and ScannedDirectory fires for the subfolder but not for the root
        ' itself.
        Assert.Equal(3, FS.Directory.RecurseDirectory(root, callback).Count)
        Assert.Equal({Path.Combine(root, "sub")}, scanned)
        Assert.Equal({"sub"}, FS.Directory.GetDirectories(root, False))

        Dim errorMessage As String = ""
        ' Copy and Move return False on failure and put the reason into errorMessage, which is
        ' shown if an assertion fails.
        Assert.True(FS.Directory.Copy(root, Path.Combine(folder, "copy"), errorMessage), errorMessage)
        Assert.True(FS.Directory.Move(Path.Combine(folder, "copy"), Path.Combine(folder, "moved"), errorMessage), errorMessage)
        Assert.True(Global.System.IO.File.Exists(Path.Combine(folder, "moved", "sub", "b.log")))
        Assert.True(FS.Directory.Delete(Path.Combine(folder, "moved")))
        Assert.False(FS.Directory.Exists(Path.Combine(folder, "moved")))
    End Sub

    <Fact>
    Public Sub GetFilesTakesSemicolonPatternsAndExactExtensions()
        Write("a.txt") : Write("b.log") : Write("c.jpeg") : Write("d.jpg") : Write("sub/e.txt")
        ' The fifth argument False returns bare file names, which are sorted so the comparisons do
        ' not depend on enumeration order.
        Dim names = Function(pattern As String, searchOption As SearchOption) FS.Directory.GetFiles(folder, pattern, searchOption, Nothing, False).OrderBy(Function(n) n).ToArray()
        ' Patterns separated by semicolons are combined, and AllDirectories also reaches
        ' sub/e.txt.
        Assert.Equal({"a.txt", "b.log", "e.txt"}, names("*.txt;*.log", SearchOption.AllDirectories))
        Assert.Equal({"a.txt"}, names("*.txt", SearchOption.TopDirectoryOnly))
        ' "*.jpg" must not match c.jpeg, unlike the three-letter-extension matching of the .NET
        ' file search.
        Assert.Equal({"d.jpg"}, names("*.jpg", SearchOption.TopDirectoryOnly))
        ' A folder that does not exist gives Nothing, not an empty array.
        Assert.Null(FS.Directory.GetFiles(Path.Combine(folder, "none")))
    End Sub

    <Fact>
    Public Sub GetFilesSortedByDateListsOldestFirst()
        ' Mono on Linux reports the last write time as the creation time.
        For Each file In {Write("a-2002.txt"), Write("z-2001.txt")}
            ' The names sort alphabetically opposite to their dates, so the result shows the order
            ' comes from the dates.
            Dim day As New Date(If(file.Contains("2001"), 2001, 2002), 1, 1)
            Global.System.IO.File.SetCreationTime(file, day)
            Global.System.IO.File.SetLastWriteTime(file, day)
        Next


        Assert.Equal({"z-2001.txt", "a-2002.txt"}, FS.Directory.GetFilesSortedByDate(folder, "*.txt"))

    End Sub

    <Fact>
    Public Sub PathHelpersBuildNames()
        Dim sep As Char = Path.DirectorySeparatorChar
        Assert.Equal($"a{sep}b{sep}", FS.IO.Path.AppendBackslash($"a{sep}b"))
        ' An extension already present is kept in its own case; a missing one is added with a dot.
        Assert.Equal("report.TXT", FS.Path.AppendExtension("report.TXT", "txt"))
        Assert.Equal("report.txt", FS.IO.Path.AppendExtension("report", "txt"))
        Assert.Equal("b", FS.Path.GetLastPath("/a/b/"))
        ' Going up one level keeps the trailing separator.
        Assert.Equal($"a{sep}", FS.Path.BackOnePath($"a{sep}b"))
        ' "?" is a number slot: "New" is returned while free. Once New and New1 exist, both Path
        ' classes give New2.
        Assert.Equal("New", FS.IO.Path.GetNextUniqueName(folder, "New?"))
        Write("New/x") : Write("New1/x")
        Assert.Equal("New2", FS.Path.GetNextUniqueName(folder, "New?"))
        Assert.Equal("New2", FS.IO.Path.GetNextUniqueName(folder, "New?"))
        Assert.EndsWith(".tmp", FS.IO.Path.GetTempFilename("tmp"))
    End Sub

    <Fact>
    Public Sub JoinJoinsNumberedPartsInOrder()
        ' Parts 01 to 03 are consecutive and part05 follows a gap, so only three parts count,
        ' totalling 4 + 4 + 5 = 13 bytes.
        Write("movie.part01.bin", "one-") : Write("movie.part02.bin", "two-") : Write("movie.part03.bin", "three")
        Write("movie.part05.bin", "after a gap")
        Dim join As New FS.IO.Join(Path.Combine(folder, "movie.part01.bin"), Path.Combine(folder, "movie.bin")) With {.DeleteParts = True}
        Dim progress As New List(Of Integer)
        Dim finished As Boolean
        AddHandler join.JoiningProgress, Sub(s, e) progress.Add(e.CurrentPart)
        AddHandler join.JoiningFinished, Sub(s, e) finished = e.PartsDeleted

        Assert.Equal(3, join.GetFileParts())
        Assert.Equal(13, join.GetFilePartsSize())
        ' Joining writes the parts in order, reports parts 1, 2, 3, and with DeleteParts set
        ' removes the part files, which JoiningFinished reports.
        join.Start()
        Assert.Equal("one-two-three", Global.System.IO.File.ReadAllText(Path.Combine(folder, "movie.bin")))
        Assert.Equal({1, 2, 3}, progress)
        Assert.True(finished)
        Assert.False(Global.System.IO.File.Exists(Path.Combine(folder, "movie.part02.bin")))
        ' Starting from part05 must find no parts.
        Assert.Equal(0, New FS.IO.Join(Path.Combine(folder, "movie.part05.bin")).GetFileParts())
        ' The part marker keeps the case it was written in.
        Write("Show.Part1.bin") : Write("Show.Part2.bin")
        ' A mixed-case marker such as ".Part1" is still recognised and gives a count of 2.
        Assert.Equal(2, New FS.IO.Join(Path.Combine(folder, "Show.Part1.bin")).GetFileParts())
    End Sub

    <Fact>
    Public Sub BrowsersEnumerateSaveAndLoad()
        Dim browsers As New FS.Browsers()
        ' Enumerate is expected to find no browsers here, so the saved list loads back empty.
        Assert.Equal(0, browsers.Enumerate())
        Dim file As String = Path.Combine(folder, "browsers.json")
        browsers.Save(file)
        Assert.Empty(FS.Browsers.Load(file))

        ' A Browser array saved with SerializerOptions.None is in a form Browsers.Load reads: name
        ' Firefox, path and version 1.2.
        FS.IO.File.Serializer.SaveJson({New FS.Browsers.Browser(FS.Browsers.BrowserIds.Firefox, New Version(1, 2), "/opt/firefox")}, file, FS.IO.File.Serializer.SerializerOptions.None)

        Dim loaded As FS.Browsers.Browser = FS.Browsers.Load(file).Single()
        Assert.Equal({"Firefox", "/opt/firefox", "1.2"}, {loaded.Name, loaded.Path, loaded.Version.ToString()})
    End Sub

    ''' <summary>
    ''' The converter attribute on the field controls how the SecureString is written to and read
    ''' from JSON.
    ''' </summary>
    Public Class Secret
        <JsonConverter(GetType(SecureStringConverter))>
        Public Password As SecureString
    End Class

    <Fact>
    Public Sub JsonConvertersRoundTripImagesAndSecureStrings()
        Dim image As New Bitmap(3, 2)
        image.SetPixel(1, 1, Color.Red)
        ' ImageConverter must round-trip the pixel data, so the red pixel at (1,1) comes back.
        Dim back As Bitmap = JsonConvert.DeserializeObject(Of Bitmap)(JsonConvert.SerializeObject(image, New ImageConverter()), New ImageConverter())
        Assert.Equal(Color.Red.ToArgb(), back.GetPixel(1, 1).ToArgb())
        ' An image saved as null loads back as Nothing.
        Assert.Null(JsonConvert.DeserializeObject(Of Bitmap)(JsonConvert.SerializeObject(Nothing, New ImageConverter()), New ImageConverter()))

        Dim password As New SecureString()
        For Each c As Char In "pa55"
            password.AppendChar(c)
        Next
        Dim json As String = JsonConvert.SerializeObject(New Secret With {.Password = password})
        ' The plain password must not appear in the JSON text, yet ToUnsecureString must recover
        ' "pa55" after loading.
        Assert.DoesNotContain("pa55", json)
        Assert.Equal("pa55", FS.ToUnsecureString(JsonConvert.DeserializeObject(Of Secret)(json).Password))
    End Sub
End Class
