<System.ComponentModel.DefaultProperty("Color")>
<System.Drawing.ToolboxBitmap(GetType(ColorPicker), "ColorPicker.bmp")>
Public Class ColorPicker
    Private _title As String
    Private _color As System.Drawing.Color
    Private _colorChangeCallback As ColorChangingCallback

    Public Sub New()
        _title = "Color Picker"
        ' Color stays Empty until it is set or a dialog has been shown.
        _color = System.Drawing.Color.Empty
    End Sub

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
        End Set
    End Property

    Public Property Color() As System.Drawing.Color
        Get
            Return _color
        End Get
        Set(value As System.Drawing.Color)
            _color = value
        End Set
    End Property

    <System.ComponentModel.Category("")>
    <ComponentModel.Description("")>
    <ComponentModel.Browsable(True)>
    Public Property ColorChangeCallback() As ColorChangingCallback
        Get
            Return _colorChangeCallback
        End Get
        Set(value As ColorChangingCallback)
            _colorChangeCallback = value
        End Set
    End Property

    ''' <summary>
    ''' Brings up the dialog, with the current title and color
    ''' </summary>
    Public Function ShowDialog() As System.Windows.Forms.DialogResult
        ' A parent of Nothing shows the dialog with no owner form.
        Return ShowDialog(Nothing, Title, Color)
    End Function

    ''' <summary>
    ''' Brings up the dialog over the specified parent, with the current title and color
    ''' </summary>
    Public Function ShowDialog(parent As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
        Return ShowDialog(parent, Title, Color)
    End Function

    ''' <summary>
    ''' Brings up the dialog, with the current title, and the specified color
    ''' </summary>
    Public Function ShowDialog(parent As System.Windows.Forms.Form, Colour As System.Drawing.Color) As System.Windows.Forms.DialogResult
        ' This passes the callback set through ColorChangeCallback, so it is kept. The parameterless
        ' overloads keep it too, since they chain through here.
        Return ShowDialog(parent, Title, Colour, ColorChangeCallback)
    End Function

    ''' <summary>
    ''' Brings up the dialog, with the specified title, and color
    ''' </summary>
    Public Function ShowDialog(parent As System.Windows.Forms.Form, title As String, Colour As System.Drawing.Color) As System.Windows.Forms.DialogResult
        Return ShowDialog(parent, title, Colour, ColorChangeCallback)
    End Function

    ''' <summary>
    ''' Brings up the dialog, with the specified title, color, and the specified action to run every time the color changes
    ''' </summary>
    Public Function ShowDialog(parent As System.Windows.Forms.Form, title As String, Colour As System.Drawing.Color, colorChangeCallback As ColorChangingCallback) As System.Windows.Forms.DialogResult
        ' The arguments overwrite the stored properties, so later calls without arguments reuse
        ' them.
        Me.Title = title
        Me.Color = Colour
        Me.ColorChangeCallback = colorChangeCallback
        ' Using disposes the dialog once ShowDialog returns.
        Using cp = New ColorPickerControl.ColorPicker(Me.Title, Me.Color, Me.ColorChangeCallback)
            Dim result = cp.ShowDialog(parent)
            ' The colour is read back from the dialog whatever DialogResult comes back, Cancel
            ' included.
            Me.Color = cp.Color
            Return result
        End Using
    End Function

    ''' <summary>
    ''' Calling ColorChanged raises ColorHasChanged to every attached handler. It does nothing when
    ''' none are attached.
    ''' </summary>
    Public Class ColorChangingCallback
        Public Event ColorHasChanged(newColor As System.Drawing.Color)
        Public Sub ColorChanged(newColor As System.Drawing.Color)
            RaiseEvent ColorHasChanged(newColor)
        End Sub
    End Class
End Class
