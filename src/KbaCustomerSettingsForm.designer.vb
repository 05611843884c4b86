<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KbaCustomerSettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KbaCustomerSettingsForm))
        Me.settings_datCustomer_buttonCancel = New System.Windows.Forms.Button()
        Me.settings_datCustomer_buttonOK = New System.Windows.Forms.Button()
        Me.datCustomerNumber_datNumber = New System.Windows.Forms.TextBox()
        Me.datCustomer_datNumber_label = New System.Windows.Forms.Label()
        Me.labelKbaPassword = New System.Windows.Forms.Label()
        Me.tbKbaPassword = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'settings_datCustomer_buttonCancel
        '
        Me.settings_datCustomer_buttonCancel.Location = New System.Drawing.Point(250, 101)
        Me.settings_datCustomer_buttonCancel.Name = "settings_datCustomer_buttonCancel"
        Me.settings_datCustomer_buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.settings_datCustomer_buttonCancel.TabIndex = 25
        Me.settings_datCustomer_buttonCancel.Text = "&Abbrechen"
        Me.settings_datCustomer_buttonCancel.UseVisualStyleBackColor = True
        '
        'settings_datCustomer_buttonOK
        '
        Me.settings_datCustomer_buttonOK.Location = New System.Drawing.Point(169, 101)
        Me.settings_datCustomer_buttonOK.Name = "settings_datCustomer_buttonOK"
        Me.settings_datCustomer_buttonOK.Size = New System.Drawing.Size(75, 23)
        Me.settings_datCustomer_buttonOK.TabIndex = 24
        Me.settings_datCustomer_buttonOK.Text = "&OK"
        Me.settings_datCustomer_buttonOK.UseVisualStyleBackColor = True
        '
        'datCustomerNumber_datNumber
        '
        Me.datCustomerNumber_datNumber.Location = New System.Drawing.Point(177, 22)
        Me.datCustomerNumber_datNumber.Name = "datCustomerNumber_datNumber"
        Me.datCustomerNumber_datNumber.Size = New System.Drawing.Size(148, 20)
        Me.datCustomerNumber_datNumber.TabIndex = 46
        '
        'datCustomer_datNumber_label
        '
        Me.datCustomer_datNumber_label.AutoSize = True
        Me.datCustomer_datNumber_label.Location = New System.Drawing.Point(29, 22)
        Me.datCustomer_datNumber_label.Name = "datCustomer_datNumber_label"
        Me.datCustomer_datNumber_label.Size = New System.Drawing.Size(110, 13)
        Me.datCustomer_datNumber_label.TabIndex = 44
        Me.datCustomer_datNumber_label.Text = "KBA-Kunden-Nummer"
        '
        'labelKbaPassword
        '
        Me.labelKbaPassword.AutoSize = True
        Me.labelKbaPassword.Location = New System.Drawing.Point(29, 51)
        Me.labelKbaPassword.Name = "labelKbaPassword"
        Me.labelKbaPassword.Size = New System.Drawing.Size(74, 13)
        Me.labelKbaPassword.TabIndex = 62
        Me.labelKbaPassword.Text = "KBA-Passwort"
        '
        'tbKbaPassword
        '
        Me.tbKbaPassword.Location = New System.Drawing.Point(177, 48)
        Me.tbKbaPassword.Name = "tbKbaPassword"
        Me.tbKbaPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbKbaPassword.Size = New System.Drawing.Size(148, 20)
        Me.tbKbaPassword.TabIndex = 68
        '
        'KbaCustomerSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(348, 138)
        Me.Controls.Add(Me.tbKbaPassword)
        Me.Controls.Add(Me.labelKbaPassword)
        Me.Controls.Add(Me.datCustomerNumber_datNumber)
        Me.Controls.Add(Me.datCustomer_datNumber_label)
        Me.Controls.Add(Me.settings_datCustomer_buttonCancel)
        Me.Controls.Add(Me.settings_datCustomer_buttonOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "KbaCustomerSettingsForm"
        Me.Text = "KBA-Zugangsdaten"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents settings_datCustomer_buttonCancel As System.Windows.Forms.Button
    Friend WithEvents settings_datCustomer_buttonOK As System.Windows.Forms.Button
    Friend WithEvents datCustomerNumber_datNumber As System.Windows.Forms.TextBox
    Friend WithEvents datCustomer_datNumber_label As System.Windows.Forms.Label
    Friend WithEvents labelKbaPassword As System.Windows.Forms.Label
    Friend WithEvents tbKbaPassword As System.Windows.Forms.TextBox

End Class
