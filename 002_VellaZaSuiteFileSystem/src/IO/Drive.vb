Imports VellaZa.Suite.FileSystem.ExtensionMethods
Imports VellaZa.Suite.FileSystem.Utility

Namespace IO
	Public Class Drive
		''' <summary>
		''' Returns whether or not there is enough space on the drive where the file is to be stored. This is simple logic and doesn't consider other scenarios.
		''' </summary>
		''' <param name="driveLetter"></param>
		''' <param name="fileName"></param>
		''' <returns></returns>
		Public Shared Function HasEnoughSpaceForFile(driveLetter As String, fileName As String) As Boolean
			' Empty arguments throw instead of returning False.
			If driveLetter.IsEmpty Then Throw New ArgumentNullException("driveLetter", "Drive is null (Nothing in Visual Basic) or empty.")
			If fileName.IsEmpty Then Throw New ArgumentNullException("fileName", "fileName is null (Nothing in Visual Basic) or empty.")
			Dim fileFreeInfo As Global.System.IO.FileInfo = Nothing
			' A path FileInfo cannot accept yields False rather than an exception.
			Try
				fileFreeInfo = New Global.System.IO.FileInfo(fileName)
			Catch ex As Exception
				Return False
			End Try

			Dim driveFreeSpace As FreeDiskSpace = New FreeDiskSpace()
			driveFreeSpace = Drive.GetFreeDiskSpace(driveLetter)

			If driveFreeSpace Is Nothing Then
				fileFreeInfo = Nothing
				Return False
			End If
			' Compares against the space free to the calling user, and strictly, so a file exactly
			' as large as that space yields False.
			Dim hasSpace As Boolean = (fileFreeInfo.Length < driveFreeSpace.UserSpaceFreeB)

			driveFreeSpace = Nothing
			fileFreeInfo = Nothing
			Return hasSpace
		End Function

		''' <summary>
		''' Returns an object type FreeDiskSpace containing detailed drive free space information.
		''' </summary>
		''' <param name="drive">String. Holds the drive letter. Ie: "C"</param>
		''' <returns>Object type FreeDiskSpace</returns>
		Public Shared Function GetFreeDiskSpace(drive As String) As FreeDiskSpace
			If drive.IsEmpty Then Throw New ArgumentNullException("drive", "Drive is null (Nothing in Visual Basic) or empty.")
			Dim freeSpace As FreeDiskSpace = New FreeDiskSpace()

			Dim freeSpaceB As Long
			Dim totalUserSpace As Long 'Total disk space in bytes for the logical disk but only when it is associated with the calling thread's current user.
			Dim totalFreeSpaceBinBytes As Long  'Total free disk space in bytes in the logical disk.

			Dim driveName As String

			' "C" becomes "C:\", and a value already ending in ":\" is used as is.
			If Not drive.EndsWith(":\") Then
				driveName = drive + ":\"
			Else
				driveName = drive
			End If

			'GetDiskFreeSpaceEx gives larger drive capacities than GetDriveInfo.TotalSize.
			'driveName does not need to be the root directory of the drive, but it must end with a \.
			If Win32.Kernel32.UnsafeNativeMethods.GetDiskFreeSpaceEx(driveName, freeSpaceB, totalUserSpace, totalFreeSpaceBinBytes) Then
				freeSpace.DriveLetter = driveName
				freeSpace.UserSpaceFreeB = freeSpaceB
				freeSpace.TotalUserSpaceB = totalUserSpace
				freeSpace.TotalFreeSpaceB = totalFreeSpaceBinBytes

				' Integer division truncates at each step. For example, 5,000,000,000 bytes gives
				' 4,882,812 KB, 4,768 MB and 4 GB.
				freeSpace.UserSpaceFreeKB = freeSpaceB \ 1024
				freeSpace.TotalUserSpaceKB = totalUserSpace \ 1024
				freeSpace.TotalFreeSpaceKB = totalFreeSpaceBinBytes \ 1024

				freeSpace.UserSpaceFreeMB = freeSpaceB \ 1024 \ 1024
				freeSpace.TotalUserSpaceMB = totalUserSpace \ 1024 \ 1024
				freeSpace.TotalFreeSpaceMB = totalFreeSpaceBinBytes \ 1024 \ 1024

				freeSpace.UserSpaceFreeGB = freeSpaceB \ 1024 \ 1024 \ 1024
				freeSpace.TotalUserSpaceGB = totalUserSpace \ 1024 \ 1024 \ 1024
				freeSpace.TotalFreeSpaceGB = totalFreeSpaceBinBytes \ 1024 \ 1024 \ 1024

				Return freeSpace
			End If
			' Nothing when GetDiskFreeSpaceEx fails. Callers must check for it, as
			' HasEnoughSpaceForFile does.
			Return Nothing
		End Function

		''' <summary>
		''' Retrieves a DriveDetails object containing the hard drive's Serial Number, Firmware and Model.
		''' Compiled from http://stackoverflow.com/questions/239037/can-you-query-the-manufacturer-of-a-drive-that-isnt-prefixed-with-vbox-in-a-vi
		''' </summary>
		''' <param name="driveLetter">String. Drive letter of the Hard Disk to read, without the trailing : character. (e.g. "c").</param>
		''' <returns>DriveDetails Structure. More information available.</returns>
		Public Shared Function GetDetails(driveLetter As String) As DriveDetails
			If driveLetter.IsEmpty Then Throw New ArgumentNullException("driveLetter", "driveLetter needs to contain the letter of the drive to query.")
			' Reduces "C:\" to "C", because ":" is appended when the device path is built.
			If driveLetter.EndsWith(":\") Then driveLetter = driveLetter.Substring(0, 1)
			driveLetter = driveLetter.Replace("::", ":")
			Dim bytesReturned As Integer, result As Drive.DriveDetails = New DriveDetails

			'Open the drive and send a command to read the attached drive's manufacturer info.
			Using disk As Microsoft.Win32.SafeHandles.SafeFileHandle = Win32.Kernel32.UnsafeNativeMethods.CreateFile("\\.\" & driveLetter & ":",
			   &HC0000000, 3, IntPtr.Zero, 3, 0, IntPtr.Zero)
				' If the device cannot be opened, only ErrorCode is set. Serial, Firmware and
				' Model stay "".
				If disk.IsInvalid Then
					result._errorCode = Runtime.InteropServices.Marshal.GetLastWin32Error
					Return result
				End If
				Dim apt As New Win32.Kernel32.ATA_PASS_THROUGH_EX
				apt.Length = CShort(Runtime.InteropServices.Marshal.SizeOf(apt))
				' 2 is ATA_FLAGS_DATA_IN, so data flows from the device into the buffer.
				apt.AtaFlags = 2
				' IDENTIFY DEVICE returns one 512-byte block.
				apt.DataTransferLength = 512
				' In seconds.
				apt.TimeOutValue = 10
				' The same structure is both the input and the output buffer, so the data offset
				' is measured from the start of the combined structure.
				apt.DataBufferOffset = Runtime.InteropServices.Marshal.OffsetOf(GetType(Win32.Kernel32.ATA_PASS_THROUGH_EX_WITH_BUFFERS), "Data")

				apt.CurrentTaskFile = New Byte() {0, 0, 0, 0, 0, 0, &HEC, 0} 'IDENTIFY DEVICE command (0xEC) -> 00 00 00 00 00 00 EC 00
				Dim aptwb As New Win32.Kernel32.ATA_PASS_THROUGH_EX_WITH_BUFFERS
				aptwb.Apt = apt  'Copy the ATA_PASS_THROUGH_EX structure into the buffer structure.

				Dim aptwbSize As Integer = Runtime.InteropServices.Marshal.SizeOf(GetType(Win32.Kernel32.ATA_PASS_THROUGH_EX_WITH_BUFFERS))

				' On this path ErrorCode stays 0 and the strings stay "", so a zero ErrorCode does
				' not prove success.
				If Not Win32.Kernel32.UnsafeNativeMethods.DeviceIoControl(disk, &H4D02C, aptwb, aptwbSize, aptwb, aptwbSize, bytesReturned, IntPtr.Zero) Then 'IOCTL_ATA_PASS_THROUGH
					Return result  'DeviceIoControl returns 0 (false) on error
				End If

				' Byte offsets into the IDENTIFY data: serial is words 10-19, firmware is words
				' 23-26, and model is words 27-46.
				result._firmware = DumpString(aptwb.Data, 46, 8)
				result._serial = DumpString(aptwb.Data, 20, 20)
				result._model = DumpString(aptwb.Data, 54, 40)
			End Using
			Return result

		End Function

		''' <summary>
		''' Swaps each pair of bytes into characters and deletes any spaces in the string.
		''' </summary>
		Private Shared Function DumpString(bytes As Byte(), offset As Integer, length As Integer) As String
			Dim result As New Text.StringBuilder
			' ATA strings put the first character of each 16-bit word in the high byte, so the
			' bytes {&H54, &H53} read as "ST". length must be even, or bytes(i + 1) reads past the
			' field.
			For i As Integer = offset To offset + length - 1 Step 2    'swap consecutive pairs of bytes
				result.Append(Chr(bytes(i + 1)))
				result.Append(Chr(bytes(i)))
			Next
			' Removes every space, including those inside a model name, not only the padding.
			Return result.ToString.Replace(" ", "")
		End Function

		''' <summary>
		''' Only Shared members are used, and this private constructor prevents instances.
		''' </summary>
		Private Sub New()

		End Sub

		Public Class FreeDiskSpace
			Public DriveLetter As String
			'In bytes.
			Public UserSpaceFreeB As Long
			Public TotalUserSpaceB As Long
			Public TotalFreeSpaceB As Long
			'In Kilobytes.
			Public UserSpaceFreeKB As Long
			Public TotalUserSpaceKB As Long
			Public TotalFreeSpaceKB As Long
			'In Megabytes.
			Public UserSpaceFreeMB As Long
			Public TotalUserSpaceMB As Long
			Public TotalFreeSpaceMB As Long
			'In Gigabytes.
			Public UserSpaceFreeGB As Long
			Public TotalUserSpaceGB As Long
			Public TotalFreeSpaceGB As Long

			Public Overrides Function ToString() As String
				' Gives, for example, "C:\ (465 GB)", using the truncated GB value.
				If Me.DriveLetter Is Nothing OrElse Me.DriveLetter.Length = 0 Then Return ""
				Return Me.DriveLetter & " (" & Me.TotalFreeSpaceGB & " GB)"
			End Function
		End Class

		Public Class DriveDetails
			Public ReadOnly Property Serial As String
				Get
					Return _serial
				End Get
			End Property

			Public ReadOnly Property Firmware As String
				Get
					Return _firmware
				End Get
			End Property

			Public ReadOnly Property Model As String
				Get
					Return _model
				End Get
			End Property

			Public ReadOnly Property ErrorCode As Integer
				Get
					Return _errorCode
				End Get
			End Property

			Public Sub New()
			End Sub

			'Private members support read & write privately
			Protected Friend _serial As String = ""
			''' <summary>
			''' Defaults to "" so a failed query returns empty strings, never Nothing.
			''' </summary>
			Protected Friend _firmware As String = ""
			Protected Friend _model As String = ""
			Protected Friend _errorCode As Integer
		End Class
	End Class
End Namespace
