''' <summary>
''' Shows an enlarged live view of the screen around the mouse cursor. A timer tick records the
''' screen point that centres the capture on the cursor and invalidates the control. OnPaint then
''' copies that chunk of the screen and stretches it over the control with nearest-neighbour
''' sampling, adding an optional pixel grid and crosshair. Recalculate derives the chunk size and
''' the stretched size from the control size and Zoom, and must run, through OnResize or the Zoom
''' setter, before painting uses those values. In design mode the timer stays off and only a
''' placeholder outline is drawn.
''' </summary>
<System.ComponentModel.DefaultProperty("Zoom"), System.ComponentModel.DefaultEvent("MagnificationChanged")> <Xml.Serialization.XmlType(TypeName:="VellaZa.Suite.Controls.ManagedMagnifier")> _
Public Class ManagedMagnifier
    Inherits System.Windows.Forms.UserControl
    Public Sub New()

        ' This call is required for the Windows Form Designer.
        Me.InitializeComponent()

        '// Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)

    End Sub

#Region "ManagedMagnifier Graphics"
    ''' <summary>
    ''' Field initializers run before the constructor body and InitializeComponent, so these sizes
    ''' come from the control's default size; Recalculate overwrites all of them except _buffer on
    ''' every resize.
    ''' </summary>
    Private _buffer As Drawing.Bitmap = New Drawing.Bitmap(Me.Width, Me.Height, Drawing.Imaging.PixelFormat.Format32bppPArgb)
    Private _magnifierRect As Rectangle = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
    Private _magnifierWidth As Integer = Me.Width
    Private _magnifierHeight As Integer = Me.Height
    Private _magnifierHalfWidth As Integer = (Me.Width \ 2)
    Private _magnifierHalfHeight As Integer = (Me.Height \ 2)

#End Region

#Region "Magnifier Control Private Variables"
    ''' <summary>
    ''' Top-left screen point of the capture, set on each timer tick and read by OnPaint.
    ''' </summary>
    Private _sourceArea As Point = New Point(0, 0)
    ''' <summary>
    ''' Size the captured chunk is stretched to when drawn; set by Recalculate.
    ''' </summary>
    Private _destWidth As Integer
    Private _destHeight As Integer
    ''' <summary>
    ''' Screen area in pixels captured per frame: the control size divided by Zoom, kept fractional
    ''' and rounded only when the capture bitmap is made.
    ''' </summary>
    Private _screenChunkWidth As Single
    Private _screenChunkHeight As Single

