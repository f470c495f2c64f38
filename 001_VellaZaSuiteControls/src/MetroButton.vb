' Draws an optional image followed by text, each vertically centered, on a selectable control with
' a hand cursor. From the single Image, RecreateImages derives normal, hot and disabled variants
' through a color matrix built from the brightness and contrast properties, and reruns whenever
' any of these change. The mouse-enter, mouse-leave and enabled-changed handlers then just point
' _currentImage at one variant and repaint. In label mode no hot variant is built, the mouse
' handlers do nothing and the cursor stays default.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

<DefaultProperty("Image")>
<DefaultEvent("Click")>
Public Class MetroButton

    Sub New()
        InitializeComponent()
        SetStyle(ControlStyles.UserPaint Or _
                         ControlStyles.ResizeRedraw Or _
                         ControlStyles.AllPaintingInWmPaint Or _
                         ControlStyles.OptimizedDoubleBuffer Or _
                         ControlStyles.Selectable, True)

        Cursor = Cursors.Hand
    End Sub

#Region "Properties"
    Private _isLabel As Boolean
    <Browsable(True), Category(""), Description(""), DefaultValue(False)> _
    Public Property IsLabel As Boolean
        Get
            Return _isLabel
        End Get
        Set(ByVal value As Boolean)
            _isLabel = value
            ' Rebuilding lets a label drop its hot image, or a button regain it.
            Cursor = If(value, Cursors.Default, Cursors.Hand)

            RecreateImages()
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' _currentImage holds no bitmap of its own; it refers to one of the three variants below.
    ''' </summary>
    Private _currentImage As Image
    Private _image As Image
    <Browsable(True), Category(""), Description(""), DefaultValue(GetType(Image), Nothing)> _
    Public Property Image As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
            RecreateImages()
        End Set
    End Property

    Private _imageNormal As Image
    Private _imageHot As Image
    Private _imageDisabled As Image

    ''' <summary>
    ''' Kept in its own field rather than the base Text; the attributes make the overridden property
    ''' show and be saved in the designer.
    ''' </summary>
    Private _text As String = ""
    <Browsable(True), Category(""), Description(""), DefaultValue("")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
            Invalidate()
        End Set
    End Property

    Private _imageNormalBrightness As Single = 0.0F
    <Browsable(True), Category(""), Description(""), DefaultValue(GetType(Single), "0.0")> _
    Public Property ImageNormalBrightness() As Single
        Get
            Return _imageNormalBrightness
        End Get
        Set(value As Single)
            _imageNormalBrightness = value
            RecreateImages()
        End Set
    End Property

    ''' <summary>
    ''' Contrast multiplies each color channel: at the default 0.5 a channel value of 200 becomes
    ''' 100.
    ''' </summary>
    Private _imageNormalContrast As Single = 0.5F
    <Browsable(True), Category(""), Description(""), DefaultValue(GetType(Single), "0.5")> _
    Public Property ImageNormalContrast() As Single
        Get
            Return _imageNormalContrast
        End Get
        Set(value As Single)
            _imageNormalContrast = value
            RecreateImages()
        End Set
    End Property

    Private _imageHotBrightness As Single = 0.0F
    <Browsable(True), Category(""), Description(""), DefaultValue(GetType(Single), "0.0")> _
    Public Property ImageHotBrightness() As Single
        Get
            Return _imageHotBrightness
        End Get
        Set(value As Single)
            _imageHotBrightness = value
            RecreateImages()
        End Set
    End Property

    ''' <summary>
    ''' With both hot defaults at 0, every color channel is scaled to 0, so hovering shows the
    ''' image's shape in black with its alpha kept.
    ''' </summary>
    Private _imageHotContrast As Single = 0.0F
    <Browsable(True), Category(""), Description(""), DefaultValue(GetType(Single), "0.0")> _
    Public Property ImageHotContrast() As Single
        Get
            Return _imageHotContrast
        End Get
        Set(value As Single)
            _imageHotContrast = value
            RecreateImages()
        End Set
    End Property

    Private _imageDisabledBrightness As Single = 0.0F
    <Browsable(True), Category(""), Description(""), DefaultValue(GetType(Single), "0.0")> _
    Public Property ImageDisabledBrightness() As Single
        Get
            Return _imageDisabledBrightness
        End Get
        Set(value As Single)
            _imageDisabledBrightness = value
            RecreateImages()
        End Set
    End Property

    ''' <summary>
    ''' The default 0.85 dims the disabled image slightly: a channel value of 200 becomes 170.
    ''' </summary>
    Private _imageDisabledContrast As Single = 0.85F
    <Browsable(True), Category(""), Description(""), DefaultValue(GetType(Single), "0.85")> _
    Public Property ImageDisabledContrast() As Single
        Get
            Return _imageDisabledContrast
        End Get
        Set(value As Single)
            _imageDisabledContrast = value
            RecreateImages()
        End Set
    End Property
#End Region

