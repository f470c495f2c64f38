Imports System.ComponentModel
Imports System.ComponentModel.Design

Public Class ListPageItemCollectionEditor
    Inherits CollectionEditor
    '
    ' ************************************************************
    ' * Class --> ListPageItemCollectionEditor
    ' *
    ' * Purpose --> Provides a User Interface for editing the ListPageItemCollection.
    ' * Base Class --> CollectionEditor.
    ' *
    ' ************************************************************
    '
    Public Sub New(ByVal type As Type)
        MyBase.New(type)
    End Sub


    ''' <summary>
    ''' New pages made in the editor start with the text "ListPageItem".
    ''' </summary>
    Protected Overrides Function CreateInstance(ByVal itemType As Type) As Object
        ' create the new ListPageItem
        Dim p As ListPageItem = New ListPageItem("ListPageItem")
        ' return the ListPageItem
        Return p
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim val As Object = MyBase.EditValue(context, provider, value)
        ' The tree is rebuilt after the dialog closes so edits show at once. This only works when
        ' the edited property belongs to a single ListPage; otherwise the rebuild is skipped.
        Dim lp As ListPage = If(context Is Nothing, Nothing, TryCast(context.Instance, ListPage))
        If lp IsNot Nothing Then lp.BuildPages()
        Return val
    End Function

End Class
