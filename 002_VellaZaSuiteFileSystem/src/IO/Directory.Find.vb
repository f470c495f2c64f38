' Declares the native file search behind IO.Directory's enumeration: FindFirstFileEx opens a
' search and fills a WIN32_FIND_DATA with the first entry, FindNextFile refills it with each next
' entry until it returns False, and the returned SafeFindHandle closes the search through
' FindClose when disposed or finalized. The shared fields choose the basic, large-fetch form of
' that search. SearchOption holds the filters applied to each entry, while Exists and
' GetDirectories forward to the suite's FileSystem.Directory.
Imports System.Runtime.ConstrainedExecution
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Win32.SafeHandles

Namespace IO

    Partial Public NotInheritable Class Directory

        ''' <summary>
        ''' FindExInfoBasic skips the short 8.3 names, and FIND_FIRST_EX_LARGE_FETCH asks for
        ''' larger batches.
        ''' </summary>
        Private Shared ReadOnly _fIndexSearchLevels As FINDEX_INFO_LEVELS = FINDEX_INFO_LEVELS.FindExInfoBasic
        Private Shared ReadOnly _fIndexSearchFlags As Integer = 2

        Private Sub New()
        End Sub

        Public Shared Function Exists(ByVal path As String) As Boolean
            Return Global.VellaZa.Suite.FileSystem.Directory.Exists(path)
        End Function

        Public Shared Function GetDirectories(ByVal path As String, ByVal returnFullPath As Boolean, ByVal searchPattern As String, ByVal searchOption As Global.System.IO.SearchOption) As List(Of String)
            Return Global.VellaZa.Suite.FileSystem.Directory.GetDirectories(path, returnFullPath, searchPattern, searchOption)
        End Function

        ''' <summary>
        ''' What EnumerateFileItem looks for: a file name pattern as a regular expression, whether
        ''' to descend into subfolders, and which folders and files to pass over.
        ''' </summary>
        Public Class SearchOption
            ''' <summary>
            ''' ".*" matches every name, so by default no file is left out by pattern.
            ''' </summary>
            Public SearchPatternRegEx As String = ".*"
            Public SearchPatternRegExOptions As RegexOptions = RegexOptions.IgnoreCase
            Public SearchOption As Global.System.IO.SearchOption = Global.System.IO.SearchOption.TopDirectoryOnly
            ''' <summary>
            ''' IsSystemDirectory compares with OrdinalIgnoreCase, so each entry matches its name in
            ''' any letter case.
            ''' </summary>
            Public SystemDirectories As New List(Of String) From {"System Volume Information", "$Recycle.Bin", "$RECYCLE.BIN"}
            Public SystemFiles As New List(Of String) From {"desktop.ini", "thumbs.db"}

            Public Function IsSystemDirectory(ByVal name As String) As Boolean
                Return SystemDirectories.Contains(name, StringComparer.OrdinalIgnoreCase)
            End Function

            Public Function IsSystemFile(ByVal name As String) As Boolean
                Return SystemFiles.Contains(name, StringComparer.OrdinalIgnoreCase)
            End Function
        End Class

        Friend Enum FINDEX_INFO_LEVELS
            FindExInfoStandard = 0
            FindExInfoBasic = 1
        End Enum

        Friend Enum FINDEX_SEARCH_OPS
            FindExSearchNameMatch = 0
            FindExSearchLimitToDirectories = 1
            FindExSearchLimitToDevices = 2
        End Enum

        ''' <summary>
        ''' CharSet Unicode matches the W form of the find functions; the 260 and 14 character
        ''' buffers are MAX_PATH and the 8.3 name length, and with FindExInfoBasic
        ''' cAlternateFileName comes back empty.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
        Friend Structure WIN32_FIND_DATA
            Public dwFileAttributes As UInteger
            Public ftCreationTime As ComTypes.FILETIME
            Public ftLastAccessTime As ComTypes.FILETIME
            Public ftLastWriteTime As ComTypes.FILETIME
            ''' <summary>
            ''' The size is split into two 32-bit halves: nFileSizeHigh * 2^32 + nFileSizeLow, so
            ''' high 1 and low 16 give 4294967312 bytes.
            ''' </summary>
            Public nFileSizeHigh As UInteger
            Public nFileSizeLow As UInteger
            Public dwReserved0 As UInteger
            Public dwReserved1 As UInteger
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public cFileName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)> Public cAlternateFileName As String
        End Structure

        ''' <summary>
        ''' A find handle that FindClose releases.
        ''' </summary>
        Friend NotInheritable Class SafeFindHandle
            Inherits SafeHandleZeroOrMinusOneIsInvalid

            ''' <summary>
            ''' Private and parameterless because the interop marshaller creates the handle itself
            ''' when FindFirstFileEx returns; True makes the handle owned, so ReleaseHandle runs on
            ''' dispose or finalization.
            ''' </summary>
            Private Sub New()
                MyBase.New(True)
            End Sub

            ''' <summary>
            ''' ReleaseHandle runs inside a constrained execution region, so it must not allocate or
            ''' throw; returning False reports a failed FindClose.
            ''' </summary>
            <ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)>
            Protected Overrides Function ReleaseHandle() As Boolean
                Return UnsafeNativeMethods.FindClose(handle)
            End Function
        End Class

        Friend NotInheritable Class UnsafeNativeMethods
            ''' <summary>
            ''' A returned handle of zero or -1 is invalid, meaning the search found nothing or
            ''' failed; Marshal.GetLastWin32Error tells which.
            ''' </summary>
            <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
            Friend Shared Function FindFirstFileEx(ByVal lpFileName As String, ByVal fInfoLevelId As FINDEX_INFO_LEVELS, ByRef lpFindFileData As WIN32_FIND_DATA, ByVal fSearchOp As FINDEX_SEARCH_OPS, ByVal lpSearchFilter As IntPtr, ByVal dwAdditionalFlags As Integer) As SafeFindHandle
            End Function

            <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
            Friend Shared Function FindNextFile(ByVal hFindFile As SafeFindHandle, ByRef lpFindFileData As WIN32_FIND_DATA) As Boolean
            End Function

            <DllImport("kernel32.dll", SetLastError:=True)>
            Friend Shared Function FindClose(ByVal hFindFile As IntPtr) As Boolean
            End Function
        End Class

    End Class

End Namespace
