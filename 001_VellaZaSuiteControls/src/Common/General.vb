Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Common

    Public Class General

        ''' <summary>
        ''' Defines the style of border to be draw as a PushButton.
        ''' </summary>
        <XmlType("General.BorderStyles")> _
        <EditorBrowsable(EditorBrowsableState.Advanced)> _
        Public Enum BorderStyles
            None = 0
            ''' <summary>
            ''' DrawBorder draws only for Flat. None skips drawing entirely.
            ''' </summary>
            Flat = 1
        End Enum

#Region "Control Position"
        ''' <summary>
        ''' Used to move a control, such as a panel, into another container without
        ''' that control moving from its current visible location to a new location.
        ''' Use to easily put a panel into a TabPage or other container.
        ''' </summary>
        ''' <param name="control">The control you want to move.</param>
        ''' <param name="container">The container (such as a Panel or TabPage) that the control will be moved into.</param>
        ''' <example>
        ''' Common.General.RepositionControl(PanelDetails, TabFilmNegative)
        ''' </example>
        Public Shared Sub RepositionControl(ByVal control As System.Windows.Forms.Control, _
            ByVal container As System.Windows.Forms.Control)

            If control Is Nothing Then Throw New ArgumentException("Control is null (Nothing in Visual Basic).", "control")
            If container Is Nothing Then Throw New ArgumentException("Container is null (Nothing in Visual Basic).", "container")

            control.Parent = container
            ' Setting Parent leaves Location unchanged, so Left and Top are still in the old
            ' parent's coordinates here. This assumes the control and the container share that
            ' parent. Example: control at (120, 80) and container at (100, 50) give a new Location
            ' of (20, 30), the same spot on screen.
            control.Location = New System.Drawing.Point(control.Left - container.Left, control.Top - container.Top)

        End Sub
#End Region

#Region "Integer Textbox"
        ''' <summary>
        ''' Accepts only integers and control keys (such as backspace, etc...) 
        ''' while suppressing (denying) all other keystroaks.
        ''' Place inside the KeyDown handler of the textbox of choice.
        ''' </summary>
        ''' <example>
        ''' Private Sub TextBoxYearPurchased_KeyDown(sender As System.Object, _
        '''     e As System.Windows.Forms.KeyEventArgs) _
        '''     Handles TextBoxYearPurchased.KeyDown
        '''         Common.General.IntegersOnly(e)
        ''' End Sub
        ''' </example>
        Public Shared Sub IntegersOnly(ByRef e As System.Windows.Forms.KeyEventArgs)
            'Disable non-numeric keys
            If e Is Nothing Then Throw New ArgumentException("e is null (Nothing in Visual Basic).", "e")
            Select Case e.KeyCode
                ' KeyCode carries no modifiers, so a digit key is accepted whatever Shift state is
                ' held.
                Case Keys.NumPad0 To Keys.NumPad9, Keys.D0 To Keys.D9
                    ' Setting SuppressKeyPress also sets Handled to the same value, so False here
                    ' clears Handled as well.
                    e.SuppressKeyPress = False
                Case Keys.Delete, Keys.Back, Keys.Escape, Keys.Left, Keys.Right, _
                    Keys.Up, Keys.Down, Keys.Home, Keys.End
                    e.SuppressKeyPress = False
                Case Else
                    ' Every other key is rejected, including letter keys pressed with Ctrl.
                    e.SuppressKeyPress = True
            End Select
        End Sub
#End Region

