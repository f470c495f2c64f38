#Region "Imports"


Imports System.Text
Imports System.Runtime.InteropServices

#End Region

''' <summary>
''' Permite leer y escribir archivos .INI.
''' </summary>
Public Class INI
	'---------------------------------------------------------------------------------------------------'
#Region "API's"

	''' <summary>
	''' These are the ANSI entry points, so section names, keys, values and file names are
	''' converted to the system code page; characters outside it do not survive a round trip.
	''' </summary>
	Private Declare Ansi Function GetPrivateProfileInt Lib "kernel32.dll" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

	Private Declare Ansi Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

	Private Declare Ansi Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

	Private Declare Ansi Function GetPrivateProfileSectionNames Lib "kernel32" Alias "GetPrivateProfileSectionNamesA" (ByVal lpszReturnBuffer() As Byte, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

	Private Declare Ansi Function WritePrivateProfileSection Lib "kernel32.dll" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

#End Region
	'---------------------------------------------------------------------------------------------------'
#Region "Lectura"

#Region "Primitivos"

	''' <summary>
	''' Lee una cadena de caracteres de un archivo INI.
	''' </summary>
	''' <param name="section">Sección del archivo INI.</param>
	''' <param name="key">Clave que se desea leer.</param>
	''' <param name="defaultValue">Valor por defecto que se utiliza en caso de que no encuentre ningún valor.</param>
	Public Shared Function ReadString(ByVal section As String, ByVal key As String, ByVal defaultValue As String, Optional ByVal fileName As String = "?") As String
		' "?" means "use the shared default file"; any other value is passed straight to
		' Windows as the file name.
		If fileName = "?" Then fileName = _Filename

		' The buffer holds MAX_ENTRY characters; longer values come back cut short, and the
		' terminator takes the last slot.
		Dim result As New StringBuilder(MAX_ENTRY)

		GetPrivateProfileString(section, key, defaultValue, result, MAX_ENTRY, fileName)

		Return result.ToString
	End Function

	''' <summary>
	''' Lee un numero entero de un archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea leer.</param>
	''' <param name="defaultValue">Valor por defecto que se utiliza en caso de que no encuentre ningun valor.</param>
	Public Shared Function ReadInteger(ByVal section As String, ByVal key As String, ByVal defaultValue As Integer, Optional ByVal fileName As String = "?") As Integer
		If fileName = "?" Then fileName = _Filename

		Dim result As Integer = defaultValue

		' Windows returns defaultValue when the section or key is missing and parses the
		' stored text itself, so .NET number rules do not apply here.
		result = GetPrivateProfileInt(section, key, defaultValue, fileName)

		Return result
	End Function

	''' <summary>
	''' Lee un numero decimal de un archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea leer.</param>
	''' <param name="defaultValue">Valor por defecto que se utiliza en caso de que no encuentre ningun valor.</param>
	Public Shared Function ReadDecimal(ByVal section As String, ByVal key As String, ByVal defaultValue As Decimal, Optional ByVal fileName As String = "?") As Decimal
		If fileName = "?" Then fileName = _Filename

		Dim result As New StringBuilder(MAX_ENTRY)

		' The default is sent as text in the current culture and parsed back in it. Stored
		' text that is not a decimal in that culture throws FormatException instead of falling
		' back to the default.
		GetPrivateProfileString(section, key, defaultValue.ToString, result, MAX_ENTRY, fileName)

		Return Convert.ToDecimal(result.ToString)
	End Function

	''' <summary>
	''' Lee un numero de un archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea leer.</param>
	''' <param name="defaultValue">Valor por defecto que se utiliza en caso de que no encuentre ningun valor.</param>
	Public Shared Function ReadLong(ByVal section As String, ByVal key As String, ByVal defaultValue As Long, Optional ByVal fileName As String = "?") As Long
		If fileName = "?" Then fileName = _Filename

		' A missing key yields the default's own text, which always parses; non-numeric stored
		' text throws from Long.Parse.
		Return Long.Parse(ReadString(section, key, defaultValue.ToString, fileName))
	End Function

	''' <summary>
	''' Lee cualquier informacion binaria de un archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea leer.</param>
	''' <param name="defaultValue">Valor por defecto que se utiliza en caso de que no encuentre ningun valor.</param>
	Public Shared Function ReadByteArray(ByVal section As String, ByVal key As String, ByVal defaultValue As Byte, Optional ByVal fileName As String = "?") As Byte()
		If fileName = "?" Then fileName = _Filename

		Try
			' Text that is not valid Base64 is swallowed here, so the method falls through to
			' the default below.
			Return Convert.FromBase64String(ReadString(section, key, defaultValue, fileName))
		Catch
		End Try

		Return New Byte() {defaultValue}
	End Function

	''' <summary>
	''' Lee un valor de verdad de un archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea leer.</param>
	''' <param name="defaultValue">Valor por defecto que se utiliza en caso de que no encuentre ningun valor.</param>
	Public Shared Function ReadBoolean(ByVal section As String, ByVal key As String, ByVal defaultValue As Boolean, Optional ByVal fileName As String = "?") As Boolean
		If fileName = "?" Then fileName = _Filename

		' Boolean.Parse accepts "True" or "False" in any casing, which matches what the
		' Boolean Write overload stores; anything else throws FormatException.
		Return Boolean.Parse(ReadString(section, key, defaultValue.ToString, fileName))
	End Function

