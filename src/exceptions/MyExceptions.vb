' Defines the application's exception types in two families. Those deriving from BaseException
' pass their arguments as message parameters, so their text and title come from resources keyed by
' the class name, and BaseException.showMessage displays them. The rest derive straight from
' Exception and keep their values in private fields; where they have a showMessage, it builds a
' fixed German message box itself. The directory-not-found subclasses share one showMessage and
' only supply the label for the directory kind.
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports dorsario.utility
#Region "generic exception classes"
Namespace exceptions
Public Class ApplicationRegistrationException
    Inherits BaseException

    ''' <summary>
    ''' ParamArray lets callers list message parameters directly, for example New
    ''' DatabaseException(a, b). With no arguments the array is empty rather than Nothing.
    ''' </summary>
    Public Sub New(ParamArray uMessageParameterList() As String)
        MyBase.New(uMessageParameterList)
    End Sub
End Class

Public Class DatabaseException
    Inherits BaseException

    Public Sub New(ParamArray uMessageParameterList() As String)
        MyBase.New(uMessageParameterList)
    End Sub
End Class

''' <summary>
''' No constructor is declared, so the implicit one calls BaseException.New() and the resource
''' message is built with no parameters.
''' </summary>
Public Class UnknownExceptionApplicationExit
    Inherits BaseException

End Class

Public Class UnknownException
    Inherits BaseException

    Public Sub New(ParamArray uMessageParameterList() As String)
        MyBase.New(uMessageParameterList)
    End Sub
End Class

Public Class UnknownApplicationInitializationException
    Inherits BaseException

End Class

Public Class AutomaticUpdateException
    Inherits BaseException

End Class

Public Class ApplicationInitializationException
    Inherits BaseException

    ''' <summary>
    ''' Omitting the argument passes Nothing, which gives the same lookup as the parameterless base
    ''' constructor.
    ''' </summary>
    Public Sub New(Optional uMessageParameterList() As String = Nothing)
        MyBase.New(uMessageParameterList)
    End Sub

End Class

Public Class InvalidConfigurationException
    Inherits BaseException

    ''' <summary>
    ''' The parameterless base constructor has already run, so the resource title stays while the
    ''' looked-up text is replaced wholesale by the given detail.
    ''' </summary>
    Public Sub New(uExceptionDetail As String)
        Me.MessageText = uExceptionDetail
    End Sub
End Class

Public Class ManualSelectionRequiredException
    Inherits BaseException

End Class

Public Class MissingHsnTsnDataException
    Inherits BaseException

    Public Sub New(uHsn As String, uTsn As String)
        ' Hsn and tsn go in as two separate parameters, in that order, unlike
        ' MissingHtDataException, which joins them into one.
        MyBase.New({uHsn, uTsn})
    End Sub

End Class

Public Class MissingRescueCardsException
    Inherits BaseException

    Public Sub New(uRescueCardFolder As String)
        MyBase.New({uRescueCardFolder})
    End Sub

End Class

''' <summary>
''' Derives from Exception, not BaseException, so no resource text is loaded; callers read the three
''' values back through the getters.
''' </summary>
Public Class ResultUniqueException
    Inherits Exception

    Private _fza As String
    Private _hst As String
    Private _lfnr As String

    Public Sub New(uFza As String, uHst As String, uLfnr As String)
        _fza = uFza
        _hst = uHst
        _lfnr = uLfnr
    End Sub

    Public Function getFza() As String
        getFza = _fza
    End Function

    Public Function getHst() As String
        getHst = _hst
    End Function

    Public Function getLfnr() As String
        getLfnr = _lfnr
    End Function
End Class

Public Class MissingHstDataException
    Inherits BaseException

    Public Sub New(uHsn As String, uTsn As String)
        ' Builds a single labelled parameter: hsn "0005" and tsn "ABC" become
        ' "[hsn/tsn]=[0005/ABC]". The three-argument form adds the hst value the same way.
        MyBase.New({"[hsn/tsn]=[" & uHsn & "/" & uTsn & "]"})
    End Sub

    Public Sub New(uHsn As String, uTsn As String, uHst As String)
        MyBase.New({"[hsn/tsn/hst]=[" & uHsn & "/" & uTsn & "/" & uHst & "]"})
    End Sub

End Class

Public Class MissingHstException
    Inherits BaseException

End Class

Public Class MissingHtDataException
    Inherits BaseException

    Public Sub New(uHsn As String, uTsn As String)
        ' Hsn and tsn form one parameter joined by a slash, for example "0005/ABC".
        MyBase.New({uHsn & "/" & uTsn})
    End Sub

End Class

