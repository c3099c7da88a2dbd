''' <summary>
''' Checks each path helper against fixed paths, a name that resolves and one that doesn't, and a
''' temp file before and after deletion.
''' </summary>
Public Class GlobalLibraryDLLTests

	<Fact>
	Public Sub IsUNCPathValidNeedsAServerAndAShare()

		Assert.True(GlobalLibraryDLL.IsUNCPathValid("\\server\share\EasyShutDownScheduler.exe"))
		Assert.False(GlobalLibraryDLL.IsUNCPathValid("\\server"))
		' An empty server name before the share fails.
		Assert.False(GlobalLibraryDLL.IsUNCPathValid("\\\share\EasyShutDownScheduler.exe"))
		Assert.False(GlobalLibraryDLL.IsUNCPathValid("C:\Programs\EasyShutDownScheduler.exe"))
		Assert.False(GlobalLibraryDLL.IsUNCPathValid("/opt/EasyShutDownScheduler.exe"))
		Assert.False(GlobalLibraryDLL.IsUNCPathValid(""))

	End Sub

	<Fact>
	Public Sub GetFullServerFilePathForUNCPathResolvesTheServerOrGivesEmpty()

		Assert.Equal("", GlobalLibraryDLL.GetFullServerFilePathForUNCPath("\\nowhere.invalid\share\EasyShutDownScheduler.exe"))

		Dim FullServerFilePath As String = GlobalLibraryDLL.GetFullServerFilePathForUNCPath("\\localhost\share\EasyShutDownScheduler.exe")

		Assert.StartsWith("\\", FullServerFilePath)
		Assert.EndsWith("\share\EasyShutDownScheduler.exe", FullServerFilePath)
		' The local host's name depends on the machine, so only the shape is checked: the server
		' part must not come back empty.
		Assert.NotEqual("\\\share\EasyShutDownScheduler.exe", FullServerFilePath)

	End Sub

	<Fact>
	Public Sub IsFilePathValidRefusesEmptyAndInvalidCharacters()

		Assert.True(GlobalLibraryDLL.IsFilePathValid("\\server.example\share\EasyShutDownScheduler.exe"))
		Assert.False(GlobalLibraryDLL.IsFilePathValid(""))
		' Chr(0) is invalid in a path.
		Assert.False(GlobalLibraryDLL.IsFilePathValid("\\server.example\share\Easy" & Chr(0) & ".exe"))

	End Sub

	<Fact>
	Public Sub DoesFileExistAtFullServerFilePathTellsAnExistingFromAMissingFile()

		' GetTempFileName creates the file, so it exists until it is deleted below.
		Dim ExistingFile As String = IO.Path.GetTempFileName

		Assert.True(GlobalLibraryDLL.DoesFileExistAtFullServerFilePath(ExistingFile))

		IO.File.Delete(ExistingFile)

		Assert.False(GlobalLibraryDLL.DoesFileExistAtFullServerFilePath(ExistingFile))

	End Sub

End Class