#Region "Prevent erasure with drawing"
        ''' <summary>
        ''' Suspends form drawing until set again. Eliminates flashes when used correctly. 
        ''' </summary>
        ''' <param name="form">Form object to pause / resume drawing.</param>
        ''' <param name="enableRedrawing">Set to True to enable drawing.</param>
        ''' <remarks>Works only on a Form object. Also see SetDrawingMode.</remarks>
        Public Shared Sub SetDrawingMode(ByVal form As System.Windows.Forms.Form, _
                                  ByVal enableRedrawing As Boolean)
            ' Unlike the Control overload, this has no null check and no thread marshalling, so it
            ' must be called on the form's UI thread.
            Utility.Win32.User32.UnsafeNativeMethods.SendMessage _
                (form.Handle, Utility.Win32.User32.NativeMethods.WM_SETREDRAW, enableRedrawing, IntPtr.Zero)

            ' Re-enabling with WM_SETREDRAW does not repaint by itself, so Refresh shows whatever
            ' changed while drawing was off.
            If enableRedrawing Then form.Refresh()
        End Sub

        ''' <summary>
        ''' Suspends form drawing until set again. Eliminates flashes when used correctly. 
        ''' Commonly like this:
        ''' Common.General.SetDrawingMode(Me.Panel1,False)
        ''' Common.General.SetDrawingMode(Me.Panel1,True)
        ''' </summary>
        ''' <param name="control">Control object to pause / resume drawing.</param>
        ''' <param name="enableRedrawing">Set to True to enable drawing.</param>
        Public Shared Sub SetDrawingMode(ByVal control As System.Windows.Forms.Control, _
                                  ByVal enableRedrawing As Boolean)

            ' Null or disposed controls are ignored silently instead of throwing.
            If Not control Is Nothing AndAlso Not control.IsDisposed Then
                If control.InvokeRequired Then
                    ' The delegate's signature matches only the Control overload, so AddressOf
                    ' binds to this method rather than the Form overload.
                    Dim d As New SetDrawingModeDelegate(AddressOf SetDrawingMode)
                    ' BeginInvoke returns at once. The redraw state changes later on the UI
                    ' thread, in the order the calls were queued.
                    control.BeginInvoke(d, New Object() {control, enableRedrawing})
                Else : Utility.Win32.User32.UnsafeNativeMethods.SendMessage _
                    (control.Handle, Utility.Win32.User32.NativeMethods.WM_SETREDRAW, enableRedrawing, IntPtr.Zero)

                    If enableRedrawing Then control.Refresh()
                End If
            End If
        End Sub

        Private Delegate Sub SetDrawingModeDelegate(ByVal control As System.Windows.Forms.Control, _
                                            ByVal enableRedrawing As Boolean)
#End Region

#Region "DrawBorder"
        <Flags()> _
        <XmlType("Controls.Common.General.Sides")> _
        <EditorBrowsable(EditorBrowsableState.Advanced)> _
        Public Enum Sides
            None = 0
            Top = 1
            Bottom = 2
            Left = 4
            Right = 8
            ''' <summary>
            ''' All is 1 + 2 + 4 + 8, the four sides combined.
            ''' </summary>
            All = 15
        End Enum ' Sides

        Public Shared Sub DrawBorder(ByVal gfx As System.Drawing.Graphics, _
            ByVal borderStyle As BorderStyles, _
            ByVal sides As Sides, _
            ByVal color As System.Drawing.Color)

            If borderStyle <> BorderStyles.None Then
                Using p As New System.Drawing.Pen(color)
                    ' A border is drawn only when all four sides are requested. Any partial
                    ' combination draws nothing.
                    If sides = General.Sides.All Then
                        Select Case borderStyle
                            Case BorderStyles.Flat
                                ' A one-pixel DrawRectangle puts the right and bottom edges at x +
                                ' width and y + height. Subtracting 1 keeps them inside the clip,
                                ' so a 100-wide clip draws edges at 0 and 99.
                                gfx.DrawRectangle(p, _
                                    gfx.VisibleClipBounds.Left, _
                                    gfx.VisibleClipBounds.Top, _
                                    gfx.VisibleClipBounds.Width - 1, _
                                    gfx.VisibleClipBounds.Height - 1)
                        End Select
                    End If
                End Using
            End If
        End Sub
#End Region

#Region "MousePan"

        ''' <summary>
        ''' The list is created on the first registration and reset to Nothing when the last entry
        ''' is removed. It is shared by every form and has no locking, so use it only from the UI
        ''' thread.
        ''' </summary>
        Private Shared Property MousePanEntries As List(Of MousePanEntry)

