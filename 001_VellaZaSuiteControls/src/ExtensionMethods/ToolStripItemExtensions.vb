Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module ToolStripItemExtensions

        ''' <summary>
        ''' The delegate wraps a lambda that captures item and visible, so it takes no arguments.
        ''' </summary>
        Private Delegate Sub VisibleAsyncDelegate()

        ''' <summary>Sets the Visible value of the ToolStripItem from a different thread, safely.</summary>
        ''' <param name="item">The ToolStripItem to set the Visible property of</param>
        ''' <param name="visible">The value that the ToolStripItem's Visible property should be set to</param>
        ''' <param name="parentToolStrip">The parent ToolStrip. If the item's Parent property is not reachable (ex. dropped down ToolStripMenuItem), you must 
        ''' pass in the parent reference.</param>
        ''' <exception cref="ArgumentNullException">Thrown when either this or parentToolStrip is null or disposed</exception>
        <Extension>
        Public Sub VisibleAsync(
            item As System.Windows.Forms.ToolStripItem,
            visible As Boolean,
            Optional parentToolStrip As System.Windows.Forms.ToolStrip = Nothing)

            If item Is Nothing OrElse item.IsDisposed Then Throw New ArgumentNullException("item", String.Format("{0} is null or disposed.", "item"))

            ' A dropped-down menu item may have no reachable parent; in that case the caller must
            ' supply parentToolStrip.
            If parentToolStrip Is Nothing Then parentToolStrip = item.GetCurrentParent()
            If parentToolStrip Is Nothing OrElse parentToolStrip.IsDisposed Then Throw New ArgumentNullException(
                "item.Parent",
                String.Format("Parent ToolStrip is null or disposed. Pass in the parent ToolStrip using the {0} parameter.", "parentToolStrip"))

            ' Unlike the ListView helpers, Invoke blocks the calling thread until the UI thread
            ' has applied Visible. If the UI thread is waiting on this caller, neither proceeds.
            If parentToolStrip.InvokeRequired Then
                parentToolStrip.Invoke(
                New VisibleAsyncDelegate(
                    Sub()
                        item.Visible = visible
                    End Sub
                ))
            Else
                item.Visible = visible
            End If

        End Sub

    End Module

End Namespace
