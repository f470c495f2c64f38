#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Text

#End Region

#Region " ConsoleRedirector "

''' <summary>
''' Provides a <see cref="TextWriter"/> redirector to the specified <see cref="RichTextBox"/> representation.
''' </summary>
<DefaultProperty("LinePrefix")>
Public Class ConsoleRedirector : Inherits TextWriter

#Region " Constructors "

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ConsoleRedirector"/> class.
    ''' </summary>
    ''' <param name="richTextBox">The <see cref="RichTextBox"/> where to redirect the text writer.</param>
    Public Sub New(ByVal richTextBox As RichTextBox)
        MyBase.New()
        ' There is no null check. The Write methods dereference the box directly, so it must be
        ' assigned before the first write.
        Me._richTextBox = richTextBox
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ConsoleRedirector"/> class.
    ''' </summary>
    Public Sub New()
        ' With this constructor, RichTextBox must be set before anything is written.
        MyBase.New()
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Gets or sets the text box to redirect the text writer.
    ''' </summary>
    ''' <value>
    ''' The <see cref="RichTextBox"/> to be redirect.
    ''' </value>
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(RichTextBox), Nothing)>
    Public Property RichTextBox() As RichTextBox
        Set(ByVal value As RichTextBox)
            Me._richTextBox = value
        End Set
        Get
            Return Me._richTextBox
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a value that indicates which prefix to be used.
    ''' </summary>
    ''' <value>
    ''' The prefix to be used.
    ''' </value>
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(LinePrefixes), NameOf(LinePrefixes.Time))>
    Public Property LinePrefix() As LinePrefixes = LinePrefixes.Time

    ''' <summary>
    ''' Gets or sets the color of the prefix to be used.
    ''' </summary>
    ''' <value>
    ''' The color of the prefix to be used.
    ''' </value>
    <Category("")>
    <Description("")>
    <Browsable(True)>
    <DefaultValue(GetType(Color), NameOf(Color.Silver))>
    Public Property LinePrefixColor() As Color = Color.Silver

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Writes a string to the text string or stream.   
    ''' </summary>
    ''' <param name="value">The string to write.</param>
    Public Overrides Sub Write(ByVal value As String)
        ' A prefix is added on every call, not only at the start of a line. Write("a") followed by
        ' Write("b") puts two timestamps on one line. Overloads not overridden here pass through
        ' the base TextWriter into these methods, so one call can add several prefixes.
        Me.AddLinePrefix()
        Me._richTextBox.Add(value)
    End Sub

    ''' <summary>
    ''' Writes a formatted string to the text string or stream.
    ''' </summary>
    ''' <param name="value">The value to write.</param>
    Public Overrides Sub Write(ByVal value As Integer)
        Me.AddLinePrefix()
        Me._richTextBox.Add(value.ToString())
    End Sub

    ''' <summary>
    ''' Writes a characters to the text string or stream.
    ''' </summary>
    ''' <param name="value">The character to write.</param>
    Public Overrides Sub Write(ByVal value As Char)
        Me.AddLinePrefix()
        Me._richTextBox.Add(CStr(value))
    End Sub

    ''' <summary>
    ''' Writes a line to the text string or stream.
    ''' </summary>
    Public Overrides Sub WriteLine()
        Me.AddLinePrefix()
        ' An empty line also gets a prefix.
        Me._richTextBox.AddLine()
    End Sub

    ''' <summary>
    ''' Writes a string to the text string or stream followed by a line terminator.
    ''' </summary>
    ''' <param name="value">The string to write.</param>
    Public Overrides Sub WriteLine(ByVal value As String)
        Me.AddLinePrefix()
        Me._richTextBox.AddLine(value)
    End Sub

    ''' <summary>
    ''' Writes a formatted string to the text string or stream followed by a line terminator.
    ''' </summary>
    ''' <param name="value">The value to write.</param>
    Public Overrides Sub WriteLine(ByVal value As Integer)
        Me.AddLinePrefix()
        Me._richTextBox.AddLine(value.ToString())
    End Sub

    ''' <summary>
    ''' Writes a characters to the text string or stream followed by a line terminator.
    ''' </summary>
    ''' <param name="value">The character to write.</param>
    Public Overrides Sub WriteLine(ByVal value As Char)
        Me.AddLinePrefix()
        Me._richTextBox.AddLine(CStr(value))
    End Sub

    ''' <summary>
    ''' Writes the line prefix selected by the LinePrefix property.
    ''' </summary>
    Private Sub AddLinePrefix()
        ' _linePrefix and _linePrefixColor are the backing fields of the LinePrefix and
        ' LinePrefixColor auto-properties, since Visual Basic names ignore case. With None,
        ' nothing is written.
        Select Case Me._linePrefix
            Case LinePrefixes.Time
                ' The "hh" format is a 12-hour clock with no AM/PM marker, so 14:05:09 prints as
                ' 02:05:09.
                Me._richTextBox.Add(DateTime.Now.ToString("hh:mm:ss"), Me._linePrefixColor)
                ' The separating space is written in the box's own fore color rather than the
                ' prefix color.
                Me._richTextBox.Add(" ", Me._richTextBox.ForeColor)
        End Select
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Gets the character encoding in which the output is written.
    ''' </summary>
    ''' <value>
    ''' The Encoding in which the output is written.
    ''' </value>
    Public Overrides ReadOnly Property Encoding() As Encoding
        Get
            ' This is only reported to callers. The methods shown hand .NET strings to the box and
            ' encode nothing.
            Return Encoding.UTF8
        End Get
    End Property

#End Region

#Region " Private Fields "

    ''' <summary>
    ''' The <see cref="RichTextBox"/> where to redirect the text writer.
    ''' </summary>
    Private _richTextBox As RichTextBox

#End Region

#Region " Public Enumerations "

    ''' <summary>
    ''' Represents the <see cref="ConsoleRedirector"/> line prefixes.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Enum LinePrefixes
        ''' <summary>
        ''' None is 0 and Time is 1, and the LinePrefix default is Time.
        ''' </summary>
        [None]
        [Time]
    End Enum

#End Region

End Class

#End Region
