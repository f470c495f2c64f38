Imports VellaZa.Suite.Controls.Utility
Imports VellaZa.Suite.Controls.Utility.Win32.User32

''' <summary>
''' The command-link style and the native messages below only apply on Vista or later. On older
''' Windows the control behaves as a plain Button.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Button))>
<System.ComponentModel.DefaultEvent("Click")>
<System.ComponentModel.DefaultProperty("Text")>
Public Class CommandLink
    Inherits System.Windows.Forms.Button
    Private Const BCM_FIRST As UInteger = 5632
    Private Const BCM_SETSHIELD As UInteger = 5644
    Private Const BS_COMMANDLINK As UInteger = 14
    Private Const BCM_SETNOTE As UInteger = 5641
    Private Const BS_BITMAP As UInteger = 128
    Private Const BS_ICON As UInteger = 64
    Private Const BS_TEXT As UInteger = 0
    Private Const BM_GETIMAGE As UInteger = 246
    Private Const BM_SETIMAGE As UInteger = 247
    Private Const IMAGE_BITMAP As UInteger = 0
    Private Const IMAGE_ICON As UInteger = 1
    Private Const GWL_STYLE As Integer = -16
    Private Const GWL_EXSTYLE As Integer = -20

    Private _displayUacShield As Boolean
    Private _image As Bitmap
    Private _hIcon As IntPtr = IntPtr.Zero
    Private _note As String = ""
    Private _isCommandLink As Boolean

    Public Sub New()
        ' FlatStyle.System lets Windows draw the button itself, which the command-link style
        ' relies on.
        If OperatingSystem.IsWindowsVistaOrAbove() Then
            _isCommandLink = True
            MyBase.FlatStyle = System.Windows.Forms.FlatStyle.System
        End If
    End Sub

    ''' <summary>
    ''' The command-link style bit is added only when the handle is created. On older Windows the
    ''' button is created unchanged.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            If Not OperatingSystem.IsWindowsVistaOrAbove() Then
                Return MyBase.CreateParams
            Else
                Dim cParams As CreateParams = MyBase.CreateParams
                cParams.Style = CInt(cParams.Style Or BS_COMMANDLINK)
                Return cParams
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets whether a UAC shield is displayed on the CommandLink.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.DefaultValue(False)>
    <ComponentModel.Description("Determines if the UAC shield is displayed as the Image for the CommandLink.")>
    <ComponentModel.Browsable(True)>
    Public Property DisplayUacShield() As Boolean
        Get
            Return _displayUacShield
        End Get
        Set(value As Boolean)
            ' On older Windows the setter returns before storing the value, so the getter keeps
            ' returning False.
            If Not OperatingSystem.IsWindowsVistaOrAbove() Then
                Return
            End If
            _displayUacShield = value
            ' Reading Me.Handle creates the window handle if it does not exist yet.
            UnsafeNativeMethods.SendMessage(Me.Handle, BCM_SETSHIELD, IntPtr.Zero, _displayUacShield)
        End Set
    End Property

    ''' <summary>
    ''' The image to display on the CommandLink
    ''' </summary>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.DefaultValue(GetType(Bitmap), Nothing)>
    <ComponentModel.Description("The image that is displayed on a CommandLink control.")>
    <ComponentModel.Browsable(True)>
    Public Shadows Property Image() As Bitmap
        Get
            Return _image
        End Get
        Set(value As Bitmap)
            ' The value is stored before the OS check, so the getter returns it on every Windows
            ' version.
            _image = value
            ' Manually set the image according to the OS
            If Not OperatingSystem.IsWindowsVistaOrAbove() Then
                MyBase.Image = _image
            Else
                Dim oldIcon As IntPtr = _hIcon
                If Not (_image Is Nothing) Then
                    ' The wParam of 1 matches IMAGE_ICON, because GetHicon hands over an icon
                    ' handle, not a bitmap. Each set creates a new icon handle and the previous
                    ' one is destroyed.
                    _hIcon = _image.GetHicon()
                    UnsafeNativeMethods.SendMessage(Me.Handle, BM_SETIMAGE, New IntPtr(1), _hIcon)
                Else
                    ' A zero handle removes the image from the native button.
                    _hIcon = IntPtr.Zero
                    UnsafeNativeMethods.SendMessage(Me.Handle, BM_SETIMAGE, New IntPtr(1), IntPtr.Zero)
                End If
                If oldIcon <> IntPtr.Zero Then
                    UnsafeNativeMethods.DestroyIcon(oldIcon)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Note that is sent to the CommandLink
    ''' </summary>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.DefaultValue("")>
    <ComponentModel.Description("The description text to display on a CommandLink control.")>
    <ComponentModel.Browsable(True)>
    Public Property Note() As String
        Get
            Return _note
        End Get
        Set(value As String)
            ' The note is kept on every OS but is only sent to the control on Vista or later.
            _note = value
            If Not OperatingSystem.IsWindowsVistaOrAbove() Then
                Return
            End If
            UnsafeNativeMethods.SendMessage(Me.Handle, BCM_SETNOTE, IntPtr.Zero, _note)
        End Set
    End Property

    ''' <summary>
    ''' Returns true if and only if the CommandLink was instantiated on a machine that supports real CommandLinks; i.e. an OS that is Vista or later
    ''' </summary>
    Public ReadOnly Property IsCommandLink() As Boolean
        Get
            ' This is set once in the constructor and never changes afterwards.
            Return _isCommandLink
        End Get
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
        If _hIcon <> IntPtr.Zero Then
            UnsafeNativeMethods.DestroyIcon(_hIcon)
            _hIcon = IntPtr.Zero
        End If
    End Sub
End Class
