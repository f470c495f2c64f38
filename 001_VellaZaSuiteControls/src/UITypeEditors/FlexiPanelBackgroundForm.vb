Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design

Namespace UITypeEditors
''' <summary>
''' The Fill panel is added to Controls before the header and footer, so those two dock first and
''' the work area takes only the space left between them.
''' </summary>
Friend Class FlexiPanelBackgroundForm
    Private _editorService As IWindowsFormsEditorService
    Private _userFired As Boolean

    Public Sub New(ByVal itemCollection As Object, ByVal editorService As IWindowsFormsEditorService)
        MyBase.New()
        'this call is required by the windows forms designer.
        InitializeComponent()

        'add any initialization after the InitializeComponent() call.
        _editorService = editorService
    End Sub

    Private Sub FlexiPanelBackgroundForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub FlexiPanelBackgroundForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub
End Class
End Namespace
