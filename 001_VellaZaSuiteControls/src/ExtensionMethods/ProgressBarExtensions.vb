' Sets a progress bar's native display state by sending a window message that carries the state's
' integer value as its wParam.
Imports System.Runtime.CompilerServices

Namespace ExtensionMethods

    <Extension>
    Public Module ProgressBarExtensions

        Public Enum States
            Normal = &H1
            [Error] = &H2
            Pause = &H3
        End Enum

        Private Delegate Sub SetStateDelegate(progressBar As System.Windows.Forms.ProgressBar, state As States)

        ''' <summary>
        ''' Does nothing below Vista. From another thread it re-enters itself on the UI thread
        ''' through BeginInvoke, so it returns before the state is applied.
        ''' </summary>
        <Extension>
        Public Sub SetState(progressBar As System.Windows.Forms.ProgressBar, state As States)

            If Not Utility.OperatingSystem.IsWindowsVistaOrAbove Then Exit Sub

            If progressBar.InvokeRequired Then
                Dim d As New SetStateDelegate(AddressOf SetState)
                progressBar.BeginInvoke(d, New Object() {progressBar, state})
            Else
                Utility.Win32.User32.UnsafeNativeMethods.SendMessage(progressBar.Handle, &H410UI, New IntPtr(CInt(state)), IntPtr.Zero)
            End If

        End Sub

    End Module

End Namespace
