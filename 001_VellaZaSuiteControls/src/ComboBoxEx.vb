' Defines an owner-drawn, non-editable drop-down list whose entries are either rich items or
' separators that cannot be selected. Rich items carry an image, text, a right-aligned subtitle,
' link styling, colors, a key and attached data. Callers fill the nested ComboBoxExItemCollection,
' and its CollectionChanged event copies each add, insert, remove and clear into the base ComboBox
' list. That keeps the base list's indices in line with the collection that MeasureItem and
' OnDrawItem read. OnPaint draws the closed box from a hover, pressed or disabled state kept by
' the mouse, drop-down and enabled handlers. The selection handler reverts any separator selection
' and reports each new item together with the last one reported.
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles
Imports System.Xml.Serialization
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty.StringEmptyExtensions
Imports RECT = VellaZa.Suite.Controls.Utility.Win32.Structures.RECT

<System.ComponentModel.DefaultProperty("CueBanner")>
<System.ComponentModel.DefaultEvent("SelectedItemChanged")>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.ComboBox))>
<XmlType("VellaZa.Suite.Controls.ComboBoxEx")>
Partial Public Class ComboBoxEx
	Inherits ComboBox

#Region " PrivateVariables "

#Region " Win32 Functions "

	Private Declare Sub SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer)

	Private Const SWP_NOZORDER As Integer = &H4
	Private Const SWP_NOACTIVATE As Integer = &H10
	Private Const SWP_FRAMECHANGED As Integer = &H20 '  The frame changed: send WM_NCCALCSIZE
	Private Const SWP_NOOWNERZORDER As Integer = &H200 '  Don't do owner Z ordering

	Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer

