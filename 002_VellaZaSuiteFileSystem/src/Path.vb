Imports System.IO

''' <summary>
''' Provides static methods for the manipulation of file paths.
''' </summary>
Public Class Path
	'---------------------------------------------------------------------------------------------------'

	''' <summary>
	''' Appends a backslash to the end of the specified path if it doesn't have one.
	''' </summary>
	''' <param name="path">The path to append a backslash to.</param>
	''' <returns>The path with a backslash appended to the end.</returns>
	Public Shared Function AppendBackslash(ByVal path As String) As String
		If (path Is Nothing) OrElse (path.Length = 0) Then Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")

		If (Not (path.EndsWith(Global.System.IO.Path.DirectorySeparatorChar))) Then path += Global.System.IO.Path.DirectorySeparatorChar

		' This collapses every doubled separator in the string, not only the one just added,
		' so "\\server\share" becomes "\server\share\".
		Return path.Replace(Global.System.IO.Path.DirectorySeparatorChar & Global.System.IO.Path.DirectorySeparatorChar, Global.System.IO.Path.DirectorySeparatorChar)
	End Function

	''' <summary>
	''' Appends the specified extension to the specified path if it doesn't have one.
	''' </summary>
	''' <param name="path">The path to append the extension to.</param>
	''' <param name="extension">The extension to append.</param>
	''' <returns>The specified path with the specified extension</returns>
	Public Shared Function AppendExtension(ByVal path As String, ByVal [extension] As String) As String
		If (path Is Nothing) OrElse (path.Length = 0) Then Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")
		If ([extension] Is Nothing) OrElse ([extension].Length = 0) Then Throw New ArgumentException("Extension is null (Nothing in Visual Basic) or empty.", "extension")

		' The check ignores case but keeps the caller's casing: ("Song.MP3", "mp3") stays
		' "Song.MP3", and ("Song", "mp3") becomes "Song.mp3".
		Dim p As String = path.ToLower
		Dim e As String = [extension].ToLower

		If (Not ([extension].StartsWith(".", StringComparison.OrdinalIgnoreCase))) Then
			[extension] = "." & [extension]
			e = "." & e
		End If

		If (Not (p.EndsWith(e, StringComparison.OrdinalIgnoreCase))) Then Return (path & [extension])

		Return path
	End Function

	''' <summary>
	''' Combines 3 paths.
	''' </summary>
	''' <param name="path1">The first path.</param>
	''' <param name="path2">The second path.</param>
	''' <param name="path3">The third path.</param>
	''' <returns>A combination of all the paths.</returns>
	Public Shared Function Combine(ByVal path1 As String, ByVal path2 As String, ByVal path3 As String) As String
		If (path1 Is Nothing) OrElse (path1.Length = 0) Then Throw New ArgumentNullException("path1", "path1 is null (Nothing in Visual Basic) or empty.")
		If (path2 Is Nothing) OrElse (path2.Length = 0) Then Throw New ArgumentNullException("path2", "path2 is null (Nothing in Visual Basic) or empty.")
		If (path3 Is Nothing) OrElse (path3.Length = 0) Then Throw New ArgumentNullException("path3", "path3 is null (Nothing in Visual Basic) or empty.")

		' IO.Path.Combine drops everything before a rooted part, so a rooted path2 or path3
		' replaces whatever came before it.
		Dim result As String = Global.System.IO.Path.Combine(path1, path2)

		result = Global.System.IO.Path.Combine(result, path3)

		Return result
	End Function

	''' <summary>
	''' Tries to open the specified path in Windows Explorer.
	''' </summary>
	''' <param name="path">The path to open.</param>
	''' <returns>True if the path was opened successfuly, false otherwise.</returns>
	Public Shared Function Explore(ByVal path As String) As Boolean
		If (path Is Nothing) OrElse (path.Length = 0) Then Throw New ArgumentException("Path is null (Nothing in Visual Basic) or an empty string.", "path")

		' Only existing directories are opened; a file path returns False without starting
		' anything.
		If (Not (Directory.Exists(path))) Then Return False

		Try
			Process.Start(path)
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Gets the last part of the specified path.
	''' </summary>
	''' <param name="path">The path to get the last part of.</param>
	''' <returns>The last part of the specified path.</returns>
	Public Shared Function GetLastPath(ByVal path As String) As String
		If (path Is Nothing) OrElse (path.Length = 0) Then Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")

		'I use this instead of Path.DirectorySeparatorChar so it works on more than one platform.
		Dim separator As Char = "\"c
		Dim split As String()

		' A single forward slash anywhere makes "/" the only separator, so backslashes in a
		' mixed path are not split on.
		If (path.Contains("/")) Then separator = "/"c

		' Only one trailing separator is removed, so "C:\Audio\\" returns an empty string.
		If (path.EndsWith(separator, StringComparison.OrdinalIgnoreCase)) Then path = path.Substring(0, path.Length - 1)
		If (Not (path.IndexOf(separator) = -1)) Then
			split = path.Split(separator)

			Return split(split.Length - 1) 'Means this path is similar to C:\Catwalk.
		End If

		Return path 'Means the path is just a directory name, for example, 'Catwalk'.
	End Function

	''' <summary>
	''' Goes back one path: C:\Audio\Catwalk\Music becomes C:\Audio\Catwalk\. Also expects folders only.
	''' </summary>
	''' <param name="path">The path to go back one path in.</param>
	''' <returns>The same path with one step back on it.</returns>
	Public Shared Function BackOnePath(ByVal path As String) As String
		If (path Is Nothing) OrElse (path.Length = 0) Then Throw New ArgumentException("Path is null (Nothing in Visual Basic) or empty.", "path")

		Dim path_array As String()
		Dim result As String = ""

		path = AppendBackslash(path)
		path_array = path.Split(Global.System.IO.Path.DirectorySeparatorChar)
		If (path.StartsWith(Global.System.IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)) Then result = Global.System.IO.Path.DirectorySeparatorChar
		' Example: "C:\Audio\Catwalk\Music" becomes "C:\Audio\Catwalk\Music\", which splits
		' into 5 parts ending in an empty one, and the first 3 are joined back. A root such as
		' "C:\" leaves nothing to join, so AppendBackslash throws ArgumentException.
		result += AppendBackslash(String.Join(Global.System.IO.Path.DirectorySeparatorChar, path_array, 0, path_array.Length - 2))

		Return result
	End Function

	''' <summary>
	''' Gets the next unique name for the specified path from the specified baseName. For example, if C:\Audio\TestPath exists, passing the
	''' C:\Audio path and "TestPath" as the baseName returns "TestPath2".
	''' </summary>
	''' <param name="path">The path to check in.</param>
	''' <param name="baseName">The name to check against directories in the path.</param>
	''' <returns>'TestPath' or 'TestPath2', second one if the specified path exists in the first path.</returns>
	Public Shared Function GetNextUniqueName(ByVal path As String, ByVal baseName As String) As String
		If (path Is Nothing) OrElse (path.Length = 0) Then Throw New ArgumentNullException("path", "Path is null (Nothing in Visual Basic) or empty.")
		If (baseName Is Nothing) OrElse (baseName.Length = 0) Then Throw New ArgumentNullException("baseName", "BaseName is null (Nothing in Visual Basic) or empty.")

		Dim result As String = Global.System.IO.Path.Combine(path, baseName)
		Dim num As Integer = 1

		' A "?" in baseName marks where the counter goes. It is stripped for the first check,
		' and numbering then starts at 1, so "Take?" tries "Take", then "Take1", "Take2".
		If (Not (Directory.Exists(result.Replace("?", "")))) Then Return GetLastPath(result.Replace("?", "")) 'Should be the base name, not the entire path.

		result = Global.System.IO.Path.Combine(path, baseName).Replace("?", num.ToString)
		While (Directory.Exists(result))
			num += 1
			result = Global.System.IO.Path.Combine(path, baseName).Replace("?", num.ToString)
		End While

		Return GetLastPath(result) 'Should be the base name, not the entire path.
	End Function

	''' <summary>
	''' Creates a temporary filename with the specified extension (.tmp by default).
	''' </summary>
	''' <param name="extension">The extension to use when creating the filename.</param>
	''' <returns>A temporary filename based on the specified extension.</returns>
	Public Shared Function GetTemporaryFilename(ByVal [extension] As String) As String
		If ([extension] Is Nothing) OrElse ([extension].Length = 0) Then Throw New ArgumentException("Extension is null (Nothing in Visual Basic) or empty.", "extension")

		' A Random created per call is seeded from the clock, so calls in quick succession can
		' return the same name.
		Dim ra As New Random

		If ([extension] Is Nothing) Then [extension] = ".tmp"
		If (Not ([extension].StartsWith("."))) Then [extension] = "." & [extension]

		' The upper bound is exclusive, so the hex name has 5 to 7 digits (186A0 to 5F5E0FE).
		' Nothing checks that the name is unused, and no folder is included.
		Return (ra.Next(100000, 99999999).ToString("X") & [extension])
	End Function

	Private Sub New()
	End Sub

	'---------------------------------------------------------------------------------------------------'
End Class