#End Region

#End Region
	'---------------------------------------------------------------------------------------------------'
#Region "Escritura"

#Region "Primitivos"

	''' <summary>
	''' Escribe el valor de una clave en un archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea escribir.</param>
	''' <param name="value">Valor que se desea escribir.</param>
	Public Shared Function Write(ByVal section As String, ByVal key As String, ByVal value As Integer, Optional ByVal fileName As String = "?") As Boolean
		If fileName = "?" Then fileName = _Filename

		Return Write(section, key, value.ToString, fileName)
	End Function

	''' <summary>
	''' Escribe el valor de una clave en un archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea escribir.</param>
	''' <param name="value">Valor que se desea escribir.</param>
	Public Shared Function Write(ByVal section As String, ByVal key As String, ByVal value As String, Optional ByVal fileName As String = "?") As Boolean
		If fileName = "?" Then fileName = _Filename

		' The API returns nonzero on success, and comparing with False turns that into True.
		' Windows creates the file, section and key when they are absent.
		Return WritePrivateProfileString(section, key, value, fileName) <> False
	End Function

	''' <summary>
	''' Escribe el valor de una clave en un archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea escribir.</param>
	''' <param name="value">Valor que se desea escribir.</param>
	Public Shared Function Write(ByVal section As String, ByVal key As String, ByVal value As Long, Optional ByVal fileName As String = "?") As Boolean
		If fileName = "?" Then fileName = _Filename

		Return Write(section, key, value.ToString, fileName)
	End Function

	''' <summary>
	''' Escribe el valor de una clave en un archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea escribir.</param>
	''' <param name="value">Valor que se desea escribir.</param>
	Public Shared Function Write(ByVal section As String, ByVal key As String, ByVal value As Boolean, Optional ByVal fileName As String = "?") As Boolean
		If fileName = "?" Then fileName = _Filename

		Return Write(section, key, value.ToString, fileName)
	End Function

#End Region

#End Region
	'---------------------------------------------------------------------------------------------------'
#Region "Eliminar"

	''' <summary>
	''' Elimina el valor de una clave y la clave tambien.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	''' <param name="key">Clave que se desea escribir.</param>
	Public Shared Function DeleteKey(ByVal section As String, ByVal key As String, Optional ByVal fileName As String = "?") As Boolean
		If fileName = "?" Then fileName = _Filename

		' Passing Nothing as the value tells Windows to remove the key line itself.
		Return WritePrivateProfileString(section, key, Nothing, fileName) <> False
	End Function

	''' <summary>
	''' Elimina la seccion del archivo INI.
	''' </summary>
	''' <param name="section">Seccion del archivo INI.</param>
	Public Shared Function DeleteSection(ByVal section As String, Optional ByVal fileName As String = "?") As Boolean
		If fileName = "?" Then fileName = _Filename

		Return WritePrivateProfileSection(section, Nothing, fileName) <> False
	End Function

#End Region
	'---------------------------------------------------------------------------------------------------'

	''' <summary>
	''' Size limit in characters, shared by single-value reads and the section name list.
	''' </summary>
	Private Shared MAX_ENTRY As Integer = 32765
	''' <summary>
	''' The file that a fileName of "?" stands for. The methods read it through the property's
	''' backing field, _FileName.
	''' </summary>
	Public Shared Property FileName As String = ""

	Public Shared Function GetSectionNames(Optional fileName As String = "?") As List(Of String)
		If fileName = "?" Then fileName = _Filename

		Try
			' VB array bounds are inclusive, so this allocates MAX_ENTRY + 1 bytes while only
			' MAX_ENTRY are offered to Windows; the extra byte stays zero.
			Dim szBuffer() As Byte = New Byte(MAX_ENTRY) {}

			' Windows writes each name followed by a zero byte, then one extra zero, and
			' leaves the unused tail at zero.
			GetPrivateProfileSectionNames(szBuffer, MAX_ENTRY, fileName)

			' ASCII decoding turns every byte above 127 into "?", so section names with
			' accented characters come back altered.
			Dim strSec = Encoding.ASCII.GetString(szBuffer)
			' Trimming the zero padding first keeps empty entries out of the split. For
			' "A\0B\0\0..." this gives {"A", "B"}, while a file with no sections gives a list
			' holding one empty string.
			Dim arrayb() As String = strSec.Trim(Chr(0)).Split(Chr(0))
			Dim resultStr As New List(Of String)(arrayb.Length)

			For Each s As String In arrayb
				resultStr.Add(s)
			Next

			Return resultStr
		Catch
		End Try
		' Any failure yields Nothing rather than an empty list, so callers must check for it.
		Return Nothing
	End Function

	''' <summary>
	''' All members are shared, and the private constructor stops the class from being
	''' instantiated.
	''' </summary>
	Private Sub New()
	End Sub

End Class
