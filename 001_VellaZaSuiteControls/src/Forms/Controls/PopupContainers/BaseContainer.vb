' Draws the control's surface either as a linear gradient between two colours or as its plain back
' colour, with a shadow-coloured border on top. It also passes on the closing of an attached Popup
' form as its own PopupClosing event. CreateLinearGradientBrush builds a brush and a bounds
' rectangle that are kept between paints and that OnPaint uses. That brush is rebuilt whenever the
' size, the colours or the direction change. The PopupForm setter moves the FormClosing
' subscription from the old form to the new one.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Drawing.Drawing2D

Namespace Forms.Controls.PopupContainers
<ToolboxItem(False), DefaultEvent("PopupClosing")>
Public Partial Class BaseContainer
    Inherits UserControl

#Region "Fields"
    Public Event PopupClosing(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' The brush is kept between paints and replaced by CreateLinearGradientBrush. The Disposed
    ''' handler set up in the constructor releases it.
    ''' </summary>
    Private LinearGradientBrush As LinearGradientBrush
    ''' <summary>
    ''' Covers the full control size and is used for both the fill and the border. It is set
    ''' together with the brush.
    ''' </summary>
    Private ControlBounds As Rectangle

    Private _popupForm As Popup
    Private _showGradient As Boolean = True
    Private _startColor As Color = Color.White
    Private _endColor As Color = Color.FromArgb(230, 230, 230)
    Private _gradientDirection As LinearGradientMode = LinearGradientMode.Vertical
#End Region

#Region "Properties"
    <Category(""), DefaultValue(GetType(Popup), Nothing), Description(""), Browsable(True)>
    Friend Property PopupForm As Popup
        Get
            Return _popupForm
        End Get
        Set(value As Popup)
            ' Unhooks the old form, so that closing a replaced popup no longer raises PopupClosing
            ' here.
            If _popupForm IsNot Nothing Then
                RemoveHandler _popupForm.FormClosing, AddressOf Closing
            End If

            _popupForm = value
            If _popupForm IsNot Nothing Then
                AddHandler _popupForm.FormClosing, AddressOf Closing
            End If
        End Set
    End Property

    <Category(""), DefaultValue(True), Description(""), Browsable(True)>
    Public Property ShowGradient As Boolean
        Get
            Return _showGradient
        End Get
        Set(ByVal value As Boolean)
            _showGradient = value
            ' When the gradient is off, OnPaint clears with BackColor and never uses the brush.
            ' Turning it back on builds a new brush.
            If Not _showGradient Then
                If LinearGradientBrush IsNot Nothing Then LinearGradientBrush.Dispose()

            Else
                CreateLinearGradientBrush()
            End If
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(Color), "White"), Description(""), Browsable(True)>
    Public Property StartColor As Color
        Get
            Return _startColor
        End Get
        Set(ByVal value As Color)
            _startColor = value
            CreateLinearGradientBrush()
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(Color), "230,230,230"), Description(""), Browsable(True)>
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

    <Category("Appearance"), DefaultValue(GetType(LinearGradientMode), "Vertical"), Description(""), Browsable(True)>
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

#Region "Ctor"
    Public Sub New()
        InitializeComponent()
        ' The control paints everything itself in OnPaint, double-buffered. ResizeRedraw repaints
        ' on every resize, so the gradient always fits the current size.
        SetStyle(ControlStyles.ContainerControl _
            Or ControlStyles.UserPaint _
            Or ControlStyles.ResizeRedraw _
            Or ControlStyles.AllPaintingInWmPaint _
            Or ControlStyles.OptimizedDoubleBuffer, True)
        CreateLinearGradientBrush()
        AddHandler Disposed, Sub(s, ev)
                                 If LinearGradientBrush IsNot Nothing Then LinearGradientBrush.Dispose()
                             End Sub
    End Sub
#End Region

#Region "Overrides and events"
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        If _showGradient Then
            e.Graphics.FillRectangle(LinearGradientBrush, ControlBounds)
        Else
            e.Graphics.Clear(BackColor)
        End If

        ControlPaint.DrawBorder(e.Graphics, ControlBounds, SystemColors.ButtonShadow, ButtonBorderStyle.Solid)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        ' The brush is rebuilt before the base call, so Resize handlers and the repaint that
        ' follows use a brush that matches the new size.
        CreateLinearGradientBrush()
        MyBase.OnResize(e)
    End Sub
#End Region

#Region "Procedures"
    Private Sub CreateLinearGradientBrush()
        If LinearGradientBrush IsNot Nothing Then LinearGradientBrush.Dispose()
        ControlBounds = New Rectangle(0, 0, Width, Height)
        ' Math.Max keeps the brush at least 1 pixel wide and high, because GDI+ rejects a gradient
        ' over an empty rectangle. For example, a 0x50 control gets a 1x50 brush while
        ' ControlBounds stays 0x50.
        LinearGradientBrush = New LinearGradientBrush(New Rectangle(0, 0, Math.Max(Width, 1), Math.Max(Height, 1)), _startColor, _endColor, _gradientDirection)
    End Sub

    Private Sub Closing(ByVal sender As Object, ByVal e As EventArgs)
        ' Unhooked on the first close, so each attached form raises PopupClosing at most once.
        RemoveHandler _popupForm.FormClosing, AddressOf Closing
        ' The sender is this container, not the form. The new arguments carry CloseReason.None and
        ' Cancel False, so setting Cancel in a listener does not affect the popup's own closing.
        RaiseEvent PopupClosing(Me, New FormClosingEventArgs(CloseReason.None, False))
    End Sub

    Public Overridable Sub Close()

        ' Closing the form goes through FormClosing, so PopupClosing is raised by way of Closing.
        If PopupForm IsNot Nothing Then
            PopupForm.Close()
        End If
    End Sub
#End Region
End Class

End Namespace
