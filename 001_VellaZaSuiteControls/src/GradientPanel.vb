' Paints a container control in layers: a gradient background in one of three styles, centred
' caption text, a title and body block, an image, a glossy highlight, a watermark, a colour
' overlay, a frame and individual edge lines, all drawn in that order in OnPaint. Every appearance
' property stores its backing field and calls Invalidate, so the next paint reads the new value.
' Three buttons are laid out right-aligned by UpdateButtonPositions, which runs after
' construction, on every resize and whenever a button's text changes, and their clicks are
' re-raised as panel events. At design time GradientPanelDesigner offers GradientPanelActionList
' presets, which set properties through TypeDescriptor, and GradientPanelBordersEditor shows a
' drop-down for the Borders flags. Option Compare Text makes every "=" string comparison in this
' file case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Security.Permissions
Imports System.Windows.Forms.Design
Imports System.Xml.Serialization
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty
Imports VellaZa.Suite.Controls.UITypeEditors

''' <summary>
''' Represents a versatile container, element styler and layout manager.
''' </summary>
<DefaultEvent("Button2Clicked"), DefaultProperty("Title"), Designer(GetType(GradientPanel.GradientPanelDesigner))>
<ToolboxBitmapAttribute(GetType(GradientPanel), "GradientPanel.bmp")>
<XmlType("Controls.GradientPanel")>
Partial Public Class GradientPanel

#Region "-- private variables --"
  ''' <summary>
  ''' Brush for the background gradient. It is rebuilt and disposed within each OnPaint call, so it
  ''' holds nothing usable between paints.
  ''' </summary>
  Private gradientBackground As LinearGradientBrush
  ''' <summary>
  ''' Brush for the top highlight in the Vista and MSE styles. Like the background brush, it is
  ''' created and disposed during a single paint.
  ''' </summary>
  Private gradientHighlight As LinearGradientBrush
  ''' <summary>
  ''' ColorBlend rebuilt on each paint for both the Vista and MSE styles. Its five colours must line
  ''' up one-to-one with the five entries of whichever positions array is assigned.
  ''' </summary>
  Private blendVista As ColorBlend
  ''' <summary>
  ''' Vista stops: start→middle over 0–0.4, a flat middle band from 0.4 to 0.6, then middle→end over
  ''' 0.6–1. On a 200-pixel-wide panel the brush spans 201 pixels, so the flat band runs from about
  ''' x=80 to x=121.
  ''' </summary>
  Private positionsVista() As Single
  ''' <summary>
  ''' MSE stops: the same layout as Vista, except the flat middle band ends at 0.55, which gives a
  ''' longer fade from the middle colour to the end colour.
  ''' </summary>
  Private positionsMse() As Single
#End Region

