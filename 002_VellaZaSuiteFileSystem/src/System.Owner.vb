''' <summary>
''' Inside VellaZa.Suite.FileSystem this name hides the System namespace, so framework types
''' there must be reached through Global.System.
''' </summary>
Public Class System

	Private Sub New()
	End Sub

	Public Class Owner
		''' <summary>
		''' A ByRef Byte passes the address of the element given, so passing pFileSD(0) hands
		''' Windows the whole array as its buffer.
		''' </summary>
		Private Declare Ansi Function GetFileSecurity Lib "advapi32.dll" Alias "GetFileSecurityA" (ByVal lpFileName As String, ByVal RequestedInformation As Integer, ByRef pSecurityDescriptor As Byte, ByVal nLength As Integer, ByRef lpnLengthNeeded As Integer) As Integer

		Private Declare Ansi Function GetSecurityDescriptorOwner Lib "advapi32.dll" (ByRef ppSecurityDescriptor As Byte, ByRef ppOwner As Global.System.IntPtr, ByRef lpbOwnerDefaulted As Integer) As Integer

		Private Declare Ansi Function LookupAccountSid Lib "advapi32.dll" Alias "LookupAccountSidA" (ByVal lpSystemName As String, ByVal Sid As Global.System.IntPtr, ByVal name As String, ByRef cbName As Integer, ByVal ReferencedDomainName As String, ByRef cbReferencedDomainName As Integer, ByRef peUse As Integer) As Integer

		Private Const OWNER_SECURITY_INFORMATION As Integer = &H1
		Private Const ERROR_INSUFFICIENT_BUFFER As Integer = 122
		Private Const MAX_PATH As Integer = 255

		Public Class OwnerInformation
#Region "Properties"
			Public Account As String = ""
			Public Domain As String = ""
#End Region

			Public Sub New()
			End Sub
			Public Sub New(ByVal accountOnError As String)
				Account = accountOnError
			End Sub
			Public Sub New(ByVal accountOnError As String, ByVal domainOnError As String)
				Domain = domainOnError
				Account = accountOnError
			End Sub
		End Class

		''' <summary>
		''' Every failure returns the fallback values instead of throwing. The fallbacks are
		''' taken domain first here, but the OwnerInformation constructor takes the account
		''' first.
		''' </summary>
		Shared Function GetFileOwner(ByVal fileName As String, Optional ByVal domainOnError As String = "unknown", Optional ByVal accountOnError As String = "unknown") As OwnerInformation
			If (fileName Is Nothing) OrElse (fileName.Length = 0) Then Throw New ArgumentException("FileName is null (Nothing in Visual Basic) or empty.", "fileName")

			Dim sAccountName As String = ""
			Dim sDomainName As String = ""
			Dim ownerInfo As New OwnerInformation(accountOnError, domainOnError)

			Dim nLengthNeeded As Integer
			Dim secResult As Integer
			Dim pFileSD() As Byte
			' pOwner receives an address inside pFileSD, so pFileSD stays pinned until both
			' LookupAccountSid calls are done.
			Dim pOwner As Global.System.IntPtr
			Dim accNameLen As Integer
			Dim domNameLen As Integer
			Dim accNameType As Integer

			'Make the first call to GetFileSecurity to see how much memory we need.
			secResult = GetFileSecurity(fileName, OWNER_SECURITY_INFORMATION, 0, 0, nLengthNeeded)
			'Make sure the call set the buffer size
			'so we don't have a problem.
			If (secResult = 0 And Not (Err.LastDllError = ERROR_INSUFFICIENT_BUFFER)) Then
				Return ownerInfo
			End If

			'Redim the array to the buffer size we need.
			ReDim pFileSD((nLengthNeeded - 1))
			'Now make the real call to get the information we want.
			secResult = GetFileSecurity(fileName, OWNER_SECURITY_INFORMATION, pFileSD(0), nLengthNeeded, nLengthNeeded)
			'Again, make sure there was nothing wrong.
			If (secResult = 0) Then
				Return ownerInfo
			End If

			'Pull the owner information out of the array of bytes into pOwner.
			Dim sdHandle As Global.System.Runtime.InteropServices.GCHandle = Global.System.Runtime.InteropServices.GCHandle.Alloc(pFileSD, Global.System.Runtime.InteropServices.GCHandleType.Pinned)
			Try
				secResult = GetSecurityDescriptorOwner(pFileSD(0), pOwner, 0)
				'Make sure there was nothing wrong.
				If (secResult = 0) Then
					Return ownerInfo
				End If

				' This first call passes zero lengths so that Windows reports the needed sizes in
				' accNameLen and domNameLen and fails with ERROR_INSUFFICIENT_BUFFER.
				Try
					'Get the actual account name by calling LookupAccountSid.
					secResult = LookupAccountSid(Nothing, pOwner, sAccountName, accNameLen, sDomainName, domNameLen, accNameType)
				Catch ex As Exception
					Return ownerInfo
				End Try

				'Make sure we get what we expected.
				If (secResult = 0 And Not (Err.LastDllError = ERROR_INSUFFICIENT_BUFFER)) Then
					Return ownerInfo
				End If

				'Give the variables some space in memory.
				sAccountName = Space(accNameLen - 1)
				' The reported lengths count the terminating null, so one less space is allocated
				' for the text itself.
				sDomainName = Space(domNameLen - 1)

				'Now that we have set it up, make the call again.
				secResult = LookupAccountSid(Nothing, pOwner, sAccountName, accNameLen, sDomainName, domNameLen, accNameType)

				'Make sure all is well.
				If (Not (secResult <> 0)) Then
					Return ownerInfo
				End If

				'Pull just what we want from the VB strings we created.
				ownerInfo.Domain = sDomainName.ToString
				ownerInfo.Account = sAccountName.ToString
			Finally
				sdHandle.Free()
			End Try

			Return ownerInfo
		End Function

	End Class
End Class
