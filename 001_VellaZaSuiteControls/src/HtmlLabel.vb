' Renders a small subset of HTML-like markup as styled text, one character at a time.
' ParseAndRender scans Text, turns tags into style flags or colours, and draws every other
' character with TextRenderer at a running x/y position. With an opaque BackColor the output goes
' into a cached bitmap: Recreate sizes it, Redraw refills it, and OnPaint only copies it to the
' screen. With a transparent BackColor, OnPaint renders straight onto the paint Graphics instead.
' Property setters trigger the rebuild, and BeginUpdate/EndUpdate suspend all of it so that many
' changes cost a single render.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Collections.ObjectModel
Imports System.Xml.Serialization
Imports System.Drawing.Design
Imports VellaZa.Suite.Controls.ExtensionMethods

<DefaultProperty("Text")>
<DefaultEvent("Click")>
Partial Public Class HtmlLabel
    Inherits UserControl

#Region "Members"
    ''' <summary>
    ''' Cached rendering surface for opaque backgrounds; its recorded size lets Recreate skip
    ''' reallocation when the control size has not changed.
    ''' </summary>
    Private _bitmap As Bitmap
    Private _bitmapWidth As Integer
    Private _bitmapHeight As Integer
    ''' <summary>
    ''' Active style bits while parsing. Because it is a field rather than a local, it keeps its
    ''' value between renders, and only the Text setter resets it.
    ''' </summary>
    Private flags As StyleFlags = StyleFlags.Normal
    ''' <summary>
    ''' Holds one font per single style flag, plus fontH1. Only RecreateFonts builds it, and only
    ''' the constructor and the Font setter call that.

    ''' </summary>
    Private fonts As Dictionary(Of StyleFlags, Font)
    ''' <summary>
    ''' Heading font: the same face, 4 points larger and bold. It is not in the dictionary, so
    ''' RecreateFonts disposes it separately.
    ''' </summary>
    Private fontH1 As Font
    ''' <summary>
    ''' Tag names reported through SupportedTags; ParseAndRender does not consult this list.
    ''' </summary>
    Private _supportedTags As List(Of String)
#End Region

#Region "Construction"
    Public Sub New()
        ' Sets the backing field directly, so the setter's dispose, base assignment and redraw do
        ' not run here. It comes first, as InitializeComponent's AutoScaleMode reads the font.
        Me._font = New Font("Tahoma", 8.25!, FontStyle.Regular)
        ' The style variants are built from the font just set, because the Font getter returns
        ' _font.
        Me.RecreateFonts()
        Me.InitializeComponent()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)

        Me._supportedTags = New List(Of String)
        Me._supportedTags.AddRange(New String() {"b", "i", "u", "s", "h1", "font color", "font bcolor"})
    End Sub
#End Region


#Region "Events"
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        ' Zero sizes are skipped because a Bitmap cannot have a zero dimension.
        If Me.Width <> 0 AndAlso Me.Height <> 0 Then
            Me.Recreate()
            Me.Redraw()
        End If

        MyBase.OnResize(e)
    End Sub

    ''' <summary>
    ''' While frozen nothing is painted, not even by the base handler.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Not Me._freeze Then
            ' Covers a first paint that arrives before any resize has built the bitmap.
            If Me._bitmap Is Nothing Then Me.Recreate()

            ' A transparent background cannot be baked into the bitmap, so the text is parsed and
            ' drawn on every paint, directly over what the parent painted.
            If Me.BackColor.Equals(Color.Transparent) Then
                Me.ParseAndRender(e.Graphics)
            Else
                e.Graphics.DrawImage(Me._bitmap, Me.DisplayRectangle)
            End If

            MyBase.OnPaint(e)
        End If
    End Sub

    Protected Overrides Sub OnBackColorChanged(e As EventArgs)
        If Not Me._freeze Then
            ' Redraw is needed because the bitmap is cleared with BackColor and each character
            ' uses it as its background colour.
            Me.Redraw()
            Me.Invalidate()
        End If

        MyBase.OnBackColorChanged(e)
    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property SupportedTags As ReadOnlyCollection(Of String)
        Get
            ' Returns a new read-only wrapper over the live list on each call, so callers can read
            ' the tags but cannot change them.
            Return New ReadOnlyCollection(Of String)(Me._supportedTags)
        End Get
    End Property

    Private _bias As Biases = Biases.Default
    <Category("")>
    <DefaultValue(GetType(Biases), "Default")>
    <Description("")>
    <Browsable(True)>
    Public Property Bias As Biases
        Get
            Return Me._bias
        End Get
        Set(ByVal value As Biases)
            Me._bias = value
            If Not Me._freeze Then
                Me.Redraw()
                Me.Invalidate()
            End If
        End Set
    End Property

    Private _font As Font
    <Category("")>
    <DefaultValue(GetType(Font), Nothing)>
    <Description("")>
    <Browsable(True)>
    Public Overrides Property Font As Font
        Get
            Return Me._font
        End Get
        Set(ByVal value As Font)
            ' The old font is also the Normal entry in fonts; RecreateFonts below disposes that
            ' entry and replaces it with the new font.
            If Not Me._font Is Nothing Then Me._font.Dispose()
            ' Nothing, as a reset to the default gives, falls back to the starting font.
            Me._font = If(value, New Font("Tahoma", 8.25!, FontStyle.Regular))
            MyBase.Font = Me._font
            ' Fonts are rebuilt even while frozen, since only drawing is deferred.
            Me.RecreateFonts()
            If Not Me._freeze Then
                Me.Recreate()
                Me.Redraw()
                Me.Invalidate()
            End If
        End Set
    End Property

    Private _text As String = ""
    <Category("")>
    <DefaultValue("")>
    <Description("")>
    <Browsable(True)>
    <EditorAttribute(GetType(MultilineStringEditor), GetType(UITypeEditor))>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property Text As String
        Get
            Return Me._text
        End Get
        Set(ByVal value As String)
            Me._text = value
            ' Clears style flags left by the previous text so they do not carry into the new text.
            Me.flags = StyleFlags.Normal
            If Not Me._freeze Then
                Me.Redraw()
                Me.Invalidate()
            End If
        End Set
    End Property
#End Region

#Region "Helpers"
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <XmlType("HtmlLabel.Biases")>
    Public Enum Biases
        [Default] = 0
        Speed = 1
        Quality = 2
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <XmlType("HtmlLabel.StyleFlags")>
    <Flags()>
    Public Enum StyleFlags
        Normal = 0

        Bold = 1
        Italic = 2
        Underline = 4
        Strikethrough = 8

        Heading1 = 16
        Heading2 = 32
        Heading3 = 64
    End Enum

    ''' <summary>
    ''' While True, Recreate, Redraw, OnPaint and the setters skip their work. It is a plain
    ''' Boolean, so one EndUpdate ends any number of BeginUpdate calls.
    ''' </summary>
    Private _freeze As Boolean
    Public Sub BeginUpdate()
        Me._freeze = True

        Me.SuspendLayout()
        Me.SuspendDrawing()
    End Sub

    Public Sub EndUpdate()
        ' Cleared first because Recreate and Redraw both exit early while frozen.
        Me._freeze = False

        Me.ResumeLayout()
        ' Resizes during the freeze did not rebuild the bitmap, so its size and content are
        ' brought up to date here before drawing resumes.
        Me.Recreate()
        Me.Redraw()
        Me.ResumeDrawing()
        Me.Invalidate()
    End Sub

    Private Sub Recreate()
        ' Exits when frozen, when either dimension is zero, or when the existing bitmap already
        ' has the current size.
        If Me._freeze OrElse Me.Width = 0 OrElse Me.Height = 0 OrElse (Not Me._bitmap Is Nothing AndAlso Me._bitmapWidth = Me.Width AndAlso Me._bitmapHeight = Me.Height) Then Exit Sub

        If Not Me._bitmap Is Nothing Then Me._bitmap.Dispose()
        Me._bitmapWidth = Me.Width
        Me._bitmapHeight = Me.Height
        Me._bitmap = New Bitmap(Me._bitmapWidth, Me._bitmapHeight, Imaging.PixelFormat.Format32bppPArgb)
    End Sub

    Private Sub RecreateFonts()
        If Me.fonts Is Nothing Then
            Me.fonts = New Dictionary(Of StyleFlags, Font)
        Else
            Me.fonts(StyleFlags.Normal).Dispose()
            Me.fonts(StyleFlags.Bold).Dispose()
            Me.fonts(StyleFlags.Italic).Dispose()
            Me.fonts(StyleFlags.Underline).Dispose()
            Me.fonts(StyleFlags.Strikethrough).Dispose()
            Me.fontH1.Dispose()
            Me.fonts.Clear()
        End If

        ' The Normal entry is the control's Font object itself, not a copy.
        Me.fonts.Add(StyleFlags.Normal, Me.Font)
        Me.fonts.Add(StyleFlags.Bold, New Font(Me.Font.Name, Me.Font.Size, FontStyle.Bold))
        Me.fonts.Add(StyleFlags.Italic, New Font(Me.Font.Name, Me.Font.Size, FontStyle.Italic))
        Me.fonts.Add(StyleFlags.Underline, New Font(Me.Font.Name, Me.Font.Size, FontStyle.Underline))
        Me.fonts.Add(StyleFlags.Strikethrough, New Font(Me.Font.Name, Me.Font.Size, FontStyle.Strikeout))
        Me.fontH1 = New Font(Me.Font.Name, Me.Font.Size + 4, FontStyle.Bold)
    End Sub

    Private Sub Redraw()
        ' Transparent backgrounds get no bitmap work; OnPaint renders those directly.
        If Me._freeze OrElse Me._bitmap Is Nothing OrElse Me.Width = 0 OrElse Me.Height = 0 OrElse Me.BackColor.Equals(Color.Transparent) Then Exit Sub

        Me.ParseAndRender()
    End Sub

    Private Sub ParseAndRender(Optional ByVal g As Graphics = Nothing)
        ' With no Graphics from the caller, the method renders into the cached bitmap and owns
        ' that Graphics, disposing it at the end. A Graphics passed in from OnPaint belongs to the
        ' caller and is left open.
        Dim disposeG As Boolean = (g Is Nothing)
        If disposeG Then
            g = Graphics.FromImage(Me._bitmap)
            ' The bitmap still holds the last text; clear it before drawing the new one.
            g.Clear(Me.BackColor)
        End If

        Dim c As Char
        Dim xPos As Integer, yPos As Integer, lineShift As Integer
        Dim size As Size
        Dim isTag As Boolean
        Dim tag As String = ""
        Dim foreColor As Color = Me.ForeColor
        Dim backColor As Color = Me.BackColor
        ' The loop bound is Length, but the loop exits when it reaches Length, so each index from
        ' 0 to Length-1 is visited once; empty text draws nothing.
        For i As Integer = 0 To Me.Text.Length
            If i = Me.Text.Length Then Exit For

            c = Me.Text.Substring(i, 1)
            ' A '<' starts a tag; characters up to the next '>' are collected into tag rather than
            ' drawn.
            If c = "<"c Then
                isTag = True
            ElseIf c = ">"c Then
                ' Tags are lowercased before comparison, so <B> acts like <b>; attribute values
                ' are lowercased as well.
                tag = tag.ToLower()

                Select Case tag
                    ' An opening tag sets its bit, and a closing tag flips it with Xor. So
                    ' <b>x</b> ends at Normal, while a closing tag with no matching opener turns
                    ' the style on.
                    Case "b", "/b" : If tag = "b" Then Me.flags = Me.flags Or StyleFlags.Bold Else Me.flags = Me.flags Xor StyleFlags.Bold
                    Case "i", "/i" : If tag = "i" Then Me.flags = Me.flags Or StyleFlags.Italic Else Me.flags = Me.flags Xor StyleFlags.Italic
                    Case "u", "/u" : If tag = "u" Then Me.flags = Me.flags Or StyleFlags.Underline Else Me.flags = Me.flags Xor StyleFlags.Underline
                    Case "s", "/s" : If tag = "s" Then Me.flags = Me.flags Or StyleFlags.Strikethrough Else Me.flags = Me.flags Xor StyleFlags.Strikethrough
                    Case "h1", "/h1" : If tag = "h1" Then Me.flags = Me.flags Or StyleFlags.Heading1 Else Me.flags = Me.flags Xor StyleFlags.Heading1
                    ' Font tags and any unknown names go to HandleTag, which may change the
                    ' colours of the characters that follow.
                    Case Else : Me.HandleTag(tag, foreColor, backColor)
                End Select

                isTag = False
                tag = ""
            ElseIf c = vbLf Then
                yPos += g.MeasureText("Q", Me.fonts(StyleFlags.Normal)).Height + lineShift
                lineShift = 0
                xPos = 0
            ElseIf isTag Then
                tag &= c
            Else
                ' Each character gets exactly one font, chosen in this order: heading, bold,
                ' italic, underline, strikethrough, normal. For example, <b><i>x</i></b> draws x
                ' in bold, not bold italic.
                If (Me.flags And StyleFlags.Heading1) = StyleFlags.Heading1 Then
                    size = g.MeasureText(c, Me.fontH1)
                    ' Half the heading height is added at the next newline; for example, a heading
                    ' character 20 pixels tall adds 10 pixels below its line.
                    lineShift = (size.Height \ 2)
                    TextRenderer.DrawText(g, c, Me.fontH1, New Point(xPos, yPos), foreColor, backColor)
                ElseIf (Me.flags And StyleFlags.Bold) = StyleFlags.Bold Then
                    size = g.MeasureText(c, Me.fonts(StyleFlags.Bold))
                    TextRenderer.DrawText(g, c, Me.fonts(StyleFlags.Bold), New Point(xPos, yPos), foreColor, backColor)
                ElseIf (Me.flags And StyleFlags.Italic) = StyleFlags.Italic Then
                    size = g.MeasureText(c, Me.fonts(StyleFlags.Italic))
                    TextRenderer.DrawText(g, c, Me.fonts(StyleFlags.Italic), New Point(xPos, yPos), foreColor, backColor)
                ElseIf (Me.flags And StyleFlags.Underline) = StyleFlags.Underline Then
                    size = g.MeasureText(c, Me.fonts(StyleFlags.Underline))
                    TextRenderer.DrawText(g, c, Me.fonts(StyleFlags.Underline), New Point(xPos, yPos), foreColor, backColor)
                ElseIf (Me.flags And StyleFlags.Strikethrough) = StyleFlags.Strikethrough Then
                    size = g.MeasureText(c, Me.fonts(StyleFlags.Strikethrough))
                    TextRenderer.DrawText(g, c, Me.fonts(StyleFlags.Strikethrough), New Point(xPos, yPos), foreColor, backColor)
                Else
                    size = g.MeasureText(c, Me.fonts(StyleFlags.Normal))
                    TextRenderer.DrawText(g, c, Me.fonts(StyleFlags.Normal), New Point(xPos, yPos), foreColor, backColor)
                End If

                ' Characters advance left to right by their measured width. There is no wrapping,
                ' so text past the right edge is clipped.
                xPos += size.Width
            End If
        Next

        If disposeG Then g.Dispose()
    End Sub

    ''' <summary>
    ''' The colours are passed ByRef, so a font tag changes them for the rest of the current render
    ''' only; each render starts again from ForeColor and BackColor.
    ''' </summary>
    Private Sub HandleTag(ByVal tag As String, ByRef foreColor As Color, ByRef backColor As Color)
        Select Case tag
            ' </font> restores both colours, whichever of them was changed.
            Case "/font"
                foreColor = Me.ForeColor
                backColor = Me.BackColor

            Case Else
                ' Expects the form font color=value or font bcolor=value. For example, font
                ' color="#ff0000" splits into "font" and color="#ff0000", then into "color" and
                ' the quoted value. Only the first attribute is read.
                Dim split As String() = tag.Split(New Char() {" "c})
                If split.Length >= 2 Then
                    Dim inner As String() = split(1).Split(New Char() {"="c})
                    If split(0) = "font" AndAlso (inner(0) = "color" OrElse inner(0) = "bcolor") Then
                        inner(0) = inner(0).Trim()
                        If inner.Length > 1 Then
                            inner(1) = inner(1).Trim()
                            If inner(0).ToLower() = "color" OrElse inner(0).ToLower() = "bcolor" Then
                                ' Quotes are stripped, so color="red" and color=red are
                                ' equivalent.
                                inner(1) = inner(1).Replace("""", "")
                                Try
                                    If inner(1).Length > 0 Then
                                        ' A '#' followed by 1 to 8 more characters goes to
                                        ' ColorTranslator.FromHtml; a value that starts with a
                                        ' letter is looked up as a colour name.
                                        If inner(1).StartsWith("#") AndAlso inner(1).Length > 1 AndAlso inner(1).Length < 10 Then
                                            If inner(0) = "color" Then
                                                foreColor = ColorTranslator.FromHtml(inner(1))
                                            Else
                                                backColor = ColorTranslator.FromHtml(inner(1))
                                            End If
                                        ElseIf Char.IsLetter(inner(1).Chars(0)) Then
                                            If inner(0) = "color" Then
                                                foreColor = Color.FromName(inner(1))
                                            Else
                                                backColor = Color.FromName(inner(1))
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If
                End If
        End Select
    End Sub
#End Region

End Class
