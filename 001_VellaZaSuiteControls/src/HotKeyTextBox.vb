' Captures a key combination typed into the control and shows it as text made of modifier names, a
' plus sign and a key name. KeyDown stores the key code and the Alt, Shift and Control state in
' private fields. Redraw then checks that pair against three lookup lists built once in the
' constructor, may replace or reject it, and writes the result into Text. Text, size, colour and
' mouse-state changes all go through RecreateBuffer, which paints the border, the text and an
' optional drop-down button into an off-screen bitmap that OnPaint copies to the screen. The
' public HotKey and HotKeyModifiers setters raise cancellable Changing events followed by Changed
' events, and a left click released over the button opens a popup built for this control.
#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles
Imports VellaZa.Suite.Controls.Forms.Controls.PopupContainers
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

#End Region

''' <summary>
''' Shows hotkeys for controls
''' </summary>
<DefaultEvent("HotKeyModifiersChanged"), DefaultProperty("HotKey"), ToolboxBitmap(GetType(HotKeyTextBox), "HotKeyTextBox.bmp")>
Partial Public Class HotKeyTextBox
    Inherits UserControl

#Region "Fields"


    ' Constants
    Private Const ARROW_WIDTH As Integer = 19

    ' Fields
    Private backBuffer As Image
    ''' <summary>
    ''' Mouse handlers test the cursor position against this rectangle to choose the cursor shape,
    ''' the pressed look and whether to open the drop-down.
    ''' </summary>
    Private arrowRectangle As Rectangle
    ''' <summary>
    ''' Button look passed to the renderer; the mouse handlers set it to Hot, Pressed or Normal and
    ''' then rebuild the buffer.
    ''' </summary>
    Private visualState As ComboBoxState = ComboBoxState.Normal
    ''' <summary>
    ''' Key codes that Redraw will not accept together with Shift; when one of them is typed with no
    ''' modifier, Redraw gives it Alt plus Control, or Alt plus Shift for a top-row digit.
    ''' </summary>
    Private needNonShiftModifier As List(Of Integer)
    ''' <summary>
    ''' Top-row digit codes that Redraw rejects under Alt plus Control, and which get Alt plus Shift
    ''' instead when typed bare.
    ''' </summary>
    Private needNonAltGrModifier As List(Of Integer)
    ''' <summary>
    ''' Codes that Redraw rejects when Control is the only modifier.
    ''' </summary>
    Private needNonControlModifier As List(Of Integer)

#End Region

#Region "EventArgs classes"

    ''' <summary>
    ''' Passed to HotKeyChanging before the key is stored; a handler that sets Cancel to True makes
    ''' the HotKey setter return with the old key, no redraw and no HotKeyChanged event.
    ''' </summary>
    Public Class HotKeyChangingEventArgs
        Inherits EventArgs

#Region "Construktion"

        Public Sub New(hotKeyTextBox As HotKeyTextBox, oldHotKeys As Keys, newHotKeys As Keys)
            MyBase.New()
            Me._hotKeyTextBox = hotKeyTextBox
            Me._oldHotKeys = oldHotKeys
            Me._newHotKeys = newHotKeys
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property HotKeyTextBox As HotKeyTextBox
            Get
                Return Me._hotKeyTextBox
            End Get
        End Property

        Public ReadOnly Property OldHotKeys As Keys
            Get
                Return Me._oldHotKeys
            End Get
        End Property

        Public ReadOnly Property NewHotKeys As Keys
            Get
                Return Me._newHotKeys
            End Get
        End Property

        ''' <summary>
        ''' Read by the setter as soon as the event returns; any handler may set it, and the last
        ''' value written decides.
        ''' </summary>
        Public Property Cancel As Boolean
            Get
                Return Me._cancel
            End Get
            Set(value As Boolean)
                Me._cancel = value
            End Set
        End Property

#End Region

#Region "Fields"

        Private _hotKeyTextBox As HotKeyTextBox
        Private _oldHotKeys As Keys = Keys.None
        Private _newHotKeys As Keys = Keys.None
        Private _cancel As Boolean

