<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDatCustomerSettings
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDatCustomerSettings))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.datCustomer_city = New System.Windows.Forms.TextBox()
        Me.datCustomer_city_label = New System.Windows.Forms.Label()
        Me.datCustomer_postalCode = New System.Windows.Forms.TextBox()
        Me.datCustomer_postalCode_label = New System.Windows.Forms.Label()
        Me.datCustomer_streetNumber = New System.Windows.Forms.TextBox()
        Me.datCustomer_streetNumber_label = New System.Windows.Forms.Label()
        Me.datCustomer_streetName = New System.Windows.Forms.TextBox()
        Me.datCustomer_streetName_label = New System.Windows.Forms.Label()
        Me.datCustomer_name3 = New System.Windows.Forms.TextBox()
        Me.datCustomer_lastName_label = New System.Windows.Forms.Label()
        Me.datCustomer_name2 = New System.Windows.Forms.TextBox()
        Me.datCustomer_firstName_label = New System.Windows.Forms.Label()
        Me.datCustomer_name1 = New System.Windows.Forms.TextBox()
        Me.datCustomer_datCustomerNumber = New System.Windows.Forms.TextBox()
        Me.datCustomer_companyName_label = New System.Windows.Forms.Label()
        Me.datCustomer_datNumber_label = New System.Windows.Forms.Label()
        Me.datCustomer_activationKey_label = New System.Windows.Forms.Label()
        Me.activationKey = New System.Windows.Forms.TextBox()
        Me.form_datCustomerSettings_btActivate = New System.Windows.Forms.Button()
        Me.clientNumber = New System.Windows.Forms.TextBox()
        Me.checkLicenseAgreement = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.installtionValidFrom = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.installationValidUntil = New System.Windows.Forms.TextBox()
        Me.datCustomer_externalCustomerNumber = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.datCustomer_email = New System.Windows.Forms.TextBox()
        Me.datCustomer_faxNumber = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.datCustomer_country = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.datCustomer_phoneNumber = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.validateActivationKey = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.datCustomer_salutation_label = New System.Windows.Forms.Label()
        Me.datCustomer_salutation = New System.Windows.Forms.TextBox()
        Me.btShowPrivacyPolicy = New System.Windows.Forms.Button()
        Me.labelAcceptLicense = New System.Windows.Forms.Label()
        Me.datCustomer_username_label = New System.Windows.Forms.Label()
        Me.username = New System.Windows.Forms.TextBox()
        Me.userDomain = New System.Windows.Forms.TextBox()
        Me.validateDatCustomerNumber = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.datCustomer_userDomain_label = New System.Windows.Forms.Label()
        Me.customerValidFrom = New System.Windows.Forms.TextBox()
        Me.customerValidUntil = New System.Windows.Forms.TextBox()
        CType(Me.validateActivationKey, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.validateDatCustomerNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.btCancel, CType(resources.GetObject("btCancel.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.btCancel, CType(resources.GetObject("btCancel.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.btCancel, CType(resources.GetObject("btCancel.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.btCancel, CType(resources.GetObject("btCancel.IconPadding1"), Integer))
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'datCustomer_city
        '
        resources.ApplyResources(Me.datCustomer_city, "datCustomer_city")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_city, CType(resources.GetObject("datCustomer_city.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_city, CType(resources.GetObject("datCustomer_city.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_city, CType(resources.GetObject("datCustomer_city.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_city, CType(resources.GetObject("datCustomer_city.IconPadding1"), Integer))
        Me.datCustomer_city.Name = "datCustomer_city"
        Me.datCustomer_city.TabStop = False
        '
        'datCustomer_city_label
        '
        resources.ApplyResources(Me.datCustomer_city_label, "datCustomer_city_label")
        Me.datCustomer_city_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_city_label, CType(resources.GetObject("datCustomer_city_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_city_label, CType(resources.GetObject("datCustomer_city_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_city_label, CType(resources.GetObject("datCustomer_city_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_city_label, CType(resources.GetObject("datCustomer_city_label.IconPadding1"), Integer))
        Me.datCustomer_city_label.Name = "datCustomer_city_label"
        '
        'datCustomer_postalCode
        '
        resources.ApplyResources(Me.datCustomer_postalCode, "datCustomer_postalCode")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_postalCode, CType(resources.GetObject("datCustomer_postalCode.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_postalCode, CType(resources.GetObject("datCustomer_postalCode.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_postalCode, CType(resources.GetObject("datCustomer_postalCode.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_postalCode, CType(resources.GetObject("datCustomer_postalCode.IconPadding1"), Integer))
        Me.datCustomer_postalCode.Name = "datCustomer_postalCode"
        Me.datCustomer_postalCode.TabStop = False
        '
        'datCustomer_postalCode_label
        '
        resources.ApplyResources(Me.datCustomer_postalCode_label, "datCustomer_postalCode_label")
        Me.datCustomer_postalCode_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_postalCode_label, CType(resources.GetObject("datCustomer_postalCode_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_postalCode_label, CType(resources.GetObject("datCustomer_postalCode_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_postalCode_label, CType(resources.GetObject("datCustomer_postalCode_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_postalCode_label, CType(resources.GetObject("datCustomer_postalCode_label.IconPadding1"), Integer))
        Me.datCustomer_postalCode_label.Name = "datCustomer_postalCode_label"
        '
        'datCustomer_streetNumber
        '
        resources.ApplyResources(Me.datCustomer_streetNumber, "datCustomer_streetNumber")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_streetNumber, CType(resources.GetObject("datCustomer_streetNumber.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_streetNumber, CType(resources.GetObject("datCustomer_streetNumber.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_streetNumber, CType(resources.GetObject("datCustomer_streetNumber.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_streetNumber, CType(resources.GetObject("datCustomer_streetNumber.IconPadding1"), Integer))
        Me.datCustomer_streetNumber.Name = "datCustomer_streetNumber"
        Me.datCustomer_streetNumber.TabStop = False
        '
        'datCustomer_streetNumber_label
        '
        resources.ApplyResources(Me.datCustomer_streetNumber_label, "datCustomer_streetNumber_label")
        Me.datCustomer_streetNumber_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_streetNumber_label, CType(resources.GetObject("datCustomer_streetNumber_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_streetNumber_label, CType(resources.GetObject("datCustomer_streetNumber_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_streetNumber_label, CType(resources.GetObject("datCustomer_streetNumber_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_streetNumber_label, CType(resources.GetObject("datCustomer_streetNumber_label.IconPadding1"), Integer))
        Me.datCustomer_streetNumber_label.Name = "datCustomer_streetNumber_label"
        '
        'datCustomer_streetName
        '
        resources.ApplyResources(Me.datCustomer_streetName, "datCustomer_streetName")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_streetName, CType(resources.GetObject("datCustomer_streetName.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_streetName, CType(resources.GetObject("datCustomer_streetName.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_streetName, CType(resources.GetObject("datCustomer_streetName.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_streetName, CType(resources.GetObject("datCustomer_streetName.IconPadding1"), Integer))
        Me.datCustomer_streetName.Name = "datCustomer_streetName"
        Me.datCustomer_streetName.TabStop = False
        '
        'datCustomer_streetName_label
        '
        resources.ApplyResources(Me.datCustomer_streetName_label, "datCustomer_streetName_label")
        Me.datCustomer_streetName_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_streetName_label, CType(resources.GetObject("datCustomer_streetName_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_streetName_label, CType(resources.GetObject("datCustomer_streetName_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_streetName_label, CType(resources.GetObject("datCustomer_streetName_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_streetName_label, CType(resources.GetObject("datCustomer_streetName_label.IconPadding1"), Integer))
        Me.datCustomer_streetName_label.Name = "datCustomer_streetName_label"
        '
        'datCustomer_name3
        '
        resources.ApplyResources(Me.datCustomer_name3, "datCustomer_name3")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_name3, CType(resources.GetObject("datCustomer_name3.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_name3, CType(resources.GetObject("datCustomer_name3.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_name3, CType(resources.GetObject("datCustomer_name3.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_name3, CType(resources.GetObject("datCustomer_name3.IconPadding1"), Integer))
        Me.datCustomer_name3.Name = "datCustomer_name3"
        Me.datCustomer_name3.TabStop = False
        '
        'datCustomer_lastName_label
        '
        resources.ApplyResources(Me.datCustomer_lastName_label, "datCustomer_lastName_label")
        Me.datCustomer_lastName_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_lastName_label, CType(resources.GetObject("datCustomer_lastName_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_lastName_label, CType(resources.GetObject("datCustomer_lastName_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_lastName_label, CType(resources.GetObject("datCustomer_lastName_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_lastName_label, CType(resources.GetObject("datCustomer_lastName_label.IconPadding1"), Integer))
        Me.datCustomer_lastName_label.Name = "datCustomer_lastName_label"
        '
        'datCustomer_name2
        '
        resources.ApplyResources(Me.datCustomer_name2, "datCustomer_name2")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_name2, CType(resources.GetObject("datCustomer_name2.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_name2, CType(resources.GetObject("datCustomer_name2.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_name2, CType(resources.GetObject("datCustomer_name2.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_name2, CType(resources.GetObject("datCustomer_name2.IconPadding1"), Integer))
        Me.datCustomer_name2.Name = "datCustomer_name2"
        Me.datCustomer_name2.TabStop = False
        '
        'datCustomer_firstName_label
        '
        resources.ApplyResources(Me.datCustomer_firstName_label, "datCustomer_firstName_label")
        Me.datCustomer_firstName_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_firstName_label, CType(resources.GetObject("datCustomer_firstName_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_firstName_label, CType(resources.GetObject("datCustomer_firstName_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_firstName_label, CType(resources.GetObject("datCustomer_firstName_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_firstName_label, CType(resources.GetObject("datCustomer_firstName_label.IconPadding1"), Integer))
        Me.datCustomer_firstName_label.Name = "datCustomer_firstName_label"
        '
        'datCustomer_name1
        '
        resources.ApplyResources(Me.datCustomer_name1, "datCustomer_name1")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_name1, CType(resources.GetObject("datCustomer_name1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_name1, CType(resources.GetObject("datCustomer_name1.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_name1, CType(resources.GetObject("datCustomer_name1.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_name1, CType(resources.GetObject("datCustomer_name1.IconPadding1"), Integer))
        Me.datCustomer_name1.Name = "datCustomer_name1"
        Me.datCustomer_name1.TabStop = False
        '
        'datCustomer_datCustomerNumber
        '
        resources.ApplyResources(Me.datCustomer_datCustomerNumber, "datCustomer_datCustomerNumber")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_datCustomerNumber, CType(resources.GetObject("datCustomer_datCustomerNumber.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_datCustomerNumber, CType(resources.GetObject("datCustomer_datCustomerNumber.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_datCustomerNumber, CType(resources.GetObject("datCustomer_datCustomerNumber.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_datCustomerNumber, CType(resources.GetObject("datCustomer_datCustomerNumber.IconPadding1"), Integer))
        Me.datCustomer_datCustomerNumber.Name = "datCustomer_datCustomerNumber"
        '
        'datCustomer_companyName_label
        '
        resources.ApplyResources(Me.datCustomer_companyName_label, "datCustomer_companyName_label")
        Me.datCustomer_companyName_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_companyName_label, CType(resources.GetObject("datCustomer_companyName_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_companyName_label, CType(resources.GetObject("datCustomer_companyName_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_companyName_label, CType(resources.GetObject("datCustomer_companyName_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_companyName_label, CType(resources.GetObject("datCustomer_companyName_label.IconPadding1"), Integer))
        Me.datCustomer_companyName_label.Name = "datCustomer_companyName_label"
        '
        'datCustomer_datNumber_label
        '
        resources.ApplyResources(Me.datCustomer_datNumber_label, "datCustomer_datNumber_label")
        Me.datCustomer_datNumber_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_datNumber_label, CType(resources.GetObject("datCustomer_datNumber_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_datNumber_label, CType(resources.GetObject("datCustomer_datNumber_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_datNumber_label, CType(resources.GetObject("datCustomer_datNumber_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_datNumber_label, CType(resources.GetObject("datCustomer_datNumber_label.IconPadding1"), Integer))
        Me.datCustomer_datNumber_label.Name = "datCustomer_datNumber_label"
        '
        'datCustomer_activationKey_label
        '
        resources.ApplyResources(Me.datCustomer_activationKey_label, "datCustomer_activationKey_label")
        Me.datCustomer_activationKey_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_activationKey_label, CType(resources.GetObject("datCustomer_activationKey_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_activationKey_label, CType(resources.GetObject("datCustomer_activationKey_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_activationKey_label, CType(resources.GetObject("datCustomer_activationKey_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_activationKey_label, CType(resources.GetObject("datCustomer_activationKey_label.IconPadding1"), Integer))
        Me.datCustomer_activationKey_label.Name = "datCustomer_activationKey_label"
        '
        'activationKey
        '
        resources.ApplyResources(Me.activationKey, "activationKey")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.activationKey, CType(resources.GetObject("activationKey.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.activationKey, CType(resources.GetObject("activationKey.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.activationKey, CType(resources.GetObject("activationKey.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.activationKey, CType(resources.GetObject("activationKey.IconPadding1"), Integer))
        Me.activationKey.Name = "activationKey"
        '
        'form_datCustomerSettings_btActivate
        '
        resources.ApplyResources(Me.form_datCustomerSettings_btActivate, "form_datCustomerSettings_btActivate")
        Me.validateActivationKey.SetIconAlignment(Me.form_datCustomerSettings_btActivate, CType(resources.GetObject("form_datCustomerSettings_btActivate.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.form_datCustomerSettings_btActivate, CType(resources.GetObject("form_datCustomerSettings_btActivate.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.form_datCustomerSettings_btActivate, CType(resources.GetObject("form_datCustomerSettings_btActivate.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.form_datCustomerSettings_btActivate, CType(resources.GetObject("form_datCustomerSettings_btActivate.IconPadding1"), Integer))
        Me.form_datCustomerSettings_btActivate.Name = "form_datCustomerSettings_btActivate"
        Me.form_datCustomerSettings_btActivate.UseVisualStyleBackColor = True
        '
        'clientNumber
        '
        resources.ApplyResources(Me.clientNumber, "clientNumber")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.clientNumber, CType(resources.GetObject("clientNumber.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.clientNumber, CType(resources.GetObject("clientNumber.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.clientNumber, CType(resources.GetObject("clientNumber.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.clientNumber, CType(resources.GetObject("clientNumber.IconPadding1"), Integer))
        Me.clientNumber.Name = "clientNumber"
        Me.clientNumber.ShortcutsEnabled = False
        '
        'checkLicenseAgreement
        '
        resources.ApplyResources(Me.checkLicenseAgreement, "checkLicenseAgreement")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.checkLicenseAgreement, CType(resources.GetObject("checkLicenseAgreement.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.checkLicenseAgreement, CType(resources.GetObject("checkLicenseAgreement.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.checkLicenseAgreement, CType(resources.GetObject("checkLicenseAgreement.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.checkLicenseAgreement, CType(resources.GetObject("checkLicenseAgreement.IconPadding1"), Integer))
        Me.checkLicenseAgreement.Name = "checkLicenseAgreement"
        Me.checkLicenseAgreement.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.Label1, CType(resources.GetObject("Label1.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.Label1, CType(resources.GetObject("Label1.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.Label1, CType(resources.GetObject("Label1.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.Label1, CType(resources.GetObject("Label1.IconPadding1"), Integer))
        Me.Label1.Name = "Label1"
        '
        'installtionValidFrom
        '
        resources.ApplyResources(Me.installtionValidFrom, "installtionValidFrom")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.installtionValidFrom, CType(resources.GetObject("installtionValidFrom.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.installtionValidFrom, CType(resources.GetObject("installtionValidFrom.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.installtionValidFrom, CType(resources.GetObject("installtionValidFrom.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.installtionValidFrom, CType(resources.GetObject("installtionValidFrom.IconPadding1"), Integer))
        Me.installtionValidFrom.Name = "installtionValidFrom"
        Me.installtionValidFrom.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.Label2, CType(resources.GetObject("Label2.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.Label2, CType(resources.GetObject("Label2.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.Label2, CType(resources.GetObject("Label2.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.Label2, CType(resources.GetObject("Label2.IconPadding1"), Integer))
        Me.Label2.Name = "Label2"
        '
        'installationValidUntil
        '
        resources.ApplyResources(Me.installationValidUntil, "installationValidUntil")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.installationValidUntil, CType(resources.GetObject("installationValidUntil.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.installationValidUntil, CType(resources.GetObject("installationValidUntil.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.installationValidUntil, CType(resources.GetObject("installationValidUntil.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.installationValidUntil, CType(resources.GetObject("installationValidUntil.IconPadding1"), Integer))
        Me.installationValidUntil.Name = "installationValidUntil"
        Me.installationValidUntil.TabStop = False
        '
        'datCustomer_externalCustomerNumber
        '
        resources.ApplyResources(Me.datCustomer_externalCustomerNumber, "datCustomer_externalCustomerNumber")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_externalCustomerNumber, CType(resources.GetObject("datCustomer_externalCustomerNumber.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_externalCustomerNumber, CType(resources.GetObject("datCustomer_externalCustomerNumber.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_externalCustomerNumber, CType(resources.GetObject("datCustomer_externalCustomerNumber.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_externalCustomerNumber, CType(resources.GetObject("datCustomer_externalCustomerNumber.IconPadding1"), Integer))
        Me.datCustomer_externalCustomerNumber.Name = "datCustomer_externalCustomerNumber"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.Label3, CType(resources.GetObject("Label3.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.Label3, CType(resources.GetObject("Label3.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.Label3, CType(resources.GetObject("Label3.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.Label3, CType(resources.GetObject("Label3.IconPadding1"), Integer))
        Me.Label3.Name = "Label3"
        '
        'datCustomer_email
        '
        resources.ApplyResources(Me.datCustomer_email, "datCustomer_email")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_email, CType(resources.GetObject("datCustomer_email.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_email, CType(resources.GetObject("datCustomer_email.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_email, CType(resources.GetObject("datCustomer_email.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_email, CType(resources.GetObject("datCustomer_email.IconPadding1"), Integer))
        Me.datCustomer_email.Name = "datCustomer_email"
        Me.datCustomer_email.TabStop = False
        '
        'datCustomer_faxNumber
        '
        resources.ApplyResources(Me.datCustomer_faxNumber, "datCustomer_faxNumber")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_faxNumber, CType(resources.GetObject("datCustomer_faxNumber.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_faxNumber, CType(resources.GetObject("datCustomer_faxNumber.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_faxNumber, CType(resources.GetObject("datCustomer_faxNumber.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_faxNumber, CType(resources.GetObject("datCustomer_faxNumber.IconPadding1"), Integer))
        Me.datCustomer_faxNumber.Name = "datCustomer_faxNumber"
        Me.datCustomer_faxNumber.TabStop = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.Label4, CType(resources.GetObject("Label4.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.Label4, CType(resources.GetObject("Label4.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.Label4, CType(resources.GetObject("Label4.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.Label4, CType(resources.GetObject("Label4.IconPadding1"), Integer))
        Me.Label4.Name = "Label4"
        '
        'datCustomer_country
        '
        resources.ApplyResources(Me.datCustomer_country, "datCustomer_country")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_country, CType(resources.GetObject("datCustomer_country.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_country, CType(resources.GetObject("datCustomer_country.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_country, CType(resources.GetObject("datCustomer_country.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_country, CType(resources.GetObject("datCustomer_country.IconPadding1"), Integer))
        Me.datCustomer_country.Name = "datCustomer_country"
        Me.datCustomer_country.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.Label5, CType(resources.GetObject("Label5.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.Label5, CType(resources.GetObject("Label5.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.Label5, CType(resources.GetObject("Label5.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.Label5, CType(resources.GetObject("Label5.IconPadding1"), Integer))
        Me.Label5.Name = "Label5"
        '
        'datCustomer_phoneNumber
        '
        resources.ApplyResources(Me.datCustomer_phoneNumber, "datCustomer_phoneNumber")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_phoneNumber, CType(resources.GetObject("datCustomer_phoneNumber.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_phoneNumber, CType(resources.GetObject("datCustomer_phoneNumber.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_phoneNumber, CType(resources.GetObject("datCustomer_phoneNumber.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_phoneNumber, CType(resources.GetObject("datCustomer_phoneNumber.IconPadding1"), Integer))
        Me.datCustomer_phoneNumber.Name = "datCustomer_phoneNumber"
        Me.datCustomer_phoneNumber.TabStop = False
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.Label6, CType(resources.GetObject("Label6.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.Label6, CType(resources.GetObject("Label6.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.Label6, CType(resources.GetObject("Label6.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.Label6, CType(resources.GetObject("Label6.IconPadding1"), Integer))
        Me.Label6.Name = "Label6"
        '
        'validateActivationKey
        '
        Me.validateActivationKey.ContainerControl = Me
        resources.ApplyResources(Me.validateActivationKey, "validateActivationKey")
        '
        'datCustomer_salutation_label
        '
        resources.ApplyResources(Me.datCustomer_salutation_label, "datCustomer_salutation_label")
        Me.datCustomer_salutation_label.CausesValidation = False
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_salutation_label, CType(resources.GetObject("datCustomer_salutation_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_salutation_label, CType(resources.GetObject("datCustomer_salutation_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_salutation_label, CType(resources.GetObject("datCustomer_salutation_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_salutation_label, CType(resources.GetObject("datCustomer_salutation_label.IconPadding1"), Integer))
        Me.datCustomer_salutation_label.Name = "datCustomer_salutation_label"
        '
        'datCustomer_salutation
        '
        resources.ApplyResources(Me.datCustomer_salutation, "datCustomer_salutation")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_salutation, CType(resources.GetObject("datCustomer_salutation.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_salutation, CType(resources.GetObject("datCustomer_salutation.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_salutation, CType(resources.GetObject("datCustomer_salutation.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_salutation, CType(resources.GetObject("datCustomer_salutation.IconPadding1"), Integer))
        Me.datCustomer_salutation.Name = "datCustomer_salutation"
        Me.datCustomer_salutation.TabStop = False
        '
        'btShowPrivacyPolicy
        '
        resources.ApplyResources(Me.btShowPrivacyPolicy, "btShowPrivacyPolicy")
        Me.validateActivationKey.SetIconAlignment(Me.btShowPrivacyPolicy, CType(resources.GetObject("btShowPrivacyPolicy.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.btShowPrivacyPolicy, CType(resources.GetObject("btShowPrivacyPolicy.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.btShowPrivacyPolicy, CType(resources.GetObject("btShowPrivacyPolicy.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.btShowPrivacyPolicy, CType(resources.GetObject("btShowPrivacyPolicy.IconPadding1"), Integer))
        Me.btShowPrivacyPolicy.Name = "btShowPrivacyPolicy"
        Me.btShowPrivacyPolicy.UseVisualStyleBackColor = True
        '
        'labelAcceptLicense
        '
        resources.ApplyResources(Me.labelAcceptLicense, "labelAcceptLicense")
        Me.validateActivationKey.SetIconAlignment(Me.labelAcceptLicense, CType(resources.GetObject("labelAcceptLicense.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.labelAcceptLicense, CType(resources.GetObject("labelAcceptLicense.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.labelAcceptLicense, CType(resources.GetObject("labelAcceptLicense.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.labelAcceptLicense, CType(resources.GetObject("labelAcceptLicense.IconPadding1"), Integer))
        Me.labelAcceptLicense.Name = "labelAcceptLicense"
        '
        'datCustomer_username_label
        '
        resources.ApplyResources(Me.datCustomer_username_label, "datCustomer_username_label")
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_username_label, CType(resources.GetObject("datCustomer_username_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_username_label, CType(resources.GetObject("datCustomer_username_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_username_label, CType(resources.GetObject("datCustomer_username_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_username_label, CType(resources.GetObject("datCustomer_username_label.IconPadding1"), Integer))
        Me.datCustomer_username_label.Name = "datCustomer_username_label"
        '
        'username
        '
        resources.ApplyResources(Me.username, "username")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.username, CType(resources.GetObject("username.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.username, CType(resources.GetObject("username.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.username, CType(resources.GetObject("username.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.username, CType(resources.GetObject("username.IconPadding1"), Integer))
        Me.username.Name = "username"
        '
        'userDomain
        '
        resources.ApplyResources(Me.userDomain, "userDomain")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.userDomain, CType(resources.GetObject("userDomain.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.userDomain, CType(resources.GetObject("userDomain.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.userDomain, CType(resources.GetObject("userDomain.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.userDomain, CType(resources.GetObject("userDomain.IconPadding1"), Integer))
        Me.userDomain.Name = "userDomain"
        '
        'validateDatCustomerNumber
        '
        Me.validateDatCustomerNumber.ContainerControl = Me
        resources.ApplyResources(Me.validateDatCustomerNumber, "validateDatCustomerNumber")
        '
        'datCustomer_userDomain_label
        '
        resources.ApplyResources(Me.datCustomer_userDomain_label, "datCustomer_userDomain_label")
        Me.validateActivationKey.SetIconAlignment(Me.datCustomer_userDomain_label, CType(resources.GetObject("datCustomer_userDomain_label.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconAlignment(Me.datCustomer_userDomain_label, CType(resources.GetObject("datCustomer_userDomain_label.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconPadding(Me.datCustomer_userDomain_label, CType(resources.GetObject("datCustomer_userDomain_label.IconPadding"), Integer))
        Me.validateDatCustomerNumber.SetIconPadding(Me.datCustomer_userDomain_label, CType(resources.GetObject("datCustomer_userDomain_label.IconPadding1"), Integer))
        Me.datCustomer_userDomain_label.Name = "datCustomer_userDomain_label"
        '
        'customerValidFrom
        '
        resources.ApplyResources(Me.customerValidFrom, "customerValidFrom")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.customerValidFrom, CType(resources.GetObject("customerValidFrom.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.customerValidFrom, CType(resources.GetObject("customerValidFrom.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.customerValidFrom, CType(resources.GetObject("customerValidFrom.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.customerValidFrom, CType(resources.GetObject("customerValidFrom.IconPadding1"), Integer))
        Me.customerValidFrom.Name = "customerValidFrom"
        Me.customerValidFrom.TabStop = False
        '
        'customerValidUntil
        '
        resources.ApplyResources(Me.customerValidUntil, "customerValidUntil")
        Me.validateDatCustomerNumber.SetIconAlignment(Me.customerValidUntil, CType(resources.GetObject("customerValidUntil.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateActivationKey.SetIconAlignment(Me.customerValidUntil, CType(resources.GetObject("customerValidUntil.IconAlignment1"), System.Windows.Forms.ErrorIconAlignment))
        Me.validateDatCustomerNumber.SetIconPadding(Me.customerValidUntil, CType(resources.GetObject("customerValidUntil.IconPadding"), Integer))
        Me.validateActivationKey.SetIconPadding(Me.customerValidUntil, CType(resources.GetObject("customerValidUntil.IconPadding1"), Integer))
        Me.customerValidUntil.Name = "customerValidUntil"
        Me.customerValidUntil.TabStop = False
        '
        'FormDatCustomerSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.customerValidUntil)
        Me.Controls.Add(Me.customerValidFrom)
        Me.Controls.Add(Me.datCustomer_userDomain_label)
        Me.Controls.Add(Me.userDomain)
        Me.Controls.Add(Me.datCustomer_username_label)
        Me.Controls.Add(Me.labelAcceptLicense)
        Me.Controls.Add(Me.btShowPrivacyPolicy)
        Me.Controls.Add(Me.datCustomer_salutation)
        Me.Controls.Add(Me.datCustomer_salutation_label)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.datCustomer_phoneNumber)
        Me.Controls.Add(Me.datCustomer_country)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.datCustomer_faxNumber)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.datCustomer_email)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.datCustomer_externalCustomerNumber)
        Me.Controls.Add(Me.installationValidUntil)
        Me.Controls.Add(Me.installtionValidFrom)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.checkLicenseAgreement)
        Me.Controls.Add(Me.clientNumber)
        Me.Controls.Add(Me.username)
        Me.Controls.Add(Me.form_datCustomerSettings_btActivate)
        Me.Controls.Add(Me.activationKey)
        Me.Controls.Add(Me.datCustomer_activationKey_label)
        Me.Controls.Add(Me.datCustomer_city)
        Me.Controls.Add(Me.datCustomer_city_label)
        Me.Controls.Add(Me.datCustomer_postalCode)
        Me.Controls.Add(Me.datCustomer_postalCode_label)
        Me.Controls.Add(Me.datCustomer_streetNumber)
        Me.Controls.Add(Me.datCustomer_streetNumber_label)
        Me.Controls.Add(Me.datCustomer_streetName)
        Me.Controls.Add(Me.datCustomer_streetName_label)
        Me.Controls.Add(Me.datCustomer_name3)
        Me.Controls.Add(Me.datCustomer_lastName_label)
        Me.Controls.Add(Me.datCustomer_name2)
        Me.Controls.Add(Me.datCustomer_firstName_label)
        Me.Controls.Add(Me.datCustomer_name1)
        Me.Controls.Add(Me.datCustomer_datCustomerNumber)
        Me.Controls.Add(Me.datCustomer_companyName_label)
        Me.Controls.Add(Me.datCustomer_datNumber_label)
        Me.Controls.Add(Me.btCancel)
        Me.Name = "FormDatCustomerSettings"
        CType(Me.validateActivationKey, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.validateDatCustomerNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents datCustomer_city As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_city_label As System.Windows.Forms.Label
    Friend WithEvents datCustomer_postalCode As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_postalCode_label As System.Windows.Forms.Label
    Friend WithEvents datCustomer_streetNumber As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_streetNumber_label As System.Windows.Forms.Label
    Friend WithEvents datCustomer_streetName As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_streetName_label As System.Windows.Forms.Label
    Friend WithEvents datCustomer_name3 As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_lastName_label As System.Windows.Forms.Label
    Friend WithEvents datCustomer_name2 As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_firstName_label As System.Windows.Forms.Label
    Friend WithEvents datCustomer_name1 As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_datCustomerNumber As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_companyName_label As System.Windows.Forms.Label
    Friend WithEvents datCustomer_datNumber_label As System.Windows.Forms.Label
    Friend WithEvents datCustomer_activationKey_label As System.Windows.Forms.Label
    Friend WithEvents activationKey As System.Windows.Forms.TextBox
    Friend WithEvents form_datCustomerSettings_btActivate As System.Windows.Forms.Button
    Friend WithEvents clientNumber As System.Windows.Forms.TextBox
    Friend WithEvents checkLicenseAgreement As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents installtionValidFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents installationValidUntil As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_externalCustomerNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents datCustomer_email As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_faxNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents datCustomer_country As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents datCustomer_phoneNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents validateActivationKey As System.Windows.Forms.ErrorProvider
    Friend WithEvents validateDatCustomerNumber As System.Windows.Forms.ErrorProvider
    Friend WithEvents datCustomer_salutation_label As System.Windows.Forms.Label
    Friend WithEvents datCustomer_salutation As System.Windows.Forms.TextBox
    Friend WithEvents btShowPrivacyPolicy As System.Windows.Forms.Button
    Friend WithEvents labelAcceptLicense As System.Windows.Forms.Label
    Friend WithEvents username As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_username_label As System.Windows.Forms.Label
    Friend WithEvents userDomain As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_userDomain_label As System.Windows.Forms.Label
    Friend WithEvents customerValidFrom As System.Windows.Forms.TextBox
    Friend WithEvents customerValidUntil As System.Windows.Forms.TextBox
End Class
