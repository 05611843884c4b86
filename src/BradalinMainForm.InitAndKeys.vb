' Sets up and drives the main window: init reads the settings, prepares the data folders, lists
' and zoom choices, opens the client database and may start the client service host, in that order
' because each step uses values from the one before. The language menu and
' applyApplicationLanguage switch the thread culture and walk the control and menu tree to reload
' localized resources. Keyboard handlers on the search-tree comboboxes share flags with the rest
' of the form to decide when a Tab or Enter starts a rescue card search and when the next list
' drops open. Closing the form may run a data update, and outgoing TLS connections are checked
' through ValidateServerCertificate.
Imports System.Net
Imports System.Net.Security
Imports System.ServiceModel
Imports System.Security.Cryptography.X509Certificates
Imports dorsario.exceptions
Imports System.IO
Imports System.Data.SqlClient
Imports System.IO.SearchOption
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Data.SQLite
Imports System.Threading

Partial Public Class BradalinMainForm
	Inherits System.Windows.Forms.Form
	Implements IMessageFilter

	''' <summary>
	''' Fills the language combobox with two cultures, de-DE and en-GB, and does nothing if the form
	''' or combobox is missing or the list already has entries, so repeated calls never add
	''' duplicates.
	''' </summary>
	Public Shared Sub setAvailableApplicationLanguages()
		If mDorsarioMainForm Is Nothing Then
			Exit Sub
		End If

		If mDorsarioMainForm.menuCbApplicationLanguage Is Nothing Then
			Exit Sub
		End If

		If mDorsarioMainForm.menuCbApplicationLanguage.Items.Count > 0 Then
			Exit Sub
		End If

		mDorsarioMainForm.menuCbApplicationLanguage.Items.Clear()
		mDorsarioMainForm.menuCbApplicationLanguage.Items.Add(New utility.BradalinCultureInfo("de-DE"))
		mDorsarioMainForm.menuCbApplicationLanguage.Items.Add(New utility.BradalinCultureInfo("en-GB"))
	End Sub

	''' <summary>
	''' Sets both the formatting culture and the UI culture of the calling thread, then reapplies
	''' resources to every control under the form and under menuMain. Any exception is swallowed,
	''' and mCultureLocale then keeps its old value.
	''' </summary>
	Private Shared Sub applyApplicationLanguage(uSettingsManager As SettingsManager, uLocaleName As String)

		Try

			Dim culture_info As New CultureInfo(uLocaleName)

			Thread.CurrentThread.CurrentCulture = culture_info
			Thread.CurrentThread.CurrentUICulture = culture_info

			If mDorsarioMainForm.components IsNot Nothing Then
				mDorsarioMainForm.components.Dispose()
			End If

			' The resource manager is created once from the form's type and reused on later
			' language switches.
			If mComponentResourceManager Is Nothing Then
				mComponentResourceManager = New Global.System.ComponentModel.ComponentResourceManager(mDorsarioMainForm.GetType())
			End If

			For Each ctrl As Control In mDorsarioMainForm.Controls
				ApplyLocaleToControls(mComponentResourceManager, ctrl, culture_info)
			Next

			For Each ctrl As Control In mDorsarioMainForm.menuMain.Controls
				ApplyLocaleToControls(mComponentResourceManager, ctrl, culture_info)
			Next

			mCultureLocale = uLocaleName
		Catch ex As Exception

		End Try


		' After a successful switch mCultureLocale already equals uLocaleName, so this branch runs
		' only when the block above stopped before recording the new locale.
		If mCultureLocale <> uLocaleName Then
			enableDisableRightDependendItems(uSettingsManager)
		End If

	End Sub

	''' <summary>
	''' Depth-first walk: menu strip items and child controls are handled before the control itself
	''' gets its resources. Menu items are not Controls, so a MenuStrip's items need their own
	''' recursion through ApplyLocaleToToolStripItem.
	''' </summary>
	Private Shared Sub ApplyLocaleToControls(uComponentResourceManager As Global.System.ComponentModel.ComponentResourceManager, ctrl As Control, uCultureInfo As CultureInfo)
		If TypeOf (ctrl) Is MenuStrip Then
			Dim menuStrip As MenuStrip = DirectCast(ctrl, MenuStrip)
			For Each item As ToolStripMenuItem In menuStrip.Items
				ApplyLocaleToToolStripItem(uComponentResourceManager, item, uCultureInfo)
			Next
		End If
		If ctrl.Controls.Count > 0 Then
			For Each childCtrl As Control In ctrl.Controls
				' skip original combobox.
				If Not childCtrl.Name = "tbVehicleLicenceNumber" Then
					ApplyLocaleToControls(uComponentResourceManager, childCtrl, uCultureInfo)
				End If
			Next
		End If
		mComponentResourceManager.ApplyResources(ctrl, ctrl.Name, uCultureInfo)
	End Sub

	''' <summary>
	''' Applies resources to the item by its Name, then recurses into drop-down items so every
	''' nested submenu level is translated.
	''' </summary>
	Private Shared Sub ApplyLocaleToToolStripItem(component_resource_manager As System.ComponentModel.ComponentResourceManager, item As ToolStripItem,
												  culture_info As CultureInfo)

		component_resource_manager.ApplyResources(item, item.Name, culture_info)

		If TypeOf (item) Is ToolStripMenuItem Then
			Dim menuItem As ToolStripMenuItem = DirectCast(item, ToolStripMenuItem)
			For Each subitem As ToolStripItem In menuItem.DropDownItems
				ApplyLocaleToToolStripItem(component_resource_manager, subitem, culture_info)
			Next subitem
		End If
	End Sub

#Region "init before start the Form (workflow)"
	''' <summary>
	''' Needs a fixed order: the settings manager must exist before any folder or option is read.
	''' mRescueCardFolder must be set before getRescueCardLanguages, and the data directory and file
	''' name must be known before the database is opened. The function has no declared return type,
	''' so it returns True as an Object. Both optional flags let callers skip the language scan or
	''' the data reload.
	''' </summary>
	Private Function init(Optional uGetResueCardLanguages As Boolean = True, Optional dataReloadRequired As Boolean = True)
		utility.Util.writeToLog(utility.Util.logMessageAction.ENTER, "")

		KeyPreview = True

		mCertificateHandler = New SecurityHandler("dorsario.der")
		' Every HTTPS call made through ServicePointManager in this process uses
		' ValidateServerCertificate from here on.
		ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateServerCertificate
		mApplicationSettings = New utility.ApplicationSettings

		' get application settings from settings.xml from the app.config entry
		'//"dorsarioSettingsFilename"
		mSettingsManager = New SettingsManager(getDorsarioSettingsFileName())

		'Hole Konfig aus dorsarioSettings.xml und überprüfe Verfügbarkeit/Vorhandensein
		'const data directory for FileHandler-stuff
		'file lists will be updated while validating these paths. after the update file search uses the file lists. instead of "searching" the file system
		mSettingsManager.addOrReplaceUserSettings()

		mDataDirectory = mSettingsManager.getSettings().clientSettings.dataDir
		mSettingsManager.validateDataDir(mDataDirectory, False, True)

		' legacy - not connected to the current directory structure!
		' use rescuecard folder!
		mDatabaseFilename = mSettingsManager.getSettings().clientSettings.databaseFile
		mSettingsManager.validateDatabaseFile(mDatabaseFilename, False)

		' The rescue card PDFs and vehicle pictures sit in the subfolders "pdf" and "image" under
		' the data directory, and both are resolved to absolute paths.
		mRescueCardFolder = System.IO.Path.GetFullPath(System.IO.Path.Combine(mDataDirectory, "pdf"))
		vehiclePicturesFolder = System.IO.Path.GetFullPath(System.IO.Path.Combine(mDataDirectory, "image"))

		mUpdateDirectory = mSettingsManager.getSettings().clientSettings.updateDir
		mSettingsManager.validateUpdateDir(mUpdateDirectory, False, True)

		gAutoOpenListbox = mSettingsManager.getListboxAutoopen()
		menuItemAutoOpenListbox.Checked = gAutoOpenListbox
		gAutoOpenRescueCard = mSettingsManager.getRescuecardAutoopen()
		menuItemAutoOpenRescueCard.Checked = gAutoOpenRescueCard

		mRescueCardList = New List(Of Entities.pdfFile)
		mLegalNoticeList = New List(Of Entities.pdfFile)

		'aufgrund der Installationsdateien und Reihenfolge sollte diese Liste bereits unter <prg path>\rescueCard vorhanden sein
		'alternative: Bibliothek die solch eine Liste zuverlässig in Ihrer Reihenfolge wiederspiegelt.....
		mPdfLanguageList = New List(Of String)
		mDataLanguageList = New List(Of String)
		mUserDataLanguageOrderList = New List(Of String)

		mDorsarioDataList = New List(Of Entities.dorsarioData)

		mVehicleBitmapDictionary = New Dictionary(Of Bitmap, Rectangle)

		' initial operations
		cbLicenseNumberAutoFormat.Checked = mSettingsManager.getUserConfiguration().licenseNumberAutoFormat

		' get initial picture-zoom-value!
		vehiclePicturedSkalierung = mSettingsManager.getUserConfiguration().imageScaling
		' add entries of proposed zoom
		Dim valueFound As Integer = -1

		' Expects the zoom items in ascending order and puts the saved value into that order. With
		' items 50, 75 and 100, a saved value of 80 is inserted before 100 at index 2 and
		' selected; 75 just selects index 1; 150 passes every item and is appended and selected at
		' index 3. With an empty list nothing is selected.
		For i As Integer = 0 To menuCbPictureZoom.Items.Count - 1 Step 1
			If vehiclePicturedSkalierung < menuCbPictureZoom.Items.Item(i) Then

				menuCbPictureZoom.Items.Insert(i, vehiclePicturedSkalierung)
				menuCbPictureZoom.SelectedIndex = i
				Exit For
			ElseIf vehiclePicturedSkalierung = menuCbPictureZoom.Items.Item(i) Then
				menuCbPictureZoom.SelectedIndex = i
				Exit For
			ElseIf i = menuCbPictureZoom.Items.Count - 1 Then
				menuCbPictureZoom.Items.Add(vehiclePicturedSkalierung)
				menuCbPictureZoom.SelectedIndex = i + 1
				Exit For
			End If
		Next


		If uGetResueCardLanguages Then
			getRescueCardLanguages()
		End If
		' The default list created above is replaced by the stored language order.
		mUserDataLanguageOrderList = mSettingsManager.getSettings().clientSettings.dorsarioDataLanguagelist

		For i As Integer = 0 To mUserDataLanguageOrderList.Count - 1 Step 1
			utility.Util.writeToLog(utility.Util.logMessageAction.LOG, "User language List (" & i & ")='" & mUserDataLanguageOrderList.Item(i) & "'")
		Next

		' Initialisiere Automatischen Update timer und lese dazu die konfigurationen.
		utility.TimerSettings.initialize(mSettingsManager, mApplicationSettings, mDorsarioMainForm)

		' The database path is the data directory joined with the file name.
		mClientDatabase = mSettingsManager.DatabaseSetting(System.IO.Path.Combine(mDataDirectory, mDatabaseFilename), mClientDatabase, dataReloadRequired)

		' The service host needs the opened client database. A failed start is only logged, so
		' init still returns True.
		If mSettingsManager.getGlobalSetting().enabled Then
			utility.Util.writeToLog(utility.Util.logMessageAction.LOG, "BRADALIN Client Services start (Port=" & mSettingsManager.getGlobalSetting().port & ", enabled=" & mSettingsManager.getGlobalSetting().enabled)
			Try
				mBradalinClientServiceHost = New clientservices.BradalinClientServiceHost(mClientDatabase, mSettingsManager, mApplicationSettings, mDorsarioMainForm, mSettingsManager.getGlobalSetting().port)
			Catch ex As Exception
				' Logged only: the start asks the user after its own try of the service.
				utility.Util.writeToLog(utility.Util.logMessageAction.EXCEPTION, "BRADALIN Client Services not started" & vbNewLine & ex.ToString)
			End Try

		Else
			utility.Util.writeToLog(utility.Util.logMessageAction.LOG, "BRADALIN Client Services NOT started (Port=" & mSettingsManager.getGlobalSetting().port & ", enabled=" & mSettingsManager.getGlobalSetting().enabled)
		End If

		utility.Util.writeToLog(utility.Util.logMessageAction.LEAVE, "")

		Return True
	End Function

	''' <summary>
	''' Reads the view codes in their configured order and keeps the first column of each row, so
	''' mViewOrder lists codes in the sequence ansichtReihenfolge defines.
	''' </summary>
	Private Sub initViewOrder()
		Dim uViewIndex As Integer = 0
		mViewOrder = New List(Of String)
		Dim stm As String = "select ansichtCode from bildAnsicht order by ansichtReihenfolge"
		Dim dt As DataTable = mClientDatabase.dbReadDataTable(stm)
		For Each ansicht In dt.Rows
			mViewOrder.Add(ansicht(0))
		Next

	End Sub

