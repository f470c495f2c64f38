' Panel control that paints a cached background bitmap, holding a gradient fill and positioned
' images, and then draws text items, an optional highlight band and border items live on every
' paint. It also hosts a row of right-aligned buttons whose clicks are reported through one
' ButtonClick event. Property setters and collection events feed two stages. Recalculate sizes the
' bitmap and rebuilds the gradient and highlight brushes when flagged, and Redraw paints
' background and images into that bitmap; OnPaint then copies the bitmap to the screen and
' overlays the rest. BeginUpdate sets a freeze flag that makes both stages return early, and
' EndUpdate clears it and reruns buttons, Recalculate and Redraw, so batches of edits must be
' wrapped in that pair. Items hold a back-reference to the panel that four nested collection
' classes set and clear, while nested designer, action-list and editor classes supply design-time
' presets and modal item editing.
Option Strict On
#Region " Imports "

Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Security.Permissions
Imports System.Windows.Forms.Design
Imports System.Xml.Serialization

Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty
Imports VellaZa.Suite.Controls.UITypeEditors
Imports Newtonsoft.Json

#End Region

<DefaultProperty("Texts")>
<DefaultEvent("ButtonClick")>
<Designer(GetType(FlexiPanel.FlexiPanelDesigner))>
<Drawing.ToolboxBitmap(GetType(FlexiPanel), "GradientPanel.bmp")>
<XmlType("Controls." & NameOf(FlexiPanel))>
Partial Public Class FlexiPanel
    Inherits Panel

#Region "Variables & Properties "

    ''' <summary>
    ''' Holds the background gradient and images in one premultiplied-alpha bitmap. Recalculate
    ''' creates it and recreates it only when the control size no longer matches _bitmapWidth and
    ''' _bitmapHeight, so an unchanged size reuses the same bitmap.
    ''' </summary>
    Private _bitmap As Bitmap                   ' buffered background image
    ''' <summary>
    ''' The size the bitmap was created at. Recalculate compares these with Width and Height to
    ''' decide on a new bitmap, and RedrawBackground uses them as the fill extent.
    ''' </summary>
    Private _bitmapWidth As Integer             ' buffered background image width
    Private _bitmapHeight As Integer            ' buffered background image height
    ''' <summary>
    ''' Starts True so the first Recalculate builds the brush. Size, mode, blend, brush,
    ''' angle and highlight colour changes and EndUpdate set it; only a rebuild clears it.
    ''' </summary>
    Private _backgroundBrushModified As Boolean = True
    ''' <summary>
    ''' Semi-transparent overlay brush, created only when HighlightColor is not Empty and only while
    ''' the rebuild flag is set. It is disposed and recreated together with the background brush.
    ''' </summary>
    Private _highlightBrush As Brush            ' highlight overlay section

    ' __________ General __________
    Public Event ButtonClick(ByVal sender As Object, e As ButtonClickEventArgs)
    ''' <summary>
    ''' Default leaves the Graphics quality settings untouched in OnPaint and Redraw; only Speed and
    ''' Quality change them.
    ''' </summary>
    Private _bias As Biases = Biases.Default
    ''' <summary>
    ''' Default makes Recalculate build a gradient brush from the blend and angle, Custom fills with
    ''' whatever brush BackgroundBrush holds, and None clears the bitmap to BackColor.
    ''' </summary>
    Private _backgroundMode As BackgroundModes = BackgroundModes.Default
    ''' <summary>
    ''' Stops for the gradient. They are applied only when the blend has two or more positions, and
    ''' its Colors and Positions arrays must be the same length for the brush to accept them.
    ''' </summary>
    Private _backgroundBlend As Drawing2D.ColorBlend            ' image interpolation colors
    ''' <summary>
    ''' In Default mode Recalculate owns this brush: on every rebuild it disposes the current one
    ''' and creates a new one, including a brush that was assigned through the property.
    ''' </summary>
    Private _backgroundBrush As Brush                           ' background fill 
    ''' <summary>
    ''' Gradient angle in degrees, passed straight to the LinearGradientBrush constructor. For
    ''' example 0 runs the blend left to right, and 90 runs it top to bottom.
    ''' </summary>
    Private _backgroundAngle As Single                          ' background fill angle
    ''' <summary>
    ''' Written only by the obsolete BorderStyle setter, and always as None; drawing reads the
    ''' Borders collection instead.
    ''' </summary>
    Private _borderStyle As BorderStyle = System.Windows.Forms.BorderStyle.None      ' panel border
    ''' <summary>
    ''' Empty means no highlight: Recalculate skips building the highlight brush and RedrawHighlight
    ''' exits early.
    ''' </summary>
    Private _highlightColor As Color = Color.Empty              ' highlight overlay color
    ''' <summary>
    ''' Shifts the highlight band around half the control height. The brush rectangle uses Height \
    ''' 2 + value, while the fill uses Height \ 2 - value. With height 54 and value 6, the gradient
    ''' spans 33 pixels and the fill covers the top 21.
    ''' </summary>
    Private _highlightPosition As Integer = 6                   ' highlight position adjustment
    ''' <summary>
    ''' Gap in pixels from the right edge to the first laid-out button. RecalculateButtons starts
    ''' its running x at Width minus this value, so a 400 pixel wide panel starts at 397.
    ''' </summary>
    Private _buttonsRightInitialOffset As Integer = 3           ' button offset

    ''' <summary>
    ''' Text items
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _texts As New FlexiPanelTextItemCollection(Me)

    ''' <summary>
    ''' Images
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _images As New FlexiPanelImageItemCollection(Me)

    ''' <summary>
    ''' Borders
    ''' </summary>
    ''' <remarks></remarks>
    Private _borders As New FlexiPanelBorderItemCollection(Me)

    ''' <summary>
    ''' Buttons
    ''' </summary>
    ''' <remarks></remarks>
    Private _buttons As New FlexiPanelButtonItemCollection(Me)

    ''' <summary>
    ''' True between BeginUpdate and EndUpdate. Recalculate, Redraw, RedrawBackground and the
    ''' rendering property setters check it and do no drawing work while it is set.
    ''' </summary>
    Private _freeze As Boolean

#End Region

