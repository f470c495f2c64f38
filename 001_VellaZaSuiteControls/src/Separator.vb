' Draws a labelled divider line as a transparent, owner-painted Windows Forms control. The
' orientation is resolved into the private alignment field. SeparatorAlignment either forces it,
' or, for Auto, it is recomputed from width versus height on every resize. OnPaint draws the
' caption first, and that routine hands back through ByRef the text size, line start, line middle
' and remaining length. OnPaint then passes those values to the separator routine chosen by
' SeparatorStyle. Appearance setters store the value, rebuild any cached pen and invalidate, so
' the next paint picks up the change.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

<DefaultProperty("Text"), ToolboxBitmap(GetType(Separator), "Separator.bmp"), DefaultEvent("Click")>
Public Class Separator

    Private _bitmap As System.Drawing.Bitmap

    Private _bitmapWidth As Integer

    Private _bitmapHeight As Integer

    Private _text As String = String.Empty

    Private _textAlign As TextAlignments = TextAlignments.Left

    Private _foreColor As Color = SystemColors.ControlText

    Private _foreColorPen As System.Drawing.Pen = SystemPens.ControlText

    Private _disabledForeColor As Color = SystemColors.GrayText

    ''' <summary>
    ''' Pen for the System style line while the control is disabled, rebuilt by the
    ''' DisabledForeColor setter. Its initial system pen is not the GrayText default of
    ''' _disabledForeColor.
    ''' </summary>
    Private _disabledForeColorPen As System.Drawing.Pen = SystemPens.ActiveBorder

    ''' <summary>
    ''' Resolved orientation read by OnPaint, which treats any value but Horizontal, including its
    ''' initial Auto, as vertical.
    ''' </summary>
    Private alignment As Alignments

    ''' <summary>
    ''' Requested orientation. Auto lets DetermineSeparatorOrientation choose from the control's
    ''' shape.
    ''' </summary>
    Private _separatorAlignment As Alignments = Alignments.Auto

    Private _separatorStyle As Styles = Styles.System

    Private _separatorCustomColor As Color = SystemColors.ActiveCaption

    ''' <summary>
    ''' Pen for the Custom and HeaderCustom lines. The gradient brushes use SeparatorCustomColor
    ''' directly instead.
    ''' </summary>
    Private _separatorCustomColorPen As System.Drawing.Pen = SystemPens.ActiveCaption
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        SetStyle((ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint), True)
        UpdateStyles()
        Me.BackColor = Color.Transparent
    End Sub
    ''' <summary>
    ''' 260 by 15 is wider than tall, so an Auto separator placed at its default size resolves to
    ''' horizontal.
    ''' </summary>
    Protected Overrides ReadOnly Property DefaultSize() As Size
        Get
            Return New Size(260, 15)
        End Get
    End Property
    ''' <summary>
    ''' Re-resolves the orientation after the base resize handling, leaving forced orientations
    ''' untouched. The repaint itself comes from ResizeRedraw.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        DetermineSeparatorOrientation()
    End Sub

    ''' <summary>
    ''' Text is drawn before the line because the text routine reports, through ByRef, where the
    ''' line must start. With no text, textSize stays empty and xPos and yPos stay 0, so the line
    ''' spans the full width along the top edge.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim textSize As Size
        Dim xPos As Integer
        Dim yPos As Integer
        ' Starts as the width. The horizontal text routine shortens it, and the vertical routine
        ' replaces it with the height.
        Dim lineSize As Integer = Me.Width
        If Me.alignment = Alignments.Horizontal Then
            ' вертикальный разделитель (линия разделяет объекты по горизонтали)
            DrawHorizontalText(e, textSize, xPos, yPos, lineSize)
            DrawHorizontalSeparator(e, textSize, xPos, yPos, lineSize)
        Else
            ' горизонтальный разделитель (линия разделяет объекты по вертикали)
            DrawVerticalText(e, textSize, xPos, yPos, lineSize)
            DrawVerticalSeparator(e, textSize, xPos, yPos, lineSize)
        End If
        MyBase.OnPaint(e)
    End Sub

    <Category("Appearance"), Description(""), Bindable(True), Browsable(True), DefaultValue(""), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            _text = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance"), Description(""), Browsable(True), DefaultValue(GetType(TextAlignments), "Left")>
    Public Property TextAlign() As TextAlignments
        Get
            Return _textAlign
        End Get
        Set(ByVal Value As TextAlignments)
            _textAlign = Value
            Me.Invalidate()
        End Set
    End Property


    <Category("Appearance"), DefaultValue(GetType(Color), "ControlText"), Description(""), Browsable(True)>
    Public Overrides Property ForeColor() As Color
        Get
            Return _foreColor
        End Get
        Set(ByVal Value As Color)
            _foreColor = Value
            _foreColorPen = New System.Drawing.Pen(_foreColor, 1)
            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance"), Description(""), Browsable(True), DefaultValue(GetType(Color), "ActiveBorder")>
    Public Property DisabledForeColor() As Color
        Get
            Return _disabledForeColor
        End Get
        Set(ByVal Value As Color)
            _disabledForeColor = Value
            _disabledForeColorPen = New System.Drawing.Pen(_disabledForeColor, 1)
            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance"), Description(""), Browsable(True), DefaultValue(GetType(Alignments), "Auto")>
    Public Property SeparatorAlignment() As Alignments
        Get
            Return _separatorAlignment
        End Get
        Set(ByVal Value As Alignments)
            _separatorAlignment = Value
            ' Auto resolves immediately from the current size. The explicit choices are copied
            ' straight into the field OnPaint reads.
            Select Case _separatorAlignment
                Case Alignments.Auto
                    DetermineSeparatorOrientation()
                Case Alignments.Horizontal
                    Me.alignment = Alignments.Horizontal
                Case Alignments.Vertical
                    Me.alignment = Alignments.Vertical
            End Select
            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance"), Description(""), Browsable(True), DefaultValue(GetType(Styles), "System")>
    Public Property SeparatorStyle() As Styles
        Get
            Return _separatorStyle
        End Get
        Set(ByVal Value As Styles)
            _separatorStyle = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Appearance"), Description(""), Browsable(True), DefaultValue(GetType(Color), "ActiveCaption")>
    Public Property SeparatorCustomColor() As Color
        Get
            Return _separatorCustomColor
        End Get
        Set(ByVal Value As Color)
            _separatorCustomColor = Value
            _separatorCustomColorPen = New System.Drawing.Pen(_separatorCustomColor)
            Me.Invalidate()
        End Set
    End Property

    Private Sub DetermineSeparatorOrientation()
        If _separatorAlignment = Alignments.Auto Then
            ' Ties go vertical: a 20 by 20 control is not wider than tall, so it resolves to
            ' Vertical.
            Me.alignment = If(Me.Width > Me.Height, Alignments.Horizontal, Alignments.Vertical)
        End If
    End Sub

    ''' <summary>
    ''' Measures the caption and draws it at the left or right edge. It then reports back the
    ''' caption size, the line's start x, its y and its remaining length. With empty text nothing is
    ''' touched.
    ''' </summary>
    Private Sub DrawHorizontalText(ByVal e As PaintEventArgs, ByRef textSize As Size, ByRef xPos As Integer, ByRef yPos As Integer, ByRef lineWidth As Integer)
        ' draw the text
        If Not _text.IsEmpty() Then
            ' The System and HeaderSystem styles paint the caption in the HotTrack system color
            ' and ignore ForeColor. A disabled control uses DisabledForeColor for every style.
            Dim tColor As Color = If(_separatorStyle = Styles.System OrElse _separatorStyle = Styles.HeaderSystem, SystemColors.HotTrack, ForeColor)
            Dim tPoint As Point

            textSize = System.Windows.Forms.TextRenderer.MeasureText(e.Graphics, _text, Me.Font)
            If _textAlign = TextAlignments.Left Then
                tPoint = Point.Empty
            ElseIf _textAlign = TextAlignments.Right Then
                tPoint = New Point(Me.Width - textSize.Width, 0)
            End If

            ' Hide still measures the text, so the line keeps a gap as wide as the hidden caption.
            If _textAlign <> TextAlignments.Hide Then
                System.Windows.Forms.TextRenderer.DrawText(e.Graphics, _text, Me.Font, tPoint, If(Me.Enabled, tColor, _disabledForeColor))
            End If
            ' Take a caption 40 pixels wide and 15 tall on a 260-wide control: xPos is 40, yPos is
            ' 15 \ 2 + 1 = 8 and lineWidth is 220. The line then runs from x 40 to 260 through the
            ' caption's middle.
            xPos = textSize.Width
            yPos = (textSize.Height \ 2) + 1
            lineWidth = (Me.Width - xPos)
        End If
    End Sub

    ''' <summary>
    ''' Leaves every ByRef argument unchanged, so vertical drawing starts at x 0, y 0 with no
    ''' caption.
    ''' </summary>
    Private Sub DrawVerticalText(ByVal e As PaintEventArgs, ByRef textSize As Size, ByRef xPos As Integer, ByRef yPos As Integer, ByRef lineWidth As Integer)
        ' draw the text

        If Not _text.IsEmpty Then
            ' Not supported...
        End If
    End Sub

    ''' <summary>
    ''' Plain styles draw from xPos across lineWidth at yPos, beside the caption. Header styles
    ''' ignore those values and draw under the caption at textSize.Height + 1, from a small left
    ''' inset to the right edge.
    ''' </summary>
    Private Sub DrawHorizontalSeparator(ByVal e As PaintEventArgs, ByVal textSize As Size, ByVal xPos As Integer, ByVal yPos As Integer, ByVal lineWidth As Integer)

        ' draw the separator
        Select Case Me._separatorStyle
            Case Styles.Custom
                e.Graphics.DrawLine(_separatorCustomColorPen, xPos, yPos, xPos + lineWidth, yPos)
            Case Styles.System
                ' Only this style switches to the disabled pen when the control is disabled; the
                ' other styles draw the same either way.
                e.Graphics.DrawLine(If(Me.Enabled, SystemPens.ActiveCaption, _disabledForeColorPen), xPos, yPos, xPos + lineWidth, yPos)
            Case Styles.Etched
                ' Etched and Raised draw a 2-pixel-high 3D top edge, while Flat uses a 1-pixel
                ' height.
                ControlPaint.DrawBorder3D(e.Graphics, xPos, yPos, lineWidth, 2, Border3DStyle.Etched, Border3DSide.Top)
            Case Styles.Flat
                ControlPaint.DrawBorder3D(e.Graphics, xPos, yPos, lineWidth, 1, Border3DStyle.Flat, Border3DSide.Top)
            Case Styles.Raised
                ControlPaint.DrawBorder3D(e.Graphics, xPos, yPos, lineWidth, 2, Border3DStyle.Raised, Border3DSide.Top)
            Case Styles.HeaderCustom
                ' The right end follows the control width, not the area being repainted.
                e.Graphics.DrawLine(_separatorCustomColorPen, 3, textSize.Height + 1, Me.Width, textSize.Height + 1)
            Case Styles.HeaderSystem
                e.Graphics.DrawLine(SystemPens.ActiveCaption, 3, textSize.Height + 1, Me.Width, textSize.Height + 1)
            Case Styles.HeaderEtched
                ControlPaint.DrawBorder3D(e.Graphics, 3, textSize.Height + 1, Me.Width, textSize.Height + 1, Border3DStyle.Etched, Border3DSide.Top)
            Case Styles.HeaderFlat
                ControlPaint.DrawBorder3D(e.Graphics, 3, textSize.Height + 1, Me.Width, textSize.Height + 1, Border3DStyle.Flat, Border3DSide.Top)
            Case Styles.GradientHorizontal
                ' LinearGradientBrush throws on an empty rectangle. The clip check skips building
                ' the brush for empty paint requests.
                If e.ClipRectangle.Width > 0 AndAlso e.ClipRectangle.Height > 0 Then
                    ' Fades from SeparatorCustomColor to BackColor, which defaults to Transparent,
                    ' across a span measured from x 0. The line therefore fades out toward the
                    ' right end.
                    Using br As New LinearGradientBrush(New Rectangle(0, 0, xPos + lineWidth, 1), _separatorCustomColor, Me.BackColor, LinearGradientMode.Horizontal)
                        e.Graphics.FillRectangle(br, xPos, yPos, xPos + lineWidth, 1)
                    End Using
                End If
            Case Styles.HeaderGradientHorizontal
                If e.ClipRectangle.Width > 0 AndAlso e.ClipRectangle.Height > 0 Then
                    Using br As New LinearGradientBrush(New Rectangle(0, 0, Me.Width, 1), _separatorCustomColor, Me.BackColor, LinearGradientMode.Horizontal)
                        e.Graphics.FillRectangle(br, 2, textSize.Height + 1, Me.Width, 1)
                    End Using
                End If
            Case Styles.HeaderGradientVertical
                ' Requiring Height above the caption height keeps the brush at least 2 pixels
                ' tall. For a 40-high control with a 15-high caption, the brush covers y 15 to 41
                ' and the fill covers y 16 to 40.
                If e.ClipRectangle.Width > 0 AndAlso e.ClipRectangle.Height > 0 AndAlso Me.Width > 0 AndAlso Me.Height > textSize.Height Then
                    ' This gradient runs downward from the caption's bottom edge to the bottom of
                    ' the control.
                    Using br As New LinearGradientBrush(New Rectangle(0, textSize.Height, Me.Width, Me.Height - textSize.Height + 1), _separatorCustomColor, Me.BackColor, LinearGradientMode.Vertical)
                        e.Graphics.FillRectangle(br, 2, textSize.Height + 1, Me.Width, Me.Height - textSize.Height)
                    End Using
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Draws a full-height line at xPos, which arrives as 0, from yPos down to the bottom. There
    ''' are no Header or gradient cases, so those styles draw nothing when vertical.
    ''' </summary>
    Private Sub DrawVerticalSeparator(ByVal e As PaintEventArgs, ByVal textSize As Size, ByVal xPos As Integer, ByVal yPos As Integer, ByVal lineHeight As Integer)

        ' The length passed in from OnPaint is the control width, so it is replaced by the control
        ' height.
        lineHeight = Me.Height

        ' draw the separator
        Select Case Me._separatorStyle
            Case Styles.Custom
                e.Graphics.DrawLine(_separatorCustomColorPen, xPos, yPos, xPos, lineHeight)
            Case Styles.System
                e.Graphics.DrawLine(SystemPens.ActiveCaption, xPos, yPos, xPos, lineHeight)
            Case Styles.Etched
                ' Etched shows the right 3D edge, while Flat and Raised show the left edge, each
                ' in a 2-pixel-wide box.
                ControlPaint.DrawBorder3D(e.Graphics, xPos, yPos, 2, lineHeight, Border3DStyle.Etched, Border3DSide.Right)
            Case Styles.Flat
                ControlPaint.DrawBorder3D(e.Graphics, xPos, yPos, 2, lineHeight, Border3DStyle.Flat, Border3DSide.Left)
            Case Styles.Raised
                ControlPaint.DrawBorder3D(e.Graphics, xPos, yPos, 2, lineHeight, Border3DStyle.Raised, Border3DSide.Left)
        End Select
    End Sub

    ''' <summary>
    ''' XmlType gives each nested enum an explicit XML type name for serialization.
    ''' </summary>
    <XmlType("VellaZa.Suite.Controls.Separator.Styles"),
     EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum Styles
        System

        Custom

        GradientHorizontal

        HeaderSystem

        HeaderCustom

        HeaderEtched

        HeaderFlat

        HeaderGradientVertical

        HeaderGradientHorizontal

        Etched

        Flat

        Raised
    End Enum

    <XmlType("VellaZa.Suite.Controls.Separator.TextAlignments"),
     EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum TextAlignments
        Hide

        Left

        Right
    End Enum

    <XmlType("VellaZa.Suite.Controls.Separator.Alignments"),
     EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum Alignments
        ''' <summary>
        ''' Auto only states a request. The setter and resize logic store Horizontal or Vertical in
        ''' the resolved field.
        ''' </summary>
        Auto

        Horizontal

        Vertical
    End Enum
End Class
