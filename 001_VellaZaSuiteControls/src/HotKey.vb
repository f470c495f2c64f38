' Registers system-wide hotkeys with Windows against the parent form's window handle and raises
' Pressed when one of them fires. The caller sets ParentForm, which hooks a NativeWindowHotKey
' onto that form's handle, then adds KeyCombination objects to Keys and calls Register, which
' gives each one a sequential id. When Windows posts WM_HOTKEY, the hook passes the id from WParam
' to Event_Pressed, which finds the KeyCombination with that id and raises Pressed with it.
' Unregister, ParentForm changes and Dispose release the registrations, and a KeyCombination's
' Keys and Modifiers stay locked while it is registered.
Option Strict On : Option Explicit On : Option Infer Off
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Collections.ObjectModel
Imports System.Xml.Serialization
Imports Newtonsoft.Json

<DefaultEvent("Pressed"), DefaultProperty("Keys")> _
Public Class HotKey : Inherits Component

    ''' <summary>
    ''' Created by InitializeComponent in every constructor path, and Dispose only cleans up hotkeys
    ''' when it is non-null.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#Region " P/Invoke "

    ''' <summary>
    ''' Failure is seen only through the Boolean result, which Register stores in
    ''' KeyCombination.IsRegistered.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function RegisterHotKey(ByVal handle As IntPtr, ByVal id As Integer, ByVal fsModifier As UInteger, ByVal vk As UInteger) As Boolean
    End Function
    ' RegisterHotKey

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function UnregisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean
    End Function
    ' UnregisterHotKey

#End Region

#Region " NativeWindow for Hotkey Event "
    ''' <summary>
    ''' The hook on the parent form's handle: it is created for the first non-null ParentForm and
    ''' moved to the new handle on later changes.
    ''' </summary>
    Private WithEvents hookedWindow As Utility.NativeWindow

    Private Class NativeWindowHotKey : Inherits Utility.NativeWindow

        Private owner As HotKey
        ''' <summary>
        ''' The Windows message posted to the registering window when a registered hotkey is
        ''' pressed.
        ''' </summary>
        Private Const WM_HOTKEY As Integer = &H312

        Public Sub New(ByVal parentForm As Windows.Forms.Form, ByVal owner As HotKey)

            MyBase.New(parentForm)

            Me.owner = owner

        End Sub
        ' New

        Protected Overrides Sub WndProc(ByRef m As Windows.Forms.Message)

            ' check this message came from a hotkey
            If m.Msg = WM_HOTKEY Then

                ' convert the WPARAM to a short to get our key Id
                Dim id As Short = CShort(CInt(m.WParam))

                ' call our event
                Me.owner.Event_Pressed(id)

                ' A hotkey message is consumed here and not passed on to the base WndProc.
                Return

            End If

            ' call base WndProc, let it process the message
            MyBase.WndProc(m)

        End Sub
        ' WndProc

    End Class
    ' NativeWindowHotKey

#End Region

#Region " Events "

    Public Event Pressed(ByVal sender As Object, ByVal e As HotKey.PressedEventArgs)

#End Region

