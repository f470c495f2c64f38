' A text box control that filters typed keys according to InputOptions flags, raises a debounced
' text-changed event, shows an optional cue banner, can select its contents on focus, and hosts
' clickable image buttons drawn inside its right edge. Key filtering happens in the KeyPress
' handler, which marks a rejected key as handled and reports it through InvalidInputEntered. Every
' TextChanged restarts a timer, so TextDelayedAcceptanceChanged fires only after typing pauses.
' AddButton creates ImageButton objects linked back to this control, and UpdateImageButtons lays
' them out right to left as child picture boxes. A click on one of those boxes travels back
' through RaiseButtonClicked and comes out as ButtonClicked.
Imports System.ComponentModel
Imports System.IO
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty
Imports VellaZa.Suite.Controls.Utility.Win32.User32
Imports Newtonsoft.Json
Imports System.Xml.Serialization

Public Class TextBoxEx

#Region "[ Win32 Related Declarations ]"

    ''' <summary>
    ''' EM_SETCUEBANNER is the Win32 edit-control message that sets the grey placeholder text, one
    ''' above ECM_FIRST, giving &amp;H1501.
    ''' </summary>
    Private Const ECM_FIRST As UInt32 = &H1500&
    Private Const EM_SETCUEBANNER As UInt32 = (ECM_FIRST + 1UI)

#End Region

#Region "[ Variables and Objects ]"

    ''' <summary>
    ''' One tooltip component serves every image button of this control: UpdateImageButtons and
    ''' ImageButton.ToolTip both register picture boxes on it.
    ''' </summary>
    Protected Friend ToolTip As System.Windows.Forms.ToolTip

#End Region

#Region "[ Constructor(s) ]"

    Public Sub New()
        ' The delayed-acceptance timer must exist before any property access, because
        ' DelayedAcceptanceTimeout reads and writes its Interval directly; 500 ms matches that
        ' property's DefaultValue.
        tmrDelayedAcceptance = New Timer With {.Interval = 500}

        If Not DesignMode Then
            ' Cue banners need Windows XP or later; the CueBanner setter sends them once this is set.
            cueBannerEnabled = Utility.OperatingSystem.IsWindowsXpOrAbove
            If _cueBanner.IsNotEmpty AndAlso cueBannerEnabled Then
                ' Reading Handle creates the native window if it does not exist yet, so the
                ' message has a window to reach.
                UnsafeNativeMethods.SendMessage(Handle, EM_SETCUEBANNER, IntPtr.Zero, _cueBanner)
            End If
        End If

        ' AddButton's layout calls ToolTip.SetToolTip, so this must be created in the constructor,
        ' before any button can be added.
        ToolTip = New System.Windows.Forms.ToolTip
    End Sub

#End Region

    Private WithEvents tmrDelayedAcceptance As Timer
    ''' <summary>
    ''' Created only on demand by Focus(delay); because it is declared WithEvents, assigning it also
    ''' hooks up tmrFocus_Tick.
    ''' </summary>
    Private WithEvents tmrFocus As Timer

