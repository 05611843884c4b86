' Stands in for the Windows DLL gdi32.dll (SelectObject, DeleteObject), reached through the native forwarder in
' stubs/user32.

Namespace Win32Forms

	Public NotInheritable Class Gdi32

		''' <summary>
		''' Nothing is selected into a device context here (User32.DrawText measures with the focused
		''' control's font), so there is no previous object: always IntPtr.Zero.
		''' </summary>
		Public Shared Function SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
			Return IntPtr.Zero
		End Function

		''' <summary>
		''' Under Mono, Font.ToHfont hands out the font's own handle, which the Font frees itself, so
		''' there is nothing to delete here: always True.
		''' </summary>
		Public Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
			Return True
		End Function

	End Class

End Namespace
