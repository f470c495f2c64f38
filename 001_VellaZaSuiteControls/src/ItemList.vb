''' <summary>
''' A list control that draws rows of text in columns, highlights the row under the mouse and raises
''' ItemClick when a row is clicked. Each Item is one row holding TextItem cells, and each Column
''' supplies the width for the cell at the same position. CalculateBounds must run after the rows,
''' columns, font or width change, because painting, highlighting and hit testing all read the
''' Bounds rectangles it stores. Mouse moves set each row's IsHighlighted flag and repaint only the
''' rows whose flag changed. OnPaint then fills highlighted rows and draws every cell's text inside
''' its own bounds.
''' </summary>
<System.ComponentModel.DefaultProperty("Items")> _
<System.ComponentModel.DefaultEvent("ItemClick")> _
Public Class ItemList


#Region "Variables"

    ' Events handlers
    Public Event ItemClick(ByVal sender As Object, ByVal e As System.EventArgs)

    ' Appearance
    Private _highlightColor As Color = Color.FromArgb(80, 128, 128, 200)
    ''' <summary>
    ''' The brush and pens are built once from the highlight colour so painting does not create GDI
    ''' objects on every frame; the HighlightColor setter rebuilds them.
    ''' </summary>
    Private _highlightBrush As SolidBrush = New SolidBrush(_highlightColor)
    Private _highlightPen As Pen = New Pen(_highlightColor)
    Private _highlightOutlinePen As Pen = New Pen(Color.FromArgb(180, 128, 128, 200))

    ''' <summary>
    ''' Rows in display order; CalculateBounds stacks them top to bottom in this order.
    ''' </summary>
    Private _items As List(Of Item)
    ''' <summary>
    ''' The column at index n gives the width of the nth TextItem in every row.
    ''' </summary>
    Private _columns As List(Of Column)

#End Region


#Region "Initialization"

    ''' <summary>
    ''' DesignerSerializationVisibility.Hidden on Items and Columns keeps the designer from writing
    ''' them out, so both lists start empty and must be filled in code.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)

        ' Initialize the Items and SubItems list
        _items = New List(Of Item)
        ' OptimizedDoubleBuffer with AllPaintingInWmPaint draws off-screen and skips a separate
        ' background erase to avoid flicker. SupportsTransparentBackColor allows a BackColor with
        ' alpha, and the default highlight alpha of 80 lets the background show through.
        _columns = New List(Of Column)

    End Sub

#End Region

#Region "Paint"

    ''' <summary>
    ''' Painting order matters: background first, then the highlight fill, then text on top of it.
    ''' MyBase.OnPaint comes last, so Paint event handlers draw over the items.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Paint background
        Me.InvokePaintBackground(Me, e)

        ' Paint child items
        For Each Item As Item In _items

            ' Draw background if necessary
            If Item.IsHighlighted Then
                ' The fill is translucent. The two lines mark the row's top and bottom edges.
                ' Bottom - 1 keeps the lower line inside the rectangle, because Rectangle.Bottom
                ' is one pixel past the last row of pixels.
                e.Graphics.FillRectangle(_highlightBrush, Item.Bounds)
                e.Graphics.DrawLine(_highlightPen, Item.Bounds.Left, Item.Bounds.Top, Item.Bounds.Width, Item.Bounds.Top)
                e.Graphics.DrawLine(_highlightPen, Item.Bounds.Left, Item.Bounds.Bottom - 1, Item.Bounds.Width, Item.Bounds.Bottom - 1)
            End If

            ' Draw item text
            For Each Text As TextItem In Item.Text
                ' Cells use the control's Font, but each cell has its own colour. Text is
                ' positioned by the rectangle CalculateBounds assigned, so cells drawn before that
                ' call sit at an empty rectangle.
                TextRenderer.DrawText(e.Graphics, Text.Text, Font, Text.Bounds, Text.ForeColor, TextFormatFlags.Default)
            Next

        Next

        ' Paint the base class
        MyBase.OnPaint(e)

    End Sub

#End Region


#Region "States"

    ''' <summary>
    ''' The row under the mouse is highlighted.
    ''' </summary>
    Private Sub ItemList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Only rows whose state flips are invalidated. Moving from row 0 to row 1 repaints exactly
        ' those two rectangles, and moving within one row repaints nothing.
        For Each item As Item In _items
            Dim isUnderMouse As Boolean = item.Bounds.Contains(e.Location)
            If item.IsHighlighted <> isUnderMouse Then
                item.IsHighlighted = isUnderMouse
                Invalidate(item.Bounds)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A click on a row raises ItemClick with that row's Item as the sender.
    ''' </summary>
    Private Sub ItemList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' The first row whose bounds contain the click wins. With no rows, or a click below the
        ' last row, clicked is Nothing and no event is raised. Handlers receive the Item, not the
        ' control, as sender.
        Dim clicked As Item = _items.FirstOrDefault(Function(item) item.Bounds.Contains(e.Location))
        If clicked IsNot Nothing Then RaiseEvent ItemClick(clicked, EventArgs.Empty)
    End Sub


#End Region


#Region "Properties - Appearance"

    ''' <summary>
    ''' Gets or sets the highlight color.
    ''' </summary>
    ''' <value>A Color.</value>
    ''' <returns>A Color.</returns>
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(GetType(Color), "80,128,128,200")> _
    Public Property HighlightColor() As Color
        Get
            ' The DefaultValue string above matches this field's initial ARGB value, so the
            ' designer treats an unchanged colour as default and does not serialize it.
            Return _highlightColor
        End Get
        Set(ByVal Value As Color)
            ' Save the new color
            _highlightColor = Value

            ' Prepopulate brushes and pens
            _highlightBrush = New SolidBrush(_highlightColor)
            ' The pen and brush are rebuilt from the new colour. The outline pen uses a colour
            ' derived through ChangeColorBrightness with 30 instead of the fixed ARGB used at
            ' construction.
            _highlightPen = New Pen(_highlightBrush)
            _highlightOutlinePen = New Pen(Utility.Color.ChangeColorBrightness(_highlightColor, 30))

            ' This repaints the whole control so every highlighted row picks up the new colour at
            ' once.
            Me.Invalidate()
        End Set
    End Property