#Region "[ Events and Event Handlers ]"

    ''' <summary>
    ''' Raised once the text has stopped changing for DelayedAcceptanceTimeout milliseconds, and
    ''' only while DelayedAcceptance is True.
    ''' </summary>
    Public Event TextDelayedAcceptanceChanged As TextDelayedAcceptanceChangedEventHandler

    ''' <summary>
    ''' Raised by the KeyPress filters with the rejected character(s) whenever a key is discarded.
    ''' </summary>
    Public Event InvalidInputEntered As InvalidInputEnteredEventHandler

    ''' <summary>
    ''' Raised when an image button's picture box is clicked; e.Button identifies which button was
    ''' clicked, for example by its Key.
    ''' </summary>
    Public Event ButtonClicked As ButtonClickedEventHandler

#End Region

#Region "[ Properties ]"

    ''' <summary>
    ''' Stays False in design mode, so neither the constructor nor the CueBanner setter sends the
    ''' message there.
    ''' </summary>
    Private cueBannerEnabled As Boolean

    <Category("Appearance")>
    <DefaultValue("")>
    <Description("Sets the cue text to display when no text is entered. Requires Windows XP and above.")>
    <Browsable(True)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Bindable(True)>
    Public Property CueBanner As String
        Get
            Return _cueBanner
        End Get
        Set(ByVal value As String)
            _cueBanner = value

            If Not DesignMode Then
                ' cueBannerEnabled is decided once, in the constructor: Windows XP or later.
                If cueBannerEnabled Then
                    ' The message is sent on every assignment, so changing the banner at run time
                    ' replaces the displayed cue text.
                    UnsafeNativeMethods.SendMessage(Handle, EM_SETCUEBANNER, IntPtr.Zero, _cueBanner)
                End If
            End If
        End Set
    End Property

    Private _cueBanner As String = ""

    ''' <summary>
    ''' The flags set here choose which filters KeyPress applies; None leaves every key untouched.
    ''' </summary>
    <Category("")>
    <DefaultValue(GetType(InputOptions), "None")>
    <Description("")>
    <Browsable(True)>
    Public Property Options As InputOptions
        Get
            Return _options
        End Get
        Set(ByVal value As InputOptions)
            _options = value
        End Set
    End Property

    <Category("")>
    <DefaultValue(False)>
    <Description("")>
    <Browsable(True)>
    Public Property DelayedAcceptance As Boolean
        Get
            Return _delayedAcceptance
        End Get
        Set(ByVal value As Boolean)
            ' Only TextChanged checks this flag, so turning it off stops new restarts, but a tick
            ' that is already pending still raises the event.
            _delayedAcceptance = value
        End Set
    End Property

    <Category("")>
    <DefaultValue(500)>
    <Description("")>
    <Browsable(True)>
    Public Property DelayedAcceptanceTimeout As Integer
        Get
            Return tmrDelayedAcceptance.Interval
        End Get
        Set(ByVal value As Integer)
            ' Values below 1 are clamped to 1, the timer's smallest interval. In design mode the
            ' value is not applied, and the getter keeps returning the timer's interval.
            If value < 1 Then value = 1

            If Not DesignMode Then
                tmrDelayedAcceptance.Interval = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a flag to allow the contents to be selected on getting focus.
    ''' </summary>
    <Category("Behavior")>
    <DefaultValue(False)>
    <Description("Determines if the contents of the TextBox should be auto-selected when getting focus.")>
    <Browsable(True)>
    Public Property SelectContentsOnFocus As Boolean
        Get
            Return _selectContentsOnFocus
        End Get
        Set(ByVal value As Boolean)
            _selectContentsOnFocus = value
        End Set
    End Property

    <Category("")>
    <Description("")>
    <Browsable(False)>
    <DefaultValue(GetType(List(Of ImageButton)), Nothing)>
    <XmlIgnore>
    <JsonIgnore>
    Public ReadOnly Property ImageButtons As ObjectModel.ReadOnlyCollection(Of ImageButton)
        Get
            ' AsReadOnly wraps the live list, so callers see buttons added later but can only add
            ' buttons through AddButton.
            Return _imageButtons.AsReadOnly
        End Get
    End Property

    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(List(Of Char)), Nothing)>
    Public Property CustomCharacters As List(Of Char)
        Get
            ' Under InputOptions.Custom, KeyPress rejects the characters listed here; every other
            ' key is accepted.
            Return _customCharacters
        End Get
        Set(ByVal value As List(Of Char))
            _customCharacters = value
        End Set
    End Property

#End Region

#Region "[ Event Handlers - Self ]"

    Private Sub TextBoxEx_EnabledChanged(sender As Object, e As EventArgs) Handles MyBase.EnabledChanged
        ' Keeps each button's Enabled state in step with the box; the ImageButton.Enabled setter
        ' also recolours its picture box.
        For Each imageButton As ImageButton In _imageButtons
            imageButton.Enabled = Enabled
        Next
    End Sub

    Private Sub TextBoxEx_GotFocus(sender As Object, e As EventArgs) Handles MyBase.GotFocus
        If _selectContentsOnFocus Then
            ' A mouse button is down when focus arrives by a click; that case is finished in
            ' MouseUp instead.
            If Control.MouseButtons = 0 Then
                SelectAll()
                ' Marking the focus as handled stops the MouseUp handler from selecting again on a
                ' later click.
                _focused = True
            End If
        End If
    End Sub

    Private Sub TextBoxEx_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        If _selectContentsOnFocus Then
            ' Clearing the flag lets the next entry, by keyboard or by mouse, select everything
            ' again.
            _focused = False
        End If
    End Sub

    Private Sub TextBoxEx_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
        ' Runs only for the first mouse-up after focus arrived by click. A selection the user
        ' dragged out (SelectionLength > 0) is kept, and setting _focused afterwards lets later
        ' clicks place the caret normally.
        If _selectContentsOnFocus AndAlso Not _focused Then
            If SelectionLength = 0 Then
                SelectAll()
            End If
            _focused = True
        End If
    End Sub

    Private Sub TextBoxEx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Number and NumberWithPlusMinus are separate If blocks run in order, so when both are set
        ' the second one decides e.Handled. The four later options form an ElseIf chain in which
        ' only the first set flag applies, and a Custom decision can override both number blocks.
        If Options.HasFlag(InputOptions.Number) Then
            ' Backspace (Keys.Back, 8) and other control characters such as Ctrl+C pass through so
            ' editing still works; '7' is accepted and 'a' is discarded.
            If AscW(e.KeyChar) = Keys.Back OrElse Char.IsControl(e.KeyChar) Then
                e.Handled = False
            Else
                e.Handled = Not Char.IsDigit(e.KeyChar)
            End If
        End If

        If Options.HasFlag(InputOptions.NumberWithPlusMinus) Then
            If AscW(e.KeyChar) = Keys.Back OrElse Char.IsControl(e.KeyChar) Then
                e.Handled = False
            ElseIf Char.IsDigit(e.KeyChar) Then
                e.Handled = False
            ElseIf SelectionStart = 0 Then
                If e.KeyChar = "+"c Then
                    e.Handled = Text.Contains("+")
                ElseIf e.KeyChar = "-"c Then
                    e.Handled = Text.Contains("-")
                Else
                    e.Handled = True
                End If
            Else
                e.Handled = True
            End If
        End If

        If Options.HasFlag(InputOptions.FileSystemSafe) Then
            ' Backspace leaves early. Every other key is checked against both the invalid-path set
            ' and the invalid-file-name set, and each loop raises its own event on a match.
            If AscW(e.KeyChar) = Keys.Back Then
                e.Handled = False
                Exit Sub
            End If

            For Each invalidPathChar As Char In Path.GetInvalidPathChars
                If e.KeyChar = invalidPathChar Then
                    RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({invalidPathChar}))

                    e.Handled = True
                    Exit For
                End If
            Next

            For Each invalidFileNameChar As Char In Path.GetInvalidFileNameChars
                If e.KeyChar = invalidFileNameChar Then
                    e.Handled = True

                    RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({invalidFileNameChar}))
                    Exit For
                End If
            Next
        ElseIf Options.HasFlag(InputOptions.FileSystemSafeWithPaths) Then
            ' Path separators stay allowed here, so only the seven characters below are blocked;
            ' any other key keeps whatever e.Handled value the earlier blocks gave it.
            If AscW(e.KeyChar) = Keys.Back Then
                e.Handled = False
                Exit Sub

            ElseIf e.KeyChar = "?"c Then
                e.Handled = True
                RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({e.KeyChar}))
            ElseIf e.KeyChar = "|"c Then
                e.Handled = True
                RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({e.KeyChar}))
            ElseIf e.KeyChar = "*"c Then
                e.Handled = True
                RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({e.KeyChar}))
            ElseIf e.KeyChar = "<"c Then
                e.Handled = True
                RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({e.KeyChar}))
            ElseIf e.KeyChar = ">"c Then
                e.Handled = True
                RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({e.KeyChar}))
            ElseIf e.KeyChar = ":"c Then
                e.Handled = True
                RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({e.KeyChar}))
            ElseIf e.KeyChar = """"c Then
                e.Handled = True
                RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({e.KeyChar}))
            End If
        ElseIf Options.HasFlag(InputOptions.Version) Then
            If AscW(e.KeyChar) = Keys.Back Then
                e.Handled = False
                Exit Sub
            ElseIf Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "."c Then
                e.Handled = True
                RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({e.KeyChar}))
            ElseIf e.KeyChar = "." Then

                If Me.GetLastEnteredCharacter() = "." OrElse Text.GetCharacterCount("."c) >= 3 Then
                    e.Handled = True
                    RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({".."}))
                End If
            End If
        ElseIf Options.HasFlag(InputOptions.Custom) Then
            If AscW(e.KeyChar) = Keys.Back Then
                e.Handled = False
                Exit Sub
            End If

            ' A listed character rejects the key and ends the handler at once; reaching the line
            ' after the loop explicitly accepts the key.
            For Each c In _customCharacters
                If c = e.KeyChar Then
                    e.Handled = True
                    RaiseEvent InvalidInputEntered(Me, New InvalidInputEnteredEventArgs({e.KeyChar}))
                    Exit Sub
                End If
            Next
            e.Handled = False
        End If
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
    End Sub

    Private Sub TextBoxEx_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.TextChanged
        If Not _delayedAcceptance Then Return
        If DesignMode Then Return

        ' Switching the timer off and on again restarts its countdown. With 500 ms and keystrokes
        ' at 0, 200 and 400 ms, only one tick happens, near 900 ms.
        tmrDelayedAcceptance.Enabled = False
        tmrDelayedAcceptance.Enabled = True
    End Sub

    Private Sub tmrDelayedAcceptance_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrDelayedAcceptance.Tick
        ' The timer is stopped first so the event fires once per pause rather than on every
        ' interval.
        tmrDelayedAcceptance.Enabled = False

        RaiseEvent TextDelayedAcceptanceChanged(Me, e)
    End Sub

    Private Sub tmrFocus_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrFocus.Tick
        ' One-shot: the timer stops before focusing, so a single Focus(delay) call focuses once.
        tmrFocus.Enabled = False

        MyBase.Focus()
    End Sub

#End Region

#Region "[ Classes ]"

    ''' <summary>
    ''' A key, an image and a tooltip shown through its own PictureBox inside a TextBoxEx; AddButton
    ''' sets _parent after construction, which connects the button to its host's tooltip, colours
    ''' and ButtonClicked event.
    ''' </summary>
    Public Class ImageButton
        Public Sub New(ByVal key As String, ByVal image As Image, ByVal toolTip As String)
            ' Me.New() runs first so the PictureBox exists before the Image setter assigns to it.
            ' _parent is still Nothing at this point, so the tooltip is registered later by
            ' UpdateImageButtons.
            Me.New()

            Me.Key = key
            Me.Image = image
            Me.ToolTip = toolTip
        End Sub

        Public Sub New(ByVal key As String, ByVal image As Image)
            Me.New()

            Me.Key = key
            Me.Image = image
        End Sub

        Public Sub New(ByVal key As String)
            Me.New()

            Me.Key = key
        End Sub

        Public Sub New()
            PictureBox = New PictureBox With {.Cursor = Cursors.Hand}
        End Sub

        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(True)>
        Public Property Enabled As Boolean
            Set(ByVal value As Boolean)
                _enabled = value

                ' Needs _parent to be set: an enabled button takes the host's BackColor and a
                ' disabled one takes SystemColors.Control.
                _pictureBox.BackColor = If(_enabled, _parent.BackColor, SystemColors.Control)
            End Set
            Get
                Return _enabled
            End Get
        End Property

        Private _enabled As Boolean = True

        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Image), Nothing)>
        Public Property Image As Image
            Set(ByVal value As Image)
                _image = value
                ' These cached sizes are what UpdateImageButtons uses for location and size; they
                ' are 0 when there is no image.
                imageWidth = If(_image Is Nothing, 0, _image.Width)
                imageHeight = If(_image Is Nothing, 0, _image.Height)

                ' While opacity is below 1, a faded copy made by SetAlpha is shown when the mouse
                ' is not over the button; at 1 or above, the original image is used unchanged. The
                ' default is 0.5.
                _imageWithOpacity = If(_image IsNot Nothing AndAlso _imageOpacity < 1.0F, Utility.Image.SetAlpha(_image, _imageOpacity), _image)

                If _pictureBox IsNot Nothing Then _pictureBox.Image = _imageWithOpacity
            End Set
            Get
                Return _image
            End Get
        End Property

        Protected Friend _image As Image
        Protected Friend _imageWithOpacity As Image
        Friend imageWidth As Integer
        Friend imageHeight As Integer

        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(0.5F)>
        Public Property ImageOpacity As Single
            Set(ByVal value As Single)
                _imageOpacity = value

                ' The faded copy is rebuilt from _image, so changing the opacity after the image
                ' takes effect immediately; with no image it stays Nothing.
                _imageWithOpacity = If(_image IsNot Nothing AndAlso _imageOpacity < 1.0F, Utility.Image.SetAlpha(_image, _imageOpacity), _image)

                If _pictureBox IsNot Nothing Then _pictureBox.Image = _imageWithOpacity
            End Set
            Get
                Return _imageOpacity
            End Get
        End Property

        Private _imageOpacity As Single = 0.5F

        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue(GetType(Point), "0,3")>
        Public Property Padding As New Point(0, 3)

        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue("")>
        Public Property ToolTip As String
            Set(ByVal value As String)
                _toolTip = value

                ' Applied only once the button has a parent; before that, UpdateImageButtons
                ' registers the text when it lays the button out.
                If _parent IsNot Nothing Then _parent.ToolTip.SetToolTip(_pictureBox, ToolTip)
            End Set
            Get
                Return _toolTip
            End Get
        End Property

        Private _toolTip As String = ""

        <Category("")>
        <Description("")>
        <Browsable(True)>
        <DefaultValue("")>
        Public Property Key As String
            Set(ByVal value As String)
                _key = value
            End Set
            Get
                Return _key
            End Get
        End Property

        Private _key As String = ""

        Public ReadOnly Property Parent As TextBoxEx
            Get
                Return _parent
            End Get
        End Property

        Protected Friend _parent As TextBoxEx