#Region "Constructor / Overrides"

    ''' <summary>
    ''' Builds the default two-stop blend before the first Recalculate reads it. It then enables
    ''' flicker-free, resize-aware, transparency-capable painting, subscribes to button collection
    ''' changes, and runs both render stages once.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()

        ' The blend must exist before Recalculate, because Recalculate reads its Positions without
        ' a null check.
        _backgroundBlend = New Drawing2D.ColorBlend
        _backgroundBlend.Colors = New Color() {SystemColors.Control, Color.White}
        _backgroundBlend.Positions = New Single() {0.0F, 1.0F}

        ' AllPaintingInWmPaint with OptimizedDoubleBuffer paints through an off-screen buffer,
        ' ResizeRedraw invalidates the whole panel on every resize, and
        ' SupportsTransparentBackColor allows a BackColor with alpha below 255.
        Me.SetStyle(ControlStyles.ContainerControl Or _
            ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.ResizeRedraw Or _
            ControlStyles.SupportsTransparentBackColor Or _
            ControlStyles.OptimizedDoubleBuffer, True)
        ' Applies the styles just set to the underlying window.
        Me.UpdateStyles()

        ' buttons
        AddHandler _buttons.CollectionChanged, AddressOf ButtonCollectionChanged

        ' If the control is still zero-sized, both calls return without work, and the bitmap is
        ' built later by OnResize or by the check at the top of OnPaint.
        Recalculate()
        Redraw()
        MyBase.Invalidate()
    End Sub

    ''' <summary>
    ''' Text items are drawn live in OnPaint and are not baked into the bitmap, so a text collection
    ''' change only needs a repaint.
    ''' </summary>
    Friend Sub _texts_CollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs) Handles _texts.CollectionChanged
        MyBase.Invalidate()
    End Sub

    ''' <summary>
    ''' Images are baked into the cached bitmap, so a change to the collection redraws it.
    ''' </summary>
    Friend Sub _images_CollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs) Handles _images.CollectionChanged
        ' Redraw does nothing while frozen or before the bitmap exists; the Invalidate still
        ' queues a paint in either case.
        Redraw()
        MyBase.Invalidate()
    End Sub

    ''' <summary>
    ''' Called by every TextItem setter whose item belongs to a panel. Texts are drawn on each
    ''' paint, so invalidating is enough to show the new value.
    ''' </summary>
    Friend Sub TextPropertyChanged(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.Invalidate()
    End Sub

    ''' <summary>
    ''' Painting order sets the stacking: cached background and images first, then texts, then the
    ''' highlight band over the texts, then borders on top of everything, and finally any Paint
    ''' event handlers.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Ensure ready for paint, does nothing if already calculated
        If _bitmap Is Nothing Then
            ' Builds the bitmap on demand when a paint arrives before any non-zero resize has done
            ' so. This call only creates the bitmap and brushes; it does not fill the bitmap.
            Recalculate()
        End If

        ' The same quality switch as in Redraw, applied here to the screen Graphics so the bitmap
        ' copy, texts and highlight follow the chosen bias.
        Select Case _bias
            Case Biases.Speed
                e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

            Case Biases.Quality
                e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        End Select

        ' Redraw background
        e.Graphics.DrawImage(_bitmap, MyBase.DisplayRectangle)

        ' Draw elements
        RedrawTexts(e.Graphics)
        ' Drawn after the texts, so a partly transparent highlight tints the upper part of any
        ' text beneath it.
        RedrawHighlight(e.Graphics)
        ' Skips the border pass entirely when the collection is empty.
        If _borders.Count > 0 Then
            RedrawBorders(e.Graphics)
        End If

        ' The base call raises the Paint event, so handlers attached by users draw over all of the
        ' panel's own output.
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' A size with a zero dimension is skipped, because a Bitmap cannot be created with zero width
    ''' or height. Any other resize flags the brush for rebuild, since both gradient rectangles are
    ''' sized to the control, and repaints the bitmap.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        If Me.Width <> 0 AndAlso Me.Height <> 0 Then
            ' The gradient and highlight brushes are sized to the control, so a new size needs
            ' both rebuilt.
            _backgroundBrushModified = True
            Recalculate()
            Redraw()
        End If

        MyBase.OnResize(eventargs)
    End Sub

    ''' <summary>
    ''' BackColor is the fill in None mode and the fallback back colour for text items, so the
    ''' cached bitmap is repainted and the screen invalidated.
    ''' </summary>
    Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
        Redraw()
        MyBase.Invalidate()
        MyBase.OnBackColorChanged(e)
    End Sub

#End Region

#Region "Draw Methods"

    ''' <summary>
    ''' First render stage. It makes sure a bitmap of the current size exists and, in Default mode,
    ''' rebuilds the gradient and highlight brushes when _backgroundBrushModified is set. It paints
    ''' nothing; Redraw does that.
    ''' </summary>
    Private Sub Recalculate()
        ' Returns without work while frozen or zero-sized, so nothing is allocated for an
        ' invisible or mid-batch panel.
        If _freeze OrElse Me.Width = 0 OrElse Me.Height = 0 Then
            Exit Sub
        End If

        ' Only create the bitmap if the size has changed
        If _bitmap Is Nothing OrElse _bitmapWidth <> Me.Width OrElse _bitmapHeight <> Me.Height Then

            If _bitmap IsNot Nothing Then
                ' Releases the old bitmap's GDI+ memory before the reference is overwritten.
                _bitmap.Dispose()
            End If

            _bitmapWidth = Me.Width
            _bitmapHeight = Me.Height

            ' Premultiplied ARGB keeps per-pixel alpha, so transparent parts of images and a
            ' translucent BackColor survive into the cached copy.
            _bitmap = New Bitmap(_bitmapWidth, _bitmapHeight, Imaging.PixelFormat.Format32bppPArgb)
        End If

        ' Only Default mode creates brushes here. The other modes either use a brush supplied from
        ' outside or need none.
        Select Case _backgroundMode

            Case BackgroundModes.Default
                ' Only recalculate if the background gradient is modified
                If _backgroundBrushModified Then

                    ' Both brushes are disposed before being replaced, because they hold GDI+
                    ' handles that the garbage collector would release only later.
                    If _backgroundBrush IsNot Nothing Then
                        _backgroundBrush.Dispose()
                    End If

                    If _highlightBrush IsNot Nothing Then
                        _highlightBrush.Dispose()
                    End If

                    ' Starts as a black-to-black gradient over the whole control at the current
                    ' angle; the InterpolationColors assignment below replaces those colours with
                    ' the blend stops.
                    _backgroundBrush = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, _bitmapWidth, _bitmapHeight), Color.Black, Color.Black, _backgroundAngle)

                    ' Only apply highlight if the color set
                    If Not _highlightColor.IsEmpty Then
                        ' The highlight fades vertically from HighlightColor to transparent over a
                        ' rectangle of half the height plus HighlightPosition. For height 54 and
                        ' position 6 that is 0 to 33 pixels.
                        _highlightBrush = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, _bitmapWidth, _bitmapHeight \ 2 + _highlightPosition), _highlightColor, Color.Transparent, Drawing2D.LinearGradientMode.Vertical)
                    End If

                    ' Blend only used if 2 or more blend positions specified
                    If _backgroundBlend.Positions.Length > 1 Then
                        ' The cast holds because the brush was created as a LinearGradientBrush a
                        ' few lines above.
                        DirectCast(_backgroundBrush, Drawing2D.LinearGradientBrush).InterpolationColors = _backgroundBlend
                    End If

                    ' Cleared only here, after a full rebuild, so later Recalculate calls with the
                    ' same settings reuse both brushes.
                    _backgroundBrushModified = False
                End If

            ' No brush work in these modes. None needs no brush, and Custom relies on the brush
            ' assigned through BackgroundBrush.
            Case BackgroundModes.None, BackgroundModes.Custom
        End Select
    End Sub

    ''' <summary>
    ''' Lays out the buttons right to left by walking the collection from its last item to its
    ''' first, so the last item ends up rightmost. The Button control for each visible item is
    ''' created the first time it is needed. Two 75 pixel buttons on a 400 pixel panel with offset 3
    ''' land at x 316 (the last item) and x 235 (the first).
    ''' </summary>
    Protected Friend Sub RecalculateButtons()
        Dim currentButton As ButtonItem
        Dim isAdded As Boolean
        ' Remembers which item claimed the form's AcceptButton in this pass, so only the first
        ' accept item met while walking backwards gets it.
        Dim accept As ButtonItem = Nothing
        ' Running right edge for the next button; each placed button moves it left by its own
        ' width plus a 6 pixel gap.
        Dim x As Integer = Me.Width - Me._buttonsRightInitialOffset
        For pLoop As Integer = _buttons.Count - 1 To 0 Step -1
            currentButton = _buttons(pLoop)
            If currentButton.Visible Then
                ' A Button control is created only once per item and reused on later passes;
                ' ReleaseButton sets it back to Nothing when the item leaves the collection.
                If currentButton.Button Is Nothing Then
                    With currentButton
                        ' The Tag links the control back to its ButtonItem for ButtonClicked. The
                        ' top-right anchor keeps buttons against the right edge when the panel is
                        ' resized, and Top 8 is their fixed vertical position.
                        ._button = New System.Windows.Forms.Button() With {.Text = currentButton.Text, .Top = 8, .FlatStyle = FlatStyle.System, .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .Tag = currentButton}
                        ' An item marked accept after another one has already claimed AcceptButton
                        ' falls through to the cancel check instead.
                        If currentButton.IsAcceptButton AndAlso accept Is Nothing Then
                            ' FindForm must return a form at this point, so an accept or cancel
                            ' item needs the panel to be placed on a form before this runs.
                            Me.FindForm.AcceptButton = currentButton._button
                            ' Marks the accept button with a bold version of the panel font at the
                            ' same size.
                            currentButton._button.Font = New Font(MyBase.Font.Name, MyBase.Font.Size, FontStyle.Bold)
                            accept = currentButton
                        ElseIf currentButton.IsCancelButton Then
                            Me.FindForm.CancelButton = currentButton._button
                        End If
                        ' Keeps Click from being subscribed twice if the control is rebuilt.
                        ' ReleaseButton resets the flag when it disposes the control.
                        If Not currentButton._isEventsHooked Then
                            AddHandler currentButton._button.Click, AddressOf ButtonClicked
                            currentButton._isEventsHooked = True
                        End If
                        ' Defers adding the new control to Controls until after it has been
                        ' positioned.
                        isAdded = True
                    End With
                End If
            Else
                ' Items marked hidden keep their control but hide it, and the Continue skips
                ' positioning, so they take no room in the row.
                If currentButton._button IsNot Nothing AndAlso currentButton._button.Visible Then
                    currentButton._button.Visible = False
                End If
                Continue For
            End If
            ' Every visible button is shown again and repositioned on each pass, so changes to
            ' visibility, order or width reflow the whole row.
            currentButton._button.Visible = True
            ' For example, a 75 pixel button with x at 397 moves x to 316, which becomes that
            ' button's Left edge.
            x -= currentButton.Button.Width + 6
            currentButton._button.Left = x
            If isAdded Then
                ' Added only on the pass that created the control; later passes just move the
                ' existing child.
                MyBase.Controls.Add(currentButton._button)
                isAdded = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Second render stage. It repaints background and images into the cached bitmap with the bias
    ''' quality settings. It needs a bitmap from Recalculate and returns without work while frozen
    ''' or zero-sized.
    ''' </summary>
    Public Sub Redraw()
        ' Checking for a missing bitmap means callers must run Recalculate first; the property
        ' setters and EndUpdate always call the two in that order.
        If Me._freeze OrElse _bitmap Is Nothing OrElse Me.Width = 0 OrElse Me.Height = 0 Then
            Exit Sub
        End If

        ' The Graphics is disposed at End Using, which releases its hold on the bitmap before
        ' OnPaint draws it.
        Using g As Graphics = Graphics.FromImage(_bitmap)
            Select Case _bias
                Case Biases.Speed
                    g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                    g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                Case Biases.Quality
                    g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
                    g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            End Select

            ' Background first so images draw over it. Texts, highlight and borders are not cached
            ' and come later in OnPaint.
            RedrawBackground(g)
            RedrawImages(g)
        End Using
    End Sub

    ''' <summary>
    ''' Fills the whole bitmap with the current brush in Default or Custom mode, or clears it to
    ''' BackColor in None mode.
    ''' </summary>
    Private Sub RedrawBackground(ByVal g As Graphics)
        If _freeze OrElse _bitmap Is Nothing Then
            Exit Sub
        End If

        Select Case _backgroundMode

            Case BackgroundModes.Default, BackgroundModes.Custom
                ' Custom mode fills with whatever brush BackgroundBrush holds, so that brush must
                ' be set before Custom is selected.
                g.FillRectangle(_backgroundBrush, 0, 0, _bitmapWidth, _bitmapHeight)

            Case BackgroundModes.None
                ' Clear replaces every pixel, including alpha, so a translucent BackColor stays
                ' translucent in the cache.
                g.Clear(MyBase.BackColor)
        End Select
    End Sub

    ''' <summary>
    ''' Paints the highlight band over the top part of the control on each paint. It needs both a
    ''' built brush and a non-empty colour, so clearing the colour hides the band even if an old
    ''' brush remains.
    ''' </summary>
    Private Sub RedrawHighlight(ByVal g As Graphics)
        If _highlightBrush Is Nothing OrElse Me._highlightColor.Equals(CObj(Color.Empty)) Then
            Exit Sub
        End If

        ' The fill is Height \ 2 - HighlightPosition tall. For height 54 and position 6 that
        ' covers rows 0 to 20, the first 21 rows of a gradient that spans 33.
        g.FillRectangle(_highlightBrush, 0, 0, MyBase.Width, MyBase.Height \ 2 - _highlightPosition)
    End Sub

    ''' <summary>
    ''' Draws each visible, non-empty text item into a rectangle that starts at the item's location,
    ''' or at the display rectangle origin for a -1 coordinate, and runs to the display rectangle's
    ''' far edge. Wrapping and alignment come from the item's TextFormatFlags.
    ''' </summary>
    Private Sub RedrawTexts(ByVal g As Graphics)
        For Each itm In _texts
            ' Hidden items and items for which Text.IsEmpty reports true are skipped.
            If Not itm.Visible OrElse itm.Text.IsEmpty Then
                Continue For
            End If

            Dim x, x1 As Integer
            Dim y, y1 As Integer
            ' The rectangle starts at the full display size and is shortened by the item offset on
            ' each axis that has one, so it ends at the panel edge. For a 300x54 display and
            ' location (50, 9), the result is (50, 9, 250, 45).
            x1 = MyBase.DisplayRectangle.Width
            y1 = MyBase.DisplayRectangle.Height

            ' -1 on an axis means no explicit position, so the text box uses the display
            ' rectangle's own origin and full size on that axis.
            If itm.Location.X <> -1 Then
                x = itm.Location.X
                x1 = x1 - x
            Else
                x = MyBase.DisplayRectangle.X
            End If

            If itm.Location.Y <> -1 Then
                y = itm.Location.Y
                y1 = y1 - y
            Else
                y = MyBase.DisplayRectangle.Y
            End If

            Dim r As New Rectangle(x, y, x1, y1)
            ' An item without its own font or forecolor falls back to the panel's. BackColor falls
            ' back only when Empty, and items start with Transparent, so by default text is drawn
            ' with no fill.
            TextRenderer.DrawText(g, itm.Text, If(itm.Font Is Nothing, MyBase.Font, itm.Font), r, If(itm.ForeColor.IsEmpty, MyBase.ForeColor, itm.ForeColor), If(itm.BackColor.IsEmpty, MyBase.BackColor, itm.BackColor), itm.Flags)
            r = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Draws each image at its native size into the cached bitmap. Alignment None uses the item's
    ''' Location, and the other alignments are computed from the control size and the cached image
    ''' width and height. Padding is subtracted or added depending on the edge.
    ''' </summary>
    Private Sub RedrawImages(ByVal g As Graphics)
        Dim x As Integer
        Dim y As Integer

        For Each itm In _images
            ' Hide skips the item, as does an item with no image. ImageItem.Visible is not read
            ' here.
            If itm.Image Is Nothing OrElse itm.Alignment = Alignments.Hide Then
                Continue For
            ElseIf itm.Alignment = Alignments.None Then
                ' Absolute placement: Location shifted up and left by Padding. Location (14, 11)
                ' with padding (2, 2) draws at (12, 9).
                g.DrawImage(itm.Image, itm.Location.X - itm.Padding.Width, itm.Location.Y - itm.Padding.Height, itm.Image.Width, itm.Image.Height)
                Continue For
            End If

            ' Left and top alignments add the padding, while centre, right and bottom alignments
            ' subtract it. For MiddleCenter on a 400x54 panel, a 32x32 image with no padding lands
            ' at (184, 11).
            Select Case itm.Alignment
                Case Alignments.TopLeft
                    x = 0 + itm.Padding.Width
                    y = 0 + itm.Padding.Height
                Case Alignments.TopCenter
                    x = (Me.Width \ 2 - itm.Width \ 2) - itm.Padding.Width
                    y = 0 + itm.Padding.Height
                Case Alignments.TopRight
                    x = (Me.Width - itm.Width) - itm.Padding.Width
                    y = 0 + itm.Padding.Height

                Case Alignments.MiddleLeft
                    x = 0 + itm.Padding.Width
                    y = (Me.Height \ 2 - itm.Height \ 2) - itm.Padding.Height
                Case Alignments.MiddleCenter
                    x = (Me.Width \ 2 - itm.Width \ 2) - itm.Padding.Width
                    y = (Me.Height \ 2 - itm.Height \ 2) - itm.Padding.Height
                Case Alignments.MiddleRight
                    x = (Me.Width - itm.Width) - itm.Padding.Width
                    y = (Me.Height \ 2 - itm.Height \ 2) - itm.Padding.Height

                Case Alignments.BottomLeft
                    x = 0 + itm.Padding.Width
                    y = (Me.Height - itm.Height) - itm.Padding.Height
                Case Alignments.BottomCenter
                    x = (Me.Width \ 2 - itm.Width \ 2) - itm.Padding.Width
                    y = (Me.Height - itm.Height) - itm.Padding.Height
                Case Alignments.BottomRight
                    x = (Me.Width - itm.Width) - itm.Padding.Width
                    y = (Me.Height - itm.Height) - itm.Padding.Height

            End Select
            ' Drawn at the image's own pixel size, so it is never scaled to fit the panel.
            g.DrawImage(itm.Image, x, y, itm.Image.Width, itm.Image.Height)
        Next
    End Sub

    ''' <summary>
    ''' Draws each visible border item over the display rectangle in one of three ways. A 3D style
    ''' goes through ControlPaint.DrawBorder3D with the chosen sides. A flat style on all four sides
    ''' goes through ControlPaint.DrawBorder with the item colour. Any other flat side set is drawn
    ''' as one-pixel lines with the item's pen.
    ''' </summary>
    Private Sub RedrawBorders(ByRef g As Graphics)

        For Each itm In _borders

            ' Items with style None are skipped here, whatever their other settings.
            If Not itm.Visible OrElse itm._style = BorderStyles.None Then
                Continue For
            End If

            If itm.borderStyleIs3D Then
                ' DrawBorder3D takes the Border3DSide mask directly, so any side combination works
                ' on this path.
                ControlPaint.DrawBorder3D(g, Me.DisplayRectangle, itm.borderStyle3D, itm.borderSidesBacking)
            ElseIf itm.borderSidesBacking = (Border3DSide.Left Or Border3DSide.Top Or Border3DSide.Right Or Border3DSide.Bottom) Then
                ' Only draw if color is set (which could be set to transparent for no rendering)
                If Not itm._color.IsEmpty Then
                    ' ControlPaint.DrawBorder paints all four sides; the flat dashed, dotted,
                    ' inset or outset style is applied here.
                    ControlPaint.DrawBorder(g, Me.DisplayRectangle, itm._color, itm.borderStyle2D)
                End If
            ElseIf itm.borderPen IsNot Nothing Then

                ' The following is structured from ControlPaint.DrawBorder routine, optimized for existing size and existing instance
                '   1.) Bottom Horizontal
                If (itm.borderSidesBacking And Border3DSide.Bottom) = Border3DSide.Bottom Then
                    ' The last pixel row and column are at Height - 1 and Width - 1, so lines
                    ' drawn there stay inside the control. These single-pixel lines use the pen's
                    ' default solid style whatever the flat style is.
                    g.DrawLine(itm.borderPen, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
                End If

                '   2.) Left Vertical
                If (itm.borderSidesBacking And Border3DSide.Left) = Border3DSide.Left Then
                    g.DrawLine(itm.borderPen, 0, 0, 0, Me.Height - 1)
                End If

                '   3.) Right Vertical
                If (itm.borderSidesBacking And Border3DSide.Right) = Border3DSide.Right Then
                    g.DrawLine(itm.borderPen, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
                End If

                '   4.) Top Horizontal
                If (itm.borderSidesBacking And Border3DSide.Top) = Border3DSide.Top Then
                    g.DrawLine(itm.borderPen, 0, 0, Me.Width - 1, 0)
                End If
            End If
        Next
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' FlexiPanel render performance choice
    ''' </summary>
    ''' <value>Speed: faster drawing, nearest neighbour interpolation and no smoothing. Quality: slower drawing, high quality bicubic interpolation and smoothing.</value>
    ''' <returns></returns>
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Biases), "Default")>
    Public Property Bias() As Biases
        Get
            ' Bias affects only quality settings, not brush geometry, so the setter does not set
            ' the rebuild flag.
            Return Me._bias
        End Get
        Set(value As Biases)
            Me._bias = value
            If Not Me._freeze Then
                Recalculate()
                ' Redraw applies the new quality settings to the cached bitmap, and the Invalidate
                ' repaints the screen with them.
                Redraw()
                MyBase.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Panel background mode
    ''' </summary>
    ''' <value>None (back color as background): use the backcolor based on the parent - usually (system control) grey. Default: use default background gradient. Custom: use custom background gradient.</value>
    ''' <returns></returns>
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(BackgroundModes), "Default")>
    Public Property BackgroundMode() As BackgroundModes
        Get
            ' Switching modes flags a rebuild, so returning to Default recreates the gradient
            ' brush from the current blend and angle.
            Return Me._backgroundMode
        End Get
        Set(value As BackgroundModes)
            Me._backgroundMode = value
            Me._backgroundBrushModified = True
            If Not Me._freeze Then
                Recalculate()
                Redraw()
                MyBase.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Background colour blend
    ''' </summary>
    ''' <returns></returns>
    <Category("Appearance")>
    <Description("")>
    <Browsable(False)>
    <DefaultValue(GetType(Drawing2D.ColorBlend), Nothing)>
    Public Property BackgroundBlend() As Drawing2D.ColorBlend
        Get
            ' The blend is stored by reference. Editing the same ColorBlend object afterwards does
            ' nothing on screen until something else sets the rebuild flag.
            Return Me._backgroundBlend
        End Get
        Set(value As Drawing2D.ColorBlend)
            Me._backgroundBlend = value
            Me._backgroundBrushModified = True
            If Not Me._freeze Then
                Recalculate()
                Redraw()
                MyBase.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Background fill
    ''' </summary>
    ''' <returns></returns>
    <Category("Appearance")>
    <Description("")>
    <Browsable(False)>
    <DefaultValue(GetType(Brush), Nothing)>
    <XmlIgnore>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <JsonIgnore>
    Public Property BackgroundBrush() As Brush
        Get
            ' Setting the flag here means Default mode will dispose this brush on the next
            ' Recalculate and replace it with a gradient. An assigned brush lasts only in Custom
            ' mode.
            Return Me._backgroundBrush
        End Get
        Set(value As Brush)
            Me._backgroundBrush = value
            Me._backgroundBrushModified = True
            If Not Me._freeze Then
                Recalculate()
                Redraw()
                MyBase.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gradient angle for default background
    ''' </summary>
    ''' <returns></returns>
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(0.0!)>
    Public Property BackgroundAngle() As Single
        Get
            ' Any angle change flags a gradient rebuild, because LinearGradientBrush takes the
            ' angle only at construction.
            Return Me._backgroundAngle
        End Get
        Set(value As Single)
            Me._backgroundAngle = value
            Me._backgroundBrushModified = True
            If Not Me._freeze Then
                Recalculate()
                Redraw()
                MyBase.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Panel border
    ''' </summary>
    ''' <value>Obsolete: Use the borders collection property instead.</value>
    ''' <returns></returns>
    <Category("")>
    <Description("")>
    <Browsable(False)>
    <Obsolete("Use the Borders collection property instead.", True)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DefaultValue(GetType(BorderStyle), "None")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property BorderStyle() As BorderStyle
        Get
            ' Always reports None, and the setter below ignores its value; the Obsolete attribute
            ' with error set makes any use in code a compile error.
            Return System.Windows.Forms.BorderStyle.None
        End Get
        Set(value As BorderStyle)
            Me._borderStyle = System.Windows.Forms.BorderStyle.None
        End Set
    End Property

    ''' <summary>
    ''' Highlight color and transparency
    ''' </summary>
    ''' <returns></returns>
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Color), "0,0,0,0")>
    Public Property HighlightColor() As Color
        Get
            ' A change flags a rebuild because the colour is baked into the highlight brush at
            ' construction. Setting Empty turns the band off.
            Return Me._highlightColor
        End Get
        Set(value As Color)
            Me._highlightColor = value
            Me._backgroundBrushModified = True
            If Not Me._freeze Then
                Recalculate()
                Redraw()
                MyBase.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Highlight vertical position nudge adjustment
    ''' </summary>
    ''' <returns></returns>
    <Category("Appearance")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(6)>
    Public Property HighlightPosition() As Integer
        Get
            ' RedrawHighlight reads this value on every paint to size the fill.
            Return Me._highlightPosition
        End Get
        Set(value As Integer)
            Me._highlightPosition = value
            If Not Me._freeze Then
                Recalculate()
                Redraw()
                MyBase.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Initial button starting space from the right edge
    ''' </summary>
    ''' <value>Default 3</value>
    ''' <returns></returns>
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(3)>
    Public Property ButtonsRightInitialOffset() As Integer
        Get
            ' Re-lays out the buttons at once, whether or not the panel is frozen.
            Return Me._buttonsRightInitialOffset
        End Get
        Set(value As Integer)
            Me._buttonsRightInitialOffset = value
            RecalculateButtons()
        End Set
    End Property

    ''' <summary>
    ''' Text items to be written on top of the background image
    ''' </summary>
    ''' <returns></returns>
    <Category("Behavior")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(FlexiPanelTextItemCollection), Nothing)>
    <MergableProperty(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public Property Texts() As FlexiPanelTextItemCollection
        Get
            ' _texts is declared WithEvents, so assigning a new collection moves the Handles
            ' subscription to it and off the old one.
            Return Me._texts
        End Get
        Set(value As FlexiPanelTextItemCollection)
            Me._texts = value
        End Set
    End Property

    ''' <summary>
    ''' Images to be drawn on top of the background image
    ''' </summary>
    ''' <returns></returns>
    <Category("Behavior")>
    <Description("")>
    <Browsable(True)>
    <Editor(GetType(FlexiPanelItemEditor), GetType(UITypeEditor))>
    <MergableProperty(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Images() As FlexiPanelImageItemCollection
        Get
            ' Read-only, so the designer serialises its contents through the Content visibility
            ' instead of replacing the collection.
            Return Me._images
        End Get
    End Property

    ''' <summary>
    ''' Borders to be drawn on top of the background image
    ''' </summary>
    ''' <returns></returns>
    <Category("Behavior")>
    <Description("")>
    <Browsable(True)>
    <Editor(GetType(FlexiPanelItemEditor), GetType(UITypeEditor))>
    <MergableProperty(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Borders() As FlexiPanelBorderItemCollection
        Get
            ' The panel does not subscribe to this collection's CollectionChanged event; border
            ' changes appear on the next paint.
            Return Me._borders
        End Get
    End Property

    ''' <summary>
    ''' Buttons to be added; use the add event handler to act on a button being clicked
    ''' </summary>
    ''' <returns></returns>
    <Category("Behavior")>
    <Description("")>
    <Browsable(True)>
    <Editor(GetType(FlexiPanelItemEditor), GetType(UITypeEditor))>
    <MergableProperty(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Buttons() As FlexiPanelButtonItemCollection
        Get
            ' Every add, remove or clear on this collection triggers RecalculateButtons through
            ' ButtonCollectionChanged.
            Return Me._buttons
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Starts a batch: the freeze flag stops Recalculate and Redraw, and layout is suspended. Every
    ''' call must be matched by EndUpdate, or the panel stops repainting its cache.
    ''' </summary>
    Public Sub BeginUpdate()
        Me._freeze = True
        MyBase.SuspendLayout()
        Me.SuspendDrawing()
    End Sub

    ''' <summary>
    ''' Ends a batch: forces a brush rebuild so all batched values take effect, unfreezes, resumes
    ''' layout, then rebuilds buttons, brushes and the bitmap before drawing resumes and a repaint
    ''' is queued.
    ''' </summary>
    Public Sub EndUpdate()
        ' Set before unfreezing so the Recalculate below rebuilds even when only setters that do
        ' not flag a rebuild ran during the batch.
        Me._backgroundBrushModified = True
        Me._freeze = False
        MyBase.ResumeLayout()
        ' Buttons are laid out after layout resumes, so Width reflects any size or dock change
        ' made during the batch.
        Me.RecalculateButtons()
        Recalculate()
        Redraw()
        Me.ResumeDrawing()
        MyBase.Invalidate()
    End Sub

    ''' <summary>
    ''' Case-insensitive key lookup that returns the first matching button or Nothing. The key must
    ''' not be Nothing, because ToLower is called on it.
    ''' </summary>
    Public Function GetButtonByKey([key] As String) As ButtonItem
        [key] = [key].ToLower
        For Each itm In Me._buttons
            If itm.Key.ToLower = [key].ToLower Then
                Return itm
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Designer serialisation convention: the text collection is written only when it holds at
    ''' least one item.
    ''' </summary>
    Public Function ShouldSerializeTexts() As Boolean
        Return (Me._texts IsNot Nothing) AndAlso (Me._texts.Count > 0)
    End Function

    ''' <summary>
    ''' The same rule for images: an empty or missing collection is left out of the generated
    ''' designer code.
    ''' </summary>
    Public Function ShouldSerializeImages() As Boolean
        Return (Me._images IsNot Nothing) AndAlso (Me._images.Count > 0)
    End Function

    ''' <summary>
    ''' Any add, remove or reset on the button collection re-lays out all buttons; this handler is
    ''' not affected by the freeze flag.
    ''' </summary>
    Private Sub ButtonCollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        Me.RecalculateButtons()
    End Sub

    ''' <summary>
    ''' Finds the clicked control's item by comparing its Tag with each item by reference, then
    ''' raises ButtonClick with that item. A Tag that matches no item in the collection raises
    ''' nothing.
    ''' </summary>
    Private Sub ButtonClicked(sender As Object, e As EventArgs)
        For Each itm As ButtonItem In Me._buttons
            If CType(sender, System.Windows.Forms.Button).Tag Is itm Then
                RaiseEvent ButtonClick(sender, New ButtonClickEventArgs(CType(CType(sender, System.Windows.Forms.Button).Tag, ButtonItem)))
            End If
        Next
    End Sub

#End Region

#Region "Classes"

    ''' <summary>
    ''' Common base for all panel items, holding Key, Visible and the owner link. The XmlInclude
    ''' attributes let XmlSerializer read and write the derived item types through this base type.
    ''' </summary>
    <Serializable>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <XmlInclude(GetType(TextItem))>
    <XmlInclude(GetType(ImageItem))>
    <XmlInclude(GetType(ButtonItem))>
    <XmlInclude(GetType(BorderItem))>
    Public Class BaseItem
        ''' <summary>
        ''' Owner link set by the collections on Add, Insert, AddRange and the indexer, and cleared
        ''' on Remove, RemoveAt and Clear. It is Nothing while the item belongs to no panel.
        ''' </summary>
        Protected Friend _flexiPanel As FlexiPanel

        <XmlIgnore>
        <JsonIgnore>
        Public ReadOnly Property FlexiPanel() As FlexiPanel
            Get
                Return Me._flexiPanel
            End Get
        End Property

        ''' <summary>
        ''' Starts as an empty string, so the GetByKey methods can call ToLower on it unless Key is
        ''' later set to Nothing.
        ''' </summary>
        Private _key As String = ""
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue("")>
        Public Property [Key]() As String
            Get
                Return Me._key
            End Get
            Set(value As String)
                Me._key = value
            End Set
        End Property

        ''' <summary>
        ''' Read by text, border and button drawing. Images ignore it and use Alignment Hide
        ''' instead.
        ''' </summary>
        Private _visible As Boolean = True
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(True)>
        Public Property Visible() As Boolean
            Get
                Return Me._visible
            End Get
            Set(value As Boolean)
                Me._visible = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A string drawn live on the panel. Every appearance setter calls the owner's
    ''' TextPropertyChanged, which invalidates the panel, so edits show on the next paint without a
    ''' bitmap redraw.
    ''' </summary>
    <Serializable>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class TextItem
        Inherits BaseItem
        Implements IComparable

        Private _text As String = ""
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue("")>
        Public Property Text() As String
            Get
                Return Me._text
            End Get
            Set(value As String)
                Me._text = value
                ' The owner check lets items be built and configured before they are added to any
                ' collection.
                If Me._flexiPanel IsNot Nothing Then
                    Me._flexiPanel.TextPropertyChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Private _font As Font
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Font), Nothing)>
        Public Property Font() As Font
            Get
                Return Me._font
            End Get
            Set(value As Font)
                Me._font = value
                If Me._flexiPanel IsNot Nothing Then
                    Me._flexiPanel.TextPropertyChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' WordBreak by default, so long text wraps inside the rectangle RedrawTexts computes
        ''' rather than running off the edge.
        ''' </summary>
        Private _flags As TextFormatFlags = TextFormatFlags.WordBreak
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(TextFormatFlags), "WordBreak")>
        Public Property Flags() As TextFormatFlags
            Get
                Return Me._flags
            End Get
            Set(value As TextFormatFlags)
                Me._flags = value
                If Me._flexiPanel IsNot Nothing Then
                    Me._flexiPanel.TextPropertyChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Empty means RedrawTexts uses the panel's ForeColor.
        ''' </summary>
        Private _foreColor As Color = Color.Empty
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Color), "0,0,0,0")>
        Public Property ForeColor() As Color
            Get
                Return Me._foreColor
            End Get
            Set(value As Color)
                Me._foreColor = value
                If Me._flexiPanel IsNot Nothing Then
                    Me._flexiPanel.TextPropertyChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts as Transparent rather than Empty, so the panel BackColor fallback applies only
        ''' when Empty is assigned explicitly.
        ''' </summary>
        Private _backColor As Color = Color.Transparent
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Color), "0,0,0,0")>
        Public Property BackColor() As Color
            Get
                Return Me._backColor
            End Get
            Set(value As Color)
                Me._backColor = value
                If Me._flexiPanel IsNot Nothing Then
                    Me._flexiPanel.TextPropertyChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Each coordinate may be -1 independently. For example (-1, 20) spans the full width from
        ''' the display left edge, starting 20 pixels down.
        ''' </summary>
        Private _location As Point
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Point), "-1,-1")>
        Public Property Location() As Point
            Get
                Return Me._location
            End Get
            Set(value As Point)
                Me._location = value
                If Me._flexiPanel IsNot Nothing Then
                    Me._flexiPanel.TextPropertyChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Private _alignment As Alignments = Alignments.None
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Alignments), "None")>
        Public Property Alignment() As Alignments
            Get
                Return Me._alignment
            End Get
            Set(value As Alignments)
                Me._alignment = value
                If Me._flexiPanel IsNot Nothing Then
                    Me._flexiPanel.TextPropertyChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' True only when both coordinates are -1; a single -1 still counts as a set location here.
        ''' </summary>
        Public Function LocationEmpty() As Boolean
            Return Me._location.X = -1 AndAlso Me._location.Y = -1
        End Function

        ''' <summary>
        ''' Orders items by text using String.Compare's culture-sensitive default. The argument must
        ''' be a TextItem, because DirectCast fails on any other type.
        ''' </summary>
        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            Return String.Compare(Me._text, DirectCast(obj, TextItem)._text)
        End Function

        Public Sub New(ByVal text As String, ByVal x As Integer, ByVal y As Integer)
            Me._text = text
            Me._location = New Point(x, y)
        End Sub

        Public Sub New(ByVal text As String, ByVal location As Point)
            Me._text = text
            Me._location = location
        End Sub

        ''' <summary>
        ''' (-1, -1) makes the text box cover the whole display rectangle.
        ''' </summary>
        Public Sub New(ByVal text As String)
            Me._text = text
            Me._location = New Point(-1, -1)
        End Sub

        ''' <summary>
        ''' Parameterless form for serialisers and designers; Text stays as an empty string and the
        ''' location means no explicit position.
        ''' </summary>
        Public Sub New()
            Me._location = New Point(-1, -1)
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("TextItem: {0}", _text)
        End Function
    End Class

    ''' <summary>
    ''' An image drawn into the cached bitmap. None of its setters notify the panel, so a change on
    ''' an item already in the collection shows only after the next Redraw, for example a resize or
    ''' a property change.
    ''' </summary>
    <Serializable>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class ImageItem
        Inherits BaseItem

        Private _image As Image
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Image), Nothing)>
        Public Property Image() As Image
            Get
                Return Me._image
            End Get
            Set(value As Image)
                ' Width and Height are cached from the image here, as 0 when it is Nothing, and
                ' RedrawImages uses them for aligned placement.
                Me._image = value
                Me._width = If(Me._image Is Nothing, 0, Me._image.Width)
                Me._height = If(Me._image Is Nothing, 0, Me._image.Height)
            End Set
        End Property

        ''' <summary>
        ''' Read only when Alignment is None; aligned images compute their position instead.
        ''' </summary>
        Private _location As Point = Point.Empty
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Point), "0,0")>
        Public Property Location() As Point
            Get
                Return Me._location
            End Get
            Set(value As Point)
                Me._location = value
            End Set
        End Property

        Private _alignment As Alignments = Alignments.None
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Alignments), "None")>
        Public Property Alignment() As Alignments
            Get
                Return Me._alignment
            End Get
            Set(value As Alignments)
                Me._alignment = value
            End Set
        End Property

        Private _width As Integer
        <Browsable(False)>
        Public ReadOnly Property Width() As Integer
            Get
                Return Me._width
            End Get
        End Property

        Private _height As Integer
        <Browsable(False)>
        Public ReadOnly Property Height() As Integer
            Get
                Return Me._height
            End Get
        End Property

        ''' <summary>
        ''' A Size used as an x and y offset, not as a dimension; RedrawImages adds or subtracts it
        ''' depending on alignment.
        ''' </summary>
        Private _padding As Size = Size.Empty
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Size), "0,0")>
        Public Property [Padding]() As Size
            Get
                Return Me._padding
            End Get
            Set(value As Size)
                Me._padding = value
            End Set
        End Property

        Public Sub New(ByVal image As Image, ByVal x As Integer, ByVal y As Integer)
            ' Goes through the property rather than the field so Width and Height are cached.
            Me.Image = image
            Me._location = New Point(x, y)
        End Sub

        Public Sub New(ByVal image As Image, ByVal location As Point)
            Me.Image = image
            Me._location = location
        End Sub

        Public Sub New(ByVal image As Image)
            Me.Image = image
        End Sub

        ''' <summary>
        ''' Leaves Image as Nothing, so the item is skipped when drawing until an image is assigned.
        ''' </summary>
        Public Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' Describes one footer-style button; the actual Button control is created lazily by
    ''' RecalculateButtons and disposed by the collection's ReleaseButton.
    ''' </summary>
    <Serializable>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class ButtonItem
        Inherits BaseItem

        ''' <summary>
        ''' Nothing until the first RecalculateButtons in which the item is visible, and again after
        ''' the item is removed.
        ''' </summary>
        Protected Friend _button As System.Windows.Forms.Button

        <Browsable(False)>
        <XmlIgnore>
        <JsonIgnore>
        Public ReadOnly Property Button() As System.Windows.Forms.Button
            Get
                Return Me._button
            End Get
        End Property

        ''' <summary>
        ''' Copied to the control only when it is created, so changing Text afterwards does not
        ''' relabel an existing button.
        ''' </summary>
        Private _text As String = ""
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue("")>
        Public Property Text() As String
            Get
                Return Me._text
            End Get
            Set(value As String)
                Me._text = value
            End Set
        End Property

        Private _isAcceptButton As Boolean
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(False)>
        Public Property IsAcceptButton() As Boolean
            Get
                Return Me._isAcceptButton
            End Get
            Set(value As Boolean)
                Me._isAcceptButton = value
            End Set
        End Property

        Private _isCancelButton As Boolean
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(False)>
        Public Property IsCancelButton() As Boolean
            Get
                Return Me._isCancelButton
            End Get
            Set(value As Boolean)
                Me._isCancelButton = value
            End Set
        End Property

        ''' <summary>
        ''' Tracks whether the control's Click is wired to ButtonClicked, so it is neither hooked
        ''' twice nor unhooked when it was never hooked.
        ''' </summary>
        Protected Friend _isEventsHooked As Boolean
        <XmlIgnore>
        <JsonIgnore>
        Protected Friend ReadOnly Property IsEventsHooked() As Boolean
            Get
                Return Me._isEventsHooked
            End Get
        End Property

        ''' <summary>
        ''' Does nothing until the control exists; once it does, Click fires and ButtonClick is
        ''' raised in turn.
        ''' </summary>
        Public Sub PerformClick()
            If Me._button IsNot Nothing Then
                Me._button.PerformClick()
            End If
        End Sub

        ''' <summary>
        ''' Assigns the backing fields directly except Key, which goes through the base property.
        ''' </summary>
        Public Sub New(ByVal text As String, ByVal key As String, ByVal isAccept As Boolean, ByVal isCancel As Boolean)
            Me._text = text
            Me.Key = key
            Me._isAcceptButton = isAccept
            Me._isCancelButton = isCancel
        End Sub

        Public Sub New(ByVal text As String, ByVal key As String, ByVal isAccept As Boolean)
            Me._text = text
            Me.Key = key
            Me._isAcceptButton = isAccept
        End Sub

        Public Sub New(ByVal text As String, ByVal key As String)
            Me._text = text
            Me.Key = key
        End Sub

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' A border around the panel. Its setters keep the derived drawing fields in step: Sides fills
    ''' the Border3DSide mask, Style picks the 3D flag and the matching library style, and Color
    ''' rebuilds the pen. Nothing here notifies the panel.
    ''' </summary>
    <Serializable>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class BorderItem
        Inherits BaseItem

        ''' <summary>
        ''' Border3DSide form of Sides, built from the explicit four sides rather than
        ''' Border3DSide.All, which also includes Middle. RedrawBorders compares against this exact
        ''' four-side value.
        ''' </summary>
        Protected Friend borderSidesBacking As Border3DSide = Border3DSide.Left Or Border3DSide.Top Or Border3DSide.Right Or Border3DSide.Bottom
        Protected Friend _sides As BorderSideFlags = BorderSideFlags.All
        <Category("Appearance")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(BorderSideFlags), "All")>
        Public Property Sides() As BorderSideFlags
            Get
                Return Me._sides
            End Get
            Set(value As BorderSideFlags)
                Me._sides = value

                ' Reset before OR-ing in the selected sides, so no side from an earlier value
                ' survives.
                Me.borderSidesBacking = CType(0, Border3DSide)
                ' All is handled first. Otherwise each flag maps to its Border3DSide counterpart,
                ' so Top Or Bottom becomes Border3DSide.Top Or Bottom.
                If (Me._sides And BorderSideFlags.All) = BorderSideFlags.All Then
                    Me.borderSidesBacking = Border3DSide.Left Or Border3DSide.Top Or Border3DSide.Right Or Border3DSide.Bottom
                    Return
                End If
                If (Me._sides And BorderSideFlags.Bottom) = BorderSideFlags.Bottom Then
                    Me.borderSidesBacking = Me.borderSidesBacking Or Border3DSide.Bottom
                End If
                If (Me._sides And BorderSideFlags.Left) = BorderSideFlags.Left Then
                    Me.borderSidesBacking = Me.borderSidesBacking Or Border3DSide.Left
                End If
                If (Me._sides And BorderSideFlags.Right) = BorderSideFlags.Right Then
                    Me.borderSidesBacking = Me.borderSidesBacking Or Border3DSide.Right
                End If
                If (Me._sides And BorderSideFlags.Top) = BorderSideFlags.Top Then
                    Me.borderSidesBacking = Me.borderSidesBacking Or Border3DSide.Top
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only the field that matches borderStyleIs3D is read when drawing; the other one keeps
        ''' whatever it last held.
        ''' </summary>
        Protected Friend borderStyle3D As Border3DStyle = Border3DStyle.Flat
        Protected Friend borderStyle2D As ButtonBorderStyle = ButtonBorderStyle.Solid
        Protected Friend borderStyleIs3D As Boolean
        ''' <summary>
        ''' Defaults match: FlatSolid with a solid 2D style and the 3D flag False, so a new item
        ''' draws flat and solid once it has a colour.
        ''' </summary>
        Protected Friend _style As BorderStyles = BorderStyles.FlatSolid
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(BorderStyles), "FlatSolid")>
        Public Property Style() As BorderStyles
            Get
                Return Me._style
            End Get
            Set(value As BorderStyles)
                Me._style = value

                ' Flat styles set the ButtonBorderStyle used by ControlPaint.DrawBorder, while the
                ' remaining styles set a Border3DStyle and switch drawing to DrawBorder3D. The
                ' None case is skipped by RedrawBorders before either is used.
                Select Case Me._style
                    Case BorderStyles.None
                        Me.borderStyle2D = ButtonBorderStyle.None
                        Me.borderStyleIs3D = False
                    Case BorderStyles.FlatDashed
                        Me.borderStyle2D = ButtonBorderStyle.Dashed
                        Me.borderStyleIs3D = False
                    Case BorderStyles.FlatDotted
                        Me.borderStyle2D = ButtonBorderStyle.Dotted
                        Me.borderStyleIs3D = False
                    Case BorderStyles.FlatInset
                        Me.borderStyle2D = ButtonBorderStyle.Inset
                        Me.borderStyleIs3D = False
                    Case BorderStyles.FlatOutset
                        Me.borderStyle2D = ButtonBorderStyle.Outset
                        Me.borderStyleIs3D = False
                    Case BorderStyles.FlatSolid
                        Me.borderStyle2D = ButtonBorderStyle.Solid
                        Me.borderStyleIs3D = False
                    Case BorderStyles.TDAdjust
                        Me.borderStyle3D = Border3DStyle.Adjust
                        Me.borderStyleIs3D = True
                    Case BorderStyles.TDBump
                        Me.borderStyle3D = Border3DStyle.Bump
                        Me.borderStyleIs3D = True
                    Case BorderStyles.TDEtched
                        Me.borderStyle3D = Border3DStyle.Etched
                        Me.borderStyleIs3D = True
                    Case BorderStyles.TDRaised
                        Me.borderStyle3D = Border3DStyle.Raised
                        Me.borderStyleIs3D = True
                    Case BorderStyles.TDRaisedInner
                        Me.borderStyle3D = Border3DStyle.RaisedInner
                        Me.borderStyleIs3D = True
                    Case BorderStyles.TDRaisedOuter
                        Me.borderStyle3D = Border3DStyle.RaisedOuter
                        Me.borderStyleIs3D = True
                    Case BorderStyles.TDSunken
                        Me.borderStyle3D = Border3DStyle.Sunken
                        Me.borderStyleIs3D = True
                    Case BorderStyles.TDSunkenInner
                        Me.borderStyle3D = Border3DStyle.SunkenInner
                        Me.borderStyleIs3D = True
                    Case BorderStyles.TDSunkenOuter
                        Me.borderStyle3D = Border3DStyle.SunkenOuter
                        Me.borderStyleIs3D = True
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Created only in the Color setter, so it stays Nothing until a colour is assigned; flat
        ''' borders on only some sides are not drawn without it.
        ''' </summary>
        Protected Friend borderPen As Pen
        Protected Friend _color As Color = Color.Empty
        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Color), "0,0,0,0")>
        Public Property Color() As Color
            Get
                Return Me._color
            End Get
            Set(value As Color)
                Me._color = value

                ' Rebuild pen (performance gain)
                If Me.borderPen IsNot Nothing Then
                    Me.borderPen.Dispose()
                End If
                ' A default one-pixel solid pen in the new colour, reused on every paint instead
                ' of being created each time.
                Me.borderPen = New Pen(Me._color)
            End Set
        End Property

        ''' <summary>
        ''' Uses the properties rather than the fields so the side mask, style flags and pen are all
        ''' derived.
        ''' </summary>
        Public Sub New(ByVal style As BorderStyles, ByVal sides As BorderSideFlags, ByVal color As Color)
            Me.Style = style
            Me.Sides = sides
            Me.Color = color
        End Sub

        ''' <summary>
        ''' Leaves the colour Empty and the pen Nothing: a 3D border still draws, but a flat one
        ''' does not until Color is set.
        ''' </summary>
        Public Sub New(ByVal style As BorderStyles, ByVal sides As BorderSideFlags)
            Me.Style = style
            Me.Sides = sides
        End Sub

        ''' <summary>
        ''' Used by the presets, which then set Style and Sides; Sides keeps its all-sides default
        ''' until set.
        ''' </summary>
        Public Sub New()
        End Sub

    End Class

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class ButtonClickEventArgs
        Inherits EventArgs

        Private _button As ButtonItem

        ''' <summary>
        ''' Carries the ButtonItem whose control was clicked, so handlers can tell buttons apart by
        ''' Key.
        ''' </summary>
        Public Sub New(ByVal button As ButtonItem)
            Me._button = button
        End Sub

        <XmlIgnore>
        <JsonIgnore>
        Public ReadOnly Property Button() As ButtonItem
            Get
                Return Me._button
            End Get
        End Property
    End Class

