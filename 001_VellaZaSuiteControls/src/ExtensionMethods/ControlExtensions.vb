#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

#End Region

Namespace ExtensionMethods

''' <summary>
''' Contains extension methods for <see cref="Control"/>.
''' </summary>
Public Module ControlExtensions

#Region " Public Extension Methods "

    ''' <summary>  
    ''' Suspends the painting of the control until the <see cref="ResumeDrawing(Controls.Control)"/> method is called.
    ''' </summary>
    ''' <param name="control">The control.</param>
    ''' <remarks>
    ''' Between calls of the methods <see cref="SuspendDrawing(Controls.Control)"/> and <see cref="ResumeDrawing(Controls.Control)"/>,
    ''' disables the drawing of the control and when <see cref="ResumeDrawing(Controls.Control)"/> is called,
    ''' enables the drawing of the control and redraws it.
    ''' </remarks>
    <Extension> _
    Public Sub SuspendDrawing(control As Control)
        ' False switches drawing off. Each call needs a matching ResumeDrawing to turn drawing
        ' back on.
        Common.General.SetDrawingMode(control, False)
    End Sub

    ''' <summary>  
    ''' Resume painting of the control.
    ''' </summary>
    ''' <param name="control">The control.</param>
    ''' <remarks>
    ''' Between calls of the methods <see cref="SuspendDrawing(Controls.Control)"/> and <see cref="ResumeDrawing(Controls.Control)"/>,
    ''' disables the drawing of the control and when <see cref="ResumeDrawing(Controls.Control)"/> is called,
    ''' enables the drawing of the control and redraws it.
    ''' </remarks>
    <Extension> _
    Public Sub ResumeDrawing(control As Control)
        Common.General.SetDrawingMode(control, True)
    End Sub

    ''' <summary>
    ''' Returns the relative path of this control.
    ''' </summary>
    ''' <example>
    ''' <code>
    ''' ' Initialize the node's full path.
    ''' Dim fullPath as String = Me.GetFullPath()
    ''' </code>
    ''' </example>
    ''' <param name="ctrl">The control.</param>
    ''' <returns>The <see cref="Control" /> relative path.</returns>
    <Extension()>
    Public Function GetFullPath(ByVal ctrl As Control) As String
        Dim names As New List(Of String)
        ' Names are collected from this control up to its top-level parent, then reversed so the
        ' outermost name comes first. For a form MainForm holding a panel pnlTop holding a button
        ' btnOk, the result is "MainForm.pnlTop.btnOk".
        doGetFullPath(ctrl, names)
        names.Reverse()
        Dim fullpath As String = String.Empty
        For Each name As String In names
            fullpath &= String.Format("{0}.", name)
        Next
        ' This drops the trailing dot. When no control in the chain has a name, the string is
        ' empty and is returned as it is.
        If fullpath.Length = 0 Then Return fullpath
        Return fullpath.Substring(0, fullpath.Length - 1)
    End Function

    ''' <summary>
    ''' Does the recursive work for <see cref="GetFullPath(Windows.Forms.Control)" />.
    ''' </summary>
    ''' <param name="ctrl">The control.</param>
    ''' <param name="names">[Optional] The names collection.</param>
    ''' <returns>The <see cref="Control" />.</returns>
    Private Function doGetFullPath(ByVal ctrl As Control, Optional ByRef names As List(Of String) = Nothing) As Control
        ' names must not be Nothing despite the Optional default. Unnamed controls are skipped,
        ' and a name already collected is not added again, so a repeated name along the chain
        ' appears once.
        If Not names.Contains(ctrl.Name) AndAlso ctrl.Name.IsNotEmpty Then
            names.Add(ctrl.Name)
        End If

        ' The recursive call walks the rest of the parent chain and returns Nothing, so this loop
        ' body runs at most once per level.
        Do While ctrl IsNot Nothing AndAlso ctrl.Parent IsNot Nothing
            ctrl = doGetFullPath(ctrl.Parent, names)
        Loop

        ' This always returns Nothing, which ends the caller's loop.
        Return Nothing
    End Function

    ''' <summary>  
    ''' Sets the value in a thread-safe way, whether via <c>BeginInvoke</c> or directly
    ''' depending on when this method is called.
    ''' </summary>
    ''' <param name="ctrl">
    ''' The windows control.
    ''' </param>
    ''' <param name="enabled">
    ''' The new value.
    ''' </param>
    <Extension()> _
    Public Sub EnabledAsync(ByVal ctrl As Control,
                       ByVal enabled As Boolean)
        If ctrl.InvokeRequired Then
            Dim d As New EnabledAsyncDelegate(AddressOf EnabledAsync)
            ' BeginInvoke returns at once, and the delegate calls this method again on the
            ' control's thread, where InvokeRequired is False. The argument array must follow the
            ' delegate's order: the control, then the value.
            ctrl.BeginInvoke(d, New Object() {ctrl, enabled})
        Else
            ' With no window handle InvokeRequired is False, so the property is set on the calling
            ' thread.
            ctrl.Enabled = enabled
        End If
    End Sub

    ''' <summary>  
    ''' Sets the value in a thread-safe way, whether via <c>BeginInvoke</c> or directly
    ''' depending on when this method is called.
    ''' </summary>
    ''' <param name="ctrl">
    ''' The windows control.
    ''' </param>
    ''' <param name="text">
    ''' The new value.
    ''' </param>
    <Extension()> _
    Public Sub TextAsync(ByVal ctrl As Control,
                         ByVal text As String)
        If ctrl.InvokeRequired Then
            Dim d As New TextAsyncDelegate(AddressOf TextAsync)
            ' As in EnabledAsync, the text is posted and applied later on the control's thread.
            ctrl.BeginInvoke(d, New Object() {ctrl, text})
        Else
            ctrl.Text = text
        End If
    End Sub

#End Region

#Region " Delegates "

    ''' <summary>
    ''' These signatures must match EnabledAsync and TextAsync so that AddressOf can bind to them.
    ''' </summary>
    Private Delegate Sub EnabledAsyncDelegate(ByVal ctrl As Control,
                                              ByVal enabled As Boolean)

    Private Delegate Sub TextAsyncDelegate(ByVal ctrl As Control,
                                           ByVal text As String)

#End Region

End Module

End Namespace
