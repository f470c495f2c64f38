#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports System.ComponentModel
Imports System.Runtime.InteropServices

#End Region

#Region " Taskbar "

''' <summary>
''' Provides taskbar progress and overlay functionality for a <see cref="System.Windows.Forms.Form" />.
''' </summary>
Partial Public Class Taskbar

#Region " Constructors "

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Taskbar"/> class.
    ''' </summary>
    ''' <exception cref="System.ArgumentNullException">
    ''' The parent form parameter cannot be 'null'.
    ''' </exception>
    Public Sub New(ByVal form As Form)

        ' The form is required because every taskbar call below passes its window handle.
        If (form Is Nothing) Then
            Throw New ArgumentNullException("form", "The parent form parameter cannot be null (Nothing in Visual Basic).")
        End If

        ' Nothing is sent to the taskbar here. The default state and values take effect only once
        ' a property setter runs.
        Me._form = form
        ' Version 6.1 is Windows 7, the first release with taskbar progress and overlays. On older
        ' systems the shared taskbar list is never created.
        Me._isTaskProgressSupported = (Environment.OSVersion.Version >= New Version(6, 1))

        ' The taskbar list is shared by all instances and created once per process. The outer
        ' check skips the lock once it exists. The inner check stops two threads that both passed
        ' the outer check from creating it twice.
        If Me._isTaskProgressSupported AndAlso (Taskbar.taskbarList Is Nothing) Then
            SyncLock Taskbar.syncLocker
                If (Taskbar.taskbarList Is Nothing) Then
                    Taskbar.taskbarList = CType(New Internals.CTaskbarList, Internals.ITaskbarList4)
                    ' HrInit must run before any other method on the interface, so it is called
                    ' once, right after creation.
                    Taskbar.taskbarList.HrInit
                End If
            End SyncLock
        End If

    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Gets the parent form.
    ''' </summary>
    ''' <value>
    ''' The parent form.
    ''' </value>
    Public ReadOnly Property Form() As Form
        Get
            Return Me._form
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a value that indicates whether the taskbar progress functionality is
    ''' supported (Window 7 or higher).
    ''' </summary>
    ''' <value>
    '''   <c>true</c> if the taskbar progress functionality is supported; otherwise, <c>false</c>.
    ''' </value>
    Public Property IsTaskProgressSupported() As Boolean
        Set(ByVal value As Boolean)
            ' Only the constructor reads this flag. Changing it later neither creates nor releases
            ' the shared taskbar list, and it does not block any taskbar call.
            Me._isTaskProgressSupported = value
        End Set
        Get
            Return Me._isTaskProgressSupported
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a value that indicates whether the current instance is enabled.
    ''' </summary>
    ''' <value>
    '''   <c>true</c> if the current instance is enabled; otherwise, <c>false</c>.
    ''' </value>
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(True)>
    Public Property EnableTaskProgress() As Boolean
        Set(ByVal value As Boolean)
            ' This flag gates the progress value, progress state and SetOverlay paths. The
            ' OverlayImage and OverlayText setters call the taskbar regardless of it.
            Me._enableTaskProgress = value
        End Set
        Get
            Return Me._enableTaskProgress
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the overlay image to display in the lower right corner of the Form's associated
    ''' TaskbarButton to provide contextual information about the state of the running application.
    ''' </summary>
    ''' <value>
    ''' A <see cref="Image" /> to be used as the overlay image, or a null reference to clear the overlay image.
    ''' </value>
    ''' <remarks>
    ''' <para>Overlay icons are small notification images (32 x 32 DIPs) that can be displayed over a
    ''' taskbar button icon's lower right corner. These overlays provide a way for developers to 
    ''' provide contextual status information on a minimized program's taskbar button.
    ''' For example, the new messages status could be indicated on an email client's taskbar button.</para>
    ''' <para>Because overlay icons are intended to convey notification information to the user, 
    ''' they should be used sparingly. For program status information it is preferable to use 
    ''' the TaskbarButton.ProgressValue and TaskbarButton.ProgressState properties, which provide
    ''' a visual representation of the value and state in a progress bar form.</para>
    ''' </remarks>
    <Category("")>
    <DefaultValue(GetType(Bitmap), Nothing)>
    <Description("")>
    <Browsable(False)>
    Public Property OverlayImage() As Bitmap
        Set(ByVal value As Bitmap)

            Me._overlayImage = value

            ' A new icon handle is made from the bitmap on every assignment. The current overlay
            ' text goes along as the accessibility description, so set OverlayText first or use
            ' SetOverlay to apply both at once.
            If (Taskbar.taskbarList Is Nothing) Then Return
            If (Me._overlayImage IsNot Nothing) Then
                ' Unlike the progress setters, this runs on the calling thread with no
                ' marshalling. Reading Form.Handle creates the window handle if it does not exist
                ' yet.
                Dim hIcon As IntPtr = Me._overlayImage.GetHicon()
                Taskbar.taskbarList.SetOverlayIcon(Me._form.Handle, hIcon, Me._overlayText)
                Utility.Win32.User32.UnsafeNativeMethods.DestroyIcon(hIcon)
            Else
                ' A zero icon handle removes the overlay from the button.
                Taskbar.taskbarList.SetOverlayIcon(
                    Me._form.Handle, IntPtr.Zero, Me._overlayText)
            End If

        End Set
        Get
            Return Me._overlayImage
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the overlay text that is set for the overlay image.
    ''' </summary>
    ''' <value>
    ''' The overlay text that is set for the overlay image.
    ''' </value>
    Public Property OverlayText() As String
        Set(ByVal value As String)

            Me._overlayText = value

            ' The overlay is sent again because the taskbar takes the description only together
            ' with an icon. With no image set, this call clears the overlay and keeps only the
            ' stored text.
            If (Taskbar.taskbarList Is Nothing) Then Return
            If Me._overlayImage IsNot Nothing Then
                Dim hIcon As IntPtr = Me._overlayImage.GetHicon()
                Taskbar.taskbarList.SetOverlayIcon(Me._form.Handle, hIcon, Me._overlayText)
                Utility.Win32.User32.UnsafeNativeMethods.DestroyIcon(hIcon)
            Else
                Taskbar.taskbarList.SetOverlayIcon(Me._form.Handle, IntPtr.Zero, Me._overlayText)
            End If
        End Set
        Get

            Return Me._overlayText
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the maximum value.
    ''' </summary>
    ''' <value>
    ''' The maximum value.
    ''' </value>
    <Category("")>
    <DefaultValue(100)>
    <Description("")>
    <Browsable(True)>
    Public Property Maximum() As Long
        Set(ByVal value As Long)

            ' Maximum is the total passed to the taskbar, and the bar shows Value out of Maximum.
            ' For example, Value 25 with Maximum 100 fills a quarter of the bar.
            Me._maximum = value
            Me.SetProgressValueUiSafe()

        End Set
        Get
            Return Me._maximum
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the current value.
    ''' </summary>
    ''' <value>
    ''' The current value.
    ''' </value>
    <Category("")>
    <DefaultValue(0)>
    <Description("")>
    <Browsable(True)>
    Public Property Value() As Long
        Set(ByVal value As Long)

            ' Each assignment pushes both Value and Maximum to the taskbar, not just the value
            ' that changed.
            Me._value = value
            Me.SetProgressValueUiSafe()

        End Set
        Get
            Return Me._value
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the taskbar progress state.
    ''' </summary>
    ''' <value>
    ''' The taskbar progress state.
    ''' </value>
    Public Property State() As ProgressState
        Set(ByVal value As ProgressState)

            ' The state is stored first so that a posted update reads it when it runs on the UI
            ' thread.
            Me._state = value
            Me.SetProgressStateUiSafe()

        End Set
        Get
            Return Me._state
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Sets an overlay, result in an overlay icon on the taskbar.
    ''' </summary>
    ''' <param name="image">
    ''' The overlay image to display in the lower right corner of the Form's associated
    ''' TaskbarButton icon.
    ''' </param>
    ''' <param name="text">
    ''' The overlay text that is set for the overlay image.
    ''' </param>
    Public Sub SetOverlay(ByVal image As Bitmap, ByVal text As String)
        ' When progress is disabled, neither the image nor the text is stored.
        If Me._enableTaskProgress Then

            ' The image goes into the field without a taskbar call. The OverlayText setter that
            ' follows sends image and text in one SetOverlayIcon call. Swapping these lines would
            ' send the previous image with the new text.
            Me._overlayImage = image
            Me.OverlayText = text

        End If
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Sets the progress value in a thread-safe manner.
    ''' </summary>
    Private Sub SetProgressValueUiSafe()

        If Me._enableTaskProgress AndAlso (Taskbar.taskbarList IsNot Nothing) Then

            ' Off the UI thread the call is posted with BeginInvoke, and this method runs again on
            ' the form's thread, where InvokeRequired is False. Without a window handle
            ' InvokeRequired is already False and there is no taskbar button yet, so nothing is sent.
            If Me._form.InvokeRequired AndAlso Me._form.IsHandleCreated Then
                Dim d As New SetProgressValueUiSafeDelegate(AddressOf SetProgressValueUiSafe)
                Me._form.BeginInvoke(d)
            ElseIf Me._form.IsHandleCreated Then
                ' Both numbers are read when this line runs, so a posted update uses the latest
                ' Value and Maximum, not those at the time of the call. CULng throws
                ' OverflowException for a negative Value or Maximum.
                Taskbar.taskbarList.SetProgressValue(Me._form.Handle, CULng(Me._value), CULng(Me._maximum))
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets the state of the progress in a thread-safe manner.
    ''' </summary>
    Private Sub SetProgressStateUiSafe()

        If Me._enableTaskProgress AndAlso (Taskbar.taskbarList IsNot Nothing) Then

            ' This uses the same marshalling as SetProgressValueUiSafe. BeginInvoke returns at
            ' once, and the state field is read when the posted call runs.
            If Me._form.InvokeRequired AndAlso Me._form.IsHandleCreated Then
                Dim d As New SetProgressStateUiSafeDelegate(AddressOf SetProgressStateUiSafe)
                Me._form.BeginInvoke(d)
            ElseIf Me._form.IsHandleCreated Then
                ' ProgressState is passed unchanged as the native flags, so its members must keep
                ' their declared numbers.
                Taskbar.taskbarList.SetProgressState(Me._form.Handle, Me._state)
            End If

        End If

    End Sub

#End Region

#Region " Private Fields "

    ''' <summary>
    ''' The parent <see cref="Form"/>.
    ''' </summary>
    Private _form As Form

    ''' <summary>
    ''' The shared taskbar list instance.
    ''' </summary>
    Private Shared taskbarList As Internals.ITaskbarList4

    ''' <summary>
    ''' The synchronizer object used in taskbar instance creation.
    ''' </summary>
    Private Shared syncLocker As New Object

    ''' <summary>
    ''' Determine if the operating system supports those functions.
    ''' </summary>
    Private _isTaskProgressSupported As Boolean

    ''' <summary>
    ''' Used as flag to set if the current instance is enabled.
    ''' </summary>
    Private _enableTaskProgress As Boolean = True

    ''' <summary>
    ''' The overlay image to display on the taskbar button.
    ''' </summary>
    Private _overlayImage As Bitmap

    ''' <summary>
    ''' The overlay text that is set for the overlay image.
    ''' </summary>
    Private _overlayText As String = ""

    ''' <summary>
    ''' The maximum value.
    ''' </summary>
    Private _maximum As Long = 100

    ''' <summary>
    ''' The current value.
    ''' </summary>
    Private _value As Long

    ''' <summary>
    ''' The taskbar progress state.
    ''' </summary>
    Private _state As ProgressState = ProgressState.Normal

#End Region

#Region " Taskbar Internals "

    Partial Private Class Internals

        ''' <summary>
        ''' The TaskbarList COM object is the one in the shell that handles the taskbar.
        ''' </summary>
        <ComImport>
        <Guid("56fdf344-fd6d-11d0-958a-006097c9a090")>
        <ClassInterface(ClassInterfaceType.None)>
        Friend Class CTaskbarList
        End Class

        ''' <summary>
        ''' Represent the ITaskbarList4 Interface.
        ''' </summary>
        <ComImport>
        <Guid("c43dc798-95d1-4bea-9030-bb99e2983a1a")>
        <InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
        Friend Interface ITaskbarList4

            ''' <summary>
            ''' Must be called before any other method.
            ''' </summary>
            <PreserveSig()> Sub HrInit()

            ''' <summary>
            ''' Adds an item to the taskbar.
            ''' </summary>
            ''' <param name="hWnd">The window to add to the taskbar.</param>
            <PreserveSig()> Sub AddTab(ByVal hWnd As IntPtr)

            ''' <summary>
            ''' Removes an item from the taskbar.
            ''' </summary>
            ''' <param name="hWnd">The window to delete from taskbar.</param>
            <PreserveSig()> Sub DeleteTab(ByVal hWnd As IntPtr)

            ''' <summary>
            ''' Activates an item on the taskbar.
            ''' </summary>
            ''' <param name="hWnd">The item to activate.</param>
            <PreserveSig()> Sub ActivateTab(ByVal hWnd As IntPtr)

            ''' <summary>
            ''' Marks a window as the active window. If the window does not already have an
            ''' item on taskbar one is created even if it is not been added using ITaskbarList.AddTab.
            ''' </summary>
            ''' <param name="hWnd">The window to mark active.</param>
            <PreserveSig()> Sub SetActiveAlt(ByVal hWnd As IntPtr)

            ''' <summary>
            ''' Gives a window a taskbar tab if it had previously been suppressed by the window's style bits,
            ''' or removes it's taskbar tab if explicitly requested.
            ''' </summary>
            ''' <param name="hwnd">The window to be either added to the taskbar or removed from it.</param>
            ''' <param name="fFullscreen">Value indicating the taskbar state to set.</param>
            Sub MarkFullscreenWindow(ByVal hWnd As IntPtr, <MarshalAs(UnmanagedType.Bool)> ByVal fFullscreen As Boolean)

            ''' <summary>
            ''' Displays or updates a progress bar hosted in a taskbar button to show specific
            ''' percentage completion of the process being tracked.
            ''' </summary>
            ''' <param name="hWnd">The handle to the window whose associated taskbar button is
            ''' being used as a progress bar.</param>
            ''' <param name="ullCompleted">An application-defined value that indicates the proportion
            ''' of the operation that has been completed at the time the method is called.</param>
            ''' <param name="ullTotal">An application-defined value that specifies the value
            ''' ullCompleted will have when the operation is complete.</param>
            <PreserveSig()> Sub SetProgressValue(ByVal hWnd As IntPtr, ByVal ullCompleted As ULong, ByVal ullTotal As ULong)

            ''' <summary>
            ''' Sets the type and state of the progress indicator displayed on a taskbar button.
            ''' </summary>
            ''' <param name="hWnd">The handle to the window whose associated taskbar button is
            ''' being used as a progress bar.</param>
            ''' <param name="tbpFlags">Flags that control the current state of the progress button.</param>
            <PreserveSig()> Sub SetProgressState(ByVal hWnd As IntPtr, ByVal tbpFlags As ProgressState)

            ''' <summary>
            ''' Informs the taskbar that a new tab or document thumbnail has been provided
            ''' for an IDropTarget proxy window.
            ''' </summary>
            ''' <param name="hwndTab">The handle to the thumbnail being provided.</param>
            ''' <param name="hwndMDI">The handle to the proxy window.</param>
            <PreserveSig()> Sub RegistarTab(ByVal hWndTab As IntPtr, ByVal hWndMDI As IntPtr)

            ''' <summary>
            ''' Informs the taskbar that thumbnails for a proxy window and all its tabs are being removed.
            ''' </summary>
            ''' <param name="hwndTab">The tab to be removed.</param>
            <PreserveSig()> Sub UnregisterTab(ByVal hWndTab As IntPtr)

            ''' <summary>
            ''' Informs the taskbar of the presentation order of tabs within a proxy window.
            ''' </summary>
            ''' <param name="hwndTab">The handle to the tab thumbnail whose order is being changed.</param>
            ''' <param name="hwndInsertBefore">The handle to the thumbnail which the given tab
            ''' thumbnail will be inserted before, in the relative order given by the tab list
            ''' returned by ITaskbarList3 ThumbBarAddButtons.</param>
            <PreserveSig()> Sub SetTabOrder(ByVal hWndTab As IntPtr, ByVal hWndInsertBefore As IntPtr)

            ''' <summary>
            ''' Informs the taskbar that the preview corresponding to the given tab thumbnails
            ''' has been updated, and should be refreshed.
            ''' </summary>
            ''' <param name="hwndTab">The handle to a tab within a proxy window, which identifies
            ''' the thumbnail being refreshed.</param>
            ''' <param name="hwndInsertBefore">The handle to the thumbnail which the given tab
            ''' thumbnail will be inserted before, in the relative order given by the tab list
            ''' returned by ITaskbarList3 ThumbBarAddButtons.</param>
            ''' <param name="dwReserved">Reserved value, currently zero.</param>
            <PreserveSig()> Sub SetTabActive(ByVal hWndTab As IntPtr, ByVal hWndInsertBefore As IntPtr, ByVal dwReserved As UInteger)

            ''' <summary>
            ''' Adds thumbnail toolbar buttons. This and the two methods below hold their vtable
            ''' slots before SetOverlayIcon; nothing calls them, so the buttons stay as pointers.
            ''' </summary>
            <PreserveSig()> Sub ThumbBarAddButtons(ByVal hWnd As IntPtr, ByVal cButtons As UInteger, ByVal pButtons As IntPtr)

            <PreserveSig()> Sub ThumbBarUpdateButtons(ByVal hWnd As IntPtr, ByVal cButtons As UInteger, ByVal pButtons As IntPtr)

            <PreserveSig()> Sub ThumbBarSetImageList(ByVal hWnd As IntPtr, ByVal himl As IntPtr)

            ''' <summary>
            ''' Applies an overlay to a window's taskbar button to indicate application status or a notification to the user.
            ''' </summary>
            ''' <param name="hwnd">The handle to the window whose associated taskbar button is
            ''' being used as a progress bar.</param>
            ''' <param name="hIcon">The handle to the icon to be used as the overlay. This
            ''' parameter can be Icon.Null if clearing the overlay icon.</param>
            ''' <param name="pszDescription">A string used for accessibilities.</param>
            <PreserveSig()> Sub SetOverlayIcon(ByVal hWnd As IntPtr, ByVal hIcon As IntPtr,
                                               <MarshalAs(UnmanagedType.LPWStr)> ByVal pszDescription As String)

        End Interface

    End Class

#End Region

#Region " Public Enumerations "

    ''' <summary>
    ''' Represents the progress progress state.
    ''' </summary>
    Public Enum ProgressState
        ''' <summary>
        ''' No progress.
        ''' </summary>
        NoProgress = &H0
        ''' <summary>
        ''' Indeterminate.
        ''' </summary>
        Indeterminate = &H1
        ''' <summary>
        ''' Normal.
        ''' </summary>
        Normal = &H2
        ''' <summary>
        ''' Error.
        ''' </summary>
        [Error] = &H4
        ''' <summary>
        ''' Paused.
        ''' </summary>
        Paused = &H8
    End Enum

#End Region

#Region " Delegates "

    ''' <summary>
    ''' Both delegates take no arguments because the methods they wrap read the instance fields.
    ''' </summary>
    Private Delegate Sub SetProgressValueUiSafeDelegate()
    Private Delegate Sub SetProgressStateUiSafeDelegate()

#End Region

End Class

#End Region