#End Region

#Region "UI event handler"
	Private Sub menuItemGetRescueCardLanguages_Click(sender As Object, e As EventArgs) Handles menuItemGetRescueCardLanguages.Click
		getRescueCardLanguages()
	End Sub

	''' <summary>
	''' Setting SelectedIndex from code, as init does, also raises this event. The choice is saved
	''' as text in the user configuration, kept as a number for drawing, and the pictures are
	''' redrawn at the new scale.
	''' </summary>
	Private Sub menuCbPictureZoom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles menuCbPictureZoom.SelectedIndexChanged
		Dim uUserConfiguration As DorsarioSettings.UserConfiguration = mSettingsManager.getUserConfiguration()
		uUserConfiguration.imageScaling = menuCbPictureZoom.Items.Item(menuCbPictureZoom.SelectedIndex).ToString()
		mSettingsManager.addOrReplaceUserConfiguration(uUserConfiguration)

		vehiclePicturedSkalierung = menuCbPictureZoom.Items.Item(menuCbPictureZoom.SelectedIndex)

		menuSettings.HideDropDown()

		VehiclePicturesView(True)
	End Sub
#End Region

#Region "methods"

	''' <summary>
	''' Builds the language list from the first two letters of each PDF name, lowercased, so
	''' "DE_1.pdf" and "de_2.pdf" both give "de", added once. The user's prioritised language is
	''' selected when present; otherwise index 0 is used and the user is warned. With no PDFs an
	''' error is shown and the selection stays -1. Throws DirectoryNotFoundException when the folder
	''' does not exist.
	''' </summary>
	Public Sub getRescueCardLanguages()
		'display all language versions of the pdx files in the menuCbRescuCardPdfLanguages

		Dim files() As FileInfo
		Dim rescueCardDirectory As DirectoryInfo
		Dim langKode As String
		Dim cbIndex As Integer = -1
		Dim priorisierteSprache As String = ""
		Dim sprachemapping As Boolean = False

		priorisierteSprache = mSettingsManager.getUserConfiguration().rescuecardLanguagePriority.ToLower()
		menuCbRescuCardPdfLanguages.SelectedIndex = -1
		mPdfLanguageList.Clear()
		menuCbRescuCardPdfLanguages.Items().Clear()

		' Do error checking...

		' Create a new DirectoryInfo object.
		If Not Directory.Exists(mRescueCardFolder) Then
			Throw New DirectoryNotFoundException(mRescueCardFolder)
		End If

		rescueCardDirectory = New DirectoryInfo(mRescueCardFolder)

		' Get a reference to each file in that directory.
		files = rescueCardDirectory.GetFiles("*.pdf")

		For Each stFile As FileInfo In files
			langKode = stFile.Name.Substring(0, 2).ToLower()
			If Not mPdfLanguageList.Contains(langKode) Then
				mPdfLanguageList.Add(langKode)
				menuCbRescuCardPdfLanguages.Items().Add(langKode)
			End If
		Next

		' and now try to reselect previous or prioritized language

		If mPdfLanguageList.Count = 0 Then
			Dim e As MissingRescueCardsException = New exceptions.MissingRescueCardsException(mRescueCardFolder)
			e.showMessage(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, False)
		Else
			cbIndex = 0

			For i As Integer = 0 To menuCbRescuCardPdfLanguages.Items.Count() - 1 Step 1
				If menuCbRescuCardPdfLanguages.Items(i).ToString() = priorisierteSprache Then
					cbIndex = i
					sprachemapping = True
					Exit For
				End If
			Next

			If Not sprachemapping Then
				MsgBox(ResourceHelper.formatMessage(My.Resources.BradalinResource.rescue_card_language_missing_message,
									  priorisierteSprache, menuCbRescuCardPdfLanguages.Items(menuCbRescuCardPdfLanguages.SelectedItem)),
						 MsgBoxStyle.Exclamation, My.Resources.BradalinResource.rescue_card_language_missing_title)
			End If
		End If

		' The scanned list is stored in the settings even when it is empty.
		mSettingsManager.setRescuecardLanguagelist(mPdfLanguageList)
		menuCbRescuCardPdfLanguages.SelectedIndex = cbIndex
	End Sub

	''' <summary>
	''' Zero-pads each part to a fixed width, so "5", "12" and "7" become "05-012-0007". These
	''' widths match the substring positions read back in textRescueCardId_KeyDown.
	''' </summary>
	Public Sub textRescueCardId_SetText(uFza As String, uHst As String, uLfnr As String)
		textRescueCardId.Text = uFza.Trim.PadLeft(2, "0"c) & "-" & uHst.Trim.PadLeft(3, "0"c) & "-" & uLfnr.Trim.PadLeft(4, "0"c)
		rescueCardIdVal = uFza.Trim.PadLeft(2, "0"c) & "-" & uHst.Trim.PadLeft(3, "0"c) & "-" & uLfnr.Trim.PadLeft(4, "0"c)
	End Sub

	''' <summary>
	''' Form Dataprioritaet öffnen.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub menuItemSelectDataLanguage_Click(sender As Object, e As EventArgs) Handles menuItemSelectDataLanguage.Click

		' With no order saved in the settings, the list shows dataLanguage entities from the
		' database; otherwise it shows the saved strings. The dialog is modal and is disposed when
		' it closes.
		Dim formDataLanguagePriority As FormDataLanguagePriority = New FormDataLanguagePriority(mSettingsManager, mClientDatabase)

		If mSettingsManager.getLanguageOrderFromSettings() Is Nothing Then

			For Each zeile As Entities.dataLanguage In mClientDatabase.getLanguageOrder()

				formDataLanguagePriority.lbDataPriority.Items.Add(zeile)
			Next
		Else
			For Each lang As String In mSettingsManager.getLanguageOrderFromSettings()
				formDataLanguagePriority.lbDataPriority.Items.Add(lang)
			Next
		End If

		formDataLanguagePriority.ShowDialog()
		formDataLanguagePriority.Dispose()

	End Sub

	''' <summary>
	''' After the settings dialog closes, a new update check starts with type 1 only when no
	''' automatic update is running. The rescue card data is reinitialised first.
	''' </summary>
	Private Sub menuItemDataUpdateSettings_Click(sender As Object, e As EventArgs) Handles menuItemDataUpdateSettings.Click
		Dim updateStarted As Boolean = False
		Dim settingsDeltaUpdate As FormSettingsDeltaUpdate = New FormSettingsDeltaUpdate(mSettingsManager)

		settingsDeltaUpdate.mApplicationSettings = mApplicationSettings
		settingsDeltaUpdate.ShowDialog()

		If utility.TimerSettings.checkUpdateIsRunning Then
			MsgBox(My.Resources.BradalinResource.automatic_update_already_running, MsgBoxStyle.Exclamation)
		Else
			InitialRettungsdatenblaetter(True)
			utility.TimerSettings.checkUpdateSettings(1, updateStarted)
		End If
	End Sub

	''' <summary>
	''' Expects the "FF-HHH-LLLL" layout built by textRescueCardId_SetText. Characters 0-1, 3-5 and
	''' 7-10 are the three parts, so shorter input makes Substring throw.
	''' </summary>
	Private Sub textRescueCardId_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles textRescueCardId.KeyDown
		If e.KeyCode = Keys.Enter Then
			Dim uFza As String
			Dim uHst As String
			Dim uLfnr As String
			Dim rescueCardIdInput As String

			rescueCardIdInput = textRescueCardId.Text

			uFza = rescueCardIdInput.Substring(0, 2)
			uHst = rescueCardIdInput.Substring(3, 3)
			uLfnr = rescueCardIdInput.Substring(7, 4)

			' Auto-open is turned off while initialize(True) resets the form, so no list box drops
			' open during the reset. It is restored once the search has finished.
			Dim autoOpenForInit = gAutoOpenListbox
			gAutoOpenListbox = False

			initialize(True)

			' do not call hst-reset - overrides given hst-value
			textRescueCardId.Text = rescueCardIdInput

			' Missing legal notices and missing rescue cards are caught separately, so a missing
			' notice still lets the rescue card lookup run.
			Try
				fillLegalNoticeList(uHst)
			Catch e1 As MissingLegalNoticeException
				e1.showMessage()
			End Try

			Try
				fillRescueCardListAndOpenPdf(uFza, uHst, uLfnr)
			Catch e1 As MissingRescueCardException
				e1.showMessage()
			End Try

			gAutoOpenListbox = autoOpenForInit
			textRescueCardId.Focus()
		End If

	End Sub
