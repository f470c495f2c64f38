Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Draws Text itself and moves it by ScrollAmount pixels on each timer tick, starting again once
''' the text has fully left the control. Gradient bands are painted over the text at both ends to
''' fade it in and out.
''' </summary>
<ToolboxBitmap(GetType(GradientPanel), "ScrollLabel.bmp")> _
<DefaultEvent("Click")> _
<DefaultProperty("Text")> _
<XmlType("Controls.ScrollLabel")> _
Public Class ScrollLabel
    Inherits UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
        ' UpdateStyles applies the flags just set. Double buffering and AllPaintingInWmPaint keep
        ' the frequent timer repaints from flickering, and UserPaint makes OnPaint draw the whole
        ' surface.
        Me.UpdateStyles()
    End Sub

#Region " Enum "
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
    <XmlType("ScrollLabel.Directions")>
    Public Enum Directions
        Vertical = 0
        Horizontal = 1
    End Enum
#End Region

#Region " Declaration "
    ''' <summary>
    ''' Both fade colours default to the standard control background, so the bands blend into a
    ''' control with the default BackColor.
    ''' </summary>
    Private _startFadeOutColor As Color = SystemColors.Control

    Private _endFadeOutColor As Color = SystemColors.Control

    Private _scrollDirection As Directions = Directions.Vertical

    Private _scrollRate As Integer = 100

    Private _scrollAmount As Integer = 1

    Private _scrollMultiplier As Integer = 3

    Private _textBoxVisible As Boolean

    Private _text As String = ""

    Private BrushFadeStart As Drawing2D.LinearGradientBrush

    Private BrushFadeEnd As Drawing2D.LinearGradientBrush

    Private textHorizontal As String

    Private textPositionX As Integer

    Private textPostionY As Integer

    Private textTotalHeight As Integer

    Private textOnlyTotalHeight As Integer

    Private textTotalWidth As Integer

    Private textOnlyTotalWidth As Integer

    Private textHeightFade As Integer

    Private textWidthFade As Integer

    Private textRectangle As Drawing.Rectangle

    Private scrollingPausedDueToMouseHover As Boolean

    Private scrollTextSize As Size
#End Region

#Region " Properties "
    <Category("")> _
        <DefaultValue(GetType(Color), "Control")> _
        <Description("")> _
        <Browsable(True)> _
        Public Property StartFadeOutColor() As Color
        Get
            Return _startFadeOutColor
        End Get
        Set(ByVal Value As Color)
            ' Only repaints. The brushes take the new colour at the next SetupScroll.
            _startFadeOutColor = Value
            Invalidate()
        End Set
    End Property

    <Category("")> _
        <DefaultValue(GetType(Color), "Control")> _
        <Description("")> _
        <Browsable(True)> _
        Public Property EndFadeOutColor() As Color
        Get
            Return _endFadeOutColor
        End Get
        Set(ByVal Value As Color)
            _endFadeOutColor = Value
        End Set
    End Property

    ''' <summary>
    ''' The direction to scroll the contents. Default is Vertical.
    ''' </summary>
    ''' <value>The direction to scroll the contents.</value>
    ''' <returns>The screen direction scrolling.</returns>
    <Category("")> _
        <DefaultValue(GetType(Directions), "Vertical")> _
        <Description("The direction to scroll the contents. Default is Vertical.")> _
        <Browsable(True)> _
    Public Property ScrollDirection() As Directions
        Get
            Return _scrollDirection
        End Get
        Set(ByVal Value As Directions)
            ' Positions, sizes and brushes for the new direction come from SetupScroll.
            _scrollDirection = Value
            SetupScroll()
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the rate at which new scroll messages are displayed. Delagated to the internal
    ''' Timer.Interval property so setting this value directly modifies that property.
    ''' </summary>
    ''' <value>Number of milliseconds between scroll message changes. Default is 60. (Which equals
    ''' 16 FPS yet smooth scrolling speed)</value>
    ''' <returns>Number of milliseconds between scroll message changes.</returns>
    <Category("")> _
            <DefaultValue(100)> _
            <Description("")> _
            <Browsable(True)> _
    Public Property ScrollRate() As Integer
        Get
            Return _scrollRate
        End Get
        Set(ByVal Value As Integer)
            _scrollRate = Value
            ' This writes the timer interval directly. Timer.Interval rejects values below 1.
            tmrScroll.Interval = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the amount of pixels to use when smooth scrolling.
    ''' </summary>
    ''' <value>The amount of pixels to use when smooth scrolling. default is 1.</value>
    ''' <returns>The amout of pixels to scroll each time.</returns>
    <Category("")> _
        <DefaultValue(1)> _
        <Description("")> _
        <Browsable(True)> _
    Public Property ScrollAmount() As Integer
        Get
            Return _scrollAmount
        End Get
        Set(ByVal Value As Integer)
            _scrollAmount = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the multiplier used to calculate the fade area for the scroll text.
    ''' Used when scrolling verticaly, it directly related to the Font size. default is 3
    ''' and the default font is 8.25; size * multiplier = Area.
    ''' </summary>
    ''' <value>The multiplier used to calculate the fade area.</value>
    ''' <returns>
    ''' The multiplier used to calulate the fade area for the scroll text.
    ''' </returns>
    <Category("")> _
        <DefaultValue(3)> _
         <Description("")> _
        <Browsable(True)> _
    Public Property ScrollMultiplier() As Integer
        Get
            Return _scrollMultiplier
        End Get
        Set(ByVal Value As Integer)
            _scrollMultiplier = Value
            ' This sets the fade band size in pixels. The default is 8.25 * 3 = 24.75, which CInt
            ' rounds to 25. The brushes keep their old size until SetupScroll runs.
            textHeightFade = CInt(Font.Size * _scrollMultiplier)
            textWidthFade = CInt(Font.Size * _scrollMultiplier)
            Invalidate()
        End Set
    End Property

    <Category("")> _
        <DefaultValue(False)> _
        <Description("")> _
        <Browsable(False)> _
        Public ReadOnly Property IsScrollingPaused() As Boolean
        Get
            ' This is true whenever the timer is off: hover pause, open viewer, StopScrolling,
            ' empty text or never started.
            Return Not tmrScroll.Enabled
        End Get
    End Property

    ''' <summary>
    ''' Gets or set if a text box will be shown or activated to view all the scroll loging.
    ''' </summary>
    ''' <value>True or False</value>
    ''' <returns>Visibility of a text box containning all the scroll logging.</returns>
    <Category("")> _
        <DefaultValue(False)> _
        <Description("")> _
        <Browsable(True)> _
        Public Property TextBoxVisible() As Boolean
        Get
            Return _textBoxVisible
        End Get
        Set(ByVal Value As Boolean)
            _textBoxVisible = Value
            ' Setting True opens the viewer even when the text is empty.
            If _textBoxVisible Then ShowTextBox() Else HideTextBox()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the scroll text.
    ''' </summary>
    ''' <value>The scroll text.</value>
    ''' <returns>The scroll text given.</returns>
    <Category("")> _
        <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <DefaultValue("")> _
        <Description("")> _
        <Browsable(True)> _
        <DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Visible)> _
        Overrides Property Text() As String
        Get
            ' Get the scroll text
            Return (_text)
        End Get
        ' Set the scroll text
        Set(ByVal Value As String)
            Dim wasEmpty As Boolean = String.IsNullOrEmpty(_text)
            _text = Value
            ' Horizontal mode draws one line, so line breaks become spaces. Pairs are replaced
            ' first, so "a" + blank line + "b" becomes "a b" rather than "a  b". Value must not be
            ' Nothing, because Replace is called on it.
            textHorizontal = _text.Replace(vbNewLine + vbNewLine, " ").Replace(vbNewLine, " ")
            ' Sizes are measured again here, so a new text restarts from the edge. A text that
            ' follows an empty one starts scrolling, unless the full-text viewer is open.
            SetupScroll()
            If wasEmpty AndAlso Not _textBoxVisible Then StartScrolling()
            Invalidate()
        End Set
    End Property
#End Region

#Region " Private Methods "
    ''' <summary>
    '''  Here all the action is.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' The timer never starts in design mode, so a static layout of the fade bands and scroll
        ' area is drawn instead.
        If Me.DesignMode Then
            If _scrollDirection = Directions.Vertical Then
                e.Graphics.Clear(Color.FromArgb(245, 245, 245))
                e.Graphics.FillRectangle(Brushes.Gainsboro, 0, 0, Me.Width, Me.textHeightFade)
                e.Graphics.FillRectangle(Brushes.Gainsboro, 0, Me.Height - textHeightFade, Me.Width, Me.textHeightFade)
                Dim sz As Size = TextRenderer.MeasureText("Faded TOP Area", Me.Font)
                TextRenderer.DrawText(e.Graphics, "Faded TOP Area", Me.Font, New Point(Me.Width \ 2 - sz.Width \ 2, Me.textHeightFade \ 2 - sz.Height \ 2), Color.Black)
                sz = TextRenderer.MeasureText("Faded BOTTOM Area", Me.Font)
                TextRenderer.DrawText(e.Graphics, "Faded BOTTOM Area", Me.Font, New Point(Me.Width \ 2 - sz.Width \ 2, (Me.Height - Me.textHeightFade) + Me.textHeightFade \ 2 - sz.Height \ 2 - 1), Color.Black)
                ' The box height is Font.Size * 8, which is 66 pixels for 8.25.
                e.Graphics.DrawRectangle(Pens.Red, 0, (Me.Height \ 2) - CInt(Me.Font.Size * 8) \ 2 - 1, Me.GetLongestLineWidth(), Me.Font.Size * 8) ' Bounding rectangle
                TextRenderer.DrawText(e.Graphics, "This is the scroll area", Me.Font, New Rectangle(0, -1, Me.Width, Me.Height), Color.Black, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Else
                e.Graphics.FillRectangle(Brushes.Gainsboro, 0, 0, Me.textWidthFade, Me.Height)
                e.Graphics.FillRectangle(Brushes.Gainsboro, Me.Width - Me.textWidthFade, 0, Me.textWidthFade, Me.Height)
            End If
        Else
            If _scrollDirection = Directions.Vertical Then
                TextRenderer.DrawText(e.Graphics, Me._text, Me.Font, New Rectangle(0, Me.textPostionY, Me.Width, Me.scrollTextSize.Height), Me.ForeColor, TextFormatFlags.WordBreak)
                e.Graphics.FillRectangle(BrushFadeStart, 0, 0, Me.Width, Me.textHeightFade)
                e.Graphics.FillRectangle(BrushFadeEnd, 0, Me.Height - Me.textHeightFade, Me.Width, Me.textHeightFade)
            ElseIf _scrollDirection = Directions.Horizontal Then
                TextRenderer.DrawText(e.Graphics, textHorizontal, Me.Font, New Point(Me.textPositionX, 0), Me.ForeColor)
                e.Graphics.FillRectangle(BrushFadeStart, 0, 0, Me.textWidthFade, Me.Height)
                e.Graphics.FillRectangle(BrushFadeEnd, Me.Width - Me.textWidthFade, 0, Me.textWidthFade, Me.Height)
            End If
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        textRectangle = New Drawing.Rectangle(0, 0, Me.Width, Me.Height)
    End Sub

    Private Sub ScrollerPanel_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SetupScroll()
        StartScrolling()
    End Sub

    Private Sub ScrollerPanel_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        ' Every resize measures again and restarts the text from below the bottom edge.
        SetupScroll()
    End Sub

    Private Sub ScrollLabel_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
        ' The pause is flagged as caused by hover only if the timer was running. Leaving the
        ' control therefore does not restart scrolling that was stopped by other means.
        If Not IsScrollingPaused Then
            scrollingPausedDueToMouseHover = True
            tmrScroll.Enabled = False
        End If
        Invalidate()
    End Sub

    Private Sub ScrollLabel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave
        ' This keeps scrolling stopped while the full-text viewer is open.
        If scrollingPausedDueToMouseHover AndAlso Not txtViewer.Visible Then
            ResumeScrolling()
        End If
        scrollingPausedDueToMouseHover = False
    End Sub

    Private Sub ScrollLabel_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
        ' An empty text opens no viewer.
        If _text IsNot Nothing AndAlso _text.Length <> 0 Then ShowTextBox()
    End Sub

    Private Sub txtViewer_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtViewer.KeyDown
        If e.KeyCode = Keys.Escape Then HideTextBox()
    End Sub

    Private Sub ctxScrollLabel_CopyToClipboard_Click(sender As Object, e As EventArgs) Handles ctxScrollLabel_CopyToClipboard.Click
        Try
            ' Clipboard.SetText rejects an empty string and fails while another process holds the
            ' clipboard. Either failure is ignored and the clipboard is left unchanged.
            Clipboard.SetText(Me.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tmrScroll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrScroll.Tick
        If _scrollDirection = Directions.Vertical Then
            ' The text has left the top once its top edge is a full text height above 0. With
            ' Height 195 and a 60 pixel text, Y runs from 205 down to -60, which is 265 ticks at
            ' ScrollAmount 1.
            If Me.textPostionY > 0 - Me.textOnlyTotalHeight Then
                Me.textPostionY -= _scrollAmount
            Else
                ' Restart 10 pixels below the bottom edge, so the text scrolls in from out of
                ' view.
                Me.textPostionY = Me.Height + 10
            End If
        ElseIf _scrollDirection = Directions.Horizontal Then
            ' Same wrap rule as the vertical case, using the measured single-line width.
            If Me.textPositionX > 0 - Me.textOnlyTotalWidth Then
                Me.textPositionX -= _scrollAmount
            Else
                Me.textPositionX = Me.Width + 10
            End If
        End If
        Me.Invalidate()
    End Sub

    Private Sub SetupScroll()
        If Me.BrushFadeStart IsNot Nothing Then Me.BrushFadeStart.Dispose()
        If Me.BrushFadeEnd IsNot Nothing Then Me.BrushFadeEnd.Dispose()
        If _scrollDirection = Directions.Vertical Then
            Me.textHeightFade = CInt(Font.Size * _scrollMultiplier)
            Me.textPostionY = Me.Height + 10

            Dim sz As New Size(Me.Width, Me.Height)
            ' This is measured with the control width and WordBreak, the same bounds and flag
            ' OnPaint draws with, so the height matches the wrapped text on screen.
            Me.scrollTextSize = TextRenderer.MeasureText(_text, Me.Font, sz, TextFormatFlags.WordBreak)
            Me.textOnlyTotalHeight = Me.scrollTextSize.Height
            Me.textTotalHeight = Me.textOnlyTotalHeight + Me.Height + 10
            ' Brushes are rebuilt only for the current direction and size. After a change of
            ' colour, painting uses the old brushes until SetupScroll runs again.
            Me.BrushFadeStart = New LinearGradientBrush(New RectangleF(0, 0, Me.Width, Me.textHeightFade), _startFadeOutColor, Color.Transparent, LinearGradientMode.Vertical)
            Me.BrushFadeEnd = New LinearGradientBrush(New RectangleF(0, Me.Height - Me.textHeightFade - 1, Me.Width, Me.textHeightFade), Color.Transparent, _endFadeOutColor, LinearGradientMode.Vertical)
        ElseIf _scrollDirection = Directions.Horizontal Then
            Me.textWidthFade = CInt(Me.Font.Size * _scrollMultiplier)
            Me.textPositionX = Me.Width + 10
            Me.textOnlyTotalWidth = TextRenderer.MeasureText(textHorizontal, Me.Font).Width
            Me.textTotalWidth = Me.textOnlyTotalWidth + Me.Width + 10
            Me.BrushFadeStart = New LinearGradientBrush(New RectangleF(0, 0, Me.textWidthFade, Me.Height), _startFadeOutColor, Color.Transparent, LinearGradientMode.Horizontal)
            Me.BrushFadeEnd = New LinearGradientBrush(New RectangleF(Me.Width - Me.textWidthFade - 1, 0, Me.textWidthFade, Me.Height), Color.Transparent, _endFadeOutColor, LinearGradientMode.Horizontal)
        End If
    End Sub

    Private Function GetLongestLineWidth() As Integer
        If _text Is Nothing Then Return 0
        Return TextRenderer.MeasureText(_text, Me.Font).Width
    End Function

    Private Sub ShowTextBox()
        _textBoxVisible = True
        ' Scrolling stops before the viewer covers the control.
        StopScrolling()
        ' Fill docking makes the viewer cover the whole label, whatever its designer size.
        txtViewer.Dock = DockStyle.Fill
        txtViewer.Text = _text
        txtViewer.Visible = True
        ' The viewer opens at the start of the text with the caret at position 0.
        txtViewer.SelectionStart = 0
        ' Focus is needed so that the Escape key reaches txtViewer_KeyDown.
        txtViewer.Focus()
    End Sub

    Private Sub HideTextBox()
        _textBoxVisible = False
        txtViewer.Visible = False
        ' Scrolling resumes from its old position whether or not the mouse is still over the
        ' control.
        ResumeScrolling()
    End Sub
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Sets up the formatting of the scroll label and then starts scrolling.
    ''' </summary>
    Public Sub StartScrolling()
        ' _text must not be Nothing. An empty text leaves the timer off.
        If Not DesignMode AndAlso _text.Length > 0 Then
            SetupScroll()
            tmrScroll.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Restart or resume the Scroll if it has been paused or stopped.
    ''' </summary>
    Public Sub ResumeScrolling()
        ' The position is not reset, so scrolling continues where it stopped.
        If Not DesignMode AndAlso _text.Length > 0 Then tmrScroll.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops the scrolling.
    ''' </summary>
    Public Sub StopScrolling()
        tmrScroll.Enabled = False
    End Sub
#End Region
End Class