#End Region

	Private initialDropDownWidth As Integer
	''' <summary>
	''' Width in pixels of the gradient rectangles built by CreateBackgroundBrush and
	''' CreateHighlightBrush. It starts at DropDownWidth in the constructor and is set to 300 by
	''' UpdateDropDownWidth.
	''' </summary>
	Private largestItemWidth As Integer
	''' <summary>
	''' Font that OnPaint uses for the drop-down glyph when the themed drop-down button is not
	''' drawn.
	''' </summary>
	Private segoeUiSymbol As Font
	Private _hwndDropDown As Integer = 0
	''' <summary>
	''' Brushes shared by every OnDrawItem call: lgbBackground fills each entry's bounds and
	''' lgbHighlight covers selected entries. Their Create methods dispose and replace them, so no
	''' other code should keep a reference to an old brush.
	''' </summary>
	Private lgbBackground As LinearGradientBrush
	Private lgbHighlight As LinearGradientBrush
	''' <summary>
	''' Visual state read by OnPaint. The mouse, drop-down and EnabledChanged handlers below move it
	''' between Normal, Hot, Pressed and Disabled.
	''' </summary>
	Private _controlState As ComboBoxState
	''' <summary>
	''' The item list that callers work with. The base ComboBox list only mirrors it, and
	''' ComboBoxExItemCollectionChanged keeps the two in step.
	''' </summary>
	Private _items As ComboBoxExItemCollection
	Private _isItemSelected As Boolean
	''' <summary>
	''' While not (0,0), MeasureItem gives every non-separator entry a height of this Height plus 2,
	''' so the default 16x16 gives 18-pixel rows whatever the font.
	''' </summary>
	Private _imageSize As Size
	Private _indentWidth As Integer
	Private _backColor As Color = SystemColors.Control
	Private _borderMetro As MetroBorders = MetroBorders.DisplayAlways
	Private _dropDownBackStartColor As Color = SystemColors.Window
	Private _dropDownBackEndColor As Color = SystemColors.Window
	Private _highlightStyle As HighlightStyleFlag = HighlightStyleFlag.Normal
	Private _highlightStartColor As Color = SystemColors.Highlight
	Private _highlightEndColor As Color = SystemColors.Highlight
	''' <summary>
	''' When not Color.Empty, this replaces each item's HighlightColor as the text color of the
	''' selected entry.
	''' </summary>
	Private _highlightOverrideColor As Color = Color.Empty
	Private _draw3D As Boolean = True
	Private _comboBoxStyle As ComboBoxStyles = ComboBoxStyles.Normal
	''' <summary>
	''' Gray hint text that OnPaint draws only while nothing is selected and the control is enabled.
	''' </summary>
	Private _cueBanner As String = ""
	''' <summary>
	''' Per-instance bitmap behind TransparentImage, recreated whenever ImageSize no longer matches
	''' it.
	''' </summary>
	Private _emptyImage As Bitmap
	''' <summary>
	''' One bitmap shared by all instances through GetTransparentImageBySize; only the most recently
	''' requested size is kept.
	''' </summary>
	Private Shared lastTransparentImage As Bitmap

#End Region

#Region " Events "

	Public Delegate Sub SelectedItemChangedEventHandler(ByVal sender As Object, ByVal e As SelectedItemChangedEventArgs)

	''' <summary>
	''' Raised by ComboBoxEx_SelectedValueChanged for each new non-separator selection, but not for
	''' the revert that follows picking a separator.
	''' </summary>
	Public Event SelectedItemChanged As SelectedItemChangedEventHandler

	''' <summary>
	''' Last item reported through SelectedItemChanged. A separator selection reverts to it, and it
	''' is forgotten when that item is removed or the list is cleared.
	''' </summary>
	Private previouslySelectedItem As ComboBoxExItem
	''' <summary>
	''' Set just before a separator selection is reverted, so the SelectedValueChanged raised by the
	''' revert does not raise SelectedItemChanged a second time.
	''' </summary>
	Private disregardThisSelectionEvent As Boolean

	''' <summary>
	''' Delegates matching SelectItemByData and ComboBoxExItemCollectionChanged, so each can re-run
	''' itself on the UI thread through Control.Invoke.
	''' </summary>
	Private Delegate Function SelectItemByDataDelegate(ByVal data As Object, ByVal selectIndexIfNotFound As Integer) As Boolean
	Private Delegate Sub ComboBoxExItemCollectionChangedDelegate(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

#End Region

#Region " Constructor "

	Public Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		SetStyle(ControlStyles.AllPaintingInWmPaint Or
				 ControlStyles.UserPaint Or
				 ControlStyles.OptimizedDoubleBuffer Or
				 ControlStyles.ResizeRedraw Or
				 ControlStyles.SupportsTransparentBackColor, True)
		' OwnerDrawVariable makes the base list raise MeasureItem for each entry, so separators
		' and items can have different heights.
		DrawMode = DrawMode.OwnerDrawVariable
		' DropDownList leaves no editable text box, and ComboBoxEx_DropDownStyleChanged puts this
		' value back whenever it changes.
		DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		_items = New ComboBoxExItemCollection
		_imageSize = New Size(16, 16)
		BackColor = Color.White
		' If the symbol font cannot be created, the control's own Font is used, so OnPaint always
		' has a font for the glyph.
		Try
			segoeUiSymbol = New Font("Segoe UI Symbol", 12, FontStyle.Regular)
		Catch ex As Exception
			segoeUiSymbol = Font
		End Try
		' DropDownWidth is captured before the brushes are built, so largestItemWidth is already
		' set for their gradient rectangles.
		initialDropDownWidth = DropDownWidth
		largestItemWidth = initialDropDownWidth
		DropDownHeight = 300
		CreateBackgroundBrush()
		CreateHighlightBrush()
		' Attached last: from here on, every change to Items is copied into the base ComboBox
		' list.
		AddHandler _items.CollectionChanged, AddressOf ComboBoxExItemCollectionChanged
	End Sub

#End Region

#Region " Overridden Functions "

	''' <summary>
	''' Draws one entry of the open list, or the edit portion of the closed box. e.Index comes from
	''' the base list but is looked up in _items, so both lists must hold entries in the same order.
	''' The collection indexer returns Nothing for index -1, so an empty edit area matches neither
	''' type test and falls to the final Else, which only draws the focus rectangle.
	''' </summary>
	Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
		' Every entry, separators included, first gets the drop-down background gradient.
		e.Graphics.FillRectangle(lgbBackground, e.Bounds)
		If TypeOf (_items.Item(e.Index)) Is ComboBoxExItemSeparator Then
			Dim itemSeparator As ComboBoxExItemSeparator = CType(_items.Item(e.Index), ComboBoxExItemSeparator)
			' Separators are drawn only inside the open list; in the edit portion (ComboBoxEdit)
			' only the background is painted.
			If (e.State And DrawItemState.ComboBoxEdit) <> DrawItemState.ComboBoxEdit Then
				' Separator content runs left to right from x 3: the image centered vertically,
				' then the text, then the line starting where the text ended.
				Dim positionX As Integer = 3
				If itemSeparator.Image IsNot Nothing Then
					e.Graphics.DrawImage(itemSeparator.Image, positionX, e.Bounds.Top + e.Bounds.Height \ 2 - itemSeparator.Image.Height \ 2, itemSeparator.Image.Width, itemSeparator.Image.Height)
					positionX += itemSeparator.Image.Width + 1
				End If

				If itemSeparator.Text IsNot Nothing Then
					TextRenderer.DrawText(e.Graphics, itemSeparator.Text, Font, New Point(positionX, e.Bounds.Top + 2), itemSeparator.ForeColorText)
					positionX += TextRenderer.MeasureText(itemSeparator.Text, Font).Width + 1
				End If

				' The line sits one pixel below the vertical middle and stops 7 pixels short of
				' the right edge. For example, bounds with top 40, height 8 and width 200 give a
				' line at y 45 running from positionX to x 193.
				If Not itemSeparator.SuppressLine Then e.Graphics.DrawLine(itemSeparator.ForeColorPen, positionX, e.Bounds.Top + e.Bounds.Height \ 2 + 1, e.Bounds.Width - 7, e.Bounds.Top + e.Bounds.Height \ 2 + 1)
			End If
			' Returns early, so separators get no focus rectangle.
			MyBase.OnDrawItem(e)
			Return
		ElseIf TypeOf (_items.Item(e.Index)) Is ComboBoxExItem Then

			Dim item As ComboBoxExItem = CType(_items.Item(e.Index), ComboBoxExItem)
			' Each item starts at its own IndentWidth (default 2). The control's IndentWidth is
			' added later, and only to the text of items without an image.
			Dim positionX As Integer = item.IndentWidth
			' Position
			Dim positionY As Integer = e.Bounds.Top + 2
			' Selected rows are covered with the highlight brush on top of the background.
			If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then e.Graphics.FillRectangle(lgbHighlight, e.Bounds)
			If e.Index > -1 AndAlso e.Index < _items.Count Then
				If item.Image IsNot Nothing Then
					Dim yOffset As Integer = 0
					' In the edit portion of the closed box, the image is shifted 3 pixels to the
					' right.
					If (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then
						positionX += 3
					End If

					e.Graphics.DrawImage(item.Image, positionX, e.Bounds.Top + e.Bounds.Height \ 2 - item.Image.Height \ 2 + yOffset, item.Image.Width, item.Image.Height)
					positionX += item.Image.Width + 1
				End If
				If item.Text.IsNotEmpty() Then
					Dim textSize As Size = TextRenderer.MeasureText(item.Text, Font)
					If (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then positionY -= 1
					' Without an image, the text moves right by the control's IndentWidth plus 2.
					' For example, item IndentWidth 2 and control IndentWidth 16 put the text at x
					' 20.
					If item.Image Is Nothing Then positionX += _indentWidth + 2
					' Selected text uses HighlightOverrideColor when it is set, otherwise the
					' item's HighlightColor. Links are underlined in both states and drawn in blue
					' only when not selected.
					If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
						If Not item.IsLink Then
							TextRenderer.DrawText(e.Graphics, item.Text, Font, New Point(positionX, positionY), If(_highlightOverrideColor.Equals(Color.Empty), item.HighlightColor, _highlightOverrideColor))
						Else
							' A new underlined Font is built each time a link is drawn.
							TextRenderer.DrawText(e.Graphics, item.Text, New Font(Font, FontStyle.Underline), New Point(positionX, positionY), If(_highlightOverrideColor.Equals(Color.Empty), item.HighlightColor, _highlightOverrideColor))
						End If
					Else

						If Not item.IsLink Then
							' An item ForeColor of Color.Empty falls back to the control's
							' ForeColor.
							TextRenderer.DrawText(e.Graphics, item.Text, Font, New Point(positionX, positionY), If(item.ForeColor.Equals(Color.Empty), ForeColor, item.ForeColor))
						Else
							TextRenderer.DrawText(e.Graphics, item.Text, New Font(Font, FontStyle.Underline), New Point(positionX, positionY), Color.Blue)
						End If
					End If
				End If
				' The subtitle is right-aligned: its x is the bounds width minus its measured
				' width minus 2, so a 40-pixel subtitle in a 200-pixel row starts at x 158. It
				' shares positionY with the main text.
				If item.TextSubtitle.IsNotEmpty Then
					Dim textSize As Size = TextRenderer.MeasureText(item.TextSubtitle, Font)
					If (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then positionY -= 1
					If item.Image Is Nothing Then positionX += _indentWidth + 2
					' When selected, the subtitle uses the item's HighlightColor only if
					' TextSubtitleForeColor is not Empty; otherwise it keeps
					' TextSubtitleForeColor.
					If (e.State And DrawItemState.Selected) = DrawItemState.Selected AndAlso Not item.TextSubtitleForeColor.Equals(Color.Empty) Then
						TextRenderer.DrawText(e.Graphics, item.TextSubtitle, Font, New Point(e.Bounds.Width - textSize.Width - 2, positionY), item.HighlightColor)
					Else
						TextRenderer.DrawText(e.Graphics, item.TextSubtitle, Font, New Point(e.Bounds.Width - textSize.Width - 2, positionY), item.TextSubtitleForeColor)
					End If
				End If
			End If
		Else
			' Reached for index -1, or for any entry that is neither a separator nor a
			' ComboBoxExItem.
			e.DrawFocusRectangle()
			MyBase.OnDrawItem(e)
			Return
		End If
		e.DrawFocusRectangle()
		MyBase.OnDrawItem(e)
	End Sub

	''' <summary>
	''' Paints the closed control in three steps: a background chosen by ComboBoxStyle, then the
	''' drop-down button or glyph, then either the selected item's image and text or the cue banner.
	''' It runs only while UserPaint is on, which Draw3D switches.
	''' </summary>
	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		' One pixel larger than the control on every side, so the outermost ring of the button
		' drawing is clipped.
		Dim paintBounds As New Rectangle(-1, -1, Width + 2, Height + 2)
		If ComboBoxStyle = ComboBoxStyles.Normal Then
			' The cast maps by underlying value. ComboBoxState and PushButtonState number Normal,
			' Hot, Pressed and Disabled the same way.
			ButtonRenderer.DrawButton(e.Graphics, paintBounds, CType(_controlState, PushButtonState))
		Else ' ComboBoxStyle = ComboBoxStyles.Metro
			e.Graphics.Clear(Color.White)
			' In Metro style the one-pixel border is always drawn, unless BorderMetro is
			' DisplayOnHover, in which case it appears only while the state is Hot. It is dark
			' when enabled and light when disabled.
			If _borderMetro = MetroBorders.DisplayAlways OrElse (_borderMetro = MetroBorders.DisplayOnHover AndAlso _controlState = ComboBoxState.Hot) Then e.Graphics.DrawRectangle(If(Enabled, SystemPens.ControlDarkDark, SystemPens.Control), 0, 0, Width - 1, Height - 1)
		End If

		' When visual styles are available in Normal style, the themed drop-down button fills the
		' right 19 pixels. Otherwise, and always in Metro style, a segoeUiSymbol glyph is drawn
		' near the right edge, darker while the control is hovered.
		If _comboBoxStyle = ComboBoxStyles.Normal AndAlso ComboBoxRenderer.IsSupported Then
			Dim rect As New Rectangle(ClientRectangle.X + ClientRectangle.Width - 19, ClientRectangle.Y, 19, ClientRectangle.Height)
			ComboBoxRenderer.DrawDropDownButton(e.Graphics, rect, _controlState)
		Else
			TextRenderer.DrawText(e.Graphics, ChrW(&HE011), segoeUiSymbol, New Point(Width - 23, -1), If(_controlState = ComboBoxState.Hot, SystemColors.ControlText, SystemColors.ControlDarkDark))
		End If

		If SelectedItem IsNot Nothing Then
			If TypeOf SelectedItem Is ComboBoxExItem Then
				Dim ci As ComboBoxExItem = DirectCast(SelectedItem, ComboBoxExItem)
				Dim positionX As Integer = 4
				If ci.Image IsNot Nothing Then
					If _controlState = ComboBoxState.Disabled Then
						' In the disabled state a greyscale copy of the image is drawn.
						e.Graphics.DrawImage(Utility.Image.GreyscaleImage(ci.Image, 0.25F), 4, 3, ci.Image.Width, ci.Image.Height)
					Else
						e.Graphics.DrawImage(ci.Image, 4, 3, ci.Image.Width, ci.Image.Height)
					End If
					positionX += ci.Image.Width + 1
				End If
				If ci.Text.IsNotEmpty Then
					' The text fills the space after the image and leaves room for the drop-down
					' button. For example, Width 121, Height 21 and a 16-pixel image give
					' positionX 21 and bounds (22, 4, 82, 13); the text is drawn on one line with
					' an ellipsis.
					Dim textBounds As New Rectangle(positionX + 1, 4, paintBounds.Width - positionX - 6 - 14, paintBounds.Height - paintBounds.Top - 11)
					If _controlState <> ComboBoxState.Disabled Then
						TextRenderer.DrawText(e.Graphics, ci.Text, Font, textBounds, ci.ForeColor, TextFormatFlags.WordEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter)
					Else
						TextRenderer.DrawText(e.Graphics, ci.Text, Font, textBounds, SystemColors.GrayText, TextFormatFlags.WordEllipsis Or TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter)
					End If
				End If
			End If
		Else
			' The cue banner appears only with no selection and only while the control is enabled.
			If _cueBanner.IsNotEmpty AndAlso _controlState <> ComboBoxState.Disabled Then TextRenderer.DrawText(e.Graphics, _cueBanner, Font, New Point(4, 4), SystemColors.GrayText)
		End If

		MyBase.OnPaint(e)
	End Sub