#End Region

#Region "key utilities"
	''' <summary>
	''' Both key flags are cleared on every key press, so they only describe the most recent key.
	''' The checks apply only while one of the six search-tree comboboxes has focus.
	''' </summary>
	Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

		cbSelectionByKey = False
		cbNavigationByKey = False
		If Me.ActiveControl Is Nothing Then
			Exit Sub
		End If
		Select Case Me.ActiveControl.Name
			' if data entry order is modfied, this case will be obsolete
			Case cbHersteller.Name, cbHaupttyp.Name, cbMotorAv.Name, cbKarosserieAv.Name, cbSonstigeAv1.Name, cbSonstigeAv2.Name
				If e.KeyCode = Keys.Tab And e.Alt Then
					gFormFocusLost = True
				ElseIf e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Tab And Keys.Shift Or e.KeyCode = Keys.Enter Then
					gFormFocusLost = False
					cbSelectionByKey = True
					If e.KeyCode = Keys.Enter Then
						' Enter is sent on as a Tab, so focus moves to the next field just as with
						' a real Tab.
						SendKeys.Send("{TAB}")
					End If
					Try
						fillRescueCardListAndOpenPdf()
					Catch missingRescueCardE As MissingRescueCardException
						missingRescueCardE.showMessage()

					End Try
				ElseIf e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
					gFormFocusLost = False
					cbNavigationByKey = True
				End If
		End Select
	End Sub

	''' <summary>
	''' KeyUp arrives after a Tab has already moved focus, so ActiveControl is the newly focused
	''' combobox, and its list is dropped open when auto-open is on.
	''' </summary>
	Private Sub MainForm_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
		If e.KeyCode = Keys.Tab And Keys.Alt And Me.Focused = True Then 'ShiftTab
			Exit Sub
		End If
		If e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Tab And Keys.Shift Then
			If gAutoOpenListbox = True And (Me.ActiveControl.Name = cbHersteller.Name Or Me.ActiveControl.Name = cbHaupttyp.Name Or Me.ActiveControl.Name = cbMotorAv.Name Or Me.ActiveControl.Name = cbKarosserieAv.Name Or Me.ActiveControl.Name = cbSonstigeAv1.Name Or Me.ActiveControl.Name = cbSonstigeAv2.Name) Then
				Dim myCbSuchbaum As ComboBox = Me.ActiveControl
				myCbSuchbaum.DroppedDown = True
				myCbSuchbaum.Focus()
			End If
		End If
	End Sub
