Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security

''' <summary>
''' The extension methods this part uses.
''' </summary>
Public Module ExtensionMethods

    ''' <summary>
    ''' True for Nothing or "".
    ''' </summary>
    <Extension()>
    Public Function IsEmpty(ByVal value As String) As Boolean
        Return String.IsNullOrEmpty(value)
    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal value As String) As Boolean
        Return Not String.IsNullOrEmpty(value)
    End Function

    ''' <summary>
    ''' The plain text of a SecureString; Nothing for Nothing.
    ''' </summary>
    <Extension()>
    Public Function ToUnsecureString(ByVal value As SecureString) As String
        If value Is Nothing Then Return Nothing
        Dim pointer As IntPtr = Marshal.SecureStringToGlobalAllocUnicode(value)
        Try
            Return Marshal.PtrToStringUni(pointer)
        Finally
            Marshal.ZeroFreeGlobalAllocUnicode(pointer)
        End Try
    End Function

    ''' <summary>
    ''' Sets every byte to zero.
    ''' </summary>
    <Extension()>
    Public Sub Clear(ByVal value As Byte())
        Array.Clear(value, 0, value.Length)
    End Sub

End Module
