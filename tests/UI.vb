Imports System.Reflection

''' <summary>
''' Drives forms and controls as a user would, for the control library's tests.
''' </summary>
Friend Module UI

    ''' <summary>Shows the controls on a form and lets it paint.</summary>
    Function Show(ParamArray controls As Control()) As System.Windows.Forms.Form
        Dim form As New System.Windows.Forms.Form With {.Width = 600, .Height = 400}
        form.Controls.AddRange(controls)
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Calls a control's protected On... method, as its window would.</summary>
    Sub Raise(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>The one open form of the type.</summary>
    Function Open(Of T As System.Windows.Forms.Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ''' <summary>Runs the action once the modal dialog that the next call opens is shown.</summary>
    Sub WhenShown(ByVal action As Action)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   timer.Dispose()
                                   action()
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>The colours of a picture of a control, from row top down.</summary>
    Function Pixels(ByVal shot As Bitmap, Optional ByVal top As Integer = 0) As IEnumerable(Of Color)
        Return Enumerable.Range(0, shot.Width).SelectMany(Function(x) Enumerable.Range(top, shot.Height - top).Select(Function(y) shot.GetPixel(x, y)))
    End Function

    Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(5)
        While Not condition() AndAlso Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

End Module
