' Shows a prompt whose check box persists its state to a settings XML file on every change. Yes
' closes the prompt and sets bRunningApplication on MDIParent_Renamed. No closes that parent and
' ends the process. Resizing fits the form width to its picture and label and places the two
' buttons around the centre.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmVersionCheck
	Inherits System.Windows.Forms.Form
    Dim strAppFolder As String = System.Environment.CurrentDirectory.ToString
    ''' <summary>
    ''' The path is resolved from the current working directory at form creation, not from the
    ''' executable's folder.
    ''' </summary>
    Dim strFile As String = strAppFolder & "/Setting/MSSettingsDetail.xml"

	Private Sub CheckBox_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckBox.CheckStateChanged
        Dim node_child As Xml.XmlNode
        Dim node_dtl As Xml.XmlNodeList
        Dim node As Xml.XmlNode
        Dim nodes As Xml.XmlNodeList
        Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument
        xmlDoc.Load(strFile)

        ' Only direct children of a NORDAZA_SETTINGS root are searched; if none match, the
        ' file is saved unchanged.
        nodes = xmlDoc.SelectNodes("NORDAZA_SETTINGS")
        For Each node In nodes
            node_dtl = node.ChildNodes
            For Each node_child In node_dtl
                If node_child.Name.Equals("SHOWDIALOG") Then
                    ' The CheckState enum is stored as its integer text: 0 unchecked, 1 checked, 2
                    ' indeterminate.
                    node_child.InnerText = CStr(CInt(CheckBox.CheckState))
                End If
            Next
        Next

        xmlDoc.Save(strFile)

        xmlDoc = Nothing
        nodes = Nothing
        node_dtl = Nothing
        node = Nothing
        node_child = Nothing
    End Sub

    Public Sub Command_No_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command_No.Click
        Dim bResult As Boolean = False

        MDIParent_Renamed.Close()
        End
    End Sub

	Private Sub Command_Yes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command_Yes.Click
		Me.Close()
		MDIParent_Renamed.bRunningApplication = True
	End Sub

    Private Sub Label4_Click()

    End Sub

    Private Sub frmVersionCheck_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' Widths are summed in twips plus a 500-twip margin. For example, 1500 + 3000 + 500 gives
        ' 5000 twips.
        Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Picture1.Width) + VB6.PixelsToTwipsX(Me.Label1.Width) + 500)
        ' Yes ends 150 twips left of the centre and No starts 150 twips right of it, leaving a
        ' 300-twip gap.
        Me.Command_Yes.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - VB6.PixelsToTwipsX(Me.Command_Yes.Width) - 150)
        Me.Command_No.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 + 150)
    End Sub

    Private Sub frmVersionCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
