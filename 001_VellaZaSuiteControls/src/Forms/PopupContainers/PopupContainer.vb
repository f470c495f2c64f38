' Paints a container control with a cached linear gradient between StartColor and EndColor and a
' border in the system shadow color, and lets its content close the Popup that hosts it. The brush
' is built once and rebuilt by CreateLinearGradientBrush whenever a color, the direction or the
' size changes, so OnPaint only fills with it. The Disposed handler releases the last brush.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

Namespace Forms.PopupContainers
Public Class PopupContainer

    Sub New()
        ' The colors and direction are set before any brush is built because
        ' CreateLinearGradientBrush reads these fields.
        _startColor = Color.White
        _endColor = Color.FromArgb(230, 230, 230)
        _gradientDirection = LinearGradientMode.Vertical

        InitializeComponent()

        SetStyle(ControlStyles.ContainerControl Or _
                 ControlStyles.UserPaint Or _
                 ControlStyles.ResizeRedraw Or _
                 ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.OptimizedDoubleBuffer, True)

        ' Builds the first brush after InitializeComponent so it fits the size set there; OnPaint
        ' assumes a brush exists.
        CreateLinearGradientBrush()
        AddHandler Disposed, Sub(s, ev)
                                 If LinearGradientBrush IsNot Nothing Then LinearGradientBrush.Dispose()
                             End Sub
    End Sub

#Region "Properties"
    ''' <summary>
    ''' While this is Nothing, Close does nothing.
    ''' </summary>
    Friend Property PopupForm As Popup

    Private _startColor As Color
    <Browsable(True), Category("Appearance"), Description(""), DefaultValue(GetType(Color), "White")> _
    Public Property StartColor As Color
        Get
            Return _startColor
        End Get
        Set(ByVal value As Color)
            _startColor = value
            ' A brush's colors and direction are fixed when it is created, so each appearance
            ' setter rebuilds it and then repaints.
            CreateLinearGradientBrush()
            Invalidate()
        End Set
    End Property

    Private _endColor As Color
    <Browsable(True), Category("Appearance"), Description(""), DefaultValue(GetType(Color), "230,230,230")> _
    Public Property EndColor As Color
        Get
            Return _endColor
        End Get
        Set(ByVal value As Color)
            _endColor = value
            CreateLinearGradientBrush()
            Invalidate()
        End Set
    End Property

    Private _gradientDirection As LinearGradientMode
    <Browsable(True), Category("Appearance"), Description(""), DefaultValue(GetType(LinearGradientMode), "Vertical")> _
    Public Property GradientDirection As LinearGradientMode
        Get
            Return _gradientDirection
        End Get
        Set(ByVal value As LinearGradientMode)
            _gradientDirection = value
            CreateLinearGradientBrush()
            Invalidate()
        End Set
    End Property
#End Region

#Region "Event Handling Methods"
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' ControlBounds can be zero wide or high while the brush is clamped to 1; the fill then
        ' simply covers nothing.
        e.Graphics.FillRectangle(LinearGradientBrush, ControlBounds)
        ControlPaint.DrawBorder(e.Graphics, ControlBounds, SystemColors.ButtonShadow, ButtonBorderStyle.Solid)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        ' Rebuilds before the base call, so the repaint that follows already uses a brush sized to
        ' the new bounds.
        CreateLinearGradientBrush()
        MyBase.OnResize(e)
    End Sub
#End Region

#Region "Methods"
    Public Sub Close()
        If PopupForm IsNot Nothing Then
            PopupForm.Close()
        End If
    End Sub
#End Region

#Region "Procedures"
    Private Sub CreateLinearGradientBrush()
        ' Each rebuild allocates a new GDI+ brush, so the old one is disposed first.
        If LinearGradientBrush IsNot Nothing Then LinearGradientBrush.Dispose()
        ControlBounds = New Rectangle(0, 0, Width, Height)
        ' LinearGradientBrush rejects an empty rectangle, so each side is clamped to at least 1: a
        ' 0x40 control gets a 1x40 brush while ControlBounds stays 0x40.
        LinearGradientBrush = New LinearGradientBrush(New Rectangle(0, 0, Math.Max(Width, 1), Math.Max(Height, 1)), _startColor, _endColor, _gradientDirection)
    End Sub
#End Region

#Region "Private variables"
    Private LinearGradientBrush As LinearGradientBrush
    Private ControlBounds As Rectangle
#End Region

End Class
End Namespace
