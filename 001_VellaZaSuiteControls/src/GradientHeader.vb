' Draws a header with text and an optional notice string at the top left, and a horizontal colour
' gradient along the bottom edge. Each property setter stores its value in a private field and
' calls Invalidate, so OnPaint redraws from these fields. Font and ForeColor are replaced here, so
' OnPaint reads these fields and never the base control's values.
Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D

<ToolboxBitmap(GetType(GradientHeader), "GradientHeader.bmp")>
Public Class GradientHeader
    ''' <summary>
    ''' Height in pixels of the bottom gradient band; OnPaint uses it both for the brush rectangle
    ''' and for where the fill starts.
    ''' </summary>
    Dim GradientHeight As Integer = 5
    Dim _StartColor As Color = SystemColors.ScrollBar
    Dim _EndColor As Color = SystemColors.Control
    Dim _foreColor As Color = SystemColors.WindowText
    Dim _text As String = ""
    Dim _textNotice As String = ""
    Dim _font As Font = New Font("Tahoma", 8, FontStyle.Bold)
    Dim _fontNotice As Font = New Font("Tahoma", 8)
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        e.Graphics.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
        e.Graphics.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
        e.Graphics.TextRenderingHint = TextRenderingHint.SystemDefault

        Dim brush As LinearGradientBrush
        ' A horizontal brush changes colour only across the width, from StartColor at the left to
        ' EndColor at the right. Its default Tile wrapping repeats it outside this rectangle, so
        ' the band's lower y position still gets the gradient.
        brush = New LinearGradientBrush(New Rectangle(-1, -1, Me.Width + 1, GradientHeight), _StartColor, _EndColor, LinearGradientMode.Horizontal)

        If _text.Length > 0 Then
            TextRenderer.DrawText(e.Graphics, _text, Me.Font, Point.Empty, _foreColor)
        End If
        If _textNotice.Length > 0 Then
            ' The notice sits after the main text plus a 7 pixel gap, measured with the main
            ' text's font. For example, main text 80 pixels wide puts the notice at x 87.
            TextRenderer.DrawText(e.Graphics, _textNotice, Me.FontNotice, New Point(TextRenderer.MeasureText(_text, Me.Font).Width + 7, 0), _foreColor)
        End If

        ' This is filled after the text, so it paints over any text in the bottom band. With a 5
        ' pixel band on a control 20 high, the fill starts at y 15, and the area past y 20 is
        ' clipped.
        e.Graphics.FillRectangle(brush, -1, Me.Height - GradientHeight, Me.Width + 1, Me.Font.Height + 2)

        brush.Dispose()
    End Sub

    Public Property StartColor() As Color
        Get
            Return _StartColor
        End Get
        Set(ByVal value As Color)
            _StartColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property EndColor() As Color
        Get
            Return _EndColor
        End Get
        Set(ByVal value As Color)
            _EndColor = value
            Me.Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' Overloads hides the base ForeColor rather than overriding it. Code holding this control as a
    ''' plain Control reference gets the base value, while OnPaint draws with this field.
    ''' </summary>
    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue(GetType(Color), "Black")> _
    Public Overloads Property ForeColor() As Color
        Get
            Return _foreColor
        End Get
        Set(ByVal value As Color)
            _foreColor = value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue(""), EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Always), BindableAttribute(True), DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue("")> _
    Public Property TextNotice() As String
        Get
            Return _textNotice
        End Get
        Set(ByVal value As String)
            _textNotice = value
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue(GetType(Font), "Tahoma"), EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Always), BindableAttribute(True), DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' This font is used only for TextNotice; the main text keeps Font.
    ''' </summary>
    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue(GetType(Font), "Tahoma")> _
    Public Property FontNotice() As Font
        Get
            Return _fontNotice
        End Get
        Set(ByVal value As Font)
            _fontNotice = value
            Me.Invalidate()
        End Set
    End Property

End Class