#Region "[ Windows Forms Elements ]"

        ''' <summary>
        ''' Declared WithEvents so the hover and click handlers below follow whichever PictureBox is
        ''' assigned through the property setter.
        ''' </summary>
        Protected Friend WithEvents _pictureBox As PictureBox

        <XmlIgnore>
        <JsonIgnore>
        Public Property PictureBox As PictureBox
            Get
                Return _pictureBox
            End Get
            Protected Friend Set(ByVal value As PictureBox)
                _pictureBox = value
            End Set
        End Property

#End Region

#Region "[ Event Handlers - PictureBox ]"

        Private Sub _pictureBox_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles _pictureBox.MouseEnter
            ' Hovering shows the full-strength image, and MouseLeave restores the faded one, which
            ' gives the hover highlight.
            If _image IsNot Nothing Then _pictureBox.Image = _image
        End Sub

        Private Sub _pictureBox_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles _pictureBox.MouseLeave
            If _imageWithOpacity IsNot Nothing Then _pictureBox.Image = _imageWithOpacity
        End Sub

        Private Sub _pictureBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _pictureBox.Click
            ' Visual Basic lets only the declaring class raise an event, so the click is passed
            ' through the host's Friend RaiseButtonClicked.
            _parent.RaiseButtonClicked(New ButtonClickedEventArgs(Me))
        End Sub

