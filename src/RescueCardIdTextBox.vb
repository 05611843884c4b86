' A masked text box for an id made of three digit groups: two characters at index 0, three at
' index 3 and four at index 7, with separators between them. CaretPosition reads and places the
' drawn caret through Win32 edit-control messages rather than through the selection. ProcessCmdKey
' relies on it to jump between groups on Ctrl+Left and Ctrl+Right, to write each typed digit into
' the mask and step over the separators, and, on Enter, to rebuild the text with every group
' zero-padded. textRescueCardIdGetTextPart reads a group by selecting it, then resets the caret
' and the selection.
Option Explicit On
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Friend Class RescueCardIdTextBox
    Inherits MaskedTextBox

    ' Messages
    Private Const EM_POSFROMCHAR As Integer = &HD6
    ''' <summary>
    ''' The getter maps a client point to a character index with this message, and the setter maps a
    ''' character index back to a point with EM_POSFROMCHAR.
    ''' </summary>
    Private Const EM_CHARFROMPOS As Integer = &HD7
    ''' <summary>
    ''' With this flag DrawText only measures the text into the rectangle and draws nothing.
    ''' </summary>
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
            ' The caret point is packed with x in the low word and y in the high word of lParam,
            ' and the character index is read from the low word of the reply; a failing
            ' GetCaretPos raises a Win32Exception carrying the last error.
            Dim point As POINTAPI

            ' Get the screen position of the caret in the textbox.
            If Not GetCaretPos(point) Then
                Throw New Win32Exception
            End If

            ' Get the caret index based upon the coordinates. 
            Return WordConverter.LoWord(SendMessage(Handle, EM_CHARFROMPOS, IntPtr.Zero, New IntPtr(WordConverter.MakeLong(point.x, point.y))).ToInt32)
        End Get
        Set(ByVal value As Integer)
            ' x stays 0 unless the requested index is at or past the end of the text, where it
            ' becomes the width of the last character, so the caret is drawn after that character.
            Dim x As Integer
            Dim y, lPosition As Integer

            ' Use this if you go past the text length. It's not 100% reliable though. (Because of Calibri and its weird sized characters)
            If value >= TextLength Then
                ' Set the value you want
                value = TextLength - 1

                ' The control's font is selected into a device context so that DrawText measures
                ' the last character in the font the box actually uses.
                Dim lGraphics As Graphics = Me.CreateGraphics()
                Dim lhDC As IntPtr = lGraphics.GetHdc()
                Dim lhFont As IntPtr = Me.Font.ToHfont()
                Dim lhOldFont As IntPtr = SelectObject(lhDC, lhFont)
                Dim lRct As New RECT
                ' Right and Bottom are set to their maximum so the rectangle never clips, and
                ' DT_CALCRECT shrinks Right to the text width measured from Left 0.
                lRct.Right = Int32.MaxValue
                lRct.Bottom = Int32.MaxValue

                If DrawText(lhDC, Strings.Right(Me.Text, 1), 1, lRct, DT_CALCRECT) = 0 Then Throw New Win32Exception
                ' Example: if the last character starts at x 80 and measures 7 pixels, the caret
                ' is set at 87.
                x = lRct.Right

                ' The previous font is restored before the device context is released, and the
                ' font handle made by ToHfont is deleted.
                SelectObject(lhDC, lhOldFont)
                DeleteObject(lhFont)
                lGraphics.ReleaseHdc(lhDC)
                lGraphics.Dispose()
            End If

            ' Get the secondary character x coordinate.
            lPosition = SendMessage(Handle, EM_POSFROMCHAR, New IntPtr(value), IntPtr.Zero).ToInt32

            ' Get the primary caret screen x coordinate.
            x += WordConverter.LoWord(lPosition)

            ' Get the caret screen height coordinate.
            y = WordConverter.HiWord(lPosition)

            ' Adjust the screen Y-coordinate according to the border style.
            Select Case BorderStyle
                ' Border styles other than these two leave y exactly as EM_POSFROMCHAR returned
                ' it.
                Case System.Windows.Forms.BorderStyle.Fixed3D
                    y += 1

                Case System.Windows.Forms.BorderStyle.FixedSingle
                    y += 2
            End Select

            ' Set the screen coordinates for the caret 
            If Not SetCaretPos(x, y) Then Throw New Win32Exception
        End Set
    End Property


    ''' <summary>
    ''' Every command key passes through here, and the caret is read first, so a failing GetCaretPos
    ''' throws before any key is handled.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Dim lPartRescueCardIdUA As String
        Dim lPartRescueCardIdMFR As String
        Dim lPartRescueCardIdCS As String


        ' Determine caret position and selectedText of current textbox
        Dim lCaretPos As Integer = CaretPosition

        Select Case keyData
            ' Traced: a caret below 4 jumps to 0, 4 to 7 jumps to 3, and 8 or more jumps to 7, so
            ' from 5 the caret goes to 3 and from 3 it goes to 0.
            Case Keys.Control Or Keys.Left
                If lCaretPos < 4 Then
                    textRescueCardIdSetCaretPos(0)
                ElseIf lCaretPos < 8 Then
                    textRescueCardIdSetCaretPos(3)
                Else
                    textRescueCardIdSetCaretPos(7)
                End If
                Return True
            ' Traced: a caret below 2 jumps to 3 and 2 to 7 jumps to 7; from 8 onwards it stays
            ' put, but the key is still consumed.
            Case Keys.Control Or Keys.Right
                If lCaretPos < 2 Then
                    textRescueCardIdSetCaretPos(3)
                ElseIf lCaretPos < 8 Then
                    textRescueCardIdSetCaretPos(7)
                End If
                Return True
            Case (Keys.Enter)

                ' Each group is parsed to an integer and padded back to its width, so " 5" becomes
                ' "05" and an empty group becomes "00".
                lPartRescueCardIdUA = textRescueCardIdGetTextPart(0, 2).Trim.PadLeft(2, "0"c)
                lPartRescueCardIdMFR = textRescueCardIdGetTextPart(3, 3).Trim.PadLeft(3, "0"c)
                lPartRescueCardIdCS = textRescueCardIdGetTextPart(7, 4).Trim.PadLeft(4, "0"c)

                Text = lPartRescueCardIdUA & "-" & lPartRescueCardIdMFR & "-" & lPartRescueCardIdCS

                ' Once the text is rewritten, Enter is still passed on to the base handling.
                Return MyBase.ProcessCmdKey(msg, keyData)

            Case Else
                ' Begin: Only accept numeric values in section
                If (keyData >= Keys.D0 And keyData <= Keys.D9) Or (keyData >= Keys.NumPad0 And keyData <= Keys.NumPad9) Then
                    ' From index 11 onwards the caret is past the last group, so the digit is
                    ' swallowed with no change.
                    If lCaretPos < 11 Then
                        Me.SelectionStart = lCaretPos
                        Me.SelectionLength = 1
                        ' The digit goes into the mask through its text, as Mono's MaskedTextBox
                        ' drops what is written to SelectedText.
                        Dim lProvider As MaskedTextProvider = Me.MaskedTextProvider
                        ' The digit is the last character of the key name, so both D7 and NumPad7
                        ' give "7", and it overwrites the place at the caret.
                        lProvider.Replace(Strings.Right(keyData.ToString, 1), lCaretPos)
                        ' Prompts and literals are both included, so the text keeps the full mask
                        ' layout.
                        Me.Text = lProvider.ToString(True, True)
                        ' After index 1 or 5 the next place lies beyond a separator, so both caret
                        ' and selection move one step further than after other indices.
                        If lCaretPos = 1 Or lCaretPos = 5 Then
                            CaretPosition = lCaretPos + 3
                            Me.SelectionStart = lCaretPos + 2
                        Else
                            CaretPosition = lCaretPos + 2
                            Me.SelectionStart = lCaretPos + 1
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
    ''' The group's text is parsed as an integer, so leading zeros drop ("007" gives "7") and an
    ''' empty group gives "0"; a group that is not numeric makes Integer.Parse throw. The method
    ''' leaves the caret at 0 with nothing selected.
    ''' </summary>
    Private Function textRescueCardIdGetTextPart(ByVal uStartPos As Integer, ByVal uLength As Integer) As String
        CaretPosition = uStartPos
        SelectionStart = uStartPos
        SelectionLength = uLength
        ' Mono gives blanks as prompt characters, Windows as spaces.
        Dim lText As String = SelectedText.Replace(PromptChar, " "c).Trim
        If lText = "" Then
            lText = "0"
        End If
        lText = Integer.Parse(lText).ToString
        CaretPosition = 0
        SelectionLength = 0
        Return lText
    End Function

    ''' <summary>
    ''' Moves the drawn caret and the selection start to one index with nothing selected; the
    ''' Ctrl+arrow jumps use it.
    ''' </summary>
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


    ''' <summary>
    ''' Same layout as the Win32 POINT structure, which GetCaretPos fills.
    ''' </summary>
    Private Structure POINTAPI
        Public x As Integer : Public y As Integer
    End Structure

    ''' <summary>
    ''' Same field order as the Win32 RECT structure, which DrawText reads and updates.
    ''' </summary>
    Private Structure RECT
        Public Left, Top, Right, Bottom As Integer
    End Structure

End Class
