' A colour-choosing dialog that keeps several views of one colour in step: RGB and alpha boxes,
' HSV boxes, a Win32 decimal box, an HTML text box, a ColorWheel drawn onto three controls, and
' clickable swatches. Any edit updates the shared RGB and HSV fields, then RefreshColorWheel
' redraws the wheel from the source that changeType names. The wheel reports back through
' ColorChanged, which rewrites the boxes and the new-colour label and passes the colour to the
' optional callback. While code writes the boxes, isInUpdate is raised so their ValueChanged
' handlers do not feed the values back in.
Namespace ColorPickerControl
Public Class ColorPicker
    ''' <summary>
    ''' Records which input last changed the colour, so RefreshColorWheel can choose whether to draw
    ''' from HSV, from RGB or from the clicked point. None is drawn the same way as MouseMove.
    ''' </summary>
    Private Enum ChangeStyle
        MouseMove
        RGB
        HSV
        None

    End Enum

    ''' <summary>
    ''' Starts as None, so a redraw before any input uses selectedPoint, which defaults to (0,0).
    ''' </summary>
    Private changeType As ChangeStyle = ChangeStyle.None
    Private selectedPoint As Point

    Private _title As String = "Color Picker"
    Private WithEvents myColorWheel As ColorWheel
    ''' <summary>
    ''' The current colour in both models. Each input path sets one and derives the other from it,
    ''' so both describe the same colour.
    ''' </summary>
    Private RGB As ColorHandler.RGB
    Private HSV As ColorHandler.HSV
    ''' <summary>
    ''' True only inside SetRGB and SetHSV, where it stops box writes from re-entering
    ''' HandleRGBChange or HandleHSVChange.
    ''' </summary>
    Private isInUpdate As Boolean

    Public Sub New(ByVal title As String, ByVal color As Color, ByVal colorChangingCallback As VellaZa.Suite.Controls.ColorPicker.ColorChangingCallback)
        InitializeComponent()
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()

        ' The default NumericUpDown maximum is 100. ToWin32 can give up to 16777215 for white, so
        ' the ceiling is raised well above that.
        updDecimal.Maximum = System.Convert.ToInt32(&H7FFFFFFE)

        labOldColor.BackColor = color
        labNewColor.BackColor = color
        ' The wheel must exist before Color is set below, because the Color setter writes into
        ' myColorWheel.
        myColorWheel = New ColorWheel(labColorWheel, labBrightness, panelAlpha)
        Me.Title = title
        Me.Color = color
        ' Set after the starting colour, so the callback hears only the changes.
        Me.ColorChangingCallback = colorChangingCallback

    End Sub

    <System.ComponentModel.Category(""), _
     System.ComponentModel.DefaultValue("Color Picker"), _
     System.ComponentModel.Description(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal Value As String)
            _title = Value
        End Set
    End Property

    <System.ComponentModel.Category(""), _
     System.ComponentModel.Description(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property Color() As Color
        Get
            ' Reads from the wheel, so after mouse edits this returns what the wheel shows, not
            ' only the last value set.
            Return myColorWheel.Color
        End Get
        Set(ByVal value As Color)
            ' Marks the change as RGB so the redraw places the marker from the RGB value. The
            ' boxes are not written here, so callers such as Load and Swatch_Click follow with
            ' SetRGB and SetHSV.
            changeType = ChangeStyle.RGB
            RGB = New ColorHandler.RGB(value.R, value.G, value.B, value.A)
            HSV = ColorHandler.RGBtoHSV(RGB)
            myColorWheel.Color = RGB.Color
            labNewColor.BackColor = value
            RefreshColorWheel()
        End Set
    End Property

    Property ColorChangingCallback As VellaZa.Suite.Controls.ColorPicker.ColorChangingCallback

    Private Sub ColorPicker_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.Title
        graBottom.SetupDefaultButtons()
        labColorWheel.BorderStyle = SimpleLabel.BorderStyleFlag.None
        panelColours.BackgroundImage = CreateGrid(8, 8, Color.Silver, Color.White)
        ' Fills the boxes from the RGB and HSV fields the constructor set through Color, then
        ' hands the wheel's images to the controls that show them.
        SetRGB(RGB)
        SetHSV(HSV)
        labColorWheel.Image = myColorWheel.ColorWheelImage
        labBrightness.Image = myColorWheel.BrightnessImage
        panelAlpha.BackgroundImage = myColorWheel.AlphaImage
        ' Attached here and detached in FormClosing. Swatches whose names start with
        ' labSwatches_Custom are left without a click handler.
        AddSwatchHandlers()
        labColorWheel.Refresh()


    End Sub

    Private Sub ColorPicker_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RemoveSwatchHandlers()
    End Sub

    Private Sub labColorWheel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labColorWheel.MouseUp
        myColorWheel.SetMouseUp()
        ' Back to None once the button is released, so later redraws use the last clicked point.
        changeType = ChangeStyle.None
    End Sub

    Private Sub graBottom_Button2Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles graBottom.Button2Clicked
        ' Button2 closes the dialog with OK and Button1 with Cancel. Either way, Color still reads
        ' the wheel's current colour.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub graBottom_Button1Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles graBottom.Button1Clicked
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Swatch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Color setter updates RGB and HSV but not the boxes, so SetRGB and SetHSV are needed
        ' to show the swatch's values.
        Me.Color = DirectCast(sender, SimpleLabel).SwatchColor
        SetRGB(RGB)
        SetHSV(HSV)
        RefreshColorWheel()
    End Sub

    Private Sub labColorWheel_HandleMouse(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labColorWheel.MouseDown, labColorWheel.MouseMove
        ' Only left-button presses and drags move the marker. MouseMove makes RefreshColorWheel
        ' draw at this point.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            changeType = ChangeStyle.MouseMove
            selectedPoint = New Point(e.X, e.Y)
            If sender Is labBrightness Then
                myColorWheel.currentState = ColorWheel.MouseState.ClickOnBrightness
            End If
            RefreshColorWheel()
        End If
    End Sub

    Private Sub HandleRGBChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles updRed.ValueChanged, updGreen.ValueChanged, _
        updBlue.ValueChanged, updAlpha.ValueChanged
        ' Without this guard, SetRGB writing red first would fire this handler and rebuild RGB
        ' from the new red plus the old green and blue.
        If isInUpdate = False Then
            changeType = ChangeStyle.RGB
            RGB = New ColorHandler.RGB(System.Convert.ToInt32(updRed.Value), System.Convert.ToInt32(updGreen.Value), System.Convert.ToInt32(updBlue.Value), System.Convert.ToInt32(updAlpha.Value))
            ' Only the HSV boxes are rewritten here. The RGB boxes already hold what the user
            ' typed.
            SetHSV(ColorHandler.RGBtoHSV(RGB))
            RefreshColorWheel()
        End If
    End Sub

    Private Sub myColorWheel_ColorChanged(ByVal sender As Object, ByVal e As ColorChangedEventArgs) Handles myColorWheel.ColorChanged
        SetRGB(e.RGB)
        SetHSV(e.HSV)
        labNewColor.BackColor = e.Color
        labNewColor.Refresh()
        ' The callback is optional. When it is set, it receives every colour the wheel reports.
        If ColorChangingCallback IsNot Nothing Then ColorChangingCallback.ColorChanged(e.Color)
    End Sub

    Private Sub HandleHSVChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles updHue.ValueChanged, updSaturation.ValueChanged, updBrightness.ValueChanged
        If isInUpdate = False Then
            changeType = ChangeStyle.HSV
            ' There is no HSV alpha box, so alpha is taken from updAlpha.
            HSV = New ColorHandler.HSV(System.Convert.ToInt32(updHue.Value), System.Convert.ToInt32(updSaturation.Value), System.Convert.ToInt32(updBrightness.Value), System.Convert.ToInt32(updAlpha.Value))
            SetRGB(ColorHandler.HSVtoRGB(HSV))
            RefreshColorWheel()
        End If
    End Sub


    Private Sub HandleTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles updBlue.TextChanged, updGreen.TextChanged, updRed.TextChanged, _
        updAlpha.TextChanged, updHue.TextChanged, updSaturation.TextChanged, updBrightness.TextChanged
        Dim temp As System.Windows.Forms.NumericUpDown = sender
        Dim value As Decimal = temp.Value
    End Sub

    Private Sub SetRGB(ByVal RGB As ColorHandler.RGB)
        isInUpdate = True
        RefreshValue(updRed, RGB.Red)
        RefreshValue(updBlue, RGB.Blue)
        RefreshValue(updGreen, RGB.Green)
        RefreshValue(updAlpha, RGB.Alpha)
        ' ToWin32 packs R + G×256 + B×65536 and leaves out alpha. For example, R 255, G 0, B 0
        ' gives 255, and B 255 alone gives 16711680.
        RefreshValue(updDecimal, ColorTranslator.ToWin32(RGB.Color))
        txtHtml.Text = ColorTranslator.ToHtml(RGB.Color)
        txtHtml.Refresh()
        ' Cleared only after all four boxes and the decimal box are written, so none of those
        ' writes is treated as user input.
        isInUpdate = False
    End Sub

    Private Sub SetHSV(ByVal HSV As ColorHandler.HSV)
        isInUpdate = True
        RefreshValue(updHue, HSV.Hue)
        RefreshValue(updSaturation, HSV.Saturation)
        RefreshValue(updBrightness, HSV.Value)
        isInUpdate = False
    End Sub

    Private Sub RefreshValue(ByVal nud As System.Windows.Forms.NumericUpDown, ByVal Value As Integer)
        ' Writes only when the value differs, which avoids a needless ValueChanged and repaint.
        ' The value must lie within the box's Minimum and Maximum, or NumericUpDown throws.
        If (nud.Value <> Value) Then
            nud.Value = Value
            nud.Refresh()
        End If
    End Sub

    Private Sub AddSwatchHandlers()
        ' Every child of panelSwatches must be a SimpleLabel, or this loop throws
        ' InvalidCastException.
        For Each ctl As SimpleLabel In panelSwatches.Controls
            If (ctl.Name.StartsWith("labSwatches_Custom") = False) Then
                AddHandler ctl.Click, AddressOf Swatch_Click
            End If
        Next
    End Sub

    Private Sub RemoveSwatchHandlers()
        For Each ctl As System.Windows.Forms.Label In panelSwatches.Controls
            If (ctl.Name.StartsWith("labSwatches_Custom") = False) Then
                RemoveHandler ctl.Click, AddressOf Swatch_Click
            End If
        Next
    End Sub

    Private Sub RefreshColorWheel()
        ' Does nothing until the wheel exists. Once it does, the display is updated, the wheel is
        ' drawn from the source chosen by changeType, and all three drawing surfaces are
        ' repainted.
        If myColorWheel IsNot Nothing Then
            myColorWheel.UpdateDisplay()
            Select Case changeType
                Case ChangeStyle.HSV
                    myColorWheel.Draw(HSV)
                Case ChangeStyle.MouseMove, ChangeStyle.None
                    myColorWheel.Draw(selectedPoint)
                Case ChangeStyle.RGB
                    myColorWheel.Draw(RGB)
            End Select
            labColorWheel.Refresh()
            labBrightness.Refresh()
            panelAlpha.Refresh()
        End If
    End Sub

    Private Sub labBrightness_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labBrightness.MouseDown
        ' Left presses and drags on the brightness strip go straight to the wheel. The wheel then
        ' reports any resulting colour through ColorChanged.
        If e.Button = Windows.Forms.MouseButtons.Left Then myColorWheel.SetBrightness(e.Location)
    End Sub

    Private Sub labBrightness_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles labBrightness.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then myColorWheel.SetBrightness(e.Location)
    End Sub

    Private Sub panelAlpha_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelAlpha.MouseDown
        ' The alpha panel works the same way as the brightness strip, passing the pointer location
        ' to SetAlpha.
        If e.Button = Windows.Forms.MouseButtons.Left Then myColorWheel.SetAlpha(e.Location)
    End Sub

    Private Sub panelAlpha_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelAlpha.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then myColorWheel.SetAlpha(e.Location)
    End Sub

    Private Sub lnkARGB_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkARGB.LinkClicked
        ' Alpha is included only when the colour is not opaque. For example, alpha 128 red copies
        ' "128,255,0,0", while alpha 255 red copies "255,0,0".
        If updAlpha.Value < 255 Then
            CopyToClipboard(Decimal.ToInt32(updAlpha.Value).ToString & "," & Decimal.ToInt32(updRed.Value).ToString & "," & Decimal.ToInt32(updGreen.Value).ToString & "," & Decimal.ToInt32(updBlue.Value).ToString)
        Else
            CopyToClipboard(Decimal.ToInt32(updRed.Value).ToString & "," & Decimal.ToInt32(updGreen.Value).ToString & "," & Decimal.ToInt32(updBlue.Value).ToString)
        End If
    End Sub

    Private Sub lnkHSB_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkHSB.LinkClicked
        CopyToClipboard(Decimal.ToInt32(updHue.Value).ToString & "," & Decimal.ToInt32(updSaturation.Value).ToString & "," & Decimal.ToInt32(updBrightness.Value).ToString)
    End Sub

    Private Sub lnkHtml_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkHtml.LinkClicked
        CopyToClipboard(txtHtml.Text)
    End Sub

    Private Sub lnkDecimal_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDecimal.LinkClicked
        ' Copies the Win32 value, so alpha is not part of it.
        CopyToClipboard(updDecimal.Value.ToString)
    End Sub

    Private Sub tmrColourCopied_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrColourCopied.Tick
        ' Disabling the timer makes it fire once, so the copied notice hides a single interval
        ' after the copy.
        tmrColourCopied.Enabled = False
        labColourCopiedOk.Visible = False
    End Sub

    ''' <summary>
    ''' Clipboard calls can throw, for example when another process holds the clipboard. In that
    ''' case the notice stays hidden and the timer is not started.
    ''' </summary>
    Private Sub CopyToClipboard(ByVal text As String)
        Try
            Clipboard.Clear()
            Clipboard.SetText(text)
            labColourCopiedOk.Visible = True
            tmrColourCopied.Enabled = True
        Catch Ex As Exception
            labColourCopiedOk.Visible = False
        End Try
    End Sub

End Class
End Namespace