#End Region

#Region " PublicProperties "

	''' <summary>
	''' Hides the base Items so callers add entries through ComboBoxExItemCollection, whose change
	''' events keep the base list in step.
	''' </summary>
	<Category(""), Description(""), Browsable(False)>
	Public Shadows ReadOnly Property Items As ComboBoxExItemCollection
		Get
			Return _items
		End Get
	End Property

	''' <summary>
	''' Passes the value to the base property and repaints, so OnPaint shows the new selection at
	''' once.
	''' </summary>
	<Category(""), DefaultValue(GetType(Object), Nothing), Description(""), Browsable(False)>
	Public Shadows Property SelectedItem As Object
		Get
			Return MyBase.SelectedItem
		End Get
		Set(ByVal value As Object)
			MyBase.SelectedItem = value
			Invalidate()
		End Set
	End Property

	''' <summary>
	''' Returns the Data attached to the selected entry, or Nothing when nothing is selected. The
	''' selection is cast to ComboBoxExItem; separators do not stay selected because
	''' ComboBoxEx_SelectedValueChanged reverts them.
	''' </summary>
	<Category(""), DefaultValue(GetType(Object), Nothing), Description(""), Browsable(False)>
	Public ReadOnly Property SelectedItemData As Object
		Get
			If MyBase.SelectedItem Is Nothing Then Return Nothing
			Return CType(MyBase.SelectedItem, ComboBoxExItem).Data
		End Get
	End Property

	''' <summary>
	''' Passes the value to the base index and repaints; -1 clears the selection.
	''' </summary>
	<Category(""), DefaultValue(-1), Description(""), Browsable(False)>
	Public Shadows Property SelectedIndex As Integer
		Get
			Return MyBase.SelectedIndex
		End Get
		Set(ByVal value As Integer)
			MyBase.SelectedIndex = value
			Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(False), Description(""), Browsable(False)>
	Public ReadOnly Property IsItemSelected As Boolean
		Get
			Return SelectedItem IsNot Nothing
		End Get
	End Property

	''' <summary>
	''' Read by MeasureItem for row heights and by TransparentImage for the bitmap size.
	''' </summary>
	<Category("Appearance"), DefaultValue(GetType(Size), "16,16"), Description(""), Browsable(True)>
	Public Property ImageSize As Size
		Get
			Return _imageSize
		End Get
		Set(ByVal value As Size)
			_imageSize = value
		End Set
	End Property

	''' <summary>
	''' Read by OnDrawItem as an extra left offset for the text of items that have no image.
	''' </summary>
	<Category("Appearance"), DefaultValue(0), Description(""), Browsable(True)>
	Public Property IndentWidth As Integer
		Get
			Return _indentWidth
		End Get
		Set(ByVal value As Integer)
			_indentWidth = value
		End Set
	End Property

	''' <summary>
	''' Stored in a field of its own rather than passed to the base control, and the control
	''' repaints on each change. The ComboBoxStyle setter reads it to swap the system Control color
	''' for white.
	''' </summary>
	<Category(""), DefaultValue(GetType(Color), "Control"), Description(""), Browsable(True)>
	Public Overrides Property BackColor As Color
		Get
			Return _backColor
		End Get
		Set(ByVal value As Color)
			_backColor = value
			Invalidate()
		End Set
	End Property

	<Category(""), Description(""), Browsable(True), DefaultValue(GetType(MetroBorders), "DisplayAlways")>
	Public Property BorderMetro As MetroBorders
		Get
			Return _borderMetro
		End Get
		Set(ByVal value As MetroBorders)
			_borderMetro = value
			Invalidate()
		End Set
	End Property

	''' <summary>
	''' Changing either drop-down color rebuilds lgbBackground, the gradient that OnDrawItem paints
	''' under each entry.
	''' </summary>
	<Category("Appearance"), DefaultValue(GetType(Color), "Window"), Description(""), Browsable(True)>
	Public Property DropDownBackStartColor As Color
		Get
			Return _dropDownBackStartColor
		End Get
		Set(ByVal value As Color)
			_dropDownBackStartColor = value
			CreateBackgroundBrush()
		End Set
	End Property

	<Category("Appearance"), DefaultValue(GetType(Color), "Window"), Description(""), Browsable(True)>
	Public Property DropDownBackEndColor As Color
		Get
			Return _dropDownBackEndColor
		End Get
		Set(ByVal value As Color)
			_dropDownBackEndColor = value
			CreateBackgroundBrush()
		End Set
	End Property

	''' <summary>
	''' Rebuilds lgbHighlight. Normal uses the two highlight colors, while Vista uses a fixed
	''' four-color blend.
	''' </summary>
	<Category("Appearance"), DefaultValue(GetType(HighlightStyleFlag), "Normal"), Description(""), Browsable(True)>
	Public Property HighlightStyle As HighlightStyleFlag
		Get
			Return _highlightStyle
		End Get
		Set(ByVal value As HighlightStyleFlag)
			_highlightStyle = value
			CreateHighlightBrush()
		End Set
	End Property

	<Category("Appearance"), DefaultValue(GetType(Color), "Highlight"), Description(""), Browsable(True)>
	Public Property HighlightStartColor As Color
		Get
			Return _highlightStartColor
		End Get
		Set(ByVal value As Color)
			_highlightStartColor = value
			CreateHighlightBrush()
		End Set
	End Property

	<Category("Appearance"), DefaultValue(GetType(Color), "Highlight"), Description(""), Browsable(True)>
	Public Property HighlightEndColor As Color
		Get
			Return _highlightEndColor
		End Get
		Set(ByVal value As Color)
			_highlightEndColor = value
			CreateHighlightBrush()
		End Set
	End Property

	''' <summary>
	''' Read each time a selected entry is drawn, so a change shows the next time the list draws.
	''' </summary>
	<Category(""), DefaultValue(GetType(Color), "Empty"), Description(""), Browsable(True)>
	Public Property HighlightOverrideColor As Color
		Get
			Return _highlightOverrideColor
		End Get
		Set(ByVal value As Color)
			_highlightOverrideColor = value
		End Set
	End Property

	<Category("Appearance"), DefaultValue(True), Description(""), Browsable(True)>
	Public Property Draw3D As Boolean
		Get
			Return _draw3D
		End Get
		Set(ByVal value As Boolean)
			_draw3D = value
			' With UserPaint off, the native control paints the closed box and OnPaint no longer
			' runs.
			SetStyle(ControlStyles.UserPaint, _draw3D)
			Invalidate()
		End Set
	End Property

	<Category(""), Description(""), Browsable(True), DefaultValue(GetType(ComboBoxStyles), "Normal")>
	Public Property ComboBoxStyle As ComboBoxStyles
		Get
			Return _comboBoxStyle
		End Get
		Set(ByVal value As ComboBoxStyles)
			_comboBoxStyle = value
			' A BackColor still at the system Control color is switched to white whenever the
			' style is set.
			If BackColor.Equals(SystemColors.Control) Then BackColor = Color.White
			Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(""), Description(""), Browsable(True)>
	Public Property CueBanner As String
		Get
			Return _cueBanner
		End Get
		Set(ByVal value As String)
			_cueBanner = value
			' Repaints only when no item is selected, the only time OnPaint shows the banner.
			If MyBase.SelectedItem Is Nothing Then Invalidate()
		End Set
	End Property

	''' <summary>
	''' Returns a blank 32-bit premultiplied bitmap the size of ImageSize. The same object is
	''' returned while ImageSize is unchanged; when the size changes, the old bitmap is disposed and
	''' a new one is made.
	''' </summary>
	<Browsable(False)>
	Public ReadOnly Property TransparentImage As Bitmap
		Get
			' A bitmap cannot have a zero width or height, so that case is rejected before any
			' bitmap is created.
			If _imageSize.Width = 0 OrElse _imageSize.Height = 0 Then Throw New ArgumentException("ImageSize cannot be equal to zero in its width or height as the size of EmptyImage is derived from it.", "ImageSize")
			If _emptyImage Is Nothing Then
				_emptyImage = New Bitmap(_imageSize.Width, _imageSize.Height, Imaging.PixelFormat.Format32bppPArgb)
			ElseIf _emptyImage.Width <> _imageSize.Width OrElse _emptyImage.Height <> _imageSize.Height Then
				_emptyImage.Dispose()
				_emptyImage = New Bitmap(_imageSize.Width, _imageSize.Height, Imaging.PixelFormat.Format32bppPArgb)
			End If
			Return _emptyImage
		End Get
	End Property

#End Region

#Region " Eventhandlers "

	Private Sub ComboBoxEx_HandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.HandleCreated
		' Runs once the native window exists.
		UpdateDropDownWidth()
	End Sub

	Private Sub ComboBoxEx_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.GotFocus
		Invalidate()
	End Sub

	Private Sub ComboBoxEx_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
		Invalidate()
	End Sub

	Private Sub ComboBoxEx_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.EnabledChanged
		' Reads MyBase.Enabled, so the state follows the control's effective enabled value.
		_controlState = If(MyBase.Enabled, ComboBoxState.Normal, ComboBoxState.Disabled)
		Invalidate()
	End Sub

	Private Sub ComboBoxEx_DropDownStyleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DropDownStyleChanged
		' Puts DropDownList back whatever value was assigned, so the list never becomes editable.
		DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Invalidate()
	End Sub

	Private Sub ComboBoxEx_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
		_controlState = ComboBoxState.Hot
		Invalidate()
	End Sub

	Private Sub ComboBoxEx_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave
		_controlState = ComboBoxState.Normal
		Invalidate()
	End Sub

	Private Sub ComboBoxEx_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
		' Only a left-button press sets Pressed here; opening the list sets it too, in
		' ComboBoxEx_DropDown.
		If e.Button = MouseButtons.Left Then
			_controlState = ComboBoxState.Pressed
			Invalidate()
		End If
	End Sub

	Private Sub ComboBoxEx_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DropDown
		_controlState = ComboBoxState.Pressed
		Invalidate()
	End Sub

	Private Sub ComboBoxEx_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DropDownClosed
		' MousePosition is in screen coordinates, so the display rectangle is converted before the
		' test. The state goes back to Hot if the pointer is still over the control when the list
		' closes.
		If RectangleToScreen(DisplayRectangle).Contains(MousePosition) Then
			_controlState = ComboBoxState.Hot
		Else
			_controlState = ComboBoxState.Normal
		End If

		Invalidate()
	End Sub

	''' <summary>
	''' Keeps a separator from staying selected and raises SelectedItemChanged for real items. If
	''' item A was selected and a separator is picked, the flag is set and A is selected again; the
	''' second SelectedValueChanged caused by that sees the flag, clears it and raises nothing. With
	''' no previous item the selection is cleared instead, and the index check ignores the resulting
	''' -1.
	''' </summary>
	Private Sub ComboBoxEx_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SelectedValueChanged
		If MyBase.SelectedIndex <> -1 Then

			If TypeOf MyBase.SelectedItem Is ComboBoxExItemSeparator Then

				If previouslySelectedItem Is Nothing Then
					MyBase.SelectedItem = Nothing
				Else
					disregardThisSelectionEvent = True
					MyBase.SelectedItem = previouslySelectedItem
				End If
			Else

				If disregardThisSelectionEvent Then
					disregardThisSelectionEvent = False
				Else
					' The event is raised before previouslySelectedItem is updated, so handlers
					' receive the old item as PreviousItem.
					RaiseEvent SelectedItemChanged(Me, New SelectedItemChangedEventArgs(CType(MyBase.SelectedItem, ComboBoxExItem), previouslySelectedItem))
					previouslySelectedItem = CType(MyBase.SelectedItem, ComboBoxExItem)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Sets row heights. A separator is 8 pixels without text, or its text height plus 4 with text.
	''' Other entries use the ImageSize height plus 2 unless ImageSize is (0,0), in which case they
	''' use their text height plus 4. The ImageSize test comes first, so it applies even to items
	''' without images.
	''' </summary>
	Private Sub ComboBoxEx_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles MyBase.MeasureItem
		Dim ci As ComboBoxExBaseItem = _items.Item(e.Index)
		If TypeOf ci Is ComboBoxExItemSeparator Then
			If CType(ci, ComboBoxExItemSeparator).Text.IsEmpty Then
				e.ItemHeight = 8
			Else
				e.ItemHeight = TextRenderer.MeasureText(CType(ci, ComboBoxExItemSeparator).Text, Font).Height + 4
			End If
		ElseIf Not _imageSize.IsEmpty Then
			e.ItemHeight = _imageSize.Height + 2
		Else
			If TypeOf ci Is ComboBoxExItem Then
				e.ItemHeight = TextRenderer.MeasureText(CType(ci, ComboBoxExItem).Text, Font).Height + 4
			End If
		End If
	End Sub

