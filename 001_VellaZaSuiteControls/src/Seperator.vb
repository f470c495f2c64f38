' Paints an etched or flat separator line, either horizontal with a caption or vertical without
' one. Each property setter stores its value and calls Invalidate, and the Paint handler then
' redraws entirely from the private fields. The Automatic style matches neither Select Case
' branch, so it draws no line, although a horizontal separator still draws its caption.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Public Class Seperator

#Region " Class Variables "
    Private _darkColor As Color = Color.DarkGray
    Private _lightColor As Color = Color.White
    Private _TextString As String
    ''' <summary>
    ''' This field has no initializer, so it starts as Horizontal, the enum's zero value.
    ''' </summary>
    Private _Alignment As AlignmentFlag
    ''' <summary>
    ''' The default is Standard rather than Automatic, which is the enum's first member.
    ''' </summary>
    Private _seperatorStyle As StyleFlag = StyleFlag.Standard
    Private _borderColor As Color = Color.Black
#End Region

#Region " Control Constructor "

    Public Sub New()
        InitializeComponent()
        ' ResizeRedraw makes the line length follow Width after a resize, and DoubleBuffer with
        ' AllPaintingInWmPaint avoids flicker while user painting is on.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.ResizeRedraw Or _
                 ControlStyles.SupportsTransparentBackColor Or _
           ControlStyles.DoubleBuffer Or _
           ControlStyles.UserPaint, True)
        ' Turning off Selectable keeps the separator from taking keyboard focus.
        SetStyle(ControlStyles.Selectable, False)
        UpdateStyles()

    End Sub

#End Region

#Region " Control Properties "

    Public Enum AlignmentFlag
        Horizontal
        Vertical
    End Enum

    Public Enum StyleFlag
        Automatic
        [Standard]
        WindowsXP
    End Enum

    ''' <summary>
    ''' This DefaultValue matches the field initializer, so the designer does not serialize a colour
    ''' that was left unchanged.
    ''' </summary>
    <Description(""), Category(""), Browsable(True), DefaultValue(GetType(Color), "DarkGray")> _
   Public Property DarkColor() As Color
        Get
            Return _darkColor
        End Get
        Set(ByVal Value As Color)
            _darkColor = Value
            Invalidate()
        End Set
    End Property
    <Description(""), Category(""), Browsable(True), DefaultValue(GetType(Color), "White")> _
    Public Property LightColor() As Color
        Get
            Return _lightColor
        End Get
        Set(ByVal Value As Color)
            _lightColor = Value
            Invalidate()
        End Set
    End Property

#End Region

#Region " Control Painting "
    Private Sub Seperator_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        ' The caption's measured width decides where the right-hand line starts. For a 40-pixel
        ' caption, the left stub runs from x 0 to 7, the text starts at x 10, and the right
        ' segment runs from x 48 to Width.
        Dim stringSize As SizeF = e.Graphics.MeasureString(_TextString, Font)
        e.Graphics.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
        Using darkPen As New Pen(_darkColor), lightPen As New Pen(_lightColor), xpPen As New Pen(SystemColors.ActiveBorder), textBrush As New SolidBrush(Color.Black), borderPen As New Pen(_borderColor)
        If _Alignment = AlignmentFlag.Horizontal Then
            Select Case _seperatorStyle
                Case StyleFlag.Standard
                    ' The dark line at y 8 with the light line at y 9 just below it gives the
                    ' etched look.
                    e.Graphics.DrawLine(darkPen, 0, 8, 7, 8)
                    e.Graphics.DrawLine(lightPen, 0, 9, 7, 9)

                    e.Graphics.DrawLine(darkPen, stringSize.Width + 8, 8, Width, 8)
                    e.Graphics.DrawLine(lightPen, stringSize.Width + 8, 9, Width, 9)
                ' The XP style draws a single line at y 8 in the system ActiveBorder colour, so
                ' its colour is not set by DarkColor or LightColor.
                Case StyleFlag.WindowsXP
                    e.Graphics.DrawLine(xpPen, 0, 8, 7, 8)

                    e.Graphics.DrawLine(xpPen, stringSize.Width + 8, 8, Width, 8)
            End Select
            ' The caption is always drawn with a black brush at (10, 2), whatever the style or the
            ' control's ForeColor.
            e.Graphics.DrawString(_TextString, Font, textBrush, 10, 2)
        Else
            Select Case _seperatorStyle
                Case StyleFlag.Standard
                    ' A vertical separator draws its lines at x 0 and 1 down the full Height and
                    ' never draws the caption.
                    e.Graphics.DrawLine(darkPen, 0, 0, 0, Height)
                    e.Graphics.DrawLine(lightPen, 1, 0, 1, Height)
                Case StyleFlag.WindowsXP
                    e.Graphics.DrawLine(xpPen, 0, 0, 0, Height)
            End Select
        End If

        If BorderStyle = BorderStyle.FixedSingle Then
            ' The rectangle is one pixel smaller than the control, so its right and bottom edges
            ' fall inside the painted area.
            e.Graphics.DrawRectangle(borderPen, 0, 0, Width - 1, Height - 1)
        End If
        End Using
    End Sub
#End Region
#Region " Control Properties "

    ''' <summary>
    ''' Paint draws this value, not the control's Text property, as the caption.
    ''' </summary>
    Public Property TextString() As String
        Get
            Return _TextString
        End Get
        Set(ByVal Value As String)
            _TextString = Value
            Invalidate()
        End Set
    End Property

    Public Property Alignment() As AlignmentFlag
        Get
            Return _Alignment
        End Get
        Set(ByVal Value As AlignmentFlag)
            _Alignment = Value
            Invalidate()
        End Set
    End Property

    Public Property SeperatorStyle() As StyleFlag
        Get
            Return _seperatorStyle
        End Get
        Set(ByVal Value As StyleFlag)
            _seperatorStyle = Value
            Invalidate()
        End Set
    End Property

    <Description(""), Category(""), Browsable(True), DefaultValue(GetType(Color), "Black")> _
    Public Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal Value As Color)
            _borderColor = Value
            Invalidate()
        End Set
    End Property

#End Region

End Class
