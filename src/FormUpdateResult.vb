''' <summary>
''' Copies each row of the given result table into the grid, shows the failure text when the
''' download failed, and on close hides the main form in ONEXIT mode.
''' </summary>
Public Class FormUpdateResult

    Private mDataView As DataView

    Public Sub New(ByVal uUpdateResultData As DataTable, ByVal uDownloadOK As Boolean)
        Me.InitializeComponent()
        Dim i As Integer
        For i = 0 To uUpdateResultData.Rows.Count - 1
            ' Values fill grid cells in column order, so the table's columns must line up with the
            ' grid's.
            Me.updateResultGrid.Rows.Add(uUpdateResultData.Rows(i).ItemArray)
        Next
        Me.updateFailedText.Visible = uDownloadOK = False
    End Sub


    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
        ' Runs after this form closes.
        If appStart.AppMgr.AutomatedDataUpdate <> Nothing And _
            appStart.AppMgr.AutomatedDataUpdate = "ONEXIT" Then
            BradalinMainForm.Hide()
        End If
    End Sub

End Class