#End Region

    End Class

#End Region

#Region "Public Classes"

    ''' <summary>
    ''' Carries the rejected input as strings; InvalidInputCharacters is Nothing when the
    ''' parameterless constructor is used.
    ''' </summary>
    Public Class InvalidInputEnteredEventArgs
        Inherits EventArgs

        Public ReadOnly Property InvalidInputCharacters As String()
            Get
                Return _invalidInputCharacters
            End Get
        End Property

        Public Sub New(invalidInputCharacters() As String)
            _invalidInputCharacters = invalidInputCharacters
        End Sub

        Public Sub New()
        End Sub

        Private _invalidInputCharacters As String()
    End Class

    Public Class ButtonClickedEventArgs
        Inherits EventArgs

        Public Sub New(button As ImageButton)
            _button = button
        End Sub

        Public ReadOnly Property Button As ImageButton
            Get
                Return _button
            End Get
        End Property

        Private _button As ImageButton
    End Class

#End Region

#Region "Public Delegates"

    Public Delegate Sub ButtonClickedEventHandler(sender As Object, e As ButtonClickedEventArgs)
    Public Delegate Sub TextDelayedAcceptanceChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub InvalidInputEnteredEventHandler(sender As Object, e As InvalidInputEnteredEventArgs)

#End Region

