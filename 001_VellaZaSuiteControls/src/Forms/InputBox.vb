Namespace Forms

    ''' <summary>
    ''' The text-entry dialog of Input.ShowDialog and General.InputBox. ResultText holds the text
    ''' after OK, and Nothing after Cancel, or for an empty text unless AcceptBlankString is set.
    ''' </summary>
    Public Class InputBox
        Inherits Form

        ''' <summary>
        ''' Read again when the dialog is shown and when OK is clicked.
        ''' </summary>
        Private ReadOnly _options As Input.InputBoxOptions
        ''' <summary>
        ''' Stays Nothing after Cancel, and after OK with an empty text unless AcceptBlankString is
        ''' set.
        ''' </summary>
        Private _resultText As String
        Friend WithEvents graTop As New GradientPanel With {.Dock = DockStyle.Top, .Height = 64, .Borders = GradientPanel.BordersFlag.Bottom,
            .Image = My.Resources.document_edit, .ImageOffset = New Point(14, 16), .TitleBodyOffset = New Point(44, 14)}
        Friend WithEvents txtInput As New TextBoxEx With {.Location = New Point(12, 76), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
        ''' <summary>
        ''' Button1 is Cancel and Button2 is OK; the handlers below set the result.
        ''' </summary>
        Friend WithEvents graFooter As New GradientPanel With {.Dock = DockStyle.Bottom, .Height = 37, .Borders = GradientPanel.BordersFlag.Top,
            .DisplayGradient = False, .Button1Text = "&Cancel", .Button2Text = "&OK"}

        Public Sub New(ByVal title As String, ByVal body As String, ByVal defaultText As String, ByVal options As Input.InputBoxOptions)
            _options = options
            Text = title
            graTop.Title = title
            graTop.Body = body
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            txtInput.Multiline = options.HasFlag(Input.InputBoxOptions.Multiline)
            ' A multi-line box takes Enter as a new line instead of passing it to the dialog's
            ' buttons.
            txtInput.AcceptsReturn = txtInput.Multiline
            txtInput.UseSystemPasswordChar = options.HasFlag(Input.InputBoxOptions.Password)
            If options.HasFlag(Input.InputBoxOptions.Number) Then txtInput.Options = TextBoxEx.InputOptions.Number
            ' If both flags are given, FileSystemSafe wins, because it is assigned last.
            If options.HasFlag(Input.InputBoxOptions.FileSystemSafe) Then txtInput.Options = TextBoxEx.InputOptions.FileSystemSafe
            ' 210 high for multi-line input, 150 otherwise, 400 wide in both cases.
            ClientSize = New Size(400, If(txtInput.Multiline, 210, 150))
            ' The width leaves the 12-pixel left margin on the right too (400 - 24 = 376). A
            ' single-line box keeps its own height.
            txtInput.Size = New Size(ClientSize.Width - 24, If(txtInput.Multiline, 84, txtInput.Height))
            txtInput.Text = defaultText
            Controls.AddRange({txtInput, graTop, graFooter})
        End Sub

        Public ReadOnly Property ResultText As String
            Get
                Return _resultText
            End Get
        End Property

        Private Sub InputBox_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            graFooter.SetupDefaultButtons()
            txtInput.Focus()
            ' UnselectedText puts the caret after the last character; otherwise the whole default
            ' text is selected, so typing replaces it.
            If _options.HasFlag(Input.InputBoxOptions.UnselectedText) Then txtInput.Select(txtInput.TextLength, 0) Else txtInput.SelectAll()
        End Sub

        Private Sub graFooter_Button1Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles graFooter.Button1Clicked
            DialogResult = DialogResult.Cancel
        End Sub

        Private Sub graFooter_Button2Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles graFooter.Button2Clicked
            ' With an empty text and no AcceptBlankString the dialog still returns OK, but
            ' ResultText stays Nothing, so callers must check it.
            If txtInput.Text <> "" OrElse _options.HasFlag(Input.InputBoxOptions.AcceptBlankString) Then _resultText = txtInput.Text
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
