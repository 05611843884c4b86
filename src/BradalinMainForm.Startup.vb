' Startup and vehicle search for the main window. The Load handler ends a second instance and
' initialises settings-dependent controls while the window is hidden. It also shows an update
' reminder from the last update date, deletes the current user's merged PDFs, starts the local
' client service, runs a requested automated update and checks license expiry. SuchbaumAuswahl
' walks the search levels from manufacturer downwards and then queries the zuordnung table into
' mDorsarioDataList through the shared mClientDatabase. A re-entry flag makes that cascade ignore
' nested calls.
Imports dorsario.Database
Imports dorsario.utility
Imports System.Web.Services
Imports dorsario.clientservices
Imports System.Data.SQLite
Imports dorsario.Entities
Imports dorsario.exceptions

Partial Public Class BradalinMainForm
    Inherits System.Windows.Forms.Form
    Implements System.Windows.Forms.IMessageFilter

    ''' <summary>
    ''' Shared by all instances of the form and used here for every SQL read and for the localized
    ''' service error text; it is not assigned in this part of the class.
    ''' </summary>
    Private Shared mClientDatabase As ClientDatabase

#Disable Warning BC42105 ' Die Funktion kann nicht zu allen Codepfaden einen Wert zurückgeben.
#Disable Warning BC42105 ' Die Funktion kann nicht zu allen Codepfaden einen Wert zurückgeben.
#Disable Warning BC42105 ' Die Funktion kann nicht zu allen Codepfaden einen Wert zurückgeben.