#End Region

#Region " PublicMethods "

	''' <summary>
	''' Returns the first ComboBoxExItem whose Key equals key, skipping separators. It returns
	''' Nothing when there is no match or the list is empty.
	''' </summary>
	Public Function GetItemByKey(ByVal key As String) As ComboBoxExItem
		If _items Is Nothing OrElse _items.Count = 0 Then
			Return Nothing
		Else
			For Each i As ComboBoxExBaseItem In _items
				If i.Key IsNot Nothing AndAlso (TypeOf i Is ComboBoxExItem) AndAlso i.Key = key Then Return CType(i, ComboBoxExItem)
			Next

			Return Nothing
		End If
	End Function

	Public Function GetFirstItem() As ComboBoxExBaseItem
		If Me.Items.Count <= 0 Then
			Return Nothing
		Else
			Return Me.Items.Item(0)
		End If
	End Function

	Public Function GetLastItem() As ComboBoxExBaseItem
		If Me.Items.Count <= 0 Then
			Return Nothing
		Else
			Return Me.Items.Item(Me.Items.Count - 1)
		End If
	End Function

	''' <summary>
	''' Throws for a size that is not positive. Otherwise it returns the shared cached bitmap when
	''' its size matches, or replaces the cache with a new bitmap of the requested size, so
	''' consecutive calls with one size return the same object.
	''' </summary>
	Public Shared Function GetTransparentImageBySize(ByVal width As Integer, ByVal height As Integer) As Bitmap
		If width <= 0 Then
			Throw New ArgumentOutOfRangeException("width", "Width needs to be a positive integer.")
		ElseIf height <= 0 Then
			Throw New ArgumentOutOfRangeException("height", "Height needs to be a positive integer.")
		End If

		If lastTransparentImage Is Nothing OrElse lastTransparentImage.Width <> width OrElse lastTransparentImage.Height <> height Then lastTransparentImage = New Bitmap(width, height, Imaging.PixelFormat.Format32bppPArgb)

		Return lastTransparentImage
	End Function

	''' <summary>
	''' Selects index 0, or clears the selection when the list is empty. A separator at index 0 is
	''' reverted by the selection handler.
	''' </summary>
	Public Sub SelectFirstItem()
		If Items.Count > 0 Then
			SelectedIndex = 0
		Else
			SelectedIndex = -1
		End If
	End Sub

	Public Sub SelectLastItem()
		If Items.Count > 0 Then
			SelectedIndex = Items.Count - 1
		Else
			SelectedIndex = -1
		End If
	End Sub

	''' <summary>
	''' Matches only ComboBoxExItem text, ignoring case through ToLowerInvariant, and selects the
	''' first match. If none matches, it tries defaultText the same way; if that also fails, it
	''' clears the selection and returns False. With an empty list, or with both strings empty, it
	''' returns False and leaves the selection as it was.
	''' </summary>
	Public Function SelectItemByText(ByVal text As String, Optional ByVal defaultText As String = "") As Boolean
		If Items.Count = 0 Then
			Return False
		ElseIf text.IsEmpty AndAlso defaultText.IsEmpty Then
			Return False
		Else
			text = text?.ToLowerInvariant
			defaultText = defaultText?.ToLowerInvariant
			For Each bi As ComboBoxExBaseItem In Items
				If TypeOf bi Is ComboBoxExItem AndAlso CType(bi, ComboBoxExItem).Text.ToLowerInvariant = text Then
					SelectedItem = bi
					Return True
				End If
			Next

			If defaultText.IsNotEmpty Then
				For Each bi As ComboBoxExBaseItem In Items
					If TypeOf bi Is ComboBoxExItem AndAlso CType(bi, ComboBoxExItem).Text.ToLowerInvariant = defaultText Then
						SelectedItem = bi
						Return True
					End If
				Next
			End If
			SelectedIndex = -1
			Return False
		End If
	End Function

	''' <summary>
	''' Selects the first entry whose Data equals data, separators included; a matching separator is
	''' then reverted by the selection handler. If nothing matches, it sets SelectedIndex to
	''' selectIndexIfNotFound, whose default -1 clears the selection.
	''' </summary>
	Public Function SelectItemByData(ByVal data As Object, Optional ByVal selectIndexIfNotFound As Integer = -1) As Boolean
		If Items.Count = 0 Then
			Return False
		Else
			If Me.InvokeRequired Then
				' Called off the UI thread, the method re-runs itself there; Invoke waits for that
				' call and hands back its Boolean.
				Dim d As New SelectItemByDataDelegate(AddressOf SelectItemByData)
				Return CType(Me.Invoke(d, New Object() {data, selectIndexIfNotFound}), Boolean)
			Else
				For Each bi As ComboBoxExBaseItem In Items
					If bi.Data IsNot Nothing AndAlso bi.Data.Equals(data) Then
						SelectedItem = bi
						Return True
					End If
				Next
				SelectedIndex = selectIndexIfNotFound
				Return False
			End If
		End If
	End Function

	''' <summary>
	''' Tests for a ComboBoxExItem with this text, ignoring case through ToUpperInvariant;
	''' separators are ignored.
	''' </summary>
	Public Function ContainsItem(ByVal text As String) As Boolean
		If Items.Count = 0 Then
			Return False
		ElseIf text.IsEmpty Then
			Return False
		Else
			text = text?.ToUpperInvariant
			For Each bi As ComboBoxExBaseItem In Items
				If TypeOf bi Is ComboBoxExItem AndAlso CType(bi, ComboBoxExItem).Text.ToUpperInvariant = text Then
					Return True
				End If
			Next
			Return False
		End If
	End Function

	Public Sub RemoveSelected()
		If SelectedIndex >= 0 Then
			' Removing through Items also takes the entry out of the base list, through the change
			' handler.
			Items.Remove(CType(SelectedItem, ComboBoxExBaseItem))
		End If
	End Sub

	''' <summary>
	''' Walks backwards so RemoveAt does not shift entries still to be visited. With Data values 1,
	''' 2, 1 and data 1, it removes index 2 and then index 0 and returns 2. Separators with matching
	''' Data are removed too.
	''' </summary>
	Public Function RemoveItemByData(ByVal data As Object) As Integer
		If data Is Nothing Then
			Throw New ArgumentNullException("data", "data parameter is null (Nothing in Visual Basic).")
		ElseIf Items.Count = 0 Then
			Return 0
		Else
			Dim itemsRemoved As Integer
			For i As Integer = Items.Count - 1 To 0 Step -1
				If Items(i).Data IsNot Nothing AndAlso Items(i).Data.Equals(data) Then
					Items.RemoveAt(i)
					itemsRemoved += 1
				End If
			Next
			Return itemsRemoved
		End If
	End Function

#End Region

#Region " PrivateMethods "

	''' <summary>
	''' Copies each change to _items into the base ComboBox list, first moving to the UI thread when
	''' the change comes from another thread, and then calls UpdateDropDownWidth. Add and AddRange
	''' append; Remove and RemoveAt remove by reference; Clear arrives as Reset.
	''' </summary>
	Private Sub ComboBoxExItemCollectionChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
		If InvokeRequired Then
			Dim ncceda As New ComboBoxExItemCollectionChangedDelegate(AddressOf ComboBoxExItemCollectionChanged)
			Invoke(ncceda, New Object() {sender, e})
		Else
			Select Case e.Action
				Case NotifyCollectionChangedAction.Add
					For Each item As ComboBoxExBaseItem In e.NewItems
						' Insert carries its index; the other adds append.
						If e.NewStartingIndex < 0 Then MyBase.Items.Add(item) Else MyBase.Items.Insert(e.NewStartingIndex, item)
					Next
				Case NotifyCollectionChangedAction.Remove
					If e.OldItems IsNot Nothing Then
						For Each item As ComboBoxExBaseItem In e.OldItems
							' Forgetting a removed item keeps a later separator selection from
							' reverting to an entry that is no longer in the list.
							If previouslySelectedItem Is item Then previouslySelectedItem = Nothing
							MyBase.Items.Remove(item)
						Next
					End If
				Case NotifyCollectionChangedAction.Reset
					' Clear raises Reset without items, so this branch empties the base list and
					' forgets the previous selection.
					If e.NewItems Is Nothing Then
						previouslySelectedItem = Nothing

						MyBase.Items.Clear()
					End If
			End Select

			UpdateDropDownWidth()
		End If
	End Sub

