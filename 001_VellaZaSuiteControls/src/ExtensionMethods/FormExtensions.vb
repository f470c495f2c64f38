Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports VellaZa.Suite.Controls.Common.General
Imports VellaZa.Suite.Controls.Utility.Win32.User32

Namespace ExtensionMethods

    Public Module FormExtensions

#Region "Internal Symbols"

        <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Enum FormPosition
            TopLeft
            TopCenter
            TopRight

            MiddleLeft
            MiddleCenter
            MiddleRight

            BottomLeft
            BottomCenter
            BottomRight
        End Enum

        <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Enum Layouts
            Fill
            LeftHalf_TopFull
            LeftHalf_TopHalf
            RightHalf_TopFull
            RightHalf_BottomHalf
        End Enum

        <StructLayout(LayoutKind.Sequential)>
        Friend Structure WINDOWPOS
            Friend hwnd As IntPtr
            Friend hwndInsertAfter As IntPtr
            Friend x As Integer
            Friend y As Integer
            Friend cx As Integer
            Friend cy As Integer
            Friend flags As SWP
        End Structure

        <Flags>
        Friend Enum SWP As Integer
            Normal = &H0
            NoSize = &H1  'Retains the current size (ignores the cx And cy parameters.)
            NoMove = &H2  'Retains the current position (ignores X And Y parameters).
            NoZOrder = &H4  'Retains the current Z order (ignores the hWndInsertAfter parameter.)
            NoRedraw = &H8  'Does Not redraw changes. If this flag Is Set, no repainting of any kind occurs. This applies to the client area, the nonclient area (including the title bar And scroll bars), And any part of the parent window uncovered as a result of the window being moved. When this flag Is Set, the application must explicitly invalidate Or redraw any parts of the window And parent window that need redrawing.
            NoActivate = &H10  'Does Not activate the window. If this flag Is Not Set, the window Is activated And moved to the top of either the topmost Or non-topmost group (depending on the setting of the hWndInsertAfter parameter).
            FrameChanged = &H20  'Sends a WM_NCCALCSIZE message to the window, even If the window's size Is Not being changed. If this flag Is Not Set, WM_NCCALCSIZE Is Not sent. Set when position in app switch menu changes. WM_WINDOWPOSCHANGED where Not (hwnd_shell Or hwnd_owner)
            ShowWindow = &H40  'Displays the window.
            HideWindow = &H80  'Hides the window.
            NoCopyBits = &H100  'Discards the entire contents of the client area. If this flag Is Not Set, the valid contents of the client area are saved And copied back into the client area after the window Is sized Or positioned.
            NoOwnerZOrder = &H200  'Does Not change the owner window's position in the Z order.
            NoSendChanging = &H400  'Prevents the window from receiving the WM_WINDOWPOSCHANGING message.
            DrawFrame = FrameChanged  'Draws a frame (defined in the window's class description) around the window.
            NoReposition = NoOwnerZOrder  'Does not change the owner window's position in the Z order.
            DeferErase = &H2000  'reserved
            AsyncWindowPos = &H4000  'reserved
        End Enum

