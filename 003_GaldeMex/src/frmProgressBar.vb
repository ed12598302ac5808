' Stores an exported file's path, set by the caller, and shows it in a label; its buttons open
' that file or its folder through the shell and then close the form, so setFileName must be called
' first.
Option Strict Off
Option Explicit On
Partial Friend Class frmProgressBar
	Inherits System.Windows.Forms.Form
	
	Private strFileName As String
	Private strFileLocation As String
	
	Public Sub setFileName(ByRef fileName As String)
		strFileName = fileName
	End Sub
	Public Sub setFileLocation(ByRef fileLocation As String)
		strFileLocation = fileLocation
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		' Open the file and exit the form
		ShellExecute(0, "Open", strFileName, "", "", 1)
		Me.Close()
	End Sub
	
	Private Sub cmdOpenFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenFolder.Click
        ' Open the folder of the exported file and exit the form
        ShellExecute(0, "Open", IO.Path.GetDirectoryName(strFileName), "", "", 1)
		Me.Close()
	End Sub

	Public Sub displayFullFileName()
		' Call after setFileName so the label shows the same path that the buttons open.
		lblExportLocation.Text = getShortURL(strFileName, 35)
	End Sub

    Private Sub frmProgressBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