#Region "Public Enumerators"

    ''' <summary>
    ''' Each value is a distinct bit, so options can be combined with Or; None (0) switches all
    ''' filtering off.
    ''' </summary>
    <Flags>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum InputOptions
        None = 0
        Number = 4
        NumberWithPlusMinus = 8
        FileSystemSafe = 32
        FileSystemSafeWithPaths = 64
        Version = 128
        Custom = 256
    End Enum

#End Region

#Region "Private Variables and Objects"

    ''' <summary>
    ''' True once the contents have been selected for the current focus; Leave clears it.
    ''' </summary>
    Private _focused As Boolean
    Private _options As InputOptions = InputOptions.None
    Private _delayedAcceptance As Boolean
    Private _selectContentsOnFocus As Boolean
    Private _imageButtons As New List(Of ImageButton)
    Private _customCharacters As New List(Of Char)

#End Region

#Region "Friend Methods"

    Friend Sub RaiseButtonClicked(e As TextBoxEx.ButtonClickedEventArgs)
        RaiseEvent ButtonClicked(Me, e)
    End Sub

    Friend Sub UpdateImageButtons()
        ' Lays buttons out from 4 px inside the right edge towards the left, 5 px apart. With
        ' Width 200 and two 16 px images at Padding.X 0, the first lands at x 196 - 17 = 179, and
        ' the second at 179 - 5 - 17 = 157.
        Dim imageButtonCount As New Integer
        Dim buttonAreaWidth As Integer = Width - 4
        Const xSpacing As Integer = 5

        For Each imageButton As ImageButton In _imageButtons
            ' Disabled buttons, and buttons with no image, are skipped: they get no new location,
            ' and a picture box added to Controls earlier stays there.
            If imageButton.Enabled AndAlso imageButton._imageWithOpacity IsNot Nothing Then
                buttonAreaWidth -= imageButton.imageWidth + 1 - imageButton.Padding.X

                imageButton.PictureBox.SuspendLayout()
                imageButton.PictureBox.Location = New Point(x:=buttonAreaWidth, y:=imageButton.Padding.Y)
                imageButton.PictureBox.Size = New Size(width:=imageButton.imageWidth, height:=imageButton.imageHeight)
                imageButton.PictureBox.ResumeLayout()

                ' The Contains check stops repeated layout passes from adding the same picture box
                ' twice.
                If Not Controls.Contains(imageButton.PictureBox) Then Me.Controls.Add(imageButton.PictureBox)

                ToolTip.SetToolTip(imageButton.PictureBox, imageButton.ToolTip)

                buttonAreaWidth -= xSpacing

                imageButtonCount += 1
            End If
        Next
    End Sub

#End Region

#Region "[ Methods ]"

    Public Shadows Sub Focus(delay As Integer)
        ' A delay of zero or less focuses at once, with no timer involved.
        If delay <= 0 Then MyBase.Focus() : Exit Sub

        If tmrFocus Is Nothing Then _
            tmrFocus = New Timer

        tmrFocus.Interval = delay
        ' tmrFocus_Tick stops the timer and then calls the base Focus after the given number of
        ' milliseconds.
        tmrFocus.Start()
    End Sub

    Public Shadows Sub Focus()
        MyBase.Focus()
    End Sub

    ''' <summary>
    ''' Adds a button to the TextBox with the specified properties.
    ''' </summary>
    ''' <param name="key">The key of the button. This is used programatically to identify the button.</param>
    ''' <param name="image">The image that will be displayed as the button.</param>
    ''' <param name="toolTip">The tooltip that will be displayed when the user hovers their mouse over the button.</param>
    ''' <param name="xPadding">The left and right margin from the TextBox control.</param>
    ''' <param name="yPadding">The top margin from the TextBox control.</param>
    Public Sub AddButton(key As String, image As Image, toolTip As String, Optional xPadding As Integer = Nothing, Optional yPadding As Integer = 3)
        ' An omitted xPadding is Nothing, which is 0 for an Integer; yPadding 3 matches
        ' ImageButton's default Padding of (0, 3).
        Dim imageButton As New ImageButton(key, image, toolTip) With
        {
                ._parent = Me,
                .Padding = New Point(xPadding, yPadding)
        }

        _imageButtons.Add(imageButton)

        ' Every call lays out all buttons again; because the list is walked in order from the
        ' right edge, the newest visible button ends up leftmost.
        UpdateImageButtons()
    End Sub

    ''' <summary>
    ''' Adds a button to the TextBox with the specified properties.
    ''' </summary>
    ''' <param name="key">The key of the button. This is used programatically to identify the button.</param>
    ''' <param name="image">The image that will be displayed as the button.</param>
    ''' <param name="toolTip">The tooltip that will be displayed when the user hovers their mouse over the button.</param>
    Public Sub AddButton(key As String, image As Image, toolTip As String)
        ' This overload keeps ImageButton's default Padding of (0, 3).
        Dim imageButton As New ImageButton(key, image, toolTip) With {
                ._parent = Me
        }

        _imageButtons.Add(imageButton)

        UpdateImageButtons()
    End Sub

    ''' <summary>
    ''' Adds a button to the TextBox with the specified properties.
    ''' Accepts no tooltip.
    ''' </summary>
    ''' <param name="key">The key of the button. This is used programatically to identify the button.</param>
    ''' <param name="image">The image that will be displayed as the button.</param>
    Public Sub AddButton(key As String, image As Image)
        ' No tooltip is given, so the button's tooltip text stays the empty default.
        Dim imageButton As New ImageButton(key, image) With {
                ._parent = Me
        }

        _imageButtons.Add(imageButton)

        UpdateImageButtons()
    End Sub

    ''' <summary>
    ''' Adds a button to the TextBox with the specified properties.
    ''' Accepts no tooltip or image.
    ''' </summary>
    ''' <param name="key">The key of the button. This is used programatically to identify the button.</param>
    Public Sub AddButton(key As String)
        ' Without an image, _imageWithOpacity stays Nothing, so UpdateImageButtons skips this
        ' button until an Image is set and a layout pass runs again.
        Dim imageButton As New ImageButton(key) With {
                ._parent = Me
        }

        _imageButtons.Add(imageButton)

        UpdateImageButtons()
    End Sub

#End Region

End Class