#End Region

    Private _zoomArea As Point = Point.Empty
    Private _enabled As Boolean
    Private _zoom As Single = 1
    Private _showCrosshair As Boolean = True
    ''' <summary>
    ''' Red at alpha 128, so the magnified pixels under the crosshair stay visible.
    ''' </summary>
    Private _crosshairColor As Color = Drawing.Color.FromArgb(128, 255, 0, 0)
    Private _crosshairPen As Pen = New Pen(_crosshairColor)
    Private _showGrid As Boolean = True
    Private _gridColor As Color = Drawing.Color.Black
    Private _gridColorPen As Pen = New Pen(_gridColor)
    ''' <summary>
    ''' Raster operation passed to CopyFromScreen when the screen chunk is grabbed.
    ''' </summary>
    Private _copyMode As Drawing.CopyPixelOperation = Drawing.CopyPixelOperation.SourceCopy
    ''' <summary>
    ''' Timer interval in milliseconds; 16 allows at most about 62 ticks per second.
    ''' </summary>
    Private _updateRate As Integer = 16

#Region "Magnifier Control Classes"
    <Xml.Serialization.XmlType(TypeName:="VellaZa.Suite.Controls.ManagedMagnifier.MagnificationChangedEventArgs")> _
    Public Class MagnificationChangedEventArgs
        Inherits System.EventArgs
        Private _oldMagnification As Single
        Private _newMagnification As Single
        Public Sub New(ByVal oldMagnification As Single, ByVal newMagnification As Single)
            _oldMagnification = oldMagnification
            _newMagnification = newMagnification
        End Sub
        Public ReadOnly Property OldMagnification() As Single
            Get
                Return Me._oldMagnification
            End Get
        End Property
        Public ReadOnly Property NewMagnification() As Single
            Get
                Return Me._newMagnification
            End Get
        End Property
    End Class
#End Region

#Region "ManagedMagnifier Events"
    Public Event MagnificationChanged(ByVal sender As Object, ByVal e As MagnificationChangedEventArgs)
#End Region

#Region "ManagedMagnifier Properties"
    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(False)> _
    Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal Value As Boolean)
            ' Hides the inherited Enabled and only switches the capture timer; in design mode the
            ' timer stays off so the designer shows the placeholder instead of live captures.
            _enabled = Value
            If Not Me.DesignMode Then
                Me.tmrUpdateMagnifier.Enabled = _enabled
            End If
        End Set
    End Property

    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(1.0F)> _
    Property Zoom() As Single
        Get
            Return _zoom
        End Get
        Set(ByVal Value As Single)
            ' Zoom must be positive, because Recalculate divides the control size by it to size
            ' the capture.
            _zoom = Value
            Me.Recalculate()
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(True)> _
    Property ShowCrosshair() As Boolean
        Get
            Return _showCrosshair
        End Get
        Set(ByVal Value As Boolean)
            _showCrosshair = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(GetType(Color), "128,255,0,0")> _
    Property CrosshairColor() As Color
        Get
            Return _crosshairColor
        End Get
        Set(ByVal Value As Color)
            _crosshairColor = Value
            ' The pen is rebuilt because a Pen keeps the colour it was created with.
            _crosshairPen = New Pen(_crosshairColor)
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(True)> _
    Property ShowGrid() As Boolean
        Get
            Return _showGrid
        End Get
        Set(ByVal Value As Boolean)
            _showGrid = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(GetType(Color), "Black")> _
    Property GridColor() As Color
        Get
            Return _gridColor
        End Get
        Set(ByVal Value As Color)
            _gridColor = Value
            _gridColorPen = New Pen(_gridColor)
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(GetType(Drawing.CopyPixelOperation), "SourceCopy")> _
    Property CopyMode() As Drawing.CopyPixelOperation
        Get
            Return _copyMode
        End Get
        Set(ByVal Value As Drawing.CopyPixelOperation)
            _copyMode = Value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue(16)> _
    Property UpdateRate() As Integer
        Get
            Return _updateRate
        End Get
        Set(ByVal Value As Integer)
            _updateRate = Value
            ' A running timer is stopped and restarted around the interval change so it resumes at
            ' the new period; a Windows Forms timer rejects intervals below 1.
            If Me.tmrUpdateMagnifier.Enabled Then
                Me.tmrUpdateMagnifier.Enabled = False
                Me.tmrUpdateMagnifier.Interval = _updateRate
                Me.tmrUpdateMagnifier.Enabled = True
            Else
                Me.tmrUpdateMagnifier.Interval = _updateRate
            End If
            Me.Invalidate()
        End Set
    End Property

#End Region

    Protected Overrides Sub OnResize(ByVal e As EventArgs)

        ' Keeps the capture and destination sizes in step with the new size; the ResizeRedraw
        ' style set in the constructor triggers the repaint.
        MyBase.OnResize(e)
        Me.Recalculate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' Design mode has no capture timer, so only an outline and an X across the control are
        ' drawn.
        If Me.DesignMode Then
            e.Graphics.DrawRectangle(Drawing.Pens.DodgerBlue, _magnifierRect)
            e.Graphics.DrawLine(Drawing.Pens.Orange, 0, 0, _magnifierWidth, _magnifierHeight)
            e.Graphics.DrawLine(Drawing.Pens.Orange, _magnifierWidth, 0, 0, _magnifierHeight)
        Else
            ' One screen chunk per paint; CInt rounds to nearest, with halves to even, so a
            ' 100-pixel width at zoom 3 gives 33.33 and a 33-pixel capture.
            Using desktopBmp = New Drawing.Bitmap(CInt(_screenChunkWidth), CInt(_screenChunkHeight))

                Using g = Drawing.Graphics.FromImage(desktopBmp)
                    g.CopyFromScreen(_sourceArea.X, _sourceArea.Y, 0, 0, New Drawing.Size(desktopBmp.Width, desktopBmp.Height), _copyMode)
                End Using

                ' Nearest-neighbour with the HighSpeed pixel offset keeps each screen pixel a
                ' sharp block instead of blending it with its neighbours.
                e.Graphics.InterpolationMode = Drawing.Drawing2D.InterpolationMode.NearestNeighbor
                e.Graphics.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.HighSpeed
                ' Drawn slightly larger than the control, as sized in Recalculate, so the image
                ' reaches the right and bottom edges.
                e.Graphics.DrawImage(desktopBmp, 0, 0, _destWidth, _destHeight)
                If _showGrid Then
                    ' The zoom is rounded here too, at least to 1, so zooms below 1.5 draw a line
                    ' at every pixel.
                    Dim zoomFactor As Integer = Math.Max(CInt(Me.Zoom), 1)
                    ' Number of grid cells across; a width of 101 at zoom 4 gives 25 lines every 4
                    ' pixels, from 0 to 96, each 100 pixels long.
                    Dim zoomSize As Integer = Me.Width \ zoomFactor
                    For i As Integer = 0 To zoomSize - 1
                        e.Graphics.DrawLine(_gridColorPen, 0, i * zoomFactor, zoomSize * zoomFactor, i * zoomFactor)
                    Next
                    For i As Integer = 0 To zoomSize - 1
                        e.Graphics.DrawLine(_gridColorPen, i * zoomFactor, 0, i * zoomFactor, zoomSize * zoomFactor)
                    Next
                End If
                If _showCrosshair Then
                    ' The crosshair runs through the control centre, where the cursor sits in the
                    ' capture.
                    e.Graphics.DrawLine(_crosshairPen, 0, _magnifierHalfHeight, _magnifierWidth, _magnifierHalfHeight)
                    e.Graphics.DrawLine(_crosshairPen, _magnifierHalfWidth, 0, _magnifierHalfWidth, _magnifierHeight)
                End If
            End Using
        End If

    End Sub

    Private Sub tmrUpdateMagnifier_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdateMagnifier.Tick
        ' Screen coordinates: the cursor position minus half the captured chunk, so the cursor is
        ' at the centre at every zoom.
        _sourceArea = New Drawing.Point(System.Windows.Forms.Cursor.Position.X - CInt(_screenChunkWidth / 2), System.Windows.Forms.Cursor.Position.Y - CInt(_screenChunkHeight / 2))
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Derives every size OnPaint uses from the control size and Zoom. For example, a 101 by 101
    ''' control at zoom 2.5 gives _magnifierWidth 100, half width 50, a 40-pixel capture and, since
    ''' CInt(2.5) is 2, a destination width of 103.
    ''' </summary>
    Private Sub Recalculate()
        'Setup the magnifier rectangle coordinates
        _magnifierWidth = Me.Width - 1
        ' Sizes are one less than the control so outlines and lines end on the last visible pixel.
        _magnifierHeight = Me.Height - 1

        'Setup the magnifier rectangle to use for drawing on the control screen
        _magnifierRect = New System.Drawing.Rectangle(0, 0, _magnifierWidth, _magnifierHeight)

        'Setup the magnifier rectangle halfway values to use for drawing on the control screen
        _magnifierHalfWidth = (_magnifierWidth \ 2)
        _magnifierHalfHeight = (_magnifierHeight \ 2)

        'Setup the area of the screen to capture for drawing into the "zoom" window
        _screenChunkWidth = _magnifierWidth / _zoom '// Now has fractional part
        _screenChunkHeight = _magnifierHeight / _zoom '// Now has fractional part

        'Setup the size of the area to draw into the "zoom" window
        _destWidth = _magnifierWidth + CInt(_zoom) + 1
        _destHeight = _magnifierHeight + CInt(_zoom) + 1

    End Sub

    Dim tgtMousePos As Point

End Class
