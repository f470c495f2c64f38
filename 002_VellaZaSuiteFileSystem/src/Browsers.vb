' Finds installed web browsers on Windows by probing registry values and known install folders,
' and keeps each hit as a Browser entry. Enumerate clears the shared list, then DetectBrowsers
' runs one probe per flag set in a BrowserIds mask. Each probe adds at most one entry, and only
' when the resolved executable exists on disk. A probe tries its sources in turn and stops at the
' first that names an existing file; sources include a browser-specific registry value, a Program
' Files (x86) folder and the App Paths registration read by GetExecutablePath. The Edge probe only
' looks under Windows\SystemApps. Save writes the current list as JSON, and the shared Load reads
' such a file back into a plain list.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.IO
Imports System.Security.AccessControl
Imports System.Xml.Serialization
Imports Microsoft.Win32
Imports VellaZa.Suite.FileSystem.ExtensionMethods

Public Class Browsers

    ''' <summary>
    ''' Filled only by the detection methods and emptied at the start of Enumerate. List wraps this
    ''' same instance, so a collection obtained earlier shows later changes.
    ''' </summary>
    Private _list As New List(Of Browser)

#Region " Properties "

    ''' <summary>
    ''' Contains a list of detected browsers on this system.
    ''' </summary>
    Public ReadOnly Property List As ObjectModel.ReadOnlyCollection(Of Browser)
        Get
            Return _list.AsReadOnly
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Represents a browser.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class Browser
        Private _name As String = ""
        Friend _image As Image
        Private _type As BrowserIds = BrowserIds.Unknown
        Private _version As Version
        Private _path As String

        ''' <summary>
        ''' The type decides the display name and the icon resource. Any value other than the five
        ''' single browser flags gets the "&lt;unknown&gt;" name and the question-mark image; this
        ''' includes Unknown and a combination such as All. Version may be Nothing, as most
        ''' detectors pass it.
        ''' </summary>
        Public Sub New(type As BrowserIds, version As Version, path As String)
            _type = type
            _image = Image
            _version = version
            _path = path

            Select Case _type
                Case BrowserIds.Chrome
                    _name = "Chrome"
                    _image = My.Resources._16_Chrome
                Case BrowserIds.Firefox
                    _name = "Firefox"
                    _image = My.Resources._16_Firefox
                Case BrowserIds.InternetExplorer
                    _name = "Internet Explorer"
                    _image = My.Resources._16_InternetExplorer
                Case BrowserIds.Opera
                    _name = "Opera"
                    _image = My.Resources._16_Opera
                Case BrowserIds.MicrosoftEdge
                    _name = "Microsoft Edge"
                    _image = My.Resources._16_MicrosoftEdge
                Case Else
                    _name = "<unknown>"
                    _image = My.Resources.symbol_questionmark_faded
            End Select
        End Sub

        ''' <summary>
        ''' Leaves Name empty, Type Unknown, and Image, Version and Path Nothing. The image is only
        ''' chosen by the other constructor, so an instance built here has no image unless the
        ''' Friend field is set.
        ''' </summary>
        Public Sub New()
            ' For Serialization
        End Sub

        ''' <summary>
        ''' Gets or sets the name of the browser.
        ''' </summary>
        <Category("")>
        <Description("")>
        <DefaultValue("")>
        <Browsable(True)>
        <XmlAttribute()>
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the image of the browser.
        ''' </summary>
        <Category("")>
        <Description("")>
        <DefaultValue(GetType(Image), Nothing)>
        <Browsable(True)>
        Public ReadOnly Property Image As Image
            Get
                Return _image
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets type of this browser.
        ''' </summary>
        <Category("")>
        <Description("")>
        <DefaultValue(GetType(BrowserIds), "Unknown")>
        <Browsable(True)>
        <XmlAttribute()>
        Public Property Type As BrowserIds
            Get
                Return _type
            End Get
            Set(value As BrowserIds)
                _type = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or set the version of the browser.
        ''' </summary>
        <Category("")>
        <Description("")>
        <DefaultValue(GetType(Version), "0,0,0,0")>
        <Browsable(True)>
        Public Property Version As Version
            Get
                Return _version
            End Get
            Set(value As Version)
                _version = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the path to the executable file of the browser.
        ''' </summary>
        <Category("")>
        <Description("")>
        <DefaultValue(GetType(String), Nothing)>
        <Browsable(True)>
        <XmlAttribute()>
        Public Property Path As String
            Get
                Return _path
            End Get
            Set(value As String)
                _path = value
            End Set
        End Property

        ''' <summary>
        ''' Falls back to the type name when Name is Nothing or empty, which is the case right after
        ''' the parameterless constructor.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Name IsNot Nothing AndAlso Name.Length > 0 Then
                Return Name
            End If
            Return MyBase.ToString()
        End Function

    End Class

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Scans this system for browsers.
    ''' </summary>
    ''' <param name="searchFor">The browser information file or files to search for.</param>
    Public Function Enumerate(Optional searchFor As BrowserIds = BrowserIds.All) As Integer
        ' Clearing first means each call reflects only the current scan. The return value is the
        ' number of entries found, 0 when searchFor is None.
        _list.Clear()

        DetectBrowsers(searchFor)

        Return List.Count
    End Function

    ''' <summary>
    ''' Loads a list of browsers.
    ''' </summary>
    ''' <param name="fileName">The full path and filename of the file to load.</param>
    Public Shared Function Load(fileName As String) As List(Of Browser)
        ' An empty string is rejected with the same ArgumentNullException as Nothing.
        If fileName Is Nothing OrElse fileName.Length = 0 Then Throw New ArgumentNullException("fileName", "The fileName parameter must contain the full path and filename of the Browsers object file to load.")

        ' Returns a plain list rather than a Browsers instance, so loaded entries do not replace
        ' the list that Enumerate fills.
        Return IO.File.Serializer.LoadJson(Of List(Of Browser))(fileName, IO.File.Serializer.SerializerOptions.None)
    End Function

    ''' <summary>
    ''' Saves the list of browsers.
    ''' </summary>
    ''' <param name="fileName">The full path and filename to save the Browsers object under.</param>
    Public Sub Save(fileName As String)
        If fileName Is Nothing OrElse fileName.Length = 0 Then Throw New ArgumentNullException("fileName", "The fileName parameter must contain the full path and filename to save the Browsers object under.")

        ' Writes the read-only view of the current detection results, so calling Save before any
        ' Enumerate serializes an empty collection.
        IO.File.Serializer.SaveJson(List, fileName, IO.File.Serializer.SerializerOptions.None)
    End Sub

    ''' <summary>
    ''' Single browsers are distinct bits so they can be combined. Unknown and None share 0, and All
    ''' is 31, the union of the five flags (1+2+4+8+16).
    ''' </summary>
    <Flags()>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum BrowserIds As Integer
        ''' <summary>
        ''' Unknown browser.
        ''' </summary>
        Unknown = 0
        ''' <summary>
        ''' No browser.
        ''' </summary>
        None = 0
        ''' <summary>
        ''' Internet Explore
        ''' </summary>
        InternetExplorer = 1
        ''' <summary>
        ''' Mozilla Firefox
        ''' </summary>
        Firefox = 2
        ''' <summary>
        ''' Google Chrome
        ''' </summary>
        Chrome = 4
        ''' <summary>
        ''' Opera
        ''' </summary>
        Opera = 8
        ''' <summary>
        ''' Microsole Edge
        ''' </summary>
        MicrosoftEdge = 16
        ''' <summary>
        ''' All browsers.
        ''' </summary>
        All = Firefox Or Chrome Or Opera Or InternetExplorer Or MicrosoftEdge
    End Enum