Public Class MissingDorsarioDataException
    Inherits BaseException

    Public Sub New(uValue As String)
        ' Relies on the implicit base constructor. An empty or Nothing value leaves MessageDetail
        ' unset, so showMessage adds nothing below the text.
        If uValue <> "" Then
            Me.MessageDetail = uValue
        End If

    End Sub
End Class

Public Class ExistingFileRenamingException
    Inherits BaseException

    Public Sub New(uFilename As String)
        MyBase.New({uFilename})
    End Sub

End Class

Public Class FileAccessException
    Inherits BaseException

    Public Sub New(uFilename As String)
        MyBase.New({uFilename})
    End Sub

End Class

Public Class BradalinFileNotFoundException
    Inherits BaseException

    Public Sub New(uFile As String)
        MyBase.New({uFile})
        ' With no inner exception, GetBaseException is this instance. Its ToString carries the
        ' type name and the framework's default Message, because BaseException never passes text
        ' to Exception; showMessage appends it as detail.
        Me.MessageDetail = Me.GetBaseException.ToString
    End Sub

End Class

Public Class CertificateNotFoundException
    Inherits BaseException

    Public Sub New(uDirname As String)
        MyBase.New({uDirname})
    End Sub

End Class

Public Class ImageDirNotFoundException
    Inherits Exception

    ''' <summary>
    ''' The value is kept only in this private field and is not passed to Exception, so Message is
    ''' the framework default.
    ''' </summary>
    Private _value As String

    Public Sub New(uValue As String)
        _value = uValue
    End Sub
End Class

Public Class ClientInstallationDataNotFoundException
    Inherits Exception

    Private _value As String

    Public Sub New(uValue As String)
        _value = uValue
    End Sub
End Class

Public Class InvalidActivationKeyException
    Inherits Exception

    Private _value As String

    Public Sub New(uValue As String)
        ' Passing the value to Exception makes it the Message, unlike the value-only classes
        ' above.
        MyBase.New(uValue)
        _value = uValue
    End Sub
End Class

Public Class InvalidDatCustomerNumberException
    Inherits Exception

    Private _value As String

    Public Sub New(uValue As String)
        MyBase.New(uValue)
        _value = uValue
    End Sub
End Class

Public Class ApplicationValidityEndedException
    Inherits BaseException

    Public Sub New(uEndDate As Date, uOffsetDays As Integer)
        ' CStr formats the date with the current culture, so the parameter text depends on the
        ' machine's regional settings.
        MyBase.New({CStr(uEndDate), CStr(uOffsetDays)})
    End Sub

End Class

Public Class ClientDatabaseImportFailedException
    Inherits Exception

    Private _databaseFilename As String

    Public Sub New(uDatabaseFilename As String)
        _databaseFilename = uDatabaseFilename
    End Sub

    Private Function getDatabaseName() As String
        Return _databaseFilename
    End Function

    ''' <summary>
    ''' Uses a fixed German text instead of resources, with the database name indented on its own
    ''' line between the sentence halves.
    ''' </summary>
    Public Sub showMessage()
        Dim msg As String
        msg = "Die Datenbank" & vbCrLf & "    " & getDatabaseName & vbCrLf & "konnte nicht initialisiert werden." & vbCrLf & vbCrLf
        MsgBox(msg, MsgBoxStyle.Exclamation, "Datenbank-Importfehler")
    End Sub
End Class

Public Class InvalidDirectoryException
    Inherits Exception

    Private _value As String

    Public Sub New(uValue As String)
        _value = uValue
    End Sub

End Class

Public Class EmptyServerResponseException
    Inherits Exception

    Private _value As String

    Public Sub New(uValue As String)
        _value = uValue
    End Sub
End Class

Public Class Md5DiffersException
    Inherits Exception

    ''' <summary>
    ''' Holds the file name with the expected and computed digests; Message is the framework
    ''' default.
    ''' </summary>
    Private _filename As String
    Private _expectedMd5 As String
    Private _currentMd5 As String

    Public Sub New(uFilename As String, uExpectedMd5 As String, uCurrentMd5 As String)
        _filename = uFilename
        _expectedMd5 = uExpectedMd5
        _currentMd5 = uCurrentMd5
    End Sub

End Class

Public Class ServerErrorException
    Inherits Exception

    Private _serverAction As String : Private _responseStatus As responseStatusType

    Public Sub New(uResponseStatus As responseStatusType, uServerAction As String)
        _responseStatus = uResponseStatus
        _serverAction = uServerAction
    End Sub

    Public Function getResponseStatus() As responseStatusType
        Return _responseStatus
    End Function

    Public Function getServerAction()
        Return _serverAction
    End Function

    Public Sub showMessage()
        ' Show opens the result form modelessly, so this returns at once while the form stays
        ' open.
        Dim dialogWebRequestResult As New FormWebRequestResult(getResponseStatus, getServerAction)
        dialogWebRequestResult.Show()
    End Sub
