' Renames the current axis: the form opens with currAxisName in the text box, and OK validates the
' edited name before applying it. An accepted name is written through both XML handlers, and the
' axis's .msz file in the temp folder is renamed to match. The page then returns to the multi-axis
' view. Cancel closes without changes.
Imports System.IO

Public Class frmGetAxisName

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strAxisValue As String
        Dim strTempDir As String
        Dim objVarValue As Object
        Dim intCount As Integer

        Dim selCancelOK As MsgBoxResult
        Dim selOKcancel As MsgBoxResult

        strTempDir = Path.GetTempPath()

        ' Only outer spaces are removed, so "  Axis 1 " becomes "Axis 1", and that is the name
        ' stored and used for the file.
        strAxisValue = RTrim(TextBox1.Text)
        strAxisValue = LTrim(strAxisValue)

        If Trim(TextBox1.Text) = "" Then
            selCancelOK = MsgBox("Please enter a valid Axis name. ", MsgBoxStyle.Exclamation, strReleaseID)
        ElseIf strAxisValue.IndexOf("\") <> -1 Or strAxisValue.IndexOf("/") <> -1 Or strAxisValue.IndexOf(":") <> -1 _
                Or strAxisValue.IndexOf("*") <> -1 Or strAxisValue.IndexOf("?") <> -1 Or strAxisValue.IndexOf("<") <> -1 _
                Or strAxisValue.IndexOf(">") <> -1 Or strAxisValue.IndexOf("|") <> -1 Or strAxisValue.IndexOf("""") <> -1 Then
            selCancelOK = MsgBox("The axis name cannot contain any of the following characters  \ / : * ? "" < > |", MsgBoxStyle.Exclamation, strReleaseID)
        Else
            ' The match ignores case, so "AXIS1" clashes with an existing "axis1".
            For intCount = 0 To objProjectHandler.strAxisNamesArr.Count - 1
                objVarValue = LCase(objProjectHandler.strAxisNamesArr.Item(intCount))
                If objVarValue = LCase(strAxisValue) Then
                    selOKcancel = MsgBox("  This Axis name already exists. ", , strReleaseID)
                    Exit Sub
                End If
            Next intCount

            objProjectHandler.UpdateAxisNameInXML(currAxisName, strAxisValue)
            objPowSizingHandler.UpdateAxisNameInXMLPS(currAxisName, strAxisValue)

            Dim SourceFile As New System.IO.FileInfo(strTempDir & currAxisName & ".msz")
            ' A file already using the new name is deleted first, because FileInfo.MoveTo throws
            ' when the destination exists.
            If System.IO.File.Exists(strTempDir & strAxisValue & ".msz") Then
                Kill(strTempDir & strAxisValue & ".msz")
            End If
            SourceFile.MoveTo(strTempDir & strAxisValue & ".msz")

            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiAxisPage.htm")
            strHtmlName = "MULTIAXISPAGE.HTM"

            Me.Close()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub frmGetAxisName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = currAxisName
    End Sub
End Class
