Public Class FormDatCustomerCare

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any click on the text opens a new support mail.
    ''' </summary>
    Private Sub rtCustomerCare_Click(sender As Object, e As EventArgs) Handles rtCustomerCare.Click
        utility.Util.openWithDesktop("mailto:support@helpdesk.example")
    End Sub
End Class
