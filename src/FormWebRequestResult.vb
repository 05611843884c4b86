' Shows the outcome of a web request in a dialog. The constructor stores a response status and a
' title, and the Load handler copies the top-level status into the labels and turns each detail
' entry into one line of text in the list. The list is owner-drawn with variable row heights:
' MeasureItem sizes each entry by wrapping its text to the list width, and DrawItem paints it in
' highlight or window colours. Ctrl+C copies the selected entries to the clipboard, and the OK
' button closes the form.
Option Explicit On
Option Strict On

Public Class FormWebRequestResult
    Private mResponseStatus As responseStatusType
    Private mTitle As String

    ''' <summary>
    ''' Turns one statusType into display text; the list keeps only the toString result, not this
    ''' object.
    ''' </summary>
    Private Class MessageDetail
        Private _severityCode As String
        Private _severityText As String
        Private _messageCode As String
        Private _message As String

        Public Sub New(ByVal uStatusDetail As statusType)

            _severityCode = CStr(uStatusDetail.severityCode)
            _severityText = uStatusDetail.severityText
            _messageCode = CStr(uStatusDetail.messageCode)
            _message = uStatusDetail.Value
            Debug.Print("")
        End Sub

        Public Overrides Function toString() As String
            ' Example: severity text "Error", message code 42 and message "Timeout" give "Error
            ' 42: ", then a line break, then "Timeout" followed by another line break.
            Return _severityText & " " & _messageCode & ": " & vbCrLf & _message & vbCrLf
        End Function
    End Class

    Public Sub New(ByRef uResponseStatus As responseStatusType, ByRef uTitle As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        StatusDetailList.DrawMode = DrawMode.OwnerDrawVariable
        ' Only the references are kept here; the controls are filled on Load, so they show the
        ' status as it is when the form loads.
        mResponseStatus = uResponseStatus
        mTitle = uTitle
    End Sub


    Private Sub FormWebRequestResult_Load() Handles Me.Load
        Me.Text = mTitle
        severityText.Text = mResponseStatus.status.severityText
        messageCode.Text = CStr(mResponseStatus.status.messageCode)
        message.Text = mResponseStatus.status.Value

        Dim i As Integer
        ' statusDetail must not be Nothing, or reading Length throws; an empty array adds no
        ' entries.
        For i = 0 To mResponseStatus.statusDetail.Length - 1
            StatusDetailList.Items.Add(New FormWebRequestResult.MessageDetail(mResponseStatus.statusDetail(i)).toString)
        Next
    End Sub

    Private Sub StatusDetailList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles StatusDetailList.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.C Then
            Dim lText = New System.Text.StringBuilder()

            For Each item In StatusDetailList.SelectedItems
                ' Each item is the string built in Load, so the copied text matches what the list
                ' shows, with a line break appended after each entry.
                lText.AppendLine(item.ToString())
            Next

            ' With nothing selected the clipboard is not touched and keeps its previous content.
            If lText.Length > 0 Then
                Clipboard.SetText(lText.ToString())
            End If
        End If
    End Sub

    Private Sub StatusDetailList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles StatusDetailList.DrawItem
        Try
            ' An invalid Index (for example -1) makes the Items lookup throw, and the Catch only
            ' logs it, so nothing is drawn for that call.
            If (e.State And DrawItemState.Selected) <> 0 Then
                e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
                ' The text is drawn into the whole item rectangle, so it wraps at the same width
                ' MeasureItem used.
                e.Graphics.DrawString(CStr(StatusDetailList.Items(e.Index)), Font, SystemBrushes.HighlightText, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            Else
                e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
                e.Graphics.DrawString(CStr(StatusDetailList.Items(e.Index)), Font, SystemBrushes.ControlText, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            End If
        Catch ex As Exception
            Debug.WriteLine("Index:  " & e.Index & "   " & ex.Message)
        End Try
    End Sub

    Private Sub StatusDetailList_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles StatusDetailList.MeasureItem
        ' The row height is the height of the text wrapped at the list's width at the moment of
        ' measuring, so multi-line messages get taller rows.
        e.ItemHeight = CInt(e.Graphics.MeasureString(CStr(StatusDetailList.Items.Item(e.Index)), Font, StatusDetailList.Width).Height)
    End Sub

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOK.Click
        Me.Close()
    End Sub

End Class