#Region "Event Handling Methods"
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim x As Integer

        If _currentImage IsNot Nothing Then
            ' x starts at 0, so the image sits at the left edge; a 16-pixel image in a 30-pixel
            ' control lands at y = 15 - 8 = 7.
            Dim y As Integer = (Height \ 2) - (_currentImage.Height \ 2)
            e.Graphics.DrawImage(_currentImage, x, y, _currentImage.Width, _currentImage.Height)
            ' Text starts after the image plus DRAW_PADDING, so a 16-pixel image puts the text at
            ' x = 18.
            x += _currentImage.Width + DRAW_PADDING
        End If
        If _text.IsNotEmpty() Then
            Dim sz As Size = TextRenderer.MeasureText(_text, Font)
            ' The text is centered the same way and always drawn black, whatever ForeColor or
            ' Enabled is.
            TextRenderer.DrawText(e.Graphics, _text, Font, New Point(x, (Height \ 2) - (sz.Height \ 2)), Color.Black)
            x += sz.Width
        End If
    End Sub

    Private Sub MetroButton_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        ' Hover is not considered here, so a pointer already over the control sees the normal
        ' image until it leaves and re-enters.
        If Enabled Then
            _currentImage = _imageNormal
        Else
            _currentImage = _imageDisabled
        End If
        Invalidate()
    End Sub

    Private Sub MetroButton_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        ' A label keeps whatever image is current when the pointer moves over it.
        If _isLabel Then Return
        _currentImage = _imageHot
        Invalidate()
    End Sub

    Private Sub MetroButton_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        If _isLabel Then Return
        _currentImage = _imageNormal
        Invalidate()
    End Sub
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Every appearance change rebuilds from _image and resets to the normal image, whatever the
    ''' hover or enabled state, until the next mouse enter, mouse leave or enabled change. A label
    ''' builds no hot image, since its mouse handlers never switch images.
    ''' </summary>
    Private Sub RecreateImages()
        If _currentImage IsNot Nothing Then _currentImage.Dispose()
        If _imageNormal IsNot Nothing Then _imageNormal.Dispose()
        If _imageHot IsNot Nothing Then _imageHot.Dispose()
        If _imageDisabled IsNot Nothing Then _imageDisabled.Dispose()
        ' With no source image every variant is cleared, and OnPaint then draws only the text.
        If _image IsNot Nothing Then
            ' Each variant is a new bitmap owned by this control and disposed at the top of the
            ' next rebuild.
            _imageNormal = BrightnessImage(_image, _imageNormalContrast, _imageNormalBrightness)
            _imageDisabled = BrightnessImage(_image, _imageDisabledContrast, _imageDisabledBrightness)
            If Not _isLabel Then
                _imageHot = BrightnessImage(_image, _imageHotContrast, _imageHotBrightness)
            Else
                _imageHot = Nothing
            End If
            _currentImage = _imageNormal
        Else
            _imageNormal = Nothing
            _imageHot = Nothing
            _imageDisabled = Nothing
            _currentImage = Nothing
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' Returns a new bitmap of the same size in which each pixel's red, green and blue are
    ''' multiplied by contrast and then raised by brightness in the 0 to 1 scale (0.2 adds about 51
    ''' of 255), with alpha unchanged; the caller owns the result.
    ''' </summary>
    Private Function BrightnessImage(ByVal image As Image, ByVal contrast As Single, _
                         ByVal brightness As Single) As Image
        Dim imageAttributes As New ImageAttributes
        Dim bitmap As Bitmap
        Dim graphics As Graphics
        Dim colorMatrix As ColorMatrix

        ' Create the ColorMatrix.
        colorMatrix = New ColorMatrix(New Single()() { _
            New Single() {contrast, 0, 0, 0, 0}, _
            New Single() {0, contrast, 0, 0, 0}, _
            New Single() {0, 0, contrast, 0, 0}, _
            New Single() {0, 0, 0, 1, 0}, _
            New Single() {brightness, brightness, brightness, 0, 1} _
        })

        ' Source and destination are both the image's own pixel rectangle, so the copy is drawn
        ' one to one with only its colors changed.
        Dim bounds As Rectangle = Rectangle.Round(image.GetBounds(GraphicsUnit.Pixel))
        bitmap = New Bitmap(image.Width, image.Height)
        graphics = Graphics.FromImage(bitmap)

        ' Associate the ColorMatrix with the ImageAttributes.
        imageAttributes.SetColorMatrix(colorMatrix)
        graphics.DrawImage(image, bounds, 0, 0, image.Width, image.Height, _
            GraphicsUnit.Pixel, imageAttributes)
        ' Only the bitmap outlives the call; the Graphics and ImageAttributes are released here.
        graphics.Dispose()
        imageAttributes.Dispose()

        Return bitmap
    End Function

#End Region

    ''' <summary>
    ''' Gap in pixels between the image and the text.
    ''' </summary>
    Private Const DRAW_PADDING As Integer = 2
End Class
