''' <summary>
''' Label whose MarkdownText is parsed character by character during painting. The Text property is
''' not used by the shown code.
''' </summary>
<System.ComponentModel.DefaultProperty("MarkdownText")> _
Public Class MarkdownLabel
    Inherits System.Windows.Forms.Label

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        bitmapWidth = Me.Width
        bitmapHeight = Me.Height
    End Sub

    Dim bitmapWidth As Integer
    Dim bitmapHeight As Integer
    Private _markdownText As String = ""

    <System.ComponentModel.Category("")> _
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DefaultValue("")> _
    Property MarkdownText() As String
        Get
            Return _markdownText
        End Get
        Set(ByVal Value As String)
            _markdownText = Value
        End Set
    End Property

    Protected Overrides Sub OnResize(ByVal e As EventArgs)

        MyBase.OnResize(e)
        bitmapWidth = Me.Width
        bitmapHeight = Me.Height

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' UserPaint is set and the base OnPaint is skipped, so the background must be painted
        ' here. An empty MarkdownText leaves only the background.
        Me.InvokePaintBackground(Me, e)

        Dim txtLength As Integer = _markdownText.Length
        If txtLength = 0 Then Exit Sub

        Dim drawColor As Color = Me.ForeColor
        Dim labelColor As Color = Me.BackColor

        Dim contextChar As Char
        Dim isBold As Boolean
        Dim isItalic As Boolean
        Dim isUnderline As Boolean
        Dim isStrikethrough As Boolean
        Dim workString As String = ""
        Dim isOk As Boolean = True
        Dim isEmphasis As Boolean = False

        Dim contextPos As Integer
        For contextPos = 0 To txtLength - 1

            ' Reads one character per step, using the Substring result as a Char.
            contextChar = _markdownText.Substring(contextPos, 1)
            Select Case contextChar
                Case "*"
                    If isEmphasis = False Then

                    End If
                Case ""
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Flags values combine bitwise. For example, Bold Or Italic is 3.
    ''' </summary>
    <System.Flags()> _
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    <Xml.Serialization.XmlType(TypeName:="MarkdownLabel.StyleFlags")> _
    Public Enum StyleFlags As Integer
        Normal = 0
        Bold = 1
        Italic = 2
        Underline = 4
        Strikethrough = 8
        Heading1 = 16
        Heading2 = 32
        Heading3 = 64
    End Enum
End Class
