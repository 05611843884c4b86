' Looks up a vehicle from a licence plate through a web service, or from a local table or a typed
' "<HSN>-<TSN>" key when the input starts with "__", and narrows the form's selection comboboxes
' to match it. getVehicleDataFromLicencePlate resets the filters, obtains HSN/TSN pairs and hands
' each pair to setVehicleDataFromDatabase. That method fills the manufacturer, main-type and
' equipment filters in that order against the client database. The filter fields (mHsnTsn,
' mHstFilterList, mHtFilterList, mAvFilterList, mUtFilterList) are shared form state.
' resetKbaVehicleInformation clears them, and getHtFilter, getUtFilter and getAvFilterSql turn
' them into SQL fragments. Outcomes travel as exceptions: ResultUniqueException carries the single
' matching record, while ManualSelectionRequiredException and the missing-data exceptions end the
' narrowing with a message.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.Management
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window

Imports dorsario.Entities
Imports dorsario.utility

Partial Public Class BradalinMainForm
    Inherits System.Windows.Forms.Form
    Implements IMessageFilter

#Region "selection and filter properties"
#End Region

#Region "selected and specific data"
#End Region

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Control declares
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


#Region "licence plate and HSN/TSN lookup"

    ''' <summary>
    ''' Entry point of a lookup. Inputs starting with "__" skip the web service and offer a local
    ''' search instead. Failures raised inside the Try are shown to the user as messages rather than
    ''' passed to the caller.
    ''' </summary>
    Private Sub getVehicleDataFromLicencePlate(ByVal uCountryCode As String, ByVal uLicencePlateNumber As String)
        Dim lTimerSettings As New TimerSettings

        Util.writeToLog(Util.logMessageAction.ENTER, "uCountryCode=" & uCountryCode & "'/'" & uLicencePlateNumber & "'")

        Dim TestLocalDB As Boolean = False

        Dim getVehicleDataResponse As getVehicleDataResponseType
        Dim j As Integer
        Dim vehicleData As vehicleDataType
        Dim webEx As System.Net.WebException
        Dim k As Integer
        Dim scex As exceptions.ServerCommunicationException
        Dim nvdd As exceptions.NoVehicleDataDeliveredException
        Dim serverErrorEx As exceptions.ServerErrorException
        Dim uke As exceptions.UnknownException
        Dim ex As Exception

        ' Clears all selection filters and the vehicle fields first, so values from a previous
        ' lookup cannot reach the filter SQL built later for this one.
        ResetSuchbaumauswahlFilter(True, True, True, True, True, True)
        resetKbaVehicleInformation()
        Me.Select()

        Try
            ' Paired with RemoveMessageFilter at the end. The outer Try catches every exception and
            ' shows it, so the removal is reached on all paths through this block.
            AddMessageFilter()
            ' The "__" prefix selects the local search; every other input goes to the web service.
            If Not uLicencePlateNumber.StartsWith("__") Then
                Try
                    Try
                        ' A WebException is wrapped together with the service URL and proxy
                        ' configuration, so the shown message names the endpoint that failed.
                        getVehicleDataResponse = lTimerSettings.getVehicleData(uCountryCode, uLicencePlateNumber)
                    Catch webEx
                        Throw New exceptions.ServerCommunicationException(webEx, mSettingsManager.getWebServiceAdapter(False).Url, mSettingsManager.getProxyConfiguration())
                    End Try
                    ' A response without a status counts as a communication failure, not as "no
                    ' vehicle found".
                    If getVehicleDataResponse.responseStatus Is Nothing Then
                        Throw New exceptions.ServerCommunicationException(mSettingsManager.getWebServiceAdapter(False).Url)
                    End If
                    ' Severity codes 0 and 1 pass; anything above 1 is reported as a server error.
                    If getVehicleDataResponse.responseStatus.status.severityCode > 1 Then
                        Throw New exceptions.ServerErrorException(getVehicleDataResponse.responseStatus, "Fahrzeugdatenermittlung")
                    End If
                    If getVehicleDataResponse.vehicleData Is Nothing Then
                        Throw New exceptions.NoVehicleDataDeliveredException(uLicencePlateNumber)
                    End If

                    ' Each delivered vehicle is applied in turn. Every call replaces mHsnTsn and
                    ' the filters, so the last entry decides the final selection, while
                    ' vehicleList collects all of them. An empty array applies nothing and shows
                    ' no message.
                    k = getVehicleDataResponse.vehicleData.Length
                    For j = 0 To k - 1
                        vehicleData = getVehicleDataResponse.vehicleData(j)
                        setVehicleDataFromDatabase(vehicleData.kbaKeyType.hsn, vehicleData.kbaKeyType.tsn, vehicleData.fuelCategory, vehicleData.fuelName, vehicleData.vin)
                    Next
                    TestLocalDB = False
                Catch scex
                    scex.showMessage()
                Catch nvdd
                    nvdd.showMessage(MsgBoxStyle.Exclamation, False)
                Catch serverErrorEx
                    serverErrorEx.showMessage()
                Catch ex
                    ' Any other exception is shown with the stack trace of its innermost cause.
                    uke = New exceptions.UnknownException(ex.GetBaseException.StackTrace)
                    uke.showMessage(MsgBoxStyle.Exclamation, False)
                End Try
            ElseIf uLicencePlateNumber.StartsWith("__") Or TestLocalDB Then
                If MsgBox("Lokale Suche durchführen?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim lHsn As String = ""
                    Dim lTsn As String = ""
                    Dim lKennStellen As Integer = 0
                    Dim KennTest As String()
                    ' The key is the input with underscores and spaces removed and single quotes
                    ' doubled for the SQL literal, e.g. "__AB 12" becomes 'AB12'.
                    Dim lKSql As String = "select distinct licenseHsnTsn.hsn, licenseHsnTsn.tsn from licenseHsnTsn  WHERE licenseHsnTsn.license='" & uLicencePlateNumber.Replace("_", "").Replace(" ", "").Trim.Replace("'", "''") & "'"
                    Dim kennDt As DataTable

                    kennDt = mClientDatabase.dbReadDataTable(lKSql)
                    ' Exactly one distinct pair is used directly. Several pairs leave lHsn and
                    ' lTsn empty, so nothing is applied and no message appears. No row at all
                    ' falls back to parsing the input as "<HSN>-<TSN>".
                    If kennDt.Rows.Count > 0 Then
                        If kennDt.Rows.Count = 1 Then
                            lHsn = kennDt.Rows(0).Item(0)
                            lTsn = kennDt.Rows(0).Item(1)
                        End If
                    Else
                        ' The input is split on the hyphen after the underscores are removed, e.g.
                        ' "__12-3" gives {"12", "3"}; zero or several hyphens fail the length
                        ' check.
                        KennTest = uLicencePlateNumber.Replace("_", "").Split("-"c)
                        If KennTest.Length <> 2 Then
                            MsgBox("Eingabe hat nicht das notwendige Format <HSN>-<TSN>!", MsgBoxStyle.Critical)
                        Else
                            Dim errMsg As String = ""
                            ' After trimming, the HSN may have at most 4 characters and the TSN at
                            ' most 3. Both violations are collected into one message, and then
                            ' nothing is applied.
                            If KennTest(0).Trim.Length > 4 Or KennTest(1).Trim.Length > 3 Then
                                errMsg = "Fehlerhafte Länge bei HSN/TSN:"
                                If KennTest(0).Trim.Length > 4 Then
                                    errMsg &= vbCrLf & "  Länge der HSN '" & KennTest(0).Trim & "' " & KennTest(0).Trim.Length & " maximale HSN-Länge: 4"
                                End If
                                If KennTest(1).Trim.Length > 3 Then
                                    errMsg &= vbCrLf & "  Länge der TSN '" & KennTest(1).Trim & "' " & KennTest(1).Trim.Length & ", maximale TSN-Länge: 3"
                                End If
                                MsgBox(errMsg, MsgBoxStyle.Critical)
                            Else
                                lHsn = KennTest(0).Trim
                                lTsn = KennTest(1).Trim
                            End If
                        End If
                    End If
                    ' Both parts are left-padded with zeros to a fixed width, e.g. "12"/"3"
                    ' becomes "000012"/"0003", then the last 4 and 3 characters give "0012"/"003".
                    ' Fuel category 0 leaves the fuel warning image disabled.
                    If Not (lHsn = "" Or lTsn = "") Then
                        lHsn = "0000" & lHsn
                        lTsn = "000" & lTsn
                        lHsn = lHsn.Substring(lHsn.Length - 4)
                        lTsn = lTsn.Substring(lTsn.Length - 3)
                        setVehicleDataFromDatabase(lHsn, lTsn, 0, "Testkraftstoff lokale HSN-TSN-Suche", "Test-VIN lokale Suche")
                    End If
                End If
            End If
        Catch ex
            uke = New exceptions.UnknownException(ex.GetBaseException.StackTrace)
            uke.showMessage(MsgBoxStyle.Exclamation, False)
        End Try

        ' Runs after the outer Try, whose Catch handles every exception raised inside it.
        RemoveMessageFilter()
    End Sub

    ''' <summary>
    ''' Applies one HSN/TSN pair: it shows key, fuel and VIN, then narrows the manufacturer,
    ''' main-type and equipment comboboxes. It ends in one of three ways: with a message, with the
    ''' first ambiguous combobox opened, or, for a unique record, with the boxes locked and the
    ''' rescue card opened.
    ''' </summary>
    Private Sub setVehicleDataFromDatabase(ByVal uHsn As String, ByVal uTsn As String, ByVal uFuelCategory As Integer, ByVal uFuelName As String, ByVal uVin As String)
        Dim missingHstSet As New HashSet(Of Integer)
        Dim sqlString As String
        Dim dt As DataTable
        Dim hstSetMain As HashSet(Of Integer)
        Dim i As Object

        ' mHsnTsn is set first because fillUtFilter, fillHstFilter and the exception messages
        ' below read it.
        mHsnTsn = New HsnTsn(uHsn, uTsn)
        fillUtFilter(mHsnTsn)
        ' Set for the whole lookup; the Finally at the end clears it on every path.
        GetVehicleDataSemaphor = True
        Util.writeToLog(Util.logMessageAction.LOG, "vehicle data [HSN/TSN/FuelCategory/FuelName/VIN]: " & uHsn & "/" & uTsn & "/" & uFuelCategory & "/" & uFuelName & "/" & uVin)
        fuelCategoryValue = uFuelCategory
        ' vehicleList is only appended to here, so each call adds four entries and repeated
        ' lookups accumulate.
        vehicleList.Add(uHsn)
        vehicleList.Add(uTsn)
        vehicleList.Add(uFuelName)
        vehicleList.Add(uVin)


        ' Only fuel category 1 switches the warning image on; resetKbaVehicleInformation sets the
        ' disabled image beforehand.
        If uFuelCategory = 1 Then
            imageFuelTypeWarning.Image = My.Resources.Resources.symbol_ghs_170_enabled
        End If
        tbKbaKey.Text = uHsn & " / " & uTsn
        tbKbaFuelType.Text = uFuelName
        tbVIN.Text = uVin

        ttKbaFuelType.SetToolTip(tbKbaFuelType, uFuelName)
        ttKbaFuelType.Active = True

        ' Paints the new key, fuel and VIN text before the following database queries occupy the
        ' UI thread.
        Me.Refresh()

        Try
            Try
                ' Two checks on the manufacturer codes: an empty set here raises
                ' MissingHstDataException. An empty filter after fillHstFilter raises it again,
                ' carrying the codes found here so the message can list them. fillHstFilter itself
                ' throws MissingHsnTsnDataException when it finds no rows.
                hstSetMain = getHstListFromHsnTsn(mHsnTsn)
                If hstSetMain.Count = 0 Then
                    Throw New exceptions.MissingHstDataException(mHsnTsn.hsn, mHsnTsn.tsn)
                End If

                fillHstFilter()

                If mHstFilterList.Count = 0 Then
                    Throw New exceptions.MissingHstDataException(mHsnTsn.hsn, mHsnTsn.tsn, String.Join(", ", TimerSettings.getStringArray(hstSetMain)))
                End If

                ' The handler is detached while the manufacturer box is rebuilt, so
                ' SuchbaumIndexChanged does not run for the programmatic selection.
                RemoveHandler cbHersteller.SelectedIndexChanged, AddressOf SuchbaumIndexChanged
                SuchbaumAuswahlHersteller(sbaIncludeAll, False, Nothing)
                AddHandler cbHersteller.SelectedIndexChanged, AddressOf SuchbaumIndexChanged

                'ZUO-Daten prüfen
                dt = mClientDatabase.getMissingHstFromHstForHsnTsn(New HsnTsn(uHsn, uTsn))
                ' Collected before the uniqueness checks, because the ResultUniqueException
                ' handler warns when this set is not empty.
                If dt.Rows.Count > 0 Then
                    For Each i In dt.Rows
                        missingHstSet.Add(i(0))
                    Next
                End If

                'Herstellerfilter mehrdeutig oder eindeutig?
                If mHstFilterList.Count > 1 Then
                    ' More than one candidate manufacturer stops the narrowing here; the user has
                    ' to choose.
                    Throw New exceptions.ManualSelectionRequiredException
                End If

                'Haupttypfilter mehrdeutig oder eindeutig?
                fillHtFilter(Nothing)
                ' Counts the distinct (fzaCode, hstCode, lfnr) combinations under the
                ' manufacturer, main-type and UT filters. Zero, one or several rows decide the
                ' branch below.
                sqlString = "select distinct z.fzaCode, z.hstCode, z.lfnr from zuordnung z"
                sqlString += " where z.hstCode in (" & String.Join(", ", TimerSettings.getStringArray(mHstFilterList)) & ")"
                sqlString += getHtFilter("and", "z.")
                sqlString += getUtFilter("and", "z.")

                dt = mClientDatabase.dbReadDataTable(sqlString)

                ' No combination found: the main-type text is read before mHtFilterList is
                ' cleared, so the message can still show it. The main-type box is then refilled
                ' without that filter.
                If dt.Rows.Count = 0 Then
                    Dim htText As String
                    htText = mHtFilterList.GetFzaHtString("-")
                    mHtFilterList = Nothing
                    SuchbaumAuswahlHaupttyp(CType(cbHersteller.Items(cbHersteller.SelectedIndex), Hersteller).getHstCode, sbaIncludeAll, False, Nothing)
                    Throw New exceptions.MissingDorsarioDataException("[hsn/tsn/hst/fza-ht]=[" & uHsn & "/" & uTsn & "/" & String.Join(", ", TimerSettings.getStringArray(mHstFilterList)) & "/" & htText & "]")
                ElseIf dt.Rows.Count = 1 Then
                    ' Exactly one row is already the result; the exception carries it to the
                    ' unique-result handler.
                    SuchbaumAuswahlHaupttyp(CType(cbHersteller.Items(cbHersteller.SelectedIndex), Hersteller).getHstCode, sbaIncludeAll, False, Nothing)
                    Throw New exceptions.ResultUniqueException(dt.Rows(0)(0), dt.Rows(0)(1), dt.Rows(0)(2))
                Else
                    ' Several rows: the equipment filter and the data list are built, and a data
                    ' list that collapses to one record is treated as unique.
                    fillAvFilter()

                    fillDorsarioDataListForHsnTsn()

                    If mDorsarioDataList.Count = 1 Then
                        'One HsnTsn-record only here, to close the circle.
                        Throw New exceptions.ResultUniqueException(mDorsarioDataList(0).getFzaCode, mDorsarioDataList(0).getHstCode, mDorsarioDataList(0).getLfnr)
                    End If
                    ' Detached for the same reason as the manufacturer box: filling the main-type
                    ' box must not run SuchbaumIndexChanged.
                    RemoveHandler cbHaupttyp.SelectedIndexChanged, AddressOf SuchbaumIndexChanged
                    SuchbaumAuswahlHaupttyp(CType(cbHersteller.Items(cbHersteller.SelectedIndex), Hersteller).getHstCode, sbaIncludeAll, True, Nothing)
                    AddHandler cbHaupttyp.SelectedIndexChanged, AddressOf SuchbaumIndexChanged

                    ' The equipment filter is rebuilt after the main-type box is filled, and
                    ' htIndexChanged refreshes the dependent boxes. If any box still offers more
                    ' than one entry, the user must choose.
                    fillAvFilter()
                    htIndexChanged()
                    If cbHaupttyp.Items.Count > 1 Or cbMotorAv.Items.Count > 1 Or cbKarosserieAv.Items.Count > 1 _
                        Or cbSonstigeAv1.Items.Count > 1 Or cbSonstigeAv2.Items.Count > 1 Then
                        Throw New exceptions.ManualSelectionRequiredException
                    End If

                End If
            Catch mhsnte As exceptions.MissingHsnTsnDataException
                ' Both missing-key cases reset the filters before the message; the cases below
                ' keep the filters as narrowed so far.
                ResetSuchbaumauswahlFilter(False, True, True, True, True, True)
                mhsnte.showMessage(MsgBoxStyle.Exclamation, False)
            Catch missingHstDataEx As exceptions.MissingHstDataException
                ResetSuchbaumauswahlFilter(False, True, True, True, True, True)
                missingHstDataEx.showMessage(MsgBoxStyle.Critical, False)
            Catch missingDataEx As exceptions.MissingDorsarioDataException
                missingDataEx.showMessage(MsgBoxStyle.Critical, False)
            Catch manualSelectionEx As exceptions.ManualSelectionRequiredException
                manualSelectionEx.showMessage(MsgBoxStyle.Exclamation, False)
            End Try

            ' Reached only without a unique result. It opens the first box offering a choice, in
            ' the order manufacturer, main type, motor, body, second other, first other.
            If gAutoOpenListbox = True Then
                If cbHersteller.Items.Count > 1 Then
                    cbHersteller.DroppedDown = True
                ElseIf cbHaupttyp.Items.Count > 1 Then
                    cbHaupttyp.DroppedDown = True
                ElseIf cbMotorAv.Items.Count > 1 Then
                    cbMotorAv.DroppedDown = True
                ElseIf cbKarosserieAv.Items.Count > 1 Then
                    cbKarosserieAv.DroppedDown = True
                ElseIf cbSonstigeAv2.Items.Count > 1 Then
                    cbSonstigeAv2.DroppedDown = True
                ElseIf cbSonstigeAv1.Items.Count > 1 Then
                    cbSonstigeAv1.DroppedDown = True
                End If
            End If
        Catch rue As exceptions.ResultUniqueException
            ' Unique result: all selection boxes are locked, and the data list is replaced by the
            ' single record before its rescue card is opened.
            cbHersteller.Enabled = False
            cbHaupttyp.Enabled = False
            cbMotorAv.Enabled = False
            cbKarosserieAv.Enabled = False
            cbSonstigeAv2.Enabled = False
            cbSonstigeAv1.Enabled = False

            ' A non-empty set from the check above adds a warning even though the result is
            ' unique.
            If missingHstSet.Count > 0 Then
                Dim hste As New exceptions.MissingHstException
                hste.showMessage(MsgBoxStyle.Exclamation, False)
            End If

            mDorsarioDataList.Clear()
            mDorsarioDataList.Add(New Entities.dorsarioData(rue.getFza, rue.getHst, rue.getLfnr))

            ' A missing rescue card is reported, but the locked selection stays as it is.
            Try
                fillRescueCardListAndOpenPdf()
            Catch mrce As exceptions.MissingRescueCardException
                mrce.showMessage()
            End Try

        Finally
            ' Reached on every path, also after an exception that no catch above names; the
            ' selection handlers detached above are attached again, once each.
            RemoveHandler cbHersteller.SelectedIndexChanged, AddressOf SuchbaumIndexChanged
            AddHandler cbHersteller.SelectedIndexChanged, AddressOf SuchbaumIndexChanged
            RemoveHandler cbHaupttyp.SelectedIndexChanged, AddressOf SuchbaumIndexChanged
            AddHandler cbHaupttyp.SelectedIndexChanged, AddressOf SuchbaumIndexChanged
            GetVehicleDataSemaphor = False
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Compares the current time with the configured end date. Past the end date plus the offset in
    ''' days, it shows a red error and throws ApplicationValidityEndedException. Between the end
    ''' date and that limit, it shows an orange warning with the days elapsed. E.g. with an offset
    ''' of 30, ten days past the end gives a warning saying 10, and thirty-one days past gives the
    ''' error.
    ''' </summary>
    Private Sub validateProgramEnd()
        Dim actTime As Date
        Dim ta As TimeSpan
        actTime = Now

        ' Hidden first, so within the validity period the label stays invisible.
        labelApplicationFunctionEnd.Visible = False

        If actTime > SettingsManager.mAppEndDate.AddDays(SettingsManager.mAppEndDateWarnOffset) Then
            labelApplicationFunctionEnd.Text = ResourceHelper.formatMessage(My.Resources.BradalinResource.ApplicationValidityEnded_error, SettingsManager.mAppEndDate, SettingsManager.mAppEndDateWarnOffset)
            labelApplicationFunctionEnd.ForeColor = Color.Red
            labelApplicationFunctionEnd.Visible = True
            labelApplicationFunctionEnd.Enabled = False
            ' DoEvents lets the label paint before the exception leaves this method.
            Application.DoEvents()
            Throw New exceptions.ApplicationValidityEndedException(SettingsManager.mAppEndDate, SettingsManager.mAppEndDateWarnOffset)
        Else
            If actTime > SettingsManager.mAppEndDate Then
                ta = actTime.Subtract(SettingsManager.mAppEndDate)
                labelApplicationFunctionEnd.ForeColor = Color.OrangeRed
                labelApplicationFunctionEnd.Text = ResourceHelper.formatMessage(My.Resources.BradalinResource.ApplicationValidityEnded_warning, SettingsManager.mAppEndDate, ta.Days)
                labelApplicationFunctionEnd.Visible = True
                Application.DoEvents()
            End If
        End If


    End Sub

    Private Sub DATImInternetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DATImInternetToolStripMenuItem.Click
        ' Opens a fixed web address through the desktop's default handler.
        Util.openWithDesktop("http://www.manufacturer.example")
    End Sub

    Private Sub DATKundendienstToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DATKundendienstToolStripMenuItem.Click
        ' Shown modally; the menu click returns when the dialog closes.
        Dim customerCareForm = New FormDatCustomerCare()
        customerCareForm.ShowDialog()
    End Sub

    Private Sub menuItemHelpDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemHelpDoc.Click
        ' The help PDF is expected in the data directory under a fixed file name.
        Dim file As String = System.IO.Path.Combine(mSettingsManager.getDataDir(), "Nutzungshinweise_de.pdf")
        Util.OpenPdfFile("Nutzungshinweise", file, 0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    Private Sub menuDisclaimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDisclaimer.Click
        Dim file As String = System.IO.Path.Combine(mSettingsManager.getDataDir(), "Haftungsausschluss_de.pdf")
        Util.OpenPdfFile("Haftungsausschluss", file, 0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Shared, so it reaches the form through mDorsarioMainForm. That field must be set before this is
    ''' called.
    ''' </summary>
    Public Shared Sub enableDisableRightDependendItems(ByVal uSettingsManager As SettingsManager)
        Util.writeToLog(Util.logMessageAction.ENTER, "enableDisableRightDependendItems")

        mDorsarioMainForm.tableCellKbaVehicleIdentification.Enabled = uSettingsManager.hasCustomerRight(2)

        Util.writeToLog(Util.logMessageAction.LEAVE, "enableDisableRightDependendItems")
    End Sub

    ''' <summary>
    ''' Clears the vehicle fields and sets every filter list to Nothing. getHtFilter, getUtFilter
    ''' and getAvFilterSql then contribute no condition until the filters are filled again.
    ''' </summary>
    Private Sub resetKbaVehicleInformation()
        tbKbaKey.Text = ""
        tbKbaFuelType.Text = ""
        tbVIN.Text = ""
        ttKbaFuelType.Active = False
        imageFuelTypeWarning.Image = My.Resources.Resources.symbol_ghs_170_disabled
        mHsnTsn = Nothing
        mHstFilterList = Nothing
        mHtFilterList = Nothing
        mAvFilterList = Nothing
        mUtFilterList = Nothing
    End Sub

    ''' <summary>
    ''' Builds " and (...)" over the equipment columns, preceded by the UT condition. uAvIndex
    ''' limits the rows beyond motor: 0 gives motor only, 1 adds body, 2 adds the first other, and 3
    ''' (the default) adds the second. In each row a selected combobox value wins; otherwise the
    ''' row's code list is used, or "= 0" when that list is empty.
    ''' </summary>
    Private Function getAvFilterSql(Optional ByVal uAvIndex As Integer = 3) As String
        Dim sqlString As String = ""
        Dim hlf As String = ""

        Dim firstAvItem As Boolean

        firstAvItem = True
        sqlString += getUtFilter("and", "z.")

        getAvFilterSql = ""
        If mAvFilterList Is Nothing Then
            ' Without an equipment filter the result is an empty string, which also leaves out the
            ' UT condition built above.
            Return getAvFilterSql
        End If

        sqlString += " and ("

        ' The motor row is always included, whatever uAvIndex says.
        If cbMotorAv.SelectedIndex = -1 Then
            If mAvFilterList.AvRowFilterList(0).avCodeList.Count > 0 Then
                sqlString += " z.motorAvCode in (" & mAvFilterList.AvRowFilterList(0).GetAsString & ")"
            Else
                sqlString += " z.motorAvCode = 0"
            End If
        Else
            sqlString += " z.motorAvCode = " & CType(cbMotorAv.Items(cbMotorAv.SelectedIndex), Ausstattung).getAvCode
        End If

        ' mMaxAvFilterIndex caps which rows come from the filter list. Above the cap, the first
        ' and second other rows add a condition only for an explicit selection, e.g. with cap 1 a
        ' selected second-other code 12 still adds "and z.sonstigeAv2Code = 12".
        If mMaxAvFilterIndex >= 1 Then
            If uAvIndex > 0 Then
                If cbKarosserieAv.SelectedIndex = -1 Then
                    If mAvFilterList.AvRowFilterList(1).avCodeList.Count > 0 Then
                        sqlString += " and z.karosserieAvCode in (" & mAvFilterList.AvRowFilterList(1).GetAsString & ")"
                    Else
                        sqlString += " and z.karosserieAvCode = 0"
                    End If
                Else
                    sqlString += " and z.karosserieAvCode = " & CType(cbKarosserieAv.Items(cbKarosserieAv.SelectedIndex), Ausstattung).getAvCode
                End If
            End If
        End If

        If mMaxAvFilterIndex >= 2 Then
            If uAvIndex > 1 Then
                If cbSonstigeAv1.SelectedIndex = -1 Then
                    If mAvFilterList.AvRowFilterList(2).avCodeList.Count > 0 Then
                        sqlString += " and z.sonstigeAv1Code in (" & mAvFilterList.AvRowFilterList(2).GetAsString & ")"
                    Else
                        sqlString += " and z.sonstigeAv1Code = 0"
                    End If
                Else
                    sqlString += " and z.sonstigeAv1Code = " & CType(cbSonstigeAv1.Items(cbSonstigeAv1.SelectedIndex), Ausstattung).getAvCode
                End If
            End If

        Else
            If cbSonstigeAv1.SelectedIndex > -1 Then
                sqlString += " and z.sonstigeAv1Code = " & CType(cbSonstigeAv1.Items(cbSonstigeAv1.SelectedIndex), Ausstattung).getAvCode
            End If
        End If

        If mMaxAvFilterIndex >= 3 Then
            If uAvIndex > 2 Then

                If cbSonstigeAv2.SelectedIndex = -1 Then
                    If mAvFilterList.AvRowFilterList(3).avCodeList.Count > 0 Then
                        sqlString += " and z.sonstigeAv2Code in (" & mAvFilterList.AvRowFilterList(3).GetAsString & ")"
                    Else
                        sqlString += " and z.sonstigeAv2Code = 0"
                    End If
                Else
                    sqlString += " and z.sonstigeAv2Code = " & CType(cbSonstigeAv2.Items(cbSonstigeAv2.SelectedIndex), Ausstattung).getAvCode
                End If
            End If
        Else
            If cbSonstigeAv2.SelectedIndex > -1 Then
                sqlString += " and z.sonstigeAv2Code = " & CType(cbSonstigeAv2.Items(cbSonstigeAv2.SelectedIndex), Ausstattung).getAvCode
            End If
        End If

        sqlString += ")"
        getAvFilterSql = sqlString
    End Function

    ''' <summary>
    ''' Wraps the main-type list's own SQL as " &lt;prefix&gt; ( ... )", or returns "" without a
    ''' filter, so callers can append the result unconditionally.
    ''' </summary>
    Private Function getHtFilter(ByVal uStatementPrefix As String, ByVal uTablePrefix As String) As String

        If mHtFilterList Is Nothing Then

            Util.writeToLog(Util.logMessageAction.LOG, "HT filter empty")
            getHtFilter = ""
        Else

            Util.writeToLog(Util.logMessageAction.LOG, "HT filter set")
            getHtFilter = " " & uStatementPrefix & " ( " & mHtFilterList.getFilterSql(uTablePrefix) & " )"
        End If
    End Function

    ''' <summary>
    ''' With UT codes 4 and 9 and the arguments "and" and "z.", the result is "  and z.utCode in (4,
    ''' 9)"; without a UT filter it is "".
    ''' </summary>
    Private Function getUtFilter(ByVal uStatementPrefix As String, ByVal uTablePrefix As String) As String

        If mUtFilterList Is Nothing Then

            Util.writeToLog(Util.logMessageAction.LOG, "UT filter empty")
            getUtFilter = ""
        Else

            Util.writeToLog(Util.logMessageAction.LOG, "UT filter set")
            getUtFilter = "  " & uStatementPrefix & " " & uTablePrefix & "utCode in (" & String.Join(", ", TimerSettings.getStringArray(mUtFilterList)) & ")"
        End If
    End Function

    ''' <summary>
    ''' Returns False without an equipment filter and True for rows above 1; rows 0 and 1 return
    ''' True only when their code list is non-empty.
    ''' </summary>
    Private Function filterRow(ByVal uAvRowIndex As Integer) As Boolean
        If mAvFilterList Is Nothing Then
            filterRow = False
        ElseIf uAvRowIndex > 1 Then
            filterRow = True
        ElseIf mAvFilterList.AvRowFilterList(uAvRowIndex).avCodeList.Count > 0 Then
            filterRow = True
        Else
            filterRow = False
        End If
    End Function

    ''' <summary>
    ''' Returns False only for rows 0 and 1 when an equipment filter exists, several data records
    ''' remain and that row has codes; every other case returns True.
    ''' </summary>
    Private Function filterRowIncludeAll(ByVal uAvRowIndex As Integer) As Boolean
        If mAvFilterList Is Nothing Then
            filterRowIncludeAll = True
        ElseIf uAvRowIndex > 1 Then
            filterRowIncludeAll = True
        ElseIf mDorsarioDataList.Count = 1 Then
            filterRowIncludeAll = True
        ElseIf mAvFilterList.AvRowFilterList(uAvRowIndex).avCodeList.Count = 0 Then
            filterRowIncludeAll = True
        Else
            filterRowIncludeAll = False
        End If

    End Function

    ''' <summary>
    ''' Collects the manufacturer codes for the current HSN/TSN that also appear in zuordnung.
    ''' mHsnTsn must be set first. No row throws MissingHsnTsnDataException and leaves
    ''' mHstFilterList unchanged; otherwise a new set replaces it.
    ''' </summary>
    Private Sub fillHstFilter()
        Dim sqlString As String = ""
        Dim dt As DataTable
        Dim i As Object

        sqlString = "select distinct utvHsnTsn.hstCode " & _
                                  "from utvHsnTsn " & _
                                 " WHERE utvHsnTsn.hsn='" & Replace(mHsnTsn.hsn, "'", "''") & "'" & _
                                "   AND utvHsnTsn.tsn='" & Replace(mHsnTsn.tsn, "'", "''") & "'" & _
                                "   AND utvHsnTsn.hstCode in ( " & _
                                     "select distinct zuordnung.hstCode " & _
                                      "from zuordnung )"

        ' The HSN and TSN are embedded as SQL literals with single quotes doubled.
        dt = mClientDatabase.dbReadDataTable(sqlString)

        If dt.Rows.Count = 0 Then
            Throw New exceptions.MissingHsnTsnDataException(mHsnTsn.hsn, mHsnTsn.tsn)
        Else
            mHstFilterList = New HashSet(Of Integer)
            For Each i In dt.Rows
                mHstFilterList.Add(i(0))
            Next
        End If
    End Sub
End Class