#End Region

#Region "Collections"

    ''' <summary>
    ''' List of text items that gives each item its owner link and raises CollectionChanged, which
    ''' the panel handles by invalidating.
    ''' </summary>
    <Serializable>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <Editor(GetType(FlexiPanelItemEditor), GetType(UITypeEditor))>
    Public Class FlexiPanelTextItemCollection
        Implements IList(Of TextItem), INotifyCollectionChanged

        Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

        ''' <summary>
        ''' Nothing when the parameterless constructor is used, in which case added items get no
        ''' owner and their setters notify nobody.
        ''' </summary>
        Private _owner As FlexiPanel
        Private _innerList As New List(Of TextItem)

        Public Sub New(ByVal owner As FlexiPanel)
            Me._owner = owner
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me._innerList.GetEnumerator
        End Function

        Public Function GetEnumerator() As IEnumerator(Of TextItem) Implements IEnumerable(Of TextItem).GetEnumerator
            Return Me._innerList.GetEnumerator
        End Function

        ''' <summary>
        ''' The owner is linked before the item is stored. The notification carries the item just
        ''' appended, which is the item passed in.
        ''' </summary>
        Public Sub Add(ByVal item As TextItem) Implements ICollection(Of TextItem).Add
            item._flexiPanel = Me._owner
            Me._innerList.Add(item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, Me._innerList(Me._innerList.Count - 1)))
        End Sub

        ''' <summary>
        ''' Unlinks every item before emptying the list, then raises one Reset notification.
        ''' </summary>
        Public Sub Clear() Implements ICollection(Of TextItem).Clear
            For Each itm In Me._innerList
                itm._flexiPanel = Nothing
            Next
            Me._innerList.Clear()
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Sub

        Public Function Contains(ByVal item As TextItem) As Boolean Implements ICollection(Of TextItem).Contains
            Return Me._innerList.Contains(item)
        End Function

        Public Sub CopyTo(ByVal array() As TextItem, ByVal arrayIndex As Integer) Implements ICollection(Of TextItem).CopyTo
            Me._innerList.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ICollection(Of TextItem).Count
            Get
                Return Me._innerList.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of TextItem).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The item is unlinked and a Remove notification is raised whether or not it was in the
        ''' list; the return value tells which.
        ''' </summary>
        Public Function Remove(ByVal item As TextItem) As Boolean Implements ICollection(Of TextItem).Remove
            item._flexiPanel = Nothing
            Dim removed As Boolean = Me._innerList.Remove(item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, item))
            Return removed
        End Function

        Public Function IndexOf(ByVal item As TextItem) As Integer Implements IList(Of TextItem).IndexOf
            Return Me._innerList.IndexOf(item)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal item As TextItem) Implements IList(Of TextItem).Insert
            item._flexiPanel = Me._owner
            Me._innerList.Insert(index, item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item))
        End Sub

        ''' <summary>
        ''' Out-of-range indexes return Nothing instead of throwing.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As TextItem Implements IList(Of TextItem).Item
            Get
                If index > -1 AndAlso index < Me._innerList.Count Then
                    Return Me._innerList(index)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As TextItem)
                ' Replacing an item by index links the new one but neither unlinks the old one nor
                ' raises CollectionChanged, so the panel is not invalidated by this path.
                value._flexiPanel = Me._owner
                Me._innerList(index) = value
            End Set
        End Property

        ''' <summary>
        ''' An out-of-range index throws from the inner list before any item is unlinked.
        ''' </summary>
        Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of TextItem).RemoveAt
            Dim itm As TextItem = Me._innerList(index)
            itm._flexiPanel = Nothing
            Me._innerList.RemoveAt(index)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, itm))
        End Sub

        ''' <summary>
        ''' Links and appends every item, then raises a single Add notification that lists them all.
        ''' </summary>
        Public Sub AddRange(ByVal items() As TextItem)
            For Each itm In items
                itm._flexiPanel = Me._owner
                Me._innerList.Add(itm)
            Next
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, items))
        End Sub

        ''' <summary>
        ''' Adds a text item at (-1, -1), so it fills the whole panel.
        ''' </summary>
        Public Sub Add(ByVal text As String)
            Me.Add(New TextItem(text))
        End Sub

        Public Sub Add(ByVal text As String, ByVal color As Color)
            Me.Add(New TextItem(text) With {.ForeColor = color})
        End Sub

        Public Sub Add(ByVal text As String, ByVal color As Color, ByVal flags As TextFormatFlags)
            Me.Add(New TextItem(text) With {.ForeColor = color, .Flags = flags})
        End Sub

        ''' <summary>
        ''' With x and y the text starts at that point and wraps within the remaining width.
        ''' </summary>
        Public Sub Add(ByVal text As String, ByVal color As Color, ByVal x As Integer, ByVal y As Integer)
            Me.Add(New TextItem(text, x, y) With {.ForeColor = color})
        End Sub

        Public Sub Add(ByVal text As String, ByVal color As Color, ByVal x As Integer, ByVal y As Integer, ByVal font As Font)
            Me.Add(New TextItem(text, x, y) With {.ForeColor = color, .Font = font})
        End Sub

        ''' <summary>
        ''' Case-insensitive lookup that returns the first item whose Key matches, or Nothing; the
        ''' key must not be Nothing.
        ''' </summary>
        Public Function GetByKey([key] As String) As TextItem
            [key] = [key].ToLower
            For Each itm In Me._innerList
                If itm.Key.ToLower = [key] Then
                    Return itm
                End If
            Next
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return "(Collection)"
        End Function

    End Class

    ''' <summary>
    ''' List of image items; its CollectionChanged event makes the panel redraw the cached bitmap
    ''' and invalidate.
    ''' </summary>
    <Serializable>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <Editor(GetType(FlexiPanelItemEditor), GetType(UITypeEditor))>
    Public Class FlexiPanelImageItemCollection
        Implements IEnumerable(Of ImageItem), IList(Of ImageItem), ICollection(Of ImageItem), INotifyCollectionChanged

        Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

        Private owner As FlexiPanel
        Private list As New List(Of ImageItem)

        Public Sub New(ByVal owner As FlexiPanel)
            Me.owner = owner
        End Sub

        Public Sub New()
        End Sub

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ImageItem) Implements IEnumerable(Of ImageItem).GetEnumerator
            Return list.GetEnumerator
        End Function

        ''' <summary>
        ''' The owner link and the notification follow the same pattern as the text collection.
        ''' </summary>
        Public Sub Add(ByVal item As ImageItem) Implements ICollection(Of ImageItem).Add
            item._flexiPanel = Me.owner
            list.Add(item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
        End Sub

        Public Sub Clear() Implements ICollection(Of ImageItem).Clear
            For Each itm In list
                itm._flexiPanel = Nothing
            Next
            list.Clear()
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Sub

        Public Function Contains(ByVal item As ImageItem) As Boolean Implements ICollection(Of ImageItem).Contains
            Return list.Contains(item)
        End Function

        Public Sub CopyTo(ByVal array() As ImageItem, ByVal arrayIndex As Integer) Implements ICollection(Of ImageItem).CopyTo
            list.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ICollection(Of ImageItem).Count
            Get
                Return list.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of ImageItem).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' As with texts, the item is unlinked and the notification is raised even if it was not
        ''' found.
        ''' </summary>
        Public Function Remove(ByVal item As ImageItem) As Boolean Implements ICollection(Of ImageItem).Remove
            item._flexiPanel = Nothing
            Dim removed As Boolean = list.Remove(item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, item))
            Return removed
        End Function

        Public Function IndexOf(ByVal item As ImageItem) As Integer Implements IList(Of ImageItem).IndexOf
            Return list.IndexOf(item)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal item As ImageItem) Implements IList(Of ImageItem).Insert
            item._flexiPanel = Me.owner
            list.Insert(index, item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item))
        End Sub

        Default Public Property Item(ByVal index As Integer) As ImageItem Implements IList(Of ImageItem).Item
            Get
                If index > -1 AndAlso index < list.Count Then
                    Return list(index)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As ImageItem)
                ' Replacing by index raises no notification, so the cached bitmap keeps the old
                ' image until the next Redraw.
                value._flexiPanel = Me.owner
                list(index) = value
            End Set
        End Property

        Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of ImageItem).RemoveAt
            Dim itm As ImageItem = list(index)
            itm._flexiPanel = Nothing
            list.RemoveAt(index)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, itm))
        End Sub

        Public Sub Add(ByVal image As Image)
            Me.Add(New ImageItem(image))
        End Sub

        Public Sub Add(ByVal image As Image, ByVal x As Integer, ByVal y As Integer)
            Me.Add(New ImageItem(image, x, y))
        End Sub

        ''' <summary>
        ''' Location is set to (0, 0) because aligned images compute their position and never read
        ''' it.
        ''' </summary>
        Public Sub Add(ByVal image As Image, ByVal alignment As Alignments)
            Me.Add(New ImageItem(image, 0, 0) With {.Alignment = alignment})
        End Sub

        Public Sub Add(ByVal image As Image, ByVal alignment As Alignments, ByVal padding As Size)
            Me.Add(New ImageItem(image, 0, 0) With {.Alignment = alignment, .Padding = padding})
        End Sub

        ''' <summary>
        ''' One Add notification for the whole batch, which means the panel redraws once.
        ''' </summary>
        Public Sub AddRange(ByVal items() As ImageItem)
            For Each itm In items
                itm._flexiPanel = Me.owner
                list.Add(itm)
            Next
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, items))
        End Sub

        Public Function GetByKey([key] As String) As ImageItem
            [key] = [key].ToLower
            For Each itm In list
                If itm.Key.ToLower = [key] Then
                    Return itm
                End If
            Next
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return "(Collection)"
        End Function

    End Class

    ''' <summary>
    ''' List of border items. The panel does not subscribe to its event, so changes appear on the
    ''' next paint.
    ''' </summary>
    <Serializable>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <Editor(GetType(FlexiPanelItemEditor), GetType(UITypeEditor))>
    Public Class FlexiPanelBorderItemCollection
        Implements IEnumerable(Of BorderItem), IList(Of BorderItem), ICollection(Of BorderItem), INotifyCollectionChanged

        Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

        Private owner As FlexiPanel
        Private list As New List(Of BorderItem)

        Public Sub New(ByVal owner As FlexiPanel)
            Me.owner = owner
        End Sub

        Public Sub New()
        End Sub

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator
        End Function

        Public Function GetEnumerator() As IEnumerator(Of BorderItem) Implements IEnumerable(Of BorderItem).GetEnumerator
            Return list.GetEnumerator
        End Function

        Public Sub Add(ByVal item As BorderItem) Implements ICollection(Of BorderItem).Add
            item._flexiPanel = Me.owner
            list.Add(item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
        End Sub

        Public Sub Clear() Implements ICollection(Of BorderItem).Clear
            For Each itm In list
                itm._flexiPanel = Nothing
            Next
            list.Clear()
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Sub

        Public Function Contains(ByVal item As BorderItem) As Boolean Implements ICollection(Of BorderItem).Contains
            Return list.Contains(item)
        End Function

        Public Sub CopyTo(ByVal array() As BorderItem, ByVal arrayIndex As Integer) Implements ICollection(Of BorderItem).CopyTo
            list.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ICollection(Of BorderItem).Count
            Get
                Return list.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of BorderItem).IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public Function Remove(ByVal item As BorderItem) As Boolean Implements ICollection(Of BorderItem).Remove
            item._flexiPanel = Nothing
            Dim removed As Boolean = list.Remove(item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, item))
            Return removed
        End Function

        Public Function IndexOf(ByVal item As BorderItem) As Integer Implements IList(Of BorderItem).IndexOf
            Return list.IndexOf(item)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal item As BorderItem) Implements IList(Of BorderItem).Insert
            item._flexiPanel = Me.owner
            list.Insert(index, item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item))
        End Sub

        Default Public Property Item(ByVal index As Integer) As BorderItem Implements IList(Of BorderItem).Item
            Get
                If index > -1 AndAlso index < list.Count Then
                    Return list(index)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As BorderItem)
                value._flexiPanel = Me.owner
                list(index) = value
            End Set
        End Property

        Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of BorderItem).RemoveAt
            Dim itm As BorderItem = list(index)
            itm._flexiPanel = Nothing
            list.RemoveAt(index)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, itm))
        End Sub

        ''' <summary>
        ''' Returns the created item so the caller can set Key or Visible on it afterwards.
        ''' </summary>
        Public Function Add(ByVal style As BorderStyles, ByVal sides As BorderSideFlags, ByVal color As Color) As BorderItem
            Dim item As New BorderItem(style, sides, color)
            Me.Add(item)
            Return item
        End Function

        ''' <summary>
        ''' Black is passed explicitly, so flat borders added this way have a pen and draw.
        ''' </summary>
        Public Function Add(ByVal style As BorderStyles, ByVal sides As BorderSideFlags) As BorderItem
            Dim item As New BorderItem(style, sides, Color.Black)
            Me.Add(item)
            Return item
        End Function

        Public Sub AddRange(ByVal items() As BorderItem)
            For Each itm In items
                itm._flexiPanel = Me.owner
                list.Add(itm)
            Next
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, items))
        End Sub

        Public Function GetByKey([key] As String) As BorderItem
            [key] = [key].ToLower
            For Each itm In list
                If itm.Key.ToLower = [key] Then
                    Return itm
                End If
            Next
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return "(Collection)"
        End Function

    End Class

    ''' <summary>
    ''' List of button items that also disposes each item's Button control when the item leaves the
    ''' list; the panel's handler re-lays out the buttons on every change.
    ''' </summary>
    <Serializable>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <Editor(GetType(FlexiPanelItemEditor), GetType(UITypeEditor))>
    Public Class FlexiPanelButtonItemCollection
        Implements IEnumerable(Of ButtonItem), IList(Of ButtonItem), ICollection(Of ButtonItem), INotifyCollectionChanged

        Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

        Private owner As FlexiPanel
        Private list As New List(Of ButtonItem)

        Public Sub New(ByVal owner As FlexiPanel)
            Me.owner = owner
        End Sub

        Public Sub New()
        End Sub

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ButtonItem) Implements IEnumerable(Of ButtonItem).GetEnumerator
            Return list.GetEnumerator
        End Function

        Public Sub Add(ByVal item As ButtonItem) Implements ICollection(Of ButtonItem).Add
            item._flexiPanel = Me.owner
            list.Add(item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
        End Sub

        ''' <summary>
        ''' Each control is unhooked and disposed before the list is emptied, so no orphaned buttons
        ''' remain on the panel.
        ''' </summary>
        Public Sub Clear() Implements ICollection(Of ButtonItem).Clear
            For Each itm In list
                ReleaseButton(itm)
                itm._flexiPanel = Nothing
            Next
            list.Clear()
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Sub

        Public Function Contains(ByVal item As ButtonItem) As Boolean Implements ICollection(Of ButtonItem).Contains
            Return list.Contains(item)
        End Function

        Public Sub CopyTo(ByVal array() As ButtonItem, ByVal arrayIndex As Integer) Implements ICollection(Of ButtonItem).CopyTo
            list.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ICollection(Of ButtonItem).Count
            Get
                Return list.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of ButtonItem).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Only a removed item has its control released; a missing item is still unlinked and still
        ''' causes a notification.
        ''' </summary>
        Public Function Remove(ByVal item As ButtonItem) As Boolean Implements ICollection(Of ButtonItem).Remove
            item._flexiPanel = Nothing
            Dim removed As Boolean = list.Remove(item)
            If removed Then
                ReleaseButton(item)
            End If
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, item))
            Return removed
        End Function

        Public Function IndexOf(ByVal item As ButtonItem) As Integer Implements IList(Of ButtonItem).IndexOf
            Return list.IndexOf(item)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal item As ButtonItem) Implements IList(Of ButtonItem).Insert
            item._flexiPanel = Me.owner
            list.Insert(index, item)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item))
        End Sub

        Default Public Property Item(ByVal index As Integer) As ButtonItem Implements IList(Of ButtonItem).Item
            Get
                If index > -1 AndAlso index < list.Count Then
                    Return list(index)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As ButtonItem)
                value._flexiPanel = Me.owner
                list(index) = value
            End Set
        End Property

        ''' <summary>
        ''' The control is released before removal. The Remove notification then triggers a fresh
        ''' layout of the remaining buttons.
        ''' </summary>
        Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of ButtonItem).RemoveAt
            Dim itm As ButtonItem = list(index)
            itm._flexiPanel = Nothing
            ReleaseButton(itm)
            list.RemoveAt(index)
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, itm))
        End Sub

        ''' <summary>
        ''' Unhooks Click from the owner's handler, disposes the control, and clears the reference
        ''' so a later re-add creates a new one. Disposing a child control also removes it from its
        ''' parent's Controls.
        ''' </summary>
        Private Sub ReleaseButton(ByVal itm As ButtonItem)
            If itm._button IsNot Nothing Then
                ' Unhooking needs the owner to build the same delegate; without an owner the
                ' handler is left attached, but the control is disposed anyway.
                If itm._isEventsHooked AndAlso Me.owner IsNot Nothing Then
                    RemoveHandler itm._button.Click, AddressOf Me.owner.ButtonClicked
                End If
                itm._isEventsHooked = False
                itm._button.Dispose()
                itm._button = Nothing
            End If
        End Sub

        Public Sub Add(ByVal text As String, key As String)
            Me.Add(New ButtonItem(text, key))
        End Sub

        Public Sub Add(ByVal text As String, key As String, ByVal isAccept As Boolean)
            Me.Add(New ButtonItem(text, key, isAccept))
        End Sub

        Public Sub Add(ByVal text As String, key As String, ByVal isAccept As Boolean, ByVal isCancel As Boolean)
            Me.Add(New ButtonItem(text, key, isAccept, isCancel))
        End Sub

        ''' <summary>
        ''' Links all items and raises one notification; the control for each item is created on the
        ''' resulting RecalculateButtons pass.
        ''' </summary>
        Public Sub AddRange(ByVal items() As ButtonItem)
            For Each itm In items
                itm._flexiPanel = Me.owner
                list.Add(itm)
            Next
            RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, items))
        End Sub

        Public Function GetByKey([key] As String) As ButtonItem
            [key] = [key].ToLower
            For Each itm In list
                If itm.Key.ToLower = [key] Then
                    Return itm
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing for an unknown key. A known key requires the item's control to exist
        ''' already, so RecalculateButtons must have run while the item was visible.
        ''' </summary>
        Public Function PerformClick(ByVal key As String) As ButtonItem
            Dim item As ButtonItem = Me.GetByKey(key)
            If item Is Nothing Then
                Return Nothing
            Else
                item.Button.PerformClick()
                Return item
            End If
        End Function

        Public Overrides Function ToString() As String
            Return "(Collection)"
        End Function

    End Class

