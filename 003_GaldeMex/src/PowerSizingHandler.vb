' Maintains a power-sizing XML file, at SystemProperties.getPowerSizingXMLPath, with one AXIS
' element per axis, plus the list strAxisArrPS holding the axis names in the same order.
' CreatePowerSizingXML builds the file from each axis's temporary .msz file, pulling values out of
' its RESULTPAGE string with GetResultPageParam and GetPowSizingParam. UpdatePowerSizingXML and
' UpdateAxisNameInXMLPS then load, change and re-save that file, so it and the list must already
' exist. GetPowSizingString produces a string in the same format the two parsers read. The update
' code relies on every AXIS element keeping a fixed child order.
Imports System.Collections.Generic
Imports System.Collections
Imports System.IO
Imports System.Xml

Public Class PowerSizingHandler

    ''' <summary>
    ''' Holds axis names in the same order as the AXIS elements and is used to find positions for
    ''' inserts and renames. CreatePowerSizingXML appends to it without clearing it first.
    ''' </summary>
    Public strAxisArrPS As ArrayList = New ArrayList

    ''' <summary>
    ''' Rebuilds the whole file from strAxisNames in array order. An empty array gives a bare
    ''' POWERSIZING root.
    ''' </summary>
    Public Sub CreatePowerSizingXML(ByVal strAxisNames As Array)

        Dim strPSPath As String
        Dim myXmlDoc As XmlDocument = New XmlDocument()

        Dim rootNode As XmlNode = myXmlDoc.CreateElement("POWERSIZING")

        For cntAxis As Integer = 0 To UBound(strAxisNames)
            strPSPath = Path.GetTempPath & strAxisNames(cntAxis) & ".msz"
            ' The file is loaded into the shared store before RESULTPAGE is read, so the value
            ' read belongs to this axis.
            General.SizingDataStore.ReadFromOldFile(strPSPath)
            Dim strResultPage As String = General.SizingDataStore.GetSizingEntityValue("RESULTPAGE")

            ' The child order is AXISNAME, ID, SYSTEMSELECTED, SYSSELECTEDID, BUSWATT, BUSWATTID,
            ' AVGREGEN, AVGREGENID, PEAKREGEN, PEAKREGENID. UpdatePowerSizingXML reads children 0
            ' and 1 and overwrites 2, 4, 6 and 8 by position.
            Dim axisNode As XmlNode = myXmlDoc.CreateElement("AXIS")

            Dim termNode As XmlNode = myXmlDoc.CreateElement("AXISNAME")
            termNode.InnerText = strAxisNames(cntAxis)
            axisNode.AppendChild(termNode)

            termNode = myXmlDoc.CreateElement("ID")
            ' The array position becomes the suffix shared by every ID field of this axis, e.g.
            ' ROW2, SYSSELECTED2, BUSWATT2 for the third axis.
            termNode.InnerText = "ROW" & cntAxis
            axisNode.AppendChild(termNode)

            ' No result, or only the bare prefix with nothing after it, gives the placeholders NA
            ' and 0.
            If strResultPage = "" Or strResultPage = "CmpSizeSelectorParameters=" Then

                termNode = myXmlDoc.CreateElement("SYSTEMSELECTED")
                termNode.InnerText = "NA"
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("SYSSELECTEDID")
                termNode.InnerText = "SYSSELECTED" & cntAxis
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("BUSWATT")
                termNode.InnerText = "0"
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("BUSWATTID")
                termNode.InnerText = "BUSWATT" & cntAxis
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("AVGREGEN")
                termNode.InnerText = "0"
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("AVGREGENID")
                termNode.InnerText = "AVGREGEN" & cntAxis
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("PEAKREGEN")
                termNode.InnerText = "0"
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("PEAKREGENID")
                termNode.InnerText = "PEAKREGEN" & cntAxis
                axisNode.AppendChild(termNode)

                rootNode.AppendChild(axisNode)
                strAxisArrPS.Add(strAxisNames(cntAxis))

            Else
                Dim strMotor As String
                Dim strBusw As String
                termNode = myXmlDoc.CreateElement("SYSTEMSELECTED")
                strMotor = GetResultPageParam(strResultPage, "MOTORSELECTED", "DRIVESELECTED")
                strBusw = GetResultPageParam(strResultPage, "DRIVESELECTED", "BUSWATT")
                Dim sysSelected As String
                ' The second half of the selection comes from the DRIVESELECTED segment. If either
                ' half is empty, the whole field becomes NA.
                If strMotor = "" Or strBusw = "" Then
                    sysSelected = "NA"
                Else
                    sysSelected = strMotor & " / " & strBusw
                End If
                termNode.InnerText = sysSelected
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("SYSSELECTEDID")
                termNode.InnerText = "SYSSELECTED" & cntAxis
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("BUSWATT")
                Dim strBusWattChanged As String

                ' Each value ends at the next field's name, so RESULTPAGE must list BUSWATT,
                ' AVGREGEN, PEAKREGEN and VOLTAGE in that order.
                strBusWattChanged = GetPowSizingParam(strResultPage, "BUSWATT", "AVGREGEN")
                termNode.InnerText = strBusWattChanged
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("BUSWATTID")
                termNode.InnerText = "BUSWATT" & cntAxis
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("AVGREGEN")

                Dim strAvgRegenChanged As String
                strAvgRegenChanged = GetPowSizingParam(strResultPage, "AVGREGEN", "PEAKREGEN")
                termNode.InnerText = strAvgRegenChanged
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("AVGREGENID")
                termNode.InnerText = "AVGREGEN" & cntAxis
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("PEAKREGEN")
                Dim strPeakRegenChanged As String
                strPeakRegenChanged = GetPowSizingParam(strResultPage, "PEAKREGEN", "VOLTAGE")
                termNode.InnerText = strPeakRegenChanged
                axisNode.AppendChild(termNode)

                termNode = myXmlDoc.CreateElement("PEAKREGENID")
                termNode.InnerText = "PEAKREGEN" & cntAxis
                axisNode.AppendChild(termNode)

                rootNode.AppendChild(axisNode)
                strAxisArrPS.Add(strAxisNames(cntAxis))
            End If

        Next

        myXmlDoc.AppendChild(rootNode)
        ' Saving replaces any file already at this path.
        myXmlDoc.Save(SystemProperties.getPowerSizingXMLPath)
    End Sub


    ''' <summary>
    ''' Builds a RESULTPAGE-format string from the current General.objPowerSizing values, with
    ''' segments joined by "&lt;&gt;". Part numbers and voltage are written as "1~value~...", which
    ''' GetResultPageParam reads. The three power figures are written as "2~~value~...", which
    ''' GetPowSizingParam reads. A value containing "~" or "&lt;&gt;" would shift these markers.
    ''' </summary>
    Public Function GetPowSizingString() As String
        Dim strMotor As String = General.objPowerSizing.getMotorPartNumber
        Dim strAmp As String = General.objPowerSizing.getAmpPartNumber
        Dim strBusWatt As String = General.objPowerSizing.getBusWatt
        Dim strAvgRegen As String = General.objPowerSizing.getAvgRegen
        Dim strPeakregen As String = General.objPowerSizing.getPeakRegen
        Dim strVoltage As String = General.objPowerSizing.getVoltage
        Dim strpowSizing As String

        strpowSizing = "CmpSizeSelectorParameters=DATA0='quavavia.velsavan.PowerSizing<>MOTORSELECTED=1~" & strMotor & "~0~0~0~true<>" _
                   & "DRIVESELECTED=1~" & strAmp & "~0~0~0~true<>" _
                 & "BUSWATT=2~~" & strBusWatt & "~1~12~true<>" _
                  & "AVGREGEN=2~~" & strAvgRegen & "~1~12~true<>" _
                 & "PEAKREGEN=2~~" & strPeakregen & "~1~12~true<>" _
                & "VOLTAGE=1~" & strVoltage & "~0~0~0~true<>'#$@#!!#"

        Return strpowSizing

    End Function


    ''' <summary>
    ''' Applies one change to the file, chosen by strMode. Edit refreshes an axis from the current
    ''' RESULTPAGE in General.SizingDataStore. Add appends a blank axis, Insert places one before
    ''' strRefAxisName, and Delete removes one. Add or Insert with a name already in the list
    ''' instead moves that axis in front of the reference axis.
    ''' </summary>
    Public Sub UpdatePowerSizingXML(ByVal strMode As String, _
                                        ByVal strAxisName As String, _
                                        Optional ByRef strRefAxisName As String = "")

        ' The index is taken before the list changes and is -1 when the reference name is not
        ' listed.
        Dim index As Integer = strAxisArrPS.IndexOf(strRefAxisName)
        Dim update As Boolean = False
        Dim myXmlDoc As XmlDocument = New XmlDocument()
        myXmlDoc.XmlResolver = Nothing
        myXmlDoc.Load(SystemProperties.getPowerSizingXMLPath)

        ' each "axis" node
        Dim newChild As XmlNode
        Dim ressta As XmlNode
        Dim rowId As Integer
        Dim childeNodes As XmlNodeList
        ' the root node
        Dim mplistNode As XmlNode = myXmlDoc.SelectSingleNode("POWERSIZING")

        ' all the "axis" nodes
        Dim resultNode As XmlNode
        Dim sysConfignode As XmlNode
        Dim allNodes As XmlNodeList = mplistNode.ChildNodes

        ' Nodes are matched on AXISNAME, the first child, and with duplicates the last match wins.
        ' A node stays Nothing when its name is absent, yet Edit, Delete and the move path all
        ' dereference sysConfignode.
        For rowId = 0 To allNodes.Count - 1 Step 1
            Dim fields As XmlNodeList = allNodes(rowId).ChildNodes
            If fields(0).InnerText.Equals(strRefAxisName) Then
                resultNode = allNodes(rowId)
            End If

            If fields(0).InnerText.Equals(strAxisName) Then
                sysConfignode = allNodes(rowId)
            End If
        Next

        If strMode = "Edit" Then

            ' The store is not loaded here, so the caller must already have put this axis's data
            ' into it.
            Dim strResult As String = General.SizingDataStore.GetSizingEntityValue("RESULTPAGE")
            If Not strResult = "" Then
                childeNodes = sysConfignode.ChildNodes

                Dim strmotor As String = GetResultPageParam(strResult, "MOTORSELECTED", "DRIVESELECTED")

                Dim strbusw As String = GetResultPageParam(strResult, "DRIVESELECTED", "BUSWATT")

                If strmotor = "" Or strbusw = "" Then
                    ' Children 2, 4, 6 and 8 hold the values. The ID children between them are
                    ' left untouched.
                    childeNodes(2).InnerText = "NA"
                    childeNodes(4).InnerText = "0"
                    childeNodes(6).InnerText = "0"
                    childeNodes(8).InnerText = "0"
                Else
                    childeNodes(2).InnerText = strmotor & " / " & strbusw

                    childeNodes(4).InnerText = GetPowSizingParam(strResult, "BUSWATT", "AVGREGEN")

                    childeNodes(6).InnerText = GetPowSizingParam(strResult, "AVGREGEN", "PEAKREGEN")

                    childeNodes(8).InnerText = GetPowSizingParam(strResult, "PEAKREGEN", "VOLTAGE")
                End If

            Else
                childeNodes = sysConfignode.ChildNodes
                childeNodes(2).InnerText = "NA"
                childeNodes(4).InnerText = "0"
                childeNodes(6).InnerText = "0"
                childeNodes(8).InnerText = "0"
            End If

        End If

        ' Taken before the list grows and kept above every ID in the file, so with three axes a
        ' new row gets ROW3. IDs are never renumbered, so after Insert or Delete an ID need not
        ' match the node's position.
        Dim arrayIndex As Integer = strAxisArrPS.Count
        If strMode = "Add" Or strMode = "Insert" Then
            For Each axisEntry As XmlNode In allNodes
                Dim idNum As Integer
                ' Substring(3) strips "ROW" from the ID child, and IDs whose remainder does not
                ' parse are skipped.
                If Integer.TryParse(axisEntry.ChildNodes(1).InnerText.Substring(3), idNum) AndAlso idNum >= arrayIndex Then
                    arrayIndex = idNum + 1
                End If
            Next
            Dim strResult As String = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")


            newChild = myXmlDoc.CreateElement("AXIS")
            ressta = myXmlDoc.CreateElement("AXISNAME")


            ressta.InnerText = strAxisName
            newChild.AppendChild(ressta)
            ressta = myXmlDoc.CreateElement("ID")
            ressta.InnerText = "ROW" & arrayIndex
            newChild.AppendChild(ressta)
            ressta = myXmlDoc.CreateElement("SYSTEMSELECTED")
            ressta.InnerText = "NA"
            newChild.AppendChild(ressta)
            ressta = myXmlDoc.CreateElement("SYSSELECTEDID")
            ressta.InnerText = "SYSSELECTED" & arrayIndex
            newChild.AppendChild(ressta)

            ressta = myXmlDoc.CreateElement("BUSWATT")
            ressta.InnerText = "0"
            newChild.AppendChild(ressta)
            ressta = myXmlDoc.CreateElement("BUSWATTID")
            ressta.InnerText = "BUSWATT" & arrayIndex
            newChild.AppendChild(ressta)

            ressta = myXmlDoc.CreateElement("AVGREGEN")
            ressta.InnerText = "0"
            newChild.AppendChild(ressta)
            ressta = myXmlDoc.CreateElement("AVGREGENID")
            ressta.InnerText = "AVGREGEN" & arrayIndex
            newChild.AppendChild(ressta)
            ressta = myXmlDoc.CreateElement("PEAKREGEN")
            ressta.InnerText = "0"
            newChild.AppendChild(ressta)
            ressta = myXmlDoc.CreateElement("PEAKREGENID")
            ressta.InnerText = "PEAKREGEN" & arrayIndex
            newChild.AppendChild(ressta)

            ' Inside this block the mode is always Add or Insert, so the mode tests always pass,
            ' and a name already in the list means a move. The moved axis gets a fresh blank node
            ' with a new ID, so its earlier values are not carried over.
            If strAxisArrPS.Contains(strAxisName) And (strMode <> "Edit") And (strMode <> "Delete") Then

                Try
                    ' If the reference node was not found, calling a method on Nothing throws. The
                    ' catch then places the new node just before the old one, so the axis keeps
                    ' its place.
                    Dim hasChildren As Boolean = resultNode.HasChildNodes()
                    mplistNode.InsertBefore(newChild, resultNode)
                    strAxisArrPS.Remove(strAxisName)
                    strAxisArrPS.Insert(strAxisArrPS.IndexOf(strRefAxisName), strAxisName)
                Catch ex As Exception
                    mplistNode.InsertBefore(newChild, sysConfignode)
                End Try
                ' The old node is removed only after its replacement is in the tree. The early
                ' exit skips the shared save below.
                mplistNode.RemoveChild(sysConfignode)
                myXmlDoc.Save(SystemProperties.getPowerSizingXMLPath)
                Exit Sub
            ElseIf strMode = "Insert" Then
                ' When resultNode is Nothing, InsertBefore appends the node at the end.
                mplistNode.InsertBefore(newChild, resultNode)
                strAxisArrPS.Insert(index, strAxisName)
            ElseIf strMode = "Add" Then
                mplistNode.AppendChild(newChild)
                strAxisArrPS.Add(strAxisName)
            End If
        End If

        If strMode = "Delete" Then
            mplistNode.RemoveChild(sysConfignode)
            strAxisArrPS.Remove(strAxisName)
        End If

        ' This save also covers Edit, and for an unrecognised mode it rewrites the loaded file
        ' unchanged.
        myXmlDoc.Save(SystemProperties.getPowerSizingXMLPath)

    End Sub

    'Change the Axis name in XML file
    Public Sub UpdateAxisNameInXMLPS(ByRef axisName As String, ByRef newName As String)
        ' The position is taken before the removal so the new name goes back into the same slot in
        ' the list.
        Dim index As Integer = strAxisArrPS.IndexOf(axisName)
        ' a. Load the XML file(s).
        Dim myXmlDoc As XmlDocument = New XmlDocument()
        myXmlDoc.XmlResolver = Nothing
        myXmlDoc.Load(SystemProperties.getPowerSizingXMLPath)

        ' b. Extract the nodes(s). 
        Dim mplistNode As XmlNode = myXmlDoc.SelectSingleNode("POWERSIZING")

        Dim allNodes As XmlNodeList = mplistNode.ChildNodes
        Dim rowId As Integer
        For rowId = 0 To allNodes.Count - 1 Step 1

            Dim fields As XmlNodeList = allNodes(rowId).ChildNodes
            ' c. Edit and save the XML file.
            If fields(0).InnerText.Equals(axisName) Then
                fields(0).InnerText = newName
                strAxisArrPS.Remove(axisName)
                strAxisArrPS.Insert(index, newName)
                Exit For
            End If
        Next
        myXmlDoc.Save(SystemProperties.getPowerSizingXMLPath)
    End Sub


    ''' <summary>
    ''' Returns the text between the first two "~" of the segment that starts at strStart. For
    ''' "...MOTORSELECTED=1~M1~0~0~0~true&lt;&gt;DRIVESELECTED=..." with end "DRIVESELECTED", the
    ''' segment is "MOTORSELECTED=1~M1~0~0~0~true" and the result is "M1". CompareMethod.Text makes
    ''' both searches case-insensitive. Both markers must be present, with strEnd after strStart.
    ''' </summary>
    Public Function GetResultPageParam(ByRef strResult As String, _
                                           ByRef strStart As String, _
                                           ByRef strEnd As String) As String

        Dim IntStart As Integer = InStr(1, strResult, strStart, CompareMethod.Text)
        ' The length IntEnd-2-IntStart stops the segment just before the "<>" that precedes
        ' strEnd.
        Dim IntEnd As Integer = InStr(IntStart, strResult, strEnd, CompareMethod.Text)
        Dim strResultParam As String
        ' extracting total characters between strStart and strEnd
        strResultParam = Mid(strResult, IntStart, IntEnd - 2 - IntStart)
        ' extracting the value between the first two "~"
        IntStart = InStr(1, strResultParam, "~", CompareMethod.Text)
        IntEnd = InStr(IntStart + 1, strResultParam, "~", CompareMethod.Text)

        strResultParam = Mid(strResultParam, IntStart + 1, IntEnd - 1 - IntStart)

        Return strResultParam
    End Function

    ''' <summary>
    ''' Cuts the segment the same way but returns the value after "~~". In
    ''' "BUSWATT=2~~150~1~12~true", "~~" is at position 10 and the next "~" is at 15, so
    ''' Mid(segment, 12, 3) gives "150".
    ''' </summary>
    Public Function GetPowSizingParam(ByRef strResult As String, _
                                           ByRef strStart As String, _
                                           ByRef strEnd As String) As String

        Dim IntStart As Integer = InStr(1, strResult, strStart, CompareMethod.Text)
        Dim IntEnd As Integer = InStr(IntStart, strResult, strEnd, CompareMethod.Text)
        Dim strResultParam As String
        ' extracting total characters between strStart and strEnd
        strResultParam = Mid(strResult, IntStart, IntEnd - 2 - IntStart)
        ' extracting the value after "~~"
        IntStart = InStr(1, strResultParam, "~~", CompareMethod.Text)
        IntEnd = InStr(IntStart + 2, strResultParam, "~", CompareMethod.Text)

        strResultParam = Mid(strResultParam, IntStart + 2, IntEnd - 2 - IntStart)

        Return strResultParam
    End Function


End Class
