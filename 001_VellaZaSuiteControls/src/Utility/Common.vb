Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
Imports System.Text.Encoding

Namespace Utility

	<XmlType("Utility.Color")>
	Public Class Color
		Public Shared Function GetContrastingColor(source As System.Drawing.Color) As System.Drawing.Color
			' Perceived brightness is sqrt(0.299·R² + 0.587·G² + 0.114·B²). CInt widens the Byte
			' channels so that squaring cannot overflow the Byte type. The weights sum to 1, so a
			' grey such as (128,128,128) scores 128, which is not above 130, and gets White.
			' Yellow (255,255,0) scores about 240 and gets Black.
			Dim contrastingColor = If(Math.Sqrt(CInt(source.R) * source.R * 0.299 + CInt(source.G) * source.G * 0.587 + CInt(source.B) * source.B * 0.114) > 130, System.Drawing.Color.Black, System.Drawing.Color.White)
			Return contrastingColor
		End Function

		Public Shared Function ChangeColorBrightness(color As System.Drawing.Color, rgbAmount As Integer) As System.Drawing.Color
			' Each channel is clamped to 0..255 and alpha is kept. For example, R=250 with +10
			' gives 255, and R=5 with -10 gives 0. A negative amount darkens the colour.
			Return System.Drawing.Color.FromArgb(color.A, Math.Min(Math.Max((color.R + rgbAmount), 0), 255), Math.Min(Math.Max((color.G + rgbAmount), 0), 255), Math.Min(Math.Max((color.B + rgbAmount), 0), 255))
		End Function
	End Class

	Public Class Directory

		''' <summary>
		''' Determines whether the given path is a directory.
		''' </summary>
		''' <param name="path">The path to check.</param>
		''' <remarks>True if path refers to a directory. False if the path does not exist.</remarks>
		Public Shared Function Exists(path As String) As Boolean
			' Null or empty throws here, while File.Exists returns False for the same input.
			If path Is Nothing OrElse path.Length = 0 Then
				Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
			Else
				Try
					Return System.IO.Directory.Exists(path)
				Catch ex As Exception
					' Any exception, such as a malformed path, is reported as "not a directory".
					Return False
				End Try
			End If
		End Function
	End Class

	Public Class File

		''' <summary>
		''' Determine whether the given file is a file and not a directory.
		''' </summary>
		''' <param name="path">Path to check.</param>
		''' <returns>True if path is a file or false if it's directory.</returns>
		Public Shared Function IsFile(path As String) As Boolean
			If path Is Nothing OrElse path.Length = 0 Then
				Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
			Else
				Try
					Dim fi = New System.IO.FileInfo(path)
					Return (fi.Attributes And System.IO.FileAttributes.Directory) = 0
				Catch ex As Exception
					' The exception is rewrapped with the same message, and the original is kept
					' as InnerException.
					Throw New Exception(ex.Message, ex)
				End Try
			End If
		End Function

		''' <summary>
		''' Determines whether the given path refers to an existing file, not a directory.
		''' </summary>
		''' <param name="fileName">The path to check.</param>
		''' <remarks>True if path refers to an existing file, not a directory. False if path is not
		''' found, or it is an existing directory.</remarks>
		Public Shared Function Exists(fileName As String) As Boolean
			If fileName Is Nothing OrElse fileName.Length = 0 Then
				' Null or empty is treated as "not found" rather than as an argument error.
				Return False
			Else
				Try
					' FileInfo.Exists is False for a directory, so directories count as missing.
					Return New FileInfo(fileName).Exists
				Catch ex As Exception
					Return False
				End Try
			End If
		End Function

		''' <summary>
		''' Copys the specific File.
		''' </summary>
		Public Shared Function Copy(sourceFileName As [String], destinationFileName As [String]) As Boolean
			If sourceFileName Is Nothing OrElse sourceFileName.Length = 0 Then
				Throw New ArgumentException("SourceFileName is null (Nothing in Visual Basic) or empty.", "sourceFileName")
			ElseIf destinationFileName Is Nothing OrElse destinationFileName.Length = 0 Then
				Throw New ArgumentException("DestinationFileName is null (Nothing in Visual Basic) or empty.", "destinationFileName")
			Else
				If Not Exists(sourceFileName) Then
					Return False
				Else
					' Copy and Move both depend on this pre-delete. The result of Delete is
					' ignored, so a destination that cannot be deleted makes the following call
					' fail, and the method returns False.
					If Exists(destinationFileName) Then Delete(destinationFileName)
					Try
						System.IO.File.Copy(sourceFileName, destinationFileName, True)
					Catch ex As Exception
						Return False
					End Try
					Return True
				End If
			End If
		End Function

		''' <summary>
		''' Moves (renames) the specifed file.
		''' </summary>
		''' <param name="sourceFileName">The file to move.</param>
		''' <param name="destinationFileName">The new path for the file.</param>
		Public Shared Function Move(sourceFileName As [String], destinationFileName As [String]) As Boolean
			If sourceFileName Is Nothing OrElse sourceFileName.Length = 0 Then
				Throw New ArgumentException("SourceFileName is null (Nothing in Visual Basic) or empty.", "sourceFileName")
			ElseIf destinationFileName Is Nothing OrElse destinationFileName.Length = 0 Then
				Throw New ArgumentException("destinationFileName is null (Nothing in Visual Basic) or empty.", "destinationFileName")
			Else
				If Not Exists(sourceFileName) Then
					Return False
				Else
					' File.Move fails when the destination already exists, so the destination is
					' removed first.
					If Exists(destinationFileName) Then Delete(destinationFileName)
					Try
						System.IO.File.Move(sourceFileName, destinationFileName)
					Catch ex As Exception
						Return False
					End Try
					Return True
				End If
			End If
		End Function

		''' <summary>
		''' Deletes the given file.
		''' </summary>
		''' <param name="fileName">The file to remove.</param>
		''' <remarks>No exception is thrown if the file does not exist.</remarks>
		Public Shared Function Delete(fileName As String) As Boolean
			Return Delete(fileName, False)
		End Function

		Public Shared Function Delete(ByVal fileName As String, ByVal deleteToRecycleBin As Boolean) As Boolean
			If fileName Is Nothing OrElse fileName.Length = 0 Then
				Throw New ArgumentException("FileName is null (Nothing in Visual Basic) or empty.", "filename")
			Else
				If Not Exists(fileName) Then
					' A file that is already missing counts as a successful delete.
					Return True
				Else
					Try
						If deleteToRecycleBin Then
							' DoNothing means a cancel in the error dialog does not raise an
							' exception.
							My.Computer.FileSystem.DeleteFile(fileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
						Else
							System.IO.File.Delete(fileName)
						End If
						Return True
					Catch ex As Exception
						Return False
					End Try
				End If
			End If
		End Function

		''' <summary>
		''' Loads the given file into an xml serialized object (of type T).
		''' </summary>
		''' <typeparam name="T">Type of object to deserialize.</typeparam>
		''' <param name="fileName">The path of the file to load.</param>
		''' <returns>Returns a new instance of the deserialized object.</returns>
		Public Shared Function LoadXml(Of T)(fileName As String) As T
			If fileName Is Nothing OrElse fileName.Length = 0 Then
				Throw New ArgumentException("fileName is null (Nothing in Visual Basic) or empty.", "filename")
			Else
				If Not Exists(fileName) Then
					' A missing file returns Nothing, which is the default of T (for example 0 for
					' Integer).
					Return Nothing
				Else
					Dim xs As XmlSerializer
					Try
						' Failure to build the serializer propagates, but read and parse failures
						' below return Nothing.
						xs = New XmlSerializer(GetType(T))
					Catch ex As Exception
						Throw New Exception(ex.Message, ex)
					End Try

					Try
						Using xtr = New XmlTextReader(fileName)
							' A DOCTYPE in the file makes reading fail, so the method returns
							' Nothing.
							xtr.DtdProcessing = DtdProcessing.Prohibit
							Return CType(xs.Deserialize(xtr), T)
						End Using
					Catch ex As Exception
						' Malformed or mismatched XML is indistinguishable from a missing file for
						' callers.
						Return Nothing
					End Try
				End If
			End If
		End Function

		''' <summary>
		''' Serializes the given object to XML and saves it to the given file.
		''' </summary>
		''' <param name="objectToSave">The object to save.</param>
		''' <param name="fileName">The path of the file to save the file.</param>
		''' <returns>Return the error message if the errir encounter, Nothing(or null if C#) if save success.</returns>
		Public Shared Function SaveXml(objectToSave As Object, fileName As String) As String
			If objectToSave Is Nothing Then
				Throw New ArgumentException("Argument cannot be null (or Nothing in Visual Basic).", "objectToSave")
			ElseIf fileName Is Nothing OrElse fileName.Length = 0 Then
				Throw New ArgumentException("FileName is null (Nothing in Visual Basic) or empty.", "fileName")
			Else
				' The object is written to a sibling file first, so "data.xml" is written as
				' "data.bqsxmltemp". The target is replaced only after serialization completes, so
				' a failed write leaves the old file in place.
				Dim tempextension As String = IO.Path.ChangeExtension(fileName, ".bqsxmltemp")
				Dim xs As XmlSerializer
				Try
					xs = New XmlSerializer(objectToSave.GetType)
				Catch ex As Exception
					Throw New InvalidOperationException(ex.Message, ex)
				End Try

				Try
					Using xtw = New XmlTextWriter(tempextension, System.Text.Encoding.UTF8)
						xtw.Formatting = Formatting.Indented
						xtw.Indentation = 1
						xtw.IndentChar = vbTab
						xs.Serialize(xtw, objectToSave)
					End Using
					' If the old file cannot be deleted, Move throws and the message is returned.
					' The temp file then remains on disk.
					Delete(fileName)
					System.IO.File.Move(tempextension, fileName)
				Catch ex As Exception
					' A non-Nothing result is the error text, and Nothing means the save
					' succeeded.
					Return ex.Message
				End Try
				Return Nothing
			End If
		End Function
	End Class
End Namespace
