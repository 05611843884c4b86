Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports System.Threading

''' <summary>
''' The program started the way its user starts it, as a process in a working folder of its own
''' beside the test one: the first start, the licence check at the end of the start, and exit.
''' Dialogs and menus are worked through xdotool on a display of its own.
''' </summary>
Public Class ProgramStartTests
	Implements IDisposable

	Private ReadOnly mFolder As String = Path.Combine(ProgramDir, "ownstart")
	Private mProgram As Process

	''' <summary>
	''' A display of its own with a window manager, so the started program meets no other window.
	''' </summary>
	Private Shared ReadOnly mDisplay As String = StartDisplay()

	Public Sub New()
		CopyProgram(mFolder)
	End Sub

	Private Sub Start()
		mProgram = StartProgramIn(mFolder, mDisplay)
	End Sub

	''' <summary>
	''' The program's shown window whose title matches the pattern uTitle, waited for up to a minute.
	''' </summary>
	Private Function WindowOf(ByVal uTitle As String) As String
		Return MainWindowFixture.WaitFor(Function() XDoTool(mDisplay, "search --onlyvisible --pid " & mProgram.Id & " --name """ & uTitle & """").Split(ChrW(10)).FirstOrDefault(Function(w) w <> ""), 60)
	End Function

	''' <summary>
	''' Clicks at uX, uY in the window; activating it first closes an open menu of it.
	''' </summary>
	Private Shared Sub Click(ByVal uWindow As String, ByVal uX As Integer, ByVal uY As Integer, Optional ByVal uActivate As Boolean = True)
		XDoTool(mDisplay, If(uActivate, "windowactivate --sync " & uWindow & " ", "") & "mousemove --window " & uWindow & " " & uX & " " & uY & " click 1")
	End Sub

	''' <summary>
	''' Raises the window and presses uKey in it, as the user answers a dialog.
	''' </summary>
	Private Shared Sub Press(ByVal uWindow As String, ByVal uKey As String)
		XDoTool(mDisplay, "windowactivate --sync " & uWindow & " key " & uKey)
	End Sub

	<Fact>
	Public Sub FirstStartAsksAndWritesTheDefaultSettingsAndReachesTheMainWindow()
		Start()
		Dim lQuestion As String = WindowOf("^Konfigurationsdatei fehlt$")
		Assert.NotNull(lQuestion)
		Press(lQuestion, "Return")
		Dim lHint As String = WindowOf("^Registrierung fehlt$")
		Assert.NotNull(lHint)
		Dim lSettings = OfflineJobTests.StoredSettings(mFolder).clientSettings
		Assert.Equal({"data", "update", "dorsario.db"}, {lSettings.dataDir, lSettings.updateDir, lSettings.databaseFile})
		Press(lHint, "Return")
		Assert.NotNull(WindowOf("BRADALIN$"))
	End Sub

	<Fact>
	Public Sub ExitInTheFileMenuEndsTheProgram()
		WriteSettings(Nothing, mFolder)
		Start()
		Dim lWindow As String = WindowOf("BRADALIN$")
		Assert.NotNull(lWindow)
		' The first click into the started window may only take the focus, so File is clicked
		' until its menu has opened and Exit could be clicked.
		XDoTool(mDisplay, "windowactivate --sync " & lWindow)
		For lTry As Integer = 1 To 4
			Click(lWindow, 116, 15, False)
			Thread.Sleep(1000)
			Click(lWindow, 159, 42, False)
			If mProgram.WaitForExit(5000) Then Exit For
		Next
		Assert.True(mProgram.HasExited)
		Assert.Equal(0, mProgram.ExitCode)
	End Sub

	<Fact>
	Public Sub EndedRegistrationAsksForANewOneAndEndsTheProgram()
		Dim lEnded As New dorsario.activateApplicationResponseType With {
			.clientInstallationData = New dorsario.clientInstallationDataType With {.clientNumber = "1", .validFrom = Today.AddYears(-1), .validUntil = Today.AddDays(-1), .validUntilSpecified = True},
			.datCustomer = New dorsario.datCustomerType With {.datCustomerNumber = "4711"}}
		' Stored as a registration stores it: encrypted by the program, in the client installation
		' list under this machine's address. The encryption needs no settings file.
		Dim lCustomerData As String = CType(FormatterServices.GetUninitializedObject(GetType(dorsario.SettingsManager)), dorsario.SettingsManager).getCustomerDataEncrypted(lEnded)
		WriteSettings(Sub(s)
						  s.clientSettings.installationType = "Pc"
						  s.clientInstallationList.Add(New dorsario.DorsarioSettings.clientInstallationData(lCustomerData, 1, dorsario.utility.clsComputerInfo.GetMACAddress, lEnded.clientInstallationData.validFrom, lEnded.clientInstallationData.validUntil))
					  End Sub, mFolder)
		Start()
		Dim lPopup As String = WindowOf("^Registrierung$")
		Assert.NotNull(lPopup)
		Press(lPopup, "Return")
		Assert.True(mProgram.WaitForExit(20000))
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		If mProgram IsNot Nothing AndAlso Not mProgram.HasExited Then mProgram.Kill()
	End Sub
End Class