#Region "-- constructors --"

  ''' <summary>
  ''' Initializes a new instance of the GradientPanel, which initializes the defaults and renders the object.
  ''' </summary>
  Public Sub New()
    Me.InitializeComponent
    ' ResizeRedraw repaints the whole surface on resize, because the gradient and the centred and
    ' right-aligned parts depend on the full size. AllPaintingInWmPaint together with
    ' OptimizedDoubleBuffer paints through a back buffer to avoid flicker.
    ' SupportsTransparentBackColor allows a transparent BackColor.
    Me.SetStyle(ControlStyles.ContainerControl Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    Me.UpdateStyles()
    ' Both positions arrays are assigned here, before any paint can happen, because OnPaint hands
    ' them straight to the ColorBlend.
    Me.positionsVista = New Single() {0.0F, 0.4F, 0.5F, 0.6F, 1.0F}
    Me.positionsMse = New Single() {0.0F, 0.4F, 0.5F, 0.55F, 1.0F}
    ' Reassigns Size with the current width and a height one pixel smaller. Any actual size change
    ' raises Resize, whose handler also repositions the buttons.
    Me.Size = New Size(Me.Width, Me.Height - 1)
    ' Positions the buttons explicitly, so the layout is correct even if the Size assignment above
    ' raised no Resize.
    Me.UpdateButtonPositions
  End Sub

#End Region

#Region "-- OnPaint --"

  ''' <summary>
  ''' Each block below draws over the ones before it. As a result the highlight glosses the image
  ''' but not the watermark, and the overlay tints everything except the frame and edge lines.
  ''' </summary>
  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
    MyBase.OnPaint(e)

    ' Set before any text is drawn so that every text pass in this paint uses the chosen hint.
    e.Graphics.TextRenderingHint = Me._textRenderingHint

    If Me._displayGradient Then
      ' Normal style uses a two-colour brush in GradientDirection. Its rectangle starts one pixel
      ' before the origin and is one pixel larger, so the fill reaches every edge.
      If Me._panelStyle = GradientStyle.Normal Then
        Me.gradientBackground = New Drawing2D.LinearGradientBrush(New Rectangle(-1, -1, Me.Width + 1, Me.Height + 1), Me._startColor, Me._endColor, Me._gradientDirection)
      ElseIf Me._panelStyle = GradientStyle.Vista Then
        ' Vista: a horizontal brush from x=0 to x=Width+1. The two Black end colours have no
        ' visible effect, because InterpolationColors replaces them with the five-stop blend.
        Me.blendVista = New ColorBlend With {.Colors = {Me._startColor, Me._middleColor, Me._middleColor, Me._middleColor, Me._endColor}, .Positions = Me.positionsVista}
        Me.gradientBackground = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.Width + 1, 0), Color.Black, Color.Black)
        Me.gradientBackground.InterpolationColors = Me.blendVista
      ElseIf Me._panelStyle = GradientStyle.MSE Then
        ' MSE reuses the blend field but uses the MSE stops and a vertical brush. On a
        ' 26-pixel-high panel the span is 27 pixels, so the flat middle band runs from y≈10.8 to
        ' y≈14.9.
        Me.blendVista = New ColorBlend With {.Colors = {Me._startColor, Me._middleColor, Me._middleColor, Me._middleColor, Me._endColor}, .Positions = Me.positionsMse}
        Me.gradientBackground = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, Me.Height + 1), Color.Black, Color.Black) With {.InterpolationColors = Me.blendVista}
      End If
      ' Only a strictly positive angle rotates the brush, in degrees. Zero or a negative value
      ' leaves it unrotated.
      If Me._gradientAngle > 0 Then
        Me.gradientBackground.RotateTransform(Me._gradientAngle)
      End If
      ' The fill covers the same one-pixel-oversized rectangle as the Normal brush, so the
      ' outermost pixels are painted too.
      e.Graphics.FillRectangle(Me.gradientBackground, -1, -1, Me.Width + 1, Me.Height + 1)
      ' The brush is disposed as soon as the fill is done. The field must not be used after this
      ' point in the same paint.
      Me.gradientBackground.Dispose()
    End If

    ' Caption text is centred, word-wrapped and drawn in TextColor. With Text3D set, a shadow pass
    ' in TextShadowColor is drawn first, then the text pass on top. Both rectangles have the same
    ' vertical centre, Height/2−1, but horizontal centres two pixels apart: on a 200×60 panel
    ' these are (101,29) and (99,29). The shadow therefore shows two pixels to the right.
    If Me.TextString IsNot Nothing AndAlso Me.TextString.Length > 0 Then
      TextRenderer.DrawText(e.Graphics, Me.TextString, Font, New Rectangle(1, 0, Me.Width, Me.Height - 2), If(Me._text3D, Me._textShadowColor, Me._textColor), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
      If Me._text3D Then
        TextRenderer.DrawText(e.Graphics, Me.TextString, Font, New Rectangle(-1, -2, Me.Width, Me.Height + 2), Me._textColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
      End If
    End If

    If Me.Title.Length > 0 Then
      ' The title is drawn on one line in TitleFont and TitleColor, with its top-left corner at
      ' TitleBodyOffset. Its colour is independent of TextColor.
      TextRenderer.DrawText(e.Graphics, Me.Title, Me.TitleFont, Me._titleBodyOffset, Me._titleColor, TextFormatFlags.SingleLine)
    End If

    If Me.Body.Length > 0 Then
      ' The body always wraps. Near alignment adds no flag and so stays left-aligned. Center and
      ' Far add centring or right alignment.
      Dim Flags As TextFormatFlags = TextFormatFlags.WordBreak
      Select Case Me._bodyAlignment
        Case StringAlignment.Center
          Flags = Flags Or TextFormatFlags.HorizontalCenter
        Case StringAlignment.Far
          Flags = Flags Or TextFormatFlags.Right
      End Select
      ' The body box sits below the title using the control Font's height, not TitleFont's. With
      ' the defaults (offset 74,10; BodyOffset 0,−5; padding 15), a 13-pixel font and Width 400,
      ' the box starts at (84, 28) and is 311 wide. The height is the full control height, so
      ' overflowing text is clipped at the bottom edge.
      TextRenderer.DrawText(e.Graphics, Me.Body, Font, New Rectangle(Me._titleBodyOffset.X + 10 + Me._bodyOffset.X, Me._titleBodyOffset.Y + Me.Font.Height + 10 + Me._bodyOffset.Y, Me.Width - Me._bodyOffset.X - Me._titleBodyOffset.X - Me.BodyWidthPadding, Me.Height), Me._textColor, Flags)
    End If

    ' The image is always drawn at its own pixel size. None treats ImageOffset as the top-left
    ' corner. The Middle and Bottom cases subtract the Y offset, so a positive Y moves the image
    ' up. Right alignments measure X from the right edge. MiddleCenter and BottomCenter ignore X.
    ' Hide and Tile draw nothing here.
    If Me._image IsNot Nothing Then
      If Me._imageAlignment = ImageAlignmentFlag.None Then
        e.Graphics.DrawImage(Me._image, New Rectangle(Me._imageOffset.X, Me._imageOffset.Y, Me._image.Width, Me._image.Height))
      ElseIf Me._imageAlignment = ImageAlignmentFlag.MiddleLeft Then
        ' Integer division centres the image vertically. For example, with Height 67, an image 48
        ' high and offset Y 10, the top is 33 − 24 − 10 = −1.
        e.Graphics.DrawImage(Me._image, Me._imageOffset.X, Me.Height \ 2 - Me._image.Height \ 2 - Me._imageOffset.Y, Me._image.Width, Me._image.Height)
      ElseIf Me._imageAlignment = ImageAlignmentFlag.MiddleRight Then
        e.Graphics.DrawImage(Me._image, Me.Width - Me._image.Width - Me._imageOffset.X, Me.Height \ 2 - Me._image.Height \ 2 - Me._imageOffset.Y, Me._image.Width, Me._image.Height)
      ElseIf Me._imageAlignment = ImageAlignmentFlag.MiddleCenter Then
        e.Graphics.DrawImage(Me._image, Me.Width \ 2 - Me._image.Width \ 2, Me.Height \ 2 - Me._image.Height \ 2 - Me._imageOffset.Y, Me._image.Width, Me._image.Height)
      ElseIf Me._imageAlignment = ImageAlignmentFlag.BottomLeft Then
        e.Graphics.DrawImage(Me._image, Me._imageOffset.X, Me.Height - Me._image.Height - Me._imageOffset.Y, Me._image.Width, Me._image.Height)
      ElseIf Me._imageAlignment = ImageAlignmentFlag.BottomCenter Then
        e.Graphics.DrawImage(Me._image, Me.Width \ 2 - Me._image.Width \ 2, Me.Height - Me._image.Height - Me._imageOffset.Y, Me._image.Width, Me._image.Height)
      ElseIf Me._imageAlignment = ImageAlignmentFlag.BottomRight Then
        e.Graphics.DrawImage(Me._image, Me.Width - Me._image.Width - Me._imageOffset.X, Me.Height - Me._image.Height - Me._imageOffset.Y, Me._image.Width, Me._image.Height)
      End If
    End If

    ' The highlight is drawn only when the gradient is shown in the Vista or MSE style. The brush
    ' fades vertically from HighlightColor at HighlightAlpha to transparent over Height\2+8
    ' pixels, but only Height\2−HighlightBottom pixels are filled. With Height 67 and
    ' HighlightBottom 9, the brush spans 41 pixels and the fill covers the top 24. Color.FromArgb
    ' throws for an alpha outside 0–255.
    If Me._displayGradient AndAlso (Me._panelStyle = GradientStyle.Vista OrElse Me._panelStyle = GradientStyle.MSE) Then
      Me.gradientHighlight = New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, Me.Width, Me.Height \ 2 + 8), Color.FromArgb(Me.HighlightAlpha, Me._highlightColor), Color.Transparent, LinearGradientMode.Vertical)
      e.Graphics.FillRectangle(Me.gradientHighlight, 0, 0, Me.Width, Me.Height \ 2 - Me.HighlightBottom)
      Me.gradientHighlight.Dispose()
    End If

    ' Watermark placement follows the image rules, with two differences. MiddleCenter here also
    ' subtracts the X offset. Tile fills the clip rectangle with the texture brush built in the
    ' Watermark setter. Hide draws nothing.
    If Me._watermark IsNot Nothing Then
      Select Case Me._watermarkAlignment
        Case ImageAlignmentFlag.None
          e.Graphics.DrawImage(Me._watermark, New Rectangle(Me._watermarkOffset.X, Me._watermarkOffset.Y, Me._watermark.Width, Me._watermark.Height))
        Case ImageAlignmentFlag.MiddleLeft
          e.Graphics.DrawImage(Me._watermark, Me._watermarkOffset.X, Me.Height \ 2 - Me._watermark.Height \ 2 - Me._watermarkOffset.Y, Me._watermark.Width, Me._watermark.Height)
        Case ImageAlignmentFlag.MiddleCenter
          e.Graphics.DrawImage(Me._watermark, Me.Width \ 2 - Me._watermark.Width \ 2 - Me.WatermarkOffset.X, Me.Height \ 2 - Me._watermark.Height \ 2 - Me._watermarkOffset.Y, Me._watermark.Width, Me._watermark.Height)
        Case ImageAlignmentFlag.MiddleRight
          e.Graphics.DrawImage(Me._watermark, Me.Width - Me._watermark.Width - Me._watermarkOffset.X, Me.Height \ 2 - Me._watermark.Height \ 2 - Me._watermarkOffset.Y, Me._watermark.Width, Me._watermark.Height)
        Case ImageAlignmentFlag.BottomLeft
          e.Graphics.DrawImage(Me._watermark, Me._watermarkOffset.X, Me.Height - Me._watermark.Height - Me._watermarkOffset.Y, Me._watermark.Width, Me._watermark.Height)
        Case ImageAlignmentFlag.BottomCenter
          e.Graphics.DrawImage(Me._watermark, Me.Width \ 2 - Me._watermark.Width \ 2, Me.Height - Me._watermark.Height - Me._watermarkOffset.Y, Me._watermark.Width, Me._watermark.Height)
        Case ImageAlignmentFlag.BottomRight
          e.Graphics.DrawImage(Me._watermark, Me.Width - Me._watermark.Width - Me._watermarkOffset.X, Me.Height - Me._watermark.Height - Me._watermarkOffset.Y, Me._watermark.Width, Me._watermark.Height)
        Case ImageAlignmentFlag.Tile
          e.Graphics.FillRectangle(Me._watermarkTiled, e.ClipRectangle)
      End Select
    End If

    ' A positive OverlayAlpha tints the entire control with OverlayColour at that alpha. FromArgb
    ' requires the value to stay within 0–255.
    If Me._overlayAlpha > 0 Then
      Using overlayBrush As New SolidBrush(Color.FromArgb(Me._overlayAlpha, Me._overlayColour))
        e.Graphics.FillRectangle(overlayBrush, 0, 0, Me.Width, Me.Height)
      End Using
    End If

    ' Frame around the whole control, chosen by BorderStyle. Rectangles use Width−1 and Height−1
    ' because a one-pixel pen on DrawRectangle covers one pixel more than the given size.
    ' DoubleSolid draws the highlight colour outside and the lowlight colour one pixel inside.
    ' Single3D draws the highlight colour on the top and left and the lowlight colour on the right
    ' and bottom. None draws nothing.
    Select Case Me._borderStyle
      Case BorderFlags.SingleSolid
        Using solidPen As New Pen(Me._borderColor)
          e.Graphics.DrawRectangle(solidPen, 0, 0, Me.Width - 1, Me.Height - 1)
        End Using
      Case BorderFlags.DoubleSolid
        Using outerPen As New Pen(Me._borderHighlight), innerPen As New Pen(Me._borderLowlight)
          e.Graphics.DrawRectangle(outerPen, 0, 0, Me.Width - 1, Me.Height - 1)
          e.Graphics.DrawRectangle(innerPen, 1, 1, Me.Width - 3, Me.Height - 3)
        End Using
      Case BorderFlags.SingleDash
        ControlPaint.DrawBorder(e.Graphics, New Rectangle(0, 0, Me.Width, Me.Height), Me._borderColor, ButtonBorderStyle.Dashed)
      Case BorderFlags.SingleDotted
        ControlPaint.DrawBorder(e.Graphics, New Rectangle(0, 0, Me.Width, Me.Height), Me._borderColor, ButtonBorderStyle.Dotted)
      Case BorderFlags.Single3D
        Using highPen As New Pen(Me._borderHighlight), lowPen As New Pen(Me._borderLowlight)
          e.Graphics.DrawLine(highPen, 0, 0, Me.Width - 1, 0)
          e.Graphics.DrawLine(lowPen, Me.Width - 1, 0, Me.Width - 1, Me.Height - 2)
          e.Graphics.DrawLine(lowPen, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
          e.Graphics.DrawLine(highPen, 0, 0, 0, Me.Height - 2)
        End Using
    End Select

    Dim BotHeight As Integer = 2
    If Me._bordersStyle = Border3DStyle.RaisedOuter OrElse Me._bordersStyle = Border3DStyle.SunkenOuter OrElse Me._bordersStyle = Border3DStyle.SunkenInner OrElse Me._bordersStyle = Border3DStyle.RaisedInner OrElse Me._bordersStyle = Border3DStyle.Flat Then
      BotHeight = 1
    End If

    ' Each edge is tested as a separate bit, so any combination of edges is drawn. The top 3D
    ' rectangle has zero height and starts 4 pixels left of the control with a width 24 pixels
    ' beyond it, so the line runs past both ends.
    If (Me._borders And BordersFlag.Top) = BordersFlag.Top Then
      If Me._bordersStyle <> Border3DStyle.Flat Then
        ControlPaint.DrawBorder3D(e.Graphics, -4, 0, Me.Width + 24, 0, Me._bordersStyle)
      Else
        ' Flat edges use a shared pen that is created on first need. The BorderColor setter
        ' replaces this pen, so a colour change reaches these lines.
        If Me._borderColorPen Is Nothing Then
          Me._borderColorPen = New Pen(Me._borderColor)
        End If
        e.Graphics.DrawLine(Me._borderColorPen, 0, 0, Me.Width - 1, 0)
      End If
    End If
    If (Me._borders And BordersFlag.Bottom) = BordersFlag.Bottom Then
      If Me._bordersStyle <> Border3DStyle.Flat Then
        ' The bottom 3D rectangle begins at Height−BotHeight and is 16 high, reaching below the
        ' control, so only its top lines fall inside the visible area.
        ControlPaint.DrawBorder3D(e.Graphics, -4, Me.Height - BotHeight, Me.Width + 24, 16, Me._bordersStyle)
      Else
        If Me._borderColorPen Is Nothing Then
          Me._borderColorPen = New Pen(Me._borderColor)
        End If
        ' A Flat bottom line at Height−1, which is y=25 on a 26-pixel MSE header, drawn in
        ' BorderColor.
        e.Graphics.DrawLine(Me._borderColorPen, -4, Me.Height - BotHeight, Me.Width + 24, Me.Height - BotHeight)
      End If
    End If
    If (Me._borders And BordersFlag.Left) = BordersFlag.Left Then
      ' Left and right edges always use ControlPaint's 3D drawing, even when BordersStyle is Flat.
      ' Left is a zero-width rectangle at x=0.
      ControlPaint.DrawBorder3D(e.Graphics, 0, -1, 0, Me.Height + 4, Me._bordersStyle)
    End If
    If (Me._borders And BordersFlag.Right) = BordersFlag.Right Then
      ' The right edge rectangle starts at x=Width−1 and is Width−1 wide, so only its left side
      ' lands on the control's last column.
      ControlPaint.DrawBorder3D(e.Graphics, Me.Width - 1, -1, Me.Width - 1, Me.Height + 4, Me._bordersStyle)
    End If

  End Sub

#End Region

#Region "-- GradientPanelActionList --"
  ''' <summary>
  ''' Class embraces a collection of designer action list items, which can be bound to a single designer action list item 
  ''' in the Visual Studio .NET design environment which allows actual textual strings and graphics (icons) to be rendered in the  
  ''' actions visual user interface. ActionList items set simple properties on the associated object. Each is an instance of a 
  ''' DesignerActionItem derived class. The designer framework includes some predefined types derived from DesignerActionItem 
  ''' including DesignerActionMethodItem, DesignerActionPropertyItem, DesignerActionTextItem, and DesignerActionHeaderItem. 
  ''' This class uses DesignerActionMethodItem, passing it the method name to call when the item is invoked from the designer 
  ''' design-surface smart-tags or context menu.
  ''' </summary>
  Public Class GradientPanelActionList
    Inherits DesignerActionList
    ''' <summary>
    ''' UI service fetched once in the constructor. Each preset calls it to close the smart-tag
    ''' panel before changing properties.
    ''' </summary>
    Private _designerService As DesignerActionUIService
    ''' <summary>
    ''' The panel these presets modify, set once from the component passed to the constructor.
    ''' </summary>
    Private _gradientPanel As GradientPanel

    ''' <param name="component">the gradient panel object to which this actionlist applies</param>
    ''' <remarks>
    ''' AutoShow Property - true, means when the item is dropped (automatically or manually) on the design surface or the control 
    ''' is selected, pop open the smart tag area.
    ''' </remarks>
    Public Sub New(ByVal component As IComponent)
      MyBase.New(component)
      ' CType throws InvalidCastException if the component is not a GradientPanel.
      Me._gradientPanel = CType(component, GradientPanel)
      Me._designerService = GetService(GetType(DesignerActionUIService))
      ' AutoShow opens the smart-tag panel automatically when the control is added to or selected
      ' on the design surface.
      Me.AutoShow = True
    End Sub

