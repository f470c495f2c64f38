' Draws a progress bar on top of the standard WinForms control. The fill is a gradient whose
' length is Value's share of the range between the base Minimum and Maximum. It can run in any of
' four directions, with an optional one-pixel border. RecreateBrushes rebuilds the gradient brush
' and resets the shared fillRect to the whole client area whenever the size, direction or colors
' change. OnPaint then shortens one side of that rectangle and, for the reversed directions, moves
' its origin. Value is shadowed and kept in _value, so painting reads that field rather than the
' base control's value.
Option Explicit On
Option Strict On

Imports System.Drawing.Drawing2D

Public Class ProgressBar
    Inherits Windows.Forms.ProgressBar

    ''' <summary>
    ''' Owned by this control; RecreateBrushes disposes the previous brush before making a new one
    ''' sized to the full client area.
    ''' </summary>
    Private fillBrush As LinearGradientBrush
    ''' <summary>
    ''' Reset to the full client rectangle by RecreateBrushes. OnPaint then overwrites only the
    ''' width and X (horizontal) or the height and Y (vertical), so the other side stays at full
    ''' size.
    ''' </summary>
    Private fillRect As Rectangle

    Private _borderStyle As BorderStyle = BorderStyle.None
    Private _borderColor As Color = Color.Silver
    ''' <summary>
    ''' Kept in step with _borderColor by the BorderColor setter, which disposes this pen and
    ''' replaces it.
    ''' </summary>
    Private _borderPen As Pen = New Pen(Color.Silver, 1)

    Private _orientation As Orientations = Orientations.LeftToRight
    Private _startColor As Color = Color.DodgerBlue
    Private _endColor As Color = Color.DeepSkyBlue
    Private _value As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' UserPaint hands all drawing to OnPaint. AllPaintingInWmPaint and OptimizedDoubleBuffer
        ' draw the background and fill in one buffered pass, and ResizeRedraw repaints after each
        ' size change.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or
                    ControlStyles.ResizeRedraw Or
                    ControlStyles.OptimizedDoubleBuffer Or
                    ControlStyles.UserPaint Or
                    ControlStyles.SupportsTransparentBackColor, True)
        RecreateBrushes()
    End Sub

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim p As CreateParams = MyBase.CreateParams
            ' Bit &H4 is ORed into the style the base class supplies, so it is set each time the
            ' native handle is created.
            p.Style = p.Style Or &H4
            Return p
        End Get
    End Property

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' A new size needs a new brush and a fresh fillRect, since both are sized to the client
        ' area.
        RecreateBrushes()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' The background is painted here because AllPaintingInWmPaint skips the separate erase
        ' step.
        Me.InvokePaintBackground(Me, e)
        ' A zero Value draws no fill, and Maximum > Minimum keeps the divisor below positive.
        ' Value is not clamped, so a Value above Maximum gives a fill longer than the control.
        If CBool(_value) AndAlso Maximum > Minimum Then
            Select Case _orientation
                Case Orientations.LeftToRight, Orientations.RightToLeft
                    ' Example: Minimum 0, Maximum 100, Value 25 and Width 200 give 25 / 100 * 200
                    ' = 50 pixels of fill. Minimum is subtracted from Value first.
                    fillRect.Width = CInt(CDbl((Value - Minimum) * 1.0F / (Maximum - Minimum) * Width))
                    ' Example: Width 200 and a 50-pixel fill put X at 150, so the bar grows from
                    ' the right edge.
                    If _orientation = Orientations.RightToLeft Then fillRect.X = Width - fillRect.Width
                    ' A fill that rounds to zero pixels draws nothing, but the border is still
                    ' drawn.
                    If Not CBool(fillRect.Width) Then
                        Exit Select
                    End If
                ' The vertical fill grows from its starting edge and keeps the full control width.
                Case Orientations.TopToBottom, Orientations.BottomToTop
                    fillRect.Height = CInt(CDbl((Value - Minimum) * 1.0F / (Maximum - Minimum) * Height))
                    If _orientation = Orientations.BottomToTop Then fillRect.Y = Height - fillRect.Height
                    If Not CBool(fillRect.Height) Then
                        Exit Select
                    End If
            End Select
            e.Graphics.FillRectangle(fillBrush, fillRect)
        End If

        Select Case _borderStyle
            ' Only FixedSingle draws a border; every other style draws none. Width - 1 and Height
            ' - 1 keep the one-pixel pen inside the client area.
            Case BorderStyle.FixedSingle
                e.Graphics.DrawRectangle(_borderPen, 0, 0, Width - 1, Height - 1)
        End Select
    End Sub

    <ComponentModel.Category("")>
    <ComponentModel.Description("")>
    <ComponentModel.Browsable(True)>
    <ComponentModel.DefaultValue(GetType(Windows.Forms.BorderStyle), "None")>
    Public Property BorderStyle As Windows.Forms.BorderStyle
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As Windows.Forms.BorderStyle)
            _borderStyle = value
            Invalidate()
        End Set
    End Property

    <ComponentModel.Category("")>
    <ComponentModel.Description("")>
    <ComponentModel.Browsable(True)>
    <ComponentModel.DefaultValue(GetType(Color), "Silver")>
    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal value As Color)
            _borderColor = value
            _borderPen.Dispose()
            _borderPen = New Pen(_borderColor, 1)
            ' The new pen is used at the next paint, so a repaint is needed only while a border is
            ' shown.
            If Not _borderStyle = BorderStyle.None Then Invalidate()
        End Set
    End Property

    <ComponentModel.Category("Appearance")>
    <ComponentModel.DefaultValue(GetType(Orientations), "LeftToRight")>
    <ComponentModel.Description("")>
    <ComponentModel.Browsable(True)>
    Public Property Orientation As Orientations
        Get
            Return _orientation
        End Get
        Set(ByVal value As Orientations)
            _orientation = value
            ' RecreateBrushes resets fillRect to start at 0, 0 and invalidates, so a bar switched
            ' out of a reversed direction no longer keeps the old offset.
            RecreateBrushes()
        End Set
    End Property

    <ComponentModel.Category("Appearance")>
    <ComponentModel.DefaultValue(GetType(Color), "DodgerBlue")>
    <ComponentModel.Description("")>
    <ComponentModel.Browsable(True)>
    Public Property StartColor() As Color
        Get
            Return _startColor
        End Get
        Set(ByVal value As Color)
            _startColor = value
            RecreateBrushes()
        End Set
    End Property

    <ComponentModel.Category("Appearance")>
    <ComponentModel.DefaultValue(GetType(Color), "DeepSkyBlue")>
    <ComponentModel.Description("")>
    <ComponentModel.Browsable(True)>
    Public Property EndColor() As Color
        Get
            Return _endColor
        End Get
        Set(ByVal value As Color)
            _endColor = value
            RecreateBrushes()
        End Set
    End Property

    <ComponentModel.Category("")>
    <ComponentModel.DefaultValue("")>
    <ComponentModel.Description("")>
    <ComponentModel.Browsable(True)>
    Public Shadows Property Value As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            ' Only the shadowed field changes, and every set repaints, even when the value is
            ' unchanged.
            _value = value
            Invalidate()
        End Set
    End Property

    Private Sub RecreateBrushes()
        ' The current brush is kept while the control is too small for any gradient.
        If Width < 1 OrElse Height < 1 Then Exit Sub
        fillRect = New Rectangle(0, 0, Width, Height)
        ' Angles run clockwise from the x-axis, so StartColor sits at the edge the fill grows
        ' from: 0 for LeftToRight, 90 for TopToBottom, 180 for RightToLeft, 270 for BottomToTop.
        Dim angle As Single = 0
        If _orientation = Orientations.TopToBottom Then angle = 90
        If _orientation = Orientations.RightToLeft Then angle = 180
        If _orientation = Orientations.BottomToTop Then angle = 270
        If fillBrush IsNot Nothing Then fillBrush.Dispose()
        ' The brush spans the full client area, so a partial fill shows only the start of the
        ' gradient. Example: a 50 of 200 pixel fill shows the first quarter of the color range.
        fillBrush = New LinearGradientBrush(fillRect, _startColor, _endColor, angle)
        Invalidate()
    End Sub

    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)>
    Public Enum Orientations
        LeftToRight
        RightToLeft
        TopToBottom
        BottomToTop
    End Enum

End Class