#End Region

#Region "form utilities"
	''' <summary>
	''' Runs the update type configured for application exit, then the on-exit update if the start
	''' arguments asked for it. Errors in the second step are swallowed so the form can still close.
	''' </summary>
	Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
		Dim updateStarted As Boolean

		If mApplicationSettings IsNot Nothing Then
			updateStarted = False
			utility.TimerSettings.checkUpdateSettings(mApplicationSettings.getUpdateTypeApplicationExit(), updateStarted)
		End If

		Try
			'Shutdown Update
			If (Not appStart.AppMgr.AutomatedDataUpdate = Nothing And appStart.AppMgr.AutomatedDataUpdate.ToUpper() = "ONEXIT") Then
				If utility.TimerSettings.doUpdate(mSettingsManager, True, True, False) Then
					' The last update time is saved as text in "dd.MM.yyyy HH:mm:ss" format.
					mSettingsManager.setLastUpdate(Microsoft.VisualBasic.Format(Now, "dd.MM.yyyy HH:mm:ss"))
					mDorsarioMainForm.updateDatCustomerOptionalValues()
				End If
			End If

		Catch ex As Exception
		End Try
	End Sub

	'not used in productive release, only for command line option --dataupdate
	Private Sub btnStartDataUpdate_Click(sender As Object, e As EventArgs) Handles btnStartDataUpdate.Click
		doUpdate(True)
	End Sub

	''' <summary>
	''' Focus returns to the form and the form is reset before the update, so the user can keep
	''' working if the update is cancelled.
	''' </summary>
	Public Sub doUpdate(Optional uUseLastSuccessfulUpdateDate As Boolean = True)
		' set focus to main form to enable user interaction after update was cancelled
		Me.Focus()
		initialize(True)

		utility.TimerSettings.doUpdate(mSettingsManager, True, uUseLastSuccessfulUpdateDate, False)

	End Sub

