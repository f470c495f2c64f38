' Draws a ColumnCount by RowCount grid of lines on a panel, with an optional highlighted column
' and row filled behind the lines. All drawing happens in RecreateBuffer, which reallocates the
' back-buffer bitmap when the control size changes and then repaints it completely. Every property
' setter, every layout and every resize calls RecreateBuffer, and OnPaint only copies the finished
' bitmap to the screen. Cell sizes come from integer division of the control size, so any leftover
' pixels sit to the right of and below the last lines.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

<DefaultProperty("RowCount")>
Partial Public Class ItemGrid
    Inherits System.Windows.Forms.Panel

#Region "Members"
    ''' <summary>
    ''' Holds the fully drawn grid; its recorded size decides whether RecreateBuffer must
    ''' reallocate.
    ''' </summary>
    Private backBuffer As Bitmap
    Private backBufferWidth, backBufferHeight As Integer
#End Region

#Region "Construction"
    Public Sub New()
        Me.InitializeComponent()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.Selectable, True)
        Me.RecreateBuffer()
    End Sub
#End Region

#Region "Properties"
    Private _gridColor As Color = SystemColors.ScrollBar
    ''' <summary>
    ''' Starts as the shared system pen, which belongs to the framework.
    ''' </summary>
    Private _gridColorPen As Pen = SystemPens.ScrollBar
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Color), NameOf(SystemColors.ScrollBar))>
    Public Property GridColor As Color
        Get
            Return Me._gridColor
        End Get
        Set(ByVal value As Color)
            Me._gridColor = value
            ' The shared system pen is never disposed; only pens this control created are.
            If Not Me._gridColorPen Is Nothing AndAlso Not Me._gridColorPen Is SystemPens.ScrollBar Then Me._gridColorPen.Dispose()
            Me._gridColorPen = New Pen(Me._gridColor)

            Me.RecreateBuffer()
            Me.Invalidate()
        End Set
    End Property

    Private _highlightColor As Color = Color.Goldenrod
    ''' <summary>
    ''' Field initialisers run in declaration order, so _highlightColor is already Goldenrod when
    ''' this brush is created.
    ''' </summary>
    Private _highlightBrush As Brush = New SolidBrush(Me._highlightColor)
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Color), NameOf(Color.Goldenrod))>
    Public Property HighlightColor As Color
        Get
            Return Me._highlightColor
        End Get
        Set(ByVal value As Color)
            Me._highlightColor = value
            If Not Me._highlightBrush Is Nothing Then Me._highlightBrush.Dispose()
            Me._highlightBrush = New SolidBrush(Me._highlightColor)

            Me.RecreateBuffer()
            Me.Invalidate()
        End Set
    End Property

    Private _columnCount As Integer = 4
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(4)>
    Public Property ColumnCount As Integer
        Get
            Return Me._columnCount
        End Get
        Set(ByVal value As Integer)
            ' Must be non-zero, since RecreateBuffer divides the width by it; the same holds for
            ' RowCount and the height.
            Me._columnCount = value

            Me.RecreateBuffer()
            Me.Invalidate()
        End Set
    End Property

    Private _rowCount As Integer = 4
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(4)>
    Public Property RowCount As Integer
        Get
            Return Me._rowCount
        End Get
        Set(ByVal value As Integer)
            Me._rowCount = value

            Me.RecreateBuffer()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Nothing means no column is highlighted; HighlightRow works the same way for rows.
    ''' </summary>
    Private _highlightColumn As Integer?
    <Category("")>
    <Description("")>
    <Browsable(True)>
    Public Property HighlightColumn As Integer?
        Get
            Return Me._highlightColumn
        End Get
        Set(ByVal value As Integer?)
            Me._highlightColumn = value

            Me.RecreateBuffer()
            Me.Invalidate()
        End Set
    End Property

    Private _highlightRow As Integer?
    <Category("")>
    <Description("")>
    <Browsable(True)>
    Public Property HighlightRow As Integer?
        Get
            Return Me._highlightRow
        End Get
        Set(ByVal value As Integer?)
            Me._highlightRow = value

            Me.RecreateBuffer()
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region "Methods"
    Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
        MyBase.OnLayout(levent)
        Me.RecreateBuffer()
    End Sub

    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        MyBase.OnResize(eventargs)
        Me.RecreateBuffer()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The buffer already holds the whole picture, so base painting is not called.
        e.Graphics.DrawImage(Me.backBuffer, 0, 0, Me.backBufferWidth, Me.backBufferHeight)
    End Sub

    Private Sub RecreateBuffer()
        If Me.backBuffer Is Nothing OrElse Me.backBufferWidth <> Me.Width OrElse Me.backBufferHeight <> Me.Height Then
            Me.backBufferWidth = Me.Width
            Me.backBufferHeight = Me.Height
            If Not Me.backBuffer Is Nothing Then Me.backBuffer.Dispose()
            Me.backBuffer = New Bitmap(Me.backBufferWidth, Me.backBufferHeight, Imaging.PixelFormat.Format32bppPArgb)
        End If
        ' For example, a width of 103 with 4 columns gives colSpace 25, vertical lines at 0, 25,
        ' 50, 75 and 100, and a 3-pixel strip past the last line.
        Dim colSpace As Integer = Me.backBufferWidth \ Me._columnCount
        Dim rowSpace As Integer = Me.backBufferHeight \ Me._rowCount

        Using g As Graphics = Graphics.FromImage(Me.backBuffer)
            g.Clear(Me.BackColor)

            ' When the highlight is Nothing, the comparison yields Nothing, which If treats as
            ' false, so nothing is filled. Column 2 with colSpace 25 fills x from 50 to 75. Fills
            ' are drawn before the lines so the lines stay visible on top.
            If Me._highlightColumn < Me._columnCount Then g.FillRectangle(Me._highlightBrush, Me._highlightColumn.Value * colSpace, 0, colSpace, Me.backBufferHeight)
            If Me._highlightRow < Me._rowCount Then g.FillRectangle(Me._highlightBrush, 0, (Me._highlightRow.Value * rowSpace), Me.backBufferWidth, rowSpace)

            ' The inclusive bound draws RowCount + 1 lines, which gives both outer edges; the
            ' column loop below works the same way.
            For y As Integer = 0 To Me._rowCount
                g.DrawLine(Me._gridColorPen, 0, (y * rowSpace), Me.backBufferWidth, (y * rowSpace))
            Next

            For x As Integer = 0 To Me._columnCount
                g.DrawLine(Me._gridColorPen, x * colSpace, 0, x * colSpace, Me.backBufferHeight)
            Next
        End Using
    End Sub
#End Region

End Class