#Region " Private Member Variables "

    Private _parentForm As Windows.Forms.Form
    ''' <summary>
    ''' The live list exposed by Keys, so callers add and remove combinations on it directly.
    ''' </summary>
    Private _keys As List(Of KeyCombination)
    Private _enabled As Boolean = True

#End Region

#Region " HotKey Registration "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)

        MyClass.New()

        ' Adding to the container lets the container's disposal dispose this component too.
        If container IsNot Nothing Then
            container.Add(Me)
        End If

        ' init the keys Collection
        Me._keys = New List(Of KeyCombination)()

    End Sub
    '  New (container)

    Public Sub New(ByVal parentForm As Windows.Forms.Form)

        MyBase.New()
        Me.InitializeComponent()

        ' init the keys Collection
        Me._keys = New List(Of KeyCombination)()

        ' setting ParentForm registers the HotKey events to the parent Form
        Me.ParentForm = parentForm

    End Sub
    '  New (parentForm)

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()

        MyBase.New()
        Me.InitializeComponent()

        ' init the keys Collection
        Me._keys = New List(Of KeyCombination)()

    End Sub
    '  New ()

    <Category("Behavior"), DefaultValue(GetType(Form), Nothing), _
     Description("The form that is considered the owner of the hotkeys and will consequently recieve HotKey events."), _
     Browsable(True)> _
    Public Property ParentForm As Form
        Get
            Return Me._parentForm
        End Get
        Set(ByVal value As Form)

            ' the hotkeys are held by the current form's window, so release them before it changes
            If Me._parentForm IsNot Nothing AndAlso Me._parentForm IsNot value Then Me.Unregister()

            ' Hotkeys released above are not registered again on the new form, so Register must be
            ' called again after a change.
            Me._parentForm = value

            ' if in designtime, don't attempt any native window work
            If Me.DesignMode Then Exit Property

            ' An existing hook is reused: its old handle is released, and a null form leaves it
            ' with no handle.
            If Me.hookedWindow IsNot Nothing Then

                Me.hookedWindow.ReleaseHandle()

                ' if the new parentForm is valid
                ' hook it.
                If Me._parentForm IsNot Nothing Then
                    ' Reading Handle creates the form's window handle if it does not exist yet, so
                    ' the hook always gets a real window.
                    Me.hookedWindow.AssignHandle(Me._parentForm.Handle)
                End If

            Else

                If Me._parentForm IsNot Nothing Then
                    ' The hook is created once, for the first non-null form.
                    Me.hookedWindow = New NativeWindowHotKey(Me._parentForm, Me)
                End If

            End If

        End Set
    End Property

    <Category("Behavior"), DefaultValue(GetType(ReadOnlyCollection(Of KeyCombination)), Nothing), _
     Description(""), Browsable(False)> _
    <XmlIgnore(), JsonIgnore()> _
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Keys As List(Of KeyCombination)
        Get
            ' The list itself is returned, not a copy, so only the reference is read-only; it is
            ' hidden from designer, XML and JSON serialization.
            Return Me._keys
        End Get
    End Property

    ''' <summary>
    ''' Clearing this keeps every hotkey registered with Windows, and Event_Pressed just returns
    ''' without raising Pressed.
    ''' </summary>
    <Category("Behavior"), DefaultValue(True), _
     Description("Determines if HotKey events should be raised."), Browsable(True)> _
    Public Property Enabled As Boolean
        Get
            Return Me._enabled
        End Get
        Set
            Me._enabled = value
        End Set
    End Property

    Public Sub Register()

        ' did the user forget?
        If Me._parentForm Is Nothing Then
            ' Register needs a form handle to register against.
            Throw New InvalidOperationException("The ParentForm property needs to be set to the form that will " & _
                                                "receive the hotkey events.")
        End If

        ' An empty Keys list is treated as a caller error rather than as a no-op.
        If Me._keys.Count = 0 Then
            Throw New InvalidOperationException("The Keys property needs to have at least one " & _
                                                "KeyCombination hotkey defined.")
        End If

        ' release keys held from an earlier Register so each combination is registered once
        Me.Unregister()

        ' Ids start at 1 because Unregister resets a released key's id to 0. With three keys they
        ' get 1, 2 and 3, and a WM_HOTKEY with WParam 2 is routed to the second key.
        Dim keyId As Integer = 1

        ' add each key in our Keys Collection
        For Each key As KeyCombination In Me._keys

            ' Modifiers is cast straight to the native modifier flags and Keys is passed as the
            ' virtual-key code, so Keys should hold a plain key. A key whose registration fails
            ' still gets its id but keeps IsRegistered False.
            key._isRegistered = RegisterHotKey(Me._parentForm.Handle, keyId, CType(key.Modifiers, UInteger), CType(key.Keys, UInteger))
            key._keyId = keyId

            keyId += 1

        Next key

    End Sub
    '  Register

#End Region

#Region " HotKey Unregistration "

    ''' <summary>
    ''' Only keys flagged as registered make a native call, so a null ParentForm is reached only
    ''' when some key is still registered. IsRegistered stays True only when the unregister call
    ''' fails.
    ''' </summary>
    Public Sub Unregister()

        For Each key As KeyCombination In Me._keys

            If key.IsRegistered Then
                key._isRegistered = Not UnregisterHotKey(Me._parentForm.Handle, key.KeyId)
                key._keyId = 0
            End If

        Next key

    End Sub
    '  Unregister

    Public Sub UnregisterKey(ByVal key As KeyCombination)

        ' Only this key is released; it stays in Keys, so a later Register registers it again.
        If key.IsRegistered Then
            key._isRegistered = Not UnregisterHotKey(Me._parentForm.Handle, key.KeyId)
            key._keyId = 0
        End If

    End Sub
    ' UnregisterKey
