' Shows a strength meter of six outlined segments, the first Value of which are filled with
' orange, yellow and green gradients, painted into an off-screen bitmap. RecreateBuffer sizes the
' bitmap, RedrawBuffer rebuilds the segment brushes and paints into it, and OnPaint only copies it
' to the screen. Resizing, or a change to Value, the segment border colour or BackColor, repaints
' the bitmap before invalidating. Increment and Decrement move Value one step, stopping at 0 and
' at SEGMENTS.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
''' <summary>
'''  Strength Panel/Buttons
''' </summary>
''' <remarks>
''' Optimised for Off-Screen Buffering, so it won't flicker
'''
''' This control needs at least a width of 24px otherwise
''' the gradient/bars will not draw at all [no width available]
''' </remarks>
<DefaultProperty("Value")>
<ToolboxBitmap(GetType(GradientPanel), "Strength.bmp")>
Public Class Strength

    '[Methods]
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor _
            Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ' This only allocates the buffer; nothing is painted into it until a resize or property
        ' change calls RedrawBuffer.
        RecreateBuffer()
    End Sub

    '[Events]
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' The buffer stays Nothing while the control has never had a non-zero size.
        If _buffer IsNot Nothing Then
            e.Graphics.DrawImage(_buffer, 0, 0, _bufferWidth, _bufferHeight)
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' The buffer must match the new size before the segments are laid out across its width.
        RecreateBuffer()
        RedrawBuffer()
    End Sub

    Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
        MyBase.OnBackColorChanged(e)
        ' BackColor clears the buffer and is the base colour of every segment brush, so the buffer
        ' is repainted.
        RedrawBuffer()
        Invalidate()
    End Sub

    '[Variables]
    Private SEGMENTS As Integer = 6
    Private _buffer As Bitmap
    Private _bufferWidth As Integer
    Private _bufferHeight As Integer
    Private _ramp(5) As LinearGradientBrush
    ''' <summary>
    ''' The number of filled segments; the setter does not clamp, so values above 6 fill every
    ''' segment and values below 1 fill none.
    ''' </summary>
    Private _value As Integer
    Private _segmentBorderColor As Color = Color.FromArgb(92, 92, 92)
    Private _segmentBorderPen As Pen

    <Category("")>
    <DefaultValue(0)>
    <Description("")>
    <Browsable(True)>
    Public Property Value As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            _value = value
            RedrawBuffer()
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(Color), "92,92,92")>
    <Description("")>
    <Browsable(True)>
    Public Property SegmentBorderColor As Color
        Get
            Return _segmentBorderColor
        End Get
        Set(ByVal value As Color)
            _segmentBorderColor = value
            If _segmentBorderPen IsNot Nothing Then
                _segmentBorderPen.Dispose()
            End If
            _segmentBorderPen = New Pen(_segmentBorderColor)
            RedrawBuffer()
            Invalidate()
        End Set
    End Property

    Public Sub Decrement()
        If _value <> 0 Then
            Value = _value - 1
        End If
    End Sub

    Public Sub Increment()
        If _value <> SEGMENTS Then
            Value += 1
        End If
    End Sub

    Private Sub RecreateBuffer()
        If Width = 0 OrElse Height = 0 Then
            ' Can't create 0 width bitmap
        Else
            If _buffer Is Nothing OrElse _bufferWidth <> Width OrElse _bufferHeight <> Height Then
                If _buffer IsNot Nothing Then
                    _buffer.Dispose()
                End If
                _buffer = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppPArgb)
                _bufferWidth = Width
                _bufferHeight = Height
            End If
        End If
    End Sub

    Private Sub RedrawBuffer()
        If _bufferWidth <> 0 AndAlso _bufferHeight <> 0 Then
            ' The pen is created here if SegmentBorderColor was never assigned.
            If _segmentBorderPen Is Nothing Then
                _segmentBorderPen = New Pen(_segmentBorderColor)
            End If

            ' Determine segment width
            Dim segmentWidth As Integer = (_bufferWidth \ SEGMENTS) - 2
            ' Width 60 gives 60\6 = 10, minus a 2-pixel gap = 8; width 23 gives 3 - 2 = 1 and
            ' returns, leaving the previous contents, which is why at least 24 pixels are needed.
            If segmentWidth <= 1 Then
                Return
            End If

            ' Create the ramp (6 segments)
            ' Clean up
            For Each brush As LinearGradientBrush In _ramp
                ' The old brushes are disposed first because every redraw replaces all six.
                If brush IsNot Nothing Then
                    brush.Dispose()
                End If
            Next

            ' Segments run left to right as two orange, two yellow and two green, each brush as
            ' wide as the filled interior.
            _ramp(0) = CreateGradientBrush(Color.Orange, Color.OrangeRed, segmentWidth - 1)
            _ramp(1) = CreateGradientBrush(Color.Orange, Color.OrangeRed, segmentWidth - 1)
            _ramp(2) = CreateGradientBrush(Color.FromArgb(246, 232, 0), Color.FromArgb(215, 151, 0), segmentWidth - 1) ' Yellow
            _ramp(3) = CreateGradientBrush(Color.FromArgb(246, 232, 0), Color.FromArgb(215, 151, 0), segmentWidth - 1) ' Yellow
            _ramp(4) = CreateGradientBrush(Color.FromArgb(7, 235, 0), Color.FromArgb(4, 167, 0), segmentWidth - 1) ' Green
            _ramp(5) = CreateGradientBrush(Color.FromArgb(7, 235, 0), Color.FromArgb(4, 167, 0), segmentWidth - 1) ' Green

            ' Draw ramp
            Using g As Graphics = Graphics.FromImage(_buffer)
                g.Clear(BackColor)
                Dim x As Integer = 0
                For i As Integer = 1 To _ramp.Length
                    ' With segmentWidth 8, each step is 10, so the outlines start at x = 0, 10,
                    ' 20, 30, 40 and 50.
                    g.DrawRectangle(_segmentBorderPen, x, 0, segmentWidth, _bufferHeight - 1)

                    ' Value 3 fills the first three segments: orange, orange and yellow.
                    If i <= _value Then
                        ' The fill is inset one pixel inside the outline on every side.
                        g.FillRectangle(_ramp(i - 1), x + 1, 1, segmentWidth - 1, _bufferHeight - 2)
                    End If

                    x += segmentWidth + 2
                Next
            End Using
        End If
    End Sub

    Private Function CreateGradientBrush(ByVal edge As Color, middle As Color, segmentWidth As Integer) As LinearGradientBrush
        Dim blend As New ColorBlend
        ' The edge colour sits at the top and bottom, with the middle colour at the vertical
        ' centre.
        blend.Colors = New Color() {edge, middle, edge}
        blend.Positions = New Single() {0.0F, 0.5F, 1.0F}

        ' The BackColor endpoints are replaced by InterpolationColors, and the vertical mode makes
        ' the colour vary only with y, so the rectangle's width does not affect the result.
        Dim brush As New LinearGradientBrush(New Rectangle(0, 0, segmentWidth, _bufferHeight - 2), BackColor, BackColor,
                                             LinearGradientMode.Vertical) With {
           .InterpolationColors = blend
        }

        Return brush
    End Function

    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Public Enum Styles
        Gradient
        Flat
    End Enum
End Class
