Imports System.IO
Imports System.Net

Namespace Utility.Network

    ''' <summary>
    ''' Reports the progress of DownloadFileWithProgress: DownloadStarting once the server has
    ''' answered, then DownloadPercentage with the size of each chunk read.
    ''' </summary>
    Public Class DownloadFileInfo
        ''' <summary>
        ''' Handlers get the live response, so they can read headers such as ContentLength before
        ''' any body bytes arrive. The response is disposed when the Using block in
        ''' DownloadFileWithProgress ends, so a handler should not keep it.
        ''' </summary>
        Public Event DownloadStarting(ByVal url As Uri, ByVal localFileName As String, ByVal webResponse As WebResponse)
        ''' <summary>
        ''' bytesRead is the size of one chunk, at most 8192, not a running total. A handler must
        ''' add the values up itself, for example 8192 + 8192 + 3616 for a 20000-byte file when
        ''' every read fills the buffer.
        ''' </summary>
        Public Event DownloadPercentage(ByVal uri As Uri, ByVal localFileName As String, ByVal bytesRead As Long)

        Friend Sub OnDownloadStarting(ByVal url As Uri, ByVal localFileName As String, ByVal webResponse As WebResponse)
            RaiseEvent DownloadStarting(url, localFileName, webResponse)
        End Sub

        Friend Sub OnDownloadPercentage(ByVal uri As Uri, ByVal localFileName As String, ByVal bytesRead As Long)
            RaiseEvent DownloadPercentage(uri, localFileName, bytesRead)
        End Sub
    End Class

    ''' <summary>
    ''' Options for DownloadFileWithProgress. Timeout goes straight to HttpWebRequest.Timeout, in
    ''' milliseconds. A Referer of "" or Nothing sends no Referer header, because VB treats Nothing
    ''' as equal to "" in the &lt;&gt; test.
    ''' </summary>
    Public Class DownloadFileFlags
        Public Timeout As Integer
        Public Referer As String
        Public UserAgent As String
        Public Overwrite As Boolean

        Sub New(ByVal timeout As Integer, ByVal referer As String, ByVal userAgent As String, ByVal overwrite As Boolean)
            Me.Timeout = timeout
            Me.Referer = referer
            Me.UserAgent = userAgent
            Me.Overwrite = overwrite
        End Sub
    End Class

    Public Module Download

        ''' <summary>
        ''' Downloads url to localFile, reporting through info. On failure returns False with the
        ''' reason in errorText.
        ''' </summary>
        Public Function DownloadFileWithProgress(ByVal url As Uri, ByVal localFile As String, ByVal info As DownloadFileInfo,
                                                 ByVal flags As DownloadFileFlags, ByRef errorText As String) As Boolean
            Try
                ' This check runs before any request, so an existing file with Overwrite off fails
                ' without network traffic. The thrown IOException is caught below and its message
                ' becomes errorText.
                If Not flags.Overwrite AndAlso File.Exists(localFile) Then Throw New IOException($"{localFile} already exists.")
                ' A URI whose scheme does not yield an HttpWebRequest, such as file:, makes
                ' DirectCast throw. The Catch turns that into a False return.
                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
                request.Timeout = flags.Timeout
                request.UserAgent = flags.UserAgent
                If flags.Referer <> "" Then request.Referer = flags.Referer

                ' The target file is opened, and truncated by FileMode.Create, only after
                ' GetResponse succeeds. A refused request therefore leaves any existing file
                ' untouched, while a failure during the read loop leaves the partly written file
                ' behind.
                Using response As WebResponse = request.GetResponse(),
                      input As Stream = response.GetResponseStream(),
                      output As New FileStream(localFile, FileMode.Create)
                    ' Raised after the local file is open and before the first chunk is written.
                    info.OnDownloadStarting(url, localFile, response)
                    Dim buffer(8191) As Byte
                    Dim read As Integer = input.Read(buffer, 0, buffer.Length)
                    While read > 0
                        output.Write(buffer, 0, read)
                        info.OnDownloadPercentage(url, localFile, read)
                        read = input.Read(buffer, 0, buffer.Length)
                    End While
                End Using
                Return True
            Catch ex As Exception
                ' errorText is assigned only on failure; on success it keeps whatever value the
                ' caller passed in.
                errorText = ex.Message
                Return False
            End Try
        End Function

    End Module

End Namespace
