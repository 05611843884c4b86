<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormProxyConfiguration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormProxyConfiguration))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.grpProxyTypeChoice = New System.Windows.Forms.GroupBox()
        Me.tbProxyServerPort = New System.Windows.Forms.TextBox()
        Me.labelProxyPort = New System.Windows.Forms.Label()
        Me.tbProxyServer = New System.Windows.Forms.TextBox()
        Me.labelProxyServer = New System.Windows.Forms.Label()
        Me.rbManualProxy = New System.Windows.Forms.RadioButton()
        Me.rbSystemProxy = New System.Windows.Forms.RadioButton()
        Me.rbNoProxy = New System.Windows.Forms.RadioButton()
        Me.grpCredentialSettings = New System.Windows.Forms.GroupBox()
        Me.labelProxyPasswordHint = New System.Windows.Forms.Label()
        Me.tbProxyPassword = New System.Windows.Forms.TextBox()
        Me.labelProxyPassword = New System.Windows.Forms.Label()
        Me.tbProxyUser = New System.Windows.Forms.TextBox()
        Me.labelProxyUser = New System.Windows.Forms.Label()
        Me.rbCredentialsManual = New System.Windows.Forms.RadioButton()
        Me.rbCredentialsSystem = New System.Windows.Forms.RadioButton()
        Me.rbCredentialsNone = New System.Windows.Forms.RadioButton()
        Me.grpProxyTypeChoice.SuspendLayout()
        Me.grpCredentialSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'btCancel
        '
        resources.ApplyResources(Me.btCancel, "btCancel")
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Name = "btCancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOK
        '
        resources.ApplyResources(Me.btOK, "btOK")
        Me.btOK.Name = "btOK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'grpProxyTypeChoice
        '
        resources.ApplyResources(Me.grpProxyTypeChoice, "grpProxyTypeChoice")
        Me.grpProxyTypeChoice.Controls.Add(Me.tbProxyServerPort)
        Me.grpProxyTypeChoice.Controls.Add(Me.labelProxyPort)
        Me.grpProxyTypeChoice.Controls.Add(Me.tbProxyServer)
        Me.grpProxyTypeChoice.Controls.Add(Me.labelProxyServer)
        Me.grpProxyTypeChoice.Controls.Add(Me.rbManualProxy)
        Me.grpProxyTypeChoice.Controls.Add(Me.rbSystemProxy)
        Me.grpProxyTypeChoice.Controls.Add(Me.rbNoProxy)
        Me.grpProxyTypeChoice.Name = "grpProxyTypeChoice"
        Me.grpProxyTypeChoice.TabStop = False
        '
        'tbProxyServerPort
        '
        resources.ApplyResources(Me.tbProxyServerPort, "tbProxyServerPort")
        Me.tbProxyServerPort.Name = "tbProxyServerPort"
        '
        'labelProxyPort
        '
        resources.ApplyResources(Me.labelProxyPort, "labelProxyPort")
        Me.labelProxyPort.Name = "labelProxyPort"
        '
        'tbProxyServer
        '
        resources.ApplyResources(Me.tbProxyServer, "tbProxyServer")
        Me.tbProxyServer.Name = "tbProxyServer"
        '
        'labelProxyServer
        '
        resources.ApplyResources(Me.labelProxyServer, "labelProxyServer")
        Me.labelProxyServer.Name = "labelProxyServer"
        '
        'rbManualProxy
        '
        resources.ApplyResources(Me.rbManualProxy, "rbManualProxy")
        Me.rbManualProxy.Name = "rbManualProxy"
        Me.rbManualProxy.TabStop = True
        Me.rbManualProxy.UseVisualStyleBackColor = True
        '
        'rbSystemProxy
        '
        resources.ApplyResources(Me.rbSystemProxy, "rbSystemProxy")
        Me.rbSystemProxy.Name = "rbSystemProxy"
        Me.rbSystemProxy.TabStop = True
        Me.rbSystemProxy.UseVisualStyleBackColor = True
        '
        'rbNoProxy
        '
        resources.ApplyResources(Me.rbNoProxy, "rbNoProxy")
        Me.rbNoProxy.Name = "rbNoProxy"
        Me.rbNoProxy.TabStop = True
        Me.rbNoProxy.UseVisualStyleBackColor = True
        '
        'grpCredentialSettings
        '
        resources.ApplyResources(Me.grpCredentialSettings, "grpCredentialSettings")
        Me.grpCredentialSettings.Controls.Add(Me.labelProxyPasswordHint)
        Me.grpCredentialSettings.Controls.Add(Me.tbProxyPassword)
        Me.grpCredentialSettings.Controls.Add(Me.labelProxyPassword)
        Me.grpCredentialSettings.Controls.Add(Me.tbProxyUser)
        Me.grpCredentialSettings.Controls.Add(Me.labelProxyUser)
        Me.grpCredentialSettings.Controls.Add(Me.rbCredentialsManual)
        Me.grpCredentialSettings.Controls.Add(Me.rbCredentialsSystem)
        Me.grpCredentialSettings.Controls.Add(Me.rbCredentialsNone)
        Me.grpCredentialSettings.Name = "grpCredentialSettings"
        Me.grpCredentialSettings.TabStop = False
        '
        'labelProxyPasswordHint
        '
        resources.ApplyResources(Me.labelProxyPasswordHint, "labelProxyPasswordHint")
        Me.labelProxyPasswordHint.Name = "labelProxyPasswordHint"
        '
        'tbProxyPassword
        '
        resources.ApplyResources(Me.tbProxyPassword, "tbProxyPassword")
        Me.tbProxyPassword.Name = "tbProxyPassword"
        '
        'labelProxyPassword
        '
        resources.ApplyResources(Me.labelProxyPassword, "labelProxyPassword")
        Me.labelProxyPassword.Name = "labelProxyPassword"
        '
        'tbProxyUser
        '
        resources.ApplyResources(Me.tbProxyUser, "tbProxyUser")
        Me.tbProxyUser.Name = "tbProxyUser"
        '
        'labelProxyUser
        '
        resources.ApplyResources(Me.labelProxyUser, "labelProxyUser")
        Me.labelProxyUser.Name = "labelProxyUser"
        '
        'rbCredentialsManual
        '
        resources.ApplyResources(Me.rbCredentialsManual, "rbCredentialsManual")
        Me.rbCredentialsManual.Name = "rbCredentialsManual"
        Me.rbCredentialsManual.TabStop = True
        Me.rbCredentialsManual.UseVisualStyleBackColor = True
        '
        'rbCredentialsSystem
        '
        resources.ApplyResources(Me.rbCredentialsSystem, "rbCredentialsSystem")
        Me.rbCredentialsSystem.Name = "rbCredentialsSystem"
        Me.rbCredentialsSystem.TabStop = True
        Me.rbCredentialsSystem.UseVisualStyleBackColor = True
        '
        'rbCredentialsNone
        '
        resources.ApplyResources(Me.rbCredentialsNone, "rbCredentialsNone")
        Me.rbCredentialsNone.Name = "rbCredentialsNone"
        Me.rbCredentialsNone.TabStop = True
        Me.rbCredentialsNone.UseVisualStyleBackColor = True
        '
        'FormProxyConfiguration
        '
        Me.AcceptButton = Me.btOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.Controls.Add(Me.grpCredentialSettings)
        Me.Controls.Add(Me.grpProxyTypeChoice)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormProxyConfiguration"
        Me.grpProxyTypeChoice.ResumeLayout(False)
        Me.grpProxyTypeChoice.PerformLayout()
        Me.grpCredentialSettings.ResumeLayout(False)
        Me.grpCredentialSettings.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents grpProxyTypeChoice As System.Windows.Forms.GroupBox
    Friend WithEvents rbManualProxy As System.Windows.Forms.RadioButton
    Friend WithEvents rbSystemProxy As System.Windows.Forms.RadioButton
    Friend WithEvents rbNoProxy As System.Windows.Forms.RadioButton
    Friend WithEvents grpCredentialSettings As System.Windows.Forms.GroupBox
    Friend WithEvents labelProxyPasswordHint As System.Windows.Forms.Label
    Friend WithEvents tbProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents labelProxyPassword As System.Windows.Forms.Label
    Friend WithEvents tbProxyUser As System.Windows.Forms.TextBox
    Friend WithEvents labelProxyUser As System.Windows.Forms.Label
    Friend WithEvents rbCredentialsManual As System.Windows.Forms.RadioButton
    Friend WithEvents rbCredentialsSystem As System.Windows.Forms.RadioButton
    Friend WithEvents rbCredentialsNone As System.Windows.Forms.RadioButton
    Friend WithEvents tbProxyServerPort As System.Windows.Forms.TextBox
    Friend WithEvents labelProxyPort As System.Windows.Forms.Label
    Friend WithEvents tbProxyServer As System.Windows.Forms.TextBox
    Friend WithEvents labelProxyServer As System.Windows.Forms.Label
End Class
