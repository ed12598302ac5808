Friend Class frmFinish
	Inherits System.Windows.Forms.Form
	
    Private Sub btFinish_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btFinish.Click
        Close()
	End Sub
	
    Private Sub frmFinish_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The progress window is hidden so only this summary stays on screen.
        My.Forms.frmProgress.Hide()
        ' Any status other than "SUCCESS" replaces the version lines with the error notice; this form
        ' is shown again for the next update, so a success shows them again.
        If objDBVar.APPLICATION_STATUS = "SUCCESS" Then
            lblVersion.Text = objDBVar.FinalVersion
            lblVersion.Visible = True
            lblComment.Visible = True
            lblComment3.Visible = True
            lblError.Visible = False
        Else
            lblVersion.Visible = False
            lblComment.Visible = False
            lblComment3.Visible = False
            lblError.Visible = True

        End If
    End Sub
End Class