#End Region

    End Class

    ''' <summary>
    ''' Passed to HotKeyChanged after the key is stored and redrawn. NewHotKeys holds the key as
    ''' Redraw left it, so it can be None even when a different key was requested.
    ''' </summary>
    Public Class HotKeyChangedEventArgs
        Inherits EventArgs

#Region "Construktion"

        Public Sub New(hotKeyTextBox As HotKeyTextBox, oldHotKeys As Keys, newHotKeys As Keys)
            MyBase.New()
            Me._hotKeyTextBox = hotKeyTextBox
            Me._oldHotKeys = oldHotKeys
            Me._newHotKeys = newHotKeys
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property HotKeyTextBox As HotKeyTextBox
            Get
                Return Me._hotKeyTextBox
            End Get
        End Property

        Public ReadOnly Property OldHotKeys As Keys
            Get
                Return Me._oldHotKeys
            End Get
        End Property

        Public ReadOnly Property NewHotKeys As Keys
            Get
                Return Me._newHotKeys
            End Get
        End Property

#End Region

#Region "Fields"

        Private _hotKeyTextBox As HotKeyTextBox
        Private _oldHotKeys As Keys = Keys.None
        Private _newHotKeys As Keys = Keys.None

#End Region

    End Class

    ''' <summary>
    ''' Modifier counterpart of HotKeyChangingEventArgs, raised from the HotKeyModifiers setter;
    ''' setting Cancel leaves the stored modifiers as they were.
    ''' </summary>
    Public Class HotKeyModifiersChangingEventArgs
        Inherits EventArgs

#Region "Construktion"

        Public Sub New(hotKeyTextBox As HotKeyTextBox, oldHotKeys As HotKey.KeyModifiers, newHotKeys As HotKey.KeyModifiers)
            MyBase.New()
            Me._hotKeyTextBox = hotKeyTextBox
            Me._oldHotKeys = oldHotKeys
            Me._newHotKeys = newHotKeys
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property HotKeyTextBox As HotKeyTextBox
            Get
                Return Me._hotKeyTextBox
            End Get
        End Property

        Public ReadOnly Property OldHotKeys As HotKey.KeyModifiers
            Get
                Return Me._oldHotKeys
            End Get
        End Property

        Public ReadOnly Property NewHotKeys As HotKey.KeyModifiers
            Get
                Return Me._newHotKeys
            End Get
        End Property

        Public Property Cancel As Boolean
            Get
                Return Me._cancel
            End Get
            Set(value As Boolean)
                Me._cancel = value
            End Set
        End Property

#End Region

#Region "Fields"

        Private _hotKeyTextBox As HotKeyTextBox
        Private _oldHotKeys As HotKey.KeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.None
        Private _newHotKeys As HotKey.KeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.None
        Private _cancel As Boolean

#End Region

    End Class

    ''' <summary>
    ''' NewHotKeys is read back after Redraw, which may have replaced it. For example, setting the
    ''' modifiers to None while a letter key is stored yields Alt plus Control.
    ''' </summary>
    Public Class HotKeyModifiersChangedEventArgs
        Inherits EventArgs

#Region "Construktion"

        Public Sub New(hotKeyTextBox As HotKeyTextBox, oldHotKeys As HotKey.KeyModifiers, newHotKeys As HotKey.KeyModifiers)
            MyBase.New()
            Me._hotKeyTextBox = hotKeyTextBox
            Me._oldHotKeys = oldHotKeys
            Me._newHotKeys = newHotKeys
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property HotKeyTextBox As HotKeyTextBox
            Get
                Return Me._hotKeyTextBox
            End Get
        End Property

        Public ReadOnly Property OldHotKeys As HotKey.KeyModifiers
            Get
                Return Me._oldHotKeys
            End Get
        End Property

        Public ReadOnly Property NewHotKeys As HotKey.KeyModifiers
            Get
                Return Me._newHotKeys
            End Get
        End Property

#End Region

