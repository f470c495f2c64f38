' Holds what ImageComboBox needs to draw one entry: display text, an image and a separator flag,
' plus an arbitrary Data object carried for the caller. The constructors only assign properties.
' Values that are not passed keep the field defaults: empty text, no image, ImageIndex -1 and not
' a separator.
Imports System.ComponentModel

Public Class ImageComboItem
    Sub New()

    End Sub

    Dim _isSeperator As Boolean
    Dim _imageIndex As Integer = -1
    Dim _image As Image
    Dim _text As String = ""
    Dim _data As Object
    ''' <summary>
    ''' When true, ImageComboBox.OnDrawItem skips the image, text and highlighting and draws a
    ''' divider line across the row instead.
    ''' </summary>
    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue(False)> _
    Public Property IsSeperator() As Boolean
        Get
            Return _isSeperator
        End Get
        Set(ByVal value As Boolean)
            _isSeperator = value
        End Set
    End Property

    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue(-1)> _
    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(ByVal value As Integer)
            _imageIndex = value
        End Set
    End Property

    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue(GetType(Image), "")> _
    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
        End Set
    End Property

    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue("")> _
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    <System.ComponentModel.Description(""), CategoryAttribute(""), BrowsableAttribute(True), DefaultValue(GetType(Object), "")> _
    Public Property Data() As Object
        Get
            Return _data
        End Get
        Set(ByVal value As Object)
            _data = value
        End Set
    End Property

    Public Sub New(ByVal text As String)
        Me.Text = text
    End Sub

    Public Sub New(ByVal text As String, ByVal image As Image)
        Me.Text = text
        Me.Image = image
    End Sub

    Public Sub New(ByVal text As String, ByVal image As Image, ByVal data As Object)
        Me.Text = text
        Me.Image = image
        Me.Data = data
    End Sub

    ''' <summary>
    ''' This form sets only ImageIndex and leaves Image as Nothing, so ImageComboBox draws the text
    ''' with no picture and no image offset.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal imageIndex As Integer)
        Me.Text = text
        Me.ImageIndex = imageIndex
    End Sub

    ''' <summary>
    ''' ComboBox displays and matches entries through ToString, so Text is the string shown for this
    ''' item.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Text
    End Function
End Class
