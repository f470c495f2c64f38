' Sets a text box's cue banner, the hint text shown while the box is empty, by sending a native
' message to its handle.
Imports VellaZa.Suite.Controls.Utility
Imports VellaZa.Suite.Controls.Utility.Win32.User32

Namespace Common
    Public Class TextBox

#Region "Public Methods"

        Public Shared Sub SetCueBanner(textBox As Windows.Forms.TextBox, text As String)
            ' The message is sent only on Windows XP or later; ECM_FIRST + 1 is EM_SETCUEBANNER.
            If Utility.OperatingSystem.IsWindowsXpOrAbove Then
                UnsafeNativeMethods.SendMessage(textBox.Handle, ECM_FIRST + 1, IntPtr.Zero, text)
            End If
        End Sub

#End Region

#Region "Win32"

        Private Const ECM_FIRST As UInteger = &H1500
        Private Const EM_SETCUEBANNER As UInteger = ECM_FIRST + 1
        Private Const EM_GETCUEBANNER As UInteger = ECM_FIRST + 2

#End Region
    End Class
End Namespace
