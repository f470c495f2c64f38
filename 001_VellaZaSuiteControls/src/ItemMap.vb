' Draws a grid of small coloured tiles, one per entry in the items list, and reports which tile a
' mouse click lands on. Each item carries an enum state that looks up a GridItem in a cache, and
' that GridItem holds a pre-rendered tile bitmap built from its start and end colours and its
' resolved style. Rendering follows one path: RecreateBackBuffer lays out the item zones row by
' row, then copies each state's bitmap into an off-screen bitmap that OnPaint stretches onto the
' control. Property setters on the map, its GridItems and its Items call RecreateBackBuffer and
' Invalidate, so the buffer is rebuilt before the next paint. Mouse-up hit-tests the zone
' rectangles computed by that same layout pass.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization

<System.ComponentModel.DefaultEvent("ItemClicked")>
Public Partial Class ItemMap
    Inherits UserControl


    ''' <summary>
    ''' Stays True until the constructor finishes, so resizes raised while InitializeComponent sets
    ''' the size do not lay out or draw before the cache and item list exist.
    ''' </summary>
    Private isStarting As Boolean = True
    ''' <summary>
    ''' Last item hit by a mouse-up. It is passed as the previous item in the next ItemClicked event
    ''' and is only updated after that event has been raised, so handlers see the old value.
    ''' </summary>
    Private previouslySelectedItem As Item

    Public Event ItemClicked(ByVal sender As Object, ByVal e As ItemClickedEventArgs)
    ''' <summary>
    ''' Off-screen image holding the whole grid. RecreateBackBuffer builds it and OnPaint only
    ''' copies it, so painting never redraws the tiles itself.
    ''' </summary>
    Private backBuffer As Bitmap
    ''' <summary>
    ''' Size the back buffer was allocated at. It is compared with the control's size to decide
    ''' whether a new bitmap is needed.
    ''' </summary>
    Private backBufferWidth As Integer
    Private backBufferHeight As Integer

