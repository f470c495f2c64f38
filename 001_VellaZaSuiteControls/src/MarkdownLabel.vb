''' <summary>
''' Draws a label whose text uses a small Markdown subset: headings, bold, italic and strikethrough.
''' OnPaint walks MarkdownText one character at a time and collects plain text in a buffer. Whenever
''' a marker or a line feed changes the style or the line, it flushes the buffer to DrawWork, which
''' draws it, advances the x position and empties it. Each flush uses the style in effect before the
''' current marker, so a toggle applies only to later text. Lines break only at line feeds; text is
''' never wrapped.
''' </summary>
<System.ComponentModel.DefaultProperty("MarkdownText")> _
Public Class MarkdownLabel
    Inherits System.Windows.Forms.Label

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        bitmapWidth = Me.Width
        bitmapHeight = Me.Height
    End Sub

    Dim bitmapWidth As Integer
    Dim bitmapHeight As Integer
    Private _markdownText As String = ""

    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue("")> _
    Property MarkdownText() As String
        Get
            Return _markdownText
        End Get
        Set(ByVal Value As String)
            _markdownText = Value
            Invalidate()
        End Set

    End Property

    Protected Overrides Sub OnResize(ByVal e As EventArgs)

        MyBase.OnResize(e)
        bitmapWidth = Me.Width
        bitmapHeight = Me.Height

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The background is painted before the empty-text check so clearing the text also clears
        ' the label; the base Label painting is not called, so only MarkdownText appears.
        Me.InvokePaintBackground(Me, e)

        Dim txtLength As Integer = _markdownText.Length
        If txtLength = 0 Then Exit Sub

        Dim drawColor As Color = Me.ForeColor
        Dim labelColor As Color = Me.BackColor

        Dim contextChar As Char
        Dim isBold As Boolean
        Dim isItalic As Boolean
        Dim isUnderline As Boolean
        Dim isStrikethrough As Boolean
        Dim workString As String = ""
        Dim isOk As Boolean = True
        Dim isEmphasis As Boolean = False

        ' x and y are the pen position, lineHeight is the tallest run drawn on the current line,
        ' and heading is 0 for body text or 1 to 3 for the heading level.
        Dim x As Integer, y As Integer, lineHeight As Integer, heading As Integer
        Dim atLineStart As Boolean = True

        Dim contextPos As Integer
        For contextPos = 0 To txtLength - 1

            contextChar = _markdownText.Substring(contextPos, 1)
            Dim nextChar As String = If(contextPos + 1 < txtLength, _markdownText.Substring(contextPos + 1, 1), "")
            ' Computed before the character is handled, so a flush triggered by this character
            ' still uses the old style.
            Dim style As FontStyle = If(isBold OrElse heading > 0, FontStyle.Bold, FontStyle.Regular) Or
                If(isItalic, FontStyle.Italic, FontStyle.Regular) Or If(isStrikethrough, FontStyle.Strikeout, FontStyle.Regular)
            ' "#" to "###" at the start of a line make a heading; "**" is bold, "*" italic and
            ' "~~" struck through; each toggles, and the text before it is drawn first.
            Select Case contextChar
                Case "#"
                    ' AndAlso binds tighter than OrElse, so a '#' counts at line start or right
                    ' after earlier heading marks; Continue For also skips the atLineStart update,
                    ' so in "## Title" both marks count and heading becomes 2.
                    If atLineStart OrElse heading > 0 AndAlso workString = "" Then
                        heading = Math.Min(heading + 1, 3)
                        Continue For
                    End If
                    workString &= contextChar
                Case "*"
                    DrawWork(e.Graphics, workString, style, heading, drawColor, x, y, lineHeight)
                    If nextChar = "*" Then
                        isBold = Not isBold
                        ' Steps past the second asterisk, which the loop would otherwise read as
                        ' an italic marker.
                        contextPos += 1
                    Else
                        isItalic = Not isItalic
                    End If
                Case "~"
                    If nextChar = "~" Then
                        DrawWork(e.Graphics, workString, style, heading, drawColor, x, y, lineHeight)
                        isStrikethrough = Not isStrikethrough
                        contextPos += 1
                    Else
                        workString &= contextChar
                    End If
                Case vbLf
                    DrawWork(e.Graphics, workString, style, heading, drawColor, x, y, lineHeight)
                    ' A line with nothing drawn still advances by the label's font height.
                    y += If(lineHeight = 0, Font.Height, lineHeight)
                    x = 0
                    lineHeight = 0
                    ' Heading level ends at the line feed.
                    heading = 0
                ' Carriage returns are dropped so CRLF text breaks only once.
                Case vbCr
                Case Else
                    ' Spaces between the heading marks and the heading text are dropped.
                    If Not (contextChar = " " AndAlso heading > 0 AndAlso workString = "") Then workString &= contextChar
            End Select
            atLineStart = (contextChar = vbLf)
            ' Flushes whatever remains after the last character.
            If contextPos = txtLength - 1 Then DrawWork(e.Graphics, workString, style, heading, drawColor, x, y, lineHeight)
        Next

    End Sub

    ''' <summary>
    ''' Draws the text gathered so far in the style (headings larger and bold) and moves x past it.
    ''' </summary>
    Private Sub DrawWork(g As Graphics, ByRef workString As String, style As FontStyle, heading As Integer, color As Color, ByRef x As Integer, y As Integer, ByRef lineHeight As Integer)
        If workString = "" Then Return
        ' Heading levels 1, 2 and 3 scale the font by 1.6, 1.4 and 1.2; index 0 is body text.
        Using textFont As New Font(Font.FontFamily, Font.Size * {1.0F, 1.6F, 1.4F, 1.2F}(heading), style)
            ' Measured with a bar after it and without the bar's width, so trailing spaces count.
            Dim size As Size = TextRenderer.MeasureText(g, workString & "|", textFont, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding)
            TextRenderer.DrawText(g, workString, textFont, New Point(x, y), color, TextFormatFlags.NoPadding)
            x += size.Width - TextRenderer.MeasureText(g, "|", textFont, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding).Width

            ' Only grows, so the next line starts below the tallest run on this one.
            lineHeight = Math.Max(lineHeight, size.Height)
        End Using
        ' Cleared through ByRef so the caller's buffer starts empty for the next run.
        workString = ""
    End Sub


    ''' <summary>
    ''' Powers of two so values combine with Or; for example, Bold Or Heading1 is 17.
    ''' </summary>
    <System.Flags()> _
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    <Xml.Serialization.XmlType(TypeName:="MarkdownLabel.StyleFlags")> _
    Public Enum StyleFlags As Integer
        Normal = 0
        Bold = 1
        Italic = 2
        Underline = 4
        Strikethrough = 8
        Heading1 = 16
        Heading2 = 32
        Heading3 = 64
    End Enum
End Class
