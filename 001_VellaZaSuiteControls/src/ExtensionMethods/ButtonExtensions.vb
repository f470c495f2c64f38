#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports VellaZa.Suite.Controls.Utility.Win32

Imports System.Runtime.CompilerServices

#End Region

Namespace ExtensionMethods

''' <summary>
''' Contains extension methods for <see cref="Button"/>.
''' </summary>
Public Module ButtonExtensions

#Region " Constants "

    ''' <summary>
    ''' The button set image Windows message to be used
    ''' within User32.dll native call.
    ''' </summary>
    Private Const BM_SETIMAGE As UInteger = &HF7

#End Region

#Region " Public Extension Methods "

    ''' <summary>  
    ''' Assigns an image to a <see cref="System.Windows.Forms.Button"/>.
    ''' </summary>
    ''' <param name="button">
    ''' The <see cref="Button"/>.
    ''' </param>
    ''' <param name="image">
    ''' The <see cref="Image"/> to assign.
    ''' </param>
    ''' <exception cref="ArgumentNullException">
    ''' Parameter 'button' cannot be 'null' or disposed.
    ''' </exception>
    <Runtime.CompilerServices.Extension>
    Public Sub SetImage(ByVal button As System.Windows.Forms.Button, ByVal image As Bitmap)
        ' A disposed button is rejected with the same ArgumentNullException as Nothing, before
        ' Handle is read.
        If (button Is Nothing) OrElse button.IsDisposed Then
            Throw New ArgumentNullException("button",
                  String.Format("The {0} parameter is null (Nothing in Visual Basic) or is disposed.", NameOf(button)))
        End If
        ' The bitmap becomes an icon handle, hence the icon image type in wParam, and a null image
        ' sends a zero handle. Reading Handle creates the button's window if it has none yet.
        ' The handle of the image being replaced is returned and destroyed.
        Dim previous As IntPtr = User32.UnsafeNativeMethods.SendMessage(button.Handle, BM_SETIMAGE, New IntPtr(CInt(ImageType.Icon)), If(image Is Nothing, IntPtr.Zero, New IntPtr(image.GetHicon().ToInt32())))
        If previous <> IntPtr.Zero Then
            User32.UnsafeNativeMethods.DestroyIcon(previous)
        End If
    End Sub

#End Region

End Module

End Namespace
