Imports System.Net

Namespace Utility

    Public Module Web

        ''' <summary>
        ''' Opens a web address, or runs a downloaded file, through the shell. Shows errorMessage
        ''' (or the reason, when it is empty) if that fails.
        ''' </summary>
        Public Sub LaunchBrowser(ByVal target As String, ByVal errorMessage As String)
            Try
                Process.Start(New ProcessStartInfo(target) With {.UseShellExecute = True})
            Catch ex As Exception
                MessageBox.Show(If(errorMessage = "", ex.Message, errorMessage), "Update", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the body of an HTTP GET of url as text, or a readable error text when it cannot be had.
        ''' </summary>
        Public Function TouchUrl(ByVal url As String) As String
            Try
                Using client As New WebClient()
                    Return client.DownloadString(url)
                End Using
            Catch ex As Exception
                Return $"The change log could not be downloaded from {url}: {ex.Message}"
            End Try
        End Function

    End Module

End Namespace
