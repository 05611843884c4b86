Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Diagnostics.StackFrame

''' <summary>
''' Reads the remote-desktop client's name and IPv4 address for the current session through
''' wtsapi32.
''' </summary>
Public Class WTSClientService
    ''' <summary>
    ''' Must match the native WTS_CLIENT_ADDRESS layout: an address family followed by 20
    ''' address bytes.
    ''' </summary>
    Public Structure WTS_CLIENT_ADDRESS
        Public AddressFamily As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Public Address() As Byte
    End Structure

    ''' <summary>
    ''' Values are positional and passed straight to native code, so members must not be
    ''' inserted or reordered.
    ''' </summary>
    Private Enum WTS_INFO_CLASS As Integer
        WTSInitialProgram
        WTSApplicationName
        WTSWorkingDirectory
        WTSOEMId
        WTSSessionId
        WTSUserName
        WTSWinStationName
        WTSDomainName
        WTSConnectState
        WTSClientBuildNumber
        WTSClientName
        WTSClientDirectory
        WTSClientProductId
        WTSClientHardwareId
        WTSClientAddress
        WTSClientDisplay
        WTSClientProtocolType
    End Enum

    ''' <summary>
    ''' Handle 0 means the local server, and session -1 means the caller's own session.
    ''' </summary>
    Public Const WTS_CURRENT_SERVER_HANDLE As Integer = 0
    Public Const WTS_CURRENT_SESSION As Integer = -1

    'Private declarations to access the Windows API in order to determine the client IP
    Private Declare Function GetCurrentProcessId Lib "Kernel32.dll" () As Integer
    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal Destination As Object, ByVal Source As Object, ByVal length As Long)
    Private Declare Sub ProcessIdToSessionId Lib "Kernel32.dll" (ByVal lngPID As Integer, ByRef lngSID As Integer)

    Private Declare Sub WTSFreeMemory Lib "wtsapi32.dll" (ByVal pMemory As IntPtr)
    ''' <summary>
    ''' Auto selects the Unicode entry point on current Windows, which PtrToStringAuto then
    ''' reads.
    ''' </summary>
    Private Declare Auto Function WTSQuerySessionInformation Lib "wtsapi32.dll" Alias "WTSQuerySessionInformation" (ByVal hServer As Integer, ByVal SessionId As Integer, _
      ByVal InfoClass As WTS_INFO_CLASS, ByRef ppBuffer As IntPtr, ByRef pCount As Integer) As Boolean

    Public Shared Function GetWTSClientName() As String
        ' Flag that shows when our API call is successful
        Dim tmpSuccess As Boolean
        Dim tmpByteCount As Integer
        ' Pointer to a chunk of allocated memory
        Dim tmpPointerToMemory As IntPtr

        ' Stays Nothing when the query fails.
        Dim tmpClientName As String = Nothing
        tmpSuccess = WTSQuerySessionInformation(WTS_CURRENT_SERVER_HANDLE, WTS_CURRENT_SESSION, WTS_INFO_CLASS.WTSClientName, tmpPointerToMemory, tmpByteCount)

        If tmpSuccess = True Then
            'This property gets the name of the client machine that has connected with remote desktop
            tmpClientName = Marshal.PtrToStringAuto(tmpPointerToMemory)
            ' Freed only after the string has been copied out of the buffer.
            WTSFreeMemory(tmpPointerToMemory)
        End If

        Return tmpClientName
    End Function

    Public Shared Function GetWTSClientIPAddress() As String

        Dim currentProcessID As Integer
        Dim sessionID As Integer
        Dim ppBufferPtr As Long
        Dim infoPtr As Long
        Dim locPtr As Long
        Dim ret As Long
        Dim lastErr As Long
        Dim ppBufferStr As String
        Dim clientADDR As WTS_CLIENT_ADDRESS
        Dim bufLen As Long

        'Obtain a handle to the current process, required to PInvoke the ProcessIdToSessionId call in order to obtain the current session ID
        currentProcessID = GetCurrentProcessId()

        'Obtain the associated session ID
        ProcessIdToSessionId(currentProcessID, sessionID)

        'Call the wtsQuerySessionInfo procedure, enumeration constant (WTSClientAddress) = 14
        ret = WTSQuerySessionInformation(WTS_CURRENT_SERVER_HANDLE, WTS_CURRENT_SESSION, WTS_INFO_CLASS.WTSClientAddress, _
                                ppBufferPtr, bufLen)


        ' On failure, an error is raised with the last DLL error code in its message.
        If ret <> 0 Then
            'retrieve the initial memory location as a Long
            locPtr = ppBufferPtr

            'Copy the data from the allocated buffer location into the structure
            clientADDR = CType(Marshal.PtrToStructure(New IntPtr(locPtr), GetType(WTS_CLIENT_ADDRESS)), WTS_CLIENT_ADDRESS)
            'Deallocate the buffer from memory
            WTSFreeMemory(ppBufferPtr)
        Else
            'If there is an error, then report the last error, error value 0x57 (87) is INVALID_PARAMETER
            ppBufferStr = ""
            Err.Raise(Err.LastDllError, Err.Source, "Error with the wtsQuerySessionInfo command " & Err.LastDllError)

        End If
        ' Only an IPv4 client address (AF_INET) has its four bytes at 2 to 5.
        If clientADDR.AddressFamily <> Net.Sockets.AddressFamily.InterNetwork Then Return Nothing
        Return Trim(clientADDR.Address(2) & "." & clientADDR.Address(3) & "." & _
                    clientADDR.Address(4) & "." & clientADDR.Address(5))
    End Function


    ''' <summary>
    ''' Same lookup as GetWTSClientIPAddress, but returns Nothing on failure instead of raising
    ''' an error. Both return Nothing for a client address that is not IPv4.
    ''' </summary>
    Public Shared Function GetIPofClientSession() As String
        Dim ppBuffer As IntPtr
        Dim BytesReturned As Integer
        Dim Success As Long
        Dim clientADDR As WTS_CLIENT_ADDRESS

        'Call the wtsQuerySessionInfo procedure, enumeration constant (WTSClientAddress) = 14
        Success = WTSQuerySessionInformation(WTS_CURRENT_SERVER_HANDLE, WTS_CURRENT_SESSION, WTS_INFO_CLASS.WTSClientAddress, _
                                ppBuffer, BytesReturned)

        ' The structure is copied out before the buffer is freed, because reading it
        ' afterwards would touch released memory.
        If Success <> 0 Then
            'Copy the data from the allocated buffer location into the structure
            clientADDR = CType(Marshal.PtrToStructure(ppBuffer, GetType(WTS_CLIENT_ADDRESS)), WTS_CLIENT_ADDRESS)
            'Deallocate the buffer from memory
            WTSFreeMemory(ppBuffer)

            ' Only an IPv4 client address (AF_INET) has its four bytes at 2 to 5.
            If clientADDR.AddressFamily <> Net.Sockets.AddressFamily.InterNetwork Then Return Nothing
            Return clientADDR.Address(2) & "." & clientADDR.Address(3) & "." & _
                  clientADDR.Address(4) & "." & clientADDR.Address(5)

        End If

        Return Nothing
    End Function
End Class
