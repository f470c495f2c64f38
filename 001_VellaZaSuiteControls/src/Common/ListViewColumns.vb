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


        ''' <summary>
        ''' Gives each column of the list view named in List its text, position and width; a
        ''' column that is not Visible gets no width.
        ''' </summary>
        Public Sub Load()
            For Each column As Column In List
                Dim header As ColumnHeader = ListView.Columns(column.Name)
                If header Is Nothing Then Continue For
                header.Text = column.Text
                header.DisplayIndex = column.Index
                header.Width = If(column.Visible, column.Width, 0)
            Next
        End Sub

        ''' <summary>
        ''' Puts the list view's columns into List, in their order.
        ''' </summary>
        Public Sub Save()
            List.Clear()
            For Each header As ColumnHeader In ListView.Columns
                List.Add(New Column With {.Name = header.Name, .Text = header.Text, .Index = header.DisplayIndex, .Width = header.Width, .Visible = header.Width > 0})
            Next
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
