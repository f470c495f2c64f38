Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization
Imports System.Reflection

Public Class ListPageItemConverter
    Inherits ExpandableObjectConverter

    '
    ' ************************************************************
    ' * Class --> ListPageItemConverter
    ' *
    ' * Purpose --> Provides a way to convert between types.
    ' * Object being Converted is a ListPageItem Object.
    ' *
    ' ************************************************************
    '
    
    ' is used to know if this specific type can be converted into another type
    Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
        ' Supporting InstanceDescriptor lets the designer write each page as a New
        ' ListPageItem(text) call.
        If destinationType Is GetType(InstanceDescriptor) Or destinationType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertTo(context, destinationType)
    End Function
    
    Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        Dim item As ListPageItem = DirectCast(value, ListPageItem)
        If destinationType Is GetType(String) Then
            Return item.Text
        End If

        If destinationType Is GetType(InstanceDescriptor) AndAlso TypeOf value Is ListPageItem Then
            Dim ci As ConstructorInfo = GetType(ListPageItem).GetConstructor(New Type(0) {GetType(String)})
            If ci IsNot Nothing Then
                ' This descriptor is marked incomplete, so Text is passed to the constructor and
                ' other properties such as Image are written separately.
                Return New InstanceDescriptor(ci, New Object(0) {item.Text}, False)
            End If
        End If

        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If value.[GetType]() Is GetType(String) Then
            Try
                ' Only the text before the first comma is kept. For example, "Home,1" gives a page
                ' named "Home".
                Dim strValue As String() = CStr(value).Split(","c)
                Return New ListPageItem(strValue(0))
            Catch ex As Exception
                ' Any failure is wrapped, and the original exception is kept as the inner
                ' exception.
                Throw New Exception("Could not convert the value within ConvertFrom().", ex)
            End Try
        End If

        Return MyBase.ConvertFrom(context, culture, value)
    End Function

End Class
