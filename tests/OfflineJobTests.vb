Imports System.Diagnostics
Imports System.Drawing
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.Serialization

''' <summary>
''' The jobs of the main window that need no server, worked the way their user works them, and
''' the rules they rest on. Each test starts from the reset selection.
''' </summary>
<Collection("main window")>
Public Class OfflineJobTests
	''' <summary>
	''' Every call that reads or changes a control goes through this fixture's OnWindow, so it runs
	''' on the window's thread; the fixture is shared by the whole "main window" collection, so
	''' state one test leaves behind is seen by the next.
	''' </summary>
	Private ReadOnly mProgram As MainWindowFixture
	Private ReadOnly W As dorsario.BradalinMainForm

	''' <summary>
	''' What the program hands to the desktop opener lands in opened.txt: xdg-open gives PDFs to
	''' the recording script through the mimeapps.list here, and web and mail addresses through
	''' BROWSER.
	''' </summary>
	Private Shared ReadOnly mOpenerDir As String = MakeRecordingOpener()

	''' <summary>
	''' xUnit builds a new instance for each test, so this constructor runs before every test.
	''' </summary>
	Public Sub New(ByVal uProgram As MainWindowFixture)
		mProgram = uProgram
		W = uProgram.Window
		' What the window runs for a test runs in the test's culture; the program's own is German.
		Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
		' Leftover dialogs are closed first: a modal one left by an earlier test would hold the
		' window's thread, and the reset click below would wait behind it.
		mProgram.CloseOtherWindows()
		mProgram.OnWindow(Sub() W.btnResetManualSelection.PerformClick())
	End Sub

	''' <summary>
	''' Runs once, through the shared field's initialiser. The folder serves as both config home
	''' (mimeapps.list) and data home (applications/record.desktop). The desktop entry's Exec passes
	''' the file (%f) to the script, and the script appends all its arguments as one line to
	''' opened.txt.
	''' </summary>
	Private Shared Function MakeRecordingOpener() As String
		Dim lDir As String = Path.Combine(ProgramDir, "opener")
		Directory.CreateDirectory(Path.Combine(lDir, "applications"))
		Dim lScript As String = Path.Combine(lDir, "record")
		' vbLf rather than vbCrLf keeps a carriage return out of the shebang line, where sh would
		' take it as part of the interpreter path.
		File.WriteAllText(lScript, "#!/bin/sh" & vbLf & "echo ""$@"" >> '" & lDir & "/opened.txt'" & vbLf)
		' WaitForExit makes sure the script is executable before any test can start the opener.
		Process.Start("chmod", "+x " & lScript).WaitForExit()
		File.WriteAllText(Path.Combine(lDir, "mimeapps.list"), "[Default Applications]" & vbLf & "application/pdf=record.desktop" & vbLf)
		File.WriteAllText(Path.Combine(lDir, "applications", "record.desktop"), "[Desktop Entry]" & vbLf & "Type=Application" & vbLf & "Name=record" & vbLf & "Exec=" & lScript & " %f" & vbLf)
		Return lDir
	End Function

	''' <summary>
	''' Runs uAction on the window with the recording opener in place of the desktop's programs
	''' and tells whether the opener then got an argument ending in uTarget.
	''' </summary>
	Private Function Opens(ByVal uTarget As String, ByVal uAction As Action) As Boolean
		' Deleting the record first means only lines written during this call count; File.Delete
		' does nothing when the file is absent.
		Dim lRecord As String = Path.Combine(mOpenerDir, "opened.txt")
		File.Delete(lRecord)
		Dim lOpener As New Dictionary(Of String, String) From {{"XDG_CONFIG_HOME", mOpenerDir}, {"XDG_DATA_HOME", mOpenerDir}, {"BROWSER", Path.Combine(mOpenerDir, "record")}}
		' The desktop's current values are saved here, with Nothing for an unset variable. The
		' Finally restores them, and setting a variable to Nothing removes it, so an unset
		' variable stays unset.
		Dim lDesktop As Dictionary(Of String, String) = lOpener.Keys.ToDictionary(Function(v) v, Function(v) Environment.GetEnvironmentVariable(v))
		' The variables are set in the test process, which is also the program's process, so an
		' opener the action starts inherits them.
		For Each lVariable In lOpener
			Environment.SetEnvironmentVariable(lVariable.Key, lVariable.Value)
		Next
		Try
			' The variables are put back as soon as the action returns. The opener must therefore
			' already have been started during the action; the wait below only polls the record
			' file.
			mProgram.OnWindow(uAction)
		Finally
			For Each lVariable In lDesktop
				Environment.SetEnvironmentVariable(lVariable.Key, lVariable.Value)
			Next
		End Try
		' The opener runs as its own process and may write after the click has returned, so the
		' record is polled for up to WaitFor's ten seconds. A read that fails while the file is
		' being written throws, and WaitFor swallows that and tries again. EndsWith lets a test
		' give just the end of the path, for example "/de-01-023-0045.pdf" for a full path under
		' data/pdf.
		Return MainWindowFixture.WaitFor(Function() If(File.Exists(lRecord) AndAlso File.ReadAllLines(lRecord).Any(Function(l) l.EndsWith(uTarget)), "", Nothing)) IsNot Nothing
	End Function

	Private Sub Choose(ByVal uList As ComboBox, ByVal uText As String)
		mProgram.OnWindow(Sub()
							  ' FindStringExact matches an item's whole text, ignoring case, and
							  ' returns -1 when nothing matches. Setting SelectedIndex raises the
							  ' same SelectedIndexChanged handlers that a user's pick does.
							  Dim lIndex As Integer = uList.FindStringExact(uText)
							  Assert.True(lIndex > -1, uText & " is not offered")
							  uList.SelectedIndex = lIndex
						  End Sub)
	End Sub

	Private Function Texts(ByVal uList As ComboBox) As String()
		' The items are read on the window's thread, as their ToString texts and in list order, so
		' the assertions also check the order in which they are offered.
		Return mProgram.OnWindow(Function() uList.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray)
	End Function

	Private Function Shown(ByVal ParamArray uControls As Control()) As String()
		Return mProgram.OnWindow(Function() uControls.Select(Function(c) c.Text).ToArray)
	End Function

	''' <summary>
	''' In the sample data these three choices leave exactly one card, 01-023-0045, as the first
	''' test asserts.
	''' </summary>
	Private Sub SelectStella()
		Choose(W.cbHersteller, "Aurelia")
		Choose(W.cbHaupttyp, "Stella (Baureihe S1)")
		Choose(W.cbMotorAv, "1,4 l Benzin 74 kW")
	End Sub

	''' <summary>
	''' Starts a menu item that shows a dialog (none: the dialog is coming already) and returns the
	''' open dialog of type uType.
	''' </summary>
	Private Function DialogOf(ByVal uItem As ToolStripItem, ByVal uType As Type) As Form
		' BeginInvoke is used rather than OnWindow because a modal dialog keeps the window's
		' thread busy until it closes, and OnWindow would wait for it. The dialog is then polled
		' for by type; IsInstanceOfType also accepts subclasses, and the first match in OpenForms
		' wins.
		If uItem IsNot Nothing Then W.BeginInvoke(New Action(Sub() uItem.PerformClick()))
		Return MainWindowFixture.WaitFor(Function() mProgram.OnWindow(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) uType.IsInstanceOfType(f))))
	End Function

	''' <summary>
	''' The stored settings, read in the program's culture: a user configuration reads its region
	''' from the thread's culture.
	''' </summary>
	Friend Shared Function StoredSettings(Optional ByVal uFolder As String = Nothing) As dorsario.DorsarioSettings
		' The culture is saved so the Finally can put it back, even when settings.xml is missing
		' or cannot be read.
		Dim lCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
		Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
		Try
			Using lStream As Stream = File.OpenRead(Path.Combine(If(uFolder, ProgramDir), "settings.xml"))
				Return CType(New XmlSerializer(GetType(dorsario.DorsarioSettings)).Deserialize(lStream), dorsario.DorsarioSettings)
			End Using
		Finally
			Thread.CurrentThread.CurrentCulture = lCulture
		End Try
	End Function

	''' <summary>
	''' The settings the running window stored, read on its thread: a read beside the window's own
	''' save makes that save fail, as Mono refuses to write a file that is open in the process.
	''' </summary>
	Private Function StoredByTheWindow() As dorsario.DorsarioSettings
		' The read runs on the window's thread, so it cannot overlap a save the window makes on
		' that same thread.
		Return mProgram.OnWindow(Function() StoredSettings())
	End Function

	Private Function StoredUser() As dorsario.DorsarioSettings.UserConfiguration
		' The entry is matched by the login name in lower case. First throws when there is no such
		' entry, and that fails the test.
		Return StoredByTheWindow().userSettingsList.First(Function(u) u.user = SystemInformation.UserName.ToLower)
	End Function

	<Fact>
	Public Sub UniqueSelectionFillsIdListsAndPicturesAndOpensTheCard()
		' The Finally below clicks once more, so this test always leaves auto-open switched off,
		' whatever its state was before.
		mProgram.OnWindow(Sub() If Not W.menuItemAutoOpenRescueCard.Checked Then W.menuItemAutoOpenRescueCard.PerformClick())
		Try
			Assert.True(Opens("/de-01-023-0045.pdf", AddressOf SelectStella))
			Assert.Equal({"01-023-0045", "de", "de", "Limousine", "keine Unterscheidung", "keine Unterscheidung"},
						 Shown(W.textRescueCardId, W.cbRescuecardFileList, W.cbLegalNoticeFileList, W.cbKarosserieAv, W.cbSonstigeAv1, W.cbSonstigeAv2))
			' A pixel near the corner that is not white shows that a picture was drawn into the
			' box.
			Assert.NotEqual(Color.White.ToArgb, mProgram.OnWindow(Function() CType(W.VehicleImagesPictureBox.Image, Bitmap).GetPixel(5, 5).ToArgb))
		Finally
			mProgram.OnWindow(Sub() W.menuItemAutoOpenRescueCard.PerformClick())
		End Try
	End Sub

	<Fact>
	Public Sub ListsOfferWhatTheChoicesAboveLeaveUntilTheLastOneDecides()
		Choose(W.cbHersteller, "Aurelia")
		Choose(W.cbHaupttyp, "Vega (Baureihe V2)")
		Assert.Equal({"2,0 l Diesel 110 kW", "2,0 l Hybrid 135 kW"}, Texts(W.cbMotorAv))
		Choose(W.cbMotorAv, "2,0 l Diesel 110 kW")
		Assert.Equal({"Kombi", "Cabriolet"}, Texts(W.cbKarosserieAv))
		Choose(W.cbKarosserieAv, "Kombi")
		Assert.Equal({"Allradantrieb", "Frontantrieb"}, Texts(W.cbSonstigeAv1))
		Choose(W.cbSonstigeAv1, "Allradantrieb")
		Assert.Equal({"Standheizung", "Autogasanlage (LPG)"}, Texts(W.cbSonstigeAv2))
		' Until the last list decides, whatever the id box shows contains no digit, so no card id
		' is shown.
		Assert.DoesNotMatch("\d", Shown(W.textRescueCardId)(0))
		Assert.False(mProgram.OnWindow(Function() W.btnRescueCardOpen.Enabled))
		Choose(W.cbSonstigeAv2, "Autogasanlage (LPG)")
		Assert.Equal({"01-023-0051", "de"}, Shown(W.textRescueCardId, W.cbRescuecardFileList))
	End Sub

	<Fact>
	Public Sub EquipmentCodeZeroBesideOtherCodesIsOfferedLastAsAllOthers()
		Choose(W.cbHersteller, "Calderon")
		Assert.Equal({"1,6 l Benzin 90 kW", "alle anderen"}, Texts(W.cbMotorAv))
		Choose(W.cbMotorAv, "alle anderen")
		' Code zero appears as "alle anderen" after the real codes; choosing it still picks a
		' card.
		Assert.Equal("01-042-0013", Shown(W.textRescueCardId)(0))
	End Sub

	''' <summary>
	''' Tab in a search list, which the window sees first (KeyPreview), opens the card of a unique
	''' selection.
	''' </summary>
	<Fact>
	Public Sub TabInASearchListOpensTheCardOfTheSelection()
		SelectStella()
		mProgram.OnWindow(Sub() If Not W.menuItemAutoOpenRescueCard.Checked Then W.menuItemAutoOpenRescueCard.PerformClick())
		Try
			Assert.True(Opens("/de-01-023-0045.pdf", Sub()
														 ' OnKeyDown is protected, so reflection calls it on
														 ' the window itself. This raises the window's
														 ' KeyDown with Tab, the way key preview does, while
														 ' ActiveControl marks the list as focused.
														 W.ActiveControl = W.cbMotorAv
														 GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(W, {New KeyEventArgs(Keys.Tab)})
													 End Sub))
		Finally
			mProgram.OnWindow(Sub() W.menuItemAutoOpenRescueCard.PerformClick())
		End Try
	End Sub

	<Fact>
	Public Sub ButtonsOpenTheCardAndTheLegalNotice()
		SelectStella()
		Assert.True(Opens("/de-01-023-0045.pdf", Sub() W.btnRescueCardOpen.PerformClick()))
		' The legal notice file carries the middle part of the card id, 023, followed by 0000.
		Assert.True(Opens("/de-023-0000.pdf", Sub() W.btnLegalNotice.PerformClick()))
	End Sub

	''' <summary>
	''' Presses Enter in the rescue card id box holding uId: the box raises its KeyDown for the
	''' window's handler (typing into the box itself is not tried here).
	''' </summary>
	Private Sub EnterRescueCardId(ByVal uId As String)
		' This runs on the window's thread because the caller hands it to BeginInvoke.
		W.textRescueCardId.Text = uId
		W.textRescueCardId.Focus()
		GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(W.textRescueCardId, {New KeyEventArgs(Keys.Enter)})
	End Sub

	<Fact>
	Public Sub RescueCardIdWithoutCardIsReportedButShowsTheMakersLegalNotice()
		' BeginInvoke, because the report is a modal message box that holds the window's thread
		' until OK is clicked.
		W.BeginInvoke(New Action(Sub() EnterRescueCardId("01-023-9999")))
		mProgram.Answer("OK")
		Assert.False(mProgram.OnWindow(Function() W.btnRescueCardOpen.Enabled))
		Assert.Equal("de", Shown(W.cbLegalNoticeFileList)(0))
		Assert.Equal("01-023-0045", mProgram.OnWindow(Function()
														  ' The three parts come back zero-padded to two,
														  ' three and four digits: " 1" becomes 01, "23"
														  ' becomes 023 and "45" becomes 0045.
														  W.textRescueCardId_SetText(" 1", "23", "45")
														  Return W.textRescueCardId.Text
													  End Function))
	End Sub

	<Fact>
	Public Sub ResetEmptiesTheSelection()
		SelectStella()
		mProgram.OnWindow(Sub() W.btnResetManualSelection.PerformClick())
		Assert.Equal({"Aurelia", "Borvik", "Calderon"}, Texts(W.cbHersteller))
		Assert.Equal({"", "", ""}, Shown(W.cbHersteller, W.cbHaupttyp, W.cbMotorAv))
		Assert.DoesNotMatch("\d", Shown(W.textRescueCardId)(0))
		' After the reset, the model list and both buttons stay disabled until a maker is chosen
		' again.
		Assert.Equal({False, False, False}, mProgram.OnWindow(Function() {W.cbHaupttyp.Enabled, W.btnRescueCardOpen.Enabled, W.btnLegalNotice.Enabled}))
	End Sub

	<Fact>
	Public Sub PictureZoomIsStoredAndDrawsThePicturesAnew()
		SelectStella()
		' The zoom is 70 before the test and 140 after the choice below. Since 140 is twice 70,
		' the picture's width is expected to double.
		Dim lWidth As Integer = mProgram.OnWindow(Function() W.VehicleImagesPictureBox.Image.Width)
		Dim lPictures As FieldInfo = GetType(dorsario.BradalinMainForm).GetField("mVehicleBitmapDictionary", BindingFlags.NonPublic Or BindingFlags.Instance)
		' The bitmaps are copied out of the private dictionary before the zoom. Once disposed, a
		' GDI+ Bitmap throws ArgumentException when its Width is read, and the assertion below
		' relies on that.
		Dim lBefore As List(Of Bitmap) = mProgram.OnWindow(Function() CType(lPictures.GetValue(W), Dictionary(Of Bitmap, Rectangle)).Keys.ToList())
		Choose(W.menuCbPictureZoom.ComboBox, "140")
		Try
			Assert.Equal(140, StoredUser().imageScaling)
			Assert.Equal(lWidth * 2, mProgram.OnWindow(Function() W.VehicleImagesPictureBox.Image.Width), 2)
			' The pictures read before are released with their files.
			Assert.NotEmpty(lBefore)
			Assert.All(lBefore, Sub(b) Assert.Throws(Of ArgumentException)(Function() b.Width))
		Finally
			' Choosing 70 restores the zoom that the other tests expect.
			Choose(W.menuCbPictureZoom.ComboBox, "70")
		End Try
	End Sub

	<Fact>
	Public Sub RescueCardLanguagesComeFromThePdfsAndTheChosenOneIsStoredAndShown()
		' The menu item fills the language list from the PDFs found in the data folder.
		mProgram.OnWindow(Sub() W.menuItemGetRescueCardLanguages.PerformClick())
		Assert.Equal({"de", "en"}, Texts(W.menuCbRescuCardPdfLanguages.ComboBox))
		SelectStella()
		Choose(W.menuCbRescuCardPdfLanguages.ComboBox, "en")
		Try
			Assert.Equal("en", StoredUser().rescuecardLanguagePriority)
			Assert.Equal({"en", "en"}, Shown(W.cbRescuecardFileList, W.cbLegalNoticeFileList))
		Finally
			Choose(W.menuCbRescuCardPdfLanguages.ComboBox, "de")
		End Try
	End Sub

	<Fact>
	Public Sub MissingPreferredLanguageFallsBackToTheFirstWithAHint()
		' Items.Add returns the new item's index. Selecting it stores "fr", although no PDF exists
		' in that language.
		mProgram.OnWindow(Sub() W.menuCbRescuCardPdfLanguages.ComboBox.SelectedIndex = W.menuCbRescuCardPdfLanguages.Items.Add("fr"))
		Assert.Equal("fr", StoredUser().rescuecardLanguagePriority)
		' BeginInvoke, because the hint is a modal message box. Answer returns the box's title,
		' which is compared with the resource text.
		W.BeginInvoke(New Action(Sub() W.menuItemGetRescueCardLanguages.PerformClick()))
		Assert.Equal(dorsario.My.Resources.BradalinResource.rescue_card_language_missing_title, mProgram.Answer("OK"))
		' The fallback is stored only after the hint has been closed, so the stored value is
		' polled.
		Assert.Equal("de", MainWindowFixture.WaitFor(Function() If(StoredUser().rescuecardLanguagePriority = "de", "de", Nothing)))
		Assert.Equal({"de", "en"}, Texts(W.menuCbRescuCardPdfLanguages.ComboBox))
	End Sub

	''' <summary>
	''' Moves uLanguage to the top in the data language priority dialog and confirms it.
	''' </summary>
	Private Sub PutDataLanguageFirst(ByVal uLanguage As String)
		Dim lDialog = CType(DialogOf(W.menuItemSelectDataLanguage, GetType(dorsario.FormDataLanguagePriority)), dorsario.FormDataLanguagePriority)
		mProgram.OnWindow(Sub()
							  ' Up moves the selected entry one place. With two languages that
							  ' makes it the first: de, en becomes en, de.
							  lDialog.lbDataPriority.SelectedIndex = lDialog.lbDataPriority.FindStringExact(uLanguage)
							  lDialog.btnUp.PerformClick()
						  End Sub)
		mProgram.Answer("OK")
		' Waiting for the main window to become active again lets the next Choose take effect.
		mProgram.WaitUntilActive()
	End Sub

	<Fact>
	Public Sub DataLanguagePriorityIsStoredAndTheListsShowNamesInThatOrder()
		PutDataLanguageFirst("en")
		Try
			Assert.Equal({"en", "de"}, StoredUser().dataLanguagePriority.lang)
			Choose(W.cbHersteller, "Aurelia")
			Assert.Equal({"Stella (series S1)", "Vega (series V2)"}, Texts(W.cbHaupttyp))
		Finally
			PutDataLanguageFirst("de")
		End Try
		Assert.Equal({"de", "en"}, StoredUser().dataLanguagePriority.lang)
		' Setting the same index again raises no change, so another maker is chosen first.
		' Choosing Aurelia afterwards makes the window fill the model list anew, in the restored
		' language order.
		Choose(W.cbHersteller, "Calderon")
		Choose(W.cbHersteller, "Aurelia")
		Assert.Equal({"Stella (Baureihe S1)", "Vega (Baureihe V2)"}, Texts(W.cbHaupttyp))
	End Sub

	<Fact>
	Public Sub AutoOpenTogglesAreStored()
		Dim lBefore As dorsario.DorsarioSettings.UserConfiguration = StoredUser()
		For lTurn As Integer = 1 To 2
			mProgram.OnWindow(Sub()
								  W.menuItemAutoOpenListbox.PerformClick()
								  W.menuItemAutoOpenRescueCard.PerformClick()
							  End Sub)
			' Xor makes turn 1 expect both values flipped and turn 2 expect the originals again.
			' For example, with False stored: False Xor True gives True, then False Xor False
			' gives False. The test therefore leaves both toggles as it found them.
			Dim lExpected As Boolean() = {lBefore.listboxAutoOpen Xor lTurn = 1, lBefore.rescuecardAutoOpen Xor lTurn = 1}
			Assert.Equal(lExpected, {StoredUser().listboxAutoOpen, StoredUser().rescuecardAutoOpen})
			Assert.Equal(lExpected, mProgram.OnWindow(Function() {W.menuItemAutoOpenListbox.Checked, W.menuItemAutoOpenRescueCard.Checked}))
		Next
	End Sub

	''' <summary>
	''' Chooses uDatabase in the file dialog of Settings > database, or in the one open already.
	''' </summary>
	Private Sub ChooseDatabase(ByVal uDatabase As String, Optional ByVal uDialogOpen As Boolean = False)
		' The file dialog is found through CommonDialog's non-public nested form type, which is
		' the form the open dialog uses here.
		Dim lDialog As Form = DialogOf(If(uDialogOpen, Nothing, W.menuItemSelectDatabase), GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic))
		mProgram.OnWindow(Sub() FileNameBox(lDialog).Text = uDatabase)
		mProgram.Answer("Open")
	End Sub

	Private Function FileNameBox(ByVal uParent As Control) As ComboBox
		For Each lControl As Control In uParent.Controls
			' The search is depth-first. The exact type ComboBox in DropDown style is the editable
			' file name box; subclasses and fixed lists are skipped.
			If lControl.GetType Is GetType(ComboBox) AndAlso CType(lControl, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then Return CType(lControl, ComboBox)
			Dim lFound As ComboBox = FileNameBox(lControl)
			If lFound IsNot Nothing Then Return lFound
		Next
		Return Nothing
	End Function

	''' <summary>
	''' A copy of the sample data in another folder, its database named uName and its maker Aurelia
	''' renamed to Aurelia Nova. Returns the database.
	''' </summary>
	Private Function OtherDatabase(ByVal uName As String) As String
		Dim lOther As String = Path.Combine(ProgramDir, "otherdata")
		MakeDataFolder(lOther)
		Dim lDatabase As String = Path.Combine(lOther, uName)
		File.Move(Path.Combine(lOther, "dorsario.db"), lDatabase)
		' The parameterised UPDATE renames every benennung row whose text is exactly Aurelia. The
		' new maker name then shows which database the lists are reading.
		Using lConnection As New SQLite.SQLiteConnection("Data Source=" & lDatabase), lCommand As New SQLite.SQLiteCommand("UPDATE benennung SET text = @new WHERE text = @old", lConnection)
			lConnection.Open()
			lCommand.Parameters.AddWithValue("@new", "Aurelia Nova")
			lCommand.Parameters.AddWithValue("@old", "Aurelia")
			lCommand.ExecuteNonQuery()
		End Using
		Return lDatabase
	End Function

	''' <summary>
	''' The chosen database's folder and name as the window stored them, and its makers in the list.
	''' </summary>
	Private Sub AssertDatabaseInUse(ByVal uDatabase As String)
		' The lists are filled again only some time after the choice, so their contents are
		' polled.
		Assert.NotNull(MainWindowFixture.WaitFor(Function() If(Texts(W.cbHersteller).Contains("Aurelia Nova"), "", Nothing)))
		Dim lSettings = StoredByTheWindow().clientSettings
		Assert.Equal({Path.GetDirectoryName(uDatabase), Path.GetFileName(uDatabase)}, {lSettings.dataDir, lSettings.databaseFile})
	End Sub

	<Fact>
	Public Sub AnotherDatabaseChosenThroughTheMenuIsStoredAndReadByTheLists()
		Dim lDatabase As String = OtherDatabase("kunde3.db")
		Try
			ChooseDatabase(lDatabase)
			AssertDatabaseInUse(lDatabase)
		Finally
			' Choosing the program's own database again lets later tests find Aurelia, as the last
			' assertion checks.
			ChooseDatabase(Path.Combine(ProgramDir, "data", "dorsario.db"))
		End Try
		Assert.Contains("Aurelia", Texts(W.cbHersteller))
	End Sub

	''' <summary>
	''' The start's initialisation, as the window runs it, without data/dorsario.db: the program
	''' asks for the database, and one chosen in another folder is taken.
	''' </summary>
	<Fact>
	Public Sub StartWithoutItsDatabaseTakesOneChosenInAnotherFolder()
		Dim lDatabase As String = OtherDatabase("kunde4.db")
		Dim lOwn As String = Path.Combine(ProgramDir, "data", "dorsario.db")
		' The file is moved aside so the initialisation cannot find it. The Finally moves it back
		' and selects it again.
		File.Move(lOwn, lOwn & ".away")
		Try
			' BeginInvoke, because the initialisation shows a message and then a file dialog on
			' the window's thread. EndCall waits up to a minute for it to finish once a database
			' has been chosen.
			Dim lStart As IAsyncResult = W.BeginInvoke(New Action(Sub() W.InitialRettungsdatenblaetter(True)))
			Assert.Equal(New dorsario.exceptions.ClientDatabaseNotFoundException("").MessageTitle, mProgram.Answer("OK"))
			' True, because the initialisation has already opened the file dialog.
			ChooseDatabase(lDatabase, True)
			mProgram.EndCall(lStart)
			AssertDatabaseInUse(lDatabase)
		Finally
			File.Move(lOwn & ".away", lOwn)
			ChooseDatabase(lOwn)
		End Try
	End Sub

	<Fact>
	Public Sub ScaleUpAndDownAreStoredAndResizeTheWindowFont()
		Dim lSize As Single = mProgram.OnWindow(Function() W.Font.Size)
		Dim lIdSize As Single = mProgram.OnWindow(Function() W.textRescueCardId.Font.Size)
		mProgram.OnWindow(Sub() W.menuItemScaleUp.PerformClick())
		Try
			Assert.Equal(1, StoredUser().appScale.scaleLevel)
			Assert.True(mProgram.OnWindow(Function() W.Font.Size) > lSize)
			' One level scales each box's font once.
			Assert.Equal(lIdSize * dorsario.DorsarioSettings.ScaleFactor, mProgram.OnWindow(Function() W.textRescueCardId.Font.Size), 1)
		Finally
			mProgram.OnWindow(Sub() W.menuItemScaleDown.PerformClick())
		End Try
		Assert.Equal(0, StoredUser().appScale.scaleLevel)
		' Scaling down again returns both the stored level and the window's font to where they
		' started.
		Assert.Equal(lSize, mProgram.OnWindow(Function() W.Font.Size), 1)
	End Sub

	''' <summary>
	''' A settings file with another user's entry after the current user's, as on a shared
	''' machine, and one without the current user's entry: the current user's values, or the
	''' defaults, are read, also the data language order.
	''' </summary>
	<Fact>
	Public Sub SettingsOfAFileAreTheCurrentUsersOwn()
		Dim lFolder As String = Path.Combine(ProgramDir, "users")
		Directory.CreateDirectory(lFolder)
		Dim lOther As New dorsario.DorsarioSettings.UserConfiguration With {.user = "someoneelse", .imageScaling = 30}
		Dim lOwn As New dorsario.DorsarioSettings.UserConfiguration With {.imageScaling = 90}
		lOwn.dataLanguagePriority.Add("en")
		lOwn.dataLanguagePriority.Add("de")
		Dim lRead As Func(Of Object()) = Function() mProgram.OnWindow(Function()
																		 Dim lSettings As New dorsario.SettingsManager(Path.Combine(lFolder, "settings.xml"))
																		 Return {lSettings.getUserConfiguration().imageScaling, lSettings.getScaleFactor(), lSettings.getLanguageOrderFromSettings()}
																	 End Function)
		Try
			WriteSettings(Sub(s) s.userSettingsList.AddRange({lOwn, lOther}), lFolder)
			' The own entry comes first and the other user's after it; its 90 and its order en, de
			' are read, not the other user's 30.
			Assert.Equal(New Object() {90, 1.0, New String() {"en", "de"}}, lRead())
			WriteSettings(Sub(s) s.userSettingsList.Add(lOther), lFolder)
			' Without an entry for the current user, the defaults are read: zoom 70, scale 1.0 and
			' no language order.
			Assert.Equal(New Object() {70, 1.0, Nothing}, lRead())
		Finally
			mProgram.OnWindow(Function() New dorsario.SettingsManager())
		End Try
	End Sub

	<Fact>
	Public Sub CleanDataRemovesLeftoverFilesOfTheDataAndUpdateFolders()
		' The leftovers carry the .old, .new and .fail endings under data, data/pdf and
		' data/image, and the same under update/data. The kept files have other endings.
		Dim lLeftovers As String() = {"data/a.old", "data/pdf/b.new", "data/image/c.fail", "update/data/d.old", "update/data/pdf/e.new", "update/data/image/f.fail"}
		Dim lKept As String() = {"data/pdf/de-01-023-0045.pdf", "update/data/g.txt"}
		For Each lFile In lLeftovers.Concat(lKept)
			Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(ProgramDir, lFile)))
			' Existing files are left untouched, so the sample PDF keeps its content.
			If Not File.Exists(Path.Combine(ProgramDir, lFile)) Then File.WriteAllText(Path.Combine(ProgramDir, lFile), "")
		Next
		' BeginInvoke, because the result of the cleaning is shown in a modal box.
		W.BeginInvoke(New Action(Sub() W.cleanDataToolStripMenuItem.PerformClick()))
		mProgram.Answer("OK")
		Assert.Empty(lLeftovers.Where(Function(f) File.Exists(Path.Combine(ProgramDir, f))))
		Assert.All(lKept, Sub(f) Assert.True(File.Exists(Path.Combine(ProgramDir, f)), f))
	End Sub

	<Fact>
	Public Sub CleanDataCountsTheFilesItCouldNotRemove()
		Dim lFolder As String = Path.Combine(ProgramDir, "cleaning")
		Directory.CreateDirectory(lFolder)
		File.WriteAllText(Path.Combine(lFolder, "removable.old"), "")
		File.WriteAllText(Path.Combine(lFolder, "locked.old"), "")
		' chattr +i makes the file immutable, so the cleaning fails to remove it.
		Process.Start("chattr", "+i " & Path.Combine(lFolder, "locked.old")).WaitForExit()
		Dim lClean As MethodInfo = GetType(dorsario.BradalinMainForm).GetMethod("cleanUnNecessaryFiles", BindingFlags.NonPublic Or BindingFlags.Instance)
		Try
			' The private method is called by reflection and returns the number of files it could
			' not remove: only locked.old, so 1.
			Assert.Equal(1, lClean.Invoke(W, {lFolder, "*.old"}))
			Assert.Equal({"locked.old"}, Directory.GetFiles(lFolder).Select(Function(f) Path.GetFileName(f)))
			' A folder that does not exist gives 0 instead of an exception.
			Assert.Equal(0, lClean.Invoke(W, {Path.Combine(lFolder, "missing"), "*.old"}))
		Finally
			' The immutable flag has to be cleared first; otherwise Directory.Delete could not
			' remove the folder.
			Process.Start("chattr", "-i " & Path.Combine(lFolder, "locked.old")).WaitForExit()
			Directory.Delete(lFolder, True)
		End Try
	End Sub

	<Fact>
	Public Sub AboutNamesTheProgram()
		W.BeginInvoke(New Action(Sub() W.menuItemAbout.PerformClick()))
		Assert.Equal("BellaDor® - BRADALIN", mProgram.Answer("OK"))
	End Sub

	<Fact>
	Public Sub HelpAndDisclaimerOpenTheirPdfs()
		Assert.True(Opens("/Nutzungshinweise_de.pdf", Sub() W.menuItemHelpDoc.PerformClick()))
		Assert.True(Opens("/Haftungsausschluss_de.pdf", Sub() W.menuDisclaimer.PerformClick()))
	End Sub

	<Fact>
	Public Sub CustomerCareTextStartsAMailToTheHelpdesk()
		Dim lDialog = CType(DialogOf(W.DATKundendienstToolStripMenuItem, GetType(dorsario.FormDatCustomerCare)), dorsario.FormDatCustomerCare)
		' OnClick is protected, so reflection calls it on the rich text box, raising Click the way
		' a user's click does. The mail address reaches the opener through BROWSER.
		Dim lClick As MethodInfo = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
		Assert.True(Opens("mailto:support@helpdesk.example", Sub() lClick.Invoke(lDialog.rtCustomerCare, {EventArgs.Empty})))
		' The customer care dialog is still open after the click and is closed with OK.
		mProgram.Answer("OK")
	End Sub

	<Fact>
	Public Sub WebsiteLinkOpensTheBrowser()
		Assert.True(Opens("http://www.manufacturer.example", Sub() W.DATImInternetToolStripMenuItem.PerformClick()))
	End Sub

	<Fact>
	Public Sub PdfListsAreInLanguageOrder()
		' The files matching the pattern come back ordered by language code. A folder that does
		' not exist throws RescueCardDirNotFoundException.
		Assert.Equal({"de", "en"}, dorsario.utility.Util.getPdfFileList(Path.Combine(ProgramDir, "data", "pdf"), "*-023-0000").Select(Function(p) p.getLanguageCode))
		Assert.Throws(Of dorsario.exceptions.RescueCardDirNotFoundException)(Function() dorsario.utility.Util.getPdfFileList(Path.Combine(ProgramDir, "missing"), "*"))
	End Sub
End Class
