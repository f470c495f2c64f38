' Gives WinForms tool strips a custom look and wraps common drawing-state and toast chores.
' VisualStudio2010 hands its nested color table to the base professional renderer, which does all
' the painting and reads its colors from that table. Transparent is a color table whose overridden
' colors are fully transparent. The Helpers classes are Using-scoped objects: each saves one
' Graphics setting when constructed, changes it, and puts the saved value back on Dispose. Toast's
' Queue overloads fill in defaults and pass through to one overload, which builds a
' ToastProperties, wraps it in a plain toast control and shows it in a toast form.
Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json
Imports System.IO
Imports System.Drawing.Text

Namespace ToolStripManager
#Region "Form"
''' <summary>
''' A renderer with no drawing code of its own: ToolStripProfessionalRenderer does every paint step
''' and only the colors it reads from the table change.
''' </summary>
Public Class VisualStudio2010
    Inherits ToolStripProfessionalRenderer
    Public Sub New()
        ' The table has to be supplied here because the base renderer gets its ColorTable only
        ' through the constructor; swapping colors later means building a new renderer.
        MyBase.New(New CustomColorTable())
    End Sub

    ''' <summary>
    ''' Some of the properties below return another property instead of a literal. Those chains run
    ''' through the overridden versions, so editing one literal can change several visible colors at
    ''' once.
    ''' </summary>
    Public Class CustomColorTable
        Inherits ProfessionalColorTable

        ''' <summary>
        ''' Resolves through the ButtonSelectedGradientMiddle override below, so the selected
        ''' highlight is 255,245,217.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedHighlight() As Color
            Get
                Return ButtonSelectedGradientMiddle
            End Get
        End Property

        ''' <summary>
        ''' Resolves through the ButtonSelectedBorder override to 229,195,101.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedHighlightBorder() As Color
            Get
                Return ButtonSelectedBorder
            End Get
        End Property

        ''' <summary>
        ''' Resolves through ButtonPressedGradientMiddle to 255,232,166.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonPressedHighlight() As Color
            Get
                Return ButtonPressedGradientMiddle
            End Get
        End Property

        ''' <summary>
        ''' A two-step chain: ButtonPressedBorder returns ButtonSelectedBorder, so this is also
        ''' 229,195,101.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonPressedHighlightBorder() As Color
            Get
                Return ButtonPressedBorder
            End Get
        End Property

        ''' <summary>
        ''' Resolves through ButtonCheckedGradientMiddle to 255,232,166, the same as the pressed
        ''' highlight.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonCheckedHighlight() As Color
            Get
                Return ButtonCheckedGradientMiddle
            End Get
        End Property

        ''' <summary>
        ''' Takes the selected border, not a checked-specific one, so checked, pressed and selected
        ''' buttons all share one outline color.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonCheckedHighlightBorder() As Color
            Get
                Return ButtonSelectedBorder
            End Get
        End Property

        ''' <summary>
        ''' Aliasing the selected border means the literal in ButtonSelectedBorder decides both the
        ''' pressed outline and the pressed highlight outline.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonPressedBorder() As Color
            Get
                Return ButtonSelectedBorder
            End Get
        End Property

        ''' <summary>
        ''' The only literal behind four other properties: ButtonSelectedHighlightBorder,
        ''' ButtonPressedHighlightBorder, ButtonCheckedHighlightBorder and ButtonPressedBorder.
        ''' MenuItemBorder holds the same value as a separate literal, so it does not follow changes
        ''' made here.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedBorder() As Color
            Get
                Return Color.FromArgb(255, 229, 195, 101)
            End Get
        End Property

        ''' <summary>
        ''' Begin and middle match and only the end is lighter (255,252,242), so a checked button
        ''' fades toward pale at its far edge.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonCheckedGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 255, 232, 166)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedGradientMiddle() As Color
            Get
                Return Color.FromArgb(255, 255, 232, 166)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 255, 252, 242)
            End Get
        End Property

        ''' <summary>
        ''' The selected gradient runs from 255,252,242 through 255,245,217 to 255,236,181, getting
        ''' steadily warmer.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 255, 252, 242)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedGradientMiddle() As Color
            Get
                Return Color.FromArgb(255, 255, 245, 217)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 255, 236, 181)
            End Get
        End Property

        ''' <summary>
        ''' Begin, middle and end are identical, so the pressed button gradient paints as one flat
        ''' color.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonPressedGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 255, 232, 166)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedGradientMiddle() As Color
            Get
                Return Color.FromArgb(255, 255, 232, 166)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 255, 232, 166)
            End Get
        End Property

        ''' <summary>
        ''' CheckBackground and CheckSelectedBackground match, so hovering a checked item's check
        ''' area does not change its color. Only the pressed state (253,170,96) differs.
        ''' </summary>
        Public Overrides ReadOnly Property CheckBackground() As Color
            Get
                Return Color.FromArgb(255, 255, 230, 162)
            End Get
        End Property

        Public Overrides ReadOnly Property CheckSelectedBackground() As Color
            Get
                Return Color.FromArgb(255, 255, 230, 162)
            End Get
        End Property

        Public Overrides ReadOnly Property CheckPressedBackground() As Color
            Get
                Return Color.FromArgb(255, 253, 170, 96)
            End Get
        End Property

        ''' <summary>
        ''' The grip is drawn with a dark and a light pair, and these two values set its contrast.
        ''' </summary>
        Public Overrides ReadOnly Property GripDark() As Color
            Get
                Return Color.FromArgb(255, 126, 138, 154)
            End Get
        End Property

        Public Overrides ReadOnly Property GripLight() As Color
            Get
                Return Color.FromArgb(255, 227, 230, 232)
            End Get
        End Property

        ''' <summary>
        ''' All three stops are equal, which turns the image margin gradient into a solid band. The
        ''' revealed variant below works the same way with a different color.
        ''' </summary>
        Public Overrides ReadOnly Property ImageMarginGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 223, 236, 239)
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientMiddle() As Color
            Get
                Return Color.FromArgb(255, 223, 236, 239)
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 223, 236, 239)
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 233, 238, 238)
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle() As Color
            Get
                Return Color.FromArgb(255, 233, 238, 238)
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 233, 238, 238)
            End Get
        End Property

        ''' <summary>
        ''' Menu strip gradient from 162,176,202 to 168,182,206, a slight lightening across the
        ''' strip.
        ''' </summary>
        Public Overrides ReadOnly Property MenuStripGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 162, 176, 202)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuStripGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 168, 182, 206)
            End Get
        End Property

        ''' <summary>
        ''' Matches ButtonSelectedGradientEnd, so a selected menu item and the end of a selected
        ''' button gradient are the same color.
        ''' </summary>
        Public Overrides ReadOnly Property MenuItemSelected() As Color
            Get
                Return Color.FromArgb(255, 255, 236, 181)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemBorder() As Color
            Get
                Return Color.FromArgb(255, 229, 195, 101)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuBorder() As Color
            Get
                Return Color.FromArgb(255, 105, 119, 135)
            End Get
        End Property

        ''' <summary>
        ''' The selected menu item gradient runs from 252,242,255 to 254,227,148.
        ''' </summary>
        Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 252, 242, 255)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 254, 227, 148)
            End Get
        End Property

        ''' <summary>
        ''' Middle and end match, so the pressed menu item gradient only changes within its first
        ''' half.
        ''' </summary>
        Public Overrides ReadOnly Property MenuItemPressedGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 207, 211, 218)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemPressedGradientMiddle() As Color
            Get
                Return Color.FromArgb(255, 218, 223, 231)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemPressedGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 218, 223, 231)
            End Get
        End Property

        ''' <summary>
        ''' Equal begin and end give a flat rafting container fill.
        ''' </summary>
        Public Overrides ReadOnly Property RaftingContainerGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 186, 192, 201)
            End Get
        End Property

        Public Overrides ReadOnly Property RaftingContainerGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 186, 192, 201)
            End Get
        End Property

        ''' <summary>
        ''' The two separator tones are returned separately; the renderer combines them to draw one
        ''' separator line.
        ''' </summary>
        Public Overrides ReadOnly Property SeparatorDark() As Color
            Get
                Return Color.FromArgb(255, 171, 180, 190)
            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorLight() As Color
            Get
                Return Color.FromArgb(255, 117, 128, 145)
            End Get
        End Property

        ''' <summary>
        ''' The status strip darkens from 128,140,162 to 111,125,149.
        ''' </summary>
        Public Overrides ReadOnly Property StatusStripGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 128, 140, 162)
            End Get
        End Property

        Public Overrides ReadOnly Property StatusStripGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 111, 125, 149)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripBorder() As Color
            Get
                Return Color.FromArgb(255, 99, 109, 126)
            End Get
        End Property

        ''' <summary>
        ''' Matches the pressed menu item middle and end colors, so a pressed top-level item blends
        ''' into its open dropdown.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripDropDownBackground() As Color
            Get
                Return Color.FromArgb(255, 218, 223, 231)
            End Get
        End Property

        ''' <summary>
        ''' Middle and end match, so the tool strip gradient only changes between begin and middle.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 221, 226, 236)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripGradientMiddle() As Color
            Get
                Return Color.FromArgb(255, 203, 210, 226)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 203, 210, 226)
            End Get
        End Property

        ''' <summary>
        ''' Equal stops give a flat content panel.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 137, 148, 163)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 137, 148, 163)
            End Get
        End Property

        ''' <summary>
        ''' Equal stops give a flat tool strip panel.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripPanelGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 156, 170, 193)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripPanelGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 156, 170, 193)
            End Get
        End Property

        ''' <summary>
        ''' Begin and middle match and the end darkens to 208,213,217, shading the overflow button
        ''' toward its far edge.
        ''' </summary>
        Public Overrides ReadOnly Property OverflowButtonGradientBegin() As Color
            Get
                Return Color.FromArgb(255, 233, 235, 237)
            End Get
        End Property

        Public Overrides ReadOnly Property OverflowButtonGradientMiddle() As Color
            Get
                Return Color.FromArgb(255, 233, 235, 237)
            End Get
        End Property

        Public Overrides ReadOnly Property OverflowButtonGradientEnd() As Color
            Get
                Return Color.FromArgb(255, 208, 213, 217)
            End Get
        End Property
    End Class
End Class

''' <summary>
''' Every property overridden here returns a private field set to Color.Transparent, and no code in
''' the class writes those fields, so these colors always come back with alpha 0. Any color without
''' an override here keeps the base ProfessionalColorTable value.
''' </summary>
Public Class Transparent
    Inherits ProfessionalColorTable

    Public Overrides ReadOnly Property ToolStripBorder As Color
        Get
            Return _toolStripBorder
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripDropDownBackground As Color
        Get
            Return _toolStripDropDownBackground
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientBegin As Color
        Get
            Return _toolStripGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd As Color
        Get
            Return _toolStripGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
        Get
            Return _toolStripGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientBegin As Color
        Get
            Return _toolStripPanelGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientEnd As Color
        Get
            Return _toolStripPanelGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin As Color
        Get
            Return _toolStripContentPanelGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd As Color
        Get
            Return _toolStripContentPanelGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientBegin As Color
        Get
            Return _statusStripGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientEnd As Color
        Get
            Return _statusStripGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientBegin As Color
        Get
            Return _buttonCheckedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientMiddle As Color
        Get
            Return _buttonCheckedGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientEnd As Color
        Get
            Return _buttonCheckedGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedBorder As Color
        Get
            Return _buttonPressedBorder
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientBegin As Color
        Get
            Return _buttonPressedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle As Color
        Get
            Return _buttonPressedGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientEnd As Color
        Get
            Return _buttonPressedGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property CheckBackground As Color
        Get
            Return _checkBackground
        End Get
    End Property

    Public Overrides ReadOnly Property CheckPressedBackground As Color
        Get
            Return _checkPressedBackground
        End Get
    End Property

    Public Overrides ReadOnly Property CheckSelectedBackground As Color
        Get
            Return _checkSelectedBackground
        End Get
    End Property

    Public Overrides ReadOnly Property GripLight As Color
        Get
            Return _gripLight
        End Get
    End Property

    Public Overrides ReadOnly Property GripDark As Color
        Get
            Return _gripDark
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
        Get
            Return _imageMarginGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
        Get
            Return _imageMarginGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
        Get
            Return _imageMarginGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin As Color
        Get
            Return _imageMarginRevealedGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle As Color
        Get
            Return _imageMarginRevealedGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd As Color
        Get
            Return _imageMarginRevealedGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientBegin As Color
        Get
            Return _overflowButtonGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientMiddle As Color
        Get
            Return _overflowButtonGradientMiddle
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientEnd As Color
        Get
            Return _overflowButtonGradientEnd
        End Get
    End Property


    Public Overrides ReadOnly Property RaftingContainerGradientBegin As Color
        Get
            Return _raftingContainerGradientBegin
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientEnd As Color
        Get
            Return _raftingContainerGradientEnd
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight As Color
        Get
            Return _separatorLight
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorDark As Color
        Get
            Return _separatorDark
        End Get
    End Property

    ''' <summary>
    ''' Backing fields for the overrides above. Each is initialized once to Color.Transparent and
    ''' has no setter.
    ''' </summary>
    Private _toolStripBorder As Color = Color.Transparent
    Private _toolStripDropDownBackground As Color = Color.Transparent
    Private _toolStripGradientBegin As Color = Color.Transparent
    Private _toolStripGradientMiddle As Color = Color.Transparent
    Private _toolStripGradientEnd As Color = Color.Transparent
    Private _toolStripPanelGradientBegin As Color = Color.Transparent
    Private _toolStripPanelGradientEnd As Color = Color.Transparent
    Private _toolStripContentPanelGradientBegin As Color = Color.Transparent
    Private _toolStripContentPanelGradientEnd As Color = Color.Transparent
    Private _statusStripGradientBegin As Color = Color.Transparent
    Private _statusStripGradientEnd As Color = Color.Transparent
    Private _buttonCheckedGradientBegin As Color = Color.Transparent
    Private _buttonCheckedGradientMiddle As Color = Color.Transparent
    Private _buttonCheckedGradientEnd As Color = Color.Transparent
    Private _buttonPressedBorder As Color = Color.Transparent
    Private _buttonPressedGradientBegin As Color = Color.Transparent
    Private _buttonPressedGradientMiddle As Color = Color.Transparent
    Private _buttonPressedGradientEnd As Color = Color.Transparent
    Private _buttonSelectedBorder As Color = Color.Transparent
    Private _buttonSelectedGradientBegin As Color = Color.Transparent
    Private _buttonSelectedGradientMiddle As Color = Color.Transparent
    Private _buttonSelectedGradientEnd As Color = Color.Transparent
    Private _checkBackground As Color = Color.Transparent
    Private _checkPressedBackground As Color = Color.Transparent
    Private _checkSelectedBackground As Color = Color.Transparent
    Private _gripLight As Color = Color.Transparent
    Private _gripDark As Color = Color.Transparent
    Private _imageMarginGradientBegin As Color = Color.Transparent
    Private _imageMarginGradientMiddle As Color = Color.Transparent
    Private _imageMarginGradientEnd As Color = Color.Transparent
    Private _imageMarginRevealedGradientBegin As Color = Color.Transparent
    Private _imageMarginRevealedGradientMiddle As Color = Color.Transparent
    Private _imageMarginRevealedGradientEnd As Color = Color.Transparent
    Private _menuBorder As Color = Color.Transparent
    Private _menuItemBorder As Color = Color.Transparent
    Private _menuItemPressedGradientBegin As Color = Color.Transparent
    Private _menuItemPressedGradientMiddle As Color = Color.Transparent
    Private _menuItemPressedGradientEnd As Color = Color.Transparent
    Private _menuItemSelected As Color = Color.Transparent
    Private _menuItemSelectedGradientBegin As Color = Color.Transparent
    Private _menuItemSelectedGradientEnd As Color = Color.Transparent
    Private _menuStripGradientBegin As Color = Color.Transparent
    Private _menuStripGradientEnd As Color = Color.Transparent
    Private _overflowButtonGradientBegin As Color = Color.Transparent
    Private _overflowButtonGradientMiddle As Color = Color.Transparent
    Private _overflowButtonGradientEnd As Color = Color.Transparent
    Private _raftingContainerGradientBegin As Color = Color.Transparent
    Private _raftingContainerGradientEnd As Color = Color.Transparent
    Private _separatorLight As Color = Color.Transparent
    Private _separatorDark As Color = Color.Transparent
