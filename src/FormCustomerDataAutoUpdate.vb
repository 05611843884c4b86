''' <summary>
''' Asks whether to update customer data. OK runs the main form's update and clears the pending
''' flag. Cancel stores "True" there and shows the main form.
''' </summary>
Public Class FormCustomerDataAutoUpdate

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        BradalinMainForm.DoUpdateProcess()
        appStart.AppMgr.DatCustomerDataUpdate = Nothing

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
        appStart.AppMgr.DatCustomerDataUpdate = CStr(True)
        BradalinMainForm.Show()
    End Sub
End Class
