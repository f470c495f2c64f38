Imports System.Runtime.InteropServices
Imports VellaZa.Suite.Controls.Utility.Win32.Constants
Imports VellaZa.Suite.Controls.Utility.Win32.Structures

Namespace Utility.Shell32

    Public Class Shell32
        Public Class UnsafeNativeMethods
            <DllImport("shell32.dll")>
            Public Shared Function SHAppBarMessage(ByVal dwMessage As ABMsg, ByRef pData As APPBARDATA) As UIntPtr
            End Function
        End Class
    End Class

End Namespace
