' A Json.NET converter that stores a SecureString as a DPAPI-protected byte array for the current
' Windows user. A fresh random entropy is written with it as a sibling property named "e".
' WriteJson emits the protected bytes as the value and then the "e" property. ReadJson expects
' that same sequence, stepping from the value to the "e" name and then to its value before
' unprotecting. An empty string value, end of input or a failure to unprotect yields an empty
' SecureString instead of an exception.
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json
Imports VellaZa.Suite.FileSystem.ExtensionMethods

Namespace IO.JsonConverters

    Public Class SecureStringConverter
        Inherits JsonConverter

        Public Overrides Function CanConvert(ObjectType As Type) As Boolean
            Return ObjectType Is GetType(SecureString)
        End Function

        <Global.System.Diagnostics.DebuggerStepThrough()>
        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As Object, serializer As JsonSerializer) As Object
            If TypeOf reader.Value Is String Then
                If CStr(reader.Value) = "" Then
                    Return New SecureString
                End If
            End If

            Dim ProtectedDataIn As Byte() = serializer.Deserialize(Of Byte())(reader)
            ' Read moves past the protected value to the "e" property name, and the second Read
            ' moves to its value. Reaching the end of input returns an empty SecureString.
            If reader.Read = False Then
                Return New SecureString
            End If
            reader.Read()
            Dim EntropyIn As Byte() = serializer.Deserialize(Of Byte())(reader)

            Dim ProtectedData As Byte()
            Dim o As New SecureString
            Try
                ProtectedData = Security.Cryptography.ProtectedData.Unprotect(ProtectedDataIn, EntropyIn, DataProtectionScope.CurrentUser)
            Catch ex As CryptographicException
                Return o
            Catch ex As Exception
                Return o
            End Try
            If ProtectedData Is Nothing OrElse ProtectedData.Length = 0 Then
                Return o
            End If

            Dim Chars As Char() = Encoding.UTF8.GetChars(ProtectedData)
            For Each c As Char In Chars
                o.AppendChar(c)
            Next
            Array.Clear(Chars, 0, Chars.Length)

            ProtectedDataIn.Clear
            ProtectedData.Clear

            Return o
        End Function

        Public Overrides Sub WriteJson(writer As JsonWriter, value As Object, serializer As JsonSerializer)
            Dim s As String = CType(value, SecureString).ToUnsecureString
            ' An empty secret still writes both parts as empty strings, so the layout ReadJson
            ' expects stays the same.
            If s Is Nothing OrElse s.Length = 0 Then
                writer.WriteValue("")
                writer.WritePropertyName("e")
                writer.WriteValue("")
                s = Nothing
                Return
            End If

            ' RNG(64) allocates 65 bytes. They are used as DPAPI entropy and stored next to the
            ' data, so the same user can unprotect it later.
            Dim RNG(64) As Byte
            Using r As New RNGCryptoServiceProvider
                r.GetBytes(RNG)
            End Using

            Dim Data As Byte() = Encoding.UTF8.GetBytes(s)
            Dim ProtectedData As Byte() = Security.Cryptography.ProtectedData.Protect(Data, RNG, DataProtectionScope.CurrentUser)

            writer.WriteValue(ProtectedData)
            writer.WritePropertyName("e")
            writer.WriteValue(RNG)
            s = Nothing

            Data.Clear
            ProtectedData.Clear
        End Sub

    End Class

End Namespace