#End Region


#Region "Properties - Items"

    ''' <summary>
    ''' Gets or sets the Items collection.
    ''' </summary>
    ''' <value>A List(Of Item).</value>
    ''' <returns>A List(Of Item)</returns>
    ''' <remarks>
    ''' Items represent the rows in the ItemList.
    ''' </remarks>
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Items() As List(Of Item)
        Get
            ' The live list is returned. Adding or removing rows through it changes neither the
            ' bounds nor the display until CalculateBounds and a repaint run.
            Return _items
        End Get
        Set(ByVal Value As List(Of Item))
            _items = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Columns collection.
    ''' </summary>
    ''' <value>A List(Of Column).</value>
    ''' <returns>A List(Of Column).</returns>
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Columns() As List(Of Column)
        Get
            Return _columns
        End Get
        Set(ByVal value As List(Of Column))
            _columns = value
        End Set
    End Property

    ''' <summary>
    ''' Calculates the bounds of items, columns, subitems.
    ''' </summary>
    Public Sub CalculateBounds()
        ' x, y and columnIndex start at 0 because locals default to zero.
        Dim x As Integer
        Dim y As Integer
        Dim columnIndex As Integer

        ' Example with Font.Height 13 and columns of widths 120 and 60. A row with three cells
        ' gets bounds (0,0,Width,15). Its cells become (0,0,120,15), (120,0,60,15) and
        ' (180,0,80,15). The third cell has no column, so it takes the fixed width 80 and x stays
        ' at 180. The next row starts at y 15.
        For Each Item As Item In _items
            ' Set the main bounds
            Item.Bounds = New Rectangle(0, y, Me.Width, Font.Height + 2)

            For Each Text As TextItem In Item.Text
                ' Set subitem bounds
                Text.Bounds = New Rectangle(x, y, If(columnIndex <= _columns.Count - 1, _columns(columnIndex).Width, 80), Font.Height + 2)

                ' Increment the x position by the width of this column, so the
                ' next subitem starts after the previous column.
                If columnIndex <= _columns.Count - 1 Then x = x + _columns(columnIndex).Width

                ' Increment the column index to get the next column width
                columnIndex = columnIndex + 1
            Next

            ' Reset the column index and x
            columnIndex = 0
            ' These are reset per row so every row's first cell lines up at x 0 with column 0.
            x = 0

            ' Increment the y position
            y = y + Font.Height + 2
        Next
    End Sub

#End Region

