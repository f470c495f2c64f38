Imports System.Windows.Forms
Imports System.Collections.Generic

Imports VellaZa.Suite.Controls.Utility

Imports Newtonsoft.Json

Namespace Common
Partial Public Class ListView

    Public Class Columns
        Public Property ListView As System.Windows.Forms.ListView

        ''' <summary>
        ''' Starts as Nothing and nothing here creates the list, so callers assign it before use.
        ''' </summary>
        Public Property List As List(Of Column)


        Public Sub New(listView As System.Windows.Forms.ListView)
            Me.ListView = listView
        End Sub


        Public Sub Load()

        End Sub

        Public Sub Save()

        End Sub


        ''' <summary>
        ''' Holds one column's name, header text, position, width and visibility.
        ''' </summary>
        Public Class Column
            Public Property Name As String
            Public Property Text As String
            Public Property Index As Integer
            Public Property Width As Integer
            Public Property Visible As Boolean

            Public Sub New()
            End Sub
        End Class
    End Class

End Class
End Namespace
