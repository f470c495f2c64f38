' Extends a form's native window menu with the items of a ContextMenuStrip and turns clicks on
' them into .NET events and changes to the form. Setting ParentForm builds the default items (two
' separators, Priority and Transparency drop-downs, Snap to Display Edge, Always On Top, About).
' It then attaches them by inserting native entries whose command IDs are each item's GetHashCode
' value. A NativeWindow subclass on the form's handle matches WM_SYSCOMMAND IDs back to items by
' hash code and sends them to the click handlers, and it snaps the window on WM_WINDOWPOSCHANGING
' while snapping is checked. CheckedChanged and EnabledChanged handlers keep the native check
' marks and gray state in step with the items, and closing the form or disposing removes the
' native entries.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports VellaZa.Suite.Controls.ExtensionMethods
Imports VellaZa.Suite.Controls.Utility
Imports System.Windows.Forms.Design
Imports System.Threading
Imports System.Diagnostics

''' <summary>
''' The constructor taking a Form wires everything up at once, while the designer constructors leave
''' ParentForm to be set afterwards.
''' </summary>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> <DefaultEvent("AboutClick")> <DefaultProperty("ParentForm")> <System.Drawing.ToolboxBitmap(GetType(SystemMenu), "SysteMenu.bmp")> Public Class SystemMenu
    Inherits Component
    ''' <summary>
    ''' Message sent when a window menu command is chosen; its WParam carries the command ID, which
    ''' here is an item's hash code.
    ''' </summary>
    Private Const WM_SYSCOMMAND As Integer = &H112S
    ''' <summary>
    ''' Message sent before a window moves or resizes; it is handled only to apply edge snapping.
    ''' </summary>
    Private Const WM_WINDOWPOSCHANGING As Integer = &H46S

    ''' <summary>
    ''' Designer container created in InitializeComponent; its presence gates the cleanup in
    ''' Dispose.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#Region " Native Class WndProc "
    ''' <summary>
    ''' Subclasses the parent form's window procedure so that commands from the inserted native
    ''' entries reach this component before default handling.
    ''' </summary>
    Private Class NativeWindowSystemMenu
        Inherits Utility.NativeWindow
        ''' <summary>
        ''' The base constructor receives the form, so the hooked handle is that form's window.
        ''' </summary>
        Sub New(parentForm As Form, ownerMenu As SystemMenu)
            MyBase.New(parentForm)
            Me.ownerMenu = ownerMenu
        End Sub

        ''' <summary>
        ''' Back reference used to reach the owner's items and click handlers; set once in the
        ''' constructor.
        ''' </summary>
        Private ownerMenu As SystemMenu

        ''' <summary>
        ''' Matches the command ID in WParam against each top-level item's hash code and, for items
        ''' with drop-downs, against their direct children only; deeper levels are not searched. A
        ''' match is dispatched and returns without calling the base procedure, so the system never
        ''' processes that command. Unmatched commands, such as the standard window commands, fall
        ''' through to the base.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As Message)
            If m.Msg = WM_SYSCOMMAND Then
                ' The owner's strip exists here, because the hook is only created after ParentForm
                ' has populated it.
                For Each item As ToolStripItem In Me.ownerMenu._contextMenuStrip.Items
                    ' Example: if Always On Top hashes to 12345, clicking its native entry sends
                    ' WM_SYSCOMMAND with WParam 12345, which matches here and toggles TopMost.
                    If item.GetHashCode = m.WParam.ToInt32 Then

                        ' Built-in items are compared by reference, so they must be the very
                        ' objects held in the owner's fields.
                        If item Is ownerMenu.itemAlwaysOnTop Then
                            ownerMenu.ItemAlwaysOnTopClick(item, EventArgs.Empty)
                            Exit Sub
                        ElseIf item Is ownerMenu.itemSnapToDisplayEdge Then
                            ownerMenu.ItemSnapToDisplayEdgeClick(item, EventArgs.Empty)
                            Exit Sub
                        ElseIf item Is ownerMenu.itemAbout Then
                            ownerMenu.ItemAboutClick(item, EventArgs.Empty)
                            Exit Sub
                        End If

                        ' A matched top-level item with no built-in handler is reported through
                        ' MenuItemClick, with the native window rather than this component as
                        ' sender.
                        ownerMenu.RaiseMenuClickItem(Me, New ToolStripItemClickedEventArgs(item))
                        Exit Sub

                    ElseIf TypeOf item Is ToolStripMenuItem AndAlso CType(item, ToolStripMenuItem).HasDropDownItems Then
                        ' Children are searched only when the top-level item itself did not match.
                        For Each subItem As ToolStripItem In CType(item, ToolStripMenuItem).DropDownItems
                            If subItem.GetHashCode = m.WParam.ToInt32 Then

                                ' All five priority children go to the same handler, which tells
                                ' them apart by sender.
                                If subItem Is ownerMenu.itemPriority_High Then
                                    ownerMenu.ItemPriorityClick(subItem, EventArgs.Empty)
                                    Exit Sub
                                ElseIf subItem Is ownerMenu.itemPriority_AboveNormal Then
                                    ownerMenu.ItemPriorityClick(subItem, EventArgs.Empty)
                                    Exit Sub
                                ElseIf subItem Is ownerMenu.itemPriority_Normal Then
                                    ownerMenu.ItemPriorityClick(subItem, EventArgs.Empty)
                                    Exit Sub
                                ElseIf subItem Is ownerMenu.itemPriority_BelowNormal Then
                                    ownerMenu.ItemPriorityClick(subItem, EventArgs.Empty)
                                    Exit Sub
                                ElseIf subItem Is ownerMenu.itemPriority_Low Then
                                    ownerMenu.ItemPriorityClick(subItem, EventArgs.Empty)
                                    Exit Sub
                                ElseIf subItem Is ownerMenu.itemTransparency_100 Then
                                    ' The four transparency children likewise share one handler.
                                    ownerMenu.ItemTransparencyClick(subItem, EventArgs.Empty)
                                    Exit Sub
                                ElseIf subItem Is ownerMenu.itemTransparency_75 Then
                                    ownerMenu.ItemTransparencyClick(subItem, EventArgs.Empty)
                                    Exit Sub
                                ElseIf subItem Is ownerMenu.itemTransparency_50 Then
                                    ownerMenu.ItemTransparencyClick(subItem, EventArgs.Empty)
                                    Exit Sub
                                ElseIf subItem Is ownerMenu.itemTransparency_25 Then
                                    ownerMenu.ItemTransparencyClick(subItem, EventArgs.Empty)
                                    Exit Sub
                                End If

                                ' Children without built-in handlers are reported the same way as
                                ' unhandled top-level items.
                                ownerMenu.RaiseMenuClickItem(Me, New ToolStripItemClickedEventArgs(subItem))
                                Exit Sub
                            End If
                        Next
                    End If
                Next
            ElseIf (m.Msg = WM_WINDOWPOSCHANGING AndAlso ownerMenu.itemSnapToDisplayEdge.Checked) Then
                ' Runs only while Snap to Display Edge is checked; the SnapToDesktop extension
                ' receives the message by reference together with the owner's form and 8, and may
                ' adjust the message before the base procedure processes it.
                m.SnapToDesktop(ownerMenu.ParentForm, 8)
            End If
            ' Reached by every message not consumed above, including position changes that may
            ' have been adjusted.
            MyBase.WndProc(m)
        End Sub
    End Class
#End Region

#Region " Native Win32 "
    ':: http://msdn.microsoft.com/library/default.asp?url=/library/en-us/winui/winui/windowsuserinterface/resources/menus/menureference/menureference.asp
    Friend Class UnsafeNativeMethods
        'The GetSystemMenu function allows the application to access the window menu (also known as the system menu or the control menu) for copying and modifying.
        'IntPtr GetSystemMenu(	IntPtr hWnd, BOOL bRevert	);
        <DllImport("user32.dll", EntryPoint:="GetSystemMenu")> Friend Shared Function GetSystemMenu(hWnd As IntPtr, bRevert As Boolean) As IntPtr
        End Function

        'The AppendMenu function appends a new item to the end of the specified menu bar, drop-down menu, submenu, or shortcut menu. You can use this function to specify the content, appearance, and behavior of the menu item.
        'BOOL AppendMenu(	IntPtr hMenu, MenuFlags uFlags, IntPtr uIDNewItem, LPCTSTR lpNewItem	);
        <DllImport("user32.dll", EntryPoint:="AppendMenu")> Friend Shared Function AppendMenu(hMenu As IntPtr, uFlags As MFStyle, uIDNewItem As IntPtr, lpNewItem As String) As Boolean
        End Function

        'The InsertMenu function inserts a new menu item into a menu, moving other items down the menu.
        'BOOL InsertMenu(	IntPtr hMenu, UINT uPosition, MenuFlags uFlags, IntPtr uIDNewItem, LPCTSTR lpNewItem	);
        <DllImport("user32.dll", EntryPoint:="InsertMenu")> Friend Shared Function InsertMenu(hMenu As IntPtr, uPosition As Integer, uFlags As MFStyle, uIDNewItem As IntPtr, lpNewItem As String) As Boolean
        End Function

        'The RemoveMenu function deletes a menu item from the specified menu. If the menu item opens a drop-down menu or submenu, RemoveMenu does not destroy the menu or its handle, allowing the menu to be reused. Before this function is called, the GetSubMenu function should retrieve a handle to the drop-down menu or submenu.
        'BOOL RemoveMenu(	IntPtr hMenu, UINT uPosition, MenuFlags uFlags	);
        <DllImport("user32.dll", EntryPoint:="RemoveMenu")> Friend Shared Function RemoveMenu(hMenu As IntPtr, uPosition As UInteger, uFlags As MFStyle) As Boolean
        End Function

        'The SetMenuItemBitmaps function associates the specified bitmap with a menu item.
        'BOOL SetMenuItemBitmaps(IntPtr hMenu, UINT uPosition, MenuFlags uFlags, IntPtr hBitmapUnchecked, IntPtr hBitmapChecked	);
        <DllImport("user32.dll", EntryPoint:="SetMenuItemBitmaps")> Friend Shared Function SetMenuItemBitmaps(hMenu As IntPtr, uPosition As Integer, uFlags As MFStyle, hBitmapUnchecked As IntPtr, hBitmapChecked As IntPtr) As Boolean
        End Function

        'Changes information about a menu item.
        'BOOL SetMenuItemInfo(	IntPtr hmenu, UINT item, BOOL fByPosition, MENUITEMINFO *lpmii	);
        <DllImport("user32.dll", EntryPoint:="SetMenuItemInfo")> Friend Shared Function SetMenuItemInfo(hMenu As IntPtr, uItem As UInteger, fByPosition As Boolean, ByRef lpmii As MENUITEMINFO) As Boolean
        End Function

        'Retrieves information about a menu item.
        'BOOL WINAPI GetMenuItemInfo(	IntPtr hmenu, UINT item,	BOOL fByPosition, MENUITEMINFO *lpmii	);
        <DllImport("user32.dll", EntryPoint:="GetMenuItemInfo")> Friend Shared Function GetMenuItemInfo(hMenu As IntPtr, uItem As UInteger, fByPosition As Boolean, ByRef lpmii As MENUITEMINFO) As Boolean
        End Function

        'The CheckMenuItem function sets the state of the specified menu item's check-mark attribute to either selected or clear.
        'DWORD CheckMenuItem(IntPtr hMenu, DWORD uIDCheckItem, DWORD uCheck	);
        <DllImport("user32.dll", EntryPoint:="CheckMenuItem")> Friend Shared Function CheckMenuItem(hMenu As IntPtr, uIDCheckItem As UInteger, uCheck As MFStyle) As UInteger
        End Function

        'The EnableMenuItem function enables, disables, or grays the specified menu item.
        'BOOL EnableMenuItem(IntPtr hMenu, UINT uIDEnableItem, DWORD uEnable );
        <DllImport("user32.dll", EntryPoint:="EnableMenuItem")> Friend Shared Function EnableMenuItem(hMenu As IntPtr, wIDEnableItem As UInteger, wEnable As MFStyle) As IntPtr
        End Function

        'The SetMenuDefaultItem function sets the default menu item for the specified menu.
        'BOOL SetMenuDefaultItem(IntPtr hMenu, UINT uItem, UINT uByPos	);
        <DllImport("user32.dll", EntryPoint:="SetMenuDefaultItem")> Friend Shared Function SetMenuDefaultItem(hMenu As IntPtr, uItem As UInteger, uFlags As MFStyle) As IntPtr
        End Function

        'Creates a drop-down menu, submenu, or shortcut menu. The menu is initially empty. You can insert or append menu items by using the InsertMenuItem function. You can also use the InsertMenu function to insert menu items and the AppendMenu function to append menu items.
        'HMENU CreatePopupMenu(VOID);
        <DllImport("user32.dll", EntryPoint:="CreatePopupMenu")> Friend Shared Function CreatePopupMenu() As IntPtr
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Raised before the toggle is applied; the args hold the proposed state, and a handler may set
    ''' Cancel to keep the current one.
    ''' </summary>
    Public Event AlwaysOnTopChanged(sender As Object, e As AlwaysOnTopChangedEventArgs)
    ''' <summary>
    ''' Same cancel pattern as AlwaysOnTopChanged, for edge snapping.
    ''' </summary>
    Public Event SnapToDisplayEdgeChanged(sender As Object, e As SnapToDisplayEdgeChangedEventArgs)
    ''' <summary>
    ''' Raised when the About entry is chosen, with the menu item as sender.
    ''' </summary>
    Public Event AboutClick(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Raised for matched entries that have no built-in handler.
    ''' </summary>
    Friend Event MenuItemClick(sender As Object, e As ToolStripItemClickedEventArgs)

    ''' <summary>
    ''' Window hook on the parent form's handle; created for the first non-null ParentForm and moved
    ''' to later forms.
    ''' </summary>
    Private WithEvents hookedWindow As NativeWindowSystemMenu

    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' True for the NT, Win32s (numeric value 0), 9x and CE platform values. When it is false,
    ''' Attach, RemoveMenuStrip and UpdateMenuItemStates skip their work.
    ''' </summary>
    Private _isWindows As Boolean = Environment.OSVersion.Platform = PlatformID.Win32NT OrElse CInt(Environment.OSVersion.Platform) = 0 OrElse Environment.OSVersion.Platform = PlatformID.Win32Windows OrElse Environment.OSVersion.Platform = PlatformID.WinCE
    ''' <summary>
    ''' Set by AddMenuStrip and cleared by RemoveMenuStrip; it stops Attach and Detach from
    ''' inserting or removing entries twice.
    ''' </summary>
    Private _isAttached As Boolean
    Private _parentForm As Form
    Private _contextMenuStrip As ContextMenuStrip
    ''' <summary>
    ''' Window menu handle from GetSystemMenu, fetched on each attach; removals and check or enable
    ''' updates all target it.
    ''' </summary>
    Private _systemMenuHandle As IntPtr
    ''' <summary>
    ''' Set once PopulateWithDefaultItems has filled the strip.
    ''' </summary>
    Friend defaultItems As Boolean
    ''' <summary>
    ''' Item fields are created once and reused when the strip is repopulated, so reference
    ''' comparisons in WndProc keep matching.
    ''' </summary>
    Friend itemSeparator1 As ToolStripSeparator
    Friend itemSeparator2 As ToolStripSeparator
    Friend itemPriority As ToolStripMenuItem
    ''' <summary>
    ''' The five priority children act as a radio group kept in step with the current thread's
    ''' priority.
    ''' </summary>
    Friend itemPriority_High As ToolStripMenuItem
    Friend itemPriority_AboveNormal As ToolStripMenuItem
    Private itemPriority_Normal As ToolStripMenuItem
    Private itemPriority_BelowNormal As ToolStripMenuItem
    Private itemPriority_Low As ToolStripMenuItem
    ''' <summary>
    ''' The four transparency children form a radio group that mirrors Opacity at 1, 0.75, 0.5 and
    ''' 0.25; any other opacity leaves all four unchecked.
    ''' </summary>
    Private itemTransparency_100 As ToolStripMenuItem
    Private itemTransparency_75 As ToolStripMenuItem
    Private itemTransparency_50 As ToolStripMenuItem
    Private itemTransparency_25 As ToolStripMenuItem
    Friend itemTransparency As ToolStripMenuItem
    Friend itemAlwaysOnTop As ToolStripMenuItem
    Friend itemSnapToDisplayEdge As ToolStripMenuItem
    Friend itemAbout As ToolStripMenuItem

    <DebuggerNonUserCode()>
    Public Sub New(container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's parameterless constructor, so InitializeComponent runs
        ' once; ParentForm stays Nothing until it is set.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    ''' <summary>
    ''' Setting ParentForm here hooks the form, builds the default items and attaches them at once,
    ''' which requires the form's handle and so creates it.
    ''' </summary>
    Public Sub New(parentForm As Form)
        Me.InitializeComponent()
        Me.ParentForm = parentForm
    End Sub

    <Browsable(False)> _
    Public ReadOnly Property IsWindows() As Boolean
        Get
            Return Me._isWindows
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property IsAttached() As Boolean
        Get
            Return Me._isAttached
        End Get
    End Property

    ''' <summary>
    ''' Outside design mode, an existing hook is released and moved to the new form's handle, or a
    ''' hook is created on first use. Setting Nothing releases the hook.
    ''' </summary>
    <Category("Behavior"), DefaultValue(GetType(Form), Nothing), Description("The form that is considered the owner of the SystemMenu. Currently, this must be set manually."), Browsable(True)> _
    Public Property ParentForm() As Form
        Get
            Return Me._parentForm
        End Get
        Set(value As Form)
            ' Handlers on the previous form are removed so its Shown or FormClosed no longer reach
            ' this component.
            If Me._parentForm IsNot Nothing Then
                RemoveHandler Me._parentForm.Shown, AddressOf Form_Shown
                RemoveHandler Me._parentForm.FormClosed, AddressOf Form_Closed
            End If
            Me._parentForm = value

            If Not (Me.DesignMode) Then
                If (Me.hookedWindow IsNot Nothing) Then
                    Me.hookedWindow.ReleaseHandle()
                    If Not (Me._parentForm Is Nothing) Then
                        ' Reading Handle makes sure the new form's window exists before it is
                        ' hooked.
                        Me.hookedWindow.AssignHandle(Me._parentForm.Handle)
                    End If
                ElseIf Not (Me._parentForm Is Nothing) Then
                    Me.hookedWindow = New NativeWindowSystemMenu(Me._parentForm, Me)
                End If

                If Not (Me._parentForm Is Nothing) Then
                    AddHandler Me._parentForm.Shown, AddressOf Form_Shown
                    AddHandler Me._parentForm.FormClosed, AddressOf Form_Closed
                    ' Repopulation first detaches using the stored handle, which still belongs to
                    ' the previous form's menu; Attach then fetches and fills the new form's menu.
                    Me.PopulateWithDefaultItems()
                    Me.Attach()
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Created by PopulateWithDefaultItems, so it is Nothing until a form has been set outside
    ''' design mode.
    ''' </summary>
    Public ReadOnly Property ContextMenuStrip() As ContextMenuStrip
        Get
            Return Me._contextMenuStrip
        End Get
    End Property

    Friend ReadOnly Property SystemMenuHandle() As IntPtr
        Get
            Return Me._systemMenuHandle
        End Get
    End Property

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Inserts native entries only on Windows and only when not already attached, so repeated calls
    ''' add nothing twice.
    ''' </summary>
    Public Sub Attach()
        If Me.IsWindows AndAlso Not Me.IsAttached Then
            Me.AddMenuStrip()
        End If
    End Sub

    ''' <summary>
    ''' Removes native entries only while attached.
    ''' </summary>
    Public Sub Detach()
        If Me.IsAttached Then
            Me.RemoveMenuStrip()
        End If
    End Sub

    ''' <summary>
    ''' Builds the default strip. An existing strip is detached and cleared first. Items are created
    ''' only when their fields are Nothing, so a second call reuses the same objects and hash codes.
    ''' Creating the transparency items reads _parentForm.Opacity, so ParentForm must be set before
    ''' the first call.
    ''' </summary>
    Friend Sub PopulateWithDefaultItems()
        If Me._contextMenuStrip Is Nothing Then
            Me._contextMenuStrip = New ContextMenuStrip()
        Else
            ' Detach must come before Clear because RemoveMenuStrip walks the current Items to
            ' find which entries to delete.
            Me.Detach()
            Me._contextMenuStrip.Items.Clear()
        End If

        If Me.itemSeparator1 Is Nothing Then
            Me.itemSeparator1 = New ToolStripSeparator()
        End If

        If Me.itemSeparator2 Is Nothing Then
            Me.itemSeparator2 = New ToolStripSeparator()
        End If

        If Me.itemPriority Is Nothing Then
            ' Each child's initial check reflects the calling thread's priority; for the five
            ' standard values exactly one matches.
            Me.itemPriority = New ToolStripMenuItem("Priority")
            Me.itemPriority_High = New ToolStripMenuItem("Highest") With {
                .Checked = Thread.CurrentThread.Priority = ThreadPriority.Highest
            }
            Me.itemPriority_AboveNormal = New ToolStripMenuItem("Above Normal") With {
                .Checked = Thread.CurrentThread.Priority = ThreadPriority.AboveNormal
            }
            Me.itemPriority_Normal = New ToolStripMenuItem("Normal") With {
                .Checked = Thread.CurrentThread.Priority = ThreadPriority.Normal
            }
            Me.itemPriority_BelowNormal = New ToolStripMenuItem("Below Normal") With {
                .Checked = Thread.CurrentThread.Priority = ThreadPriority.BelowNormal
            }
            Me.itemPriority_Low = New ToolStripMenuItem("Lowest") With {
                .Checked = Thread.CurrentThread.Priority = ThreadPriority.Lowest
            }
        End If

        If Me.itemTransparency Is Nothing Then
            Me.itemTransparency = New ToolStripMenuItem("Transparency")
            ' Opacity is compared exactly, so an opacity of 0.8 checks none of the four.
            Me.itemTransparency_100 = New ToolStripMenuItem("100% (normal)") With {
                .Checked = (Me._parentForm.Opacity = 1)
            }
            Me.itemTransparency_75 = New ToolStripMenuItem("75%") With {
                .Checked = (Me._parentForm.Opacity = 0.75)
            }
            Me.itemTransparency_50 = New ToolStripMenuItem("50%") With {
                .Checked = (Me._parentForm.Opacity = 0.5)
            }
            Me.itemTransparency_25 = New ToolStripMenuItem("25%") With {
                .Checked = (Me._parentForm.Opacity = 0.25)
            }
        End If

        If Me.itemAlwaysOnTop Is Nothing Then
            ' TopMost is read when a form is present; otherwise the item starts unchecked.
            Me.itemAlwaysOnTop = New ToolStripMenuItem("Always On Top") With {.Checked = If(Me._parentForm IsNot Nothing, Me._parentForm.TopMost, False)}
        End If

        If Me.itemSnapToDisplayEdge Is Nothing Then
            ' Snapping starts enabled.
            Me.itemSnapToDisplayEdge = New ToolStripMenuItem("Snap to Display Edge") With {.Checked = True}
        End If

        If Me.itemAbout Is Nothing Then
            Me.itemAbout = New ToolStripMenuItem("About...")
        End If

        ' Child order here becomes the order of the entries in each native submenu.
        Me.itemPriority.DropDownItems.AddRange(New ToolStripItem() {Me.itemPriority_High, Me.itemPriority_AboveNormal, Me.itemPriority_Normal, Me.itemPriority_BelowNormal, Me.itemPriority_Low})
        Me.itemTransparency.DropDownItems.AddRange(New ToolStripItem() {Me.itemTransparency_100, Me.itemTransparency_75, Me.itemTransparency_50, Me.itemTransparency_25})

        ' Top-level order matters: AddMenuStrip inserts items by position in exactly this order.
        Me._contextMenuStrip.Items.Add(Me.itemSeparator1)
        Me._contextMenuStrip.Items.Add(Me.itemPriority)
        Me._contextMenuStrip.Items.Add(Me.itemTransparency)
        Me._contextMenuStrip.Items.Add(Me.itemSnapToDisplayEdge)
        Me._contextMenuStrip.Items.Add(Me.itemAlwaysOnTop)
        Me._contextMenuStrip.Items.Add(Me.itemSeparator2)
        Me._contextMenuStrip.Items.Add(Me.itemAbout)

        Me.defaultItems = True
    End Sub

    ''' <summary>
    ''' Mirrors each top-level item into the window menu by position, starting at 5, with the item's
    ''' hash code as command ID. With the default items the positions are separator 5, Priority 6,
    ''' Transparency 7, Snap 8, Always On Top 9, separator 10, About 11. Items without drop-downs
    ''' become plain string entries, and items with drop-downs get a new popup menu filled from
    ''' their direct children. Initial checks and bitmaps are copied, and change handlers are hooked
    ''' for later updates.
    ''' </summary>
    Private Sub AddMenuStrip()
        If Me.IsWindows Then
            ' bRevert False returns the menu currently in use for the form without resetting it.
            Me._systemMenuHandle = UnsafeNativeMethods.GetSystemMenu(Me._parentForm.Handle, False)

            Dim index = 5
            For Each item As ToolStripItem In Me._contextMenuStrip.Items
                If TypeOf item Is ToolStripSeparator Then
                    ' Separators also get the hash code as their ID, which lets RemoveMenuStrip
                    ' delete them by command.
                    UnsafeNativeMethods.InsertMenu(Me._systemMenuHandle, index, MFStyle.MF_SEPARATOR Or MFStyle.MF_BYPOSITION, CType(item.GetHashCode(), IntPtr), String.Empty)
                    index += 1
                ElseIf TypeOf item Is ToolStripMenuItem Then
                    Dim menuItem As ToolStripMenuItem = item

                    If Not menuItem.HasDropDownItems Then
                        UnsafeNativeMethods.InsertMenu(Me._systemMenuHandle, index, MFStyle.MF_BYPOSITION, CType(menuItem.GetHashCode(), IntPtr), menuItem.Text)
                    Else
                        Dim hSubMenu = UnsafeNativeMethods.CreatePopupMenu()
                        ' Starts at 0 and advances for every child, including skipped non-menu
                        ' children, so positions follow the DropDownItems index.
                        Dim index2 As Integer
                        For Each item2 As ToolStripItem In menuItem.DropDownItems
                            If TypeOf item2 Is ToolStripMenuItem Then
                                Dim subMenuItem As ToolStripMenuItem = item2
                                UnsafeNativeMethods.InsertMenu(hSubMenu, index2, MFStyle.MF_BYPOSITION, CType(item2.GetHashCode(), IntPtr), subMenuItem.Text)

                                If subMenuItem.Image IsNot Nothing Then
                                    ' The bitmap is located by command ID within the submenu;
                                    ' Image must be a Bitmap for the DirectCast to succeed.
                                    UnsafeNativeMethods.SetMenuItemBitmaps(hSubMenu, subMenuItem.GetHashCode, MFStyle.MF_BYCOMMAND, DirectCast(subMenuItem.Image, Bitmap).GetHbitmap, IntPtr.Zero)
                                End If

                                If subMenuItem.Checked Then
                                    ' Only checked children are marked; a new entry starts
                                    ' unchecked.
                                    UnsafeNativeMethods.CheckMenuItem(hSubMenu, CUInt(subMenuItem.GetHashCode), MFStyle.MF_CHECKED)
                                End If

                                ' Later check and enable changes are pushed by command ID through
                                ' the window menu handle.
                                AddHandler subMenuItem.CheckedChanged, AddressOf MenuItemCheckChanged
                                AddHandler subMenuItem.EnabledChanged, AddressOf MenuItemEnabledChanged
                            End If

                            index2 += 1
                        Next

                        ' The popup entry's ID is then set to the item's hash code so removal
                        ' by command finds it. Popup entries send no system command, so parent
                        ' items with drop-downs are never matched by WParam in WndProc.
                        UnsafeNativeMethods.InsertMenu(Me._systemMenuHandle, index, MFStyle.MF_BYPOSITION Or MFStyle.MF_POPUP, hSubMenu, menuItem.Text)
                        ' Only cbSize and wID are filled; cbSize gives the native call the size of
                        ' the structure it receives.
                        Dim popupInfo As New MENUITEMINFO With {.cbSize = Marshal.SizeOf(GetType(MENUITEMINFO)), .fMask = &H2, .wID = menuItem.GetHashCode()}
                        ' fByPosition True addresses the popup entry just inserted at index.
                        UnsafeNativeMethods.SetMenuItemInfo(Me._systemMenuHandle, CUInt(index), True, popupInfo)
                    End If

                    If menuItem.Image IsNot Nothing Then
                        ' Top-level bitmaps are set by command ID in the window menu itself.
                        UnsafeNativeMethods.SetMenuItemBitmaps(Me._systemMenuHandle, menuItem.GetHashCode, MFStyle.MF_BYCOMMAND, DirectCast(menuItem.Image, Bitmap).GetHbitmap, IntPtr.Zero)
                    End If

                    If menuItem.Checked Then
                        UnsafeNativeMethods.CheckMenuItem(Me._systemMenuHandle, CUInt(menuItem.GetHashCode), MFStyle.MF_CHECKED)
                    End If

                    AddHandler menuItem.CheckedChanged, AddressOf MenuItemCheckChanged
                    AddHandler menuItem.EnabledChanged, AddressOf MenuItemEnabledChanged
                    ' Advances once per menu item, with or without a drop-down; items of other
                    ' types take no position.
                    index += 1
                End If
            Next

            Me._isAttached = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes each top-level native entry by its hash-code command ID and unhooks the handlers
    ''' that AddMenuStrip added, including those on direct children. Children are not removed one by
    ''' one, because they sit in the popup menu attached to their parent entry.
    ''' </summary>
    Private Sub RemoveMenuStrip()
        If Me.IsWindows Then
            For Each item As ToolStripItem In Me._contextMenuStrip.Items
                If TypeOf item Is ToolStripSeparator Then
                    UnsafeNativeMethods.RemoveMenu(Me._systemMenuHandle, CType(item.GetHashCode(), UInteger), MFStyle.MF_BYCOMMAND)
                ElseIf TypeOf item Is ToolStripMenuItem Then
                    Dim toolStripMenuItem2 As ToolStripMenuItem = item
                    RemoveHandler toolStripMenuItem2.CheckedChanged, AddressOf MenuItemCheckChanged
                    RemoveHandler toolStripMenuItem2.EnabledChanged, AddressOf MenuItemEnabledChanged
                    For Each subItem As ToolStripItem In toolStripMenuItem2.DropDownItems
                        If TypeOf subItem Is ToolStripMenuItem Then
                            Dim subMenuItem As ToolStripMenuItem = CType(subItem, ToolStripMenuItem)
                            RemoveHandler subMenuItem.CheckedChanged, AddressOf MenuItemCheckChanged
                            RemoveHandler subMenuItem.EnabledChanged, AddressOf MenuItemEnabledChanged
                        End If
                    Next
                    UnsafeNativeMethods.RemoveMenu(Me._systemMenuHandle, CType(toolStripMenuItem2.GetHashCode(), UInteger), MFStyle.MF_BYCOMMAND)
                End If
            Next

            Me._isAttached = False
        End If
    End Sub

    ''' <summary>
    ''' Re-reads thread priority, form opacity and TopMost into the check states; each assignment
    ''' that changes Checked raises CheckedChanged and so updates the native mark. Snap to Display
    ''' Edge is reset to checked every time.
    ''' </summary>
    Private Sub UpdateMenuItemStates()
        If Me.IsWindows Then
            Me.itemPriority_High.Checked = (Thread.CurrentThread.Priority = ThreadPriority.Highest)
            Me.itemPriority_AboveNormal.Checked = (Thread.CurrentThread.Priority = ThreadPriority.AboveNormal)
            Me.itemPriority_Normal.Checked = (Thread.CurrentThread.Priority = ThreadPriority.Normal)
            Me.itemPriority_BelowNormal.Checked = (Thread.CurrentThread.Priority = ThreadPriority.BelowNormal)
            Me.itemPriority_Low.Checked = (Thread.CurrentThread.Priority = ThreadPriority.Lowest)
            Me.itemTransparency_100.Checked = (Me._parentForm.Opacity = 1)
            Me.itemTransparency_75.Checked = (Me._parentForm.Opacity = 0.75)
            Me.itemTransparency_50.Checked = (Me._parentForm.Opacity = 0.5)
            Me.itemTransparency_25.Checked = (Me._parentForm.Opacity = 0.25)
            Me.itemAlwaysOnTop.Checked = (Me._parentForm.TopMost)
            Me.itemSnapToDisplayEdge.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Lets the nested window class raise this class's event, which only the declaring class can
    ''' do.
    ''' </summary>
    Friend Sub RaiseMenuClickItem(sender As Object, e As ToolStripItemClickedEventArgs)
        RaiseEvent MenuItemClick(sender, e)
    End Sub

    ''' <summary>
    ''' Runs when the form is shown, so check marks reflect any priority, opacity or TopMost changes
    ''' made before display.
    ''' </summary>
    Private Sub Form_Shown(sender As Object, e As EventArgs)
        Me.UpdateMenuItemStates()
    End Sub

    ''' <summary>
    ''' The handlers are removed and the native entries deleted once the form has closed.
    ''' </summary>
    Private Sub Form_Closed(sender As Object, e As FormClosedEventArgs)
        RemoveHandler Me._parentForm.Shown, AddressOf Form_Shown
        RemoveHandler Me._parentForm.FormClosed, AddressOf Form_Closed
        ' The hook stays assigned until Dispose or a new ParentForm replaces it.
        Me.Detach()
    End Sub

    ''' <summary>
    ''' Finds the native entry by the item's hash code and sets or clears its check mark; serves
    ''' top-level items and drop-down children alike.
    ''' </summary>
    Private Sub MenuItemCheckChanged(sender As Object, e As EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            Dim changedItem = CType(sender, ToolStripMenuItem)
            UnsafeNativeMethods.CheckMenuItem(Me._systemMenuHandle, CType(changedItem.GetHashCode(), UInteger), If(changedItem.Checked, MFStyle.MF_CHECKED, MFStyle.MF_UNCHECKED))
        End If
    End Sub

    Private Sub MenuItemEnabledChanged(sender As Object, e As EventArgs)
        If TypeOf sender Is ToolStripMenuItem Then
            ' Always On Top takes its own branch but makes the same call as the general branch.
            If (sender Is itemAlwaysOnTop) Then
                UnsafeNativeMethods.EnableMenuItem(Me._systemMenuHandle, CType(Me.itemAlwaysOnTop.GetHashCode(), UInteger), If(Me.itemAlwaysOnTop.Enabled, MFStyle.MF_ENABLED, MFStyle.MF_GRAYED))
            Else
                Dim changedItem = CType(sender, ToolStripMenuItem)
                UnsafeNativeMethods.EnableMenuItem(Me._systemMenuHandle, CType(changedItem.GetHashCode(), UInteger), If(changedItem.Enabled, MFStyle.MF_ENABLED, MFStyle.MF_GRAYED))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Example: if the item is unchecked, handlers receive OnTop True. Unless one of them sets
    ''' Cancel, the item becomes checked and TopMost becomes True, and the check change updates the
    ''' native mark through MenuItemCheckChanged.
    ''' </summary>
    Private Sub ItemAlwaysOnTopClick(sender As Object, e As EventArgs)
        Dim onTopArgs = New AlwaysOnTopChangedEventArgs(Not Me.itemAlwaysOnTop.Checked)
        RaiseEvent AlwaysOnTopChanged(Me, onTopArgs)

        If Not onTopArgs.Cancel Then
            Me.itemAlwaysOnTop.Checked = Not Me.itemAlwaysOnTop.Checked
            Me._parentForm.TopMost = Me.itemAlwaysOnTop.Checked
        End If
    End Sub

    Private Sub ItemSnapToDisplayEdgeClick(sender As Object, e As EventArgs)
        ' Only the item's check changes here; WndProc reads it on each WM_WINDOWPOSCHANGING, so
        ' the toggle takes effect on the next move.
        Dim displayEdgeChangedEventArgs As New SnapToDisplayEdgeChangedEventArgs(Not itemSnapToDisplayEdge.Checked)
        RaiseEvent SnapToDisplayEdgeChanged(Me, displayEdgeChangedEventArgs)
        If Not displayEdgeChangedEventArgs.Cancel Then
            Me.itemSnapToDisplayEdge.Checked = Not Me.itemSnapToDisplayEdge.Checked
        End If
    End Sub

    ''' <summary>
    ''' Clicking the entry that is already checked does nothing. Otherwise the clicked entry is
    ''' checked, the other four are cleared, and the calling thread's priority is set. When called
    ''' from WndProc, that thread is the one running the form's message loop. An exception from the
    ''' assignment is swallowed, and the check marks keep their new state.
    ''' </summary>
    Private Sub ItemPriorityClick(sender As Object, e As EventArgs)
        Dim clickedItem = CType(sender, ToolStripMenuItem)

        If Not clickedItem.Checked Then
            ' The item was unchecked here, so this sets Checked to True.
            clickedItem.Checked = Not clickedItem.Checked

            If sender Is itemPriority_High Then
                itemPriority_AboveNormal.Checked = False
                itemPriority_Normal.Checked = False
                itemPriority_BelowNormal.Checked = False
                itemPriority_Low.Checked = False

                Try
                    Thread.CurrentThread.Priority = ThreadPriority.Highest
                Catch ex As Exception
                    'catested not to be priviliges
                End Try
            ElseIf sender Is itemPriority_AboveNormal Then
                itemPriority_High.Checked = False
                itemPriority_Normal.Checked = False
                itemPriority_BelowNormal.Checked = False
                itemPriority_Low.Checked = False

                Try
                    Thread.CurrentThread.Priority = ThreadPriority.AboveNormal
                Catch ex As Exception
                    'catested not to be priviliges
                End Try
            ElseIf sender Is itemPriority_Normal Then
                itemPriority_High.Checked = False
                itemPriority_AboveNormal.Checked = False
                itemPriority_BelowNormal.Checked = False
                itemPriority_Low.Checked = False

                Try
                    Thread.CurrentThread.Priority = ThreadPriority.Normal
                Catch ex As Exception
                    'catested not to be priviliges
                End Try
            ElseIf sender Is itemPriority_BelowNormal Then
                itemPriority_High.Checked = False
                itemPriority_AboveNormal.Checked = False
                itemPriority_Normal.Checked = False
                itemPriority_Low.Checked = False

                Try
                    Thread.CurrentThread.Priority = ThreadPriority.BelowNormal
                Catch ex As Exception
                    'catested not to be priviliges
                End Try
            ElseIf sender Is itemPriority_Low Then
                itemPriority_High.Checked = False
                itemPriority_AboveNormal.Checked = False
                itemPriority_Normal.Checked = False
                itemPriority_BelowNormal.Checked = False

                Try
                    Thread.CurrentThread.Priority = ThreadPriority.Lowest
                Catch ex As Exception
                    'catested not to be priviliges
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same radio-group pattern as priority, but the value goes to the form's Opacity: 100% sets 1,
    ''' 75% sets 0.75, 50% sets 0.5 and 25% sets 0.25. Clicking the checked entry does nothing.
    ''' </summary>
    Private Sub ItemTransparencyClick(sender As Object, e As EventArgs)
        Dim clickedItem = CType(sender, ToolStripMenuItem)

        If Not clickedItem.Checked Then
            clickedItem.Checked = Not clickedItem.Checked

            If sender Is itemTransparency_100 Then
                itemTransparency_75.Checked = False
                itemTransparency_50.Checked = False
                itemTransparency_25.Checked = False
                Me._parentForm.Opacity = 1
            ElseIf sender Is itemTransparency_75 Then
                itemTransparency_100.Checked = False
                itemTransparency_50.Checked = False
                itemTransparency_25.Checked = False
                Me._parentForm.Opacity = 0.75
            ElseIf sender Is itemTransparency_50 Then
                itemTransparency_100.Checked = False
                itemTransparency_75.Checked = False
                itemTransparency_25.Checked = False
                Me._parentForm.Opacity = 0.5
            ElseIf sender Is itemTransparency_25 Then
                itemTransparency_100.Checked = False
                itemTransparency_75.Checked = False
                itemTransparency_50.Checked = False
                Me._parentForm.Opacity = 0.25
            End If
        End If
    End Sub

    Private Sub ItemAboutClick(sender As Object, e As EventArgs)
        ' The menu item is passed through as sender.
        RaiseEvent AboutClick(sender, e)
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Cleanup runs only when disposing and when components exists, which InitializeComponent
        ' sets in every constructor. The entries are removed from the window menu and the hook is
        ' disposed before the base Dispose runs.
        Try
            If disposing AndAlso Not (Me.components Is Nothing) Then
                Me.components.Dispose()
                Me.Detach()
                If Me.hookedWindow IsNot Nothing Then
                    Me.hookedWindow.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Carries the matched item for MenuItemClick; within this class the name refers to this nested
    ''' type rather than the Windows Forms type of the same name.
    ''' </summary>
    Friend Class ToolStripItemClickedEventArgs
        Inherits EventArgs

        Private _toolStripItem As ToolStripItem

        Public ReadOnly Property ToolStripItem() As ToolStripItem
            Get
                Return Me._toolStripItem
            End Get
        End Property

        Public Sub New(toolStripItem As ToolStripItem)
            Me._toolStripItem = toolStripItem
        End Sub
    End Class

    ''' <summary>
    ''' Flag values passed to the native menu functions. Several members are 0, and some share a
    ''' value, such as MF_DELETE and MF_USECHECKBITMAPS, so a member's meaning depends on the
    ''' function that receives it.
    ''' </summary>
    <Flags(), EditorBrowsable(EditorBrowsableState.Advanced)> _
    Friend Enum MFStyle
        MF_SEPARATOR = 2048
        MF_BYCOMMAND = 0
        MF_BYPOSITION = &H400S
        MF_INSERT = 0
        MF_CHANGE = &H80S
        MF_APPEND = &H100S
        MF_DELETE = &H200S
        MF_REMOVE = &H1000S
        MF_ENABLED = 0
        MF_GRAYED = &H1S
        MF_DISABLED = &H2S
        MF_UNCHECKED = 0
        MF_CHECKED = &H8S
        MF_USECHECKBITMAPS = &H200S
        MF_STRING = 0
        MF_BITMAP = &H4S
        MF_OWNERDRAW = &H100S
        MF_POPUP = &H10S
        MF_MENUBARBREAK = &H20S
        MF_MENUBREAK = &H40S
        MF_UNHILITE = 0
        MF_HILITE = &H80S
        MF_DEFAULT = &H1000S
        MF_SYSMENU = &H2000S
        MF_HELP = &H4000S
        MF_RIGHTJUSTIFY = &H4000S
        MF_MOUSESELECT = &H8000
    End Enum

    ''' <summary>
    ''' Fields are laid out in declaration order to match the native structure; cbSize must hold
    ''' Marshal.SizeOf of this type, and fMask tells the native call which fields to use.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure MENUITEMINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public fType As Integer
        Public fState As Integer
        Public wID As Integer
        Public hSubMenu As IntPtr
        Public hbmpChecked As IntPtr
        Public hbmpUnchecked As IntPtr
        Public dwItemData As IntPtr
        Public dwTypeData As String
        Public cch As Integer
        Public hbmpItem As IntPtr
    End Structure

    ''' <summary>
    ''' Cancel starts False, and a handler sets it to veto the toggle; OnTop is the state applied if
    ''' the toggle is not vetoed.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Class AlwaysOnTopChangedEventArgs
        Inherits EventArgs

        Private _cancel As Boolean
        Private _onTop As Boolean

        <Category(""), DefaultValue(False), Description(""), Browsable(True)> _
        Public Property Cancel() As Boolean
            Get
                Return Me._cancel
            End Get
            Set(value As Boolean)
                Me._cancel = value
            End Set
        End Property

        <Category(""), DefaultValue(False), Description(""), Browsable(True)> _
        Public ReadOnly Property OnTop() As Boolean
            Get
                Return Me._onTop
            End Get
        End Property

        Public Sub New(onTop As Boolean)
            Me._onTop = onTop
        End Sub
    End Class

    ''' <summary>
    ''' DisplayEdgeSnapping is the proposed new state, and setting Cancel keeps the current one.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Class SnapToDisplayEdgeChangedEventArgs
        Inherits EventArgs

        Private _cancel As Boolean
        Private _displayEdgeSnapping As Boolean

        <Category(""), DefaultValue(False), Description(""), Browsable(True)> _
        Public Property Cancel() As Boolean
            Get
                Return Me._cancel
            End Get
            Set(value As Boolean)
                Me._cancel = value
            End Set
        End Property

        <Category(""), DefaultValue(False), Description(""), Browsable(True)> _
        Public ReadOnly Property DisplayEdgeSnapping() As Boolean
            Get
                Return Me._displayEdgeSnapping
            End Get
        End Property

        Public Sub New(displayEdgeSnapping As Boolean)
            Me._displayEdgeSnapping = displayEdgeSnapping
        End Sub
    End Class

End Class