#Region "Fields"

        Private _hotKeyTextBox As HotKeyTextBox
        Private _oldHotKeys As HotKey.KeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.None
        Private _newHotKeys As HotKey.KeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.None

#End Region

    End Class

#End Region

#Region "Eventhandlers"

    ''' <summary>
    ''' Each delegate takes the sender and its own argument type, so handlers read the old and new
    ''' values without casting.
    ''' </summary>
    Public Delegate Sub HotKeyChangingEventHandler(sender As Object, e As HotKeyChangingEventArgs)
    Public Delegate Sub HotKeyChangedEventHandler(sender As Object, e As HotKeyChangedEventArgs)
    Public Delegate Sub HotKeyModifiersChangingEventHandler(sender As Object, e As HotKeyModifiersChangingEventArgs)
    Public Delegate Sub HotKeyModifiersChangedEventHandler(sender As Object, e As HotKeyModifiersChangedEventArgs)

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised only by the HotKey and HotKeyModifiers setters. KeyDown, ResetHotkey and Clear write
    ''' the fields directly, so keystrokes and resets raise none of these events.
    ''' </summary>
    Public Event HotKeyChanging As HotKeyChangingEventHandler
    Public Event HotKeyChanged As HotKeyChangedEventHandler
    Public Event HotKeyModifiersChanging As HotKeyModifiersChangingEventHandler
    Public Event HotKeyModifiersChanged As HotKeyModifiersChangedEventHandler

#End Region

#Region "Construktion"

    Public Sub New()
        Me.InitializeComponent()
        ' UserPaint with the two double-buffering styles lets OnPaint draw the whole control
        ' itself, and Selectable lets it take focus so the key handlers receive input.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.StandardClick Or ControlStyles.Selectable Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.StandardDoubleClick Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ' Goes through the overridden ContextMenu setter, which installs the empty dummy menu.
        Me.ContextMenu = Me.contextMenuDummy
        ' Setting the base Text fires OnTextChanged, which calls RecreateBuffer and so creates the
        ' first back buffer before any paint.
        MyBase.Text = "None"
        ' The three lists must exist before PopulateModifierLists fills them and before Redraw
        ' looks keys up in them.
        Me.needNonShiftModifier = New List(Of Integer)()
        Me.needNonAltGrModifier = New List(Of Integer)()
        Me.needNonControlModifier = New List(Of Integer)()
        Me.PopulateModifierLists()
    End Sub


    ''' <summary>
    ''' Each key press replaces the stored key code and rebuilds the Alt, Shift and Control bits
    ''' from the event. Any other modifier bit, such as Windows set through the HotKeyModifiers
    ''' property, is left as it was. Redraw then validates the pair and updates Text.
    ''' </summary>
    Private Sub UserControl_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'Reset if the chosen key is not allowed
        If e.KeyCode = Keys.LWin OrElse e.KeyCode = Keys.RWin OrElse e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Escape Then
            ' These keys clear both the key and the modifiers instead of being stored, so they
            ' never become part of a hotkey and the text returns to "None".
            Me.ResetHotkey()
        Else
            'search & store modifier
            If e.KeyCode = Keys.LWin OrElse e.KeyCode = Keys.RWin Then
                'Win is just a modifier and has not to be saved like the other modifiers!
                Me._hotKeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.Windows
            Else
                ' KeyCode carries no modifier bits, so pressing a modifier alone stores ShiftKey,
                ' ControlKey or Menu here; Redraw later drops those to None.
                Me._hotKey = e.KeyCode
            End If
            'Alt+GR => Control+Alt & L/R
            If e.Alt Then
                ' The bit is set or cleared on every key, so releasing Alt and then pressing
                ' another key removes Alt from the stored modifiers.
                Me._hotKeyModifiers = Me._hotKeyModifiers Or VellaZa.Suite.Controls.HotKey.KeyModifiers.Alt
            Else
                Me._hotKeyModifiers = Me._hotKeyModifiers And (Not VellaZa.Suite.Controls.HotKey.KeyModifiers.Alt)
            End If
            If e.Shift Then
                Me._hotKeyModifiers = Me._hotKeyModifiers Or VellaZa.Suite.Controls.HotKey.KeyModifiers.Shift
            Else
                Me._hotKeyModifiers = Me._hotKeyModifiers And (Not VellaZa.Suite.Controls.HotKey.KeyModifiers.Shift)
            End If
            If e.Control Then
                Me._hotKeyModifiers = Me._hotKeyModifiers Or VellaZa.Suite.Controls.HotKey.KeyModifiers.Control
            Else
                Me._hotKeyModifiers = Me._hotKeyModifiers And (Not VellaZa.Suite.Controls.HotKey.KeyModifiers.Control)
            End If
            'redraw
            Me.Redraw()
        End If
    End Sub

    ''' <summary>
    ''' When both fields are empty on release, ResetHotkey rewrites the text as "None".
    ''' </summary>
    Private Sub UserControl_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        'Reset hotkey because ContextMenu disappeard and the key_down will be lost
        If Me._hotKey = Keys.None AndAlso Me._hotKeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.None Then
            Me.ResetHotkey()
        End If
    End Sub

    Private Sub UserControl_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Marking every character as handled keeps typed characters from being processed further;
        ' the hotkey comes from KeyDown alone.
        e.Handled = True
    End Sub

