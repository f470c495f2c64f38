' Hosts a vertical tab strip (tabs) beside a content panel (innerPanel) and shows one
' TabControlExPage at a time over that panel. Pages are held in TabControlExCollection, whose
' insert and remove hooks call back into the owning control to choose the active page, re-measure
' the strip and redo layout. ActivatePage is the one path that switches pages: it hides the old
' page, parents and positions the new one, focuses its first control and raises
' ActiveTabControlExPageChanged. Refresh2 lays out the strip, the panel and every child page, and
' runs on construction, resize, handle creation and after collection changes.
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

Partial Public Class TabControlEx
    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)

        Me.InitializeComponent()

        ' _TabPages is still Nothing while InitializeComponent runs above. The collection keeps
        ' this control as its Parent so its hooks can drive selection and layout.
        _TabPages = New TabControlExCollection(Me)

        ' Initial layout uses the designer sizes; OnHandleCreated repeats it after the tabs are
        ' measured.
        Refresh2()
    End Sub

    ''' <summary>
    ''' Raised on every ActivatePage call, including re-activating the same page or clearing to
    ''' Nothing. The args carry no data, so handlers read ActiveTabPage.
    ''' </summary>
    Public Event ActiveTabControlExPageChanged As ActiveTabControlExPageChangedEventHandler
    Protected Friend Sub OnActiveTabControlExPageChanged()
        RaiseEvent ActiveTabControlExPageChanged(Me, New ActiveTabControlExPageChangedEventArgs())
    End Sub

    Private _TabPages As TabControlExCollection
    <System.ComponentModel.Category("TabPages"), _
     System.ComponentModel.Description("All pages in the tab control."), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property TabPages() As TabControlExCollection
        Get
            Return _TabPages
        End Get
        Set(value As TabControlExCollection)
            ' A collection built for another TabControlEx keeps that control as its Parent, so its
            ' hooks update that control, not this one.
            _TabPages = value
        End Set
    End Property

    ''' <summary>
    ''' The page currently shown, or Nothing. It can still point at a page that has left TabPages
    ''' until OnRemoveComplete or EnsureSelection replaces it.
    ''' </summary>
    Private activePage As TabControlExPage
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("The active tab page in the tab control."), _
     System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(0)> _
    Public Property PageIndex() As Integer
        Get
            ' Returns -1 when no page is active or the active page is not in TabPages.
            Return TabPages.IndexOf(activePage)
        End Get
        Set(value As Integer)
            ' With no pages, any value returns without error, because ActivatePage(-1) does
            ' nothing.
            If TabPages.Count = 0 Then
                ActivatePage(-1)
                Return
            End If
            ' -1 passes this check, but ActivatePage(Integer) ignores it, so the current page
            ' stays active. With 3 pages, 3 throws and 2 activates the last page.
            If value < -1 OrElse value >= TabPages.Count Then
                Throw New ArgumentOutOfRangeException("PageIndex", String.Format("The page index must be between 0 and {0}", (TabPages.Count - 1).ToString()))
            Else
                Me.ActivatePage(value)
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
   System.ComponentModel.Description("The active tab page in the control."), _
   System.ComponentModel.Browsable(False), _
   System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ActiveTabPage() As TabControlExPage
        Get
            Return activePage
        End Get
        Set(value As TabControlExPage)
            ' Any page is accepted, even one not in TabPages; Nothing clears the selection.
            ActivatePage(value)
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("The height of each tab on the control."), _
     System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(32)> _
    Public Property TabHeight() As Integer
        Get
            Return tabs.TabHeight
        End Get
        Set(value As Integer)
            ' The strip's own setter already repaints. MeasureButtons is still needed, because the
            ' hit rectangles and the strip width are rebuilt only during a flagged paint.
            tabs.TabHeight = value
            tabs.MeasureButtons()

            tabs.Refresh()
        End Set
    End Property

    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description("The smallest width that tabs can be on the page."), _
     System.ComponentModel.Browsable(True), System.ComponentModel.DefaultValue(40)> _
    Public Property MinimumTabWidth() As Integer
        Get
            Return tabs.MinimumTabWidth
        End Get
        Set(value As Integer)
            ' The strip's own setter does not repaint, so MeasureButtons forces the re-measure.
            tabs.MinimumTabWidth = value
            tabs.MeasureButtons()
        End Set
    End Property

    ''' <summary>
    ''' Out-of-range indexes, including -1, are ignored: no page change and no event.
    ''' </summary>
    Protected Friend Sub ActivatePage(index As Integer)
        If index >= 0 AndAlso index < TabPages.Count Then
            ActivatePage(TabPages(index))
        End If
    End Sub

    Protected Friend Sub ActivatePage(page As TabControlExPage)
        ' Pages share the same area, so the outgoing page is hidden before the new one is shown.
        If Me.activePage IsNot Nothing Then
            activePage.Visible = False
        End If

        Me.activePage = page
        If Me.activePage IsNot Nothing Then
            ' Setting Parent makes the page a child control of this control, which runs
            ' OnControlAdded.
            Me.activePage.Parent = Me
            If Not Me.Contains(Me.activePage) Then
                Me.Container.Add(Me.activePage)
            End If

            ' Docking is cleared so the bounds set by RepositionInParent, 1px inside innerPanel,
            ' stick. BringToFront then lifts the page above innerPanel and any other pages.
            Me.activePage.Dock = DockStyle.None
            Me.activePage.RepositionInParent()
            Me.activePage.Visible = True

            Me.activePage.BringToFront()

            ' Focus goes to the page's focusable child with the lowest TabIndex, or to the page
            ' itself.
            Me.activePage.SelectFirstControl()
        End If

        ' With no active page there is only this control's own surface to repaint, so the whole
        ' control is invalidated.
        If Me.activePage IsNot Nothing Then
            Me.activePage.Invalidate()
        Else
            Me.Invalidate()
        End If

        Me.OnActiveTabControlExPageChanged()
    End Sub

    Protected Friend Sub MeasureTabs()
        tabs.MeasureButtons()
    End Sub

    ''' <summary>
    ''' Lays out with 8px margins. Client 400x300 and a strip 100 wide give tabs (8,8,100,284), so
    ''' tabs.Right is 108, and innerPanel becomes (107,8,285,284) with its right edge at 392.
    ''' Starting at tabs.Right - 1 overlaps the two by one pixel. The strip's width is kept because
    ''' the strip sets it itself while painting.
    ''' </summary>
    Public Sub Refresh2()
        tabs.SetBounds(8, 8, tabs.Width, Me.ClientSize.Height - 16)
        innerPanel.SetBounds(tabs.Right - 1, 8, Me.ClientSize.Width - tabs.Right - 7, Me.ClientSize.Height - 16)

        ' Only pages that are child controls are moved. Pages held only in TabPages are placed
        ' when ActivatePage parents them.
        For Each c As Control In Me.Controls
            If TypeOf c Is TabControlExPage Then
                DirectCast(c, TabControlExPage).RepositionInParent()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both sides are trimmed and upper-cased, so " settings " matches "Settings". The first match
    ''' wins, and no match leaves the active page unchanged.
    ''' </summary>
    Public Sub SelectTabByText(ByVal text As String)
        If Not text.IsEmpty() Then
            text = text.Trim().ToUpper()
            For Each page As TabControlExPage In TabPages
                If page.Text.Trim().ToUpper() = text Then
                    ActiveTabPage = page
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Selects page 0 in two cases: nothing is active or the active page has no child controls, or
    ''' the active page is no longer in TabPages. If TabPages is empty in the second case, setting
    ''' PageIndex 0 does nothing.
    ''' </summary>
    Private Sub EnsureSelection()
        If Me.activePage Is Nothing OrElse Me.activePage.Controls.Count <= 0 Then
            If Me.TabPages.Count > 0 Then
                Me.PageIndex = 0
            End If
        ElseIf Not TabPages.Contains(Me.activePage) Then
            Me.PageIndex = 0
        End If
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        Me.Refresh2()
    End Sub

    ''' <summary>
    ''' The strip is measured once a handle exists, because measuring happens inside its paint.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)

        MeasureTabs()
        Me.Refresh2()
    End Sub

    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)

        ' A page that becomes a child is fitted to innerPanel, and a page is selected if none is
        ' usable.
        If TypeOf e.Control Is TabControlExPage Then
            TryCast(e.Control, TabControlExPage).RepositionInParent()
            EnsureSelection()
        End If
    End Sub

    Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
        MyBase.OnControlRemoved(e)
        ' A page removed as a child is also dropped from TabPages. Remove ignores pages already
        ' gone, and OnRemoveComplete picks the replacement before the strip is re-measured and
        ' laid out.
        If TypeOf e.Control Is TabControlExPage Then
            TabPages.Remove(TryCast(e.Control, TabControlExPage))
            MeasureTabs()
            Me.Refresh2()
            EnsureSelection()
        End If
    End Sub

    ''' <summary>
    ''' Typed wrapper over CollectionBase. Its insert and remove hooks keep the owning control's
    ''' active page and tab layout in step with the list.
    ''' </summary>
    Public Class TabControlExCollection
        Inherits System.Collections.CollectionBase


        Private _Parent As TabControlEx
        Public Sub New(parent As TabControlEx)
            Me._Parent = parent
        End Sub

        <System.ComponentModel.Category(""), _
         System.ComponentModel.Description(""), _
         System.ComponentModel.Browsable(True)> _
        Public ReadOnly Property Parent() As TabControlEx
            Get
                Return _Parent
            End Get
        End Property

        Default Public Property Item(index As Integer) As TabControlExPage
            Get
                Return CType(Me.List(index), TabControlExPage)
            End Get
            Set(value As TabControlExPage)
                ' Replacing an item goes through CollectionBase's set hooks, not insert or remove,
                ' so selection, measuring and layout are left unchanged.
                Me.List(index) = value
            End Set
        End Property
        Public Function Add(page As TabControlExPage) As Integer
            Return Me.List.Add(page)
        End Function
        ''' <summary>
        ''' Each page goes through Add, so the insert hook, with its re-measure and layout, runs
        ''' once per page.
        ''' </summary>
        Public Sub AddRange(pages As TabControlExPage())
            For Each item As TabControlExPage In pages
                Me.Add(item)
            Next
        End Sub
        Public Function IndexOf(page As TabControlExPage) As Integer
            Return Me.List.IndexOf(page)
        End Function

        Public Sub Insert(index As Integer, page As TabControlExPage)
            Me.List.Insert(index, page)
        End Sub

        Public Sub Remove(page As TabControlExPage)
            If Me.List.Contains(page) Then
                Me.List.Remove(page)
            End If
        End Sub

        Public Function Contains(page As TabControlExPage) As Boolean
            Return Me.List.Contains(page)
        End Function

        Public Function ToArray() As TabControlExPage()
            ' When Count is 0 this declares pages(-1), which is an empty array.
            Dim pages(Count - 1) As TabControlExPage
            Me.List.CopyTo(pages, 0)
            Return pages
        End Function

        ''' <summary>
        ''' Runs after both Add and Insert. The new page becomes active when nothing is active or
        ''' the active page has no child controls; otherwise the current selection is kept.
        ''' </summary>
        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            MyBase.OnInsertComplete(index, value)

            If Parent.activePage Is Nothing OrElse Parent.activePage.Controls.Count <= 0 Then
                Parent.PageIndex = index
            End If

            Parent.MeasureTabs()
            Parent.Refresh2()
        End Sub

        ''' <summary>
        ''' Runs after Remove. If the removed page was active, the page that slid into its index is
        ''' chosen, else the new last page, else none. With A,B,C and B active, removing B selects C
        ''' at index 1; removing an active C leaves 2 pages, so index 1 (B) is chosen.
        ''' </summary>
        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            MyBase.OnRemoveComplete(index, value)

            If Parent.activePage Is value Then
                If index < Me.InnerList.Count Then
                    Parent.PageIndex = index
                ElseIf Me.InnerList.Count > 0 Then
                    Parent.PageIndex = Me.InnerList.Count - 1
                Else
                    Parent.ActiveTabPage = Nothing
                End If
            End If

            Parent.Refresh2()
        End Sub
    End Class
End Class

Partial Public Class TabControlEx
    ''' <summary>
    ''' Carries nothing beyond EventArgs.
    ''' </summary>
    Public Class ActiveTabControlExPageChangedEventArgs
        Inherits EventArgs

    End Class

    Delegate Sub ActiveTabControlExPageChangedEventHandler(sender As Object, e As ActiveTabControlExPageChangedEventArgs)

End Class
