Imports System.Data.SQLite
Imports System.Diagnostics
Imports System.Threading
Imports System.Xml.Serialization

''' <summary>
''' What the program finds on a user's machine: settings.xml, data/ and update/ beside dorsario.exe
''' (the test output folder), the sample data set, the stand-ins on PATH, and a display with a
''' window manager.
''' </summary>
Public Module TestEnvironment
	Public ReadOnly ProgramDir As String = Path.GetDirectoryName(GetType(dorsario.SettingsManager).Assembly.Location)
	Public ReadOnly RepositoryRoot As String = FindRepositoryRoot()
	Private mRunProcesses As New List(Of Process)
	Private mDisplay As String = Nothing

	Private Function FindRepositoryRoot() As String
		Dim lDir As String = ProgramDir
		While Not File.Exists(Path.Combine(lDir, "src", "schema.sql"))
			lDir = Path.GetDirectoryName(lDir)
		End While
		Return lDir
	End Function

	''' <summary>
	''' Builds a data folder from src/schema.sql and the sample data set, as make-data.sh does.
	''' </summary>
	Public Sub MakeDataFolder(ByVal uTarget As String)
		Dim lSample As String = Path.Combine(RepositoryRoot, "stubs", "sampledata")
		If Directory.Exists(uTarget) Then Directory.Delete(uTarget, True)
		Directory.CreateDirectory(Path.Combine(uTarget, "pdf"))
		Directory.CreateDirectory(Path.Combine(uTarget, "image"))
		Using lConnection As New SQLiteConnection("Data Source=" & Path.Combine(uTarget, "dorsario.db"))
			lConnection.Open()
			Using lCommand As New SQLiteCommand(File.ReadAllText(Path.Combine(RepositoryRoot, "src", "schema.sql")) & File.ReadAllText(Path.Combine(lSample, "sampledata.sql")), lConnection)
				lCommand.ExecuteNonQuery()
			End Using
		End Using
		For Each lFolder In {"pdf", "image"}
			For Each lFile In Directory.GetFiles(Path.Combine(lSample, lFolder))
				File.Copy(lFile, Path.Combine(uTarget, lFolder, Path.GetFileName(lFile)))
			Next
		Next
		For Each lFile In Directory.GetFiles(Path.Combine(lSample, "docs"))
			File.Copy(lFile, Path.Combine(uTarget, Path.GetFileName(lFile)))
		Next
	End Sub

	''' <summary>
	''' Writes settings.xml beside the program with the program's own settings class, after
	''' uChange has set what a test needs. The last update is recent and OK, so the start asks
	''' nothing. uFolder is another program folder than ProgramDir.
	''' </summary>
	Public Sub WriteSettings(Optional ByVal uChange As Action(Of dorsario.DorsarioSettings) = Nothing, Optional ByVal uFolder As String = Nothing)
		Dim lSettings As New dorsario.DorsarioSettings
		lSettings.clientSettings.lastUpdate = Now.ToString("dd.MM.yyyy HH:mm:ss")
		lSettings.clientSettings.updateStatus = "OK"
		If uChange IsNot Nothing Then uChange(lSettings)
		Using lStream As Stream = File.Create(Path.Combine(If(uFolder, ProgramDir), "settings.xml"))
			Dim lSerializer As New XmlSerializer(GetType(dorsario.DorsarioSettings))
			lSerializer.Serialize(lStream, lSettings)
		End Using
	End Sub

	''' <summary>
	''' The program's working folder: settings.xml, data/ with the sample data, update/.
	''' </summary>
	Public Sub PrepareProgramFolder(Optional ByVal uChange As Action(Of dorsario.DorsarioSettings) = Nothing)
		MakeDataFolder(Path.Combine(ProgramDir, "data"))
		Directory.CreateDirectory(Path.Combine(ProgramDir, "update"))
		WriteSettings(uChange)
		Directory.SetCurrentDirectory(ProgramDir)
	End Sub

	''' <summary>
	''' A copy of the program in uFolder beside the test one, as its user installs it: the built
	''' files without settings.xml, the sample data in data/ and an empty update/.
	''' </summary>
	Public Sub CopyProgram(ByVal uFolder As String)
		If Directory.Exists(uFolder) Then Directory.Delete(uFolder, True)
		Directory.CreateDirectory(Path.Combine(uFolder, "en-GB"))
		Directory.CreateDirectory(Path.Combine(uFolder, "update"))
		For Each lFile In Directory.GetFiles(ProgramDir).Where(Function(f) Path.GetFileName(f) <> "settings.xml").Concat(Directory.GetFiles(Path.Combine(ProgramDir, "en-GB")))
			File.Copy(lFile, lFile.Replace(ProgramDir, uFolder))
		Next
		MakeDataFolder(Path.Combine(uFolder, "data"))
	End Sub

	''' <summary>
	''' Starts the program in uFolder the way the README starts it, on uDisplay or the test display.
	''' </summary>
	Public Function StartProgramIn(ByVal uFolder As String, Optional ByVal uDisplay As String = Nothing) As Process
		Dim lStart As New ProcessStartInfo("mono", "dorsario.exe") With {.UseShellExecute = False, .WorkingDirectory = uFolder}
		lStart.EnvironmentVariables("MONO_IOMAP") = "all"
		lStart.EnvironmentVariables("MONO_WINFORMS_XIM_STYLE") = "disabled"
		If uDisplay IsNot Nothing Then lStart.EnvironmentVariables("DISPLAY") = uDisplay
		Return Process.Start(lStart)
	End Function

	''' <summary>
	''' Runs xdotool on uDisplay, as a user works the windows there, and returns what it printed.
	''' A run that does not end within 30 seconds (windowactivate --sync on a window that never
	''' becomes active) fails the test.
	''' </summary>
	Public Function XDoTool(ByVal uDisplay As String, ByVal uArguments As String) As String
		Dim lStart As New ProcessStartInfo("xdotool", uArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
		lStart.EnvironmentVariables("DISPLAY") = uDisplay
		Using lProcess As Process = Process.Start(lStart)
			Dim lEnded As Boolean = lProcess.WaitForExit(30000)
			If Not lEnded Then lProcess.Kill()
			Assert.True(lEnded, "xdotool " & uArguments & " did not end")
			Return lProcess.StandardOutput.ReadToEnd().Trim()
		End Using
	End Function

	''' <summary>
	''' Starts Xvfb with openbox once for the test run and points DISPLAY at it; the stand-ins
	''' of stubs/bin come first on PATH.
	''' </summary>
	Public Sub EnsureDisplay()
		SyncLock mRunProcesses
			If mDisplay IsNot Nothing Then Exit Sub
			Environment.SetEnvironmentVariable("PATH", Path.Combine(RepositoryRoot, "stubs", "bin") & ":" & Environment.GetEnvironmentVariable("PATH"))
			' Without an X input method Mono reads keys with XLookupString; its XIM path crashes
			' (SIGSEGV in Xutf8LookupString) now and then on the keys that SendKeys sends.
			Environment.SetEnvironmentVariable("MONO_WINFORMS_XIM_STYLE", "disabled")
			System.Globalization.CultureInfo.DefaultThreadCurrentCulture = New System.Globalization.CultureInfo("de-DE")
			mDisplay = StartDisplay()
			Environment.SetEnvironmentVariable("DISPLAY", mDisplay)
		End SyncLock
	End Sub

	''' <summary>
	''' Starts an Xvfb display with openbox on it for the rest of the test run and returns its name.
	''' </summary>
	Public Function StartDisplay() As String
		Dim lServer As Process = StartForTheRun("Xvfb -displayfd 1 -screen 0 1280x1024x24")
		Dim lDisplay As String = ":" & lServer.StandardOutput.ReadLine().Trim()
		StartForTheRun("DISPLAY=" & lDisplay & " openbox")
		Thread.Sleep(500)
		Return lDisplay
	End Function

	''' <summary>
	''' Starts uCommand in the background until the test process ends, however it ends: the
	''' command is ended when its standard input closes with the test process.
	''' </summary>
	Private Function StartForTheRun(ByVal uCommand As String) As Process
		Dim lProcess As Process = Process.Start(New ProcessStartInfo("sh", "-c '" & uCommand & " & cat >/dev/null; kill $!'") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
		SyncLock mRunProcesses
			mRunProcesses.Add(lProcess)
		End SyncLock
		Return lProcess
	End Function
End Module
