Imports System.ComponentModel
Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports VellaZa.Update.Utility
Imports VellaZa.Update.Utility.Network
Imports System.IO

Namespace Forms

    Friend Class Main
        Inherits Form

#Region " Globals "
        ''' <summary>
        ''' Supplies the product name, ID, website, URLs and the ProvideDirectDownloadLink and
        ''' IsInstaller flags that steer every handler below.
        ''' </summary>
        Private currentUpdater As Updater
        ''' <summary>
        ''' WithEvents makes the DownloadStarting and DownloadPercentage handlers attach to
        ''' whichever instance is assigned here.
        ''' </summary>
        Private WithEvents downloadInfo As DownloadFileInfo
        ''' <summary>
        ''' Target path of the download, either the temp .exe or the zip path the user chose; read
        ''' by the worker and again when launching the installer.
        ''' </summary>
        Private DownloadedInstaller As String
        ''' <summary>
        ''' Handed to DownloadFileWithProgress on the worker thread and shown in the status text
        ''' when a download fails.
        ''' </summary>
        Private DownloadError As String = ""
#End Region

#Region " Constructor "
        Sub New(ByRef updater As Updater)
            InitializeComponent()
            Me.currentUpdater = updater
        End Sub
#End Region

#Region " Form Events "
        Private Sub Main_Load(ByVal sender As Object, ByVal e As EventArgs) _
            Handles Me.Load

            ' Without a direct link the download button is relabelled and only opens the product
            ' website.
            If Not currentUpdater.ProvideDirectDownloadLink Then cmdDownload.Text = "Website"

            graTop.Body = String.Format("An update is available for {0}. The change log is detailed below.",
                                        currentUpdater.ProductName)
            txtChangelog.Text = $"Please wait while the change log is being downloaded from the {currentUpdater.ProductName} servers..."


            'Download the change log via a timer because it gives a chance for the form to display.
            tmrDownloadChangelog.Enabled = True

        End Sub

        Private Sub cmdDownload_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles cmdDownload.Click

            ' The website branch skips downloading entirely.
            If Not currentUpdater.ProvideDirectDownloadLink Then
                Status("Website link has been sent to your browser.")
                LaunchBrowser(currentUpdater.ProductWebsite, "")
                Return
            End If

            ' Install
            If currentUpdater.IsInstaller Then
                ' Installers go to the temp folder under the product ID, e.g. an ID of "abc" gives
                ' abc.exe in Path.GetTempPath().
                DownloadedInstaller = Path.Combine(Path.GetTempPath(), $"{currentUpdater.ProductId}.exe")
            Else

                ' Using SaveFileDialog gives the user the ability to save where
                ' they want.
                Dim sfdSaveZip As New SaveFileDialog With {
                    .Title = String.Format("Save the new version of {0}...", currentUpdater.ProductName),
                    .FileName = String.Format("{0}.zip", currentUpdater.ProductName)
                }

                ' Cancelling returns with the button still enabled and no download started.
                If sfdSaveZip.ShowDialog(Me) = DialogResult.OK Then
                    DownloadedInstaller = sfdSaveZip.FileName
                Else
                    Return
                End If
            End If

            ' Disabled so a second click cannot call RunWorkerAsync while the worker is busy,
            ' which throws InvalidOperationException.
            cmdDownload.Enabled = False

            ' A fresh instance per download, so the WithEvents handlers follow the current
            ' download.
            downloadInfo = New DownloadFileInfo
            bkgWorker.RunWorkerAsync()

        End Sub


        Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) _
                                    Handles cmdClose.Click
            Close()
        End Sub

        Private Sub bkgWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) _
                Handles bkgWorker.DoWork
            Dim downloadFlags As DownloadFileFlags =
                         New DownloadFileFlags(5000, "", "VellaZa.Update", True)

            ' ReportProgress doubles as a message code for the UI thread: 100 means success, 50
            ' failure, -1 carries the web response at start and 0 carries a byte count; it needs
            ' WorkerReportsProgress enabled on bkgWorker.
            If DownloadFileWithProgress(New Uri(currentUpdater.DownloadUrl), DownloadedInstaller, downloadInfo, downloadFlags, DownloadError) Then
                bkgWorker.ReportProgress(100)
            Else
                bkgWorker.ReportProgress(50)
            End If
        End Sub

        Private Sub bkgWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) _
                Handles bkgWorker.ProgressChanged
            ' ProgressChanged runs on the UI thread, so controls can be touched here; 100 and 50
            ' are tested before UserState because those reports carry no state.
            If e.ProgressPercentage = 100 Then

                Status("Download complete.")
                prgDownload.Visible = False
                prgDownload.Refresh()
                cmdDownload.Enabled = True

                ' Only installers are run, by passing the downloaded path to LaunchBrowser, after
                ' which the form closes; a zip is just left where the user saved it.
                If currentUpdater.IsInstaller Then
                    Status("Launching...")
                    LaunchBrowser(DownloadedInstaller, $"There was an error running the installer for {currentUpdater.ProductName}.")
                    Me.Close()
                End If

            ElseIf e.ProgressPercentage = 50 Then
                prgDownload.Visible = False
                cmdDownload.Enabled = True

                Status(String.Format("Download failed: {0}", DownloadError))

            ElseIf TypeOf e.UserState Is HttpWebResponse Then
                prgDownload.Value = 0
                ' A ContentLength of -1, meaning unknown, or 0 switches the bar to marquee since
                ' no maximum can be set.
                If DirectCast(e.UserState, HttpWebResponse).ContentLength > 0 Then
                    prgDownload.Style = ProgressBarStyle.Continuous
                    prgDownload.Maximum = CInt(DirectCast(e.UserState, HttpWebResponse).ContentLength)
                Else
                    prgDownload.Style = ProgressBarStyle.Marquee
                    prgDownload.Maximum = 0
                End If

                prgDownload.Visible = True
            Else
                ' Each reported value is added to the bar, so it fills when the reports sum to
                ' ContentLength, e.g. reports of 400 and 600 fill a 1000-byte download; marquee
                ' bars ignore them.
                Dim bytes As Long = DirectCast(e.UserState, Long)
                If Not prgDownload.Style = ProgressBarStyle.Marquee Then _
                    prgDownload.Increment(CInt(bytes))
            End If
        End Sub

        Private Sub bkgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) _
                Handles bkgWorker.RunWorkerCompleted
        End Sub

        Private Sub DownloadChangelog()
            ' A background thread does not keep the process alive if the form closes while the
            ' change log is still downloading.
            threadDownloadChangelog = New Thread(New ThreadStart(AddressOf doDownloadChangelog))
            With threadDownloadChangelog
                .Name = "Download Changelog"
                .Priority = ThreadPriority.AboveNormal
                .IsBackground = True
                .Start()
            End With
        End Sub
        Private threadDownloadChangelog As Thread


        Private Delegate Sub SetChangelogDelegate(text As String)

        ' Set the Changelog, thread safe
        Private Sub doDownloadChangelog()

            ' TouchUrl runs on this worker thread, so the form stays responsive while the change
            ' log downloads.
            Dim changelog As String = TouchUrl(currentUpdater.ChangelogUrl)
            Try
                ' Controls may only be changed on the UI thread, so the text is posted there with
                ' BeginInvoke; it throws InvalidOperationException once the window handle is gone.
                txtChangelog.BeginInvoke(New SetChangelogDelegate(AddressOf SetChangelog), changelog)
            Catch ex As InvalidOperationException
                ' The window was closed before the change log arrived.
            End Try
        End Sub

        Private Sub SetChangelog(text As String)
            txtChangelog.Text = text
            labStatus.Text = "Changelog downloaded."
        End Sub


        Private Sub tmrDownloadChangelog_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrDownloadChangelog.Tick
            ' The timer is one-shot: disabling it first stops later ticks from starting more
            ' download threads.
            tmrDownloadChangelog.Enabled = False
            DownloadChangelog()
        End Sub

        Private Sub downloadInfo_DownloadStarting(ByVal url As Uri, ByVal localFileName As String, ByVal webResponse As WebResponse) _
                Handles downloadInfo.DownloadStarting
            ' The response rides along as UserState so ProgressChanged can size the bar from its
            ' ContentLength.
            bkgWorker.ReportProgress(-1, webResponse)
        End Sub

        Private Sub downloadInfo_DownloadPercentage(ByVal uri As Uri, ByVal localFileName As String, ByVal bytesRead As Long) _
                Handles downloadInfo.DownloadPercentage
            ' bytesRead is boxed as a Long, which ProgressChanged relies on when it casts
            ' UserState back with DirectCast.
            bkgWorker.ReportProgress(0, bytesRead)
        End Sub

        Private Sub Status(ByVal text As String)
            labStatus.Text = text
            ' Refresh repaints the label at once, so the message shows even when the form closes
            ' or launches something straight afterwards.
            labStatus.Refresh()
        End Sub

#End Region

    End Class

End Namespace
