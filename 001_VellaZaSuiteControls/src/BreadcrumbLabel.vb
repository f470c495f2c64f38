' Draws a delimited path string as a row of clickable segments inside a label. Setting Path or
' PathSeparator rebuilds the list of PathItem entries, each holding one segment and the
' accumulated path up to it. Painting then lays the segments out left to right and stores each
' one's hit rectangle on its item, which mouse movement and clicks test against. Hovering
' highlights a segment, sets the tooltip and raises BreadcrumbHover once per change of segment,
' and clicking raises BreadcrumbClicked. With an empty path, only the cue banner is drawn.
Imports System.ComponentModel

Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

<DefaultEvent("BreadcrumbClicked")>
Partial Public Class BreadcrumbLabel
    Inherits Label

    ''' <summary>
    ''' This event is raised when a path item is clicked.
    ''' </summary>
    Public Event BreadcrumbClicked(sender As Object, e As BreadcrumbClickedEventArgs)
    ''' <summary>
    ''' This event is raised when the mouse moves onto a path item
    ''' other than the one last hovered over.
    ''' </summary>
    Public Event BreadcrumbHover(sender As Object, e As BreadcrumbClickedEventArgs)

    ''' <summary>
    ''' One segment of the path; Rect is filled in by OnPaint and stays at its default until the
    ''' first paint.
    ''' </summary>
    Public Class PathItem
        Public Property Path As String
        Public Property FullPath As String
        Public Property Rect As Rectangle
        Public Property IsMouseOver As Boolean

        Public Sub New(path As String, fullPath As String)
            Me.Path = path
            Me.FullPath = fullPath
        End Sub

        Public Overrides Function ToString() As String
            If Not Me.Path.IsEmpty() Then
                Return Me.Path
            Else
                Return String.Empty
            End If
        End Function
    End Class

    ''' <summary>
    ''' Carries the accumulated path up to a segment in Path and the segment text itself in
    ''' PathFragment.
    ''' </summary>
    Public Class BreadcrumbClickedEventArgs
        Inherits EventArgs

        Private _path As String = String.Empty
        Private _pathFragment As String = String.Empty

        Public Sub New(path As String, pathFragment As String)
            _path = path
            _pathFragment = pathFragment
        End Sub
        Public ReadOnly Property Path As String
            Get
                Return _path
            End Get
        End Property

        Public ReadOnly Property PathFragment As String
            Get
                Return _pathFragment
            End Get
        End Property

        Public Overrides Function ToString() As String
            If Not _path.IsEmpty() Then
                Return _path
            End If

            Return MyBase.ToString()
        End Function
    End Class

    ''' <summary>
    ''' Setting this also updates the tooltip, so the tooltip shows the hovered segment's full path
    ''' or clears when nothing is hovered.
    ''' </summary>
    Private Property LastHoveredEventItem As PathItem
        Get
            Return _lastHoveredEventItem
        End Get
        Set
            _lastHoveredEventItem = Value

            If Me.LastHoveredEventItem IsNot Nothing Then
                Me.ToolTip.SetToolTip(Me, Me.LastHoveredEventItem.FullPath)
            Else

                Me.ToolTip.SetToolTip(Me, String.Empty)
            End If
        End Set
    End Property

    Private _path As String = ""
    Private ReadOnly _pathItems As List(Of PathItem)
    ''' <summary>
    ''' Defaults to the platform's directory separator.
    ''' </summary>
    Private _pathSeparator As Char = System.IO.Path.DirectorySeparatorChar
    Private _cueBanner As String = ""
    Private _lastHoveredEventItem As PathItem


    Public Sub New()
        Me.InitializeComponent()
        ' User painting with double buffering lets OnPaint draw each segment in its own colour
        ' without flicker.
        SetStyle(
            ControlStyles.AllPaintingInWmPaint Or
            ControlStyles.OptimizedDoubleBuffer Or
            ControlStyles.ResizeRedraw Or
            ControlStyles.SupportsTransparentBackColor Or
            ControlStyles.UserPaint, True)

        If Not DesignMode Then
            _pathItems = New List(Of PathItem)(16)
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' With no path there are no segments to lay out, so only the cue banner can be shown.
        If _path.IsEmpty() Then
            If _cueBanner.IsNotEmpty() Then
                TextRenderer.DrawText(e.Graphics, _cueBanner, Font, New Point(0, 0), ForeColor, TextFormatFlags.SingleLine Or
                                  TextFormatFlags.WordEllipsis)
            End If

            Return
        End If

        Dim pathItemSize As Size
        Dim pathItemName As String

        Dim runningXPos As Integer = 0
        ' Trims measurement padding so adjacent segments sit close together and hit rectangles do
        ' not overlap.
        Dim subtraction = 7

        For Each item In _pathItems
            pathItemName = item.Path
            ' Every segment except the last gets a trailing backslash so the drawn text reads as
            ' one joined path.
            If item IsNot _pathItems(_pathItems.Count - 1) Then
                If Not item.Path.EndsWith("\") Then
                    pathItemName &= "\"
                End If
            Else
                ' The last segment loses less width because no separator follows it.
                subtraction = 3
            End If

            pathItemSize = TextRenderer.MeasureText(pathItemName, Font, e.ClipRectangle.Size, TextFormatFlags.NoPrefix Or
                                                TextFormatFlags.WordEllipsis Or
                                                TextFormatFlags.SingleLine)
            ' The hovered segment is drawn in the system hot-track colour; all others use the
            ' label's ForeColor.
            If Not item.IsMouseOver Then
                TextRenderer.DrawText(e.Graphics, pathItemName, Font, New Rectangle(runningXPos, 0, Width, Height), ForeColor,
                                  TextFormatFlags.NoPrefix Or
                                  TextFormatFlags.SingleLine Or
                                  TextFormatFlags.WordEllipsis)
            Else
                TextRenderer.DrawText(e.Graphics, pathItemName, Font, New Rectangle(runningXPos, 0, Width, Height), SystemColors.HotTrack,
                                  TextFormatFlags.NoPrefix Or
                                  TextFormatFlags.SingleLine Or
                                  TextFormatFlags.WordEllipsis)
            End If

            ' For example, a segment measured 40 pixels wide gets a 33-pixel hit rectangle (37 if
            ' it is the last), and the next segment starts 33 pixels further right.
            item.Rect = New Rectangle(runningXPos, 0, pathItemSize.Width - subtraction, pathItemSize.Height)
            runningXPos += pathItemSize.Width - 7
        Next
    End Sub

    Private Sub BreadcrumbLabel_Click(sender As Object, e As EventArgs) Handles Me.Click
        ' The Click event carries no location, so the current cursor position is converted to
        ' client coordinates instead.
        Dim relativePos = PointToClient(Control.MousePosition)

        For Each item In _pathItems
            ' Only the first segment whose rectangle contains the point raises the event.
            If item.Rect.Contains(relativePos) Then
                RaiseEvent BreadcrumbClicked(Me, New BreadcrumbClickedEventArgs(item.FullPath, item.Path))
                Return
            End If
        Next
    End Sub

    Private Sub BreadcrumbLabel_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Dim item As PathItem
        Dim droppedOnTopLevelItem As Boolean
        ' Every item's IsMouseOver is refreshed on each move, so at most the segments under the
        ' cursor are highlighted.
        For i = _pathItems.Count - 1 To 0 Step -1
            item = _pathItems(i)
            item.IsMouseOver = item.Rect.Contains(e.Location)

            If item.IsMouseOver Then
                droppedOnTopLevelItem = True
            End If

            ' The hover event fires only when the segment under the cursor differs from the last
            ' one reported, not on every move.
            If Me.LastHoveredEventItem IsNot Nothing Then
                If item.IsMouseOver AndAlso
                   Not LastHoveredEventItem.Equals(item) Then

                    LastHoveredEventItem = item
                    RaiseEvent BreadcrumbHover(Me, New BreadcrumbClickedEventArgs(LastHoveredEventItem.FullPath, LastHoveredEventItem.Path))
                End If

            ElseIf item.IsMouseOver Then
                LastHoveredEventItem = item
                RaiseEvent BreadcrumbHover(Me, New BreadcrumbClickedEventArgs(LastHoveredEventItem.FullPath, LastHoveredEventItem.Path))
            End If
        Next

        ' Moving over empty space between or after segments clears the hover so re-entering the
        ' same segment reports it again.
        If Not droppedOnTopLevelItem Then
            Me.LastHoveredEventItem = Nothing
        End If

        ' Repainting on every move keeps the highlight in step with IsMouseOver.
        Me.Invalidate()
    End Sub

    Private Sub BreadcrumbLabel_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        For Each item In _pathItems
            item.IsMouseOver = False
        Next

        LastHoveredEventItem = Nothing
        Invalidate()
    End Sub

    <Category(""), DefaultValue(""), Description(""), Browsable(True)>
    Public Property Path As String
        Get
            Return _path
        End Get
        Set
            ' Segments are rebuilt before invalidating so the next paint lays out the new path.
            _path = Value
            CreatePathItems()
            Invalidate()
        End Set
    End Property

    <Category(""), DefaultValue(Global.Microsoft.VisualBasic.ChrW(92)), Description(""), Browsable(True)>
    Public Property PathSeparator As Char
        Get
            Return _pathSeparator
        End Get
        Set
            _pathSeparator = Value
            CreatePathItems()
            Invalidate()
        End Set
    End Property

    <Category("Appearance"), Description(""), Browsable(True)>
    Public Overloads ReadOnly Property Text As String
        Get
            Return _path
        End Get
    End Property

    <Category(""), DefaultValue(""), Description(""), Browsable(True)>
    Public Property CueBanner As String
        Get
            Return _cueBanner
        End Get
        Set
            _cueBanner = Value
            ' The banner is only painted while the path is empty, so a repaint is only needed
            ' then.
            If _path.IsEmpty() Then
                Invalidate()
            End If
        End Set
    End Property

    Private Sub CreatePathItems()
        _pathItems.Clear()

        If Not _path.IsEmpty() Then
            ' Empty entries are dropped, so doubled or trailing separators do not create blank
            ' segments.
            Dim pathParts = _path.Split({_pathSeparator}, StringSplitOptions.RemoveEmptyEntries)
            If Not pathParts.IsEmpty() Then
                Dim currentPathToHere = ""
                For Each pathPart In pathParts
                    ' The accumulated path is extended before the drive suffix is added, so it
                    ' always ends with a single backslash.
                    currentPathToHere &= pathPart & "\"
                    ' For example, "C:\Data\Logs" split on a backslash gives the items "C:\" with
                    ' full path "C:\", "Data" with "C:\Data\", and "Logs" with "C:\Data\Logs\".
                    If pathPart.EndsWith(":") Then
                        pathPart &= "\"
                    End If
                    _pathItems.Add(New PathItem(pathPart, currentPathToHere))
                Next
            End If
        End If
    End Sub

End Class
