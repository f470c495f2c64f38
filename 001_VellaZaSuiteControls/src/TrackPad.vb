' Provides a two-axis pad on which an indicator marks a point, and that point maps to a horizontal
' and a vertical integer value. The minimums sit at the top-left and the maximums at the
' bottom-right. Pressing or dragging the mouse moves the indicator to the pointer and turns the
' pointer position into the two values through SetValues. Setting HorizontalValue or VerticalValue
' in code goes the other way, through CalculateIndicatorRectangle. Both paths share
' indicatorRectangle, which OnPaint reads to draw the indicator in the chosen style.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles

Public Class TrackPad

    Inherits UserControl

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum IndicatorStyles

        ''' <summary>
        ''' With None, OnPaint draws no indicator at all.
        ''' </summary>
        None = 0

        ''' <summary> Image Indicator (Alpha Channel + Gradient) </summary>
        Image = 1

        ''' <summary> Square Indicator (Double Hued Square Border) </summary>
        Square = 2

        ''' <summary> Circle Indicator (Double Hued Circle Border) </summary>
        Circle = 3

    End Enum

#Region " -- Control Common Properties -- "

    Private _minimumHorizontalValue As Integer
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(0)>
    Public Property MinimumHorizontalValue As Integer
        Get
            Return _minimumHorizontalValue
        End Get
        Set(value As Integer)
            _minimumHorizontalValue = value
        End Set
    End Property

    Private _minimumVerticalValue As Integer
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(0)>
    Public Property MinimumVerticalValue As Integer
        Get
            Return _minimumVerticalValue
        End Get
        Set(value As Integer)
            _minimumVerticalValue = value
        End Set
    End Property

    Private _maximumHorizontalValue As Integer = 100
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(100)>
    Public Property MaximumHorizontalValue As Integer
        Get
            Return _maximumHorizontalValue
        End Get
        Set(value As Integer)
            _maximumHorizontalValue = value
        End Set
    End Property

    Private _maximumVerticalValue As Integer = 100
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(100)>
    Public Property MaximumVerticalValue As Integer
        Get
            Return _maximumVerticalValue
        End Get
        Set(value As Integer)
            _maximumVerticalValue = value
        End Set
    End Property

    Private _horizontalValue As Integer
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(0)>
    Public Property HorizontalValue As Integer
        Get
            Return _horizontalValue
        End Get
        Set(value As Integer)
            ' The value is stored without being clamped to the minimum and maximum, and the
            ' indicator moves to match. Changing the range or IndicatorSize afterwards does not
            ' move it.
            _horizontalValue = value
            CalculateIndicatorRectangle()
        End Set
    End Property

    Private _verticalValue As Integer
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(0)>
    Public Property VerticalValue As Integer
        Get
            Return _verticalValue
        End Get
        Set(value As Integer)
            _verticalValue = value
            CalculateIndicatorRectangle()
        End Set
    End Property

    ''' <summary>
    ''' Width and height of the indicator rectangle, whose lower-right corner sits at the pointer or
    ''' value point.
    ''' </summary>
    Private _indicatorSize As Size = New Size(16, 16)
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue("16,16")>
    Public Property IndicatorSize As Size
        Get
            Return _indicatorSize
        End Get
        Set(value As Size)
            _indicatorSize = value
        End Set
    End Property

#End Region

#Region " -- Control Basic Properties Style-- "

    Private _indicatorStyle As IndicatorStyles = IndicatorStyles.Square
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(IndicatorStyles), "Square")>
    Public Property IndicatorStyle As IndicatorStyles
        Get
            Return _indicatorStyle
        End Get
        Set(value As IndicatorStyles)
            _indicatorStyle = value
            Invalidate()
        End Set
    End Property

    Private _indicatorImage As Image
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Image), Nothing)>
    Public Property IndicatorImage As Image
        Get
            Return Me._indicatorImage
        End Get
        Set(value As Image)
            Me._indicatorImage = value
        End Set
    End Property

