Imports VellaZa.Suite.Controls.ExtensionMethods.PaddingExtensions
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Newtonsoft.Json

Partial Public Class PictureBoxEx
    Inherits ScrollableControl

#Region "Private Fields"
    Private _imageHot As Image
    Private _allowPanning As Boolean = False
    Private _borderStyle As BorderStyleFlags = BorderStyleFlags.Border2DNone
    Private _border2DColor As Color = Color.Black
    Private _isAnimating As Boolean
    Private _image As Image
    Private _zoom As Single = 1.0F
    Private _imageMode As ImageModes
    Private _imagePosition As ImagePositionFlags = ImagePositionFlags.MiddleCentre
    Private _interpolationMode As InterpolationMode = InterpolationMode.High
    Private _imagePadding As Padding = Windows.Forms.Padding.Empty
    Private _currentFrame As Integer
    Private _totalFrames As Integer
    Private _enableMouseWheelScrolling As Boolean
#End Region

#Region "Constructors and Initialization"
    ''' <summary>Initializes a new instance of the <see cref="PictureBoxEx"/> class.</summary>
    Public Sub New()
        InitializeComponent()
        ' Double buffering and UserPaint keep painting in OnPaint without flicker. ResizeRedraw
        ' repaints everything on resize because the position depends on Width and Height.
        ' Selectable lets the control take focus for wheel scrolling and arrow keys.
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.Selectable Or
                 ControlStyles.UserMouse Or ControlStyles.SupportsTransparentBackColor, True)

        ' The list must exist before AddLinkedScrollableControl or panning can use it.
        _linkedScrollableControls = New List(Of ScrollableControl)()
        ' AutoScroll lets AutoScrollMinSize, set in UpdateScaleFactor, drive the scroll bars.
        AutoScroll = True

    End Sub
    ''' <summary>
    ''' Stopping here prevents ImageAnimator from calling OnFrameChanged on a disposed control. A
    ''' new AddressOf for the same method and instance compares equal, so it matches the delegate
    ''' that was registered.
    ''' </summary>
    Private Sub ZoomPictureBox_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If _isAnimating Then
            ImageAnimator.StopAnimate(_image, AddressOf OnFrameChanged)
            _isAnimating = False
        End If
        If _imageHot IsNot Nothing Then _imageHot.Dispose()
    End Sub
#End Region

#Region "Subclasses and Nested Types"
    ''' <summary> Indicates the position of an image within the control. </summary>
    <XmlType("PictureBoxEx.ImagePositionFlags")> <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ImagePositionFlags

        ''' <summary>This image position flag specifies that the image should be inside
        '''     in the top left</summary>
        TopLeft = 0

        ''' <summary>This image position flag specifies that the image should be inside
        '''     in the top centre</summary>
        TopCentre = 1

        ''' <summary>This image position flag specifies that the image should be inside
        '''     in the top right</summary>
        TopRight = 2

        ''' <summary>This image position flag specifies that the image should be inside
        '''     in the middle left</summary>
        MiddleLeft = 3

        ''' <summary>This image position flag specifies that the image should be inside
        '''     in the middle centre</summary>
        MiddleCentre = 4

        ''' <summary>This image position flag specifies that the image should be inside
        '''     in the middle right</summary>
        MiddleRight = 5


        ''' <summary>This image position flag specifies that the image should be inside
        '''     in the bottom left</summary>
        BottomLeft = 6

        ''' <summary>This image position flag specifies that the image should be inside
        '''     in the bottom centre</summary>
        BottomCentre = 7

        ''' <summary>This image position flag specifies that the image should be inside
        '''     in the bottom right</summary>
        BottomRight = 8


        ''' <summary>This image position flag specifies that the image should be stretched
        '''     to fill the view</summary>
        FitToView = 9

        ''' <summary>This image position flag specifies that the image should fit the view
        '''     keeping its aspect ratio</summary>
        FitToViewRatio = 10

    End Enum

    ''' <summary>Indicates the type of border drawn.</summary>
    <XmlType("PictureBoxEx.BorderStyleFlags")> <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum BorderStyleFlags
        ''' <summary>This border style specifies that the image should have no types of borders.</summary>
        Border2DNone = 0

        ''' <summary>This border style specifies that the image should have a dashed line type border.</summary>
        Border2DDashed = &H10002

        ''' <summary>This border style specifies that the image should have a dotted line type border.</summary>
        Border2DDotted = &H10001

        ''' <summary>This border style specifies that the image should have a inset line type border.</summary>
        Border2DInset = &H10004

        ''' <summary>This border style specifies that the image should have a outset line type border.</summary>
        Border2DOutset = &H10005

        ''' <summary>This border style specifies that the image should have a solid line type border.</summary>
        Border2DSolid = &H10003


        ''' <summary>This border style specifies that the image should have a 3D border.</summary>
        Border3DAdjust = 8192

        ''' <summary>
        ''' The 3D values mirror Border3DStyle, because OnPaint casts them directly to that type.
        ''' The 2D values are ButtonBorderStyle's plus 65536, which OnPaint takes off, so
        ''' that no 2D value equals a 3D one.
        ''' </summary>
        Border3DBump = 9

        Border3DEtched = 6

        Border3DFlat = 16394

        Border3DRaised = 5

        Border3DRaisedInner = 4

        Border3DRaisedOuter = 1

        Border3DSunken = 10

        Border3DSunkenInner = 8

        Border3DSunkenOuter = 2

    End Enum

    ''' <summary>Determines the image mode.</summary>
    <XmlType("PictureBoxEx.ImageModes")> <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum ImageModes

        ''' <summary>The image will displays there original palette color.</summary>
        Normal

        ''' <summary>The image will displays with a pink tone
        '''     in his palette color.</summary>
        [Hot]

        ''' <summary>The image will displays with a blue tone and in a inactive state
        '''     in his palette color.</summary>
        Cold

    End Enum