#Region "properties"
    ''' <summary>
    ''' The getter returns the attached panel. The setter writes a property named "GradientPanel" on
    ''' that panel through its property descriptor, not the field of this list.
    ''' </summary>
    <Editor(GetType(GradientPanelBordersEditor), GetType(UITypeEditor))>
    Public Property GradientPanel() As GradientPanel
      Get
        Return Me._gradientPanel
      End Get
      Set(ByVal value As GradientPanel)
        Me.SetControlProperty("GradientPanel", value)
      End Set
    End Property
#End Region

    ''' <summary>
    ''' Setting through the PropertyDescriptor notifies the design host of the change, which a
    ''' direct property assignment would not do.
    ''' </summary>
    Private Sub SetControlProperty(ByVal property_name As String, ByVal value As Object)
      TypeDescriptor.GetProperties(Me._gradientPanel).Item(property_name).SetValue(Me._gradientPanel, value)
    End Sub

    ''' <summary>
    ''' A header followed by ten method items, shown in this order. Each string names a private Sub
    ''' below that the designer invokes by name, so renaming a Sub means changing its string here
    ''' too. False keeps each item off the designer verb menu.
    ''' </summary>
    Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
      Return New DesignerActionItemCollection From {
        New DesignerActionHeaderItem("Preset Styles"),
        New DesignerActionMethodItem(Me, "PresetStyle_HeaderVista", "Header: Vista Style", False),
        New DesignerActionMethodItem(Me, "PresetStyle_HeaderVistaCompact", "Header: Vista Style (compact)", False),
        New DesignerActionMethodItem(Me, "PresetStyle_HeaderMSE", "Header: MSE Style", False),
        New DesignerActionMethodItem(Me, "PresetStyle_HeaderVellaZa", "Header: VellaZa Style", False),
        New DesignerActionMethodItem(Me, "PresetStyle_HeaderVellaZaCompact", "Header: VellaZa Style (compact)", False),
        New DesignerActionMethodItem(Me, "PresetStyle_HeaderVellaZaCompact2", "Header: VellaZa Style 2 (compact)", False),
        New DesignerActionMethodItem(Me, "PresetStyle_BackgroundGradient", "Background: VellaZa Gradient", False),
        New DesignerActionMethodItem(Me, "PresetStyle_BannerInformation", "Banner: Information", False),
        New DesignerActionMethodItem(Me, "PresetStyle_FooterVista", "Footer: Vista Style", False),
        New DesignerActionMethodItem(Me, "PresetStyle_FooterVellaZa", "Footer: VellaZa Style", False)
        }
    End Function

    ''' <summary>
    ''' Resolves a property descriptor on the panel by name. Every preset writes through these
    ''' descriptors so the design host records each change. An unknown name throws
    ''' ArgumentException, with the name as the parameter name.
    ''' </summary>
    Private Function GetPropertyByName(propName As String) As PropertyDescriptor
      Dim prop As PropertyDescriptor = Nothing
      prop = TypeDescriptor.GetProperties(Me.GradientPanel)(propName)
      If prop Is Nothing Then
        Throw New ArgumentException("Invalid property.", propName)
      Else
        Return prop
      End If
    End Function


    ''' <summary>
    ''' Header preset with a horizontal Vista gradient in system colours and an etched bottom edge.
    ''' Placeholder title and body text are written only when none, or the placeholder, is already
    ''' present, so user text survives. Button texts are cleared, which hides all three buttons.
    ''' </summary>
    Private Sub PresetStyle_HeaderVista()
      Me._designerService.HideUI(Me.Component)
      ' Only default-named panels, or ones named graFooter (compared case-insensitively), are
      ' renamed. Any exception from the rename is swallowed, so a name the designer rejects leaves
      ' the old name and the rest of the preset still runs.
      Try
        If Me._gradientPanel.Name.StartsWith("GradientPanel") OrElse Me._gradientPanel.Name = "graFooter"
          GetPropertyByName("Name").SetValue(Me._gradientPanel, "graHeader")
        End If
      Catch ex As Exception
      End Try
      GetPropertyByName("Button1Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button2Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button3Text").SetValue(Me._gradientPanel, "")
      ' For example, with Title "Orders" the whole block is skipped: title, offset, highlight
      ' bottom and body stay as they are, and only the unconditional settings after it apply.
      If Me._gradientPanel.Title Is Nothing OrElse Me._gradientPanel.Title.Length = 0 OrElse Me._gradientPanel.Title = "Title"
        GetPropertyByName("Title").SetValue(Me._gradientPanel, "Title")
        GetPropertyByName("TitleBodyOffset").SetValue(Me._gradientPanel, New Point(Me._gradientPanel.TitleBodyOffset.X, 15))
        GetPropertyByName("Height").SetValue(Me._gradientPanel, 67)
        GetPropertyByName("HighlightBottom").SetValue(Me._gradientPanel, 9)
        If Me._gradientPanel.Body Is Nothing OrElse Me._gradientPanel.Body.Length = 0 OrElse Me._gradientPanel.Body = "Body text."
          GetPropertyByName("Body").SetValue(Me._gradientPanel, "Body text.")
        End If
      End If
      ' Height is set again outside the title block, so it is 67 whichever branch ran.
      GetPropertyByName("Height").SetValue(Me._gradientPanel, 67)
      GetPropertyByName("Dock").SetValue(Me._gradientPanel, DockStyle.Top)
      ' Without an image, only the vertical image offset is moved to 10, and the current
      ' horizontal offset is kept.
      If Me._gradientPanel.Image Is Nothing
        GetPropertyByName("ImageOffset").SetValue(Me._gradientPanel, New Point(Me._gradientPanel.ImageOffset.X, 10))
      End If
      ' Bottom etched edge only, with no frame, so the header is separated from the content below
      ' it by a single line.
      GetPropertyByName("Borders").SetValue(Me._gradientPanel, BordersFlag.Bottom)
      GetPropertyByName("BordersStyle").SetValue(Me._gradientPanel, Border3DStyle.Etched)
      GetPropertyByName("BorderStyle").SetValue(Me._gradientPanel, BorderFlags.None)
      GetPropertyByName("GradientDirection").SetValue(Me._gradientPanel, LinearGradientMode.Vertical)
      GetPropertyByName("GradientAngle").SetValue(Me._gradientPanel, 0)
      GetPropertyByName("PanelStyle").SetValue(Me._gradientPanel, GradientStyle.Vista)
      GetPropertyByName("StartColor").SetValue(Me._gradientPanel, SystemColors.Control)
      GetPropertyByName("MiddleColor").SetValue(Me._gradientPanel, SystemColors.ScrollBar)
      GetPropertyByName("EndColor").SetValue(Me._gradientPanel, SystemColors.Control)
    End Sub

    ''' <summary>
    ''' Runs the full Vista preset first, then overrides the offset, highlight bottom and height.
    ''' These lines must follow the call, or the full preset would overwrite them.
    ''' </summary>
    Private Sub PresetStyle_HeaderVistaCompact()
      Me.PresetStyle_HeaderVista
      GetPropertyByName("TitleBodyOffset").SetValue(Me._gradientPanel, New Point(60, 10))
      GetPropertyByName("HighlightBottom").SetValue(Me._gradientPanel, 8)
      GetPropertyByName("Height").SetValue(Me._gradientPanel, 54)
    End Sub

    ''' <summary>
    ''' Slim header with a vertical MSE gradient from dim grey to white. Unlike the other headers it
    ''' always clears the body and fixes the title offset, so any existing body text is lost. With
    ''' Height 26 and a Flat bottom edge, the line is drawn at y=25 in BorderColor.
    ''' </summary>
    Private Sub PresetStyle_HeaderMSE()
      Me._designerService.HideUI(Me.Component)
      Try
        If Me._gradientPanel.Name.StartsWith("GradientPanel") OrElse Me._gradientPanel.Name = "graFooter"
          GetPropertyByName("Name").SetValue(Me._gradientPanel, "graHeader")
        End If
      Catch ex As Exception
      End Try
      GetPropertyByName("Button1Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button2Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button3Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("TitleBodyOffset").SetValue(Me._gradientPanel, New Point(2, 4))
      GetPropertyByName("HighlightBottom").SetValue(Me._gradientPanel, 1)
      ' The highlight is drawn at alpha 150 and covers the top 26\2−1 = 12 pixels.
      GetPropertyByName("HighlightAlpha").SetValue(Me._gradientPanel, 150)
      GetPropertyByName("Body").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Height").SetValue(Me._gradientPanel, 26)
      GetPropertyByName("Dock").SetValue(Me._gradientPanel, DockStyle.Top)
      GetPropertyByName("ImageOffset").SetValue(Me._gradientPanel, New Point(2, 4))
      GetPropertyByName("Borders").SetValue(Me._gradientPanel, BordersFlag.Bottom)
      GetPropertyByName("BordersStyle").SetValue(Me._gradientPanel, Border3DStyle.Flat)
      GetPropertyByName("BorderStyle").SetValue(Me._gradientPanel, BorderFlags.None)
      GetPropertyByName("GradientDirection").SetValue(Me._gradientPanel, LinearGradientMode.Vertical)
      GetPropertyByName("GradientAngle").SetValue(Me._gradientPanel, 0)
      GetPropertyByName("PanelStyle").SetValue(Me._gradientPanel, GradientStyle.MSE)
      GetPropertyByName("StartColor").SetValue(Me._gradientPanel, Color.DimGray)
      GetPropertyByName("MiddleColor").SetValue(Me._gradientPanel, Color.DarkGray)
      GetPropertyByName("EndColor").SetValue(Me._gradientPanel, Color.White)
    End Sub

    ''' <summary>
    ''' Same flow as the Vista header, but with a Normal vertical gradient from white to light grey.
    ''' MiddleColor is not touched, because the Normal style does not read it.
    ''' </summary>
    Private Sub PresetStyle_HeaderVellaZa()
      Me._designerService.HideUI(Me.Component)
      Try
        If Me._gradientPanel.Name.StartsWith("GradientPanel") OrElse Me._gradientPanel.Name = "graFooter"
          GetPropertyByName("Name").SetValue(Me._gradientPanel, "graHeader")
        End If
      Catch ex As Exception
      End Try
      GetPropertyByName("Button1Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button2Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button3Text").SetValue(Me._gradientPanel, "")
      If Me._gradientPanel.Title Is Nothing OrElse Me._gradientPanel.Title.Length = 0 OrElse Me._gradientPanel.Title = "Title"
        GetPropertyByName("Title").SetValue(Me._gradientPanel, "Title")
        GetPropertyByName("TitleBodyOffset").SetValue(Me._gradientPanel, New Point(Me._gradientPanel.TitleBodyOffset.X, 15))
        GetPropertyByName("HighlightBottom").SetValue(Me._gradientPanel, 9)
        If Me._gradientPanel.Body Is Nothing OrElse Me._gradientPanel.Body.Length = 0 OrElse Me._gradientPanel.Body = "Body text."
          GetPropertyByName("Body").SetValue(Me._gradientPanel, "Body text.")
        End If
      End If
      GetPropertyByName("Dock").SetValue(Me._gradientPanel, DockStyle.Top)
      GetPropertyByName("Height").SetValue(Me._gradientPanel, 67)
      If Me._gradientPanel.Image Is Nothing
        GetPropertyByName("ImageOffset").SetValue(Me._gradientPanel, New Point(Me._gradientPanel.ImageOffset.X, 10))
      End If
      GetPropertyByName("Borders").SetValue(Me._gradientPanel, BordersFlag.Bottom)
      GetPropertyByName("BordersStyle").SetValue(Me._gradientPanel, Border3DStyle.Etched)
      GetPropertyByName("BorderStyle").SetValue(Me._gradientPanel, BorderFlags.None)
      GetPropertyByName("GradientDirection").SetValue(Me._gradientPanel, LinearGradientMode.Vertical)
      GetPropertyByName("GradientAngle").SetValue(Me._gradientPanel, 0)
      GetPropertyByName("PanelStyle").SetValue(Me._gradientPanel, GradientStyle.Normal)
      GetPropertyByName("StartColor").SetValue(Me._gradientPanel, Color.White)
      GetPropertyByName("EndColor").SetValue(Me._gradientPanel, Color.FromArgb(230, 230, 230))
    End Sub

    ''' <summary>
    ''' Runs the full VellaZa header, then narrows it to a 54-pixel height with the title at
    ''' (60,10).
    ''' </summary>
    Private Sub PresetStyle_HeaderVellaZaCompact()
      Me.PresetStyle_HeaderVellaZa
      GetPropertyByName("TitleBodyOffset").SetValue(Me._gradientPanel, New Point(60, 10))
      GetPropertyByName("Height").SetValue(Me._gradientPanel, 54)
    End Sub

    Private Sub PresetStyle_HeaderVellaZaCompact2()
      ' Chains through the compact and full VellaZa presets, then swaps the gradient colors so
      ' it runs from grey at the top to white at the bottom.
      Me.PresetStyle_HeaderVellaZaCompact
      GetPropertyByName("StartColor").SetValue(Me._gradientPanel, Color.FromArgb(230, 230, 230))
      GetPropertyByName("EndColor").SetValue(Me._gradientPanel, Color.White)
    End Sub

    ''' <summary>
    ''' Turns the panel into a full-fill background. Default-named panels are renamed to
    ''' graBackground, and all text, the image and the buttons are cleared. Edge lines are removed,
    ''' but the BorderStyle frame is not changed. Docking to Fill comes last.
    ''' </summary>
    Private Sub PresetStyle_BackgroundGradient()
      Me._designerService.HideUI(Me.Component)
      Try
        If Me._gradientPanel.Name.StartsWith("GradientPanel")
          GetPropertyByName("Name").SetValue(Me._gradientPanel, "graBackground")
        End If
      Catch ex As Exception
      End Try
      ' Uses the imported IsEmpty extension, so a value that is already empty is not written
      ' again.
      If Not Me._gradientPanel.Title.IsEmpty
        GetPropertyByName("Title").SetValue(Me._gradientPanel, "")
      End If
      If Not Me._gradientPanel.Body.IsEmpty
        GetPropertyByName("Body").SetValue(Me._gradientPanel, "")
      End If
      If Not Me._gradientPanel.TextString.IsEmpty
        GetPropertyByName("TextString").SetValue(Me._gradientPanel, "")
      End If
      If Me._gradientPanel.Image IsNot Nothing
        GetPropertyByName("Image").SetValue(Me._gradientPanel, Nothing)
      End If
      GetPropertyByName("Button1Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button2Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button3Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Borders").SetValue(Me._gradientPanel, BordersFlag.None)
      GetPropertyByName("GradientDirection").SetValue(Me._gradientPanel, LinearGradientMode.Vertical)
      GetPropertyByName("GradientAngle").SetValue(Me._gradientPanel, 0)
      GetPropertyByName("PanelStyle").SetValue(Me._gradientPanel, GradientStyle.Normal)
      GetPropertyByName("StartColor").SetValue(Me._gradientPanel, Color.FromArgb(230, 230, 230))
      GetPropertyByName("EndColor").SetValue(Me._gradientPanel, Color.White)
      GetPropertyByName("Dock").SetValue(Me._gradientPanel, DockStyle.Fill)
    End Sub

    ''' <summary>
    ''' Information banner: a Vista blend from Window through Info and back, with flat top and
    ''' bottom lines in the ScrollBar colour and grey text. The placeholder caption is written only
    ''' when TextString is empty. Body is left untouched. The panel is not renamed and not
    ''' re-docked.
    ''' </summary>
    Private Sub PresetStyle_BannerInformation()
      Me._designerService.HideUI(Me.Component)
      If Not Me._gradientPanel.Title.IsEmpty
        GetPropertyByName("Title").SetValue(Me._gradientPanel, "")
      End If
      If Me._gradientPanel.TextString.IsEmpty
        GetPropertyByName("TextString").SetValue(Me._gradientPanel, "banner notice caption")
      End If
      If Me._gradientPanel.Image IsNot Nothing
        GetPropertyByName("Image").SetValue(Me._gradientPanel, Nothing)
      End If
      GetPropertyByName("Button1Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button2Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Button3Text").SetValue(Me._gradientPanel, "")
      GetPropertyByName("BordersStyle").SetValue(Me._gradientPanel, Border3DStyle.Flat)
      GetPropertyByName("Borders").SetValue(Me._gradientPanel, BordersFlag.Top Or BordersFlag.Bottom)
      GetPropertyByName("BorderColor").SetValue(Me._gradientPanel, SystemColors.ScrollBar)
      ' With alpha 0, FromArgb yields a fully transparent colour, so the highlight pass adds
      ' nothing while the Vista blend still shows.
      GetPropertyByName("HighlightAlpha").SetValue(Me._gradientPanel, 0)
      GetPropertyByName("GradientDirection").SetValue(Me._gradientPanel, LinearGradientMode.Vertical)
      GetPropertyByName("GradientAngle").SetValue(Me._gradientPanel, 0)
      GetPropertyByName("PanelStyle").SetValue(Me._gradientPanel, GradientStyle.Vista)
      GetPropertyByName("StartColor").SetValue(Me._gradientPanel, SystemColors.Window)
      GetPropertyByName("MiddleColor").SetValue(Me._gradientPanel, SystemColors.Info)
      GetPropertyByName("EndColor").SetValue(Me._gradientPanel, SystemColors.Window)
      GetPropertyByName("TextColor").SetValue(Me._gradientPanel, SystemColors.GrayText)
    End Sub

    ''' <summary>
    ''' Footer preset docked to the bottom with a top edge. Default-named panels or panels named
    ''' graHeader become graFooter. BordersStyle is not set, so the top edge uses whatever 3D style
    ''' the panel already has.
    ''' </summary>
    Private Sub PresetStyle_FooterVista()
      Me._designerService.HideUI(Me.Component)
      Try
        If Me._gradientPanel.Name.StartsWith("GradientPanel") OrElse Me._gradientPanel.Name = "graHeader"
          GetPropertyByName("Name").SetValue(Me._gradientPanel, "graFooter")
        End If
      Catch ex As Exception
      End Try
      ' Default captions are written only into empty buttons, so Button1 and Button2 become
      ' visible while custom captions are kept. Button3 is left as it is.
      If Me._gradientPanel.Button1Text.IsEmpty
        GetPropertyByName("Button1Text").SetValue(Me._gradientPanel, "Cancel")
      End If
      If Me._gradientPanel.Button2Text.IsEmpty
        GetPropertyByName("Button2Text").SetValue(Me._gradientPanel, "Save")
      End If
      GetPropertyByName("Title").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Body").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Dock").SetValue(Me._gradientPanel, DockStyle.Bottom)
      GetPropertyByName("Height").SetValue(Me._gradientPanel, 37)
      GetPropertyByName("Borders").SetValue(Me._gradientPanel, BordersFlag.Top)
      ' The Vista footer uses a horizontal Normal gradient, while the VellaZa footer is
      ' vertical.
      GetPropertyByName("GradientDirection").SetValue(Me._gradientPanel, LinearGradientMode.Horizontal)
      GetPropertyByName("GradientAngle").SetValue(Me._gradientPanel, 0)
      GetPropertyByName("PanelStyle").SetValue(Me._gradientPanel, GradientStyle.Normal)
      GetPropertyByName("StartColor").SetValue(Me._gradientPanel, SystemColors.ControlLightLight)
      GetPropertyByName("EndColor").SetValue(Me._gradientPanel, SystemColors.Control)
    End Sub

    ''' <summary>
    ''' Same as the Vista footer, except the gradient runs vertically from light grey to white.
    ''' Height is set before Dock here, and this order has no effect on the result.
    ''' </summary>
    Private Sub PresetStyle_FooterVellaZa()
      Me._designerService.HideUI(Me.Component)
      Try
        If Me._gradientPanel.Name.StartsWith("GradientPanel") OrElse Me._gradientPanel.Name = "graHeader"
          GetPropertyByName("Name").SetValue(Me._gradientPanel, "graFooter")
        End If
      Catch ex As Exception
      End Try
      If Me._gradientPanel.Button1Text.IsEmpty
        GetPropertyByName("Button1Text").SetValue(Me._gradientPanel, "Cancel")
      End If
      If Me._gradientPanel.Button2Text.IsEmpty
        GetPropertyByName("Button2Text").SetValue(Me._gradientPanel, "Save")
      End If
      GetPropertyByName("Title").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Body").SetValue(Me._gradientPanel, "")
      GetPropertyByName("Height").SetValue(Me._gradientPanel, 37)
      GetPropertyByName("Dock").SetValue(Me._gradientPanel, DockStyle.Bottom)
      GetPropertyByName("Borders").SetValue(Me._gradientPanel, BordersFlag.Top)
      GetPropertyByName("GradientDirection").SetValue(Me._gradientPanel, LinearGradientMode.Vertical)
      GetPropertyByName("GradientAngle").SetValue(Me._gradientPanel, 0)
      GetPropertyByName("PanelStyle").SetValue(Me._gradientPanel, GradientStyle.Normal)
      GetPropertyByName("StartColor").SetValue(Me._gradientPanel, Color.FromArgb(230, 230, 230))
      GetPropertyByName("EndColor").SetValue(Me._gradientPanel, Color.White)
    End Sub


  End Class
