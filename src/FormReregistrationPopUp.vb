' Shows a notice whose OK button shuts down the whole application.
Option Strict On
Option Explicit On


Public Class FormReregistrationPopUp

    Private Sub btOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOk.Click
        Application.Exit()
    End Sub
End Class
