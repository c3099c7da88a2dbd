''' <summary>
''' Path helpers the form uses to find its own executable, and so its icon, when it runs from a
''' network share (\\server\share\...).
''' </summary>
Public Class GlobalLibraryDLL

	''' <summary>
	''' True for "\\server\share..." where both the server and the share are named.
	''' </summary>
	Public Shared Function IsUNCPathValid(ByVal UNCPath As String) As Boolean

		If UNCPath Is Nothing OrElse UNCPath.StartsWith("\\") = False Then Return False

		Dim UNCPathParts As String() = UNCPath.Substring(2).Split("\"c)

		Return UNCPathParts.Length >= 2 AndAlso UNCPathParts(0).Trim <> "" AndAlso UNCPathParts(1).Trim <> ""

	End Function

	''' <summary>
	''' Replaces the server's name with the fully qualified name this computer resolves it to, so
	''' "\\pc\share\a.exe" may become "\\pc.domain.example\share\a.exe". Empty when the name can't
	''' be resolved, as on a computer of a different domain.
	''' </summary>
	Public Shared Function GetFullServerFilePathForUNCPath(ByVal UNCPath As String) As String

		Try

			Dim ServerNameLength As Integer = UNCPath.IndexOf("\"c, 2) - 2

			Return "\\" & System.Net.Dns.GetHostEntry(UNCPath.Substring(2, ServerNameLength)).HostName & UNCPath.Substring(2 + ServerNameLength)

		Catch ResolvingTheServerNameException As Exception

			Return ""

		End Try

	End Function

	''' <summary>
	''' False when empty, or when the path holds a character invalid in a path or its file name a
	''' character invalid in a file name.
	''' </summary>
	Public Shared Function IsFilePathValid(ByVal FilePath As String) As Boolean

		If FilePath Is Nothing OrElse FilePath.Trim = "" Then Return False

		Dim FileName As String = FilePath.Substring(FilePath.LastIndexOfAny({"\"c, "/"c}) + 1)

		Return FilePath.IndexOfAny(IO.Path.GetInvalidPathChars) = -1 AndAlso FileName.IndexOfAny(IO.Path.GetInvalidFileNameChars) = -1

	End Function

	Public Shared Function DoesFileExistAtFullServerFilePath(ByVal FullServerFilePath As String) As Boolean

		Return IO.File.Exists(FullServerFilePath)

	End Function

End Class
