' Wraps a gradient panel and a radio button so that the whole panel acts as one radio choice. The
' appearance properties read and write the panel's settings directly and keep no state of their
' own, a click on the panel checks the radio button, and the radio button's check changes are
' passed on as CheckChanged.
Imports System.ComponentModel

<DefaultEvent("Click")>
Public Class RadioPanel

    ''' <summary>
    ''' Raised both when the radio button becomes checked and when it becomes unchecked; sender is
    ''' the radio button, not this RadioPanel.
    ''' </summary>
    Public Event CheckChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' DefaultValue only tells the designer when to skip serializing the value; it does not set the
    ''' starting colour, which comes from the gradient panel.
    ''' </summary>
    <Category("")>
    <DefaultValue(GetType(Color), "Control")>
    <Description("")>
    <Browsable(True)>
    Public Property StartColor() As Color
        Get
            Return graPanel.StartColor
        End Get
        Set(ByVal value As Color)
            graPanel.StartColor = value
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(Color), "AppWorkspace")>
    <Description("")>
    <Browsable(True)>
    Public Property MiddleColor() As Color
        Get
            Return graPanel.MiddleColor
        End Get
        Set(ByVal value As Color)
            graPanel.MiddleColor = value
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(Color), "ControlLightLight")>
    <Description("")>
    <Browsable(True)>
    Public Property EndColor() As Color
        Get
            Return graPanel.EndColor
        End Get
        Set(ByVal value As Color)
            graPanel.EndColor = value
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(GradientPanel.BorderFlags), "Single3D")>
    <Description("")>
    <Browsable(True)>
    Public Property BorderStyle() As GradientPanel.BorderFlags
        Get
            Return graPanel.BorderStyle
        End Get
        Set(ByVal value As GradientPanel.BorderFlags)
            graPanel.BorderStyle = value
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(Drawing2D.LinearGradientMode), "Horizontal")>
    <Description("")>
    <Browsable(True)>
    Public Property GradientDirection() As Drawing2D.LinearGradientMode
        Get
            Return graPanel.GradientDirection
        End Get
        Set(ByVal value As Drawing2D.LinearGradientMode)
            graPanel.GradientDirection = value
        End Set
    End Property

    <Category("")>
    <DefaultValue(GetType(GradientPanel.GradientStyle), "Normal")>
    <Description("")>
    <Browsable(True)>
    Public Property PanelStyle() As GradientPanel.GradientStyle
        Get
            Return graPanel.PanelStyle
        End Get
        Set(ByVal value As GradientPanel.GradientStyle)
            graPanel.PanelStyle = value
        End Set
    End Property

    ''' <summary>
    ''' A click anywhere on the panel checks the radio button, which raises CheckChanged only if the
    ''' radio button was not already checked.
    ''' </summary>
    Private Sub graPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles graPanel.Click
        radButton.Checked = True
    End Sub

    Private Sub radButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radButton.CheckedChanged
        RaiseEvent CheckChanged(sender, e)
    End Sub
End Class
