' Owner-draws combo box entries as ImageComboItem objects: a gradient background, an optional
' image, then single-line text, or an etched divider for separator items. Each entry in Items is
' cast to ImageComboItem when drawn, so other object types in the list fail during painting. The
' constructor turns on double buffering, so drawing goes to an off-screen buffer first.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.ComboBox

Public Class ImageComboBox

    Dim _imageList As ImageList
    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue(GetType(ImageList), "")> _
    Public Property ImageList() As ImageList
        Get
            Return _imageList
        End Get
        Set(ByVal value As ImageList)
            _imageList = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        UpdateStyles()
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Index -1 arrives when there is no item to draw, for example an empty edit area; nothing
        ' is painted.
        If (e.Index = -1) Then
            Return
        End If

        Dim ItemWidth As Integer = e.Bounds.Width
        Dim ItemHeight As Integer = e.Bounds.Height

        ' A zero-size rectangle makes the LinearGradientBrush constructor throw, so each side is
        ' kept at least 1 pixel.
        If (ItemWidth <= 0) Then
            ItemWidth = 1
        End If
        If (ItemHeight <= 0) Then
            ItemHeight = 1
        End If

        Dim r As Rectangle = New Rectangle(e.Bounds.X, e.Bounds.Y, ItemWidth, ItemHeight)
        Dim item As ImageComboItem = CType(Items(e.Index), ImageComboItem)

        Dim textOffset As Integer = 2
        Dim textBrush As SolidBrush = New SolidBrush(Me.ForeColor)

        e.Graphics.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighQuality
        e.Graphics.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality

        Dim FirstColor As Color = Color.Gainsboro

        ' Selected or hot-tracked non-separator items start their gradient at the highlight
        ' colour; all others start at Gainsboro, and both fade to BackColor at the right.
        If Not item.IsSeperator AndAlso ((e.State And DrawItemState.Selected) = DrawItemState.Selected Or ((e.State And DrawItemState.HotLight) = DrawItemState.HotLight)) Then
            FirstColor = SystemColors.Highlight
        End If

        Dim backBrush As LinearGradientBrush = New LinearGradientBrush(r, FirstColor, BackColor, LinearGradientMode.Horizontal)

        e.Graphics.FillRectangle(backBrush, r)
        backBrush.Dispose()

        Using topPen As New Pen(Color.FromArgb(64, Color.Gainsboro))
            e.Graphics.DrawLine(topPen, r.X, r.Y, r.Width, r.Y)
        End Using

        ' The extra highlight border goes only on list rows. The ComboBoxEdit state marks the
        ' closed box's own display, which keeps just the coloured fill.
        If Not item.IsSeperator AndAlso (e.State And DrawItemState.Selected) = DrawItemState.Selected AndAlso (e.State And DrawItemState.ComboBoxEdit) <> DrawItemState.ComboBoxEdit Then
            Using highlightPen As New Pen(Color.FromArgb(100, SystemColors.Highlight))
                e.Graphics.DrawLine(highlightPen, r.X, r.Y, r.Width, r.Y)
                e.Graphics.DrawLine(highlightPen, r.X, r.Y + r.Height - 1, r.Width, r.Y + r.Height - 1)
            End Using


        End If
        If Not item.IsSeperator Then

            If (item.Image IsNot Nothing) Then
                e.Graphics.DrawImage(item.Image, r.X + 2 - 3, r.Y + 1, item.Image.Width, item.Image.Height)
                ' The image width pushes the text right. A 16 pixel image starts the text at r.X +
                ' 18.
                textOffset += item.Image.Width
            End If

            If (item.Text IsNot Nothing AndAlso item.Text.Length > 0) Then
                TextRenderer.DrawText(e.Graphics, item.Text, Me.Font, New Point(r.X + textOffset, r.Y + 1), Me.ForeColor, TextFormatFlags.SingleLine)
            End If
        Else
            ' A dark line with a light line one pixel below it, both across the middle of the row,
            ' gives the separator its etched look.
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, r.Y + (r.Height \ 2) - 1, r.Width, r.Y + (r.Height \ 2) - 1)
            e.Graphics.DrawLine(SystemPens.ControlLightLight, 0, r.Y + (r.Height \ 2), r.Width, r.Y + (r.Height \ 2))
        End If

        textBrush.Dispose()
    End Sub
End Class
