''' <summary>
''' The update that the calling product offers, read from the command line it starts the updater with:
''' /id:ProductId /name:ProductName /website:Url /download:Url /changelog:Url [/installer] [/direct]
''' </summary>
Friend Class Updater
    Public ProductId As String = ""
    Public ProductName As String = ""
    Public ProductWebsite As String = ""
    Public DownloadUrl As String = ""
    Public ChangelogUrl As String = ""
    Public IsInstaller As Boolean
    Public ProvideDirectDownloadLink As Boolean

    Sub New(ByVal args As String())
        For Each arg As String In args
            Dim pair As String() = arg.TrimStart("/"c, "-"c).Split(New Char() {":"c}, 2)
            Dim value As String = If(pair.Length > 1, pair(1), "")
            Select Case pair(0).ToLowerInvariant()
                Case "id" : ProductId = value
                Case "name" : ProductName = value
                Case "website" : ProductWebsite = value
                Case "download" : DownloadUrl = value
                Case "changelog" : ChangelogUrl = value
                Case "installer" : IsInstaller = True
                Case "direct" : ProvideDirectDownloadLink = True
            End Select
        Next
    End Sub

    <STAThread()>
    Shared Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Application.Run(New Forms.Main(New Updater(args)))
    End Sub
End Class
