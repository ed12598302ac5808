' Hosts an embedded web browser in an MDI child form that serves as the application's HTML front
' end, and keeps the parent window's menus and toolbar in step with the page being shown. On load
' it reads the command line and runs the parent's checks, then either opens a project or navigates
' to the default presentation page. BeforeNavigate2 handles "webcdbroker" URLs by passing them to
' WebBrowserBroker and cancelling the navigation. For other page changes it records the target
' page in the shared strHtmlName, tells the broker which page is being left and which is
' initializing, and DocumentComplete later reports completion. ValidateToolAndMenu and ShowMenus
' set menu state from the URL and from strHtmlName. Once registered as the browser's OLE client
' site, the form's IDocHostUIHandler members shape key handling, context menus and the
' window.external object.
Option Strict Off
Option Explicit On

#Const DEBUG = 1
Imports System.Runtime.InteropServices
Imports SELLARO_Sizing_Engine

Partial Public Class frmMain
    Implements IDocHostUIHandler
    Implements IOleClientSite
    Implements IOleDocumentSite

    ''' <summary>
    ''' Stays True until the form has been set as the browser's client site. If SetClientSite
    ''' throws, it remains True and the attempt is repeated on the next DocumentComplete.
    ''' </summary>
    Dim loadFlag As Boolean = True

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.MdiParent = MDIParent_Renamed
        ' Mono shows and loads an MDI child only once its parent is visible.
        MDIParent_Renamed.Show()
        ' Mono resizes an auto-sized child, maximized in a parent smaller than itself, back and forth
        ' for minutes or without end; Windows sizes a maximized MDI child to its parent.
        Me.AutoSize = False
    End Sub

    ''' <summary>
    ''' Turning KeyChar into a code and back leaves the key unchanged. A code of 0 marks the press
    ''' as handled, so it is swallowed.
    ''' </summary>
    Private Sub frmMain_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' When global debugging is on, this message box appears on every key press.
        If General.GlobalDebugOn = True Then
            MsgBox("KeyPress")
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub frmMain_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout

    End Sub

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Command() returns only the arguments after the executable, so a non-empty value is
        ' treated as a project path.
        CmdLine = Command()
        CmdLnLen = Len(CmdLine)

        ' Set before the checks below. The home page and application setup run only if the flag is
        ' still True after FileExtensionCheck and FormVersionCheckData, and it is cleared again
        ' afterwards in every case.
        MDIParent_Renamed.bRunningApplication = True

        ' With a previous instance running, command-line handling and initialisation are skipped,
        ' but the sizing and navigation below still run.
        If MDIParent_Renamed.PrevInstance = True Then

        Else

            If CmdLnLen <> 0 Then
                ' If the path ends in a quote, one character is cut from each end. For example,
                ' the 10-character "C:\a.prj" in quotes becomes Mid(CmdLine, 2, 8), which is
                ' C:\a.prj.
                If Strings.Right(CmdLine, 1) = Chr(34) Then
                    CmdLine = Mid(CmdLine, 2, Len(CmdLine) - 2)
                End If

                pProjName = CmdLine
                MDIParent_Renamed.FileExtensionCheck()
            End If

            MDIParent_Renamed.FormVersionCheckData()

            If MDIParent_Renamed.bRunningApplication = True Then
                SetPresentationHomePage()
                InitializeApplication()
            End If

        End If

        MDIParent_Renamed.bRunningApplication = False

        ' The form shrinks by 90 twips in width and 1050 in height. At 15 twips per pixel, 800 px
        ' is 12000 twips, then 11910, which converts back to 794 px. Abs keeps the result
        ' non-negative on a form smaller than the margin.
        Me.Width = VB6.TwipsToPixelsX(Math.Abs(VB6.PixelsToTwipsX(Me.Width) - 90))
        Me.Height = VB6.TwipsToPixelsY(Math.Abs(VB6.PixelsToTwipsY(Me.Height) - 1050))

        ' Sets starting position to left-top of the screen
        Me.Left = 0
        Me.Top = 0

        MDIParent_Renamed.Show()

        ' CodeBase is blanked around the about:blank navigation and set to the application folder
        ' afterwards, so the next navigation runs with that folder as CodeBase.
        WebBrowserHandle.IECtrlHandle = WebBrowser1
        WebBrowserHandle.CodeBase = ""
        WebBrowserHandle.Navigate2("about:blank")
        WebBrowserHandle.CodeBase = My.Application.Info.DirectoryPath

        ' When a project was passed, the blank page is reloaded and the project is opened instead
        ' of showing the default presentation page.
        If CmdLnLen <> 0 Then
            WebBrowserHandle.CodeBase = ""
            WebBrowserHandle.Navigate2("about:blank")
            WebBrowserHandle.CodeBase = My.Application.Info.DirectoryPath

            MDIParent_Renamed.doProjOpen()
        Else
            WebBrowserHandle.Navigate2("\Presentation\Default.htm")
        End If
    End Sub

    ''' <summary>
    ''' No Handles clause, so this runs only when called. The browser fills the form's width. Its
    ''' height loses the difference of two system metrics plus 2 pixels: a difference of 3 px gives
    ''' 5 px, or 75 twips at 15 twips per pixel.
    ''' </summary>
    Private Sub frmMain_Resize()
        WebBrowser1.Width = Me.Width

        WebBrowser1.Height = VB6.TwipsToPixelsY(Math.Abs(VB6.PixelsToTwipsY(Me.Height) - (GetSystemMetrics(31) - GetSystemMetrics(15) + 2) * VB6.TwipsPerPixelY))

        WebBrowser1.Left = 0
        WebBrowser1.Top = 0
    End Sub

    ''' <summary>
    ''' Sets the shared section flags from substrings of the URL, then enables or disables menus and
    ''' toolbar items for that section. The checks run in order SystemSizing, ProductCatalog,
    ''' ReferenceInfo, so a URL containing several takes the last match. A URL matching none leaves
    ''' the flags as they were.
    ''' </summary>
    Public Sub ValidateToolAndMenu(ByRef URL As Object)
        Dim Location As Short
        Dim bContinue As Boolean = False
        Dim sTemp As String

        URL = URL.ToString

        sTemp = UCase(URL)
        ' CompareMethod.Text makes the search case-insensitive.
        Location = InStr(1, URL, "SYSTEMSIZING", CompareMethod.Text)

        ' bContinue selects the home-page menu layout in ShowMenus. It is set whenever the current
        ' page name is home, whatever the URL.
        If UCase(strHtmlName) = "HOME.HTM" Then
            bContinue = True
        End If

        If Location > 0 Then
            bInsideSystemSizing = True
            bInsideProductCatalog = False
            bInsideReferenceInfo = False

            ' A home.htm URL with a fragment does not set bContinue; a plain home.htm URL does.
            If InStr(1, URL, "home.htm#", CompareMethod.Text) > 0 Then
                bInsideSystemSizing = True
            ElseIf InStr(1, URL, "home.htm", CompareMethod.Text) > 0 Then
                bContinue = True
            End If

            ' On preference pages entered from home, or with no page recorded in
            ' LeavingPreferences, the home layout is kept.
            If UCase(LeavingPreferences) = "HOME.HTM" Or LeavingPreferences = "" Then
                If UCase(strHtmlName) = "PREF_UNITS.HTM" Or UCase(strHtmlName) = "PREF_APP.HTM" Or UCase(strHtmlName) = "PREF_USER.HTM" Then
                    bContinue = True
                End If
            End If
        End If

        Location = InStr(1, URL, "ProductCatalog", CompareMethod.Text)
        If Location > 0 Then
            bInsideSystemSizing = False
            bInsideProductCatalog = True
            bInsideReferenceInfo = False
        End If

        Location = InStr(1, URL, "ReferenceInfo", CompareMethod.Text)
        If Location > 0 Then
            bInsideSystemSizing = False
            bInsideProductCatalog = False
            bInsideReferenceInfo = True
        End If

        ' Broker URLs apply the menus at once; the block below applies them again from the same
        ' flags.
        If InStr(1, URL, "webcdbroker", CompareMethod.Text) > 0 Then
            If bInsideSystemSizing Then
                Call ShowMenus(True, bContinue)
            Else
                Call ShowMenus(False)
            End If
        End If

        ' Quick search takes precedence over the section flags. Menus are disabled, then print,
        ' help and toolbar items 3 and 4 are turned back on.
        If bInsideQuickSearch Then
            Dim bPrintPage As Boolean = UCase(strHtmlName) = "QSPRINTPAGE.HTM"
            Dim bQsPrintListPage As Boolean = UCase(strHtmlName) = "QSPRINTLISTPAGE.HTM"
            Call ShowMenus(False)

            MDIParent_Renamed.mnuFilePrint.Enabled = True
            MDIParent_Renamed.mnuHelpIndex.Enabled = True
            MDIParent_Renamed.Toolbar1.Enabled = True
            MDIParent_Renamed.Toolbar1.Items.Item(3).Enabled = True
            MDIParent_Renamed.Toolbar1.Items.Item(4).Enabled = True
        ElseIf bInsideSystemSizing Then
            Call ShowMenus(True, bContinue)
        Else
            ' ShowMenus(False) enables printing, so it is switched off again here for pages
            ' outside every section.
            Call ShowMenus(False)
            MDIParent_Renamed.mnuFilePrint.Enabled = False
            MDIParent_Renamed.Toolbar1.Items.Item(3).Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' bVar drives the file, help and inertia menus and toolbar items 0, 1, 2 and 4. Print (the
    ''' menu and toolbar item 3) is enabled first and then overridden by the later rules. The
    ''' multi-axis rule runs last, so it wins over the home layout.
    ''' </summary>
    Private Sub ShowMenus(ByRef bVar As Boolean, _
                     Optional ByRef bHomePresent As Boolean = False)

        MDIParent_Renamed.mnuFileNew.Enabled = bVar
        MDIParent_Renamed.mnuFileOpen.Enabled = bVar
        MDIParent_Renamed.mnuFileSave.Enabled = bVar
        MDIParent_Renamed.mnuFileSaveAs.Enabled = bVar
        MDIParent_Renamed.mnuHelpIndex.Enabled = bVar
        MDIParent_Renamed.mnuInertiaCalc.Enabled = bVar
        MDIParent_Renamed.mnuFilePrint.Enabled = True
        MDIParent_Renamed.Toolbar1.Items.Item(3).Enabled = True

        ' Database update is offered only while the current page is home.
        If UCase(strHtmlName) = "HOME.HTM" Then
            MDIParent_Renamed.mnuUpdateDb.Enabled = True
        Else
            MDIParent_Renamed.mnuUpdateDb.Enabled = False
        End If

        Dim bPrintBtn As Boolean = UCase(strHtmlName) = "PRINTPAGE.HTM"
        ' The inertia menu stays off whenever bShowInertiaCalc is False, even when bVar is True.
        If bShowInertiaCalc = False Then
            MDIParent_Renamed.mnuInertiaCalc.Enabled = False
        End If

        MDIParent_Renamed.Toolbar1.Enabled = bVar
        MDIParent_Renamed.Toolbar1.Items.Item(0).Enabled = bVar
        MDIParent_Renamed.Toolbar1.Items.Item(1).Enabled = bVar
        MDIParent_Renamed.Toolbar1.Items.Item(2).Enabled = bVar
        MDIParent_Renamed.Toolbar1.Items.Item(4).Enabled = bVar

        If bVar And bPrintBtn Then
        End If

        ' Home layout: New, Open and Help are on; Save, Save As, Print and Update are off; toolbar
        ' items 0, 1 and 4 are on; items 2 and 3 are off.
        If bHomePresent And bVar Then
            MDIParent_Renamed.mnuFileNew.Enabled = True
            MDIParent_Renamed.mnuFileOpen.Enabled = True
            MDIParent_Renamed.mnuFileSave.Enabled = False
            MDIParent_Renamed.mnuFileSaveAs.Enabled = False
            MDIParent_Renamed.mnuFilePrint.Enabled = False
            MDIParent_Renamed.mnuHelpIndex.Enabled = True
            MDIParent_Renamed.mnuUpdateDb.Enabled = False
            MDIParent_Renamed.Toolbar1.Enabled = True
            MDIParent_Renamed.Toolbar1.Items.Item(0).Enabled = True
            MDIParent_Renamed.Toolbar1.Items.Item(1).Enabled = True
            MDIParent_Renamed.Toolbar1.Items.Item(2).Enabled = False
            MDIParent_Renamed.Toolbar1.Items.Item(3).Enabled = False
            MDIParent_Renamed.Toolbar1.Items.Item(4).Enabled = True
        End If

        ' just Disable the printing here
        If UCase(strHtmlName) = "MULTIAXISPAGE.HTM" Then
            MDIParent_Renamed.mnuFilePrint.Enabled = False
            MDIParent_Renamed.Toolbar1.Items.Item(3).Enabled = False
        End If

    End Sub

    Private Sub WebBrowser1_DocumentComplete1(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles WebBrowser1.DocumentComplete
        Dim Location As Short
        Dim sHtmlName As String
        Dim bDoIt As Boolean

        If loadFlag = True Then
            Dim BrowserObj As Object
            Try
                BrowserObj = CType(WebBrowser1, AxHost).GetOcx

                Dim browserInterface As IOleObject = CType(BrowserObj, IOleObject)
                ' Registering the form as client site makes the browser call this form's
                ' IDocHostUIHandler members.
                browserInterface.SetClientSite(Me)
                loadFlag = False
            Catch ex As Exception
                MsgBox("Unable to initialize web browser COM interface. The application might not function properly. " & _
                        "Error Message:" & ex.Message)
            End Try
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' This is to take care of restoring defaults for the favorites after the System Sizing page 
        ' Get the document name ie home.htm
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim strUrl As String = e.uRL.ToString

        ' Empty, catalog, reference and script URLs, and frames without a document, are not
        ' reported to the broker.
        If strUrl = "" Then
            Exit Sub
        End If

        If InStr(1, strUrl, "ProductCatalog") <> 0 Then
            Exit Sub
        End If

        If InStr(1, strUrl, "ReferenceInfo") <> 0 Then
            Exit Sub
        End If

        If e.pDisp.Document Is Nothing Then
            Exit Sub
        End If

        If UCase(Strings.Left(strUrl, 10)) = "JAVASCRIPT" Then
            Exit Sub
        End If

        If UCase(Strings.Left(strUrl, 7)) = "FILE://" Then
            strUrl = Replace(strUrl, "/", "\")
        End If

        Location = 0
        Location = InStrRev(strUrl, "\", , CompareMethod.Text)
        sHtmlName = UCase(Strings.Right(strUrl, Len(strUrl) - Location))

        If sHtmlName = "HOME.HTM" Then
            bDoIt = False
        End If

        ' Completion is reported with the page name only, uppercased and without its folder.
        WebBrowserBroker.HandleURLChange(sHtmlName, WebCDBroker.URL_HANDLE_STATE.STATE_URL_COMPLETE)

    End Sub

    ''' <summary>
    ''' Runs before every navigation. Its steps are ordered so the broker sees the page being left
    ''' before the page being entered.
    ''' </summary>
    Private Sub WebBrowser1_BeforeNavigate2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_BeforeNavigate2Event) Handles WebBrowser1.BeforeNavigate2
        Dim strUrl As String = e.uRL.ToString
        Dim Location As Integer
        Dim sHtmlName As String

        If General.GlobalDebugOn = True Then
            MsgBox(strUrl)
        End If

        Debug.Print(strUrl)

        ' This first call still uses the page name from the previous navigation, because
        ' strHtmlName is only updated further down.
        If Not UCase(Strings.Left(strUrl, 10)) = "JAVASCRIPT" Then
            'Home hook
            ValidateToolAndMenu(strUrl)
        End If

        ' URLs containing GLCONTROLS skip all remaining handling and navigate normally.
        If InStr(1, UCase(strUrl), "GLCONTROLS") Then
            Exit Sub
        End If

        ' Broker pseudo-URLs never load. The broker consumes the message and the menus are
        ' re-evaluated.
        If UCase(Strings.Left(strUrl, 11)) = "WEBCDBROKER" Then
            WebBrowserBroker.ConsumeMessage(strUrl)
            e.cancel = True
            ValidateToolAndMenu(strUrl)
        ElseIf InStr(UCase(strUrl), "PRODUCTCATALOG") Then
            If strInsType = "" Then
                Exit Sub
            End If

            If InStr(UCase(strUrl), "?") Or InStr(UCase(strUrl), "#") Or InStr(UCase(strUrl), ".") = 0 Or InStr(UCase(strUrl), "JAVASCRIPT:CLICKTEXTLINK(") Then
                Exit Sub
            End If

            If Not FileExists(strUrl) Then
                WebBrowser1.Navigate2(My.Application.Info.DirectoryPath & "\Presentation\CDNotFound.htm", "", "mainFrame", "", "")
                e.cancel = True
            Else

            End If

        ElseIf InStr(UCase(strUrl), "REFERENCEINFO") Then
            If strInsType = "" Then
                Exit Sub
            End If

            If InStr(UCase(strUrl), "?") Or InStr(UCase(strUrl), "#") Or InStr(UCase(strUrl), ".") = 0 Or InStr(UCase(strUrl), "JAVASCRIPT:LAUNCHDXF(") Or InStr(UCase(strUrl), "JAVASCRIPT:CLICKTEXTLINK(") Then
                Exit Sub
            End If

            If Not FileExists(strUrl) Then
                WebBrowser1.Navigate2(My.Application.Info.DirectoryPath & "\Presentation\CDNotFound.htm", "", "mainFrame", "", "")
                e.cancel = True
            End If
        Else
            ' Mid starts after the 11-character "javascript:" prefix and drops the final
            ' character, so "javascript:openPrintPage();" yields "openPrintPage()". Only the three
            ' print scripts go on; any other script exits.
            If UCase(Strings.Left(strUrl, 10)) = "JAVASCRIPT" Then
                If UCase(Mid(strUrl, 12, strUrl.Length - 12)) = "OPENPRINTPAGE()" Then
                    'Print page link from Home.htm
                    strUrl = "PRINTPAGE.HTM"
                ElseIf UCase(Mid(strUrl, 12, strUrl.Length - 12)) = "OPENQSPRINTLISTPAGE()" Then
                    strUrl = "QSPRINTLISTPAGE.HTM"
                ElseIf UCase(Mid(strUrl, 12, strUrl.Length - 12)) = "OPENQSPRINTPAGE()" Then
                    strUrl = "QSPRINTPAGE.HTM"
                Else
                    Exit Sub
                End If

            End If

            If e.pDisp.Document Is Nothing Then
                Exit Sub
            End If

            If UCase(Strings.Left(strUrl, 7)) = "FILE://" Then
                strUrl = Replace(strUrl, "/", "\")
            End If

            Location = 0
            Location = InStrRev(strUrl, "\", , CompareMethod.Text)
            ' The target's last segment goes into the shared strHtmlName in uppercase, and
            ' anything after the last "?" is split off. "SIZE.HTM?A=1" gives strHtmlName
            ' "SIZE.HTM" and strLoadFromURL "A=1". Without a query, strLoadFromURL keeps its
            ' earlier value.
            strHtmlName = UCase(Strings.Right(strUrl, Len(strUrl) - Location))

            Location = InStrRev(strHtmlName, "?", , CompareMethod.Text)

            If Location = 0 Then
            Else
                strLoadFromURL = Mid(strHtmlName, Location + 1, Len(strHtmlName) - Location)
            End If

            If Location > 0 Then
                strHtmlName = Strings.Left(strHtmlName, Location - 1)
            End If

            Location = 0

            ' The current document's URL is the page being left, and it is reduced to a bare name
            ' the same way.
            Dim sPrevHtmlName As String = e.pDisp.Document.url
            If UCase(Strings.Left(sPrevHtmlName, 7)) = "FILE://" Then
                sPrevHtmlName = Replace(sPrevHtmlName, "/", "\")
            End If
            Location = InStrRev(sPrevHtmlName, "\", , CompareMethod.Text)
            sHtmlName = UCase(Strings.Right(sPrevHtmlName, Len(sPrevHtmlName) - Location))

            Location = InStrRev(sHtmlName, "?", , CompareMethod.Text)

            If Location > 0 Then
                sHtmlName = Strings.Left(sHtmlName, Location - 1)
            End If

            If UCase(strHtmlName) = "PRINTPAGE.HTM" Then
                MDIParent_Renamed.mnuFilePrint.Enabled = True
                MDIParent_Renamed.Toolbar1.Items.Item(3).Enabled = True
            End If

            ' The units page value is reloaded from the INI file, or from the store itself, and
            ' written to the store before the page loads. The user page is refreshed only in INI
            ' mode.
            If UCase(strHtmlName) = "PREF_UNITS.HTM" Or UCase(strHtmlName) = "PREF_APP.HTM" Or UCase(strHtmlName) = "PREF_USER.HTM" Then
                If UCase(strHtmlName) = "PREF_UNITS.HTM" Then
                    Dim alldat As String
                    If bReadPrefFromINI = True Then
                        alldat = Read_ini.readINI("Units", "Unit", "SystemSizing.ini")
                    Else
                        alldat = General.SizingDataStore.GetSizingEntityValue("UNITPAGE")
                    End If
                    General.SizingDataStore.SetSizingEntityValue("UNITPAGE", alldat)
                End If

                If UCase(strHtmlName) = "PREF_USER.HTM" Then
                    If bReadPrefFromINI Then
                        Dim szUserInfo As String
                        szUserInfo = Read_ini.readINI("UserInfo", "UserInfo", "SystemSizing.ini")
                        General.SizingDataStore.SetSizingEntityValue("USERINFOPAGE", szUserInfo)
                    End If
                End If

                ' Moves between preference and print pages do not overwrite LeavingPreferences, so
                ' it keeps the page the user came from.
                If UCase(sHtmlName) <> "PREF_UNITS.HTM" And UCase(sHtmlName) <> "PREF_APP.HTM" And UCase(sHtmlName) <> "PREF_USER.HTM" And UCase(sHtmlName) <> "PRINTPAGE.HTM" Then
                    LeavingPreferences = sHtmlName
                End If
            End If

            ' The shared popup is closed before every page change.
            frmPopup.Close()

            ' A True return from the broker cancels the navigation and skips the initializing
            ' notice.
            If Not e.cancel Then _
                    e.cancel = WebBrowserBroker.HandleURLChange(sHtmlName, WebCDBroker.URL_HANDLE_STATE.STATE_URL_LEAVING)

            If strHtmlName = "HOME.HTM" Then
            End If

            If Not e.cancel Then _
                    e.cancel = WebBrowserBroker.HandleURLChange(strHtmlName, WebCDBroker.URL_HANDLE_STATE.STATE_URL_INITIALIZING)

            ' strUrl may now hold a mapped print page name rather than the real URL.
            ValidateToolAndMenu(strUrl)
        End If
    End Sub

    ''' <summary>
    ''' Print pages each get a new popup form, so several can be open at once. Other new windows
    ''' reuse the shared popup's browser. When bFlagIgnoreBrowser is set, ppDisp is left unset and
    ''' the flag is reset, so only one request is affected.
    ''' </summary>
    Private Sub WebBrowser1_NewWindow2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NewWindow2Event) Handles WebBrowser1.NewWindow2

        If General.bFlagIgnoreBrowser = False Then
            If strHtmlName = "PRINTPAGE.HTM" Or strHtmlName = "QSPRINTPAGE.HTM" Or strHtmlName = "QSPRINTLISTPAGE.HTM" Then
                Dim frmTemp As New frmPopup
                e.ppDisp = frmTemp.WebBrowser3.Application
            Else
                e.ppDisp = frmPopup.WebBrowser3.Application
            End If
        Else
            General.bFlagIgnoreBrowser = False
        End If

    End Sub

    Sub EnableModeless(ByVal fEnable As Integer) Implements IDocHostUIHandler.EnableModeless

    End Sub

    ''' <summary>
    ''' Data objects pass through unchanged.
    ''' </summary>
    Function FilterDataObject(ByVal pDO As System.Windows.Forms.IDataObject) As System.Windows.Forms.IDataObject Implements IDocHostUIHandler.FilterDataObject

        Return pDO

    End Function

    Function GetDropTarget(ByRef pDropTarget As Object) As Object Implements IDocHostUIHandler.GetDropTarget

        Return Nothing

    End Function

    Function GetExternal() As Object Implements IDocHostUIHandler.GetExternal

        ' Script on the page reaches window.external through this object, and a new one is built
        ' on each call.
        Return New ExternalMethods(Me.WebBrowser1)

    End Function

    Sub GetHostInfo(ByRef pInfo As DOCHOSTUIINFO) Implements IDocHostUIHandler.GetHostInfo

    End Sub

    Sub GetOptionKeyPath(ByRef pchKey As String, ByVal dw As Integer) Implements IDocHostUIHandler.GetOptionKeyPath

    End Sub

    Sub HideUI() Implements IDocHostUIHandler.HideUI

    End Sub

    Sub OnDocWindowActivate(ByVal fActivate As Integer) Implements IDocHostUIHandler.OnDocWindowActivate

    End Sub

    Sub OnFrameWindowActivate(ByVal fActivate As Integer) Implements IDocHostUIHandler.OnFrameWindowActivate

    End Sub

    Sub ResizeBorder(ByRef prcBorder As tagRECT, ByVal pUIWindow As Integer, ByVal fRameWindow As Integer) Implements IDocHostUIHandler.ResizeBorder

    End Sub

    Function ShowContextMenu(ByVal dwID As Integer, ByRef ppt As tagPoint, ByVal pcmdtReserved As Object, ByVal pdispReserved As Object) As Integer Implements IDocHostUIHandler.ShowContextMenu

        ' Returning S_OK tells MSHTML the host showed the menu, so the browser's own context menu
        ' never appears.
        Return 0
    End Function

    Sub ShowUI(ByVal dwID As Integer, ByRef pActiveObject As Object, ByRef pCommandTarget As Object, ByRef pFrame As Object, ByRef pDoc As Object) Implements IDocHostUIHandler.ShowUI

    End Sub

    Function TranslateAccelerator(ByRef lpMsg As tagMSG, ByRef pguidCmdGroup As System.Guid, ByVal nCmdID As Integer) As Integer Implements IDocHostUIHandler.TranslateAccelerator

        'Handle F5 and BACKSPACE key.
        If lpMsg.message = &H100 Then
            ' Returning S_OK for these key-downs marks them handled, so the browser neither
            ' refreshes nor goes back. Returning S_FALSE lets the browser process every other
            ' message.
            If lpMsg.wParam = &H74 Then Return 0
            If lpMsg.wParam = &H8 Then Return 0
        End If

        Return 1

    End Function

    Function TranslateUrl(ByVal dwTranslate As Integer, ByVal pchURLIn As String, ByRef ppchURLOut As String) As Integer Implements IDocHostUIHandler.TranslateUrl

        Return 0

    End Function

    Sub UpdateUI() Implements IDocHostUIHandler.UpdateUI

    End Sub

    Sub GetContainer(ByRef ppContainer As Object) Implements IOleClientSite.GetContainer

        ' The form itself is the container reported to the browser.
        ppContainer = Me

    End Sub

    Sub GetMoniker(ByVal dwAssign As Integer, ByVal dwWhichMoniker As Integer, ByRef ppmk As Object) Implements IOleClientSite.GetMoniker

    End Sub

    Sub OnShowWindow(ByVal fShow As Boolean) Implements IOleClientSite.OnShowWindow

    End Sub

    Sub RequestNewObjectLayout() Implements IOleClientSite.RequestNewObjectLayout

    End Sub

    Sub SaveObject() Implements IOleClientSite.SaveObject

    End Sub

    Sub ShowObject() Implements IOleClientSite.ShowObject

    End Sub

    Sub ActivateMe(ByRef pViewToActivate As Object) Implements IOleDocumentSite.ActivateMe

    End Sub

End Class
