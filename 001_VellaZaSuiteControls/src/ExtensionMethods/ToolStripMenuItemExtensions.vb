Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module ToolStripMenuItemExtensions

        ''' <summary>
        ''' Enables or disables all children of this ToolStripMenuItem (including children of children).
        ''' </summary>
        ''' <param name="toolStripMenuItem">ToolStripMenuItem</param>
        ''' <param name="enable">Enable or disable the children</param>
        <Extension>
        Public Sub EnableChildren(
            toolStripMenuItem As System.Windows.Forms.ToolStripMenuItem,
            enable As Boolean)

            ' Nothing, or an item with no drop-down items, returns without doing anything.
            If toolStripMenuItem Is Nothing OrElse
                toolStripMenuItem.DropDownItems.Count = 0 Then Exit Sub

            For Each toolStripItem As System.Windows.Forms.ToolStripItem In toolStripMenuItem.DropDownItems
                ' Only ToolStripMenuItem children are touched; separators and other item types
                ' keep their state.
                If TypeOf toolStripItem Is System.Windows.Forms.ToolStripMenuItem Then
                    ' A child that has children of its own is recursed into but is not changed
                    ' itself. Only leaf menu items receive the new Enabled value.
                    If DirectCast(toolStripItem, System.Windows.Forms.ToolStripMenuItem).DropDownItems.Count > 0 Then
                        EnableChildren(DirectCast(toolStripItem, System.Windows.Forms.ToolStripMenuItem), enable)
                    Else
                        toolStripItem.Enabled = enable
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Sets all children Checked property of this ToolStripMenuItem (Do not recurse; Children only).
        ''' </summary>
        ''' <param name="toolStripMenuItem">ToolStripMenuItem</param>
        ''' <param name="checked">Set the Checked property of the ToolStripMenuItem's children to ?</param>
        ''' <param name="ignoreItems">A params of ToolStripMenuItems to ignore</param>
        ''' <exception cref="ArgumentNullException">Thrown when toolStripMenuItem is either null (Nothing in VB.NET).</exception>
        ''' <exception cref="InvalidOperationException">Thrown when toolStripMenuItem has already been disposed.</exception>
        <Extension>
        Public Function CheckmarkChildren(
            toolStripMenuItem As System.Windows.Forms.ToolStripMenuItem,
            checked As Boolean,
            ParamArray ignoreItems As System.Windows.Forms.ToolStripMenuItem()) As List(Of System.Windows.Forms.ToolStripMenuItem)

            ' Nothing and disposed items throw. An item without drop-down items returns Nothing,
            ' not an empty list, so callers must check for Nothing.
            If toolStripMenuItem Is Nothing Then
                Throw New ArgumentNullException("toolStripMenuItem", String.Format("{0} is null (Nothing in Visual Basic).", "toolStripMenuItem"))
            ElseIf toolStripMenuItem.IsDisposed Then
                Throw New InvalidOperationException(String.Format("{0} has already been disposed.", "toolStripMenuItem"))
            ElseIf toolStripMenuItem.DropDownItems.Count = 0 Then
                Return Nothing
            End If

            Dim result As New List(Of System.Windows.Forms.ToolStripMenuItem)
            Dim skip As Boolean
            ' Only direct children are changed, with no recursion. Children that are not menu
            ' items are neither changed nor returned.
            For Each toolStripItem As System.Windows.Forms.ToolStripItem In toolStripMenuItem.DropDownItems
                If TypeOf toolStripItem Is System.Windows.Forms.ToolStripMenuItem Then
                    ' Ignored items are matched by reference. Calling with no extra arguments
                    ' gives an empty array, so nothing is skipped.
                    For Each item As System.Windows.Forms.ToolStripMenuItem In ignoreItems
                        If toolStripItem Is item Then
                            skip = True
                            Exit For
                        End If
                    Next
                    If skip Then
                        ' The flag is reset each time, so the next child is judged on its own.
                        skip = False
                    Else
                        Dim mi As System.Windows.Forms.ToolStripMenuItem = DirectCast(toolStripItem, System.Windows.Forms.ToolStripMenuItem)
                        mi.Checked = checked
                        ' The result holds only the children actually changed, in drop-down order.
                        result.Add(mi)
                    End If
                End If
            Next

            Return result

        End Function

        ''' <summary>
        ''' Sets all children Checked property of this ToolStripMenuItem (Do not recurse; Children only).
        ''' </summary>
        ''' <param name="toolStripMenuItem">ToolStripMenuItem</param>
        ''' <param name="checked">Set the Checked property of the ToolStripMenuItem's children to ?</param>
        ''' <param name="ignoreItems">A List of ToolStripMenuItems to ignore</param>
        ''' <exception cref="ArgumentNullException">Thrown when toolStripMenuItem is either null (Nothing in VB.NET).</exception>
        ''' <exception cref="InvalidOperationException">Thrown when toolStripMenuItem has already been disposed.</exception>
        <Extension>
        Public Function CheckmarkChildren(
            toolStripMenuItem As System.Windows.Forms.ToolStripMenuItem,
            checked As Boolean,
            Optional ignoreItems As List(Of System.Windows.Forms.ToolStripMenuItem) = Nothing) As List(Of System.Windows.Forms.ToolStripMenuItem)

            ' The same rules apply as in the ParamArray overload: it throws for Nothing or
            ' disposed, and returns Nothing when there are no children.
            If toolStripMenuItem Is Nothing Then
                Throw New ArgumentNullException("toolStripMenuItem", String.Format("{0} is null (Nothing in Visual Basic).", "toolStripMenuItem"))
            ElseIf toolStripMenuItem.IsDisposed Then
                Throw New InvalidOperationException(String.Format("{0} has already been disposed.", "toolStripMenuItem"))
            ElseIf toolStripMenuItem.DropDownItems.Count = 0 Then
                Return Nothing
            End If

            Dim result As New List(Of System.Windows.Forms.ToolStripMenuItem)
            Dim skip As Boolean
            For Each toolStripItem As System.Windows.Forms.ToolStripItem In toolStripMenuItem.DropDownItems
                If TypeOf toolStripItem Is System.Windows.Forms.ToolStripMenuItem Then
                    ' A Nothing list means no child is skipped.
                    If ignoreItems IsNot Nothing Then
                        For Each item As System.Windows.Forms.ToolStripMenuItem In ignoreItems
                            If toolStripItem Is item Then
                                skip = True
                                Exit For
                            End If
                        Next
                    End If
                    If skip Then
                        skip = False
                    Else
                        Dim mi As System.Windows.Forms.ToolStripMenuItem = DirectCast(toolStripItem, System.Windows.Forms.ToolStripMenuItem)
                        mi.Checked = checked
                        result.Add(mi)
                    End If
                End If
            Next

            Return result

        End Function

    End Module

End Namespace