#End Region

#Region "object variables"

#Region "constructors destructors"

	Public Sub New()
		' This call is required by the designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.
	End Sub

	''' <summary>
	''' Windows Forms needs a single-threaded apartment on the UI thread. The default My.Forms
	''' instance is the one run here.
	''' </summary>
	<STAThread()>
	Public Shared Sub Main()
		Application.EnableVisualStyles()
		Application.Run(My.Forms.BradalinMainForm)
	End Sub

#End Region

	Private eAppScaleStatus As Boolean = False

#Region "applictions variables <- settings.xml"

	Private mApplicationStartup As Boolean = True
	Private mMaxAvFilterIndex As Integer = 1
	Private vehicleList As ArrayList = New ArrayList

	'for logging
	Private mLogFileName As String = "log.txt"
	Private mDoLog As Boolean = False

#End Region

	Private dorsarioSettingsFilename As String = "settings.xml"
	Private mDataDirectory As String = "data"
	Private mUpdateDirectory As String = "update"


	Private WithEvents mBradalinClientServiceHost As clientservices.BradalinClientServiceHost

	''' <summary>
	''' The array bound is 1, so it holds two elements, at indices 0 and 1.
	''' </summary>
	Public WaitAllEvents(1) As AutoResetEvent

	Private gFormFocusLost As Boolean = False
	Private gFormFocusBack As Boolean = False
	Private cbSelectionByKey As Boolean = False
	Private cbNavigationByKey As Boolean = False
	Private vehiclePictureScrollOffset As Integer = 0

	Private mFileFieldSeparatorChar As String = "-"
	Private rettungsdatenblaetterPreviewExtension As String = ".pdf"
	Private vehiclePicturesPreviewExtension As String = ".jpg"

	'Thread safe flag on data reading
	Private GetVehicleDataSemaphor As Boolean = False

	'Copyright info
	Private copyright As String = "Copyright Example Vehicle Data GmbH 2011-2016"

	'Define the currently accepted vehicle county license plate mask (only first field!)
	Private vehicleLicenseMask() As String = New String() {">aaa aa aaaa", ">aaaaaaaaa"}

	''' <summary>
	''' Four fixed values from -3 to 0.
	''' </summary>
	Private sbaNoChange As Integer = -3
	Private sbaCleanAndLock As Integer = -2
	Private sbaIncludeAll As Integer = -1
	Private sbaOnlyExistingValue As Integer = 0

