''' <summary>
''' Settings form whose shown button handler does nothing.
''' </summary>
Public Class KbaCustomerSettingsForm

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
