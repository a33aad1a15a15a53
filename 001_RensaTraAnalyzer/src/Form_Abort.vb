''' <summary>
''' Dialog offering four choices about a running job. Each button only sets DialogResult, which
''' closes a modally shown form, so the caller learns the choice from the returned value.
''' </summary>
Public Class Form_Abort

    Private Sub Button_FinishJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_FinishJob.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub Button_Abort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Abort.Click
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button_Pause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Pause.Click
        ' Pause is reported as Retry, so callers must read Retry as a pause request, not a retry.
        Me.DialogResult = Windows.Forms.DialogResult.Retry
    End Sub
End Class
