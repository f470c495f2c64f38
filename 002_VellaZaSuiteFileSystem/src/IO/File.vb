Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace IO

    ''' <summary>
    ''' Shared file helpers; the private constructor blocks instances.
    ''' </summary>
    Public NotInheritable Class File

        Private Sub New()
        End Sub

        Public Shared Function Exists(ByVal path As String) As Boolean
            Return Global.System.IO.File.Exists(path)
        End Function

        ''' <summary>
        ''' Deletes the file if it is there.
        ''' </summary>
        Public Shared Sub Delete(ByVal path As String)
            If Exists(path) Then Global.System.IO.File.Delete(path)
        End Sub

        ''' <summary>
        ''' The size of the file in bytes.
        ''' </summary>
        Public Shared Function FileSize(ByVal path As String) As Long
            Return New Global.System.IO.FileInfo(path).Length
        End Function

        ''' <summary>
        ''' Saves objects to and loads them from JSON files. Versions are written as text, as
        ''' Version cannot be read back from its properties.
        ''' </summary>
        Public NotInheritable Class Serializer

            Private Sub New()
            End Sub

            <Flags()>
            Public Enum SerializerOptions
                None = 0
            End Enum

            Public Shared Function LoadJson(Of T)(ByVal fileName As String, ByVal options As SerializerOptions) As T
                Return JsonConvert.DeserializeObject(Of T)(Global.System.IO.File.ReadAllText(fileName), New VersionConverter())
            End Function

            Public Shared Sub SaveJson(ByVal value As Object, ByVal fileName As String, ByVal options As SerializerOptions)
                Global.System.IO.File.WriteAllText(fileName, JsonConvert.SerializeObject(value, Formatting.Indented, New VersionConverter()))
            End Sub

        End Class

    End Class

End Namespace
