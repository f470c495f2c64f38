Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms


Namespace Controls
    <ToolboxBitmap(GetType(Separator), "Separator.bmp")> _
    Class Separator
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Matches the DefaultValue of "DarkGray" on DarkColor, so the designer only writes the
        ''' colour out when it differs.
        ''' </summary>
        Private _darkColor As Color = Color.DarkGray
        Private _lightColor As Color = Color.White

        Public Sub New()
            InitializeComponent()

            ' UserPaint with AllPaintingInWmPaint and DoubleBuffer lets the Paint handler draw the
            ' whole control itself without flicker, and ResizeRedraw repaints the full surface on
            ' every resize so the line keeps spanning the new width or height.
            Me.SetStyle((((ControlStyles.UserPaint Or ControlStyles.ResizeRedraw) _
                        Or ControlStyles.SupportsTransparentBackColor) _
                        Or ControlStyles.AllPaintingInWmPaint) _
                        Or ControlStyles.DoubleBuffer, True)
            ' The separator is only decoration, so it is kept out of focus and tab navigation.
            Me.SetStyle(ControlStyles.Selectable, False)
            Me.UpdateStyles()
        End Sub

        <Category(""), _
        Browsable(True), _
        Description(""), _
        DefaultValue(GetType(Color), "DarkGray")> _
        Public Property DarkColor() As Color
            Get
                Return (_darkColor)
            End Get
            Set(ByVal value As Color)
                _darkColor = value
                ' Each colour setter invalidates so the change shows on the next paint instead of
                ' waiting for a resize.
                Invalidate()
            End Set
        End Property

        <Category(""), _
        Browsable(True), _
        Description(""), _
        DefaultValue(GetType(Color), "White")> _
        Public Property LightColor() As Color
            Get
                Return (_lightColor)
            End Get
            Set(ByVal value As Color)
                _lightColor = value
                Invalidate()
            End Set
        End Property

        Private Sub Seperator_Paint(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

            ' Alignment only decides orientation: a horizontal line is always drawn along the top
            ' edge and a vertical one along the left edge, whatever the control's size.
            If Alignment = AlignmentFlag.Horizontal Then
                Select Case _seperatorStyle

                    Case StyleFlag.Standard
                        Using darkPen As New Pen(_darkColor), lightPen As New Pen(_lightColor)
                            ' The line runs from -1 to Width + 1 so it reaches both edges; the
                            ' dark row at y = 0 and the light row at y = 1 give an etched look,
                            ' and with a height of 1 only the dark row is visible.
                            e.Graphics.DrawLine(darkPen, -1, 0, Me.Width + 1, 0)
                            e.Graphics.DrawLine(lightPen, -1, 1, Me.Width + 1, 1)
                        End Using

                    Case StyleFlag.WindowsXP
                        ' SystemPens.ActiveBorder is owned by SystemPens and shared, so it is used
                        ' directly rather than created and disposed in a Using block.
                        e.Graphics.DrawLine(System.Drawing.SystemPens.ActiveBorder, -1, 0, Me.Width + 1, 0)

                    ' Automatic, or any other value, draws no horizontal line.
                    Case Else

                End Select
            Else
                Select Case _seperatorStyle

                    Case StyleFlag.Standard
                        Using darkPen As New Pen(_darkColor), lightPen As New Pen(_lightColor)
                            ' The vertical form mirrors the horizontal one: dark column at x = 0,
                            ' light column at x = 1, from the top to Height.
                            e.Graphics.DrawLine(darkPen, 0, 0, 0, Me.Height)
                            e.Graphics.DrawLine(lightPen, 1, 0, 1, Me.Height)
                        End Using

                    Case StyleFlag.WindowsXP
                        e.Graphics.DrawLine(System.Drawing.SystemPens.ActiveBorder, 0, 0, 0, Me.Height)

                    ' Automatic draws no vertical line either.
                    Case StyleFlag.Automatic

                End Select
            End If

            ' BorderStyle is inherited from UserControl; FixedSingle adds a rectangle over the
            ' line, and Width - 1 and Height - 1 keep its right and bottom edges inside the client
            ' area, e.g. a 100 x 2 control gets a rectangle from (0,0) to (99,1).
            If BorderStyle = BorderStyle.FixedSingle Then
                Using borderPen As New Pen(_borderColor)
                    e.Graphics.DrawRectangle(borderPen, 0, 0, Me.Width - 1, Me.Height - 1)
                End Using
            End If

        End Sub

        Public Enum AlignmentFlag
            Horizontal
            Vertical
        End Enum

        Public Property Alignment() As AlignmentFlag
            Get
                Return _Alignment
            End Get
            Set(ByVal value As AlignmentFlag)
                _Alignment = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Starts as Horizontal, the first enum member.
        ''' </summary>
        Private _Alignment As AlignmentFlag

        Public Enum StyleFlag
            Automatic
            Standard
            WindowsXP
        End Enum

        Public Property SeperatorStyle() As StyleFlag
            Get
                Return _seperatorStyle
            End Get
            Set(ByVal value As StyleFlag)
                _seperatorStyle = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Starts as Standard, so a new separator draws the two-tone line.
        ''' </summary>
        Private _seperatorStyle As StyleFlag = StyleFlag.Standard

        <Category(""), _
        Browsable(True), _
        Description(""), _
        DefaultValue(GetType(Color), "Black")> _
        Public Property BorderColor() As Color
            Get
                Return (_borderColor)
            End Get
            Set(ByVal value As Color)
                _borderColor = value
                Invalidate()
            End Set
        End Property

        Private _borderColor As Color = Color.Black
    End Class
End Namespace