#Region "Classes"

    ''' <summary>
    ''' The XmlType names give the nested classes distinct XML type names when the list is
    ''' serialized.
    ''' </summary>
    <Serializable()> <System.Xml.Serialization.XmlType("Controls.ItemList.Item")> _
    Public Class Item
        Private _bounds As Rectangle
        Private _columns As List(Of Column)
        Private _text As List(Of TextItem)
        Private _toolTip As String = ""
        Private _isHighlighted As Boolean

        ''' <summary>
        ''' Each string becomes one TextItem in argument order, and that order decides which column
        ''' width the cell receives. New Item("a", "b") gives two cells.
        ''' </summary>
        Public Sub New(ByVal ParamArray texts() As String)
            _text = New List(Of TextItem)

            For Each s As String In texts
                _text.Add(New TextItem(s))
            Next
        End Sub

        ''' <summary>
        ''' A public parameterless constructor lets XML serialization create rows before filling
        ''' properties; the text list still starts empty rather than Nothing.
        ''' </summary>
        Public Sub New()
            _text = New List(Of TextItem)
        End Sub

        ''' <summary>
        ''' CalculateBounds writes this and the control reads it for painting and hit testing;
        ''' values set by hand are overwritten on the next calculation.
        ''' </summary>
        <System.ComponentModel.Category("")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Bounds() As Rectangle
            Get
                Return _bounds
            End Get
            Set(ByVal value As Rectangle)
                _bounds = value
            End Set
        End Property

        <System.ComponentModel.Category("")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Columns() As List(Of Column)
            Get
                Return _columns
            End Get
            Set(ByVal value As List(Of Column))
                _columns = value
            End Set
        End Property

        <System.ComponentModel.Category("")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Text() As List(Of TextItem)
            Get
                Return _text
            End Get
            Set(ByVal value As List(Of TextItem))
                _text = value
            End Set
        End Property

        <System.ComponentModel.Category("")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DefaultValue("")> _
        Public Property ToolTip() As String
            Get
                Return _toolTip
            End Get
            Set(ByVal value As String)
                _toolTip = value
            End Set
        End Property

        ''' <summary>
        ''' The hover state is runtime-only, so it is left out of JSON and XML output and a loaded
        ''' row always starts unhighlighted.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()> _
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property IsHighlighted() As Boolean
            Get
                Return _isHighlighted
            End Get
            Set(ByVal value As Boolean)
                _isHighlighted = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' One cell of a row, with its own text and colour and a rectangle set by CalculateBounds.
    ''' </summary>
    <Serializable()> <System.Xml.Serialization.XmlType("Controls.ItemList.TextItem")> _
    Public Class TextItem
        ' Public Properties
        '   - Bounds
        '   *Text
        '   *Foreground
        '   - Tooltip
        Private _bounds As Rectangle
        ''' <summary>
        ''' The starting colour matches the DefaultValue "ControlText" on ForeColor, so unchanged
        ''' cells are not serialized by the designer.
        ''' </summary>
        Private _foreColor As Color = SystemColors.ControlText
        Private _text As String = ""
        Private _toolTip As String = ""

        ''' <summary>
        ''' The string is stored as given; Nothing is not replaced with the empty default.
        ''' </summary>
        Public Sub New(ByVal text As String)
            _text = text
        End Sub

        ''' <summary>
        ''' Used by the XML serializer.
        ''' </summary>
        Public Sub New()
        End Sub

        <System.ComponentModel.Category("")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Browsable(True)> _
        Public Property Bounds() As Rectangle
            Get
                Return _bounds
            End Get
            Set(ByVal value As Rectangle)
                _bounds = value
            End Set
        End Property

        <System.ComponentModel.Category("")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DefaultValue(GetType(Color), "ControlText")> _
        Public Property ForeColor() As Color
            Get
                Return _foreColor
            End Get
            Set(ByVal value As Color)
                _foreColor = value
            End Set
        End Property

        <System.ComponentModel.Category("")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DefaultValue("")> _
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property

        <System.ComponentModel.Category("")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DefaultValue("")> _
        Public Property ToolTip() As String
            Get
                Return _toolTip
            End Get
            Set(ByVal value As String)
                _toolTip = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Only Width is read; CalculateBounds uses it for both the cell size and the x offset of the
    ''' next cell.
    ''' </summary>
    <Serializable()> <System.Xml.Serialization.XmlType("Controls.ItemList.Column")> _
    Public Class Column
        ''' <summary>
        ''' A column created without a width gets 100. Cells beyond the last column get 80 from
        ''' CalculateBounds instead, not this value.
        ''' </summary>
        Private _width As Integer = 100

        Public Sub New(ByVal width As Integer)
            _width = width
        End Sub

        Public Sub New()
            ' Do nothing
        End Sub

        <System.ComponentModel.Category("")> _
        <System.ComponentModel.Description("")> _
        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.DefaultValue(100)> _
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                ' The value is stored unchecked. It takes effect on the next CalculateBounds, and
                ' a 0 width stacks the following cell on the same x.
                _width = value
            End Set
        End Property

    End Class

#End Region

End Class
