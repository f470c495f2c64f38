' Wraps an external command-line archiver. Callers set the archive filename, the item paths and
' the options, then call Compress or Decompress. Each call builds a 7-Zip style argument string
' from the shared option fields, starts the executable with no window, captures its standard
' output and error, and times the run. Only the SevenZip and Zip archiver types produce arguments;
' the other types throw. Success means an exit code of zero. The captured text and the elapsed
' time stay readable until the next run replaces them.
Imports System
Imports System.Collections.Generic
Imports System.Xml.XPath
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports System.Diagnostics
Imports System.ComponentModel

Namespace Archiving
    ''' <summary>
    ''' Each run overwrites OutputStandard, OutputError and LastOperationTime on the same instance,
    ''' so read them right after the Compress or Decompress call they belong to.
    ''' </summary>
    Public Class Archive

        Public Delegate Sub CompressingFileEventHandler()

        ''' <summary>Occurs when a file is getting compressed.</summary>
        Public Event CompressingFile As CompressingFileEventHandler

        Public Delegate Sub DecompressingFileEventHandler()

        ''' <summary>Occurs when a file is getting decompressed.</summary>
        Public Event DecompressingFile As DecompressingFileEventHandler

        ''' Private Members
#Region "Private Members"
        ''' <summary>
        ''' Items returns this same list, so callers add paths to it directly; GetItems keeps their
        ''' order on the command line.
        ''' </summary>
        Private _items As List(Of String) = New List(Of String)()
        Private _filename As String = ""
        ''' <summary>
        ''' The default maps to the "x" command in GetDecompressionParameters.
        ''' </summary>
        Private _extractionMethod As ExtractionType = ExtractionType.ExtractWithFullPaths
        Private _decompressionDestination As String = ""

        ''' <summary>
        ''' SevenZip is the default archiver, matching the DefaultValue attribute on Archiver.
        ''' </summary>
        Private _archiver As ArchiveType = ArchiveType.SevenZip
        Private _ArchiverExecutable As String = ""
        ''' <summary>
        ''' Passed verbatim after -mx= with no range check. SevenZip text mode ignores it.
        ''' </summary>
        Private _compressionLevel As Integer = 9
        Private _solidArchive As Boolean = True
        Private _recurseSubdirectories As Boolean
        Private _multiThreaded As Boolean = True
        Private _sevenZipTextMode As Boolean
        Private _lastOperationTime As TimeSpan

        ''' <summary>
        ''' These stay Nothing until the first Compress or Decompress call finishes.
        ''' </summary>
        Private _outputStandard As String
        Private _outputError As String

#End Region ' Private Members

        ''' Construction
#Region "Construction"

        ''' <summary>Initializes a new instance of the Archive class for the given executable.</summary>
        ''' <param name="archiverExecutable"></param>
        Public Sub New(ByVal archiverExecutable As String)
            ' Only stores the path; nothing checks it until Process.Start uses it.
            Me.ArchiverExecutable = archiverExecutable
        End Sub

