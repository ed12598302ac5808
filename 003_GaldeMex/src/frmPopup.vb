' Runs a resizable popup that hosts a browser control for HTML sub-pages of the main window and
' passes their results back into the application. Navigation events pick the popup's caption, size
' and position from keywords in the URL, send some links to the shell, and close the popup on a
' particular page. On the first completed document, the form makes itself the control's OLE client
' site so that the document-host callbacks below take effect: the external script object, key
' filtering and no context menu. When the page closes its window, a hidden input's value and the
' shared sizing data are pushed into objProfilePage before the form closes. Loading and closing
' the form clear and restore bShowInertiaCalc, and closing hands menu state to frmMain.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System
Imports mshtml
Imports SHDocVw
Imports Microsoft.VisualBasic.Compatibility

Imports AxSHDocVw
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports ADODB
Imports Sizing_Engine


''' <summary>
''' Implementing these three interfaces lets the form be handed to the browser's OLE object as its
''' site; most members are empty or return fixed values, so only those with bodies change browser
''' behaviour.
''' </summary>
Friend Class frmPopup
    Implements IDocHostUIHandler
    Implements IOleClientSite
    Implements IOleDocumentSite

    ''' <summary>
    ''' Stays True until the first DocumentComplete, which registers the client site and then clears
    ''' this flag so later page loads do not register again.
    ''' </summary>
    Dim loadFlag As Boolean = True

    ''' <summary>
    ''' While the popup is loaded, the inertia-calculator menu item is disabled and bShowInertiaCalc
    ''' is cleared; FormClosed sets the flag back but does not touch the menu item itself.
    ''' </summary>
    Private Sub frmPopup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        With MDIParent_Renamed
            .mnuInertiaCalc.Enabled = False
            bShowInertiaCalc = False
        End With

        ' Multiplying by TwipsPerPixelX and then converting back cancels out, so the form ends at
        ' 850 by 620 pixels; at 15 twips per pixel, 850 becomes 12750 twips and returns as 850.
        Me.Width = VB6.TwipsToPixelsX(850 * VB6.TwipsPerPixelX)
        Me.Height = VB6.TwipsToPixelsY(620 * VB6.TwipsPerPixelY)
        ' Centers the form on the primary screen. On a 1920-pixel-wide screen at 15 twips per
        ' pixel, (28800 - 12750) / 2 = 8025 twips, which is 535 pixels from the left.
        Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
        Me.Top = VB6.TwipsToPixelsY(((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2))
    End Sub

    Private Sub frmPopup_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' The browser is pinned to the top-left corner and kept 100 twips narrower and 400 twips
        ' shorter than the form, about 7 and 27 pixels at 15 twips per pixel.
        Me.WebBrowser3.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 100)
        Me.WebBrowser3.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - 400)
        Me.WebBrowser3.Left = 0
        Me.WebBrowser3.Top = 0
    End Sub

    Private Sub frmPopup_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Restores the flag cleared on load, then passes the fixed key "webcdbroker" to
        ' frmMain.ValidateToolAndMenu, the same routine the close-window URL calls.
        bShowInertiaCalc = True

        frmMain.ValidateToolAndMenu("webcdbroker")

    End Sub







    ''' <summary>
    ''' Closes the popup once any document whose URL contains SHEFFIELD.HTM, in any case, finishes
    ''' loading; WebBrowser3_DocumentComplete below handles this same event as well.
    ''' </summary>
    Sub WebBrowser3_DocumentCompleted(ByVal eventSender As Object, ByVal eventArgs As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles WebBrowser3.DocumentComplete
        Dim strUrl As String

        strUrl = eventArgs.uRL.ToString
        If InStr(1, UCase(strUrl), "SHEFFIELD.HTM", vbTextCompare) Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Runs when page script closes its window. Cancel is left unchanged, and the form is closed on
    ''' every path.
    ''' </summary>
    Private Sub WebBrowser3_WindowClosing(ByVal IsChildWindow As Boolean, ByRef Cancel As Boolean)

        ' The page's result is only collected while objProfilePage is set; it is read from an
        ' INPUT element looked up by the name webcdintfhandle.
        If Not (objProfilePage.ToString = "") Then
            Dim RetDoc As HTMLDocument = WebBrowser3.Document
            Dim objX As Object = Nothing
            If Not RetDoc Is Nothing Then objX = RetDoc.getElementsByTagName("INPUT").item("webcdintfhandle")

            ' A missing document or a missing element shows a message only in debug mode, then
            ' closes the form without touching objProfilePage.
            If RetDoc Is Nothing Then
                If GlobalDebugOn Then MsgBox("Incorrect Page Format....WebCD Interface Handle not found...")
                Me.Close()
                Exit Sub
            ElseIf objX Is Nothing Then
                If GlobalDebugOn Then MsgBox("Incorrect Page Format....WebCD Interface Handle not found...")
                Me.Close()
                Exit Sub
            End If

            ' Firing the element's onclick first lets page script run before Value is read, so the
            ' value can reflect what that script did.
            objX.onclick()

            Dim strValue As String

            strValue = objX.Value

            ' The profile page receives the unit first, then isFileAvailable(False),
            ' ReadFromIni(False) and generateProfileUnit in that order, and only after these the
            ' full SizingDataStore string as its page data.
            objProfilePage.setUnit(strValue)

            objProfilePage.isFileAvailable(False)

            objProfilePage.ReadFromIni(False)

            objProfilePage.generateProfileUnit()

            Dim strxml As String

            strxml = SizingDataStore.GetCompleteString

            objProfilePage.setPageData(strxml)
        End If
       
        Me.Close()
    End Sub

    Private Sub WebBrowser3_WindowClosingEvent(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_WindowClosingEvent) Handles WebBrowser3.WindowClosing
        ' Forwards the event's fields to the routine above; e.cancel goes by reference.
        WebBrowser3_WindowClosing(e.isChildWindow, e.cancel)
    End Sub

    Private Sub WebBrowser3_BeforeNavigate2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_BeforeNavigate2Event) Handles WebBrowser3.BeforeNavigate2
        Dim strUrl, TargetUrl, strCancel As String
        Dim hwindow As IntPtr

        strUrl = e.uRL.ToString
        TargetUrl = CStr(e.targetFrameName)
        strCancel = CStr(e.cancel)

        ' The comparison uses the upper-cased URL, so webcdbroker:closewindow() matches in any
        ' case; this branch neither shows nor hides the form.
        If UCase(strUrl) = "WEBCDBROKER:CLOSEWINDOW()" Then
            frmMain.ValidateToolAndMenu(strUrl)

        ElseIf InStr(1, UCase(strUrl), "GLCONTROLS", vbTextCompare) > 0 Then
            Me.Hide()
            Dim linkUri As Uri = Nothing
            If Uri.TryCreate(strUrl, UriKind.Absolute, linkUri) AndAlso (linkUri.Scheme = Uri.UriSchemeHttp OrElse linkUri.Scheme = Uri.UriSchemeHttps) Then
                hwindow = frmMain.Handle
                ShellExecute(hwindow.ToInt32(), "Open", strUrl, "", "", 0)
            End If
        Else
            ' Any other URL, including one that matches a caption keyword below, makes the popup
            ' visible.
            Me.Show()
        End If

        ' Only the first keyword found, in this order, applies: a URL containing both INERTIACALC
        ' and SHUNT gets the inertia caption and keeps its current size. QSSHNT does not contain
        ' SHUNT, so it reaches its own 450 by 330 size.
        If InStr(1, UCase(strUrl), "INERTIACALC", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Inertia Calculator"
        ElseIf InStr(1, UCase(strUrl), "MULTISEGMENTMOTION", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Profile"
        ElseIf InStr(1, UCase(strUrl), "SHUNT", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Shunt Details"
            Me.Width = VB6.TwipsToPixelsX(450 * VB6.TwipsPerPixelX)
            Me.Height = VB6.TwipsToPixelsY(630 * VB6.TwipsPerPixelY)
        ElseIf InStr(1, UCase(strUrl), "QSSHNT", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Shunt Details"
            Me.Width = VB6.TwipsToPixelsX(450 * VB6.TwipsPerPixelX)
            Me.Height = VB6.TwipsToPixelsY(330 * VB6.TwipsPerPixelY)
        ElseIf InStr(1, UCase(strUrl), "FEEDBACK", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Feedback Devices"
            Me.Width = VB6.TwipsToPixelsX(530 * VB6.TwipsPerPixelX)
            Me.Height = VB6.TwipsToPixelsY(270 * VB6.TwipsPerPixelY)
        ElseIf InStr(1, UCase(strUrl), "COPYINDEX", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Copy Index"
            Me.Width = VB6.TwipsToPixelsX(395 * VB6.TwipsPerPixelX)
            Me.Height = VB6.TwipsToPixelsY(230 * VB6.TwipsPerPixelY)
        ElseIf InStr(1, UCase(strUrl), "INSERTCAMSEGMENT", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Profile"
            Me.Width = VB6.TwipsToPixelsX(750 * VB6.TwipsPerPixelX)
            Me.Height = VB6.TwipsToPixelsY(550 * VB6.TwipsPerPixelY)
        ElseIf InStr(1, UCase(strUrl), "EXPORTPROFILETOCSV", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Export Profile"
            Me.Width = VB6.TwipsToPixelsX(385 * VB6.TwipsPerPixelX)
            Me.Height = VB6.TwipsToPixelsY(215 * VB6.TwipsPerPixelY)
        ElseIf InStr(1, UCase(strUrl), "ROTARYINDEXER", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Rotary Indexer Part Number"
            Me.Width = VB6.TwipsToPixelsX(500 * VB6.TwipsPerPixelX)
            Me.Height = VB6.TwipsToPixelsY(550 * VB6.TwipsPerPixelY)
            Me.Top = VB6.TwipsToPixelsY(200 * VB6.TwipsPerPixelY)
            Me.Left = VB6.TwipsToPixelsY(330 * VB6.TwipsPerPixelY)
        ElseIf InStr(1, UCase(strUrl), "POWERSIZING", vbTextCompare) > 0 Then
            Me.Text = "NordaZa - Power Sizing"
            Me.Width = VB6.TwipsToPixelsX(650 * VB6.TwipsPerPixelX)
            Me.Height = VB6.TwipsToPixelsY(350 * VB6.TwipsPerPixelY)
            Me.Top = VB6.TwipsToPixelsY(200 * VB6.TwipsPerPixelY)
            Me.Left = VB6.TwipsToPixelsY(330 * VB6.TwipsPerPixelY)
        End If
        ' Every navigation recenters the form from its current width and height, so the Top and
        ' Left values set in the branches above do not remain.
        Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)
        Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)
    End Sub

    ''' <summary>
    ''' Fetches the browser's OLE object from the ActiveX wrapper and gives it this form as client
    ''' site; this is how the browser reaches the IDocHostUIHandler members below.
    ''' </summary>
    Private Sub WebBrowser3_DocumentComplete(ByVal sender As System.Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles WebBrowser3.DocumentComplete
        If loadFlag = True Then
            Dim o As Object
            o = WebBrowser3.GetOcx()
            Dim oleOb As IOleObject
            oleOb = CType(o, IOleObject)
            oleOb.SetClientSite(Me)
            loadFlag = False
        End If
    End Sub
    Public Sub EnableModeless(ByVal fEnable As Integer) Implements IDocHostUIHandler.EnableModeless

    End Sub

    ''' <summary>
    ''' Drag-and-drop data passes through unchanged.
    ''' </summary>
    Public Function FilterDataObject(ByVal pDO As System.Windows.Forms.IDataObject) As System.Windows.Forms.IDataObject Implements IDocHostUIHandler.FilterDataObject
        Return pDO
    End Function

    Public Function GetDropTarget(ByRef pDropTarget As Object) As Object Implements IDocHostUIHandler.GetDropTarget
        Return Nothing
    End Function

    ''' <summary>
    ''' Each call builds a new ExternalMethods bound to WebBrowser3, with image dimensions 200 and
    ''' 500 and the coordinate display at 420, 170, and returns it as the object page script reaches
    ''' through window.external.
    ''' </summary>
    Public Function GetExternal() As Object Implements IDocHostUIHandler.GetExternal

        Dim coordinatesLoc As Short() = New Short(1) {}
        coordinatesLoc(0) = 420
        coordinatesLoc(1) = 170

        Dim myExternal As ExternalMethods = New ExternalMethods(Me.WebBrowser3)

        myExternal.SetImageDimensions(200, 500)
        myExternal.SetCoordinatesDisplayLocation(coordinatesLoc)

        Return myExternal

    End Function

    Public Sub GetHostInfo(ByRef pInfo As DOCHOSTUIINFO) Implements IDocHostUIHandler.GetHostInfo
    End Sub

    Public Sub GetOptionKeyPath(ByRef pchKey As String, ByVal dw As Integer) Implements IDocHostUIHandler.GetOptionKeyPath
    End Sub

    Public Sub HideUI() Implements IDocHostUIHandler.HideUI
    End Sub

    Public Sub OnDocWindowActivate(ByVal fActivate As Integer) Implements IDocHostUIHandler.OnDocWindowActivate
    End Sub

    Public Sub OnFrameWindowActivate(ByVal fActivate As Integer) Implements IDocHostUIHandler.OnFrameWindowActivate
    End Sub

    Public Sub ResizeBorder(ByRef prcBorder As tagRECT, ByVal pUIWindow As Integer, ByVal fRameWindow As Integer) Implements IDocHostUIHandler.ResizeBorder
    End Sub

    ''' <summary>
    ''' Returning 0 reports the menu as handled, so the browser shows no context menu of its own.
    ''' </summary>
    Public Function ShowContextMenu(ByVal dwID As Integer, ByRef ppt As tagPoint, ByVal pcmdtReserved As Object, ByVal pdispReserved As Object) As Integer Implements IDocHostUIHandler.ShowContextMenu
        Return 0
    End Function

    Public Sub ShowUI(ByVal dwID As Integer, ByRef pActiveObject As Object, ByRef pCommandTarget As Object, ByRef pFrame As Object, ByRef pDoc As Object) Implements IDocHostUIHandler.ShowUI
    End Sub

    Public Function TranslateAccelerator(ByRef lpMsg As tagMSG, ByRef pguidCmdGroup As System.Guid, ByVal nCmdID As Integer) As Integer Implements IDocHostUIHandler.TranslateAccelerator
        ' returning 1 leaves the keystroke to the browser, returning 0 swallows it

        With lpMsg
            ' Message 256 is WM_KEYDOWN and wParam 116 is F5, so a keyboard refresh is swallowed
            ' along with backspace; every other message goes back to the browser.
            If (CBool(.message = 256)) Then
                If CBool(.wParam = 116) Then
                    Return 0
                ElseIf CBool(.wParam = 8) Then 'blocks backspace
                    Return 0
                End If
            End If
        End With
        Return 1
    End Function

    Public Function TranslateUrl(ByVal dwTranslate As Integer, ByVal pchURLIn As String, ByRef ppchURLOut As String) As Integer Implements IDocHostUIHandler.TranslateUrl
        Return 0
    End Function

    Public Sub UpdateUI() Implements IDocHostUIHandler.UpdateUI
    End Sub
    ''' <summary>
    ''' Returns the form itself as the container; the remaining IOleClientSite and IOleDocumentSite
    ''' members do nothing.
    ''' </summary>
    Public Sub GetContainer(ByRef ppContainer As Object) Implements IOleClientSite.GetContainer
        ppContainer = Me
    End Sub
    Public Sub GetMoniker(ByVal dwAssign As Integer, ByVal dwWhichMoniker As Integer, ByRef ppmk As Object) Implements IOleClientSite.GetMoniker
    End Sub

    Public Sub OnShowWindow(ByVal fShow As Boolean) Implements IOleClientSite.OnShowWindow
    End Sub

    Public Sub RequestNewObjectLayout() Implements IOleClientSite.RequestNewObjectLayout
    End Sub

    Public Sub SaveObject() Implements IOleClientSite.SaveObject
    End Sub

    Public Sub ShowObject() Implements IOleClientSite.ShowObject
    End Sub

    Public Sub ActivateMe(ByRef pViewToActivate As Object) Implements IOleDocumentSite.ActivateMe
    End Sub
End Class
