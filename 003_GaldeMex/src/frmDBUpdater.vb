' Lets the user choose an .mse export file, prefilled from the command line, and apply it to the
' database. On Next, the file is copied to objDBVar.DownloadMSEPath, this form hides, and
' frmProgress runs modally. When that run reports SUCCESS, the final version is saved as the
' database version setting.
Option Strict Off
Option Explicit On
Friend Class frmDBUpdater
	
	Private Sub btBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btBrowse.Click
	Dim sFile As String
	Dim ResultCode As Object
		On Error GoTo ErrHandler
		' Only .mse files are offered, and a non-OK dialog result leaves txtFile unchanged.
		CommonDialog1Open.Filter = "NordaZa Export File (*.mse)|*.mse"
		If CommonDialog1Open.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
		sFile = CommonDialog1Open.FileName
		txtFile.Text = sFile
		
		Exit Sub
ErrHandler: 
		'User pressed the Cancel button
		If Err.Number = 32755 Then
			ResultCode = True
			Exit Sub
		End If
		
	End Sub
	
	Private Sub btCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btCancel.Click
	Dim ResultCode As Object
		ResultCode = True
		Me.Close()
	End Sub
	
	Private Sub btNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btNext.Click
	Dim sItem As String
	
		If objFileSystem.FileExists(txtFile.Text) Then
            ' The third argument True lets the copy overwrite an earlier file at the download
            ' path.
            objFileSystem.CopyFile(txtFile.Text, objDBVar.DownloadMSEPath, True)
            With objDBVar
                ' The progress window opens where this form stood, since this form is hidden next.
                frmProgress.Left = Me.Left
                frmProgress.Top = Me.Top
                Me.Hide()
                ' ShowDialog blocks until the progress window closes, so the database version is
                ' saved only after that, and only for a package that was installed: a refused one
                ' leaves the database at its version.
                frmProgress.ShowDialog()
                sItem = "DATABASEVERSION"
                If .APPLICATION_STATUS = "SUCCESS" Then Call setMSSetting(sItem, .FinalVersion)
            End With
        ElseIf txtFile.Text = "" Then
            MsgBox("    Please Specify a valid file.    ")
		Else
			MsgBox("The specified mse file '" & txtFile.Text & "' does not exist. Please specify a valid file.", MsgBoxStyle.Information)
		End If
		
	End Sub
	
    Private Sub frmDBUpdater_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Quotes are stripped so that a quoted command-line path can pass the FileExists check in
        ' btNext_Click.
        txtFile.Text = Replace(Command(), """", "")
        objUpdateDBclass.setupApplication()
    End Sub
End Class
