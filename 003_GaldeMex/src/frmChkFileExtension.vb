''' <summary>
''' Dialog with two exits: Yes closes it, has the shared project handler build an MPJ from the MSZ
''' and clears strHtmlName, while No closes the MDI parent and ends the program.
''' </summary>
Public Class frmChkFileExtension
    Private Sub Command_Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command_Yes.Click
        Me.Close()
        Call objProjectHandler.CreateMPJFromMSZ()
        strHtmlName = Nothing
    End Sub

    Private Sub Command_No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command_No.Click
        Dim Answer As Boolean
        Answer = False
        ' End then halts the whole process at once.
        MDIParent_Renamed.Close()
        End
    End Sub

    Private Sub frmChkFileExtension_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