#Region "Public Methods"
        ''' <summary>
        ''' Enables mouse panning to allow click, drag, and scroll within a container such as a PictureBox.
        ''' Also supports multiple containers to scroll in unison.
        ''' </summary>
        ''' <param name="control">The Control to add mouse panning to</param>
        ''' <param name="linkedControl">The Control to scroll in unison with the first control</param>
        Public Shared Sub AddMousePanSupport(ByVal control As System.Windows.Forms.Control, Optional ByVal linkedControl As System.Windows.Forms.Control = Nothing)
            'Param checking
            If (control.Parent Is Nothing) Then
                ' Only the presence of a parent is checked here. The parent is cast to
                ' ScrollableControl on the first drag, so a parent of another type fails at that
                ' point.
                Throw New ArgumentException("The specified Control must have a parent that has an AutoScroll property.", "control")
            End If
            If (Not linkedControl Is Nothing AndAlso linkedControl.Parent Is Nothing) Then
                Throw New ArgumentException("The specified linkedControl must have a parent that has an AutoScroll property.", "control")
            End If

            If (MousePanEntries Is Nothing) Then
                MousePanEntries = New List(Of MousePanEntry)
            End If

            ' A second call for a registered control is ignored, including any new linkedControl
            ' it passes.
            If (GetMousePanEntry(control) Is Nothing) Then
                ' The parent is captured now. Moving the control to another container later does
                ' not update the entry.
                Dim entry As New MousePanEntry(control, linkedControl)
                AddHandler entry.Control.MouseDown, AddressOf MousePan_MouseDown
                AddHandler entry.Control.MouseMove, AddressOf MousePan_MouseMove
                AddHandler entry.Control.MouseUp, AddressOf MousePan_MouseUp
                MousePanEntries.Add(entry)
            End If
        End Sub

        ''' <summary>
        ''' Removes the MousePan support for the given control
        ''' </summary>
        ''' <param name="control">The Control to remove support from.</param>	
        Public Shared Sub RemoveMousePanSupport(ByVal control As System.Windows.Forms.Control)
            Dim entry As MousePanEntry = GetMousePanEntry(control)
            If (Not entry Is Nothing) Then
                RemoveHandler entry.Control.MouseDown, AddressOf MousePan_MouseDown
                RemoveHandler entry.Control.MouseMove, AddressOf MousePan_MouseMove
                RemoveHandler entry.Control.MouseUp, AddressOf MousePan_MouseUp

                MousePanEntries.Remove(entry)
                entry.Dispose()
                entry = Nothing

                ' GetMousePanEntry treats a Nothing list as having no entries, so dropping the
                ' empty list is harmless.
                If (MousePanEntries.Count = 0) Then
                    MousePanEntries = Nothing
                End If
            End If
        End Sub
#End Region

