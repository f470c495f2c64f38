' Sets the native state of a WinForms progress bar through a window message on Vista and later,
' and does nothing on older systems.
Imports System.Windows.Forms
Imports VellaZa.Suite.Controls.Utility.Win32.User32

Namespace Common
Public Class ProgressBar

#Region "Enums"

    ''' <summary>
    ''' These values are sent unchanged as the message's wParam, so renumbering them changes what
    ''' the control receives.
    ''' </summary>
    Public Enum State
        Normal = 1
        [Error] = 2
        Pause = 3
    End Enum

#End Region

    Public Shared Sub SetState(ByVal progressBar As System.Windows.Forms.ProgressBar, ByVal state As State)
        If Not Utility.OperatingSystem.IsWindowsVistaOrAbove Then Return
        UnsafeNativeMethods.SendMessage(progressBar.Handle, &H410, New System.IntPtr(CInt(state)), New System.IntPtr(0))
    End Sub

End Class
End Namespace
