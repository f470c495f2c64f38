Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Drawing2D

Namespace Forms.Controls.ToolStripItems
Public Class ToolStripStatusSwatchLabel
    Inherits ToolStripLabel

#Region "Fields"
    Private _backColor As Color = SystemColors.Control
    ''' <summary>
    ''' This brush fills the swatch and is replaced each time BackColor is set.
    ''' </summary>
    Private _backBrush As SolidBrush = SystemBrushes.Control
#End Region

#Region "Properties"
    <Category(""), Description(""), Browsable(True), DefaultValue(GetType(Color), "Control")>
    Public Overrides Property BackColor As Color
        Get
            Return _backColor
        End Get
        Set(ByVal value As Color)
            ' The base value is also set, so the ToolStrip sees the same colour.
            MyBase.BackColor = value
            _backColor = value
            If _backBrush IsNot Nothing AndAlso _backBrush IsNot SystemBrushes.Control Then _backBrush.Dispose()
            _backBrush = New SolidBrush(_backColor)
            Invalidate()
        End Set
    End Property
#End Region

#Region "Ctor"
    Public Sub New()
    End Sub
#End Region

#Region "Overrides"
    ''' <summary>
    ''' The overridden OnPaint method paints the label as a swatch of its back color with a sunken border.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' For a 40x20 label, w = 39 and h = 18. The fill covers x 1 to 38 and y 1 to 17, inside the
        ' border lines.
        Dim w As Integer = Me.Width - 1
        Dim h As Integer = Me.Height - 2


        e.Graphics.FillRectangle(_backBrush, 1, 1, w - 1, h - 1)
        ' Dark top and left edges with light right and bottom edges give the sunken look.
        e.Graphics.DrawLine(Pens.Black, 0, 0, 0, h)   'Den vänsta sidan
        e.Graphics.DrawLine(Pens.Black, 0, 0, w, 0)
        e.Graphics.DrawLine(Pens.White, w, 0, w, h)  'Den högra sidan
        e.Graphics.DrawLine(Pens.White, 0, h, w, h)
    End Sub
#End Region
End Class
End Namespace
