' Connects the hosted browser control to the application's page objects. GetPageData reads a
' hidden input from the loaded page. Refresh2 pushes data into the page object chosen by
' General.strHtmlName and reloads the control. Navigate2 loads a URL relative to CodeBase. Each
' method goes through IECtrlHandle, so it must be set first.
Imports System.Runtime.InteropServices


Friend Class BrowserWrapper
	Private mvarIECtrlHandle As AxSHDocVw.AxWebBrowser 'local copy
	Public Function GetPageData() As String
		'Get the reference.....the hidden variable
		Dim strData As String
		Dim hdocFromWebPage As mshtml.HTMLDocument
		Dim obj As Object
		
		strData = ""
		
		hdocFromWebPage = mvarIECtrlHandle.Document
		If (hdocFromWebPage Is Nothing) Then
			If (General.GlobalDebugOn) Then
				MsgBox("Incorrect Page Format....WebCD Interface Handle not found...")
			End If
			GetPageData = ""
			Exit Function
		End If
		' Looks up the input named or identified as "webcdintfhandle"; a page without it yields an
		' empty string.
		obj = hdocFromWebPage.getElementsByTagName("INPUT").item("webcdintfhandle")
		If (obj Is Nothing) Then
			If (General.GlobalDebugOn) Then
				MsgBox("Incorrect Page Format....WebCD Interface Handle not found...")
			End If
			GetPageData = ""
			Exit Function
		Else
			' The click handler fires before Value is read, so any page script bound to it runs
			' first and the value read is what that script leaves in the field.
			obj.onclick()
			strData = obj.Value
			If (General.GlobalDebugOn) Then
				MsgBox(strData)
			End If
			GetPageData = strData
		End If
		
	End Function
	
	Public Property CodeBase() As String
		Get
			CodeBase = mvarCodeBase
		End Get
		Set(ByVal value As String)
			mvarCodeBase = value
		End Set
	End Property
	Private mvarCodeBase As String
	
	Public Property IECtrlHandle() As AxSHDocVw.AxWebBrowser
		Get
			IECtrlHandle = mvarIECtrlHandle
		End Get
		Set(ByVal value As AxSHDocVw.AxWebBrowser)
			mvarIECtrlHandle = value
		End Set
	End Property
	
	Public Sub Refresh2(ByRef strData As String) 'PLEASE NOTE: strData IS AN [IN-OUT] PARAMETER THAT CAN BE DYNAMICALLY ALTERED BY THIS ROUTINE!
		Dim intPos As Short
		Dim objHtmlPage As Object = Nothing
		Dim argument As Object
		
		If General.strHtmlName = "" Then
			Exit Sub
		End If
		
		'Figure out the page that the application wants the data to be refreshed to
		'Float out the '.' and use the parent form name
		intPos = CShort(InStrRev(General.strHtmlName, ".",  - 1))
		argument = Mid(General.strHtmlName, 1, intPos - 1)
		
		Select Case argument
			
			Case "SYSTEM"
				objHtmlPage = General.objSystemPage
				
			Case "LOAD"
				objHtmlPage = General.objLoadPage
				
			Case "REDUCTION"
				objHtmlPage = General.objReductionPage
				
			Case "MULTISEGMENTMOTION"
				objHtmlPage = General.objProfilePage
				
			Case "PREF_APP"
				objHtmlPage = General.objSafetyMarginPage
				
			Case "PREF_UNITS"
				objHtmlPage = General.objUnitPage
				
			Case "PREF_USER"
				objHtmlPage = General.objUserInfoPage
				
		End Select
		
		' These are late-bound calls on Object; data and title are set before generateHTML, then
		' the control is refreshed to show the regenerated page.
		If Not (objHtmlPage Is Nothing) Then
			objHtmlPage.setPageData(strData)
			objHtmlPage.setAppName(General.strProjName & " - " & General.WebBrowserBroker.strAxisName)
			objHtmlPage.generateHTML()
			objHtmlPage = Nothing
			mvarIECtrlHandle.Refresh()
		End If
	End Sub
	
	Public Sub Navigate2(ByRef URL As String)
		' CodeBase and URL are joined as plain text; the Uri constructor throws if the result is
		' not an absolute URI.
		mvarIECtrlHandle.Navigate((New Uri(CodeBase & URL)).ToString)
	End Sub
	
End Class