#Region " Constructor "

    ''' <summary>Constructs the underlying components.</summary>
    Public Sub New()
        InitializeComponent()

        ' The control does all its own painting in OnPaint, with double buffering, and
        ' ResizeRedraw makes the whole surface repaint whenever the size changes.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.OptimizedDoubleBuffer Or _
            ControlStyles.ResizeRedraw Or _
            ControlStyles.Selectable Or _
            ControlStyles.SupportsTransparentBackColor Or _
            ControlStyles.UserPaint, True)

        ' Both collections must exist before PopulateGridItemCache and RecreateBackBuffer run
        ' below, because both read them. The _gridItemSize field initializer has already run at
        ' this point, so the cached tiles are created at the 16 by 16 default.
        _GridItemCache = New Dictionary(Of [Enum], GridItem)
        _items = New List(Of Item)

        ' Fills the cache with one tile per ItemStates value, and each GridItem renders its bitmap
        ' at once using this map's current size and style.
        PopulateGridItemCache(False)

        If (DesignMode) Then
            For i As Integer = 1 To 150
                _items.Add(New Item(Me, ItemStates.Normal))
            Next
        End If

        ' Builds the first buffer and zone layout for whatever items are present.
        RecreateBackBuffer()

        isStarting = False
    End Sub

#End Region

#Region " Event Handlers "

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        ' The buffer is reallocated only for a real size change. The zones are laid out again
        ' because the number of tiles per row depends on the width.
        If (isStarting = False) Then
            RecreateBackBuffer()
            RecreateItemZones()
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Copies the prepared buffer at the control's current size. The buffer normally already
        ' matches that size because OnResize rebuilt it.
        e.Graphics.DrawImage(backBuffer, 0, 0, Width, Height)

        MyBase.OnPaint(e)
    End Sub

    Private Sub ItemMap_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        ' Zones sit at multiples of the tile size and are one pixel narrower and shorter than it,
        ' so they never overlap. At most one item matches, and a click on the one-pixel gap lines
        ' between tiles raises nothing. The event only reports the hit and leaves the IsSelected
        ' flags of items to the handler.
        For Each item As Item In Items
            If (item.ZoneRectangle.Contains(e.Location)) Then
                RaiseEvent ItemClicked(Me, New ItemClickedEventArgs(item, previouslySelectedItem, e))
                previouslySelectedItem = item
            End If
        Next
    End Sub

#End Region

#Region " Methods "

    ''' <summary>Forces the component to update all items.</summary>
    Public Sub UpdateItems()
        ' Needed after changing an item's State or adding or removing items, because those changes
        ' do not refresh the control by themselves.
        RecreateBackBuffer()
        Invalidate()
    End Sub

    ''' <summary>Populates or repopulates the grid item cache.</summary>
    ''' <param name="keepExisting">Specifies whether existing grid items should be preserved.</param>
    Public Sub PopulateGridItemCache(Optional ByVal keepExisting As Boolean = False)
        ' Tiles are added with Dictionary.Add, so any of these five state keys that is already
        ' present raises an ArgumentException. Keys are boxed enum values, which compare by type
        ' and value, so lookups must use ItemStates values rather than plain numbers or another
        ' enum type.
        If (keepExisting = False) Then _GridItemCache.Clear()

        ' Each entry pairs a state with the start and end colours of its tile. With a gradient
        ' style the colour runs from top to bottom, from the first colour to the second.
        _GridItemCache.Add(ItemStates.Empty, New GridItem(Me, ItemStates.Empty, Color.WhiteSmoke, Color.Transparent))
        _GridItemCache.Add(ItemStates.Normal, New GridItem(Me, ItemStates.Normal, Color.DarkGray, Color.WhiteSmoke))
        _GridItemCache.Add(ItemStates.Good, New GridItem(Me, ItemStates.Good, Color.LimeGreen, Color.LightGreen))
        _GridItemCache.Add(ItemStates.Intermediate, New GridItem(Me, ItemStates.Intermediate, Color.Orange, Color.LemonChiffon))
        _GridItemCache.Add(ItemStates.Bad, New GridItem(Me, ItemStates.Bad, Color.Tomato, Color.MistyRose))
    End Sub

    ''' <summary>Creates a new back buffer of the current dimensions.</summary>
    Private Sub RecreateBackBuffer()
        ' A new bitmap is allocated only when none exists yet or the control's size differs from
        ' the stored buffer size. A zero width or height keeps the previous buffer and its stored
        ' size.
        If (backBuffer Is Nothing OrElse backBufferWidth <> Width OrElse backBufferHeight <> Height) Then
            If (Width <> 0 AndAlso Height <> 0) Then
                ' only store new buffer dimensions
                backBufferWidth = Width
                backBufferHeight = Height

                ' create the new back buffer
                backBuffer = New Bitmap(backBufferWidth, backBufferHeight, Imaging.PixelFormat.Format32bppPArgb)
            End If
        End If

        ' recreate the item zones
        RecreateItemZones()

        Dim borderPen As Pen = New Pen(Color.FromArgb(220, Color.White))
        Dim rect As Rectangle = New Rectangle(1, 0, _gridItemSize.Width - 1, _gridItemSize.Height \ 2)
        Select Case (_gridItemGloss)
            Case ItemGlosses.Glass

                Dim fillBrush As Brush = New LinearGradientBrush(rect, Color.Transparent, Color.FromArgb(4, Color.White), Drawing2D.LinearGradientMode.Vertical)

        End Select

        ' Every pass redraws the whole grid. Clearing to the border colour first means the gaps
        ' between tiles become the grid lines.
        Using g As Graphics = Graphics.FromImage(backBuffer)
            ' clear the background
            g.Clear(_gridBorderColor)

            ' draw the items
            For Each item As Item In _items
                ' Items whose state has no cached tile are skipped, and their cell is left in the
                ' border colour.
                If (_GridItemCache.ContainsKey(item.State)) Then
                    Dim gridItem As GridItem = _GridItemCache.Item(item.State)

                    ' draw the item
                    g.DrawImage(gridItem.Bitmap, item._zoneRectangle)

                    ' draw selected?
                    If (item.IsSelected) Then
                        ' BorderRectangle starts one pixel up and to the left of the zone, and
                        ' DrawRectangle covers width plus one pixels. So the outline falls on the
                        ' gap pixels around the tile rather than over the tile.
                        g.DrawRectangle(Pens.Black, item.BorderRectangle)
                    End If
                End If
            Next
        End Using
    End Sub

    ''' <summary>Populates the zones occupied by each grid item.</summary>
    Private Sub RecreateItemZones()
        Dim controlWidth As Integer = Width
        Dim controlHeight As Integer = Height
        Dim itemXCount As Integer = controlWidth \ _gridItemSize.Width

        Dim x As Integer
        Dim y As Integer
        Dim xCount As Integer

        ' populate item zones
        For Each Item As Item In _items
            ' The column position comes from the running count in the current row. The locals
            ' start at zero on each call, so the layout always begins at the top-left.
            x = xCount * _gridItemSize.Width

            ' Wraps to the next row when the tile would pass the right edge. With a 50-pixel-wide
            ' control and 16-pixel tiles, the items get x values of 0, 16 and 32. The fourth would
            ' reach 48 + 16 = 64 > 50, so it moves to x 0, y 16. Rows continue past the bottom
            ' edge, so items beyond the height get zones outside the visible area.
            If (x + _gridItemSize.Width > controlWidth) Then
                x = 0
                y += _gridItemSize.Height
                xCount = 0
            End If

            ' The zone leaves a one-pixel gap on the right and at the bottom. For x 0, y 16 it is
            ' (0, 16, 15, 15), and the 16 by 16 tile bitmap is scaled into it when drawn.
            Item._zoneRectangle = New Rectangle(x, y, _gridItemSize.Width - 1, _gridItemSize.Height - 1)
            Item._borderRectangle = New Rectangle(x - 1, y - 1, _gridItemSize.Width, _gridItemSize.Height)

            ' Counts this item in the row. After a wrap the count becomes 1, so the next item
            ' lands one tile width to the right.
            xCount += 1
        Next
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Tile size in pixels. It is used for layout, for hit-testing and for the size of each cached
    ''' tile bitmap.
    ''' </summary>
    Private _gridItemSize As New Size(16, 16)
    <Category("Appearance")> _
    <Description("")> _
    <Browsable(True)> _
    <DefaultValue(GetType(Size), "16,16")> _
    Public Property GridItemSize() As Size
        Get
            Return _gridItemSize
        End Get
        Set(ByVal value As Size)
            ' Only the zones and the buffer are rebuilt here. The cached tile bitmaps keep the
            ' size they were rendered at and are scaled into the new zones by DrawImage.
            _gridItemSize = value

            ' force a refresh
            RecreateBackBuffer()
            Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' Background colour of the buffer. It shows as the lines between tiles and in cells whose
    ''' state has no tile.
    ''' </summary>
    Private _gridBorderColor As Color = Color.Black
    <Category("Appearance")> _
    <Description("")> _
    <Browsable(True)> _
    <DefaultValue(GetType(Color), "Black")> _
    Public Property GridBorderColor() As Color
        Get
            Return _gridBorderColor
        End Get
        Set(ByVal value As Color)
            _gridBorderColor = value

            _gridBorderPen = New Pen(_gridBorderColor, 1)

            ' force a refresh
            RecreateBackBuffer()
            Invalidate()
        End Set
    End Property

    Private _gridBorderPen As Pen = Pens.Black


    ''' <summary>
    ''' Maps each state value to its tile and is hidden from designer and XML serialization.
    ''' Replacing it through the property does not redraw until UpdateItems or another refresh runs.
    ''' </summary>
    Private _GridItemCache As Dictionary(Of [Enum], GridItem)
    <Category("Behavior")> _
    <Description("")> _
    <Browsable(True)> _
    <DefaultValue(GetType(Dictionary(Of [Enum], GridItem)), Nothing)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <XmlIgnore()> _
    Public Property GridItemCache() As Dictionary(Of [Enum], GridItem)
        Get
            Return _GridItemCache
        End Get
        Set(ByVal value As Dictionary(Of [Enum], GridItem))
            _GridItemCache = value
        End Set
    End Property


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <XmlIgnore()>
    Private _items As List(Of Item)
    ''' <summary>
    ''' The list is returned and replaced directly. Adding, removing or changing items shows only
    ''' after UpdateItems or another call that rebuilds the buffer.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <XmlIgnore()>
    Public Property Items() As List(Of Item)
        Get
            Return _items
        End Get
        Set(ByVal value As List(Of Item))
            _items = value
        End Set
    End Property

    ''' <summary>
    ''' Map-wide style that a GridItem whose own Style is Inherit resolves against when it renders.
    ''' </summary>
    Private _itemStyle As ItemStyles = ItemStyles.Gradient
    <Category("Appearance")> _
    <Description("")> _
    <Browsable(True)> _
    <DefaultValue(GetType(ItemStyles), "Gradient")> _
    Public Property ItemStyle() As ItemStyles
        Get
            Return _itemStyle
        End Get
        Set(ByVal value As ItemStyles)
            _itemStyle = value

            ' update the item brushes
            For Each gridItem As KeyValuePair(Of [Enum], GridItem) In GridItemCache
                ' Inherit tiles read ItemStyle only while rendering, so every cached tile is
                ' re-rendered before the buffer is rebuilt.
                gridItem.Value.RecreateBrush()
            Next

            ' force a refresh
            RecreateBackBuffer()
            Invalidate()
        End Set
    End Property


    Private _gridItemGloss As ItemGlosses = ItemGlosses.Glass
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(ItemGlosses), "Glass")>
    Public Property GridItemGloss() As ItemGlosses
        Get
            Return _gridItemGloss
        End Get
        Set(ByVal value As ItemGlosses)
            _gridItemGloss = value

            ' force a refresh
            RecreateBackBuffer()
            Invalidate()
        End Set
    End Property


    Private _gridItemEmptyColor As Color = Color.White
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Color), "White")>
    Public Property GridItemEmptyColor() As Color
        Get
            Return _gridItemEmptyColor
        End Get
        Set(ByVal value As Color)
            _gridItemEmptyColor = value

            ' force a refresh
            RecreateBackBuffer()
            Invalidate()
        End Set
    End Property

