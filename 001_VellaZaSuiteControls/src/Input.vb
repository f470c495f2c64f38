Imports System.ComponentModel
''' <summary>
''' Shared entry points for the text-entry dialog. Every overload ends in the five-argument
''' ShowDialog.
''' </summary>
Public Class Input

#Region "Input Box Options"

    ''' <summary>
    ''' Options to change the behaviour of the input box.
    ''' </summary>
    <Flags, EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum InputBoxOptions
        ''' <summary>
        ''' Values are powers of two so options combine with Or, for example Password Or Number is
        ''' 6.
        ''' </summary>
        None = 0

        ''' <summary>
        ''' Opens as a multiline control
        ''' </summary>
        Multiline = 1

        ''' <summary>
        ''' Texts return as a series of asterisks.
        ''' </summary>
        Password = 2

        ''' <summary>
        ''' Only Number(0123456789) Will be Acceptable.
        ''' </summary>
        Number = 4

        ''' <summary>
        ''' Nothing highlighted at start
        ''' </summary>
        UnselectedText = 8

        ''' <summary>
        ''' Accept blank string as a string (not null)
        ''' </summary>
        AcceptBlankString = 16

        ''' <summary>
        ''' File system safe
        ''' </summary>
        FileSystemSafe = 32
    End Enum

#End Region 'Input Box Options

    Public Shared Function ShowDialog(title As String, body As String) As String

        Return ShowDialog(title, body, "", Nothing, InputBoxOptions.None)

    End Function

    Public Shared Function ShowDialog(title As String, body As String, options As InputBoxOptions) As String

        Return ShowDialog(title, body, "", Nothing, options)

    End Function

    Public Shared Function ShowDialog(title As String, body As String, defaultText As String) As String

        Return ShowDialog(title, body, defaultText, Nothing, InputBoxOptions.None)

    End Function

    Public Shared Function ShowDialog(title As String, body As String, defaultText As String, options As InputBoxOptions) As String

        Return ShowDialog(title, body, defaultText, Nothing, options)

    End Function

    Public Shared Function ShowDialog(title As String, body As String, defaultText As String, image As Image, options As InputBoxOptions) As String

        ' Using disposes the dialog only after ResultText has been read for the return value.
        Using msg As New Forms.InputBox(title, body, defaultText, options)
            ' When no image is passed, the header keeps the image it already has.
            If image IsNot Nothing Then
                msg.graTop.Image = image
            End If

            ' The dialog result is not checked, so the text comes from ResultText however the
            ' dialog was closed.
            msg.ShowDialog()
            Return msg.ResultText
        End Using

    End Function

End Class
