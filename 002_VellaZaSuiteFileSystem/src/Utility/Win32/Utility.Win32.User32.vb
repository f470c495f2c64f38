' Declares user32.dll entry points for joining and leaving the clipboard viewer chain and for
' sending window messages; they are Friend, so only code in this assembly can call them.
Imports System.Runtime.InteropServices
Namespace Utility.Win32
	''' <summary>
	''' User32 has no members of its own and only scopes the nested class.
	''' </summary>
	Public Class User32
		''' <summary>
		''' Fixes the type name that XML serialization uses for this nested class.
		''' </summary>
		<Global.System.Xml.Serialization.XmlType("Utility.Win32.User32.UnsafeNativeMethods")> _
		Public Class UnsafeNativeMethods
			''' <summary>
			''' Win32 SetClipboardViewer function
			''' </summary>
			<DllImport("user32.dll")> _
			Friend Shared Function SetClipboardViewer(ByVal hWndNewViewer As IntPtr) As Integer
			End Function
			''' <summary>
			''' Win32 ChangeClipboardChain function
			''' </summary>
			<DllImport("user32.dll")> _
			Friend Shared Function ChangeClipboardChain(ByVal hWndRemove As IntPtr, ByVal hWndNewNext As IntPtr) As Boolean
			End Function
			''' <summary>
			''' Win32 SendMessage function
			''' </summary>
			<DllImport("user32.dll", CharSet:=CharSet.Auto)> _
			Friend Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
			End Function
		End Class
	End Class
End Namespace
