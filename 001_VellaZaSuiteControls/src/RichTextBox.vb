' Wraps an inner rich text box in a control that appends colored and styled text from any thread
' and keeps the view scrolled to the end. Add is the single write path: each AddLine overload adds
' a newline and forwards to it. Add moves to the UI thread, then applies the selection color, back
' color and one of four cached fonts. SetupFont builds those fonts from the Font property and runs
' again whenever that property is set. Read-only mode works through shortcut switching and the key
' handlers at the end.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Public Class RichTextBox

    Public Delegate Sub RtbMouseUpEventHandler(sender As Object, e As MouseEventArgs)
    Public Event RtbMouseUp As RtbMouseUpEventHandler

    Private _isVisualStylesEnabled As Boolean = True

    Private _borderPen As Pen
    Private _fontRegular As Font
    Private _fontBold As Font
    Private _fontItalic As Font
    Private _fontUnderline As Font

    Private _isReadOnly As Boolean

    ''' <summary>
    ''' _font starts as the base control's font. The shadowing Font property below reads and writes
    ''' this field, so SetupFont sees it through Me.Font.
    ''' </summary>
    Private _font As Font = MyBase.Font

    Public Sub New()
        Me.InitializeComponent()

        Me.IsVisualStylesEnabled = Application.RenderWithVisualStyles
        If Me.IsVisualStylesEnabled Then
            ' The border pen is picked once here. Changing IsVisualStylesEnabled afterwards does
            ' not rebuild it.
            _borderPen = New Pen(System.Windows.Forms.VisualStyles.VisualStyleInformation.TextControlBorder)
        Else
            _borderPen = New Pen(SystemColors.ActiveBorder)
        End If

        Me.SetupFont()
    End Sub

    <Category("")> <DefaultValue(True)> _
    <Description("")> <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property IsVisualStylesEnabled As Boolean
        Get
            Return _isVisualStylesEnabled
        End Get
        Set(value As Boolean)
            _isVisualStylesEnabled = value
        End Set
    End Property

    <Category("")> <DefaultValue(GetType(System.Windows.Forms.RichTextBox))> _
      <Description("")> <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ca As System.Windows.Forms.RichTextBox
        Get
            ' Returns the inner rich text box, which Add also appends through.
            Return rtbRichTextBox
        End Get
    End Property

    <Category("")> <DefaultValue(False)> _
    <Description("")> <Browsable(True)>
    Public Property IsReadOnly As Boolean
        Get
            Return _isReadOnly
        End Get
        Set(value As Boolean)
            _isReadOnly = value
            ' Turning shortcuts off blocks key combinations on the inner box. Typed characters and
            ' Delete are blocked separately in the KeyPress and KeyDown handlers.
            Me.rtbRichTextBox.ShortcutsEnabled = Not _isReadOnly
        End Set
    End Property

    <Category("")> <Description("")> <Browsable(True)>
    Public Overloads Property Font As Font
        Get
            Return _font
        End Get
        Set(value As Font)
            ' A Nothing font is ignored, so the cached fonts are never rebuilt from a missing
            ' font.
            If value Is Nothing Then
                Return
            End If

            _font = value
            Me.SetupFont()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)

        If Me.BorderStyle <> BorderStyle.None Then
            ' Width - 1 and Height - 1 keep the one-pixel outline inside the control, since
            ' DrawRectangle covers one pixel beyond the given size.
            e.Graphics.DrawRectangle(_borderPen, 0, 0, Me.Width - 1, Me.Height - 1)
        End If
    End Sub

    Public Sub GotoTop()
        ' Clearing the length first collapses the selection, so the caret lands at position 0
        ' before scrolling.
        rtbRichTextBox.SelectionLength = 0
        rtbRichTextBox.SelectionStart = 0
        rtbRichTextBox.ScrollToCaret()
    End Sub

    Public Sub GotoBottom()
        ' The caret goes to TextLength (for example 120 for 120 characters), and scrolling then
        ' brings the last line into view.
        rtbRichTextBox.SelectionStart = rtbRichTextBox.TextLength
        rtbRichTextBox.ScrollToCaret()
    End Sub

