Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Web.Services.Protocols

Namespace utility
''' <summary>
''' Requests to the vendor's server (vehicle data, data update) and the schedule of the automatic
''' data update. timerSettings must run first: it keeps the settings manager, the application
''' settings and the main window that the other members use.
''' </summary>
Public Class TimerSettings
	Private Shared mSettingsManager As SettingsManager
	Private Shared mApplicationSettings As ApplicationSettings
	Private Shared mMainForm As BradalinMainForm
	Private Shared mUpdateRunning As Boolean = False
	Private Shared mUpdateTimer As System.Windows.Forms.Timer
	''' <summary>
	''' The scheduled time for which this program run last started an update, so each is run once.
	''' </summary>
	Private Shared mLastScheduledUpdate As Date = Date.MinValue
	Private Shared mStartUpdateDone As Boolean = False

	Private Const LASTUPDATEFORMAT As String = "dd.MM.yyyy HH:mm:ss"
	Private Shared ReadOnly FILETYPES() As String = {"database", "pdf", "image"}

	''' <summary>
	''' Turns a code set into the strings that the SQL IN lists join.
	''' </summary>
	Public Shared Function getStringArray(ByVal uCodes As HashSet(Of Integer)) As String()
		Return uCodes.Select(Function(c) c.ToString()).ToArray()
	End Function

	Public Shared Function getStringArrayForList(ByVal uCodes As List(Of Integer)) As String()
		Return uCodes.Select(Function(c) c.ToString()).ToArray()
	End Function

	''' <summary>
	''' True while a data update runs, so a second one is not started.
	''' </summary>
	Public Shared Function checkUpdateIsRunning() As Boolean
		Return mUpdateRunning
	End Function

	''' <summary>
	''' Asks the server for the vehicle registered under the licence plate. A transport failure
	''' reaches the caller as the WebException of the SOAP client.
	''' </summary>
	Public Function getVehicleData(ByVal uCountryCode As String, ByVal uLicencePlate As String) As getVehicleDataResponseType
		Return requestVehicleData(uCountryCode, uLicencePlate, Nothing)
	End Function

	''' <summary>
	''' The licence plate request of the client service, in the language of its caller.
	''' </summary>
	Public Function getVehicleDataForBRADALINService(ByVal uCountryCode As String, ByVal uLicencePlate As String, ByVal uClientLanguage As String) As getVehicleDataResponseType
		Return requestVehicleData(uCountryCode, uLicencePlate, uClientLanguage)
	End Function

	''' <summary>
	''' The VIN request of the client service: the server answers with the vehicle and its VIN data.
	''' </summary>
	Public Function GetVehicleDataForVIN(ByVal uRequest As getBradalinBasicVehicleIdentificationDataRequestType) As getVehicleDataResponseType
		Dim lRequest As New getVehicleDataRequestType
		lRequest.clientData = mSettingsManager.getClientDataForServerRequest()
		If uRequest.clientLanguage <> "" Then lRequest.clientData.clientIsoLangCode = uRequest.clientLanguage
		lRequest.vehicleKey = uRequest.vehicleKey
		Return mSettingsManager.getWebServiceAdapter().getVehicleData(lRequest)
	End Function

	Private Function requestVehicleData(ByVal uCountryCode As String, ByVal uLicencePlate As String, ByVal uClientLanguage As String) As getVehicleDataResponseType
		Dim lRequest As New getVehicleDataRequestType
		lRequest.clientData = mSettingsManager.getClientDataForServerRequest()
		If uClientLanguage <> "" Then lRequest.clientData.clientIsoLangCode = uClientLanguage
		lRequest.vehicleKey = New vehicleKeyType
		lRequest.vehicleKey.licence = New licenceType
		lRequest.vehicleKey.licence.countryCode = uCountryCode
		lRequest.vehicleKey.licence.licenceNumber = uLicencePlate
		Return mSettingsManager.getWebServiceAdapter().getVehicleData(lRequest)
	End Function

	''' <summary>
	''' Keeps what the other members use and starts the automatic update check of the stored update
	''' type. The main window calls this on each of its initialisations, so the check is restarted,
	''' never doubled.
	''' </summary>
	Public Shared Sub initialize(ByVal uSettingsManager As SettingsManager, ByVal uApplicationSettings As ApplicationSettings, ByVal uMainForm As BradalinMainForm)
		mSettingsManager = uSettingsManager
		mApplicationSettings = uApplicationSettings
		mMainForm = uMainForm
		startUpdateTimer()
	End Sub

	''' <summary>
	''' Runs the data update when the stored update type is uUpdateType (application start or
	''' application exit) and sets uUpdateStarted. The update at application start runs once per
	''' program run, although each initialisation of the main window calls this again. Every call
	''' re-reads the schedule first, so a value that is no update type (the update settings dialog
	''' passes 1) only restarts the timer.
	''' </summary>
	Public Shared Sub checkUpdateSettings(ByVal uUpdateType As String, ByRef uUpdateStarted As Boolean)
		If mSettingsManager Is Nothing Then Return
		startUpdateTimer()
		If mUpdateRunning Or Not getStoredUpdateType().Equals(uUpdateType) Then Return
		If uUpdateType = ApplicationSettings.UPDATETYPEAPPLICATIONSTART Then
			If mStartUpdateDone Then Return
			mStartUpdateDone = True
		End If
		uUpdateStarted = True
		doUpdate(mSettingsManager, True, True, False)
	End Sub

	''' <summary>
	''' Fetches the changed data files from the server and puts them into the client data folder.
	''' Returns True when every file arrived and was put in place.
	''' uShowResult: show the table of available, skipped, failed and downloaded files per type.
	''' uUseLastSuccessfulUpdateDate: ask only for the files changed since the stored lastUpdate
	''' (delta update); False, or no stored date, asks for all files (full update).
	''' uQuiet: show no message boxes; failures are then only logged and shown by the status picture.
	''' All files are written to updateDir\data (pdf and image below it) and checked against their
	''' MD5 before any of them is moved into the data folder, so a server error or a broken
	''' connection leaves the data folder as it was. A replaced file is kept as .old, a download that
	''' could not be used as .fail. PDFs held by the reader are skipped, which leaves the update
	''' incomplete. After a new database the main window loads the data again. lastUpdate (on
	''' success) and updateStatus OK/NOK are stored and the status picture is set.
	''' </summary>
	Public Shared Function doUpdate(ByVal uSettingsManager As SettingsManager, ByVal uShowResult As Boolean, ByVal uUseLastSuccessfulUpdateDate As Boolean, ByVal uQuiet As Boolean) As Boolean
		Util.writeToLog(Util.logMessageAction.ENTER, "delta=" & uUseLastSuccessfulUpdateDate)
		If mUpdateRunning Then
			If Not uQuiet Then MsgBox(My.Resources.BradalinResource.automatic_update_already_running, MsgBoxStyle.Exclamation)
			Return False
		End If

		Dim lSuccess As Boolean = False
		mUpdateRunning = True
		Try
			lSuccess = runUpdate(uSettingsManager, uShowResult, uUseLastSuccessfulUpdateDate, uQuiet)
		Finally
			mUpdateRunning = False
		End Try
		Util.writeToLog(Util.logMessageAction.LEAVE, "success=" & lSuccess)
		Return lSuccess
	End Function

	Private Shared Function runUpdate(ByVal uSettingsManager As SettingsManager, ByVal uShowResult As Boolean, ByVal uUseLastSuccessfulUpdateDate As Boolean, ByVal uQuiet As Boolean) As Boolean
		Dim lAdapter As DorsarioAdapterService = Nothing
		Dim lUpdateStart As String = Format(Now, LASTUPDATEFORMAT)
		Dim lStatusList As New Dictionary(Of String, FileTypeDownloadStatus)
		Dim lFiles As New List(Of KeyValuePair(Of DeltaUpdateFile, FileTypeDownloadStatus))

		' -- Dateiliste holen und alle Dateien ins Update-Verzeichnis laden; data/ bleibt unberührt.
		Try
			lAdapter = uSettingsManager.getWebServiceAdapter()
			Dim lUpdateDataDir As String = Path.Combine(Util.getFullDirectoryName(uSettingsManager.getSettings().clientSettings.updateDir), "data")
			Dim lDataDir As String = Util.getFullDirectoryName(uSettingsManager.getSettings().clientSettings.dataDir)

			Dim lRequest As New updateDorsarioDataRequestType
			lRequest.clientData = uSettingsManager.getClientDataForServerRequest()
			Dim lLastUpdate As Date = getLastUpdate(uSettingsManager)
			If uUseLastSuccessfulUpdateDate And lLastUpdate > Date.MinValue Then
				lRequest.lastUpdate = lLastUpdate
				lRequest.lastUpdateSpecified = True
			End If
			Util.writeToLog(Util.logMessageAction.LOG, "request files since " & If(lRequest.lastUpdateSpecified, lRequest.lastUpdate.ToString(LASTUPDATEFORMAT), "(all)"))

			Dim lResponse As updateDorsarioDataResponseType = lAdapter.updateDorsarioData(lRequest)
			If lResponse Is Nothing Then Throw New exceptions.EmptyServerResponseException("Datenaktualisierung:Server response empty")
			Util.validateServerResponse(lResponse.responseStatus, "Datenaktualisierung")
			Dim lFileList() As basicFileListType = If(lResponse.fileList, New basicFileListType() {})

			For Each lFileType As String In FILETYPES
				lStatusList.Add(lFileType, New FileTypeDownloadStatus(lFileType, lFileList.Count(Function(f) f.fileType = lFileType)))
			Next

			setProgress(0, lFileList.Length)
			For i As Integer = 0 To lFileList.Length - 1
				If lStatusList.ContainsKey(lFileList(i).fileType) Then
					lFiles.Add(New KeyValuePair(Of DeltaUpdateFile, FileTypeDownloadStatus)(downloadFile(lAdapter, lRequest.clientData, lFileList(i), lUpdateDataDir, lDataDir), lStatusList(lFileList(i).fileType)))
				Else
					Util.writeToLog(Util.logMessageAction.FAILURE, "unknown file type '" & lFileList(i).fileType & "' of '" & lFileList(i).fileName & "'")
				End If
				setProgress(i + 1, lFileList.Length)
			Next
		Catch ex As exceptions.ServerErrorException
			Util.writeToLog(Util.logMessageAction.FAILURE, "server error " & ex.getServerAction())
			If Not uQuiet Then ex.showMessage()
			Return updateFailed(uSettingsManager)
		Catch ex As exceptions.EmptyServerResponseException
			Util.writeToLog(Util.logMessageAction.FAILURE, "empty server response")
			If Not uQuiet Then Call New exceptions.ServerCommunicationException(lAdapter.Url).showMessage()
			Return updateFailed(uSettingsManager)
		Catch ex As Exception When TypeOf ex Is WebException OrElse TypeOf ex Is SoapException OrElse TypeOf ex Is InvalidOperationException
			' Transport failures, SOAP faults and answers that are no readable SOAP response.
			Util.writeToLog(Util.logMessageAction.FAILURE, ex.ToString())
			If Not uQuiet Then Call New exceptions.ServerCommunicationException(ex, lAdapter.Url, uSettingsManager.getProxyConfiguration()).showMessage()
			Return updateFailed(uSettingsManager)
		Catch ex As exceptions.BaseException
			Util.writeToLog(Util.logMessageAction.FAILURE, ex.ToString())
			If Not uQuiet Then ex.showMessage(MsgBoxStyle.Exclamation, False)
			Return updateFailed(uSettingsManager)
		Catch ex As Exception
			Util.writeToLog(Util.logMessageAction.FAILURE, ex.ToString())
			If Not uQuiet Then
				Dim lException As New exceptions.AutomaticUpdateException
				lException.MessageDetail = ex.Message
				lException.showMessage(MsgBoxStyle.Exclamation, False)
			End If
			Return updateFailed(uSettingsManager)
		End Try

		' -- Geladene Dateien in das Datenverzeichnis übernehmen.
		Dim lReaderRunning As Boolean = ProcessHandling.checkAcrobatReaderProcessIsRunning()
		Dim lDatabaseReplaced As Boolean = False
		For Each lEntry As KeyValuePair(Of DeltaUpdateFile, FileTypeDownloadStatus) In lFiles
			Dim lFile As DeltaUpdateFile = lEntry.Key
			Dim lFileType As String = lEntry.Value.getFileType()
			If lFile.hasError() Or Not lFile.isToBeCopied() Then
				lEntry.Value.increaseFail()
			ElseIf lFileType = "pdf" AndAlso File.Exists(lFile.getTargetFileName()) AndAlso (lReaderRunning OrElse Util.IsFileLockedForWriting(lFile.getTargetFileName())) Then
				Util.writeToLog(Util.logMessageAction.LOG, "skipped (in use): '" & lFile.getTargetFileName() & "'")
				lEntry.Value.increaseSkip()
			ElseIf replaceFile(lFile, uQuiet) Then
				lEntry.Value.increaseOk()
				If lFileType = "database" Then lDatabaseReplaced = True
			Else
				lEntry.Value.increaseFail()
			End If
		Next

		Dim lSuccess As Boolean = lStatusList.Values.All(Function(s) s.getFailCount() = 0 And s.getSkipCount() = 0)
		If lSuccess Then uSettingsManager.setLastUpdate(lUpdateStart)
		uSettingsManager.setUpdateStatus(If(lSuccess, DorsarioSettings.UpdateStatusType.OK, DorsarioSettings.UpdateStatusType.NOK))
		setStatusPicture(lSuccess)

		' The database is held in memory: a new file is only seen after loading it again.
		If lDatabaseReplaced AndAlso mMainForm IsNot Nothing Then mMainForm.InitialRettungsdatenblaetter(True)

		If uShowResult Then showResult(lStatusList, lSuccess)
		Return lSuccess
	End Function

	''' <summary>
	''' Fetches one file into the update folder and checks its MD5. A file with other content is
	''' kept as .fail and comes back marked as failed and not to be copied.
	''' </summary>
	Private Shared Function downloadFile(ByVal uAdapter As DorsarioAdapterService, ByVal uClientData As registeredClientDataType, ByVal uFile As basicFileListType, ByVal uUpdateDataDir As String, ByVal uDataDir As String) As DeltaUpdateFile
		' The database lies in the folder itself, PDFs and images in its pdf and image folders.
		Dim lSubDir As String = If(uFile.fileType = "database", "", uFile.fileType)
		Dim lFileName As String = Path.GetFileName(uFile.fileName)
		Dim lSource As String = Path.Combine(Path.Combine(uUpdateDataDir, lSubDir), lFileName)
		Dim lTarget As String = Path.Combine(Path.Combine(uDataDir, lSubDir), lFileName)

		Dim lRequest As New downloadDorsarioDataRequestType
		lRequest.clientData = uClientData
		lRequest.fileType = uFile.fileType
		lRequest.fileName = uFile.fileName
		Dim lResponse As downloadDorsarioDataResponseType = uAdapter.downloadDorsarioData(lRequest)
		If lResponse Is Nothing Then Throw New exceptions.EmptyServerResponseException("Dateidownload:Server response empty")
		Util.validateServerResponse(lResponse.responseStatus, "Dateidownload")

		Dim lContent() As Byte = If(lResponse.fileContent, New Byte() {})
		Directory.CreateDirectory(Path.GetDirectoryName(lSource))
		File.WriteAllBytes(lSource, lContent)
		Try
			checkMd5(lFileName, lContent, uFile.md5)
			Return New DeltaUpdateFile(lSource, lTarget, uFile.fileType)
		Catch ex As exceptions.Md5DiffersException
			Util.writeToLog(Util.logMessageAction.FAILURE, "MD5 differs: '" & lSource & "'")
			keepAsFailed(lSource, lSource & ".fail")
			Dim lFailedFile As New DeltaUpdateFile(lSource, lTarget, uFile.fileType, False)
			lFailedFile.setError(True, "MD5")
			Return lFailedFile
		End Try
	End Function

	Private Shared Sub checkMd5(ByVal uFileName As String, ByVal uContent() As Byte, ByVal uExpectedMd5 As String)
		Dim lCurrentMd5 As String
		Using lMd5 As MD5 = MD5.Create()
			lCurrentMd5 = BitConverter.ToString(lMd5.ComputeHash(uContent)).Replace("-", "").ToLower()
		End Using
		If Not lCurrentMd5.Equals(("" & uExpectedMd5).Trim().ToLower()) Then
			Throw New exceptions.Md5DiffersException(uFileName, uExpectedMd5, lCurrentMd5)
		End If
	End Sub

	''' <summary>
	''' Puts a downloaded file in place: the download is moved beside the target as .new, the
	''' existing target renamed to .old (FILE_RENAMED) and the .new renamed to the target. When a
	''' step fails, the .old gets its name back (FILE_RENAME_UNDONE) and the download is kept as
	''' .fail.
	''' </summary>
	Private Shared Function replaceFile(ByVal uFile As DeltaUpdateFile, ByVal uQuiet As Boolean) As Boolean
		Dim lTarget As String = uFile.getTargetFileName()
		Dim lNew As String = lTarget & ".new"
		Dim lOld As String = lTarget & ".old"
		Try
			If File.Exists(lNew) Then File.Delete(lNew)
			File.Move(uFile.getSourceFileName(), lNew)
			If File.Exists(lTarget) Then
				Try
					If File.Exists(lOld) Then File.Delete(lOld)
					File.Move(lTarget, lOld)
				Catch ex As Exception
					Throw New exceptions.ExistingFileRenamingException(lTarget)
				End Try
				uFile.setStatus(FileStatus.FILE_RENAMED)
			End If
			File.Move(lNew, lTarget)
			Return True
		Catch ex As Exception
			Util.writeToLog(Util.logMessageAction.FAILURE, "'" & lTarget & "' not replaced: " & ex.Message)
			uFile.setError(True, ex.Message)
			If uFile.getStatus() = FileStatus.FILE_RENAMED Then
				Try
					If Not File.Exists(lTarget) Then File.Move(lOld, lTarget)
					uFile.setStatus(FileStatus.FILE_RENAME_UNDONE)
				Catch exUndo As Exception
					Util.writeToLog(Util.logMessageAction.FAILURE, "'" & lOld & "' not renamed back: " & exUndo.Message)
				End Try
			End If
			If File.Exists(lNew) Then
				keepAsFailed(lNew, lTarget & ".fail")
			Else
				keepAsFailed(uFile.getSourceFileName(), uFile.getSourceFileName() & ".fail")
			End If
			If Not uQuiet AndAlso TypeOf ex Is exceptions.ExistingFileRenamingException Then
				CType(ex, exceptions.ExistingFileRenamingException).showMessage(MsgBoxStyle.Exclamation, False)
			End If
			Return False
		End Try
	End Function

	''' <summary>
	''' Renames a download that could not be used to uFailName, replacing an older one.
	''' </summary>
	Private Shared Sub keepAsFailed(ByVal uFile As String, ByVal uFailName As String)
		Try
			If Not File.Exists(uFile) Then Return
			If File.Exists(uFailName) Then File.Delete(uFailName)
			File.Move(uFile, uFailName)
		Catch ex As Exception
			Util.writeToLog(Util.logMessageAction.FAILURE, "'" & uFile & "' not renamed to '" & uFailName & "': " & ex.Message)
		End Try
	End Sub

	Private Shared Function updateFailed(ByVal uSettingsManager As SettingsManager) As Boolean
		uSettingsManager.setUpdateStatus(DorsarioSettings.UpdateStatusType.NOK)
		setStatusPicture(False)
		Return False
	End Function

	''' <summary>
	''' The stored lastUpdate, or Date.MinValue when there is none or it cannot be read.
	''' </summary>
	Private Shared Function getLastUpdate(ByVal uSettingsManager As SettingsManager) As Date
		Try
			Return uSettingsManager.getLastUpdateDate(LASTUPDATEFORMAT)
		Catch ex As Exception
			Return Date.MinValue
		End Try
	End Function

	''' <summary>
	''' Shows uDone of uTotal files on the main window's progress bar and counter.
	''' </summary>
	Private Shared Sub setProgress(ByVal uDone As Integer, ByVal uTotal As Integer)
		If mMainForm Is Nothing OrElse mMainForm.IsDisposed Then Return
		mMainForm.UpdateProgressBarNeu.Maximum = Math.Max(uTotal, 1)
		mMainForm.UpdateProgressBarNeu.Value = uDone
		mMainForm.textDownloadStatus.Text = uDone & " / " & uTotal
		' The update runs on the window's thread, so the controls are painted here.
		mMainForm.UpdateProgressBarNeu.Refresh()
		mMainForm.textDownloadStatus.Refresh()
	End Sub

	Private Shared Sub setStatusPicture(ByVal uOk As Boolean)
		If mMainForm Is Nothing OrElse mMainForm.IsDisposed Then Return
		mMainForm.UpdatePictureBox2.BackgroundImage = If(uOk, My.Resources.Resources.OK, My.Resources.Resources.NOK)
	End Sub

	''' <summary>
	''' Shows the counts per file type in FormUpdateResult, in its column order: type, available,
	''' skipped, failed, downloaded.
	''' </summary>
	Private Shared Sub showResult(ByVal uStatusList As Dictionary(Of String, FileTypeDownloadStatus), ByVal uDownloadOK As Boolean)
		Dim lTable As New DataTable
		lTable.Columns.Add("type", GetType(String))
		lTable.Columns.Add("available", GetType(Integer))
		lTable.Columns.Add("skipped", GetType(Integer))
		lTable.Columns.Add("failed", GetType(Integer))
		lTable.Columns.Add("downloaded", GetType(Integer))
		For Each lFileType As String In FILETYPES
			Dim lStatus As FileTypeDownloadStatus = uStatusList(lFileType)
			lTable.Rows.Add(lStatus.getFileType(), lStatus.getFileCount(), lStatus.getSkipCount(), lStatus.getFailCount(), lStatus.getOkCount())
		Next
		Using lForm As New FormUpdateResult(lTable, uDownloadOK)
			lForm.ShowDialog()
		End Using
	End Sub

	Private Shared Function getStoredUpdateType() As String
		Return ("" & mSettingsManager.getSettings().clientSettings.updateType).Trim().ToLower()
	End Function

	''' <summary>
	''' Starts the timer that looks for a due update when the stored update type is daily or weekly,
	''' and stops it for the other types.
	''' </summary>
	Private Shared Sub startUpdateTimer()
		If mUpdateTimer Is Nothing Then
			mUpdateTimer = New System.Windows.Forms.Timer
			AddHandler mUpdateTimer.Tick, AddressOf updateTimer_Tick
		End If
		mUpdateTimer.Stop()
		Dim lUpdateType As String = getStoredUpdateType()
		If lUpdateType = ApplicationSettings.UPDATETYPEDAILY Or lUpdateType = ApplicationSettings.UPDATETYPEWEEKLY Then
			mUpdateTimer.Interval = CInt(mApplicationSettings.getTimerInterval())
			mUpdateTimer.Start()
			Util.writeToLog(Util.logMessageAction.LOG, "update timer started (" & lUpdateType & ", last due " & getLastScheduledUpdate(Now).ToString(LASTUPDATEFORMAT) & ")")
		End If
	End Sub

	''' <summary>
	''' Runs the update once for the latest scheduled time that has passed, unless an update has
	''' been stored (lastUpdate) since then or this program run already started one for it.
	''' </summary>
	Private Shared Sub updateTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
		If mUpdateRunning Then Return
		Dim lDue As Date = getLastScheduledUpdate(Now)
		If lDue <= mLastScheduledUpdate OrElse getLastUpdate(mSettingsManager) >= lDue Then Return
		mLastScheduledUpdate = lDue
		Util.writeToLog(Util.logMessageAction.LOG, "scheduled update " & lDue.ToString(LASTUPDATEFORMAT))
		doUpdate(mSettingsManager, True, True, False)
	End Sub

	''' <summary>
	''' The latest time at or before uNow that the stored schedule names: updateTime (HH:mm) today
	''' or yesterday for daily, on the last updateWeekday (1 Monday to 7 Sunday, as the settings
	''' dialog stores it) for weekly; Date.MinValue for the other types. An unreadable time counts
	''' as 09:00 and an unreadable weekday as Monday, like the dialog's defaults.
	''' </summary>
	Private Shared Function getLastScheduledUpdate(ByVal uNow As Date) As Date
		Dim lUpdateTime As Date
		Dim lWeekday As Integer
		If Not Date.TryParseExact(("" & mSettingsManager.getSettings().clientSettings.updateTime).Trim(), "HH:mm", CultureInfo.InvariantCulture, DateTimeStyles.None, lUpdateTime) Then
			lUpdateTime = New Date(1, 1, 1, 9, 0, 0)
		End If
		Dim lDue As Date = uNow.Date.Add(lUpdateTime.TimeOfDay)

		Select Case getStoredUpdateType()
			Case ApplicationSettings.UPDATETYPEDAILY
				If lDue > uNow Then lDue = lDue.AddDays(-1)
			Case ApplicationSettings.UPDATETYPEWEEKLY
				If Not Integer.TryParse(("" & mSettingsManager.getSettings().clientSettings.updateWeekday).Trim(), lWeekday) OrElse lWeekday < 1 OrElse lWeekday > 7 Then lWeekday = 1
				' DayOfWeek counts from Sunday = 0, the setting from Monday = 1: 7 Mod 7 is Sunday.
				lDue = lDue.AddDays(-((CInt(uNow.DayOfWeek) - lWeekday Mod 7 + 7) Mod 7))
				If lDue > uNow Then lDue = lDue.AddDays(-7)
			Case Else
				Return Date.MinValue
		End Select
		Return lDue
	End Function
End Class
End Namespace