#End Region ' Construction

        ''' Public Properties
#Region "Public Properties"

        <Category("")> _
        <Browsable(True)> _
        <Description("")> _
        Public ReadOnly Property Items() As List(Of String)
            Get
                ' Returns the live list rather than a copy, so changes made by callers affect the
                ' next Compress.
                Return _items
            End Get
        End Property

        <Browsable(True)> _
        <Description("The archive filename.")> _
        <DefaultValue("")> _
        <Category("")> _
        Public Property Filename() As String
            Get
                Return _filename
            End Get
            Set(ByVal value As String)
                ' Only Nothing is rejected; an empty string is accepted and ends up as "" in the
                ' arguments.
                If value Is Nothing Then
                    Throw New ArgumentException("Filename is null (Nothing in Visual Basic).", "Filename")
                Else
                    _filename = value
                End If
            End Set
        End Property

        <DefaultValue("")> _
        <Category("")> _
        <Browsable(True)> _
        <Description("")> _
        Public ReadOnly Property ArchiveExtension() As String
            Get
                ' External, BZip2 and GZip fall to the exception. Tar gets an extension here,
                ' although both argument builders reject it.
                Select Case Archiver
                    Case ArchiveType.Zip
                        Return ".zip"
                    Case ArchiveType.Tar
                        Return ".tar"
                    Case ArchiveType.SevenZip
                        Return ".7z"
                    Case Else
                        Throw New Exception("The Archiver property is of an unknown value: " + Archiver.ToString())
                End Select
            End Get
        End Property

        <Category("")> _
        <Browsable(True)> _
        <DefaultValue("")> _
        <Description("")> _
        Public Property ExtractionMethod() As ExtractionType
            Get
                Return _extractionMethod
            End Get
            Set(ByVal value As ExtractionType)
                _extractionMethod = value
            End Set
        End Property

        <Browsable(True)> _
        <Description("")> _
        <DefaultValue("")> _
        <Category("")> _
        Public Property DecompressionDestination() As String
            Get
                Return _decompressionDestination
            End Get
            Set(ByVal value As String)
                _decompressionDestination = value
            End Set
        End Property

        ''' <summary>
        '''  Sets the archiver to use.
        ''' </summary>
        <Browsable(True)> _
        <DefaultValue(GetType(Archive.ArchiveType), "SevenZip")> _
        <Category("")> _
        <Description("")> _
        Public Property Archiver() As ArchiveType
            Get
                Return _archiver
            End Get
            Set(ByVal value As ArchiveType)
                _archiver = value
            End Set
        End Property

        <DefaultValue("")> _
        <Category("")> _
        <Description("")> _
        <Browsable(True)> _
        Public Property ArchiverExecutable() As String
            Get
                Return _ArchiverExecutable
            End Get
            Set(ByVal value As String)
                _ArchiverExecutable = value
            End Set
        End Property


        <Category("")> _
        <Browsable(True)> _
        <Description("")> _
        <DefaultValue(9)> _
        Public Property CompressionLevel() As Integer
            Get
                Return _compressionLevel
            End Get
            Set(ByVal value As Integer)
                ' No range check; whatever is set here appears as the number after -mx=.
                _compressionLevel = value
            End Set
        End Property

        <Category("")> _
        <DefaultValue(True)> _
        <Browsable(True)> _
        <Description("")> _
        Public Property SolidArchive() As Boolean
            Get
                Return _solidArchive
            End Get
            Set(ByVal value As Boolean)
                _solidArchive = value
            End Set
        End Property

        <Category("")> _
        <Browsable(True)> _
        <DefaultValue(False)> _
        <Description("")> _
        Public Property RecurseSubdirectories() As Boolean
            Get
                Return _recurseSubdirectories
            End Get
            Set(ByVal value As Boolean)
                _recurseSubdirectories = value
            End Set
        End Property

        <Browsable(True)> _
        <Category("")> _
        <DefaultValue(True)> _
        <Description("")> _
        Public Property MultiThreaded() As Boolean
            Get
                Return _multiThreaded
            End Get
            Set(ByVal value As Boolean)
                _multiThreaded = value
            End Set
        End Property


        <Browsable(True)> _
        <Description("Sets if text-compression (PPMd) mode should be used if using the SevenZip compressor. This gives good compression on text files.")> _
        <DefaultValue(False)> _
        <Category("")> _
        Public Property SevenZipTextMode() As Boolean
            Get
                Return _sevenZipTextMode
            End Get
            Set(ByVal value As Boolean)
                _sevenZipTextMode = value
            End Set
        End Property


        <DefaultValue(GetType(TimeSpan), "")> _
        <Category("")> _
        <Browsable(True)> _
        <Description("")> _
        Public ReadOnly Property LastOperationTime() As TimeSpan
            Get
                Return _lastOperationTime
            End Get
        End Property

        Public ReadOnly Property OutputStandard() As String
            Get
                Return _outputStandard
            End Get
        End Property

        Public ReadOnly Property OutputError() As String
            Get
                Return _outputError
            End Get
        End Property