End Class

Public Class ServerCommunicationException
    Inherits Exception

    Private _serverUrl As String
    Private _exception As Exception
    Private _proxyConfiguration As DorsarioSettings.ProxyConfiguration

    ''' <summary>
    ''' The proxy configuration is used only by showMessage, to describe how the connection was
    ''' attempted.
    ''' </summary>
    Public Sub New(uException As Exception, uServerUrl As String, uProxyConfiguration As DorsarioSettings.ProxyConfiguration)
        _exception = uException
        _serverUrl = uServerUrl
        _proxyConfiguration = uProxyConfiguration
    End Sub

    ''' <summary>
    ''' This overload leaves the proxy configuration unset. showMessage reads it inside its Try
    ''' block, so a failure there cannot stop the message box.
    ''' </summary>
    Public Sub New(uServerUrl As String)
        _exception = Nothing
        _serverUrl = uServerUrl
    End Sub

    Public Function getServerUrl() As String
        Return _serverUrl
    End Function

    Public Function getException() As Exception
        Return _exception
    End Function

    Public Sub showMessage()
        Dim msg As String = "DAT-Server: " & vbCrLf & "    '" & getServerUrl() & "'" & vbCrLf & "ist nicht erreichbar!"
        Dim msg1 As String
        ' Any exception in this block, such as a server URL that Uri cannot parse, is swallowed.
        ' Sections finished before it stay in msg, while a half-built msg1 is dropped.
        Try
            msg1 = ""
            Select Case _proxyConfiguration.configType

                Case DorsarioSettings.ProxyConfigType.SYSTEM
                    msg1 = "System-Proxy-Einstellungen:"
                    Dim uri As Uri
                    Dim proxy As System.Net.IWebProxy
                    ' For system proxy settings, three views are listed: the Windows system proxy,
                    ' the framework default proxy and the value from Util.getProxyServerAndPort.
                    ' The first two are each resolved for the server URL.
                    proxy = System.Net.WebRequest.GetSystemWebProxy
                    uri = proxy.GetProxy(New Uri(getServerUrl()))
                    msg1 &= vbCrLf & vbTab & "Server[:Port] (System): '" & uri.AbsoluteUri & "'"
                    proxy = System.Net.WebRequest.DefaultWebProxy
                    uri = proxy.GetProxy(New Uri(getServerUrl()))
                    msg1 &= vbCrLf & vbTab & "Server[:Port] (Default): '" & uri.AbsoluteUri & "'"
                    msg1 &= vbCrLf & vbTab & "Server[:Port] (IE): '" & Util.getProxyServerAndPort() & "'"
                Case DorsarioSettings.ProxyConfigType.MANUAL
                    msg1 = "Manuelle Proxy-Server-Konfiguration:"
                    msg1 &= vbCrLf & vbTab & "Server: " & _proxyConfiguration.proxyServer
                    msg1 &= vbCrLf & vbTab & "Port:   " & _proxyConfiguration.proxyServerPort
                Case Else
                    msg1 = "Kein Proxy"
            End Select
            msg &= vbCrLf & vbCrLf & msg1

            ' Proxy credentials are reported separately from the proxy server choice; for manual
            ' credentials only the user name is shown.
            Select Case _proxyConfiguration.proxyUserAuthentication.proxyUserAuthenticationType

                Case DorsarioSettings.ProxyCredentialType.MANUAL
                    msg1 = "Manuelle Proxy-Benutzerkonfigurytion für den Benutzer '" & _proxyConfiguration.proxyUserAuthentication.proxyUser & "'"
                Case DorsarioSettings.ProxyCredentialType.SYSTEM
                    msg1 = "System-Benutzerkonfiguration für Proxy verwenden"
                Case Else
                    msg1 = "Keine Proxy-Benutzerkonfigurytion"
            End Select
            msg &= vbCrLf & vbCrLf & msg1

        Catch ex As Exception

        End Try

        ' Sits outside the Try, so the underlying error text is added even when the proxy
        ' description failed.
        If (getException() IsNot Nothing) Then
            msg &= vbCrLf & vbCrLf & "Fehlermeldung: " & vbCrLf & getException().ToString()
        End If
        MsgBox(msg, MsgBoxStyle.Exclamation, "Server-Kommunikationsfehler")
        ' MsgBox is modal, so the same text reaches the log only after the user closes the box.
        Util.writeToLog(Util.logMessageAction.LOG, "Proxy information:" & vbCrLf & msg)
    End Sub

End Class

Public Class MissingProxyEncryptionSupport
    Inherits Exception

    Public Sub New()
    End Sub

    Public Sub showMessage()
        Dim msg As String = "Verwendeter Proxy-Server unterstützt keine https-Verbindung."
        MsgBox(msg, MsgBoxStyle.Exclamation, "Proxy-Fehler")
    End Sub