#Disable Warning BC42105 ' Die Funktion kann nicht zu allen Codepfaden einen Wert zurückgeben.

    ''' <summary>
    ''' Pairs with RemoveMessageFilter: while the form is registered as a message filter it shows
    ''' the wait cursor, so both must be called together or the cursor stays busy.
    ''' </summary>
    Public Sub AddMessageFilter()
        Cursor = Cursors.WaitCursor
        Application.AddMessageFilter(Me)
    End Sub


    ''' <summary>
    ''' Undoes AddMessageFilter and restores the default cursor.
    ''' </summary>
    Public Sub RemoveMessageFilter()
        Application.RemoveMessageFilter(Me)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs the whole startup sequence while the form is hidden; any failure inside the main Try
    ''' shows a critical message and asks the application to exit.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Util.writeToLog(utility.Util.logMessageAction.ENTER, "")

        ' Registered first, so the client service started further down is stopped however the
        ' application ends.
        AddHandler Application.ApplicationExit, AddressOf StopClientServiceOnExit

        Dim activationData As activateApplicationResponseType = Nothing

        'clientdatabase resource
        Dim serviceStatusMessage As String = ""
        'set global setting for check service
        Dim globalPort As Integer = 8081
        ' Filled only when the client service fails to start, from a localized text in the client
        ' database.
        Dim serviceErrorMessage As String = ""
        'server system
        Dim serverService As Boolean = False



        Dim formUpdateDates As New FormDeltaUpdateConfirmation

        ' A second start disposes this form and exits without initializing anything.
        If isAlreadyStarted() Then
            Me.Dispose()
            Application.Exit()
        Else

            If mApplicationStartup Then
                Util.writeToLog(utility.Util.logMessageAction.STARTUP, "")

            End If

            ' ApplicationInitializationException brings its own message; every other exception is
            ' shown as a generic unknown error. Both end the application.
            Try

                ' The form stays hidden while it initializes and is shown once the settings are read.
                Me.Hide()

                'publish main form
                mDorsarioMainForm = Me

                'from Startup Application Object:
                InitialRettungsdatenblaetter(True)


                setMinimumPanelSize()


                enableDisableRightDependendItems(mSettingsManager)

                ' Read before the date check so the Catch below can tell a missing registration
                ' apart from a missing or unreadable update date.
                activationData = mSettingsManager.getClientActivationData()

                ' Any failure reading or parsing the last update date lands in the Catch, which
                ' either asks for registration or shows the confirmation with label 00 and no exit
                ' button.
                Try
                    'Show Information about registration scoping time limit
                    Dim settingsLastUpdate As Date = mSettingsManager.getLastUpdateDate("dd.MM.yyyy HH:mm:ss").Date
                    ' Only the date part counts. Example: a last update 30 days ago is older than
                    ' 21 but not 42 days, so label 01 is shown with the exit button enabled. At 50
                    ' days label 02 is shown with the exit button disabled. Under 21 days nothing
                    ' is shown.
                    If settingsLastUpdate < Date.Now.AddDays(-42) Then
                        FormDeltaUpdateConfirmation.labeldeltaconfirmation00.Visible = False
                        FormDeltaUpdateConfirmation.labeldeltaconfirmation01.Visible = False
                        FormDeltaUpdateConfirmation.labeldeltaconfirmation02.Visible = True
                        FormDeltaUpdateConfirmation.btOnExit.Enabled = False
                        FormDeltaUpdateConfirmation.ShowDialog()
                    ElseIf settingsLastUpdate < Date.Now.AddDays(-21) Then
                        FormDeltaUpdateConfirmation.labeldeltaconfirmation00.Visible = False
                        FormDeltaUpdateConfirmation.labeldeltaconfirmation01.Visible = True
                        FormDeltaUpdateConfirmation.labeldeltaconfirmation02.Visible = False
                        FormDeltaUpdateConfirmation.btOnExit.Enabled = True
                        FormDeltaUpdateConfirmation.ShowDialog()
                    End If
                Catch ex As Exception
                    If activationData Is Nothing Then
                        MsgBox("Bitte registrieren Sie die Anwendung mithilfe der Ihnen zugesandten" & vbNewLine & "Kundennummer und Registrierungsschlüssel im Menuepunkt ""Einstellungen""", MsgBoxStyle.Exclamation, "Registrierung fehlt")
                    Else
                        FormDeltaUpdateConfirmation.labeldeltaconfirmation00.Visible = True
                        FormDeltaUpdateConfirmation.labeldeltaconfirmation01.Visible = False
                        FormDeltaUpdateConfirmation.labeldeltaconfirmation02.Visible = False
                        FormDeltaUpdateConfirmation.btOnExit.Enabled = False
                        FormDeltaUpdateConfirmation.ShowDialog()
                    End If
                End Try


                WindowState = FormWindowState.Normal 'this keeps the form visible - insert form initialisation before or even clientdatabasequery could start during loading form
                ' The local HSN/TSN search menu item is hidden when the configured server address
                ' contains this host name, compared in lower case.
                Me.menuLocalHsnTsnSearch.Visible = Not mSettingsManager.getSettings().clientSettings.serverDorsario.ToLower.Contains("service.vendor.example")


                setAvailableApplicationLanguages()

                ' Registers the controls of the form and of menuMain with the settings manager
                ' under the form's name.
                mSettingsManager.addControlsToControlList(mDorsarioMainForm.Name, mDorsarioMainForm.Controls)
                mSettingsManager.addControlsToControlList(mDorsarioMainForm.Name, mDorsarioMainForm.menuMain.Controls)

                Me.Show()

                ' Scaling is applied only when eAppScaleStatus is not already set.
                If Not eAppScaleStatus Then
                    scaleAppWindows(mSettingsManager.getScaleFactor())
                End If

                'initialize installationType - not at startup-time when createMasterDat runs
                If String.IsNullOrEmpty(mSettingsManager.getSettings.clientSettings.installationType.ToString()) Then
                    mSettingsManager.setInstallationType(mSettingsManager.getInstallationType())
                End If

                'Initialize Delete Dialog set Default Minimum values
                If String.IsNullOrEmpty(mSettingsManager.getSettings.clientSettings.minDaysToDelete) Then
                    'Initialize Delete Dialog for MergedPdf
                    Dim folderPath As String = IO.Path.Combine(mSettingsManager.getSettings.clientSettings.dataDir, "MergedPdf")
                    If IO.Directory.Exists(folderPath) Then
                        Dim pdfFiles As String() = IO.Directory.GetFiles(folderPath)
                        Dim pdfFile As String
                        For Each pdfFile In pdfFiles
                            Dim pdfFileName As String = IO.Path.GetFileNameWithoutExtension(pdfFile)
                            ' Ownership is decided only by the file name containing the current
                            ' user name.
                            If pdfFileName.Contains(System.Windows.Forms.SystemInformation.UserName) Then
                                System.IO.File.Delete(pdfFile)
                            End If
                        Next

                    End If
                Else
                    'Initialize minimum save date for MergedPdf

                    Dim folderPath As String = IO.Path.Combine(mSettingsManager.getSettings.clientSettings.dataDir, "MergedPdf")
                    ' The string is negated below and converted to a number. For example, "7"
                    ' deletes files last written before midnight seven days ago. A value that is
                    ' not numeric throws into the general Catch, which ends the application.
                    Dim minimumSaveTimeSpan As String = mSettingsManager.getSettings.clientSettings.minDaysToDelete
                    If IO.Directory.Exists(folderPath) Then
                        Dim pdfFiles As String() = IO.Directory.GetFiles(folderPath)
                        Dim pdfFile As String
                        For Each pdfFile In pdfFiles
                            Dim fileInfo As New IO.FileInfo(pdfFile)
                            Dim pdfFileName As String = IO.Path.GetFileNameWithoutExtension(pdfFile)
                            'Only delete documents of current user
                            If pdfFileName.Contains(System.Windows.Forms.SystemInformation.UserName) And fileInfo.LastWriteTime < Today.AddDays(-minimumSaveTimeSpan) Then
                                fileInfo.Delete()
                            End If
                        Next

                    End If

                End If

                'Initialize BradalinClientService
                If String.IsNullOrEmpty(mSettingsManager.getGlobalSetting.port) Or String.IsNullOrEmpty(mSettingsManager.getGlobalSetting.enabled) Then
                    mSettingsManager.setGlobalSettings(globalPort, serverService)
                End If


                ' The stored enabled value is converted to Boolean here; the service is started
                ' only when it reads true.
                If mSettingsManager.getGlobalSetting.enabled Then

                    Try

                        BradalinClientServiceHost.startService()


                    Catch ex As Exception

                        ' The message language defaults to "de". Otherwise it is the first part of
                        ' the selected culture, so "en-US" gives "en".
                        Dim serviceErrorCode As String = "de"
                        If menuCbApplicationLanguage.SelectedIndex > -1 Then

                            Dim currentLanguage As BradalinCultureInfo = CType((menuCbApplicationLanguage.Items(menuCbApplicationLanguage.SelectedIndex)), BradalinCultureInfo)
                            serviceErrorCode = currentLanguage.getCultureString.Split("-"c)(0)

                        End If


                        serviceErrorMessage = mClientDatabase.getServiceErrorMessage(serviceErrorCode)

                        serviceErrorMessage = serviceErrorMessage.Replace("<URL>", "http://localhost:" & mSettingsManager.getGlobalSetting.port.ToString & "/BradalinClientServices")

                        Dim retValShowConfiguration As DialogResult

                        retValShowConfiguration = CType(MsgBox(serviceErrorMessage, MsgBoxStyle.YesNo), DialogResult)

                        ' Answering Yes disables the service permanently. The port is written as
                        ' the default 8081, not the stored port.
                        If retValShowConfiguration = DialogResult.Yes Then
                            serverService = False
                            mSettingsManager.setGlobalSettings(globalPort, serverService)
                        End If


                    End Try

                End If


            Catch ex As ApplicationInitializationException

                '(connection closing)
                ex.showMessage(MsgBoxStyle.Critical, True)
                Application.Exit()

            Catch ex As Exception

                Dim humanEx As New UnknownExceptionApplicationExit
                humanEx.showMessage(MsgBoxStyle.Critical, True)
                Application.Exit()

            End Try
            ' A VB string comparison with Nothing also matches an empty string, so this runs only
            ' for a non-empty update request.
            If Not appStart.AppMgr.AutomatedDataUpdate = Nothing Then
                ShowOrHideAutoUpdateScreen()
            End If
            ' Runs after the update so a fresh update can refresh the stored activation data
            ' first.
            CheckLicenseValidity()

        End If
        Util.writeToLog(utility.Util.logMessageAction.LEAVE, "")
    End Sub


    ''' <summary>
    ''' Only the value "NOW", in any letter case, starts the update at once.
    ''' </summary>
    Private Sub ShowOrHideAutoUpdateScreen()
        If Not appStart.AppMgr.AutomatedDataUpdate = Nothing Then
            If appStart.AppMgr.AutomatedDataUpdate.ToUpper() = "NOW" Then
                DoUpdateProcess()
            End If
        End If
    End Sub


    Public Sub DoUpdateProcess()
        Try
            ' On success the time is stored in the same "dd.MM.yyyy HH:mm:ss" format that the Load
            ' handler parses for the 21 and 42 day reminders. The request is then cleared so it
            ' does not run again.
            If TimerSettings.doUpdate(mSettingsManager, True, True, False) Then


                mSettingsManager.setLastUpdate(Format(Now, "dd.MM.yyyy HH:mm:ss"))
                appStart.AppMgr.AutomatedDataUpdate = Nothing
                updateDatCustomerOptionalValues()
            Else
                ' A failed update brings the window back.
                Me.Show()
            End If
        Catch ex As Exception
            ' Shown as a failed update is: with a message, and the window comes back.
            Dim uke As New exceptions.UnknownException(ex.GetBaseException.StackTrace)
            uke.showMessage(MsgBoxStyle.Exclamation, False)
            Me.Show()
        End Try


    End Sub

    ''' <summary>
    ''' Asks for a new registration when the stored registration of this installation or of the
    ''' customer has ended, and ends the program. Without a registration the start has
    ''' already shown its hint.
    ''' </summary>
    Private Sub CheckLicenseValidity()
        ' Activation data is read again from the settings so values written by an update at
        ' startup are used.
        Dim activationData As activateApplicationResponseType = mSettingsManager.getClientActivationData()
        If activationData Is Nothing Then
            Exit Sub
        End If
        ' A date counts as expired only when its Specified flag is set and it is before today, so
        ' a validUntil of today still passes. Either the installation or the customer date is
        ' enough to trigger the popup.
        If (activationData.clientInstallationData IsNot Nothing AndAlso activationData.clientInstallationData.validUntilSpecified AndAlso activationData.clientInstallationData.validUntil < Date.Today) _
            Or (activationData.datCustomer IsNot Nothing AndAlso activationData.datCustomer.validUntilSpecified AndAlso activationData.datCustomer.validUntil < Date.Today) Then
            FormReregistrationPopUp.ShowDialog()
            ' Closing the popup any other way than by its OK ends the program as well. The check
            ' runs while the window loads, when Mono does not end the program by Application.Exit.
            Environment.Exit(0)
        End If
    End Sub


    ''' <summary>
    ''' Requires activation data with a datCustomer entry; without one the call throws, and in
    ''' DoUpdateProcess that is shown as an unknown error.
    ''' </summary>
    Public Sub updateDatCustomerOptionalValues()
        Dim activationData As activateApplicationResponseType
        activationData = mSettingsManager.getClientActivationData()

        activationData.datCustomer.lastUpdate = Format(System.DateTime.Now, "dd.MM.yyyy HH:mm:ss")
        ' The Specified flag marks lastUpdate as set, so the stored value is kept when the data is
        ' written back.
        activationData.datCustomer.lastUpdateSpecified = True
        mSettingsManager.addOrReplaceClientInstallationData(activationData, String.Empty, String.Empty)

    End Sub

    ''' <summary>
    ''' Hooks the last control handlers, puts the focus on the manufacturer box and then calls
    ''' avoidMousePointer.
    ''' </summary>
    Public Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Util.writeToLog(utility.Util.logMessageAction.ENTER, "")
        SetLastControlHandlers()

        cbHersteller.Focus()

        avoidMousePointer()
        Util.writeToLog(utility.Util.logMessageAction.LEAVE, "")
    End Sub

    ''' <summary>
    ''' Always clears the list first. It refills the list only when both manufacturer and main type
    ''' are chosen, or an HSN/TSN lookup is active. Each result row becomes a dorsarioData built
    ''' from fzaCode, hstCode and lfnr.
    ''' </summary>
    Private Sub fillDorsarioDataList()
        Util.writeToLog(utility.Util.logMessageAction.ENTER, "SuchbaumHaupttypComboBox.SelectedIndex=" & cbHaupttyp.SelectedIndex)
        mDorsarioDataList.Clear()

        If (cbHersteller.SelectedIndex > -1 And cbHaupttyp.SelectedIndex > -1) Or mHsnTsn IsNot Nothing Then

            Dim rowCount As Integer = 0
            Dim dr(rowCount - 1) As Object

            Dim sql As String = ""
            Dim row
#Disable Warning BC42105 ' Die Funktion kann nicht zu allen Codepfaden einen Wert zurückgeben.
            Dim dataTable As DataTable
#Disable Warning BC42105 ' Die Funktion kann nicht zu allen Codepfaden einen Wert zurückgeben.


            ' Without HSN/TSN the query is narrowed by every equipment box that has a selection.
            ' With HSN/TSN it uses the chosen manufacturer and main type, or falls back to the
            ' filter lists.
            If mHsnTsn Is Nothing Then
                sql = "select distinct fzaCode, hstCode, lfnr " _
                         & "from zuordnung z where " _
                         & "z.hstCode=" & CType(cbHersteller.Items.Item(cbHersteller.SelectedIndex), Hersteller).getHstCode() _
                         & " and z.fzaCode=" & CType(cbHaupttyp.Items.Item(cbHaupttyp.SelectedIndex), Haupttyp).getFzaCode()

                If (mHtFilterList Is Nothing) Or cbHaupttyp.SelectedIndex > -1 Then
                    sql &= " and z.htCode=" & CType(cbHaupttyp.Items.Item(cbHaupttyp.SelectedIndex), Haupttyp).getHtCode()
                Else
                    sql &= getHtFilter("and", "z.")
                End If


                sql &= getUtFilter("and", "z.")

                If cbMotorAv.SelectedIndex > -1 Then
                    sql &= " and z.motorAvCode=" & CType(cbMotorAv.Items.Item(cbMotorAv.SelectedIndex), Ausstattung).getAvCode()
                End If

                If cbKarosserieAv.SelectedIndex > -1 Then
                    sql &= " and z.karosserieAvCode=" & CType(cbKarosserieAv.Items.Item(cbKarosserieAv.SelectedIndex), Ausstattung).getAvCode()
                End If

                If cbSonstigeAv1.SelectedIndex > -1 Then
                    sql &= " and z.sonstigeAv1Code=" & CType(cbSonstigeAv1.Items.Item(cbSonstigeAv1.SelectedIndex), Ausstattung).getAvCode()
                End If

                If cbSonstigeAv2.SelectedIndex > -1 Then
                    sql &= " and z.sonstigeAv2Code=" & CType(cbSonstigeAv2.Items.Item(cbSonstigeAv2.SelectedIndex), Ausstattung).getAvCode()
                End If

                'add AvFilters
                sql &= getAvFilterSql(3)

            Else
                sql = "select distinct fzaCode, hstCode, lfnr from zuordnung z where "

                If cbHersteller.SelectedIndex > -1 Then
                    sql &= " z.hstCode=" & CType(cbHersteller.Items.Item(cbHersteller.SelectedIndex), Hersteller).getHstCode()
                Else
                    ' For filter codes 5 and 12 this appends " z.hstCode in (5, 12)".
                    sql &= " z.hstCode in (" & String.Join(", ", TimerSettings.getStringArray(mHstFilterList)) & ")"
                End If

                If cbHaupttyp.SelectedIndex > -1 Then

                    sql &= " and z.htCode=" & CType(cbHaupttyp.Items.Item(cbHaupttyp.SelectedIndex), Haupttyp).getHtCode()
                    sql &= " and z.fzaCode=" & CType(cbHaupttyp.Items.Item(cbHaupttyp.SelectedIndex), Haupttyp).getFzaCode()
                Else
                    sql &= getHtFilter("and", "z.")
                End If

                'add AvFilters
                sql &= getAvFilterSql(3)
            End If


            dataTable = mClientDatabase.dbReadDataTable(sql)

            For Each row In dataTable.Rows()
                mDorsarioDataList.Add(New dorsarioData(row(0), row(1), row(2)))
            Next
        End If

        Util.writeToLog(utility.Util.logMessageAction.LEAVE, "")
    End Sub

    ''' <summary>
    ''' Used for HSN/TSN lookups, where only a single matching vehicle is accepted.
    ''' </summary>
    Private Sub fillDorsarioDataListForHsnTsn()
        Dim sql As String = ""

        ' Tries avDisabled values 0 to 3 in rising order and keeps only the first query that
        ' yields exactly one row. If no pass yields exactly one row, mDorsarioDataList stays as it was.
        For avDisabled = 0 To 3
            ' The query is rebuilt on each pass; only the argument to getAvFilterSql changes.
            sql = "select distinct fzaCode, hstCode, lfnr from zuordnung z where z.hstCode in (" & String.Join(", ", TimerSettings.getStringArray(mHstFilterList)) & ")"
            sql &= getHtFilter("and", "z.")

            sql &= getAvFilterSql(avDisabled)

            Dim dataTable = mClientDatabase.dbReadDataTable(sql)

            If dataTable.Rows.Count = 1 Then


                For Each row In dataTable.Rows()
                    ' A new list replaces the old one, so earlier entries are dropped only when a
                    ' unique result is found.
                    mDorsarioDataList = New List(Of dorsarioData)
                    mDorsarioDataList.Add(New dorsarioData(row(0), row(1), row(2)))
                    'exit loop after first found result with less disabled Avs
                Next
                Exit For
            End If

        Next

    End Sub

    ''' <summary>
    ''' Has no declared return type, so it returns a boxed Boolean: True only when both manufacturer
    ''' and main type are selected.
    ''' </summary>
    Private Function SuchbaumAuswahlIsCompleteForVehiclePictures()
        If (cbHersteller.SelectedIndex > -1 And cbHaupttyp.SelectedIndex > -1) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Each argument equal to sbaNoChange leaves its level untouched. The others are applied from
    ''' manufacturer down to the second other-equipment level, so a higher level is set before the
    ''' levels that depend on it.
    ''' </summary>
    Private Sub SuchbaumAuswahl(fza As Object, hersteller As Object, haupttyp As Object, motor As Object, karosserie As Object, sonstigeAusstattung1 As Object, sonstigeAusstattung2 As Object, Optional supressAutoOpen As Boolean = False)
        utility.Util.writeToLog(Util.logMessageAction.ENTER, "[fza/hst/ht/motAv/karAv/sAv1/sAv2]=[" & fza & "/" & hersteller & "/" & haupttyp & "/" & motor & "/" & karosserie & "/" & sonstigeAusstattung1 & "/" & sonstigeAusstattung2 & "]")
        ' A call made while a cascade is already running, for example from a selection event
        ' raised inside it, is dropped without any work.
        If Not SuchbaumAuswahlSemaphor Then
            SuchbaumAuswahlSemaphor = True

            Try

                If hersteller <> sbaNoChange Then SuchbaumAuswahlHersteller(hersteller, False, Nothing)

                If haupttyp <> sbaNoChange Then SuchbaumAuswahlHaupttyp(hersteller, haupttyp, False, Nothing)

                If motor <> sbaNoChange Then SuchbaumAuswahlMotor(hersteller, haupttyp, motor, False)

                If karosserie <> sbaNoChange Then SuchbaumAuswahlKarosserie(hersteller, haupttyp, motor, karosserie, False)

                If sonstigeAusstattung1 <> sbaNoChange Then SuchbaumAuswahlSonstigeAusstattung1(hersteller, haupttyp, motor, karosserie, sonstigeAusstattung1, False)


                If sonstigeAusstattung2 <> sbaNoChange Then SuchbaumAuswahlSonstigeAusstattung2(hersteller, haupttyp, motor, karosserie, sonstigeAusstattung1, sonstigeAusstattung2, False)

                ' The legal notices are reloaded only when the manufacturer was part of this call
                ' and one is selected.
                If hersteller <> sbaNoChange And cbHersteller.SelectedIndex > -1 Then
                    fillLegalNoticeList(CType(cbHersteller.Items.Item(cbHersteller.SelectedIndex), Hersteller).getHstCode())
                End If

                ' A result that is not unique is expected here and is only logged. Other
                ' exceptions leave the cascade after the flag is reset.
                Try
                    fillDorsarioDataList()
                Catch ex As ResultUniqueException
                    'Do Nothing because it is an expected exception for not unique result
                    utility.Util.writeToLog(Util.logMessageAction.LOG, "expected exception for not unique result")

                End Try

            Catch ex As MissingLegalNoticeException

                ex.showMessage()

            Catch ex As MissingRescueCardException

                ' The missing rescue card is reported only when the last equipment level has
                ' entries.
                If cbSonstigeAv2.Items.Count > 0 Then
                    ex.showMessage()
                End If

            Finally
                ' Released on every path, also an unexpected exception, so later selections are
                ' not ignored.
                SuchbaumAuswahlSemaphor = False
            End Try

            ' Logged only for calls that were not dropped.
            Util.writeToLog(Util.logMessageAction.LEAVE, "")
        End If

    End Sub

    ''' <summary>
    ''' sbaCleanAndLock empties and disables the manufacturer box, and sbaIncludeAll reloads it. Any
    ''' other value leaves the box unchanged.
    ''' </summary>
    Private Sub SuchbaumAuswahlHersteller(hersteller As Object, Optional supressAutoOpen As Boolean = False, Optional avFilterList As AvList = Nothing)

        utility.Util.writeToLog(Util.logMessageAction.ENTER, "[hst]=[" & hersteller & "]")

        ' In an HSN/TSN lookup the manufacturer filter is built first when no main type filter
        ' exists yet.
        If mHsnTsn IsNot Nothing Then
            If mHtFilterList Is Nothing Then
                fillHstFilter()
            End If


        End If

        Dim sql As String
        Dim dataTable As DataTable
        Dim row

        If hersteller = sbaCleanAndLock Then
            cbHersteller.Enabled = False
            cbHersteller.Items.Clear()
        ElseIf hersteller = sbaIncludeAll Then
            cbHersteller.Enabled = True
            cbHersteller.Items.Clear()

            sql = ""
            ' For each manufacturer code, the subquery picks the name in the language with the
            ' lowest langOrder.
            sql = "select distinct b1.codewert  ," _
                    & " (select b2.text from benennung b2, language where " _
                    & "b2.Codewert=b1.Codewert and b2.benennungsKlasse=b1.benennungsKlasse" _
                    & " and b2.langIsoCodeID=language.ID order by language.langOrder limit 1)" _
                    & " from benennung b1"


            ' Without HSN/TSN only manufacturers that appear in zuordnung are listed. Otherwise
            ' the list comes from the combo's selection or from mHstFilterList.
            If mHsnTsn Is Nothing Then
                sql &= " where b1.Codewert in (select distinct hstCode from zuordnung)"
            Else
                If cbHersteller.SelectedIndex > -1 Then
                    sql &= " where b1.Codewert = " & CType(cbHersteller.Items.Item(cbHersteller.SelectedIndex), Hersteller).getHstCode()
                Else
                    sql &= " where b1.Codewert in (" & String.Join(", ", TimerSettings.getStringArray(mHstFilterList)) & ")"
                End If

            End If

            ' Rows are sorted by lower-cased text, so letter case does not affect the order.
            sql &= "  and b1.benennungsKlasse=" & ClientDatabase.benennungsklasseHst & " order by lower(b1.text)"

            dataTable = New DataTable()

            dataTable = mClientDatabase.dbReadDataTable(sql)

            For Each row In dataTable.Rows()
                cbHersteller.Items.Add(New Hersteller(row(0), row(1)))
            Next

            setDropDownWidth(cbHersteller, 0)
            ' --------------------------- set automatic drop down layer
            If dataTable.Rows.Count > 1 Then
                ' A pending lost focus consumes this one auto-open and resets the flag.
                If gFormFocusLost Then
                    gFormFocusLost = False
                Else

                    ' The list opens only when auto-open is not suppressed, is switched on, no
                    ' vehicle data is loading and the user is not navigating by keyboard. During
                    ' startup the box only gets the focus.
                    If Not supressAutoOpen And gAutoOpenListbox = True And Not GetVehicleDataSemaphor And Not cbNavigationByKey Then
                        If Not mApplicationStartup Then
                            cbHersteller.DroppedDown = True
                        End If
                        cbHersteller.Focus()
                    End If
                End If

            ElseIf dataTable.Rows.Count = 1 Then
                cbHersteller.SelectedIndex = 0

            Else
                cbHersteller.Enabled = False

            End If
        End If

        utility.Util.writeToLog(Util.logMessageAction.LEAVE, "")
    End Sub

    ''' <summary>
    ''' Runs when the application exits: stops the client service so its port is released.
    ''' </summary>
    Private Sub StopClientServiceOnExit(ByVal sender As Object, ByVal e As EventArgs)
        clientservices.BradalinClientServiceHost.stopService()
    End Sub

End Class