#End Region

	' these variables are used to decide if the next listbox should open automatically after selection of a combobox entry
	Private gAutoOpenListbox As Object = False
	Private gAutoOpenRescueCard As Object = False
	Private gCurrentOpenComboBox As Integer = 0

#Region "vehicle search"

	''' <summary>
	''' Requires at least five characters after trimming. With auto format on, formatVehicleLicense
	''' prepares the number; otherwise the box is trimmed in place. Refresh repaints the form before
	''' the lookup starts.
	''' </summary>
	Private Sub SearchVehicleByLicenseNumber(sender As Object, e As EventArgs) Handles btnLicenseSearch.Click
		resetKbaVehicleInformation()
		If tbVehicleLicenceNumber.Text.Trim().Length < 5 Then
			MsgBox(My.Resources.BradalinResource.vehicle_license_invalid_message, MsgBoxStyle.OkOnly, My.Resources.BradalinResource.vehicle_license_invalid_title)
		Else
			Dim licenseNumber As String = ""
			If cbLicenseNumberAutoFormat.Checked Then
				licenseNumber = formatVehicleLicense(tbVehicleLicenceNumber.Text)
			Else
				tbVehicleLicenceNumber.Text = tbVehicleLicenceNumber.Text.Trim()
				licenseNumber = tbVehicleLicenceNumber.Text
			End If
			Me.Refresh()
			licencePlateNumber = licenseNumber
			getVehicleDataFromLicencePlate(cbVehicleLicenceNumberCountryCode.Text, licenseNumber)
		End If
	End Sub

	Private Sub getVehicleDataFromHsnTsn(sender As Object, e As EventArgs) Handles menuLocalHsnTsnSearch.Click
		Dim dataFound As Boolean
		Dim updateTimerSettings As utility.TimerSettings = New utility.TimerSettings()
		dataFound = False
		' Clears all six search-tree filters and the previous vehicle information before the
		' search.
		ResetSuchbaumauswahlFilter(True, True, True, True, True, True)
		resetKbaVehicleInformation()
		Me.Select()
		Try
			AddMessageFilter()
			Dim searchIndex As Integer = 0
			Dim hsnTsn As String = tbVehicleLicenceNumber.Text.Trim()
			' The trimmed input must be exactly seven characters; the first four and the last three
			' are passed separately.
			If hsnTsn.Trim().Length <> 7 Then
				MsgBox("Eingegebener Wert hat nicht die für eine HSN-TSN-Eingabe notwendigen 7 Zeichen!", MsgBoxStyle.Critical)
			Else
				' For "0603ABC" the first part is "0603" and the second part is "ABC". Fixed test
				' texts fill the fuel and VIN arguments.
				setVehicleDataFromDatabase(hsnTsn.Substring(0, 4), hsnTsn.Substring(4, 3), 0, "Testkraftstoff lokale HSN-TSN-Suche", "Test-VIN lokale Suche")
			End If
		Catch ex As Exception
			Dim uke As New exceptions.UnknownException(ex.GetBaseException.StackTrace)
			uke.showMessage(MsgBoxStyle.Exclamation, False)
		End Try
		' This runs after the Try block, so the message filter is removed even when the search
		' throws.
		RemoveMessageFilter()
	End Sub

#End Region

	''' <summary>
	''' Accepts a server certificate the system trusts, and otherwise only the certificate that ships
	''' with the program.
	''' </summary>
	Private Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
		' Any certificate without policy errors is accepted as is.
		If sslPolicyErrors = SslPolicyErrors.None Then
			Return True
		End If
		Return mCertificateHandler.isKnownCertificate(certificate)
	End Function

End Class