#Region " DrawMethods "

	''' <summary>
	''' Disposes the old brush, then builds a horizontal gradient between the two drop-down colors
	''' spanning largestItemWidth.
	''' </summary>
	Private Sub CreateBackgroundBrush()
		If largestItemWidth = 0 Then largestItemWidth = DropDownWidth
		If lgbBackground IsNot Nothing Then lgbBackground.Dispose()
		lgbBackground = New LinearGradientBrush(New Rectangle(DisplayRectangle.Left, DisplayRectangle.Top, largestItemWidth, DisplayRectangle.Height), _dropDownBackStartColor, _dropDownBackEndColor, LinearGradientMode.Horizontal)
	End Sub

	''' <summary>
	''' In Normal style the brush is a horizontal gradient from HighlightStartColor to
	''' HighlightEndColor across largestItemWidth. In Vista style it is a vertical (90 degree)
	''' gradient over one ItemHeight whose colors come from the ColorBlend, which replaces the Black
	''' end colors given to the constructor.
	''' </summary>
	Private Sub CreateHighlightBrush()
		If largestItemWidth = 0 Then largestItemWidth = DropDownWidth
		If lgbHighlight IsNot Nothing Then lgbHighlight.Dispose()
		If _highlightStyle = HighlightStyleFlag.Normal Then
			lgbHighlight = New LinearGradientBrush(New Rectangle(DisplayRectangle.Left, DisplayRectangle.Top, largestItemWidth, DisplayRectangle.Height), _highlightStartColor, _highlightEndColor, LinearGradientMode.Horizontal)
		Else ' _highlightStyle = HighlightStyleFlag.Vista
			lgbHighlight = New LinearGradientBrush(New Rectangle(0, 0, largestItemWidth, ItemHeight), Color.Black, Color.Black, 90.0F)
			Dim cb As New ColorBlend
			cb.Positions = New Single(3) {}
			With cb
				.Positions(0) = 0.0F '0%
				' Positions 1 and 2 share one fraction, so the color changes sharply there instead
				' of fading, splitting the highlight into an upper band and a lower band.
				.Positions(1) = 38.0F / 100.0F
				.Positions(2) = 38.0F / 100.0F
				.Positions(3) = 1.0F '100%
				.Colors = {Color.FromArgb(227, 244, 252), Color.FromArgb(216, 239, 252), Color.FromArgb(190, 230, 253), Color.FromArgb(166, 217, 244)}
				lgbHighlight.InterpolationColors = cb
			End With
		End If
	End Sub

	Private Sub UpdateDropDownWidth()
		' Called when the handle is created and after every collection change. It sets the
		' gradient width that the next brush rebuild will use.
		largestItemWidth = 300
	End Sub

