Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' The stand-in server (stubs/server) on a free loopback port, serving a data folder of its own
''' made from the sample data and its plate table. Its files are dated an hour back, so a delta
''' update asked for a later date finds only what a test changes. The server project is built once
''' per test run.
''' </summary>
Public Class StandInServer
	Implements IDisposable

	Public ReadOnly Port As Integer = FreePort()
	Public ReadOnly DataFolder As String
	Private ReadOnly mProcess As Process
	Private ReadOnly mLog As New StringBuilder
	Private Shared mBuilt As Boolean = False

	Public Sub New(Optional ByVal uName As String = "serverdata")
		Dim lProject As String = Path.Combine(RepositoryRoot, "stubs", "server")
		SyncLock GetType(StandInServer)
			If Not mBuilt Then
				Using lBuild As Process = Process.Start(New ProcessStartInfo("dotnet", "build -nologo -v q """ & Path.Combine(lProject, "DorsarioServerStub.vbproj") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
					Dim lOutput As String = lBuild.StandardOutput.ReadToEnd()
					lBuild.WaitForExit()
					Assert.True(lBuild.ExitCode = 0, lOutput)
				End Using
				mBuilt = True
			End If
		End SyncLock
		DataFolder = Path.Combine(ProgramDir, uName)
		MakeDataFolder(DataFolder)
		File.Copy(Path.Combine(RepositoryRoot, "stubs", "sampledata", "plates.tsv"), Path.Combine(DataFolder, "plates.tsv"))
		For Each lFile In Directory.GetFiles(DataFolder, "*", SearchOption.AllDirectories)
			File.SetLastWriteTime(lFile, Now.AddHours(-1))
		Next

		Dim lExe As String = Path.Combine(lProject, "bin", "Debug", "net48", "DorsarioServerStub.exe")
		mProcess = Process.Start(New ProcessStartInfo("mono", """" & lExe & """ " & Port & " """ & DataFolder & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
		AddHandler mProcess.OutputDataReceived, Sub(s, e)
													SyncLock mLog
														mLog.AppendLine(e.Data)
													End SyncLock
												End Sub
		mProcess.BeginOutputReadLine()
		Assert.NotNull(MainWindowFixture.WaitFor(Function() If(Log.Contains("listening"), "", Nothing), 30))
	End Sub

	Public ReadOnly Property Url As String
		Get
			Return "http://127.0.0.1:" & Port
		End Get
	End Property

	''' <summary>
	''' What the server wrote: one line per answered request, naming the operation.
	''' </summary>
	Public ReadOnly Property Log As String
		Get
			SyncLock mLog
				Return mLog.ToString()
			End SyncLock
		End Get
	End Property

	''' <summary>
	''' Writes new content into a file of the server's data folder (now its newest file).
	''' </summary>
	Public Sub Change(ByVal uRelativePath As String, ByVal uContent() As Byte)
		File.WriteAllBytes(Path.Combine(DataFolder, uRelativePath), uContent)
	End Sub

	Public Shared Function FreePort() As Integer
		Dim lListener As New TcpListener(IPAddress.Loopback, 0)
		lListener.Start()
		Dim lPort As Integer = CType(lListener.LocalEndpoint, IPEndPoint).Port
		lListener.Stop()
		Return lPort
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		Try : mProcess.Kill() : Catch : End Try
		mProcess.WaitForExit(5000)
	End Sub
End Class
