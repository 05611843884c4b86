' Stands in for the Windows DLL user32.dll: the native forwarder in stubs/user32 passes each call
' here, and the answer comes from the Windows Forms state of the same process. Window handles are
' Control.Handle values; windows of other processes are not seen.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Win32Forms

	Public NotInheritable Class User32

		Private Const SW_SHOWNORMAL As Integer = 1
		Private Const SW_RESTORE As Integer = 9
		Private Const EM_POSFROMCHAR As Integer = &HD6
		Private Const EM_CHARFROMPOS As Integer = &HD7
		Private Const DT_CALCRECT As Integer = &H400

		''' <summary>
		''' The caret position last set by SetCaretPos, reported while no text box has the focus.
		''' </summary>
		Private Shared mCaret As Point

		''' <summary>
		''' The control holding the keyboard focus, or Nothing when no form of this process has it.
		''' </summary>
		Private Shared Function FocusedControl() As Control
			For Each form As Form In Application.OpenForms
				If form.ContainsFocus Then
					Dim control As Control = form
					While TypeOf control Is ContainerControl AndAlso DirectCast(control, ContainerControl).ActiveControl IsNot Nothing
						control = DirectCast(control, ContainerControl).ActiveControl
					End While
					Return control
				End If
			Next
			Return Nothing
		End Function

		Private Shared Function FormFromHandle(ByVal hWnd As IntPtr) As Form
			Return TryCast(Control.FromHandle(hWnd), Form)
		End Function

		Public Shared Function GetForegroundWindow() As IntPtr
			Dim active = Form.ActiveForm
			Return If(active Is Nothing, IntPtr.Zero, active.Handle)
		End Function

		''' <summary>
		''' The first open form with the given title (any title when Nothing). Forms have no Win32
		''' window class here, so the class name is not compared.
		''' </summary>
		Public Shared Function FindWindow(ByVal className As String, ByVal windowName As String) As IntPtr
			For Each form As Form In Application.OpenForms
				If windowName Is Nothing OrElse form.Text = windowName Then Return form.Handle
			Next
			Return IntPtr.Zero
		End Function

		Public Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
			Dim form = FormFromHandle(hWnd)
			If form Is Nothing Then Return False
			form.Activate()
			Return True
		End Function

		''' <summary>
		''' Sends the mouse input to the control. Returns the previous capture window, which is
		''' not known here: always IntPtr.Zero.
		''' </summary>
		Public Shared Function SetCapture(ByVal hWnd As IntPtr) As IntPtr
			Dim control = System.Windows.Forms.Control.FromHandle(hWnd)
			If control IsNot Nothing Then control.Capture = True
			Return IntPtr.Zero
		End Function

		Public Shared Function IsIconic(ByVal hWnd As IntPtr) As Boolean
			Dim form = FormFromHandle(hWnd)
			Return form IsNot Nothing AndAlso form.WindowState = FormWindowState.Minimized
		End Function

		''' <summary>
		''' SW_SHOWNORMAL and SW_RESTORE show the form in its normal state. Returns whether the form
		''' was visible before.
		''' </summary>
		Public Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
			Dim form = FormFromHandle(hWnd)
			If form Is Nothing Then Return False
			Dim wasVisible = form.Visible
			If nCmdShow = SW_SHOWNORMAL OrElse nCmdShow = SW_RESTORE Then
				form.Visible = True
				form.WindowState = FormWindowState.Normal
			End If
			Return wasVisible
		End Function

		''' <summary>
		''' Edit control messages of a text box: EM_CHARFROMPOS (lParam holds x in its low and y in its
		''' high word; the result holds the nearest caret index, which may be the text length, in its
		''' low word and the line in its high word) and EM_POSFROMCHAR (wParam is the index; the result
		''' holds x and y, or is -1 past the last character). Any other message gives 0.
		''' </summary>
		Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
			Dim textBox = TryCast(Control.FromHandle(hWnd), TextBoxBase)
			If textBox Is Nothing Then Return IntPtr.Zero
			Select Case msg
				Case EM_CHARFROMPOS
					Dim packed = lParam.ToInt32
					Dim point As New Point((packed << 16) >> 16, packed >> 16)
					Dim index = textBox.GetCharIndexFromPosition(point)
					' The index past the last character is nearest when the point lies beyond the
					' middle of the last character.
					If textBox.TextLength > 0 AndAlso index = textBox.TextLength - 1 Then
						Dim lastCharacter = textBox.GetPositionFromCharIndex(index)
						If point.X * 2 >= lastCharacter.X + CaretPoint(textBox, textBox.TextLength).X Then index = textBox.TextLength
					End If
					Return New IntPtr((textBox.GetLineFromCharIndex(Math.Min(index, Math.Max(textBox.TextLength - 1, 0))) << 16) Or index)
				Case EM_POSFROMCHAR
					Dim index = wParam.ToInt32
					If index < 0 OrElse index >= textBox.TextLength Then Return New IntPtr(-1)
					Dim point = textBox.GetPositionFromCharIndex(index)
					Return New IntPtr((point.Y << 16) Or (point.X And &HFFFF))
			End Select
			Return IntPtr.Zero
		End Function

		''' <summary>
		''' The client position of the caret standing before the character at index; past the last
		''' character, the right edge of that character.
		''' </summary>
		Private Shared Function CaretPoint(ByVal textBox As TextBoxBase, ByVal index As Integer) As Point
			If index < textBox.TextLength OrElse index = 0 Then Return textBox.GetPositionFromCharIndex(index)
			Dim last = textBox.GetPositionFromCharIndex(textBox.TextLength - 1)
			Dim size = TextRenderer.MeasureText(textBox.Text.Substring(textBox.TextLength - 1), textBox.Font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding)
			Return New Point(last.X + size.Width, last.Y)
		End Function

		''' <summary>
		''' The caret of the focused text box stands at the end of its selection, in its client
		''' coordinates, as an edit control's caret follows the selection.
		''' </summary>
		Public Shared Function GetCaretPos(ByRef x As Integer, ByRef y As Integer) As Boolean
			Dim textBox = TryCast(FocusedControl(), TextBoxBase)
			Dim caret = If(textBox Is Nothing, mCaret, CaretPoint(textBox, textBox.SelectionStart + textBox.SelectionLength))
			x = caret.X
			y = caret.Y
			Return True
		End Function

		''' <summary>
		''' The text box draws its caret at its selection, so the position is only kept for
		''' GetCaretPos while no text box has the focus.
		''' </summary>
		Public Shared Function SetCaretPos(ByVal x As Integer, ByVal y As Integer) As Boolean
			mCaret = New Point(x, y)
			Return True
		End Function

		''' <summary>
		''' Only DT_CALCRECT is done: the rectangle's right and bottom are set to fit the first count
		''' characters (all for -1), measured with the focused control's font, and the text height is
		''' returned. Without DT_CALCRECT nothing is drawn and 0 is returned.
		''' </summary>
		Public Shared Function DrawText(ByVal hDC As IntPtr, ByVal text As String, ByVal count As Integer, ByRef left As Integer, ByRef top As Integer, ByRef right As Integer, ByRef bottom As Integer, ByVal format As Integer) As Integer
			If (format And DT_CALCRECT) = 0 Then Return 0
			If count >= 0 AndAlso count < text.Length Then text = text.Substring(0, count)
			Dim control = FocusedControl()
			Dim font = If(control Is Nothing, System.Windows.Forms.Control.DefaultFont, control.Font)
			Dim size = TextRenderer.MeasureText(text, font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding)
			right = left + size.Width
			bottom = top + size.Height
			Return size.Height
		End Function

	End Class

End Namespace