#Region "Event Handlers"

        ''' <summary>
        ''' Handles the MouseDown event for all the controls that are currently registered for MouseScrolling and starts the MouseScrolling.
        ''' </summary>
        ''' <param name="sender">The Control that fired the event.</param>
        ''' <param name="e">Additional information about the event.</param>	
        Private Shared Sub MousePan_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Only the left button starts a pan.
            If e.Button = MouseButtons.Left Then
                Dim entry As MousePanEntry = GetMousePanEntry(CType(sender, Control))
                If Not entry Is Nothing Then
                    entry.IsMouseDown = True
                    ' The start point is in the control's client coordinates and stays fixed for
                    ' the whole drag.
                    entry.MouseStartPoint = New Point(e.X, e.Y)
                    MousePan_SetCursor(entry)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Handles the MouseMove event for all the controls that are currently registered for MouseScrolling and proccesses the MouseScrolling.
        ''' </summary>
        ''' <param name="sender">The Control that fired the event.</param>
        ''' <param name="e">Additional information about the event.</param>		
        Private Shared Sub MousePan_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim p As MousePanEntry = GetMousePanEntry(CType(sender, Control))
            If p IsNot Nothing AndAlso p.IsMouseDown Then
                ' The AutoScrollPosition getter returns negative offsets, but the setter takes
                ' positive ones, so subtracting the current value gives the absolute position to
                ' set. Example: scrolled 50 right (X = -50), drag from 200 to 180 gives 200 - 180
                ' + 50 = 70, moving the view 20 further.
                Dim newXScrollPos As Integer = p.MouseStartPoint.X - e.X - DirectCast(p.Parent, ScrollableControl).AutoScrollPosition.X
                Dim newYScrollPos As Integer = p.MouseStartPoint.Y - e.Y - DirectCast(p.Parent, ScrollableControl).AutoScrollPosition.Y
                DirectCast(p.Parent, ScrollableControl).AutoScrollPosition = New Point(newXScrollPos, newYScrollPos)

                ' LinkedParent holds the linked control itself, not its parent, which is why its
                ' Parent is the one scrolled.
                If p.LinkedParent IsNot Nothing Then
                    ' The linked container gets the same absolute position, not the same delta, so
                    ' both stay in step only while their scroll ranges match.
                    DirectCast(p.LinkedParent.Parent, ScrollableControl).AutoScrollPosition = New Point(newXScrollPos, newYScrollPos)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Handles the MouseUp event for all the controls that are currently registered for MouseScrolling and stops the MouseScrolling.
        ''' </summary>
        ''' <param name="sender">The Control that fired the event.</param>
        ''' <param name="e">Additional information about the event.</param>		
        Private Shared Sub MousePan_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim entry As MousePanEntry = GetMousePanEntry(CType(sender, Control))
            If Not entry Is Nothing Then
                ' Any button's release ends the pan, not only the left one.
                entry.IsMouseDown = False
                MousePan_SetCursor(entry)
            End If
        End Sub
#End Region

#Region "Private Helper Methods"
        ''' <summary>
        ''' Returns the MousePanEntry for the given control or Nothing if it isn't registered.
        ''' </summary>
        ''' <param name="control">The control to check for.</param>
        ''' <returns>The MousePanEntry for the given control or Nothing if it isn't registered.</returns>
        Private Shared Function GetMousePanEntry(ByVal control As System.Windows.Forms.Control) As MousePanEntry
            If MousePanEntries IsNot Nothing Then
                For Each item As MousePanEntry In MousePanEntries
                    ' Entries are matched by reference, so each registered control has at most one
                    ' entry.
                    If item.Control Is control Then
                        Return item
                    End If
                Next
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Sets the appropriate cursor for the given MousePanEntry
        ''' </summary>
        ''' <param name="entry">The MousePanEntry</param>
        Private Shared Sub MousePan_SetCursor(ByVal entry As MousePanEntry)
            If entry.IsMouseDown Then
                ' The cursor is set on the parent container, not on the panned control.
                entry.Parent.Cursor = Cursors.SizeAll
            Else
                entry.Parent.Cursor = Cursors.Default
            End If
        End Sub
#End Region

#Region "Private Classes"
        <EditorBrowsable(EditorBrowsableState.Advanced)> _
        Private Class MousePanEntry
            Implements IDisposable

            Public Property Control As System.Windows.Forms.Control
                Get
                    Return _Control
                End Get
                Set
                    _Control = Value
                End Set
            End Property
            Private _Control As System.Windows.Forms.Control

            Public Property Parent As System.Windows.Forms.Control
                Get
                    Return _Parent
                End Get
                Set
                    _Parent = Value
                End Set
            End Property
            Private _Parent As System.Windows.Forms.Control

            Public Property LinkedParent As System.Windows.Forms.Control
                Get
                    Return _LinkedParent
                End Get
                Set
                    _LinkedParent = Value
                End Set
            End Property
            Private _LinkedParent As System.Windows.Forms.Control

            Public Property IsMouseDown As Boolean
                Get
                    Return _IsMouseDown
                End Get
                Set
                    _IsMouseDown = Value
                End Set
            End Property
            Private _IsMouseDown As Boolean

            Public Property MouseStartPoint As Point
                Get
                    Return _MouseStartPoint
                End Get
                Set
                    _MouseStartPoint = Value
                End Set
            End Property
            Private _MouseStartPoint As Point

            Public Sub New(ByVal ctrl As System.Windows.Forms.Control, Optional ByVal linkedControl As System.Windows.Forms.Control = Nothing)
                Me.Control = ctrl
                Me.Parent = ctrl.Parent
                Me.LinkedParent = linkedControl
            End Sub

            Private disposedValue As Boolean ' To detect redundant calls

            ' IDisposable
            Protected Overridable Sub Dispose(disposing As Boolean)
                ' Repeated Dispose calls clear the references only once.
                If Not Me.disposedValue Then
                    If disposing Then
                        Me.Control = Nothing
                        Me.Parent = Nothing
                        Me.LinkedParent = Nothing
                    End If
                End If
                Me.disposedValue = True
            End Sub

