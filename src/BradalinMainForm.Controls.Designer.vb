Partial Class BradalinMainForm
    Inherits System.Windows.Forms.Form
    Implements System.Windows.Forms.IMessageFilter

    Friend WithEvents menuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents menuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents labelVehicleLicense As System.Windows.Forms.Label
    Friend WithEvents labelKbaKey As System.Windows.Forms.Label
    Friend WithEvents menuItemApplicationExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemGroupSelectPdfLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuCbRescuCardPdfLanguages As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents menuItemSelectDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuItemAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VehicleImagesPictureBox As PictureBox
    Friend WithEvents btnLegalNotice As Button
    Friend WithEvents cbSonstigeAv2 As ComboBox
    Friend WithEvents cbSonstigeAv1 As ComboBox
    Friend WithEvents cbKarosserieAv As ComboBox
    Friend WithEvents cbMotorAv As ComboBox
    Friend WithEvents cbHaupttyp As ComboBox
    Friend WithEvents cbHersteller As ComboBox
    Friend WithEvents btnResetManualSelection As Button
    Friend WithEvents labelSonstigeAusstattung2 As Label
    Friend WithEvents labelSonstigeAusstattung1 As Label
    Friend WithEvents labelSuchbaumKarosserie As Label
    Friend WithEvents labelSuchbaumMotor As Label
    Friend WithEvents labelSuchbaumHaupttypl As Label
    Friend WithEvents labelSuchbaumHersteller As Label
    Friend WithEvents cbLegalNoticeFileList As ComboBox
    Friend WithEvents menuItemCustomerData As ToolStripMenuItem
    Friend WithEvents tbVIN As TextBox
    Friend WithEvents labelKbaVIN As Label
    Friend WithEvents cbVehicleLicenceNumberCountryCode As ComboBox
    Friend WithEvents labelKbaFuelData As Label
    Friend WithEvents menuDisclaimer As ToolStripMenuItem
    Friend WithEvents labelRescueCardId As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents btnStartDataUpdate As Button
    Friend WithEvents menuItemAutoOpenListbox As ToolStripMenuItem
    Friend WithEvents menuItemAutoOpenRescueCard As ToolStripMenuItem
    Friend WithEvents menuItemGetRescueCardLanguages As ToolStripMenuItem
    Friend WithEvents menuItemGroupPictureZoom As ToolStripMenuItem
    Friend WithEvents menuCbPictureZoom As ToolStripComboBox
    Friend WithEvents menuItemSelectDataLanguage As ToolStripMenuItem
    Friend WithEvents textRescueCardId As Global.dorsario.RescueCardIdTextBox
    Friend WithEvents menuItemDataUpdateSettings As ToolStripMenuItem
    Friend WithEvents menuItemHelpDoc As ToolStripMenuItem
    Friend WithEvents UpdatePictureBox2 As PictureBox
    Friend WithEvents ActivateApplicationResponseTypeBindingSource As BindingSource
    Friend WithEvents DATImInternetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DATKundendienstToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents menuItemDeltaUpdate As ToolStripMenuItem
    Friend WithEvents tbKbaKey As TextBox
    Friend WithEvents tbKbaFuelType As TextBox
End Class
