' A Windows Forms panel that paints a layered background and hosts three buttons along its top
' right, re-raising their clicks as its own events. Each appearance property setter only stores
' its backing field and calls Invalidate, so OnPaint reads every field fresh on each repaint.
' OnPaint draws in a fixed order: gradient, centred text, title, body, image, Vista highlight,
' overlay tint, outline border, then 3D edge lines. Each layer covers the ones before it. At
' design time a nested designer supplies a smart-tag list of presets, which set properties through
' TypeDescriptor rather than directly on the control. The compact presets run their full preset
' first and then override a few of its values.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Namespace Controls
<DefaultEvent("Button2Clicked"), DefaultProperty("Title"), Designer(GetType(GradientPanel.GradientPanelDesigner)), ToolboxBitmap(GetType(GradientPanel), "GradientPanel.bmp")> Partial Friend Class GradientPanel
	Inherits Panel

	''' <summary>
	''' Built anew on every paint and disposed at the end of the gradient step, so it holds no brush
	''' between paints.
	''' </summary>
	Private gradientBackground As System.Drawing.Drawing2D.LinearGradientBrush
	Private gradientHighlight As System.Drawing.Drawing2D.LinearGradientBrush
	''' <summary>
	''' Rebuilt on each Vista-style paint; its Colors and Positions arrays must be the same length,
	''' five here.
	''' </summary>
	Private blendVista As System.Drawing.Drawing2D.ColorBlend
	''' <summary>
	''' Filled in the constructor with stops 0, 0.4, 0.5, 0.6 and 1. GDI+ interpolation requires the
	''' first stop to be 0 and the last to be 1.
	''' </summary>
	Private positionsVista() As Single

	'private variables
	Dim _startColor As Color = Color.White
	''' <summary>
	''' Read only in Vista style, where it fills the three middle stops of the blend.
	''' </summary>
	Dim _middleColor As Color = SystemColors.ScrollBar
	Dim _endColor As Color = Color.FromArgb(230, 230, 230)
	''' <summary>
	''' Alpha of the white at the top of the Vista highlight fade. Color.FromArgb throws for values
	''' outside 0 to 255.
	''' </summary>
	Dim _highlightAlpha As Integer = 200
	''' <summary>
	''' Pixels cut from half the height when filling the highlight. For example, a height of 67
	''' gives 67 \ 2 = 33, and 33 minus 4 leaves 29 highlighted rows.
	''' </summary>
	Dim _highlightBottom As Integer = 4
	Dim _GradientDirection As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
	''' <summary>
	''' Degrees of rotation for the gradient brush; OnPaint applies it only when it is greater than
	''' zero.
	''' </summary>
	Dim _gradientAngle As Integer = 0
	Dim _overlayColour As Color = Color.White
	''' <summary>
	''' Zero means no overlay is painted at all.
	''' </summary>
	Dim _overlayAlpha As Integer = 0
	Dim _textShadowColor As Color = Color.Black
	Dim _textColor As Color = Color.Black
	''' <summary>
	''' Painted centred via the TextString property; it is kept apart from the inherited
	''' Control.Text.
	''' </summary>
	Dim _Text As String = ""

	Dim _panelStyle As GradientStyle = GradientStyle.Normal

	Dim _verticalAlignment As StringAlignment = StringAlignment.Center
	Dim _horizontalAlignment As StringAlignment = StringAlignment.Center
	Dim _textRenderingHint As System.Drawing.Text.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
	''' <summary>
	''' Bit combination of edges that get a 3D line; it is independent of the single-choice outline
	''' in _borderStyle.
	''' </summary>
	Dim _borders As BordersFlag = BordersFlag.None
	Dim _bordersStyle As Windows.Forms.Border3DStyle = Windows.Forms.Border3DStyle.Etched
	Dim _displayGradient As Boolean = True
	Dim _text3D As Boolean
	''' <summary>
	''' Top-left point of the title, and also the base from which the body rectangle is computed.
	''' </summary>
	Dim _titleBodyOffset As Point = New Point(74, 10)
	Dim _titleColor As Color = Color.Black
	Dim _titleFont As Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
	Dim _title As String = ""
	Dim _body As String = ""
	''' <summary>
	''' Added on top of the title offset when placing the body, so the default -5 moves the body up.
	''' </summary>
	Dim _bodyOffset As Point = New Point(0, -5)
	Dim _bodyWidthPadding As Integer = 15
	Dim _image As Drawing.Image
	Dim _imageOffset As Point = New Point(14, 11)
	Dim _imageAlignment As ImageAlignmentFlag = ImageAlignmentFlag.None
	Dim _borderHighlight As Color = SystemColors.ControlDark
	Dim _borderLowlight As Color = SystemColors.ControlLightLight
	Dim _button1Text As String = ""
	Dim _button2Text As String = ""
	Dim _button3Text As String = ""
	''' <summary>
	''' Selects one outline drawn around the whole panel; None draws no outline.
	''' </summary>
	Dim _borderStyle As BorderFlags = BorderFlags.None
	Dim _borderColor As Color = Color.Black

	''' <summary>
	''' Derives from ParentControlDesigner so the panel accepts child controls on the design
	''' surface, and adds the preset action list.
	''' </summary>
	Public Class GradientPanelDesigner
		Inherits ParentControlDesigner

		Dim lists As DesignerActionListCollection

		Public Overrides ReadOnly Property ActionLists As DesignerActionListCollection
			Get
				' Created lazily and cached, so every later request returns the same collection
				' instance.
				If lists Is Nothing Then
					lists = New DesignerActionListCollection()
					lists.Add(New GradientPanelActionList(Me.Component))
				End If
				Return lists
			End Get
		End Property
	End Class

	''' <summary>
	''' Smart-tag list whose preset methods restyle the panel. Each preset hides the tag panel,
	''' possibly renames the control, then sets layout and colour properties.
	''' </summary>
	Public Class GradientPanelActionList
		Inherits DesignerActionList
		Dim _gradientPanel As GradientPanel
		Dim _designerService As DesignerActionUIService

		Public Sub New(ByVal component As IComponent)
			MyBase.New(component)
			'Set our private variable to be the GradientPanel control in use
			_gradientPanel = DirectCast(component, GradientPanel)
			' Used by the presets to close the smart-tag panel before they change properties.
			_designerService = CType(GetService(GetType(DesignerActionUIService)), DesignerActionUIService)
			' Makes the smart-tag panel open on its own when the component is placed.
			AutoShow = True
		End Sub

		'Used to set/get the property on the original control
		Public Property GradientPanel() As GradientPanel
			Get
				Return _gradientPanel
			End Get
			Set(ByVal value As GradientPanel)
				SetControlProperty("GradientPanel", value)
			End Set
		End Property

		''' <summary>
		''' Goes through the PropertyDescriptor rather than the field, so the designer is notified
		''' of the change and can serialize it.
		''' </summary>
		Private Sub SetControlProperty(ByVal property_name As String, ByVal value As Object)
			TypeDescriptor.GetProperties(_gradientPanel)(property_name).SetValue(_gradientPanel, value)
		End Sub

		'This is the creation of our commands for our action list
		Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
			' Each method name string must match a private Sub below exactly, because the designer
			' finds the method by name. The False argument keeps the items out of the designer
			' verb list.
			Return New DesignerActionItemCollection From {
				New DesignerActionHeaderItem("Preset Styles"),
				New DesignerActionMethodItem(Me, "PresetStyle_HeaderVista", "Header: Vista Style", False),
				New DesignerActionMethodItem(Me, "PresetStyle_HeaderVistaCompact", "Header: Vista Style (compact)", False),
				New DesignerActionMethodItem(Me, "PresetStyle_HeaderVellaZa", "Header: VellaZa Style", False),
				New DesignerActionMethodItem(Me, "PresetStyle_HeaderVellaZaCompact", "Header: VellaZa Style (compact)", False),
				New DesignerActionMethodItem(Me, "PresetStyle_FooterVista", "Footer: Vista Style", False),
				New DesignerActionMethodItem(Me, "PresetStyle_FooterVellaZa", "Footer: VellaZa Style", False)
			}
		End Function

		''' <summary>
		''' Resolves a property descriptor of the panel by name and throws ArgumentException when
		''' the name does not exist, so a misspelt name fails instead of being ignored.
		''' </summary>
		Private Function GetPropertyByName(ByVal propName As String) As PropertyDescriptor
			Dim prop As PropertyDescriptor = Nothing
			prop = TypeDescriptor.GetProperties(GradientPanel)(propName)
			If prop Is Nothing Then Throw New ArgumentException("Invalid property.", propName)
			Return prop
		End Function

		Private Sub PresetStyle_HeaderVista()
			' The smart-tag panel is closed first, so it does not stay open while the control is
			' being restyled.
			_designerService.HideUI(Component)

			'Try setting the name
			Try
				' The control is renamed only while its name still starts with "GradientPanel" or
				' is the footer name. Any error from the designer, such as a name already taken,
				' is swallowed and the preset continues.
				If _gradientPanel.Name.StartsWith("GradientPanel") OrElse _gradientPanel.Name = "graFooter" Then GetPropertyByName("Name").SetValue(_gradientPanel, "graHeader")
			Catch ex As Exception
			End Try

			'Blank out the buttons
			GetPropertyByName("Button1Text").SetValue(_gradientPanel, "")
			' Empty text also hides each button, because the ButtonNText setters set Visible from
			' the text length.
			GetPropertyByName("Button2Text").SetValue(_gradientPanel, "")
			GetPropertyByName("Button3Text").SetValue(_gradientPanel, "")

			'Set some default content without overwriting user input
			If (_gradientPanel.Title Is Nothing OrElse _gradientPanel.Title.Length = 0 OrElse _gradientPanel.Title = "Title") Then
				GetPropertyByName("Title").SetValue(_gradientPanel, "Title")
				GetPropertyByName("TitleBodyOffset").SetValue(_gradientPanel, New Point(_gradientPanel.TitleBodyOffset.X, 15))
				GetPropertyByName("Height").SetValue(_gradientPanel, 67)
				GetPropertyByName("HighlightBottom").SetValue(_gradientPanel, 9)
				If (_gradientPanel.Body Is Nothing OrElse _gradientPanel.Body.Length = 0 OrElse _gradientPanel.Body = "Body text.") Then
					GetPropertyByName("Body").SetValue(_gradientPanel, "Body text.")
				End If
			End If

			' Height is set here regardless of the title branch, so the header always ends up 67
			' pixels tall.
			GetPropertyByName("Height").SetValue(_gradientPanel, 67)
			GetPropertyByName("Dock").SetValue(_gradientPanel, DockStyle.Top)
			' The image offset is adjusted only when no image is assigned, so a positioned image
			' keeps its place.
			If _gradientPanel.Image Is Nothing Then GetPropertyByName("ImageOffset").SetValue(_gradientPanel, New Point(_gradientPanel.ImageOffset.X, 10))
			GetPropertyByName("Borders").SetValue(_gradientPanel, BordersFlag.Bottom)

			'this is the key item!
			GetPropertyByName("GradientDirection").SetValue(_gradientPanel, Drawing2D.LinearGradientMode.Vertical)
			GetPropertyByName("GradientAngle").SetValue(_gradientPanel, 0)
			' Vista style enables the five-stop blend and the white top highlight in OnPaint,
			' using the three colours below.
			GetPropertyByName("PanelStyle").SetValue(_gradientPanel, GradientStyle.Vista)
			GetPropertyByName("StartColor").SetValue(_gradientPanel, SystemColors.Control)
			GetPropertyByName("MiddleColor").SetValue(_gradientPanel, SystemColors.ScrollBar)
			GetPropertyByName("EndColor").SetValue(_gradientPanel, SystemColors.Control)
		End Sub

		''' <summary>
		''' This runs the full Vista header preset first, so these three values overwrite its
		''' 67-pixel height, its highlight of 9 and its title offset.
		''' </summary>
		Private Sub PresetStyle_HeaderVistaCompact()
			PresetStyle_HeaderVista()
			GetPropertyByName("TitleBodyOffset").SetValue(_gradientPanel, New Point(60, 10))
			GetPropertyByName("HighlightBottom").SetValue(_gradientPanel, 8)
			GetPropertyByName("Height").SetValue(_gradientPanel, 54)
		End Sub

		''' <summary>
		''' Same layout steps as the Vista header, but Normal style uses only StartColor and
		''' EndColor, and OnPaint draws no highlight.
		''' </summary>
		Private Sub PresetStyle_HeaderVellaZa()
			_designerService.HideUI(Component)

			'Try setting the name
			Try
				If _gradientPanel.Name.StartsWith("GradientPanel") OrElse _gradientPanel.Name = "graFooter" Then GetPropertyByName("Name").SetValue(_gradientPanel, "graHeader")
			Catch ex As Exception
			End Try

			'Blank out the buttons
			GetPropertyByName("Button1Text").SetValue(_gradientPanel, "")
			GetPropertyByName("Button2Text").SetValue(_gradientPanel, "")
			GetPropertyByName("Button3Text").SetValue(_gradientPanel, "")

			'Set some default content without overwriting user input
			If (_gradientPanel.Title Is Nothing OrElse _gradientPanel.Title.Length = 0 OrElse _gradientPanel.Title = "Title") Then
				GetPropertyByName("Title").SetValue(_gradientPanel, "Title")
				GetPropertyByName("TitleBodyOffset").SetValue(_gradientPanel, New Point(_gradientPanel.TitleBodyOffset.X, 15))
				GetPropertyByName("HighlightBottom").SetValue(_gradientPanel, 9)
				If (_gradientPanel.Body Is Nothing OrElse _gradientPanel.Body.Length = 0 OrElse _gradientPanel.Body = "Body text.") Then
					GetPropertyByName("Body").SetValue(_gradientPanel, "Body text.")
				End If
			End If

			GetPropertyByName("Dock").SetValue(_gradientPanel, DockStyle.Top)
			GetPropertyByName("Height").SetValue(_gradientPanel, 67)
			If _gradientPanel.Image Is Nothing Then GetPropertyByName("ImageOffset").SetValue(_gradientPanel, New Point(_gradientPanel.ImageOffset.X, 10))
			GetPropertyByName("Borders").SetValue(_gradientPanel, BordersFlag.Bottom)

			'this is the key item!
			GetPropertyByName("GradientDirection").SetValue(_gradientPanel, Drawing2D.LinearGradientMode.Vertical)
			GetPropertyByName("GradientAngle").SetValue(_gradientPanel, 0)
			' In Normal style MiddleColor is not read, so this preset leaves it unchanged.
			GetPropertyByName("PanelStyle").SetValue(_gradientPanel, GradientStyle.Normal)
			GetPropertyByName("StartColor").SetValue(_gradientPanel, SystemColors.ControlLightLight)
			GetPropertyByName("EndColor").SetValue(_gradientPanel, SystemColors.Control)
		End Sub

		''' <summary>
		''' This runs the full VellaZa header first and then shrinks it to 54 pixels with a tighter
		''' title offset.
		''' </summary>
		Private Sub PresetStyle_HeaderVellaZaCompact()
			PresetStyle_HeaderVellaZa()
			GetPropertyByName("TitleBodyOffset").SetValue(_gradientPanel, New Point(60, 10))
			GetPropertyByName("Height").SetValue(_gradientPanel, 54)
		End Sub

		''' <summary>
		''' The footer preset reverses the header setup: buttons are filled, title and body are
		''' cleared, and the panel docks to the bottom at 37 pixels with a top edge line.
		''' </summary>
		Private Sub PresetStyle_FooterVista()
			_designerService.HideUI(Component)

			'Try setting the name
			Try
				' The footer name is given only to default-named panels or to one currently named
				' as a header. Any failure is ignored here, as in the header presets.
				If _gradientPanel.Name.StartsWith("GradientPanel") OrElse _gradientPanel.Name = "graHeader" Then GetPropertyByName("Name").SetValue(_gradientPanel, "graFooter")
			Catch ex As Exception
			End Try

			'Set some base items
			GetPropertyByName("Button1Text").SetValue(_gradientPanel, "Cancel")
			' Button3Text is not touched, so a third button keeps whatever text it already had.
			GetPropertyByName("Button2Text").SetValue(_gradientPanel, "Save")
			GetPropertyByName("Title").SetValue(_gradientPanel, "")
			GetPropertyByName("Body").SetValue(_gradientPanel, "")
			GetPropertyByName("Dock").SetValue(_gradientPanel, DockStyle.Bottom)
			GetPropertyByName("Height").SetValue(_gradientPanel, 37)
			GetPropertyByName("Borders").SetValue(_gradientPanel, BordersFlag.Top)

			'this is the key item!
			GetPropertyByName("GradientDirection").SetValue(_gradientPanel, Drawing2D.LinearGradientMode.Horizontal)
			GetPropertyByName("GradientAngle").SetValue(_gradientPanel, 0)
			GetPropertyByName("PanelStyle").SetValue(_gradientPanel, GradientStyle.Normal)
			GetPropertyByName("StartColor").SetValue(_gradientPanel, SystemColors.ControlLightLight)
			GetPropertyByName("EndColor").SetValue(_gradientPanel, SystemColors.Control)
		End Sub

		''' <summary>
		''' Like the Vista footer, but the gradient runs vertically from Control at the top to
		''' ControlLightLight at the bottom, the reverse of the VellaZa header colours.
		''' </summary>
		Private Sub PresetStyle_FooterVellaZa()
			_designerService.HideUI(Component)

			'Try setting the name
			Try
				If _gradientPanel.Name.StartsWith("GradientPanel") OrElse _gradientPanel.Name = "graHeader" Then GetPropertyByName("Name").SetValue(_gradientPanel, "graFooter")
			Catch ex As Exception
			End Try

			'Set some base items
			GetPropertyByName("Button1Text").SetValue(_gradientPanel, "Cancel")
			GetPropertyByName("Button2Text").SetValue(_gradientPanel, "Save")
			GetPropertyByName("Title").SetValue(_gradientPanel, "")
			GetPropertyByName("Body").SetValue(_gradientPanel, "")
			GetPropertyByName("Height").SetValue(_gradientPanel, 37)
			GetPropertyByName("Dock").SetValue(_gradientPanel, DockStyle.Bottom)
			GetPropertyByName("Borders").SetValue(_gradientPanel, BordersFlag.Top)

			GetPropertyByName("GradientDirection").SetValue(_gradientPanel, Drawing2D.LinearGradientMode.Vertical)
			GetPropertyByName("GradientAngle").SetValue(_gradientPanel, 0)
			GetPropertyByName("PanelStyle").SetValue(_gradientPanel, GradientStyle.Normal)
			GetPropertyByName("StartColor").SetValue(_gradientPanel, SystemColors.Control)
			GetPropertyByName("EndColor").SetValue(_gradientPanel, SystemColors.ControlLightLight)
		End Sub

	End Class

	''' <summary>
	''' Normal paints a two-colour linear gradient; Vista paints the five-stop blend plus a white
	''' top highlight.
	''' </summary>
	Public Enum GradientStyle
		Normal = 0
		Vista = 1
	End Enum
	''' <summary>
	''' Plain values, not bit flags, because OnPaint picks exactly one outline through Select Case.
	''' </summary>
	Public Enum BorderFlags
		None = 0
		SingleSolid = 1
		SingleDotted = 2
		SingleDash = 3
		DoubleSolid = 4
		Single3D = 5
	End Enum
	''' <summary>
	''' Powers of two, so edges can be combined; for example, Top Or Bottom is 5, and both lines are
	''' drawn.
	''' </summary>
	<Flags>
	Public Enum BordersFlag
		None = 0
		Top = 1
		Right = 2
		Bottom = 4
		Left = 8
	End Enum
	''' <summary>
	''' None positions the image from the top-left by ImageOffset; the other values anchor it to the
	''' bottom edge.
	''' </summary>
	Public Enum ImageAlignmentFlag
		None = 0
		BottomLeft = 1
		BottomCenter = 2
		BottomRight = 3
	End Enum

	''' <summary>
	''' Raised from the matching button's Click handler, passing the button itself as sender rather
	''' than the panel.
	''' </summary>
	Public Event Button1Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
	Public Event Button2Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
	Public Event Button3Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ContainerControl Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
		' The style flags just set take effect here. AllPaintingInWmPaint with
		' OptimizedDoubleBuffer sends the whole OnPaint into a back buffer, and ResizeRedraw
		' repaints everything on resize, which is needed because every drawing position depends on
		' Width and Height.
		UpdateStyles()

		'Setup default variables
		positionsVista = New Single() {0.0F, 0.4F, 0.5F, 0.6F, 1.0F}

		' This reduces the starting height by one pixel. UpdateButtonPositions is then called
		' directly, so the buttons are placed before any later resize.
		Me.Size = New Size(Me.Width, Me.Height - 1)
		UpdateButtonPositions()
	End Sub

	''' <summary>
	''' The base panel paints first, and each later step draws over it. As a result, the highlight,
	''' overlay and borders sit on top of the text and image.
	''' </summary>
	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		MyBase.OnPaint(e)
		e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
		e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
		e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
		e.Graphics.TextRenderingHint = _textRenderingHint

		' When false, both the background fill and the Vista highlight are skipped, and the base
		' panel background shows through.
		If _displayGradient Then
			'Make the border rectangle is a little bigger than the control to prevent
			'any pixels being drawn around the edge of the control
			If PanelStyle = GradientStyle.Normal Then
				gradientBackground = New Drawing2D.LinearGradientBrush(New Rectangle(-1, -1, Me.Width + 1, Me.Height + 1), _startColor, _endColor, _GradientDirection)
			Else
				' The five colours sit at stops 0, 0.4, 0.5, 0.6 and 1. StartColor fades into
				' MiddleColor over the first 40 percent, stays solid to 60 percent, then fades to
				' EndColor. On a 200-pixel panel the solid band runs roughly from x 80 to x 121.
				blendVista = New Drawing2D.ColorBlend()
				blendVista.Colors = New Color() {_startColor, _middleColor, _middleColor, _middleColor, _endColor}
				blendVista.Positions = positionsVista
				' The two black colours are replaced by InterpolationColors on the next line. The
				' brush spans x 0 to Width + 1, so this blend always runs left to right.
				gradientBackground = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.Width + 1, 0), Color.Black, Color.Black)
				gradientBackground.InterpolationColors = blendVista
			End If

			' Only positive angles rotate the brush transform; zero or negative values leave it
			' unrotated.
			If _gradientAngle > 0 Then gradientBackground.RotateTransform(_gradientAngle)
			e.Graphics.FillRectangle(gradientBackground, -1, -1, Me.Width + 1, Me.Height + 1)
			' The brush is disposed right after the fill, because a new one is created on every
			' paint.
			gradientBackground.Dispose()
		End If

		'TEXT drawing
		If (_Text IsNot Nothing AndAlso _Text.Length > 0) Then
			Using fmt As New StringFormat()
				fmt.Alignment = _horizontalAlignment
				fmt.LineAlignment = _verticalAlignment

				Using textBrush As New SolidBrush(_textColor)
					' The layout box is shifted one pixel right and is two pixels taller than the
					' panel, which nudges vertically centred text slightly down.
					e.Graphics.DrawString(_Text, Me.Font, textBrush, New RectangleF(1, 0, Me.Width, Me.Height + 2), fmt)
				End Using
				' The optional white copy is drawn two pixels left and two up over the first,
				' which gives an embossed look.
				If _text3D Then e.Graphics.DrawString(_Text, Me.Font, Brushes.White, New RectangleF(-1, -2, Me.Width, Me.Height + 2), fmt)
			End Using
		End If

		'paint the title
		If _title.Length > 0 Then
			' The title uses TitleFont at the TitleBodyOffset point. Both style branches draw it
			' in the same place.
			Using titleBrush As New SolidBrush(_titleColor)
				If PanelStyle = GradientStyle.Normal Then
					e.Graphics.DrawString(_title, TitleFont, titleBrush, _titleBodyOffset.X, _titleBodyOffset.Y)
				Else
					e.Graphics.DrawString(_title, TitleFont, titleBrush, _titleBodyOffset.X, _titleBodyOffset.Y)
				End If
			End Using
		End If

		'paint the body
		If _body.Length > 0 Then
			Using bodyBrush As New SolidBrush(_textColor)
			' The body is wrapped inside a rectangle below the title, sized with the control's
			' Font rather than TitleFont. With the defaults, a 13-pixel font and a width of 400,
			' this gives x = 74 + 10 + 0 = 84, y = 10 + 13 + 10 - 5 = 28, and width = 400 - 0 - 74
			' - 15 = 311.
			e.Graphics.DrawString(_body,
						  Me.Font,
						  bodyBrush,
						  New RectangleF(_titleBodyOffset.X + 10 + _bodyOffset.X,
									  _titleBodyOffset.Y + Font.Height + 10 + _bodyOffset.Y,
									  Me.Width - _bodyOffset.X - _titleBodyOffset.X - BodyWidthPadding,
									  Me.Height))
			End Using
		End If

		'paint the image
		If _image IsNot Nothing Then
			If _imageAlignment = ImageAlignmentFlag.None Then
				' The image is drawn at its native size at ImageOffset, measured from the
				' top-left.
				e.Graphics.DrawImage(_image, New Rectangle(_imageOffset.X, _imageOffset.Y, _image.Width, _image.Height))
			ElseIf _imageAlignment = ImageAlignmentFlag.BottomLeft Then
				' ImageOffset.Y is measured up from the bottom edge. For example, a height of 67,
				' an image 48 tall and an offset of 11 give y = 8.
				e.Graphics.DrawImage(_image, _imageOffset.X, (Me.Height - _image.Height) - _imageOffset.Y)
			ElseIf _imageAlignment = ImageAlignmentFlag.BottomCenter Then
				' The image is centred horizontally with integer division, and ImageOffset.X is
				' ignored for this alignment.
				e.Graphics.DrawImage(_image, (Me.Width \ 2) - (_image.Width \ 2), (Me.Height - _image.Height) - _imageOffset.Y)
			ElseIf _imageAlignment = ImageAlignmentFlag.BottomRight Then
				' ImageOffset.X is measured in from the right edge and ImageOffset.Y up from the
				' bottom.
				e.Graphics.DrawImage(_image, (Me.Width - _image.Width) - _imageOffset.X, (Me.Height - _image.Height) - _imageOffset.Y)
			End If
		End If

		'paint the highlight if haven't set the bottom
		If _displayGradient AndAlso PanelStyle = GradientStyle.Vista Then
			' The brush fades over Height \ 2 + 8 rows, but only Height \ 2 - HighlightBottom rows
			' are filled, so the highlight ends partway through its fade. At a height of 67 with
			' HighlightBottom 9, that is 24 of 41 rows.
			gradientHighlight = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, Me.Width, Me.Height \ 2 + 8), Color.FromArgb(HighlightAlpha, Color.White), Color.Transparent, Drawing2D.LinearGradientMode.Vertical)
			e.Graphics.FillRectangle(gradientHighlight, 0, 0, Me.Width, (Me.Height \ 2) - HighlightBottom)
			gradientHighlight.Dispose()
		End If

		'overlay
		If _overlayAlpha > 0 Then
			' The tint covers the whole panel, including text and image, using OverlayAlpha as its
			' strength.
			Using overlayBrush As New SolidBrush(Color.FromArgb(_overlayAlpha, _overlayColour))
				e.Graphics.FillRectangle(overlayBrush, 0, 0, Me.Width, Me.Height)
			End Using
		End If

		Select Case _borderStyle
			Case BorderFlags.SingleSolid
				Using borderPen As New Pen(_borderColor)
					' Width - 1 and Height - 1 keep the pen's right and bottom lines on the last
					' visible pixel row and column.
					e.Graphics.DrawRectangle(borderPen, 0, 0, Me.Width - 1, Me.Height - 1)
				End Using
			Case BorderFlags.DoubleSolid
				' The outer ring is drawn in the highlight colour and a ring one pixel inside it
				' in the lowlight colour.
				Using highlightPen As New Pen(_borderHighlight), lowlightPen As New Pen(_borderLowlight)
					e.Graphics.DrawRectangle(highlightPen, 0, 0, Me.Width - 1, Me.Height - 1)
					e.Graphics.DrawRectangle(lowlightPen, 1, 1, Me.Width - 3, Me.Height - 3)
				End Using
			Case BorderFlags.SingleDash
				' ControlPaint.DrawBorder takes the full bounds rather than Width - 1, unlike
				' DrawRectangle.
				ControlPaint.DrawBorder(e.Graphics, New Rectangle(0, 0, Me.Width, Me.Height), _borderColor, ButtonBorderStyle.Dashed)
			Case BorderFlags.SingleDotted
				ControlPaint.DrawBorder(e.Graphics, New Rectangle(0, 0, Me.Width, Me.Height), _borderColor, ButtonBorderStyle.Dotted)
			Case BorderFlags.Single3D
				' The top and left lines use the highlight colour; the right and bottom lines use
				' the lowlight colour.
				Using highlightPen As New Pen(_borderHighlight), lowlightPen As New Pen(_borderLowlight)
					e.Graphics.DrawLine(highlightPen, 0, 0, Me.Width - 1, 0)
					e.Graphics.DrawLine(lowlightPen, Me.Width - 1, 0, Me.Width - 1, Me.Height - 2)
					e.Graphics.DrawLine(lowlightPen, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
					e.Graphics.DrawLine(highlightPen, 0, 0, 0, Me.Height - 2)
				End Using
		End Select

		' Two-pixel 3D styles sit two rows up from the bottom; the single-line outer and inner
		' styles need only one.
		Dim bottomOffset As Integer = 2
		If (_bordersStyle = Windows.Forms.Border3DStyle.SunkenOuter OrElse _bordersStyle = Windows.Forms.Border3DStyle.RaisedOuter OrElse _bordersStyle = Windows.Forms.Border3DStyle.SunkenInner OrElse _bordersStyle = Windows.Forms.Border3DStyle.RaisedInner) Then bottomOffset = 1

		'draw the 3d top border
		If (_borders And BordersFlag.Top) = BordersFlag.Top Then
			' Starting at x -4 with a width 24 wider than the panel puts the rectangle's left and
			' right sides outside the visible area, so only its horizontal edge shows.
			ControlPaint.DrawBorder3D(e.Graphics, -4, 0, Me.Width + (2 * 12), 0, _bordersStyle)
		End If

		'draw the 3d bottom border
		If (_borders And BordersFlag.Bottom) = BordersFlag.Bottom Then
			' The rectangle starts bottomOffset rows above the bottom and is 16 tall, so only its
			' top edge lands inside the panel. For example, a height of 67 with the Etched style
			' gives y = 65.
			ControlPaint.DrawBorder3D(e.Graphics, -4, Me.Height - bottomOffset, Me.Width + (2 * 12), 16, _bordersStyle)
		End If

		'draw the 3d left border
		If (_borders And BordersFlag.Left) = BordersFlag.Left Then
			' A zero width, together with a top at -1 and a height four taller than the panel,
			' leaves only the vertical line at x 0 visible.
			ControlPaint.DrawBorder3D(e.Graphics, 0, -1, 0, Me.Height + (2 * 2), _bordersStyle)
		End If

		'draw the 3d right border
		If (_borders And BordersFlag.Right) = BordersFlag.Right Then
			' The rectangle starts two pixels in from the right edge and reaches far past it, so
			' only its left side appears along the panel's right edge.
			ControlPaint.DrawBorder3D(e.Graphics, Me.Width - 2, -1, Me.Width - 2, Me.Height + (2 * 2), _bordersStyle)
		End If

	End Sub

	''' <summary>
	''' The starting color for the gradient. Default is White.
	''' </summary>
	<Category(""), DefaultValue(GetType(Color), "White"), Browsable(True), Description("")>
	Public Property StartColor() As Color
		Get
			Return _startColor
		End Get
		Set(ByVal value As Color)
			_startColor = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Read only in Vista style, where it colours the flat middle band of the blend.
	''' </summary>
	<Category(""), DefaultValue(GetType(System.Drawing.SystemColors), "ScrollBar"), Browsable(True), Description("")>
	Public Property MiddleColor() As Color
		Get
			Return _middleColor
		End Get
		Set(ByVal value As Color)
			_middleColor = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' The end, or finishing, color for the gradient. Default is (230,230,230).
	''' </summary>
	<Category(""), DefaultValue("230,230,230"), Browsable(True), Description("")>
	Public Property EndColor() As Color
		Get
			Return _endColor
		End Get
		Set(ByVal value As Color)
			_endColor = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' The strength of the highlight when PanelStyle is set to Vista.
	''' Range 0 - 255. Default is 200.
	''' </summary>
	<Category(""), Description("The strength of the highlight when PanelStyle is set to Vista. Range 0 - 255. Default is 200."), DefaultValue(200), Browsable(True)>
	Public Property HighlightAlpha() As Integer
		Get
			Return _highlightAlpha
		End Get
		Set(ByVal value As Integer)
			_highlightAlpha = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Pixels trimmed from half the panel height when filling the Vista highlight; a larger value
	''' gives a shorter highlight.
	''' </summary>
	<Category(""), Description(""), DefaultValue(4), Browsable(True)>
	Public Property HighlightBottom() As Integer
		Get
			Return _highlightBottom
		End Get
		Set(ByVal value As Integer)
			_highlightBottom = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' The System.Drawing.Drawing2D.LinearGradientMode object to use when rendering the gradient.
	''' Default is Horizontal.
	''' </summary>
	<DefaultValue(GetType(Drawing2D.LinearGradientMode), "Horizontal")>
	Public Property GradientDirection() As Drawing2D.LinearGradientMode
		Get
			Return _GradientDirection
		End Get
		Set(ByVal value As Drawing2D.LinearGradientMode)
			_GradientDirection = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Degrees applied to the brush transform; OnPaint skips the rotation unless the value is above
	''' zero.
	''' </summary>
	<Category("Appearance"), Description(""), DefaultValue(0), Browsable(True)>
	Public Property GradientAngle() As Integer
		Get
			Return _gradientAngle
		End Get
		Set(ByVal value As Integer)
			_gradientAngle = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' The color that is overlayed and gets blended with the rest of the control.
	''' Default is White.
	''' </summary>
	<Category(""), Description(""), DefaultValue(GetType(Color), ("White")), Browsable(True)>
	Public Property OverlayColour() As Color
		Get
			Return _overlayColour
		End Get
		Set(ByVal value As Color)
			_overlayColour = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Strength of the overlay colour.
	''' Range 0 - 255. Default is 0.
	''' </summary>
	<Category(""), Description(""), DefaultValue(0), Browsable(True)>
	Public Property OverlayAlpha() As Integer
		Get
			Return _overlayAlpha
		End Get
		Set(ByVal value As Integer)
			_overlayAlpha = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), Description(""), DefaultValue(GetType(Color), ("Black")), Browsable(True)>
	Public Property TextShadowColor() As Color
		Get
			Return _textShadowColor
		End Get
		Set(ByVal value As Color)
			_textShadowColor = value
			Me.Invalidate()
		End Set
	End Property

	<DefaultValue(GetType(Color), ("Black"))>
	Public Property TextColor() As Color
		Get
			Return _textColor
		End Get
		Set(ByVal value As Color)
			_textColor = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' This is separate from Control.Text; OnPaint draws it across the whole panel using the two
	''' alignment properties below.
	''' </summary>
	<DefaultValue("")>
	Public Property TextString() As String
		Get
			Return _Text
		End Get
		Set(ByVal value As String)
			_Text = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Sets or gets the style that the panel as a whole should be rendered in.
	''' Default is Normal.
	''' </summary>
	<Category(""), DefaultValue(GetType(GradientStyle), ("Normal")), Browsable(True), Description("Gets or sets the style that the panel as a whole should be rendered in. Default is Normal.")>
	Public Property PanelStyle() As GradientStyle
		Get
			Return _panelStyle
		End Get
		Set(ByVal value As GradientStyle)
			_panelStyle = value
			Me.Invalidate()
		End Set
	End Property

	<DefaultValue(GetType(StringAlignment), "Center")>
	Public Property VerticalAlignment() As StringAlignment
		Get
			Return _verticalAlignment
		End Get
		Set(ByVal value As StringAlignment)
			_verticalAlignment = value
			Me.Invalidate()
		End Set
	End Property

	<DefaultValue(GetType(StringAlignment), "Center")>
	Public Property HorizontalAlignment() As StringAlignment
		Get
			Return _horizontalAlignment
		End Get
		Set(ByVal value As StringAlignment)
			_horizontalAlignment = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(System.Drawing.Text.TextRenderingHint), ("SystemDefault")), Browsable(True), Description("")>
	Public Property TextRenderingHint() As System.Drawing.Text.TextRenderingHint
		Get
			Return _textRenderingHint
		End Get
		Set(ByVal value As System.Drawing.Text.TextRenderingHint)
			_textRenderingHint = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(BordersFlag), ("None")), Browsable(True), Description("")>
	Public Property Borders() As BordersFlag
		Get
			Return _borders
		End Get
		Set(ByVal value As BordersFlag)
			_borders = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(Windows.Forms.Border3DStyle), ("Etched")), Browsable(True), Description("")>
	Public Property BordersStyle() As Windows.Forms.Border3DStyle
		Get
			Return _bordersStyle
		End Get
		Set(ByVal value As Windows.Forms.Border3DStyle)
			_bordersStyle = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Also controls the Vista highlight, which is drawn only alongside the gradient.
	''' </summary>
	<Category(""), DefaultValue(True), Browsable(True), Description("")>
	Public Property DisplayGradient() As Boolean
		Get
			Return _displayGradient
		End Get
		Set(ByVal value As Boolean)
			_displayGradient = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(False), Browsable(True), Description("")>
	Public Property Text3D() As Boolean
		Get
			Return _text3D
		End Get
		Set(ByVal value As Boolean)
			_text3D = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(Point), "74,10"), Browsable(True), Description("")>
	Public Property TitleBodyOffset() As Point
		Get
			Return _titleBodyOffset
		End Get
		Set(ByVal value As Point)
			_titleBodyOffset = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(Color), "Black"), Browsable(True), Description("")>
	Public Property TitleColor() As Color
		Get
			Return _titleColor
		End Get
		Set(ByVal value As Color)
			_titleColor = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(Font), "Arial"), Browsable(True), Description("")>
	Public Property TitleFont() As Font
		Get
			Return _titleFont
		End Get
		Set(ByVal value As Font)
			_titleFont = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(""), Browsable(True), Description("")>
	Public Property Title() As String
		Get
			Return _title
		End Get
		Set(ByVal value As String)
			_title = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(""), Browsable(True), Description("")>
	Public Property Body() As String
		Get
			Return _body
		End Get
		Set(ByVal value As String)
			' A pipe character becomes a line break, so a single-line entry in the designer can
			' produce multi-line body text; for example, "One|Two" is drawn on two lines.
			_body = value.Replace("|", vbNewLine)
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(Point), "0,-5"), Browsable(True), Description("")>
	Public Property BodyOffset() As Point
		Get
			Return _bodyOffset
		End Get
		Set(ByVal value As Point)
			_bodyOffset = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(15), Browsable(True), Description("")>
	Public Property BodyWidthPadding() As Integer
		Get
			Return _bodyWidthPadding
		End Get
		Set(ByVal value As Integer)
			_bodyWidthPadding = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(Drawing.Image), Nothing), Browsable(True), Description("")>
	Public Property Image() As Drawing.Image
		Get
			Return _image
		End Get
		Set(ByVal value As Drawing.Image)
			_image = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(Point), "14,11"), Browsable(True), Description("")>
	Public Property ImageOffset() As Point
		Get
			Return _imageOffset
		End Get
		Set(ByVal value As Point)
			_imageOffset = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(ImageAlignmentFlag), "None"), Browsable(True), Description("")>
	Public Property ImageAlignment() As ImageAlignmentFlag
		Get
			Return _imageAlignment
		End Get
		Set(ByVal value As ImageAlignmentFlag)
			_imageAlignment = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(System.Drawing.SystemColors), "ControlDark"), Browsable(True), Description("")>
	Public Property BorderHighlight() As Color
		Get
			Return _borderHighlight
		End Get
		Set(ByVal value As Color)
			_borderHighlight = value
			' Repaints only when the current outline style actually draws this colour.
			If _borderStyle = BorderFlags.Single3D OrElse _borderStyle = BorderFlags.DoubleSolid Then Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(System.Drawing.SystemColors), "ControlLightLight"), Browsable(True), Description("")>
	Public Property BorderLowlight() As Color
		Get
			Return _borderLowlight
		End Get
		Set(ByVal value As Color)
			_borderLowlight = value
			' Same rule as BorderHighlight: only Single3D and DoubleSolid read this colour.
			If _borderStyle = BorderFlags.Single3D OrElse _borderStyle = BorderFlags.DoubleSolid Then Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(""), Browsable(True), Description("This is typically the Cancel button.")>
	Public Property Button1Text() As String
		Get
			Return _button1Text
		End Get
		Set(ByVal value As String)
			_button1Text = value
			' Empty text hides the button. The buttons are then laid out again, even though
			' positions do not depend on visibility.
			Button1.Visible = value.Length > 0
			Button1.Text = value
			UpdateButtonPositions()
		End Set
	End Property

	<Category(""), DefaultValue(""), Browsable(True), Description("This is typically the Save button.")>
	Public Property Button2Text() As String
		Get
			Return _button2Text
		End Get
		Set(ByVal value As String)
			_button2Text = value
			Button2.Visible = value.Length > 0
			Button2.Text = value
			UpdateButtonPositions()
		End Set
	End Property

	<Category(""), DefaultValue(""), Browsable(True), Description("This is typically the Help button.")>
	Public Property Button3Text() As String
		Get
			Return _button3Text
		End Get
		Set(ByVal value As String)
			_button3Text = value
			Button3.Visible = value.Length > 0
			Button3.Text = value
			UpdateButtonPositions()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(BorderFlags), ("None")), Browsable(True), Description("")>
	Public Shadows Property BorderStyle() As BorderFlags
		Get
			Return _borderStyle
		End Get
		Set(ByVal value As BorderFlags)
			_borderStyle = value
			Me.Invalidate()
		End Set
	End Property

	<Category(""), DefaultValue(GetType(Color), ("Black")), Browsable(True), Description("")>
	Public Property BorderColor() As Color
		Get
			Return _borderColor
		End Get
		Set(ByVal value As Color)
			_borderColor = value
			Me.Invalidate()
		End Set
	End Property

	''' <summary>
	''' Buttons are laid out from the right edge leftwards with 5-pixel gaps, even when hidden. For
	''' example, at width 400 with 75-pixel buttons, Button1 sits at 319, Button2 at 239 and Button3
	''' at 159.
	''' </summary>
	Private Sub UpdateButtonPositions()
		' Change TabIndex order so buttons work like OK / Cancel buttons -- hitting enter
		' on the dialog will hit whichever button is the default button first.
		Button2.TabIndex = 0
		' Button2 gets the first tab stop ahead of Button1, so focus reaches it first.
		Button1.TabIndex = 1
		Button3.TabIndex = 3

		' Position all the buttons on the control
		Button1.Parent = Me
		Button2.Parent = Me
		Button3.Parent = Me

		' A fixed top of 7 puts the buttons near the top edge; in the 37-pixel footer preset this
		' places them roughly in the middle vertically.
		Button1.Top = 7
		Button2.Top = 7
		Button3.Top = 7

		Button1.Left = Me.Width - Button1.Width - 6
		' A right anchor keeps each button tracking the right edge between recalculations; the
		' Resize handler also recomputes the layout.
		Button1.Anchor = AnchorStyles.Right Or AnchorStyles.Top
		Button2.Left = Button1.Left - Button2.Width - 5
		Button2.Anchor = AnchorStyles.Right Or AnchorStyles.Top
		Button3.Left = Button2.Left - Button3.Width - 5
		Button3.Anchor = AnchorStyles.Right Or AnchorStyles.Top
	End Sub

	Private Sub GradientPanel_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
		' The layout is recomputed on every resize, because all button positions are derived from
		' the current Width.
		UpdateButtonPositions()
	End Sub

	Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
		' The clicked button is passed on as sender, so handlers receive the button rather than
		' the panel.
		RaiseEvent Button1Clicked(sender, e)
	End Sub
	Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
		RaiseEvent Button2Clicked(sender, e)
	End Sub
	Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
		RaiseEvent Button3Clicked(sender, e)
	End Sub
End Class
End Namespace
