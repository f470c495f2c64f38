Imports System.Collections
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing

<System.ComponentModel.Designer(GetType(Design.ListPageDesigner)),
DefaultProperty("Pages")> _
Partial Public Class ListPage

    'private fields
    Private _pages As ListPageItemCollection = Nothing
    Private _selectedPage As ListPageItem
    'properties
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' DesignerSerializationVisibility.Content makes the designer write the items in this
    ''' collection, not a new collection object, so the collection is created here rather than
    ''' assigned.
    ''' </summary>
    <System.ComponentModel.Category(""), System.ComponentModel.Browsable(True), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), System.ComponentModel.Description("")> _
    Public ReadOnly Property Pages() As ListPageItemCollection
        Get
            ' The collection is created on first access. The tree is given the shared
            ' ImageList at the same moment, so the images that Add stores under each page's
            ' key can show in the nodes.
            If Me._pages Is Nothing Then
                Me._pages = New ListPageItemCollection(Me)
                Me.tvwList.ImageList = Me.ImageList
            End If
            Return Me._pages
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedPage() As ListPageItem
        Get
            Return Me._selectedPage
        End Get
        Set(ByVal value As ListPageItem)
            ' The old page's panel is hidden before the new one is shown. Setting Nothing
            ' therefore hides the current page and leaves no panel visible.
            If _selectedPage IsNot Nothing Then
                _selectedPage.Panel.Visible = False
            End If
            If value IsNot Nothing Then
                _selectedPage = value
                value.Panel.Visible = True

                ' All page panels fill the same area, so the selected panel must also be
                ' brought to the top of the z-order.
                value.Panel.BringToFront()
            End If
            _selectedPage = value
        End Set
    End Property

    ''' <summary>
    ''' This reads the field directly and not Pages, so Pages must have been accessed before it
    ''' runs. Every call clears and re-adds all nodes, so adding n pages rebuilds the tree n
    ''' times.
    ''' </summary>
    Public Sub BuildPages()
        Me.tvwList.BeginUpdate()
        'Clear the Nodes in the tvwList TreeView
        Me.tvwList.Nodes.Clear()
        'declare a page object
        Dim page As ListPageItem
        'declare a node object
        Dim node As TreeNode
        'enumerate through the Pages in _pages
        For Each page In Me._pages
            'if the pages TreeNode property is nothing
            'create a new TreeNode with the pages Text property as the initial Text for the node
            'tag the Page object onto the TreeNode.tag so we can easily obtain the selected Page object
            'when the select event fires
            If page.TreeNode Is Nothing Then
                ' A node is created only once per page and reused on later rebuilds. Its Tag
                ' points back to the page so HitTest can map a clicked node to its item.
                node = New TreeNode(page.Text)
                node.Tag = page
                page.TreeNode = node
            End If
            'add the newly created Node to the TreeView
            'the page.node property was created above
            Me.tvwList.Nodes.Add(page.TreeNode)
            ' The key is the image's hash code converted to a string. It must match the key
            ' that ListPageItemCollection.Add used when it stored the image.
            If page.Image IsNot Nothing Then
                'now set the TreeNode.ImageKey to the ListPageItem.Image.GetHashCode()
                'This is the value we saved in the Images collection in the ListPageItemCollection.Add() Method
                'and we use it here to get the image out of the collection
                page.TreeNode.ImageKey = page.Image.GetHashCode
            End If
            'add the ListPageItem Panel to controls collection of the ListPage
            Me.Controls.Add(page.Panel)
        Next
        ' BeginUpdate and EndUpdate must stay paired, or the tree stops repainting.
        Me.tvwList.EndUpdate()
    End Sub

    ''' <summary>
    ''' pt is in tree client coordinates. The result is Nothing when no node lies under the
    ''' point.
    ''' </summary>
    Public Overloads Function HitTest(ByVal pt As Point) As ListPageItem
        Dim node As TreeNode = Me.tvwList.HitTest(pt).Node
        If node IsNot Nothing Then
            Return DirectCast(node.Tag, ListPageItem)
        End If
        Return Nothing
    End Function


    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)


        ' e.Location is relative to this control. It is passed to the tree unchanged, which
        ' works because the tree is docked at the left edge starting at (0,0).
        If Me.DesignMode Then
            Dim page As ListPageItem = Me.HitTest(e.Location)
            If page IsNot Nothing Then
                Dim selsvc As ISelectionService = DirectCast(GetService(GetType(ISelectionService)), ISelectionService)


                ' Selecting the page item itself makes the property grid show that page's
                ' properties, not the whole ListPage.
                Dim components As New ArrayList()
                components.Add(page)
                selsvc.SetSelectedComponents(components)
            End If
        End If

    End Sub


    Private Sub tvwList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwList.MouseDown
        ' A click on empty tree space gives Nothing, which hides the current page.
        Me.SelectedPage = Me.HitTest(e.Location)
    End Sub


End Class


