' Draws the vertical strip of tab captions for a parent TabControlEx and turns mouse input into
' page activation. MeasureButtons sets a flag and repaints; the flagged OnPaint then resizes the
' strip to fit the widest caption, rebuilds one hit rectangle per page and asks the parent to lay
' out again. Mouse moves track the hovered rectangle, and a click activates its page through the
' parent's ActivatePage. Each paint draws the unselected captions, then the selected tab through
' RenderTab. Without a TabControlEx parent, measuring, caption drawing and selection are skipped.
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

Partial Public Class TabControlExTabs

    ''' <summary>
    ''' Hit rectangles in TabPages order, rebuilt only by a flagged paint. They can be out of date
    ''' between a page-list change and the next MeasureButtons.
    ''' </summary>
    Private buttonAreas As New List(Of TabRectangle)
    ''' <summary>
    ''' The rectangle under the mouse, or Nothing. A click acts on this rectangle, not on the click
    ''' point.
    ''' </summary>
    Private tabRectangleHover As TabRectangle
    Private tabRectangleSelected As TabRectangle

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)

        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, False)
        ' The strip cannot take focus, so focus stays with the control that ActivatePage focuses
        ' on the page.
        Me.SetStyle(ControlStyles.Selectable, False)
    End Sub

    Private _tabHeight As Integer = 32
    <System.ComponentModel.Category("Appearance"), _
    System.ComponentModel.Description("The height of each tab. Default: 32"), _
    System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(32)> _
    Public Property TabHeight() As Integer
        Get
            Return _tabHeight
        End Get
        Set(value As Integer)
            ' Repainting alone keeps the old hit rectangles. TabControlEx.TabHeight follows this
            ' with MeasureButtons.
            _tabHeight = value
            Me.Refresh()
        End Set
    End Property

    Private _selectedTabColor As Color = Color.FromArgb(106, 139, 233)
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("The selected tab color."), _
     System.ComponentModel.Browsable(True)> _
    Public Property SelectedTabColor() As Color
        Get
            Return _selectedTabColor
        End Get
        Set(value As Color)
            _selectedTabColor = value
            Me.Refresh()
        End Set
    End Property

    Private _minimumTabWidth As Integer = 40
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("The minimum tab width of each tab. Default: 40"), _
     System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(40)> _
    Public Property MinimumTabWidth() As Integer
        Get
            Return _minimumTabWidth
        End Get
        Set(value As Integer)
            ' There is no repaint here; the new minimum takes effect at the next MeasureButtons.
            _minimumTabWidth = value
        End Set
    End Property

    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        ' The cursor position is converted to client coordinates. A repaint happens only when the
        ' hovered rectangle changes, not on every move.
        Dim clientPosition As Point = PointToClient(Cursor.Position)
        Dim tab As TabRectangle = GetTabAtPoint(clientPosition)

        If tab IsNot tabRectangleHover Then
            tabRectangleHover = tab
            Me.Refresh()
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' Any mouse button activates the hovered tab, and the refresh moves the highlight at once.
        If tabRectangleHover IsNot Nothing AndAlso TypeOf Me.Parent Is TabControlEx Then
            DirectCast(Me.Parent, TabControlEx).ActivatePage(tabRectangleHover.RelatedPage)
            Me.Refresh()
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)

        ' The hovered tab is forgotten when the mouse leaves the strip.
        tabRectangleHover = Nothing
        Me.Refresh()
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)

    End Sub

    ''' <summary>
    ''' Set by MeasureButtons and cleared by the next paint, so each request is measured once.
    ''' </summary>
    Private performMeasure As Boolean
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If performMeasure Then
            If TypeOf Me.Parent Is TabControlEx Then
                Dim tc As TabControlEx = DirectCast(Me.Parent, TabControlEx)
                Dim totalTabHeight As Integer = 0
                buttonAreas.Clear()


                ' The width is the larger of MinimumTabWidth and the widest caption plus 28px. A
                ' minimum of 40 with captions 30.4 and 61.7 wide gives 89.7, stored as 90 in the
                ' Integer.
                Dim maxWidth As Integer = MinimumTabWidth
                For Each page As TabControlExPage In tc.TabPages
                    totalTabHeight += TabHeight
                    maxWidth = Math.Max(maxWidth, e.Graphics.MeasureString(If(Not page.Text.IsEmpty(), page.Text, ""), Me.Font).Width + 28)
                Next

                Dim recalc As Boolean
                ' The height matches what TabControlEx.Refresh2 gives the strip: client height
                ' minus 16.
                Dim newHeight As Integer = tc.ClientSize.Height - 16

                If Me.Width <> maxWidth OrElse Me.Height <> newHeight Then
                    recalc = True
                    ' BoundsSpecified.Size changes only the size; Refresh2 sets the location.
                    Me.SetBounds(0, 0, maxWidth, newHeight, BoundsSpecified.Size)
                End If

                totalTabHeight = 0
                For Each page As TabControlExPage In tc.TabPages
                    Dim t As New TabRectangle()
                    ' Rectangles start at x 1, span the width and stack from the top. With
                    ' TabHeight 32, three pages get y 0, 32 and 64.
                    t.Rectangle = New Rectangle(1, totalTabHeight, Me.ClientSize.Width - 1, _tabHeight)
                    t.RelatedPage = page
                    buttonAreas.Add(t)
                    totalTabHeight += _tabHeight
                Next

                ' performMeasure is cleared before Refresh2 so that any repaint Refresh2 causes
                ' skips this block. Refresh2 then moves innerPanel and the pages to fit the new
                ' strip width.
                If recalc Then
                    performMeasure = False
                    tc.Refresh2()
                End If

            End If
            performMeasure = False
        End If

        MyBase.OnPaint(e)
        ' The background colour is fixed; BackColor is used only behind the selected tab.
        e.Graphics.Clear(Color.FromArgb(249, 249, 249))

        ' The selected rectangle is looked up on every paint, so a page change shows without
        ' re-measuring.
        tabRectangleSelected = GetSelectedTabRectangle()
        RenderButtons(e.Graphics)

        ' An Empty SelectedTabColor turns off drawing of the selected tab, including its caption,
        ' because RenderButtons skips that caption.
        If Not Me.SelectedTabColor.Equals(Color.Empty) AndAlso tabRectangleSelected IsNot Nothing AndAlso tabRectangleSelected.RelatedPage IsNot Nothing Then
            Dim txt As String = If(tabRectangleSelected.RelatedPage.Text.IsNotEmpty(), tabRectangleSelected.RelatedPage.Text, "")
            Dim rect As Rectangle = tabRectangleSelected.Rectangle
            Me.RenderTab(e.Graphics, rect, True, txt)
        End If
    End Sub

    Public Class TabRectangle
        Public Property Rectangle As Rectangle
        Public Property RelatedPage As TabControlExPage
        Public Property IsSelected As Boolean
    End Class

    ''' <summary>
    ''' Returns Nothing when the parent is not a TabControlEx, no page is active, or the active page
    ''' has no rectangle yet.
    ''' </summary>
    Public Function GetSelectedTabRectangle() As TabRectangle
        If Not TypeOf Me.Parent Is TabControlEx Then
            Return Nothing
        End If

        Dim pg As TabControlExPage = DirectCast(Me.Parent, TabControlEx).ActiveTabPage

        If pg Is Nothing Then
            Return Nothing
        End If

        For Each b As TabRectangle In buttonAreas
            If b.RelatedPage Is pg Then
                Return b
            End If
        Next

        Return Nothing
    End Function

    Public Sub RenderButtons(gfx As Graphics)
        If Not TypeOf Me.Parent Is TabControlEx Then
            Return
        End If

        Dim tabControl As TabControlEx = DirectCast(Me.Parent, TabControlEx)
        Dim yCoord As Integer = 0

        ' Captions are left-aligned and vertically centred in each row.
        Dim fmt As StringFormat = StringFormat.GenericDefault
        fmt.Alignment = StringAlignment.Near
        fmt.LineAlignment = StringAlignment.Center
        Using brush As New SolidBrush(Color.Orange)
            For Each page As TabControlExPage In tabControl.TabPages
                ' The selected page's caption is left to RenderTab, which draws it in ForeColor
                ' over the filled tab.
                If tabRectangleSelected Is Nothing OrElse tabRectangleSelected.RelatedPage IsNot page Then
                    ' Rows use the same order and step as the hit rectangles, so caption i sits at
                    ' y = i * TabHeight.
                    gfx.DrawString(page.Text, Me.Font, brush, New Rectangle(17, yCoord + 1, Me.ClientSize.Width - 20, _tabHeight), fmt)
                End If
                yCoord += _tabHeight
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Returns the first rectangle that contains the point, and Nothing below the last tab.
    ''' </summary>
    Private Function GetTabAtPoint(location As Point) As TabRectangle
        For Each b As TabRectangle In buttonAreas
            If b.Rectangle.Contains(location) Then
                Return b
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Measuring needs a Graphics for MeasureString, so it waits for the paint. Refresh repaints
    ''' right away when the control can paint.
    ''' </summary>
    Protected Friend Sub MeasureButtons()
        performMeasure = True
        Me.Refresh()
    End Sub

    Private Sub RenderTab(gfx As Graphics, area As Rectangle, renderBack As Boolean, text As String)
        Using brushText As New SolidBrush(Me.ForeColor)
            Using brushSelected = New SolidBrush(SelectedTabColor)
                Using backBrush As New SolidBrush(Me.BackColor)
                    Using pen As Pen = New Pen(Color.FromArgb(193, 193, 193))
                        Dim borderRect As Rectangle = area

                        If renderBack Then
                            ' With area (1,32,89,32): the background is filled, the border is
                            ' drawn one pixel wider, the accent bar is (1,32,8,33) in
                            ' SelectedTabColor, and the caption goes in (17,33,79,32).
                            gfx.FillRectangle(backBrush, borderRect)
                            Dim tempRect As Rectangle = borderRect
                            tempRect.Width += 1
                            gfx.DrawRectangle(pen, tempRect)

                            Dim bullet = borderRect
                            bullet.Width = 8
                            bullet.Height += 1
                            gfx.FillRectangle(brushSelected, bullet)

                            Dim fmt As StringFormat = StringFormat.GenericDefault
                            fmt.Alignment = StringAlignment.Near
                            fmt.LineAlignment = StringAlignment.Center
                            Dim textRect As Rectangle = borderRect
                            textRect.X += 16
                            textRect.Y += 1
                            textRect.Width -= 10

                            gfx.DrawString(text, Me.Font, brushText, textRect, fmt)

                        End If

                        ' The top and bottom border lines start 3px in, leaving room for the
                        ' bevelled left end drawn by the polygon below.
                        gfx.DrawLine(pen, borderRect.X + 3, borderRect.Y, borderRect.Width, borderRect.Y)
                        gfx.DrawLine(pen, borderRect.X + 3, borderRect.Bottom - 1, borderRect.Width, borderRect.Bottom - 1)

                        ' Five points trace a small notch with clipped corners along the left
                        ' edge, filled in SelectedTabColor over the accent bar.
                        Dim pts As Point() = New Point() {
                            New Point(borderRect.X + 3, borderRect.Y - 1),
                            New Point(borderRect.X, borderRect.Y + 2),
                            New Point(borderRect.X, borderRect.Bottom - 3),
                            New Point(borderRect.X + 3, borderRect.Bottom),
                            New Point(borderRect.X + 3, borderRect.Y)
                        }

                        Using path As New System.Drawing.Drawing2D.GraphicsPath()
                            path.AddPolygon(pts)
                            gfx.FillPath(brushSelected, path)
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Sub
End Class
