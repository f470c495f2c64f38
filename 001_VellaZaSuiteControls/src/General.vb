' Shared helpers that show a modal text-input dialog and return what the user typed. Every
' InputBox overload fills in the missing arguments and hands off to the five-argument version.
' That version builds a Forms.InputBox, optionally swaps in the header image, shows the dialog and
' reads ResultText before the Using block disposes the form.
Imports VellaZa.Suite.Controls.Forms

Public Class General

#Region "Input Dialog"
    ' Input Dialog
    <Flags()> Public Enum InputBoxOptions As Integer
        None = 0
        Multiline = &H1
        [Password] = &H2
        [Number] = &H4
        UnselectedText = &H8
        AcceptBlankString = &H10
        FileSystemSafe = &H20
    End Enum

    Public Shared Function InputBox(ByVal title As String, ByVal body As String) As String
        Return InputBox(title, body, String.Empty, Nothing, InputBoxOptions.None)
    End Function

    Public Shared Function InputBox(ByVal title As String, ByVal body As String, ByVal options As InputBoxOptions) As String
        Return InputBox(title, body, String.Empty, Nothing, options)
    End Function

    Public Shared Function InputBox(ByVal title As String, ByVal body As String, ByVal defaultText As String) As String
        Return InputBox(title, body, defaultText, Nothing, InputBoxOptions.None)
    End Function

    Public Shared Function InputBox(ByVal title As String, ByVal body As String, ByVal defaultText As String, ByVal options As InputBoxOptions) As String
        Return InputBox(title, body, defaultText, Nothing, options)
    End Function

    ''' <summary>
    ''' All other overloads end here, passing String.Empty as the default text and Nothing as the
    ''' image when the caller gives none.
    ''' </summary>
    Public Shared Function InputBox(ByVal title As String, ByVal body As String, ByVal defaultText As String, ByVal image As Image, ByVal options As InputBoxOptions) As String

        Using dialog As New Forms.InputBox(title, body, defaultText, options)

            ' The header image on graTop is replaced only when a caller supplies one; otherwise
            ' the dialog keeps whatever image it already has.
            If image IsNot Nothing Then
                dialog.graTop.Image = image
            End If

            dialog.ShowDialog()
            ' ResultText is read while the dialog still exists; returning from inside Using still
            ' disposes the form afterwards.
            Return dialog.ResultText
        End Using

    End Function

#End Region

End Class
