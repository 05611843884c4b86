' Gathers hardware and network identifiers of the running machine through WMI and DNS, and folds
' some of them into an MD5-based client identification key. getClientIdentificationKey picks its
' inputs from the settings' installation type. For "pc" it uses the board serial, processor id and
' MAC address; otherwise it uses the user domain and name. getIpAddress resolves the local host
' name through getIpAddressForHost and, in a terminal server session, tries to swap that for an
' address of the remote client. Progress and chosen values are written through Util.writeToLog.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Management

Namespace utility
    Public Class clsComputerInfo

        Private Declare Function InternetGetConnectedStateEx Lib "wininet.dll" (ByRef lpdwFlags As Long, ByVal lpszConnectionName As String, ByVal dwNameLen As Integer, ByVal dwReserved As Long) As Long


        ''' <summary>
        ''' Each enumerated Win32_Processor instance overwrites the result, so the processorId of
        ''' the last one is returned, or an empty string when the query yields nothing.
        ''' </summary>
        Friend Function GetProcessorId() As String
            Dim strCPUID As String = String.Empty
            Dim oMoc As ManagementObjectCollection = Nothing
            Dim oMo As ManagementObject
            Dim oQuery As New SelectQuery("Win32_processor")
            Dim oSearch As New ManagementObjectSearcher(oQuery)
            oMoc = oSearch.Get
            For Each oMo In oMoc
                strCPUID = oMo("processorId").ToString()
            Next
            Return strCPUID
        End Function

        ''' <summary>
        ''' Takes the MacAddress of the first adapter configuration whose IPEnabled is true and
        ''' strips the colons, e.g. "00:1A:2B:3C:4D:5E" becomes "001A2B3C4D5E". Once a value is
        ''' found, later instances are not examined. The result is empty if no adapter is
        ''' IP-enabled.
        ''' </summary>
        Public Shared Function GetMACAddress() As String
            Dim mc As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim moc As ManagementObjectCollection = mc.GetInstances()
            Dim macAddress As String = String.Empty
            Dim arrMacs = New List(Of String)
            For Each mo As ManagementObject In moc
                If macAddress.Equals(String.Empty) Then
                    If CBool(mo("IPEnabled")) Then macAddress = mo("MacAddress").ToString()
                    mo.Dispose()
                End If
                macAddress = macAddress.Replace(":", String.Empty)
            Next
            Return macAddress
        End Function

        ''' <summary>
        ''' Runs the same scan as GetMACAddress and collects the colon-free value into a list.
        ''' </summary>
        Public Shared Function GetMACAddressList() As List(Of String)
            Dim mc As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim moc As ManagementObjectCollection = mc.GetInstances()
            Dim macAddress As String = String.Empty
            Dim arrMacs = New List(Of String)
            For Each mo As ManagementObject In moc
                If macAddress.Equals(String.Empty) Then
                    If CBool(mo("IPEnabled")) Then macAddress = mo("MacAddress").ToString()
                    mo.Dispose()
                End If
                macAddress = macAddress.Replace(":", String.Empty)

                ' Empty values and duplicates are kept out of the list. Both tests are always
                ' evaluated because And does not short-circuit.
                If Not macAddress = "" And Not arrMacs.Contains(macAddress) Then arrMacs.Add(macAddress)
            Next
            Return arrMacs
        End Function

        ''' <summary>
        ''' Builds a WMI path such as win32_logicaldisk.deviceid="C:" from the drive letter, so the
        ''' caller passes the letter without a colon. Get loads that instance before
        ''' VolumeSerialNumber is read.
        ''' </summary>
        Friend Function GetVolumeSerial(Optional ByVal strDriveLetter As String = "C") As String
            Dim disk As New ManagementObject(String.Format("win32_logicaldisk.deviceid=""{0}:""", strDriveLetter))
            disk.Get()
            Return disk("VolumeSerialNumber").ToString()
        End Function

        ''' <summary>
        ''' Like GetProcessorId, this keeps the SerialNumber of the last Win32_BaseBoard instance
        ''' enumerated, or an empty string.
        ''' </summary>
        Friend Function GetMotherBoardID() As String
            Dim strMotherBoardID As String = String.Empty
            Dim oMoc As ManagementObjectCollection = Nothing
            Dim oMo As ManagementObject
            Dim oQuery As New SelectQuery("Win32_BaseBoard")
            Dim oSearch As New ManagementObjectSearcher(oQuery)
            oMoc = oSearch.Get
            For Each oMo In oMoc
                strMotherBoardID = oMo("SerialNumber").ToString()
            Next
            Return strMotherBoardID
        End Function


        ''' <summary>
        ''' The cleartext is wrapped in fixed delimiters, hashed with MD5 and returned as 32 hex
        ''' characters. A non-null uRegisteredMacAddress replaces the locally detected MAC. Null or
        ''' empty user and domain arguments fall back to the current session's values, and only
        ''' outside the "pc" installation type.
        ''' </summary>
        Friend Function getClientIdentificationKey(Optional ByVal uRegisteredMacAddress As String = Nothing, Optional ByVal uUsername As String = "", Optional ByVal uUserDomain As String = "") As String

            Dim md5Hasher As New MD5CryptoServiceProvider()
            Dim hasedBytes() As Byte
            Dim encodedBytes() As Byte
            Dim myHexCode As String = ""
            Dim myHexVal As String = ""
            Dim aClearString As String = ""

            Dim mySettings As New SettingsManager
            Dim uMacAddress As String = GetMACAddress()

            If Not uRegisteredMacAddress Is Nothing Then uMacAddress = uRegisteredMacAddress

            ' The comparison ignores case. Any other installation type value takes the named-user
            ' branch.
            If String.Compare(mySettings.getSettings.clientSettings.installationType, "pc", True) = 0 Then
                Util.writeToLog(Util.logMessageAction.LOG, "using machine client identification key")
                ' Board id, processor id and MAC are joined in this order with fixed separators.
                ' Changing the order, a separator or any of the values changes the resulting key.
                aClearString = "[{?rdbdat?}\\  ##" & GetMotherBoardID() & "*%dorsario|-|dat%*" & GetProcessorId() & "-%dorsario|*|dat%-" & uMacAddress
                Util.writeToLog(Util.logMessageAction.LOG, "System.Windows.Forms.SystemInformation.TerminalServerSession='" & System.Windows.Forms.SystemInformation.TerminalServerSession & "'")
                ' The terminal server check is only logged here; it does not alter the key.
                If System.Windows.Forms.SystemInformation.TerminalServerSession Then
                    Util.writeToLog(Util.logMessageAction.LOG, "Execution via termina server")
                Else
                    Util.writeToLog(Util.logMessageAction.LOG, "Execution on local machine")
                End If
            Else
                Dim lUserName As String
                If Not (String.IsNullOrEmpty(uUsername)) Then
                    lUserName = uUsername
                Else
                    lUserName = System.Windows.Forms.SystemInformation.UserName
                End If
                Dim lUserDomain As String

                If Not (String.IsNullOrEmpty(uUserDomain)) Then
                    lUserDomain = uUserDomain
                Else
                    lUserDomain = System.Windows.Forms.SystemInformation.UserDomainName
                End If
                Util.writeToLog(Util.logMessageAction.LOG, "using named license client identification key")
                ' Domain and user name are lowercased, so accounts differing only in letter case
                ' produce the same key.
                aClearString = "[{?rdbdat?}\\  ##" & lUserDomain.ToLower & "-%dorsario|*|dat%-" & lUserName.ToLower
            End If

            aClearString = aClearString & "##  //{?rdbdat?}]"
            ' ASCII encoding replaces any non-ASCII character with '?', so names differing only in
            ' such characters hash alike.
            encodedBytes = System.Text.Encoding.ASCII.GetBytes(aClearString)
            hasedBytes = md5Hasher.ComputeHash(encodedBytes)
            ' Each byte becomes two uppercase hex digits; Hex(10) gives "A", padded to "0A".
            ' Sixteen MD5 bytes therefore give a 32-character string.
            For i As Integer = 0 To hasedBytes.Length - 1
                myHexCode = Conversion.Hex(hasedBytes(i))
                If Len(myHexCode) = 1 Then myHexCode = "0" & myHexCode
                myHexVal = myHexVal & myHexCode
            Next
            Return myHexVal
        End Function

        ''' <summary>
        ''' Starts from the first address DNS returns for the host, then reverse-resolves every
        ''' address of that host. Any address whose reverse name equals uHostName exactly, case
        ''' included, replaces the result, so the last match wins. A failed reverse lookup for one
        ''' address is ignored, while a failure of the initial lookup propagates to the caller.
        ''' </summary>
        Friend Function getIpAddressForHost(ByVal uHostName As String) As String
            Dim ip As String = System.Net.Dns.GetHostEntry(uHostName).AddressList(0).ToString()
            Util.writeToLog(Util.logMessageAction.LOG, "default/first ip addres for host '" & uHostName & "'=" & ip)
            Dim addresses As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(uHostName)
            For i As Integer = 0 To addresses.Count - 1

                Try
                    Util.writeToLog(Util.logMessageAction.LOG, "hostName (i=" & i & "): " & System.Net.Dns.GetHostEntry(addresses(i)).HostName)
                    If (System.Net.Dns.GetHostEntry(addresses(i)).HostName = uHostName) Then
                        ip = addresses(i).ToString()
                        Util.writeToLog(Util.logMessageAction.LOG, "  --> host name equals name from dns for IP address " & ip)
                    End If
                Catch ex As Exception
                End Try
            Next
            Util.writeToLog(Util.logMessageAction.LOG, "IP-Address=" & ip)
            Return ip
        End Function

        Friend Function getIpAddress() As String
            ' GetHostEntry("") resolves the local machine, so its HostName is the local host name
            ' that gets passed on.
            Dim ip As String = getIpAddressForHost(System.Net.Dns.GetHostEntry("").HostName())
            Util.writeToLog(Util.logMessageAction.LOG, "ip address of execution environment='" & ip & "'")
            Util.writeToLog(Util.logMessageAction.LOG, "System.Windows.Forms.SystemInformation.TerminalServerSession='" & System.Windows.Forms.SystemInformation.TerminalServerSession & "'")
            If System.Windows.Forms.SystemInformation.TerminalServerSession Then
                Dim ipAddressTS As String = ""
                Dim ClientName As String = ""

                ' Each lookup in this block overwrites ipAddressTS. On success, the kept value is
                ' the first DNS address for the client name. If an exception interrupts the chain,
                ' the last value assigned before it remains.
                Try
                    ClientName = WTSClientService.GetWTSClientName()
                    ipAddressTS = WTSClientService.GetIPofClientSession()
                    Util.writeToLog(Util.logMessageAction.LOG, "Execution on TerminalServer - accessing client name='" & ClientName & "'")
                    Util.writeToLog(Util.logMessageAction.LOG, "Execution on TerminalServer - accessing client ip=  '" & ipAddressTS & "'")
                    ipAddressTS = getIpAddressForHost(ClientName)
                    ipAddressTS = WTSClientService.GetIPofClientSession()

                    Dim addresses As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(ClientName)
                    ipAddressTS = System.Net.Dns.GetHostEntry(ClientName).AddressList(0).ToString()
                    Util.writeToLog(Util.logMessageAction.LOG, "Execution on TerminalServer - client name/first ip from dns='" & ClientName & "'/'" & ipAddressTS & "'")
                Catch ex As Exception
                    Util.writeToLog(Util.logMessageAction.EXCEPTION, "Execution on TerminalServer - ip address retrieval failed" & vbNewLine & ex.StackTrace)

                End Try

                ' Only a non-empty client address overrides the local one. If the first lookup
                ' already fails, the local machine's address is returned.
                If ipAddressTS <> "" Then ip = ipAddressTS
                Util.writeToLog(Util.logMessageAction.EXCEPTION, "Execution on TerminalServer - use ip address '" & ip & "'")
            End If


            Util.writeToLog(Util.logMessageAction.LOG, "Use resulting client ip adress='" & ip & "'")

            Return ip

        End Function


    End Class

End Namespace
