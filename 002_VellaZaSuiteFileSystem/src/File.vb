''' <summary>
''' File helpers reached as File.General.
''' </summary>
Public NotInheritable Class File

    Private Sub New()
    End Sub

    Public NotInheritable Class General

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Deletes the file if it is there.
        ''' </summary>
        Public Shared Sub Delete(ByVal path As String)
            IO.File.Delete(path)
        End Sub

    End Class

End Class