#End Region

#Region "Mouse events"

    Private Sub HotKeyTextBox_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        ' The Hot state draws the button highlighted while the cursor is over the control, and
        ' RecreateBuffer repaints and invalidates.
        Me.visualState = ComboBoxState.Hot
        Me.RecreateBuffer()
    End Sub


    ''' <summary>
    ''' Shows the default cursor over the button and a text cursor elsewhere; each check avoids
    ''' reassigning Cursor when it already matches.
    ''' </summary>
    Private Sub HotKeyTextBox_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        ' Over the Arrow button area
        If Me.arrowRectangle.Contains(e.Location) Then
            If Me.Cursor <> Cursors.Default Then
                Me.Cursor = Cursors.Default
            End If
            ' Over the HotKey text area
        ElseIf Me.Cursor <> Cursors.IBeam Then
            Me.Cursor = Cursors.IBeam
        End If
    End Sub


    Private Sub HotKeyTextBox_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        ' Restores the normal button look once the cursor leaves.
        Me.visualState = ComboBoxState.Normal
        Me.RecreateBuffer()
    End Sub


    Private Sub HotKeyTextBox_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' Fixed spamming if LeftButton on the DropDown button is kept pressed when opening the form
        If e.Button <> System.Windows.Forms.MouseButtons.Left OrElse Not arrowRectangle.Contains(e.Location) Then
            Return
        End If

        ' Only a left press inside the button draws it pressed; any other press leaves the state
        ' unchanged.
        Me.visualState = ComboBoxState.Pressed
        Me.RecreateBuffer()
    End Sub


    ''' <summary>
    ''' A release inside the control keeps the Hot look and, when it lands on the button, opens the
    ''' drop-down. A release outside is possible because a control holds mouse capture while a
    ''' button is down, and it reverts the look to Normal.
    ''' </summary>
    Private Sub HotKeyTextBox_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If Me.DisplayRectangle.Contains(e.Location) Then
            Me.visualState = ComboBoxState.Hot
            If arrowRectangle.Contains(e.Location) Then
                Me.ShowDropdown()
            End If
        Else
            Me.visualState = ComboBoxState.Normal
        End If

        Me.RecreateBuffer()
    End Sub


#End Region

#Region "Handle contextmenu"

    ''' <summary>
    ''' Empty menu that the ContextMenu override always returns and always installs, so it replaces
    ''' any menu a caller assigns.
    ''' </summary>
    Private contextMenuDummy As New ContextMenu()


#End Region

#Region "Properties"


    ''' <inheritdoc />
    <Category(""),
     DefaultValue(GetType(Color), "Window"),
     Description(""),
     Browsable(True)>
    Public Overrides Property BackColor As Color
        Get
            ' The colour is kept in a private field rather than in the base property;
            ' RecreateBuffer reads it back through this getter when clearing the bitmap.
            Return Me._backColor
        End Get
        Set(ByVal value As Color)
            Me._backColor = value
            ' The buffer still holds the old colour, so it is repainted right away.
            Me.RecreateBuffer()
        End Set
    End Property

    Public Overrides Property ContextMenu As ContextMenu
        Get
            Return Me.contextMenuDummy
        End Get
        Set(ByVal value As ContextMenu)
            MyBase.ContextMenu = Me.contextMenuDummy
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the drop-down button for the Windows key is shown.
    ''' </summary>
    <Category(""),
     DefaultValue(True),
     Description(""),
     Browsable(True)>
    Public Property AllowWindowsKey As Boolean
        Get
            Return Me._allowWindowsKey
        End Get
        Set(ByVal value As Boolean)
            Me._allowWindowsKey = value
            If Not value Then Me.arrowRectangle = Rectangle.Empty
            ' RecreateBuffer returns before its Invalidate when there is no text and no arrow.
            Me.RecreateBuffer()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Gets the pressed key
    ''' </summary>
    <Category("Behavior"),
     DefaultValue(GetType(Keys), "None"),
     Description(""),
     Browsable(True)>
    Public Property HotKey() As Keys
        Get
            Return Me._hotKey
        End Get
        Set(ByVal value As Keys)
            ' Handlers see the current and the requested key before anything changes; a cancel
            ' leaves the field, the text and the events untouched.
            Dim e As New HotKeyChangingEventArgs(Me, Me._hotKey, value)
            RaiseEvent HotKeyChanging(Me, e)
            If e.Cancel Then Return

            Dim oldHotKeys As Keys = Me._hotKey
            ' Only the key is stored. Redraw may then alter it or the modifiers, for example
            ' clearing a top-row digit that arrives with Alt plus Control already set.
            Me._hotKey = value
            Me.Redraw()

            ' Uses the field as it stands after Redraw, so listeners receive the validated key. A
            ' change that Redraw makes to the modifiers raises no modifier event.
            RaiseEvent HotKeyChanged(Me, New HotKeyChangedEventArgs(Me, oldHotKeys, Me._hotKey))
        End Set
    End Property

    ''' <summary>
    ''' Gets the pressed modifiers keys
    ''' </summary>
    <Category("Behavior"),
     DefaultValue(GetType(HotKey.KeyModifiers), "None"),
     Description(""),
     Browsable(True)>
    Public Property HotKeyModifiers() As HotKey.KeyModifiers
        Get
            Return Me._hotKeyModifiers
        End Get
        Set(ByVal value As HotKey.KeyModifiers)
            Dim e As New HotKeyModifiersChangingEventArgs(Me, Me._hotKeyModifiers, value)
            RaiseEvent HotKeyModifiersChanging(Me, e)
            If e.Cancel Then Return

            Dim oldHotKeys As HotKey.KeyModifiers = Me._hotKeyModifiers
            Me._hotKeyModifiers = value
            Me.Redraw()

            ' As with HotKey, the new value is read back after Redraw, and a key that Redraw
            ' clears here raises no HotKeyChanged.
            RaiseEvent HotKeyModifiersChanged(Me, New HotKeyModifiersChangedEventArgs(Me, oldHotKeys, Me._hotKeyModifiers))
        End Set
    End Property

#End Region

#Region "Public Functions"


    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        ' RecreateBuffer reallocates the bitmap when its size no longer matches, so OnPaint keeps
        ' copying an image that covers the whole control.
        Me.RecreateBuffer()
    End Sub

    Protected Overrides Sub OnBackColorChanged(e As EventArgs)
        MyBase.OnBackColorChanged(e)
        Me.RecreateBuffer()
    End Sub

    Protected Overrides Sub OnForeColorChanged(e As EventArgs)
        MyBase.OnForeColorChanged(e)
        Me.RecreateBuffer()
    End Sub


    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        ' The text lives only in the buffer, so every Text change, including each Redraw, must
        ' rebuild it for the screen to update.
        Me.RecreateBuffer()
    End Sub

#Region "OnPaint"

    ''' <inheritdoc />
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' The background is painted first, then the buffer is copied at its own size from the
        ' top-left corner. This relies on RecreateBuffer having already created backBuffer.
        Me.InvokePaintBackground(Me, e)
        e.Graphics.DrawImage(Me.backBuffer, 0, 0, Me.backBuffer.Width, Me.backBuffer.Height)
    End Sub