#End Region

#Region " Classes "

    ''' <summary>
    ''' Pre-rendered tile for one state value. The constructor and every colour or style change
    ''' re-render Bitmap, which RecreateBackBuffer copies into each matching zone.
    ''' </summary>
    <Serializable(), EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ItemMap.GridItem")> _
    Public Class GridItem

        ''' <summary>
        ''' The map must not be Nothing, because rendering reads its tile size and style. That is
        ''' why the map field is set before RecreateBrush runs.
        ''' </summary>
        Sub New(ByVal itemMap As ItemMap, ByVal value As [Enum], ByVal startColor As Color, ByVal endColor As Color)
            _ItemMap = itemMap
            _Value = value
            _startColor = startColor
            _endColor = endColor

            ' create the brush and bitmap
            RecreateBrush()
        End Sub

        Private _ItemMap As ItemMap
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue(GetType(ItemMap), Nothing)> _
        Public Property ItemMap() As ItemMap
            Get
                Return _ItemMap
            End Get
            Set(ByVal value As ItemMap)
                _ItemMap = value
            End Set
        End Property

        Private _Name As String
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue("")> _
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Private _Value As [Enum]
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue(GetType([Enum]), Nothing)> _
        Public Property Value() As [Enum]
            Get
                Return _Value
            End Get
            Set(ByVal value As [Enum])
                _Value = value
            End Set
        End Property

        ''' <summary>
        ''' Inherit defers to the owning map's ItemStyle at render time, while Flat and Gradient
        ''' override it for this tile only.
        ''' </summary>
        Private _style As ItemStyles = ItemStyles.Inherit
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue(GetType(ItemStyles), "Inherit")> _
        Public Property Style() As ItemStyles
            Get
                Return _style
            End Get
            Set(ByVal value As ItemStyles)
                _style = value

                ' This tile is re-rendered first so that the map's rebuild copies the new bitmap.
                ' The map refresh is skipped when no map is attached.
                RecreateBrush()

                ' force a refresh on parent (if any)
                If (ItemMap IsNot Nothing) Then
                    ItemMap.RecreateBackBuffer()
                    ItemMap.Invalidate()
                End If
            End Set
        End Property

        Private _startColor As Color = Color.Silver
        <Category("Appearance")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue(GetType(Color), "Silver")> _
        Public Property StartColor() As Color
            Get
                Return _startColor
            End Get
            Set(ByVal value As Color)
                _startColor = value

                RecreateBrush()

                ' force a refresh on parent (if any)
                If (ItemMap IsNot Nothing) Then
                    ItemMap.RecreateBackBuffer()
                    ItemMap.Invalidate()
                End If
            End Set
        End Property

        Private _endColor As Color = Color.White
        <Category("Appearance")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue(GetType(Color), "White")> _
        Public Property EndColor() As Color
            Get
                Return _endColor
            End Get
            Set(ByVal value As Color)
                _endColor = value

                RecreateBrush()

                ' force a refresh on parent (if any)
                If (ItemMap IsNot Nothing) Then
                    ItemMap.RecreateBackBuffer()
                    ItemMap.Invalidate()
                End If
            End Set
        End Property

        Private _Brush As Brush
        <Category("Appearance")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue(GetType(Brush), Nothing)> _
        Public Property Brush() As Brush
            Get
                Return _Brush
            End Get
            Set(ByVal value As Brush)
                _Brush = value
            End Set
        End Property

        Private _Bitmap As Bitmap
        <Category("Appearance")> _
        <Description("")> _
        <Browsable(False)> _
        <XmlIgnore()> _
        Public ReadOnly Property Bitmap() As Bitmap
            Get
                Return _Bitmap
            End Get
        End Property

        ''' <summary>
        ''' Renders a fresh Bitmap at the map's current tile size. The brush made here is used only
        ''' for this fill and is disposed afterwards, and the Brush property is left unchanged.
        ''' </summary>
        Friend Sub RecreateBrush()
            ' free the cached bitmap
            If (Bitmap IsNot Nothing) Then
                _Bitmap = Nothing
            End If

            ' create a new bitmap
            _Bitmap = New Bitmap(ItemMap.GridItemSize.Width, ItemMap.GridItemSize.Height, Imaging.PixelFormat.Format32bppPArgb)

            ' create a new brush
            Using g As Graphics = Graphics.FromImage(Bitmap)
                g.Clear(Color.Transparent)

                Dim brush As Brush = Nothing

                ' create brush depending on how the item should be styled
                Select Case (Style)
                    Case ItemStyles.Inherit
                        ' Inherit resolves to a gradient only when the map's style is Gradient. A
                        ' map style of Flat or Inherit gives a solid fill in the start colour.
                        If (ItemMap.ItemStyle = ItemStyles.Gradient) Then
                            ' The gradient rectangle starts at (1, 1) and is two pixels larger
                            ' than the tile. With 16-pixel tiles the vertical blend runs from y 1
                            ' to y 18, which goes past the 16 visible rows.
                            brush = New LinearGradientBrush(New Rectangle(1, 1, ItemMap.GridItemSize.Width + 1, ItemMap.GridItemSize.Height + 1), _startColor, _endColor, LinearGradientMode.Vertical)
                        Else
                            brush = New SolidBrush(_startColor)
                        End If

                    Case ItemStyles.Gradient
                        brush = New LinearGradientBrush(New Rectangle(1, 1, ItemMap.GridItemSize.Width + 1, ItemMap.GridItemSize.Height + 1), _startColor, _endColor, LinearGradientMode.Vertical)

                    Case ItemStyles.Flat
                        brush = New SolidBrush(_startColor)

                End Select

                ' fill now
                g.FillRectangle(brush, 0, 0, ItemMap.GridItemSize.Width + 1, ItemMap.GridItemSize.Height + 1)
                ' The brush is local to this render, so it is disposed here and the bitmap keeps
                ' the result.
                brush.Dispose()
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' One cell of the map: a state used as the tile cache key, a selection flag, and zone and
    ''' border rectangles that only the map's layout pass writes.
    ''' </summary>
    <Serializable(), EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ItemMap.Item")> _
    Public Class Item

        ''' <summary>
        ''' The parent is fixed at construction, and IsSelected uses it to trigger a redraw.
        ''' </summary>
        Sub New(ByVal parent As ItemMap, ByVal state As [Enum])
            _ParentItemMap = parent
            _state = state
        End Sub

        Private _ParentItemMap As ItemMap
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        Public ReadOnly Property ParentItemMap() As ItemMap
            Get
                Return _ParentItemMap
            End Get
        End Property

        ''' <summary>
        ''' Changing the state does not redraw, so the new tile appears only on the next buffer
        ''' rebuild.
        ''' </summary>
        Private _state As [Enum]
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue(GetType([Enum]), Nothing)> _
        Public Property State() As [Enum]
            Get
                Return _state
            End Get
            Set(ByVal value As [Enum])
                _state = value
            End Set
        End Property

        Private _toolTip As String = ""
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue("")> _
        Public Property ToolTip() As String
            Get
                Return _toolTip
            End Get
            Set(ByVal value As String)
                _toolTip = value
            End Set
        End Property

        ''' <summary>
        ''' Set by the map's layout pass. Until that pass runs it holds an empty rectangle, which
        ''' Contains never matches, so the item cannot be hit by a click.
        ''' </summary>
        Protected Friend _zoneRectangle As Rectangle
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        Public ReadOnly Property ZoneRectangle() As Rectangle
            Get
                Return _zoneRectangle
            End Get
        End Property

        Protected Friend _borderRectangle As Rectangle
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        Public ReadOnly Property BorderRectangle() As Rectangle
            Get
                Return _borderRectangle
            End Get
        End Property

        Private _isSelected As Boolean
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        <DefaultValue(False)> _
        Public Property IsSelected() As Boolean
            Get
                Return _isSelected
            End Get
            Set(ByVal value As Boolean)
                ' Each selection change rebuilds the whole buffer, so toggling many items costs
                ' one full redraw per item.
                _isSelected = value

                ' force a refresh on parent (if any)
                If (ParentItemMap IsNot Nothing) Then
                    ParentItemMap.RecreateBackBuffer()
                    ParentItemMap.Invalidate()
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Carries the item just clicked, the one hit before it (Nothing on the first click) and the
    ''' mouse data.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ItemMap.ItemClickedEventArgs")>
    Public Class ItemClickedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As Item, ByVal previousItem As Item, ByVal mouseArgs As MouseEventArgs)
            _PreviousItem = previousItem
            _NewItem = item
            MouseEventArgs = mouseArgs
        End Sub

        ''' <summary>
        ''' This overload leaves MouseEventArgs as Nothing.
        ''' </summary>
        Public Sub New(ByVal item As Item, ByVal previousItem As Item)
            _PreviousItem = previousItem
            _NewItem = item
        End Sub

        Private _PreviousItem As Item
        <Category("")>
        <Description("")>
        <Browsable(True)>
        Public ReadOnly Property PreviousItem() As Item
            Get
                Return _PreviousItem
            End Get
        End Property

        Private _NewItem As Item
        <Category("")>
        <Description("")>
        <Browsable(True)>
        Public ReadOnly Property NewItem() As Item
            Get
                Return _NewItem
            End Get
        End Property

        Private _MouseEventArgs As MouseEventArgs
        <Category("")>
        <Description("")>
        <Browsable(True)>
        Public Property MouseEventArgs() As MouseEventArgs
            Get
                Return _MouseEventArgs
            End Get
            Set(value As MouseEventArgs)
                _MouseEventArgs = value
            End Set
        End Property

    End Class

#End Region

#Region " Enumerations "

    ''' <summary>Lists the available item states.</summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ItemStates As Integer
        ''' <summary>
        ''' These values are the keys PopulateGridItemCache fills, with one tile for each.
        ''' </summary>
        Empty = 0
        Normal
        Good
        Intermediate
        Bad
    End Enum

    ''' <summary>Lists recognized item styles.</summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ItemStyles As Integer
        ''' <summary>
        ''' Inherit only has an effect on a GridItem, where it defers to the map's ItemStyle.
        ''' </summary>
        Inherit = 0
        Flat
        Gradient
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ItemGlosses As Integer
        None = 0
        Glass
        GlassTopEdge
        GlassTopLeftEdge
        GlassTopLeftRightEdge
    End Enum

#End Region


End Class