#End Region ' Public Properties

        ''' Public Methods
#Region "Public Methods"

        ''' <summary>Compresses the archive, based on the current options.</summary>
        Public Function Compress() As Boolean

            ' ArchiverExecutable is the file to run. Because shell execution is turned off below,
            ' it must be a runnable program path.
            Dim startInfo As New ProcessStartInfo(ArchiverExecutable)

            ' Do the compression!
            Dim p As Process = Nothing
            ' Timing starts before the process is launched, so LastOperationTime includes process
            ' startup.
            Dim startTime As DateTime = DateTime.Now

            startInfo.Arguments = GetCompressionParameters()
            ' Shell execution has to be off for standard output and error to be redirected.
            startInfo.UseShellExecute = False
            startInfo.CreateNoWindow = True
            startInfo.RedirectStandardOutput = True
            startInfo.RedirectStandardError = True

            p = Process.Start(startInfo)
            Dim output As Global.System.IO.StreamReader = p.StandardOutput
            Dim errorOutput As Global.System.IO.StreamReader = p.StandardError
            ' The error stream is read alongside, so that a tool writing much to it never blocks
            ' on a full pipe while its output is read.
            Dim errorRead As Task(Of String) = errorOutput.ReadToEndAsync()
            ' Blocks until the tool closes its output stream, which normally happens when it
            ' exits.
            _outputStandard = output.ReadToEnd
            ' After output reaches its end the process may still be running, so the wait makes
            ' ExitCode valid below.
            If p IsNot Nothing AndAlso Not p.HasExited Then
                p.WaitForExit()
            End If

            ' The measured time covers launch, the full output read and the wait for exit.
            _lastOperationTime = DateTime.Now - startTime

            ' Result blocks until the error stream has been read to its end.
            _outputError = errorRead.Result
            ' Exit code zero gives True; any other code gives False, and the tool's messages stay
            ' in OutputError.
            Return (p.ExitCode = 0)

        End Function

        ''' <summary>Decompresses the archive, based on the current options.</summary>
        Public Function Decompress() As Boolean

            Dim startInfo As New ProcessStartInfo(ArchiverExecutable)

            ' Do the decompression!
            Dim p As Process = Nothing
            Dim startTime As DateTime = DateTime.Now

            ' Same launch, capture and timing steps as Compress; only the arguments differ.
            startInfo.Arguments = GetDecompressionParameters()
            startInfo.UseShellExecute = False
            startInfo.CreateNoWindow = True
            startInfo.RedirectStandardError = True
            startInfo.RedirectStandardOutput = True
            p = Process.Start(startInfo)
            Dim output As Global.System.IO.StreamReader = p.StandardOutput
            Dim errorOutput As Global.System.IO.StreamReader = p.StandardError
            Dim errorRead As Task(Of String) = errorOutput.ReadToEndAsync()
            _outputStandard = output.ReadToEnd
            If p IsNot Nothing AndAlso Not p.HasExited Then
                p.WaitForExit()
            End If

            ' Elapsed time is taken before the error text is collected, as in Compress.
            _lastOperationTime = DateTime.Now - startTime
            _outputError = errorRead.Result

            Return (p.ExitCode = 0)

        End Function

#End Region ' Public Methods

        ''' <summary>Returns the command-line arguments to be used for compressing the archive.</summary>
        Private Function GetCompressionParameters() As String

            ' Each optional switch starts with a space, so the pieces can be joined with no
            ' separators.
            Dim recurse As String = ""
            If RecurseSubdirectories Then recurse = " -r"

            Dim solid As String = ""
            If SolidArchive Then solid = " -ms"

            Dim multiThreadedOption As String = ""
            If MultiThreaded Then multiThreadedOption = " -mmt=on"

            Dim result As String

            Select Case Archiver
                Case ArchiveType.SevenZip
                    If Not _sevenZipTextMode Then
                        ' Example: solid, multithreaded, level 9, no recursion, Filename a.7z,
                        ' Items x and y give: a -t7z -ms -mmt=on -mx=9 "a.7z" "x" "y".
                        result = (("a -t7z" + solid + multiThreadedOption + " -mx=") & CompressionLevel.ToString() + recurse + " """ + Filename + """ ") & GetItems()
                    Else
                        ' Text mode uses -m0=PPMd:o=10 in place of -mx=, so CompressionLevel has
                        ' no effect on this branch.
                        result = ("a -t7z" + solid + multiThreadedOption + " -m0=PPMd:o=10") & recurse + " """ + Filename + """ " + GetItems()
                    End If

                Case ArchiveType.Zip
                    ' The Zip branch leaves out the solid switch and text mode; only threading,
                    ' level and recursion apply.
                    result = ("a -tzip" + multiThreadedOption + " -mx=") & CompressionLevel.ToString() & recurse _
                    + " """ + Filename + """ " + GetItems()
                ' Tar, External, BZip2 and GZip all reach this exception, so Compress fails before
                ' any process starts.
                Case Else
                    Throw New Exception("The Archiver property is of an unknown value: " + Archiver.ToString())
            End Select

            Return result

        End Function

        ''' <summary>Returns the command-line arguments to be used for decompressing the archive.</summary>
        Private Function GetDecompressionParameters() As String
            ' "x" extracts with the stored folder paths; "e" extracts every file into the one
            ' destination folder.
            Dim _extractionOption As String = "x"


            If _extractionMethod = ExtractionType.Extract Then _extractionOption = "e"

            Select Case Archiver
                Case ArchiveType.SevenZip
                    ' Replace runs on the literal before concatenation, because a member call
                    ' binds tighter than +. Example: full paths, Filename C:\a.7z and destination
                    ' C:\out give: x "C:\a.7z" -o"C:\out" -y.
                    Return _extractionOption + " %s -o%d -y".Replace("%s", """" + Filename + """").Replace("%d", """" + DecompressionDestination + """")
                Case ArchiveType.Zip
                    ' Zip archives get exactly the same arguments as SevenZip.
                    Return _extractionOption + " %s -o%d -y".Replace("%s", """" + Filename + """").Replace("%d", """" + DecompressionDestination + """")
                Case Else
                    ' Tar and the other types throw here, before Decompress starts a process.
                    Throw New Exception("The Archiver property is of an unknown value: " + Archiver.ToString())
            End Select

        End Function

        ''' Private Methods
#Region "Private Methods"

        ''' <summary>Gets the concatenated items to be used as command line arguments for the archiver.</summary>
        Private Function GetItems() As String

            ' An empty Items list leaves this empty, so compression then passes only the archive
            ' name.
            Dim _return As String = ""

            Dim item As String
            For Each item In Items
                ' Each path is quoted so that names with spaces stay one argument.
                _return += """" + item + """ "
            Next

            ' Trim removes the space left after the last quoted item.
            Return _return.Trim()

        End Function

        ''' <summary>
        ''' The signature matches DataReceivedEventHandler, so this can serve as an
        ''' OutputDataReceived or ErrorDataReceived handler that echoes each line to the console.
        ''' </summary>
        Private Sub ReadDataFromProcess(ByVal sender As Object, ByVal e As DataReceivedEventArgs)

            ' Only a missing argument object is skipped; a Nothing value in e.Data still prints an
            ' empty line.
            If e Is Nothing Then
                Return
            End If
            Console.WriteLine(e.Data)

        End Sub

#End Region ' Private Methods

        ''' Enumerations and Structures
#Region "Enumerations and Structures"

#Region "ArchiveType"

        ''' <summary>
        ''' Compress and Decompress accept only SevenZip and Zip. ArchiveExtension also accepts Tar.
        ''' </summary>
        Public Enum ArchiveType
            External
            BZip2
            GZip
            SevenZip
            Tar
            Zip
        End Enum

#End Region

#Region "ExtractionType"

        ''' <summary>
        ''' GetDecompressionParameters turns ExtractWithFullPaths into "x" and Extract into "e".
        ''' </summary>
        Public Enum ExtractionType
            ExtractWithFullPaths
            Extract
        End Enum

#End Region

#End Region ' Enumerations and Structures

    End Class

End Namespace
