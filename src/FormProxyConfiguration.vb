' Shows a proxy settings dialog. On Load it copies the proxy configuration held by a shared
' settings manager into radio buttons and text boxes. While the user edits, the inputs are enabled
' or disabled to match the current choices. On OK it writes the choices back, encrypting a
' non-empty password, stores the updated user configuration and then asks the manager for a
' rebuilt web service adapter. The constructor has to supply the manager before Load or OK runs,
' because both read it.
Option Strict On
Option Explicit On


Imports dorsario.utility
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Public Class FormProxyConfiguration

    Public mApplicationSettings As utility.ApplicationSettings
    ''' <summary>
    ''' Shared, so every instance of this form uses the manager passed to the most recent
    ''' constructor.
    ''' </summary>
    Private Shared mSettingsManager As SettingsManager

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef uSettingsManager As SettingsManager)
        ' This call is required by the designer.
        InitializeComponent()
        ' Load and OK both depend on this field, so it must be set before the form is shown.
        mSettingsManager = uSettingsManager
    End Sub

    Private Sub FormProxyConfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'get data
        Dim lUserConfiguration As DorsarioSettings.UserConfiguration = mSettingsManager.getUserConfiguration
        Dim lProxyConfiguration As DorsarioSettings.ProxyConfiguration = lUserConfiguration.proxyConfiguration

        ' Each value is read in its own Try, so a missing or failing value leaves only that
        ' control at its designer default while the rest still load.
        Try
            tbProxyServer.Text = lProxyConfiguration.proxyServer
        Catch ex As Exception
        End Try
        Try
            tbProxyServerPort.Text = lProxyConfiguration.proxyServerPort
        Catch ex As Exception
        End Try
        Try
            ' If the stored type matches none of the three values, no credentials button is
            ' checked here.
            If lProxyConfiguration.proxyUserAuthentication.proxyUserAuthenticationType = DorsarioSettings.ProxyCredentialType.NONE Then rbCredentialsNone.Checked = True
            If lProxyConfiguration.proxyUserAuthentication.proxyUserAuthenticationType = DorsarioSettings.ProxyCredentialType.SYSTEM Then rbCredentialsSystem.Checked = True
            If lProxyConfiguration.proxyUserAuthentication.proxyUserAuthenticationType = DorsarioSettings.ProxyCredentialType.MANUAL Then rbCredentialsManual.Checked = True
        Catch ex As Exception
        End Try
        Try
            tbProxyUser.Text = lProxyConfiguration.proxyUserAuthentication.proxyUser
        Catch ex As Exception

        End Try
        ' The stored password is kept encrypted, and getProxyPassword produces the text shown in
        ' the box. This is the only failure that is reported to the user.
        Try
            tbProxyPassword.Text = mSettingsManager.getProxyPassword(lProxyConfiguration.proxyUserAuthentication.proxyPassword)
        Catch ex As Exception
            MsgBox("exception")
        End Try
        Try
            ' Checking a proxy button raises CheckedChanged, which sets the enabled state of the
            ' dependent controls for the loaded values.
            If lProxyConfiguration.configType = DorsarioSettings.ProxyConfigType.NONE Then rbNoProxy.Checked = True
            If lProxyConfiguration.configType = DorsarioSettings.ProxyConfigType.SYSTEM Then rbSystemProxy.Checked = True
            If lProxyConfiguration.configType = DorsarioSettings.ProxyConfigType.MANUAL Then rbManualProxy.Checked = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' One handler for all six buttons recomputes every dependent control from the current checks.
    ''' For example, System proxy with Manual credentials disables server and port but enables the
    ''' credential group, user and password.
    ''' </summary>
    Private Sub proxyOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNoProxy.CheckedChanged, rbSystemProxy.CheckedChanged, rbManualProxy.CheckedChanged, rbCredentialsManual.CheckedChanged, rbCredentialsNone.CheckedChanged, rbCredentialsSystem.CheckedChanged
        Me.labelProxyServer.Enabled = rbManualProxy.Checked
        Me.tbProxyServer.Enabled = rbManualProxy.Checked
        Me.labelProxyPort.Enabled = rbManualProxy.Checked
        Me.tbProxyServerPort.Enabled = rbManualProxy.Checked
        Me.grpCredentialSettings.Enabled = Not rbNoProxy.Checked
        Me.labelProxyUser.Enabled = Not rbNoProxy.Checked And rbCredentialsManual.Checked
        Me.tbProxyUser.Enabled = Not rbNoProxy.Checked And rbCredentialsManual.Checked
        Me.labelProxyPassword.Enabled = Not rbNoProxy.Checked And rbCredentialsManual.Checked
        Me.tbProxyPassword.Enabled = Not rbNoProxy.Checked And rbCredentialsManual.Checked
        Me.labelProxyPasswordHint.Enabled = Not rbNoProxy.Checked And rbCredentialsManual.Checked
    End Sub

    ''' <summary>
    ''' Closes without touching the settings manager, so edits are discarded.
    ''' </summary>
    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        'get data
        Dim lUserConfiguration As DorsarioSettings.UserConfiguration = mSettingsManager.getUserConfiguration
        Dim lProxyConfiguration As DorsarioSettings.ProxyConfiguration = lUserConfiguration.proxyConfiguration

        If rbNoProxy.Checked = True Then lProxyConfiguration.configType = DorsarioSettings.ProxyConfigType.NONE
        If rbSystemProxy.Checked = True Then lProxyConfiguration.configType = DorsarioSettings.ProxyConfigType.SYSTEM
        If rbManualProxy.Checked = True Then lProxyConfiguration.configType = DorsarioSettings.ProxyConfigType.MANUAL
        ' Server and port are copied even when the manual proxy option is not selected, so earlier
        ' values are kept.
        lProxyConfiguration.proxyServer = tbProxyServer.Text
        lProxyConfiguration.proxyServerPort = tbProxyServerPort.Text
        If rbCredentialsNone.Checked = True Then lProxyConfiguration.proxyUserAuthentication.proxyUserAuthenticationType = DorsarioSettings.ProxyCredentialType.NONE
        If rbCredentialsSystem.Checked = True Then lProxyConfiguration.proxyUserAuthentication.proxyUserAuthenticationType = DorsarioSettings.ProxyCredentialType.SYSTEM
        If rbCredentialsManual.Checked = True Then lProxyConfiguration.proxyUserAuthentication.proxyUserAuthenticationType = DorsarioSettings.ProxyCredentialType.MANUAL
        lProxyConfiguration.proxyUserAuthentication.proxyUser = tbProxyUser.Text

        ' An empty box is stored as an empty string instead of being passed to Encrypt.
        If tbProxyPassword.Text = "" Then
            lProxyConfiguration.proxyUserAuthentication.proxyPassword = ""
        Else
            lProxyConfiguration.proxyUserAuthentication.proxyPassword = PropertyProtector.Encrypt(tbProxyPassword.Text, PropertyProtector.PropertyType.ProxyPassword)
        End If
        ' The configuration is stored before getWebServiceAdapter(True) is called, so the rebuilt
        ' adapter is created after the manager holds the new proxy settings.
        lUserConfiguration.proxyConfiguration = lProxyConfiguration

        'update settings manager object
        mSettingsManager.addOrReplaceUserConfiguration(lUserConfiguration)

        'create a new WebServiceAdapter object with changed proxy configuration
        mSettingsManager.getWebServiceAdapter(True)

        'close window
        Me.Close()
    End Sub

End Class
