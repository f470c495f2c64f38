Imports VellaZa.Suite.FileSystem.ExtensionMethods

Namespace IO

    ''' <summary>
    ''' Shared helpers only; the private constructor blocks instances.
    ''' </summary>
    Public Class Path

        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Appends the System.IO.Path.DirectorySeparatorChar to this specified path. If the directory separator is already present in the path, no an additional directory separator will be added.
        ''' </summary>
        ''' <param name="path">The path to append the BackSlash to, if it doesn't end with one already.</param>
        Public Shared Function AppendBackslash(path As String) As String
            If path.IsEmpty Then Throw New ArgumentNullException("path", "path is null (Nothing in Visual Basic) or empty.")

            If path.EndsWith(Global.System.IO.Path.DirectorySeparatorChar) = False Then path &= Global.System.IO.Path.DirectorySeparatorChar
            ' Collapses doubled separators in one pass, e.g. "C:\a\\b" becomes "C:\a\b\".
            Dim o As String = path.Replace(Global.System.IO.Path.DirectorySeparatorChar & Global.System.IO.Path.DirectorySeparatorChar, Global.System.IO.Path.DirectorySeparatorChar)

            Return o
        End Function

        ''' <summary>
        ''' Concatenates a specified extension to a file name.
        ''' </summary>
        ''' <param name="path">The base file name.</param>
        ''' <param name="extension">The extension to add to the file.</param>
        Public Shared Function AppendExtension(path As String, ByVal [extension] As String) As String
            If path.IsEmpty Then Throw New ArgumentNullException("path", "path is null (Nothing in Visual Basic) or empty.")
            If [extension].IsEmpty Then Throw New ArgumentNullException("extension", "extension is null (Nothing in Visual Basic) or empty.")

            ' Both the match and the dot check ignore case, so ("report.TXT", "txt") returns
            ' "report.TXT" unchanged and ("report", "txt") returns "report.txt". An added
            ' extension keeps the caller's casing.
            Dim e As String = path.ToLower
            Dim f As String
            Dim x As String = [extension].ToLower
            If [extension].StartsWith(".", StringComparison.OrdinalIgnoreCase) = False Then
                [extension] = "." & [extension]
                x = [extension].ToLower
            End If
            If e.EndsWith(x, StringComparison.OrdinalIgnoreCase) = False Then
                f = path & [extension]
            Else
                f = path
            End If

            Return f
        End Function

        ''' <summary>
        ''' Extracts the name of the last file or folder from this specified path.
        ''' </summary>
        ''' <param name="path">The path to extract the last file of folder from.</param>
        Public Shared Function GetLastPath(path As String) As String
            If Path.IsEmpty Then Throw New ArgumentNullException("path", "path is null (Nothing in Visual Basic) or empty.")

            ' "/" is used as the separator whenever the path contains one; otherwise "\" is used.
            ' A trailing separator is dropped first, so "C:\a\b\" returns "b".
            Dim l As Char = "\"
            If path.Contains("/") Then l = "/"
            If path.EndsWith(l, StringComparison.OrdinalIgnoreCase) Then path = path.Substring(0, path.Length - 1)

            If path.IndexOf(l) <> -1 Then
                Dim p() As String = path.Split(l)
                Return p(p.Length - 1)
            Else
                Return path
            End If
        End Function

        ''' <summary>
        ''' Returns a updired path to the uppermost parent of the path.
        ''' </summary>
        ''' <param name="path">The path to trim on.</param>
        Public Shared Function BackOnePath(path As String) As String
            If path.IsEmpty Then Throw New ArgumentNullException("path", "path is null (Nothing in Visual Basic) or empty.")

            Dim e As String = ""
            ' The trailing separator makes Split end with an empty element, so joining all but the
            ' last two elements drops that element and the final segment. For example, "C:\a\b"
            ' splits to {"C:","a","b",""} and becomes "C:\a\".
            path = AppendBackslash(path)
            Dim j() As String = path.Split(Global.System.IO.Path.DirectorySeparatorChar)
            If path.StartsWith(Global.System.IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) Then
                e = Global.System.IO.Path.DirectorySeparatorChar
            End If

            e &= AppendBackslash(String.Join(Global.System.IO.Path.DirectorySeparatorChar, j, 0, j.Length - 2))

            Return e
        End Function

        ''' <summary>
        ''' Returns the next unique directory or file path.
        ''' </summary>
        ''' <param name="path">The path to search within.</param>
        ''' <param name="baseName">The name to base the uniqe name on.</param>
        ''' <returns>Returns the name of the next unique file or folder.</returns>
        Public Shared Function GetNextUniqueName(path As String, baseName As String) As String
            ' A "?" in baseName is a counter placeholder. The name with "?" removed is tried
            ' first, then 1, 2, 3 and so on. For example, "New ?" gives "New " first, then "New
            ' 1". Only the last segment is returned.
            If path.IsEmpty Then Throw New ArgumentNullException("path", "path is null (Nothing in Visual Basic) or empty.")
            If baseName.IsEmpty Then Throw New ArgumentNullException("baseName", "BaseName is null (Nothing in Visual Basic) or empty.")

            Dim uniqueName = Global.System.IO.Path.Combine(path, baseName)
            Dim I As Integer = 1
            If Directory.Exists(uniqueName.Replace("?", "")) = False Then
                Return GetLastPath(uniqueName.Replace("?", ""))
            End If
            uniqueName = Global.System.IO.Path.Combine(path, baseName).Replace("?", I.ToString)

            Do While Directory.Exists(uniqueName)
                I = I + 1
                uniqueName = Global.System.IO.Path.Combine(path, baseName).Replace("?", I.ToString)
            Loop

            Return GetLastPath(uniqueName)
        End Function

        ''' <summary>
        ''' Retrieves the unique temporary filename for the current user.
        ''' </summary>
        ''' <param name="extension">The file extension to add to the temporary filename.</param>
        Public Shared Function GetTempFilename([extension] As String) As String
            If [extension].IsEmpty Then Throw New ArgumentNullException("extension", "Extension is null (Nothing in Visual Basic) or empty.")

            ' Names are uppercase hex of 100000 to 99999998, i.e. "186A0" to "5F5E0FE", plus the
            ' extension. File.Exists gets no folder, and the returned name has none.
            Dim rnd As New Random()
            If Not [extension].StartsWith(".") Then [extension] = "." + [extension]
            Dim tempDir As String = rnd.Next(100000, 99999999).ToString("X") & [extension]
            Do While File.Exists(tempDir)
                tempDir = rnd.Next(100000, 99999999).ToString("X") & [extension]
            Loop

            Return tempDir
        End Function

    End Class

End Namespace
