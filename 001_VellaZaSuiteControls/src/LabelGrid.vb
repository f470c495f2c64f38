' Lays out pairs of link labels as 20-pixel rows inside this control, driven by an observable item
' collection. The constructor creates that collection and subscribes to its change events, and the
' Items setter moves the subscription to any replacement collection. Each Add notification
' positions the new items' labels and adds them as child controls.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Public Class LabelGrid

    Public Sub New()
        InitializeComponent()
        'control stytle
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        UpdateStyles()

        _items = New ObservableCollection(Of Item)()
        AddHandler _items.CollectionChanged, AddressOf Items_CollectionChanged
    End Sub

    Public Class Item
        Public Property Parent As New LinkLabel
        Public Property Child As New LinkLabel

        Public Sub New()
        End Sub

        Public Sub New(parentText As String)
            Parent.Text = parentText
        End Sub

        Public Sub New(parentText As String, childText As String)
            Parent.Text = parentText
            Child.Text = childText
        End Sub

    End Class

    Private _items As ObservableCollection(Of Item)

    <Category(""), Description(""), Browsable(True)>
    Public Property Items As ObservableCollection(Of Item)
        Get
            Return _items
        End Get
        Set(value As ObservableCollection(Of Item))
            ' Unhooking stops the old collection's later changes from adding labels here; items
            ' already in a new collection are not laid out, only ones added afterwards.
            If _items IsNot Nothing Then RemoveHandler _items.CollectionChanged, AddressOf Items_CollectionChanged
            _items = value
            If _items IsNot Nothing Then AddHandler _items.CollectionChanged, AddressOf Items_CollectionChanged
        End Set
    End Property

    ''' <summary>
    ''' Each added item takes a row: its Parent link in the left half, its Child link in the right.
    ''' </summary>
    Private Sub Items_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        Select Case e.Action
            Case NotifyCollectionChangedAction.Add
                For Each item As Item In e.NewItems
                    ' Row position comes from the item's index, so the fourth item (index 3) gets
                    ' top 60.
                    Dim top As Integer = _items.IndexOf(item) * 20
                    item.Parent.SetBounds(0, top, Width \ 2, 20)
                    ' With Width 101, Parent is 50 wide and Child starts at x 50 and is 51 wide.
                    item.Child.SetBounds(Width \ 2, top, Width - Width \ 2, 20)
                    Controls.AddRange({item.Parent, item.Child})
                Next
        End Select
    End Sub


End Class