#End Region

    Public Sub New()
        InitializeComponent()
        ' UserPaint with the two double-buffering flags keeps all drawing in OnPaint without
        ' flicker. ResizeRedraw repaints the whole pad when its size changes.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.Selectable, True)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        ' The base call comes first, so any Paint handlers draw before, and therefore under, the
        ' indicator.
        MyBase.OnPaint(e)

        e.Graphics.CompositingQuality = CompositingQuality.HighQuality
        e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality

        Select Case Me._indicatorStyle

            Case IndicatorStyles.None

            Case IndicatorStyles.Square
                e.Graphics.DrawRectangle(Pens.LightSalmon, Me.indicatorRectangle)

            Case IndicatorStyles.Circle
                e.Graphics.DrawEllipse(Pens.LightSalmon, Me.indicatorRectangle)

            Case IndicatorStyles.Image

                If Me._indicatorImage IsNot Nothing Then

                    ' ..centering the image on the current position
                    e.Graphics.DrawImage(Me._indicatorImage, Me.indicatorRectangle.Left - Me.IndicatorSize.Width \ 2, Me.indicatorRectangle.Top - Me.IndicatorSize.Height \ 2, Me._indicatorImage.Width, Me._indicatorImage.Height)

                Else
                    ' Without an IndicatorImage, a resource bitmap is drawn at the rectangle's
                    ' top-left. It is fetched on each paint and disposed right after drawing.
                    Using deleteImage As Bitmap = My.Resources.delete
                        e.Graphics.DrawImage(deleteImage, Me.indicatorRectangle.Left, Me.indicatorRectangle.Top, deleteImage.Width, deleteImage.Height)
                    End Using
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Client-pixel position of the indicator. Its right and bottom edges are the pointer or value
    ''' point.
    ''' </summary>
    Private indicatorRectangle As Rectangle
    Private isMouseDown As Boolean
    Private isDraggingIndicator As Boolean

    ''' <summary>
    ''' A press inside the current indicator leaves both it and the values unchanged. A press
    ''' anywhere else moves the indicator and both values to the pointer. isMouseDown then lets
    ''' MouseMove keep tracking until MouseUp.
    ''' </summary>
    Private Sub TrackPad_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown

        isMouseDown = True

        If indicatorRectangle.Contains(e.X, e.Y) Then
            Console.WriteLine("Within indicator")
        Else
            indicatorRectangle = New Rectangle(e.X - Me.IndicatorSize.Width, e.Y - Me.IndicatorSize.Height, Me.IndicatorSize.Width, Me.IndicatorSize.Height)
            ' SetValues writes the backing fields directly, so the property setters do not run and
            ' do not recompute the rectangle from the truncated values.
            SetValues(e.Location)
        End If

        Me.Invalidate()

    End Sub

    Private Sub TrackPad_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove

        If isMouseDown Then

            ' While the button is held, moves that stay within the current indicator rectangle
            ' change nothing.
            If indicatorRectangle.Contains(e.X, e.Y) Then
                Console.WriteLine("Within indicator")
            Else
                indicatorRectangle = New Rectangle(e.X - Me.IndicatorSize.Width, e.Y - Me.IndicatorSize.Height, Me.IndicatorSize.Width, Me.IndicatorSize.Height)
                SetValues(e.Location)
            End If

            Me.Invalidate()

        End If


    End Sub

    Private Sub TrackPad_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp

        isMouseDown = False
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Places the indicator, as a mouse press would, at the point of the current values.
    ''' </summary>
    Private Sub CalculateIndicatorRectangle()
        ' For example, a value of 25 with a range of 0 to 100 on a 200-pixel-wide pad gives x = 25
        ' * 200 \ 100 = 50. A zero or negative range is replaced by 1, which avoids a division by
        ' zero.
        Dim x As Integer = (_horizontalValue - _minimumHorizontalValue) * Width \ Math.Max(1, _maximumHorizontalValue - _minimumHorizontalValue)
        Dim y As Integer = (_verticalValue - _minimumVerticalValue) * Height \ Math.Max(1, _maximumVerticalValue - _minimumVerticalValue)
        indicatorRectangle = New Rectangle(x - Me.IndicatorSize.Width, y - Me.IndicatorSize.Height, Me.IndicatorSize.Width, Me.IndicatorSize.Height)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The values at a point: the minimums at the top left, the maximums at the bottom right.
    ''' </summary>
    Private Sub SetValues(point As Point)
        ' The point is clamped to 0..Width before scaling, so dragging outside the pad pins the
        ' value to its minimum or maximum. With a width of 200 and a range of 0 to 100, X = 50
        ' gives 50 * 100 \ 200 = 25 and X = -10 gives 0. Integer division truncates, so X = 3
        ' gives 1.
        _horizontalValue = _minimumHorizontalValue + Math.Max(0, Math.Min(point.X, Width)) * (_maximumHorizontalValue - _minimumHorizontalValue) \ Math.Max(1, Width)
        _verticalValue = _minimumVerticalValue + Math.Max(0, Math.Min(point.Y, Height)) * (_maximumVerticalValue - _minimumVerticalValue) \ Math.Max(1, Height)
    End Sub


End Class
