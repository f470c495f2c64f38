Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

''' <summary>
''' Represents a button. Mouse, pen and keyboard events are raised in response to user interaction.
''' </summary>
<DefaultProperty("Text")> _
<DefaultEvent("Click")> _
<System.Xml.Serialization.XmlType("VellaZa.Suite.Controls.Button")> _
Partial Public Class Button
    Inherits UserControl

#Region "Declare objects"

    'Drawing
    '- Gradient
    Private _normalGradientBrush As LinearGradientBrush
    Private _highlightGradientBrush As LinearGradientBrush
    Private _checkedGradientBrush As LinearGradientBrush
    Private _pressedGradientBrush As LinearGradientBrush
    '- Gradient sheen
    Private _sheenGradientBrush As LinearGradientBrush
    '- Gradient border
    Private _checkedBorderGradientBrush As LinearGradientBrush
    Private _checkedBorderGradientPen As Pen

    'Conditionals
    Private _buttonState As ButtonState = ButtonState.Normal
    Private _isMouseHover As Boolean
    Private _blendColor As ColorBlend

    'Properties
    '- Style
    Private _style As ButtonStyles = ButtonStyles.Office
    '- Shape
    Private _rounded As Boolean
    '- Checkable
    Private _checkable As Boolean
    Private _checked As Boolean
    '- Background colors
    Private _normalStartColor As Color = SystemColors.Control
    ''' <summary>
    ''' Created only in RecreateGradientBrushes and used only to recolour the rounded corners.
    ''' </summary>
    Private _normalBackPen As Pen
    Private _normalEndColor As Color = SystemColors.Control
    Private _highlightStartColor As Color = Color.FromArgb(245, 185, 60)
    Private _pressedStartColor As Color = Color.FromArgb(245, 185, 60)
    Private _highlightEndColor As Color = Color.FromArgb(255, 241, 155)
    Private _pressedEndColor As Color = Color.FromArgb(255, 241, 155)
    ''' <summary>
    ''' Alpha 128 of 255 lets the surface beneath show through the checked gradient at about half
    ''' strength.
    ''' </summary>
    Private _checkedStartColor As Color = Color.FromArgb(128, 245, 185, 60)
    Private _checkedEndColor As Color = Color.FromArgb(128, 255, 241, 155)
    Private _gradientDirection As LinearGradientMode = LinearGradientMode.Vertical
    '- Border
    Private _borderStyle As BorderStyle = BorderStyle.None
    Private _borderColor As Color = Color.FromArgb(214, 181, 100)
    Private _borderPen As Pen
    Private _CheckedHighlightBorderColor As Color = Color.FromArgb(215, 155, 30)
    Private _checkedLowlightBorderColor As Color = Color.FromArgb(245, 185, 60)
    '- Font
    Private _font As Font = New Font("Tahoma", 8, FontStyle.Regular)
    Private _fontBold As Font = New Font("Tahoma", 8, FontStyle.Bold)
    Private _fontColor As Color = Color.FromArgb(255, 21, 66, 139)
    Private _fontBodyColor As Color = Color.FromArgb(255, 81, 126, 199)
    '- Text
    Private _text As String = ""
    Private _textBody As String = ""
    '- Images
    Private _image As Image
    ''' <summary>
    ''' Holds _image, _imageCold or _imageHot, as chosen by ImageMode. OnPaint draws only this
    ''' field.
    ''' </summary>
    Private _imageToDraw As Image
    Private _imageCold As Image
    Private _imageHot As Image
    Private _imageMode As ImageModes = ImageModes.Normal
    Private _imageColdAlpha As Single = 0.5F

    'Enumerations
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Private Enum ButtonState As Integer
        Normal = 0
        Highlight = 1
        Pressed = 2
        Disabled = 3
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Enum ButtonStyles As Integer
        None = 0
        Office = 1
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Enum ImageModes As Integer
        Normal = 0
        Cold = 1
        Hot = 2
    End Enum

#End Region

