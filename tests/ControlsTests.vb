Imports System.Reflection
Imports VellaZa.Suite.Controls
Imports VellaZa.Suite.Controls.Common
Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The cursor position and open forms are global, so the assembly attribute above runs these tests
''' one at a time.
''' </summary>
Public Class ControlsTests

    ''' <summary>
    ''' Raising OnKeyPress directly lets Handled show whether the box rejected the key.
    ''' </summary>
    Private Shared Sub Press(ByVal control As Control, ByVal key As Char, ByRef handled As Boolean)
        Dim e As New KeyPressEventArgs(key)
        Raise(control, "OnKeyPress", e)
        handled = e.Handled
    End Sub

    <Fact>
    Public Sub ControlsShowWithTheCallersValues()
        Dim image As New Bitmap(16, 16)
        Dim button As New VellaZa.Suite.Controls.Button With {.Text = "Save", .TextBody = "Keep the changes", .Image = image, .Size = New Size(200, 50)}
        Dim combo As New ComboBoxEx With {.Top = 60}
        combo.Items.Add(New ComboBoxEx.ComboBoxExItem With {.Text = "One", .Image = image})
        combo.Items.Add(New ComboBoxEx.ComboBoxExItem With {.Text = "Two", .TextSubtitle = "second"})
        Dim panel As New GradientPanel With {.Title = "Title", .Body = "Body", .Button1Text = "Cancel", .Button2Text = "OK", .Top = 100, .Size = New Size(400, 80)}
        Dim html As New HtmlLabel With {.Text = "plain <b>bold</b> <i>it</i><font color=red>red</font>", .Top = 200, .Size = New Size(300, 40)}
        Using form As System.Windows.Forms.Form = Show(button, combo, panel, html)
            Dim changed As ComboBoxEx.ComboBoxExItem = Nothing
            ' SelectedItemChanged reports the newly chosen item object itself.
            AddHandler combo.SelectedItemChanged, Sub(s, e) changed = e.NewItem
            combo.SelectedIndex = 1
            Assert.Equal("Two", changed.Text)
            Dim zero As New ComboBoxEx.ComboBoxExItem With {.Text = "Zero"}
            ' Inserting and replacing through ComboBoxEx.Items must place the same instances in
            ' the base ComboBox list.
            combo.Items.Insert(0, zero)
            Assert.Same(zero, DirectCast(combo, System.Windows.Forms.ComboBox).Items(0))
            Dim replacement As New ComboBoxEx.ComboBoxExItem With {.Text = "New"}
            combo.Items(0) = replacement
            Assert.Same(replacement, DirectCast(combo, System.Windows.Forms.ComboBox).Items(0))

            Dim clicked As Boolean
            AddHandler panel.Button1Clicked, Sub(s, e) clicked = True
            ' SetupDefaultButtons wires Button1 as the form's CancelButton, so Escape acts like a
            ' click on it.
            panel.SetupDefaultButtons()
            Assert.Same(form.CancelButton, panel.Button1)
            panel.Button1.PerformClick()
            Assert.True(clicked)

            Using shot As New Bitmap(html.Width, html.Height)
                html.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
                ' Only the <font color=red> run can produce pixels with R > 200 and G < 80. After
                ' the text changes to "ab", none may remain.
                Assert.Contains(Pixels(shot), Function(c) c.R > 200 AndAlso c.G < 80)
            End Using
            html.Text = "ab"
            Using shot As New Bitmap(html.Width, html.Height)
                html.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
                Assert.DoesNotContain(Pixels(shot), Function(c) c.R > 200 AndAlso c.G < 80)
            End Using
            ' A reset font falls back to the label's starting font.
            html.Font = Nothing
            Assert.Equal("Tahoma", html.Font.Name)
        End Using
    End Sub

    <Fact>
    Public Sub ManagedMagnifierCentresTheCursor()
        Dim target As New Panel With {.BackColor = Color.White, .Size = New Size(400, 300)}
        ' The 10×10 spot is centred at (200,150). With zoom 4, the 160-pixel view covers 40 source
        ' pixels, so the cursor at the spot's centre must show black at view pixel (80,80).
        Dim spot As New Panel With {.BackColor = Color.Black, .Bounds = New Rectangle(195, 145, 10, 10)}
        target.Controls.Add(spot)
        Dim magnifier As New ManagedMagnifier With {.Left = 420, .Size = New Size(160, 160), .Zoom = 4, .ShowGrid = False, .ShowCrosshair = False}
        Using form As System.Windows.Forms.Form = Show(target, magnifier)
            magnifier.Enabled = True
            Cursor.Position = spot.PointToScreen(New Point(5, 5))
            Dim settled As Date = Date.Now.AddMilliseconds(300)
            ' Gives the magnifier 300 ms to follow the new cursor position before it is drawn.
            WaitFor(Function() Date.Now > settled)
            Using shot As New Bitmap(160, 160)
                magnifier.DrawToBitmap(shot, New Rectangle(0, 0, 160, 160))
                Assert.Equal(Color.Black.ToArgb(), shot.GetPixel(80, 80).ToArgb())
            End Using
            ' Below a zoom of 0.5 the grid still draws a line at every pixel.
            magnifier.ShowGrid = True
            ' There is no assertion here; the draw at zoom 0.4 with the grid shown must simply
            ' complete without throwing.
            magnifier.Zoom = 0.4F
            Using shot As New Bitmap(160, 160)
                magnifier.DrawToBitmap(shot, New Rectangle(0, 0, 160, 160))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TextBoxExFiltersInputByItsOptions()
        ' Number accepts digits and rejects letters; NumberWithPlusMinus also lets a sign through.
        Dim box As New TextBoxEx With {.Options = TextBoxEx.InputOptions.Number}
        Dim invalid As New List(Of String)
        AddHandler box.InvalidInputEntered, Sub(s, e) invalid.AddRange(e.InvalidInputCharacters)
        Using Show(box)
            Dim handled As Boolean
            Press(box, "7"c, handled) : Assert.False(handled)
            Press(box, "x"c, handled) : Assert.True(handled)
            box.Options = TextBoxEx.InputOptions.NumberWithPlusMinus
            Press(box, "-"c, handled) : Assert.False(handled)

            Dim accepted As Integer, acceptedBy As Object = Nothing, clicked As String = Nothing
            AddHandler box.TextDelayedAcceptanceChanged, Sub(s, e)
                                                             accepted += 1
                                                             acceptedBy = s
                                                         End Sub
            AddHandler box.ButtonClicked, Sub(s, e) clicked = e.Button.Key
            box.DelayedAcceptance = True
            ' Setting the timeout to 0 and then 20 must still leave a working delay. The two quick
            ' text changes must collapse into one acceptance, raised with the box as sender.
            box.DelayedAcceptanceTimeout = 0
            box.DelayedAcceptanceTimeout = 20
            box.Text = "1" : box.Text = "12"
            Dim until As Date = Date.Now.AddSeconds(2)
            ' The delay needs the message loop, so messages are pumped for up to 2 seconds while
            ' waiting.
            While accepted = 0 AndAlso Date.Now < until
                Application.DoEvents()
            End While
            Assert.Equal(1, accepted)
            Assert.Same(box, acceptedBy)
            ' AddButton adds a PictureBox child, and clicking it reports the key it was added
            ' with.
            box.AddButton("clear", New Bitmap(16, 16))
            Raise(box.Controls.OfType(Of PictureBox)().Single(), "OnClick", EventArgs.Empty)
            Assert.Equal("clear", clicked)
        End Using
    End Sub

    <Fact>
    Public Sub MarkdownLabelDrawsItsStyles()
        ' Renders text on a 200×40 label and counts the dark pixels (brightness below 0.3) out of
        ' 8000.
        Dim ink = Function(text As String)
                      Using label As New MarkdownLabel With {.Size = New Size(200, 40), .MarkdownText = text}, shot As New Bitmap(200, 40)
                          label.DrawToBitmap(shot, New Rectangle(0, 0, 200, 40))
                          Return Enumerable.Range(0, 200).Sum(Function(x) Enumerable.Range(0, 40).Count(Function(y) shot.GetPixel(x, y).GetBrightness() < 0.3))
                      End Using
                  End Function
        ' Bold must use more ink than plain text, and a heading more than bold. Four asterisks
        ' before the word must draw exactly as much as the plain word.
        Assert.True(ink("**word**") > ink("word"))
        Assert.True(ink("# word") > ink("**word**"))
        Assert.Equal(ink("word"), ink("*" & "*" & "*" & "*word"))
    End Sub


    <Fact>
    Public Sub ParametersContainSwitchesWhole()
        ' A leading / or - marks a switch, and matching ignores case and the prefix. "baz" has no
        ' prefix and "/name:x" is not the whole word "name", so neither counts.
        Dim parameters As New Parameters({"/FOO", "-bar", "baz", "/name:x"})
        Assert.True(parameters.Contains("foo"))
        Assert.True(parameters.Contains("/bar"))
        Assert.False(parameters.Contains("baz"))
        Assert.False(parameters.Contains("name"))
        Assert.True(parameters.DoesNotContain("qux"))
        Assert.False(New Parameters().Contains("foo"))
        ' An empty name is rejected with ArgumentNullException rather than returning False.
        Assert.Throws(Of ArgumentNullException)(Function() parameters.Contains(""))
    End Sub

    <Fact>
    Public Sub IsEmptyFamilyTreatsNothingAsEmpty()
        ' As extension methods, the IsEmpty family can be called on Nothing without a
        ' NullReferenceException. IsEmpty(True) also treats whitespace-only strings as empty.
        Dim nothingString As String = Nothing, nothingList As List(Of Integer) = Nothing
        Assert.True(nothingString.IsEmpty())
        Assert.True("  ".IsEmpty(True))
        Assert.False("  ".IsEmpty())
        Assert.True("a".IsNotEmpty())
        Assert.True(nothingList.IsEmpty())
        Assert.True(New List(Of Integer) From {1}.IsNotEmpty())
        Assert.True(New Integer() {}.IsEmpty())
    End Sub

    ''' <summary>
    ''' XML round-trip fixture; Sizes starts as an empty list, so a save without sizes loads back
    ''' empty rather than Nothing.
    ''' </summary>
    Public Class Settings
        Public Name As String
        Public Sizes As New List(Of Integer)
    End Class

    <Fact>
    Public Sub FileSavesAndLoadsXml()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        ' SaveXml returns Nothing on success. The second, shorter save must replace the file
        ' completely, so no sizes from the first save survive.
        Assert.Null(Utility.File.SaveXml(New Settings With {.Name = "first", .Sizes = {1, 2}.ToList()}, file))
        Assert.Null(Utility.File.SaveXml(New Settings With {.Name = "second"}, file))
        Dim loaded As Settings = Utility.File.LoadXml(Of Settings)(file)
        Assert.Equal("second", loaded.Name)
        Assert.Empty(loaded.Sizes)
        ' Loading a file that does not exist returns Nothing instead of throwing.
        Assert.Null(Utility.File.LoadXml(Of Settings)(file & ".missing"))
        Utility.File.Delete(file)
        Assert.False(Global.System.IO.File.Exists(file))
    End Sub
End Class
