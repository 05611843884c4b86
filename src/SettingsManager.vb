' Keeps the application's XML settings file and the shared in-memory copy deserialized from it,
' and serves activation, proxy, user preference, directory and font scaling data from that copy.
' Every constructor runs init, which points the shared file name at the given file, writes it with
' defaults if the user agrees, loads it and replaces the registered control fonts, so a new
' instance resets this state for all instances. Most setters follow the order Load, change one
' section, Save, so the file is the base and unsaved in-memory changes are dropped by the next
' Load. Activation data is stored encrypted per client installation entry, matched by MAC address
' for "pc" installations and by user otherwise, and it is decrypted and deserialized again on each
' query. Web service calls go through one shared adapter whose proxy and credentials come from the
' current user's configuration.
Imports System.ServiceModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography
Imports dorsario.utility
Imports dorsario.Database
Imports System.Drawing
Public Class SettingsManager


    ''' <summary>
    ''' Shared by every instance; each constructor overwrites it, so the instance constructed last
    ''' decides which file all instances load and save.
    ''' </summary>
    Private Shared mFilename As String
    ''' <summary>
    ''' The whole deserialized settings document, replaced as a whole by each Load; the getters
    ''' below read it and the setters write it back through Save.
    ''' </summary>
    Private Shared mSettings As DorsarioSettings
    ''' <summary>
    ''' Held in memory only and shared by all instances; it is never written to the settings file.
    ''' </summary>
    Private Shared mApplicationPatch As FileInfo
    Private mXmlDesirializationEvent As XmlDeserializationEvents

    ''' <summary>
    ''' Created lazily by getWebServiceAdapter and shared by all instances; its URL and proxy are
    ''' fixed when it is created.
    ''' </summary>
    Private Shared mDorsarioAdapterService As DorsarioAdapterService
    ''' <summary>
    ''' Appended after the server address and a slash to form the adapter URL.
    ''' </summary>
    Private Shared mDorsarioWebserviceAdapter As String

    ''' <summary>
    ''' Keys are "formName|controlName", mapped to the font the control had when registered; init
    ''' replaces the dictionary, dropping earlier registrations.
    ''' </summary>
    Private Shared mFormControlFontList As Dictionary(Of String, Font)
    Private Shared mDefaultFont As Font

    Friend Shared mAppEndDate As DateTime
    Friend Shared mAppEndDateWarnOffset As Integer

