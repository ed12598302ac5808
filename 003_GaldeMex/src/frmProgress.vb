''' <summary>
''' A progress dialog that, on load, hands its two status labels to shared objects and starts a
''' timer so that the data-file processing runs only after Load returns. The tick runs the
''' processing once, writes ERROR or SUCCESS to the shared application status, and shows the finish
''' dialog modally at this form's position.
''' </summary>
Friend Class frmProgress
    Inherits System.Windows.Forms.Form

    Dim bClose As Boolean

    Dim objResult As DialogResult

	Private Sub btCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btCancel.Click
		Close()
	End Sub

	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

        ' Disabled first so processing runs only once per load.
        Timer1.Enabled = False

        'Call the UpdateDB class to process the data file
        If objUpdateDBclass.processFile() = False Then
            objDBVar.APPLICATION_STATUS = "ERROR"

            frmFinish.Left = Me.Left
            frmFinish.Top = Me.Top
            frmFinish.ShowDialog()
        Else
            objDBVar.APPLICATION_STATUS = "SUCCESS"
            frmFinish.Left = Me.Left
            frmFinish.Top = Me.Top
            frmFinish.ShowDialog()
        End If

    End Sub

    Private Sub frmProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bClose = False

        objMainStatus = lblMainStatus
        objSubStatus = lblSubStatus
        objSubStatus.Text = "Initializing.."
        objMainStatus.Text = "Initializing.."

        Timer1.Enabled = True
    End Sub

End Class
