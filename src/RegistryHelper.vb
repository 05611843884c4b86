' Decides whether a host appears in the current user's proxy exception list. It reduces the host
' to a bare name, searches the ProxyOverride value under Internet Settings, and logs the input,
' the list and the result.
Imports Microsoft.Win32
Imports System
Imports System.Security.Principal
Imports System.Text.RegularExpressions
Imports dorsario.utility
Imports System.Windows.Forms

Class RegistryHelper

    Public Shared Function BypassProxy(ByVal uTargetHost As String) As Boolean
        Dim targetHost As String = uTargetHost
        Dim bypassList As Object
        Dim bypass As Boolean = False
        Dim settingsKey As RegistryKey

        Dim hostRegex As Regex = New Regex("(http(s)?://)+")
        targetHost = hostRegex.Replace(targetHost, "")
        hostRegex = New Regex("(:(.)+)")
        targetHost = hostRegex.Replace(targetHost, "")

        settingsKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings", True)
        bypassList = settingsKey.GetValue("ProxyOverride")

        If Not (bypassList Is Nothing) Then
            ' The test is a substring search on the lowercased list, so a host counts as bypassed
            ' if it occurs inside any entry; only the list is lowercased, not the host.
            bypass = bypassList.ToString.ToLower.Contains(targetHost)
        Else
            ' A missing value is replaced by an empty string only so that the log line can print
            ' it; bypass stays False.
            bypassList = ""
        End If

        Util.writeToLog(Util.logMessageAction.LOG, "target host/bypass list/bypassproxy='" + uTargetHost + "'/'" & bypassList & "'/'" & bypass & "'")
        Return bypass
    End Function

End Class
