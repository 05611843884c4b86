Option Explicit On
Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' Entry box for an ID in three digit groups at positions 0-1, 3-5 and 7-10, separated at 2 and 6
''' (11 characters).
''' </summary>
Friend Class RescueCardIdTextBox
    Inherits MaskedTextBox

    ' Messages
    Private Const EM_POSFROMCHAR As Integer = &HD6
    Private Const EM_CHARFROMPOS As Integer = &HD7
    Private Const DT_CALCRECT As Integer = &H400

    ' Caret Messages
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function GetCaretPos(ByRef lpPoint As POINTAPI) As Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SetCaretPos(ByVal x As Integer, ByVal y As Integer) As Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function DrawText(ByVal hDC As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpStr As String, ByVal nCount As Integer, _
                                     ByRef lpRect As RECT, ByVal wFormat As Integer) As Integer
    End Function

    <DllImport("gdi32.dll", ExactSpelling:=True, SetLastError:=True)> _
    Private Shared Function SelectObject(ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    End Function

    <DllImport("gdi32.dll", ExactSpelling:=True, SetLastError:=True)> _
    Private Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CaretPosition() As Integer
        Get
            Dim point As POINTAPI

            ' Get the screen position of the caret in the textbox.
            If Not GetCaretPos(point) Then
                Throw New Win32Exception
            End If

            ' Get the caret index based upon the coordinates. 
            Return WordConverter.LoWord(SendMessage(Handle, EM_CHARFROMPOS, IntPtr.Zero, New IntPtr(WordConverter.MakeLong(point.x, point.y))).ToInt32)
        End Get
        Set(ByVal value As Integer)
            ' EM_POSFROMCHAR has no position past the last character. The setter takes the last
            ' character's position and adds that character's drawn width.
            Dim width As Integer
            Dim point, lPoint As Integer

            ' Use this if you go past the text length. It's not 100% reliable though. (Because of Calibri and its weird sized characters)
            If value >= TextLength Then
                ' Set the value you want
                value = TextLength - 1

                Dim mControlDraw As Graphics = Me.CreateGraphics()
                Dim lhDC As IntPtr = mControlDraw.GetHdc()
                Dim lhFont As IntPtr = Me.Font.ToHfont()
                Dim lhOldFont As IntPtr = SelectObject(lhDC, lhFont)
                Dim lRct As New RECT
                ' An unbounded rectangle lets DT_CALCRECT measure without clipping and return the
                ' width in Right.
                lRct.Right = Int32.MaxValue
                lRct.Bottom = Int32.MaxValue

                If DrawText(lhDC, Strings.Right(Me.Text, 1), 1, lRct, DT_CALCRECT) = 0 Then Throw New Win32Exception
                width = lRct.Right

                ' The previous font is restored before the device context is released, and the
                ' font handle made by ToHfont is deleted.
                SelectObject(lhDC, lhOldFont)
                DeleteObject(lhFont)
                mControlDraw.ReleaseHdc(lhDC)
                mControlDraw.Dispose()
            End If

            ' Get the secondary character width coordinate.
            lPoint = SendMessage(Handle, EM_POSFROMCHAR, New IntPtr(value), IntPtr.Zero).ToInt32

            ' Get the primary caret screen width coordinate.
            width += WordConverter.LoWord(lPoint)

            ' Get the caret screen height coordinate.
            point = WordConverter.HiWord(lPoint)

            ' Adjust the screen Y-coordinate according to the border style.
            Select Case BorderStyle
                Case System.Windows.Forms.BorderStyle.Fixed3D
                    point += 1

                Case System.Windows.Forms.BorderStyle.FixedSingle
                    point += 2
            End Select

            ' Set the screen coordinates for the caret 
            If Not SetCaretPos(width, point) Then Throw New Win32Exception
        End Set
    End Property


    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Dim mFixedRescueCardId As String
        Dim uPartRescueCardIdUA As String
        Dim uPartRescueCardIdMFR As String
        Dim uPartRescueCardIdCS As String


        ' Determine caret position and selectedText of current textbox
        Dim uCaretPos As Integer = CaretPosition

        Select Case keyData
            Case Keys.Control Or Keys.Left
                ' Ctrl+Left goes to the start of the current or previous group: caret 0-3 goes to
                ' 0, 4-7 goes to 3, otherwise 7.
                If uCaretPos < 4 Then
                    textRescueCardIdSetCaretPos(0)
                ElseIf uCaretPos < 8 Then
                    textRescueCardIdSetCaretPos(3)
                Else
                    textRescueCardIdSetCaretPos(7)
                End If
                Return True
            Case Keys.Control Or Keys.Right
                ' Ctrl+Right goes from 0-1 to 3 and from 2-7 to 7. From 8 onward the caret stays.
                ' The key is swallowed either way.
                If uCaretPos < 2 Then
                    textRescueCardIdSetCaretPos(3)
                ElseIf uCaretPos < 8 Then
                    textRescueCardIdSetCaretPos(7)
                End If
                Return True
            Case (Keys.Enter)

                ' Enter rewrites each group as an integer, left-padded with zeros. For example, "
                ' 1-23 -  45" becomes "01-023-0045". Integer.Parse throws on non-digit text.
                uPartRescueCardIdUA = textRescueCardIdGetTextPart(0, 2).Trim.PadLeft(2, "0"c)
                uPartRescueCardIdMFR = textRescueCardIdGetTextPart(3, 3).Trim.PadLeft(3, "0"c)
                uPartRescueCardIdCS = textRescueCardIdGetTextPart(7, 4).Trim.PadLeft(4, "0"c)

                mFixedRescueCardId = uPartRescueCardIdUA & "-" & uPartRescueCardIdMFR & "-" & uPartRescueCardIdCS

                Text = mFixedRescueCardId

                Return MyBase.ProcessCmdKey(msg, keyData)

            Case Else
                ' Begin: Only accept numeric values in section
                If (keyData > 47 And keyData < 58) Or (keyData > 95 And keyData < 106) Then
                    ' Digits at position 11 or later are swallowed, which keeps the ID at 11
                    ' characters.
                    If uCaretPos < 11 Then
                        Me.SelectionStart = uCaretPos
                        Me.SelectionLength = 1
                        ' The digit goes into the mask through its text, as Mono's MaskedTextBox
                        ' drops what is written to SelectedText.
                        Dim lProvider As MaskedTextProvider = Me.MaskedTextProvider
                        lProvider.Replace(Strings.Right(keyData.ToString, 1), uCaretPos)
                        Me.Text = lProvider.ToString(True, True)
                        ' Positions 1 and 5 are followed by a separator, so the next input moves
                        ' to 3 or 7 instead of 2 or 6.
                        If uCaretPos = 1 Or uCaretPos = 5 Then
                            CaretPosition = uCaretPos + 3
                            Me.SelectionStart = uCaretPos + 2
                        Else
                            CaretPosition = uCaretPos + 2
                            Me.SelectionStart = uCaretPos + 1
                        End If
                        Me.SelectionLength = 0
                    End If
                    Return True
                Else
                    Return MyBase.ProcessCmdKey(msg, keyData)
                End If
        End Select

    End Function

    ''' <summary>
    ''' Blank text counts as 0. Afterwards the selection is empty and the caret is back at 0.
    ''' </summary>
    Private Function textRescueCardIdGetTextPart(ByVal uStartPos As Integer, ByVal uLength As Integer) As String
        CaretPosition = uStartPos
        SelectionStart = uStartPos
        SelectionLength = uLength
        ' Mono gives blanks as prompt characters, Windows as spaces.
        Dim uText As String = SelectedText.Replace(PromptChar, " "c).Trim
        If uText = "" Then
            uText = "0"
        End If
        uText = Integer.Parse(uText).ToString
        CaretPosition = 0
        SelectionLength = 0
        Return uText
    End Function

    Private Sub textRescueCardIdSetCaretPos(ByVal uCaretPos As Integer)
        CaretPosition = uCaretPos
        SelectionStart = uCaretPos
        SelectionLength = 0
    End Sub

    Private Sub textRescueCardId_Enter(ByVal uCaretPos As Integer)
        CaretPosition = uCaretPos
        SelectionStart = uCaretPos
        SelectionLength = 0
    End Sub


    Private Structure POINTAPI
        Public x As Integer : Public y As Integer
    End Structure

    Private Structure RECT
        Public Left, Top, Right, Bottom As Integer
    End Structure

End Class