#Region "Scaffolding"

    ''' <summary>
    ''' Sets the correct styles for double buffering.
    ''' </summary>
    ''' <remarks>http://msdn.microsoft.com/library/default.asp?url=/library/en-us/dnwinforms/html/userpaint.asp</remarks>
    Public Sub New()
        InitializeComponent()

        'Turn on the 'userpaint' style
        '- This means that the control does all of its own painting
        '- NOTE: DoubleBuffer is ignored if the system does not have enough memory, you can also use non-client metrics for scroll bars and captions
        'Turn on the 'AllPaintingWMPaint' style
        '- OnPaintBackground will NOT be called (Thus WM_ERASEBKGND is not fired), you must handle everything
        'Turn on the 'Double Buffer' style
        '- My rendering will be double buffered before it is displayed
        'Turn on the 'ResizeRedraw' control style
        '- If the user resizes the control it forces a re-paint
        'Turn on 'StandardClick'
        'Indicates that the control raises Click, DoubleClick, and MouseClick events.
        Me.SetStyle(ControlStyles.StandardClick Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)

        'Define pens
        _borderPen = New Pen(_borderColor)

        'Set default values
        Me.Text = _text
        Me.FontColor = _fontColor

        'Setup
        Call RecreateGradientBrushes()

    End Sub

    ''' <summary>
    ''' Processes WM_PAINT messages.
    ''' Use this method to customise the drawing of a control.
    ''' When overriding, you can use the inherited method to provide standard drawing and then customise x.
    ''' NOTE: OnPaint virtual method is called by Invalidate, ControlPaint.DrawBorder etc. Do not call it directly!!! e.Graphics dereferencing causes this class to throw an error.
    ''' </summary>
    ''' <param name="e">A System.Windows.Forms.PaintEventArgs that contains the event data.</param>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Painting stops after the base call until RecreateGradientBrushes has run at the end of
        ' the constructor.
        MyBase.OnPaint(e)
        'Get out if the initialization isn't complete yet
        If _normalGradientBrush Is Nothing Then Exit Sub
        'Area to paint
        Dim rc As Rectangle = New Rectangle(0, 0, Width - 1, Height - 1) 'Asign painted area
        'Depending on the state of the button
        Select Case _buttonState
            ' The checked look is painted only in the Normal state. Hover and press use the
            ' highlight and pressed gradients whether or not the button is checked.
            Case ButtonState.Normal
                'Not checkable
                'Checkable, not checked
                'Checkable, checked
                If _checkable AndAlso _checked Then
                    ' Only the invalidated area is filled. The brush spans the whole
                    ' DisplayRectangle, so the gradient stays aligned however small the clip is.
                    e.Graphics.FillRectangle(_checkedGradientBrush, e.ClipRectangle)
                    ' rc is one pixel smaller than the control because DrawRectangle covers
                    ' width+1 by height+1 pixels. At 85x26 the outline spans x 0..84 and y 0..25.
                    e.Graphics.DrawRectangle(_checkedBorderGradientPen, rc)
                Else
                    e.Graphics.FillRectangle(_normalGradientBrush, e.ClipRectangle)
                    If _borderStyle = BorderStyle.FixedSingle Then
                        e.Graphics.DrawRectangle(_borderPen, rc)
                    End If
                End If
            Case ButtonState.Highlight
                e.Graphics.FillRectangle(_highlightGradientBrush, e.ClipRectangle)
                ' The sheen covers the top Height / 2.25 pixels, e.g. 26 / 2.25 = 11.56, which
                ' CInt rounds to 12. RecreateGradientBrushes builds the sheen brush over the same
                ' height, so the two expressions must change together.
                e.Graphics.FillRectangle(_sheenGradientBrush, 0, 0, Width, CInt(Height / 2.25))
                e.Graphics.DrawRectangle(_borderPen, rc)
                ' Rounded repaints the four corner pixels of the border in the normal start
                ' colour, so the corners look clipped. This is done only in the Highlight state.
                If _rounded Then 'Fix borders
                    e.Graphics.DrawLine(_normalBackPen, -1, 0, 0, 0)
                    e.Graphics.DrawLine(_normalBackPen, Width + 1, 0, Width - 1, 0)
                    e.Graphics.DrawLine(_normalBackPen, -1, Height - 1, 0, Height - 1)
                    e.Graphics.DrawLine(_normalBackPen, Width, Height - 1, Width - 1, Height - 1)
                End If
            Case ButtonState.Pressed
                e.Graphics.FillRectangle(_pressedGradientBrush, e.ClipRectangle)
                e.Graphics.FillRectangle(_sheenGradientBrush, 0, 0, Width, CInt(Height / 2.25))
                e.Graphics.DrawRectangle(_borderPen, rc)
        End Select

        'Image
        Dim xPos As Integer = 4
        Dim yPos As Integer = 4
        If _imageToDraw IsNot Nothing Then
            ' The image is centred vertically with integer division, e.g. height 26 and a 16 px
            ' image give 13 - 8 = 5.
            e.Graphics.DrawImage(_imageToDraw, xPos, Me.Height \ 2 - _imageToDraw.Height \ 2, _imageToDraw.Width, _imageToDraw.Height)
            ' Text starts 4 px after the image, e.g. 4 + 16 + 4 = 24. Without an image it starts
            ' at 4.
            xPos += _imageToDraw.Width + 4
        End If

        'Text
        If _text.IsNotEmpty Then
            ' The title height is measured with Font, although the title is drawn with the bold
            ' variant.
            Dim textSize As Size = TextRenderer.MeasureText(_text, Me.Font)
            TextRenderer.DrawText(e.Graphics, _text, _fontBold, New Point(xPos - 1, yPos), If(Me.Enabled, _fontColor, SystemColors.ControlDark))
            ' The body starts 2 px below the title's measured height. The body is then drawn 2 px
            ' higher again, so it sits directly under the title.
            yPos += textSize.Height + 2
        End If
        'TextBody
        If _textBody.IsNotEmpty Then
            ' A "|" in TextBody is a line break. The body wraps within the rest of the control to
            ' the right of the image and below the title.
            TextRenderer.DrawText(e.Graphics, _textBody.Replace("|", ControlChars.NewLine), _font, New Rectangle(xPos, yPos - 2, Me.Width - xPos, Me.Height - yPos), If(Me.Enabled, _fontBodyColor, SystemColors.ControlDark), TextFormatFlags.WordBreak)
        End If

        ' The dashed outline is drawn only at design time, so a borderless button stays visible on
        ' the designer surface.
        If Me.DesignMode Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.Black, ButtonBorderStyle.Dashed)

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Style
    ''' </summary>
    ''' <remarks>A <see cref="ButtonStyles">Button.ButtonStyles</see> value. The default is ButtonStyles.Office.</remarks>
    <Category("")> _
    <DefaultValue(GetType(ButtonStyles), "Office")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property Style() As ButtonStyles
        Get
            Return _style
        End Get
        Set(ByVal value As ButtonStyles)
            _style = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Sets whether or not the button has a rounded look. The default is false.
    ''' </summary>
    <Category("")> _
    <DefaultValue(False)> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property Rounded() As Boolean
        Get
            Return _rounded
        End Get
        Set(ByVal value As Boolean)
            _rounded = value
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue(False)> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property Checkable() As Boolean
        Get
            Return _checkable
        End Get
        Set(ByVal value As Boolean)
            _checkable = value
            Call RecreateGradientBrushes()
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue(False)> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            _checked = value
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue(GetType(Color), "Control")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property NormalStartColor() As Color
        Get
            Return _normalStartColor
        End Get
        Set(ByVal value As Color)
            _normalStartColor = value
            Call RecreateGradientBrushes()
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue(GetType(Color), "Control")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property NormalEndColor() As Color
        Get
            Return _normalEndColor
        End Get
        Set(ByVal value As Color)
            _normalEndColor = value
            Call RecreateGradientBrushes()
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue("")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property HighlightStartColor() As Color
        Get
            Return _highlightStartColor
        End Get
        Set(ByVal value As Color)
            _highlightStartColor = value
            ' The pressed colours follow the highlight colours only when set through these
            ' setters. A shift of -32 makes the pressed state darker than hover. The defaults
            ' start out equal.
            _pressedStartColor = Utility.Color.ChangeColorBrightness(_highlightStartColor, -32)
            Call RecreateGradientBrushes()
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue("")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property HighlightEndColor() As Color
        Get
            Return _highlightEndColor
        End Get
        Set(ByVal value As Color)
            _highlightEndColor = value
            _pressedEndColor = Utility.Color.ChangeColorBrightness(_highlightEndColor, -32)
            Call RecreateGradientBrushes()
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property CheckedStartColor() As Color
        Get
            Return _checkedStartColor
        End Get
        Set(ByVal value As Color)
            _checkedStartColor = value
            ' Checked colours rebuild the brushes only while checkable. Otherwise they take effect
            ' when Checkable is set or the control is resized, both of which call
            ' RecreateGradientBrushes.
            If _checkable Then
                Call RecreateGradientBrushes()
                Invalidate()
            End If
        End Set
    End Property

    <Category("")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property CheckedEndColor() As Color
        Get
            Return _checkedEndColor
        End Get
        Set(ByVal value As Color)
            _checkedEndColor = value
            If _checkable Then
                Call RecreateGradientBrushes()
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The direction used in painting the highlight gradient
    ''' </summary>
    ''' <remarks>A <see cref="System.Drawing.Drawing2D.LinearGradientMode">LinearGradientMode</see> value. The default value is vertical.</remarks>
    <Category("")> _
    <DefaultValue("")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property GradientDirection() As LinearGradientMode
        Get
            Return _gradientDirection
        End Get
        Set(ByVal value As LinearGradientMode)
            _gradientDirection = value
            Call RecreateGradientBrushes()
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue(GetType(BorderStyle), "None")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property BorderStyle() As BorderStyle
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As BorderStyle)
            _borderStyle = value
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue(GetType(Color))> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal value As Color)
            _borderColor = value
            ' The old pen is released before the replacement is made, so repeated colour changes
            ' do not leave pens undisposed.
            If _borderPen IsNot Nothing Then _borderPen.Dispose()
            _borderPen = New Pen(_borderColor)
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue("")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property CheckedHighlightBorderColor() As Color
        Get
            Return _CheckedHighlightBorderColor
        End Get
        Set(ByVal value As Color)
            _CheckedHighlightBorderColor = value
            ' The checked border pen is built from these colours inside RecreateGradientBrushes,
            ' so it is rebuilt before the repaint.
            Call RecreateGradientBrushes()
            If _checkable AndAlso _checked Then Invalidate()
        End Set
    End Property

    <Category("")> _
    <DefaultValue("")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property CheckedLowlightBorderColor() As Color
        Get
            Return _checkedLowlightBorderColor
        End Get
        Set(ByVal value As Color)
            _checkedLowlightBorderColor = value
            Call RecreateGradientBrushes()
            If _checkable AndAlso _checked Then Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The font of the text displayed by the control. The default is the value of the Control.DefaultFont property.
    ''' </summary>
    ''' <remarks>A System.Drawing.Font to apply to the text displayed by the control. The default is the value of the Control.DefaultFont property.</remarks>
    <Category("")> _
    <DefaultValue(GetType(Font), "")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Overrides Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            ' Nothing is ignored, so _font and _fontBold are never Nothing when OnPaint uses them.
            ' The control disposes the previous font when a new one is set, including a font that
            ' was passed in earlier.
            If value IsNot Nothing Then
                If value IsNot _font Then _font?.Dispose()
                _fontBold?.Dispose()
                _font = value
                ' The bold variant is always derived from the current font and is used for the
                ' title.
                _fontBold = New Font(_font, FontStyle.Bold)
                Invalidate()
            End If
        End Set
    End Property

    <Category("")> _
    <DefaultValue(GetType(Color), "255,21,66,139")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property FontColor() As Color
        Get
            Return _fontColor
        End Get
        Set(ByVal value As Color)
            _fontColor = value
            Invalidate()
        End Set
    End Property

    <Category("")> _
    <Description("")> _
    <[Browsable](True)> _
    <DefaultValue(GetType(Color), "255,81,126,199")> _
    Public Property FontBodyColor() As Color
        Get
            Return _fontBodyColor
        End Get
        Set(ByVal value As Color)
            _fontBodyColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The text associated with this control. The default is an empty string ("").
    ''' </summary>
    ''' <remarks>The text associated with the control.</remarks>
    <Category("")> _
    <DefaultValue("")> _
    <Description("")> _
    <[Browsable](True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The text body associated with this control. The default is an empty string ("").
    ''' </summary>
    ''' <remarks>The text body associated with the control.</remarks>
    <Category("")> _
    <DefaultValue("")> _
    <Description("")> _
    <[Browsable](True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property TextBody() As String
        Get
            Return _textBody
        End Get
        Set(ByVal value As String)
            _textBody = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The image that is displayed on the button.
    ''' </summary>
    ''' <remarks>
    ''' The System.Drawing.Image to display on the button control. The default is a null reference.
    ''' </remarks>
    <Category("")> _
    <DefaultValue(GetType(Image), Nothing)> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value

            ' Clearing the image also clears both derived images and the image to draw, so nothing
            ' stale is painted.
            If _image Is Nothing Then
                _imageCold?.Dispose()
                _imageHot?.Dispose()
                _imageCold = Nothing
                _imageHot = Nothing
                _imageToDraw = Nothing
                Invalidate()
                Exit Property
            End If

            'Do cold image first
            _imageCold?.Dispose()
            _imageHot?.Dispose()
            _imageCold = Utility.Image.GreyscaleImage(_image, _imageColdAlpha)

            ' The hot image is a copy of the original, redrawn over itself with saturation factor
            ' 2.0.
            _imageHot = New Bitmap(_image)
            Using g As Graphics = Graphics.FromImage(_imageHot),
                  atts As Imaging.ImageAttributes = PictureBoxEx.GetSaturationImageAttributes(2.0F)
                g.DrawImage(_image, New Rectangle(0, 0, _image.Width, _image.Height), 0, 0, _image.Width, _image.Height, GraphicsUnit.Pixel, atts)
            End Using

            ' Reapplies the current mode so _imageToDraw points at one of the new images and the
            ' control repaints. This must come after both derived images exist.
            ImageMode = _imageMode

        End Set
    End Property

    <Category("")> _
    <DefaultValue(GetType(ImageModes), "Normal")> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property ImageMode() As ImageModes
        Get
            Return _imageMode
        End Get
        Set(ByVal value As ImageModes)
            _imageMode = value
            ' Without an image the mode is only stored. It is applied once Image is set.
            If _image IsNot Nothing Then
                Select Case _imageMode
                    Case ImageModes.Normal : _imageToDraw = _image
                    Case ImageModes.Cold : _imageToDraw = _imageCold
                    Case ImageModes.Hot : _imageToDraw = _imageHot
                End Select
                Me.Invalidate()
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <DefaultValue(0.5F)> _
    <Description("")> _
    <[Browsable](True)> _
    Public Property ImageColdAlpha() As Single
        Get
            Return _imageColdAlpha
        End Get
        Set(ByVal value As Single)
            ' Values 0 and 1 are both accepted. Anything outside throws, and the stored value is
            ' left unchanged.
            If (value < 0) OrElse (value > 1) Then Throw New ArgumentOutOfRangeException("ImageColdAlpha", "The range needs to be 0 to 1.")
            _imageColdAlpha = value
            If _image IsNot Nothing Then
                'Do cold image
                _imageCold?.Dispose()
                _imageCold = Utility.Image.GreyscaleImage(_image, _imageColdAlpha)
                ' The cold image is rebuilt from the original image, not from the previous cold
                ' image.
                If _imageMode = ImageModes.Cold Then ImageMode = _imageMode
            End If
        End Set
    End Property

#End Region

#Region "Mouse Events"

    ''' <summary>
    ''' Title and body colours depend on Enabled, so the control must repaint when Enabled changes.
    ''' </summary>
    Private Sub Button_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        Invalidate()
    End Sub

    ''' <summary>
    ''' Every gradient brush is tied to the control's size, so a resize must rebuild them.
    ''' ResizeRedraw then triggers the repaint.
    ''' </summary>
    Private Sub Button_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Call RecreateGradientBrushes()
    End Sub

    Private Sub Button_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
        _buttonState = ButtonState.Highlight
        _isMouseHover = True
        Invalidate()
    End Sub

    Private Sub Button_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave
        _buttonState = ButtonState.Normal
        _isMouseHover = False
        Invalidate()
    End Sub

    Private Sub Button_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        ' Only the left button shows the pressed look. Other buttons leave the state unchanged.
        If (e.Button = MouseButtons.Left) Then
            _buttonState = ButtonState.Pressed
            Invalidate()
        End If
    End Sub

    Private Sub Button_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        'Two cases:
        '1) Pressing a button in and then moving the mouse cursor away.
        'In this case the button state toggles from pressed to normal.
        '
        '2) Clicking or pressing down a button and then releasing it (the most familiar situation).
        'After a button is released the state is toggled from pressed to highlight.
        If (_isMouseHover = True) Then
            ' _isMouseHover tells whether the cursor is still over the control, so releasing
            ' inside returns to Highlight and releasing outside returns to Normal.
            _buttonState = ButtonState.Highlight
        Else
            _buttonState = ButtonState.Normal
        End If
        Invalidate()
    End Sub

#End Region

#Region "Camouflage General Drawing (Background Only)"

    ''' <summary>
    ''' Disposes and rebuilds every gradient brush and the checked border pen from the current
    ''' colours, direction and size. It must run whenever any of these change.
    ''' </summary>
    Private Sub RecreateGradientBrushes()
        ' The current brushes are kept while the control is too small for any gradient.
        If Me.DisplayRectangle.Width < 1 OrElse Me.DisplayRectangle.Height < 1 OrElse Me.Width < 1 OrElse CInt(Height / 2.25) < 1 Then Exit Sub
        'Sanity
        If _normalGradientBrush IsNot Nothing Then _normalGradientBrush.Dispose()
        If _highlightGradientBrush IsNot Nothing Then _highlightGradientBrush.Dispose()
        If _checkedGradientBrush IsNot Nothing Then _checkedGradientBrush.Dispose()
        If _pressedGradientBrush IsNot Nothing Then _pressedGradientBrush.Dispose()
        If _sheenGradientBrush IsNot Nothing Then _sheenGradientBrush.Dispose()
        If _checkedBorderGradientBrush IsNot Nothing Then _checkedBorderGradientBrush.Dispose()
        If _checkedBorderGradientPen IsNot Nothing Then _checkedBorderGradientPen.Dispose()

        'Setup
        _normalGradientBrush = New LinearGradientBrush(Me.DisplayRectangle, _normalStartColor, _normalEndColor, _gradientDirection)
        _highlightGradientBrush = New LinearGradientBrush(Me.DisplayRectangle, _highlightStartColor, _highlightEndColor, _gradientDirection)
        _checkedGradientBrush = New LinearGradientBrush(Me.DisplayRectangle, _checkedStartColor, _checkedEndColor, _gradientDirection)
        _pressedGradientBrush = New LinearGradientBrush(Me.DisplayRectangle, _pressedStartColor, _pressedEndColor, _gradientDirection)
        ' White fading from alpha 210 to 90 gives the upper sheen over the highlight and pressed
        ' fills.
        _sheenGradientBrush = New LinearGradientBrush(New Rectangle(0, 0, Me.Width, CInt(Height / 2.25)), Color.FromArgb(210, Color.White), Color.FromArgb(90, Color.White), _gradientDirection)
        _checkedBorderGradientBrush = New LinearGradientBrush(Me.DisplayRectangle, _CheckedHighlightBorderColor, _checkedLowlightBorderColor, LinearGradientMode.Vertical)
        _checkedBorderGradientPen = New Pen(_checkedBorderGradientBrush)
        'Setup color blend for highlight
        _blendColor = New ColorBlend()
        ' The highlight holds its start colour over the first 65% of the gradient, then blends to
        ' the end colour over the last 35%.
        _blendColor.Colors = New Color() {_highlightStartColor, _highlightStartColor, _highlightEndColor}
        _blendColor.Positions = New Single() {0.0F, 0.65F, 1.0F}
        ' InterpolationColors replaces the two-colour blend given to the highlight brush's
        ' constructor.
        _highlightGradientBrush.InterpolationColors = _blendColor

        'For normal back color
        If _normalBackPen IsNot Nothing Then _normalBackPen.Dispose()
        _normalBackPen = New Pen(_normalStartColor)

    End Sub

    ''' <summary>
    ''' Returns the button text when it has content, otherwise the base description.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Not _text.IsEmpty Then Return _text
        Return MyBase.ToString()
    End Function

#End Region

End Class