#End Region

#Region "Public Events"
    ''' <summary>Occurs when [frame changed].</summary>
    Public Event FrameChanged As FrameChangedEventHandler
#End Region

#Region "Public Properties"
    ''' <summary>Gets or sets the allow panning.</summary>
    ''' <value>The allow panning.</value>
    <Category("")> <DefaultValue(False)> <Description("")> <Browsable(True)>
    Public Property AllowPanning() As Boolean
        Get
            Return _allowPanning
        End Get
        Set(value As Boolean)
            _allowPanning = value
        End Set
    End Property

    ''' <summary>Gets or sets a value indicating the border style.</summary>
    ''' <value>The border style.</value>
    <Category("")> <DefaultValue(GetType(BorderStyleFlags), "Border2DNone")> <Description("")> <Browsable(True)>
    Public Property BorderStyle() As BorderStyleFlags
        Get
            Return _borderStyle
        End Get
        Set(value As BorderStyleFlags)
            _borderStyle = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Gets or sets the border2D color.</summary>
    ''' <value>The border2D color.</value>
    <Category("")> <DefaultValue(GetType(Color), "Black")> <Description("")> <Browsable(True)>
    Public Property Border2DColor() As Color
        Get
            Return _border2DColor
        End Get
        Set(value As Color)
            _border2DColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Shows the TabIndex
    ''' property at Property Browser
    ''' in Design-Time Mode.</summary>
    ''' <value>The tab index.</value>
    <Category("")> <Description("")> <Browsable(True)>
    <DefaultValue(0)> <EditorBrowsable(EditorBrowsableState.Always)>
    Public Overloads Property TabIndex() As Integer
        Get
            Return MyBase.TabIndex
        End Get
        Set(value As Integer)
            MyBase.TabIndex = value
        End Set
    End Property

    ''' <summary>Shows the TabStop
    ''' property at Property Browser
    ''' in Design-Time Mode.</summary>
    ''' <value>The tab stop.</value>
    <Category("")> <Description("")> <Browsable(True)>
    <DefaultValue(True)> <EditorBrowsable(EditorBrowsableState.Always)>
    Public Overloads Property TabStop() As Boolean
        Get
            Return MyBase.TabStop
        End Get
        Set(value As Boolean)
            MyBase.TabStop = value
        End Set
    End Property

    ''' <summary>Gets a value indicating whether the current image can animate.</summary>
    ''' <value>true if this instance can animate; otherwise, false.</value>
    <Category("")> <DefaultValue(False)> <Description("")> <Browsable(False)>
    <XmlIgnore> <JsonIgnore>
    Public ReadOnly Property CanAnimate() As Boolean
        Get
            If _image IsNot Nothing Then
                Try
                    Return ImageAnimator.CanAnimate(_image)
                Catch gEx As Exception
                    ' An image that throws is reported as not animatable, and its animation is
                    ' stopped.
                    If _isAnimating Then ImageAnimator.StopAnimate(_image, AddressOf OnFrameChanged)
                    _isAnimating = False
                    Return False
                End Try
            End If
            Return False
        End Get
    End Property

    ''' <summary>Gets a value indicating whether this instance is animating.</summary>
    ''' <value>true if this instance is animating; otherwise, false.</value>
    <Category("")> <DefaultValue(False)> <Description("")> <Browsable(False)>
    <XmlIgnore> <JsonIgnore>
    Public ReadOnly Property IsAnimating() As Boolean
        Get
            Return _isAnimating
        End Get
    End Property

    ''' <summary>Gets or sets the image that this PictureBoxEx control displays.</summary>
    ''' <value>An <see cref = "Image"/>
    ''' that represents the image displayed in the control.</value>
    <Category("Appearance")> <DefaultValue(GetType(Image), Nothing)> <Description("The image to display within the control.")>
    <Browsable(True)>
    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(value As Image)
            ' The old animation must be stopped before _image is replaced, because StopAnimate has
            ' to receive the same image instance that was passed to Animate.
            If _isAnimating Then
                ImageAnimator.StopAnimate(_image, AddressOf OnFrameChanged)
                _isAnimating = False
            End If

            _image = value
            ' The hot copy was built from the previous image. It is disposed and cleared here so
            ' that ImageMode can rebuild it for the new one.
            If _imageHot IsNot Nothing Then _imageHot.Dispose()
            _imageHot = Nothing
            _totalFrames = 0
            ' PlayIfAnimation may clear Image again by re-entering this setter if the new image
            ' cannot be queried.
            PlayIfAnimation()
            UpdateScaleFactor()

            If _image IsNot Nothing Then
                ' Reassigning the current mode rebuilds the Hot copy for the new image and
                ' invalidates the control.
                ImageMode = ImageMode
            Else
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>Gets or sets the zoom factor applied to the image.</summary>
    ''' <value>The image zoom factor.</value>
    <Category("Appearance")> <DefaultValue(1.0F)> <Description("The zoom factor for the displayed image. Less than 1 reduces the zoom, and more than 1 increases the zoom (maginifies). 1.0 is original size.")>
    <Browsable(True)>
    Public Property Zoom() As Single
        Get
            Return _zoom
        End Get
        Set(value As Single)
            'If the value passed in has an undesirable value, then automatically reset to a default value.
            If value < 0.0F Or value < 0.00001F Then
                value = 0.00001F
            End If

            _zoom = value
            ' The scroll range is updated before repainting so that the scroll bars match the new
            ' zoom.
            UpdateScaleFactor()
            Invalidate()
        End Set
    End Property

    ''' <summary>Gets or sets the image mode.</summary>
    ''' <value>The image mode.</value>
    <Category("")> <DefaultValue(GetType(ImageModes), "Normal")> <Description("")> <Browsable(True)>
    Public Property ImageMode() As ImageModes
        Get
            Return _imageMode
        End Get
        Set(value As ImageModes)
            _imageMode = value

            If _image IsNot Nothing Then
                Select Case value
                    Case ImageModes.Hot
                        ' The control owns _imageHot, so the previous copy is disposed before it
                        ' is replaced.
                        If _imageHot IsNot Nothing Then _imageHot.Dispose()

                        ' The Hot effect is drawn on a copy, so the caller's image is never
                        ' altered.
                        _imageHot = New Bitmap(_image)

                        Using g As Graphics = Graphics.FromImage(_imageHot),
                              atts As ImageAttributes = GetSaturationImageAttributes(2.5F)
                            ' The source is drawn over the copy through the saturation matrix,
                            ' pixel for pixel at the same size.
                            g.DrawImage(_image, New Rectangle(0, 0, _image.Width, _image.Height), 0, 0, _image.Width,
                                        _image.Height, GraphicsUnit.Pixel, atts)
                        End Using

                End Select
                Invalidate()
            End If
        End Set
    End Property


    ''' <summary>Gets or sets the image position.</summary>
    ''' <value>The image position.</value>
    <Category("")> <DefaultValue(GetType(ImagePositionFlags), "MiddleCentre")> <Description("")> <Browsable(True)>
    Public Property ImagePosition() As ImagePositionFlags
        Get
            Return _imagePosition
        End Get
        Set(value As ImagePositionFlags)
            _imagePosition = value
            Invalidate()
        End Set
    End Property

    ''' <summary>The interpolation mode used to stretch the image, this is InterpolationMode.High by default</summary>
    ''' <value>The interpolation mode.</value>
    <Category("Appearance")> <DefaultValue(GetType(InterpolationMode), "High")> <Description("The interpolation mode used to smooth the drawing")> <Browsable(True)>
    Public Property InterpolationMode() As InterpolationMode
        Get
            Return _interpolationMode
        End Get
        Set(value As InterpolationMode)
            ' Graphics rejects InterpolationMode.Invalid, so it is mapped to High before it can
            ' reach OnPaint.
            If value = InterpolationMode.Invalid Then value = Drawing2D.InterpolationMode.High
            _interpolationMode = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Gets or sets the image padding.</summary>
    ''' <value>The image padding.</value>
    <Category("")> <DefaultValue(GetType(Padding), "0,0,0,0")> <Description("")> <Browsable(True)>
    Public Property ImagePadding() As Padding
        Get
            Return _imagePadding
        End Get
        Set(value As Padding)
            Dim wasPadded As Boolean = _imagePadding.IsNotEmpty
            _imagePadding = value
            ' Only the right and bottom padding extend the scroll margin; the top and left padding
            ' are applied as an offset in OnPaint. An empty padding clears the margin that an
            ' earlier padding set.
            If _imagePadding.IsNotEmpty Then
                AutoScrollMargin = System.Drawing.Size.Empty
                AutoScrollMargin = New Size(ImagePadding.Right, _imagePadding.Bottom)
            ElseIf wasPadded Then
                AutoScrollMargin = System.Drawing.Size.Empty
            End If
            Invalidate()
        End Set
    End Property

    ''' <summary>Gets the current frame.</summary>
    ''' <value>The current frame.</value>
    <Category("")> <DefaultValue(0)> <Description("")> <Browsable(False)>
    <XmlIgnore> <JsonIgnore>
    Public ReadOnly Property CurrentFrame() As Integer
        Get
            Return _currentFrame
        End Get
    End Property

    ''' <summary>Gets the total frames.</summary>
    ''' <value>The total frames.</value>
    <Browsable(False)>
    <XmlIgnore> <JsonIgnore>
    Public ReadOnly Property TotalFrames() As Integer
        Get
            Return _totalFrames
        End Get
    End Property

    ''' <summary>Gets or sets a value indicating whether [enable mouse wheel scrolling].</summary>
    ''' <value>true if [enable mouse wheel scrolling]; otherwise, false.</value>
    <Category("")> <DefaultValue(False)> <Description("")> <Browsable(True)>
    Public Property EnableMouseWheelScrolling() As Boolean
        Get
            Return _enableMouseWheelScrolling
        End Get
        Set(value As Boolean)
            _enableMouseWheelScrolling = value
        End Set
    End Property

    ''' <value>The linked scrollable controls.</value>
    Public ReadOnly Property LinkedScrollableControls() As List(Of ScrollableControl)
        Get
            ' This is the live list. Items added to it directly skip the self-link and duplicate
            ' checks in AddLinkedScrollableControl.
            Return _linkedScrollableControls
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>Pauses the animation.</summary>
    Public Sub PauseAnimation()
        ' The current frame is kept, so PlayAnimation resumes from where playback stopped.
        ImageAnimator.StopAnimate(_image, AddressOf OnFrameChanged)
        _isAnimating = False
    End Sub

    ''' <summary>Plays the animation</summary>
    Public Sub PlayAnimation()
        _isAnimating = True
        ImageAnimator.Animate(_image, AddressOf OnFrameChanged)
    End Sub

    ''' <summary>Clears the image from the control.</summary>
    Public Sub Clear()
        Image = Nothing
        Invalidate()
    End Sub

    Public Sub AddLinkedScrollableControl(ctrl As ScrollableControl)
        ' Linking to itself is refused, and duplicates are ignored so that each linked control is
        ' moved once per drag step.
        If ctrl Is Me Then Throw New ArgumentException("A ZoomPictureBox cannot be linked to itself.", "ctrl")
        If Not _linkedScrollableControls.Contains(ctrl) Then _linkedScrollableControls.Add(ctrl)
    End Sub
#End Region

#Region "Private & Internal methods"
    ''' <summary>Updates the scale factor.</summary>
    Private Sub UpdateScaleFactor()
        If _image Is Nothing Then
            ' With no image, the minimum size equals the control size, so there is nothing to
            ' scroll.
            AutoScrollMinSize = Size
        Else
            ' Adding 0.5 rounds to the nearest pixel. For example, a 640x480 image at zoom 1.5
            ' gives a scroll area of 960x720.
            AutoScrollMinSize = New Size(CInt(_image.Width * _zoom + 0.5F),
                                         CInt(_image.Height * _zoom + 0.5F))
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys are treated as input keys so that they reach this control instead of moving
    ''' focus.
    ''' </summary>
    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                Return True
            Case Else
                Return MyBase.IsInputKey(keyData)
        End Select
    End Function

    ''' <summary>Paints the image and the border of the control.</summary>
    ''' <param name="e">The <see cref="PaintEventArgs"/> instance containing the event data.</param>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If _image Is Nothing Then
            ' Without an image, only the background and the border are painted.
            OnPaintBackground(e)

            If _borderStyle <> BorderStyleFlags.Border2DNone Then
                Select Case _borderStyle
                    Case BorderStyleFlags.Border2DDashed, BorderStyleFlags.Border2DDotted, BorderStyleFlags.Border2DInset, BorderStyleFlags.Border2DOutset, BorderStyleFlags.Border2DSolid
                        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, _border2DColor, CType(_borderStyle - &H10000, ButtonBorderStyle))
                    Case Else
                        ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, CType(_borderStyle, Border3DStyle))
                End Select
            End If
            MyBase.OnPaint(e)
            Return
        End If

        e.Graphics.InterpolationMode = _interpolationMode
        If _isAnimating Then
            Try
                ' The image is advanced to its current frame before drawing. A failure stops the
                ' animation instead of breaking the paint.
                ImageAnimator.UpdateFrames(_image)
            Catch gEx As Exception
                ImageAnimator.StopAnimate(_image, AddressOf OnFrameChanged)
                _isAnimating = False
            End Try
        End If
        ' The scale is applied first and the translate is prepended, so the scroll offset is given
        ' in image units. Dividing by zoom makes the on-screen shift equal AutoScrollPosition: at
        ' zoom 2 and AutoScrollPosition.X of -100, the translate is -50 image units, which is -100
        ' device pixels.
        Dim transform As Matrix = New Matrix(_zoom, 0F, 0F, _zoom, 0F, 0F)
        ' _zoom is never below 0.00001, because the Zoom setter clamps it, so these divisions
        ' never divide by zero.
        transform.Translate(AutoScrollPosition.X / _zoom, AutoScrollPosition.Y / _zoom)
        e.Graphics.Transform = transform
        ' Positions default to 0,0 at the image's own size, so TopLeft needs no case below.
        Dim iX As Integer, iY As Integer, iWidth As Integer = _image.Width, iHeight As Integer = _image.Height
        ' The offsets below are in image units, because the zoom transform scales them when drawn.
        Dim viewWidth As Double = Width / _zoom, viewHeight As Double = Height / _zoom
        Dim vScrollWidth As Double = SystemInformation.VerticalScrollBarWidth / _zoom
        Dim hScrollHeight As Double = SystemInformation.HorizontalScrollBarHeight / _zoom

        Select Case _imagePosition
            Case ImagePositionFlags.TopCentre
                ' The image is centred only when it is narrower than the control. Otherwise it
                ' stays at 0 so that its left edge can be reached by scrolling. For example, a
                ' 100-wide image in a 300-wide control gets iX 100.
                If _image.Width < viewWidth Then iX = CInt(viewWidth / 2.0 - _image.Width / 2.0)

            Case ImagePositionFlags.TopRight
                iX = CInt(viewWidth - _image.Width)
                If VScroll Then
                    ' The scroll bar width is taken off so that a right-aligned image is not
                    ' hidden under the vertical scroll bar.
                    iX -= CInt(vScrollWidth)
                End If

            Case ImagePositionFlags.MiddleLeft
                If _image.Height < viewHeight Then iY = CInt(viewHeight / 2.0 - _image.Height / 2.0)

            Case ImagePositionFlags.MiddleCentre
                If _image.Width < viewWidth Then iX = CInt(viewWidth / 2.0 - _image.Width / 2.0)
                If _image.Height < viewHeight Then iY = CInt(viewHeight / 2.0 - _image.Height / 2.0)

            Case ImagePositionFlags.MiddleRight
                iX = CInt(viewWidth - _image.Width)
                If VScroll Then
                    iX -= CInt(vScrollWidth)
                End If
                If _image.Height < viewHeight Then iY = CInt(viewHeight / 2.0 - _image.Height / 2.0)

            Case ImagePositionFlags.BottomLeft
                iY = CInt(viewHeight - _image.Height)
                If HScroll Then
                    ' The scroll bar height is taken off so that a bottom-aligned image is not
                    ' hidden under the horizontal scroll bar.
                    iY -= CInt(hScrollHeight)
                End If

            Case ImagePositionFlags.BottomCentre
                If _image.Width < viewWidth Then iX = CInt(viewWidth / 2.0 - _image.Width / 2.0)
                iY = CInt(viewHeight - _image.Height)
                If HScroll Then
                    iY -= CInt(hScrollHeight)
                End If

            Case ImagePositionFlags.BottomRight
                iX = CInt(viewWidth - _image.Width)
                If VScroll Then
                    iX -= CInt(vScrollWidth)
                End If
                iY = CInt(viewHeight - _image.Height)
                If HScroll Then
                    iY -= CInt(hScrollHeight)
                End If

            Case ImagePositionFlags.FitToView
                ' The image is stretched to the control size, and its aspect ratio is not kept.
                iWidth = Width
                iHeight = Height

            Case ImagePositionFlags.FitToViewRatio
                ' forceScale True scales small images up as well, keeping the aspect ratio and
                ' centring the result.
                Dim fit As RectangleF = ScaleToFit(New RectangleF(0, 0, Width, Height), True)
                iX = CInt(fit.Left)
                iY = CInt(fit.Top)
                iWidth = CInt(fit.Width)
                iHeight = CInt(fit.Height)
        End Select

        ' The padding shifts the image after its position has been worked out.
        If _imagePadding.Top <> 0 Then iY += _imagePadding.Top
        If _imagePadding.Left <> 0 Then iX += _imagePadding.Left

        Select Case _imageMode
            Case ImageModes.Normal
                e.Graphics.DrawImage(_image, New Rectangle(iX, iY, iWidth, iHeight), 0, 0,
                                     _image.Width, _image.Height, GraphicsUnit.Pixel)

            Case ImageModes.Hot
                ' _imageHot is rebuilt by the ImageMode setter whenever the image or the mode is
                ' set.
                e.Graphics.DrawImage(_imageHot, New Rectangle(iX, iY, iWidth, iHeight), 0, 0,
                                     _imageHot.Width, _imageHot.Height, GraphicsUnit.Pixel)

            Case ImageModes.Cold
                ' DrawImageDisabled draws at the image's own size, so the graphics is scaled to
                ' the computed size for the call.
                Dim coldState As GraphicsState = e.Graphics.Save()
                e.Graphics.TranslateTransform(iX, iY)
                e.Graphics.ScaleTransform(CSng(iWidth / _image.Width), CSng(iHeight / _image.Height))
                ControlPaint.DrawImageDisabled(e.Graphics, _image, 0, 0, BackColor)
                e.Graphics.Restore(coldState)
        End Select

        ' Draw border of control
        ' The border follows the control edges, so the zoom and scroll transform is removed first.
        e.Graphics.ResetTransform()
        If _borderStyle <> BorderStyleFlags.Border2DNone Then
            ' The border is drawn after the image so that it sits on top.
            Select Case _borderStyle
                Case BorderStyleFlags.Border2DDashed, BorderStyleFlags.Border2DDotted, BorderStyleFlags.Border2DInset, BorderStyleFlags.Border2DOutset, BorderStyleFlags.Border2DSolid
                    ControlPaint.DrawBorder(e.Graphics, ClientRectangle, _border2DColor, CType(_borderStyle - &H10000, ButtonBorderStyle))
                Case Else
                    ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, CType(_borderStyle, Border3DStyle))
            End Select
        End If

        transform.Dispose()
        MyBase.OnPaint(e)
    End Sub

    Private Property IsMouseDown() As Boolean
        Get
            Return _IsMouseDown
        End Get
        Set(value As Boolean)
            _IsMouseDown = value
        End Set
    End Property

    Private _IsMouseDown As Boolean

    Private Property MouseStartPoint() As Point
        Get
            Return _MouseStartPoint
        End Get
        Set(value As Point)
            _MouseStartPoint = value
        End Set
    End Property

    Private _MouseStartPoint As Point

    Private Sub ZoomPictureBox_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        If _allowPanning AndAlso e.Button = MouseButtons.Left Then
            IsMouseDown = True
            ' AutoScrollPosition reads as negative while scrolled, so subtracting it stores the
            ' press point in content coordinates. For example, scrolled 50 right (X = -50) and
            ' pressed at x=20 gives 70.
            MouseStartPoint = New Point((e.X - AutoScrollPosition.X), (e.Y - AutoScrollPosition.Y))
            MousePan_SetCursor()
        End If
    End Sub

    Private Sub ZoomPictureBox_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
        If _enableMouseWheelScrolling Then
            ' The control takes focus on entry so that wheel events arrive without a click first.
            Focus()
        End If
    End Sub

    Private Sub ZoomPictureBox_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        ' Panning happens only between a left-button press with panning allowed and the next
        ' MouseUp.
        If IsMouseDown = True Then
            ' The AutoScrollPosition setter takes positive offsets. Continuing the example,
            ' dragging to x=10 sets 70 - 10 = 60, so the content follows the pointer.
            AutoScrollPosition = New Point(MouseStartPoint.X - e.X, MouseStartPoint.Y - e.Y)
            ' Linked controls are moved on every drag step to keep them in step.
            UpdateLinkedScrollableControls()
        End If
    End Sub

    Private Sub ZoomPictureBox_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        If _allowPanning Then
            IsMouseDown = False
            MousePan_SetCursor()
        End If
    End Sub

    Private Sub MousePan_SetCursor()
        If IsMouseDown = True Then
            Cursor = Cursors.SizeAll
        Else
            Cursor = Cursors.Default
        End If
    End Sub

    Private Sub UpdateLinkedScrollableControls()
        If _linkedScrollableControls IsNot Nothing Then
            ' Negated because the getter returns negative offsets while the setter expects
            ' positive ones. Linked controls end up at the same scroll offset as this one.
            Dim linkedPosition As Point = New Point(0 - AutoScrollPosition.X, 0 - AutoScrollPosition.Y)
            For Each linkedcontrol In _linkedScrollableControls
                linkedcontrol.AutoScrollPosition = linkedPosition
            Next
        End If
    End Sub

    Private _linkedScrollableControls As List(Of ScrollableControl)

    ''' <summary>Plays if animation.</summary>
    Private Sub PlayIfAnimation()
        Try
            ' The catch clears the image through the Image setter, which re-enters this method
            ' with the new value.
            If Not ImageAnimator.CanAnimate(_image) Then Return
        Catch gEx As Exception
            Image = Nothing
            Return
        End Try

        ' The frame count is taken from the first frame dimension of the image.
        _totalFrames = _image.GetFrameCount(New FrameDimension(_image.FrameDimensionsList(0)))
        ' The flag is set before Animate so that Dispose and the Image setter will stop this
        ' animation.
        _isAnimating = True
        ImageAnimator.Animate(_image, AddressOf OnFrameChanged)
    End Sub

    ''' <summary>Handles the FrameChanged event of the Gif control.</summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub OnFrameChanged(sender As Object, e As EventArgs)
        ' ImageAnimator calls this from its own thread, so FrameChanged handlers may not run on
        ' the UI thread.
        Invalidate()
        ' This counter belongs to the control and advances once per callback. With _totalFrames 3,
        ' the reported values run 1, 2, 0, 1 and so on.
        _currentFrame += 1
        If _currentFrame >= _totalFrames Then _currentFrame = 0
        RaiseEvent FrameChanged(Me, New FrameChangedEventArgs(_currentFrame, _totalFrames))
    End Sub

    ''' <summary>Scales to fit.</summary>
    ''' <param name="targetArea">The target area.</param>
    ''' <param name="forceScale">if set to <c>true</c> [force scale].</param>
    Private Function ScaleToFit(ByVal targetArea As RectangleF, forceScale As Boolean) As RectangleF
        If _image Is Nothing Then
            Return RectangleF.Empty
        Else
            Dim scaledRectangle As RectangleF = New RectangleF(targetArea.Location, targetArea.Size)

            ' Without forceScale, an image that already fits is centred at its own size and not
            ' enlarged. The offsets come from the target size alone, so a target Location is not
            ' added here.
            If forceScale = False AndAlso _image.Width <= scaledRectangle.Width AndAlso _image.Height <= scaledRectangle.Height Then
                scaledRectangle.X = Convert.ToSingle(targetArea.Width / 2.0F - _image.Width / 2.0)
                scaledRectangle.Y = Convert.ToSingle(targetArea.Height / 2.0F - _image.Height / 2.0)
                scaledRectangle.Width = _image.Width
                scaledRectangle.Height = _image.Height
                Return scaledRectangle
            End If

            ' Cross-multiplying compares the two aspect ratios without dividing. For an area of
            ' 400x400 and an image of 200x100, 400*200 > 400*100, so the height becomes
            ' 400*100/200 = 200 and Y moves down (400-200)/2 = 100, giving 0,100,400,200.
            If (scaledRectangle.Height * _image.Width) > (scaledRectangle.Width * _image.Height) Then
                scaledRectangle.Height = CInt((scaledRectangle.Width * _image.Height / _image.Width))
                scaledRectangle.Y += CInt(((targetArea.Height - scaledRectangle.Height) / 2.0F))
            Else
                scaledRectangle.Width = CInt((scaledRectangle.Height * _image.Width / _image.Height))
                scaledRectangle.X += CInt(((targetArea.Width - scaledRectangle.Width) / 2.0F))
            End If

            Return scaledRectangle
        End If
    End Function

    ''' <summary>Gets the saturation image attributes.</summary>
    ''' <param name="saturation">The saturation.</param>
    Friend Shared Function GetSaturationImageAttributes(ByVal saturation As Single) As ImageAttributes
        Dim atts As New ImageAttributes()
        ' The 0.3086, 0.6094 and 0.082 weights give each channel's share of brightness and sum to
        ' about 1. A saturation of 1 gives the identity matrix, 0 gives grey, and values above 1,
        ' such as the 2.5 used for Hot, push colours away from grey.
        Dim invSaturation As Single = 1.0F - saturation
        Dim saturationRed As Single = 0.3086F * invSaturation
        Dim saturationGreen As Single = 0.6094F * invSaturation
        Dim saturationBlue As Single = 0.082F * invSaturation
        ' Each row is a source channel (R, G, B, A, offset) in the row-vector convention of
        ' ColorMatrix. The alpha row is left as identity, so transparency is kept.
        Dim cmatrix As New ColorMatrix(New Single()() {New Single() {saturationRed + saturation, saturationRed,
                                                                        saturationRed, 0.0F, 0.0F},
                                                       New Single() {saturationGreen, saturationGreen + saturation,
                                                                        saturationGreen, 0.0F, 0.0F},
                                                       New Single() {saturationBlue, saturationBlue, saturationBlue +
                                                                        saturation, 0.0F, 0.0F},
                                                       New Single() {0.0F, 0.0F, 0.0F, 1.0F, 0.0F},
                                                       New Single() {0.0F, 0.0F, 0.0F, 0.0F, 1.0F}})
        ' No colour key is applied, so no colour in the image becomes transparent.
        atts.ClearColorKey()
        atts.SetColorMatrix(cmatrix)

        Return atts
    End Function
#End Region

#Region "Nested Types"
    ''' <summary>Represents the method that will handle the FrameChanged event.</summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="FrameChangedEventArgs"/> instance containing the event data.</param>
    Public Delegate Sub FrameChangedEventHandler(sender As Object, e As FrameChangedEventArgs)

    ''' <summary>Provides data for the FrameChanged event.</summary>
    Public Class FrameChangedEventArgs
        Inherits EventArgs
        ''' <summary>Gets the current frame.</summary>
        ''' <value>The current frame.</value>
        Public ReadOnly Property CurrentFrame() As Integer
            Get
                Return _currentFrame
            End Get
        End Property

        ''' <summary>Gets the total frames.</summary>
        ''' <value>The total frames.</value>
        Public ReadOnly Property TotalFrames() As Integer
            Get
                Return _totalFrames
            End Get
        End Property

        ''' <summary>Current frame</summary>
        Private _currentFrame As Integer

        ''' <summary>The total frames in a GIF image</summary>
        Private _totalFrames As Integer

        ''' <summary>Initializes a new instance of the <see cref="FrameChangedEventArgs"/> class.</summary>
        ''' <param name="currentFrame">Pass the current frame.</param>
        ''' <param name="totalFrames">Pass the total frames.</param>
        Public Sub New(currentFrame As Integer, totalFrames As Integer)
            _currentFrame = currentFrame
            _totalFrames = totalFrames
        End Sub
    End Class
#End Region
End Class
