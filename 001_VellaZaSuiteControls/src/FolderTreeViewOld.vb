' Shows the machine's drives and folders as a tree under a single Computer node, filled only when
' nodes are expanded, and keeps a Path in step with the selection. PopulateRoot builds the
' Computer node and one node per ready, non-network drive, each with a dummy child so it can be
' expanded. OnBeforeExpand then calls PopulateNode, which lists a node's subfolders once.
' Selecting a node assigns Path, which raises PathChanged, and then ItemSelected is raised;
' assigning Path from code instead walks the tree through NavigateToPath. The node subclasses add
' no behaviour and act only as type tags that decide which nodes get filled and searched.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Public Class FolderTreeViewOld

    ''' <summary>
    ''' Carries the filesystem path behind a node plus two flags; the control's event overrides cast
    ''' each node they receive to this type, so nodes added from outside must derive from it.
    ''' </summary>
    Public Class BaseNode
        Inherits TreeNode

        Private _IsCustom As Boolean

        ''' <summary>
        ''' When True, expanding the node does not populate it, and selecting it neither changes
        ''' Path nor raises ItemSelected.
        ''' </summary>
        Public Property IsCustom As Boolean
            Get
                Return _IsCustom
            End Get
            Set
                _IsCustom = Value
            End Set
        End Property

        ''' <summary>
        ''' Set by PopulateNode only after a complete listing, so later expansions keep the existing
        ''' children; being Friend lets the enclosing control set it while IsPopulated stays
        ''' read-only.
        ''' </summary>
        Friend _isPopulated As Boolean

        Public ReadOnly Property IsPopulated As Boolean
            Get
                Return _isPopulated
            End Get
        End Property


        Private _Path As String

        Public Property Path As String
            Get
                Return _Path
            End Get
            Set
                _Path = Value
            End Set
        End Property

        Public Sub New(text As String, path As String)
            MyBase.New
            Me.Text = text
            Me.Path = path
        End Sub

        Public Sub New(text As String)
            MyBase.New
            Me.Text = text
        End Sub

        Public Sub New()
            MyBase.New
        End Sub

    End Class

    ''' <summary>
    ''' Type of the single Computer node; OnBeforeExpand ignores it, so its drive children come only
    ''' from PopulateRoot.
    ''' </summary>
    Public Class RootNode
        Inherits BaseNode

        Public Sub New(text As String, path As String)
            MyBase.New(text, path)
        End Sub

        Public Sub New(text As String)
            MyBase.New(text)
        End Sub

        Public Sub New()
            MyBase.New
        End Sub

    End Class

    ''' <summary>
    ''' Only DriveNode and FolderNode are filled on expansion, and NavigateToPath looks for the
    ''' drive holding a path among the Computer node's DriveNode children.
    ''' </summary>
    Public Class DriveNode
        Inherits BaseNode

        Public Sub New(text As String, path As String)
            MyBase.New(text, path)
        End Sub

        Public Sub New(text As String)
            MyBase.New(text)
        End Sub

        Public Sub New()
            MyBase.New
        End Sub

    End Class

    ''' <summary>
    ''' Dummy child that gives a folder with subfolders an expand glyph; it is neither a DriveNode
    ''' nor a FolderNode, so it is never populated and is cleared when its parent is first filled.
    ''' </summary>
    Public Class PlaceholderNode
        Inherits BaseNode

        Public Sub New(path As String)
            MyBase.New
            MyBase.Path = path
        End Sub

        Public Sub New()
            MyBase.New
        End Sub

    End Class

    Public Class FolderNode
        Inherits BaseNode

        Public Sub New(text As String, path As String)
            MyBase.New(text, path)
        End Sub

        Public Sub New(text As String)
            MyBase.New(text)
        End Sub

        Public Sub New()
            MyBase.New
        End Sub

    End Class

#Region "Themed ExplorerTreeView Images"

    ''' <summary>
    ''' Keys under which the constructor registers images; the literal keys used throughout the
    ''' class match these values.
    ''' </summary>
    <XmlType("FolderTreeView.ImageKeys")>
    Public Class ImageKeys
        Public Const Computer As String = "_workstation"
        Public Const Drive As String = "_drive"
        Public Const DriveSystem As String = "_drive_system"
        Public Const DriveNetwork As String = "_drive_network"
        Public Const CdRom As String = "_cd"
        Public Const Ram As String = "_ram"
        Public Const Removable As String = "_removable"
        Public Const FolderClosed As String = "_folder_closed"
        Public Const FolderOpened As String = "_folder_opened"
        Public Const Blank As String = "_blank"
    End Class

#End Region

#Region "Event Classes"

    Public Class ItemSelectedEventArgs
        Inherits EventArgs

        Public Property Node As BaseNode

        Public Sub New(node As BaseNode)
            MyBase.New
            Me.Node = node
        End Sub

    End Class

    Public Class PathChangedEventArgs
        Inherits EventArgs

        Public Property OldPath As String
        Public Property NewPath As String

        Public Sub New(oldPath As String, newPath As String)
            MyBase.New
            _OldPath = oldPath
            _NewPath = newPath
        End Sub

    End Class

#End Region

#Region "Event Declarations"

    ''' <summary>
    ''' Raised after Path has been updated for a selected node, and never for custom nodes.
    ''' </summary>
    Public Event ItemSelected(sender As Object, e As ItemSelectedEventArgs)
    Public Event PathChanged(sender As Object, e As PathChangedEventArgs)

