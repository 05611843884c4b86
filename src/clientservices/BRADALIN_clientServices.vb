' Exposes a vehicle identification web service over HTTP, together with the code that hosts it.
' For each request that names a vehicle key, BradalinClientService reads the settings file beside
' the program and opens the client database. It then looks up vehicle and rescue sheet data by one
' kind of key: HSN/TSN, licence plate or VIN. Each check that rejects the request returns a
' response holding only a statusType, built by SetStatusCodeAndMessage from a six-value array.
' BradalinClientServiceHost keeps one ServiceHost in shared fields. startService reserves the URL
' through an elevated netsh call, closes any running host, sets the default thread culture and
' opens a new host with a metadata behavior and one BasicHttpBinding endpoint.
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports dorsario.utility
Imports dorsario.Database

Imports System.Windows.Forms

Imports System.ServiceModel.Dispatcher

Namespace clientservices
''' <summary>
''' The ServiceHost is given this type and creates the instances that answer requests. The fields
''' below are filled from the settings file during a request before the database is used, so their
''' initial values matter only until then.
''' </summary>
Class BradalinClientService
    Implements IBradalinClientService

#Region "Member"
    Private mApplicationSettings As ApplicationSettings
    ''' <summary>
    ''' Kept after loading, so the VIN path can ask hasCustomerRight(3) more than once during the
    ''' same request.
    ''' </summary>
    Private mSettingsManager As SettingsManager
    Private dorsarioSettingsFilename As String = "settings.xml"
    Private Language As DorsarioSettings.LanguageList = New DorsarioSettings.LanguageList()
    ''' <summary>
    ''' Starts as Nothing and is passed to DatabaseSetting. Its return value becomes the database
    ''' for every lookup, notification text and country check of the request.
    ''' </summary>
    Private ClientDB As ClientDatabase = Nothing
    ''' <summary>
    ''' Default directory name, replaced by clientSettings.dataDir once a request names a key. It is
    ''' joined with mDatabaseFilename through Path.Combine to form the database path.
    ''' </summary>
    Public mDataDirectory As String = "data"
    Public mDatabaseFilename As String
#End Region

#Region "Methods"

    ''' <summary>
    ''' Checks the request in a fixed order and answers with the first failure: missing key, HSN
    ''' length, TSN length, unknown country, VIN without right 3, declined confirmation, then more
    ''' than one key type. Only after every check passes are transaction times set and the lookup
    ''' for the single searchType run. An early return carries responseStatus only, with no
    ''' transaction times or echoed ids.
    ''' </summary>
    Public Function getBradalinBasicVehicleIdentificationData(ByVal bradalinBasicVehicleIdentificationDataRequest As getBradalinBasicVehicleIdentificationDataRequestType) As getBradalinBasicVehicleIdentificationDataResponseType Implements IBradalinClientService.getBradalinBasicVehicleIdentificationData
        Dim clientLanguage As String
        Dim licence As licenceType
        Dim response As getBradalinBasicVehicleIdentificationDataResponseType = New getBradalinBasicVehicleIdentificationDataResponseType()
        Dim kbaKey As kbaKeyType
        Dim searchType As String
        Dim responseStatus As responseStatusType
        Dim status As statusType
        Dim transactionData As New transactionProcessingDataType()
        Dim vehicleData As New vehicleDataType()

        kbaKey = New kbaKeyType()
        licence = New licenceType()
        responseStatus = New responseStatusType()
        status = New statusType()
        Dim vinNumber As String = String.Empty
        searchType = String.Empty
        clientLanguage = String.Empty

        ' Sprache des Clients ermitteln, Standard ist Deutsch
        If bradalinBasicVehicleIdentificationDataRequest.clientLanguage <> String.Empty Then
            clientLanguage = bradalinBasicVehicleIdentificationDataRequest.clientLanguage
        Else
            ' Reached for both an empty and a Nothing clientLanguage, since VB string comparison
            ' treats Nothing as equal to String.Empty.
            clientLanguage = "de"
        End If

        ' A missing vehicleKey gives message code 0 with severity 1. The same status is used
        ' further down when the key object exists but all three of its parts are Nothing.
        If bradalinBasicVehicleIdentificationDataRequest.vehicleKey Is Nothing Then
            Dim noKeyStatus As Array = {"0", "True", "1", "True", String.Empty, "Please specify any of the vehiclekey"}
            response.responseStatus = responseStatus
            response.responseStatus.status = SetStatusCodeAndMessage(noKeyStatus)
            Return response
        Else
            ' Or evaluates every side. Any one of the three parts being set is enough to load the
            ' settings and open the database, and this happens again for each such request.
            If bradalinBasicVehicleIdentificationDataRequest.vehicleKey.hsnTsn IsNot Nothing Or bradalinBasicVehicleIdentificationDataRequest.vehicleKey.licence IsNot Nothing Or bradalinBasicVehicleIdentificationDataRequest.vehicleKey.vin IsNot Nothing Then
                mApplicationSettings = New ApplicationSettings()
                ' The settings path is the program directory plus a backslash plus "settings.xml",
                ' joined by concatenation.
                mSettingsManager = New SettingsManager(mApplicationSettings.getProgramDir() + "\" + dorsarioSettingsFilename)
                mDataDirectory = mSettingsManager.getSettings().clientSettings.dataDir
                mSettingsManager.validateDataDir(mDataDirectory, False, True)
                mDatabaseFilename = mSettingsManager.getSettings().clientSettings.databaseFile
                mSettingsManager.validateDatabaseFile(mDatabaseFilename, False)
                ClientDB = mSettingsManager.DatabaseSetting(System.IO.Path.Combine(mDataDirectory, mDatabaseFilename), ClientDB, True)

                ' Suche über HSN / TSN
                If bradalinBasicVehicleIdentificationDataRequest.vehicleKey.hsnTsn IsNot Nothing And bradalinBasicVehicleIdentificationDataRequest.vehicleKey.vin Is Nothing Then
                    Dim hsnTsnStatus As Array = Nothing
                    ' hsn must be exactly 4 characters and tsn exactly 3, so 3 or 5 characters
                    ' fail; a missing one counts as empty.
                    If Len(bradalinBasicVehicleIdentificationDataRequest.vehicleKey.hsnTsn.hsn) < 4 Or Len(bradalinBasicVehicleIdentificationDataRequest.vehicleKey.hsnTsn.hsn) > 4 Then
                        ' Codes 50002 and 50003 take their message text from the database in the
                        ' client's language, so the database has to be open before these checks.
                        hsnTsnStatus = {"50002", "True", "1", "True", String.Empty, ClientDB.GetNotificationText(clientLanguage, "HSNExceeds")}
                        response.responseStatus = responseStatus
                        response.responseStatus.status = SetStatusCodeAndMessage(hsnTsnStatus)
                        Return response
                    End If
                    If Len(bradalinBasicVehicleIdentificationDataRequest.vehicleKey.hsnTsn.tsn) < 3 Or Len(bradalinBasicVehicleIdentificationDataRequest.vehicleKey.hsnTsn.tsn) > 3 Then
                        hsnTsnStatus = {"50003", "True", "1", "True", String.Empty, ClientDB.GetNotificationText(clientLanguage, "TSNExceeds")}
                        response.responseStatus = responseStatus
                        response.responseStatus.status = SetStatusCodeAndMessage(hsnTsnStatus)
                        Return response
                    End If
                    kbaKey.hsn = bradalinBasicVehicleIdentificationDataRequest.vehicleKey.hsnTsn.hsn
                    kbaKey.tsn = bradalinBasicVehicleIdentificationDataRequest.vehicleKey.hsnTsn.tsn
                    searchType = If(searchType.Trim() = String.Empty, "HSNTSN", searchType + "-HSNTSN")
                End If

                ' Suche über das Kennzeichen
                If bradalinBasicVehicleIdentificationDataRequest.vehicleKey.licence IsNot Nothing And bradalinBasicVehicleIdentificationDataRequest.vehicleKey.vin Is Nothing Then
                    ' And evaluates both sides, so isCountryInList is also called with Nothing. A
                    ' null country code is never rejected here, only an unknown non-null one.
                    If Not ClientDB.isCountryInList(bradalinBasicVehicleIdentificationDataRequest.vehicleKey.licence.countryCode) And bradalinBasicVehicleIdentificationDataRequest.vehicleKey.licence.countryCode IsNot Nothing Then
                        Dim countryStatus As Array = {"50004", "True", "1", "True", String.Empty, ClientDB.GetNotificationText(clientLanguage, "CountryCodeError")}
                        response.responseStatus = responseStatus
                        response.responseStatus.status = SetStatusCodeAndMessage(countryStatus)
                        Return response
                    End If
                    ' The LICENCE lookup below is given the whole request, not this copied
                    ' licence.
                    licence.countryCode = bradalinBasicVehicleIdentificationDataRequest.vehicleKey.licence.countryCode
                    licence.licenceNumber = bradalinBasicVehicleIdentificationDataRequest.vehicleKey.licence.licenceNumber
                    searchType = If(searchType.Trim() = String.Empty, "LICENCE", searchType + "-LICENCE")
                End If

                ' Suche über die Fahrgestellnummer
                If bradalinBasicVehicleIdentificationDataRequest.vehicleKey.vin IsNot Nothing Then
                    ' A vin object whose vin string is empty or Nothing adds no token. The HSN/TSN
                    ' and licence blocks were skipped for it, so searchType stays empty and no
                    ' Select case matches. The response then returns with transaction times and
                    ' the unset status created at the start.
                    If bradalinBasicVehicleIdentificationDataRequest.vehicleKey.vin.vin <> String.Empty Then
                        vinNumber = bradalinBasicVehicleIdentificationDataRequest.vehicleKey.vin.vin
                        ' VIN search depends on customer right 3 from the settings. Without that
                        ' right the request fails with 50001 and a fixed German message rather
                        ' than a database text.
                        If mSettingsManager.hasCustomerRight(3) Then
                            searchType = If(searchType.Trim() = String.Empty, "VIN", searchType + "-VIN")
                        Else
                            Dim vinStatus As Array = {"50001", "True", "1", "True", String.Empty, "Fahrzeugidentifikation über die Fahrgestellnummer (VIN) wird derzeit nicht unterstützt."}
                            response.responseStatus = responseStatus
                            response.responseStatus.status = SetStatusCodeAndMessage(vinStatus)
                            Return response
                        End If
                    End If
                End If

                ' Bestätigung durch den Benutzer, only for a request with one vehicle key
                If searchType.Split("-"c).Length = 1 AndAlso ClientDB.UserInteractionRequired(searchType) Then
                    ' Declining returns 50000 with the ClientServiceMessages text. On agreement
                    ' the request goes on to the lookup.
                    If Not BradalinMainForm.DorsarioMainForm.ShowUserConfirmationDialog(clientLanguage) Then
                        Dim confirmStatus As Array = {"50000", "True", "1", "True", String.Empty, ClientDB.GetNotificationText(clientLanguage, "ClientServiceMessages")}
                        response.responseStatus = responseStatus
                        response.responseStatus.status = SetStatusCodeAndMessage(confirmStatus)
                        Return response
                    End If
                End If

                ' searchType collects one token per key type, joined by "-". Two tokens, such as
                ' "HSNTSN-LICENCE" for HSN/TSN plus licence, give error 50001. A VIN never
                ' combines, because the HSN/TSN and licence blocks run only when vin is Nothing.
                ' Such a request has not asked the user.
                If searchType.Split("-"c).Length > 1 Then
                    Dim parameterStatus As Array = {"50001", "True", "1", "True", String.Empty, ClientDB.GetNotificationText(clientLanguage, "ParameterExceedsError")}
                    response.responseStatus = responseStatus
                    response.responseStatus.status = SetStatusCodeAndMessage(parameterStatus)
                    Return response
                Else
                    If bradalinBasicVehicleIdentificationDataRequest.externalIdType IsNot Nothing And bradalinBasicVehicleIdentificationDataRequest.clientParameterList IsNot Nothing Then
                        ' The request values are echoed only when both are set.
                        response.externalIdType = bradalinBasicVehicleIdentificationDataRequest.externalIdType
                        response.clientParameterList = bradalinBasicVehicleIdentificationDataRequest.clientParameterList
                    End If

                    ' DateTime.Now is formatted and parsed back with the thread's current culture,
                    ' which drops fractions of a second: 14:03:07.845 becomes 14:03:07. Both steps
                    ' use the same culture, which startService sets as the default for request
                    ' threads.
                    transactionData.requestReceivedTime = CDate(DateTime.Now.ToString())
                    transactionData.requestReceivedTimeSpecified = True

                    ' At most one token remains here. An empty searchType matches no case.
                    Select Case searchType
                        Case "HSNTSN"
                            ' Fills vehicleData from the request's start and end dates and the KBA
                            ' key, with fuel fields set to 0 and empty strings. This is the only
                            ' case that sets an OK status: message code 0 and severity 0, both
                            ' marked not specified.
                            response.vehicleAndRescueSheetDataList = ClientDB.getVehicleDataByHsnTsn(kbaKey.hsn, kbaKey.tsn, bradalinBasicVehicleIdentificationDataRequest.dataLanguagePriority).ToArray()
                            response.vehicleData = vehicleData
                            response.vehicleData.endtDate = bradalinBasicVehicleIdentificationDataRequest.vehicleKey.endDate
                            response.vehicleData.fuelCategory = 0
                            response.vehicleData.fuelName = String.Empty
                            response.vehicleData.fuelType = String.Empty
                            response.vehicleData.startDate = bradalinBasicVehicleIdentificationDataRequest.vehicleKey.startDate
                            response.vehicleData.kbaKeyType = kbaKey
                            Dim okStatus As Array = {"0", "False", "0", "False", String.Empty, "OK"}
                            status = SetStatusCodeAndMessage(okStatus)

                        Case "LICENCE"
                            ' The response returned by the database call takes the place of the
                            ' one passed in. Its responseStatus is kept, since the status step
                            ' after the Select skips LICENCE.
                            response = ClientDB.getServiceVehicleDataFromLicencePlate(bradalinBasicVehicleIdentificationDataRequest, response, status)

                        Case "VIN"
                            Dim sqlQuery As String = ""
                            ' These lists are emptied for each vinData entry, so every
                            ' GetRescueSheetVehicleList call gets the AV codes of its own entry.
                            Dim motorAvCodes As List(Of Integer) = New List(Of Integer)()
                            Dim bodyAvCodes As List(Of Integer) = New List(Of Integer)()
                            Dim otherAv1Codes As List(Of Integer) = New List(Of Integer)()
                            Dim otherAv2Codes As List(Of Integer) = New List(Of Integer)()
                            Dim rescueSheetList As List(Of vehicleAndRescueSheetDataType) = New List(Of vehicleAndRescueSheetDataType)()
                            Dim vinRescueSheets As List(Of vehicleAndRescueSheetDataType) = New List(Of vehicleAndRescueSheetDataType)()
                            Dim hsnTsnRescueSheets As List(Of vehicleAndRescueSheetDataType) = New List(Of vehicleAndRescueSheetDataType)()
                            ' Becomes False when any vinData entry throws. That entry is skipped
                            ' through the Catch and the loop goes on with the next one.
                            Dim vinLookupSucceeded As Boolean = True
                            Dim vinDataList As List(Of vinDataType) = New List(Of vinDataType)()

                            ' The VIN lookup can return several vinData entries, each with its own
                            ' DAT code. Each entry is resolved on its own to HSN/TSN, AV codes and
                            ' rescue sheets.
                            Dim vinResponse As getVehicleDataResponseType = ClientDB.getServiceVehicleDataFromVIN(bradalinBasicVehicleIdentificationDataRequest)

                            If vinResponse.vinData IsNot Nothing Then
                                For vinIndex As Integer = 0 To vinResponse.vinData.Count - 1
                                    Try
                                        motorAvCodes.Clear()
                                        bodyAvCodes.Clear()
                                        otherAv1Codes.Clear()
                                        otherAv2Codes.Clear()
                                        vehicleData = New vehicleDataType()
                                        Dim vinData As New vinDataType()
                                        Dim colours As New List(Of String)()
                                        ' The code is cut into fixed-width parts of 2, 3, 3, 3 and
                                        ' 4 characters at offsets 0, 2, 5, 8 and 11, so it needs
                                        ' at least 15 characters. A shorter or Nothing code
                                        ' throws, and the entry is skipped.
                                        Dim datECode As String = vinResponse.vinData(vinIndex).datECode

                                        ' DAT-Code in seine Bestandteile zerlegen
                                        Dim datCodeParts As Array = {datECode.Substring(0, 2), datECode.Substring(2, 3), datECode.Substring(5, 3), datECode.Substring(8, 3), datECode.Substring(11, 4)}

                                        Dim avList As List(Of String) = CType(ClientDB.GetAvListForDATCode(datCodeParts), List(Of String))
                                        Dim hsnTsn As String = CStr(ClientDB.GetHsnTsnForDATECode(datCodeParts))
                                        ' The result is split at "-" into HSN and TSN. A result
                                        ' without "-" throws at index 1 and drops the entry.
                                        Dim hsn As String = hsnTsn.Split("-"c)(0)
                                        Dim tsn As String = hsnTsn.Split("-"c)(1)
                                        ' UT codes are joined as "a, b" and placed unquoted into
                                        ' the SQL in-list. Later only the part before the first
                                        ' comma is passed on.
                                        Dim utCodes As String = String.Join(", ", TimerSettings.getStringArrayForList(ClientDB.GetUtCode(hsn, tsn)))

                                        ' The first three DAT parts are matched against fzaCode,
                                        ' hstCode and htCode. Doubling single quotes keeps each
                                        ' part inside its SQL string literal.
                                        sqlQuery = "select distinct motorAvCode, karosserieAvCode, sonstigeAv1Code, sonstigeAv2Code from zuordnung z where z.fzaCode in ('" + datCodeParts(0).ToString().Replace("'", "''") + "') and z.hstCode in ('" + datCodeParts(1).ToString().Replace("'", "''") + "') and  z.htCode in ('" + datCodeParts(2).ToString().Replace("'", "''") + "') and z.utCode in (" & utCodes & ")"

                                        Dim table As DataTable = ClientDB.dbReadDataTable(sqlQuery)
                                        If table.Rows.Count > 0 Then
                                            ' Each row adds its four codes at the same index of
                                            ' the four lists, so position i of every list comes
                                            ' from row i. A value that CInt cannot convert throws
                                            ' and skips the entry.
                                            For Each row As Object In table.Rows
                                                motorAvCodes.Add(CInt(row(0)))
                                                bodyAvCodes.Add(CInt(row(1)))
                                                otherAv1Codes.Add(CInt(row(2)))
                                                otherAv2Codes.Add(CInt(row(3)))
                                            Next
                                        End If

                                        Dim colour As String
                                        ' An entry without colour gets an empty one.
                                        If vinResponse.vinData(vinIndex).vehicleColour IsNot Nothing AndAlso vinResponse.vinData(vinIndex).vehicleColour.Length > 0 AndAlso (vinResponse.vinData(vinIndex).vehicleColour(0).ToString() IsNot Nothing And Not vinResponse.vinData(vinIndex).vehicleColour(0).ToString() = String.Empty) Then
                                            colour = vinResponse.vinData(vinIndex).vehicleColour(0).ToString()
                                        Else
                                            colour = String.Empty
                                        End If

                                        vinData.datECode = datECode
                                        colours.Add(colour)
                                        vinData.vehicleColour = colours.ToArray()
                                        ' The vinData entry is stored before the rescue sheet
                                        ' lookup. An entry that fails in GetRescueSheetVehicleList
                                        ' still appears in response.vinData, while one that failed
                                        ' earlier does not.
                                        vinDataList.Add(vinData)

                                        ' utCodes.Split(","c)(0) passes the first UT code only:
                                        ' for "12, 15" it is "12".
                                        rescueSheetList = ClientDB.GetRescueSheetVehicleList(hsn, tsn, avList, motorAvCodes, bodyAvCodes, otherAv1Codes, otherAv2Codes, True, datCodeParts, utCodes.Split(","c)(0), bradalinBasicVehicleIdentificationDataRequest.dataLanguagePriority)

                                        If rescueSheetList.Count > 0 Then
                                            For Each rescueSheet As vehicleAndRescueSheetDataType In rescueSheetList
                                                vinRescueSheets.Add(rescueSheet)
                                            Next
                                        End If
                                        ' vinRescueSheets holds the entries themselves, so
                                        ' clearing the returned list leaves them in place.
                                        rescueSheetList.Clear()
                                    Catch ex As Exception
                                        vinLookupSucceeded = False
                                    End Try
                                Next
                            End If

                            ' When set, the first vehicleData element of the VIN response becomes
                            ' the response's vehicleData.
                            If vinResponse.vehicleData IsNot Nothing Then
                                If vinResponse.vehicleData(0) IsNot Nothing Then
                                    response.vehicleData = vinResponse.vehicleData(0)
                                End If
                            End If

                            ' And evaluates both sides. With right 3 and vehicleData present,
                            ' rescue sheets for the VIN response's HSN/TSN are fetched as a
                            ' fallback. They are used only if the per-entry VIN lookup found none.
                            If mSettingsManager.hasCustomerRight(3) And vinResponse.vehicleData IsNot Nothing Then
                                If vinResponse.vehicleData(0).kbaKeyType IsNot Nothing AndAlso vinResponse.vehicleData(0).kbaKeyType.hsn IsNot Nothing AndAlso vinResponse.vehicleData(0).kbaKeyType.tsn IsNot Nothing Then
                                    hsnTsnRescueSheets = ClientDB.getVehicleDataByHsnTsn(vinResponse.vehicleData(0).kbaKeyType.hsn, vinResponse.vehicleData(0).kbaKeyType.tsn, bradalinBasicVehicleIdentificationDataRequest.dataLanguagePriority)
                                End If
                            Else
                                ' This early return is taken only when some entry threw and no VIN
                                ' rescue sheet was found, and it leaves response.vinData unset.
                                ' The no-result check below covers the other empty cases, with
                                ' vinData filled in.
                                If Not vinLookupSucceeded And vinRescueSheets.Count <= 0 Then
                                    Dim failedStatus As Array = {"50004", "True", "1", "True", String.Empty, "Kein Ergebnis"}
                                    response.responseStatus = responseStatus
                                    response.responseStatus.status = SetStatusCodeAndMessage(failedStatus)
                                    Return response
                                End If
                            End If

                            response.vinData = vinDataList.ToArray()

                            If vinRescueSheets.Count = 0 And hsnTsnRescueSheets.Count = 0 Then
                                Dim noResultStatus As Array = {"50004", "True", "1", "True", String.Empty, "Kein Ergebnis"}
                                response.responseStatus = responseStatus
                                response.responseStatus.status = SetStatusCodeAndMessage(noResultStatus)
                                Return response
                            End If

                            ' VIN rescue sheets take precedence: with 2 from the VIN entries and 5
                            ' from HSN/TSN, only the 2 are returned. HSN/TSN sheets are used only
                            ' when the VIN list is empty.
                            If vinRescueSheets.Count <= 0 And hsnTsnRescueSheets.Count > 0 Then
                                response.vehicleAndRescueSheetDataList = hsnTsnRescueSheets.ToArray()
                            Else
                                response.vehicleAndRescueSheetDataList = vinRescueSheets.ToArray()
                            End If
                    End Select

                    ' A response that echoes no externalIdType returns an empty one.
                    If response.externalIdType Is Nothing Then response.externalIdType = String.Empty
                    transactionData.responseSentTime = CDate(DateTime.Now.ToString())
                    transactionData.responseSentTimeSpecified = True

                    ' For every case but LICENCE the local status is sent. The VIN case never
                    ' assigns it, so a VIN result carries the statusType created at the start.
                    If searchType <> "LICENCE" Then
                        responseStatus.status = status
                        response.responseStatus = responseStatus
                    End If

                    response.transactionProcessingData = transactionData
                    Return response
                End If
            Else
                ' Reached when vehicleKey exists but hsnTsn, licence and vin are all Nothing.
                Dim missingKeyStatus As Array = {"0", "True", "1", "True", String.Empty, "Please specify any of the vehiclekey"}
                response.responseStatus = responseStatus
                response.responseStatus.status = SetStatusCodeAndMessage(missingKeyStatus)
                Return response
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps a six-value array in fixed order: message code, whether it is specified, severity code,
    ''' whether that is specified, severity text and message. For {"50002", "True", "1", "True", "",
    ''' text} it yields messageCode 50002 and severityCode 1, both specified, an empty severityText
    ''' and the text as Value. Values go through Convert, so "True" and "False" parse as Boolean and
    ''' the severity must fit in an Int16.
    ''' </summary>
    Private Function SetStatusCodeAndMessage(ByVal Status As Array) As statusType
        Dim lStatus As New statusType()
        lStatus.messageCode = Convert.ToInt32(Status(0))
        lStatus.messageCodeSpecified = Convert.ToBoolean(Status(1))
        lStatus.severityCode = Convert.ToInt16(Status(2))
        lStatus.severityCodeSpecified = Convert.ToBoolean(Status(3))
        lStatus.severityText = Convert.ToString(Status(4))
        lStatus.Value = Status(5).ToString()
        Return lStatus
    End Function

#End Region

End Class

''' <summary>
''' All state is Shared, so every instance of this class works on the same single ServiceHost.
''' Constructing another instance restarts that host rather than adding a second one.
''' </summary>
Class BradalinClientServiceHost

#Region "Member"
    Protected Shared mServiceHost As ServiceHost = Nothing
    Protected Shared mBaseAddress As Uri
    Protected Shared mServiceAddress As Uri
    Protected Shared mBinding As BasicHttpBinding
    Protected Shared mChannelFactory As ChannelFactory
#End Region

#Region "Constructors"


    Public Sub New(ByRef uClientDatabase As ClientDatabase,
                   ByRef uSettingsManager As SettingsManager,
                   ByRef uApplicationSettings As ApplicationSettings,
                   ByRef dorsarioMainForm As BradalinMainForm,
                   ByVal uPort As String)

        startService(uPort)
    End Sub

    ''' <summary>
    ''' Starts the host on the port taken from the global settings.
    ''' </summary>
    Public Sub New()

        startService()
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Closes the current host if one exists. The field keeps the closed host until startService
    ''' replaces it.
    ''' </summary>
    Public Shared Sub stopService()

        If mServiceHost IsNot Nothing Then
            mServiceHost.Close()
        End If
    End Sub

    Public Shared Sub startService()

        ' The port is read from the global settings of a newly created SettingsManager and
        ' converted to String for the overload below.
        startService(CType(New SettingsManager().getGlobalSetting().port, String))
    End Sub

    ''' <summary>
    ''' Order matters: the URL reservation is attempted first, then any running host is closed, and
    ''' only then is a new host built and opened. A call with a new port therefore moves the service
    ''' to that port.
    ''' </summary>
    Public Shared Sub startService(ByVal uPort As String)
        Dim ntAccount As String = String.Empty
        Dim netshArguments As String = String.Empty

        ' Ermitteln des NT Accounts der Anwendung
        Dim sid = New System.Security.Principal.SecurityIdentifier("S-1-1-0")
        ' Translate yields the account name of that SID in the system's language, so the urlacl
        ' user is not a fixed string.
        ntAccount = sid.Translate(GetType(System.Security.Principal.NTAccount)).ToString

        ' Erstellen der benötigten URI zur Portfreigabe
        netshArguments = "http add urlacl url=http://+:" + uPort + "/BradalinClientServices user=\\" + ntAccount + " listen=yes"

        ' Erstellen der StartInfo um zu kschecken ob der Port bereits reserviert wurde,
        ' und der user der url berechtigt ist
        Dim startInfo = New ProcessStartInfo("netsh", netshArguments)

        ' Als Administrator ausführen; the verb takes effect only through ShellExecute
        startInfo.Verb = "runas"

        ' Keine Standard Ausgabe umleiten, sonst kommt es bei einer Fehlermeldung zu einem Timeout der einfriert
        startInfo.RedirectStandardOutput = False

        ' Keine Fenster darstellen lassen, da dies die Anwendung irretiert
        startInfo.CreateNoWindow = True
        startInfo.WindowStyle = ProcessWindowStyle.Hidden

        ' ShellExecute, as the runas verb needs it; the window stays hidden through WindowStyle
        startInfo.UseShellExecute = True

        ' Ausführen des netsh Befehls; the host opens only once the reservation is made. When the
        ' user declines the elevation, the host is opened with the reservation there is.
        Try
            ' WaitForExit holds startup until netsh ends. Its exit code is not read, so a failed
            ' reservation does not stop the host from being opened.
            Using netshProcess As Process = Process.Start(startInfo)
                netshProcess.WaitForExit()
            End Using
        Catch ex As System.ComponentModel.Win32Exception When ex.NativeErrorCode = 1223
        End Try

        ' Closes the previous host before the shared fields are overwritten. Without this step the
        ' old host would keep its port.
        stopService()

        ' The base address uses localhost, which the + wildcard of the reservation covers. The
        ' service path has to match the reserved one.
        mBaseAddress = New Uri("http://localhost:" + uPort + "/BradalinClientServices")
        mServiceAddress = mBaseAddress

        mBinding = New BasicHttpBinding()
        ' 10 MB = 10 * 1024 * 1024
        mBinding.MaxReceivedMessageSize = 10485760

        ' Requests are answered on threads of their own (Mono does not pass them to the opening
        ' thread's synchronization context). They take the culture of the thread that opens the
        ' host, as the settings read by each request need a specific culture.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = Threading.Thread.CurrentThread.CurrentCulture

        ' A failure while creating or opening the host reaches the caller, which offers to
        ' switch the service off.
        Try
            ' Given the service type, the host creates the BradalinClientService instances that
            ' answer requests.
            mServiceHost = New ServiceHost(GetType(BradalinClientService), mBaseAddress)

            ' Add a MeXadata endpoint at this address.
            Dim smb As New ServiceMetadataBehavior()
            ' With HttpGetEnabled, the service description can be fetched by HTTP GET at the base
            ' address.
            smb.HttpGetEnabled = True
            ' The exporter keeps its default policy version (PolicyVersion.Default); Mono's
            ' MetadataExporter has no setter for it.

            mServiceHost.Description.Behaviors.Add(smb)

            ' Add the ServiceEndpoint at this address with
            ' The ServiceEndpoint is the contract to the client.
            mServiceHost.AddServiceEndpoint(GetType(IBradalinClientService), mBinding, String.Empty)

            ' Start the ServiceHost 
            mServiceHost.Open()

        Catch exp As Exception
            ' The host that did not open is dropped, so a later stop or start passes it.
            If mServiceHost IsNot Nothing Then mServiceHost.Abort()
            Throw
        End Try
    End Sub

#End Region

End Class

End Namespace
