Imports VellaZa.Suite.FileSystem
Imports VellaZa.Suite.FileSystem.Archiving

Module Program
    Sub Main()
        ' A folder with two files, archived with 7-Zip, unpacked again and listed.
        Dim work As String = Global.System.IO.Path.Combine(Global.System.IO.Path.GetTempPath(), "FileSystemExample")
        ' Clears the work folder from an earlier run before the sample folder is rebuilt, so the
        ' listing shows only the two files written here.
        Directory.Delete(work)
        Directory.Create(Global.System.IO.Path.Combine(work, "notes"))
        Global.System.IO.File.WriteAllText(Global.System.IO.Path.Combine(work, "notes", "a.txt"), "first")
        Global.System.IO.File.WriteAllText(Global.System.IO.Path.Combine(work, "notes", "b.txt"), "second")

        ' The "7z" constructor argument picks the archive format, and Filename is where Compress
        ' writes the archive.
        Dim archive As New Archive("7z") With {.Filename = Global.System.IO.Path.Combine(work, "notes.7z")}
        archive.Items.Add(Global.System.IO.Path.Combine(work, "notes"))
        ' Compress and Decompress report failure through a False return, with the archiver's
        ' message in OutputError.
        If Not archive.Compress() Then Console.WriteLine(archive.OutputError) : Return

        archive.DecompressionDestination = Global.System.IO.Path.Combine(work, "unpacked")
        If Not archive.Decompress() Then Console.WriteLine(archive.OutputError) : Return

        ' With returnFullPath False, only the file names such as a.txt are printed, not their full
        ' paths.
        For Each file As String In Directory.GetFiles(archive.DecompressionDestination, "*.txt", returnFullPath:=False)
            Console.WriteLine(file)
        Next
    End Sub
End Module