#Region " Detect_Browsers "

    ''' <summary>
    ''' Checks run in a fixed order (Internet Explorer, Firefox, Opera, Chrome, Microsoft Edge),
    ''' which sets the order of the list. A value of 0 searches nothing.
    ''' </summary>
    Private Sub DetectBrowsers(searchFor As BrowserIds)
        If searchFor <> BrowserIds.None Then
            ' Each test masks one bit. With searchFor = Firefox Or Chrome (6), only the Firefox
            ' and Chrome probes run, in that order.
            If (searchFor And BrowserIds.InternetExplorer) = BrowserIds.InternetExplorer Then Call DetectBrowser_InternetExplorer()
            If (searchFor And BrowserIds.Firefox) = BrowserIds.Firefox Then Call DetectBrowser_Firefox()
            If (searchFor And BrowserIds.Opera) = BrowserIds.Opera Then Call DetectBrowser_Opera()
            If (searchFor And BrowserIds.Chrome) = BrowserIds.Chrome Then Call DetectBrowser_Chrome()
            If (searchFor And BrowserIds.MicrosoftEdge) = BrowserIds.MicrosoftEdge Then Call DetectBrowser_MicrosoftEdge()
        End If
    End Sub

    Private Sub DetectBrowser_InternetExplorer()
        ' Looks for iexplore.exe under the 32-bit Program Files folder first, then falls back to
        ' its App Paths registration.
        Dim exe As String = Global.System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), "Internet Explorer\iexplore.exe")

        Dim GotExe As Boolean = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        If GotExe = False Then
            exe = Me.GetExecutablePath("iexplore.exe")
            GotExe = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        End If
        If GotExe = True Then _list.Add(New Browser(BrowserIds.InternetExplorer, Nothing, exe))
    End Sub

    Private Sub DetectBrowser_Firefox()
        Dim ver As String
        Dim exe As String = Nothing
        ' On a 64-bit OS the Mozilla keys of 32-bit installs live under the Wow6432Node redirect,
        ' so that branch is read directly.
        Dim reg As String = If(Environment.Is64BitOperatingSystem, "SOFTWARE\Wow6432Node\Mozilla", "SOFTWARE\Mozilla")

        ' A Nothing value name reads the default value of the Mozilla Firefox key. That value is
        ' taken as a version string and spliced into the next key name: a value V leads to the key
        ' "Mozilla Firefox V\bin" and its PathToExe value.
        ver = Me.GetKeyValue(Registry.LocalMachine, reg & "\Mozilla Firefox", Nothing)
        If ver.IsNotEmpty Then exe = Me.GetKeyValue(Registry.LocalMachine, reg & "\Mozilla Firefox " & ver & "\bin", "PathToExe")

        ' An empty or stale registry path falls through to the fixed install folder and then to
        ' App Paths.
        Dim GotExe As Boolean = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        If GotExe = False Then
            exe = Global.System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), "Mozilla Firefox\firefox.exe")
            GotExe = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        End If
        If GotExe = False Then
            exe = Me.GetExecutablePath("firefox.exe")
            GotExe = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        End If
        If GotExe = True Then _list.Add(New Browser(BrowserIds.Firefox, Nothing, exe))
    End Sub

    Private Sub DetectBrowser_Opera()
        Dim exe As String = Nothing

        ' Tries the v2, v3 and v4 command-line values in that order and keeps the first non-empty
        ' one. These values hold a command line rather than a bare path.
        exe = Me.GetKeyValue(Registry.CurrentUser, "Software\Opera Software\", "Last CommandLine v2")
        If exe.IsEmpty Then exe = Me.GetKeyValue(Registry.CurrentUser, "Software\Opera Software\", "Last CommandLine v3")
        If exe.IsEmpty Then exe = Me.GetKeyValue(Registry.CurrentUser, "Software\Opera Software\", "Last CommandLine v4")
        If exe IsNot Nothing AndAlso exe.Length > 0 Then
            ' Cuts the text after the first ".exe" only when more than one character follows it.
            ' For C:\o.exe -a (length 11) the match is at 4, 8 < 10 holds, and the result is
            ' C:\o.exe.
            If exe.ToLower.Contains(".exe") Then
                Dim i As Integer = exe.ToLower.IndexOf(".exe", StringComparison.InvariantCultureIgnoreCase)
                If i >= 0 AndAlso i + 4 < exe.Length - 1 Then exe = exe.Substring(0, i + 4)
            End If
        End If

        Dim GotExe As Boolean = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        If GotExe = False Then
            exe = Global.System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), "Opera\opera.exe")
            GotExe = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        End If
        If GotExe = False Then
            exe = Me.GetExecutablePath("opera.exe")
            GotExe = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        End If
        If GotExe = True Then _list.Add(New Browser(BrowserIds.Opera, Nothing, exe))
    End Sub

    Private Sub DetectBrowser_Chrome()
        Dim exe As String = Nothing
        Dim GotExe As Boolean
        Dim chromeVersion As Version = Nothing

        ' The per-user uninstall entry gives the install folder and, in a separate value, the
        ' version; the folder is joined with chrome.exe.
        exe = Me.GetKeyValue(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Uninstall\Google Chrome", "InstallLocation")
        If exe IsNot Nothing AndAlso exe.Length > 0 Then
            exe = Global.System.IO.Path.Combine(exe, "chrome.exe")

            Dim s As String = Me.GetKeyValue(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Uninstall\Google Chrome", "Version")
            If s.IsNotEmpty Then
                ' A version string that does not parse leaves chromeVersion Nothing. A parsed
                ' version is kept even when the path later comes from App Paths.
                Version.TryParse(s, chromeVersion)
            End If

            GotExe = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        End If
        ' GotExe keeps its default False when no install location was found, so App Paths is the
        ' only fallback; there is no Program Files check for Chrome.
        If GotExe = False Then
            exe = Me.GetExecutablePath("chrome.exe")
            GotExe = (exe.IsNotEmpty AndAlso IO.File.Exists(exe))
        End If
        If GotExe = True Then _list.Add(New Browser(BrowserIds.Chrome, chromeVersion, exe))
    End Sub

    Private Sub DetectBrowser_MicrosoftEdge()
        ' Takes the first folder whose name starts with Spartan_ directly under Windows\SystemApps
        ' and expects spartan_edge.exe inside it; no registry value is read.
        Dim l As List(Of String) = IO.Directory.GetDirectories(Global.System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Windows), "SystemApps"), True, "Spartan_*", SearchOption.TopDirectoryOnly)
        ' No matching folder leaves the list unchanged.
        If l Is Nothing OrElse l.Count = 0 Then Exit Sub
        Dim exe As String = Global.System.IO.Path.Combine(l(0), "spartan_edge.exe")
        If IO.File.Exists(exe) = True Then
            _list.Add(New Browser(BrowserIds.MicrosoftEdge, Nothing, exe))
        End If
    End Sub

#End Region

#Region " Registry "

    ''' <summary>
    ''' Reads the default value of the App Paths key for the given file name, where Windows keeps
    ''' the full executable path. A missing key, or any exception while opening or reading it,
    ''' yields Nothing.
    ''' </summary>
    Private Function GetExecutablePath(executableFileName As String) As String
        If executableFileName Is Nothing OrElse executableFileName.Length = 0 Then Return Nothing

        Try
            Dim e As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\" & executableFileName, RegistryKeyPermissionCheck.ReadSubTree, RegistryRights.ExecuteKey)
            If e IsNot Nothing Then
                Dim q As String = CStr(e.GetValue(""))
                e.Close()
                Return q
            End If
        Catch ex As Exception

        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same pattern as GetExecutablePath for any hive, subkey and value name. A Nothing
    ''' value name reads the key's default value. A missing path, key or value, or any exception,
    ''' gives Nothing.
    ''' </summary>
    Private Function GetKeyValue(hive As RegistryKey, path As String, key As String) As String
        If path Is Nothing OrElse path.Length = 0 Then Return Nothing

        Try
            Dim e As RegistryKey = hive.OpenSubKey(path, RegistryKeyPermissionCheck.ReadSubTree, RegistryRights.ExecuteKey)
            If e IsNot Nothing Then
                Dim q As String = CStr(e.GetValue(key))
                e.Close()
                Return q
            End If
        Catch ex As Exception

        End Try

        Return Nothing
    End Function

#End Region

End Class