'
' ************************************************************
' * Class --> ListPageItem
' *
' * Purpose --> To represent each Page (TabPage) in the ListPage Container.
' *
' ************************************************************
'
<TypeConverter(GetType(ListPageItemConverter))> _
Public Class ListPageItem
    'private Fields
    Private _text As String = ""
    Private _image As Image
    Private _listPage As ListPage
    Private _panel As Panel
    Private _treeNode As TreeNode

    'Public Constructors
    Public Sub New()
    End Sub
    ''' <summary>
    ''' ListPageItemConverter finds this exact (String) constructor by reflection to emit
    ''' designer code. Changing its signature stops pages from being serialized.
    ''' </summary>
    Public Sub New(ByVal text As String)
        Me._text = text
    End Sub

    'Public Properties
    <Description("Gets or sets the text for this item."), Category("Appearance"), DefaultValue(""), Browsable(True)> _
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property


    <Category("Appearance"), Browsable(True), Description(""), DefaultValue(GetType(Image), Nothing)> _
    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
        End Set
    End Property

    <Category(""),
    Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Description("The ListPage the child ListPageItem belongs to.")> _
    Public Property ListPage() As ListPage
        Get
            Return Me._listPage
        End Get
        Set(ByVal value As ListPage)
            Me._listPage = value
        End Set
    End Property

    ''' <summary>
    ''' Panel is created by ListPageItemCollection.Add and set back to Nothing by Remove. It is
    ''' hidden from serialization because it is rebuilt at run time.
    ''' </summary>
    <Description(""), Category(""), DefaultValue(GetType(Panel), Nothing), Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Panel() As Panel
        Get
            Return Me._panel
        End Get
        Set(ByVal value As Panel)
            Me._panel = value
        End Set
    End Property
    ''' <summary>
    ''' TreeNode is assigned by BuildPages and reused on later rebuilds. Remove clears it.
    ''' </summary>
    <Description(""), Category(""), DefaultValue(GetType(TreeNode), Nothing), Browsable(False), _
            DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property TreeNode() As TreeNode
        Get
            Return _treeNode
        End Get
        Set(ByVal value As TreeNode)
            Me._treeNode = Value
        End Set
    End Property

    'Public Methods
    Public Overrides Function ToString() As String
        Return Me._text
    End Function
End Class

'
' ************************************************************
' * Class --> ListPageItemCollection
' *
' * Purpose --> A list of ListPageItem (Page) objects.
' *
' ************************************************************
'
<Serializable()> _
<System.ComponentModel.Editor(GetType(ListPageItemCollectionEditor), GetType(System.Drawing.Design.UITypeEditor))> _
Public Class ListPageItemCollection
    Inherits CollectionBase

    'private Fields
    Private _owner As ListPage
    Friend Property Owner() As ListPage
        Get
            Return Me._owner
        End Get
        Set(ByVal value As ListPage)
            Me._owner = Value
        End Set
    End Property

    Default Public Overloads Property Item(ByVal index As Integer) As ListPageItem
        Get
            Return CType(Me.List.Item(index), ListPageItem)
        End Get
        Set(ByVal value As ListPageItem)
            Me.List.Item(index) = value
        End Set
    End Property

    'public Constructors
    Public Sub New(ByVal owner As ListPage)
        ' Add and BuildPages both reach the owner, so the collection cannot exist without one.
        If owner Is Nothing Then
            Throw New ArgumentNullException("owner")
        End If
        Me.Owner = owner
    End Sub

    'public Methods
    Public Overloads Function Add(ByVal text As String) As Integer
        Dim item As New ListPageItem(text)
        Return Me.Add(item)
    End Function

    Public Overloads Function Add(ByVal item As ListPageItem) As Integer
        Dim result As Integer = Me.List.Add(item)
        Me.Owner.BuildPages()
        Return result

    End Function

    ''' <summary>
    ''' Runs for Add and for IList.Add, which the collection editor uses. The editor re-adds the
    ''' pages it keeps, so a page that has a panel keeps it.
    ''' </summary>
    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
        Dim item As ListPageItem = CType(value, ListPageItem)
        item.ListPage = Me.Owner
        ' Each page gets its own panel. It starts hidden and is shown only when SelectedPage
        ' is set to this page.
        If item.Panel Is Nothing Then item.Panel = New Panel With {.Dock = DockStyle.Fill, .Visible = False}
        If item.Image IsNot Nothing Then
            ' Pages that share one Image instance share one key, so each image is stored once.
            If Not Me.Owner.ImageList.Images.ContainsKey(item.Image.GetHashCode) Then
                Me.Owner.ImageList.Images.Add(item.Image.GetHashCode, item.Image)
            End If
        End If
    End Sub

    Public Sub AddRange(ByVal pages() As ListPageItem)
        If pages Is Nothing Then
            Throw New ArgumentNullException("pages")
        End If
        For Each page As ListPageItem In pages
            Me.Add(page)
        Next
    End Sub

    Public Sub Remove(ByVal index As Integer)
        ' The valid range is 0 to Count - 1. With 3 pages, index 3 throws.
        If index > Me.Count - 1 OrElse index < 0 Then
            Throw New IndexOutOfRangeException()
        End If
        Dim page As ListPageItem = DirectCast(Me.List.Item(index), ListPageItem)
        ' A selected page is hidden and let go first, as its panel is about to be cleared.
        If Me.Owner.SelectedPage Is page Then Me.Owner.SelectedPage = Nothing
        ' The page's links to the owner, node and panel are cleared before it leaves the list.
        page.ListPage = Nothing
        page.TreeNode = Nothing
        page.Panel = Nothing
        Me.List.Remove(page)
        ' The tree is rebuilt so that the removed page's node goes with it.
        Me.Owner.BuildPages()
    End Sub
End Class