#End Region

#End Region

#Region " Definitions "

	''' <summary>
	''' Carries the newly selected item and the item last reported before it. PreviousItem is
	''' Nothing for the first selection, or after that item was removed or the list was cleared.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ComboBoxEx.SelectedItemChangedEventArgs")>
	Public Class SelectedItemChangedEventArgs
		Inherits EventArgs

		Public Property NewItem As ComboBoxExItem
		Public Property PreviousItem As ComboBoxExItem

		Public Sub New(ByVal newItem As ComboBoxExItem, ByVal previousItem As ComboBoxExItem)
			Me.NewItem = newItem
			Me.PreviousItem = previousItem
		End Sub

		Sub New()

		End Sub
	End Class

#Region " Collection "

	''' <summary>
	''' List of items and separators that raises CollectionChanged after each change to its inner
	''' list. The owning ComboBoxEx subscribes to it and copies every change into the base list.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ComboBoxEx.ComboBoxExItemCollection")>
	Public Class ComboBoxExItemCollection
		Implements IEnumerable(Of ComboBoxExBaseItem), IList(Of ComboBoxExBaseItem), ICollection(Of ComboBoxExBaseItem), INotifyCollectionChanged

#Region " Constructor "

		Public Sub New()
			list = New List(Of ComboBoxExBaseItem)()
		End Sub

#End Region

#Region " IEnumerable "

		Public Function GetEnumerator() As IEnumerator(Of ComboBoxExBaseItem) Implements IEnumerable(Of ComboBoxExBaseItem).GetEnumerator
			Return list.GetEnumerator()
		End Function
		Public Function GetEnumerator1() As IEnumerator
			Return list.GetEnumerator()
		End Function

		Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return GetEnumerator1()
		End Function

#End Region