#Region "Write"
    Private Delegate Sub AddCB(text As String, foreColor As Color, backColor As Color, fontStyle As FontStyle)

    Public Sub AddLine()
        Me.Add(Environment.NewLine)
    End Sub

    Public Sub AddLine(text As String)
        Me.Add(text & Environment.NewLine)
    End Sub

    Public Sub AddLine(text As String, fontStyle As FontStyle)
        ' Nothing for a Color is Color.Empty, which Add treats as "keep the current color".
        Me.Add(text & Environment.NewLine, Nothing, Nothing, fontStyle)
    End Sub

    Public Sub AddLine(text As String, foreColor As Color)
        Me.Add(text & Environment.NewLine, foreColor)
    End Sub

    Public Sub AddLine(text As String, foreColor As Color, fontStyle As FontStyle)
        Me.Add(text & Environment.NewLine, foreColor, Nothing, fontStyle)

    End Sub

    Public Sub AddLine(text As String, foreColor As Color, backColor As Color)
        Me.Add(text & Environment.NewLine, foreColor, backColor)
    End Sub

    Public Sub AddLine(text As String, foreColor As Color, backColor As Color, fontStyle As FontStyle)
        Me.Add(text & Environment.NewLine, foreColor, backColor, fontStyle)
    End Sub

    Public Sub Add(text As String, Optional foreColor As Color = Nothing, Optional backColor As Color = Nothing, Optional fontStyle As FontStyle = FontStyle.Regular)
        If Me.InvokeRequired Then
            ' Calls from another thread are queued to the UI thread with BeginInvoke and return at
            ' once. AddCB matches Add's signature, so the same arguments are replayed there.
            Dim d As New AddCB(AddressOf Add)
            Me.BeginInvoke(d, text, foreColor, backColor, fontStyle)
        Else
            ' Empty colors leave the selection color unchanged, so an earlier color carries into
            ' this text.
            If Not foreColor.IsEmpty Then
                Me.rtbRichTextBox.SelectionColor = foreColor
            End If

            If Not backColor.IsEmpty Then
                Me.rtbRichTextBox.SelectionBackColor = backColor
            End If

            ' Only single styles match. A combined value such as Bold Or Italic hits no case and
            ' keeps the previous selection font.
            Select Case fontStyle
                Case FontStyle.Regular
                    rtbRichTextBox.SelectionFont = _fontRegular
                Case FontStyle.Bold
                    rtbRichTextBox.SelectionFont = _fontBold
                Case FontStyle.Italic
                    rtbRichTextBox.SelectionFont = _fontItalic
                Case FontStyle.Underline
                    rtbRichTextBox.SelectionFont = _fontUnderline
            End Select

            ' The appended text takes the selection formatting set above, and GotoBottom then
            ' keeps the newest text visible.
            Me.ca.AppendText(text)
            Me.GotoBottom()
        End If
    End Sub
#End Region

#Region "Setup"
    Private Sub SetupFont()
        ' On the first call _fontRegular is Nothing and there is nothing to release. Later calls
        ' dispose the three derived fonts before replacing them. _fontRegular is the Font
        ' property's own object and is not disposed here.
        If Not _fontRegular Is Nothing Then
            _fontBold.Dispose()
            _fontItalic.Dispose()
            _fontUnderline.Dispose()
        End If

        _fontRegular = Me.Font
        ' For a 9 point font, this builds 9 point Bold, Italic and Underline variants of the same
        ' family.
        _fontBold = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Bold)
        _fontItalic = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Italic)
        _fontUnderline = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Underline)
    End Sub
#End Region

    Private Sub rtbRichTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbRichTextBox.KeyPress
        If (_isReadOnly = True) Then
            ' Marking the key handled drops the typed character while read-only.
            e.Handled = True
        End If
    End Sub

    Private Sub rtbRichTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtbRichTextBox.KeyDown
        If _isReadOnly AndAlso e.KeyCode = Keys.Delete Then
            ' Delete raises no KeyPress, so it is suppressed here instead.
            e.SuppressKeyPress = True
            e.Handled = True
        End If
    End Sub

    Private Sub rtbRichTextBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtbRichTextBox.MouseUp
        ' Passes on the inner box's mouse-up. The sender is the inner box, not this control.
        RaiseEvent RtbMouseUp(sender, e)
    End Sub
End Class
