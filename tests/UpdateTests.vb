Imports VellaZa.Update
Imports VellaZa.Update.Utility
Imports VellaZa.Update.Utility.Network

''' <summary>
''' xUnit builds one UpdateServer for the whole class, hands it to this constructor, and disposes it
''' after the last test.
''' </summary>
Public Class UpdateTests
    Implements IClassFixture(Of UpdateServer)

    Private ReadOnly server As UpdateServer

    Sub New(ByVal server As UpdateServer)
        Me.server = server
    End Sub

    <Fact>
    Public Sub StartReadsTheCallersCommandLine()
        ' The switches mix / and - prefixes and key case and include an unknown one. The asserts
        ' show that any of these are accepted, that a URL keeps everything after the first colon,
        ' that a bare /installer sets a flag, and that the unknown switch is ignored. Port 1 is
        ' never contacted.
        Dim updater As New Updater({"/id:demo", "-name:Demo App", "/download:http://127.0.0.1:1/u.zip",
                                    "/CHANGELOG:http://127.0.0.1:1/c.txt", "/installer", "/unknown:x"})
        Assert.Equal("demo", updater.ProductId)
        Assert.Equal("Demo App", updater.ProductName)
        Assert.Equal("http://127.0.0.1:1/u.zip", updater.DownloadUrl)
        Assert.Equal("http://127.0.0.1:1/c.txt", updater.ChangelogUrl)
        Assert.True(updater.IsInstaller)
        Assert.False(updater.ProvideDirectDownloadLink)
    End Sub

    <Fact>
    Public Sub MainShowsTheChangeLogFromTheServer()
        Using form As New Forms.Main(New Updater({"/name:Demo", $"/changelog:{server.Url}changelog.txt"}))
            form.Show()
            Dim until As Date = Date.Now.AddSeconds(20)
            ' The form works through the message loop, so messages are pumped until the status
            ' label shows completion, for up to 20 seconds.
            While form.labStatus.Text <> "Changelog downloaded." AndAlso Date.Now < until
                Application.DoEvents()
            End While
            Assert.Equal(File.ReadAllText(Path.Combine(UpdateServer.Root, "stubs", "update-server", "changelog.txt")), form.txtChangelog.Text)
            ' Only a name and a changelog are given, and the button is expected to read Website.
            Assert.Equal("Website", form.cmdDownload.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TouchUrlGivesAReadableErrorWhenTheServerIsDown()
        ' FreePort yields a port with no listener, so the connection is refused, and TouchUrl must
        ' return readable text instead of throwing.
        Assert.StartsWith("The change log could not be downloaded", TouchUrl($"http://127.0.0.1:{UpdateServer.FreePort()}/changelog.txt"))
    End Sub

    <Fact>
    Public Sub DownloadReportsStartThenEachChunk()
        Dim target As String = Path.GetTempFileName()
        Dim info As New DownloadFileInfo()
        Dim events As New List(Of String)
        Dim bytes As Long
        AddHandler info.DownloadStarting, Sub(url, file, response) events.Add($"start {response.ContentLength}")
        AddHandler info.DownloadPercentage, Sub(url, file, read)
                                                 events.Add("chunk")
                                                 ' Adding each chunk's value must total the file
                                                 ' length, so read is a per-chunk count, not a
                                                 ' running total.
                                                 bytes += read
                                             End Sub
        Dim errorText As String = ""
        Assert.True(DownloadFileWithProgress(New Uri(server.Url & "update.zip"), target, info, New DownloadFileFlags(5000, "", "VellaZa.Update", True), errorText))

        Dim expected As Byte() = File.ReadAllBytes(Path.Combine(UpdateServer.Root, "stubs", "update-server", "update.zip"))
        Assert.Equal(expected, File.ReadAllBytes(target))
        ' The start event must come first and carry the response's Content-Length. Every later
        ' event must be a chunk.
        Assert.Equal($"start {expected.Length}", events(0))
        Assert.All(events.Skip(1), Sub(e) Assert.Equal("chunk", e))
        Assert.Equal(expected.Length, bytes)
        File.Delete(target)
    End Sub

    <Fact>
    Public Sub DownloadOfAMissingFileFailsWithTheServersAnswer()
        Dim errorText As String = ""
        Assert.False(DownloadFileWithProgress(New Uri(server.Url & "missing.zip"), Path.GetTempFileName(), New DownloadFileInfo(),
                                              New DownloadFileFlags(5000, "", "VellaZa.Update", True), errorText))
        ' A missing file makes the server answer 404, which must appear in errorText.
        Assert.Contains("404", errorText)
    End Sub
End Class
