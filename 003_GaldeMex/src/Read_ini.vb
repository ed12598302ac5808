' Reads and writes INI values through the kernel32 ANSI profile functions, and keeps a
' most-recent-first project list in SystemSizingMRU.xml using the MSXML DOM. AddMRUItem builds an
' MRU entry from the project path, the global strProjName and the axis names in
' objProjectHandler.strAxisNamesArr. It pairs each axis with a LOAD value that ReadMultiAxisXML
' collects from MultiAxisDetail.xml. DeleteMRUItem drops entries for a path, then refreshes the
' file menu and sends the shared browser to the home page. Both load and save the same file under
' PRESENTATIONPATH.
Option Strict Off
Option Explicit On 

Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.io

Module Read_ini
	''' <summary>
	''' The Alias names bind to the ANSI entry points, so strings are passed as single-byte text.
	''' </summary>
	Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

	Sub writeINI(ByRef Section As String, ByRef Item As String, ByRef PassedValue As String, ByRef FileName As String)

		Dim Status As Short
		Dim lgth As Integer
		Dim Def As String

		Dim InitValue As String

		InitValue = Space(150)
		Status = 150
		Def = Space(150)
		' WritePrivateProfileString returns zero on failure; the program then shows a message and
		' End terminates the whole application.
		lgth = WritePrivateProfileString(Section, Item, PassedValue, FileName)
		If lgth = 0 Then
			MsgBox("Initialization Error. Please run Setup again", 0 + 0)
			End
		End If
	End Sub

    Public Sub AddMRUItem(ByRef SizingFilePath As String)
        Dim objXMLDoc As New MSXML2.DOMDocument30
        Dim objRoot As MSXML2.IXMLDOMElement
        Dim objMRU As MSXML2.IXMLDOMElement
        Dim objProjName As MSXML2.IXMLDOMElement
        Dim objChildProj As MSXML2.IXMLDOMElement
        Dim strAxisComponent As String
        Dim ItemExists As Boolean
        Dim intMRUCount As Integer
        Dim AxisName As String
        Dim colMultiSheetValuesChild As New ArrayList
        Dim i As Integer
        Dim blnItemExists As Boolean
        Dim ChildIndex As Integer
        Dim LastIndexPosition As Integer

        ' The axis count sets both the AxisCount attribute and how many AxisComponent children the
        ' new entry gets.
        intMRUCount = objProjectHandler.strAxisNamesArr.Count

        'XML document which will hold the XML data
        objXMLDoc.async = False
        objXMLDoc.validateOnParse = False
        ' The load blocks until parsing ends because async is False; its result is kept but not
        ' tested.
        ItemExists = objXMLDoc.load(PRESENTATIONPATH & "\SystemSizing\JS\SystemSizingMRU.xml")

        'Pointer to the root element in the XML document
        objRoot = objXMLDoc.documentElement

        ' Cheap text pre-check before walking the nodes. The path's ampersands are escaped because
        ' the saved XML stores them as &amp;.
        If InStr(1, objXMLDoc.xml, Replace(SizingFilePath, "&", "&amp;"), vbBinaryCompare) Then
            ' Finds the existing MRU element whose ProjName Location matches the path exactly and
            ' case-sensitively. Once one is remembered, the next non-matching ProjName ends the
            ' inner scan.
            For Each objMRU In objRoot.childNodes
                For Each objProjName In objMRU.childNodes
                    If objProjName.tagName = "ProjName" Then
                        blnItemExists = ((objProjName.getAttribute("Location")).ToString = SizingFilePath)
                        If blnItemExists = True Then
                            objChildProj = objMRU
                            Exit For
                        ElseIf Not objChildProj Is Nothing Then
                            Exit For
                        End If

                    End If
                Next
            Next


        End If

        'Create First MRU and Project Name
        objMRU = objXMLDoc.createElement("MRU")
        objProjName = objXMLDoc.createElement("ProjName")
        objProjName.setAttribute("AxisCount", intMRUCount)
        objProjName.setAttribute("Location", SizingFilePath)
        If strProjName = "" Then
            ' The project name is derived only when none is set. For "C:\Jobs\Pump.mpj", Left
            ' gives "C:\Jobs\Pump" (length 12) and LastIndexOf("\") is 7, so LastIndexPosition is
            ' 5 and Right takes 4 characters, giving "Pump". The path must contain ".mpj", or Left
            ' receives a negative length.
            strProjName = Left(SizingFilePath, InStr(1, SizingFilePath, ".mpj", vbTextCompare) - 1)
            LastIndexPosition = strProjName.Length - (strProjName.LastIndexOf("\"))
            strProjName = Right(strProjName, LastIndexPosition - 1) 'Extract proj. name from string
        End If
        objProjName.appendChild(objXMLDoc.createTextNode(strProjName))
        objMRU.appendChild(objProjName)

        'Create Child elements for number of Axis
        colMultiSheetValuesChild = ReadMultiAxisXML()

        For ChildIndex = 0 To intMRUCount - 1
            AxisName = System.IO.Path.GetTempPath() & objProjectHandler.strAxisNamesArr(ChildIndex) & ".msz"
            objProjName = objXMLDoc.createElement("AxisComponent")
            ' Uses the LOAD values by position, so MultiAxisDetail.xml must supply at least as
            ' many LOAD elements as there are axis names.
            strAxisComponent = colMultiSheetValuesChild.Item(ChildIndex)
            objProjName.appendChild(objXMLDoc.createTextNode(strAxisComponent))
            objMRU.appendChild(objProjName)
        Next

        'Append MRU Item to XML document
        If objRoot.hasChildNodes Then
            ' The new entry goes first, so the list stays most-recent-first. The old entry for the
            ' same path is removed after the insert.
            objRoot.insertBefore(objMRU, objRoot.firstChild)

            If Not objChildProj Is Nothing Then
                objRoot.removeChild(objChildProj)
            End If
            ' Removing one node caps the list at three when it held at most three before. For
            ' example, three entries plus a new path give four, and the oldest is dropped. If the
            ' path was already listed, its removal brings the count back to three and nothing is
            ' trimmed.
            If objRoot.childNodes.length > 3 Then
                objRoot.removeChild(objRoot.lastChild)
            End If
        Else
            objRoot.appendChild(objMRU)
        End If
        'Save XML document 
        objXMLDoc.Save(PRESENTATIONPATH & "\SystemSizing\js\SystemSizingMRU.xml")
        objXMLDoc = Nothing
        objRoot = Nothing
        objMRU = Nothing
        objProjName = Nothing
        objChildProj = Nothing

    End Sub
    ''' <summary>
    ''' Collects the text of every LOAD element two levels below the root, in document order, and
    ''' returns an empty list when there are none.
    ''' </summary>
    Public Function ReadMultiAxisXML() As ArrayList

        Dim objXMLDoc As New MSXML2.DOMDocument30
        Dim objRoot As MSXML2.IXMLDOMElement
        Dim objChild As MSXML2.IXMLDOMElement
        Dim StorageChild As MSXML2.IXMLDOMElement
        Dim ItemExists As Boolean
        Dim colMultiSheetValuesChild As New ArrayList

        objXMLDoc.async = False
        objXMLDoc.validateOnParse = False
        ItemExists = objXMLDoc.load(PRESENTATIONPATH & "\SystemSizing\JS\MultiAxisDetail.xml")

        'Pointer to the root element in the XML document
        objRoot = objXMLDoc.documentElement

        For Each StorageChild In objRoot.childNodes
            For Each objChild In StorageChild.childNodes
                If objChild.tagName = "LOAD" Then
                    colMultiSheetValuesChild.Add(objChild.text)
                End If

            Next
        Next

        Return colMultiSheetValuesChild


    End Function

    Sub DeleteMRUItem(ByRef SizingFilePath As String)
        Dim objXMLDoc As New MSXML2.DOMDocument30
        Dim objRoot As MSXML2.IXMLDOMElement
        Dim objMRU As MSXML2.IXMLDOMElement
        Dim objChildProj As MSXML2.IXMLDOMElement
        Dim ItemExists As Boolean
        Dim intMRUCount As Integer

        intMRUCount = objProjectHandler.strAxisNamesArr.Count

        'XML document which will hold the XML data
        objXMLDoc.async = False
        objXMLDoc.validateOnParse = False
        ItemExists = objXMLDoc.load(PRESENTATIONPATH & "\SystemSizing\JS\SystemSizingMRU.xml")

        'Pointer to the root element in the XML document
        objRoot = objXMLDoc.documentElement
        ' The escaped-text check skips the node walk when the path cannot be in the file. Matching
        ' entries are removed by exact Location comparison.
        If InStr(1, objXMLDoc.xml, Replace(SizingFilePath, "&", "&amp;"), vbBinaryCompare) Then
            For Each objMRU In objRoot.childNodes
                For Each objChildProj In objMRU.childNodes
                    If objChildProj.tagName = "ProjName" Then
                        If (objChildProj.getAttribute("Location")).ToString = SizingFilePath Then
                            objRoot.removeChild(objMRU)
                            Exit For
                        End If
                    End If
                Next
            Next


        End If
        ' The file is saved whether or not an entry was removed.
        objXMLDoc.Save(PRESENTATIONPATH & "\SystemSizing\js\SystemSizingMRU.xml")

        objXMLDoc = Nothing
        objRoot = Nothing
        objMRU = Nothing
        objChildProj = Nothing
        ' Rebuilds the file menu from the updated list, then returns the browser to the home page.
        MDIParent_Renamed.FillFileMenu()
        General.WebBrowserHandle.Navigate2("\Presentation\SystemSizing\HOME.htm")
    End Sub
    Function readINI(ByRef Section As String, ByRef Item As String, ByVal FileName As String) As String
        Dim ReadData As String
        Dim lgth As Integer

        Dim InitValue As String

        InitValue = Space(150)
        ' The 1500-space buffer receives the value. The empty default means a missing key yields
        ' an empty result.
        ReadData = Space(1500)
        lgth = GetPrivateProfileString(Section, Item, "", ReadData, 1500, FileName)
        If ReadData = "ERROR" Then
            MsgBox("Initialization Error. Please run Setup again", 0 + 0)
            End
        End If
        ' Trim strips the unused space padding, and Left drops the single character left after the
        ' value. For the value "abc", the trimmed text is "abc" plus that character, and the
        ' result is "abc". Leading spaces in a stored value are also lost.
        ReadData = Trim(ReadData)
        ReadData = Left(ReadData, Len(ReadData) - 1)
        readINI = ReadData
    End Function

End Module