End Class
#End Region
End Namespace

#Region "Classes"
''' <summary>
''' Holds the disposable scope types, which are meant to be wrapped in Using so the saved Graphics
''' state comes back even if drawing throws.
''' </summary>
Public Class Helpers
    ''' <summary>
    ''' Limits drawing to the overlap of the current clip and a given shape for the length of a
    ''' Using block. Nested scopes can only shrink the area further, and they must be disposed
    ''' innermost first so each puts back the clip it saw.
    ''' </summary>
    Public Class UseClipping
        Implements IDisposable

        ''' <summary>
        ''' A path version: the new clip is the current clip intersected with the path's interior.
        ''' </summary>
        Public Sub New(g As Graphics, path As GraphicsPath)
            _g = g
            ' The Graphics.Clip getter returns a new Region copy. This object keeps that copy for
            ' Dispose and is responsible for freeing it.
            _old = g.Clip

            ' Cloning keeps the saved region unchanged while the intersection is calculated.
            Dim region = _old.Clone
            region.Intersect(path)
            ' The Clip setter copies the region into the Graphics, which is why the temporary can
            ' be disposed on the next line without affecting the clip.
            _g.Clip = region
            region.Dispose()
        End Sub
        ''' <summary>
        ''' A region version that works like the path version. The caller still owns the region
        ''' passed in, and it is never disposed here.
        ''' </summary>
        Public Sub New(g As Graphics, region As Region)
            _g = g
            _old = g.Clip

            ' Cloned for the same reason as in the path version: the intersection must not alter
            ' the saved clip.
            Dim r = _old.Clone
            r.Intersect(region)
            _g.Clip = r
            r.Dispose()
        End Sub

        Private _g As Graphics
        Private _old As Region

        ''' <summary>
        ''' Puts back the clip saved at construction and then frees it. The Graphics must still be
        ''' alive when this runs.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _g.Clip = _old
            _old.Dispose()
        End Sub
    End Class
    ''' <summary>
    ''' Turns on anti-aliased shape edges for the length of a Using block and then restores the
    ''' earlier SmoothingMode, whatever it was.
    ''' </summary>
    Public Class UseAntiAlias
        Implements IDisposable

        Public Sub New(g As Graphics)
            _g = g
            ' Saved before the change, so Dispose restores the caller's setting and not a fixed
            ' default.
            _old = _g.SmoothingMode

            _g.SmoothingMode = SmoothingMode.AntiAlias
        End Sub

        Private _g As Graphics
        Private _old As SmoothingMode

        Public Sub Dispose() Implements IDisposable.Dispose
            _g.SmoothingMode = _old
        End Sub
    End Class

    ''' <summary>
    ''' Switches text to ClearType grid-fitted rendering for the length of a Using block and then
    ''' restores the earlier TextRenderingHint.
    ''' </summary>
    Public Class UseClearTypeGridFit
        Implements IDisposable

        Public Sub New(g As Graphics)
            _g = g
            ' Saved before the change so nested or outer text settings come back unchanged on
            ' Dispose.
            _old = _g.TextRenderingHint

            _g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
        End Sub

        Private _g As Graphics
        Private _old As TextRenderingHint

        Public Sub Dispose() Implements IDisposable.Dispose
            _g.TextRenderingHint = _old
        End Sub
    End Class
End Class
#End Region

''' <summary>
''' Shared entry points for toasts. In every overload with a body, the toast form is created and
''' shown right away.
''' </summary>
Public Class Toast

    ''' <summary>
    ''' Shows a caller-built toast control in a new ToastForm.
    ''' </summary>
    Public Shared Sub Queue(toastControl As Forms.Controls.ToastControls.ToastBaseControl, options As ToastOptions)
        ' Show is the non-modal form call, so this returns while the toast is still on screen. The
        ' form is not kept in any variable.
        Call New Forms.ToastForm(toastControl).Show()
    End Sub

    Public Shared Sub Queue(options As ToastOptions)
    End Sub

    ''' <summary>
    ''' All the text-based overloads end up here. The arguments go into a ToastProperties, which the
    ''' plain toast control takes, and the control is then hosted in a new form that is shown
    ''' non-modally.
    ''' </summary>
    Public Shared Sub Queue(title As String, text As String, image As Image, options As ToastOptions)
        Dim props As New ToastProperties With {.Title = title, .Body = text, .Image = image, .Options = options}
        Dim control As New Forms.Controls.ToastControls.PlainToastControl(props)
        Dim form As New Forms.ToastForm(control)
        form.Show()
    End Sub

    ''' <summary>
    ''' No image: passes Nothing, so ToastProperties.Image is left empty.
    ''' </summary>
    Public Shared Sub Queue(title As String, text As String, options As ToastOptions)
        Queue(title, text, Nothing, options)
    End Sub

    ''' <summary>
    ''' Keeps the image and applies ToastOptions.None.
    ''' </summary>
    Public Shared Sub Queue(title As String, text As String, image As Image)
        Queue(title, text, image, ToastOptions.None)
    End Sub

    ''' <summary>
    ''' Title and body only, with no image and no options.
    ''' </summary>
    Public Shared Sub Queue(title As String, text As String)
        Queue(title, text, Nothing, ToastOptions.None)
    End Sub

    ''' <summary>
    ''' An empty title, the same as the ToastProperties default, so only the body text carries
    ''' content.
    ''' </summary>
    Public Shared Sub Queue(text As String)
        Queue("", text, Nothing, ToastOptions.None)
    End Sub


    ''' <summary>
    ''' The data bag the toast control receives. Title and Body default to empty strings rather than
    ''' Nothing, and Image may be Nothing because several overloads pass it that way.
    ''' </summary>
    Public Class ToastProperties
        Public Property Title As String = ""
        Public Property Body As String = ""
        Public Property Image As Image
        Public Property Options As ToastOptions = ToastOptions.None
    End Class

    ''' <summary>
    ''' A Flags enum, so options combine with Or and are tested by masking. Each flag needs its own
    ''' power of two.
    ''' </summary>
    <Flags()>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
    Public Enum ToastOptions
        None = 0
        ''' <summary>
        ''' 2 ^ 0 evaluates to 1. The next flag would be 2 ^ 1 = 2, so it can be combined with this
        ''' one without overlapping.
        ''' </summary>
        KeepOpenOnIdle = 2 ^ 0
    End Enum
End Class
