' Replaces the standard tooltip drawing with a gradient panel that shows a bold title, wrapped
' body text, an optional subtitle on the title row and a watermark image. Each tooltip string set
' for a control is split on FieldSeparator into up to four fields (title, body, icon keyword,
' subtitle), which the nested TooltipProperties class parses. The Popup handler builds a fresh
' TooltipProperties, measures its text, stores the layout rectangles in it and sets the window
' size. The Draw handler then paints from that same shared object, so Popup must run before Draw.
' Fonts, the border pen and the current watermark image are held here and released on Disposed.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary> Esteblish an enhanced tooltip control </summary>
<DefaultProperty("Text")>
Public Class ToolTipEx

    Inherits System.Windows.Forms.ToolTip

#Region " -- HTML Tip Style Proterties -- "
    ''' <summary>
    ''' Define the tip style
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <Xml.Serialization.XmlType(TypeName:="ToolTipEx.TipStyles")>
    Public Enum TipStyles

        ''' <summary> Style Basic (Actual .Net Style) </summary>
        Basic = 0

        ''' <summary> Style Html with Fields </summary>
        Html = 1

    End Enum
#End Region

#Region " -- Private Properties --"
    Dim _tipStyle As TipStyles = TipStyles.Basic
    Dim _startColor As Color = Color.White
    Dim _endColor As Color = Color.Gainsboro
    Dim _borderColor As Color = Color.DarkGray
    ''' <summary>
    ''' The pen is built from _borderColor when the object is created and rebuilt by the BorderColor
    ''' setter, so Draw always outlines in the current color.
    ''' </summary>
    Dim _borderPen As New Pen(_borderColor)
    Dim _gradientMode As LinearGradientMode = LinearGradientMode.Vertical
    Dim _subtitleColor As Color = SystemColors.HotTrack
    ''' <summary>
    ''' String.Split treats every character in this array as a separator, so the default turns
    ''' "Save|Writes the file" into a title and a body.
    ''' </summary>
    Dim _fieldSeparator As Char() = New Char() {"|"c}
    ''' <summary>
    ''' Layout and content of the tooltip being shown: written by the Popup handler, read by the
    ''' Draw handler, and Nothing until the first popup.
    ''' </summary>
    Dim activeToolTipProperties As TooltipProperties

    ''' <summary>
    ''' Both fonts are used for measuring in Popup and again for drawing in Draw, so the measured
    ''' bounds match the painted text.
    ''' </summary>
    Dim bodyFont As Font
    Dim titleFont As Font
    ''' <summary>
    ''' Pixel paddings, used both to size the window and to place each text block inside it.
    ''' </summary>
    Const TITLE_PADDING_VERTICAL As Integer = 5
    Const TITLE_PADDING_HORIZONTAL As Integer = 5
    Const BODY_PADDING_VERTICAL As Integer = 12
    Const BODY_PADDING_HORIZONTAL As Integer = 20

#End Region

#Region " -- Properties --"

    ''' <summary> Gets or sets the character used to separate the ToolTip fields </summary>
    <Category("Behavior")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Char()), "|")>
    Public Property FieldSeparator As Char()
        Get
            Return _fieldSeparator
        End Get
        Set(value As Char())
            ' An empty or Nothing array makes String.Split fall back to splitting on whitespace.
            _fieldSeparator = value
        End Set
    End Property

    ''' <summary> Gets or sets the tip style </summary>
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(TipStyles), "Basic")>
    Public Property TipStyle As TipStyles
        Get
            Return _tipStyle
        End Get
        Set(value As TipStyles)
            _tipStyle = value
        End Set
    End Property

    ''' <summary> </summary>
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Color), "White")>
    Public Property StartColor As Color
        Get
            Return _startColor
        End Get
        Set(value As Color)
            _startColor = value
        End Set
    End Property

    ''' <summary> </summary>
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Color), "Gainsboro")>
    Public Property EndColor As Color
        Get
            Return _endColor
        End Get
        Set(value As Color)
            _endColor = value
        End Set
    End Property

    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Color), "DarkGray")>
    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(value As Color)
            _borderColor = value
            ' The old pen is disposed before its replacement is created, so each color change
            ' releases the previous pen.
            _borderPen.Dispose()
            _borderPen = New Pen(_borderColor)
        End Set
    End Property

    ''' <summary> </summary>
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(LinearGradientMode), "Vertical")>
    Public Property GradientMode As LinearGradientMode
        Get
            Return _gradientMode
        End Get
        Set(value As LinearGradientMode)
            _gradientMode = value
        End Set
    End Property

    ''' <summary> </summary>
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Color), "HotTrack")>
    Public Property SubtitleColor As Color
        Get
            Return _subtitleColor
        End Get
        Set(value As Color)
            _subtitleColor = value
        End Set
    End Property

#End Region

#Region " -- Constructor -- "

    ''' <summary>
    ''' Both constructors create the same title and body fonts. This overload adds the tooltip to
    ''' the given container, so the container disposes it along with its other components.
    ''' </summary>
    Public Sub New(cont As ComponentModel.IContainer)
        MyBase.New(cont)
        InitializeComponent()
        Me.titleFont = New Font("Segoe UI", 9.0F, FontStyle.Bold)
        Me.bodyFont = New Font("Segoe UI", 8.0F)
    End Sub

    Public Sub New()
        InitializeComponent()
        Me.titleFont = New Font("Segoe UI", 9.0F, FontStyle.Bold)
        Me.bodyFont = New Font("Segoe UI", 8.0F)
    End Sub

#End Region

#Region " -- Private HTML Tooltips rows class -- "

    ''' <summary>
    ''' Container for a tooltips rows
    ''' </summary>
    Private Class TooltipProperties

        ''' <summary>
        ''' Maps the field count to content: one field is the body only, two are title and body,
        ''' three add an icon keyword, and four add a subtitle. Zero fields, or more than four,
        ''' leave title, body and subtitle empty and keep the default information watermark. In the
        ''' body, the two-character sequence \n becomes a real line break, so "Title|Line one\nLine
        ''' two" gives a two-line body.
        ''' </summary>
        Sub New(fields As String())

            Select Case fields.Length
                Case 0
                    Exit Sub

                Case 1
                    _body = fields(0).Replace("\n", vbNewLine)

                Case 2
                    _title = fields(0)
                    _body = fields(1).Replace("\n", vbNewLine)

                Case 3
                    _title = fields(0)
                    _body = fields(1).Replace("\n", vbNewLine)
                    GetIcon(fields(2))

                Case 4
                    _title = fields(0)
                    _body = fields(1).Replace("\n", vbNewLine)
                    GetIcon(fields(2))
                    _subtitle = fields(3)

            End Select

        End Sub

        ''' <summary>
        ''' Protected Friend so the Popup handler can fill in a title from the control's text when
        ''' the tooltip string has none.
        ''' </summary>
        Protected Friend _title As String = ""
        Public ReadOnly Property Title As String
            Get
                Return Me._title
            End Get
        End Property

        Private _titleBounds As Rectangle
        Public Property TitleBounds As Rectangle
            Get
                Return _titleBounds
            End Get
            Set(value As Rectangle)
                _titleBounds = value
            End Set
        End Property

        Private _body As String = ""
        Public ReadOnly Property Body As String
            Get
                Return _body
            End Get
        End Property


        Private _bodyBounds As Rectangle
        Public Property BodyBounds As Rectangle
            Get
                Return Me._bodyBounds
            End Get
            Set(value As Rectangle)
                Me._bodyBounds = value
            End Set
        End Property

        ''' <summary> ALPHA CHANNEL Small Icon Image (16x16) </summary>
        Private _icon As Image
        Public ReadOnly Property Icon As Image
            Get
                Return Me._icon
            End Get
        End Property

        ''' <summary>
        ''' Every instance starts with the information watermark. GetIcon disposes it before
        ''' replacing it, and the outer class disposes whichever image is current when the next
        ''' popup arrives or when the tooltip is disposed.
        ''' </summary>
        Private _iconWatermark As Image = My.Resources.icon_about128
        Public ReadOnly Property IconWatermark As Image
            Get
                Return Me._iconWatermark
            End Get
        End Property

        ''' <summary>
        ''' Distance back from the lower-right corner of the drawing area to the watermark's
        ''' top-left corner. Each watermark image has its own pair.
        ''' </summary>
        Private _iconWatermarkOffset As Point = New Point(87, 92)
        Public ReadOnly Property IconWatermarkOffset As Point
            Get
                Return Me._iconWatermarkOffset
            End Get
        End Property

        ''' <summary>
        ''' Matching ignores case through ToUpperInvariant, so "warn", "Warn" and "W" all pick the
        ''' warning image with offset (86, 114). Any keyword not listed, including an empty field,
        ''' falls back to the information image.
        ''' </summary>
        Private Sub GetIcon(value As String)
            value = value.ToUpperInvariant
            If _iconWatermark IsNot Nothing Then _iconWatermark.Dispose()
            Select Case value
                Case "INFORMATION", "INFO", "I"
                    _iconWatermark = My.Resources.icon_about128
                    _iconWatermarkOffset = New Point(87, 92)
                Case "QUESTION", "QUEST", "Q"
                    _iconWatermark = My.Resources.icon_question128
                    _iconWatermarkOffset = New Point(96, 100)
                Case "WARNING", "WARN", "W"
                    _iconWatermark = My.Resources.icon_warning128
                    _iconWatermarkOffset = New Point(86, 114)
                Case "ERROR", "ERR", "E"
                    _iconWatermark = My.Resources.icon_error128
                    _iconWatermarkOffset = New Point(101, 100)
                Case "ARROWRIGHT", "REDO"
                    _iconWatermark = My.Resources.icon_redo128
                    _iconWatermarkOffset = New Point(130, 110)
                Case Else
                    _iconWatermark = My.Resources.icon_about128
                    _iconWatermarkOffset = New Point(87, 92)
            End Select
        End Sub

        Private _subtitle As String = ""
        Public ReadOnly Property Subtitle As String
            Get
                Return _subtitle
            End Get
        End Property

        Private _subtitleBounds As Rectangle
        Public Property SubtitleBounds As Rectangle
            Get
                Return Me._subtitleBounds
            End Get
            Set(value As Rectangle)
                Me._subtitleBounds = value
            End Set
        End Property

        ''' <summary> ALPHA CHANNEL Big Icon Image (128x128) </summary>
        Private _footerIcon As Image
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Image), Nothing)>
        Public Property FooterIcon As Image
            Get
                Return _footerIcon
            End Get
            Set(value As Image)
                _footerIcon = value
            End Set
        End Property

        Private _footerTitle As String = ""
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue("")>
        Public Property FooterTitle As String
            Get
                Return _footerTitle
            End Get
            Set(value As String)
                _footerTitle = value
            End Set
        End Property

        Private _footerBody As String = ""
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue("")>
        Public Property FooterBody As String
            Get
                Return _footerBody
            End Get
            Set(value As String)
                _footerBody = value
            End Set
        End Property

    End Class

#End Region

#Region " -- Events -- "

    ''' <summary>
    ''' Runs before each tooltip is shown. It parses the text, measures the title and body, records
    ''' where each piece goes and sets the window size that Draw will paint.
    ''' </summary>
    Private Sub ToolTipEx_Popup(sender As Object, e As PopupEventArgs) Handles Me.Popup

        Dim toolTipText = Me.GetToolTip(e.AssociatedControl)
        Dim fields As String() = toolTipText.Split(Me._fieldSeparator)
        ' The previous object's watermark is disposed only after the new object exists, because
        ' the constructor fetches its own image and Draw reads only the active one.
        Dim previousProperties = Me.activeToolTipProperties
        Me.activeToolTipProperties = New TooltipProperties(fields)
        If previousProperties IsNot Nothing AndAlso previousProperties.IconWatermark IsNot Nothing Then previousProperties.IconWatermark.Dispose()

        ' With no title field, up to the first 64 characters of the control's own text stand in as
        ' the title.
        If activeToolTipProperties.Title.Length = 0 Then
            If e.AssociatedControl.Text IsNot Nothing Then
                activeToolTipProperties._title = e.AssociatedControl.Text.Substring(0, Math.Min(e.AssociatedControl.Text.Length, 64))
            End If
        End If

        Dim maxWidth = 300
        Dim maxHeight = 500

        ' Measuring uses a Graphics for the associated window, so the sizes match the surface the
        ' tooltip appears on.
        Using g = Graphics.FromHwnd(e.AssociatedWindow.Handle)

            ' The title is measured on one line with no size limit. The body is then wrapped to a
            ' width of at least 300 pixels, widened to the title's width plus 5 when the title is
            ' longer, and limited to 500 pixels high.
            Dim titleSize = TextRenderer.MeasureText(g, Me.activeToolTipProperties.Title, Me.titleFont, New Size(Int32.MaxValue, Int32.MaxValue), TextFormatFlags.NoPadding)
            Dim fixedSizeForBody = New Size(Math.Max(maxWidth, titleSize.Width + TITLE_PADDING_HORIZONTAL), maxHeight)
            Dim bodySize = TextRenderer.MeasureText(g, Me.activeToolTipProperties.Body, Me.bodyFont, fixedSizeForBody, TextFormatFlags.WordBreak Or TextFormatFlags.NoPadding)

            ' For example, a 120x15 title and a body measured at 280x45 give a width of 20 + 280 +
            ' 20 = 320 and a height of 5 + 15 + 12 + 45 + 12 = 89.
            maxWidth = BODY_PADDING_HORIZONTAL + Math.Max(titleSize.Width, bodySize.Width) + BODY_PADDING_HORIZONTAL
            maxHeight = TITLE_PADDING_VERTICAL + titleSize.Height + BODY_PADDING_VERTICAL + bodySize.Height + BODY_PADDING_VERTICAL

            ' The title starts 6 pixels in and 5 pixels down. Its box carries 5 pixels of padding
            ' on each side, so it is 10 pixels wider than the measured text.
            Me.activeToolTipProperties.TitleBounds = New Rectangle(TITLE_PADDING_HORIZONTAL + 1, TITLE_PADDING_VERTICAL, TITLE_PADDING_HORIZONTAL + titleSize.Width + TITLE_PADDING_HORIZONTAL, titleSize.Height)
            ' Without a title, the body moves up to 11 pixels from the top instead of sitting 6
            ' pixels below the title.
            If Me.activeToolTipProperties.Title.Length > 0 Then
                Me.activeToolTipProperties.BodyBounds = New Rectangle(BODY_PADDING_HORIZONTAL, TITLE_PADDING_VERTICAL + titleSize.Height + 6, bodySize.Width, bodySize.Height)
            Else
                Me.activeToolTipProperties.BodyBounds = New Rectangle(BODY_PADDING_HORIZONTAL, BODY_PADDING_VERTICAL - 1, bodySize.Width, bodySize.Height)
            End If

            ' The subtitle shares the title's row. Its width is limited to what the title box
            ' leaves, and it ends 7 pixels in from the right edge: with a width of 320 and a
            ' 60-pixel-wide subtitle, it starts at x = 320 - 60 - 5 - 2 = 253.
            If Me.activeToolTipProperties.Subtitle.Length > 0 Then
                Dim subtitleSize = TextRenderer.MeasureText(g, Me.activeToolTipProperties.Subtitle, Me.bodyFont, New Size(maxWidth - Me.activeToolTipProperties.TitleBounds.Width - TITLE_PADDING_HORIZONTAL, Int32.MaxValue), TextFormatFlags.NoPadding)
                Me.activeToolTipProperties.SubtitleBounds = New Rectangle(maxWidth - subtitleSize.Width - TITLE_PADDING_HORIZONTAL - 2, TITLE_PADDING_VERTICAL, subtitleSize.Width, subtitleSize.Height)
            End If

        End Using

        ' This size becomes the window that Draw later receives in e.Bounds.
        e.ToolTipSize = New Size(maxWidth, maxHeight)

    End Sub

    ''' <summary>
    ''' Paints in layers: gradient background, watermark, title, body, subtitle and finally the
    ''' border, each drawn over the ones before. Nothing is drawn until a Popup has built the
    ''' layout.
    ''' </summary>
    Private Sub ToolTipEx_Draw(sender As Object, e As DrawToolTipEventArgs) Handles Me.Draw

        If Me.activeToolTipProperties IsNot Nothing Then

            ' Width and height are reduced by one because DrawRectangle outlines a rectangle one
            ' pixel wider and taller than its size. Without this, the right and bottom border
            ' lines would fall outside the window.
            Dim bounds = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 1, e.Bounds.Height - 1)

            Using linearGradientBrush As New LinearGradientBrush(bounds, _startColor, _endColor, _gradientMode)
                e.Graphics.FillRectangle(linearGradientBrush, bounds)
            End Using

            If Me.activeToolTipProperties.IconWatermark IsNot Nothing Then
                ' The offset is taken back from the lower-right corner. With the information
                ' offset (87, 92) on a 320x89 window, the drawing rectangle is 319x88, so the
                ' image's top-left lands at (232, -4); any part beyond the window is not shown.
                e.Graphics.DrawImage(Me.activeToolTipProperties.IconWatermark, bounds.Width - Me.activeToolTipProperties.IconWatermarkOffset.X, bounds.Height - Me.activeToolTipProperties.IconWatermarkOffset.Y)
            End If

            If Me.activeToolTipProperties.Title.Length > 0 Then
                TextRenderer.DrawText(e.Graphics, Me.activeToolTipProperties.Title, Me.titleFont, Me.activeToolTipProperties.TitleBounds, SystemColors.ControlText, TextFormatFlags.NoPadding)
            End If
            If Me.activeToolTipProperties.Body.Length > 0 Then
                ' The body is drawn with the same WordBreak and NoPadding flags used to measure
                ' it, so the wrapped lines fit the bounds computed in Popup.
                TextRenderer.DrawText(e.Graphics, Me.activeToolTipProperties.Body, Me.bodyFont, Me.activeToolTipProperties.BodyBounds, SystemColors.ControlText, TextFormatFlags.WordBreak Or TextFormatFlags.NoPadding)
            End If
            If Me.activeToolTipProperties.Subtitle.Length > 0 Then
                TextRenderer.DrawText(e.Graphics, Me.activeToolTipProperties.Subtitle, Me.bodyFont, Me.activeToolTipProperties.SubtitleBounds, _subtitleColor, TextFormatFlags.NoPadding)
            End If

            'Draw BorderPen
            e.Graphics.DrawRectangle(_borderPen, bounds)

        End If

    End Sub

    ''' <summary>
    ''' Releases the pen, both fonts and the watermark of the last tooltip shown.
    ''' </summary>
    Private Sub ToolTipEx_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        _borderPen.Dispose()
        If Me.titleFont IsNot Nothing Then Me.titleFont.Dispose()
        If Me.bodyFont IsNot Nothing Then Me.bodyFont.Dispose()
        If Me.activeToolTipProperties IsNot Nothing AndAlso Me.activeToolTipProperties.IconWatermark IsNot Nothing Then Me.activeToolTipProperties.IconWatermark.Dispose()
    End Sub

#End Region

End Class
