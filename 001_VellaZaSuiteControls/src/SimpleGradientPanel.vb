' Draws a panel or button whose background is a linear gradient, an optional centred image and an
' optional border, all composed into an off-screen bitmap, with text rendered on top at paint
' time. RecreateGradient sizes the bitmap and rebuilds the gradient brush, Redraw paints gradient,
' image and border into that bitmap, and OnPaint copies the bitmap to the screen and then draws
' the text. Colour and direction setters rebuild the brush before repainting the bitmap, and other
' visual setters only repaint it. Text setters only invalidate, because text never enters the
' bitmap.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

''' <summary>
'''  Gradient Panel/Buttons
''' </summary>
''' <remarks>
''' This is a heavily optimised and Off-Screen buffer [Anti-Flicker]
''' Gradient Panel/Button, where you have most of the options
''' available to the Control, such as Text/Border colors etc..
''' </remarks>
<Serializable()>
<DefaultEvent("Click")>
<DefaultProperty("StartColor")>
Public Class SimpleGradientPanel

    '  [Methods]
    Public Sub New()
        InitializeComponent()
        ResizeRedraw = True
        DoubleBuffered = True
        ' UserPaint with AllPaintingInWmPaint and OptimizedDoubleBuffer sends all drawing through
        ' OnPaint, with no separate background erase between frames.
        SetStyle(ControlStyles.ContainerControl Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw _
            Or ControlStyles.SupportsTransparentBackColor Or
                        ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ' If the size is still zero here, both calls do nothing and the buffer is first built by
        ' OnResize.
        RecreateGradient()
        Redraw()
    End Sub

    '[Variables]
    Private _gradientBrush As LinearGradientBrush
    ''' <summary>
    ''' Off-screen buffer; _bitmapWidth and _bitmapHeight record the size it was allocated at, so
    ''' RecreateGradient can skip reallocating when the size is unchanged.
    ''' </summary>
    Private _bitmap As Bitmap
    Private _bitmapWidth As Integer
    Private _bitmapHeight As Integer
    Private _borderStyle As BorderStyle = BorderStyle.None
    Private _borderSides As Border3DSide = Border3DSide.All
    Private _borderColor As Color = Color.Silver
    ''' <summary>
    ''' Created lazily by the BorderColor setter and replaced on every colour change.
    ''' </summary>
    Private _borderPen As Pen
    Private _startColor As Color = Color.LightGray
    Private _endColor As Color = SystemColors.Control
    Private _displayGradient As Boolean = True
    Private _gradientDirection As LinearGradientMode = LinearGradientMode.Vertical
    ''' <summary>
    ''' Kept here and drawn directly in OnPaint, so changing it never needs Redraw.
    ''' </summary>
    Private _text As String = ""
    Private _textFlags As TextFormatFlags =
            TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak
    Private _image As Image

    <Category("")>
    <DefaultValue(GetType(BorderStyle), "None")>
    <Description("")>
    <Browsable(True)>
    Public Property BorderStyle As BorderStyle
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As BorderStyle)
            _borderStyle = value
            Redraw()
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(Border3DSide), "All")>
    <Description("")>
    <Browsable(True)>
    Public Property BorderSides As Border3DSide
        Get
            Return _borderSides
        End Get
        Set(ByVal value As Border3DSide)
            _borderSides = value
            Redraw()
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(Color), "Silver")>
    <Description("")>
    <Browsable(True)>
    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal value As Color)
            _borderColor = value
            ' The old pen is disposed before replacement because each Pen holds a GDI+ handle.
            If (_borderPen IsNot Nothing) Then _borderPen.Dispose()
            _borderPen = New Pen(_borderColor)
            Redraw()
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(Color), "LightGray")>
    <Description("")>
    <Browsable(True)>
    Public Property StartColor As Color
        Get
            Return _startColor
        End Get
        Set(ByVal value As Color)
            _startColor = value
            ' The colours are fixed into the brush when it is constructed, so the brush must be
            ' rebuilt before Redraw can show the new colour.
            RecreateGradient()
            Redraw()
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(Color), "Control")>
    <Description("")>
    <Browsable(True)>
    Public Property EndColor As Color
        Get
            Return _endColor
        End Get
        Set(ByVal value As Color)
            _endColor = value
            RecreateGradient()
            Redraw()
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue(True)>
    <Description("")>
    <Browsable(True)>
    Public Property DisplayGradient As Boolean
        Get
            Return _displayGradient
        End Get
        Set(ByVal value As Boolean)
            _displayGradient = value
            Redraw()
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(LinearGradientMode), "Vertical")>
    <Description("")>
    <Browsable(True)>
    Public Property GradientDirection As LinearGradientMode
        Get
            Return _gradientDirection
        End Get
        Set(ByVal value As LinearGradientMode)
            _gradientDirection = value
            RecreateGradient()
            Redraw()
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue("")>
    <Description("")>
    <Browsable(True)>
    Public Overrides Property Text As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            ' MyBase.Text keeps the base control's Text in step; only Invalidate follows, since
            ' text is painted live rather than buffered.
            _text = value
            MyBase.Text = value
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(TextFormatFlags), "HorizontalCenter,VerticalCenter,WordBreak")>
    <Description("")>
    <Browsable(True)>
    Public Property TextFlags As TextFormatFlags
        Get
            Return _textFlags
        End Get
        Set(ByVal value As TextFormatFlags)
            _textFlags = value
            Invalidate()
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(Image), Nothing)>
    <Description("")>
    <Browsable(True)>
    Public Property Image As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
            Redraw()
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        ' A Bitmap cannot have a zero dimension, for example when the control is collapsed, so the
        ' buffer keeps its last size until the control is visible again.
        If Width <> 0 AndAlso Height <> 0 Then
            RecreateGradient()
            Redraw()
        End If
        MyBase.OnResize(eventargs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Clearing first covers the case where the bitmap is skipped below.
        e.Graphics.Clear(BackColor)

        ' When neither gradient, border nor image is on, only the BackColor clear above shows.
        If _displayGradient OrElse _borderStyle <> BorderStyle.None OrElse _image IsNot Nothing Then
            e.Graphics.DrawImage(_bitmap, 0, 0, _bitmapWidth, _bitmapHeight)
        End If

        If _text.IsNotEmpty() Then
            ' Text is drawn over the bitmap across the whole client area, placed by _textFlags.
            TextRenderer.DrawText(e.Graphics, _text, Font, ClientRectangle, ForeColor, _textFlags)
        End If
    End Sub

    Private Sub RecreateGradient()
        If (Width > 0 AndAlso Height > 0) Then
            ' The bitmap is reallocated only on a size change: resizing 200x100 to 200x120
            ' replaces it, while a colour change reuses it.
            If (_bitmap Is Nothing OrElse _bitmapWidth <> Width OrElse _bitmapHeight <> Height) Then
                If (_bitmap IsNot Nothing) Then _bitmap.Dispose()
                ' Premultiplied ARGB is the pixel format GDI+ blits fastest.
                _bitmap = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppPArgb)
                _bitmapWidth = Width
                _bitmapHeight = Height
            End If

            If (_gradientBrush IsNot Nothing) Then _gradientBrush.Dispose()
            ' The brush is rebuilt on every call, even at an unchanged size, because the colours
            ' or direction may have changed.
            _gradientBrush = New LinearGradientBrush(DisplayRectangle, _startColor, _endColor, _gradientDirection)
        End If
    End Sub

    Private Sub Redraw()
        ' A brush exists only after RecreateGradient ran at a positive size, and that same run
        ' guarantees the bitmap exists.
        If (_gradientBrush IsNot Nothing) Then
            Using g As Graphics = Graphics.FromImage(_bitmap)
                ' With the gradient off, the image and border are drawn over plain BackColor.
                g.Clear(BackColor)

                If _displayGradient Then
                    g.FillRectangle(_gradientBrush, 0, 0, Width, Height)
                End If

                If (_image IsNot Nothing) Then
                    ' Centring example: in a 200x100 buffer a 50x30 image lands at x = 100 - 25 =
                    ' 75 and y = 50 - 15 = 35.
                    g.DrawImage(_image, _bitmapWidth \ 2 - _image.Width \ 2, _bitmapHeight \ 2 - _image.Height \ 2,
                                _image.Width, _image.Height)
                End If

                If (_borderStyle <> BorderStyle.None) Then
                    ' Assigning the property to itself runs its setter, which creates the pen;
                    ' that setter also performs a nested Redraw and Invalidate.
                    If (_borderPen Is Nothing) Then BorderColor = _borderColor

                    Select Case _borderStyle
                        Case BorderStyle.FixedSingle
                            ' A one-pixel pen outlining a w by h rectangle covers w+1 pixels, so
                            ' subtracting 1 keeps the right and bottom edges inside the buffer,
                            ' for example columns 0 to 199 in a 200-wide buffer.
                            g.DrawRectangle(_borderPen, 0, 0, _bitmapWidth - 1, _bitmapHeight - 1)

                        Case BorderStyle.Fixed3D
                            ' This draws a sunken 3D edge on only the sides selected in
                            ' _borderSides.
                            ControlPaint.DrawBorder3D(g, 0, 0, _bitmapWidth, _bitmapHeight, Border3DStyle.Sunken, _borderSides)
                    End Select
                End If
            End Using
        End If
    End Sub
End Class
