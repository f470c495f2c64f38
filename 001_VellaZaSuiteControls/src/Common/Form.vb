Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization

Namespace Common
    ''' <summary>
    ''' Helper methods for the Form class that provide additional functionality.
    ''' </summary>
    Public Class Form

        ''' <summary>
        ''' Ensures that the given form is visible on the screen by adjusting its position if necessary.
        ''' </summary>
        ''' <param name="form">The form to ensure visibility for.</param>
        ''' <exception cref="ArgumentNullException">Thrown if the <paramref name="form" /> parameter is null.</exception>
        Public Shared Sub EnsureFormOnScreenWorkingArea(ByVal form As System.Windows.Forms.Form)
            If form Is Nothing Then
                Throw New System.ArgumentNullException("form", "Form is null (Nothing in Visual Basic).")
            End If
            Dim newLeft As Integer = form.Left
            Dim newTop As Integer = form.Top
            ' The edges of the working area are used, so the clamp treats the allowed range as
            ' Left to Right and Top to Bottom of that area.
            Dim workArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(CType(form, System.Windows.Forms.Control))
            Dim maxRight As Integer = workArea.Right
            Dim maxBottom As Integer = workArea.Bottom

            ' The left and top clamps come first. The right and bottom checks below test the
            ' original position and overwrite these results.
            If form.Left < workArea.Left Then
                newLeft = workArea.Left
            End If

            If form.Top < workArea.Top Then
                newTop = workArea.Top
            End If

            ' Example: working width 1920, Left 1800 and Width 400 give newLeft 1520. A form wider
            ' than the area ends with a negative Left (Width 2000 gives -80), because this check
            ' wins over the clamp to the left edge.
            If form.Left + form.Width > maxRight Then
                newLeft = maxRight - form.Width
            End If

            If form.Top + form.Height > maxBottom Then
                newTop = maxBottom - form.Height
            End If

            ' The form is moved only when a coordinate changed, so a form already in range gets no
            ' Move event.
            If (newLeft <> form.Left) Or (newTop <> form.Top) Then
                form.Location = New System.Drawing.Point(newLeft, newTop)
            End If
        End Sub

        ''' <summary>
        ''' Ensures that the specified form is located on the screen. If the form's current location is outside of the
        ''' screen bounds, the method will adjust the form's position so that it is fully visible on the screen.
        ''' </summary>
        ''' <param name="form">The form to ensure is located on the screen.</param>
        Public Shared Sub EnsureFormOnScreen(ByVal form As System.Windows.Forms.Form)
            If form Is Nothing Then
                ' Unlike EnsureFormOnScreenWorkingArea this throws ArgumentException, so callers
                ' catching ArgumentNullException will not catch it.
                Throw New ArgumentException("Form is null (Nothing in Visual Basic).", "form")
            End If
            Dim newLeft As Integer = form.Left
            Dim newTop As Integer = form.Top
            ' This uses the full bounds of the screen containing the top-left corner, taskbar
            ' included, so the result may overlap the taskbar or docked bars. Clamping otherwise
            ' follows EnsureFormOnScreenWorkingArea.
            Dim screenBounds As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetBounds(form.Location)
            Dim maxRight As Integer = screenBounds.Right
            Dim maxBottom As Integer = screenBounds.Bottom

            If form.Left < screenBounds.Left Then
                newLeft = screenBounds.Left
            End If

            If form.Top < screenBounds.Top Then
                newTop = screenBounds.Top
            End If

            If form.Left + form.Width > maxRight Then
                newLeft = maxRight - form.Width
            End If

            If form.Top + form.Height > maxBottom Then
                newTop = maxBottom - form.Height
            End If

            If (newLeft <> form.Left) Or (newTop <> form.Top) Then
                form.Location = New System.Drawing.Point(newLeft, newTop)
            End If
        End Sub

        ''' <summary>
        ''' Modifies the create parameters for a form to enable the drop shadow effect if the user has this feature
        ''' enabled in their Windows settings.
        ''' </summary>
        ''' <param name="myBaseParams">The base create parameters for the form.</param>
        ''' <returns>The modified create parameters.</returns>
        ''' <example>
        ''' The following example demonstrates how to use the GetCreateParamsForDropShadow function.
        ''' <code>
        '''Protected Overrides ReadOnly Property CreateParams As CreateParams
        '''    Get
        '''        Return Form.GetCreateParamsForDropShadow(MyBase.CreateParams)
        '''    End Get
        '''End Property
        ''' </code>
        ''' </example>
        Public Shared Function GetCreateParamsForDropShadow(ByVal myBaseParams As System.Windows.Forms.CreateParams) As System.Windows.Forms.CreateParams
            ' CreateParams is a class, so this is the caller's object and the changes below also
            ' show in myBaseParams.
            Dim formParams As System.Windows.Forms.CreateParams = myBaseParams

            ' Without system drop shadows the parameters come back untouched. With them,
            ' ClassStyle, Style and ExStyle are replaced rather than combined. Every style bit
            ' from the base, such as caption and border, is dropped, and the window becomes a
            ' topmost popup tool window.
            If OSFeature.IsPresent(System.Windows.Forms.SystemParameter.DropShadow) Then
                ' CS_DROPSHADOW Or CS_SAVEBITS Or CS_DBLCLKS
                formParams.ClassStyle = &H20808
                ' WS_POPUP Or WS_CLIPSIBLINGS
                formParams.Style = &H84000000
                ' WS_EX_TOOLWINDOW Or WS_EX_TOPMOST
                formParams.ExStyle = &H88
            End If

            Return formParams
        End Function

        ''' <summary>
        ''' Modifies the create parameters for a form to enable layered window support.
        ''' </summary>
        ''' <param name="myBaseParams">The base create parameters for the form.</param>
        ''' <returns>The modified create parameters.</returns>
        ''' <example>
        ''' The following example demonstrates how to use the GetCreateParamsForLayeredWindow function.
        ''' <code>
        '''Protected Overrides ReadOnly Property CreateParams As CreateParams
        '''    Get
        '''        Return Form.GetCreateParamsForLayeredWindow(MyBase.CreateParams)
        '''    End Get
        '''End Property
        ''' </code>
        ''' </example>
        Public Shared Function GetCreateParamsForLayeredWindow(ByVal myBaseParams As System.Windows.Forms.CreateParams) As System.Windows.Forms.CreateParams
            ' WS_EX_LAYERED
            myBaseParams.ExStyle = myBaseParams.ExStyle Or &H80000
            ' The layered bit was added with Or, so existing styles remain. A layered window shows
            ' nothing until SetLayeredWindowAttributes or UpdateLayeredWindow has been called for
            ' it.
            Return myBaseParams
        End Function

        ''' <summary>
        ''' Modifies the create parameters for a form to enable non-form activation.
        ''' </summary>
        ''' <param name="formBaseParams">The base create parameters for the form.</param>
        ''' <returns>The modified create parameters.</returns>
        ''' <example>
        ''' The following example demonstrates how to use the GetCreateParamsForNonFormActivation function.
        ''' <code>
        '''Protected Overrides ReadOnly Property CreateParams As CreateParams
        '''    Get
        '''        Return Form.GetCreateParamsForNonFormActivation(MyBase.CreateParams)
        '''    End Get
        '''End Property
        ''' </code>
        ''' </example>
        Public Shared Function GetCreateParamsForNonFormActivation(ByVal formBaseParams As System.Windows.Forms.CreateParams) As System.Windows.Forms.CreateParams
            ' WS_THICKFRAME, WS_CHILD
            formBaseParams.Style = (formBaseParams.Style Or &H40000) Or &H40000000
            ' WS_EX_NOACTIVATE, WS_EX_TOOLWINDOW
            formBaseParams.ExStyle = (formBaseParams.ExStyle Or &H8000000) Or &H80
            ' Style and ExStyle are combined with Or, so existing bits remain, and the caller's
            ' object is changed in place. With WS_EX_NOACTIVATE, clicking the window does not make
            ' it the foreground window.
            Return formBaseParams
        End Function

        ''' <summary>
        ''' Returns a <see cref="System.Drawing.Bitmap">bitmap</see> from the given control.
        ''' </summary>
        ''' <param name="ctl">The control to generate a <see cref="System.Drawing.Bitmap">bitmap</see> from.</param>
        Private Shared Function GetControlImage(ByVal ctl As Control) As Bitmap
            ' The caller owns and must dispose the bitmap. A control with zero width or height
            ' makes the Bitmap constructor throw.
            Dim bm As New Bitmap(ctl.Width, ctl.Height)

            ctl.DrawToBitmap(bm, New Drawing.Rectangle(0, 0, ctl.Width, ctl.Height))

            Return bm
        End Function

        ''' <summary>
        ''' Takes a screenshot of the given control and returns it as an image
        ''' </summary>
        ''' <param name="control">The control to screenshot.</param>
        ''' <param name="copyToClipboard">Whether to copy the screenshot to the clipboard.</param>
        ''' <returns>The screenshot.</returns>
        Public Shared Function GetControlAsImage(ByVal control As System.Windows.Forms.Form, Optional ByVal copyToClipboard As Boolean = False) As Image
            ' For a form, Bounds is in screen coordinates, so the copy starts at the window's
            ' top-left corner and spans the full window size.
            Dim r As Rectangle = control.Bounds
            Dim bm As New Bitmap(r.Width, r.Height)

            Using g As Graphics = Graphics.FromImage(bm)
                ' CopyFromScreen copies the pixels currently on screen, so the form must be
                ' visible, and anything overlapping it is captured too.
                g.CopyFromScreen(r.Location, Point.Empty, r.Size)
            End Using

            ' Clipboard errors are swallowed, such as a call from a non-STA thread or a clipboard
            ' held by another process. The image is still returned.
            If copyToClipboard = True Then
                Try
                    Clipboard.SetImage(bm)
                Catch ex As Exception
                End Try
            End If

            ' The caller owns the bitmap and should dispose it.
            Return bm
        End Function

        ''' <summary>
        ''' Represents position and size information for a window.
        ''' </summary>
        <System.Xml.Serialization.XmlInclude(GetType(System.Drawing.Point))> _
        <System.Xml.Serialization.XmlInclude(GetType(System.Drawing.Size))> _
        Public Class Metric
            ''' <summary>
            ''' Constant representing a value that is not set in the metric.
            ''' </summary>
            <EditorBrowsable(EditorBrowsableState.Advanced)>
            Public Const NOT_SET As Integer = -1337

            ''' <summary>
            ''' The X coordinate of the form.
            ''' </summary>
            Private _X As Integer = NOT_SET
            ''' <summary>
            ''' The Y coordinate of the form.
            ''' </summary>
            Private _Y As Integer = NOT_SET
            ''' <summary>
            ''' The width of the form.
            ''' </summary>
            Private _Width As Integer = NOT_SET
            ''' <summary>
            ''' The height of the form.
            ''' </summary>
            Private _Height As Integer = NOT_SET
            ''' <summary>
            ''' The state of the form.
            ''' </summary>
            Private _State As FormWindowState = FormWindowState.Normal

            ''' <summary>
            ''' The options for storing the form metric.
            ''' </summary>
            Private _StoreOptions As Form.Metric.StoreFlags = Form.Metric.StoreFlags.All

            ''' <summary>
            ''' Gets or sets the X coordinate of the form.
            ''' </summary>
            ''' <value>The X coordinate of the form.</value>
            <System.ComponentModel.DefaultValue(NOT_SET)>
            <System.Xml.Serialization.XmlAttribute()>
            Public Property X As Integer
                Get
                    ' XmlSerializer omits an attribute that equals its DefaultValue, so unset
                    ' coordinates are not written and read back as NOT_SET. A real coordinate of
                    ' -1337 cannot be told apart from unset.
                    Return Me._X
                End Get
                Set(value As Integer)
                    Me._X = value
                End Set
            End Property

            ''' <summary>
            ''' Gets or sets the Y coordinate of the form.
            ''' </summary>
            ''' <value>The Y coordinate of the form.</value>
            <System.ComponentModel.DefaultValue(NOT_SET)>
            <System.Xml.Serialization.XmlAttribute()>
            Public Property Y As Integer
                Get
                    Return Me._Y
                End Get
                Set(value As Integer)
                    Me._Y = value
                End Set
            End Property

            ''' <summary>
            ''' Gets or sets the width of the form.
            ''' </summary>
            ''' <value>The width of the form.</value>
            <System.ComponentModel.DefaultValue(NOT_SET)>
            <System.Xml.Serialization.XmlAttribute()>
            Public Property Width As Integer
                Get
                    Return Me._Width
                End Get
                Set(value As Integer)
                    Me._Width = value
                End Set
            End Property

            ''' <summary>
            ''' Gets or sets the height of the form.
            ''' </summary>
            ''' <value>The height of the form.</value>
            <System.ComponentModel.DefaultValue(NOT_SET)>
            <System.Xml.Serialization.XmlAttribute()>
            Public Property Height As Integer
                Get
                    Return Me._Height
                End Get
                Set(value As Integer)
                    Me._Height = value
                End Set
            End Property

            ''' <summary>
            ''' Gets or sets the window state of the form.
            ''' </summary>
            ''' <value>The state of the form.</value>
            <DefaultValue(GetType(System.Windows.Forms.FormWindowState), "Normal")>
            <System.Xml.Serialization.XmlAttribute()>
            Public Property State As FormWindowState
                Get
                    Return Me._State
                End Get
                Set(value As FormWindowState)
                    Me._State = value
                End Set
            End Property

            ''' <summary>
            ''' Gets or sets the StoreOptions property of the Metric class.
            ''' </summary>
            ''' <value>The StoreFlags option.</value>
            ''' <remarks>The StoreOptions property is a StoreFlags enumeration that specifies the options used for storing the metric. It determines what information about the form should be saved in the metric.</remarks>
            ''' <example>The following example demonstrates how to use the StoreOptions property.
            '''<code>
            ''' Dim metric As New Form.Metric(Me)
            ''' metric.StoreOptions = Form.Metric.StoreFlags.Location Or Form.Metric.StoreFlags.Size
            ''' 'Sets the StoreOptions property to save the location and size of the form.
            ''' Console.WriteLine(metric.StoreOptions)
            ''' 'Outputs: Location, Size
            ''' 
            ''' metric.StoreOptions = Form.Metric.StoreFlags.All
            ''' 'Sets the StoreOptions property to save all aspects of the form (location, size, and state).
            ''' Console.WriteLine(metric.StoreOptions)
            ''' 'Outputs: All
            '''</code>
            ''' </example>
            <System.Xml.Serialization.XmlIgnore()>
            <Newtonsoft.Json.JsonIgnore()>
            <EditorBrowsable(EditorBrowsableState.Advanced)>
            Public Property StoreOptions As Form.Metric.StoreFlags
                Get
                    ' Both XML and JSON serialization ignore this, so a deserialized Metric starts
                    ' with All until Apply with options or this setter changes it.
                    Return _StoreOptions
                End Get
                Set(value As Form.Metric.StoreFlags)
                    Me._StoreOptions = value
                End Set
            End Property

            ''' <summary>
            ''' Updates the metric with the values from the specified form.
            ''' </summary>
            ''' <param name="form">The form to get values from.</param>
            Public Sub Update(form As System.Windows.Forms.Form)
                If (form IsNot Nothing) Then
                    ' The state is stored whatever it is, Minimized included.
                    If StoreOptions.HasFlag(StoreFlags.State) Then
                        Me.State = form.WindowState
                    End If

                    'If the user closes the window when it is maximized or minimized, the saved
                    'location and size should be the normal state values.
                    If form.WindowState = FormWindowState.Normal Then
                        ' StoreOptions does not gate these lines. Update records location and size
                        ' whenever the form is normal, and the flags only limit what Apply
                        ' restores.
                        Me.X = form.Location.X
                        Me.Y = form.Location.Y
                        Me.Width = form.Width
                        Me.Height = form.Height
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Applies the metric to the specified form.
            ''' </summary>
            ''' <param name="form">The form to which the metric will be applied.</param>
            Public Sub Apply(form As System.Windows.Forms.Form)
                ' This uses the stored StoreOptions, which is All unless changed.
                Apply(form, Me.StoreOptions)
            End Sub

            ''' <summary>
            ''' Applies the metric to the specified form using the specified <see cref="StoreFlags">options</see>.
            ''' </summary>
            ''' <param name="form">The form to which the metric will be applied.</param>
            ''' <param name="options">The <see cref="StoreFlags">options</see> to use.</param>
            Public Sub Apply(form As System.Windows.Forms.Form, options As Form.Metric.StoreFlags)
                ' The passed options replace StoreOptions, so later Apply(form) calls use them
                ' too. All is 7, the sum of Location 1, Size 2 and State 4.
                Me.StoreOptions = options

                ' State is applied first so that the normal-state test below sees the restored
                ' state. Restoring Maximized or Minimized skips location and size.
                If options.HasFlag(StoreFlags.State) AndAlso (form.WindowState <> Me.State) Then
                    form.WindowState = Me.State
                End If

                'Only load windowed settings (location and size) if in normal state. This
                'preserves the original state values saved to disk since the Update method will
                'update all of these values in response to a maximized or minimized window.
                If form.WindowState = FormWindowState.Normal Then
                    If options.HasFlag(StoreFlags.Location) Then
                        ' Both coordinates must be set. Otherwise the current location is copied
                        ' into the metric so that a later save has values.
                        If Me.X <> NOT_SET AndAlso Me.Y <> NOT_SET Then
                            ' The location is not checked against the screens; EnsureFormOnScreen
                            ' or EnsureFormOnScreenWorkingArea can follow if needed.
                            form.Location = Me.ToPoint()
                        Else
                            Me.X = form.Location.X
                            Me.Y = form.Location.Y
                        End If
                    End If

                    If options.HasFlag(StoreFlags.Size) Then
                        If Me.Width <> NOT_SET AndAlso Me.Height <> NOT_SET Then
                            form.Size = Me.ToSize()
                        Else
                            ' Besides filling Width and Height, this also overwrites X and Y with
                            ' the current location, and State if that flag is stored, even when
                            ' Location was not among the options.
                            Me.Update(form)
                        End If
                    End If
                End If 'FormWindowState.Normal
            End Sub

            ''' <summary>
            ''' Initializes a new instance of the <see cref="Metric" /> class using the coordinates and size of the
            ''' specified form.
            ''' </summary>
            ''' <param name="form">The form to get the coordinates and size from.</param>
            Public Sub New(form As System.Windows.Forms.Form)
                ' With Nothing, all fields keep NOT_SET. Unlike Update, the values are taken in
                ' any window state, and State stays Normal.
                If form IsNot Nothing Then
                    Me.X = form.Left
                    Me.Y = form.Top
                    Me.Width = form.Width
                    Me.Height = form.Height
                End If
            End Sub

            ''' <summary>
            ''' Creates a new instance of a Metric object.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' Converts this instance to a <see cref="Point" /> object.
            ''' </summary>
            ''' <returns>The converted <see cref="Point" /> object.</returns>
            Public Function ToPoint() As System.Drawing.Point
                ' Unset coordinates come back as NOT_SET, so callers check them before use.
                ' Example: an unset X gives Point(-1337, Y).
                Return New System.Drawing.Point(Me.X, Me.Y)
            End Function

            ''' <summary>
            ''' Converts this instance to a <see cref="Size" /> object.
            ''' </summary>
            ''' <returns>The converted <see cref="Size" /> object.</returns>
            Public Function ToSize() As System.Drawing.Size
                Return New System.Drawing.Size(Me.Width, Me.Height)
            End Function

            ''' <summary>
            ''' Returns the string representation of the current object.
            ''' </summary>
            ''' <returns>A <see cref="String" /> that represents the current object.</returns>
            Public Overrides Function ToString() As String
                ' Example output: {X: 10, Y: 20, Width: -, Height: -, State: Normal, StoreOptions:
                ' All}.
                Return "{X: " & (If(Me.X <> NOT_SET, Me.X.ToString(), "-")) & ", Y: " & (If(Me.Y <> NOT_SET, Me.Y.ToString(), "-")) & (", Width: " & (If(Me.Width <> NOT_SET, Me.Width.ToString(), "-"))) & (", Height: " & (If(Me.Height <> NOT_SET, Me.Height.ToString(), "-"))) & (", State: " & Me.State.ToString()) & (", StoreOptions: " & Me.StoreOptions.ToString()) & "}"
            End Function

            ''' <summary>
            ''' Represents a simplified point object for use with XML serialization.
            ''' </summary>
            <EditorBrowsable(EditorBrowsableState.Advanced)>
            Public Class PointEx
                ''' <summary>
                ''' The X coordinate of the point.
                ''' </summary>
                Private _X As Integer
                ''' <summary>
                ''' The Y coordinate of the point.
                ''' </summary>
                Private _Y As Integer

                ''' <summary>
                ''' Gets or sets the X coordinate of the point.
                ''' </summary>
                ''' <value>The X coordinate.</value>
                <System.ComponentModel.DefaultValue(0)>
                <System.Xml.Serialization.XmlAttribute()>
                Public Property X As Integer
                    Get
                        ' Zero is the DefaultValue, so XmlSerializer leaves out zero coordinates,
                        ' and reading them back gives 0 from the field default.
                        Return Me._X
                    End Get
                    Set(value As Integer)
                        Me._X = value
                    End Set
                End Property

                ''' <summary>
                ''' Gets or sets the Y coordinate of the point.
                ''' </summary>
                ''' <value>The Y coordinate.</value>
                <System.ComponentModel.DefaultValue(0)>
                <System.Xml.Serialization.XmlAttribute()>
                Public Property Y As Integer
                    Get
                        Return Me._Y
                    End Get
                    Set(value As Integer)
                        Me._Y = value
                    End Set
                End Property

                ''' <summary>
                ''' Creates a new instance of the PointEx class with the specified coordinates.
                ''' </summary>
                ''' <param name="x">The X coordinate of the point.</param>
                ''' <param name="y">The Y coordinate of the point.</param>
                Public Sub New(ByVal x As Integer, ByVal y As Integer)
                    Me.X = x
                    Me.Y = y
                End Sub

                ''' <summary>
                ''' Creates a new instance of the PointEx class with the specified point.
                ''' </summary>
                ''' <param name="point">The point to create the PointEx instance from.</param>
                Public Sub New(ByVal point As System.Drawing.Point)
                    Me.X = point.X
                    Me.Y = point.Y
                End Sub

                ''' <summary>
                ''' Creates a new instance of the PointEx class.
                ''' </summary>
                Public Sub New()
                End Sub

                ''' <summary>
                ''' Converts this instance to a <see cref="Point"/> object.
                ''' </summary>
                ''' <returns>The converted <see cref="Point"/> object.</returns>
                Public Function ToPoint() As System.Drawing.Point
                    Return New System.Drawing.Point(Me.X, Me.Y)
                End Function

            End Class

            ''' <summary>
            ''' Represents a simplified size object for use with XML serialization.
            ''' </summary>
            <EditorBrowsable(EditorBrowsableState.Advanced)>
            Public Class SizeEx
                ''' <summary>
                ''' The Width of the size
                ''' </summary>
                Private _Width As Integer

                ''' <summary>
                ''' The Height of the size
                ''' </summary>
                Private _Height As Integer

                ''' <summary>
                ''' Gets or sets the width.
                ''' </summary>
                <System.ComponentModel.DefaultValue(0)>
                <System.Xml.Serialization.XmlAttribute()>
                Public Property Width As Integer
                    Get
                        Return Me._Width
                    End Get
                    Set(value As Integer)
                        Me._Width = value
                    End Set
                End Property

                ''' <summary>
                ''' Gets or sets the height.
                ''' </summary>
                <System.ComponentModel.DefaultValue(0)>
                <System.Xml.Serialization.XmlAttribute()>
                Public Property Height As Integer
                    Get
                        Return Me._Height
                    End Get
                    Set(value As Integer)
                        Me._Height = value
                    End Set
                End Property

                ''' <summary>
                ''' Initializes a new instance of the <see cref="SizeEx" /> class using the specified width and height.
                ''' </summary>
                ''' <param name="width">The width to use.</param>
                ''' <param name="height">The height to use.</param>
                Public Sub New(ByVal width As Integer, ByVal height As Integer)
                    Me.Width = width
                    Me.Height = height
                End Sub

                ''' <summary>
                ''' Initializes a new instance of the <see cref="SizeEx" /> class using the specified
                ''' <see cref="System.Drawing.Size" /> object.
                ''' </summary>
                ''' <param name="size">The <see cref="System.Drawing.Size" /> object to use.</param>
                Public Sub New(ByVal size As System.Drawing.Size)
                    Me.Width = size.Width
                    Me.Height = size.Height
                End Sub

                ''' <summary>
                ''' Creates a new instance of the SizeEx class.
                ''' </summary>
                Public Sub New()

                End Sub

                ''' <summary>
                ''' Converts this instance to a <see cref="System.Drawing.Size" /> object.
                ''' </summary>
                ''' <returns>The converted <see cref="System.Drawing.Size" /> object.</returns>
                Public Function ToSize() As System.Drawing.Size
                    Return New System.Drawing.Size(Me.Width, Me.Height)
                End Function

            End Class

            ''' <summary>
            ''' Specifies the options for storing form metric information.
            ''' </summary>
            <Flags()>
            <EditorBrowsable(EditorBrowsableState.Advanced)>
            Public Enum StoreFlags
                ''' <summary>
                ''' Specifies that the location of the form should be stored.
                ''' </summary>
                Location = 1
                ''' <summary>
                ''' Specifies that the size of the form should be stored.
                ''' </summary>
                Size = 2
                ''' <summary>
                ''' Specifies that the state of the form (Normal, Minimized, Maximized) should be stored.
                ''' </summary>
                State = 4
                ''' <summary>
                ''' Specifies that all form metric information should be stored.
                ''' </summary>
                All = 7
            End Enum

        End Class

        ''' <summary>
        ''' This class provides an encapsulated object that can generate an AppBar attached to any WinForm. No WinForm
        ''' code needs to be aware of the AppBar. All logic encapsulated in this object. A WinForm can be attached by
        ''' creating an AppBar object here to manage the interaction. The developer sets the Dock proptery which can
        ''' be Left, Top, Right, Bottom, which positions the AppBar using its Size. The system reserves the rectangle
        ''' of the AppBar as a no-mans land, not allowing any other application to use the space on the desktop.
        ''' <see cref="SystemInformation.WorkingArea" /> will be affected by the AppBar.
        ''' </summary>
        ''' <example>
        ''' Example:
        '''<code>
        ''' Dim appBar As New Form.AppBar(Me)
        ''' appBar.Size = New Size(Me.Width, 200)
        ''' appBar.Dock = Form.AppBar.DockEdges.Top
        '''
        ''' Form.EnsureFormOnScreenWorkingArea(Me)
        ''' appBar.UpdatePosition()
        ''' </code>
        ''' </example>
        Public Class AppBar

            ''' <summary>
            ''' Specifies the edges of the user interface desktop to which the system can attach an appbar window.
            ''' </summary>
            <EditorBrowsable(EditorBrowsableState.Advanced)>
            Public Enum DockEdges
                ''' <summary>
                ''' Left to Bottom equal the shell's ABE_LEFT, ABE_TOP, ABE_RIGHT and ABE_BOTTOM
                ''' values 0 to 3, which lets SetPosition cast Dock straight to ABEdge. None has no
                ''' shell counterpart.
                ''' </summary>
                None = -1
                ''' <summary>
                ''' Left side of desktop
                ''' </summary>
                Left = 0
                ''' <summary>
                ''' Top of desktop
                ''' </summary>
                Top = 1
                ''' <summary>
                ''' Right side of desktop
                ''' </summary>
                Right = 2
                ''' <summary>
                ''' Bottom edge of desktop
                ''' </summary>
                Bottom = 3
            End Enum


            ''' <summary>
            ''' The current <see cref="Windows.Forms.Form" /> associated with this <see cref="AppBar" />.
            ''' </summary>
            Private _form As System.Windows.Forms.Form

            ''' <summary>
            ''' The current <see cref="IntPtr" /> associated with this <see cref="AppBar" />.
            ''' </summary>
            Private _handle As System.IntPtr

            ''' <summary>
            ''' Indicates whether the <see cref="AppBar" /> is currently registered.
            ''' </summary>
            Private _isRegistered As Boolean

            ''' <summary>
            ''' The current <see cref="AppBar" /> unique callback message id.
            ''' </summary>
            Private _callBackId As Integer

            ''' <summary>
            ''' The docking position of this <see cref="AppBar" />.
            ''' </summary>
            Private _dock As DockEdges = DockEdges.None
            ''' <summary>
            ''' Dimensions
            ''' </summary>
            Private _size As System.Drawing.Size
            ''' <summary>
            ''' APPBARDATA structure used as class level variable to hold incoming data from most of the Win32 API calls.
            ''' </summary>
            Private abd As New Utility.Win32.Structures.APPBARDATA
            ''' <summary>
            ''' Guards access to abd between SetPosition and DoResize.
            ''' </summary>
            Private ReadOnly _abdLock As New Object


            ''' <summary>
            ''' Initializes a new instance of the <see cref="AppBar" /> class and associates it with the specific Form.
            ''' </summary>
            ''' <param name="form"></param>
            Public Sub New(ByVal form As System.Windows.Forms.Form)
                ' Reading Handle creates the window handle if needed, and the size is copied once
                ' here. Registration runs in the constructor; a failed ABM_NEW only leaves
                ' IsRegistered False and throws nothing.
                Me._form = form
                Me._handle = form.Handle
                Me._size = form.Size
                Register()
            End Sub


            ''' <summary>
            ''' Initializes a new instance of the <see cref="AppBar" /> class and associates it with the specific window
            ''' handle.
            ''' </summary>
            ''' <param name="handle"></param>
            Public Sub New(ByVal handle As IntPtr)
                ' Size stays 0 by 0 here, so set Size before Dock; otherwise the reserved strip
                ' has zero thickness.
                Me._handle = handle
                Register()
            End Sub


            ''' <summary>
            ''' Gets the associated Form with this <see cref="AppBar" />.
            ''' </summary>
            Public ReadOnly Property Form As System.Windows.Forms.Form
                Get
                    Return Me._form
                End Get
            End Property


            ''' <summary>
            ''' Gets the associated window handle with this <see cref="AppBar" />.
            ''' </summary>
            Public ReadOnly Property Handle As IntPtr
                Get
                    Return Me._handle
                End Get
            End Property


            ''' <summary>
            ''' Gets a value indicating whether the <see cref="AppBar" /> is currently registerd.
            ''' </summary>
            Public ReadOnly Property IsRegistered As Boolean
                Get
                    Return Me._isRegistered
                End Get
            End Property


            ''' <summary>
            ''' Gets the unique <see cref="AppBar" /> callback message id registered for this AppBar.
            ''' </summary>
            Public ReadOnly Property CallBackId As Integer
                Get
                    Return Me._callBackId
                End Get
            End Property

            ''' <summary>
            ''' Gets <see cref="DockEdges">docking position</see> of the AppBar.
            ''' </summary>
            ''' <returns>One of the <see cref="DockEdges" /> values indicating the docking position of this
            ''' <see cref="AppBar" />.</returns>
            ''' <remarks>
            '''     Sets the docking position of this <see cref="AppBar">AppBar</see> and calls
            '''     <see cref="SetPosition">SetPosition</see>, or unregisters the AppBar when set to None.
            ''' </remarks>
            ''' <example>
            ''' Note that you must also set the size when setting the position:
            ''' <code>
            ''' Dim bar As New AppBar(Me) With {.Size = New Size(100, Me.ClientSize.Height)}
            ''' bar.Dock = AppBar.DockEdges.Left
            ''' </code>
            ''' You can now update the position using <see cref="UpdatePosition">UpdatePosition</see>.
            ''' </example>
            <Browsable(True)>
            <Category("")>
            <DefaultValue(GetType(DockEdges), "None")>
            <Description("")>
            Public Property Dock As DockEdges
                Get
                    Return Me._dock
                End Get
                Set(ByVal value As DockEdges)
                    ' Registration happens in the constructors. After Dock is set to None,
                    ' assigning an edge again registers the bar before sending position messages.
                    Me._dock = value
                    If Me._dock <> DockEdges.None Then
                        Register()
                        SetPosition()
                    Else
                        Unregister()
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Gets or sets the <see cref="AppBar">AppBar</see> Size.
            ''' </summary>
            Public Property Size As System.Drawing.Size
                Get
                    Return Me._size
                End Get
                Set(ByVal value As System.Drawing.Size)
                    Me._size = value
                End Set
            End Property

            ''' <summary>
            ''' Updates the position of the AppBar.
            ''' </summary>
            Public Function UpdatePosition() As System.Drawing.Rectangle
                ' SetPosition returns an empty Rectangle; DoResize applies the computed bounds to
                ' the window about 100 ms later.
                Return SetPosition()
            End Function

            ''' <summary>
            ''' Registers the <see cref="AppBar">AppBar</see> and creates a unique callback message id.
            ''' </summary>
            ''' <remarks>
            ''' Calls the SHAppBarMessage method and sends the ABM_NEW message.
            ''' </remarks>
            Private Sub Register()
                ' The flag keeps a second ABM_NEW from being sent for the same window.
                If Not Me._isRegistered Then
                    ' This local shadows the field, so registration leaves the field used by
                    ' SetPosition and DoResize untouched.
                    Dim abd As New Utility.Win32.Structures.APPBARDATA
                    ' The shell requires cbSize to hold the marshalled size of APPBARDATA.
                    abd.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(abd)

                    abd.hWnd = Me._handle
                    ' The same string yields the same message id for every caller in the session,
                    ' so all AppBar instances share one callback id. The shell sends its appbar
                    ' notifications to hWnd with this id.
                    Me._callBackId = Utility.Win32.User32.UnsafeNativeMethods.RegisterWindowMessage("AppBarMessage")
                    abd.uCallbackMessage = Me._callBackId
                    ' ABM_NEW returns TRUE on success, and FALSE on error or when the window is
                    ' already registered; IsRegistered stays False in both failure cases.
                    Me._isRegistered = Utility.Shell32.Shell32.UnsafeNativeMethods.SHAppBarMessage(Utility.Win32.Constants.ABMsg.ABM_NEW, abd) = 1UL
                End If
            End Sub

            ''' <summary>
            ''' Unregisters the <see cref="AppBar" />.
            ''' </summary>
            ''' <remarks>
            ''' Calls the SHAppBarMessage method and sends the ABM_REMOVE message.
            ''' </remarks>
            Private Sub Unregister()
                If Me._isRegistered Then
                    Dim abd As New Utility.Win32.Structures.APPBARDATA
                    abd.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(abd)

                    abd.hWnd = Me._handle
                    ' The return value is ignored and the flag is cleared regardless.
                    Utility.Shell32.Shell32.UnsafeNativeMethods.SHAppBarMessage(Utility.Win32.Constants.ABMsg.ABM_REMOVE, abd)
                    Me._isRegistered = False
                End If
            End Sub

            ''' <summary>
            ''' Adjusts the workspace based on the current <see cref="DockEdges">docking position</see> and
            ''' <see cref="AppBar">AppBar</see> dimensions.
            ''' </summary>
            ''' <remarks>
            ''' Sends the ABM_SETPOS message to update the
            ''' <see cref="SystemInformation.WorkingArea">Working Area</see>.
            ''' </remarks>
            Private Function SetPosition() As System.Drawing.Rectangle
                If Me._form IsNot Nothing Then
                    Me._size = Me._form.Size
                End If

                ' SetPosition fills the field, not a local, so DoResize later reads the final
                ' rectangle.
                SyncLock Me._abdLock
                    abd.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(abd)

                    abd.hWnd = Me._handle
                    abd.uEdge = CType(Me._dock, Utility.Win32.Constants.ABEdge)

                    ' The proposed rectangle spans the primary monitor along the docked edge, with its
                    ' thickness taken from Size. Example: on 1920 by 1080, a Left dock of width 200
                    ' gives (0, 0)-(200, 1080), and a Right dock gives (1720, 0)-(1920, 1080).
                    If abd.uEdge = Utility.Win32.Constants.ABEdge.ABE_LEFT OrElse abd.uEdge = Utility.Win32.Constants.ABEdge.ABE_RIGHT Then
                        abd.rc.top = 0
                        abd.rc.bottom = SystemInformation.PrimaryMonitorSize.Height

                        If abd.uEdge = Utility.Win32.Constants.ABEdge.ABE_LEFT Then
                            abd.rc.left = 0
                            abd.rc.right = Me.Size.Width
                        Else
                            abd.rc.right = SystemInformation.PrimaryMonitorSize.Width
                            abd.rc.left = abd.rc.right - Me.Size.Width
                        End If
                    Else
                        ' Example: a Top dock of height 150 gives (0, 0)-(1920, 150), and a Bottom
                        ' dock gives (0, 930)-(1920, 1080).
                        abd.rc.left = 0
                        abd.rc.right = SystemInformation.PrimaryMonitorSize.Width

                        If abd.uEdge = Utility.Win32.Constants.ABEdge.ABE_TOP Then
                            abd.rc.top = 0
                            abd.rc.bottom = Me.Size.Height
                        Else
                            abd.rc.bottom = SystemInformation.PrimaryMonitorSize.Height
                            abd.rc.top = abd.rc.bottom - Me.Size.Height
                        End If
                    End If

                    ' ABM_QUERYPOS lets the shell shrink or move the rectangle so it does not overlap
                    ' the taskbar or other appbars.
                    Utility.Shell32.Shell32.UnsafeNativeMethods.SHAppBarMessage(Utility.Win32.Constants.ABMsg.ABM_QUERYPOS,
                                                                                abd)

                    ' The shell may have moved the docked edge, so the thickness is rebuilt from that
                    ' edge. Example: a Top dock of height 150 whose top was moved to 40 by another bar
                    ' gets bottom 190.
                    Select Case abd.uEdge
                        Case Utility.Win32.Constants.ABEdge.ABE_BOTTOM
                            abd.rc.top = abd.rc.bottom - Me.Size.Height
                        Case Utility.Win32.Constants.ABEdge.ABE_LEFT
                            abd.rc.right = abd.rc.left + Me.Size.Width
                        Case Utility.Win32.Constants.ABEdge.ABE_RIGHT
                            abd.rc.left = abd.rc.right - Me.Size.Width
                        Case Utility.Win32.Constants.ABEdge.ABE_TOP
                            abd.rc.bottom = abd.rc.top + Me.Size.Height
                    End Select

                    ' ABM_SETPOS reserves the rectangle and shrinks the working area. The shell may
                    ' adjust abd.rc once more, and DoResize uses the result.
                    Utility.Shell32.Shell32.UnsafeNativeMethods.SHAppBarMessage(Utility.Win32.Constants.ABMsg.ABM_SETPOS, abd)
                End SyncLock

                ' Each call starts its own timer, and without a SynchronizingObject Elapsed runs
                ' on a thread-pool thread. DoResize reads the field when it fires, so two quick
                ' calls both move the window to the latest rectangle.
                Dim t2 As New Timers.Timer
                t2.Interval = 100
                AddHandler t2.Elapsed, AddressOf DoResize
                t2.Start()

                Return New Rectangle()
            End Function

            ''' <summary>
            ''' Helper function for SetPosition.
            ''' </summary>
            ''' <param name="sender"></param>
            ''' <param name="e"></param>
            ''' <remarks>Some programs do not get resized when using Move Window.</remarks>
            Private Sub DoResize(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
                ' AutoReset defaults to True, so disabling here limits each timer to a single
                ' move.
                CType(sender, Timers.Timer).Enabled = False
                CType(sender, Timers.Timer).Dispose()
                Dim bar As Utility.Win32.Structures.APPBARDATA
                SyncLock Me._abdLock
                    bar = abd
                End SyncLock
                ' Width and height come from the rectangle edges: (1720, 0)-(1920, 1080) gives
                ' MoveWindow(1720, 0, 200, 1080).
                Utility.Win32.User32.UnsafeNativeMethods.MoveWindow(bar.hWnd, bar.rc.left, bar.rc.top, bar.rc.right - bar.rc.left,
                                                                    bar.rc.bottom - bar.rc.top, True)
            End Sub


        End Class

    End Class
End Namespace