#End Region

    'Indicates the drive where the operating system is installed
    Private SystemDrive As String

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private imlImageList As ImageList

    Public Sub New()
        MyBase.New
        Me.InitializeComponent
        If Not Me.DesignMode Then
            'Determine drive where system directory resides
            Try
                ' GetPathRoot gives the same form as DriveInfo.Name, e.g. "C:\", so PopulateRoot
                ' can compare them directly; if this fails SystemDrive stays Nothing and every
                ' fixed drive gets the plain drive icon.
                SystemDrive = System.IO.Path.GetPathRoot(Environment.SystemDirectory)
            Catch exc As Exception
            End Try
            'Initialize node height
            Me.ItemHeight = 18
            'Initialize custom image list
            imlImageList = New ImageList With {
                .ColorDepth = ColorDepth.Depth32Bit,
                .ImageSize = New Drawing.Size(16, 16)
            }
            ' The keys added below must match ImageKeys and the literals in PopulateRoot and
            ' PopulateNode, or nodes show no image.
            Me.ImageList = imlImageList
            imlImageList.Images.Add("_blank", Utility.Image.GetTransparentImage(16, 16))
            imlImageList.Images.Add("_workstation", My.Resources.workstation)
            imlImageList.Images.Add("_drive", My.Resources.hard_drive)
            imlImageList.Images.Add("_drive_system", My.Resources.hard_drive_system)
            imlImageList.Images.Add("_drive_network", My.Resources.hard_drive_network)
            imlImageList.Images.Add("_cd", My.Resources.cd)
            imlImageList.Images.Add("_ram", My.Resources.cpu)
            imlImageList.Images.Add("_removable", My.Resources.memorystick)
            imlImageList.Images.Add("_folder_closed", My.Resources.folder_closed)
            imlImageList.Images.Add("_folder_opened", My.Resources.folder)
        End If
    End Sub

#Region "Local Variables"

    Private _directory As String = ""
    Private _includeNonReadyDrives As Boolean
    Private _path As String = Nothing

#End Region

#Region "Properties"

    <Category("")>
    <DefaultValue("")>
    <Description("")>
    <Browsable(True)>
    Public Property Directory As String
        Get
            Return _directory
        End Get
        Set
            ' Any assignment rebuilds the whole tree, dropping every expanded and populated node.
            _directory = value
            PopulateRoot()
        End Set
    End Property

    <Category("")>
    <DefaultValue(False)>
    <Description("")>
    <Browsable(True)>
    Public Property IncludeNonReadyDrives As Boolean
        Get
            Return _includeNonReadyDrives
        End Get
        Set
            ' Rebuilds the tree so the new setting applies to the drive list at once.
            _includeNonReadyDrives = Value
            PopulateRoot
        End Set
    End Property

    <Category("")>
    <Description("")>
    <Browsable(True)>
    Public Property Path As String
        Get
            ' The getter reports the selected node's path, not the last value assigned. Assigning
            ' a new Path selects its node, or the deepest folder of it that is found.
            If SelectedBaseNode IsNot Nothing Then
                Return SelectedBaseNode.Path
            Else
                Return Nothing
            End If
        End Get
        Set
            ' VB string comparison treats Nothing and "" as equal, so changing between them raises
            ' no event and navigates nowhere.
            If _path <> value Then
                Dim oldPath As String = _path
                _path = value
                ' The event fires before navigation, so handlers run while the previous node is
                ' still selected.
                RaiseEvent PathChanged(Me, New PathChangedEventArgs(oldPath, _path))
                ' A click sets the selected node's own path, which needs no navigation.
                If SelectedBaseNode Is Nothing OrElse SelectedBaseNode.Path <> value Then NavigateToPath()
            Else
                _path = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the selection typed as BaseNode, or Nothing when no node is selected; the Path
    ''' getter reads through it.
    ''' </summary>
    Public ReadOnly Property SelectedBaseNode As BaseNode
        Get
            If Not Me.SelectedNode Is Nothing Then
                Return CType(Me.SelectedNode, BaseNode)
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

