' A label that can show a colour swatch and open a colour picker when clicked. Recreate keeps an
' off-screen bitmap sized to the control, and Redraw paints the swatch fill, drop-down arrow,
' Image and border into it. OnPaint copies that bitmap and then draws Text shifted past the Image.
' Property setters, resize and mouse handlers keep the bitmap current by calling Recreate, then
' Redraw, then Invalidate, in that order. A click on the arrow opens a popup ColorPickerContainer,
' a click elsewhere opens a modal ColorPicker, and both paths update SwatchColor and raise
' ColorSelected.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports VellaZa.Suite.Controls.Forms.Controls.PopupContainers
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty
Imports VellaZa.Suite.Controls.ExtensionMethods

<DefaultEvent(NameOf(SimpleLabel.ColorSelected))>
<DefaultProperty(NameOf(SimpleLabel.SwatchColor))>
Partial Public Class SimpleLabel
	Inherits Label

	Public Event ColorHover(sender As Object, e As ColorPickerContainer.ColorHoverEventArgs)
	Public Event ColorSelected(sender As Object, e As ColorPickerContainer.ColorSelectedEventArgs)
	Public Event SwatchClick As SwatchClickEventHandler
	Public Event SwatchArrowClick As SwatchArrowClickEventHandler

	''' <summary>
	''' Cached rendering of everything except Text; it is rebuilt only when the control's size
	''' differs from _bitmapWidth by _bitmapHeight.
	''' </summary>
	Private _bitmap As Bitmap
	Private _bitmapWidth As Integer
	Private _bitmapHeight As Integer
	''' <summary>
	''' Offset applied to the text rectangle in OnPaint. Redraw resets it to zero and adds the Image
	''' width plus 2 when an Image is set.
	''' </summary>
	Private _textX As Integer
	Private _textY As Integer
	''' <summary>
	''' Hit area of the drop-down arrow in client coordinates, set by Redraw. The click and
	''' mouse-move handlers convert it to screen coordinates to compare with MousePosition.
	''' </summary>
	Private arrowRectangle As Rectangle
	Private highlightArrow As Boolean

	Private Const SWATCH_ARROW_WIDTH As Integer = 7
	Private Const SWATCH_ARROW_HEIGHT As Integer = 4

	Private pickerPopup As Popup
	Private WithEvents pickerContainer As ColorPickerContainer

	Private _borderStyle As BorderStyleFlag = BorderStyleFlag.Flat
	''' <summary>
	''' The border style to restore on MouseLeave, saved when MouseEnter switches to SunkenOuter.
	''' </summary>
	Private _previousBorderStyle As BorderStyleFlag = BorderStyleFlag.Flat
	Private _borderColor As Color = SystemColors.ActiveCaption
	Private _borderPen As New Pen(SystemColors.ActiveCaption)

	Private _swatchColor As Color = System.Drawing.Color.Empty
	Private _swatchBrush As SolidBrush
	Private _swatchBrushDisabled As SolidBrush
	Private _swatchContrastingBrush As SolidBrush
	Private _swatchArrowBackground As SolidBrush
	Private _swatchDefaultColor As Color = Color.Empty
	Private _swatchPicker As Boolean
	Private _swatchPickerTitle As String = "Colour Picker"
	Private _allowSwatchTransparencies As Boolean = True
	Private _overrideSwatchClick As Boolean
	Private _overrideArrowClick As Boolean
	Private _eventsOnColorPropertyChanges As Boolean

	Public Sub New()
		InitializeComponent()
		' With AllPaintingInWmPaint and double buffering, the copy of the cached bitmap and the
		' text draw in OnPaint reach the screen together.
		SetStyle(ControlStyles.AllPaintingInWmPaint Or
				 ControlStyles.OptimizedDoubleBuffer Or
				 ControlStyles.ResizeRedraw Or
				 ControlStyles.SupportsTransparentBackColor, True)
		UpdateStyles()
		' Recreate returns early while the size is zero, so the bitmap may first appear on the
		' initial Resize.
		Recreate()
		Redraw()
		Invalidate()
	End Sub

	Protected Overrides Sub OnEnabledChanged(e As EventArgs)
		' The bitmap is refreshed before the base method raises EnabledChanged, so the disabled
		' fill is ready for any repaint that follows.
		Redraw()
		MyBase.OnEnabledChanged(e)
	End Sub

	Protected Overrides Sub OnPaint(e As PaintEventArgs)
		e.Graphics.DrawImage(_bitmap, 0, 0, _bitmapWidth, _bitmapHeight)
		' Text is drawn only for TopLeft, TopCenter and MiddleCenter. Other TextAlign values show
		' no text. The rectangle loses _textX in width but keeps its full height.
		If Text.IsNotEmpty() Then
			Select Case TextAlign
				Case ContentAlignment.TopLeft
					TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(
										  ClientRectangle.Left + _textX,
										  ClientRectangle.Top + _textY,
										  ClientRectangle.Width - _textX,
										  ClientRectangle.Height),
										  ForeColor, TextFormatFlags.Default)
				Case ContentAlignment.TopCenter
					TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(
										  ClientRectangle.Left + _textX,
										  ClientRectangle.Top + _textY,
										  ClientRectangle.Width - _textX,
										  ClientRectangle.Height),
										  ForeColor, TextFormatFlags.HorizontalCenter)
				Case ContentAlignment.MiddleCenter
					TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(
										  ClientRectangle.Left + _textX,
										  ClientRectangle.Top + _textY,
										  ClientRectangle.Width - _textX,
										  ClientRectangle.Height),
										  ForeColor, TextFormatFlags.HorizontalCenter Or
										  TextFormatFlags.VerticalCenter)
			End Select
		End If
	End Sub

	<Category("Appearance")>
	<DefaultValue(GetType(BorderStyleFlag), "Flat")>
	<Description("")>
	<Browsable(True)>
	Public Property BorderStyle As BorderStyleFlag
		Get
			Return _borderStyle
		End Get
		Set(value As BorderStyleFlag)
			_borderStyle = value
			Redraw()
			Invalidate()
		End Set
	End Property

	<Category("Appearance")>
	<DefaultValue(GetType(Color), "ActiveCaption")>
	<Description("")>
	<Browsable(True)>
	Public Property BorderColor As Color
		Get
			Return _borderColor
		End Get
		Set(value As Color)
			_borderColor = value
			' A new pen is built because Redraw draws the Flat border with _borderPen, not with
			' _borderColor.
			_borderPen = New Pen(_borderColor)
			Redraw()
			Invalidate()
		End Set
	End Property

	<Category("Appearance")>
	<DefaultValue(GetType(Color), "0,0,0,0")>
	<Description("")>
	<Browsable(True)>
	Public Property SwatchColor As Color
		Get
			Return _swatchColor
		End Get
		Set(value As Color)
			Dim oldColor As Color = _swatchColor
			_swatchColor = value
			If _swatchBrush IsNot Nothing Then
				_swatchBrush.Dispose()
			End If
			If _swatchContrastingBrush IsNot Nothing Then
				_swatchContrastingBrush.Dispose()
			End If
			If _swatchArrowBackground IsNot Nothing Then
				_swatchArrowBackground.Dispose()
			End If
			' ARGB values are compared, so any colour with the same packed value as Color.Empty
			' counts as no swatch. In that case no brushes are built, Redraw skips the fill and
			' the arrow, and the hand cursor is dropped.
			If Not value.ToArgb().Equals(Color.Empty.ToArgb()) Then
				_swatchBrush = New SolidBrush(_swatchColor)
				' A shared system brush, so the disposals above leave it alone.
				_swatchBrushDisabled = DirectCast(SystemBrushes.ControlDark, SolidBrush)
				_swatchContrastingBrush = New SolidBrush(Utility.Color.GetContrastingColor(_swatchColor))
				' Passes 60 for colours with brightness under 0.3 and -40 otherwise. For example,
				' a brightness of 0.2 selects 60 and 0.5 selects -40, giving a hover background
				' that differs from the swatch.
				_swatchArrowBackground = New SolidBrush(_swatchColor.ChangeColorBrightness(If(_swatchColor.GetBrightness() < 0.3F, 60, -40)))
				Cursor = Cursors.Hand
			Else
				Cursor = DefaultCursor
			End If
			Recreate()
			Redraw()
			Invalidate()
			' Only direct property sets check this flag. The click and popup handlers raise
			' ColorSelected themselves after setting this property.
			If _eventsOnColorPropertyChanges Then
				RaiseEvent ColorSelected(Me, New ColorPickerContainer.ColorSelectedEventArgs(oldColor, value, ColorPickerContainer.ColorSource.Unknown))
			End If
		End Set
	End Property

	<Category("Appearance")>
	<DefaultValue(GetType(Color), "Empty")>
	<Description("The colour considered the default. Resetting the colour will cause the SwatchColor property to be set to this value.")>
	<Browsable(True)>
	Public Property SwatchDefaultColor As Color
		Get
			Return _swatchDefaultColor
		End Get
		Set(value As Color)
			_swatchDefaultColor = value
		End Set
	End Property

	<Category("Behavior")>
	<DefaultValue(False)>
	<Description("")>
	<Browsable(True)>
	Public Property SwatchPicker As Boolean
		Get
			Return _swatchPicker
		End Get
		Set(value As Boolean)
			_swatchPicker = value
			Recreate()
			Redraw()
			Invalidate()
			Cursor = If(_swatchPicker, Cursors.Hand, Cursors.Default)
		End Set
	End Property

	<Category("Appearance")>
	<DefaultValue("Colour Picker")>
	<Description("")>
	<Browsable(True)>
	Public Property SwatchPickerTitle As String
		Get
			Return _swatchPickerTitle
		End Get
		Set(value As String)
			_swatchPickerTitle = value
		End Set
	End Property

	<Category("Behavior")>
	<DefaultValue(True)>
	<Description("")>
	<Browsable(True)>
	Public Property AllowSwatchTransparencies As Boolean
		Get
			Return _allowSwatchTransparencies
		End Get
		Set(value As Boolean)
			_allowSwatchTransparencies = value
			' The popup container exists only after the arrow has been clicked once. Before that,
			' the value is read from the field when the container is created.
			If pickerPopup IsNot Nothing Then
				pickerContainer.AllowTransparencies = _allowSwatchTransparencies
			End If
		End Set
	End Property

	<Category("Behavior")>
	<DefaultValue(False)>
	<Description("")>
	<Browsable(True)>
	Public Property OverrideSwatchClick As Boolean
		Get
			Return _overrideSwatchClick
		End Get
		Set(value As Boolean)
			_overrideSwatchClick = value
		End Set
	End Property

	<Category("Behavior")>
	<DefaultValue(False)>
	<Description("")>
	<Browsable(True)>
	Public Property OverrideArrowClick As Boolean
		Get
			Return _overrideArrowClick
		End Get
		Set(value As Boolean)
			_overrideArrowClick = value
		End Set
	End Property

	<Category("Behavior")>
	<DefaultValue(False)>
	<Description("If True, the ColorSelected event will fire if the SwatchColor property is changed via code.")>
	<Browsable(True)>
	Public Property EventsOnColorPropertyChanges As Boolean
		Get
			Return _eventsOnColorPropertyChanges
		End Get
		Set(value As Boolean)
			_eventsOnColorPropertyChanges = value
		End Set
	End Property

	Private Sub SimpleLabel_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
		Recreate()
		Redraw()
		Invalidate()
	End Sub

	Private Sub SimpleLabel_Click(sender As Object, e As EventArgs) Handles MyBase.Click
		If _swatchPicker Then
			' Clicked on arrow?
			If RectangleToScreen(arrowRectangle).Contains(MousePosition) Then
				Redraw()
				Invalidate()
				If _overrideArrowClick Then
					RaiseEvent SwatchArrowClick(Me, EventArgs.Empty)
				Else
					' A new container and popup are built on each arrow click. Its ColorHover and
					' ColorSelected events reach the handlers below through WithEvents.
					pickerContainer = New ColorPickerContainer() With {
						.Color = _swatchColor,
						.AllowTransparencies = _allowSwatchTransparencies
					}
					pickerPopup = New Popup(Me, pickerContainer)
					pickerPopup.Show(FindForm(), Popup.PopupPosition.Bottom, False, Nothing)
				End If
			Else
				If _overrideSwatchClick Then
					RaiseEvent SwatchClick(Me, EventArgs.Empty)
				Else
					Dim pickerDialog As New ColorPicker() With {
						.Color = _swatchColor,
						.Title = _swatchPickerTitle
					}
					If pickerDialog.ShowDialog(FindForm()) = DialogResult.OK Then
						Dim oldColor As Color = _swatchColor
						' If EventsOnColorPropertyChanges is True, the setter has already raised
						' ColorSelected, so handlers receive it a second time here.
						SwatchColor = pickerDialog.Color
						RaiseEvent ColorSelected(Me, New ColorPickerContainer.ColorSelectedEventArgs(oldColor, SwatchColor, ColorPickerContainer.ColorSource.Unknown))
					End If
				End If
			End If
		End If
	End Sub

	Private Sub SimpleLabel_MouseEnter(sender As Object, e As EventArgs) Handles MyBase.MouseEnter
		If _swatchPicker Then
			' Saving only when not already sunken keeps a repeated enter from overwriting the
			' remembered style with SunkenOuter.
			If _borderStyle <> BorderStyleFlag.SunkenOuter Then
				_previousBorderStyle = _borderStyle
				BorderStyle = BorderStyleFlag.SunkenOuter
				Redraw()
				Invalidate()
			End If
		End If
	End Sub

	Private Sub SimpleLabel_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
		' The flag flips only when the pointer crosses the arrow boundary, so Redraw runs on
		' transitions rather than on every move. This runs even without SwatchPicker, but the
		' highlight is drawn only when it is on.
		If highlightArrow <> RectangleToScreen(arrowRectangle).Contains(MousePosition) Then
			highlightArrow = Not highlightArrow
			Redraw()
			Invalidate()
		End If
	End Sub

	Private Sub SimpleLabel_MouseLeave(sender As Object, e As EventArgs) Handles MyBase.MouseLeave
		If _swatchPicker Then
			' The BorderStyle setter already redraws. The extra Redraw picks up the cleared
			' highlightArrow.
			BorderStyle = _previousBorderStyle
			highlightArrow = False
			Redraw()
			Invalidate()
		End If
	End Sub

	Private Sub pickerContainer_ColorHover(sender As Object, e As ColorPickerContainer.ColorHoverEventArgs) Handles pickerContainer.ColorHover
		RaiseEvent ColorHover(sender, e)
	End Sub

	Private Sub pickerContainer_ColorSelected(sender As Object, e As ColorPickerContainer.ColorSelectedEventArgs) Handles pickerContainer.ColorSelected
		' The popup's own sender and args are forwarded, so handlers see the container as sender,
		' not this label.
		SwatchColor = e.NewColor
		RaiseEvent ColorSelected(sender, e)
	End Sub

	''' <summary>
	''' Raises ColorSelected for a colour that a palette set on this swatch.
	''' </summary>
	Friend Sub RaiseEvent_SwatchColorChanged(newColor As Color, oldColor As Color)
		' Parameters arrive new then old, while the event args take the old colour first.
		RaiseEvent ColorSelected(Me, New ColorPickerContainer.ColorSelectedEventArgs(oldColor, newColor, ColorPickerContainer.ColorSource.Unknown))
	End Sub

	''' <summary>
	''' Draws the swatch and its Image again, so an image changed in place shows.
	''' </summary>
	Public Overrides Sub Refresh()
		' OnPaint only copies the cached bitmap, so it must be repainted before the base Refresh
		' triggers a paint.
		Redraw()
		MyBase.Refresh()
	End Sub


	Private Sub Recreate()
		If Width = 0 OrElse Height = 0 Then Return
		' The same size keeps the existing bitmap, so setters that call Recreate on every change
		' do not reallocate.
		If _bitmap IsNot Nothing AndAlso _bitmapWidth = Width AndAlso _bitmapHeight = Height Then Return

		If _bitmap IsNot Nothing Then _bitmap.Dispose()
		_bitmapWidth = Width
		_bitmapHeight = Height
		' Premultiplied ARGB matches what GDI+ draws fastest, and the alpha keeps unpainted pixels
		' transparent.
		_bitmap = New Bitmap(_bitmapWidth, _bitmapHeight, Imaging.PixelFormat.Format32bppPArgb)
	End Sub

	Private Sub Redraw()
		If _bitmap Is Nothing OrElse Width = 0 OrElse Height = 0 Then Return

		_textX = 0
		_textY = 0

		Using g As Graphics = Graphics.FromImage(_bitmap)
			Dim no_color As Boolean = _swatchColor.ToArgb().Equals(Color.Empty.ToArgb())
			Dim arrowVisible As Boolean = Not no_color AndAlso _swatchPicker
			' The disabled path returns from inside the Using block, so the Image and border are
			' not drawn and _textX stays zero.
			If Not Enabled AndAlso Not no_color Then
				' Draw disabled
				g.FillRectangle(_swatchBrushDisabled, 2, 2, Width - 4, Height - 4)
				g.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
				Return
			Else
				' Draw normal
				If Not no_color Then
					g.FillRectangle(_swatchBrush, 2, 2, Width - 4, Height - 4)
					' The arrow area starts 17 pixels from the right edge and is 15 pixels wide.
					' For a width of 100 it covers x 83 to 97, from y 2 down to Height - 2.
					arrowRectangle = New Rectangle(_bitmapWidth - SWATCH_ARROW_WIDTH - 10, 2, SWATCH_ARROW_WIDTH * 2 + 1, Height - 4)
					If _swatchPicker Then
						If highlightArrow Then
							g.FillRectangle(_swatchArrowBackground, arrowRectangle)
						End If
						' For a 100 by 24 control, the 7 by 4 arrow is placed at x 87, y 10.
						Utility.Image.DrawArrow(g, _swatchContrastingBrush, _bitmapWidth - SWATCH_ARROW_WIDTH - 6, _bitmapHeight \ 2 - 2, SWATCH_ARROW_WIDTH, SWATCH_ARROW_HEIGHT)
					End If
				End If
			End If

			If Image IsNot Nothing Then
				g.DrawImage(Image, 0, 0, Image.Width, Image.Height)
				' The two extra pixels separate the text from the image, and _textY gains 1 to
				' nudge the text down.
				_textX += Image.Width + 2
				_textY += 1
			End If

			Select Case _borderStyle
				Case BorderStyleFlag.None

				' Flat and None are handled here because only the three-dimensional styles go
				' through the Border3DStyle cast below.
				Case BorderStyleFlag.Flat
					g.DrawRectangle(_borderPen, 0, 0, Width - 1, Height - 1)
				Case Else
					ControlPaint.DrawBorder3D(g, 0, 0, Width, Height, CType(_borderStyle, Border3DStyle))
			End Select
		End Using
	End Sub

	Public Sub Reset()
		' Setting SwatchColor only when the ARGB differs avoids a redraw and a possible
		' ColorSelected event when nothing would change.
		If Not _swatchColor.ToArgb().Equals(_swatchDefaultColor.ToArgb()) Then
			SwatchColor = _swatchDefaultColor
		End If
	End Sub

	''' <summary>
	''' Each assignment goes through the SwatchColor setter, so both labels redraw. Each label may
	''' also raise ColorSelected if its EventsOnColorPropertyChanges is set.
	''' </summary>
	Public Sub SwapColorsWith(otherSimpleLabel As SimpleLabel)
		Dim temp As Color = SwatchColor
		SwatchColor = otherSimpleLabel.SwatchColor
		otherSimpleLabel.SwatchColor = temp
	End Sub

	<XmlType("SimpleLabel.BorderStyleFlag")>
	<EditorBrowsable(EditorBrowsableState.Advanced)>
	Public Enum BorderStyleFlag
		''' <summary>
		''' Each value but None mirrors Border3DStyle so that Redraw can cast between the two types directly.
		''' </summary>
		None = 0
		RaisedOuter = CInt(Border3DStyle.RaisedOuter)
		SunkenOuter = CInt(Border3DStyle.SunkenOuter)
		RaisedInner = CInt(Border3DStyle.RaisedInner)
		Raised = CInt(Border3DStyle.Raised)
		Etched = CInt(Border3DStyle.Etched)
		SunkenInner = CInt(Border3DStyle.SunkenInner)
		Bump = CInt(Border3DStyle.Bump)
		Sunken = CInt(Border3DStyle.Sunken)
		Adjust = CInt(Border3DStyle.Adjust)
		Flat = CInt(Border3DStyle.Flat)
	End Enum

	Public Delegate Sub SwatchArrowClickEventHandler(sender As Object, e As EventArgs)
	Public Delegate Sub SwatchClickEventHandler(sender As Object, e As EventArgs)

End Class