#End Region

#Region " Event_Pressed "

#Region " Event_Pressed Method "

    Friend Sub Event_Pressed(ByVal keyId As Integer)
        ' the native window hook has called this, and we've gauranteed
        ' this is a hotkey.

        If Not Me._enabled Then Return

        ' Linear search by id. A matching key that is disabled raises nothing, and no other key
        ' shares its id.
        For Each key As KeyCombination In Me._keys

            If key.KeyId = keyId AndAlso key.Enabled Then

                ' Handlers run inside the hook's WndProc call, before the message handling
                ' returns.
                RaiseEvent Pressed(Me, New HotKey.PressedEventArgs(key))

                ' there will only be one matching keyId
                ' leave the For Each loop to save time.
                Exit For

            End If

        Next key

    End Sub
    '  Event_Pressed 

#End Region

#End Region

#Region " IDisposable Implementation "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        Try
            If disposing Then
                ' components is non-null after any constructor, so this cleanup runs whenever
                ' disposing is True. Hotkeys are released before the hook window is disposed.
                If Not (components Is Nothing) Then
                    components.Dispose()

                    ' clean up hotkeys
                    Me.Unregister()

                    If Me.hookedWindow IsNot Nothing Then
                        Me.hookedWindow.Dispose()
                    End If

                End If
            End If
        Finally
            ' Runs even if the hotkey cleanup above throws.
            MyBase.Dispose(disposing)
        End Try

    End Sub
    ' Dispose

#End Region

#Region " Classes "

#Region " KeyCombination "

    ''' <summary>
    ''' A single key plus modifiers with an optional payload. HotKey writes its Friend id and
    ''' registration state during Register and Unregister.
    ''' </summary>
    Public Class KeyCombination

        Private _keys As System.Windows.Forms.Keys = System.Windows.Forms.Keys.None
        Private _modifiers As KeyModifiers
        Private _Data As Object
        ''' <summary>
        ''' 0 while unassigned; otherwise the id given by Register and sent back by Windows in
        ''' WM_HOTKEY.
        ''' </summary>
        Protected Friend _keyId As Integer
        Protected Friend _isRegistered As Boolean
        Private _enabled As Boolean = True

        <Category("Behavior"), DefaultValue(GetType(System.Windows.Forms.Keys), "None"), _
         Description("The key(s) to be used for the hotkey. Do not specify modifiers; use Modifiers instead."), _
         Browsable(True)> _
        Public Property Keys As System.Windows.Forms.Keys
            Get
                Return Me._keys
            End Get
            Set(ByVal value As System.Windows.Forms.Keys)
                ' Changing the key while registered would no longer match what Windows holds for
                ' this id, so the change is refused.
                If Me._isRegistered Then
                    Throw New InvalidOperationException("The Keys property cannot be changed while the KeyCombination is currently active and registered with the operating system (IsRegistered is True).")
                Else
                    Me._keys = value
                End If
            End Set
        End Property

        <Category("Behavior"), DefaultValue(GetType(KeyModifiers), Nothing), _
         Description("The modifier key(s) to be applied in addition to Keys."), _
         Browsable(True)> _
        Public Property Modifiers() As KeyModifiers
            Get
                Return Me._modifiers
            End Get
            Set(ByVal value As KeyModifiers)
                ' Same lock as Keys: modifiers are frozen while the combination is registered.
                If Me._isRegistered Then
                    Throw New InvalidOperationException("The Modifiers property cannot be changed while the KeyCombination is currently active and registered with the operating system (IsRegistered is True).")
                Else
                    Me._modifiers = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' A caller-owned payload that this class never reads, available to handlers through
        ''' PressedEventArgs.KeyCombination.
        ''' </summary>
        Public Property Data As Object
            Get
                Return Me._Data
            End Get
            Set
                Me._Data = Value
            End Set
        End Property

        <Category("Behavior"), DefaultValue(0), _
         Description("The value identifier that identifies the KeyCombination for the application to the operating system."), Browsable(False)> _
        <XmlIgnore(), JsonIgnore()> _
        <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property KeyId As Integer
            Get
                Return Me._keyId
            End Get
        End Property

        <Category("Behavior"), DefaultValue(False), _
         Description("Gets a value determining if the KeyCombination is currently registered and active on the operating system."), Browsable(False)> _
        <XmlIgnore(), JsonIgnore()> _
        <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property IsRegistered As Boolean
            Get
                Return Me._isRegistered
            End Get
        End Property

        ''' <summary>
        ''' A per-key filter checked in Event_Pressed together with HotKey.Enabled; the key stays
        ''' registered either way.
        ''' </summary>
        <Category("Behavior"), DefaultValue(True), _
         Description("Gets or sets a value determining if the KeyCombination is to continue to raise events. Setting this to False does not unregister the hotkey."), Browsable(True)> _
        Public Property Enabled As Boolean
            Get
                Return Me._enabled
            End Get
            Set
                Me._enabled = value
            End Set
        End Property