#Region " ICollection "

		''' <summary>
		''' Appends and raises Add with only the item, so NewStartingIndex is -1 and the handler
		''' appends to the base list as well. The Add and AddSeparator overloads below follow the
		''' same steps with a newly built entry.
		''' </summary>
		Public Sub Add(ByVal item As ComboBoxExBaseItem) Implements ICollection(Of ComboBoxExBaseItem).Add
			list.Add(item)
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		''' <summary>
		''' Two String arguments bind to Add(text, key) as the more specific overload, so this
		''' overload is chosen only when the first argument is not a String.
		''' </summary>
		Public Sub Add(ByVal data As Object, ByVal text As String)
			list.Add(New ComboBoxExItem(text) With {.Data = data})
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		Public Sub Add(ByVal data As Object, ByVal text As String, ByVal image As Image)
			list.Add(New ComboBoxExItem(text) With {.Image = image, .Data = data})
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		Public Sub Add(ByVal text As String)
			list.Add(New ComboBoxExItem(text))
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		Public Sub Add(ByVal text As String, ByVal key As String)
			list.Add(New ComboBoxExItem(text, key))
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		Public Sub Add(ByVal text As String, ByVal key As String, ByVal image As Image)
			list.Add(New ComboBoxExItem(text, image, key))
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		Public Sub Add(ByVal text As String, ByVal image As Image)
			list.Add(New ComboBoxExItem(text, image))
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		Public Sub Add(ByVal text As String, ByVal image As Image, ByVal foreColor As Color)
			list.Add(New ComboBoxExItem(text, image, foreColor))
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		Public Sub Add(ByVal text As String, ByVal image As Image, ByVal foreColor As Color, ByVal data As Object)
			list.Add(New ComboBoxExItem(text, image, foreColor, data))
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		''' <summary>
		''' The separator constructors used here all assign ForeColor, so the pen for the line
		''' exists before the separator is drawn.
		''' </summary>
		Public Sub [AddSeparator](ByVal text As String, ByVal image As Image)
			list.Add(New ComboBoxExItemSeparator(text, image))
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		Public Sub [AddSeparator](ByVal text As String)
			list.Add(New ComboBoxExItemSeparator(text))
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		Public Sub [AddSeparator]()
			list.Add(New ComboBoxExItemSeparator)
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, list(list.Count - 1)))
		End Sub

		''' <summary>
		''' Appends all items, then raises a single Add event carrying the whole array, which the
		''' handler appends in the same order.
		''' </summary>
		Public Sub AddRange(ByVal items() As ComboBoxExBaseItem)
			For Each item As ComboBoxExBaseItem In items
				list.Add(item)
			Next
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, items))
		End Sub

		''' <summary>
		''' Raises Reset, and the handler responds by clearing the base list.
		''' </summary>
		Public Sub Clear() Implements ICollection(Of ComboBoxExBaseItem).Clear
			list.Clear()
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
		End Sub

		Public Function Contains(ByVal item As ComboBoxExBaseItem) As Boolean Implements ICollection(Of ComboBoxExBaseItem).Contains
			Return list.Contains(item)
		End Function

		Public Sub CopyTo(ByVal array() As ComboBoxExBaseItem, ByVal arrayIndex As Integer) Implements ICollection(Of ComboBoxExBaseItem).CopyTo
			list.CopyTo(array, arrayIndex)
		End Sub

		Public ReadOnly Property Count As Integer Implements ICollection(Of ComboBoxExBaseItem).Count
			Get
				Return list.Count
			End Get
		End Property

		Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of ComboBoxExBaseItem).IsReadOnly
			Get
				Return False
			End Get
		End Property

		''' <summary>
		''' Raises Remove even when the item was not in the list; the handler's removal from the
		''' base list then has nothing to take out.
		''' </summary>
		Public Function Remove(ByVal item As ComboBoxExBaseItem) As Boolean Implements ICollection(Of ComboBoxExBaseItem).Remove
			Dim removed As Boolean = list.Remove(item)
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, item))
			Return removed
		End Function

#End Region

#Region " INotifyCollectionChanged "

		Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

#End Region

#Region " IList "

		Public Function IndexOf(ByVal item As ComboBoxExBaseItem) As Integer Implements IList(Of ComboBoxExBaseItem).IndexOf
			Return list.IndexOf(item)
		End Function

		''' <summary>
		''' Raises Add with the index, so the base list receives the item at the same position. An
		''' index beyond Count throws from List.Insert before any event is raised.
		''' </summary>
		Public Sub Insert(ByVal index As Integer, ByVal item As ComboBoxExBaseItem) Implements IList(Of ComboBoxExBaseItem).Insert
			list.Insert(index, item)
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item, index))
		End Sub

		''' <summary>
		''' Out-of-range reads return Nothing instead of throwing; OnDrawItem relies on this for
		''' index -1.
		''' </summary>
		Default Public Property Item(ByVal index As Integer) As ComboBoxExBaseItem Implements IList(Of ComboBoxExBaseItem).Item
			Get
				If index > -1 AndAlso index < list.Count Then
					Return list(index)
				Else
					Return Nothing
				End If
			End Get
			Set(ByVal value As ComboBoxExBaseItem)
				' Removed and inserted again, so that both raise CollectionChanged for the base list.
				RemoveAt(index)
				Insert(index, value)
			End Set
		End Property

		Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of ComboBoxExBaseItem).RemoveAt
			' The item is read before removal so the Remove event can name it; an out-of-range
			' index throws here from the inner list.
			Dim removedItem As ComboBoxExBaseItem = list(index)
			list.RemoveAt(index)
			RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, removedItem))
		End Sub

#End Region

#Region " PrivateVariables "

		Private list As List(Of ComboBoxExBaseItem)

#End Region
	End Class

#End Region