#Region " IDisposable Support "
            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
#End Region

        End Class
#End Region

#End Region

#Region "Margin"
        ''' <summary>
        ''' Represents margins of a control.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Advanced)> _
        Public Class Margin
            Public Property Left As Integer
            Public Property Right As Integer
            Public Property Top As Integer
            Public Property Bottom As Integer

            ''' <summary>
            ''' Sets the margin size with left, right, top, and bottom. 
            ''' </summary>
            Public Sub New(ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer)
                ' Argument order is left, right, top, bottom, which differs from the Windows Forms
                ' Padding order of left, top, right, bottom.
                Me.Left = left
                Me.Right = right
                Me.Top = top
                Me.Bottom = bottom
            End Sub

            ''' <summary>
            ''' Sets the margin size with right and bottom
            ''' </summary>
            Public Sub New(ByVal right As Integer, ByVal bottom As Integer)
                ' Left and Top stay at 0 with this constructor.
                Me.Right = right
                Me.Bottom = bottom
            End Sub

            ''' <summary>
            ''' Sets the margin size with same value for all: left, right, top, and bottom.
            ''' </summary>
            Public Sub New(ByVal all As Integer)
                Me.Left = all
                Me.Right = all
                Me.Top = all
                Me.Bottom = all
            End Sub

            ''' <summary>
            ''' Default constructor.
            ''' </summary>
            Public Sub New()
                'Nothing to do.
            End Sub

            ''' <summary>
            ''' Gets a value indicating whether the margin is an empty margin
            ''' </summary>
            ''' <remarks>A margin is considered empty if all four sides are zero.</remarks>
            Public ReadOnly Property IsEmpty() As Boolean
                Get
                    ' Negative sides make the margin non-empty, just as positive ones do.
                    Return (Me.Left = 0 AndAlso Me.Right = 0 AndAlso Me.Top = 0 AndAlso Me.Bottom = 0)
                End Get
            End Property

            ''' <summary>
            ''' Inflates the margin with the specified int value.
            ''' </summary>
            ''' <param name="size">The margin size to inflate.</param>
            Public Sub Inflate(ByVal size As Integer)
                ' A negative size shrinks the margin, the same as Deflate.
                Left += size
                Right += size
                Top += size
                Bottom += size
            End Sub

            ''' <summary>
            ''' Deflates the margin with the specified int value.
            ''' </summary>
            ''' <param name="size">The margin size to deflate.</param>
            Public Sub Deflate(ByVal size As Integer)
                ' Nothing stops a side from going below zero.
                Left -= size
                Right -= size
                Top -= size
                Bottom -= size
            End Sub

            ''' <summary>
            ''' Empty margin.
            ''' </summary>
            Public Shared Function [Empty]() As Margin
                ' A new instance is returned on each call, so changing one result through Inflate
                ' or Deflate does not affect others.
                Return New Margin()
            End Function

            ''' <summary>
            ''' Returns a [Top: {0}, Right: {1}, Bottom: {2}, Left: {3}] string representation of this margin.
            ''' </summary>
            Public Overrides Function ToString() As String
                ' Sides are listed top, right, bottom, left, which is not the constructor's order.
                Return "Top: " & Me.Top.ToString & ", " & _
                    "Right: " & Me.Right.ToString & ", " & _
                    "Bottom: " & Me.Bottom.ToString & ", " & _
                    "Left: " & Me.Left.ToString
            End Function
        End Class
#End Region

    End Class
End Namespace
