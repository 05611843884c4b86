' Holds the program's settings as a tree of plain classes that XmlSerializer writes to and reads
' from XML. The root carries one client configuration, a list of per-user configurations, a list
' of client installation records and a client services block, and nested classes model proxy,
' scaling, culture and language choices. Defaults come from field initialisers and parameterless
' constructors, which the serializer runs before it fills in the elements present in the file, so
' an element missing from the file keeps its default.
' getClientInstallationDataWithCurrentMacAddress picks an installation record by this machine's
' MAC addresses or by the current Windows user and domain, depending on the installation type held
' by a SettingsManager.
Imports System.Xml
Imports dorsario.utility
Imports System.Globalization
Imports System.Threading

Public Class DorsarioSettings

    ''' <summary>
    ''' Private, so XmlSerializer does not write it; the persisted level is AppScale.scaleLevel
    ''' inside each UserConfiguration.
    ''' </summary>
    Private ScaleLevel As Integer = 0
    ''' <summary>
    ''' Client settings
    ''' </summary>
    <Xml.Serialization.XmlElement("ClientSettings")> _
    Public clientSettings As ClientConfiguration = New ClientConfiguration()
    ''' <summary>
    ''' List of user settings
    ''' </summary>
    <Xml.Serialization.XmlArray("UserSettings")> _
    Public userSettingsList As List(Of UserConfiguration) = New List(Of UserConfiguration)
    ''' <summary>
    ''' List of client installations
    ''' </summary>
    <Xml.Serialization.XmlElement("ClientInstallations")> _
    Public clientInstallationList As List(Of clientInstallationData) = New List(Of clientInstallationData)
    ''' <summary>
    ''' Bradalin client services
    ''' </summary>
    <Xml.Serialization.XmlElement("BradalinClientServices")> _
    Public bradalinClientServices As BradalinClientServicesConfiguration = New BradalinClientServicesConfiguration()

    ''' <summary>
    ''' Factor used to calculate scale changes
    ''' </summary>
    Public Shared ScaleFactor As Double = 1.05

    ''' <summary>
    ''' The values are +1 and -1, so converting one to Integer and passing it to
    ''' AppScale.changeScaleLevel moves the level one step up or down.
    ''' </summary>
    Public Enum ScaleChangeType
        INCREASE = 1
        DECREASE = -1
    End Enum
    ''' <summary>
    ''' NONE is 0 and the others follow implicitly as 1 and 2; XmlSerializer stores enum members by
    ''' name, so renaming a member stops existing files from loading.
    ''' </summary>
    Public Enum ProxyCredentialType
        NONE = 0
        SYSTEM
        MANUAL
    End Enum

    ''' <summary>
    ''' Same numbering as ProxyCredentialType; ProxyConfiguration defaults to SYSTEM.
    ''' </summary>
    Public Enum ProxyConfigType
        NONE = 0
        SYSTEM
        MANUAL
    End Enum

    Public Class Language
        Public Sub New(ByVal uLanguageCode As String)
            lang = uLanguageCode
        End Sub
        ''' <summary>
        ''' Needed by XmlSerializer, which can only create objects through a public parameterless
        ''' constructor.
        ''' </summary>
        Public Sub New()
        End Sub
        <Xml.Serialization.XmlElement("lang")> _
        Public lang As String
    End Class

    ''' <summary>
    ''' The array is written as repeated lang elements directly inside the owning element, one per
    ''' entry, with no wrapping element.
    ''' </summary>
    Public Class LanguageList
        <Xml.Serialization.XmlElement("lang")> _
        Public lang() As String

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Grows the array by one slot and writes the code at the end; no duplicate or Nothing
        ''' check is made, and each call copies the whole array.
        ''' </summary>
        Public Sub Add(ByVal uLanguageCode As String)
            If lang Is Nothing Then
                ' ReDim lang(0) creates a single slot at index 0 for the first code.
                ReDim lang(0)
            Else
                ' VB ReDim takes the upper bound, so passing the current Length adds exactly one
                ' slot: an array holding two codes (bounds 0..1) becomes bounds 0..2, and the new
                ' code goes to index 2.
                ReDim Preserve lang(lang.Length)
            End If
            lang(lang.Length - 1) = uLanguageCode
        End Sub
    End Class

    ''' <summary>
    ''' The application scale represents a change in the scaling of the gui compared to the standard scale.
    ''' Scales with standard=0, bigger size =>1 or scales with  smaller size =>-1; for more scaling levels use higher or lower values.
    ''' The scale is written to the setttings files.
    ''' If the application is maximized the maximzed state is saved in the settings to this.
    ''' The scaleLevel is passed to the application 
    ''' </summary>
    Public Class AppScale
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Changes the scale level by the given value 
        ''' </summary>
        Public Sub changeScaleLevel(ByVal uScaleIncreaseDecrease As Integer)
            ' The sum is stored unchecked; any limit such as ApplicationScalingType.MIN and MAX
            ' (-10 and 10) has to be applied by the caller, so level 10 plus 1 gives 11 here.
            scaleLevel = scaleLevel + uScaleIncreaseDecrease
        End Sub
        ''' <summary>
        ''' Both fields are written as attributes of the appScale element; STANDARD converts to 0.
        ''' </summary>
        <Xml.Serialization.XmlAttribute("scaleLevel")> _
        Public scaleLevel As Integer = ApplicationScalingType.STANDARD
        <Xml.Serialization.XmlAttribute("maximized")> _
        Public maximized As Boolean = False
    End Class

    ''' <summary>
    ''' Defaults to SYSTEM; proxyUser and proxyPassword are left out of the XML while they are
    ''' Nothing.
    ''' </summary>
    Public Class ProxyUserAuthentication
        Public Sub New()
        End Sub
        <Xml.Serialization.XmlAttribute("proxyUserAuthenticationType")> _
        Public proxyUserAuthenticationType As ProxyCredentialType = ProxyCredentialType.SYSTEM
        <Xml.Serialization.XmlElement("proxyUser")> _
        Public proxyUser As String
        <Xml.Serialization.XmlElement("proxyPassword")> _
        Public proxyPassword As String
    End Class

    ''' <summary>
    ''' The nested ProxyUserAuthentication is created up front, so it is not Nothing after
    ''' construction even when the file lacks that element. The port is kept as text, not as a
    ''' number.
    ''' </summary>
    Public Class ProxyConfiguration
        Public Sub New()
        End Sub
        <Xml.Serialization.XmlAttribute("configType")> _
        Public configType As ProxyConfigType = ProxyConfigType.SYSTEM
        <Xml.Serialization.XmlElement("proxyServer")> _
        Public proxyServer As String
        <Xml.Serialization.XmlElement("proxyServerPort")> _
        Public proxyServerPort As String
        <Xml.Serialization.XmlElement("proxyUserAuthentication")> _
        Public proxyUserAuthentication As ProxyUserAuthentication = New ProxyUserAuthentication()
    End Class

    ''' <summary>
    ''' Explicit values make OK 0 and NOK 1; ClientConfiguration.updateStatus is a String, so
    ''' assigning a member there stores its number as text.
    ''' </summary>
    Public Enum UpdateStatusType

        NOK = 1
        OK = 0
    End Enum

    Public Enum ApplicationScalingType
        MIN = -10
        STANDARD = 0
        MAX = 10
    End Enum

    Public Enum ApplicationRightType
        DeltaUpdate = 1
        KbaAbfrage = 2
        ECall = 3
        BradalinBasicClientServices = 3
    End Enum

    ''' <summary>
    ''' Activation record for one installation. Every constructor stamps activatedBy with the
    ''' current Windows user name; only the first two also set activationDate to Now.
    ''' </summary>
    Public Class clientInstallationData
        Public Sub New(ByVal uCustomerData As String, _
                       ByVal uClientInstallationnumber As Integer, _
                       ByVal uUsername As String, _
                       ByVal uUserDomain As String, _
                       ByVal uMacAddress As String, _
                       ByVal uValidFrom As Date, _
                       ByVal uValidUntil As Date)
            customerData = uCustomerData
            clientNumber = uClientInstallationnumber
            username = uUsername
            userDomain = uUserDomain
            macAddress = uMacAddress
            validFrom = uValidFrom
            validUntil = uValidUntil
            activationDate = Now
            activatedBy = System.Windows.Forms.SystemInformation.UserName.ToString()
        End Sub
        Public Sub New(ByVal uCustomerData As String, ByVal uClientInstallationnumber As Integer, ByVal uMacAddress As String, ByVal uValidFrom As Date, ByVal uValidUntil As Date)

            customerData = uCustomerData
            clientNumber = uClientInstallationnumber
            macAddress = uMacAddress
            validFrom = uValidFrom
            validUntil = uValidUntil
            activationDate = Now
            activatedBy = System.Windows.Forms.SystemInformation.UserName.ToString()
        End Sub
        ''' <summary>
        ''' username is set blank, while userDomain and macAddress are read from the current session
        ''' and machine.
        ''' </summary>
        Public Sub New(ByVal uusername As String, ByVal uuserdomain As String)
            customerData = ""
            clientNumber = 0
            username = ""
            userDomain = System.Windows.Forms.SystemInformation.UserDomainName.ToString()
            macAddress = clsComputerInfo.GetMACAddress()
            ' Nothing assigned to a Date gives Date.MinValue, not a null value, so these fields
            ' are still written to the XML.
            validFrom = Nothing
            validUntil = Nothing
            activationDate = Nothing
            activatedBy = System.Windows.Forms.SystemInformation.UserName.ToString()
        End Sub
        ''' <summary>
        ''' XmlSerializer also uses this constructor, so loading a record queries the MAC address
        ''' and user name before the stored values replace them. The lookup method returns an
        ''' instance built here when nothing matches.
        ''' </summary>
        Public Sub New()
            customerData = ""
            clientNumber = 0
            macAddress = clsComputerInfo.GetMACAddress()
            validFrom = Nothing
            validUntil = Nothing
            activationDate = Nothing
            activatedBy = System.Windows.Forms.SystemInformation.UserName.ToString()
        End Sub

        ''' <summary>
        ''' clientNumber, username and userDomain are attributes of the record element; the
        ''' remaining fields are child elements.
        ''' </summary>
        <Xml.Serialization.XmlAttribute("clientNumber")> _
        Public clientNumber As Integer
        <Xml.Serialization.XmlAttribute("username")> _
        Public username As String
        <Xml.Serialization.XmlAttribute("userdomain")> _
        Public userDomain As String
        <Xml.Serialization.XmlElement("customerData")> _
        Public customerData As String
        <Xml.Serialization.XmlElement("macAddress")> _
        Public macAddress As String
        <Xml.Serialization.XmlElement("validFrom")> _
        Public validFrom As Date
        <Xml.Serialization.XmlElement("validUntil")> _
        Public validUntil As Date
        <Xml.Serialization.XmlElement("activationDate")> _
        Public activationDate As Date
        <Xml.Serialization.XmlElement("activatedBy")> _
        Public activatedBy As String
    End Class

    Public Class ClientConfiguration
        ''' <summary>
        ''' Copies every argument into its field as given; the two lists are stored by reference,
        ''' not copied.
        ''' </summary>
        Public Sub New(ByVal uDatabaseFile As String, _
                       ByVal uRescuecardLanguagelist As List(Of String), _
                       ByVal uDorsarioDataLanguagelist As List(Of String), _
                       ByVal uDataDir As String, _
                       ByVal uUpdateDir As String, _
                       ByVal uUpdateType As String, _
                       ByVal uLastUpdate As String, _
                       ByVal uUpdateTime As String, _
                       ByVal uUpdateWeekday As String, _
                       ByVal uServerDorsario As String, _
                       ByVal uUpdateStatus As String, _
                       ByVal uInstallationType As String, _
                       ByVal uServerTimeout As Integer)
            databaseFile = uDatabaseFile
            rescuecardLanguagelist = uRescuecardLanguagelist
            dorsarioDataLanguagelist = uDorsarioDataLanguagelist
            updateDir = uUpdateDir
            dataDir = uDataDir
            updateType = uUpdateType
            lastUpdate = uLastUpdate
            updateTime = uUpdateTime
            updateWeekday = uUpdateWeekday
            serverDorsario = uServerDorsario
            installationType = uInstallationType
            updateStatus = uUpdateStatus
            serverTimeout = uServerTimeout
        End Sub

        Public Sub New()
            'Init not nullable values
            databaseFile = "dorsario.db"
            ' Defaults for a file without this element. minDaysToDelete, userRights and
            ' dorsarioDataLanguagelist stay Nothing.
            rescuecardLanguagelist = New List(Of String)({"de", "en", "fr"})
            updateDir = "update"
            dataDir = "data"
            updateType = "manual"
            lastUpdate = ""
            updateTime = ""
            updateWeekday = ""
            serverDorsario = "https://updates.example:443"
            ' Assigning the enum to this String field converts it to its number, so the default
            ' status text is "1".
            updateStatus = UpdateStatusType.NOK
            installationType = ""
            serverTimeout = 100000
        End Sub
        ''' <summary>
        ''' databaseFile is an attribute of the ClientSettings element; the other fields are child
        ''' elements.
        ''' </summary>
        <Xml.Serialization.XmlAttribute("databaseFile")> _
        Public databaseFile As String
        <Xml.Serialization.XmlElement("serverDorsario")> _
        Public serverDorsario As String
        <Xml.Serialization.XmlElement("serverTimeout")> _
        Public serverTimeout As Integer
        ''' <summary>
        ''' XmlElement on a list writes one rescuecardLanguagelist element per entry, side by side,
        ''' without a wrapping element.
        ''' </summary>
        <Xml.Serialization.XmlElement("rescuecardLanguagelist")> _
        Public rescuecardLanguagelist As List(Of String)
        <Xml.Serialization.XmlElement("dorsarioDataLanguagelist", IsNullable:=True)> _
        Public dorsarioDataLanguagelist As List(Of String)
        <Xml.Serialization.XmlElement("dataDir")> _
        Public dataDir As String
        <Xml.Serialization.XmlElement("updateDir")> _
        Public updateDir As String
        <Xml.Serialization.XmlElement("updateType")> _
        Public updateType As String
        <Xml.Serialization.XmlElement("lastUpdate")> _
        Public lastUpdate As String
        <Xml.Serialization.XmlElement("updateTime")> _
        Public updateTime As String
        <Xml.Serialization.XmlElement("updateWeekday")> _
        Public updateWeekday As String
        <Xml.Serialization.XmlElement("updateStatus")> _
        Public updateStatus As String
        <Xml.Serialization.XmlElement("installationType")> _
        Public installationType As String
        <Xml.Serialization.XmlElement("minDaysToDelete")> _
        Public minDaysToDelete As String
        <Xml.Serialization.XmlElement("userRights")> _
        Public userRights As String
    End Class

    Public Class BradalinClientServicesConfiguration
        Public Sub New()
        End Sub
        ''' <summary>
        ''' These defaults apply when the BradalinClientServices element or its children are missing
        ''' from the file.
        ''' </summary>
        <Xml.Serialization.XmlElement("port")> _
        Public port As Integer = 8081

        <Xml.Serialization.XmlElement("enabled")> _
        Public enabled As Boolean = False
    End Class

    ''' <summary>
    ''' Two-letter language and region codes, stored as attributes.
    ''' </summary>
    Public Class ApplicationCulture
        Public Sub New(ByVal uLanguageCode As String, _
        ByVal uCountryCode As String)
            init(uLanguageCode, uCountryCode)
        End Sub
        Public Sub New()
            ' Takes the current thread's culture; for example, de-DE gives lang "de" and country
            ' "DE". RegionInfo throws ArgumentException when that culture is neutral or invariant,
            ' because it needs a specific culture name.
            init(Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName, New RegionInfo(Thread.CurrentThread.CurrentCulture.ToString()).TwoLetterISORegionName)
        End Sub
        Private Sub init(ByVal uLanguageCode As String, _
                        ByVal uCountryCode As String)
            lang = uLanguageCode
            country = uCountryCode
        End Sub
        <Xml.Serialization.XmlAttribute("lang")> _
        Public lang As String
        <Xml.Serialization.XmlAttribute("country")> _
        Public country As String
    End Class

    Public Class UserConfiguration


        ''' <summary>
        ''' Per-user defaults, keyed by the lower-cased Windows user name. appScale is not set here,
        ''' so it stays Nothing until the file supplies it or validateElements runs.
        ''' </summary>
        Public Sub New()
            'not individual elements at start up
            user = System.Windows.Forms.SystemInformation.UserName.ToString().ToLower()
            proxyConfiguration = New ProxyConfiguration()
            imageScaling = 70
            listboxAutoOpen = True
            rescuecardAutoOpen = False
            dorsarioDataLanguagePriority = New List(Of String)()
            rescuecardLanguage = "de"
            rescuecardLanguagePriority = "de"
            licenseNumberAutoFormat = True
            dataLanguagePriority = New LanguageList()
            ' Runs on every construction, including when the serializer loads a user entry, so the
            ' thread culture is read even when the file then overrides it.
            applicationCulture = New ApplicationCulture()
        End Sub

        ''' <summary>
        ''' Replaces a Nothing applicationCulture or appScale with a fresh default, for example
        ''' after loading a file where appScale is absent or written as xsi:nil. Other nullable
        ''' fields, such as dataLanguagePriority, are not repaired here.
        ''' </summary>
        Public Sub validateElements()
            If applicationCulture Is Nothing Then
                applicationCulture = New ApplicationCulture()
            End If
            If appScale Is Nothing Then
                appScale = New AppScale()
            End If
        End Sub

        <Xml.Serialization.XmlAttribute("user")> _
        Public user As String
        <Xml.Serialization.XmlElement("proxyConfiguration")> _
        Public proxyConfiguration As ProxyConfiguration
        <Xml.Serialization.XmlElement("imageScaling")> _
        Public imageScaling As Integer
        <Xml.Serialization.XmlElement("listboxAutoOpen")> _
        Public listboxAutoOpen As Boolean
        <Xml.Serialization.XmlElement("rescuecardAutoOpen")> _
        Public rescuecardAutoOpen As Boolean
        <Xml.Serialization.XmlElement("dorsarioDataLanguagePriority", IsNullable:=True)> _
        Public dorsarioDataLanguagePriority As List(Of String)
        <Xml.Serialization.XmlElement("rescuecardLanguage")> _
        Public rescuecardLanguage As String
        <Xml.Serialization.XmlElement("rescuecardLanguagePriority", IsNullable:=True)> _
        Public rescuecardLanguagePriority As String
        <Xml.Serialization.XmlElement("licenseNumberAutoFormat")> _
        Public licenseNumberAutoFormat As Boolean
        ''' <summary>
        ''' IsNullable makes the serializer write this as an element with xsi:nil="true" while it is
        ''' Nothing, instead of leaving it out.
        ''' </summary>
        <Xml.Serialization.XmlElement("appScale", IsNullable:=True)> _
        Public appScale As AppScale
        <Xml.Serialization.XmlElement("applicationCulture", IsNullable:=True)> _
        Public applicationCulture As ApplicationCulture
        <Xml.Serialization.XmlElement("dataLanguagePriority", IsNullable:=True)> _
        Public dataLanguagePriority As LanguageList
    End Class

    ''' <summary>
    ''' Parameterless constructor required by XmlSerializer; the lists and configuration objects
    ''' come from the field initialisers.
    ''' </summary>
    Public Sub New()
    End Sub


    ''' <summary>
    ''' Returns the first entry of clientInstallationList, in list order, that belongs to this
    ''' machine or user. The installation type is read from a new SettingsManager's settings, not
    ''' from this instance's clientSettings, and is filled in there first when it is empty.
    ''' </summary>
    Public Function getClientInstallationDataWithCurrentMacAddress(Optional ByVal uMacAddress As String = "") As clientInstallationData
        utility.Util.writeToLog(utility.Util.logMessageAction.ENTER, "")
        Dim tCurrentMacAddress As String = clsComputerInfo.GetMACAddress()
        Dim tlist As List(Of String) = clsComputerInfo.GetMACAddressList()
        Dim tCustomerInfoUsername As String = System.Windows.Forms.SystemInformation.UserName
        Dim tCustomerInfoUserDomain As String = System.Windows.Forms.SystemInformation.UserDomainName

        Dim tSettingsMng = New SettingsManager
        utility.Util.writeToLog(utility.Util.logMessageAction.LOG, "check if installation type is null ar empty")
        ' With an empty type, the "Pc" comparison below fails for every entry and all entries go
        ' to the user/domain branch, so the type is set from SettingsManager before the loop.
        If String.IsNullOrEmpty(tSettingsMng.getSettings.clientSettings.installationType) Then
            utility.Util.writeToLog(utility.Util.logMessageAction.LOG, "installation type is null ar empty")
            Call tSettingsMng.setInstallationType(tSettingsMng.getInstallationType)
        End If

        For Each client In clientInstallationList
            ' Case-insensitive, so "pc" or "PC" also selects MAC matching. A PC installation
            ' matches an entry whose macAddress equals any address of this machine, not only the
            ' one GetMACAddress reports.
            If String.Compare(tSettingsMng.getSettings.clientSettings.installationType, "Pc", True) = 0 Then
                For Each mac As String In tlist
                    ' Compared with =, unlike the case-insensitive String.Compare used for user
                    ' and domain.
                    If client.macAddress = mac Then
                        Return client
                    End If
                Next

            Else
                ' Any other type matches on Windows user name and domain, both ignoring case; And
                ' evaluates both comparisons even when the first fails.
                If String.Compare(client.username, tCustomerInfoUsername, True) = 0 And _
                String.Compare(client.userDomain, tCustomerInfoUserDomain, True) = 0 Then
                    Return client
                End If
            End If
        Next
        ' Reached only when no entry matched; a match returns earlier without writing this LEAVE
        ' log line.
        utility.Util.writeToLog(utility.Util.logMessageAction.LEAVE, "")
        ' The fallback is a blank record from the parameterless constructor: clientNumber 0, empty
        ' customerData and this machine's MAC, so callers never receive Nothing.
        Return New clientInstallationData
    End Function

End Class
