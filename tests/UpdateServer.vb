Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Runs stubs/update-server.sh on a free port of 127.0.0.1 for the updater's tests.
''' </summary>
Public Class UpdateServer
    Implements IDisposable

    ''' <summary>
    ''' Root is found once, when UpdateServer is first used, and tests read the stub's own files
    ''' under it to compare with what the server sends.
    ''' </summary>
    Public Shared ReadOnly Root As String = FindRoot()
    Public ReadOnly Url As String
    Private ReadOnly server As Process

    Sub New()
        Dim port As Integer = FreePort()
        Url = $"http://127.0.0.1:{port}/"
        ' The script path is quoted so that a root folder containing spaces still reaches bash as
        ' one argument; the port goes as its second argument.
        server = Process.Start(New ProcessStartInfo("bash", $"""{Path.Combine(Root, "stubs", "update-server.sh")}"" {port}") With {.UseShellExecute = False})
        Dim until As Date = Date.Now.AddSeconds(20)
        Do
            Try
                Using client As New TcpClient("127.0.0.1", port)
                    Exit Do
                End Using
            Catch ex As SocketException When Date.Now < until
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    ''' <summary>A port of 127.0.0.1 that nothing listens on.</summary>
    Public Shared Function FreePort() As Integer
        ' Port 0 lets the operating system pick an unused port; stopping the listener releases it
        ' for the caller.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = DirectCast(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Private Shared Function FindRoot() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(folder, "stubs"))
            ' BaseDirectory ends with a separator, and without the TrimEnd GetDirectoryName would
            ' return the same folder and the loop would never climb.
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return folder
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        ' Waiting for exit makes sure the process is gone before Dispose returns.
        server.WaitForExit()
    End Sub
End Class