#End Region

        ''' <summary>
        ''' Sets a form's location according to margin coordinates at fixed positions.
        ''' </summary>
        <Extension()>
        Public Sub SetPosition(form As Form, position As FormPosition, margin As Margin)

            If form Is Nothing Then Throw New ArgumentNullException(NameOf(form), $"The {NameOf(form)} parameter is null (Nothing in Visual Basic).")

            Dim x As Integer = 0
            Dim y As Integer = 0

            ' Every non-TopLeft case computes its own x and/or y and then jumps to the TopLeft
            ' branch. That branch applies the margin and assigns Location. TopLeft itself keeps
            ' x=0 and y=0.
            Select Case position
                Case FormPosition.TopCenter
                    ' Coordinates come from the working area's width and height; its Left/Top
                    ' origin is added when Location is assigned.
                    x = (Screen.FromHandle(form.Handle).WorkingArea.Width \ 2) - (form.Width \ 2)
                    GoTo case_1

                Case FormPosition.TopRight
                    x = Screen.FromHandle(form.Handle).WorkingArea.Width - form.Width
                    GoTo case_1

                Case FormPosition.MiddleLeft
                    y = (Screen.FromHandle(form.Handle).WorkingArea.Height \ 2) - (form.Height \ 2)
                    GoTo case_1

                Case FormPosition.MiddleCenter
                    x = (Screen.FromHandle(form.Handle).WorkingArea.Width \ 2) - (form.Width \ 2)
                    y = (Screen.FromHandle(form.Handle).WorkingArea.Height \ 2) - (form.Height \ 2)
                    GoTo case_1

                Case FormPosition.MiddleRight
                    x = (Screen.FromHandle(form.Handle).WorkingArea.Width - form.Width)
                    y = (Screen.FromHandle(form.Handle).WorkingArea.Height \ 2) - (form.Height \ 2)
                    GoTo case_1

                Case FormPosition.BottomLeft
                    y = (Screen.FromHandle(form.Handle).WorkingArea.Height - form.Height)
                    GoTo case_1

                Case FormPosition.BottomCenter
                    x = (Screen.FromHandle(form.Handle).WorkingArea.Width \ 2) - (form.Width \ 2)
                    y = (Screen.FromHandle(form.Handle).WorkingArea.Height - form.Height)
                    GoTo case_1

                Case FormPosition.BottomRight
                    x = (Screen.FromHandle(form.Handle).WorkingArea.Width - form.Width)
                    y = (Screen.FromHandle(form.Handle).WorkingArea.Height - form.Height)
                    GoTo case_1

                Case FormPosition.TopLeft
case_1:             'Top-left corner

                    ' Left and Top push inward from the left/top; Right and Bottom subtract.
                    ' Example: TopRight on a 1920-wide working area with a 400-wide form gives
                    ' x=1520, and Right=10 makes it 1510.
                    If margin IsNot Nothing Then

                        If margin.Left <> 0 Then x += margin.Left
                        If margin.Right <> 0 Then x -= margin.Right

                        If margin.Top <> 0 Then y += margin.Top
                        If margin.Bottom <> 0 Then y -= margin.Bottom

                    End If

                    form.Location = New Point(x + Screen.FromHandle(form.Handle).WorkingArea.Left, y + Screen.FromHandle(form.Handle).WorkingArea.Top)

                Case Else
                    ' Reached only for values outside the defined FormPosition members.
                    Throw New ArgumentOutOfRangeException(NameOf(position), $"The {NameOf(position)} parameter is out of range. Position value is {position.ToString}")

            End Select

        End Sub

        ''' <summary>
        ''' Sets a form's location according to margin coordinates at fixed positions.
        ''' </summary>
        <Extension()>
        Public Sub SetPosition(form As Form, position As FormPosition, rightBottomMargin As Integer)
            form.SetPosition(position, New Margin(rightBottomMargin, rightBottomMargin))
        End Sub

        '''<summary>
        ''' Sets a form's location according to margin coordinates at fixed positions.
        '''</summary>
        <Extension()>
        Public Sub SetPosition(form As Form, position As FormPosition)
            form.SetPosition(position, Margin.Empty)
        End Sub

        ''' <summary>
        ''' Sets a form's bounds at a specified screen percentile, if a screen is not specified then the form's current screen bounds are used.
        ''' </summary>
        ''' <returns>The form's new bounds.</returns>
        <Extension()>
        Public Function SetPosition(form As Form, leftPercentile As Single, topPercentile As Single, widthPercentile As Single, heightPercentile As Single, Optional screen As Screen = Nothing) As Rectangle

            If form Is Nothing OrElse form.IsDisposed Then
                Throw New ArgumentNullException(NameOf(form), $"The {NameOf(form)} is either null (Nothing in Visual Basic) or is disposed.")
            End If

            ' Width and height fractions must be in (0, 1]. Left and top fractions are not
            ' range-checked.
            If widthPercentile <= 0 OrElse widthPercentile > 1 Then
                Throw New ArgumentOutOfRangeException(NameOf(widthPercentile), $"The {NameOf(widthPercentile)} range must be higher than 0 and lower or equal to 1.")
            End If
            If heightPercentile <= 0 OrElse heightPercentile > 1 Then
                Throw New ArgumentOutOfRangeException(NameOf(heightPercentile), $"The {NameOf(heightPercentile)} range must be higher than 0 and lower or equal to 1.")
            End If

            If screen Is Nothing Then screen = Screen.FromControl(form)

            ' Fractions are applied to the working area and offset by its origin. Example: a
            ' 1920x1040 area at (0,0) with 0.5, 0, 0.5, 1 gives (960, 0, 960, 1040).
            Dim x As Single = screen.WorkingArea.Width * leftPercentile + screen.WorkingArea.Left
            Dim y As Single = screen.WorkingArea.Height * topPercentile + screen.WorkingArea.Top

            Dim newWidth As Single = screen.WorkingArea.Width * widthPercentile
            Dim newHeight As Single = screen.WorkingArea.Height * heightPercentile

            ' CInt rounds to nearest, with halves going to the even number.
            Dim newBounds As New Rectangle(CInt(x), CInt(y), CInt(newWidth), CInt(newHeight))
            ' Bounds is assigned only when it differs, avoiding a redundant resize/move.
            If Not form.Bounds.Equals(newBounds) Then form.Bounds = newBounds

            ' This returns the bounds the form actually took, which may differ from newBounds if
            ' the form constrains its size.
            Return form.Bounds

        End Function

        ''' <summary>
        ''' Sets a form's bounds according to a specified layout.
        ''' </summary>
        <Extension()>
        Public Function SetPosition(form As Form, layout As Layouts, Optional screen As Screen = Nothing) As Rectangle

            If form Is Nothing OrElse form.IsDisposed Then Throw New InvalidOperationException("form is either null or disposed")

            Select Case layout
                Case Layouts.Fill
                    Return form.SetPosition(0.0F, 0.0F, 1.0F, 1.0F, screen)

                Case Layouts.LeftHalf_TopFull
                    Return form.SetPosition(0.0F, 0.0F, 0.5F, 1.0F, screen)

                Case Layouts.LeftHalf_TopHalf
                    Return form.SetPosition(0.0F, 0.0F, 0.5F, 0.5F, screen)

                Case Layouts.RightHalf_TopFull
                    Return form.SetPosition(0.5F, 0.0F, 0.5F, 1.0F, screen)

                Case Layouts.RightHalf_BottomHalf
                    Return form.SetPosition(0.5F, 0.5F, 0.5F, 0.5F, screen)

                ' Undefined layout values leave the form untouched and return Rectangle.Empty.
                Case Else
                    Return Rectangle.Empty
            End Select

        End Function

        ''' <summary>
        ''' Centers a form within its parent.
        ''' </summary>
        <Extension()>
        Public Sub CenterWithinParent(childForm As Form, parentForm As Form)

            If childForm Is Nothing OrElse childForm.IsDisposed Then
                Throw New ArgumentNullException(NameOf(childForm), $"{NameOf(childForm)} is null (Nothing in Visual Basic) or is disposed.")
            End If
            If parentForm Is Nothing OrElse parentForm.IsDisposed Then
                Throw New ArgumentNullException(NameOf(parentForm), $"{NameOf(parentForm)} is null (Nothing in Visual Basic) or is disposed.")
            End If

            ' Example: parent at Left=100, Width=800 and child Width=300 gives x = 100 + 400 - 150
            ' = 350.
            Dim x As Integer = CInt((parentForm.Left + (parentForm.Width / 2)) - (childForm.Width / 2))
            Dim y As Integer = CInt((parentForm.Top + (parentForm.Height / 2)) - (childForm.Height / 2))

            childForm.Location = New Point(x, y)

        End Sub

        ''' <summary>
        ''' Centers a form within the screen the form owns. 
        ''' Unless specified otherwise, the working area of the screen is utilized instead of its full bounds.
        ''' </summary>
        <Extension()>
        Public Sub CenterWithinScreen(form As Form, Optional ignoreWorkingArea As Boolean = False)

            If form Is Nothing OrElse form.IsDisposed Then
                Throw New ArgumentNullException(NameOf(form), $"{NameOf(form)} is null (Nothing in Visual Basic) or is disposed.")
            End If

            Dim screen As Screen = Screen.FromHandle(form.Handle)
            If screen Is Nothing Then screen = Screen.PrimaryScreen

            ' By default the working area is used, which excludes the taskbar.
            ' ignoreWorkingArea=True uses the full screen bounds instead.
            Dim referenceWidth As Integer = If(ignoreWorkingArea = False, screen.WorkingArea.Width, screen.Bounds.Width)
            Dim referenceHeight As Integer = If(ignoreWorkingArea = False, screen.WorkingArea.Height, screen.Bounds.Height)

            Dim x As Integer = CInt((referenceWidth / 2) - (form.Width / 2)) + If(ignoreWorkingArea = False, screen.WorkingArea.Left, screen.Bounds.Left)
            Dim y As Integer = CInt((referenceHeight / 2) - (form.Height / 2)) + If(ignoreWorkingArea = False, screen.WorkingArea.Top, screen.Bounds.Top)

            form.Location = New Point(x, y)

        End Sub

        <Extension()>
        Public Sub PinToDesktop(form As Form, Optional ignoreExceptions As Boolean = True)

            If form Is Nothing OrElse form.IsDisposed Then
                Throw New ArgumentNullException(NameOf(form), $"{NameOf(form)} is null (Nothing in Visual Basic) or is disposed.")
            End If
            If form.Handle.Equals(IntPtr.Zero) Then
                Throw New ArgumentNullException(NameOf(form.Handle), $"The {NameOf(form)}'s {NameOf(form.Handle)} property is zero.")
            End If

            ' The form is sent to the back of the z-order before it is reparented.
            form.SendToBack()
            Dim desktop As IntPtr = UnsafeNativeMethods.GetDesktopWindow

            If desktop.Equals(IntPtr.Zero) Then

                ' With the default ignoreExceptions=True, a missing desktop handle silently leaves
                ' the form unpinned.
                If ignoreExceptions = False Then
                    Throw New InvalidOperationException("A handle to the desktop's window couldn't be obtained.")
                End If
            Else
                UnsafeNativeMethods.SetParent(form.Handle, desktop)
            End If

        End Sub


        <Extension()>
        Public Sub UnpinFromDesktop(form As Form)

            If form Is Nothing Then
                Throw New ArgumentNullException(NameOf(form), $"{NameOf(form)} is null (Nothing in Visual Basic) or is disposed.")
            End If
            If form.Handle.Equals(IntPtr.Zero) Then
                Throw New ArgumentNullException(NameOf(form.Handle), $"The {NameOf(form)}'s {NameOf(form.Handle)} property is zero.")
            End If

            form.BringToFront()
            ' A null parent makes the desktop window the parent again in Win32 terms.
            UnsafeNativeMethods.SetParent(form.Handle, IntPtr.Zero)

        End Sub

        <Extension()>
        Public Sub PerformDrag(form As Form)

            If form Is Nothing OrElse form.IsDisposed Then
                Throw New ArgumentNullException(NameOf(form), $"{NameOf(form)} is null (Nothing in Visual Basic) or is disposed.")
            End If

            Const WM_NCLBUTTONDOWN As Integer = 161

            ' Mouse capture held by the clicked control is released first. The system then treats
            ' the sent non-client button-down as a press on the caption and starts its own move
            ' loop.
            UnsafeNativeMethods.ReleaseCapture()
            ' Intended for a MouseDown handler. SendMessage returns only after the user releases
            ' the button.
            UnsafeNativeMethods.SendMessage(form.Handle, WM_NCLBUTTONDOWN, htDragCaption, IntPtr.Zero)

        End Sub

#Region "Ui-Thread Thread Modifiers"

        ''' <summary>
        ''' Hit-test code for the caption area, sent as wParam with WM_NCLBUTTONDOWN.
        ''' </summary>
        Private htDragCaption As New IntPtr(2)

        ''' <summary>
        ''' Suspends drawing of the form and its child windows.
        ''' Make sure to use   <see cref="ResumeDrawing(Form)"/>   to resume drawing.
        ''' </summary>
        <Extension()>
        Public Sub SuspendDrawing(form As Form)

            If form Is Nothing OrElse form.IsDisposed Then Throw New InvalidOperationException($"{NameOf(form)} is either null or disposed.")

            ' Must be paired with ResumeDrawing, or the form stays unpainted.
            SetDrawingMode(form, False)
        End Sub

        ''' <summary>
        ''' Resumes drawing of the form and its child windows.
        ''' </summary>
        <Extension()>
        Public Sub ResumeDrawing(form As Form)

            If form Is Nothing OrElse form.IsDisposed Then Throw New InvalidOperationException($"{NameOf(form)} is either null or disposed.")

            SetDrawingMode(form, True)
        End Sub


        ''' <summary>
        ''' Asynchronously sets the form's Window State on the Ui thread.
        ''' </summary>
        <Extension()>
        Public Sub WindowStateAsync(form As Form, state As FormWindowState)
            If form Is Nothing OrElse form.IsDisposed Then Throw New InvalidOperationException($"{NameOf(form)} is either null or disposed.")
            ' The null/disposed check throws on the calling thread before anything is queued.
            UiThread_Perform(form, UiThreadActions.WindowState, state)
        End Sub

        ''' <summary>
        ''' Asynchronously sets the form's Location on the Ui thread.
        ''' </summary>
        <Extension()>
        Public Sub LocationAsync(form As Form, point As Point)
            If form Is Nothing OrElse form.IsDisposed Then Throw New InvalidOperationException($"{NameOf(form)} is either null or disposed")
            UiThread_Perform(form, UiThreadActions.Location, point)
        End Sub

        ''' <summary>
        ''' Asynchronously sets the form's Bounds on the Ui thread.
        ''' </summary>
        <Extension()>
        Public Sub BoundsAsync(form As Form, bounds As Rectangle)
            If form Is Nothing OrElse form.IsDisposed Then Throw New InvalidOperationException($"{NameOf(form)} is either null or disposed")
            UiThread_Perform(form, UiThreadActions.Bounds, bounds)
        End Sub

        ''' <summary>
        ''' Asynchronously sets the form's Opacity on the Ui thread.
        ''' </summary>
        <Extension()>
        Public Sub OpacityAsync(form As Form, opacity As Double)
            If form Is Nothing OrElse form.IsDisposed Then Throw New InvalidOperationException($"{NameOf(form)} is either null or disposed")
            UiThread_Perform(form, UiThreadActions.Opacity, opacity)
        End Sub

        ''' <summary>
        ''' Asynchronously closes the Form on the Ui thread.
        ''' <para>Specify Delay (in milliseconds) to delay the closing process.</para>
        ''' </summary>
        <Extension()>
        Public Sub CloseAsync(form As Form, Optional closeDelay As Double = 0)
            If form Is Nothing OrElse form.IsDisposed Then Throw New InvalidOperationException($"{NameOf(form)} is either null or disposed.")
            ' A zero or negative delay closes through UiThread_Perform straight away.
            If closeDelay > 0 Then
                SyncLock closeAsync_Lock
                    FormExtensions.closeAsync_Form = form
                    ' Only one delayed close can be pending. A new call overwrites the stored form and
                    ' assigns a new timer. Reassigning a WithEvents field detaches the old timer's
                    ' handler, so an earlier pending request never closes its form.
                    If tmrClose IsNot Nothing Then tmrClose.Dispose()
                    tmrClose = New Timers.Timer(closeDelay)
                    tmrClose.Start()
                End SyncLock
            Else
                UiThread_Perform(form, UiThreadActions.Close)
            End If

        End Sub

        Private WithEvents tmrClose As Timers.Timer
        Private closeAsync_Form As Form
        Private ReadOnly closeAsync_Lock As New Object

        Private Sub tmrClose_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles tmrClose.Elapsed

            ' Timers.Timer repeats by default. Disabling it first makes the close happen only once
            ' per request.
            Dim target As Form = Nothing
            SyncLock closeAsync_Lock
                Dim timer As Timers.Timer = DirectCast(sender, Timers.Timer)
                timer.Enabled = False
                timer.Dispose()
                If timer Is tmrClose Then target = closeAsync_Form
            End SyncLock

            ' The form may have been closed or disposed during the delay, so this is checked
            ' again. Elapsed runs on a thread-pool thread, so UiThread_Perform has to marshal the
            ' close.
            If target IsNot Nothing AndAlso Not target.IsDisposed Then UiThread_Perform(target, UiThreadActions.Close)

        End Sub

        <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Enum UiThreadActions
            WindowState
            Bounds
            Location
            Close
            Opacity
        End Enum
        Private Sub UiThread_Perform(form As Form, action As UiThreadActions, ParamArray parameters() As Object)

            If form Is Nothing OrElse form.IsDisposed Then Throw New ArgumentNullException(NameOf(form), $"{NameOf(form)} is either null (Nothing in Visual Basic) or disposed.")

            ' From another thread, the call is queued with BeginInvoke and returns without
            ' waiting. On the UI thread, the action runs synchronously here. The "Async" methods
            ' are therefore only asynchronous when called cross-thread.
            If form.InvokeRequired Then

                Dim d As New UiThread_PerformDelegate(AddressOf UiThread_Perform)
                ' The parameters array is wrapped as a single element so the delegate receives it
                ' unchanged as its third argument. The queued call re-enters this method on the UI
                ' thread.
                form.BeginInvoke(d, New Object() {form, action, parameters})
            Else

                ' Every action except Close reads parameters(0), so callers must pass exactly one
                ' value of the matching type. Close ignores parameters.
                Select Case action

                    Case UiThreadActions.WindowState
                        form.WindowState = CType(parameters(0), FormWindowState)

                    Case UiThreadActions.Location
                        form.Location = CType(parameters(0), Point)

                    Case UiThreadActions.Bounds
                        form.Bounds = CType(parameters(0), Rectangle)

                    Case UiThreadActions.Close
                        form.Close()

                    Case UiThreadActions.Opacity
                        form.Opacity = CType(parameters(0), Double)

                End Select

            End If


        End Sub
        Private Delegate Sub UiThread_PerformDelegate(form As Form, action As UiThreadActions, parameters() As Object)


#End Region

        <System.Diagnostics.DebuggerStepThrough()>
        <Extension()>
        Public Sub SnapToDesktop(m As Message, form As Form, snapDistance As Integer)

            ' Meant to be called from a WndProc override with the incoming message. Every other
            ' message returns at once, so the call is cheap to make for all messages.
            If m.Msg <> &H46 Then 'WM_WINDOWPOSCHANGING
                Exit Sub
            End If

            Dim wp As WINDOWPOS = CType(Marshal.PtrToStructure(m.LParam, GetType(WINDOWPOS)), WINDOWPOS)

            ' A pure z-order or show/hide change carries no new geometry, so there is nothing to
            ' snap.
            If (wp.flags And SWP.NoSize) <> 0 AndAlso (wp.flags And SWP.NoMove) <> 0 Then
                Exit Sub 'neither size nor position changes
            End If

            Dim sRect As Rectangle = Screen.FromControl(form).WorkingArea
            Dim osVerObj As OperatingSystem = Environment.OSVersion
            ' The offset and the one-pixel reserve apply only when the reported version is exactly
            ' 6.4. On any other version, offset and isTBReserve are 0 and edges snap exactly onto
            ' the working area.
            Dim weAreIn_Win7 As Boolean = osVerObj.Version.Major = 6 AndAlso osVerObj.Version.Minor = 4
            Dim offset As Integer = If(weAreIn_Win7, snapDistance, 0)
            Dim isTBReserve As Integer = If(offset > 0, 1, 0)

            Dim modified As Boolean = False

            ' Left is tested before right, so a window within range of both edges snaps left.
            ' Example with offset 0, working area X=0 and snapDistance 10: x=7 becomes 0.
            If Math.Abs(wp.x - sRect.X) <= snapDistance Then
                'TIP left edge
                wp.x = sRect.X - offset + isTBReserve
                modified = True
            ElseIf Math.Abs(wp.x + wp.cx - sRect.Right) <= snapDistance Then
                'TIP right edge
                wp.x = sRect.Right - wp.cx + offset - isTBReserve
                modified = True
            End If

            If Math.Abs(wp.y - sRect.Y) <= snapDistance Then
                'TIP top edge
                wp.y = sRect.Y
                modified = True
            ElseIf Math.Abs(wp.y + wp.cy - sRect.Bottom) <= snapDistance Then
                'TIP bottom edge
                wp.y = sRect.Bottom - wp.cy + offset - isTBReserve
                modified = True
            End If

            If modified Then
                ' The message is passed by value, but LParam points at the WINDOWPOS the system
                ' will read. Writing the edited copy back through that pointer is what makes the
                ' snap take effect. Nothing is written when no edge matched.
                Marshal.StructureToPtr(wp, m.LParam, True)
            End If

        End Sub

    End Module

End Namespace