#Region " Items "

	''' <summary>
	''' Base of all entries: Key is used by GetItemByKey, and Data by SelectItemByData and
	''' RemoveItemByData.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ComboBoxEx.ComboBoxExBaseItem")>
	Public Class ComboBoxExBaseItem

#Region " PrivateVariables "

		Private _key As String = ""
		Private _data As Object

#End Region

#Region " PublicProperties "

		' ComboBoxExBaseItem properties
		<Category(""), DefaultValue(""), Description(""), Browsable(True)>
		Public Property Key As String
			Get
				Return _key
			End Get
			Set(ByVal value As String)
				_key = value
			End Set
		End Property

		<Category(""), DefaultValue(GetType(Object), Nothing), Description(""), Browsable(True)>
		Public Property Data As Object
			Get
				Return _data
			End Get
			Set(ByVal value As Object)
				_data = value
			End Set
		End Property

#End Region
	End Class

	''' <summary>
	''' Selectable entry whose text, image, subtitle, colors and link flag are read by OnDrawItem
	''' and OnPaint.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ComboBoxEx.ComboBoxExItem")>
	Public Class ComboBoxExItem
		Inherits ComboBoxExBaseItem
		Implements IDisposable

		' ComboBoxExItem properties
		<Category(""), DefaultValue(""), Description(""), Browsable(True)>
		Public Property Text As String = ""
		<Category(""), DefaultValue(""), Description(""), Browsable(True)>
		Public Property TextSubtitle As String = ""
		<Category(""), DefaultValue(GetType(Image), Nothing), Description(""), Browsable(True)>
		Public Property Image As Image
		<Category(""), DefaultValue(GetType(Color), "ControlText"), Description(""), Browsable(True)>
		Public Property ForeColor As Color = SystemColors.ControlText
		<Category(""), DefaultValue(GetType(Color), "MenuHighlight"), Description(""), Browsable(True)>
		Public Property TextSubtitleForeColor As Color = SystemColors.MenuHighlight
		<Category(""), DefaultValue(GetType(Color), "HighlightText"), Description(""), Browsable(True)>
		Public Property HighlightColor As Color = SystemColors.HighlightText
		<Category(""), DefaultValue(False), Description(""), Browsable(True)>
		Public Property IsLink As Boolean

		''' <summary>
		''' Starting x of the item's content in OnDrawItem.
		''' </summary>
		<Category(""), Description(""), Browsable(True), DefaultValue(2)>
		Public Property IndentWidth As Integer = 2

		Private disposedValue As Boolean

		' ComboBoxExItem constructors
		Public Sub New(ByVal text As String, ByVal image As Image, ByVal key As String, ByVal foreColor As Color, ByVal data As Object)
			Me.Text = text
			Me.Image = image
			Me.Key = key
			Me.ForeColor = foreColor
			Me.Data = data
		End Sub
		''' <summary>
		''' Like the other overloads, this sets only the properties it names; the rest keep their
		''' declared defaults, such as ForeColor ControlText and IndentWidth 2.
		''' </summary>
		Public Sub New(ByVal text As String, ByVal image As Image, ByVal foreColor As Color, ByVal data As Object)
			Me.Text = text
			Me.Image = image
			Me.ForeColor = foreColor
			Me.Data = data
		End Sub
		Public Sub New(ByVal text As String, ByVal image As Image, ByVal key As String, ByVal data As Object)
			Me.Text = text
			Me.Image = image
			Me.Key = key
			Me.Data = data
		End Sub
		Public Sub New(ByVal text As String, ByVal image As Image, ByVal data As Object)
			Me.Text = text
			Me.Image = image
			Me.Data = data
		End Sub
		Public Sub New(ByVal text As String, ByVal image As Image, ByVal key As String, ByVal foreColor As Color)
			Me.Text = text
			Me.Image = image
			Me.Key = key
			Me.ForeColor = foreColor
		End Sub
		Public Sub New(ByVal text As String, ByVal image As Image, ByVal foreColor As Color)
			Me.Text = text
			Me.Image = image
			Me.ForeColor = foreColor
		End Sub
		Public Sub New(ByVal text As String, ByVal image As Image, ByVal key As String)
			Me.Text = text
			Me.Image = image
			Me.Key = key
		End Sub
		Public Sub New(ByVal text As String, ByVal image As Image)
			Me.Text = text
			Me.Image = image
		End Sub
		Public Sub New(ByVal text As String, ByVal key As String)
			Me.Text = text
			Me.Key = key
		End Sub
		Public Sub New(ByVal text As String)
			Me.Text = text
		End Sub
		Public Sub New()
		End Sub

		''' <summary>
		''' Drops the references to Image and Data without calling Dispose on the image;
		''' disposedValue makes repeated calls do nothing.
		''' </summary>
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					Me._image = Nothing
					Me.Data = Nothing
				End If

				Me._image = Nothing
			End If
			Me.disposedValue = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Me.Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		''' <summary>
		''' ComboBox takes an item's text from ToString when no DisplayMember is set, so this is the
		''' text the base list holds. Nothing text gives "".
		''' </summary>
		Public Overrides Function ToString() As String
			If _text Is Nothing Then Return ""
			Return _text
		End Function
	End Class

	''' <summary>
	''' Entry that cannot stay selected, drawn only in the open list as an optional image and
	''' caption followed by a horizontal line.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ComboBoxEx.ComboBoxExItemSeparator")>
	Public Class ComboBoxExItemSeparator
		Inherits ComboBoxExBaseItem
		Implements IDisposable

#Region " PrivateVariables "

		Private _text As String = ""
		Private _foreColor As Color = SystemColors.ActiveCaption
		Private _foreColorPen As Pen
		Private _foreColorText As Color
		Private _image As Image
		Private disposedValue As Boolean

#End Region

#Region " PublicProperties "

		' ComboBoxExItemSeparator properties
		<Category(""), DefaultValue(""), Description(""), Browsable(True)>
		Public Property Text As String
			Get
				Return _text
			End Get
			Set(ByVal value As String)
				_text = value
			End Set
		End Property

		<Category(""), DefaultValue(GetType(Color), "ActiveCaption"), Description(""), Browsable(True)>
		Public Property ForeColor As Color
			Get
				Return _foreColor
			End Get
			Set(ByVal value As Color)
				' Disposes the old pen and creates a new one for the line. The caption color is
				' ForeColor darkened by 0.3 through ControlPaint.Dark.
				_foreColor = value
				If _foreColorPen IsNot Nothing Then _foreColorPen.Dispose()
				_foreColorPen = New Pen(_foreColor)
				_foreColorText = ControlPaint.Dark(_foreColor, 0.3F)
			End Set
		End Property

		Friend ReadOnly Property ForeColorPen As Pen
			Get
				Return _foreColorPen
			End Get
		End Property

		<Category(""), DefaultValue(GetType(Color), Nothing), Description(""), Browsable(True)>
		Friend ReadOnly Property ForeColorText As Color
			Get
				Return _foreColorText
			End Get
		End Property

		<Category(""), DefaultValue(GetType(Image), Nothing), Description(""), Browsable(True)>
		Public Property Image As Image
			Get
				Return _image
			End Get
			Set(ByVal value As Image)
				_image = value
			End Set
		End Property

		''' <summary>
		''' When True, OnDrawItem draws the image and text but no line.
		''' </summary>
		<Category(""), DefaultValue(False), Description(""), Browsable(True)>
		Public Property SuppressLine As Boolean

#End Region

#Region " Constructor "

		Public Sub New(ByVal text As String, ByVal foreColor As Color, ByVal image As Image)
			Me.Text = text
			Me.Image = image
			Me.ForeColor = foreColor
		End Sub

		Public Sub New(ByVal text As String, ByVal foreColor As Color)
			Me.Text = text
			Me.ForeColor = foreColor
		End Sub

		Public Sub New(ByVal text As String, ByVal image As Image)
			Me.Text = text
			Me.Image = image
			' Assigning the default color runs the setter, which creates the pen and caption
			' color; without this step ForeColorPen would remain Nothing.
			Me.ForeColor = _foreColor
		End Sub

		Public Sub New(ByVal text As String)
			Me.Text = text
			Me.ForeColor = _foreColor
		End Sub

		Public Sub New(ByVal foreColor As Color)
			Me.ForeColor = foreColor
		End Sub

		Public Sub New()
			Me.ForeColor = _foreColor
		End Sub

#End Region

		''' <summary>
		''' Disposes the line pen on the first call; later calls only set the flag again.
		''' </summary>
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					If _foreColorPen IsNot Nothing Then
						Me._foreColorPen.Dispose()
					End If
				End If
			End If
			Me.disposedValue = True
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Me.Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

	End Class

#End Region

#Region " Enumerations "

	''' <summary>
	''' Normal draws a themed push-button background with the drop-down button; Metro clears to
	''' white and draws the glyph with an optional border.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ComboBoxEx.ComboBoxStyles")>
	Public Enum ComboBoxStyles
		Normal
		Metro
	End Enum

	''' <summary>
	''' Chooses how CreateHighlightBrush builds the brush for selected entries.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ComboBoxEx.HighlightStyleFlag")>
	Public Enum HighlightStyleFlag
		Normal
		Vista
	End Enum

	''' <summary>
	''' Read only when ComboBoxStyle is Metro.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Advanced), XmlType("VellaZa.Suite.Controls.ComboBoxEx.MetroBorders")>
	Public Enum MetroBorders
		DisplayAlways
		DisplayOnHover
	End Enum

#End Region

#End Region

End Class
