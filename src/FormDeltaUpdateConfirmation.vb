Public Class FormDeltaUpdateConfirmation

    Private Sub btNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNow.Click
        appStart.AppMgr.AutomatedDataUpdate = "NOW"
        Me.Close()

    End Sub

    Private Sub btOnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOnExit.Click
        appStart.AppMgr.AutomatedDataUpdate = "ONEXIT"
        Me.Close()
    End Sub

    Private Sub labeldeltaconfirmation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labeldeltaconfirmation02.Click

    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        ' Escape also runs this, since btCancel is the form's CancelButton; it ends the whole
        ' application, not only this dialog.
        System.Windows.Forms.Application.Exit()
        ' Shown from the main window's Load, the dialog's own message loop takes the quit message
        ' of Exit under Mono; a second one ends the main window's loop as well.
        System.Windows.Forms.Application.ExitThread()
    End Sub

End Class
