Imports System.Runtime.InteropServices

''' <summary>
''' Rectangle in the layout of the Win32 RECT structure.
''' </summary>
<StructLayout(LayoutKind.Sequential)>
Public Structure RECT
	Public Left, Top, Right, Bottom As Integer
End Structure

''' <summary>
''' nCmdShow values of the Win32 ShowWindow function.
''' </summary>
Public Enum SHOW_WINDOW As Integer
	SW_SHOWNORMAL = 1
	SW_RESTORE = 9
End Enum

''' <summary>
''' Process entry in the layout of the Win32 PROCESSENTRY32 structure; dwSize must hold its size.
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
Public Structure PROCESSENTRY32
	Public dwSize As Integer
	Public cntUsage As Integer
	Public th32ProcessID As Integer
	Public th32DefaultHeapID As IntPtr
	Public th32ModuleID As Integer
	Public cntThreads As Integer
	Public th32ParentProcessID As Integer
	Public pcPriClassBase As Integer
	Public dwFlags As Integer
	<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
	Public szExeFile As String
End Structure

''' <summary>
''' The Win32 LOWORD, HIWORD and MAKELONG macros: a 32-bit value holds two 16-bit words.
''' </summary>
Public Class WordConverter
	Public Shared Function LoWord(ByVal uValue As Integer) As Integer
		Return uValue And &HFFFF
	End Function

	Public Shared Function HiWord(ByVal uValue As Integer) As Integer
		Return (uValue >> 16) And &HFFFF
	End Function

	Public Shared Function MakeLong(ByVal uLoWord As Integer, ByVal uHiWord As Integer) As Integer
		Return (uHiWord << 16) Or (uLoWord And &HFFFF)
	End Function
End Class