#End Region

#Region " FlexiPanelActionList "

    ''' <summary>
    ''' Smart-tag action list offering style presets. Each preset runs inside BeginUpdate and
    ''' EndUpdate and sets panel properties through property descriptors, so the designer records
    ''' them as normal property changes.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class FlexiPanelActionList
        Inherits DesignerActionList

#Region " Fields "

        Private _flexiPanel As FlexiPanel
        Private _designerService As DesignerActionUIService

#End Region

        ''' <summary>
        ''' AutoShow makes the designer open this smart-tag panel automatically.
        ''' </summary>
        Public Sub New(ByVal component As IComponent)
            MyBase.New(component)

            Me._flexiPanel = DirectCast(component, FlexiPanel)
            Me._designerService = CType(Me.GetService(GetType(DesignerActionUIService)), DesignerActionUIService)
            Me.AutoShow = True
        End Sub

#Region "Properties"

        <Editor(GetType(FlexiPanel), GetType(UITypeEditor))>
        Public Property FlexiPanel() As FlexiPanel
            Get
                Return Me._flexiPanel
            End Get
            Set(ByVal value As FlexiPanel)
                Me.SetControlProperty("FlexiPanel", value)
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Setting through a PropertyDescriptor, rather than assigning directly, raises component
        ''' change notifications so the designer persists the value and can undo it.
        ''' </summary>
        Private Sub SetControlProperty(ByVal property_name As String, ByVal value As Object)
            TypeDescriptor.GetProperties(Me._flexiPanel)(property_name).SetValue(Me._flexiPanel, value)
        End Sub

        ''' <summary>
        ''' Throws ArgumentException when the panel exposes no property with that name, so a
        ''' misspelled name fails loudly instead of being ignored.
        ''' </summary>
        Private Function GetPropertyByName(ByVal propName As String) As PropertyDescriptor
            Dim prop As PropertyDescriptor = Nothing

            prop = TypeDescriptor.GetProperties(Me.FlexiPanel)(propName)
            If (prop Is Nothing) Then
                Throw New ArgumentException("Invalid property.", propName)
            Else
                Return prop
            End If
        End Function

#End Region

        ''' <summary>
        ''' Each method item names a private Sub by string and the designer finds it by reflection,
        ''' so renaming a preset method without changing the string here breaks that entry. Header
        ''' items group entries by the category string.
        ''' </summary>
        Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
            Return New DesignerActionItemCollection() From {
                New DesignerActionHeaderItem("Header", "Header"),
                New DesignerActionMethodItem(Me, "PresetStyle_HeaderVista", "Vista Style", "Header", False),
                New DesignerActionMethodItem(Me, "PresetStyle_HeaderMSE", "MSE Style", "Header", False),
                New DesignerActionMethodItem(Me, "PresetStyle_HeaderVellaZa1", "VellaZa Style 1", "Header", False),
                New DesignerActionMethodItem(Me, "PresetStyle_HeaderVellaZa2", "VellaZa Style 2", "Header", False),
                New DesignerActionHeaderItem("Other", "Other"),
                New DesignerActionMethodItem(Me, "PresetStyle_BackgroundGradient", "VellaZa Gradient", "Other", False),
                New DesignerActionMethodItem(Me, "PresetStyle_BannerInformation", "Banner Information", "Other", False),
                New DesignerActionMethodItem(Me, "PresetStyle_BannerMSE", "Banner MSE", "Other", False),
                New DesignerActionHeaderItem("Footer", "Footer"),
                New DesignerActionMethodItem(Me, "PresetStyle_FooterVellaZa", "VellaZa Style", "Footer", False)
            }
        End Function

        ''' <summary>
        ''' Windows Vista style header
        ''' - Dock: top, height 54
        ''' - Borders: 3D etched, bottom
        ''' - Texts: bold title at (50, 9), body at (60, 29)
        ''' - Images: document image at (14, 11)
        ''' - Background angle: 0, highlight: white at alpha 215, position 6
        ''' </summary>
        ''' <remarks>
        '''   Results in a Windows Vista like SaveFileDialog window header.
        ''' </remarks>
        Private Sub PresetStyle_HeaderVista()

            ' Set FlexiPanel instance
            Me.FlexiPanel.BeginUpdate()

            ' Any exception from the rename is discarded, so the rest of the preset still applies.
            Try

                ' Name
                If Me.FlexiPanel.Name.StartsWith("FlexiPanel") _
                OrElse Me.FlexiPanel.Name = "graFooter" _
                Then
                    ' Renames only panels that still have a default-style name or the footer name,
                    ' so a name the user chose is kept.
                    Me.GetPropertyByName("Name").SetValue(Me.FlexiPanel, "graHeader")
                End If

            Catch Ex As Exception

            End Try

            ' Texts
            If Me.FlexiPanel._texts.GetByKey("_caption") IsNot Nothing Then
                ' The banner caption is removed because this layout uses separate title and body
                ' items.
                Me.FlexiPanel._texts.Remove(Me.FlexiPanel._texts.GetByKey("_caption"))
            End If
            ' Buttons
            Me.FlexiPanel._buttons.Clear()

            ' Properties
            Me.GetPropertyByName("Height").SetValue(Me.FlexiPanel, 54)
            ' While frozen, these setters only store values; EndUpdate applies the size and dock
            ' in one pass.
            Me.GetPropertyByName("Dock").SetValue(Me.FlexiPanel, DockStyle.Top)

            ' Borders
            Dim border As BorderItem = Me.FlexiPanel._borders.GetByKey("_headerfooter")
            ' Looking the border up by key means running a preset repeatedly updates one border
            ' instead of stacking duplicates.
            If border Is Nothing Then
                border = New BorderItem() With {.Key = "_headerfooter"}
            End If
            border.Style = BorderStyles.TDEtched
            border.Sides = BorderSideFlags.Bottom
            If Not Me.FlexiPanel._borders.Contains(border) Then
                Me.FlexiPanel._borders.Add(border)
            End If

            ' Texts
            ' - header
            Dim header As TextItem = Me.FlexiPanel._texts.GetByKey("_header")
            If header Is Nothing Then
                ' The bold 12 point font is built from the panel font's family and applied only
                ' when a new title is created; an existing title keeps its own text and font and
                ' is only moved.
                header = New TextItem("Title") With {.Key = "_header", .Font = New Font(Me.FlexiPanel.Font.Name, 12, FontStyle.Bold)}
            End If
            header.Location = New Point(50, 9)
            If Not Me.FlexiPanel._texts.Contains(header) Then
                ' The collection event only invalidates here; the text is drawn after EndUpdate.
                Me.FlexiPanel._texts.Add(header)
            End If
            ' - body
            Dim body As TextItem = Me.FlexiPanel._texts.GetByKey("_body")
            If body Is Nothing Then
                body = New TextItem("Body") With {.Key = "_body"}
            End If
            body.Location = New Point(60, 29)
            If Not Me.FlexiPanel._texts.Contains(body) Then
                Me.FlexiPanel._texts.Add(body)
            End If

            ' Images
            Dim image As ImageItem = Me.FlexiPanel._images.GetByKey("_header")
            If image Is Nothing Then
                image = New ImageItem(My.Resources.document_edit, 14, 11) With {.Key = "_header"}
            End If
            If Not Me.FlexiPanel._images.Contains(image) Then
                ' Adding fires the image handler, whose Redraw returns early while frozen;
                ' EndUpdate paints the image into the bitmap.
                Me.FlexiPanel._images.Add(image)
            End If

            ' Other
            Me.GetPropertyByName("BackgroundAngle").SetValue(Me.FlexiPanel, 0.0!)
            ' White at alpha 215, so the highlight band shows most of its white over the gradient.
            Me.GetPropertyByName("HighlightColor").SetValue(Me.FlexiPanel, Color.FromArgb(215, Color.White))
            Me.GetPropertyByName("HighlightPosition").SetValue(Me.FlexiPanel, 6)

            ' Reset FlexiPanel instance
            Me.FlexiPanel.EndUpdate()

        End Sub

        ''' <summary>
        ''' MSE style header
        ''' - Dock: top, height 54
        ''' - Borders: 3D etched, bottom
        ''' - Texts: bold title at (50, 9), body at (60, 29)
        ''' - Images: document image at (14, 11)
        ''' - Background angle: 90, highlight: white at alpha 92, position 6
        ''' </summary>
        ''' <remarks>
        '''   Results in a Microsoft Exchange 2007 like Default Home header.
        ''' </remarks>
        Private Sub PresetStyle_HeaderMSE()

            ' Set FlexiPanel instance
            Me.FlexiPanel.BeginUpdate()

            ' Same rename guard as the other header presets; exceptions are discarded.
            Try

                ' Name
                If Me.FlexiPanel.Name.StartsWith("FlexiPanel") _
                OrElse Me.FlexiPanel.Name = "graFooter" _
                Then
                    Me.GetPropertyByName("Name").SetValue(Me.FlexiPanel, "graHeader")
                End If

            Catch Ex As Exception

            End Try

            ' Texts
            If Me.FlexiPanel._texts.GetByKey("_caption") IsNot Nothing Then
                Me.FlexiPanel._texts.Remove(Me.FlexiPanel._texts.GetByKey("_caption"))
            End If
            ' Buttons
            Me.FlexiPanel._buttons.Clear()

            ' Properties
            Me.GetPropertyByName("Height").SetValue(Me.FlexiPanel, 54)
            ' Docking to the top after setting the height keeps the 54 pixel height while the
            ' width follows the parent.
            Me.GetPropertyByName("Dock").SetValue(Me.FlexiPanel, DockStyle.Top)

            ' Borders
            Dim border As BorderItem = Me.FlexiPanel._borders.GetByKey("_headerfooter")
            If border Is Nothing Then
                border = New BorderItem() With {.Key = "_headerfooter"}
            End If
            ' The style and sides are reapplied even when the border already exists, so any
            ' earlier banner or footer edges are replaced by a bottom etch.
            border.Style = BorderStyles.TDEtched
            border.Sides = BorderSideFlags.Bottom
            If Not Me.FlexiPanel._borders.Contains(border) Then
                Me.FlexiPanel._borders.Add(border)
            End If

            ' Texts
            ' - header
            Dim header As TextItem = Me.FlexiPanel._texts.GetByKey("_header")
            If header Is Nothing Then
                header = New TextItem("Title") With {.Key = "_header", .Font = New Font(Me.FlexiPanel.Font.Name, 12, FontStyle.Bold)}
            End If
            ' Existing title and body items are moved to the standard positions but keep their
            ' text.
            header.Location = New Point(50, 9)
            If Not Me.FlexiPanel._texts.Contains(header) Then
                Me.FlexiPanel._texts.Add(header)
            End If
            ' - body
            Dim body As TextItem = Me.FlexiPanel._texts.GetByKey("_body")
            If body Is Nothing Then
                body = New TextItem("Body") With {.Key = "_body"}
            End If
            body.Location = New Point(60, 29)
            If Not Me.FlexiPanel._texts.Contains(body) Then
                Me.FlexiPanel._texts.Add(body)
            End If

            ' Images
            Dim image As ImageItem = Me.FlexiPanel._images.GetByKey("_header")
            If image Is Nothing Then
                image = New ImageItem(My.Resources.document_edit, 14, 11) With {.Key = "_header"}
            End If
            If Not Me.FlexiPanel._images.Contains(image) Then
                Me.FlexiPanel._images.Add(image)
            End If

            ' Other
            Me.GetPropertyByName("BackgroundAngle").SetValue(Me.FlexiPanel, 90.0!)
            ' A fainter highlight than the first header preset, at alpha 92.
            Me.GetPropertyByName("HighlightColor").SetValue(Me.FlexiPanel, Color.FromArgb(92, Color.White))
            Me.GetPropertyByName("HighlightPosition").SetValue(Me.FlexiPanel, 6)

            ' Reset FlexiPanel instance
            Me.FlexiPanel.EndUpdate()

        End Sub

        ''' <summary>
        ''' VellaZa 1 style header
        ''' - Dock: top, height 54
        ''' - Borders: 3D etched, bottom
        ''' - Texts: bold title at (50, 9), body at (60, 29)
        ''' - Images: document image at (14, 11)
        ''' - Background angle: 90, blend: (230,230,230) to white, highlight: empty
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PresetStyle_HeaderVellaZa1()

            ' Set FlexiPanel instance
            Me.FlexiPanel.BeginUpdate()

            ' Renaming failures are discarded, as in the other presets.
            Try

                ' Name
                If Me.FlexiPanel.Name.StartsWith("FlexiPanel") _
                OrElse Me.FlexiPanel.Name = "graFooter" _
                Then
                    Me.GetPropertyByName("Name").SetValue(Me.FlexiPanel, "graHeader")
                End If

            Catch Ex As Exception

            End Try

            ' Texts
            If Me.FlexiPanel._texts.GetByKey("_caption") IsNot Nothing Then
                Me.FlexiPanel._texts.Remove(Me.FlexiPanel._texts.GetByKey("_caption"))
            End If
            ' Buttons
            Me.FlexiPanel._buttons.Clear()

            ' Properties
            Me.GetPropertyByName("Height").SetValue(Me.FlexiPanel, 54)
            Me.GetPropertyByName("Dock").SetValue(Me.FlexiPanel, DockStyle.Top)

            ' Borders
            Dim border As BorderItem = Me.FlexiPanel._borders.GetByKey("_headerfooter")
            If border Is Nothing Then
                border = New BorderItem() With {.Key = "_headerfooter"}
            End If
            border.Style = BorderStyles.TDEtched
            border.Sides = BorderSideFlags.Bottom
            If Not Me.FlexiPanel._borders.Contains(border) Then
                Me.FlexiPanel._borders.Add(border)
            End If

            ' Texts
            ' - header
            Dim header As TextItem = Me.FlexiPanel._texts.GetByKey("_header")
            If header Is Nothing Then
                header = New TextItem("Title") With {.Key = "_header", .Font = New Font(Me.FlexiPanel.Font.Name, 12, FontStyle.Bold)}
            End If
            header.Location = New Point(50, 9)
            If Not Me.FlexiPanel._texts.Contains(header) Then
                Me.FlexiPanel._texts.Add(header)
            End If
            ' - body
            Dim body As TextItem = Me.FlexiPanel._texts.GetByKey("_body")
            If body Is Nothing Then
                body = New TextItem("Body") With {.Key = "_body"}
            End If
            body.Location = New Point(60, 29)
            If Not Me.FlexiPanel._texts.Contains(body) Then
                Me.FlexiPanel._texts.Add(body)
            End If

            ' Images
            Dim image As ImageItem = Me.FlexiPanel._images.GetByKey("_header")
            If image Is Nothing Then
                image = New ImageItem(My.Resources.document_edit, 14, 11) With {.Key = "_header"}
            End If
            If Not Me.FlexiPanel._images.Contains(image) Then
                Me.FlexiPanel._images.Add(image)
            End If

            ' Other
            Dim CB As New Drawing2D.ColorBlend(2)
            CB.Colors = New Color() { _
                Color.FromArgb(230, 230, 230), _
                Color.White _
            }
            CB.Positions = New Single() {0!, 1!}
            ' Angle 90 with these stops shades from grey at the top to white at the bottom.
            Me.GetPropertyByName("BackgroundAngle").SetValue(Me.FlexiPanel, 90.0!)
            Me.GetPropertyByName("BackgroundBlend").SetValue(Me.FlexiPanel, CB)
            ' Empty disables the highlight brush and fill, leaving only the gradient.
            Me.GetPropertyByName("HighlightColor").SetValue(Me.FlexiPanel, Color.Empty)

            ' Reset FlexiPanel instance
            Me.FlexiPanel.EndUpdate()

        End Sub

        ''' <summary>
        ''' VellaZa 2 style header
        ''' - Dock: top, height 54
        ''' - Borders: 3D etched, bottom
        ''' - Texts: bold title at (50, 9), body at (60, 29)
        ''' - Images: document image at (14, 11)
        ''' - Background angle: 90, blend: white to (230,230,230), highlight: empty
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PresetStyle_HeaderVellaZa2()

            ' Set FlexiPanel instance
            Me.FlexiPanel.BeginUpdate()

            ' Exceptions from renaming are swallowed so the preset continues.
            Try

                ' Name
                If Me.FlexiPanel.Name.StartsWith("FlexiPanel") _
                OrElse Me.FlexiPanel.Name = "graFooter" _
                Then
                    Me.GetPropertyByName("Name").SetValue(Me.FlexiPanel, "graHeader")
                End If

            Catch Ex As Exception

            End Try

            ' Texts
            If Me.FlexiPanel._texts.GetByKey("_caption") IsNot Nothing Then
                Me.FlexiPanel._texts.Remove(Me.FlexiPanel._texts.GetByKey("_caption"))
            End If
            ' Buttons
            Me.FlexiPanel._buttons.Clear()

            ' Properties
            Me.GetPropertyByName("Height").SetValue(Me.FlexiPanel, 54)
            Me.GetPropertyByName("Dock").SetValue(Me.FlexiPanel, DockStyle.Top)

            ' Borders
            Dim border As BorderItem = Me.FlexiPanel._borders.GetByKey("_headerfooter")
            If border Is Nothing Then
                border = New BorderItem() With {.Key = "_headerfooter"}
            End If
            border.Style = BorderStyles.TDEtched
            border.Sides = BorderSideFlags.Bottom
            If Not Me.FlexiPanel._borders.Contains(border) Then
                Me.FlexiPanel._borders.Add(border)
            End If

            ' Texts
            ' - header
            Dim header As TextItem = Me.FlexiPanel._texts.GetByKey("_header")
            If header Is Nothing Then
                header = New TextItem("Title") With {.Key = "_header", .Font = New Font(Me.FlexiPanel.Font.Name, 12, FontStyle.Bold)}
            End If
            header.Location = New Point(50, 9)
            If Not Me.FlexiPanel._texts.Contains(header) Then
                Me.FlexiPanel._texts.Add(header)
            End If
            ' - body
            Dim body As TextItem = Me.FlexiPanel._texts.GetByKey("_body")
            If body Is Nothing Then
                body = New TextItem("Body") With {.Key = "_body"}
            End If
            body.Location = New Point(60, 29)
            If Not Me.FlexiPanel._texts.Contains(body) Then
                Me.FlexiPanel._texts.Add(body)
            End If

            ' Images
            Dim image As ImageItem = Me.FlexiPanel._images.GetByKey("_header")
            If image Is Nothing Then
                image = New ImageItem(My.Resources.document_edit, 14, 11) With {.Key = "_header"}
            End If
            If Not Me.FlexiPanel._images.Contains(image) Then
                Me.FlexiPanel._images.Add(image)
            End If

            ' Other
            Dim CB As New Drawing2D.ColorBlend(2)
            ' The reverse of the first blend preset: white at the top fading to grey at the
            ' bottom.
            CB.Colors = New Color() { _
                Color.White, _
                Color.FromArgb(230, 230, 230) _
            }
            CB.Positions = New Single() {0!, 1!}
            Me.GetPropertyByName("BackgroundAngle").SetValue(Me.FlexiPanel, 90.0!)
            Me.GetPropertyByName("BackgroundBlend").SetValue(Me.FlexiPanel, CB)
            Me.GetPropertyByName("HighlightColor").SetValue(Me.FlexiPanel, Color.Empty)

            ' Reset FlexiPanel instance
            Me.FlexiPanel.EndUpdate()

        End Sub

        ''' <summary>
        ''' Background gradient
        ''' - Dock: fill
        ''' - Buttons, texts, images and borders: cleared
        ''' - Background angle: 90, blend: white to (230,230,230), highlight: empty
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PresetStyle_BackgroundGradient()

            ' Set FlexiPanel instance
            Me.FlexiPanel.BeginUpdate()

            ' Header, footer and default names are all renamed to the background name; any failure
            ' is ignored.
            Try

                ' Name
                If Me.FlexiPanel.Name.StartsWith("FlexiPanel") _
                OrElse Me.FlexiPanel.Name = "graHeader" _
                OrElse Me.FlexiPanel.Name = "graFooter" _
                Then
                    Me.GetPropertyByName("Name").SetValue(Me.FlexiPanel, "graBackground")
                End If

            Catch Ex As Exception

            End Try

            ' Buttons and texts
            Me.FlexiPanel._buttons.Clear()
            ' Clearing unlinks every text item; the image and border clears that follow do the
            ' same for theirs, leaving a bare gradient.
            Me.FlexiPanel._texts.Clear()
            ' Images
            Me.FlexiPanel._images.Clear()
            ' Borders
            Me.FlexiPanel._borders.Clear()

            ' Properties
            Me.GetPropertyByName("Dock").SetValue(Me.FlexiPanel, DockStyle.Fill)

            ' Borders
            Dim border As BorderItem = Me.FlexiPanel._borders.GetByKey("_headerfooter")
            If border IsNot Nothing Then
                Me.FlexiPanel.Borders.Remove(border)
            End If

            ' Other
            Dim CB As New Drawing2D.ColorBlend(2)
            CB.Colors = New Color() { _
                Color.White, _
                Color.FromArgb(230, 230, 230) _
            }
            CB.Positions = New Single() {0!, 1!}
            ' White at the top to grey at the bottom, with no highlight.
            Me.GetPropertyByName("BackgroundAngle").SetValue(Me.FlexiPanel, 90.0!)
            Me.GetPropertyByName("BackgroundBlend").SetValue(Me.FlexiPanel, CB)
            Me.GetPropertyByName("HighlightColor").SetValue(Me.FlexiPanel, Color.Empty)

            ' Reset FlexiPanel instance
            Me.FlexiPanel.EndUpdate()

        End Sub

        ''' <summary>
        ''' Information banner
        ''' - Dock: none
        ''' - Size: 255, 27
        ''' - Borders: flat solid, top and bottom, scroll bar colour
        ''' - Background angle: 0, blend: back colour, info colour, back colour at 0.0, 0.5, 1.0
        ''' - Texts: grey caption at centre
        ''' - Images: none
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PresetStyle_BannerInformation()

            ' Set FlexiPanel instance
            Me.FlexiPanel.BeginUpdate()

            ' Renaming failures are ignored, as in the other presets.
            Try

                ' Name
                If Me.FlexiPanel.Name.StartsWith("FlexiPanel") _
                OrElse Me.FlexiPanel.Name = "graHeader" _
                OrElse Me.FlexiPanel.Name = "graFooter" _
                Then
                    Me.GetPropertyByName("Name").SetValue(Me.FlexiPanel, "graBanner")
                End If

            Catch Ex As Exception

            End Try

            ' Buttons
            Me.FlexiPanel._buttons.Clear()

            ' Images
            Me.FlexiPanel._images.Clear()

            ' Texts
            ' - header
            If Me.FlexiPanel._texts.GetByKey("_header") IsNot Nothing Then
                ' Header title and body are removed by key; other user text items stay.
                Me.FlexiPanel._texts.Remove(Me.FlexiPanel._texts.GetByKey("_header"))
            End If
            ' - body
            If Me.FlexiPanel._texts.GetByKey("_body") IsNot Nothing Then
                Me.FlexiPanel._texts.Remove(Me.FlexiPanel._texts.GetByKey("_body"))
            End If
            ' - caption
            Dim caption As TextItem = Me.FlexiPanel._texts.GetByKey("_caption")
            If caption Is Nothing Then
                caption = New TextItem("Caption Text") With {.Key = "_caption"}
            End If
            ' (-1, -1) with the centring flags centres the caption within the whole display
            ' rectangle.
            caption.Location = New Point(-1, -1)
            caption.Flags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak
            caption.ForeColor = SystemColors.GrayText
            If Not Me.FlexiPanel._texts.Contains(caption) Then
                Me.FlexiPanel._texts.Add(caption)
            End If

            ' Properties
            Me.GetPropertyByName("Dock").SetValue(Me.FlexiPanel, DockStyle.None)
            ' Dock is cleared first, otherwise the fixed 255x27 size would be overridden by
            ' docking.
            Me.GetPropertyByName("Size").SetValue(Me.FlexiPanel, New Size(255, 27))

            ' Borders
            Dim border As BorderItem = Me.FlexiPanel._borders.GetByKey("_headerfooter")
            If border Is Nothing Then
                border = New BorderItem() With {.Key = "_headerfooter"}
            End If
            border.Style = BorderStyles.FlatSolid
            border.Sides = BorderSideFlags.Top Or BorderSideFlags.Bottom
            ' Setting Color creates the pen. Top and bottom only is not the four-side mask, so
            ' RedrawBorders draws these as pen lines.
            border.Color = SystemColors.ScrollBar
            If Not Me.FlexiPanel._borders.Contains(border) Then
                Me.FlexiPanel._borders.Add(border)
            End If

            ' Other
            Dim CB As New Drawing2D.ColorBlend(2)
            ' Three stops on a two-slot blend: the panel's back colour at both ends and the info
            ' colour at the midpoint. With angle 0 the info colour peaks across the horizontal
            ' centre.
            CB.Colors = New Color() { _
                Me.FlexiPanel.BackColor, _
                SystemColors.Info, _
                Me.FlexiPanel.BackColor _
            }
            ' The positions match the three colours one for one, which the brush requires.
            CB.Positions = New Single() {0.0!, 0.5!, 1.0!}
            Me.GetPropertyByName("BackgroundAngle").SetValue(Me.FlexiPanel, 0.0!)
            Me.GetPropertyByName("BackgroundBlend").SetValue(Me.FlexiPanel, CB)
            Me.GetPropertyByName("HighlightColor").SetValue(Me.FlexiPanel, Color.Empty)

            ' Reset FlexiPanel instance
            Me.FlexiPanel.EndUpdate()

        End Sub

        ''' <summary>
        ''' MSE banner
        ''' - Dock: none
        ''' - Size: 255, 27
        ''' - Borders: flat solid, top and bottom
        ''' - Background angle: 90, highlight: white at alpha 210, position 0
        ''' - Texts: grey caption at centre
        ''' - Images: none
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PresetStyle_BannerMSE()

            ' Set FlexiPanel instance
            Me.FlexiPanel.BeginUpdate()

            ' The same rename rule as the other banner preset, with failures discarded.
            Try

                ' Name
                If Me.FlexiPanel.Name.StartsWith("FlexiPanel") _
                OrElse Me.FlexiPanel.Name = "graHeader" _
                OrElse Me.FlexiPanel.Name = "graFooter" _
                Then
                    Me.GetPropertyByName("Name").SetValue(Me.FlexiPanel, "graBanner")
                End If

            Catch Ex As Exception

            End Try

            ' Buttons
            Me.FlexiPanel._buttons.Clear()

            ' Images
            Me.FlexiPanel._images.Clear()

            ' Texts
            ' - header
            If Me.FlexiPanel._texts.GetByKey("_header") IsNot Nothing Then
                Me.FlexiPanel._texts.Remove(Me.FlexiPanel._texts.GetByKey("_header"))
            End If
            ' - body
            If Me.FlexiPanel._texts.GetByKey("_body") IsNot Nothing Then
                Me.FlexiPanel._texts.Remove(Me.FlexiPanel._texts.GetByKey("_body"))
            End If
            ' - caption
            Dim caption As TextItem = Me.FlexiPanel._texts.GetByKey("_caption")
            If caption Is Nothing Then
                caption = New TextItem("Caption Text") With {.Key = "_caption"}
            End If
            caption.Location = New Point(-1, -1)
            caption.Flags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak
            caption.ForeColor = SystemColors.GrayText
            If Not Me.FlexiPanel._texts.Contains(caption) Then
                Me.FlexiPanel._texts.Add(caption)
            End If

            ' Borders
            Dim border As BorderItem = Me.FlexiPanel._borders.GetByKey("_headerfooter")
            If border Is Nothing Then
                border = New BorderItem() With {.Key = "_headerfooter"}
            End If
            ' No colour is set here. A border reused from an earlier preset keeps its pen, while a
            ' new one has none, and the flat line path draws only when a pen exists.
            border.Style = BorderStyles.FlatSolid
            border.Sides = BorderSideFlags.Top Or BorderSideFlags.Bottom
            If Not Me.FlexiPanel._borders.Contains(border) Then
                Me.FlexiPanel._borders.Add(border)
            End If

            ' Properties
            Me.GetPropertyByName("Dock").SetValue(Me.FlexiPanel, DockStyle.None)
            Me.GetPropertyByName("Size").SetValue(Me.FlexiPanel, New Size(255, 27))

            ' Other
            Me.GetPropertyByName("BackgroundAngle").SetValue(Me.FlexiPanel, 90.0!)
            ' White at alpha 210 over the top half.
            Me.GetPropertyByName("HighlightColor").SetValue(Me.FlexiPanel, Color.FromArgb(210, Color.White))
            ' Position 0 makes both the highlight gradient and the fill exactly half the height;
            ' for a 27 pixel banner both use 13 rows.
            Me.GetPropertyByName("HighlightPosition").SetValue(Me.FlexiPanel, 0)

            ' Reset FlexiPanel instance
            Me.FlexiPanel.EndUpdate()

        End Sub

        ''' <summary>
        ''' VellaZa style footer
        ''' - Dock: bottom, height 37
        ''' - Texts and images: cleared
        ''' - Borders: 3D etched, top
        ''' - Buttons: Save (accept) and Cancel (cancel)
        ''' - Background angle: 90, blend: (230,230,230) to white, highlight: empty
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PresetStyle_FooterVellaZa()

            ' Set FlexiPanel instance
            Me.FlexiPanel.BeginUpdate()

            ' Any of the other preset names is turned into the footer name; exceptions are
            ' ignored.
            Try

                ' Name
                If Me.FlexiPanel.Name.StartsWith("FlexiPanel") _
                OrElse Me.FlexiPanel.Name = "graHeader" _
                OrElse Me.FlexiPanel.Name = "graBackground" _
                OrElse Me.FlexiPanel.Name = "graBanner" _
                Then
                    Me.GetPropertyByName("Name").SetValue(Me.FlexiPanel, "graFooter")
                End If

            Catch Ex As Exception

            End Try

            ' Images
            Me.FlexiPanel._images.Clear()

            ' Texts
            Me.FlexiPanel._texts.Clear()

            ' Properties
            Me.GetPropertyByName("Height").SetValue(Me.FlexiPanel, 37)
            ' Bottom docking with a 37 pixel height leaves room for buttons placed 8 pixels from
            ' the top.
            Me.GetPropertyByName("Dock").SetValue(Me.FlexiPanel, DockStyle.Bottom)

            ' Borders
            Dim border As BorderItem = Me.FlexiPanel._borders.GetByKey("_headerfooter")
            If border Is Nothing Then
                border = New BorderItem() With {.Key = "_headerfooter"}
            End If
            border.Style = BorderStyles.TDEtched
            ' Reusing the shared border key flips a header's bottom etch to a top etch rather than
            ' adding a second border.
            border.Sides = BorderSideFlags.Top
            If Not Me.FlexiPanel._borders.Contains(border) Then
                Me.FlexiPanel._borders.Add(border)
            End If

            ' Buttons
            Dim save As ButtonItem = Me.FlexiPanel.Buttons.GetByKey("_save")
            ' The buttons are added only when missing, and each Add runs RecalculateButtons at
            ' once, outside the freeze. Save is added before Cancel, so the backward layout puts
            ' Cancel rightmost with Save to its left.
            If save Is Nothing Then
                save = New ButtonItem("Save", "_save", True)
                Me.FlexiPanel.Buttons.Add(save)
            End If
            Dim cancel As ButtonItem = Me.FlexiPanel.Buttons.GetByKey("_cancel")
            If cancel Is Nothing Then
                cancel = New ButtonItem("Cancel", "_cancel", False, True)
                Me.FlexiPanel.Buttons.Add(cancel)
            End If

            ' Other
            Dim CB As New Drawing2D.ColorBlend(2)
            CB.Colors = New Color() { _
                Color.FromArgb(230, 230, 230), _
                Color.White _
            }
            CB.Positions = New Single() {0!, 1!}
            ' Grey at the top to white at the bottom, the reverse of the second header preset.
            Me.GetPropertyByName("BackgroundAngle").SetValue(Me.FlexiPanel, 90.0!)
            Me.GetPropertyByName("BackgroundBlend").SetValue(Me.FlexiPanel, CB)
            Me.GetPropertyByName("HighlightColor").SetValue(Me.FlexiPanel, Color.Empty)

            ' Reset FlexiPanel instance
            Me.FlexiPanel.EndUpdate()

        End Sub

    End Class

