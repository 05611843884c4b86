Partial Class BradalinMainForm
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BradalinMainForm))
        Dim menuDataUpdate As System.Windows.Forms.ToolStripMenuItem
        Me.menuItemDeltaUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemFullUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.cleanDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SplitContainerTop = New System.Windows.Forms.SplitContainer
        Me.tlVehicleSelection = New System.Windows.Forms.TableLayoutPanel
        Me.gbVehicleSelection = New System.Windows.Forms.GroupBox
        Me.tlManualVehicleSelection = New System.Windows.Forms.TableLayoutPanel
        Me.cbSonstigeAv2 = New System.Windows.Forms.ComboBox
        Me.cbSonstigeAv1 = New System.Windows.Forms.ComboBox
        Me.cbKarosserieAv = New System.Windows.Forms.ComboBox
        Me.cbMotorAv = New System.Windows.Forms.ComboBox
        Me.cbHaupttyp = New System.Windows.Forms.ComboBox
        Me.cbHersteller = New System.Windows.Forms.ComboBox
        Me.labelSuchbaumHersteller = New System.Windows.Forms.Label
        Me.textRescueCardId = New dorsario.RescueCardIdTextBox
        Me.labelSuchbaumHaupttypl = New System.Windows.Forms.Label
        Me.labelSonstigeAusstattung1 = New System.Windows.Forms.Label
        Me.labelSonstigeAusstattung2 = New System.Windows.Forms.Label
        Me.labelSuchbaumMotor = New System.Windows.Forms.Label
        Me.labelSuchbaumKarosserie = New System.Windows.Forms.Label
        Me.labelRescueCardId = New System.Windows.Forms.Label
        Me.btnResetManualSelection = New System.Windows.Forms.Button
        Me.gbKbaVehicleIdentification = New System.Windows.Forms.GroupBox
        Me.tableCellKbaVehicleIdentification = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.imageFuelTypeWarning = New System.Windows.Forms.PictureBox
        Me.tbKbaFuelType = New System.Windows.Forms.TextBox
        Me.cbVehicleLicenceNumberCountryCode = New System.Windows.Forms.ComboBox
        Me.labelVehicleLicense = New System.Windows.Forms.Label
        Me.tbVIN = New System.Windows.Forms.TextBox
        Me.tbVehicleLicenceNumber = New System.Windows.Forms.MaskedTextBox
        Me.cbLicenseNumberAutoFormat = New System.Windows.Forms.CheckBox
        Me.cellBtnKbaSearch = New System.Windows.Forms.TableLayoutPanel
        Me.btnLicenseSearch = New System.Windows.Forms.Button
        Me.tbKbaKey = New System.Windows.Forms.TextBox
        Me.labelKbaKey = New System.Windows.Forms.Label
        Me.labelKbaFuelData = New System.Windows.Forms.Label
        Me.labelKbaVIN = New System.Windows.Forms.Label
        Me.tableCellVehicleImages = New System.Windows.Forms.TableLayoutPanel
        Me.VehicleImagePanel = New System.Windows.Forms.Panel
        Me.VehicleImagesPictureBox = New System.Windows.Forms.PictureBox
        Me.labelApplicationFunctionEnd = New System.Windows.Forms.Label
        Me.btnStartDataUpdate = New System.Windows.Forms.Button
        Me.tableCellRescueCardItems = New System.Windows.Forms.TableLayoutPanel
        Me.btnRescueCardOpen = New System.Windows.Forms.Button
        Me.cbRescuecardFileList = New System.Windows.Forms.ComboBox
        Me.tableCellManufacturerInfoItems = New System.Windows.Forms.TableLayoutPanel
        Me.UpdatePictureBox2 = New System.Windows.Forms.PictureBox
        Me.btnLegalNotice = New System.Windows.Forms.Button
        Me.cbLegalNoticeFileList = New System.Windows.Forms.ComboBox
        Me.tableCellUpdateProgress = New System.Windows.Forms.TableLayoutPanel
        Me.tableCellUpdateProgressCounter = New System.Windows.Forms.TableLayoutPanel
        Me.textDownloadStatus = New System.Windows.Forms.Label
        Me.tableCellUpdateProgressBar = New System.Windows.Forms.TableLayoutPanel
        Me.UpdateProgressBarNeu = New System.Windows.Forms.ProgressBar
        Me.menuMain = New System.Windows.Forms.MenuStrip
        Me.menuItemScaleDown = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemScaleUp = New System.Windows.Forms.ToolStripMenuItem
        Me.menuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemApplicationExit = New System.Windows.Forms.ToolStripMenuItem
        Me.menuSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemApplicationLanguage = New System.Windows.Forms.ToolStripMenuItem
        Me.menuCbApplicationLanguage = New System.Windows.Forms.ToolStripComboBox
        Me.menuItemSelectDataLanguage = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemGroupSelectPdfLanguage = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemGetRescueCardLanguages = New System.Windows.Forms.ToolStripMenuItem
        Me.menuCbRescuCardPdfLanguages = New System.Windows.Forms.ToolStripComboBox
        Me.menuItemSelectDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemCustomerData = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemGroupPictureZoom = New System.Windows.Forms.ToolStripMenuItem
        Me.menuCbPictureZoom = New System.Windows.Forms.ToolStripComboBox
        Me.menuItemAutoOpenListbox = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemAutoOpenRescueCard = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemDataUpdateSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemProxySettings = New System.Windows.Forms.ToolStripMenuItem
        Me.menuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.menuItemHelpDoc = New System.Windows.Forms.ToolStripMenuItem
        Me.DATKundendienstToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DATImInternetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.menuDisclaimer = New System.Windows.Forms.ToolStripMenuItem
        Me.menuLocalHsnTsnSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.tableStatusBar = New System.Windows.Forms.TableLayoutPanel
        Me.tableCellBtnDataUpdate = New System.Windows.Forms.TableLayoutPanel
        Me.tableCellApplicationFunctionEnd = New System.Windows.Forms.TableLayoutPanel
        menuDataUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.SplitContainerTop.Panel1.SuspendLayout()
        Me.SplitContainerTop.Panel2.SuspendLayout()
        Me.SplitContainerTop.SuspendLayout()
        Me.tlVehicleSelection.SuspendLayout()
        Me.gbVehicleSelection.SuspendLayout()
        Me.tlManualVehicleSelection.SuspendLayout()
        Me.gbKbaVehicleIdentification.SuspendLayout()
        Me.tableCellKbaVehicleIdentification.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.imageFuelTypeWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cellBtnKbaSearch.SuspendLayout()
        Me.tableCellVehicleImages.SuspendLayout()
        Me.VehicleImagePanel.SuspendLayout()
        CType(Me.VehicleImagesPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tableCellRescueCardItems.SuspendLayout()
        Me.tableCellManufacturerInfoItems.SuspendLayout()
        CType(Me.UpdatePictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tableCellUpdateProgress.SuspendLayout()
        Me.tableCellUpdateProgressCounter.SuspendLayout()
        Me.tableCellUpdateProgressBar.SuspendLayout()
        Me.menuMain.SuspendLayout()
        Me.tableStatusBar.SuspendLayout()
        Me.tableCellBtnDataUpdate.SuspendLayout()
        Me.tableCellApplicationFunctionEnd.SuspendLayout()
        Me.SuspendLayout()
        '
        'menuDataUpdate
        '
        menuDataUpdate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemDeltaUpdate, Me.menuItemFullUpdate, Me.cleanDataToolStripMenuItem})
        menuDataUpdate.Name = "menuDataUpdate"
        resources.ApplyResources(menuDataUpdate, "menuDataUpdate")
        '
        'menuItemDeltaUpdate
        '
        Me.menuItemDeltaUpdate.Name = "menuItemDeltaUpdate"
        resources.ApplyResources(Me.menuItemDeltaUpdate, "menuItemDeltaUpdate")
        '
        'menuItemFullUpdate
        '
        Me.menuItemFullUpdate.Name = "menuItemFullUpdate"
        resources.ApplyResources(Me.menuItemFullUpdate, "menuItemFullUpdate")
        '
        'cleanDataToolStripMenuItem
        '
        Me.cleanDataToolStripMenuItem.Name = "cleanDataToolStripMenuItem"
        resources.ApplyResources(Me.cleanDataToolStripMenuItem, "cleanDataToolStripMenuItem")
        '
        'SplitContainerTop
        '
        Me.SplitContainerTop.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.SplitContainerTop, "SplitContainerTop")
        Me.SplitContainerTop.Name = "SplitContainerTop"
        '
        'SplitContainerTop.Panel1
        '
        Me.SplitContainerTop.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerTop.Panel1.Controls.Add(Me.tlVehicleSelection)
        '
        'SplitContainerTop.Panel2
        '
        Me.SplitContainerTop.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerTop.Panel2.Controls.Add(Me.tableCellVehicleImages)
        '
        'tlVehicleSelection
        '
        resources.ApplyResources(Me.tlVehicleSelection, "tlVehicleSelection")
        Me.tlVehicleSelection.Controls.Add(Me.gbVehicleSelection, 0, 1)
        Me.tlVehicleSelection.Controls.Add(Me.gbKbaVehicleIdentification, 0, 0)
        Me.tlVehicleSelection.Name = "tlVehicleSelection"
        '
        'gbVehicleSelection
        '
        resources.ApplyResources(Me.gbVehicleSelection, "gbVehicleSelection")
        Me.gbVehicleSelection.Controls.Add(Me.tlManualVehicleSelection)
        Me.gbVehicleSelection.Name = "gbVehicleSelection"
        Me.gbVehicleSelection.TabStop = False
        '
        'tlManualVehicleSelection
        '
        resources.ApplyResources(Me.tlManualVehicleSelection, "tlManualVehicleSelection")
        Me.tlManualVehicleSelection.Controls.Add(Me.cbSonstigeAv2, 1, 5)
        Me.tlManualVehicleSelection.Controls.Add(Me.cbSonstigeAv1, 1, 4)
        Me.tlManualVehicleSelection.Controls.Add(Me.cbKarosserieAv, 1, 3)
        Me.tlManualVehicleSelection.Controls.Add(Me.cbMotorAv, 1, 2)
        Me.tlManualVehicleSelection.Controls.Add(Me.cbHaupttyp, 1, 1)
        Me.tlManualVehicleSelection.Controls.Add(Me.cbHersteller, 1, 0)
        Me.tlManualVehicleSelection.Controls.Add(Me.labelSuchbaumHersteller, 0, 0)
        Me.tlManualVehicleSelection.Controls.Add(Me.textRescueCardId, 1, 6)
        Me.tlManualVehicleSelection.Controls.Add(Me.labelSuchbaumHaupttypl, 0, 1)
        Me.tlManualVehicleSelection.Controls.Add(Me.labelSonstigeAusstattung1, 0, 4)
        Me.tlManualVehicleSelection.Controls.Add(Me.labelSonstigeAusstattung2, 0, 5)
        Me.tlManualVehicleSelection.Controls.Add(Me.labelSuchbaumMotor, 0, 2)
        Me.tlManualVehicleSelection.Controls.Add(Me.labelSuchbaumKarosserie, 0, 3)
        Me.tlManualVehicleSelection.Controls.Add(Me.labelRescueCardId, 0, 6)
        Me.tlManualVehicleSelection.Controls.Add(Me.btnResetManualSelection, 2, 6)
        Me.tlManualVehicleSelection.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.tlManualVehicleSelection.Name = "tlManualVehicleSelection"
        '
        'cbSonstigeAv2
        '
        resources.ApplyResources(Me.cbSonstigeAv2, "cbSonstigeAv2")
        Me.tlManualVehicleSelection.SetColumnSpan(Me.cbSonstigeAv2, 2)
        Me.cbSonstigeAv2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSonstigeAv2.FormattingEnabled = True
        Me.cbSonstigeAv2.Name = "cbSonstigeAv2"
        '
        'cbSonstigeAv1
        '
        resources.ApplyResources(Me.cbSonstigeAv1, "cbSonstigeAv1")
        Me.tlManualVehicleSelection.SetColumnSpan(Me.cbSonstigeAv1, 2)
        Me.cbSonstigeAv1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSonstigeAv1.FormattingEnabled = True
        Me.cbSonstigeAv1.Name = "cbSonstigeAv1"
        '
        'cbKarosserieAv
        '
        resources.ApplyResources(Me.cbKarosserieAv, "cbKarosserieAv")
        Me.tlManualVehicleSelection.SetColumnSpan(Me.cbKarosserieAv, 2)
        Me.cbKarosserieAv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbKarosserieAv.FormattingEnabled = True
        Me.cbKarosserieAv.Name = "cbKarosserieAv"
        '
        'cbMotorAv
        '
        resources.ApplyResources(Me.cbMotorAv, "cbMotorAv")
        Me.tlManualVehicleSelection.SetColumnSpan(Me.cbMotorAv, 2)
        Me.cbMotorAv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMotorAv.FormattingEnabled = True
        Me.cbMotorAv.Name = "cbMotorAv"
        '
        'cbHaupttyp
        '
        resources.ApplyResources(Me.cbHaupttyp, "cbHaupttyp")
        Me.tlManualVehicleSelection.SetColumnSpan(Me.cbHaupttyp, 2)
        Me.cbHaupttyp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbHaupttyp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHaupttyp.FormattingEnabled = True
        Me.cbHaupttyp.Name = "cbHaupttyp"
        '
        'cbHersteller
        '
        resources.ApplyResources(Me.cbHersteller, "cbHersteller")
        Me.cbHersteller.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbHersteller.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.tlManualVehicleSelection.SetColumnSpan(Me.cbHersteller, 2)
        Me.cbHersteller.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbHersteller.DisplayMember = "mCbHerstellerData"
        Me.cbHersteller.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHersteller.FormattingEnabled = True
        Me.cbHersteller.Name = "cbHersteller"
        '
        'labelSuchbaumHersteller
        '
        resources.ApplyResources(Me.labelSuchbaumHersteller, "labelSuchbaumHersteller")
        Me.labelSuchbaumHersteller.Name = "labelSuchbaumHersteller"
        '
        'textRescueCardId
        '
        resources.ApplyResources(Me.textRescueCardId, "textRescueCardId")
        Me.textRescueCardId.HideSelection = False
        Me.textRescueCardId.InsertKeyMode = System.Windows.Forms.InsertKeyMode.Overwrite
        Me.textRescueCardId.Name = "textRescueCardId"
        '
        'labelSuchbaumHaupttypl
        '
        resources.ApplyResources(Me.labelSuchbaumHaupttypl, "labelSuchbaumHaupttypl")
        Me.labelSuchbaumHaupttypl.Name = "labelSuchbaumHaupttypl"
        '
        'labelSonstigeAusstattung1
        '
        resources.ApplyResources(Me.labelSonstigeAusstattung1, "labelSonstigeAusstattung1")
        Me.labelSonstigeAusstattung1.Name = "labelSonstigeAusstattung1"
        '
        'labelSonstigeAusstattung2
        '
        resources.ApplyResources(Me.labelSonstigeAusstattung2, "labelSonstigeAusstattung2")
        Me.labelSonstigeAusstattung2.Name = "labelSonstigeAusstattung2"
        '
        'labelSuchbaumMotor
        '
        resources.ApplyResources(Me.labelSuchbaumMotor, "labelSuchbaumMotor")
        Me.labelSuchbaumMotor.Name = "labelSuchbaumMotor"
        '
        'labelSuchbaumKarosserie
        '
        resources.ApplyResources(Me.labelSuchbaumKarosserie, "labelSuchbaumKarosserie")
        Me.labelSuchbaumKarosserie.Name = "labelSuchbaumKarosserie"
        '
        'labelRescueCardId
        '
        resources.ApplyResources(Me.labelRescueCardId, "labelRescueCardId")
        Me.labelRescueCardId.Name = "labelRescueCardId"
        '
        'btnResetManualSelection
        '
        resources.ApplyResources(Me.btnResetManualSelection, "btnResetManualSelection")
        Me.btnResetManualSelection.Name = "btnResetManualSelection"
        Me.btnResetManualSelection.UseVisualStyleBackColor = True
        '
        'gbKbaVehicleIdentification
        '
        resources.ApplyResources(Me.gbKbaVehicleIdentification, "gbKbaVehicleIdentification")
        Me.gbKbaVehicleIdentification.Controls.Add(Me.tableCellKbaVehicleIdentification)
        Me.gbKbaVehicleIdentification.Name = "gbKbaVehicleIdentification"
        Me.gbKbaVehicleIdentification.TabStop = False
        '
        'tableCellKbaVehicleIdentification
        '
        resources.ApplyResources(Me.tableCellKbaVehicleIdentification, "tableCellKbaVehicleIdentification")
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.TableLayoutPanel1, 3, 3)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.tbKbaFuelType, 1, 4)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.cbVehicleLicenceNumberCountryCode, 1, 0)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.labelVehicleLicense, 0, 0)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.tbVIN, 1, 2)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.tbVehicleLicenceNumber, 2, 0)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.cbLicenseNumberAutoFormat, 2, 1)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.cellBtnKbaSearch, 3, 1)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.tbKbaKey, 1, 3)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.labelKbaKey, 0, 3)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.labelKbaFuelData, 0, 4)
        Me.tableCellKbaVehicleIdentification.Controls.Add(Me.labelKbaVIN, 0, 2)
        Me.tableCellKbaVehicleIdentification.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.tableCellKbaVehicleIdentification.Name = "tableCellKbaVehicleIdentification"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.imageFuelTypeWarning, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.tableCellKbaVehicleIdentification.SetRowSpan(Me.TableLayoutPanel1, 2)
        '
        'imageFuelTypeWarning
        '
        resources.ApplyResources(Me.imageFuelTypeWarning, "imageFuelTypeWarning")
        Me.imageFuelTypeWarning.ErrorImage = My.Resources.Resources.symbol_ghs_170_disabled
        Me.imageFuelTypeWarning.Image = My.Resources.Resources.symbol_ghs_170_disabled
        Me.imageFuelTypeWarning.InitialImage = My.Resources.Resources.symbol_ghs_170_disabled
        Me.imageFuelTypeWarning.Name = "imageFuelTypeWarning"
        Me.imageFuelTypeWarning.TabStop = False
        '
        'tbKbaFuelType
        '
        resources.ApplyResources(Me.tbKbaFuelType, "tbKbaFuelType")
        Me.tableCellKbaVehicleIdentification.SetColumnSpan(Me.tbKbaFuelType, 2)
        Me.tbKbaFuelType.Name = "tbKbaFuelType"
        Me.tbKbaFuelType.ReadOnly = True
        Me.tbKbaFuelType.TabStop = False
        '
        'cbVehicleLicenceNumberCountryCode
        '
        Me.cbVehicleLicenceNumberCountryCode.BackColor = System.Drawing.Color.RoyalBlue
        Me.cbVehicleLicenceNumberCountryCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbVehicleLicenceNumberCountryCode, "cbVehicleLicenceNumberCountryCode")
        Me.cbVehicleLicenceNumberCountryCode.ForeColor = System.Drawing.Color.White
        Me.cbVehicleLicenceNumberCountryCode.FormattingEnabled = True
        Me.cbVehicleLicenceNumberCountryCode.Items.AddRange(New Object() {resources.GetString("cbVehicleLicenceNumberCountryCode.Items")})
        Me.cbVehicleLicenceNumberCountryCode.Name = "cbVehicleLicenceNumberCountryCode"
        Me.cbVehicleLicenceNumberCountryCode.Sorted = True
        '
        'labelVehicleLicense
        '
        resources.ApplyResources(Me.labelVehicleLicense, "labelVehicleLicense")
        Me.labelVehicleLicense.Name = "labelVehicleLicense"
        '
        'tbVIN
        '
        resources.ApplyResources(Me.tbVIN, "tbVIN")
        Me.tbVIN.Name = "tbVIN"
        '
        'tbVehicleLicenceNumber
        '
        resources.ApplyResources(Me.tbVehicleLicenceNumber, "tbVehicleLicenceNumber")
        Me.tableCellKbaVehicleIdentification.SetColumnSpan(Me.tbVehicleLicenceNumber, 2)
        Me.tbVehicleLicenceNumber.InsertKeyMode = System.Windows.Forms.InsertKeyMode.Overwrite
        Me.tbVehicleLicenceNumber.Name = "tbVehicleLicenceNumber"
        '
        'cbLicenseNumberAutoFormat
        '
        resources.ApplyResources(Me.cbLicenseNumberAutoFormat, "cbLicenseNumberAutoFormat")
        Me.cbLicenseNumberAutoFormat.Checked = True
        Me.cbLicenseNumberAutoFormat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbLicenseNumberAutoFormat.Name = "cbLicenseNumberAutoFormat"
        Me.cbLicenseNumberAutoFormat.UseVisualStyleBackColor = True
        '
        'cellBtnKbaSearch
        '
        resources.ApplyResources(Me.cellBtnKbaSearch, "cellBtnKbaSearch")
        Me.cellBtnKbaSearch.Controls.Add(Me.btnLicenseSearch, 0, 0)
        Me.cellBtnKbaSearch.Name = "cellBtnKbaSearch"
        '
        'btnLicenseSearch
        '
        resources.ApplyResources(Me.btnLicenseSearch, "btnLicenseSearch")
        Me.btnLicenseSearch.Name = "btnLicenseSearch"
        Me.btnLicenseSearch.UseVisualStyleBackColor = True
        '
        'tbKbaKey
        '
        resources.ApplyResources(Me.tbKbaKey, "tbKbaKey")
        Me.tableCellKbaVehicleIdentification.SetColumnSpan(Me.tbKbaKey, 2)
        Me.tbKbaKey.Name = "tbKbaKey"
        Me.tbKbaKey.ReadOnly = True
        Me.tbKbaKey.TabStop = False
        '
        'labelKbaKey
        '
        resources.ApplyResources(Me.labelKbaKey, "labelKbaKey")
        Me.labelKbaKey.Name = "labelKbaKey"
        '
        'labelKbaFuelData
        '
        resources.ApplyResources(Me.labelKbaFuelData, "labelKbaFuelData")
        Me.labelKbaFuelData.Name = "labelKbaFuelData"
        '
        'labelKbaVIN
        '
        resources.ApplyResources(Me.labelKbaVIN, "labelKbaVIN")
        Me.labelKbaVIN.Name = "labelKbaVIN"
        '
        'tableCellVehicleImages
        '
        resources.ApplyResources(Me.tableCellVehicleImages, "tableCellVehicleImages")
        Me.tableCellVehicleImages.Controls.Add(Me.VehicleImagePanel, 0, 0)
        Me.tableCellVehicleImages.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.tableCellVehicleImages.Name = "tableCellVehicleImages"
        '
        'VehicleImagePanel
        '
        resources.ApplyResources(Me.VehicleImagePanel, "VehicleImagePanel")
        Me.VehicleImagePanel.BackColor = System.Drawing.Color.White
        Me.VehicleImagePanel.Controls.Add(Me.VehicleImagesPictureBox)
        Me.VehicleImagePanel.Name = "VehicleImagePanel"
        '
        'VehicleImagesPictureBox
        '
        Me.VehicleImagesPictureBox.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.VehicleImagesPictureBox, "VehicleImagesPictureBox")
        Me.VehicleImagesPictureBox.Name = "VehicleImagesPictureBox"
        Me.VehicleImagesPictureBox.TabStop = False
        '
        'labelApplicationFunctionEnd
        '
        resources.ApplyResources(Me.labelApplicationFunctionEnd, "labelApplicationFunctionEnd")
        Me.labelApplicationFunctionEnd.Name = "labelApplicationFunctionEnd"
        '
        'btnStartDataUpdate
        '
        resources.ApplyResources(Me.btnStartDataUpdate, "btnStartDataUpdate")
        Me.btnStartDataUpdate.Name = "btnStartDataUpdate"
        Me.btnStartDataUpdate.UseVisualStyleBackColor = True
        '
        'tableCellRescueCardItems
        '
        resources.ApplyResources(Me.tableCellRescueCardItems, "tableCellRescueCardItems")
        Me.tableCellRescueCardItems.Controls.Add(Me.btnRescueCardOpen, 1, 0)
        Me.tableCellRescueCardItems.Controls.Add(Me.cbRescuecardFileList, 0, 0)
        Me.tableCellRescueCardItems.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.tableCellRescueCardItems.Name = "tableCellRescueCardItems"
        '
        'btnRescueCardOpen
        '
        resources.ApplyResources(Me.btnRescueCardOpen, "btnRescueCardOpen")
        Me.btnRescueCardOpen.Name = "btnRescueCardOpen"
        Me.btnRescueCardOpen.UseVisualStyleBackColor = True
        '
        'cbRescuecardFileList
        '
        Me.cbRescuecardFileList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbRescuecardFileList, "cbRescuecardFileList")
        Me.cbRescuecardFileList.FormattingEnabled = True
        Me.cbRescuecardFileList.Name = "cbRescuecardFileList"
        Me.cbRescuecardFileList.Sorted = True
        '
        'tableCellManufacturerInfoItems
        '
        resources.ApplyResources(Me.tableCellManufacturerInfoItems, "tableCellManufacturerInfoItems")
        Me.tableCellManufacturerInfoItems.Controls.Add(Me.UpdatePictureBox2, 2, 0)
        Me.tableCellManufacturerInfoItems.Controls.Add(Me.btnLegalNotice, 1, 0)
        Me.tableCellManufacturerInfoItems.Controls.Add(Me.cbLegalNoticeFileList, 0, 0)
        Me.tableCellManufacturerInfoItems.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.tableCellManufacturerInfoItems.Name = "tableCellManufacturerInfoItems"
        '
        'UpdatePictureBox2
        '
        resources.ApplyResources(Me.UpdatePictureBox2, "UpdatePictureBox2")
        Me.UpdatePictureBox2.BackColor = System.Drawing.SystemColors.Control
        Me.UpdatePictureBox2.Name = "UpdatePictureBox2"
        Me.UpdatePictureBox2.TabStop = False
        '
        'btnLegalNotice
        '
        resources.ApplyResources(Me.btnLegalNotice, "btnLegalNotice")
        Me.btnLegalNotice.Name = "btnLegalNotice"
        Me.btnLegalNotice.UseVisualStyleBackColor = True
        '
        'cbLegalNoticeFileList
        '
        Me.cbLegalNoticeFileList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbLegalNoticeFileList, "cbLegalNoticeFileList")
        Me.cbLegalNoticeFileList.FormattingEnabled = True
        Me.cbLegalNoticeFileList.Name = "cbLegalNoticeFileList"
        Me.cbLegalNoticeFileList.Sorted = True
        '
        'tableCellUpdateProgress
        '
        resources.ApplyResources(Me.tableCellUpdateProgress, "tableCellUpdateProgress")
        Me.tableCellUpdateProgress.Controls.Add(Me.tableCellUpdateProgressCounter, 0, 0)
        Me.tableCellUpdateProgress.Controls.Add(Me.tableCellUpdateProgressBar, 1, 0)
        Me.tableCellUpdateProgress.Name = "tableCellUpdateProgress"
        '
        'tableCellUpdateProgressCounter
        '
        resources.ApplyResources(Me.tableCellUpdateProgressCounter, "tableCellUpdateProgressCounter")
        Me.tableCellUpdateProgressCounter.Controls.Add(Me.textDownloadStatus, 0, 0)
        Me.tableCellUpdateProgressCounter.Name = "tableCellUpdateProgressCounter"
        '
        'textDownloadStatus
        '
        resources.ApplyResources(Me.textDownloadStatus, "textDownloadStatus")
        Me.textDownloadStatus.Name = "textDownloadStatus"
        Me.tableCellUpdateProgressCounter.SetRowSpan(Me.textDownloadStatus, 2)
        '
        'tableCellUpdateProgressBar
        '
        resources.ApplyResources(Me.tableCellUpdateProgressBar, "tableCellUpdateProgressBar")
        Me.tableCellUpdateProgressBar.Controls.Add(Me.UpdateProgressBarNeu, 0, 0)
        Me.tableCellUpdateProgressBar.Name = "tableCellUpdateProgressBar"
        '
        'UpdateProgressBarNeu
        '
        resources.ApplyResources(Me.UpdateProgressBarNeu, "UpdateProgressBarNeu")
        Me.UpdateProgressBarNeu.Name = "UpdateProgressBarNeu"
        Me.UpdateProgressBarNeu.Step = 1
        '
        'menuMain
        '
        Me.menuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemScaleDown, Me.menuItemScaleUp, Me.menuFile, Me.menuSettings, menuDataUpdate, Me.menuHelp, Me.menuDisclaimer, Me.menuLocalHsnTsnSearch})
        resources.ApplyResources(Me.menuMain, "menuMain")
        Me.menuMain.Name = "menuMain"
        '
        'menuItemScaleDown
        '
        Me.menuItemScaleDown.Name = "menuItemScaleDown"
        resources.ApplyResources(Me.menuItemScaleDown, "menuItemScaleDown")
        '
        'menuItemScaleUp
        '
        Me.menuItemScaleUp.Name = "menuItemScaleUp"
        resources.ApplyResources(Me.menuItemScaleUp, "menuItemScaleUp")
        '
        'menuFile
        '
        Me.menuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemApplicationExit})
        Me.menuFile.Name = "menuFile"
        resources.ApplyResources(Me.menuFile, "menuFile")
        '
        'menuItemApplicationExit
        '
        Me.menuItemApplicationExit.Name = "menuItemApplicationExit"
        resources.ApplyResources(Me.menuItemApplicationExit, "menuItemApplicationExit")
        '
        'menuSettings
        '
        Me.menuSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemApplicationLanguage, Me.menuItemSelectDataLanguage, Me.menuItemGroupSelectPdfLanguage, Me.menuItemSelectDatabase, Me.menuItemCustomerData, Me.menuItemGroupPictureZoom, Me.menuItemAutoOpenListbox, Me.menuItemAutoOpenRescueCard, Me.menuItemDataUpdateSettings, Me.menuItemProxySettings})
        Me.menuSettings.Name = "menuSettings"
        resources.ApplyResources(Me.menuSettings, "menuSettings")
        '
        'menuItemApplicationLanguage
        '
        Me.menuItemApplicationLanguage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuCbApplicationLanguage})
        Me.menuItemApplicationLanguage.Name = "menuItemApplicationLanguage"
        resources.ApplyResources(Me.menuItemApplicationLanguage, "menuItemApplicationLanguage")
        '
        'menuCbApplicationLanguage
        '
        Me.menuCbApplicationLanguage.DropDownWidth = 200
        Me.menuCbApplicationLanguage.Name = "menuCbApplicationLanguage"
        resources.ApplyResources(Me.menuCbApplicationLanguage, "menuCbApplicationLanguage")
        Me.menuCbApplicationLanguage.Sorted = True
        '
        'menuItemSelectDataLanguage
        '
        Me.menuItemSelectDataLanguage.Name = "menuItemSelectDataLanguage"
        resources.ApplyResources(Me.menuItemSelectDataLanguage, "menuItemSelectDataLanguage")
        '
        'menuItemGroupSelectPdfLanguage
        '
        Me.menuItemGroupSelectPdfLanguage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemGetRescueCardLanguages, Me.menuCbRescuCardPdfLanguages})
        Me.menuItemGroupSelectPdfLanguage.Name = "menuItemGroupSelectPdfLanguage"
        resources.ApplyResources(Me.menuItemGroupSelectPdfLanguage, "menuItemGroupSelectPdfLanguage")
        '
        'menuItemGetRescueCardLanguages
        '
        Me.menuItemGetRescueCardLanguages.Name = "menuItemGetRescueCardLanguages"
        resources.ApplyResources(Me.menuItemGetRescueCardLanguages, "menuItemGetRescueCardLanguages")
        '
        'menuCbRescuCardPdfLanguages
        '
        Me.menuCbRescuCardPdfLanguages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.menuCbRescuCardPdfLanguages.Name = "menuCbRescuCardPdfLanguages"
        resources.ApplyResources(Me.menuCbRescuCardPdfLanguages, "menuCbRescuCardPdfLanguages")
        Me.menuCbRescuCardPdfLanguages.Sorted = True
        '
        'menuItemSelectDatabase
        '
        Me.menuItemSelectDatabase.Name = "menuItemSelectDatabase"
        resources.ApplyResources(Me.menuItemSelectDatabase, "menuItemSelectDatabase")
        '
        'menuItemCustomerData
        '
        Me.menuItemCustomerData.Name = "menuItemCustomerData"
        resources.ApplyResources(Me.menuItemCustomerData, "menuItemCustomerData")
        '
        'menuItemGroupPictureZoom
        '
        Me.menuItemGroupPictureZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuCbPictureZoom})
        Me.menuItemGroupPictureZoom.Name = "menuItemGroupPictureZoom"
        resources.ApplyResources(Me.menuItemGroupPictureZoom, "menuItemGroupPictureZoom")
        '
        'menuCbPictureZoom
        '
        Me.menuCbPictureZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.menuCbPictureZoom.Items.AddRange(New Object() {resources.GetString("menuCbPictureZoom.Items"), resources.GetString("menuCbPictureZoom.Items1"), resources.GetString("menuCbPictureZoom.Items2"), resources.GetString("menuCbPictureZoom.Items3"), resources.GetString("menuCbPictureZoom.Items4"), resources.GetString("menuCbPictureZoom.Items5"), resources.GetString("menuCbPictureZoom.Items6"), resources.GetString("menuCbPictureZoom.Items7"), resources.GetString("menuCbPictureZoom.Items8"), resources.GetString("menuCbPictureZoom.Items9"), resources.GetString("menuCbPictureZoom.Items10"), resources.GetString("menuCbPictureZoom.Items11"), resources.GetString("menuCbPictureZoom.Items12"), resources.GetString("menuCbPictureZoom.Items13"), resources.GetString("menuCbPictureZoom.Items14"), resources.GetString("menuCbPictureZoom.Items15"), resources.GetString("menuCbPictureZoom.Items16"), resources.GetString("menuCbPictureZoom.Items17"), resources.GetString("menuCbPictureZoom.Items18"), resources.GetString("menuCbPictureZoom.Items19"), resources.GetString("menuCbPictureZoom.Items20"), resources.GetString("menuCbPictureZoom.Items21"), resources.GetString("menuCbPictureZoom.Items22")})
        Me.menuCbPictureZoom.Name = "menuCbPictureZoom"
        resources.ApplyResources(Me.menuCbPictureZoom, "menuCbPictureZoom")
        '
        'menuItemAutoOpenListbox
        '
        Me.menuItemAutoOpenListbox.Name = "menuItemAutoOpenListbox"
        resources.ApplyResources(Me.menuItemAutoOpenListbox, "menuItemAutoOpenListbox")
        '
        'menuItemAutoOpenRescueCard
        '
        Me.menuItemAutoOpenRescueCard.Checked = True
        Me.menuItemAutoOpenRescueCard.CheckState = System.Windows.Forms.CheckState.Checked
        Me.menuItemAutoOpenRescueCard.Name = "menuItemAutoOpenRescueCard"
        resources.ApplyResources(Me.menuItemAutoOpenRescueCard, "menuItemAutoOpenRescueCard")
        '
        'menuItemDataUpdateSettings
        '
        Me.menuItemDataUpdateSettings.Name = "menuItemDataUpdateSettings"
        resources.ApplyResources(Me.menuItemDataUpdateSettings, "menuItemDataUpdateSettings")
        '
        'menuItemProxySettings
        '
        Me.menuItemProxySettings.Name = "menuItemProxySettings"
        resources.ApplyResources(Me.menuItemProxySettings, "menuItemProxySettings")
        '
        'menuHelp
        '
        Me.menuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuItemAbout, Me.menuItemHelpDoc, Me.DATKundendienstToolStripMenuItem, Me.DATImInternetToolStripMenuItem})
        Me.menuHelp.Name = "menuHelp"
        resources.ApplyResources(Me.menuHelp, "menuHelp")
        '
        'menuItemAbout
        '
        Me.menuItemAbout.Name = "menuItemAbout"
        resources.ApplyResources(Me.menuItemAbout, "menuItemAbout")
        '
        'menuItemHelpDoc
        '
        Me.menuItemHelpDoc.Name = "menuItemHelpDoc"
        resources.ApplyResources(Me.menuItemHelpDoc, "menuItemHelpDoc")
        '
        'DATKundendienstToolStripMenuItem
        '
        Me.DATKundendienstToolStripMenuItem.Name = "DATKundendienstToolStripMenuItem"
        resources.ApplyResources(Me.DATKundendienstToolStripMenuItem, "DATKundendienstToolStripMenuItem")
        '
        'DATImInternetToolStripMenuItem
        '
        Me.DATImInternetToolStripMenuItem.Name = "DATImInternetToolStripMenuItem"
        resources.ApplyResources(Me.DATImInternetToolStripMenuItem, "DATImInternetToolStripMenuItem")
        '
        'menuDisclaimer
        '
        Me.menuDisclaimer.Name = "menuDisclaimer"
        resources.ApplyResources(Me.menuDisclaimer, "menuDisclaimer")
        '
        'menuLocalHsnTsnSearch
        '
        Me.menuLocalHsnTsnSearch.Name = "menuLocalHsnTsnSearch"
        resources.ApplyResources(Me.menuLocalHsnTsnSearch, "menuLocalHsnTsnSearch")
        '
        'tableStatusBar
        '
        resources.ApplyResources(Me.tableStatusBar, "tableStatusBar")
        Me.tableStatusBar.Controls.Add(Me.tableCellBtnDataUpdate, 2, 0)
        Me.tableStatusBar.Controls.Add(Me.tableCellRescueCardItems, 0, 0)
        Me.tableStatusBar.Controls.Add(Me.tableCellManufacturerInfoItems, 1, 0)
        Me.tableStatusBar.Controls.Add(Me.tableCellUpdateProgress, 2, 1)
        Me.tableStatusBar.Controls.Add(Me.tableCellApplicationFunctionEnd, 0, 1)
        Me.tableStatusBar.Name = "tableStatusBar"
        '
        'tableCellBtnDataUpdate
        '
        resources.ApplyResources(Me.tableCellBtnDataUpdate, "tableCellBtnDataUpdate")
        Me.tableCellBtnDataUpdate.Controls.Add(Me.btnStartDataUpdate, 0, 0)
        Me.tableCellBtnDataUpdate.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.tableCellBtnDataUpdate.Name = "tableCellBtnDataUpdate"
        '
        'tableCellApplicationFunctionEnd
        '
        resources.ApplyResources(Me.tableCellApplicationFunctionEnd, "tableCellApplicationFunctionEnd")
        Me.tableStatusBar.SetColumnSpan(Me.tableCellApplicationFunctionEnd, 2)
        Me.tableCellApplicationFunctionEnd.Controls.Add(Me.labelApplicationFunctionEnd, 0, 0)
        Me.tableCellApplicationFunctionEnd.Name = "tableCellApplicationFunctionEnd"
        '
        'BradalinMainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.Controls.Add(Me.SplitContainerTop)
        Me.Controls.Add(Me.tableStatusBar)
        Me.Controls.Add(Me.menuMain)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.MainMenuStrip = Me.menuMain
        Me.Name = "BradalinMainForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.SplitContainerTop.Panel1.ResumeLayout(False)
        Me.SplitContainerTop.Panel2.ResumeLayout(False)
        Me.SplitContainerTop.Panel2.PerformLayout()
        Me.SplitContainerTop.ResumeLayout(False)
        Me.tlVehicleSelection.ResumeLayout(False)
        Me.tlVehicleSelection.PerformLayout()
        Me.gbVehicleSelection.ResumeLayout(False)
        Me.gbVehicleSelection.PerformLayout()
        Me.tlManualVehicleSelection.ResumeLayout(False)
        Me.tlManualVehicleSelection.PerformLayout()
        Me.gbKbaVehicleIdentification.ResumeLayout(False)
        Me.gbKbaVehicleIdentification.PerformLayout()
        Me.tableCellKbaVehicleIdentification.ResumeLayout(False)
        Me.tableCellKbaVehicleIdentification.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.imageFuelTypeWarning, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cellBtnKbaSearch.ResumeLayout(False)
        Me.cellBtnKbaSearch.PerformLayout()
        Me.tableCellVehicleImages.ResumeLayout(False)
        Me.VehicleImagePanel.ResumeLayout(False)
        CType(Me.VehicleImagesPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tableCellRescueCardItems.ResumeLayout(False)
        Me.tableCellRescueCardItems.PerformLayout()
        Me.tableCellManufacturerInfoItems.ResumeLayout(False)
        Me.tableCellManufacturerInfoItems.PerformLayout()
        CType(Me.UpdatePictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tableCellUpdateProgress.ResumeLayout(False)
        Me.tableCellUpdateProgress.PerformLayout()
        Me.tableCellUpdateProgressCounter.ResumeLayout(False)
        Me.tableCellUpdateProgressCounter.PerformLayout()
        Me.tableCellUpdateProgressBar.ResumeLayout(False)
        Me.menuMain.ResumeLayout(False)
        Me.menuMain.PerformLayout()
        Me.tableStatusBar.ResumeLayout(False)
        Me.tableStatusBar.PerformLayout()
        Me.tableCellBtnDataUpdate.ResumeLayout(False)
        Me.tableCellBtnDataUpdate.PerformLayout()
        Me.tableCellApplicationFunctionEnd.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
