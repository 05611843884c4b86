' Shared helpers used across the program. They look up the system proxy, open files with the
' desktop's program, resolve, copy and probe folders, and write an optional log. They also query
' WMI for details of a process and list rescue-card PDFs in a fixed order. writeToLog underlies
' most of these: it names the method that called it by reading the stack. It only writes when a
' log.cfg file is found, so logging can be switched on without rebuilding.
Option Explicit On
Imports System.ComponentModel

Imports System.Net
Imports System.Diagnostics
Imports System.IO
Imports System.Security.Permissions
Imports System.Management

Namespace utility
    Public Class Util
        Private Shared mUseProxy As WebProxy

        Public Const mLogFilename As String = "log.txt"


        Private Shared ERROR_NO_ASSOCIATION As Integer = 1155  'The com error code for no associated program with a extention

        ''' <summary>
        ''' writeToLog maps each value to a bracketed tag. LOG and any value not listed there fall
        ''' through to [LOG], and STARTUP writes a banner instead of the message.
        ''' </summary>
        Public Enum logMessageAction
            EXCEPTION = 1
            STARTUP = 2
            ENTER = 3
            LEAVE = 4
            LOG = 5
            FAILURE = 6
            OPENPDF = 7
            SQL = 8
        End Enum

        Public Shared Function GetProxyServerName() As String
            mUseProxy = New WebProxy
            Try
                ' With no system proxy configured, Address is Nothing and .Host throws. The empty
                ' Catch turns that, or any other failure, into Nothing.
                Return System.Net.WebProxy.GetDefaultProxy.Address.Host
            Catch
            End Try
            Return Nothing
        End Function

        Public Shared Function GetProxyServerPort() As Integer
            mUseProxy = New WebProxy
            Try
                ' Same lookup as GetProxyServerName. Here any failure returns 0, which
                ' getProxyServerAndPort treats as "no port".
                Return System.Net.WebProxy.GetDefaultProxy.Address.Port
            Catch
            End Try
            Return 0
        End Function


        ''' <summary>
        ''' Each getter is called twice and queries the proxy again each time. Examples: host
        ''' "proxy" with port 8080 gives "proxy:8080"; no proxy gives ""; a host with port 0 gives
        ''' only the host. An empty host with a port gives only the port digits, with no colon.
        ''' </summary>
        Public Shared Function getProxyServerAndPort() As String
            Dim proxyServerAndPort As String = ""
            If Not GetProxyServerName() Is Nothing Then
                proxyServerAndPort = GetProxyServerName()
                If GetProxyServerPort() > 0 Then
                    If proxyServerAndPort <> "" Then
                        proxyServerAndPort += ":"
                    End If
                    proxyServerAndPort &= GetProxyServerPort()
                End If
            End If

            Return proxyServerAndPort
        End Function


        Public Shared Sub OpenPdfFile(ByVal uFileTypeInfo As String, _
                                      ByVal uPdfFilename As String, _
                                      Optional ByRef fuelCategoryValue As Integer = 0, _
                                      Optional ByRef warningText As String = Nothing, _
                                      Optional ByRef pdfPwd As String = Nothing, _
                                      Optional ByRef vehicleList As ArrayList = Nothing, _
                                      Optional ByRef rescueCardText As String = Nothing, _
                                      Optional ByRef licencePlateNumber As String = Nothing, _
                                      Optional ByRef vehicleLabelsList As ArrayList = Nothing, _
                                      Optional ByRef additionalTextDe As String = Nothing, _
                                      Optional ByRef additionalTextEn As String = Nothing)
            Try
                ' The existence check comes first, so a missing file shows a message box instead
                ' of reaching Process.Start and surfacing as a Win32Exception.
                If Not System.IO.File.Exists(uPdfFilename) Then
                    Throw New Exceptions.BradalinFileNotFoundException(uPdfFilename)
                End If
                openWithDesktop(uPdfFilename)
                ' Logged only after the file was handed to the desktop without an exception.
                writeToLog(logMessageAction.OPENPDF, "'" & uPdfFilename & "'")
            Catch ex As Exceptions.BradalinFileNotFoundException
                ex.showMessage(MsgBoxStyle.Exclamation, False)
            Catch e As System.ComponentModel.Win32Exception
                ' Only "no associated program" is handled here, with a German message box. Any
                ' other Win32Exception is thrown on to the caller. Exceptions of other types are
                ' not caught at all.
                If e.NativeErrorCode = Util.ERROR_NO_ASSOCIATION Then

                    MsgBox("Die Datei" + vbCrLf + "    " + uPdfFilename + vbCrLf + "konnte nicht geöffnet werden." + vbCrLf + vbCrLf + "Es wurde keine Anwendung zum Öffnen der PDF-Dateien gefunden.", MsgBoxStyle.Critical, "Fehlende Anwendung zur PDF-Anzeige")
                Else
                    Throw e
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Opens a file, web address or mail address with the program the desktop has for it. Mono
        ''' on Linux does not hand these to the desktop itself, so there its opener xdg-open gets
        ''' them, with "\" in a path read as the folder separator.
        ''' </summary>
        Public Shared Sub openWithDesktop(ByVal uTarget As String)
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start("xdg-open", """" & uTarget.Replace("\"c, "/"c) & """")
            Else
                ' Process.Start with a document path goes through the shell, so the file opens
                ' with its associated program. When there is none, the resulting Win32Exception
                ' carries the code OpenPdfFile compares against.
                Process.Start(uTarget)
            End If
        End Sub

        Private Shared Function Combine(ByVal a As Byte(), ByVal b As Byte()) As Byte()
            ' VB array bounds are upper indexes, so the result has a.Length + b.Length elements.
            ' For example, lengths 3 and 2 give New Byte(4), which holds 5 elements.
            Dim c As Byte() = New Byte(a.Length + (b.Length - 1)) {}
            System.Buffer.BlockCopy(a, 0, c, 0, a.Length)
            System.Buffer.BlockCopy(b, 0, c, a.Length, b.Length)
            Return c
        End Function



        Public Shared Sub validateServerResponse(ByVal uResponseStatus As responseStatusType, ByVal uServerAction As String)
            If uResponseStatus Is Nothing Then
                Throw New dorsario.exceptions.EmptyServerResponseException(uServerAction + ":Server ResponseStatus empty")
            Else
                ' A severity code of 0 or 1 passes. Anything above 1 becomes a
                ' ServerErrorException that carries the whole status, and a missing status becomes
                ' an EmptyServerResponseException.
                If uResponseStatus.status.severityCode > 1 Then
                    Throw New dorsario.exceptions.ServerErrorException(uResponseStatus, uServerAction)
                End If
            End If
        End Sub


        Public Shared Function getFullDirectoryName(ByVal uDirname As String) As String
            Dim dirToBeChecked As String = uDirname
            ' The name is resolved first against the current working directory and then against
            ' the assembly's folder. For example, "data" is found under the assembly folder even
            ' when the working directory is elsewhere. An absolute path makes Combine return it
            ' unchanged, so both checks test the same folder.
            If Directory.Exists(Path.GetFullPath(uDirname)) Then
                Return Path.GetFullPath(uDirname)
            End If

            dirToBeChecked = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), uDirname))
            If Directory.Exists(dirToBeChecked) Then
                Return dirToBeChecked
            Else
                Throw New exceptions.InvalidDirectoryException(uDirname)
            End If
        End Function

        Public Shared Function CopyDirectoryContent(ByVal Src As String, _
                                                    ByVal Dest As String, _
                                                    Optional ByVal bQuiet As Boolean = False, _
                                                    Optional ByVal bInitial As Boolean = True) As Boolean

            If (Not Directory.Exists(Src)) Then
                Throw New DirectoryNotFoundException("The directory " + Src + " does not exists")
            End If


            Debug.Print("CopyDirectoryContent")
            Debug.Print("  src='" & Src & "'")
            Debug.Print("  dest='" & Dest & "'")

            ' The overwrite prompt appears only at the top level: recursive calls pass bQuiet =
            ' True. Cancelling is the only way this returns False.
            If Directory.Exists(Dest) AndAlso Not bQuiet Then
                If MessageBox.Show("directory " + Dest + " already exists." + vbCrLf + "If you continue, any files with the same name will be overwritten", "Continue?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then
                    Return False
                End If
            End If

            'make sure the dest traling char is present
            If Dest.Substring(Dest.Length - 1, 1) <> Path.DirectorySeparatorChar Then
                ' The trailing separator is what lets the plain string concatenation on the
                ' File.Copy line build a valid path. An empty Dest makes the Substring above throw
                ' ArgumentOutOfRangeException.
                Dest += Path.DirectorySeparatorChar
            End If

            'make sure the dest exists
            If (Not Directory.Exists(Dest)) Then
                Directory.CreateDirectory(Dest)
            End If


            For Each f As String In Directory.GetFileSystemEntries(Src)
                If Directory.Exists(f) Then
                    ' Subfolders are copied depth-first through the same method. Their return
                    ' values are ignored, since quiet calls always return True or throw.
                    CopyDirectoryContent(f, Path.Combine(Dest, Path.GetFileName(f)), True, True)
                Else
                    ' The overwrite flag replaces same-named files without asking, which is what
                    ' the top-level prompt warns about.
                    File.Copy(f, Dest + Path.GetFileName(f), True)
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Returns True when a file cannot be made in the folder; the probe file is deleted when
        ''' it is closed.
        ''' </summary>
        Public Shared Function IsFolderLockedForWriting(ByVal uPath As String) As Boolean
            Try
                ' CreateNew with a random file name avoids reusing an existing file. A missing
                ' folder raises DirectoryNotFoundException, an IOException, so it reports True.
                ' Exceptions of other types, such as ArgumentException for an invalid path, are
                ' not caught.
                Using lProbe As New FileStream(Path.Combine(uPath, Path.GetRandomFileName()), FileMode.CreateNew, FileAccess.Write, FileShare.None, 1, FileOptions.DeleteOnClose)
                End Using
            Catch e As UnauthorizedAccessException
                Return True
            Catch e As IOException
                Return True
            End Try
            Return False
        End Function

        Public Shared Function IsFileLockedForWriting(ByVal filePath As String) As Boolean
            Dim res As Boolean = False

            Try
                ' FileShare.None fails if another handle is open. Every exception counts as
                ' locked, so a missing file or a bad path also returns True.
                Using s As Stream = File.Open(filePath, FileMode.Open, FileAccess.Write, FileShare.None)
                    s.Close()
                    res = False
                End Using
            Catch ex As Exception
                res = True
            End Try
            Return res
        End Function


        Public Shared Sub createFolderIfNotExists(ByVal uFolderName As String)
            writeToLog(logMessageAction.ENTER)

            If Not System.IO.Directory.Exists(uFolderName) Then
                Util.writeToLog(logMessageAction.LOG, "create folder '" + uFolderName + "'")
                ' CreateDirectory also creates any missing parent folders.
                System.IO.Directory.CreateDirectory(uFolderName)
            End If

            writeToLog(logMessageAction.LEAVE)
        End Sub

        ''' <summary>
        ''' logs the message into the log.txt file if the log.cfg file exists
        ''' </summary>
        <DebuggerStepThrough()> _
        Public Shared Sub writeToLog(ByVal eAction As logMessageAction, Optional ByVal uMessage As String = "")
            ' Frame 1 is the immediate caller, so a helper that wraps writeToLog would log its own
            ' name instead of the real caller's. This part runs outside the Try.
            Dim oCallingStackFrame As New StackFrame(1)
            Dim sCallingMethodname As String = oCallingStackFrame.GetMethod().Name
            Dim log As System.IO.StreamWriter
            Dim dateNow As String
            Dim richMessage As String
            Try
                ' The switch file is looked up relative to the current working directory, while
                ' the log is appended in the application's startup folder. Each call opens the
                ' file, appends one entry and closes it again.
                If System.IO.File.Exists("log.cfg") Then
                    log = System.IO.File.AppendText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, mLogFilename))
                    richMessage = ""
                    If uMessage = "" Then
                        richMessage = sCallingMethodname
                    Else
                        richMessage = sCallingMethodname + " - " + uMessage
                    End If

                    ' Time parts are separated by hyphens, not colons, for example HH-mm-ss.
                    dateNow = Now.ToString("yyyy-MM-dd HH-mm-ss")
                    Select Case eAction
                        Case logMessageAction.STARTUP
                            ' The STARTUP banner replaces both the message and the caller name:
                            ' five blank lines, then three framed lines that each start with the
                            ' timestamp.
                            uMessage = vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf
                            uMessage += dateNow + " ======================================================" + vbCrLf
                            uMessage += dateNow + " ===                 APPLICATION START              ===" + vbCrLf
                            uMessage += dateNow + " ======================================================"
                        Case logMessageAction.ENTER
                            uMessage = dateNow + " [ENTER]     " + richMessage
                        Case logMessageAction.EXCEPTION
                            uMessage = dateNow + " [EXCEPTION] " + richMessage
                        Case logMessageAction.FAILURE
                            uMessage = dateNow + " [ERROR]     " + richMessage
                        Case logMessageAction.LEAVE
                            uMessage = dateNow + " [EXIT]      " + richMessage
                        Case logMessageAction.OPENPDF
                            uMessage = dateNow + " [OPEN PDF]  " + richMessage
                        Case logMessageAction.SQL
                            uMessage = dateNow + " [SQL]       " + richMessage
                        Case Else
                            uMessage = dateNow + " [LOG]       " + richMessage
                    End Select

                    log.WriteLine(uMessage)
                    log.Close()
                    log.Dispose()
                End If

            Catch e As Exception
            End Try
        End Sub

        Public Shared Function GetProcessId(ByVal uProcess As Process) As String
            ' Unlike the two functions below, there is no Nothing check here, so a Nothing process
            ' throws on uProcess.Id.
            Util.writeToLog(Util.logMessageAction.ENTER, "get id for process id='" & uProcess.Id & "'")
            Dim searcher As ManagementObjectSearcher

            Dim wqlObjectQuery As New WqlObjectQuery("Select * from Win32_Process Where ProcessID = '" & uProcess.Id & "'")
            searcher = New ManagementObjectSearcher(wqlObjectQuery)

            Dim objectCollection As ManagementObjectCollection = searcher.Get
            If objectCollection.Count = 0 Then
                Return Nothing
            Else
                For Each obj As ManagementObject In objectCollection
                    Util.writeToLog(Util.logMessageAction.LOG, "ProcessId='" & obj.GetPropertyValue("ProcessId") & "'")
                    ' Returns the first match only. The WMI ProcessId value is converted to its
                    ' decimal string by the implicit conversion to String.
                    Return obj.GetPropertyValue("ProcessId")
                Next
                Return Nothing
            End If
        End Function

        Public Shared Function GetProcessOwner(ByVal uProcess As Process) As String
            Dim searcher As ManagementObjectSearcher

            If uProcess Is Nothing Then
                Return Nothing
            End If
            Util.writeToLog(Util.logMessageAction.ENTER, "get ProcessOwner for process id='" & uProcess.Id & "'")

            Dim wqlObjectQuery As New WqlObjectQuery("Select * from Win32_Process Where ProcessID = '" & uProcess.Id & "'")
            searcher = New ManagementObjectSearcher(wqlObjectQuery)
            Dim objectCollection As ManagementObjectCollection = searcher.Get

            If objectCollection.Count = 0 Then
                Return Nothing
            Else
                For Each obj As ManagementObject In objectCollection
                    ' GetOwner returns its results as properties of an out-parameter object. Only
                    ' User is returned here, so the domain is dropped.
                    Dim OwnerInfo As ManagementBaseObject = obj.InvokeMethod("GetOwner", Nothing, Nothing)
                    Util.writeToLog(Util.logMessageAction.LOG, "Owner='" & OwnerInfo.GetPropertyValue("User") & "'")
                    Return OwnerInfo.GetPropertyValue("User")
                Next
                Return Nothing
            End If
        End Function


        Public Shared Function GetProcessExecutablePath(ByVal uProcess As Process) As String
            Dim searcher As ManagementObjectSearcher

            If uProcess Is Nothing Then
                Return Nothing
            End If
            Util.writeToLog(Util.logMessageAction.ENTER, "get ExecutablePath for process id='" & uProcess.Id & "'")

            ' Only the two needed columns are requested. ExecutablePath can come back empty when
            ' WMI is not allowed to read another user's process.
            Dim wqlObjectQuery As New WqlObjectQuery("Select ProcessID, ExecutablePath from Win32_Process Where ProcessID = '" & uProcess.Id & "'")
            searcher = New ManagementObjectSearcher(wqlObjectQuery)
            Dim objectCollection As ManagementObjectCollection = searcher.Get

            If objectCollection.Count = 0 Then
                Return Nothing
            Else
                For Each obj As ManagementObject In objectCollection
                    Util.writeToLog(Util.logMessageAction.LOG, "ExecutablePath='" & obj.GetPropertyValue("ExecutablePath") & "'")
                    Return obj.GetPropertyValue("ExecutablePath")
                Next
                Return Nothing
            End If
        End Function

        Friend Shared Function getPdfFileList(ByVal uRescueCardFolder As String, _
                                              ByVal uPdfFileMidfix As String) As List(Of Entities.pdfFile)
            Dim lPdfFile As Entities.pdfFile
            Dim resultFileList As New List(Of Entities.pdfFile)

            If Not System.IO.Directory.Exists(uRescueCardFolder) Then
                Throw New Exceptions.RescueCardDirNotFoundException(uRescueCardFolder)
            End If

            ' -- if the file is existing the search shall be done case in-sensitive (nicht Groß- Kleinschreibung)
            Dim fileInfoList As System.IO.FileInfo()
            Dim dirInfo As New System.IO.DirectoryInfo(uRescueCardFolder)
            ' The search pattern is the midfix plus ".pdf", so any wildcards in the midfix pass
            ' straight to GetFiles. File name matching on Windows ignores case.
            fileInfoList = dirInfo.GetFiles(uPdfFileMidfix + ".pdf")
            ' In name order, as Windows lists a folder: the callers' sorted lists select by this index.
            Array.Sort(fileInfoList, Function(a, b) String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase))

            For Each fileInfo As System.IO.FileInfo In fileInfoList
                ' The first two characters of the file name become the pdfFile key, so a matching
                ' name shorter than two characters would throw. An entry already Contained in the
                ' list, by pdfFile's own equality, is skipped and not added again.
                lPdfFile = New Entities.pdfFile(fileInfo.Name.Substring(0, 2), _
                                                      fileInfo.FullName)
                If Not resultFileList.Contains(lPdfFile) Then
                    resultFileList.Add(lPdfFile)
                End If
            Next
            Return resultFileList
        End Function

    End Class

End Namespace