#Region "Constructors"
    ''' <summary>
    ''' The relative name is resolved against the process working directory.
    ''' </summary>
    Public Sub New()
        init("settings.xml")
    End Sub

    Public Sub New(ByVal uFileName As String)
        init(uFileName)
    End Sub
#End Region

    ''' <summary>
    ''' Built from the Windows domain and user name, prefixed with the first three letters of the
    ''' SessionName environment variable, upper-cased, when that variable exists: session "Console"
    ''' for user u in domain D gives "CON/D/u", and no variable gives "/D/u".
    ''' </summary>
    Public Shared Function getLogonId() As String
        If Environment.GetEnvironmentVariable("SessionName") Is Nothing Then
            Return "/" + SystemInformation.UserDomainName.ToString + "/" + SystemInformation.UserName.ToString
        Else
            Return Environment.GetEnvironmentVariable("SessionName").ToUpper.Substring(0, 3) + "/" + SystemInformation.UserDomainName.ToString + "/" + SystemInformation.UserName.ToString
        End If
    End Function

    ''' <summary>
    ''' Order matters: a missing file is written with defaults before Load, because Load reports an
    ''' unreadable file as an invalid configuration. Answering No leaves mFilename pointing at the
    ''' missing file and throws.
    ''' </summary>
    Private Sub init(ByVal uFilename As String)
        mFilename = uFilename
        mSettings = New DorsarioSettings

        If Not IO.File.Exists(uFilename) Then
            Dim lMessage = My.Resources.BradalinResource.configuration_file_missing_message
            If MsgBox(ResourceHelper.formatMessage(lMessage, uFilename), MsgBoxStyle.YesNo, My.Resources.BradalinResource.configuration_file_missing_title) _
            = MsgBoxResult.No Then
                Throw New exceptions.ConfigurationFileNotFoundException(uFilename)
            End If

            mSettings = New DorsarioSettings
            ' Writes the defaults so the Load below has a file to read; mSettings is then replaced
            ' by what is read back.
            Save(mSettings)
        End If

        Load()

        ' Recreated only after Load succeeds; when Load throws, the previous dictionary stays in
        ' place.
        mFormControlFontList = New Dictionary(Of String, Font)
    End Sub


    ''' <summary>
    ''' Only the controls directly in the collection are registered, not their children.
    ''' Dictionary.Add throws on a key already present, so registering the same form twice without a
    ''' new init fails.
    ''' </summary>
    Public Sub addControlsToControlList(ByVal uformName As String, ByVal uControlList As Control.ControlCollection)
        For Each lControl As Control In uControlList
            mFormControlFontList.Add(uformName + "|" + lControl.Name, lControl.Font)
        Next
    End Sub

    ''' <summary>
    ''' The registered font, or the default, is resized to its size times ScaleFactor raised to the
    ''' user's scaleLevel: with a factor f and level 2, an 8-point font becomes 8·f² points, level 0
    ''' keeps 8 and a negative level shrinks it. The new Font keeps only family and size, then
    ''' uFontStyle replaces any style the control had.
    ''' </summary>
    Public Function getScaledFontForControl(ByVal uForm As String, ByVal uControlName As String, ByVal uFontStyle As FontStyle) As Font
        ' The default for a control that was not registered is scaled once, below, as a registered
        ' font is.
        Dim lScaledFont As Font = New Font("Microsoft Sans Serif", 8)
        ' Compares the joined key with each entry; the first equal key wins, and dictionary keys
        ' are unique, so it finds what a key lookup would.
        For Each lKvp As KeyValuePair(Of String, Font) In mFormControlFontList
            If uForm + "|" + uControlName = lKvp.Key Then
                lScaledFont = lKvp.Value
                Exit For
            End If
        Next

        ' getUserConfiguration appends a default user entry in memory when the current user has
        ' none.
        lScaledFont = New Font(lScaledFont.Name, (lScaledFont.Size * (Math.Pow(DorsarioSettings.ScaleFactor, getUserConfiguration.appScale.scaleLevel))))
        lScaledFont = New Font(lScaledFont, uFontStyle)

        Return lScaledFont
    End Function

    ''' <summary>
    ''' Writes the given object, which need not be the shared copy, to mFilename; FileMode.Create
    ''' truncates an existing file, so afterwards the file holds exactly this serialization.
    ''' </summary>
    Public Sub Save(ByVal uSettings As DorsarioSettings)

        Util.writeToLog(Util.logMessageAction.ENTER, "")
        ' Einen XmlSerializer beschaffen
        Dim mySerializer As XmlSerializer = New XmlSerializer(GetType(DorsarioSettings))

        ' Eine Datei als Zielstrom spezifizieren
        Dim myFileStream As Stream = File.Open(mFilename, FileMode.Create, FileAccess.Write)

        ' Object in die Datei serialisieren
        mySerializer.Serialize(myFileStream, uSettings)

        ' Datei schließen
        myFileStream.Close()

        Util.writeToLog(Util.logMessageAction.LEAVE, "")

    End Sub

    ''' <summary>
    ''' Every failure, from a missing file to malformed XML, becomes InvalidConfigurationException
    ''' naming the file, and the original exception is not passed on. mSettings is assigned only
    ''' after Deserialize succeeds, so on failure it keeps its previous value.
    ''' </summary>
    Public Sub Load()
        Dim myFileStream As Stream = Nothing
        Try
            ' Einen XmlSerializer beschaffen
            Dim mySerializer As XmlSerializer = New XmlSerializer(GetType(DorsarioSettings))

            ' Einen Objektstrom spezifizieren
            myFileStream = File.Open(mFilename, FileMode.Open, FileAccess.Read)

            ' Das Objekt aus der Datei deserialisieren
            mSettings = mySerializer.Deserialize(myFileStream)

        Catch ex As Exception
            Throw New exceptions.InvalidConfigurationException(ResourceHelper.formatMessage(My.Resources.BradalinResource.InvalidConfigurationException_malformed_configuration_file, mFilename))
        Finally
            ' Den Strom (und damit die Datei) schließen, also when the file cannot be read, so a
            ' later Save can write it.
            If myFileStream IsNot Nothing Then myFileStream.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Enum.Parse maps a name such as "ApplicationData", or a numeric string, to the SpecialFolder
    ''' value; the match is case-sensitive and an unknown name throws ArgumentException.
    ''' </summary>
    Public Function GetSpecialFolder(ByVal folderID As String) As String
        Dim lFolder As Environment.SpecialFolder


        lFolder = [Enum].Parse(GetType(Environment.SpecialFolder), folderID)
        Return Environment.GetFolderPath(lFolder)
    End Function

    ''' <summary>
    ''' Inverse of getCustomerDataEncrypted: decrypts the customerData of the entry returned by
    ''' getClientInstallationDataWithCurrentMacAddress and deserializes it. A failed
    ''' deserialization, e.g. for a new installation without data, yields Nothing, while a failure
    ''' while decrypting is not caught and reaches the caller. Nothing is cached, so each call
    ''' decrypts again.
    ''' </summary>
    Public Function getClientActivationData() As activateApplicationResponseType

        Util.writeToLog(utility.Util.logMessageAction.ENTER, "")

        Dim lCustomerDataPlain As String = ""
        lCustomerDataPlain = PropertyProtector.Decrypt(mSettings.getClientInstallationDataWithCurrentMacAddress("").customerData, PropertyProtector.PropertyType.CustomerData)
        Dim lStringReader As StringReader = New StringReader(lCustomerDataPlain)

        Dim myactivateApplicationResponseTypeSerializer As New XmlSerializer(GetType(activateApplicationResponseType))

        Try
            ' LEAVE is logged before deserializing, so a successful call logs LEAVE once and a
            ' failed one twice.
            Util.writeToLog(utility.Util.logMessageAction.LEAVE, "Deserializing settings")
            Return myactivateApplicationResponseTypeSerializer.Deserialize(lStringReader)
        Catch ex As Exception
            Util.writeToLog(utility.Util.logMessageAction.LOG, "Expected Exception bei der Deserialisierung, z.B. bei Neuanlage")
        End Try

        Util.writeToLog(utility.Util.logMessageAction.LEAVE, "")
        Return Nothing
    End Function

    ''' <summary>
    ''' Produces the value kept in customerData: the response is serialized to XML in memory and
    ''' that text is encrypted as customer data.
    ''' </summary>
    Public Function getCustomerDataEncrypted(ByRef uActivationResponse As activateApplicationResponseType) As String
        Dim lClientInfo As New utility.clsComputerInfo
        Dim mySerializer As New XmlSerializer(GetType(activateApplicationResponseType))
        Dim myMemoryStream As New MemoryStream()

        mySerializer.Serialize(myMemoryStream, uActivationResponse)

        ' Im MemoryStream den Text finden und in einen String kopieren
        Dim mySReader As New StreamReader(myMemoryStream)
        ' Serialize leaves the stream position at its end; without rewinding, ReadToEnd would read
        ' nothing and an encrypted empty value would be stored.
        mySReader.BaseStream.Seek(0, SeekOrigin.Begin)
        Dim lCustomerData As String = mySReader.ReadToEnd()
        Return PropertyProtector.Encrypt(lCustomerData, PropertyProtector.PropertyType.CustomerData)
    End Function

    ''' <summary>
    ''' True when any entry with the given right id has started (validfrom not after today) and
    ''' either has no end date (equal to Nothing) or ends today or later. An expired or not yet
    ''' valid entry does not stop the search, so a second entry with the same id can still grant the
    ''' right. Missing activation data, customer or rights list gives False.
    ''' </summary>
    Public Function hasCustomerRight(ByVal uCustomerRight As Integer) As Boolean
        Dim lClientActivationResponse As activateApplicationResponseType = getClientActivationData()
        If lClientActivationResponse Is Nothing Then
            Return False
        ElseIf lClientActivationResponse.datCustomer Is Nothing Then
            Return False
        ElseIf lClientActivationResponse.datCustomer.rdbright Is Nothing Then
            Return False
        End If

        For Each lCustomerRight As customerRightType In lClientActivationResponse.datCustomer.rdbright
            If lCustomerRight.rightid = uCustomerRight Then
                Util.writeToLog(dorsario.utility.Util.logMessageAction.LOG, "right id " & uCustomerRight)

                ' A right that starts after today is skipped without a log entry.
                If lCustomerRight.validfrom <= Date.Today Then
                    If lCustomerRight.validuntil = Nothing Then
                        Util.writeToLog(dorsario.utility.Util.logMessageAction.LOG, "enable right id " & uCustomerRight & " validfrom=" & lCustomerRight.validfrom & " validuntil=" & lCustomerRight.validuntil & " - validuntil empty")
                        Return True
                    ElseIf lCustomerRight.validuntil >= Date.Today Then
                        Util.writeToLog(dorsario.utility.Util.logMessageAction.LOG, "enable right id " & uCustomerRight & " validfrom=" & lCustomerRight.validfrom & " validuntil=" & lCustomerRight.validuntil & " - validuntil in future")
                        Return True
                    Else
                        Util.writeToLog(dorsario.utility.Util.logMessageAction.LOG, "disable right id " & uCustomerRight & " validfrom=" & lCustomerRight.validfrom & " validuntil=" & lCustomerRight.validuntil)
                    End If
                End If
            End If
        Next
        ' Also reached when the id exists but none of its entries is valid today.
        Util.writeToLog(dorsario.utility.Util.logMessageAction.LOG, "unknown right id " & uCustomerRight)
        Return False
    End Function

    Public Function getSettings() As DorsarioSettings
        Return mSettings
    End Function


    ''' <summary>
    ''' Reuses the shared adapter across calls and instances; pass uReinit True after the server
    ''' address or proxy settings change, because URL and proxy are set only here.
    ''' </summary>
    Public Function getWebServiceAdapter(Optional ByVal uReinit As Boolean = False) As DorsarioAdapterService
        If mDorsarioAdapterService Is Nothing Or uReinit Then
            mDorsarioAdapterService = New DorsarioAdapterService
            ' SoapHttpClientProtocol.Timeout is in milliseconds, so this is 100 seconds.
            mDorsarioAdapterService.Timeout = 100000
            mDorsarioAdapterService.Url = getSettings.clientSettings.serverDorsario + "/" + mDorsarioWebserviceAdapter

            attachProxy(mDorsarioAdapterService)
        End If

        Return mDorsarioAdapterService
    End Function

    ''' <summary>
    ''' Sets the proxy from the current user's configuration in two steps: the address according to
    ''' configType, then credentials according to proxyUserAuthenticationType. NONE sets Proxy to
    ''' Nothing and returns before the credential step.
    ''' </summary>
    Private Sub attachProxy(ByRef uWebRequest As System.Web.Services.Protocols.SoapHttpClientProtocol)
        Dim lProxyConfiguration As DorsarioSettings.ProxyConfiguration = getUserConfiguration.proxyConfiguration
        Dim lProxyConfigType As DorsarioSettings.ProxyConfigType = lProxyConfiguration.configType
        Dim lProxy As System.Net.WebProxy = Nothing

        Select Case lProxyConfigType
            Case DorsarioSettings.ProxyConfigType.SYSTEM
                'Use System Proxy
                If Util.GetProxyServerPort > 0 Then
                    lProxy = New System.Net.WebProxy(Util.GetProxyServerName, Util.GetProxyServerPort)
                Else
                    lProxy = New System.Net.WebProxy(Util.GetProxyServerName)
                End If

                If lProxy.Address Is Nothing Then : Util.writeToLog(Util.logMessageAction.LOG, "use system proxy with unspecified address!")
                Else : Util.writeToLog(Util.logMessageAction.LOG, "use system proxy with uri '" & lProxy.Address.AbsoluteUri & "'")
                End If

            Case DorsarioSettings.ProxyConfigType.MANUAL
                'Use manual configured Proxy
                Dim lProxyUri = lProxyConfiguration.proxyServer.Trim
                ' Example: server " host " and port "8080" give "host:8080"; a blank port leaves
                ' "host".
                If lProxyConfiguration.proxyServerPort.Trim <> "" Then lProxyUri += ":" + lProxyConfiguration.proxyServerPort.Trim
                Util.writeToLog(Util.logMessageAction.LOG, "use configured proxy with uri '" + lProxyUri + "'")
                ' The True argument makes the proxy bypass local addresses.
                lProxy = New System.Net.WebProxy(lProxyUri, True)

            Case DorsarioSettings.ProxyConfigType.NONE
                'Use no Proxy
                uWebRequest.Proxy = lProxy
                Return

        End Select

        Dim lProxyCredentials As DorsarioSettings.ProxyUserAuthentication = lProxyConfiguration.proxyUserAuthentication
        Dim lProxyCredentialType As DorsarioSettings.ProxyCredentialType = lProxyCredentials.proxyUserAuthenticationType
        ' Cleared first, so a credential type other than SYSTEM or MANUAL sends no credentials.
        lProxy.Credentials = Nothing

        Select Case lProxyCredentialType
            Case DorsarioSettings.ProxyCredentialType.SYSTEM
                'Use System Windows Credentials
                lProxy.Credentials = System.Net.CredentialCache.DefaultCredentials
                Util.writeToLog(Util.logMessageAction.LOG, "use system default credentials")
            Case DorsarioSettings.ProxyCredentialType.MANUAL
                'Use manually Configured Credentials
                Util.writeToLog(Util.logMessageAction.LOG, "use manually configured credentials")
                ' The password stays encrypted in the settings and is decrypted only here, when
                ' the credential is built.
                lProxy.Credentials = New Net.NetworkCredential(lProxyCredentials.proxyUser, PropertyProtector.Decrypt(lProxyCredentials.proxyPassword, PropertyProtector.PropertyType.ProxyPassword))
        End Select

        uWebRequest.Proxy = lProxy

    End Sub

    ''' <summary>
    ''' Loads first, so the update starts from the file, and saves at the end together with the
    ''' user-settings cleanup. For installation type "pc", in any case, entries are matched by
    ''' client number or by this machine's MAC address; otherwise user name and domain are the
    ''' criterion.
    ''' </summary>
    Public Sub addOrReplaceClientInstallationData(ByVal mActivationResponse As activateApplicationResponseType, Optional ByVal username As String = "", Optional ByVal userDomain As String = "")
        Load()
        Dim lClientInstallationData As DorsarioSettings.clientInstallationData
        Dim lindexCounter As Integer = 0
        Dim dbUsername As String
        Dim dbUserDomain As String
        Dim indexToReplaceOLD As List(Of Integer)

        Dim indexToReplaceNew As Integer = -1
        Dim installdatacntr As Integer = 0
        Dim userindex As Integer = -1
        indexToReplaceOLD = New List(Of Integer)

        Dim macAddress = utility.clsComputerInfo.GetMACAddress
        If String.Compare(getSettings.clientSettings.installationType, "pc", True) = 0 Then
            'Windows - an MAC-Adresse gebunden
            For Each lClientInstallationData In mSettings.clientInstallationList 'existing Client installations
                ' Every matching entry is noted: the first becomes the one to update and later
                ' ones are collected for removal, so afterwards at most one entry has this client
                ' number or MAC address.
                If lClientInstallationData.clientNumber = mActivationResponse.clientInstallationData.clientNumber Or lClientInstallationData.macAddress = macAddress Then
                    If Not indexToReplaceNew = -1 Then
                        indexToReplaceOLD.Add(lindexCounter)
                    Else
                        indexToReplaceNew = lindexCounter
                    End If
                End If

                lindexCounter = lindexCounter + 1
            Next
            If indexToReplaceNew > -1 Then
                ' The entry is copied out, changed and stored back at its index, which keeps the
                ' change whether the entry type is a structure or a class.
                lClientInstallationData = mSettings.clientInstallationList.Item(indexToReplaceNew)
                lClientInstallationData.clientNumber = mActivationResponse.clientInstallationData.clientNumber
                lClientInstallationData.customerData = getCustomerDataEncrypted(mActivationResponse)
                lClientInstallationData.macAddress = macAddress
                lClientInstallationData.validFrom = mActivationResponse.clientInstallationData.validFrom
                lClientInstallationData.validUntil = mActivationResponse.clientInstallationData.validUntil
                mSettings.clientInstallationList.Item(indexToReplaceNew) = lClientInstallationData

                If indexToReplaceOLD.Count > 0 Then
                    ' Removal runs from the highest collected index down, so the lower indices
                    ' stay valid: with matches at 1, 3 and 4, entry 1 is updated, then 4 and 3 are
                    ' removed.
                    For lposCntr = indexToReplaceOLD.Count - 1 To 0 Step -1
                        mSettings.clientInstallationList.RemoveAt(indexToReplaceOLD.Item(lposCntr))
                    Next
                End If
            Else
                lClientInstallationData = New DorsarioSettings.clientInstallationData(getCustomerDataEncrypted(mActivationResponse), mActivationResponse.clientInstallationData.clientNumber, macAddress, mActivationResponse.clientInstallationData.validFrom, mActivationResponse.clientInstallationData.validUntil)
                mSettings.clientInstallationList.Add(lClientInstallationData)
            End If
        Else
            'Userdomain und Username als Kriterium
            If String.IsNullOrEmpty(username) Then
                dbUsername = SystemInformation.UserName
            Else
                dbUsername = username
            End If

            If String.IsNullOrEmpty(userDomain) Then
                dbUserDomain = SystemInformation.UserDomainName
            Else
                dbUserDomain = userDomain
            End If

            If String.Compare(getSettings.getClientInstallationDataWithCurrentMacAddress("").userDomain, userDomain, True) = 0 And String.Compare(getSettings.getClientInstallationDataWithCurrentMacAddress("").username, username, True) = 0 Then
                If Not userindex = -1 Then
                    indexToReplaceOLD.Add(installdatacntr)
                Else
                    userindex = installdatacntr
                End If
            End If
            installdatacntr = installdatacntr + 1

            If userindex > -1 Then
                lClientInstallationData = mSettings.clientInstallationList.Item(userindex)
                lClientInstallationData.clientNumber = mActivationResponse.clientInstallationData.clientNumber
                lClientInstallationData.customerData = getCustomerDataEncrypted(mActivationResponse)
                lClientInstallationData.macAddress = macAddress
                lClientInstallationData.validFrom = mActivationResponse.clientInstallationData.validFrom
                lClientInstallationData.validUntil = mActivationResponse.clientInstallationData.validUntil
                mSettings.clientInstallationList.Item(userindex) = lClientInstallationData

                If indexToReplaceOLD.Count > 0 Then
                    For lposCntr = indexToReplaceOLD.Count - 1 To 0 Step -1
                        mSettings.clientInstallationList.RemoveAt(indexToReplaceOLD.Item(lposCntr))
                    Next
                End If
            Else
                lClientInstallationData = New DorsarioSettings.clientInstallationData(getCustomerDataEncrypted(mActivationResponse), mActivationResponse.clientInstallationData.clientNumber, dbUsername, dbUserDomain, macAddress, mActivationResponse.clientInstallationData.validFrom, mActivationResponse.clientInstallationData.validUntil)
                mSettings.clientInstallationList.Add(lClientInstallationData)
            End If
        End If

        ' May save on its own when it adds a user entry; the Save below writes the installation
        ' change in either case.
        addOrReplaceUserSettings()
        Save(mSettings)
    End Sub

    ''' <summary>
    ''' Matching ignores case; with several entries for the current Windows user the last one is
    ''' returned. When no entry exists, a default entry is appended to the in-memory list without
    ''' saving and returned; the next Load drops it unless it is saved before.
    ''' </summary>
    Public Function getUserConfiguration() As DorsarioSettings.UserConfiguration
        Dim lCntr As Integer
        Dim li As New List(Of Integer)
        lCntr = 0
        Dim lIndexToReplaceNew As Integer = -1
        Dim lUserConfiguration As DorsarioSettings.UserConfiguration = Nothing

        For Each lUserConfiguration In mSettings.userSettingsList
            If lUserConfiguration.user.ToLower = SystemInformation.UserName.ToLower Then
                lIndexToReplaceNew = lCntr
                lUserConfiguration = mSettings.userSettingsList(lIndexToReplaceNew)
            End If

            lCntr = lCntr + 1
        Next

        If lIndexToReplaceNew > -1 Then
            lUserConfiguration = mSettings.userSettingsList(lIndexToReplaceNew)
            lUserConfiguration.validateElements()
            Return lUserConfiguration
        Else
            Dim lAppSettings = New DorsarioSettings.UserConfiguration
            mSettings.userSettingsList.Add(lAppSettings)
            lAppSettings.validateElements()
            Return lAppSettings
        End If
    End Function

    Public Function getProxyPassword(ByVal uEncryptedPassword As String) As String
        Return PropertyProtector.Decrypt(uEncryptedPassword, PropertyProtector.PropertyType.ProxyPassword)
    End Function

    ''' <summary>
    ''' Keeps the first entry whose user matches the current Windows user, ignoring case, and
    ''' removes later ones, so afterwards getUserConfiguration, which returns the last match,
    ''' returns this same entry. Removals are not saved here, so the caller saves them. With no
    ''' matching entry a default one is appended and saved at once.
    ''' </summary>
    Public Sub addOrReplaceUserSettings()
        Dim lCntr As Integer
        Dim li As New List(Of Integer)
        lCntr = 0
        Dim lindexToReplaceNew As Integer = -1
        Dim lUserConfiguration As DorsarioSettings.UserConfiguration

        For Each lUserConfiguration In mSettings.userSettingsList
            If lUserConfiguration.user.ToLower = SystemInformation.UserName.ToLower Then
                If lindexToReplaceNew = -1 Then
                    lindexToReplaceNew = lCntr
                Else
                    li.Add(lCntr)
                End If
            End If
            lCntr = lCntr + 1
        Next

        If lindexToReplaceNew > -1 Then
            lUserConfiguration = mSettings.userSettingsList(lindexToReplaceNew)
            If Not li.Count = 0 Then
                For lposCntr = li.Count - 1 To 0 Step -1
                    mSettings.userSettingsList.RemoveAt(li(lposCntr))
                Next
            End If
        Else
            Dim lAppSettings = New DorsarioSettings.UserConfiguration
            mSettings.userSettingsList.Add(lAppSettings)
            Save(mSettings)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the current user's first entry with the given configuration and drops later ones,
    ''' or appends it, then saves. There is no Load first, so the save also writes other in-memory
    ''' changes, such as a default entry added by getUserConfiguration.
    ''' </summary>
    Public Sub addOrReplaceUserConfiguration(ByVal uNewUserConfiguration As DorsarioSettings.UserConfiguration)

        Dim lCntr As Integer
        Dim li As New List(Of Integer)
        lCntr = 0
        Dim lIndexToReplaceNew As Integer = -1
        Dim lUserConfiguration As Object

        For Each lUserConfiguration In mSettings.userSettingsList
            ' Compared with exact case, through late binding, as lUserConfiguration is typed
            ' Object.
            If lUserConfiguration.user = SystemInformation.UserName Then
                If lIndexToReplaceNew = -1 Then
                    lIndexToReplaceNew = lCntr
                Else
                    li.Add(lCntr)
                End If
            End If
            lCntr = lCntr + 1
        Next

        If lIndexToReplaceNew > -1 Then
            mSettings.userSettingsList.Item(lIndexToReplaceNew) = uNewUserConfiguration
            If Not li.Count = 0 Then
                For lposCntr = li.Count - 1 To 0 Step -1
                    mSettings.userSettingsList.RemoveAt(li(lposCntr))
                Next
            End If
        Else
            mSettings.userSettingsList.Add(uNewUserConfiguration)
        End If

        Save(mSettings)
    End Sub

    ''' <summary>
    ''' For "pc" installations returns the first entry with this machine's MAC address; otherwise
    ''' the first entry with the same user and domain, falling back to the first entry with the same
    ''' user only. No match throws ClientInstallationDataNotFoundException.
    ''' </summary>
    Public Function getClientInstallationData() As DorsarioSettings.clientInstallationData
        Dim lClientInstallationData As DorsarioSettings.clientInstallationData

        If String.Compare(getSettings.clientSettings.installationType, "pc", True) = 0 Then
            'Windows - an MAC-Adresse gebunden
            Dim macAddress = utility.clsComputerInfo.GetMACAddress
            For Each lClientInstallationData In mSettings.clientInstallationList
                If lClientInstallationData.macAddress = macAddress Then
                    Util.writeToLog(Util.logMessageAction.LOG, "Client installation for PC found [MAC=" + macAddress + "]")
                    Return lClientInstallationData
                End If
            Next
        Else
            'TerminalServer/Citrix - hier kein Geräthash, sondern Username/Userdomain
            Dim lUsername As String = ""
            Dim lUserDomain As String = ""

            lUsername = SystemInformation.UserName
            lUserDomain = SystemInformation.UserDomainName
            If lUserDomain Is Nothing Then : lUserDomain = ""
            End If
            Try
                'Try to find customer installation for user/userdomain 
                For Each lClientInstallationData In mSettings.clientInstallationList
                    If lClientInstallationData.username = lUsername And lClientInstallationData.userDomain = lUserDomain Then
                        Util.writeToLog(Util.logMessageAction.LOG, "Client installation for citrix/terminal server [username/user domain] found")
                        Return lClientInstallationData
                    End If
                Next

                'in case no customerdata for userdomain can be found, try find customer installation for user 
                For Each lClientInstallationData In mSettings.clientInstallationList
                    If lClientInstallationData.username = lUsername Then
                        Util.writeToLog(Util.logMessageAction.LOG, "Client installation for citrix/terminal server [username] found")
                        Return lClientInstallationData
                    End If
                Next
            Catch ex As Exception
                Util.writeToLog(Util.logMessageAction.LOG, "Exception durcing client installation for citrix/terminal server retrieval")
            End Try
        End If

        Throw New exceptions.ClientInstallationDataNotFoundException("")
    End Function

    Public Sub setDatabaseFile()
        setDatabaseFile("dorsario.db")
    End Sub

    Public Sub setDatabaseFile(ByVal uDatabaseFile As String)
        validateDatabaseFile(uDatabaseFile, True)
    End Sub

    ''' <summary>
    ''' Accepts the name when the file exists as given (relative to the working directory), under
    ''' dataDir, or under dataDir's full path: "dorsario.db" with dataDir "C:\data" passes when
    ''' "C:\data\dorsario.db" exists. A blank or whitespace-only name throws
    ''' InvalidConfigurationException.
    ''' </summary>
    Public Sub validateDatabaseFile(ByVal uDatabaseFile As String, Optional ByVal uSaveSetting As Boolean = False)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        If uDatabaseFile.Trim.Equals("") Then
            Throw New exceptions.InvalidConfigurationException(ResourceHelper.getMessage("InvalidConfigurationException_empty_client_db", New String() {"dorsario.db"}))
        End If

        If IO.File.Exists(uDatabaseFile) Or IO.File.Exists(Path.Combine(mSettings.clientSettings.dataDir, uDatabaseFile)) Or IO.File.Exists(Path.Combine(Util.getFullDirectoryName(mSettings.clientSettings.dataDir), uDatabaseFile)) Then
            lSettings.databaseFile = uDatabaseFile
        Else
            Throw New exceptions.ClientDatabaseNotFoundException(uDatabaseFile, True)
        End If

        ' Without uSaveSetting the file is untouched; the name reaches at most the in-memory
        ' settings, which the next Load replaces.
        If uSaveSetting Then
            mSettings.clientSettings = lSettings
            Save(mSettings)
        End If

    End Sub

    ''' <summary>
    ''' The pattern of the setters below: Load first, which drops unsaved in-memory changes, change
    ''' one field of clientSettings, assign the section back and Save. Assigning back is what keeps
    ''' the change if ClientConfiguration is a structure.
    ''' </summary>
    Public Sub setDorsarioServerUrl(ByVal uDorsarioServerUrl As String)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        lSettings.serverDorsario = uDorsarioServerUrl

        mSettings.clientSettings = lSettings
        Save(mSettings)
    End Sub

    Public Sub setRescuecardLanguagelist(ByVal uRescuecardLanguagelist As List(Of String))
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        ' The old list is cleared and then replaced by the caller's list object itself, so later
        ' changes the caller makes to that list show in the in-memory settings until the next
        ' Load.
        lSettings.rescuecardLanguagelist.Clear()
        lSettings.rescuecardLanguagelist = uRescuecardLanguagelist

        mSettings.clientSettings = lSettings
        Save(mSettings)
    End Sub

    Public Sub setDorsarioDataLanguagelist(ByVal uDorsarioDataLanguagelist As List(Of String))
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        lSettings.dorsarioDataLanguagelist = uDorsarioDataLanguagelist

        mSettings.clientSettings = lSettings
        Save(mSettings)
    End Sub

    Public Sub setDataDir(ByVal uDataDir As String)
        validateDataDir(uDataDir, True, True)
    End Sub

    ''' <summary>
    ''' Reads the in-memory value without Load; it may be relative, as validateDataDir stores the
    ''' path as passed.
    ''' </summary>
    Public Function getDataDir() As String
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings
        Return lSettings.dataDir
    End Function

    ''' <summary>
    ''' The directory must exist as given or as resolved by Util.getFullDirectoryName; an
    ''' InvalidDirectoryException from that resolution is reported as DataDirNotFoundException. The
    ''' stored value is the path as passed, while the image and pdf check uses the full path.
    ''' </summary>
    Public Sub validateDataDir(ByVal uDataDir As String, Optional ByVal uSaveSettings As Boolean = False, Optional ByVal uCreateSubDirs As Boolean = True)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        Try
            If Directory.Exists(uDataDir) Or Directory.Exists(Util.getFullDirectoryName(uDataDir)) Then
                lSettings.dataDir = uDataDir
            Else
                Throw New exceptions.DataDirNotFoundException(uDataDir)
            End If
        Catch ex As exceptions.InvalidDirectoryException
            Throw New exceptions.DataDirNotFoundException(uDataDir)
        End Try

        ' Saved with uSaveSettings before the subfolder check, so a directory that then fails that
        ' check is already stored.
        If uSaveSettings Then
            mSettings.clientSettings = lSettings
            Save(mSettings)
        End If

        Try
            validateDataOrUpdateDirectoryStructure(Util.getFullDirectoryName(lSettings.dataDir), uCreateSubDirs)
        Catch ex As exceptions.BradalinDirectoryNotFoundException
            ' A missing subfolder is reported with its own path, not the data directory.
            Throw New exceptions.DataDirNotFoundException(ex.getDirectory)
        End Try

    End Sub

    Public Sub setUpdateDir(ByVal uUpdateDir As String, ByVal uCreateMissingSubdirs As Boolean)
        validateUpdateDir(uUpdateDir, True, uCreateMissingSubdirs)
    End Sub

    Public Sub validateUpdateDir(ByVal uUpdateDir As String, Optional ByVal uSaveSettings As Boolean = False, Optional ByVal uCreateSubDirs As Boolean = True)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        Try
            If Directory.Exists(uUpdateDir) Or Directory.Exists(Util.getFullDirectoryName(uUpdateDir)) Then
                lSettings.updateDir = uUpdateDir
            Else
                Throw New exceptions.UpdateDirNotFoundException(uUpdateDir)
            End If
        Catch ex As exceptions.InvalidDirectoryException
            Throw New exceptions.UpdateDirNotFoundException(uUpdateDir)
        End Try

        If uSaveSettings Then
            mSettings.clientSettings = lSettings
            Save(mSettings)
        End If

        Try
            validateDataOrUpdateDirectoryStructure(Path.Combine(Util.getFullDirectoryName(lSettings.updateDir), "data"), uCreateSubDirs)
        Catch ex As exceptions.BradalinDirectoryNotFoundException
            Throw New exceptions.UpdateDirNotFoundException(ex.getDirectory)
        End Try
    End Sub

    ''' <summary>
    ''' Checks image before pdf; without creation, the first missing one is thrown.
    ''' Directory.CreateDirectory also creates missing parent folders, such as "data" under an
    ''' update directory.
    ''' </summary>
    Private Sub validateDataOrUpdateDirectoryStructure(ByVal uDirectory As String, ByVal uCreateMissingSubdirs As Boolean)
        If Not Directory.Exists(Path.Combine(uDirectory, "image")) Then
            If uCreateMissingSubdirs Then
                Directory.CreateDirectory(Path.Combine(uDirectory, "image"))
            Else
                Throw New exceptions.BradalinDirectoryNotFoundException(Path.Combine(uDirectory, "image"))
            End If
        End If

        If Not Directory.Exists(Path.Combine(uDirectory, "pdf")) Then
            If uCreateMissingSubdirs Then
                Directory.CreateDirectory(Path.Combine(uDirectory, "pdf"))
            Else
                Throw New exceptions.BradalinDirectoryNotFoundException(Path.Combine(uDirectory, "pdf"))
            End If
        End If
    End Sub

    Public Sub setUpdateType(ByVal uUpdateType As String)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        lSettings.updateType = uUpdateType

        mSettings.clientSettings = lSettings
        Save(mSettings)
    End Sub

    Public Sub setLastUpdate(ByVal uLastUpdate As String)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        lSettings.lastUpdate = uLastUpdate

        mSettings.clientSettings = lSettings
        Save(mSettings)
    End Sub

    Public Sub setUpdateTime(ByVal uUpdateTime As String)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        lSettings.updateTime = uUpdateTime

        mSettings.clientSettings = lSettings
        Save(mSettings)
    End Sub

    Public Sub setUpdateWeekday(ByVal uUpdateWeekday As String)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        lSettings.updateWeekday = uUpdateWeekday

        mSettings.clientSettings = lSettings
        Save(mSettings)
    End Sub

    Public Sub setServerDorsario(ByVal uServerDorsario As String)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        lSettings.serverDorsario = uServerDorsario

        mSettings.clientSettings = lSettings
        Save(mSettings)
    End Sub

    ''' <summary>
    ''' Stores the enum member's name, not its number.
    ''' </summary>
    Public Sub setUpdateStatus(ByVal uUpdateStatus As DorsarioSettings.UpdateStatusType)
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings

        lSettings.updateStatus = uUpdateStatus.ToString

        mSettings.clientSettings = lSettings
        Save(mSettings)
    End Sub

    ''' <summary>
    ''' An empty value, and Nothing, which Visual Basic compares equal to "", store "Pc"; the
    ''' installation-type checks in this class compare with "pc" ignoring case, so this selects the
    ''' MAC-bound mode.
    ''' </summary>
    Public Sub setInstallationType(ByVal uInstallationType As String)
        Util.writeToLog(Util.logMessageAction.ENTER, "")
        Load()
        Dim lSettings As DorsarioSettings.ClientConfiguration = mSettings.clientSettings
        If uInstallationType = "" Then
            lSettings.installationType = "Pc"
        Else
            lSettings.installationType = uInstallationType
        End If

        mSettings.clientSettings = lSettings
        Save(mSettings)
        Util.writeToLog(Util.logMessageAction.LEAVE, "")
    End Sub


    ''' <summary>
    ''' Loads first, overwrites port and enabled of the client services section, and saves.
    ''' </summary>
    Public Sub setGlobalSettings(ByVal portNumber As Integer, ByVal activeState As Boolean)
        Load()
        Dim lSettings As DorsarioSettings.BradalinClientServicesConfiguration = mSettings.bradalinClientServices

        lSettings.port = portNumber
        lSettings.enabled = activeState

        mSettings.bradalinClientServices = lSettings
        Save(mSettings)
    End Sub

    ''' <summary>
    ''' Returns a new object holding only port and enabled, so changing it leaves the settings as
    ''' they are; setGlobalSettings stores such changes.
    ''' </summary>
    Public Function getGlobalSetting() As DorsarioSettings.BradalinClientServicesConfiguration
        Dim lGlobalSettings As New DorsarioSettings.BradalinClientServicesConfiguration

        lGlobalSettings.port = mSettings.bradalinClientServices.port
        lGlobalSettings.enabled = mSettings.bradalinClientServices.enabled

        Return lGlobalSettings
    End Function

    ''' <summary>
    ''' Detects the session kind from the first three letters of SessionName, upper-cased:
    ''' "RDP-Tcp#5" gives "TerminalServer", "ICA" gives its own type, anything else "Pc". It only
    ''' reports the kind; setInstallationType stores one.
    ''' </summary>
    Public Function getInstallationType()
        Util.writeToLog(Util.logMessageAction.ENTER, "")
        Dim lType As String = "Pc"
        Util.writeToLog(Util.logMessageAction.LOG, "Get session name from environment")
        Util.writeToLog(Util.logMessageAction.LOG, "session name: " + Environment.GetEnvironmentVariable("SessionName"))
        Try
            ' A missing variable (ToUpper on Nothing) or a name shorter than three characters
            ' throws here, and the catch keeps the default "Pc".
            Select Case Environment.GetEnvironmentVariable("SessionName").ToUpper.Substring(0, 3)
                Case = "ICA"
                    lType = "Citrix"
                Case "RDP"
                    lType = "TerminalServer"
                Case Else
                    lType = "Pc"
            End Select

        Catch ex As Exception
            Util.writeToLog(Util.logMessageAction.LOG, "Exception during session type retrieval defdaulting to installation type '" + lType + "'")
        End Try
        Util.writeToLog(Util.logMessageAction.LEAVE, "")
        Return lType
    End Function


    ''' <summary>
    ''' These getters go through getUserConfiguration, so for a user without an entry they return
    ''' the defaults of a new UserConfiguration and leave that entry unsaved in memory.
    ''' </summary>
    Public Function getListboxAutoopen() As Boolean
        Dim lAppConfiguration As DorsarioSettings.UserConfiguration = getUserConfiguration()
        Return lAppConfiguration.listboxAutoOpen
    End Function

    Public Function getProxyConfiguration() As DorsarioSettings.ProxyConfiguration
        Dim lAppConfiguration As DorsarioSettings.UserConfiguration = getUserConfiguration()
        Return lAppConfiguration.proxyConfiguration
    End Function

    Public Function usesProxy() As Boolean
        Dim lAppConfiguration As DorsarioSettings.UserConfiguration = getUserConfiguration()

        ' Anything other than NONE, i.e. SYSTEM or MANUAL, counts as using a proxy.
        Return Not (lAppConfiguration.proxyConfiguration.configType = DorsarioSettings.ProxyConfigType.NONE)
    End Function

    Public Function getRescuecardAutoopen() As Boolean
        Dim lAppConfiguration As DorsarioSettings.UserConfiguration = getUserConfiguration()
        Return lAppConfiguration.rescuecardAutoOpen
    End Function

    ''' <summary>
    ''' Collects the logon id and IP address, the customer and client numbers from the decrypted
    ''' activation data, and a client key built from the stored MAC address. Without an installation
    ''' entry the numbers stay unset and the key is built from Nothing; any other failure, including
    ''' missing activation data, becomes InvalidConfigurationException("clientData").
    ''' </summary>
    Public Function getClientDataForServerRequest() As registeredClientDataType
        Dim lRegisteredClientData As New registeredClientDataType
        Dim lUserData As New userDataType
        Dim lClientInstallationData As DorsarioSettings.clientInstallationData
        Dim lClientIpAddress As New utility.clsComputerInfo
        Dim lClientMacAddress As String = Nothing

        lUserData.logonId = SettingsManager.getLogonId
        lUserData.ipAddress = lClientIpAddress.getIpAddress()

        Try
            lClientInstallationData = getClientInstallationData()
            If lClientInstallationData.customerData Is Nothing Then
                Util.writeToLog(Util.logMessageAction.LOG, "Client installation data NOT found")
            Else
                Util.writeToLog(Util.logMessageAction.LOG, "Client installation data found")
                ' Each of these two calls decrypts and deserializes the customer data again.
                lRegisteredClientData.datCustomerNumber = getClientActivationData.datCustomer.datCustomerNumber
                lRegisteredClientData.clientNumber = getClientActivationData.clientInstallationData.clientNumber
                lClientMacAddress = lClientInstallationData.macAddress
            End If

        Catch ex As Exception
            If Not TypeOf ex Is exceptions.ClientInstallationDataNotFoundException Then _
                Throw New exceptions.InvalidConfigurationException("clientData")
        End Try

        lRegisteredClientData.clientIsoLangCode = getUserConfiguration.rescuecardLanguage
        lRegisteredClientData.clientIdentificationKey = lClientIpAddress.getClientIdentificationKey(lClientMacAddress, "", "")
        lRegisteredClientData.userData = lUserData

        Return lRegisteredClientData
    End Function

    ''' <summary>
    ''' The stored text must match uTimeFormat exactly, and the invariant culture keeps parsing
    ''' independent of the user's locale; a mismatch throws FormatException.
    ''' </summary>
    Public Function getLastUpdateDate(ByVal uTimeFormat As String) As DateTime
        Dim lDateString As String = getSettings.clientSettings.lastUpdate
        Return DateTime.ParseExact(lDateString, uTimeFormat, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The folder of the file must exist; the file itself is checked in CheckDatabaseAndGet.
    ''' </summary>
    Friend Function DatabaseSetting(ByVal uDatabaseFile As String) As ClientDatabase
        If Not Directory.Exists(Path.GetDirectoryName(uDatabaseFile)) Then
            Throw New exceptions.ClientDatabaseNotFoundException(uDatabaseFile, True)
        End If

        Return CheckDatabaseAndGet(Me, uDatabaseFile)
    End Function

    ''' <summary>
    ''' With dataReloadRequired False the given database is returned unchanged after the folder
    ''' check, and nothing is stored.
    ''' </summary>
    Friend Function DatabaseSetting(ByVal uDatabaseFile As String, ByRef uClientDatabase As ClientDatabase, Optional ByVal dataReloadRequired As Boolean = True) As ClientDatabase
        If Not Directory.Exists(Path.GetDirectoryName(uDatabaseFile)) Then
            Throw New exceptions.ClientDatabaseNotFoundException(uDatabaseFile, True)
        End If

        If dataReloadRequired Then Return CheckDatabaseAndGet(Me, uDatabaseFile)
        Return uClientDatabase
    End Function

    ''' <summary>
    ''' The database is opened before anything is stored, so a file that fails to open is never
    ''' recorded. The folder is stored before the file name, which is looked for in it:
    ''' "C:\data\dorsario.db" becomes dataDir "C:\data" and databaseFile "dorsario.db", and setDataDir
    ''' creates image and pdf there if missing.
    ''' </summary>
    Friend Function CheckDatabaseAndGet(ByRef uSettingsManager As SettingsManager, ByRef uDatabaseFilename As String) As ClientDatabase
        If Not File.Exists(uDatabaseFilename) Then
            Throw New exceptions.ClientDatabaseNotFoundException(uDatabaseFilename, False)
        End If

        Dim lClientDatabase = New ClientDatabase(uDatabaseFilename, uSettingsManager.getUserConfiguration.dataLanguagePriority, True)

        uSettingsManager.setDataDir(Path.GetDirectoryName(uDatabaseFilename))
        uSettingsManager.setDatabaseFile(Path.GetFileName(uDatabaseFilename))
        Return lClientDatabase
    End Function

    ''' <summary>
    ''' The database opened by DatabaseSetting is not kept; the lasting effect is the stored data
    ''' directory and file name. Cancelling throws ClientDatabaseNotSelectedException.
    ''' </summary>
    Public Sub SelectClientDatabase()
        Dim lOpenFileDialog As New OpenFileDialog()
        lOpenFileDialog.Filter = "SQLite (*.db)|*.db"
        ' The working folder stays where it was, as the Windows dialog leaves it; settings.xml is
        ' read from there.
        lOpenFileDialog.RestoreDirectory = True

        If lOpenFileDialog.ShowDialog() = DialogResult.OK Then
            DatabaseSetting(lOpenFileDialog.FileName)
        Else
            Throw New exceptions.ClientDatabaseNotSelectedException
        End If
    End Sub

    ''' <summary>
    ''' Saves through addOrReplaceUserConfiguration; fonts already created keep their size, while
    ''' later calls of getScaledFontForControl and getScaleFactor use the new level.
    ''' </summary>
    Public Sub changeScaleLevel(ByVal uScaleIncreaseDecrease As Integer)
        Dim lUserConfiguration As DorsarioSettings.UserConfiguration = getUserConfiguration()
        lUserConfiguration.appScale.changeScaleLevel(uScaleIncreaseDecrease)
        addOrReplaceUserConfiguration(lUserConfiguration)
    End Sub

    ''' <summary>
    ''' The factor getScaledFontForControl applies: level 0 gives 1, and level -1 gives 1 divided by
    ''' ScaleFactor.
    ''' </summary>
    Public Function getScaleFactor() As Double
        Return Math.Pow(DorsarioSettings.ScaleFactor, getUserConfiguration.appScale.scaleLevel)
    End Function

    ''' <summary>
    ''' List order is priority order; the new LanguageList replaces the old one and
    ''' addOrReplaceUserConfiguration saves it at once.
    ''' </summary>
    Public Sub setLangOrder(ByVal uLanguageOrder As List(Of String))
        Dim lUserConfiguration As DorsarioSettings.UserConfiguration = getUserConfiguration()
        Dim lLanguageList As DorsarioSettings.LanguageList

        lLanguageList = New DorsarioSettings.LanguageList

        For Each lLanguage As String In uLanguageOrder
            lLanguageList.Add(lLanguage)
        Next

        lUserConfiguration.dataLanguagePriority = lLanguageList
        addOrReplaceUserConfiguration(lUserConfiguration)
    End Sub


    ''' <summary>
    ''' Reads the shared settings this instance uses; the file name and the font list stay as
    ''' they are.
    ''' </summary>
    Public Function getLanguageOrderFromSettings()
        ' Reads the in-memory settings without Load, so it reflects unsaved changes too.
        Return getUserConfiguration().dataLanguagePriority.lang
    End Function
#Region "Patches"
    Public Sub setPatchFile(ByVal uFileInfo As Object)
        ' Kept for the running process only and shared by all instances.
        mApplicationPatch = uFileInfo
    End Sub

    Public Function getPatchFile() As FileInfo
        Return mApplicationPatch
    End Function
#End Region

End Class
