Imports System.Diagnostics
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The main window as its user works it: the dialogs its menus open, the application language,
''' the messages of the program's exceptions, the rescue card id box, the search lists and a
''' second start of the program.
''' </summary>
<Collection("main window")>
Public Class UiTests
	Private ReadOnly mFixture As MainWindowFixture
	Private ReadOnly mWindow As dorsario.BradalinMainForm

	''' <summary>
	''' Calls made through OnWindow run under this thread's culture: it is the user's, de-DE.
	''' </summary>
	Public Sub New(ByVal uFixture As MainWindowFixture)
		mFixture = uFixture
		mWindow = uFixture.Window
		' The UI culture follows too, so the German texts the asserts expect (such as
		' "Einstellungen" and "Datei nicht gefunden") match what the window shows.
		Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
		Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture
	End Sub

	<Fact>
	Public Sub EveryDialogComesUp()
		Dim lMenuDialogs As New Dictionary(Of ToolStripMenuItem, Type) From {
			{mWindow.menuItemCustomerData, GetType(dorsario.FormDatCustomerSettings)},
			{mWindow.menuItemProxySettings, GetType(dorsario.FormProxyConfiguration)},
			{mWindow.menuItemDataUpdateSettings, GetType(dorsario.FormSettingsDeltaUpdate)},
			{mWindow.menuItemSelectDataLanguage, GetType(dorsario.FormDataLanguagePriority)},
			{mWindow.DATKundendienstToolStripMenuItem, GetType(dorsario.FormDatCustomerCare)}}
		For Each lEntry In lMenuDialogs
			' The click is posted with BeginInvoke so the test can find and close the dialog while
			' the click may still be running; EndCall after Close then collects its end.
			Dim lClick As IAsyncResult = mWindow.BeginInvoke(New Action(AddressOf lEntry.Key.PerformClick))
			' WaitFor keeps asking the window thread for a visible form other than the main window
			' until one appears.
			Dim lDialog As Form = MainWindowFixture.WaitFor(Function() mFixture.OnWindow(Function() OtherForm()))
			Assert.IsType(lEntry.Value, lDialog)
			mFixture.OnWindow(Sub() lDialog.Close())
			mFixture.EndCall(lClick)
		Next

		' A server status with severity 2 and no details, used below to raise the server error
		' message.
		Dim lStatus As New dorsario.responseStatusType With {.status = New dorsario.statusType With {.severityCode = 2, .messageCode = 4711, .severityText = "ERROR", .Value = "Serverfehler"}, .statusDetail = {}}
		Dim lResults As New DataTable
		For Each lColumn In {"type", "available", "skipped", "failed", "downloaded"}
			lResults.Columns.Add(lColumn)
		Next
		' One result row in the column order above: pdf with 3 available, 0 skipped, 1 failed and
		' 2 downloaded.
		lResults.Rows.Add("pdf", 3, 0, 1, 2)
		' Dialogs that no menu item opens are built directly; each is shown non-modally on the
		' window thread, must become visible, and is closed and disposed there.
		Dim lOtherDialogs As New List(Of Func(Of Form)) From {
			Function() New dorsario.FormUpdateResult(lResults, False),
			Function() New dorsario.FormDeltaUpdateConfirmation,
			Function() New dorsario.FormCustomerDataAutoUpdate,
			Function() New dorsario.FormReregistrationPopUp,
			Function() New dorsario.KbaCustomerSettingsForm}
		For Each lNewDialog In lOtherDialogs
			mFixture.OnWindow(Sub()
								  Using lDialog As Form = lNewDialog()
									  lDialog.Show()
									  Assert.True(lDialog.Visible)
									  lDialog.Close()
								  End Using
							  End Sub)
		Next
		' The call returns with the result form still open, since OtherForm is read right after it
		' without waiting; the title given to the exception becomes that form's caption.
		mFixture.OnWindow(Sub() Call New dorsario.exceptions.ServerErrorException(lStatus, "Datenaktualisierung").showMessage())
		Dim lResult As Form = mFixture.OnWindow(Function() OtherForm())
		Assert.IsType(Of dorsario.FormWebRequestResult)(lResult)
		Assert.Equal("Datenaktualisierung", lResult.Text)
		mFixture.OnWindow(Sub() lResult.Close())
		' Leaves the main window active for later tests that send keys to it.
		mFixture.OnWindow(Sub() mWindow.Activate())
	End Sub

	<Fact>
	Public Sub ApplicationLanguageSwitchesTheMainWindowTexts()
		' Menu texts carry & for their access keys, so it is removed before comparing.
		Assert.Equal("Einstellungen", mFixture.OnWindow(Function() mWindow.menuSettings.Text.Replace("&", "")))
		SelectApplicationLanguage("en-GB")
		Assert.Equal("Settings", mFixture.OnWindow(Function() mWindow.menuSettings.Text.Replace("&", "")))
		' For English only a change of the label is checked; the exact German label is checked
		' after switching back, which also restores the language for other tests.
		Assert.NotEqual("Rettungsdatenblatt-ID:", mFixture.OnWindow(Function() mWindow.labelRescueCardId.Text))
		SelectApplicationLanguage("de-DE")
		Assert.Equal("Einstellungen", mFixture.OnWindow(Function() mWindow.menuSettings.Text.Replace("&", "")))
		Assert.Equal("Rettungsdatenblatt-ID:", mFixture.OnWindow(Function() mWindow.labelRescueCardId.Text))
	End Sub

	<Fact>
	Public Sub MissingFileShowsTitleAndMessageOfItsException()
		' The test relies on this card file being absent, so opening it takes the missing-file
		' path.
		Dim lFile As String = Path.Combine(ProgramDir, "data", "pdf", "de-99-999-9999.pdf")
		' Built only to read the title its own message would carry.
		Dim lExpected As New dorsario.exceptions.BradalinFileNotFoundException(lFile)
		Dim lOpen As IAsyncResult = mWindow.BeginInvoke(New Action(Sub() dorsario.utility.Util.OpenPdfFile("Rettungsdatenblatt", lFile)))
		Dim lBox As Form = MainWindowFixture.WaitFor(Function() mFixture.OnWindow(Function() OtherForm()))
		' The message box text sits in the private field msgbox_text and is read by reflection
		' before the box is answered and closed.
		Dim lText As String = CStr(lBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(lBox))
		' Answer presses OK; the string it returns must be the German missing-file title.
		Assert.Equal("Datei nicht gefunden", mFixture.Answer("OK"))
		Assert.Equal(lExpected.MessageTitle, lBox.Text)
		Assert.StartsWith("Die Datei", lText)
		Assert.Contains(lFile, lText)
		mFixture.EndCall(lOpen)
	End Sub

	<Fact>
	Public Sub TypedRescueCardIdIsFormattedAndEnterOpensItsCard()
		' The option is switched on only for this test and switched off again in Finally.
		SetAutoOpenRescueCard(True)
		Try
			mFixture.OnWindow(Sub()
								  mWindow.Activate()
								  ' The reset clears earlier choices, so the typed id alone
								  ' decides the card.
								  mWindow.btnResetManualSelection.PerformClick()
								  mWindow.textRescueCardId.Focus()
							  End Sub)
			' Real key presses rather than a Text assignment, so the box formats while typing: the
			' nine digits 010230045 become 01-023-0045, split as 2, 3 and 4 digits.
			mFixture.PressKeys("type --delay 50 010230045")
			' The lambda yields the text only once it matches and Nothing before, so WaitFor polls
			' for up to 5 seconds.
			Assert.Equal("01-023-0045", MainWindowFixture.WaitFor(Function() mFixture.OnWindow(Function() If(mWindow.textRescueCardId.Text = "01-023-0045", "01-023-0045", Nothing)), 5))
			mFixture.PressKeys("key Return")
			' The card file name is the prefix de- followed by the formatted id.
			AssertViewerOpened("de-01-023-0045.pdf")
		Finally
			SetAutoOpenRescueCard(False)
		End Try
	End Sub

	<Fact>
	Public Sub ChoosingInTheLastListOfTheActiveWindowOpensTheCard()
		SetAutoOpenRescueCard(True)
		Try
			mFixture.OnWindow(Sub()
								  mWindow.Activate()
								  mWindow.btnResetManualSelection.PerformClick()
								  For Each lChoice In {
									  New With {.List = mWindow.cbHersteller, .Entry = "Aurelia"},
									  New With {.List = mWindow.cbHaupttyp, .Entry = "Vega"},
									  New With {.List = mWindow.cbMotorAv, .Entry = "2,0 l Diesel"},
									  New With {.List = mWindow.cbKarosserieAv, .Entry = "Kombi"},
									  New With {.List = mWindow.cbSonstigeAv1, .Entry = "Allradantrieb"}}
									  Dim lList As ComboBox = lChoice.List
									  ' Entries are matched by the start of their shown text;
									  ' First fails the test if an entry is missing.
									  lList.SelectedIndex = Enumerable.Range(0, lList.Items.Count).First(Function(i) lList.GetItemText(lList.Items(i)).StartsWith(lChoice.Entry))
									  ' Closes any drop-down that the selection left open.
									  lList.DroppedDown = False
								  Next
								  ' After these five choices the last list holds two entries;
								  ' picking its first one opens card 01-023-0050 with no further
								  ' input.
								  Assert.Equal(2, mWindow.cbSonstigeAv2.Items.Count)
								  mWindow.cbSonstigeAv2.SelectedIndex = 0
							  End Sub)
			AssertViewerOpened("de-01-023-0050.pdf")
		Finally
			SetAutoOpenRescueCard(False)
		End Try
	End Sub

	<Fact>
	Public Sub SecondStartReportsTheRunningProgram()
		' The other start works in the window's folder and may be saving settings.xml when it is
		' ended, so the window's settings are put back afterwards.
		Dim lSettingsFile As String = Path.Combine(ProgramDir, "settings.xml")
		' Read on the window thread, where the program itself reads and writes settings.xml.
		Dim lSettings As String = mFixture.OnWindow(Function() File.ReadAllText(lSettingsFile))
		' A second real process in the same folder gives the check a running program to find.
		Dim lRunning As Process = StartProgramIn(ProgramDir)
		Try
			' isAlreadyStarted is private and is reached by reflection; it is posted with
			' BeginInvoke because it shows a message that must be answered before it returns.
			Dim lCheck As MethodInfo = GetType(dorsario.BradalinMainForm).GetMethod("isAlreadyStarted", BindingFlags.NonPublic Or BindingFlags.Instance)
			Dim lStart As IAsyncResult = mWindow.BeginInvoke(New Func(Of Object)(Function() lCheck.Invoke(mWindow, Nothing)))
			mFixture.Answer("OK")
			' True means the other running program was detected.
			Assert.True(CBool(mFixture.EndCall(lStart)))
		Finally
			' The other process is ended and waited for before the settings are written back, so
			' it cannot overwrite them afterwards.
			lRunning.Kill()
			lRunning.WaitForExit()
			mFixture.OnWindow(Sub() File.WriteAllText(lSettingsFile, lSettings))
		End Try
		mFixture.OnWindow(Sub() mWindow.Activate())
	End Sub

	''' <summary>
	''' A visible form of the program other than the main window, or Nothing.
	''' </summary>
	Private Function OtherForm() As Form
		Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot mWindow AndAlso f.Visible)
	End Function

	Private Sub SelectApplicationLanguage(ByVal uCulture As String)
		mFixture.OnWindow(Sub()
							  Dim lItems = mWindow.menuCbApplicationLanguage.Items
							  ' Setting SelectedIndex is what switches the language; the item is
							  ' found by its culture string, and First fails if that culture is
							  ' not offered.
							  mWindow.menuCbApplicationLanguage.SelectedIndex = Enumerable.Range(0, lItems.Count).First(Function(i) CType(lItems(i), dorsario.utility.BradalinCultureInfo).getCultureString = uCulture)
						  End Sub)
	End Sub

	''' <summary>
	''' Settings > open rescue card automatically, clicked when its check is not as wanted.
	''' </summary>
	Private Sub SetAutoOpenRescueCard(ByVal uChecked As Boolean)
		mFixture.OnWindow(Sub()
							  ' PerformClick toggles the check, so it is clicked only on a
							  ' mismatch, and a call with the value already set changes nothing.
							  If mWindow.menuItemAutoOpenRescueCard.Checked <> uChecked Then mWindow.menuItemAutoOpenRescueCard.PerformClick()
						  End Sub)
	End Sub

	''' <summary>
	''' Waits for the desktop's PDF viewer showing the file, then closes it.
	''' </summary>
	Private Shared Sub AssertViewerOpened(ByVal uFileName As String)
		' Polls all processes for up to 20 seconds for one whose command line names mupdf and ends
		' with /file name; killing it leaves no viewer behind for the next test.
		Dim lViewer As Process = MainWindowFixture.WaitFor(Function() Process.GetProcesses().FirstOrDefault(Function(p) CommandLine(p).Contains("mupdf") AndAlso CommandLine(p).EndsWith("/" & uFileName)), 20)
		Assert.True(lViewer IsNot Nothing, "no viewer for " & uFileName)
		lViewer.Kill()
	End Sub

	Private Shared Function CommandLine(ByVal uProcess As Process) As String
		Try
			' /proc cmdline separates arguments with NUL bytes, joined here with spaces; a process
			' that ends between listing and reading gives an empty line instead of failing.
			Return File.ReadAllText("/proc/" & uProcess.Id & "/cmdline").Replace(ChrW(0), " ").Trim()
		Catch ex As IOException
			Return ""
		End Try
	End Function
End Class
