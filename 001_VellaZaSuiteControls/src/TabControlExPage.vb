' One page of TabControlEx. It keeps the caption shown on the tab strip and asks the owning
' control to re-measure when the caption changes. It also focuses its first focusable child when
' activated and sizes itself just inside the owner's innerPanel.
Partial Public Class TabControlExPage
    Public Sub New()

        Me.InitializeComponent()

        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, False)

        Me.Text = "TabPage"
    End Sub

    Dim _text As String = ""
    <System.ComponentModel.Category("Appearance"), _
     System.ComponentModel.Description(""), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.DefaultValue("")> _
    Public Overrides Property Text() As String
        Get
            Return _text
        End Get
        Set(value As String)
            ' The strip's width depends on caption widths, so a new caption triggers MeasureTabs
            ' while the page is parented to a TabControlEx.
            _text = value
            If Me.Parent IsNot Nothing AndAlso TypeOf Me.Parent Is TabControlEx Then
                Dim parentTabControl As TabControlEx = DirectCast(Me.Parent, TabControlEx)
                If parentTabControl.Controls.Count > 0 Then
                    parentTabControl.MeasureTabs()
                End If
            End If
        End Set
    End Property

    Public Sub SelectFirstControl()
        Dim firstControl As Control = Nothing
        For Each c As Control In Me.Controls
            If c.CanFocus Then
                ' Only direct children are considered. The strict < keeps the earliest child in
                ' Controls order when TabIndex values tie.
                If firstControl Is Nothing OrElse c.TabIndex < firstControl.TabIndex Then
                    firstControl = c
                End If
            End If
        Next
        If firstControl IsNot Nothing Then
            firstControl.Focus()
        Else
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The page is inset 1px on each side of innerPanel. innerPanel at (107,8) with a 285x284
    ''' client area gives page bounds (108,9,283,282).
    ''' </summary>
    Protected Friend Sub RepositionInParent()
        If Me.Parent.Controls.Count <> 0 AndAlso TypeOf Me.Parent Is TabControlEx Then
            Dim tc As TabControlEx = DirectCast(Me.Parent, TabControlEx)
            Dim innerPanelRect As Rectangle = tc.innerPanel.ClientRectangle
            innerPanelRect.Location = tc.innerPanel.Location
            Me.SetBounds(innerPanelRect.X + 1, innerPanelRect.Y + 1, innerPanelRect.Width - 2, innerPanelRect.Height - 2)
        End If

    End Sub
End Class
