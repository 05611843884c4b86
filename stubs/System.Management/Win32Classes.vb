' Stands in for the WMI provider of Windows: the Win32 classes the program queries, read from this
' machine's /proc and /sys.
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports System.Text

Namespace System.Management

	Friend Module Win32Classes

		<DllImport("libc", SetLastError:=True)>
		Private Function readlink(ByVal path As String, ByVal buffer As Byte(), ByVal size As IntPtr) As IntPtr
		End Function

		''' <summary>
		''' All instances of a class; ManagementException "Invalid class" for a class not served here.
		''' </summary>
		Public Function GetInstances(ByVal className As String) As List(Of ManagementObject)
			Select Case className.ToLowerInvariant
				Case "win32_process"
					Return GetProcesses()
				Case "win32_networkadapterconfiguration"
					Return GetNetworkAdapterConfigurations()
				Case "win32_processor"
					Return GetProcessors()
				Case "win32_baseboard"
					Return GetBaseBoards()
			End Select
			Throw New ManagementException("Invalid class")
		End Function

		Private Function NewInstance(ByVal className As String) As ManagementObject
			Return New ManagementObject(className, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase))
		End Function

		''' <summary>
		''' The target of a symbolic link, or Nothing when it cannot be read (e.g. another user's process).
		''' </summary>
		Private Function ReadLink(ByVal path As String) As String
			Dim buffer(4095) As Byte
			Dim length = readlink(path, buffer, New IntPtr(buffer.Length)).ToInt64
			If length <= 0 Then Return Nothing
			Return Encoding.UTF8.GetString(buffer, 0, CInt(length))
		End Function

		''' <summary>
		''' Win32_Process: one instance per /proc entry. For a process run by the Mono runtime the
		''' executable is the .exe assembly it runs, as it is on Windows. GetOwner answers with the
		''' name of the process's user from /etc/passwd.
		''' </summary>
		Private Function GetProcesses() As List(Of ManagementObject)
			Dim result As New List(Of ManagementObject)
			For Each directory In New DirectoryInfo("/proc").GetDirectories
				Dim id As UInteger
				If Not UInteger.TryParse(directory.Name, id) Then Continue For
				Dim executablePath = ReadLink(directory.FullName & "/exe")
				Dim commandLine As String() = {}
				Dim statusLines As String() = {}
				Try
					commandLine = File.ReadAllText(directory.FullName & "/cmdline").Split(ChrW(0))
					statusLines = File.ReadAllLines(directory.FullName & "/status")
				Catch ex As IOException
					Continue For
				End Try
				If executablePath IsNot Nothing AndAlso Path.GetFileName(executablePath).StartsWith("mono") Then
					For Each argument In commandLine.Skip(1)
						If argument.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
							executablePath = Path.GetFullPath(Path.Combine(If(ReadLink(directory.FullName & "/cwd"), "/"), argument))
							Exit For
						End If
					Next
				End If
				Dim process = NewInstance("Win32_Process")
				process.Properties("ProcessId") = id
				process.Properties("Handle") = directory.Name
				process.Properties("Name") = If(executablePath Is Nothing, directory.Name, Path.GetFileName(executablePath))
				process.Properties("ExecutablePath") = executablePath
				process.Properties("CommandLine") = String.Join(" ", commandLine).TrimEnd
				Dim uid = statusLines.FirstOrDefault(Function(line) line.StartsWith("Uid:"))
				process.Methods("GetOwner") = Function() GetOwner(uid)
				result.Add(process)
			Next
			Return result
		End Function

		''' <summary>
		''' The out parameters of Win32_Process.GetOwner for a "Uid:" line of /proc/PID/status.
		''' </summary>
		Private Function GetOwner(ByVal uidLine As String) As ManagementBaseObject
			Dim owner As New ManagementBaseObject("__PARAMETERS")
			If uidLine Is Nothing Then
				owner.Properties("ReturnValue") = 2UI
				Return owner
			End If
			Dim uid = uidLine.Split({ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)(1)
			Dim user = uid
			For Each entry In File.ReadAllLines("/etc/passwd")
				Dim fields = entry.Split(":"c)
				If fields.Length > 2 AndAlso fields(2) = uid Then
					user = fields(0)
					Exit For
				End If
			Next
			owner.Properties("ReturnValue") = 0UI
			owner.Properties("User") = user
			owner.Properties("Domain") = Environment.MachineName
			Return owner
		End Function

		''' <summary>
		''' Win32_NetworkAdapterConfiguration: one instance per interface of /sys/class/net that has
		''' a hardware address (Windows lists no loopback or tunnel here), in interface index order.
		''' IPEnabled is True while the interface is up and holds an IP address.
		''' </summary>
		Private Function GetNetworkAdapterConfigurations() As List(Of ManagementObject)
			Dim result As New List(Of ManagementObject)
			Dim interfaces = NetworkInterface.GetAllNetworkInterfaces
			For Each directory In New DirectoryInfo("/sys/class/net").GetDirectories.OrderBy(Function(d) CInt(File.ReadAllText(d.FullName & "/ifindex").Trim))
				Dim address = File.ReadAllText(directory.FullName & "/address").Trim.ToUpperInvariant
				If address = "" OrElse address.Replace(":", "").Replace("0", "") = "" Then Continue For
				Dim flags = Convert.ToInt32(File.ReadAllText(directory.FullName & "/flags").Trim, 16)
				Dim networkInterface = interfaces.FirstOrDefault(Function(n) n.Name = directory.Name)
				Dim ipAddresses = If(networkInterface Is Nothing, New String() {}, networkInterface.GetIPProperties.UnicastAddresses.Select(Function(a) a.Address.ToString).ToArray)
				Dim adapter = NewInstance("Win32_NetworkAdapterConfiguration")
				adapter.Properties("Index") = CUInt(File.ReadAllText(directory.FullName & "/ifindex").Trim)
				adapter.Properties("Description") = directory.Name
				adapter.Properties("MACAddress") = address
				adapter.Properties("IPEnabled") = (flags And 1) = 1 AndAlso ipAddresses.Length > 0
				adapter.Properties("IPAddress") = If(ipAddresses.Length > 0, ipAddresses, Nothing)
				result.Add(adapter)
			Next
			Return result
		End Function

		''' <summary>
		''' Win32_Processor: one instance per physical package of /proc/cpuinfo. ProcessorId is, as
		''' on Windows, the CPUID leaf 1 EDX feature bits and EAX signature in hex, rebuilt from the
		''' flags, family, model and stepping lines; on Arm it is the main ID register rebuilt from
		''' the "CPU ..." lines; otherwise empty.
		''' </summary>
		Private Function GetProcessors() As List(Of ManagementObject)
			Dim edxFlags = {"fpu", "vme", "de", "pse", "tsc", "msr", "pae", "mce", "cx8", "apic", "", "sep", "mtrr", "pge", "mca", "cmov",
				"pat", "pse36", "pn", "clflush", "", "dts", "acpi", "mmx", "fxsr", "sse", "sse2", "ss", "ht", "tm", "ia64", "pbe"}
			Dim packages As New Dictionary(Of String, Dictionary(Of String, String))
			Dim fields As New Dictionary(Of String, String)
			For Each line In File.ReadAllLines("/proc/cpuinfo").Concat({""})
				Dim colon = line.IndexOf(":"c)
				If colon > 0 Then
					fields(line.Substring(0, colon).Trim) = line.Substring(colon + 1).Trim
				ElseIf fields.Count > 0 Then
					Dim package = If(fields.ContainsKey("physical id"), fields("physical id"), "0")
					If Not packages.ContainsKey(package) Then packages(package) = fields
					fields = New Dictionary(Of String, String)
				End If
			Next
			Dim result As New List(Of ManagementObject)
			For Each package In packages
				Dim cpu = package.Value
				Dim processorId = ""
				If cpu.ContainsKey("cpu family") AndAlso cpu.ContainsKey("flags") Then
					Dim family = CInt(cpu("cpu family")), model = CInt(cpu("model")), stepping = CInt(cpu("stepping"))
					Dim eax = stepping Or (Math.Min(family, 15) << 8) Or (Math.Max(family - 15, 0) << 20)
					eax = eax Or If(family = 6 OrElse family >= 15, ((model And 15) << 4) Or ((model >> 4) << 16), model << 4)
					Dim edx = 0UI
					Dim flags = cpu("flags").Split(" "c)
					For bit = 0 To 31
						If edxFlags(bit) <> "" AndAlso flags.Contains(edxFlags(bit)) Then edx = edx Or (1UI << bit)
					Next
					processorId = edx.ToString("X8") & eax.ToString("X8")
				ElseIf cpu.ContainsKey("CPU implementer") Then
					Dim midr = (Convert.ToInt64(cpu("CPU implementer"), 16) << 24) Or (Convert.ToInt64(cpu("CPU variant"), 16) << 20) Or
						(&HFL << 16) Or (Convert.ToInt64(cpu("CPU part"), 16) << 4) Or CLng(cpu("CPU revision"))
					processorId = midr.ToString("X16")
				End If
				Dim processor = NewInstance("Win32_Processor")
				processor.Properties("DeviceID") = "CPU" & result.Count
				processor.Properties("Name") = If(cpu.ContainsKey("model name"), cpu("model name"), "")
				processor.Properties("ProcessorId") = processorId
				result.Add(processor)
			Next
			Return result
		End Function

		''' <summary>
		''' Win32_BaseBoard: the one board, with the serial number from DMI when this machine has one
		''' and it is readable; otherwise empty.
		''' </summary>
		Private Function GetBaseBoards() As List(Of ManagementObject)
			Dim serialNumber = ""
			Try
				serialNumber = File.ReadAllText("/sys/class/dmi/id/board_serial").Trim
			Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
			End Try
			Dim board = NewInstance("Win32_BaseBoard")
			board.Properties("SerialNumber") = serialNumber
			Return New List(Of ManagementObject) From {board}
		End Function

	End Module

End Namespace
