' Implements IDispatch, so its members can be called late bound over COM. PaintGraph renders plot
' data to a GIF under the presentation path. It then replaces the inner HTML of a named page
' element with an img tag for that file and an empty coordinate div. Image size and div position
' are read at paint time, so the setters must run before PaintGraph to take effect. The plot-area
' corners from the graph metrics and the axis ranges are passed to a page-side mouse-move handler.
Option Strict On
Option Explicit On

Imports System.Drawing

Public Class ExternalMethods
	Implements stdole.IDispatch
	
	
	' Private instVar
	Private axWebBrowser As AxSHDocVw.AxWebBrowser = Nothing
	
	' Graph imaging related variables
	Private imageHeight As Short = 200
	Private imageWidth As Short = 600
	
	' Coordinate display/location information
	Private pointBottomLeft(2) As Short
	Private pointTopRight(2) As Short
	''' <summary>
	''' The setter stores the caller's array reference; only indexes 0 and 1 are read.
	''' </summary>
	Private pointDisplayDiv() As Short = New Short() {510, 170}
	Private displayDivWidth As Short = 80
	Private displayFontSize As Short = 10
	
	
	' Constructor
	Public Sub New(ByVal axWebBrowser As AxSHDocVw.AxWebBrowser)
		
		Me.axWebBrowser = axWebBrowser

	End Sub
	
	' Set ImageDimensions
	Public Sub SetImageDimensions(ByVal height As Short, ByVal width As Short)
		
		Me.imageHeight = height
		Me.imageWidth = width
		
	End Sub
	
	' Set Coordinates Display Location
	Public Sub SetCoordinatesDisplayLocation(ByVal pointDisplayDiv() As Short)
		
		Me.pointDisplayDiv = pointDisplayDiv
		
	End Sub
	
	' Paint
	Public Sub PaintGraph(ByVal strHtmlParentElement As String, ByVal strPlotData As String, ByVal strXTitle As String, _
							ByVal strGraphTitle As String, ByVal strYTitle As String, ByVal strXUnit As String,  _
							ByVal strYUnit As String, ByVal strPlotColor As String)
		
		' Generate a name for the image and generate file on the local directory
		Dim strImageFileName As String = "Generated " & strGraphTitle & " .gif"
		' The title becomes part of the file name, so a title holding a character such as / or :
		' is rejected before anything is written.
		If (strImageFileName.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0) Then
			Throw New ArgumentException("The graph title contains characters that are not allowed in a file name.", "strGraphTitle")
		End If
		Dim strFullImageFileName As String = (SystemProperties.getPresentationPath & "\SystemSizing\Images\" & strImageFileName)
		
		' Create instance of the sellaro.graph.cmpGraphImage
		Dim cmpGraphImage As New sellaro.graph.cmpGraphImage(1, imageWidth, imageHeight)
		cmpGraphImage.addPointParameters(1, strPlotData)
		
		' Set the Titles and Units
		cmpGraphImage.setGraphTitle(strGraphTitle)
		cmpGraphImage.setXTitle(strXTitle)
		cmpGraphImage.setYTitle(strYTitle)
		cmpGraphImage.setXUnit(strXUnit)
		cmpGraphImage.setYUnit(strYUnit)
		
		
		Dim strPlotColorArray() As String = strPlotColor.Split(","c)
		' Expects "R,G,B" as decimal integers, e.g. "0,0,255" gives blue; fewer than three parts
		' or a non-number throws, as do values outside 0 to 255.
		Dim plotColor As Color = Color.FromArgb(CInt(strPlotColorArray(0)), CInt(strPlotColorArray(1)), CInt(strPlotColorArray(2)))
		cmpGraphImage.setPlotColor(1, plotColor)
		
		' Generate the Image file
		Dim objOutStream As System.IO.FileStream = Nothing
		Try
			' FileMode.Create overwrites an earlier image with the same title; Finally closes the
			' stream even when generateGif fails.
			objOutStream = New System.IO.FileStream(strFullImageFileName, System.IO.FileMode.Create)
			cmpGraphImage.generateGif(objOutStream)
		Catch ex As Exception
			Throw ex
		Finally
			If (objOutStream IsNot Nothing) Then
				objOutStream.Close()
			End If
		End Try
		
		
		' Set the Details into the WebBrowser.....along with coordinate display handler
		Dim objTargetHtml As mshtml.IHTMLDocument2 = CType(axWebBrowser.Document, mshtml.IHTMLDocument2)
		Dim imgParent As mshtml.IHTMLElement = CType(objTargetHtml.all.item(strHtmlParentElement, 0), mshtml.IHTMLElement)

		' Get some more data from the graph image generated in order to setup coordinate handling
		Dim dblXAxisMaxVal As Double = cmpGraphImage.getXAxisMaxValue
		Dim dblYAxisMaxVal As Double = cmpGraphImage.getYAxisMaxValue
		Dim dblXAxisMinVal As Double = cmpGraphImage.getXAxisMinValue
		Dim dblYAxisMinVal As Double = cmpGraphImage.getYAxisMinValue
		Dim graphMetrics As sellaro.graph.cmpMetrics = cmpGraphImage.getGraphMetrics
		
		' Plot-area corners in image pixels, shifted by 2: XSpace 40, YSpace 20, GraphWidth 500,
		' GraphHeight 150 give bottom-left (42,172) and top-right (542,22); y grows downward.
		pointBottomLeft(0) = CShort(graphMetrics.XSpace + 2)
		pointBottomLeft(1) = CShort(graphMetrics.YSpace + graphMetrics.GraphHeight + 2)
		pointTopRight(0) = CShort(graphMetrics.XSpace + graphMetrics.GraphWidth + 2)
		pointTopRight(1) = CShort(graphMetrics.YSpace + 2)

		' Generate the Coordinate function handler call....include the div id along with navigation coordinates
		Dim strDivElementId As String = "img_" & strXTitle & strYTitle
		' The id is JavaScript-escaped, then HTML-encoded, because it sits in a single-quoted
		' script string inside a double-quoted attribute; the browser decodes entities before
		' running the script.
		Dim coordFunction As String = """" & "CoordinatesDisplayHandler(event,'" & HtmlAttributeEncode(JavaScriptStringEncode(strDivElementId)) & "',[" _
								   & CInt(pointBottomLeft(0)) & "," & CInt(pointBottomLeft(1)) & "],[" _
								   & CInt(pointTopRight(0)) & "," & CInt(pointTopRight(1)) & "]," _
								   & dblXAxisMaxVal & "," & dblYAxisMaxVal & "," & dblXAxisMinVal & "," & dblYAxisMinVal & ",[" _
								   & CInt(pointDisplayDiv(0)) & "," & CInt(pointDisplayDiv(1)) & "])" & """"
		
		' The div id is the image id plus "_coordinates", pairing the readout with its image;
		' assigning innerHTML discards the parent's earlier content.
		Dim strHtmlDataToEmbed As String = "<img id='" & HtmlAttributeEncode(strDivElementId) & "' src='" & HtmlAttributeEncode(strFullImageFileName) & "' width='" & CStr(imageWidth) _
											& "' height='" & CStr(imageHeight) & "' onmousemove = " & coordFunction _
											& "' /><div id='" & HtmlAttributeEncode(strDivElementId & "_coordinates") & "' style='font-size:" & CStr(displayFontSize) _
											& "px;width:" & CStr(displayDivWidth) & "px;position:absolute;color:blue;'></div>"
		imgParent.innerHTML = strHtmlDataToEmbed
		
	End Sub
	
	' Encode text for use inside an HTML attribute value
	Private Shared Function HtmlAttributeEncode(ByVal value As String) As String
		Return System.Net.WebUtility.HtmlEncode(value)
	End Function
	
	' Escape text for use inside a single-quoted JavaScript string
	Private Shared Function JavaScriptStringEncode(ByVal value As String) As String
		' Backslashes are doubled first so those added for quotes and line breaks are not doubled
		' again.
		If (value Is Nothing) Then
			Return String.Empty
		End If
		Return value.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n")
	End Function
End Class
