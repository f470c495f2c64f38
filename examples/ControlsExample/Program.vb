Imports VellaZa.Suite.Controls

Module Program
    ''' <summary>
    ''' A form with a header, a colour swatch, a text box for numbers and a button that opens the
    ''' colour picker on the swatch's colour.
    ''' </summary>
    Sub Main()
        Application.EnableVisualStyles()
        Dim form As New Form With {.Text = "Controls example", .ClientSize = New Size(360, 200)}
        Dim header As New GradientPanel With {.Dock = DockStyle.Top, .Height = 60, .Title = "Pick a colour", .Body = "Click the swatch or the button."}
        Dim swatch As New SimpleLabel With {.SwatchPicker = True, .SwatchColor = Color.SteelBlue, .Location = New Point(20, 80), .Size = New Size(86, 29)}
        Dim amount As New TextBoxEx With {.Options = TextBoxEx.InputOptions.Number, .CueBanner = "Numbers only", .Location = New Point(20, 125), .Width = 150}
        Dim pick As New VellaZa.Suite.Controls.Button With {.Text = "Colour...", .Location = New Point(200, 80), .Size = New Size(130, 40)}
        AddHandler pick.Click, Sub()
                                   Dim picker As New ColorPicker With {.Color = swatch.SwatchColor, .Title = "Swatch colour"}
                                   If picker.ShowDialog(form) = DialogResult.OK Then swatch.SwatchColor = picker.Color
                               End Sub
        form.Controls.AddRange({swatch, amount, pick, header})
        Application.Run(form)
    End Sub
End Module
