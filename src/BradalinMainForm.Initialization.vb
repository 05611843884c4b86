' Sets up the main form at startup and can lock it against user input.
' InitialRettungsdatenblaetter resets tooltips and defaults, then calls init in a loop. The loop
' turns each known startup exception into a message and either re-selects the client database or
' asks the user whether to retry. Once init succeeds, it builds the view order, loads the data
' language list from the client database and shows the data update status. WndProc collapses and
' restores the form height on one window message, and PreFilterMessage, while installed, discards
' clicks and key presses aimed at this form.
Imports System.IO
Imports dorsario.utility
Imports dorsario.exceptions

Partial Public Class BradalinMainForm
    Inherits System.Windows.Forms.Form
    Implements IMessageFilter

    Private Shared mComponentResourceManager As ComponentModel.ComponentResourceManager = Nothing
    ''' <summary>
    ''' Shared culture name handed to applyApplicationLanguage on every startup run.
    ''' </summary>
    Private Shared mCultureLocale As String = "de-DE"

    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Static locals keep their values between messages, so matching messages alternate: a
        ' height of 600 is saved and set to 0, and the next matching message restores 600.
        Static showing As Boolean = True, oldheight As Integer

        If m.Msg = &HA3 Then
            If showing Then
                oldheight = Me.Height
                Me.Height = 0
            Else
                Me.Height = oldheight
            End If
            showing = Not showing
        End If
        ' Base processing still runs for every message, including the one that toggled the height.
        MyBase.WndProc(m)
    End Sub

    Public Shared Property DorsarioMainForm As BradalinMainForm
        Get
            Return mDorsarioMainForm
        End Get
        Set(value As BradalinMainForm)
            mDorsarioMainForm = value
        End Set
    End Property

    Public Sub InitialRettungsdatenblaetter(Optional ByVal dataReloadRequired As Boolean = True)
        Util.writeToLog(Util.logMessageAction.ENTER, "")
        Dim reselectClientDatabase, updateStarted, firstStart As Boolean
        Dim errorDetail As String
        Dim initSuccessful As Boolean
        Dim retryAnswer As MsgBoxResult = MsgBoxResult.Yes
        initSuccessful = False
        reselectClientDatabase = False
        Dim updateDirMissing As Boolean = False
        firstStart = True
        updateStarted = False

        ' Each tooltip starts with empty text and inactive, so nothing appears until other code
        ' sets text and activates it.
        ttKbaFuelType = New ToolTip()
        ttKbaFuelType.SetToolTip(tbKbaFuelType, "")
        ttKbaFuelType.Active = False
        ttHersteller = New ToolTip()
        ttHersteller.SetToolTip(cbHersteller, "")
        ttHersteller.Active = False
        ttHaupttyp = New ToolTip()
        ttHaupttyp.SetToolTip(cbHaupttyp, "")
        ttHaupttyp.Active = False
        ttMotorAv = New ToolTip()
        ttMotorAv.SetToolTip(cbMotorAv, "")
        ttMotorAv.Active = False
        ttKarosserieAv = New ToolTip()
        ttKarosserieAv.SetToolTip(cbKarosserieAv, "")
        ttKarosserieAv.Active = False
        ttSonstigeAv1 = New ToolTip()
        ttSonstigeAv1.SetToolTip(cbSonstigeAv1, "")
        ttSonstigeAv1.Active = False
        ttSonstigeAv2 = New ToolTip()
        ttSonstigeAv2.SetToolTip(cbSonstigeAv2, "")
        ttSonstigeAv2.Active = False

        ' IndexOf gives -1 when "D" is not in the list, which leaves no country selected.
        cbVehicleLicenceNumberCountryCode.SelectedIndex = cbVehicleLicenceNumberCountryCode.Items.IndexOf("D")
        tlManualVehicleSelection.Enabled = True
        applyApplicationLanguage(mSettingsManager, mCultureLocale)
        programDirectory = Directory.GetCurrentDirectory()

        Try
            ' retryAnswer starts as Yes, so at least one attempt always runs; the loop ends on
            ' success or on any answer other than Yes.
            While Not initSuccessful And retryAnswer = MsgBoxResult.Yes
                errorDetail = ""
                initSuccessful = False
                Try
                    ' Reselection happens at the start of the next pass, after the error has been
                    ' shown, and the flag is cleared so it runs once per failure.
                    If reselectClientDatabase Then
                        mSettingsManager.SelectClientDatabase()
                        reselectClientDatabase = False
                    End If
                    initSuccessful = CBool(init(True, dataReloadRequired))
                Catch ex As DataDirNotFoundException
                    ex.showMessage()
                    reselectClientDatabase = True
                    ' Continue While skips the retry prompt, so a missing data directory or client
                    ' database leads straight back to database selection without asking.
                    Continue While
                Catch ex As ClientDatabaseNotFoundException
                    ex.showMessage(MsgBoxStyle.Exclamation, False)
                    reselectClientDatabase = True
                    Continue While
                Catch ex As ClientDatabaseNotSelectedException
                    ex.showMessage(MsgBoxStyle.Exclamation, False)
                Catch ex As ConfigurationFileNotFoundException
                    ex.showMessage(MsgBoxStyle.Critical, False)
                Catch ex As UpdateDirNotFoundException
                    ex.showMessage()
                    updateDirMissing = True
                Catch ex As ClientDatabaseImportFailedException
                    ex.showMessage()
                Catch ex As CertificateNotFoundException
                    ex.showMessage(MsgBoxStyle.Critical, True)
                Catch ex As RescueCardDirNotFoundException
                    ex.showMessage()
                Catch ex As InvalidConfigurationException
                    ex.showMessage(MsgBoxStyle.Exclamation, False)
                Catch ex As MissingLegalNoticeException
                    ' The result of showMessage becomes initSuccessful, so the user's answer to
                    ' this notice decides whether startup goes on.
                    initSuccessful = ex.showMessage()
                Catch ex As ApplicationValidityEndedException
                    ' Rethrown to the outer handler, which leaves the loop and skips all remaining
                    ' setup.
                    Throw ex
                Catch ex As Exception
                    ' Unknown exceptions are not shown on their own; their text becomes part of
                    ' the retry prompt below.
                    errorDetail = My.Resources.BradalinResource.unknown_exception & vbCrLf & vbCrLf & ResourceHelper.formatMessage(My.Resources.BradalinResource.exception_errordetail_message, New String() {ex.ToString()})
                End Try

                If Not initSuccessful Then
                    ' The prompt text is the optional error detail, a blank line, then the retry
                    ' question; Yes starts another pass.
                    Dim initException As New ApplicationInitializationException(Nothing)
                    If errorDetail <> "" Then initException.MessageDetail = errorDetail & vbCrLf & vbCrLf
                    initException.MessageDetail = initException.MessageDetail & My.Resources.BradalinResource.question_retry
                    retryAnswer = initException.showMessage(MsgBoxStyle.YesNo, False)
                End If
            End While

            ' The outer handler only catches ApplicationValidityEndedException, so this one
            ' reaches the caller when the user declines to retry.
            If Not initSuccessful Then Throw New ApplicationInitializationException(Nothing)

            initViewOrder()
            layoutManualVehicleSelection()

            Dim languageTable As DataTable = New DataTable()
            Dim sql As String = "SELECT * FROM language lang order by lang.defaultLangOrder"
            languageTable = mClientDatabase.dbReadDataTable(sql)
            ' Only the first column of each row is used, in defaultLangOrder; entries are appended
            ' and the list is not cleared here.
            For Each languageRow As Object In languageTable.Rows
                mDataLanguageList.Add(CStr(languageRow(0)))
            Next

            initialize(True)
            TimerSettings.checkUpdateSettings(CStr(mApplicationSettings.getUpdateTypeApplicationStart()), updateStarted)
            ' A missing status lets the user start an update now or record NOK; otherwise the OK
            ' image appears only when the stored text equals the OK name, and any other value
            ' shows NOK.
            If mSettingsManager.getSettings().clientSettings.updateStatus Is Nothing Then
                Dim answer As MsgBoxResult = MsgBox(My.Resources.BradalinResource.unknown_data_update_status_message, MsgBoxStyle.YesNo, My.Resources.BradalinResource.unknown_data_update_status_title)
                If answer = MsgBoxResult.Yes Then
                    TimerSettings.doUpdate(mSettingsManager, updateStarted, True, False)
                Else
                    mSettingsManager.setUpdateStatus(DorsarioSettings.UpdateStatusType.NOK)
                End If
            ElseIf mSettingsManager.getSettings().clientSettings.updateStatus = DorsarioSettings.UpdateStatusType.OK.ToString() Then
                mDorsarioMainForm.UpdatePictureBox2.BackgroundImage = My.Resources.Resources.OK
            Else
                mDorsarioMainForm.UpdatePictureBox2.BackgroundImage = My.Resources.Resources.NOK
            End If
        Catch ex As ApplicationValidityEndedException
            ' After this message the method still logs LEAVE and returns normally.
            ex.showMessage(MsgBoxStyle.Critical, True)
        End Try
        Util.writeToLog(Util.logMessageAction.LEAVE, "")
    End Sub

    ''' <summary>
    ''' Returning True discards the message before it is dispatched. While this filter is installed,
    ''' every left-button click, double-click and key press meant for this window is blocked. A
    ''' message box runs its own loop on Windows, which the filter never sees; under Mono it is a
    ''' form of this loop, so what is meant for another form passes. All other messages pass through.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements IMessageFilter.PreFilterMessage
        ' The null-conditional yields Nothing for a handle that belongs to no control; such
        ' messages are not treated as foreign and can still be blocked below.
        Dim lForm As Form = TryCast(Control.FromChildHandle(m.HWnd)?.TopLevelControl, Form)
        If lForm IsNot Nothing AndAlso lForm IsNot Me Then Return False
        Select Case m.Msg
            Case LButtonDown, LButtonUp, LButtonDoubleClick
                Return True
            ' Only key-down is discarded here; key-up messages fall to Case Else and pass.
            Case WM_KEYDOWN
                Return True
            Case Else
                Return False
        End Select
    End Function

End Class