#End Region

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Returning True marks the key as handled, so the base class never processes it. The test
        ' holds for any keyData containing every bit of both Keys.Delete and Keys.Insert; all
        ' other key data falls through to default processing.
        If (keyData And Keys.Delete) = Keys.Delete AndAlso (keyData And Keys.Insert) = Keys.Insert Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Clears both the currently set hotkey and hotkey modifiers
    ''' </summary>
    Public Sub Clear()
        Me.ResetHotkey()
    End Sub

    ''' <summary>
    ''' Resets both the currently set hotkey and hotkey modifiers and the textbox.
    ''' </summary>
    Public Sub ResetHotkey()
        ' Nothing sets both enums to zero, which Redraw's first check turns into the text "None";
        ' no Changing or Changed event is raised.
        Me._hotKey = Nothing
        Me._hotKeyModifiers = Nothing
        Me.Redraw()
    End Sub


#End Region

#Region "Private Implementations"


    Private Sub Redraw()
        'standardparameter
        Me.Redraw(False)
    End Sub

    ''' <summary>
    ''' Turns the stored key and modifiers into Text. The key rules run when calledProgramatically
    ''' is False, which is what the parameterless overload passes. A rejected pair clears the key
    ''' and shows a marker. An accepted one shows the modifier names, a plus sign and the key name.
    ''' </summary>
    Private Sub Redraw(calledProgramatically As Boolean)
        'Default [none]
        If Me._hotKey = 0 AndAlso Me._hotKeyModifiers = 0 Then
            MyBase.Text = "None"
            Return
        End If

        If Not calledProgramatically Then
            '------ SHIFT ------
            If (Me._hotKeyModifiers And VellaZa.Suite.Controls.HotKey.KeyModifiers.Shift) = VellaZa.Suite.Controls.HotKey.KeyModifiers.Shift OrElse Me._hotKeyModifiers = 0 Then
                If Me.needNonShiftModifier.Contains(Me._hotKey) Then
                    ' Example: pressing A alone arrives with no modifiers. A is in the Shift list
                    ' but not in the digit list, so the modifiers become Alt plus Control.
                    ' Pressing the top-row 5 alone becomes Alt plus Shift instead.
                    If Me._hotKeyModifiers = 0 Then
                        If Not needNonAltGrModifier.Contains(Me._hotKey) Then
                            Me._hotKeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.Alt Or VellaZa.Suite.Controls.HotKey.KeyModifiers.Control
                        Else
                            Me._hotKeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.Alt Or VellaZa.Suite.Controls.HotKey.KeyModifiers.Shift
                        End If
                    Else
                        'reject invalid hotkey + place in the list (C+S,S)
                        Me._hotKey = Keys.None

                        ' Any nonzero modifier set that contains Shift reaches this branch, so
                        ' Control+Shift+A is rejected here just like Shift+A.
                        MyBase.Text = Me._hotKeyModifiers.ToString() & "+<invalid key>"
                        Return
                    End If
                End If
            End If

            'Reject: Valid is Control+Alt
            If (Me._hotKeyModifiers And VellaZa.Suite.Controls.HotKey.KeyModifiers.Alt) = VellaZa.Suite.Controls.HotKey.KeyModifiers.Alt AndAlso (Me._hotKeyModifiers And VellaZa.Suite.Controls.HotKey.KeyModifiers.Control) = VellaZa.Suite.Controls.HotKey.KeyModifiers.Control AndAlso Me.needNonAltGrModifier.Contains(Me._hotKey) Then
                ' Control+Alt+5 ends here with the key cleared and the modifier names still shown.
                Me._hotKey = Keys.None
                MyBase.Text = Me._hotKeyModifiers.ToString() & "+<invalid key>"
                Return
            End If


            'Reject: Control+A (select all)
            'Reject: Control+Z (Undo)
            'Reject: Control+X (Cut)
            'Reject: Control+C (Copy)
            'Reject: Control+V (Paste)
            If Me._hotKeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.Control AndAlso Me.needNonControlModifier.Contains(Me._hotKey) Then
                ' Applies only when Control is the sole modifier; Control+Alt+A passes this check
                ' and is accepted.
                Me._hotKey = Keys.None

                MyBase.Text = "Invalid hotkey"
                Return
            End If
        End If

        'Control, Shift & Alt
        If Me._hotKeyModifiers = 0 Then
            If Me._hotKey = CType(0, Keys) Then
                MyBase.Text = "None"
                Return
            End If
        Else
            'Reject only-shift-modifier or only-altgr-modifier hotkeys
            If Me._hotKey = Keys.Menu OrElse Me._hotKey = Keys.ShiftKey OrElse Me._hotKey = Keys.ControlKey Then
                ' Holding only a modifier stores that modifier's own key code. Clearing it makes
                ' the text end in a bare plus sign, for example the Control name followed by "+"
                ' while Control is held.
                Me._hotKey = Keys.None
            End If
            ' A zero key code adds nothing after the plus sign, and every "LWin" or "RWin" inside
            ' the modifier names is shown as "Win".
            MyBase.Text = Me._hotKeyModifiers.ToString().Replace("LWin", "Win").Replace("RWin", "Win") + "+" + If((CInt(Me._hotKey) <> 0), Me._hotKey.ToString(), "")
        End If
    End Sub

    ''' <summary>
    ''' Builds the NonShift-NonAltGr-Key list
    ''' </summary>
    Private Sub PopulateModifierLists()
        '------ SHIFT ------
        'Characters VK_0..9, VK_A..Z
        For i As Keys = Keys.D0 To Keys.Z
            ' Each loop steps the enum by one over its integer values, adding every value in the
            ' inclusive range whether or not a key of that value is named.
            Me.needNonShiftModifier.Add(CInt(i))
        Next
        'VK_NUMPAD0..VK_NUMPAD9
        For i As Keys = Keys.NumPad0 To Keys.NumPad9
            Me.needNonShiftModifier.Add(CInt(i))
        Next
        'VK_OEM_1..VK_OEM_102
        For i As Keys = Keys.OemSemicolon To Keys.OemBackslash
            Me.needNonShiftModifier.Add(CInt(i))
        Next
        'VK_SPACE..VK_HOME
        For i As Keys = Keys.Space To Keys.Home
            Me.needNonShiftModifier.Add(CInt(i))
        Next
        'VK_INSERT
        Me.needNonShiftModifier.Add(45)
        'VK_HELP
        Me.needNonShiftModifier.Add(47)
        'VK_MULTIPLY
        Me.needNonShiftModifier.Add(106)
        'VK_ADD
        Me.needNonShiftModifier.Add(107)
        'VK_SUBTRACT
        Me.needNonShiftModifier.Add(109)
        'VK_DIVIDE
        Me.needNonShiftModifier.Add(111)
        'VK_DECIMAL
        Me.needNonShiftModifier.Add(110)
        'VK_ENTER
        Me.needNonShiftModifier.Add(13)
        'VK_ESCAPE
        Me.needNonShiftModifier.Add(27)
        'VK_NUMLOCK
        Me.needNonShiftModifier.Add(144)
        'VK_SCROL
        Me.needNonShiftModifier.Add(145)
        'VK_PAUSE
        Me.needNonShiftModifier.Add(19)

        '------ ALT_GR ------
        'VK_0..9
        For i As Keys = Keys.D0 To Keys.D9
            ' Only the top-row digits go into the AltGr list; the numeric keypad digits are not
            ' included.
            Me.needNonAltGrModifier.Add(CInt(i))
        Next

        '------ CONTROL ------
        Me.needNonControlModifier.Add(65)
        Me.needNonControlModifier.Add(90)
        Me.needNonControlModifier.Add(88)
        Me.needNonControlModifier.Add(67)
        Me.needNonControlModifier.Add(86)
    End Sub

    ''' <summary>
    ''' Reallocates the bitmap only when it is missing or its size differs from the control,
    ''' disposing the old one first. It then repaints the border, the text and the button, and
    ''' invalidates so that OnPaint copies the result.
    ''' </summary>
    Private Sub RecreateBuffer()
        'create backbuffer
        If Me.backBuffer Is Nothing OrElse Me.backBuffer.Width <> Width OrElse Me.backBuffer.Height <> Height Then
            If Me.backBuffer IsNot Nothing Then Me.backBuffer.Dispose()
            Me.backBuffer = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppPArgb)
        End If

        'draw on backbuffer
        Using g As Graphics = Graphics.FromImage(Me.backBuffer)
            g.Clear(Me.BackColor)

            'draw border
            g.DrawRectangle(SystemPens.ActiveCaption, New Rectangle(0, 0, Width - 1, Height - 1))

            ' Returning inside Using still disposes g; with no text and no button, only the
            ' cleared background and the border are left in the buffer.
            If Text.IsEmpty() AndAlso Not Me._allowWindowsKey Then
                Return
            End If

            'draw text
            If Text.IsNotEmpty() Then
                'vertical-align (calculate high of Font-Format)
                Dim textSize As Size = TextRenderer.MeasureText(Text, Font, Size, TextFormatFlags.[Default])
                ' The text starts 3 pixels from the left. For vertical centring with integer
                ' division, a height of 21 and a measured text height of 15 give y = 10 - 7 - 1 =
                ' 2.
                TextRenderer.DrawText(g, Text, Font, New Point(3, Height \ 2 - textSize.Height \ 2 - 1), ForeColor, BackColor, TextFormatFlags.[Default])
            End If

            'draw dropdown arrow
            If Me._allowWindowsKey = True Then
                ' The arrow fills the right 19 pixels at full height. At width 188 it spans x 169
                ' to 187. arrowRectangle is set here and cleared when AllowWindowsKey turns off, so
                ' it stays empty until the arrow is first drawn and mouse hits miss it.
                Me.arrowRectangle = New Rectangle(ClientRectangle.X + ClientRectangle.Width - ARROW_WIDTH, ClientRectangle.Y, ARROW_WIDTH, ClientRectangle.Height)
                ' Without visual styles the renderer throws, so the classic button is drawn.
                If ComboBoxRenderer.IsSupported Then ComboBoxRenderer.DrawDropDownButton(g, arrowRectangle, visualState) Else ControlPaint.DrawComboButton(g, arrowRectangle, If(visualState = ComboBoxState.Pressed, ButtonState.Pushed, ButtonState.Normal))

            End If
        End Using
        Invalidate()
    End Sub

    Private Sub ShowDropdown()
        ' Each click builds a fresh container and popup around this control, so no popup state
        ' carries over between openings.
        Dim container As New HotKeyTextBoxDropDownContainer(Me)
        Dim popup As New Popup(Me, container) With {.ShowWithoutActivation = True}
        popup.Show(FindForm(), Popup.PopupPosition.BottomSameWidth, False, Nothing)
    End Sub

#End Region

#Region "Fields"


    ' Fields
    Private _backColor As Color = SystemColors.Window
    ''' <summary>
    ''' Matches the DefaultValue(True) on AllowWindowsKey, so the button is drawn from the start.
    ''' </summary>
    Private _allowWindowsKey As Boolean = True
    ''' <summary>
    ''' Both fields start empty, matching their DefaultValue attributes and the "None" text set in
    ''' the constructor.
    ''' </summary>
    Private _hotKey As Keys = Keys.None
    Private _hotKeyModifiers As HotKey.KeyModifiers = VellaZa.Suite.Controls.HotKey.KeyModifiers.None


#End Region

End Class
