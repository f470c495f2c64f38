''' <summary>
''' Picks a folder through a modal form. Each ShowDialog overload that takes a parent builds a new
''' Forms.FolderDialogForm, passing this instance to it, and sets the form's tvwItems.Options from
''' either the argument or the Options property. It then shows the form modally and disposes it in a
''' Finally block, even if showing throws. _selectedPath is Friend, so code elsewhere in the
''' assembly can write it; this class never assigns it, and SelectedPath only reads it. The
''' parameterless ShowDialog always throws.
''' </summary>
Public Class FolderDialog
    ''' <summary>
    ''' Each call replaces this form and disposes it before returning, so afterwards the field
    ''' points to a disposed form.
    ''' </summary>
    Private folderDialogForm As Forms.FolderDialogForm

    <ComponentModel.Category("Appearance")> _
    <ComponentModel.Description("")> _
    <ComponentModel.Browsable(True)> _
    <ComponentModel.DefaultValue("Browse...")> _
    Public Property Title() As String = "Browse..."

    <ComponentModel.Category("Appearance")> _
    <ComponentModel.Description("")> _
    <ComponentModel.Browsable(True)> _
    <ComponentModel.DefaultValue("")> _
    Public Property Description() As String = String.Empty

    <ComponentModel.Category("Appearance")> _
    <ComponentModel.Description("")> _
    <ComponentModel.Browsable(True)> _
    <ComponentModel.DefaultValue(True)> _
    Public Property ShowNewFolderButton() As Boolean = True

    <ComponentModel.Category("")> _
    <ComponentModel.Description("")> _
    <ComponentModel.Browsable(True)> _
    <ComponentModel.DefaultValue(GetType(FolderTreeView.FolderOptions), "All")> _
    Public Property Options() As FolderTreeView.FolderOptions = FolderTreeView.FolderOptions.All

    <ComponentModel.Category("")> _
    <ComponentModel.Description("")> _
    <ComponentModel.Browsable(True)> _
    <ComponentModel.DefaultValue(False)> _
    Public Property CheckBoxes() As Boolean

    ''' <summary>
    ''' The path of the folder chosen when the dialog last closed with OK.
    ''' </summary>
    Public ReadOnly Property SelectedPath() As String
        Get
            Return _selectedPath
        End Get
    End Property
    Friend _selectedPath As String


    Public Shadows Function ShowDialog(ByVal parent As System.Windows.Forms.IWin32Window, ByVal folderOptions As FolderTreeView.FolderOptions) As System.Windows.Forms.DialogResult
        folderDialogForm = New Forms.FolderDialogForm(Me)
        ' The argument applies to this call only; the Options property keeps its value.
        folderDialogForm.tvwItems.Options = folderOptions
        Try
            Return folderDialogForm.ShowDialog(parent)
        Finally
            ' This runs after the result is captured, so disposing does not change the returned
            ' DialogResult.
            folderDialogForm.Dispose()
        End Try
    End Function

    Public Shadows Function ShowDialog(ByVal parent As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        folderDialogForm = New Forms.FolderDialogForm(Me)
        folderDialogForm.tvwItems.Options = Options
        Try
            Return folderDialogForm.ShowDialog(parent)
        Finally
            folderDialogForm.Dispose()
        End Try
    End Function

    Public Shadows Function ShowDialog() As System.Windows.Forms.DialogResult
        ' Callers must pass a parent window, because this overload always throws.
        Throw New NotImplementedException("Please use the ShowDialog(parent) method instead; this version of the method will be implemented once the other one is complete.")
    End Function
End Class
