Imports System.Xml
Imports System.IO

Public Class ProjectHandler
    Public actualAxisNo As Integer
    Public strAxisNamesArr As New ArrayList

    ' ************************************************************************************************
    ' Procedure handleProjectOpen
    ' Purpose: handles the opening of the project (.mpj) file
    ' Return: none
    ' *************************************************************************************************
    Public Sub handleProjectOpen(ByVal fileName As String)
        ' Split the opened .mpj file content into .msz files
        Dim myTempPath As String = System.IO.Path.GetTempPath

        strAxisNamesArr.Clear()
        objPowSizingHandler.strAxisArrPS.Clear()
        ' set the actual axis no to zero
        actualAxisNo = 0
        Dim objFileStream As StreamReader

        ' creates an object of StreamReader to read the file stream
        Try
            objFileStream = File.OpenText(fileName)
        Catch e As Exception
            Dim intX As MsgBoxResult = MsgBox("        File Not Found !        ", , strReleaseID)
            Exit Sub
        End Try

        Try
            ' reads the axis names from the .mpj file and stores it in a string name array "AxisNames"
            Dim AxisNames() As String = CType(GetAxisNames(objFileStream), String())

            'Set the Load Type into the subsystempage object
            SetLoadType(fileName)

            'strProjName derived from Opened file name  in  the subsystem object
            strProjName = Microsoft.VisualBasic.Left(fileName, InStr(1, fileName, ".mpj", CompareMethod.Text) - 1)

            Dim iLen As Integer
            iLen = strProjName.Length
            strProjName = Microsoft.VisualBasic.Right(strProjName, iLen - strProjName.LastIndexOf(Path.DirectorySeparatorChar) - 1)

            objFileStream.BaseStream.Seek(0, SeekOrigin.Begin)

            'discard the buffered data of the StreamReader object
            objFileStream.DiscardBufferedData()

            ' splits .mpj frile and creates .msz files for each axis
            Dim strAxisInfo As String
            Dim objFileStreamWriter As StreamWriter
            Dim strTempAxisFileName As String
            For j As Integer = 0 To UBound(AxisNames, 1)
                strTempAxisFileName = GetAxisTempFilePath(myTempPath, AxisNames(j))
                strAxisInfo = ReadAxisDataFromMpj(AxisNames(j), objFileStream)
                objFileStreamWriter = File.CreateText(strTempAxisFileName)
                objFileStreamWriter.Write(strAxisInfo)
                objFileStreamWriter.Close()
            Next

            ' creates the MultiAxisDetail.xml file
            CreateMultiAxisDetailXML(AxisNames)

            ' creates the PowerSizing.xml file
            objPowSizingHandler.CreatePowerSizingXML(AxisNames)

        Finally
            objFileStream.Close()
        End Try

        ' display the Multi-Axis page

        Dim strfiletoopen As String

        Try
            strfiletoopen = "\Presentation\SystemSizing\MultiAxisPage.htm"
            WebBrowserHandle.Navigate2(strfiletoopen)
        Catch goof As Exception
            MsgBox(goof.Message, , strReleaseID)
            Exit Sub
        End Try

        ' Store the html Page name
        strHtmlName = "MULTIAXISPAGE.HTM"
    End Sub ' end of procedure handleProjectOpen


    ' ************************************************************************************************
    ' CreateMultiAxisDetailXML
    ' Purpose: Creates XML file for each of the axis to be displayed on the MultiAxisPage.htm
    ' Input: a string array containing the Axis Names
    ' Return: none
    ' *************************************************************************************************
    Public Sub CreateMultiAxisDetailXML(ByVal strAxisNames As Array)
        ' create a new XML document
        Dim objXMLdoc As New XmlDocument
        ' create Nodes for XML document
        Dim xmlNode, Ainfo, NodeN As XmlNode
        Dim xmlAttr As XmlAttribute

        Dim strttFile As String
        Dim strProdValue, strRedValue1, strRedValue2 As String
        Dim strDrvValue, strMotPartValue, strVoltValue As String

        'Create namespace tag
        NodeN = objXMLdoc.CreateElement("PROJECT")

        ' add name attribute to the namespace tag
        xmlAttr = objXMLdoc.CreateAttribute("NAME")

        xmlAttr.Value = strProjName
        NodeN.Attributes.Append(xmlAttr)

        xmlAttr = objXMLdoc.CreateAttribute("APPLOADTYPE")
        If bProdSetPresent = True Then
            xmlAttr.Value = "PRODUCTSET"
        Else
            xmlAttr.Value = "SIZING"
        End If

        NodeN.Attributes.Append(xmlAttr)

        ' create a Node for each axis along with its information and append it to the parent node(NodeN)
        For ctr As Integer = 0 To UBound(strAxisNames, 1)

            ' Fetch informations about the current axis from the SizingStringStore class

            strttFile = System.IO.Path.GetTempPath & CType(strAxisNames(ctr), String) & ".msz"

            SizingDataStore.ReadFromOldFile(strttFile)

            Dim strSysPage As String = SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
            Dim strResPage As String = SizingDataStore.GetSizingEntityValue("RESULTPAGE")
            xmlNode = objXMLdoc.CreateElement("AXIS")
            Ainfo = objXMLdoc.CreateElement("AXISNAME")

            xmlAttr = objXMLdoc.CreateAttribute("DISPLAY")

            If (ctr = 0) Then
                xmlAttr.Value = "block"
            Else
                xmlAttr.Value = "none"
            End If

            Ainfo.Attributes.Append(xmlAttr)
            Ainfo.InnerText = CType(strAxisNames(ctr), String)
            xmlNode.AppendChild(Ainfo)

            Ainfo = objXMLdoc.CreateElement("MOTORPART")
            Try
                strMotPartValue = objPowSizingHandler.GetResultPageParam(strResPage, "MOTORSELECTED", "DRIVESELECTED")

            Catch ex As Exception
                strMotPartValue = ""
            End Try

            Ainfo.InnerText = strMotPartValue
            xmlNode.AppendChild(Ainfo)

            Ainfo = objXMLdoc.CreateElement("DRIVE")
            Try
                strDrvValue = objPowSizingHandler.GetResultPageParam(strResPage, "DRIVESELECTED", "BUSWATT")

            Catch ex As Exception
                strDrvValue = ""
            End Try

            Ainfo.InnerText = strDrvValue
            xmlNode.AppendChild(Ainfo)

            Ainfo = objXMLdoc.CreateElement("VOLTAGE")
            Try
                strVoltValue = objPowSizingHandler.GetResultPageParam(strResPage, "VOLTAGE", "'#$@#!!#")
            Catch ex As Exception
                strVoltValue = ""
            End Try
            Ainfo.InnerText = strVoltValue
            xmlNode.AppendChild(Ainfo)

            Ainfo = objXMLdoc.CreateElement("REDUCER1")
            strRedValue1 = SizingDataStore.GetValidatePrefParam(strSysPage, "REDUCER1_TYPE", "REDUCER2_TYPE")

            Ainfo.InnerText = strRedValue1
            xmlNode.AppendChild(Ainfo)

            Ainfo = objXMLdoc.CreateElement("REDUCER2")
            strRedValue2 = SizingDataStore.GetValidatePrefParam(strSysPage, "REDUCER2_TYPE", "LOAD_TYPE")
            Ainfo.InnerText = strRedValue2
            xmlNode.AppendChild(Ainfo)

            Ainfo = objXMLdoc.CreateElement("LOAD")
            strProdValue = SizingDataStore.GetValidatePrefParam(strSysPage, "LOAD_TYPE", "PROFILE_TYPE")

            Ainfo.InnerText = strProdValue
            xmlNode.AppendChild(Ainfo)

            Ainfo = objXMLdoc.CreateElement("PROFILE")
            Dim iProfileGroupCount As Integer
            objProfilePage.setPageData(SizingDataStore.GetCompleteString)
            iProfileGroupCount = objProfilePage.m_objGroupCollection.Count
            If iProfileGroupCount > 0 Then
                Ainfo.InnerText = "TRUE"
            Else
                Ainfo.InnerText = "FALSE"
            End If
            xmlNode.AppendChild(Ainfo)

            NodeN.AppendChild(xmlNode)


            strAxisNamesArr.Add(strAxisNames(ctr))
        Next

        ' append the namespace tag with the parent node to create the XML tree
        objXMLdoc.AppendChild(NodeN)

        ' save the XML output in a XML file
        objXMLdoc.Save(SystemProperties.getMultiAxisXMLPath)

    End Sub 'End of Procedure CreateMultiAxisDetailXML


    ' ************************************************************************************************
    ' Procedure ReadAxisDataFromMpj
    ' Purpose: Extracts Information for each of the axis from the .mpj file
    ' Returns: The string containing the information for a particular axis
    ' *************************************************************************************************

    Public Function ReadAxisDataFromMpj(ByVal axisFileName As String, ByVal objRead As StreamReader) As String
        Dim strCurLine As String
        Dim strAxis As String = ""
        Dim iIndex As Integer

        'Read the .mpj file untill it ends
        While (objRead.Peek <> -1)
            ' Checking whether the reading has ended(ends by ENDAXIS keyword and the AXIS name)
            If (strCurLine = "ENDAXIS************************" & axisFileName) Then
                ' reading ended for the supplied axis, now just exit
                Exit While
            End If

            strCurLine = objRead.ReadLine

            ' Checking whether the reading has started(starts by STARTAXIS keyword and the AXIS name)
            If (strCurLine = "STARTAXIS************************AXISNAME=" & axisFileName) Then
                ' reading started for the supplied axis
                ' read the next line, which is actually the line containing data for the supplied axis
                strCurLine = objRead.ReadLine
                ' continue reading line by line, and concatenating each line with the variable "strAxis" 
                ' untill it reads the line containing ENDAXIS
                Do Until (strCurLine = "ENDAXIS************************" & axisFileName) Or strCurLine Is Nothing
                    strAxis = strAxis & vbCrLf & strCurLine
                    strCurLine = objRead.ReadLine
                Loop
            End If
        End While

        ' Check for the  VERSION keyword in the Value string collected for the particular axis
        ' Get the index of the VERSION keyword and remove the preceeding information since 
        ' the preceeding information does not contain any axis based information except for the first
        ' line in case of every .mpj file (line from the beginning uptill the multiaxis starts)
        ' The contents before the VERSION is same since it contains the header for the .mpj file

        iIndex = strAxis.IndexOf("VERSION")

        strAxis = strAxis.Substring(iIndex) & vbCrLf

        Return strAxis

    End Function ' end of Procedure ReadAxisDataFromMpj


    ' ************************************************************************************************
    ' Procedure GetAxisNames
    ' Purpose:  Returns the axis names for each of the axis in the project file
    ' Returns: The names of the axis in the project file
    ' *************************************************************************************************
    Public Function GetAxisNames(ByVal objRead As StreamReader) As Array
        Dim strCurLine, Val, tempVal2 As String
        Dim iTemp1, iTemp2, iTemp3, iTemp4, tempVal1 As Integer
        Dim objAxisArr() As String
        Dim ctr As Integer = 0

        While (objRead.Peek <> -1)
            strCurLine = objRead.ReadLine
            iTemp1 = InStr(1, strCurLine, "MULTIAXIS*********************NUMBEROFAXIS=", CompareMethod.Binary)
            If iTemp1 <> 0 Then
                iTemp2 = InStr(1, strCurLine, "=", CompareMethod.Binary)
                tempVal2 = Mid(strCurLine, iTemp2 + 1, Len(strCurLine))
                iTemp4 = CInt(tempVal2)
                actualAxisNo = iTemp4
                ReDim objAxisArr(iTemp4 - 1)
            End If
            iTemp3 = InStr(1, strCurLine, "STARTAXIS************************AXISNAME=", CompareMethod.Binary)
            If iTemp3 <> 0 Then
                tempVal1 = InStr(1, strCurLine, "=", CompareMethod.Binary)
                Val = Mid(strCurLine, tempVal1 + 1, Len(strCurLine))
                objAxisArr(ctr) = Val
                ctr = ctr + 1
            End If
        End While

        Return objAxisArr
    End Function ' end of procedure GetAxisNames


    ' ************************************************************************************************
    ' Procedure UpdateMultiAxisDetailXML
    ' Purpose: Updates the MultiAxisDetail.xml containing the information displayed int the multiAxis 
    ' page when a new axis is added or deleted or edited
    ' Return: none
    ' *************************************************************************************************
    Public Sub UpdateMultiAxisDetailXML(ByVal strMode As String, ByVal strAxisName As String, _
                                        Optional ByRef strRefAxisName As String = "")
        Dim objXMLdoc As New XmlDocument
        Dim NodeN, Axis, refAxis As XmlNode
        Dim chArray As XmlNodeList
        Dim chNodes As XmlNodeList
        Dim xmlAttr As XmlAttribute
        Dim newNode As XmlElement
        Dim iCnt As Integer
        Dim bInsert As Boolean

        Dim axisIndex As Integer = strAxisNamesArr.IndexOf(strRefAxisName)
        bInsert = False
        objXMLdoc.Load(SystemProperties.getMultiAxisXMLPath)

        'Retrieve "PROJECT" node
        NodeN = objXMLdoc.SelectSingleNode("PROJECT")
        'Find all "AXIS" nodes.
        chNodes = NodeN.ChildNodes 'nodeList
        For iCnt = 0 To chNodes.Count - 1
            chArray = chNodes(iCnt).ChildNodes
            If chArray(0).InnerText.Equals(strRefAxisName) Then
                refAxis = chNodes(iCnt)
            End If

            If chArray(0).InnerText.Equals(strAxisName) Then
                Axis = chNodes(iCnt)
            End If
        Next

        Dim strSysPage As String = SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        Dim strResPage As String = SizingDataStore.GetSizingEntityValue("RESULTPAGE")
        'Find 'Mode-> Edit' relevant node
        'Replace values of existing node.
        If strMode = "Edit" Then
            Dim subNodeArrList As XmlNodeList
            'Find axis param values and replace it with new values

            subNodeArrList = Axis.ChildNodes
            'Add Motor Values
            Try
                subNodeArrList(1).InnerText = objPowSizingHandler.GetResultPageParam(strResPage, "MOTORSELECTED", "DRIVESELECTED")
            Catch ex As Exception
                subNodeArrList(1).InnerText = ""
            End Try
            'Add Drive Values
            Try
                subNodeArrList(2).InnerText = objPowSizingHandler.GetResultPageParam(strResPage, "DRIVESELECTED", "BUSWATT")
            Catch ex As Exception
                subNodeArrList(2).InnerText = ""
            End Try
            'Add Volatge Values
            Try
                subNodeArrList(3).InnerText = objPowSizingHandler.GetResultPageParam(strResPage, "VOLTAGE", "'#$@#!!#")
            Catch ex As Exception
                subNodeArrList(3).InnerText = ""
            End Try

            subNodeArrList(4).InnerText = SizingDataStore.GetValidatePrefParam(strSysPage, "REDUCER1_TYPE", "REDUCER2_TYPE")
            subNodeArrList(5).InnerText = SizingDataStore.GetValidatePrefParam(strSysPage, "REDUCER2_TYPE", "LOAD_TYPE")

            subNodeArrList(6).InnerText = SizingDataStore.GetValidatePrefParam(strSysPage, "LOAD_TYPE", "PROFILE_TYPE")


            If objProfilePage.m_objGroupCollection.Count > 0 Then
                subNodeArrList(7).InnerText = "TRUE"
            Else
                subNodeArrList(7).InnerText = "FALSE"
            End If
        End If

        If strMode = "Add" Or strMode = "Insert" Then
            Dim newAxis As XmlNode
            newAxis = objXMLdoc.CreateElement("AXIS")

            'Add new Axis
            newNode = objXMLdoc.CreateElement("AXISNAME")
            xmlAttr = objXMLdoc.CreateAttribute("DISPLAY")
            xmlAttr.Value = "block"
            newNode.Attributes.Append(xmlAttr)
            newNode.InnerText = strAxisName
            newAxis.AppendChild(newNode)

            'Add Motor Values
            newNode = objXMLdoc.CreateElement("MOTORPART")
            newNode.InnerText = ""
            newAxis.AppendChild(newNode)

            'Add Drive Values
            newNode = objXMLdoc.CreateElement("DRIVE")
            newNode.InnerText = ""
            newAxis.AppendChild(newNode)

            'Add Volatge Values
            newNode = objXMLdoc.CreateElement("VOLTAGE")
            newNode.InnerText = ""
            newAxis.AppendChild(newNode)

            'Add Reducer 1
            newNode = objXMLdoc.CreateElement("REDUCER1")
            newNode.InnerText = "NONE"
            newAxis.AppendChild(newNode)

            'Add Reducer 2
            newNode = objXMLdoc.CreateElement("REDUCER2")
            newNode.InnerText = "NONE"
            newAxis.AppendChild(newNode)

            'Add Load
            newNode = objXMLdoc.CreateElement("LOAD")
            If bProdSetPresent <> True Then
                newNode.InnerText = SizingDataStore.GetValidatePrefParam(strSysPage, "LOAD_TYPE", "PROFILE_TYPE")
            Else
                newNode.InnerText = "ROTARYINDEXER"
            End If
            newAxis.AppendChild(newNode)

            'Add Profile
            newNode = objXMLdoc.CreateElement("PROFILE")
            newNode.InnerText = "FALSE"
            newAxis.AppendChild(newNode)

            If strAxisNamesArr.Contains(strAxisName) And strMode <> "Edit" And strMode <> "Delete" Then
                ' A new Axis is added before an existing axis, so remove the existing node and 
                ' re-insert it again.
                ' remove the existing node
                Try
                    bInsert = refAxis.HasChildNodes
                    NodeN.InsertBefore(newAxis, refAxis)
                    strAxisNamesArr.Remove(strAxisName)
                    strAxisNamesArr.Insert(strAxisNamesArr.IndexOf(strRefAxisName), strAxisName)
                Catch ex As Exception
                    NodeN.InsertBefore(newAxis, Axis)
                End Try
                NodeN.RemoveChild(Axis)
                objXMLdoc.Save(SystemProperties.getMultiAxisXMLPath)
                Exit Sub
            End If

            If strMode = "Insert" Then
                ' Insert the child node before the referenced Axis
                NodeN.InsertBefore(newAxis, refAxis)
                ' add the Axis name to the arrList
                strAxisNamesArr.Insert(axisIndex, strAxisName)
            ElseIf strMode = "Add" Then
                ' Append the child node at the end
                NodeN.AppendChild(newAxis)
                ' add the Axis name to the arrList
                strAxisNamesArr.Add(strAxisName)
            End If
        End If

        'Find 'Mode-> Delete' relevant node
        'remove the node.
        ' remove the node from the arraylist

        If strMode = "Delete" Then
            NodeN.RemoveChild(Axis)
            ' remove from the arrList
            strAxisNamesArr.Remove(strAxisName)
            ' Delete associated temp file 
            Kill(GetAxisTempFilePath(System.IO.Path.GetTempPath, strAxisName))
        End If

        objXMLdoc.Save(SystemProperties.getMultiAxisXMLPath)
    End Sub ' end of procedure UpdateMultiAxisDetailXML


    ' Builds the full path of the temporary .msz file of an axis inside the given temp folder
    Private Function GetAxisTempFilePath(ByVal tempPath As String, ByVal axisName As String) As String
        Dim baseDir As String = System.IO.Path.GetFullPath(tempPath)
        If Not baseDir.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            baseDir = baseDir & System.IO.Path.DirectorySeparatorChar
        End If
        Dim fullPath As String = System.IO.Path.GetFullPath(baseDir & axisName & ".msz")
        If Not fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Invalid axis name: " & axisName)
        End If
        Return fullPath
    End Function


    ' ************************************************************************************************
    ' Procedure SaveToProject
    ' Purpose: Saves the contents of all the .msz files into the supplied project file
    ' Returns: nothing
    ' *************************************************************************************************
    Public Sub SaveToProject(ByVal strFileName As String)
        Dim ctr As Integer
        Dim objString As String = ""
        Dim strTempAxisFileName, myTempPath, tempFileString As String
        myTempPath = System.IO.Path.GetTempPath
        objString = "MULTIAXIS*********************NUMBEROFAXIS=" & strAxisNamesArr.Count & vbCrLf & "APPLOADTYPE=" & CType(objSystemPage, quavavia.velsavan.NordaZaTemplate).getAppLoadType
        For ctr = 0 To strAxisNamesArr.Count - 1
            objString = objString + vbCrLf + vbCrLf + "STARTAXIS************************AXISNAME=" + strAxisNamesArr(ctr) + vbCrLf
            strTempAxisFileName = myTempPath + strAxisNamesArr(ctr) + ".msz"
            ' if the .msz file exists
            If File.Exists(strTempAxisFileName) = True Then
                ' read the file and store its contents in a string
                tempFileString = File.ReadAllText(strTempAxisFileName)
                objString = objString & tempFileString
                ' append the "ENDAXIS" and the axis name
                objString = objString + "ENDAXIS************************" + strAxisNamesArr(ctr)
            Else
                ' if the .msz file does not exist
                MessageBox.Show(strAxisNamesArr(ctr) + "not found !!")
                Exit Sub
            End If
        Next

        Try
            ' Save all the data in the supplied file name
            File.WriteAllText(strFileName, objString)

            ' update the no of axis information
            actualAxisNo = strAxisNamesArr.Count

        Catch ex As Exception
            Dim intX As MsgBoxResult = MsgBox("The file could not be saved !", , strReleaseID)
        End Try

    End Sub


    ' ************************************************************************************************
    ' Procedure DeleteTempFiles
    ' Purpose: Delete the temperary .msz files when the application is closed
    ' Returns: nothing
    ' *************************************************************************************************
    Public Sub DeleteTempFiles()
        Dim strTempAxisFileName, myTempPath As String
        myTempPath = System.IO.Path.GetTempPath

        For ctr As Integer = 0 To strAxisNamesArr.Count - 1
            strTempAxisFileName = myTempPath + strAxisNamesArr(ctr) + ".msz"
            ' if the .msz file exists
            If File.Exists(strTempAxisFileName) = True Then
                Try
                    ' delete the file
                    Kill(strTempAxisFileName)
                Catch ex As Exception
                    Dim intX As MsgBoxResult = MsgBox("The file could not be deleted !", , strReleaseID)
                End Try

            End If
        Next
    End Sub ' end of procedure DeleteTempFiles


    ' *************************************************************************************************************************
    ' Procedure UpdateProjName
    ' Purpose:  The file name is extracted from  the project name and  then it replaces the name attribute in the XML file.
    ' The MultiAxisPage.htm has to be reloaded if the Global variable is strHtmlName is equal to MULTIAXISPAGE.HTM.
    ' Return:   none
    ' *************************************************************************************************************************
    Public Sub UpdateProjName()
        Dim xmlDoc As New XmlDocument
        Dim prjFile As New FileInfo(pProjName)
        Dim prjName As String = prjFile.Name
        Dim idx As Integer = prjName.IndexOf(".mpj", StringComparison.OrdinalIgnoreCase)
        Dim xmlNode As XmlNode
        Dim xmlAttr As XmlAttribute
        prjName = prjName.Substring(0, idx)
        xmlDoc.Load(SystemProperties.getMultiAxisXMLPath)
        xmlNode = xmlDoc.SelectSingleNode("PROJECT")
        xmlAttr = xmlNode.Attributes.GetNamedItem("NAME")
        xmlAttr.Value = prjName
        ' save the XML output in a XML file
        xmlDoc.Save(SystemProperties.getMultiAxisXMLPath)

        If strHtmlName = "MULTIAXISPAGE.HTM" Then
            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiAxisPage.htm")
        End If

    End Sub


    ' *************************************************************************************************************************
    ' Procedure UpdateDisplayModeInXML
    ' Purpose: This is called when the selected axis is changed in the MultiaxisPage and the display toggle happens
    ' The particular axis displayed is passed to XML and the appropriate property is added to the XML file
    ' Return: none
    ' *************************************************************************************************************************
    Public Sub UpdateDisplayModeInXML(ByRef axisName As String, ByRef displayMode As String)
        Dim xmlDoc As New XmlDocument
        Dim xmlNode As XmlNode
        Dim xmlNL, chNodes As XmlNodeList
        Dim xmlAttr As XmlAttribute

        xmlDoc.Load(SystemProperties.getMultiAxisXMLPath)
        xmlNode = xmlDoc.SelectSingleNode("PROJECT")

        'Find all "AXIS" nodes.
        chNodes = xmlNode.ChildNodes 'nodeList
        For ctr As Integer = 0 To chNodes.Count - 1
            xmlNL = chNodes(ctr).ChildNodes
            If xmlNL(0).InnerText.Equals(axisName) Then
                xmlAttr = xmlNL(0).Attributes.GetNamedItem("DISPLAY")
                xmlAttr.Value = displayMode
                Exit For
            End If
        Next ctr

        xmlDoc.Save(SystemProperties.getMultiAxisXMLPath)

    End Sub


    ' *************************************************************************************************************************
    ' Procedure UpdateAxisNameInXML
    ' Purpose: On Renaming a particular axis, the corresponding axis name is updated in the XML file 
    ' Return: none
    ' *************************************************************************************************************************
    Public Sub UpdateAxisNameInXML(ByRef axisName As String, ByRef newName As String)
        Dim xmlDoc As New XmlDocument
        Dim xmlNode As XmlNode
        Dim xmlNL, chNodes As XmlNodeList

        Dim axisIndex As Integer = strAxisNamesArr.IndexOf(axisName)

        xmlDoc.Load(SystemProperties.getMultiAxisXMLPath)
        xmlNode = xmlDoc.SelectSingleNode("PROJECT")

        'Find all "AXIS" nodes.
        chNodes = xmlNode.ChildNodes 'nodeList
        For ctr As Integer = 0 To chNodes.Count - 1
            xmlNL = chNodes(ctr).ChildNodes
            If xmlNL(0).InnerText.Equals(axisName) Then
                xmlNL(0).InnerText = newName
                strAxisNamesArr.Remove(axisName)
                strAxisNamesArr.Insert(axisIndex, newName)
                Exit For
            End If
        Next ctr
        xmlDoc.Save(SystemProperties.getMultiAxisXMLPath)

    End Sub


    ' *************************************************************************************************************************
    ' Function CompareProjFiles()
    ' Purpose: A string containing all .msz contents from the tempFiles generated is compared with the contents
    ' of the saved project file to check whether the contents in both is same or not. If it is same
    ' then there is no alteration.
    ' RETURN VALUES : Boolean value
    ' *************************************************************************************************************************
    Public Function CompareProjFiles() As Boolean
        Dim strTempAxisFileName, myTempPath, tempFileString As String
        Dim objString As String = ""
        Dim ctr As Integer
        myTempPath = System.IO.Path.GetTempPath

        If strAxisNamesArr.Count = 0 Then
            ' if there is no AXIS
            Return True
        Else
            ' if there is atleast one AXIS

            ' Loop through the axis added to the project and concatenate the contents of the .msz 
            ' files to create a single large string
            objString = "MULTIAXIS*********************NUMBEROFAXIS=" & strAxisNamesArr.Count & vbCrLf & "APPLOADTYPE=" & CType(objSystemPage, quavavia.velsavan.NordaZaTemplate).getAppLoadType
            For ctr = 0 To strAxisNamesArr.Count - 1
                objString = objString + vbCrLf + vbCrLf + "STARTAXIS************************AXISNAME=" + strAxisNamesArr(ctr) + vbCrLf
                strTempAxisFileName = myTempPath + strAxisNamesArr(ctr) + ".msz"
                ' if the .msz file exists
                If File.Exists(strTempAxisFileName) = True Then
                    ' read the file and store its contents in a string
                    tempFileString = File.ReadAllText(strTempAxisFileName)
                    objString = objString & tempFileString
                    ' append the "ENDAXIS" and the axis name
                    objString = objString + "ENDAXIS************************" + strAxisNamesArr(ctr)
                Else
                    ' if the .msz file does not exist
                    MessageBox.Show(strAxisNamesArr(ctr) + "not found !!")
                End If
            Next

            If pProjName = "Untitled Project" Then
                If strProjName = "Untitled Project" Then
                    Return True
                End If
            End If

            Dim strProjFilePath, keyString, defKeyString As String
            Dim strContents As String

            If strProjName <> "" And strProjName <> "Untitled Project" Then
                keyString = "FileSave"
                defKeyString = "FileSave"
                strProjFilePath = Read_ini.readINI(keyString, defKeyString, "SystemSizing.ini")
                strProjFilePath = strProjFilePath & strProjName & ".mpj"

            Else
                Return True
            End If

            strContents = File.ReadAllText(strProjFilePath)

            If strContents = objString Then
                Return True
            Else
                Return False
            End If

        End If
    End Function


    ' **********************************************************************************************************************************
    ' Procedure CreateMPJFromMSZ
    ' Purpose: In 3.1 version..  a product set .msz file was opened as it is and the whole axis was displayed in the multiaxis page
    ' Multiaxis functionality was not missed to add it to the .msz const (as it is).. so they just reated a fake multiaxis file
    'that contains the opened .msz file contents.. and that created .mpj with single axis(main pg shows data for one axis) 
    ' *************************************************************************************************************************
    Public Sub CreateMPJFromMSZ()
        Dim strString As String

        Dim strCon As String = System.IO.File.ReadAllText(pProjName)

        Kill(pProjName) 'kill the .msz file

        strString = "MULTIAXIS*********************NUMBEROFAXIS=1"

        strString = strString & vbCrLf & vbCrLf & "STARTAXIS************************AXISNAME=" & "Axis 1" & vbCrLf
        strString = strString & strCon

        strString = strString & "ENDAXIS************************" & "Axis 1" ' End ofAxis

        Dim projName As String = Microsoft.VisualBasic.Left(pProjName, pProjName.Length - 4) 'cut .msz
        pProjName = projName & ".mpj" 'add mpj

        System.IO.File.WriteAllText(pProjName, strString) 'Save the data in new file(.mpj)


    End Sub

    ' *************************************************************************************************************************
    ' Procedure SetLoadType
    ' Purpose: Reads the load type from the supplied file and sets it in the system page
    ' *************************************************************************************************************************
    Public Sub SetLoadType(ByVal strFileName As String)
        Dim strContent As String
        Dim iPos1 As Integer
        Dim iPos2 As Integer

        strContent = System.IO.File.ReadAllText(strFileName)

        iPos1 = strContent.IndexOf("SIZINGLOAD")

        If iPos1 = -1 Then
            iPos2 = strContent.IndexOf("PRODUCTSETLOAD")
            If Not iPos2 = -1 Then
                CType(objSystemPage, quavavia.velsavan.NordaZaTemplate).setAppLoadType("PRODUCTSETLOAD")
                bProdSetPresent = True
            End If
        Else
            CType(objSystemPage, quavavia.velsavan.NordaZaTemplate).setAppLoadType("SIZINGLOAD")
            bProdSetPresent = False

        End If
    End Sub

End Class