#Region "Overridden Methods"

    Protected Overrides Sub OnBeforeExpand(e As TreeViewCancelEventArgs)
        MyBase.OnBeforeExpand(e)
        ' Custom nodes keep whatever children they were given; RootNode and PlaceholderNode are
        ' never filled here.
        If Not CType(e.Node, BaseNode).IsCustom Then
            If TypeOf (e.Node) Is DriveNode OrElse TypeOf (e.Node) Is FolderNode Then
                PopulateNode(e)
            End If
        End If
    End Sub

    Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
        MyBase.OnAfterSelect(e)
        If Not CType(e.Node, BaseNode).IsCustom Then
            ' Assigning Path here raises PathChanged but skips navigation, since the selected node
            ' already has that path; ItemSelected therefore always follows PathChanged.
            Me.Path = SelectedBaseNode.Path
            RaiseEvent ItemSelected(Me, New ItemSelectedEventArgs(CType(e.Node, BaseNode)))
        End If
    End Sub

#End Region

#Region "Custom Methods"

    Public Sub PopulateRoot()
        Dim ImageName As String
        If Not Me.DesignMode Then
            ' BeginUpdate suspends repainting while the tree is cleared and rebuilt, and EndUpdate
            ' redraws it once.
            Me.BeginUpdate
            Me.Nodes.Clear
            ' The Computer node joins the tree only after all its drive nodes are attached.
            Dim computerNode As New RootNode("Computer") With {.ImageKey = "_workstation"}
            computerNode.SelectedImageKey = computerNode.ImageKey
            Dim drive As DriveInfo
            drive = Nothing
            For Each drive In DriveInfo.GetDrives()
                ' Network drives get no node at all.
                If drive.DriveType <> DriveType.Network Then
                    Select Case drive.DriveType
                        Case DriveType.CDRom
                            ImageName = "_cd"
                            Exit Select
                        Case DriveType.Network
                            ImageName = "_drive_network"
                            Exit Select
                        Case DriveType.Ram
                            ImageName = "_ram"
                            Exit Select
                        Case DriveType.Removable
                            ImageName = "_removable"
                            Exit Select
                        Case Else
                            'Make sure we set the correct icon for the drive
                            'where system directory is located
                            If drive.Name <> SystemDrive Then
                                ImageName = "_drive"
                            Else
                                ImageName = "_drive_system"
                            End If
                    End Select
                    Dim newDriveNode As DriveNode = Nothing
                    ' Only drives reporting IsReady get a node; VolumeLabel is read only for
                    ' those.
                    If drive.IsReady Then
                        ' For example, label "Data" on root "D:\" gives the text "Data (D:)" and
                        ' the Path "D:\".
                        newDriveNode = New DriveNode(drive.VolumeLabel & " (" & drive.RootDirectory.Name.Replace("\", "") & ")", drive.RootDirectory.Name)
                        newDriveNode.ImageKey = ImageName
                        newDriveNode.SelectedImageKey = ImageName
                        ' A plain BaseNode child makes the drive expandable; PopulateNode clears
                        ' it on the first expansion.
                        newDriveNode.Nodes.Add(New BaseNode)
                    ElseIf _includeNonReadyDrives Then
                    End If
                    If newDriveNode IsNot Nothing Then computerNode.Nodes.Add(newDriveNode)
                End If
            Next
            Me.Nodes.Add(computerNode)
            Me.EndUpdate
        End If
    End Sub

    ''' <summary>
    ''' Fills a drive or folder node with one FolderNode per immediate subdirectory, at most once
    ''' per node.
    ''' </summary>
    Private Sub PopulateNode(ByRef e As TreeViewCancelEventArgs)
        Dim node As BaseNode
        node = CType(e.Node, BaseNode)
        ' Already filled nodes keep their children, so later changes on disk show only after the
        ' tree is rebuilt.
        If node.IsPopulated Then Exit Sub
        ' Removes the dummy child from PopulateRoot or the PlaceholderNode added for this folder
        ' by its parent's listing.
        node.Nodes.Clear
        Dim digInfo As DirectoryInfo
        digInfo = New DirectoryInfo(node.Path)
        Dim childDirectoryCollection As IEnumerable(Of DirectoryInfo)
        Dim childDirectory As DirectoryInfo
        Try
            childDirectoryCollection = digInfo.EnumerateDirectories("*.*", SearchOption.TopDirectoryOnly)
        Catch exc As DirectoryNotFoundException
            ' The folder no longer exists, so its node is dropped; DirectoryNotFoundException
            ' derives from IOException, so this catch must come before the next one.
            node.Remove
            Exit Sub
        Catch exc As IOException
            ' Other I/O errors leave the node empty and unmarked, so expanding it again retries
            ' the listing.
            Exit Sub
        Catch exc As Exception
            ' Any other failure likewise leaves the node empty and unmarked.
            node.Nodes.Clear
            Exit Sub
        End Try
        If Not childDirectoryCollection Is Nothing Then
            For Each childDirectory In childDirectoryCollection
                Dim childNode As New FolderNode(Utility.Path.GetLastPath(childDirectory.Name), childDirectory.FullName) With {
                    .ImageKey = "_folder_closed"
                }
                childNode.SelectedImageKey = "_folder_closed"
                'Set special colors to certain file types
                If (childDirectory.Attributes And FileAttributes.Compressed) = FileAttributes.Compressed Then
                    childNode.ForeColor = Drawing.Color.Blue
                End If
                If (childDirectory.Attributes And FileAttributes.Encrypted) = FileAttributes.Encrypted Then
                    childNode.ForeColor = Drawing.Color.Green
                End If
                If (childDirectory.Attributes And FileAttributes.System) = FileAttributes.System Then
                    childNode.ForeColor = Drawing.Color.Red
                End If
                ' The checks run in order and each later one overwrites the colour, so Hidden wins
                ' over System, Encrypted and Compressed; a hidden system folder is drawn DimGray.
                If (childDirectory.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                    childNode.ForeColor = Drawing.Color.DimGray
                End If
                ' Only folders the helper reports as having subfolders get a PlaceholderNode, and
                ' with it an expand glyph.
                If Utility.Path.ContainsDirectories(childDirectory.FullName) Then
                    childNode.Nodes.Add(New PlaceholderNode(childDirectory.FullName))
                End If
                node.Nodes.Add(childNode)
            Next
        End If
        ' Marked only after the loop finishes; every early exit above leaves the flag False.
        node._isPopulated = True
    End Sub

    ''' <summary>
    ''' Looks up an image registered by the constructor; an unknown key returns Nothing.
    ''' </summary>
    Public Function GetImage(imageKey As String) As Image
        If imlImageList.Images.ContainsKey(imageKey) Then
            Return imlImageList.Images(imageKey)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Selects the node of the assigned path, expanding the Computer node, the drive holding it
    ''' and each folder on the way.
    ''' </summary>
    Private Sub NavigateToPath()
        ' With no path there is nothing to select, so the current selection is kept.
        If String.IsNullOrEmpty(_path) Then Exit Sub
        ' The tree is built on demand when navigation runs before any population.
        If Me.Nodes.Count = 0 Then PopulateRoot()
        Dim node As BaseNode = CType(Me.Nodes(0), BaseNode)
        ' Expanding the Computer node fills nothing, since its drive children already exist.
        node.Expand()
        ' The longest drive root that starts the path holds it, e.g. "/tmp/" before "/".
        Dim drive As DriveNode = node.Nodes.OfType(Of DriveNode)().Where(Function(d) _path.StartsWith(d.Path, StringComparison.OrdinalIgnoreCase)).OrderByDescending(Function(d) d.Path.Length).FirstOrDefault()
        ' A path on no listed drive, such as one on a network drive, leaves the selection
        ' unchanged.
        If drive Is Nothing Then Exit Sub
        node = drive
        ' The rest after the drive root is split on both separators, e.g. "C:\Data\Logs" on drive
        ' "C:\" yields "Data" then "Logs"; each Expand fills the current node through
        ' OnBeforeExpand before its children are searched by their displayed text.
        For Each name As String In _path.Substring(drive.Path.Length).Split({"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
            node.Expand()
            Dim child As FolderNode = node.Nodes.OfType(Of FolderNode)().FirstOrDefault(Function(f) String.Equals(f.Text, name, StringComparison.OrdinalIgnoreCase))
            ' A segment with no matching folder ends the walk, so the deepest folder found is
            ' selected.
            If child Is Nothing Then Exit For
            node = child
        Next
        ' When the control raises AfterSelect for this node, OnAfterSelect assigns Path the node's
        ' own path; after a partial match that differs from the assigned path and raises
        ' PathChanged again.
        Me.SelectedNode = node
        node.Expand()
    End Sub


#End Region

End Class
