' Reassembles a file that was split into numbered part files by appending each part's bytes, in
' list order, into one output file. GetFileParts works out the other part names from the name of
' the first part and fills FileParts. GetFilePartsSize adds up their sizes, and Start preallocates
' the output to that total. Start then copies every part through one shared buffer and can delete
' the parts afterwards. Callers must fill FileParts, by GetFileParts or by setting the list,
' before calling Start, which reports progress and results through the events declared here. The
' archive checks read the input's first bytes and raise JoiningErrorWrongFormat on a match.
Imports System.IO

Namespace IO
	''' <summary>
	''' Joins a multi-part binary file that was previously split.
	''' </summary>
	Public Class Join
		''' <summary>
		''' Serves as the internal buffer size of every FileStream opened here and as the size of
		''' the copy buffer in Start, 1 MiB in all three.
		''' </summary>
		Private Const BUFFER_SIZE As Integer = 1024 * 1024  'This is the total size of the file stream write cache.

		#Region "Private Variables"
		Private _inputFile As String = ""
		Private _outputFile As String = ""
		Private _deleteParts As Boolean
		''' <summary>
		''' Starts empty, so Start reports "No files to join." until parts are added to it.
		''' </summary>
		Private _fileParts As List(Of String) = New List(Of String)
		#End Region 'Private Variables

		#Region "Constructors"
		Public Sub New(inputFile As String, outputFile As String)
			Me.InputFile = inputFile
			Me.OutputFile = outputFile
		End Sub

		Public Sub New(inputFile As String)
			Me.InputFile = inputFile
		End Sub

		Public Sub New()

		End Sub
		#End Region 'Constructors

		#Region "Events"
		''' <summary>
		''' Raised with the summed size of the parts just before the output file is set to that
		''' length.
		''' </summary>
		Public Event PreallocatingDiskSpace(sender As Object, e As PreallocatingDiskSpaceEventArgs)
		Public Event JoiningStarted(sender As Object, e As EventArgs)
		Public Event JoiningFinished(sender As Object, e As JoiningFinishedEventArgs)
		Public Event JoiningProgress(sender As Object, e As JoiningProgressEventArgs)
		Public Event JoiningError As JoiningErrorEventHandler
		Public Event JoiningErrorWrongFormat As JoiningErrorWrongFormatEventHandler

		''' <summary>
		''' Each event argument type exposes read-only properties over Protected Friend fields,
		''' which Join fills through object initializers when it raises the event.
		''' </summary>
		Public Class PreallocatingDiskSpaceEventArgs
			Inherits EventArgs

			Protected Friend _totalSize As Long

			Public ReadOnly Property TotalSize() As Long
				Get
					Return Me._totalSize
				End Get
			End Property
		End Class

		Public Class JoiningFinishedEventArgs
			Inherits EventArgs

			Protected Friend _partsDeleted As Boolean

			Public ReadOnly Property PartsDeleted() As Boolean
				Get
					Return Me._partsDeleted
				End Get
			End Property
		End Class

		Public Class JoiningProgressEventArgs
			Inherits EventArgs

			Protected Friend _currentFileName As String
			Protected Friend _currentPart As Integer
			Protected Friend _totalParts As Integer

			Public ReadOnly Property CurrentFileName() As String
				Get
					Return Me._currentFileName
				End Get
			End Property

			Public ReadOnly Property CurrentPart() As Integer
				Get
					Return Me._currentPart
				End Get
			End Property

			Public ReadOnly Property TotalParts() As Integer
				Get
					Return Me._totalParts
				End Get
			End Property
		End Class

		Public Delegate Sub JoiningErrorEventHandler(sender As Object, e As JoiningErrorEventArgs)

		Public Class JoiningErrorEventArgs
			Inherits EventArgs

			Protected Friend _fileName As String
			Protected Friend _errorText As String

			Public ReadOnly Property FileName() As String
				Get
					Return Me._fileName
				End Get
			End Property

			Public ReadOnly Property ErrorText() As String
				Get
					Return Me._errorText
				End Get
			End Property
		End Class

		Public Delegate Sub JoiningErrorWrongFormatEventHandler(sender As Object, e As JoiningErrorWrongFormatEventArgs)

		Public Class JoiningErrorWrongFormatEventArgs
			Inherits EventArgs

			Protected Friend _fileName As String
			Protected Friend _format As String
			Protected Friend _errorText As String

			Public ReadOnly Property FileName() As String
				Get
					Return Me._fileName
				End Get
			End Property

			Public ReadOnly Property Format() As String
				Get
					Return Me._format
				End Get
			End Property

			Public ReadOnly Property ErrorText() As String
				Get
					Return Me._errorText
				End Get
			End Property
		End Class

		#End Region 'Events

		#Region "Properties"

		<ComponentModel.Category("")>
		<ComponentModel.Description("")>
		<ComponentModel.Browsable(True)>
		<ComponentModel.DefaultValue("")>
		Public Property InputFile() As String
			Get
				Return Me._inputFile
			End Get
			Set
				Me._inputFile = Value
			End Set
		End Property

		<ComponentModel.Category("")>
		<ComponentModel.Description("")>
		<ComponentModel.Browsable(True)>
		<ComponentModel.DefaultValue("")>
		Public Property OutputFile() As String
			Get
				Return Me._outputFile
			End Get
			Set
				Me._outputFile = Value
			End Set
		End Property

		<ComponentModel.Category("")>
		<ComponentModel.Description("")>
		<ComponentModel.Browsable(True)>
		<ComponentModel.DefaultValue(False)>
		Public Property DeleteParts() As Boolean
			Get
				Return Me._deleteParts
			End Get
			Set
				Me._deleteParts = Value
			End Set
		End Property

		''' <summary>
		''' Setting this property lets a caller supply its own list in any order; GetFileParts
		''' clears and refills whichever list is currently set.
		''' </summary>
		<ComponentModel.Category("")>
		<ComponentModel.Description("")>
		<ComponentModel.Browsable(True)>
		<ComponentModel.DefaultValue(GetType(List(Of String)), Nothing)>
		Public Property FileParts() As List(Of String)
			Get
				Return Me._fileParts
			End Get
			Set
				Me._fileParts = Value
			End Set
		End Property
		#End Region 'Properties

		''' <summary>
		''' Starts and continues the joining process.
		''' </summary>
		Public Sub Start()
			' An empty list raises JoiningError and returns before the output file is created, so
			' nothing on disk changes.
			If Me.FileParts.Count = 0 Then
				RaiseEvent JoiningError(Me, New JoiningErrorEventArgs() With {._fileName = Me.InputFile, ._errorText = "No files to join."})
				Return
			End If

			' FileMode.Create truncates any existing output file; the stream is opened before any
			' part so that the preallocation below applies to it.
			Dim outputFileStream As FileStream = New FileStream(Me.OutputFile, FileMode.Create, FileAccess.Write, FileShare.None, BUFFER_SIZE, FileOptions.SequentialScan)
			Dim outputBinaryWriter As BinaryWriter = New BinaryWriter(outputFileStream)

			' In Visual Basic the bound is the last index, so this array holds BUFFER_SIZE + 1
			' bytes, which is enough for a full readSize chunk.
			Dim cacheBuffer(BUFFER_SIZE) As Byte
			' Chunk size for each copy step; it must not be larger than cacheBuffer, or the Read
			' below would run past the end of it.
			Dim readSize As Long = 1024 * 1024
			Dim totalSize As Long = Me.GetFilePartsSize()
			RaiseEvent PreallocatingDiskSpace(Me, New PreallocatingDiskSpaceEventArgs() With {._totalSize = totalSize})
			' Reserves the parts' total size up front; the sequential writes then fill it from
			' position 0, so the finished file ends at the last byte of the last part.
			outputFileStream.SetLength(totalSize)
			RaiseEvent JoiningStarted(Me, EventArgs.Empty)

			Dim watch As Global.System.Diagnostics.Stopwatch = New Global.System.Diagnostics.Stopwatch()
			watch.Start()

			' Parts are written in list order, so the order of FileParts sets the byte order of
			' the output.
			For totalCounter As Integer = 0 To Me.FileParts.Count - 1
				Dim currentFilePart As String = Me.FileParts(totalCounter)

				Using fileStream = New FileStream(currentFilePart, FileMode.Open, FileAccess.Read, FileShare.Read, BUFFER_SIZE, FileOptions.SequentialScan)
					Using binaryReader = New BinaryReader(fileStream)
						Dim chunkSize As Long = fileStream.Length
						Dim partCurrentLength As Long
						Dim partRemainingLength As Long

						' CurrentPart is one-based; for example, the third of five parts reports 3
						' and 5.
						RaiseEvent JoiningProgress(Me, New JoiningProgressEventArgs With {._currentFileName = currentFilePart, ._currentPart = totalCounter + 1, ._totalParts = Me.FileParts.Count})

						While (partCurrentLength < chunkSize)
							' Takes a full chunk unless less than that remains; a 2.5 MiB part is
							' copied as 1 MiB, 1 MiB, then 0.5 MiB, and an empty part skips the
							' loop.
							partRemainingLength = Math.Min(readSize, chunkSize - partCurrentLength)
							binaryReader.Read(cacheBuffer, 0, Convert.ToInt32(partRemainingLength))
							outputBinaryWriter.Write(cacheBuffer, 0, Convert.ToInt32(partRemainingLength))
							partCurrentLength += partRemainingLength
						End While

						' A Visual Basic local declared without an initializer inside a loop keeps
						' its value between iterations, so these must be zeroed here. Otherwise
						' the next part would start from the previous part's count and be cut
						' short or skipped.
						partCurrentLength = 0
						partRemainingLength = 0

					End Using
				End Using
			Next

			watch.Stop()
			Console.WriteLine("JOIN TIME: " & watch.ElapsedMilliseconds.ToString("N0") & "ms")

			' Parts are deleted only after every part has been copied; a part that fails to open
			' throws out of Start before this point, so all parts stay in place.
			If Me.DeleteParts Then
				For Each joinerPart As String In Me.FileParts
					File.Delete(joinerPart)
				Next
			End If

			' Flushing pushes the writer's buffered bytes into the stream before both are closed
			' and JoiningFinished is raised.
			If outputBinaryWriter IsNot Nothing Then
				outputBinaryWriter.Flush()
				outputBinaryWriter.Close()
			End If

			If outputFileStream IsNot Nothing Then
				outputFileStream.Close()
			End If

			RaiseEvent JoiningFinished(Me, New JoiningFinishedEventArgs() With {._partsDeleted = Me.DeleteParts})
		End Sub

		''' <summary>
		''' Populates the "FileParts" list and returns the numbers of parts found associated with filename set in the "InputFile" property.
		''' </summary>
		''' <returns>Integer. Contains the number of parts found.</returns>
		Public Function GetFileParts() As Integer
			' Clearing first means a failed search leaves FileParts empty instead of holding an
			' earlier result.
			Me.FileParts.Clear()

			If Not File.Exists(Me.InputFile) Then Return 0

			Dim pattern As String = Nothing
			Dim length As Integer = 0
			Dim fileNameWithoutExtension As String = Global.System.IO.Path.GetFileNameWithoutExtension(Me.InputFile)

			'Find the digit portion.
			For length = 0 To 100       'Looks for "part1", "part01" or "part001" etc. up to 100 leading 0's.
				' Tries zero, one, two and more padding zeros; for example, "movie.part001" fails
				' at lengths 0 and 1 and matches "part001" at length 2. Only a name that ends in
				' the first part number can match.
				If fileNameWithoutExtension.ToLower.EndsWith("part".PadRight(length + 4, "0"c) & "1") Then
					' The zeros and the 1 are cut off, so the marker keeps the case it was written in.
					pattern = fileNameWithoutExtension.Substring(0, fileNameWithoutExtension.Length - length - 1) & "?"
					Exit For
				End If
			Next

			' Without "part" followed by zeros and a 1, the input is not recognised as a first
			' part.
			If pattern Is Nothing OrElse pattern.Length = 0 Then Return 0

			' Turns the zero count into the full width of the number: "part001" gives 3, so parts
			' are numbered "001", "002" and so on.
			length += 1

			Dim directory As String = Global.System.IO.Path.GetDirectoryName(Me.InputFile)
			Dim extension As String = Global.System.IO.Path.GetExtension(Me.InputFile)

			' Counts up from 1 and stops at the first missing number, so a gap ends the list, and
			' the input itself is added as part 1. For example, dir\movie.part001.bin gives the
			' pattern "movie.part?", which yields movie.part001.bin, movie.part002.bin and so on.
			For i As Integer = 1 To 99999999
				Dim name As String = Global.System.IO.Path.Combine(directory, pattern.Replace("?", i.ToString(New String("0"c, length)))) & extension
				If Not File.Exists(name) Then Exit For
				Me.FileParts.Add(name)
			Next

			Return Me.FileParts.Count
		End Function

		''' <summary>
		''' Gets the total binary file size as if the part files were joined in one file.
		''' </summary>
		''' <returns>Long. Returns the total size in bytes of the parts.</returns>
		Public Function GetFilePartsSize() As Long
			' Nothing assigned to a Long is 0, so the sum starts at zero and an empty list returns
			' 0.
			Dim totalSize As Long = Nothing
			Dim filePart As String = ""

			For currentFile As Integer = 0 To Me.FileParts.Count - 1
				filePart = Me.FileParts(currentFile)
				' Adds each part's reported size; Start preallocates the output to this total.
				totalSize += File.FileSize(filePart)
			Next

			Return totalSize
		End Function

		''' <summary>
		''' Checks whether this is a multi-part RAR file or not
		''' </summary>
		Private Function IsMultiPartRAR() As Boolean
			Dim bin(3) As Byte, txt As String
			Dim fs As New FileStream(Me.InputFile, FileMode.Open, FileAccess.Read, FileShare.Read, 8)
			Dim r As New BinaryReader(fs)

			r.Read(bin, 0, 3)  'read first three bytes which represents a text markup for all rar archives...
			r.Close()
			fs.Close()

			' The three bytes are decoded as ASCII and compared with "rar" regardless of case; a
			' match raises JoiningErrorWrongFormat with format "RAR" and returns True.
			txt = Global.System.Text.Encoding.ASCII.GetString(bin, 0, 3)

			'check begin of file and compare it to the known RAR archive signature
			If txt.ToLower = "rar" Then
				RaiseEvent JoiningErrorWrongFormat(Me, New JoiningErrorWrongFormatEventArgs() With {._fileName = Me.InputFile, ._format = "RAR", ._errorText = "The selected file appears to be a multi-part RAR file. Please re-join it from within WinRAR."})
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Checks whether this is a multi-part 7-Zip file or not.
		''' </summary>
		Private Function IsMultiPart7Zip() As Boolean
			Dim bin(3) As Byte, txt As String
			Dim fs As New FileStream(Me.InputFile, FileMode.Open, FileAccess.Read, FileShare.Read, 8)
			Dim r As New BinaryReader(fs)

			r.Read(bin, 0, 3)  'read the first bytes which hold the 7-Zip signature...
			r.Close()
			fs.Close()

			' Only the first two of the three bytes read are decoded, and they are compared with
			' "7z" regardless of case.
			txt = Global.System.Text.Encoding.ASCII.GetString(bin, 0, 2)

			'check begin of file and compare it to the known 7-Zip archive signature
			If txt.ToLower = "7z" Then
				RaiseEvent JoiningErrorWrongFormat(Me, New JoiningErrorWrongFormatEventArgs() With {._fileName = Me.InputFile, ._format = "7Zip", ._errorText = "The selected file appears to be a multi-part 7-Zip file. Please re-join it from within 7-Zip."})
				Return True
			End If
			Return False
		End Function

	End Class

End Namespace
