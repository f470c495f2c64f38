' Shows a bitmap on a WinForms button as a native icon, or clears the image when the bitmap is
' Nothing, and destroys the icon handle the button held before.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Common
Public Class Button

#Region "Consts"

    Private Const BM_SETIMAGE As UInt32 = 247

#End Region

    Public Shared Sub SetImage(ByVal button As System.Windows.Forms.Button, ByVal image As Bitmap)
        If button Is Nothing Then Return
        If image IsNot Nothing Then
            ' The wParam of 1 selects an icon image. GetHicon makes a new icon handle, which stays
            ' with the button until a later call replaces it and destroys it.
            Dim previousIcon As IntPtr = VellaZa.Suite.Controls.Utility.Win32.User32.UnsafeNativeMethods.SendMessage(button.Handle, BM_SETIMAGE, New IntPtr(1), New IntPtr(image.GetHicon().ToInt32()))
            If previousIcon <> IntPtr.Zero Then VellaZa.Suite.Controls.Utility.Win32.User32.UnsafeNativeMethods.DestroyIcon(previousIcon)
            Return
        End If
        Dim clearedIcon As IntPtr = VellaZa.Suite.Controls.Utility.Win32.User32.UnsafeNativeMethods.SendMessage(button.Handle, BM_SETIMAGE, New IntPtr(1), IntPtr.Zero)
        If clearedIcon <> IntPtr.Zero Then VellaZa.Suite.Controls.Utility.Win32.User32.UnsafeNativeMethods.DestroyIcon(clearedIcon)
    End Sub

End Class
End Namespace
