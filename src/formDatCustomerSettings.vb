''' <summary>
''' Windows Forms dialog that shows stored customer activation data and lets the user request a new
''' activation from the web service. The constructor stores the settings manager in a Shared field
''' and fills the view from any stored activation response, which locks the inputs. Ticking the
''' license checkbox unlocks the key, the customer number and the activate button. The activate
''' button first re-enables locked inputs, and on a later click validates them and sends the
''' request. The "pc" installation type, compared case-insensitively, decides everywhere whether
''' user name and domain are blanked and locked or filled from the Windows session.
''' </summary>
Public Class FormDatCustomerSettings
    Public Class CustomerDataEvent
        Event DataChanged(ByVal sender As Object)

        Sub Raise()

        End Sub
    End Class

    Public mApplicationSettings As utility.ApplicationSettings
    Private mActivationResponse As activateApplicationResponseType
    Private mComputerInfo As utility.clsComputerInfo

    Shared mSettingsFileName As String
    ''' <summary>
    ''' Shared, so every instance of the form uses the manager most recently passed to any
    ''' constructor.
    ''' </summary>
    Shared mSettingsManager As SettingsManager

    Event DataChanged(ByVal sender As Object)

    Public Sub New(ByRef uSettingsManager As SettingsManager, ByRef uComputerInfo As utility.clsComputerInfo)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        mComputerInfo = uComputerInfo
        mSettingsManager = uSettingsManager
        ' Passes an empty string to the MAC-address lookup. When no activation data is stored, the
        ' view method returns at once and the inputs keep their designer state.
        clientInstallationDataToView(mSettingsManager.getClientActivationData(), mSettingsManager.getSettings().getClientInstallationDataWithCurrentMacAddress(""))
    End Sub
    ''' <summary>
    ''' Keeps the key, customer number and activate button enabled exactly while the agreement is
    ''' ticked. It then applies the installation-type rule to the user fields.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkLicenseAgreement.CheckedChanged
        activationKey.Enabled = checkLicenseAgreement.Checked
        form_datCustomerSettings_btActivate.Enabled = checkLicenseAgreement.Checked
        datCustomer_datCustomerNumber.Enabled = checkLicenseAgreement.Checked
        If checkLicenseAgreement.Checked = True Then
            datCustomer_datCustomerNumber.Focus()
        End If
        
        'falls es sich um eine clientspezifische Installation handelt, muss Benutzername und Domain leer gelassen werden

        If String.Compare(mSettingsManager.getSettings.clientSettings.installationType, "pc", True) = 0 Then
            username.Enabled = False
            userDomain.Enabled = False
            username.Text = ""
            userDomain.Text = ""
        Else
            If checkLicenseAgreement.Checked Then
                username.Enabled = True
                username.Text = System.Windows.Forms.SystemInformation.UserName
                userDomain.Enabled = True
                userDomain.Text = SystemInformation.UserDomainName
            Else
                username.Text = ""
                userDomain.Text = ""
                username.Enabled = False
                userDomain.Enabled = False
            End If

        End If

        

    End Sub

    Private Sub RichTextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Load runs after the constructor, so the user fields start disabled even when the constructor
    ''' left them enabled.
    ''' </summary>
    Private Sub FormDatCustomerSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        username.Enabled = False
        userDomain.Enabled = False
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

    Private Sub btActivate_clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles form_datCustomerSettings_btActivate.Click
        ' Uses non-short-circuit Or, so both checks run. If either input is locked, for example
        ' after stored data was shown, this click only unlocks the inputs. Validation and sending
        ' wait for the next click.
        If datCustomer_datCustomerNumber.Enabled = False Or activationKey.Enabled = False Then
            datCustomer_datCustomerNumber.Enabled = True
            activationKey.Enabled = True
            ' bei clientspezifischer installation können Name und Domain nicht geändert werden
            If String.Compare(mSettingsManager.getSettings.clientSettings.installationType, "pc", True) <> 0 Then
                username.Enabled = True
                userDomain.Enabled = True
            End If
        Else
            If validateForm() = True Then
                activateDorsarioApplication()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs both validators directly and reads back the error providers. It passes only when
    ''' neither provider holds text. An error set here stays until that control's Validated event
    ''' clears it.
    ''' </summary>
    Private Function validateForm() As Boolean


        datCustomerNumber_validate()
        activationKey_validate()

        If validateDatCustomerNumber.GetError(datCustomer_datCustomerNumber).Length = 0 And validateActivationKey.GetError(activationKey).Length = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the activation request from the form, sends it, and on success persists and
    ''' redisplays the returned data. Any transport failure ends the method before the response is
    ''' read.
    ''' </summary>
    Private Sub activateDorsarioApplication()

        Dim activationRequest As activateApplicationRequestType
        Dim computerInfo As utility.clsComputerInfo
        activationRequest = New activateApplicationRequestType
        ' A new computer-info object is created here; the instance passed to the constructor is
        ' not used for the request.
        computerInfo = New utility.clsComputerInfo
        mActivationResponse = New activateApplicationResponseType


        Dim clientIdentificationKey As String

        activationRequest.clientActivationKey = activationKey.Text
        activationRequest.datCustomerNumber = datCustomer_datCustomerNumber.Text
        activationRequest.clientIsoLangCode = mSettingsManager.getUserConfiguration().rescuecardLanguage

        ' A non-"pc" installation folds the user name and domain into the client identification
        ' key. A "pc" installation passes empty strings, so the key does not depend on who is
        ' logged on.
        If String.Compare(mSettingsManager.getSettings.clientSettings.installationType, "pc", True) <> 0 Then
            clientIdentificationKey = Nothing
            activationRequest.clientIdentificationKey = computerInfo.getClientIdentificationKey(clientIdentificationKey, username.Text, userDomain.Text)
        Else
            activationRequest.clientIdentificationKey = computerInfo.getClientIdentificationKey(Nothing, "", "")
        End If


        
        Dim userData As userDataType = New userDataType
        userData.logonId = SettingsManager.getLogonId()
        userData.ipAddress = computerInfo.getIpAddress

        activationRequest.userData = userData
        Try
            mActivationResponse = mSettingsManager.getWebServiceAdapter(False).activateApplication(activationRequest)
        Catch ex As Exception
            ' NotSupportedException gets its own proxy-encryption message. Every other exception
            ' is shown as a server communication error with its full text.
            If TypeOf (ex) Is NotSupportedException Then
                Dim msg As exceptions.MissingProxyEncryptionSupport = New exceptions.MissingProxyEncryptionSupport()
                msg.showMessage()
            Else
                Dim msg As exceptions.ServerCommunicationException = New exceptions.ServerCommunicationException(ex.ToString())
                msg.showMessage()
            End If
            Return
        End Try

        Try
            ' A severity code below 2 counts as success. A missing status or customer block
            ' throws, and the catch below reports it as a registration error.
            If mActivationResponse.responseStatus.status.severityCode < 2 Then
                mSettingsManager.addOrReplaceClientInstallationData(mActivationResponse, username.Text, userDomain.Text)
                ' Redraws from the data just stored and passes the same user name and domain. This
                ' makes the equality check in the view method match and show the stored values.
                clientInstallationDataToView(mActivationResponse, mSettingsManager.getClientInstallationData(), username.Text, userDomain.Text)
                form_datCustomerSettings_btActivate.Enabled = False

                MsgBox(My.Resources.BradalinResource.registration_success_message, vbOKOnly + vbInformation, My.Resources.BradalinResource.registration_success_title)

            Else
                ' Shown non-modally, so the dialog stays usable behind the error window.
                Dim msg As FormWebRequestResult = New FormWebRequestResult(mActivationResponse.responseStatus, "Anwendungs-Registrierungsfehler")

                msg.Show()
            End If
        Catch ex As Exception
            Dim msg As exceptions.ApplicationRegistrationException = New exceptions.ApplicationRegistrationException(ex.ToString())
            msg.showMessage(MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns without changes when the response is Nothing. Otherwise it ticks and locks the
    ''' agreement, locks every input and copies the customer fields into the view. A second argument
    ''' of Nothing is allowed and only affects the user and installation fields.
    ''' </summary>
    Private Sub clientInstallationDataToView(ByRef uActivationResponse As activateApplicationResponseType, ByRef uClientInstallationData As DorsarioSettings.clientInstallationData, Optional ByVal usernameText As String = "", Optional ByVal userDomainText As String = "")

        If uActivationResponse Is Nothing Then
            Return
        End If
        
        checkLicenseAgreement.Checked = True
        checkLicenseAgreement.Enabled = False
        datCustomer_datCustomerNumber.Enabled = False
        activationKey.Enabled = False
        username.Enabled = False
        userDomain.Enabled = False
        datCustomer_datCustomerNumber.Text = uActivationResponse.datCustomer.datCustomerNumber
        datCustomer_externalCustomerNumber.Text = uActivationResponse.datCustomer.externalCustomerNumber
        datCustomer_salutation.Text = uActivationResponse.datCustomer.salutation
        datCustomer_name1.Text = uActivationResponse.datCustomer.name_1
        datCustomer_name2.Text = uActivationResponse.datCustomer.name_2
        datCustomer_name3.Text = uActivationResponse.datCustomer.name_3
        datCustomer_streetName.Text = uActivationResponse.datCustomer.streetName
        datCustomer_streetNumber.Text = uActivationResponse.datCustomer.streetNumber
        datCustomer_postalCode.Text = uActivationResponse.datCustomer.postalCode
        datCustomer_city.Text = uActivationResponse.datCustomer.city
        datCustomer_country.Text = uActivationResponse.datCustomer.country
        datCustomer_phoneNumber.Text = uActivationResponse.datCustomer.phoneNumber
        datCustomer_email.Text = uActivationResponse.datCustomer.email
        datCustomer_faxNumber.Text = uActivationResponse.datCustomer.fax


        'falls es sich um eine clientspezifische Installation handelt, muss Benutzername und Domain leer gelassen werden 

        If String.Compare(mSettingsManager.getSettings.clientSettings.installationType, "pc", True) <> 0 Then
            If uClientInstallationData Is Nothing Then
                username.Text = SystemInformation.UserName
                userDomain.Text = SystemInformation.UserDomainName
            ElseIf usernameText = uClientInstallationData.username And userDomainText = uClientInstallationData.userDomain Then
                username.Text = uClientInstallationData.username
                userDomain.Text = uClientInstallationData.userDomain
            End If
        End If

        

        If uActivationResponse.datCustomer.validFromSpecified Then
            customerValidFrom.Text = uActivationResponse.datCustomer.validFrom
        End If


        ' And evaluates both sides. The end date is blank when it is unspecified or equal to the
        ' fixed end value, and a real end date is shown as text.
        If uActivationResponse.datCustomer.validUntilSpecified And uActivationResponse.datCustomer.validUntil <> New DateTime(9999, 12, 31) Then
            customerValidUntil.Text = uActivationResponse.datCustomer.validUntil
        Else
            customerValidUntil.Text = ""
        End If

        ' Installation dates are only shown when stored data has a client number above zero. The
        ' dates come from the response, while the number comes from the stored data.
        If uClientInstallationData IsNot Nothing AndAlso uClientInstallationData.clientNumber > 0 Then
            installtionValidFrom.Text = uActivationResponse.clientInstallationData.validFrom
            If uActivationResponse.clientInstallationData.validUntilSpecified And uActivationResponse.clientInstallationData.validUntil <> New DateTime(9999, 12, 31) Then
                installationValidUntil.Text = uActivationResponse.clientInstallationData.validUntil
            Else
                installationValidUntil.Text = ""
            End If


            clientNumber.Text = uClientInstallationData.clientNumber
        End If



    End Sub


    ' Validierungs methoden 
    ' Aktivierungs Key 
    Private Sub activationKey_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles activationKey.Validating
        activationKey_validate()
    End Sub
    Private Sub activationKey_validate()
        Try
            ' Flags only text that is non-empty but all whitespace; an empty key passes. The
            ' thrown exception is caught just below and shown as a message box. The error provider
            ' keeps its text until Validated clears it.
            If activationKey.Text.Length > 0 And activationKey.Text.Trim.Length = 0 Then
                validateActivationKey.SetError(activationKey, My.Resources.BradalinResource.enter_valid_registration_key)
                Throw New exceptions.InvalidActivationKeyException("Kein Aktivierungsschlüssel angegeben")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the key error once the control has passed validation, so validateForm no longer sees
    ''' it.
    ''' </summary>
    Private Sub activationKey_validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles activationKey.Validated
        validateActivationKey.SetError(activationKey, "")
    End Sub
    'DAT Kundennummer
    Private Sub datCustomerNumber_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles datCustomer_datCustomerNumber.Validating
        datCustomerNumber_validate()
    End Sub

    Private Sub datCustomerNumber_validate()
        Try
            
            ' An empty number passes. Otherwise the trimmed text must be exactly 7 characters and
            ' pass IsNumeric. For example, " 1234567 " passes, and "123456" fails the length check
            ' before IsNumeric runs.
            If datCustomer_datCustomerNumber.Text.Length > 0 Then
                If datCustomer_datCustomerNumber.Text.Trim.Length <> 7 Then
                    validateDatCustomerNumber.SetError(datCustomer_datCustomerNumber, "Bitte eine DAT-Kundennummer mit 7 Stellen eingeben")
                    Throw New exceptions.InvalidDatCustomerNumberException("DAT-Kundennummer hat ungültige Länge")
                ElseIf Not IsNumeric(datCustomer_datCustomerNumber.Text.Trim) Then
                    validateDatCustomerNumber.SetError(datCustomer_datCustomerNumber, "Die DAT-Kundennummer darf nur aus Ziffern enthalten")
                    Throw New exceptions.InvalidDatCustomerNumberException("DAT-Kundennummer darf nur Ziffern beinhalten")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub datCustomer_datCustomerNumber_validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles datCustomer_datCustomerNumber.Validated
        validateDatCustomerNumber.SetError(datCustomer_datCustomerNumber, "")
    End Sub

    Private Sub btOk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btShowPrivacyPolicy.Click
        ' The privacy PDF is looked up by fixed file name in the settings manager's data
        ' directory.
        Dim pdfFileName As String = System.IO.Path.Combine(mSettingsManager.getDataDir(), "Datenschutzbestimmungen_de.pdf")
        utility.Util.OpenPdfFile("Datenschutzbestimmungen", pdfFileName)
    End Sub

  
    Private Sub activationKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles activationKey.TextChanged

    End Sub
End Class
