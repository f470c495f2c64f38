Imports System.ComponentModel

Namespace Common
    ''' <summary>
    ''' MetroTheme represents a theme for a user interface. It contains information about the theme's name, colors, and fonts.
    ''' </summary>
    Public Class MetroTheme
        ''' <summary>
        ''' The name of the theme.
        ''' </summary>
        Private _name As String = String.Empty

        ''' <summary>
        ''' Whether the theme can be used or not.
        ''' </summary>
        Private _canUse As Boolean

        ''' <summary>
        ''' The color of the header panel.
        ''' </summary>
        Private _panelHeaderColor As Color = Color.White

        ''' <summary>
        ''' The color of the footer panel.
        ''' </summary>
        Private _panelFooterColor As Color = Color.White

        ''' <summary>
        ''' The color of the header.
        ''' </summary>
        Private _headerColor As Color = Color.SteelBlue

        ''' <summary>
        ''' The color of the body.
        ''' </summary>
        Private _bodyColor As Color = Color.DimGray

        ''' <summary>
        ''' The color of the footer.
        ''' </summary>
        Private _footerColor As Color = Color.DarkGray

        ''' <summary>
        ''' The font used for the header.
        ''' </summary>
        Private _headerFont As Font

        ''' <summary>
        ''' The font used for the body.
        ''' </summary>
        Private _bodyFont As Font

        ''' <summary>
        ''' The font used for the footer.
        ''' </summary>
        Private _footerFont As Font

        ''' <summary>
        ''' The color of the theme's chrome.
        ''' </summary>
        Private _chromeColor As Color = Color.SteelBlue

        ''' <summary>
        ''' Creates a new instance of the MetroTheme class.
        ''' </summary>
        ''' <param name="fontName">The name of the font to use.</param>
        Sub New(ByVal fontName As String)
            ' Any failure creating the fonts is swallowed and leaves them Nothing, so Validate
            ' then reports CanUse as False. The fonts use fontName at 24, 10 and 8 points.
            Try

                Me._headerFont = New Font(fontName, 24)
                Me._bodyFont = New Font(fontName, 10)
                Me._footerFont = New Font(fontName, 8)

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Creates a new instance of the MetroTheme class.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The name of the theme.
        ''' </summary>
        <Category("")>
        <DefaultValue("")>
        <Description("")>
        <Browsable(True)>
        Public Property Name As String
            Get
                Return Me._name
            End Get
            Set(ByVal value As String)
                ' Nothing is accepted and stored as is, although the field starts as an empty
                ' string.
                Me._name = value
            End Set
        End Property

        ''' <summary>
        ''' Gets whether the theme can be used or not.
        ''' </summary>
        <Category("")>
        <DefaultValue(False)>
        <Description("")>
        <Browsable(True)>
        Public ReadOnly Property CanUse As Boolean
            Get
                ' This only changes when Validate runs; setting other properties afterwards does
                ' not refresh it.
                Return Me._canUse
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the color of the header panel.
        ''' </summary>
        <Category("")>
        <DefaultValue(GetType(Color), "White")>
        <Description("")>
        <Browsable(True)>
        Public Property PanelHeaderColor As Color
            Get
                Return Me._panelHeaderColor
            End Get
            Set(ByVal value As Color)
                Me._panelHeaderColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the color of the footer panel.
        ''' </summary>
        <Category("")>
        <DefaultValue(GetType(Color), "White")>
        <Description("")>
        <Browsable(True)>
        Public Property PanelFooterColor As Color
            Get
                Return Me._panelFooterColor
            End Get
            Set(ByVal value As Color)
                Me._panelFooterColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the color of the header.
        ''' </summary>
        <Category("")>
        <DefaultValue(GetType(Color), "SteelBlue")>
        <Description("")>
        <Browsable(True)>
        Public Property HeaderColor As Color
            Get
                Return Me._headerColor
            End Get
            Set(ByVal value As Color)
                Me._headerColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the color of the body.
        ''' </summary>
        <Category("")>
        <DefaultValue(GetType(Color), "DimGray")>
        <Description("")>
        <Browsable(True)>
        Public Property BodyColor As Color
            Get
                Return Me._bodyColor
            End Get
            Set(ByVal value As Color)
                Me._bodyColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the color of the footer.
        ''' </summary>
        <Category("")>
        <DefaultValue(GetType(Color), "DarkGray")>
        <Description("")>
        <Browsable(True)>
        Public Property FooterColor As Color
            Get
                Return Me._footerColor
            End Get
            Set(ByVal value As Color)
                Me._footerColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the font used for the header.
        ''' </summary>
        <Category("")>
        <DefaultValue(GetType(Font), Nothing)>
        <Description("")>
        <Browsable(True)>
        Public Property HeaderFont As Font
            Get
                ' The stored instance is returned as is. The theme never disposes its fonts, so
                ' whoever replaces one decides what happens to the old instance.
                Return Me._headerFont
            End Get
            Set(ByVal value As Font)
                Me._headerFont = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the font used for the body.
        ''' </summary>
        <Category("")>
        <DefaultValue(GetType(Font), Nothing)>
        <Description("")>
        <Browsable(True)>
        Public Property BodyFont As Font
            Get
                Return Me._bodyFont
            End Get
            Set(ByVal value As Font)
                Me._bodyFont = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the font used for the footer.
        ''' </summary>
        <Category("")>
        <DefaultValue(GetType(Font), Nothing)>
        <Description("")>
        <Browsable(True)>
        Public Property FooterFont As Font
            Get
                Return Me._footerFont
            End Get
            Set(ByVal value As Font)
                Me._footerFont = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the chrome color of the theme.
        ''' </summary>
        <Category("")>
        <DefaultValue(GetType(Color), "SteelBlue")>
        <Description("")>
        <Browsable(True)>
        Public Property ChromeColor As Color
            Get
                Return Me._chromeColor
            End Get
            Set(ByVal value As Color)
                Me._chromeColor = value
            End Set
        End Property

        ''' <summary>
        ''' Validates the theme, ensuring that all required properties are set.
        ''' </summary>
        Public Sub Validate()
            ' Reset first so that a theme which passed before and has since lost a font or colour
            ' reports False.
            Me._canUse = False

            ' Footer font, footer colour and chrome colour are not checked. IsEmpty is true only
            ' for Color.Empty, so Transparent or Black still pass. All colour fields start
            ' non-empty, so only an explicit Color.Empty fails here. The parameterless constructor
            ' leaves the fonts Nothing until HeaderFont and BodyFont are set.
            If (Me._headerFont IsNot Nothing) AndAlso (Me._bodyFont IsNot Nothing) AndAlso (Not Me._headerColor.IsEmpty) AndAlso (Not Me._bodyColor.IsEmpty) AndAlso (Not Me._panelHeaderColor.IsEmpty) AndAlso (Not Me._panelFooterColor.IsEmpty) Then
                Me._canUse = True
            End If
        End Sub

    End Class
End Namespace