#End Region

#Region "-- GradientPanelDesigner --"
  ''' <summary>
  ''' ParentControlDesigner lets controls be dropped into the panel on the design surface.
  ''' ActionLists supplies the preset smart-tag list.
  ''' </summary>
  Public Class GradientPanelDesigner
    Inherits ParentControlDesigner

    ''' <summary>
    ''' Built on first request and reused afterwards, so the designer always sees the same action
    ''' list instance.
    ''' </summary>
    Private lists As DesignerActionListCollection
    Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
      Get
        If Me.lists Is Nothing Then
          Me.lists = New DesignerActionListCollection()

          Me.lists.Add(New GradientPanelActionList(Me.Component))
        End If

        Return Me.lists
      End Get
    End Property

  End Class
#End Region

#Region "-- component editors --"
  ''' <summary>
  ''' Demands full trust from callers under code access security before the editor can be used.
  ''' </summary>
  <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
  Public Class GradientPanelBordersEditor
    Inherits UITypeEditor

    ''' <summary>
    ''' Set on each EditValue call from the provider. It is also passed to the drop-down control,
    ''' which can use it while open.
    ''' </summary>
    Public _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService

    ''' <summary>
    ''' Requests a drop-down editor in the property grid instead of a modal dialog.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
      Return UITypeEditorEditStyle.DropDown
    End Function

    ''' <summary>
    ''' Without an editor service, the base implementation returns the value unchanged. Otherwise a
    ''' GradientPanelBordersControl is opened with the current flags. DropDownControl blocks until
    ''' the drop-down closes, and that control's Borders becomes the new value. CType requires the
    ''' incoming value to convert to BordersFlag.
    ''' </summary>
    Public Overloads Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As [Object]) As [Object]
      Me._editorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
      If Me._editorService Is Nothing Then
        Return MyBase.EditValue(context, provider, value)
      End If

      ' Using disposes the drop-down control once its Borders value has been read.
      Using gpbc As New GradientPanelBordersControl((CType(value, BordersFlag)), Me._editorService)
        Me._editorService.DropDownControl(gpbc)
        Return gpbc.Borders
      End Using

    End Function
  End Class
#End Region

#Region "-- Enumerations --"

  ''' <summary>
  ''' The different style options for the panel
  ''' </summary>
  <EditorBrowsable(EditorBrowsableState.Advanced)>
  Public Enum GradientStyle
    ''' <summary>
    ''' Two-colour brush following GradientDirection and GradientAngle.
    ''' </summary>
    Normal
    ''' <summary>
    ''' Horizontal five-stop blend using MiddleColor, plus the top highlight.
    ''' </summary>
    Vista
    ''' <summary>
    ''' Vertical five-stop blend using MiddleColor, plus the top highlight.
    ''' </summary>
    MSE
  End Enum

  ''' <summary>
  ''' The different border style options for the panel
  ''' </summary>
  <XmlType("Controls.GradientPanel.BorderFlags")>
  <EditorBrowsable(EditorBrowsableState.Advanced)> _
  Public Enum BorderFlags
    ''' <summary>
    ''' Selects the single frame drawn around the whole control. It is independent of the Borders
    ''' edge flags, and both can be drawn together.
    ''' </summary>
    None
    SingleSolid
    SingleDotted
    SingleDash
    DoubleSolid
    Single3D
  End Enum

  ''' <summary>
  ''' The border visibility flags
  ''' </summary>
  <XmlType("Controls.GradientPanel.BordersFlag")>
  <EditorBrowsable(EditorBrowsableState.Advanced)>
  <Flags()>
  Public Enum BordersFlag
    ''' <summary>
    ''' Powers of two, so edges combine with Or and OnPaint tests each bit separately. For example,
    ''' Top Or Bottom is 5 and draws two horizontal lines.
    ''' </summary>
    None = 0
    Top = 1
    Right = 2
    Bottom = 4
    Left = 8
  End Enum

  ''' <summary>
  ''' The alignment options for the body image
  ''' </summary>
  <EditorBrowsable(EditorBrowsableState.Advanced)>
  Public Enum ImageAlignmentFlag
    ''' <summary>
    ''' Hide matches no placement branch, so nothing is drawn. None places the picture at its offset
    ''' as an absolute top-left. Tile is acted on only for the watermark.
    ''' </summary>
    Hide
    None
    MiddleLeft
    MiddleRight
    MiddleCenter
    BottomLeft
    BottomCenter
    BottomRight
    Tile
  End Enum

