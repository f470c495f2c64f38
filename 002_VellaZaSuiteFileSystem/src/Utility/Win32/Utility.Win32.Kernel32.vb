' Declares kernel32 disk calls: free space through GetDiskFreeSpaceEx, and raw ATA commands sent
' by DeviceIoControl to a device that CreateFile opens, whose SafeFileHandle closes on disposal.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles

Namespace Utility.Win32
	''' <summary>
	''' Holds the kernel32 disk calls and structures IO.Drive uses.
	''' </summary>
	Public Class Kernel32
		Public Class UnsafeNativeMethods
			''' <summary>
			''' lpFreeBytesAvailable is what the calling user may use under quotas, which can be
			''' less than lpTotalNumberOfFreeBytes.
			''' </summary>
			<DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
			Friend Shared Function GetDiskFreeSpaceEx(ByVal lpDirectoryName As String, ByRef lpFreeBytesAvailable As Long, ByRef lpTotalNumberOfBytes As Long, ByRef lpTotalNumberOfFreeBytes As Long) As Boolean
			End Function

			<DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
			Friend Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As SafeFileHandle
			End Function

			''' <summary>
			''' One structure type serves as input and output buffer, so the command and sector data
			''' go down and the returned registers and data come back in the same layout.
			''' </summary>
			<DllImport("kernel32.dll", SetLastError:=True)>
			Friend Shared Function DeviceIoControl(ByVal hDevice As SafeFileHandle, ByVal dwIoControlCode As Integer, ByRef lpInBuffer As ATA_PASS_THROUGH_EX_WITH_BUFFERS, ByVal nInBufferSize As Integer, ByRef lpOutBuffer As ATA_PASS_THROUGH_EX_WITH_BUFFERS, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
			End Function
		End Class

		<StructLayout(LayoutKind.Sequential)>
		Public Structure ATA_PASS_THROUGH_EX
			''' <summary>
			''' Must hold the size of this structure alone; DataBufferOffset is pointer-sized, so
			''' that size differs between 32-bit and 64-bit processes.
			''' </summary>
			Public Length As Short
			Public AtaFlags As Short
			Public PathId As Byte
			Public TargetId As Byte
			Public Lun As Byte
			Public ReservedAsUchar As Byte
			Public DataTransferLength As Integer
			Public TimeOutValue As Integer
			Public ReservedAsUlong As Integer
			Public DataBufferOffset As IntPtr
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Public PreviousTaskFile As Byte()
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Public CurrentTaskFile As Byte()
		End Structure

		<StructLayout(LayoutKind.Sequential)>
		Public Structure ATA_PASS_THROUGH_EX_WITH_BUFFERS
			Public Apt As ATA_PASS_THROUGH_EX
			Public Filler As Integer
			''' <summary>
			''' 512 bytes, one ATA sector, following the header in the same block so
			''' DataBufferOffset can give its offset from the structure's start.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=512)> Public Data As Byte()
		End Structure
	End Class
End Namespace