#End Region

#Region " FlexiPanelDesigner "

    ''' <summary>
    ''' Container designer, so controls can be dropped onto the panel at design time; it also
    ''' supplies the preset action list.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Class FlexiPanelDesigner
        Inherits ParentControlDesigner

#Region " Fields "

        Private lists As DesignerActionListCollection

#End Region

#Region " Properties "

        Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
            Get
                ' The list is built once per designer and cached for later requests.
                If lists Is Nothing Then
                    lists = New DesignerActionListCollection()

                    lists.Add(New FlexiPanelActionList(Me.Component))
                End If

                Return lists
            End Get
        End Property

#End Region

    End Class

#End Region

#Region " Editors "

    ''' <summary>
    ''' Modal editor that shows the background form for the current value. It always returns the
    ''' base EditValue result, which is the value passed in, so any change must be made to that
    ''' object by the form.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
    Public Class FlexiPanelBackgroundEditor
        Inherits UITypeEditor

        ' Uses FullTrust permission to create the form for the property editor.

        ' This member is used to exchange data between the editor and the Properties window.
        Public _editorService As IWindowsFormsEditorService

        ' Indicates whether the UITypeEditor provides a form-based (modal) dialog,
        ' drop-down dialog, or no UI outside of the Properties window.
        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            ' Without a context, for example outside a property grid, no editing UI is offered.
            If (context Is Nothing) Then
                Return UITypeEditorEditStyle.None
            End If
            Return UITypeEditorEditStyle.Modal
        End Function

        ' Displays the UI for value selection.
        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' With no context or provider, the base implementation handles the value.
            If ((context Is Nothing) OrElse (provider Is Nothing)) Then
                Return MyBase.EditValue(provider, value)
            End If
            Me._editorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            ' Without the editor service no dialog can be shown, so the value is passed through
            ' unchanged.
            If Me._editorService Is Nothing Then
                Return MyBase.EditValue(context, provider, value)
            End If

            If (Me._editorService IsNot Nothing) AndAlso (value IsNot Nothing) Then

                ' Display the custom form with the current instance.
                Using f As New FlexiPanelBackgroundForm(value, Me._editorService)
                    Me._editorService.ShowDialog(f)
                End Using

            End If

            Return MyBase.EditValue(context, provider, value)
        End Function
    End Class

    ''' <summary>
    ''' Modal editor for the item collections. It returns a new collection from the form only when
    ''' the dialog ends with OK and the value is a text or image collection; in every other case it
    ''' returns the original value.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
    Public Class FlexiPanelItemEditor
        Inherits UITypeEditor

        ' Uses FullTrust permission to create the form for the property editor.

        ' This member is used to exchange data between the editor and the Properties window.
        Public _editorService As IWindowsFormsEditorService

        ' Indicates whether the UITypeEditor provides a form-based (modal) dialog,
        ' drop-down dialog, or no UI outside of the Properties window.
        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            ' No context means no dialog is offered.
            If (context Is Nothing) Then
                Return UITypeEditorEditStyle.None
            End If
            Return UITypeEditorEditStyle.Modal
        End Function

        ' Displays the UI for value selection.
        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            If ((context Is Nothing) OrElse (provider Is Nothing)) Then
                Return MyBase.EditValue(provider, value)
            End If
            ' The service obtained here is passed to the form so it can close the dialog itself.
            Me._editorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If Me._editorService Is Nothing Then
                Return MyBase.EditValue(context, provider, value)
            End If

            If (Me._editorService IsNot Nothing) AndAlso (value IsNot Nothing) Then

                ' Display the custom form with the current instance.
                Using f As New FlexiPanelItemForm(value, Me._editorService)
                    ' Only OK returns a new text or image collection. Anything else falls
                    ' through and returns the original value.
                    If Me._editorService.ShowDialog(f) = DialogResult.OK Then
                        ' The type of the incoming value decides which of the form's collections
                        ' becomes the new property value.
                        If TypeOf value Is FlexiPanelTextItemCollection Then
                            Return f.TextItemCollection
                        ElseIf TypeOf value Is FlexiPanelImageItemCollection Then
                            Return f.ImageItemCollection
                        End If
                    End If
                End Using

            End If

            Return MyBase.EditValue(context, provider, value)
        End Function
    End Class

#End Region

#Region "Enumerations"

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <XmlType("Controls.FlexiPanel." & NameOf(Alignments))>
    Public Enum Alignments
        ''' <summary>
        ''' Hide makes RedrawImages skip the image; text drawing ignores Alignment.
        ''' </summary>
        Hide
        ''' <summary>
        ''' None places an image at its Location minus Padding instead of aligning it to the panel.
        ''' </summary>
        None
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleRight
        MiddleCenter
        BottomLeft
        BottomCenter
        BottomRight
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <XmlType("Controls.FlexiPanel." & NameOf(BackgroundModes))>
    Public Enum BackgroundModes
        ''' <summary>
        ''' None clears to BackColor, Default builds a gradient from blend and angle, and Custom
        ''' fills with the supplied brush.
        ''' </summary>
        None
        [Default]
        Custom
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <XmlType("Controls.FlexiPanel." & NameOf(Biases))>
    Public Enum Biases
        ''' <summary>
        ''' Default keeps whatever quality settings the Graphics object already has.
        ''' </summary>
        [Default]
        Speed
        Quality
    End Enum

    ' Border3DSide compatible flags
    <Flags>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <XmlType("Controls.FlexiPanel." & NameOf(BorderSideFlags))>
    Public Enum BorderSideFlags
        ''' <summary>
        ''' Each flag has the same bit value as the matching Border3DSide member, but the Sides
        ''' setter still maps them one by one.
        ''' </summary>
        Left = 1
        Top = 2
        Right = 4
        Bottom = 8
        ''' <summary>
        ''' All four bits together; the Sides setter checks this combination first.
        ''' </summary>
        All = Left Or Top Or Right Or Bottom
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <XmlType("FlexiPanel.BorderStyles")>
    Public Enum BorderStyles
        None                        ' No border

        FlatDashed                  ' Flat, single specified color, dashed
        FlatDotted                  ' Flat, single specified color, dotted
        FlatInset                   ' Flat, single specified color, inset
        FlatOutset                  ' Flat, single specified color, outset
        FlatSolid                   ' Flat, single specified color, solid

        ''' <summary>
        ''' The 3D members start at a separate value so they never share a number with the flat
        ''' ones; the Style setter maps each member by name, not by its value.
        ''' </summary>
        TDAdjust = 8192             ' 3D: Adjust
        TDBump                      ' 3D: Bump
        TDEtched                    ' 3D: Etched
        TDRaised                    ' 3D: Raised
        TDRaisedInner               ' 3D: Raised - Inner
        TDRaisedOuter               ' 3D: Raised - Outer
        TDSunken                    ' 3D: Sunken
        TDSunkenInner               ' 3D: Sunken - Inner
        TDSunkenOuter               ' 3D: Sunken - Outer
    End Enum

    <EditorBrowsable(EditorBrowsableState.Advanced)>
    <XmlType("Controls.FlexiPanel." & NameOf(PanelStyles))>
    Public Enum PanelStyles
        None
        Custom
        Vista
    End Enum

#End Region

End Class