#End Region

#Region "-- Properties --"

#Region "-- StartColor --"
  ''' <summary>
  ''' Normal style blends from this colour. The Vista and MSE styles use it as the first stop.
  ''' </summary>
  Private _startColor As Color = Color.White
  <Category(""), _
   DefaultValue(GetType(Color), "White"), _
   Description(""), _
   Browsable(True)>
  Public Property StartColor() As Color
    Get
      Return Me._startColor
    End Get
    Set(ByVal Value As Color)
      Me._startColor = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- MiddleColor --"
  ''' <summary>
  ''' Read only by the Vista and MSE styles, where it fills the three middle stops.
  ''' </summary>
  Private _middleColor As Color = SystemColors.ScrollBar
  <Category(""), _
 DefaultValue(GetType(Color), "ScrollBar"), _
 Description(""), _
 Browsable(True)>
  Public Property MiddleColor() As Color
    Get
      Return Me._middleColor
    End Get
    Set(ByVal Value As Color)
      Me._middleColor = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- EndColor --"
  ''' <summary>
  ''' Normal style blends to this colour. The Vista and MSE styles use it as the last stop.
  ''' </summary>
  Private _endColor As Color = Color.FromArgb(230, 230, 230)
  <Category(""), _
   Description(""), _
   Browsable(True), _
   DefaultValue("230,230,230")>
  Public Property EndColor() As Color
    Get
      Return Me._endColor
    End Get
    Set(ByVal Value As Color)
      Me._endColor = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- HighlightColor --"
  Private _highlightColor As Color = Color.White
  <Category(""), _
   DefaultValue(GetType(Color), "White"), _
   Description(""), _
   Browsable(True)>
  Public Property HighlightColor() As Color
    Get
      Return Me._highlightColor
    End Get
    Set(ByVal Value As Color)
      Me._highlightColor = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- HighlightAlpha --"
  ''' <summary>
  ''' Alpha of the highlight's opaque end. It feeds Color.FromArgb, so it must stay within 0–255.
  ''' </summary>
  Private _highlightAlpha As Integer = 200
  <Category(""), _
   DefaultValue(200), _
   Description("The strength of the highlight when PanelStyle is set to Vista. Range 0 - 255. Default is 200."), _
   Browsable(True)>
  Public Property HighlightAlpha() As Integer
    Get
      Return Me._highlightAlpha
    End Get
    Set(ByVal Value As Integer)
      Me._highlightAlpha = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- HighlightBottom --"
  ''' <summary>
  ''' Pixels subtracted from half the height to get the filled highlight height. For example, Height
  ''' 54 with 8 gives a 19-pixel gloss.
  ''' </summary>
  Private _highlightBottom As Integer = 4
  <Category(""), _
   DefaultValue(4), _
   Description(""), _
   Browsable(True)>
  Public Property HighlightBottom() As Integer
    Get
      Return Me._highlightBottom
    End Get
    Set(ByVal Value As Integer)
      Me._highlightBottom = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- GradientDirection --"
  ''' <summary>
  ''' Read only by the Normal style.
  ''' </summary>
  Private _gradientDirection As LinearGradientMode = LinearGradientMode.Vertical
  <DefaultValue(GetType(LinearGradientMode), "Vertical")>
  Public Property GradientDirection() As LinearGradientMode
    Get
      Return Me._gradientDirection
    End Get
    Set(ByVal value As LinearGradientMode)
      Me._gradientDirection = value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- GradientAngle --"
  ''' <summary>
  ''' Degrees passed to RotateTransform on the background brush. It is applied only when greater
  ''' than zero.
  ''' </summary>
  Private _gradientAngle As Integer
  <Category("Appearance"), _
   DefaultValue(0), _
   Description(""), _
   Browsable(True)>
  Public Property GradientAngle() As Integer
    Get
      Return Me._gradientAngle
    End Get
    Set(ByVal Value As Integer)
      Me._gradientAngle = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- OverlayColour --"
  Private _overlayColour As Color = Color.White
  <Category(""), _
   DefaultValue(GetType(Color), "White"), _
   Description(""), _
   Browsable(True)>
  Public Property OverlayColour() As Color
    Get
      Return Me._overlayColour
    End Get
    Set(ByVal Value As Color)
      Me._overlayColour = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- OverlayAlpha --"
  ''' <summary>
  ''' Zero skips the overlay pass entirely. Values from 1 to 255 tint the whole panel with
  ''' OverlayColour.
  ''' </summary>
  Private _overlayAlpha As Integer = 0
  <Category(""), _
   DefaultValue(0), _
   Description(""), _
   Browsable(True)>
  Public Property OverlayAlpha() As Integer
    Get
      Return Me._overlayAlpha
    End Get
    Set(ByVal Value As Integer)
      Me._overlayAlpha = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- TextShadowColor --"
  Private _textShadowColor As Color = Color.Black
  <Category(""), _
   DefaultValue(GetType(Color), "Black"), _
   Description(""), _
   Browsable(True)>
  Public Property TextShadowColor() As Color
    Get
      Return Me._textShadowColor
    End Get
    Set(ByVal Value As Color)
      Me._textShadowColor = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- GradientPanel - public properties --"
  ''' <summary>
  ''' Colour for the caption text and the body. The title uses TitleColor.
  ''' </summary>
  Private _textColor As Color = Color.Black
  <DefaultValue(GetType(Color), "Black")>
  Public Property TextColor() As Color
    Get
      Return Me._textColor
    End Get
    Set(ByVal Value As Color)
      Me._textColor = Value
      Me.Invalidate()
    End Set
  End Property

  ''' <summary>
  ''' Backing field for TextString, which is separate from the control's own Text. It is drawn
  ''' centred across the whole panel.
  ''' </summary>
  Private _text As String = ""
  <DefaultValue(""), _
   Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(UITypeEditor))>
  Public Property TextString() As String
    Get
      Return Me._text
    End Get
    Set(ByVal Value As String)
      Me._text = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- FlatStyle --"
  ''' <summary>
  ''' The setter pushes the style to every button that exists. UpdateButtonPositions also reapplies
  ''' it after each relayout.
  ''' </summary>
  Private _flatStyle As FlatStyle = FlatStyle.System

  <Category("Appearance"), _
  DefaultValue(GetType(FlatStyle), "System"), _
  Description(""), _
  Browsable(True)>
  Public Property FlatStyle() As FlatStyle
    Get
      Return Me._flatStyle
    End Get
    Set(ByVal Value As FlatStyle)
      Me._flatStyle = Value
      If Me.Button1 IsNot Nothing Then
        Me.Button1.FlatStyle = Me._flatStyle
      End If
      If Me.Button2 IsNot Nothing Then
        Me.Button2.FlatStyle = Me._flatStyle
      End If
      If Me.Button3 IsNot Nothing Then
        Me.Button3.FlatStyle = Me._flatStyle
      End If
    End Set
  End Property
