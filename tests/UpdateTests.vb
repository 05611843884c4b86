Imports System.Data.SQLite
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Shared steps of the update tests: settings, the data folder, the result dialog.
''' </summary>
Friend Module UpdateTestSteps
	Public ReadOnly DataDir As String = Path.Combine(ProgramDir, "data")

	''' <summary>
	''' Stores server address and update settings through the program's settings manager, builds
	''' the shared server adapter anew and lets the main window read the settings again. All of it
	''' runs on the window's thread, where the program reads and saves settings.xml: Mono refuses to
	''' open the file while it is open elsewhere in the process.
	''' </summary>
	Public Sub UseSettings(ByVal uFixture As MainWindowFixture, ByVal uServerUrl As String, ByVal uLastUpdate As String, Optional ByVal uUpdateType As String = "manual")
		uFixture.OnWindow(Sub()
							  Dim lSettings As New dorsario.SettingsManager()
							  lSettings.setServerDorsario(uServerUrl)
							  lSettings.setLastUpdate(uLastUpdate)
							  lSettings.setUpdateType(uUpdateType)
							  lSettings.setUpdateStatus(dorsario.DorsarioSettings.UpdateStatusType.OK)
							  lSettings.getWebServiceAdapter(True)
							  uFixture.Window.InitialRettungsdatenblaetter(True)
						  End Sub)
	End Sub

	Public Function StoredSettings(ByVal uFixture As MainWindowFixture) As dorsario.DorsarioSettings.ClientConfiguration
		Return uFixture.OnWindow(Function() New dorsario.SettingsManager().getSettings().clientSettings)
	End Function

	Public Function FileMd5(ByVal uFile As String) As String
		Using lMd5 As MD5 = MD5.Create()
			Return BitConverter.ToString(lMd5.ComputeHash(File.ReadAllBytes(uFile)))
		End Using
	End Function

	''' <summary>
	''' Every file below data/ with its MD5.
	''' </summary>
	Public Function Snapshot() As String
		Return String.Join(vbLf, Directory.GetFiles(DataDir, "*", SearchOption.AllDirectories).OrderBy(Function(f) f).Select(Function(f) f & " " & FileMd5(f)))
	End Function

	''' <summary>
	''' Runs uAction on the window's thread without waiting, reads the rows of the update result
	''' dialog it opens ("type available skipped failed downloaded" joined by "|"), closes it and
	''' waits for uAction to end.
	''' </summary>
	Public Function RunAndReadResult(ByVal uFixture As MainWindowFixture, ByVal uAction As Action) As String
		Dim lRun As IAsyncResult = uFixture.Window.BeginInvoke(uAction)
		Dim lForm As dorsario.FormUpdateResult = MainWindowFixture.WaitFor(Function() uFixture.OnWindow(Function() Application.OpenForms.OfType(Of dorsario.FormUpdateResult)().FirstOrDefault()), 60)
		Assert.NotNull(lForm)
		Dim lRows As String = uFixture.OnWindow(Function() String.Join("|", lForm.updateResultGrid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value)))))
		uFixture.Answer("Schließen")
		uFixture.EndCall(lRun)
		Return lRows
	End Function

	Public Function LastUpdate(ByVal uFixture As MainWindowFixture) As Date
		Return Date.ParseExact(StoredSettings(uFixture).lastUpdate, "dd.MM.yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
	End Function

	Public Function Stamp(ByVal uTime As Date) As String
		Return uTime.ToString("dd.MM.yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
	End Function
End Module

''' <summary>
''' The data update as its user runs it from the main window: full update, delta update, an
''' unreachable server, and the rules of the update engine underneath.
''' </summary>
<Collection("main window")>
Public Class UpdateTests
	Implements IDisposable

	Private ReadOnly mFixture As MainWindowFixture

	Private ReadOnly mSettings As String
	Private ReadOnly mCulture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture

	''' <summary>
	''' The settings' user configuration is read in a specific culture, the window's German one;
	''' calls on the window's thread take the culture of the calling thread.
	''' </summary>
	Public Sub New(ByVal uFixture As MainWindowFixture)
		mFixture = uFixture
		Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
		mSettings = uFixture.OnWindow(Function() File.ReadAllText(Path.Combine(ProgramDir, "settings.xml")))
	End Sub

	''' <summary>
	''' The sample data and the settings from before the test again, read by the window.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		MakeDataFolder(DataDir)
		mFixture.OnWindow(Sub()
							  File.WriteAllText(Path.Combine(ProgramDir, "settings.xml"), mSettings)
							  Call New dorsario.SettingsManager().getWebServiceAdapter(True)
							  mFixture.Window.InitialRettungsdatenblaetter(True)
						  End Sub)
		Thread.CurrentThread.CurrentCulture = mCulture
	End Sub

	''' <summary>
	''' The weekly schedule chosen in its settings dialog over a manual one without weekday, and
	''' confirmed with no weekday picked, is stored for Monday.
	''' </summary>
	<Fact>
	Public Sub WeeklyScheduleWithoutPickedWeekdayIsStoredForMonday()
		Assert.Equal("1", mFixture.OnWindow(Function()
												Dim lSettings As New dorsario.SettingsManager()
												lSettings.setUpdateType("manual")
												lSettings.setUpdateWeekday("")
												Dim lDialog As New dorsario.FormSettingsDeltaUpdate(lSettings) With {.mApplicationSettings = New dorsario.utility.ApplicationSettings()}
												lDialog.Show()
												lDialog.cbUpdateType.SelectedValue = "weekly"
												lDialog.btOK.PerformClick()
												Return lSettings.getSettings().clientSettings.updateWeekday
											End Function))
	End Sub

	<Fact>
	Public Sub FullUpdateBringsTheServersWholeDataSetAndItsNewVehicle()
		Using lServer As New StandInServer("server-full")
			' A maker and vehicle (01-077-0003) that only the server's data holds, with card, legal notice and picture.
			Using lConnection As New SQLiteConnection("Data Source=" & Path.Combine(lServer.DataFolder, "dorsario.db"))
				lConnection.Open()
				Using lCommand As New SQLiteCommand("INSERT INTO benennung VALUES (41, 77, 1, 'de', 'Dravena'), (41, 77, 2, 'en', 'Dravena'), (42, 5, 1, 'de', 'Nordlicht'), (42, 5, 2, 'en', 'Nordlicht');" &
						"INSERT INTO haupttyp VALUES (5, 1, 77, 401); INSERT INTO zuordnung VALUES (1, 77, 401, 1, 0, 0, 0, 0, 3);", lConnection)
					lCommand.ExecuteNonQuery()
				End Using
			End Using
			File.Copy(Path.Combine(lServer.DataFolder, "pdf", "de-01-015-0007.pdf"), Path.Combine(lServer.DataFolder, "pdf", "de-01-077-0003.pdf"))
			File.Copy(Path.Combine(lServer.DataFolder, "pdf", "de-015-0000.pdf"), Path.Combine(lServer.DataFolder, "pdf", "de-077-0000.pdf"))
			File.Copy(Path.Combine(lServer.DataFolder, "image", "01-023-0050-front.jpg"), Path.Combine(lServer.DataFolder, "image", "01-077-0003-front.jpg"))
			UseSettings(mFixture, lServer.Url, Stamp(Now.AddDays(-2)))
			Dim lStatusPicture As Drawing.Image = mFixture.OnWindow(Function() mFixture.Window.UpdatePictureBox2.BackgroundImage)

			Dim lRows As String = RunAndReadResult(mFixture, Sub() mFixture.Window.menuItemFullUpdate.PerformClick())

			Dim lPdfs As Integer = Directory.GetFiles(Path.Combine(lServer.DataFolder, "pdf")).Length
			Dim lImages As Integer = Directory.GetFiles(Path.Combine(lServer.DataFolder, "image")).Length
			Assert.Equal("database 1 0 0 1|pdf " & lPdfs & " 0 0 " & lPdfs & "|image " & lImages & " 0 0 " & lImages, lRows)
			For Each lFile In {"dorsario.db", Path.Combine("pdf", "de-01-077-0003.pdf"), Path.Combine("image", "01-077-0003-front.jpg")}
				Assert.Equal(FileMd5(Path.Combine(lServer.DataFolder, lFile)), FileMd5(Path.Combine(DataDir, lFile)))
			Next
			Assert.True(LastUpdate(mFixture) > Now.AddMinutes(-1))
			Assert.Equal("OK", StoredSettings(mFixture).updateStatus)
			Assert.NotSame(lStatusPicture, mFixture.OnWindow(Function() mFixture.Window.UpdatePictureBox2.BackgroundImage))

			' The new maker is in the list; choosing it offers its main type and its legal notice.
			mFixture.WaitUntilActive()
			Dim lLists As String = mFixture.OnWindow(Function()
														 Dim lWindow = mFixture.Window
														 Dim lIndex As Integer = lWindow.cbHersteller.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = "Dravena")
														 If lIndex < 0 Then Return "no Dravena"
														 lWindow.cbHersteller.SelectedIndex = lIndex
														 Dim lResult As String = String.Join(",", lWindow.cbHaupttyp.Items.Cast(Of Object)()) & ";" & lWindow.cbLegalNoticeFileList.Items.Count
														 lWindow.btnResetManualSelection.PerformClick()
														 Return lResult
													 End Function)
			Assert.Equal("Nordlicht;1", lLists)
		End Using
	End Sub

	<Fact>
	Public Sub DeltaUpdateButtonBringsOnlyTheChangedFile()
		Using lServer As New StandInServer("server-delta")
			UseSettings(mFixture, lServer.Url, Stamp(Now.AddMinutes(-1)))
			Dim lImage As String = Path.Combine("image", "01-023-0045-front.jpg")
			Dim lOldImage As String = FileMd5(Path.Combine(DataDir, lImage))
			Dim lDatabaseTime As Date = File.GetLastWriteTime(Path.Combine(DataDir, "dorsario.db"))
			lServer.Change(lImage, File.ReadAllBytes(Path.Combine(DataDir, "image", "01-023-0045-rear.jpg")))

			Dim lRows As String = RunAndReadResult(mFixture, Sub() mFixture.Window.btnStartDataUpdate.PerformClick())

			Assert.Equal("database 0 0 0 0|pdf 0 0 0 0|image 1 0 0 1", lRows)
			Assert.Equal(FileMd5(Path.Combine(lServer.DataFolder, lImage)), FileMd5(Path.Combine(DataDir, lImage)))
			' The replaced file is kept as .old; nothing else was touched.
			Assert.Equal(lOldImage, FileMd5(Path.Combine(DataDir, lImage & ".old")))
			Assert.Equal(lDatabaseTime, File.GetLastWriteTime(Path.Combine(DataDir, "dorsario.db")))
		End Using
	End Sub

	<Fact>
	Public Sub UpdateAgainstAStoppedServerReportsTheFailureAndLeavesTheData()
		Dim lUrl As String
		Using lServer As New StandInServer("server-stopped")
			lUrl = lServer.Url
		End Using
		Dim lLastUpdate As String = Stamp(Now.AddDays(-3))
		UseSettings(mFixture, lUrl, lLastUpdate)
		Dim lData As String = Snapshot()

		Dim lRun As IAsyncResult = mFixture.Window.BeginInvoke(Sub() mFixture.Window.menuItemDeltaUpdate.PerformClick())
		Assert.Equal("Server-Kommunikationsfehler", mFixture.Answer("OK", 60))
		mFixture.EndCall(lRun)

		Assert.Equal(lData, Snapshot())
		Assert.Equal(lLastUpdate, StoredSettings(mFixture).lastUpdate)
		Assert.Equal("NOK", StoredSettings(mFixture).updateStatus)
	End Sub

	''' <summary>
	''' A delta update asks for the files changed since the stored lastUpdate; without a stored
	''' date it asks for all of them.
	''' </summary>
	<Fact>
	Public Sub DeltaUpdateWithoutAStoredDateFetchesEveryFile()
		Using lServer As New StandInServer("server-rules")
			Dim lCard As String = Path.Combine(DataDir, "pdf", "de-01-023-0045.pdf")
			File.WriteAllText(lCard, "local copy")

			UseSettings(mFixture, lServer.Url, Stamp(Now.AddMinutes(-1)))
			Assert.True(mFixture.OnWindow(Function() dorsario.utility.TimerSettings.doUpdate(New dorsario.SettingsManager(), False, True, True)))
			Assert.Equal("local copy", File.ReadAllText(lCard))

			UseSettings(mFixture, lServer.Url, "")
			Assert.True(mFixture.OnWindow(Function() dorsario.utility.TimerSettings.doUpdate(New dorsario.SettingsManager(), False, True, True)))
			Assert.Equal(FileMd5(Path.Combine(lServer.DataFolder, "pdf", "de-01-023-0045.pdf")), FileMd5(lCard))
		End Using
	End Sub

	''' <summary>
	''' A download whose MD5 differs from the server's list is not used: data/ keeps its file,
	''' the download stays in update/ as .fail, the status is NOK. The list passes a relay here
	''' that spoils the MD5 values.
	''' </summary>
	<Fact>
	Public Sub DownloadWithAnotherMd5IsKeptAsFailedAndNotUsed()
		Using lServer As New StandInServer("server-md5")
			Dim lRelayPort As Integer = StandInServer.FreePort()
			Dim lRelay As New HttpListener
			lRelay.Prefixes.Add("http://127.0.0.1:" & lRelayPort & "/")
			lRelay.Start()
			Dim lThread As New Thread(Sub()
										  Try
											  Do
												  Dim lContext As HttpListenerContext = lRelay.GetContext()
												  Dim lRequest() As Byte
												  Using lBody As New MemoryStream
													  lContext.Request.InputStream.CopyTo(lBody)
													  lRequest = lBody.ToArray()
												  End Using
												  Dim lClient As New WebClient
												  lClient.Headers("Content-Type") = lContext.Request.ContentType
												  lClient.Headers("SOAPAction") = lContext.Request.Headers("SOAPAction")
												  Dim lAnswer As String = Text.Encoding.UTF8.GetString(lClient.UploadData(lServer.Url & lContext.Request.Url.AbsolutePath, lRequest))
												  Dim lBytes() As Byte = Text.Encoding.UTF8.GetBytes(Regex.Replace(lAnswer, "<md5>\w+</md5>", "<md5>00000000000000000000000000000000</md5>"))
												  lContext.Response.ContentType = "text/xml; charset=utf-8"
												  lContext.Response.OutputStream.Write(lBytes, 0, lBytes.Length)
												  lContext.Response.Close()
											  Loop
										  Catch ex As Exception
											  ' The relay ends when the test stops it.
										  End Try
									  End Sub)
			lThread.IsBackground = True
			lThread.Start()
			Try
				Dim lImage As String = Path.Combine("image", "01-023-0050-front.jpg")
				Dim lOld As String = FileMd5(Path.Combine(DataDir, lImage))
				UseSettings(mFixture, "http://127.0.0.1:" & lRelayPort, Stamp(Now.AddMinutes(-1)))
				lServer.Change(lImage, File.ReadAllBytes(Path.Combine(DataDir, "image", "01-023-0045-side.jpg")))

				Assert.False(mFixture.OnWindow(Function() dorsario.utility.TimerSettings.doUpdate(New dorsario.SettingsManager(), False, True, True)))

				Assert.Equal(lOld, FileMd5(Path.Combine(DataDir, lImage)))
				Assert.Equal(FileMd5(Path.Combine(lServer.DataFolder, lImage)), FileMd5(Path.Combine(ProgramDir, "update", "data", lImage & ".fail")))
				Assert.Equal("NOK", StoredSettings(mFixture).updateStatus)
			Finally
				lRelay.Stop()
			End Try
		End Using
	End Sub

	''' <summary>
	''' When the file in data/ cannot be renamed to .old, it stays in place and the download is
	''' kept beside it as .fail.
	''' </summary>
	<Fact>
	Public Sub FileThatCannotBeSwappedStaysAndTheDownloadIsKeptAsFailed()
		Using lServer As New StandInServer("server-swap")
			Dim lCard As String = Path.Combine("pdf", "de-01-042-0012.pdf")
			Dim lOld As String = FileMd5(Path.Combine(DataDir, lCard))
			Directory.CreateDirectory(Path.Combine(DataDir, lCard & ".old"))
			UseSettings(mFixture, lServer.Url, Stamp(Now.AddMinutes(-1)))
			lServer.Change(lCard, Text.Encoding.ASCII.GetBytes("%PDF-1.4 new card"))

			Assert.False(mFixture.OnWindow(Function() dorsario.utility.TimerSettings.doUpdate(New dorsario.SettingsManager(), False, True, True)))

			Assert.Equal(lOld, FileMd5(Path.Combine(DataDir, lCard)))
			Assert.Equal("%PDF-1.4 new card", File.ReadAllText(Path.Combine(DataDir, lCard & ".fail")))
		End Using
	End Sub

	''' <summary>
	''' The stored update type decides: the update runs only for its own occasion (exit here, as
	''' the window's closing asks), and the timer runs a scheduled update only when its latest
	''' due time has passed after the stored lastUpdate.
	''' </summary>
	<Fact>
	Public Sub StoredUpdateTypeDecidesWhenTheUpdateRuns()
		Using lServer As New StandInServer("server-schedule")
			UseSettings(mFixture, lServer.Url, Stamp(Now.AddMinutes(-1)), "application-exit")
			Dim lStarted As Boolean = False
			mFixture.OnWindow(Sub() dorsario.utility.TimerSettings.checkUpdateSettings("application-start", lStarted))
			Assert.False(lStarted)
			Assert.Equal("database 0 0 0 0|pdf 0 0 0 0|image 0 0 0 0", RunAndReadResult(mFixture, Sub() dorsario.utility.TimerSettings.checkUpdateSettings("application-exit", lStarted)))
			Assert.True(lStarted)

			' The timer: daily at a time still to come today (due yesterday, before the stored
			' update): no update; weekly on today's weekday at a time passed since the update
			' stored half an hour ago: the update runs.
			Dim lSettings As dorsario.SettingsManager = mFixture.OnWindow(Function() New dorsario.SettingsManager())
			Dim lTimerSettings As New dorsario.utility.ApplicationSettings()
			lTimerSettings.setTimerInterval(200)
			mFixture.OnWindow(Sub()
								  lSettings.setUpdateType("daily")
								  lSettings.setUpdateTime(Now.AddMinutes(2).ToString("HH:mm"))
								  lSettings.setLastUpdate(Stamp(Now.AddHours(-1)))
								  dorsario.utility.TimerSettings.initialize(New dorsario.SettingsManager(), lTimerSettings, mFixture.Window)
							  End Sub)
			Assert.Null(MainWindowFixture.WaitFor(Function() mFixture.OnWindow(Function() Application.OpenForms.OfType(Of dorsario.FormUpdateResult)().FirstOrDefault()), 2))

			mFixture.OnWindow(Sub()
								  lSettings.setUpdateType("weekly")
								  lSettings.setUpdateTime(Now.AddMinutes(-1).ToString("HH:mm"))
								  lSettings.setUpdateWeekday(CStr((CInt(Now.DayOfWeek) + 6) Mod 7 + 1))
								  lSettings.setLastUpdate(Stamp(Now.AddMinutes(-30)))
							  End Sub)
			lServer.Change(Path.Combine("pdf", "de-042-0000.pdf"), Text.Encoding.ASCII.GetBytes("%PDF-1.4 new notice"))
			Assert.Equal("database 0 0 0 0|pdf 1 0 0 1|image 0 0 0 0", RunAndReadResult(mFixture, Sub() dorsario.utility.TimerSettings.initialize(New dorsario.SettingsManager(), lTimerSettings, mFixture.Window)))
		End Using
	End Sub
End Class

''' <summary>
''' The update at the program's start, seen in a program started the way its user starts it:
''' mono dorsario.exe in a program folder of its own with the sample data in data/.
''' </summary>
Public Class UpdateStartTests
	Private ReadOnly mFolder As String = Path.Combine(ProgramDir, "startcopy")
	Private ReadOnly mCard As String = Path.Combine("pdf", "de-01-023-0046.pdf")

	''' <summary>
	''' A display of its own with a window manager, so the started program meets no other window.
	''' </summary>
	Private Shared ReadOnly mDisplay As String = StartDisplay()

	Private Function StartProgram(ByVal uServer As StandInServer, ByVal uUpdateType As String, ByVal uLastUpdate As Date) As Process
		' The stand-ins of stubs/bin on PATH, as for every run of the program.
		EnsureDisplay()
		CopyProgram(mFolder)
		WriteSettings(Sub(s)
						  s.clientSettings.serverDorsario = uServer.Url
						  s.clientSettings.updateType = uUpdateType
						  s.clientSettings.lastUpdate = Stamp(uLastUpdate)
					  End Sub, mFolder)
		uServer.Change(mCard, Text.Encoding.ASCII.GetBytes("%PDF-1.4 card from the server"))
		Return StartProgramIn(mFolder, mDisplay)
	End Function

	''' <summary>
	''' True once the changed card of the server is in the program's data/.
	''' </summary>
	Private Function CardArrives(ByVal uSeconds As Integer) As Boolean
		Dim lCard As String = Path.Combine(mFolder, "data", mCard)
		Return MainWindowFixture.WaitFor(Function() If(File.ReadAllText(lCard) = "%PDF-1.4 card from the server", "", Nothing), uSeconds) IsNot Nothing
	End Function

	''' <summary>
	''' The visible windows on the program's display whose names match uWindowName.
	''' </summary>
	Private Function WindowIds(ByVal uWindowName As String) As String()
		Return XDoTool(mDisplay, "search --onlyvisible --name """ & uWindowName & """").Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
	End Function

	''' <summary>
	''' Waits up to 60 seconds for a window matching uWindowName, activates it and types uKeys there
	''' with xdotool.
	''' </summary>
	Private Sub TypeInto(ByVal uWindowName As String, ByVal uKeys As String)
		Dim lWindow As String = MainWindowFixture.WaitFor(Function() WindowIds(uWindowName).FirstOrDefault(), 60)
		Assert.True(lWindow IsNot Nothing, "no window '" & uWindowName & "'")
		XDoTool(mDisplay, "windowactivate --sync " & lWindow & " key --delay 200 " & uKeys)
	End Sub

	<Fact>
	Public Sub UpdateTypeApplicationStartRunsAnUpdateAtTheStart()
		Using lServer As New StandInServer("server-start"), lProgram As Process = StartProgram(lServer, "application-start", Now.AddMinutes(-1))
			Try
				Assert.True(CardArrives(60))
			Finally
				lProgram.Kill()
			End Try
		End Using
	End Sub

	''' <summary>
	''' Settings > data update settings confirmed with a click on OK, here for the stored "on
	''' exit": the main window takes keys again (its menu opens the dialog once more), it can be
	''' closed, and closing it runs the update.
	''' </summary>
	<Fact>
	Public Sub UpdateSettingsConfirmedWithOkGiveTheMainWindowBack()
		Using lServer As New StandInServer("server-settings"), lProgram As Process = StartProgram(lServer, "application-exit", Now.AddMinutes(-1))
			Try
				TypeInto("BRADALIN$", "alt+e Up Up Return")
				Dim lOk As String = MainWindowFixture.WaitFor(Function() WindowIds("^OK$").FirstOrDefault(), 30)
				Assert.True(lOk IsNot Nothing, "no dialog with OK")
				XDoTool(mDisplay, "mousemove --window " & lOk & " 10 10 click 1")
				Assert.NotNull(MainWindowFixture.WaitFor(Function() If(WindowIds("^OK$").Length = 0, "", Nothing)))
				TypeInto("BRADALIN$", "alt+e Up Up Return")
				TypeInto("^Einstellungen Datenaktualisierung$", "Escape")
				Assert.False(CardArrives(3))
				TypeInto("BRADALIN$", "alt+F4")
				Assert.True(CardArrives(60))
			Finally
				If Not lProgram.HasExited Then lProgram.Kill()
			End Try
		End Using
	End Sub

	''' <summary>
	''' With the last update 30 days back the start shows the reminder: "now" updates at once,
	''' "on exit" when the main window is closed, "cancel" ends the program without an update.
	''' </summary>
	<Theory>
	<InlineData("Return", "now")>
	<InlineData("Tab Return", "on exit")>
	<InlineData("Escape", "cancel")>
	Public Sub ReminderOfOldDataAtStartOffersNowOnExitAndCancel(ByVal uKeys As String, ByVal uButton As String)
		Using lServer As New StandInServer("server-reminder"), lProgram As Process = StartProgram(lServer, "manual", Now.AddDays(-30))
			Try
				TypeInto("^Datenaktualisierung$", uKeys)
				Select Case uButton
					Case "now"
						Assert.True(CardArrives(60))
					Case "on exit"
						Assert.False(CardArrives(10))
						TypeInto("BRADALIN", "alt+F4")
						Assert.True(CardArrives(60))
					Case "cancel"
						Assert.True(lProgram.WaitForExit(30000))
						Assert.False(CardArrives(0))
				End Select
			Finally
				If Not lProgram.HasExited Then lProgram.Kill()
			End Try
		End Using
	End Sub
End Class