#Region " Constructors "

        Public Sub New(ByVal keys As System.Windows.Forms.Keys, ByVal modifiers As KeyModifiers, ByVal data As Object)
            MyBase.New()
            ' Going through the property setters is harmless here, because a new instance is never
            ' registered and their guards cannot throw.
            Me.Keys = keys
            Me.Modifiers = modifiers
            Me.Data = data
        End Sub
        ' New (keys, modifiers, data)

        Public Sub New(ByVal keys As System.Windows.Forms.Keys, ByVal modifiers As KeyModifiers)
            MyBase.New()
            Me.Keys = keys
            Me.Modifiers = modifiers
        End Sub
        ' New (keys, modifiers)

        Public Sub New(ByVal keys As System.Windows.Forms.Keys)
            MyBase.New()
            Me.Keys = keys
        End Sub
        ' New (keys)

        Public Sub New()
            ' Leaves Keys as None and Modifiers as None.
            MyBase.New()
        End Sub
        ' New ()

#End Region

    End Class
    '  KeyCombination

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' Values match the Win32 modifier flags, so Register passes them through unchanged; for
    ''' example, Control Or Shift is &amp;H6. NoRepeat asks Windows not to repeat the hotkey while
    ''' the keys are held.
    ''' </summary>
    <Flags(), _
     EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Enum KeyModifiers As UInteger
        None = 0
        Alt = &H1
        Control = &H2
        Shift = &H4
        Windows = &H8
        NoRepeat = &H4000
    End Enum
    ' KeyModifiers

#End Region

#Region " PressedEventArgs "

    ''' <summary>
    ''' Carries the KeyCombination whose id matched the WM_HOTKEY message.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Class PressedEventArgs : Inherits EventArgs
        Protected Friend _keyCombination As HotKey.KeyCombination

        ''' <summary>
        ''' Gets the key combination object that was pressed and raised this event.
        ''' </summary>
        Public ReadOnly Property KeyCombination As HotKey.KeyCombination
            Get
                Return Me._keyCombination
            End Get
        End Property

        ''' <summary>
        ''' Initializes a new instance of the HotKey.PressedEventArgs class.
        ''' </summary>
        Public Sub New(ByVal keycombination As HotKey.KeyCombination)
            MyBase.New()
            Me._keyCombination = keycombination
        End Sub
        ' New

        Public Sub New()
            ' With this constructor KeyCombination stays Nothing.
            MyBase.New()
        End Sub
        ' New

    End Class
    '  PressedEventArgs

#End Region

#End Region

End Class