#End Region

#Region "-- PanelStyle --"
  Private _panelStyle As GradientStyle = GradientStyle.Normal
  <Category("Appearance"), _
   DefaultValue(GetType(GradientStyle), "Normal"), _
   Description("Gets or sets the style that the panel as a whole should be rendered in. Default is Normal."), _
   Browsable(True)>
  Public Property PanelStyle() As GradientStyle
    Get
      Return Me._panelStyle
    End Get
    Set(ByVal Value As GradientStyle)
      Me._panelStyle = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- VerticalAlignment --"
  Private _verticalAlignment As StringAlignment = StringAlignment.Center
  <DefaultValue(GetType(StringAlignment), "Center")>
  Public Property VerticalAlignment() As StringAlignment
    Get
      Return Me._verticalAlignment
    End Get
    Set(ByVal Value As StringAlignment)
      Me._verticalAlignment = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- HorizontalAlignment --"
  Private _horizontalAlignment As StringAlignment = StringAlignment.Center
  <DefaultValue(GetType(StringAlignment), "Center")>
  Public Property HorizontalAlignment() As StringAlignment
    Get
      Return Me._horizontalAlignment
    End Get
    Set(ByVal Value As StringAlignment)
      Me._horizontalAlignment = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- TextRenderingHint --"
  ''' <summary>
  ''' Assigned to the Graphics object at the start of each paint.
  ''' </summary>
  Private _textRenderingHint As Drawing.Text.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
  <Category(""), _
 DefaultValue(GetType(Drawing.Text.TextRenderingHint), "SystemDefault"), _
 Description(""), _
 Browsable(True)>
  Public Property TextRenderingHint() As Drawing.Text.TextRenderingHint
    Get
      Return Me._textRenderingHint
    End Get
    Set(ByVal Value As Drawing.Text.TextRenderingHint)
      Me._textRenderingHint = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- Borders --"
  ''' <summary>
  ''' Which edge lines OnPaint draws. It is edited in the property grid through
  ''' GradientPanelBordersEditor.
  ''' </summary>
  Private _borders As BordersFlag = BordersFlag.None
  <Category(""), _
   DefaultValue(GetType(BordersFlag), "None"), _
   Description(""), _
   Browsable(True), _
   Editor(GetType(GradientPanelBordersEditor), GetType(UITypeEditor))>
  Public Property Borders() As BordersFlag
    Get
      Return Me._borders
    End Get
    Set(ByVal Value As BordersFlag)
      Me._borders = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- BordersStyle --"
  ''' <summary>
  ''' Flat draws the top and bottom edges as plain lines with the BorderColor pen. Any style also
  ''' sets the bottom line offset through BotHeight.
  ''' </summary>
  Private _bordersStyle As Border3DStyle = Border3DStyle.Etched
  <Category(""), _
   DefaultValue(GetType(Border3DStyle), "Etched"), _
   Description(""), _
   Browsable(True)>
  Public Property BordersStyle() As Border3DStyle
    Get
      Return Me._bordersStyle
    End Get
    Set(ByVal Value As Border3DStyle)
      Me._bordersStyle = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- DisplayGradient --"
  ''' <summary>
  ''' When False, both the background gradient and the highlight are skipped.
  ''' </summary>
  Private _displayGradient As Boolean = True
  <Category(""), _
   DefaultValue(True), _
   Description(""), _
   Browsable(True)>
  Public Property DisplayGradient() As Boolean
    Get
      Return Me._displayGradient
    End Get
    Set(ByVal Value As Boolean)
      Me._displayGradient = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- Text3D --"
  ''' <summary>
  ''' Adds a shadow pass for the caption text, drawn two pixels to the right of the main pass in
  ''' TextShadowColor.
  ''' </summary>
  Private _text3D As Boolean
  <Category(""), _
   DefaultValue(False), _
   Description(""), _
   Browsable(True)>
  Public Property Text3D() As Boolean
    Get
      Return Me._text3D
    End Get
    Set(ByVal Value As Boolean)
      Me._text3D = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- TitleBodyOffset --"
  ''' <summary>
  ''' Top-left corner of the title. The body position is derived from it, 10 pixels further right
  ''' and a font height plus 10 pixels further down.
  ''' </summary>
  Private _titleBodyOffset As Point = New Point(74, 10)
  <Category(""), _
   DefaultValue(GetType(Point), "74,10"), _
   Description(""), _
   Browsable(True)>
  Public Property TitleBodyOffset() As Point
    Get
      Return Me._titleBodyOffset
    End Get
    Set(ByVal Value As Point)
      Me._titleBodyOffset = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- TitleColor --"
  Private _titleColor As Color = SystemColors.ControlText
  <Category(""), _
   DefaultValue(GetType(Color), "ControlText"), _
   Description(""), _
   Browsable(True)>
  Public Property TitleColor() As Color
    Get
      Return Me._titleColor
    End Get
    Set(ByVal Value As Color)
      Me._titleColor = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- TitleFont --"
  Private _titleFont As New Font("Arial", 12.0F, FontStyle.Bold, GraphicsUnit.Point)
  <Category(""), _
 DefaultValue(GetType(Font), "Arial"), _
 Description(""), _
 Browsable(True)>
  Public Property TitleFont() As Font
    Get
      Return Me._titleFont
    End Get
    Set(ByVal Value As Font)
      Me._titleFont = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- Title --"
  Private _title As String = ""
  <Category(""), _
   DefaultValue(""), _
   Description(""), _
   Browsable(True)>
  Public Property Title() As String
    Get
      Return Me._title
    End Get
    Set(ByVal Value As String)
      Me._title = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- Body --"
  Private _body As String = ""
  <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(UITypeEditor)), _
  Category(""), _
   DefaultValue(""), _
   Description(""), _
   Browsable(True)>
  Public Property Body() As String
    Get
      Return Me._body
    End Get
    Set(ByVal Value As String)
      ' Each "|" becomes a line break, so multi-line text can be typed into a single-line field.
      ' For example, "Line one|Line two" is drawn on two lines.
      Me._body = Value.Replace("|", vbNewLine)
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- BodyOffset --"
  ''' <summary>
  ''' Added to the derived body position. The default Y of −5 pulls the body 5 pixels closer to the
  ''' title.
  ''' </summary>
  Private _bodyOffset As Point = New Point(0, -5)
  <Category(""), _
   DefaultValue(GetType(Point), "0,-5"), _
   Description(""), _
   Browsable(True)>
  Public Property BodyOffset() As Point
    Get
      Return Me._bodyOffset
    End Get
    Set(ByVal Value As Point)
      Me._bodyOffset = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- BodyWidthPadding --"
  ''' <summary>
  ''' Subtracted from the body width so wrapped lines stop short of the right edge.
  ''' </summary>
  Private _bodyWidthPadding As Integer = 15
  <Category(""), _
   DefaultValue(15), _
   Description(""), _
   Browsable(True)>
  Public Property BodyWidthPadding() As Integer
    Get
      Return Me._bodyWidthPadding
    End Get
    Set(ByVal Value As Integer)
      Me._bodyWidthPadding = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- BodyAlignment --"
  Private _bodyAlignment As StringAlignment = StringAlignment.Near
  <Category(""), _
   DefaultValue(GetType(StringAlignment), "Near"), _
   Description(""), _
   Browsable(True)>
  Public Property BodyAlignment() As StringAlignment
    Get
      Return Me._bodyAlignment
    End Get
    Set(ByVal Value As StringAlignment)
      Me._bodyAlignment = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- Image --"
  Private _image As Image
  <Category(""), _
   DefaultValue(GetType(Image), Nothing), _
   Description(""), _
   Browsable(True)>
  Public Property Image() As Image
    Get
      Return Me._image
    End Get
    Set(ByVal Value As Image)
      Me._image = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- ImageOffset --"
  Private _imageOffset As Point = New Point(14, 11)
  <Category(""), _
   DefaultValue(GetType(Point), "14,11"), _
   Description(""), _
   Browsable(True)>
  Public Property ImageOffset() As Point
    Get
      Return Me._imageOffset
    End Get
    Set(ByVal Value As Point)
      Me._imageOffset = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- ImageAlignment --"
  Private _imageAlignment As ImageAlignmentFlag = ImageAlignmentFlag.None
  <Category(""), _
   DefaultValue(GetType(ImageAlignmentFlag), "None"), _
   Description(""), _
   Browsable(True)>
  Public Property ImageAlignment() As ImageAlignmentFlag
    Get
      Return Me._imageAlignment
    End Get
    Set(ByVal Value As ImageAlignmentFlag)
      Me._imageAlignment = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- Watermark --"
  ''' <summary>
  ''' The TextureBrush is built from the watermark image in the setter. OnPaint uses it only for
  ''' Tile alignment.
  ''' </summary>
  Private _watermark As Image
  Private _watermarkTiled As TextureBrush
  <Category(""), _
   DefaultValue(GetType(Image), Nothing), _
   Description(""), _
   Browsable(True)>
  Public Property Watermark() As Image
    Get
      Return Me._watermark
    End Get
    Set(ByVal Value As Image)
      Me._watermark = Value
      ' The brush is rebuilt only for a non-empty image, and the previous brush is disposed first.
      If Me._watermark IsNot Nothing Then
        If Me._watermarkTiled IsNot Nothing Then
          Me._watermarkTiled.Dispose()
        End If
        Me._watermarkTiled = New TextureBrush(Value, WrapMode.Tile)
      End If
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- WatermarkAlignment --"
  Private _watermarkAlignment As ImageAlignmentFlag = ImageAlignmentFlag.BottomRight
  <Category(""), _
   DefaultValue(GetType(ImageAlignmentFlag), "BottomRight"), _
   Description(""), _
   Browsable(True)>
  Public Property WatermarkAlignment() As ImageAlignmentFlag
    Get
      Return Me._watermarkAlignment
    End Get
    Set(ByVal Value As ImageAlignmentFlag)
      Me._watermarkAlignment = Value
      ' Alignment affects nothing while there is no watermark, so a repaint is requested only when
      ' one exists.
      If Me._watermark IsNot Nothing Then Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- WatermarkOffset --"
  Private _watermarkOffset As Point = New Point(0, 0)
  <Category(""), _
   DefaultValue(GetType(Point), "0,0"), _
   Description(""), _
   Browsable(True)>
  Public Property WatermarkOffset() As Point
    Get
      Return Me._watermarkOffset
    End Get
    Set(ByVal Value As Point)
      Me._watermarkOffset = Value
      If Me._watermark IsNot Nothing Then Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- BorderHighlight --"
  ''' <summary>
  ''' Used for the DoubleSolid outer rectangle and the Single3D top and left lines. It triggers a
  ''' repaint only while one of those styles is active.
  ''' </summary>
  Private _borderHighlight As Color = SystemColors.ControlDark
  <Category(""), _
   DefaultValue(GetType(Color), "ControlDark"), _
   Description(""), _
   Browsable(True)>
  Public Property BorderHighlight() As Color
    Get
      Return Me._borderHighlight
    End Get
    Set(ByVal Value As Color)
      Me._borderHighlight = Value
      If Me._borderStyle = BorderFlags.Single3D OrElse Me._borderStyle = BorderFlags.DoubleSolid Then
        Me.Invalidate()
      End If
    End Set
  End Property
#End Region

#Region "-- BorderLowlight --"
  ''' <summary>
  ''' Used for the DoubleSolid inner rectangle and the Single3D right and bottom lines. It repaints
  ''' under the same condition.
  ''' </summary>
  Private _borderLowlight As Color = SystemColors.ControlLightLight
  <Category(""), _
   DefaultValue(GetType(Color), "ControlLightLight"), _
   Description(""), _
   Browsable(True)>
  Public Property BorderLowlight() As Color
    Get
      Return Me._borderLowlight
    End Get
    Set(ByVal Value As Color)
      Me._borderLowlight = Value
      If Me._borderStyle = BorderFlags.Single3D OrElse Me._borderStyle = BorderFlags.DoubleSolid Then
        Me.Invalidate()
      End If
    End Set
  End Property
#End Region

#Region "-- Button1Text --"
  Private _button1Text As String = ""
  <Category(""), _
   DefaultValue(""), _
   Description("This is typically the Cancel button."), _
   Browsable(True)>
  Public Property Button1Text() As String
    Get
      Return Me._button1Text
    End Get
    Set(ByVal Value As String)
      Me._button1Text = Value
      ' The button is visible exactly when its caption is non-empty. The relayout afterwards keeps
      ' the buttons right-aligned.
      Me.Button1.Visible = Value.Length > 0
      Me.Button1.Text = Value
      Me.UpdateButtonPositions()
    End Set
  End Property
#End Region

#Region "-- Button2Text --"
  Private _button2Text As String = ""
  <Category(""), _
   DefaultValue(""), _
   Description("This is typically the Save button."), _
   Browsable(True)>
  Public Property Button2Text() As String
    Get
      Return Me._button2Text
    End Get
    Set(ByVal Value As String)
      Me._button2Text = Value
      Me.Button2.Visible = Value.Length > 0
      Me.Button2.Text = Value
      Me.UpdateButtonPositions()
    End Set
  End Property
#End Region

#Region "-- Button3Text --"
  Private _button3Text As String = ""
  <Category(""), _
   DefaultValue(""), _
   Description("This is typically the Help button."), _
   Browsable(True)>
  Public Property Button3Text() As String
    Get
      Return Me._button3Text
    End Get
    Set(ByVal Value As String)
      Me._button3Text = Value
      Me.Button3.Visible = Value.Length > 0
      Me.Button3.Text = Value
      Me.UpdateButtonPositions()
    End Set
  End Property
#End Region

#Region "-- BorderStyle --"
  Private _borderStyle As BorderFlags = BorderFlags.None
  <Category(""), _
   DefaultValue(GetType(BorderFlags), "None"), _
   Description(""), _
   Browsable(True)>
  Public Property BorderStyle() As BorderFlags
    Get
      Return Me._borderStyle
    End Get
    Set(ByVal Value As BorderFlags)
      Me._borderStyle = Value
      Me.Invalidate()
    End Set
  End Property
#End Region

#Region "-- BorderColor --"
  ''' <summary>
  ''' Colour for the SingleSolid, SingleDash and SingleDotted frames and for Flat edge lines.
  ''' </summary>
  Private _borderColor As Color = Color.Black
  <Category(""), _
   DefaultValue(GetType(Color), "Black"), _
   Description(""), _
   Browsable(True)>
  Public Property BorderColor() As Color
    Get
      Return Me._borderColor
    End Get
    Set(ByVal Value As Color)
      Me._borderColor = Value
      If Me._borderColorPen IsNot Nothing Then
        Me._borderColorPen.Dispose()
      End If
      ' The pen is replaced because OnPaint only creates one when none exists. Without this, Flat
      ' edges would keep the old colour.
      Me._borderColorPen = New Pen(Me._borderColor)
      Me.Invalidate()
    End Set
  End Property