End Class

Public Class MissingLegalNoticeException
    Inherits Exception

    Private _value As String

    Public Sub New(uValue As String)
        _value = uValue
    End Sub

    Public Function showMessage() As Boolean
        Return True
    End Function

End Class

Public Class InvalidRescueCardIdException
    Inherits Exception

    Private _value As String

    Public Sub New(uValue As String)
        _value = uValue
    End Sub

    Public Sub showMessage()
        Dim msg As String = "Die Rettungsdatemblatt-ID " & vbCrLf & "    '" & _value & "'" & vbCrLf & "ist ungültig oder unvollständig."
        MsgBox(msg, MsgBoxStyle.Critical, "Ungültige Rettungsdatenblatt-ID")
    End Sub

End Class

Public Class MissingRescueCardException
    Inherits Exception

    Private _value As String

    Public Sub New(uValue As String)
        _value = uValue
    End Sub

    Public Sub showMessage()
        Dim msg As String = "Es liegt kein Rettungsdatenblatt für die " & vbCrLf & "eingegebe Rettungsdatenblatt-ID " & vbCrLf & "    '" & _value & "'" & vbCrLf & "vor."
        MsgBox(msg, MsgBoxStyle.Critical, "Keín Rettungsdatenblatt vorhanden")
    End Sub
End Class

Public Class ConfigurationFileNotFoundException
    Inherits BaseException

    Private _value As String

    Public Sub New(uFile As String)
        MyBase.New({uFile})
        Me.MessageDetail = Me.GetBaseException.ToString
    End Sub

End Class

Public Class BradalinDirectoryNotFoundException
    Inherits Exception

    ''' <summary>
    ''' The initializer runs before the constructor body, which always overwrites it, so
    ''' getDirectory returns exactly the name passed in, Nothing included.
    ''' </summary>
    Private _directory As String = "Verzeichnis"

    Public Sub New(uDirname As String)
        _directory = uDirname
    End Sub

    Public Function getDirectory() As String
        Return _directory
    End Function

    ''' <summary>
    ''' uDirectoryKind names the kind of directory shown before "nicht gefunden"; GetBaseException returns
    ''' this instance.
    ''' </summary>
    Public Sub showMessage(uDirectoryKind As String)
        ' Shows the label, then the directory on an indented line, then this instance's ToString
        ' with the type name and default Message.
        Dim msg As String = uDirectoryKind & " nicht gefunden:" & vbCrLf & "    " & getDirectory() & vbCrLf & vbCrLf & Me.GetBaseException.ToString
        MsgBox(msg, MsgBoxStyle.Critical, "Fehler")
    End Sub

End Class

Public Class UpdateDirNotFoundException
    Inherits BradalinDirectoryNotFoundException

    Public Sub New(uDirname As String)
        MyBase.New(uDirname)
    End Sub

    ''' <summary>
    ''' Each subclass adds a parameterless overload that supplies its directory label, giving for
    ''' example "Updateverzeichnis nicht gefunden:".
    ''' </summary>
    Public Sub showMessage()
        MyBase.showMessage("Updateverzeichnis")
    End Sub

End Class

Public Class RescueCardDirNotFoundException
    Inherits BradalinDirectoryNotFoundException

    Public Sub New(uDirname As String)
        MyBase.New(uDirname)
    End Sub

    Public Sub showMessage()
        MyBase.showMessage("Rettungsdatenblattverzeichnis")
    End Sub

End Class

Public Class DataDirNotFoundException
    Inherits BradalinDirectoryNotFoundException

    Public Sub New(uDirname As String)
        MyBase.New(uDirname)
    End Sub

    Public Sub showMessage()
        MyBase.showMessage("Datenverzeichnis")
    End Sub

End Class

Public Class ClientDatabaseNotSelectedException
    Inherits BaseException

    Public Sub New()
        ' The implicit base call runs init first, so the detail is added to an already looked-up
        ' message.
        Me.MessageDetail = Me.GetBaseException.ToString
    End Sub

End Class

Public Class NoVehicleDataDeliveredException
    Inherits BaseException

    Public Sub New(uValue As String)
        MyBase.New({uValue})
    End Sub

End Class

Public Class ClientDatabaseNotFoundException
    Inherits BaseException

    Private Retry As Boolean = False

    Public Sub New(uFile As String, Optional uRetry As Boolean = False)
        ' Base construction must come first because init assigns MessageText, which the retry hint
        ' is then appended to after a blank line.
        MyBase.New({uFile})

        Me.Retry = uRetry
        If uRetry Then MessageText &= vbCrLf & vbCrLf & My.Resources.BradalinResource.ClientDatabaseNotFoundException_retry
    End Sub
End Class

End Namespace
#End Region