#End Region

  ''' <summary>
  ''' Does nothing when the panel is not on a form. If Button2 is missing, Button1 is bolded and
  ''' made the accept button. Otherwise Button2 is bolded and becomes the accept button, and
  ''' Button1, if present, becomes the cancel button.
  ''' </summary>
  Public Sub SetupDefaultButtons()
    Dim frm As Form = Me.FindForm()
    If frm IsNot Nothing Then
      If Me.Button2 Is Nothing AndAlso Me.Button1 IsNot Nothing Then
        Me.Button1.Font = New Font(Me.Button1.Font.Name, Me.Button1.Font.Size, FontStyle.Bold)
        frm.AcceptButton = Me.Button1
      Else
        If Me.Button2 IsNot Nothing Then
          Me.Button2.Font = New Font(Me.Button2.Font.Name, Me.Button2.Font.Size, FontStyle.Bold)
          frm.AcceptButton = Me.Button2
        End If
        If Me.Button1 IsNot Nothing Then
          frm.CancelButton = Me.Button1
        End If
      End If
    End If
  End Sub

#End Region

#Region "-- Fields --"
  ''' <summary>
  ''' Pen shared by the Flat top and bottom edge lines. It is created on first use in OnPaint and
  ''' replaced by the BorderColor setter.
  ''' </summary>
  Private _borderColorPen As Pen
#End Region


#Region "-- Private Methods --"
  ''' <summary>
  ''' Tab order puts Button2 first, then Button1, then Button3. All three are placed 7 pixels from
  ''' the top and chained leftwards from the right edge. For example, on a 400-wide panel with
  ''' 75-wide buttons, Button1 is at x=319, Button2 at 239 and Button3 at 159. Hidden buttons still
  ''' take their slots, so Button2 stays at 239 even when Button1 has no text.
  ''' </summary>
  Private Sub UpdateButtonPositions()
    Me.Button2.TabIndex = 0
    Me.Button1.TabIndex = 1
    Me.Button3.TabIndex = 3

    Me.Button1.Parent = Me
    Me.Button2.Parent = Me
    Me.Button3.Parent = Me

    Me.Button1.Top = 7
    Me.Button2.Top = 7
    Me.Button3.Top = 7

    Me.Button1.Left = Me.Width - Me.Button1.Width - 6
    ' The right anchor keeps the buttons against the right edge between relayouts. Resize also
    ' recomputes their positions.
    Me.Button1.Anchor = AnchorStyles.Top Or AnchorStyles.Right
    Me.Button2.Left = Me.Button1.Left - Me.Button2.Width - 5
    Me.Button2.Anchor = AnchorStyles.Top Or AnchorStyles.Right
    Me.Button3.Left = Me.Button2.Left - Me.Button3.Width - 5
    Me.Button3.Anchor = AnchorStyles.Top Or AnchorStyles.Right

    Me.Button1.FlatStyle = Me._flatStyle
    Me.Button2.FlatStyle = Me._flatStyle
    Me.Button3.FlatStyle = Me._flatStyle
  End Sub

  ''' <summary>
  ''' Recomputes button positions whenever the panel's size changes.
  ''' </summary>
  Private Sub GradientPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    Me.UpdateButtonPositions()
  End Sub

#End Region

#Region "-- Button Clicked Events --"

#Region "-- Button 1 --"

#Region "-- Click --"
  ''' <summary>
  ''' Re-raises the click with the button itself as sender, not the panel.
  ''' </summary>
  Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
    RaiseEvent Button1Clicked(sender, e)
  End Sub
#End Region

#Region "-- Clicked --"
  Event Button1Clicked(sender As Object, e As EventArgs)
#End Region

#End Region

#Region "-- Button 2 --"

#Region "-- Click --"
  ''' <summary>
  ''' Button2Clicked is also the designer's default event for this control.
  ''' </summary>
  Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
    RaiseEvent Button2Clicked(sender, e)
  End Sub
#End Region

#Region "-- Clicked --"
  Event Button2Clicked(sender As Object, e As EventArgs)
#End Region

#End Region

#Region "-- Button 3 --"

#Region "-- Click --"
  ''' <summary>
  ''' Re-raises Button3's click with the button as sender.
  ''' </summary>
  Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
    RaiseEvent Button3Clicked(sender, e)
  End Sub
#End Region

#Region "-- Clicked --"
  Event Button3Clicked(sender As Object, e As EventArgs)
#End Region

#End Region

#End Region

End Class
