Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports Microsoft.VisualBasic
Imports mshtml
Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports quavavia
Partial Friend Class WebCDBroker

    ''' <summary>
    ''' Page states passed to HandleURLChange and HandlePage. With LEAVING, a page's data moves from
    ''' the browser into the sizing store. With INITIALIZING, store data goes into the page object
    ''' and its HTML is regenerated. COMPLETE has no branch of its own in HandlePage.
    ''' </summary>
    Public Enum URL_HANDLE_STATE
        STATE_URL_LEAVING = 1
        STATE_URL_INITIALIZING = 2
        STATE_URL_COMPLETE = 3
    End Enum
    ''' <summary>
    ''' Suppression flag for HandleURLChange. Zero lets calls through. A value above 3
    ''' (ShowQSResultsFor sets 4) is lowered to 3 by the next call, and a value of 1 to 3 is cleared
    ''' only by a call that arrives with that same state. A call made while the flag is non-zero
    ''' moves no page data and returns False.
    ''' </summary>
    Public bIgnoreURL As URL_HANDLE_STATE
    ''' <summary>
    ''' Axis name used in the page title, built by HandlePage from pFileName with the folder and the
    ''' ".msz" extension removed.
    ''' </summary>
    Public strAxisName As String

    ''' <summary>
    ''' ANSI kernel32 imports. CopyFile is called with bFailIfExists 0, so an existing target is
    ''' overwritten. DeleteFile removes an existing target before an export writes to the same name.
    ''' </summary>
    Private Declare Function CopyFile Lib "kernel32" Alias "CopyFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal bFailIfExists As Integer) As Integer
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Private Declare Function DeleteFile Lib "kernel32" Alias "DeleteFileA" (ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Last page name or URL handed to HandleURLChange; SavePageData normalises it and replays a
    ''' LEAVING call for it.
    ''' </summary>
    Private mvarCurrPageName As String
    Private mPage As String

    ''' <summary>
    ''' Starts as "2" from Class_Initialize and is overwritten by whatever value the page passes to
    ''' checkStatus.
    ''' </summary>
    Public [checked] As String
    ''' <summary>
    ''' Backing field for the additionalString property; nothing else in this class reads or writes
    ''' it.
    ''' </summary>
    Private mAdditionalString As String
    Dim TempPage As String
    ''' <summary>
    ''' Word automation instance created by InitializeWordObject and used by ExportToWord and
    ''' QSExportToWord; the exporters call Quit on it and set it back to Nothing when they finish.
    ''' </summary>
    Private objWordApp As Word.Application

    Public Sub SavePageData()

        'If page is saving data, then we need to strip off the GET
        'strings and so on from the url to enable the code which
        'loads the data against the page

        Dim intPos As Short

        If UCase(Microsoft.VisualBasic.Left(mvarCurrPageName, 7)) = "FILE://" Then
            mvarCurrPageName = Replace(mvarCurrPageName, "/", "\")
            intPos = 0
            ' InStrRev gives the position of the last backslash, or 0 when there is none, which
            ' keeps the whole string; Right then takes everything after that position.
            intPos = InStrRev(mvarCurrPageName, "\", -1, CompareMethod.Text)
            mvarCurrPageName = UCase(Microsoft.VisualBasic.Right(mvarCurrPageName, Len(mvarCurrPageName) - intPos))

            ' The query is searched after the upper-casing, so "?X=1" is found as well; Left up to
            ' intPos - 1 drops the "?" itself.
            intPos = InStrRev(mvarCurrPageName, "?", -1, CompareMethod.Text)

            If intPos > 0 Then
                mvarCurrPageName = Microsoft.VisualBasic.Left(mvarCurrPageName, intPos - 1)
            End If

        End If

        HandleURLChange(mvarCurrPageName, URL_HANDLE_STATE.STATE_URL_LEAVING)

    End Sub

    ''' <summary>
    ''' Moves data between one late-bound page object and the sizing store under the key
    ''' strKeyString. On INITIALIZING the page receives a store string, the presentation path and a
    ''' title, then regenerates its HTML. On LEAVING, the data the browser page returns is stored
    ''' under the key. The object must expose setPageData, PresentationPath, setAppName and
    ''' generateHTML; these are resolved at run time because Option Strict is off.
    ''' </summary>
    Private Sub HandlePage(ByRef objInComming As Object, ByRef strKeyString As String, ByRef inState As URL_HANDLE_STATE)

        Dim strFeedback As String
        Select Case inState
            Case URL_HANDLE_STATE.STATE_URL_COMPLETE
                'SHOULD NEVER HAPPEN
            Case URL_HANDLE_STATE.STATE_URL_INITIALIZING

                'SET THE PAGE DATA
                'Using the complete string returned from the internal store

                If strKeyString = "PRINTPAGE" Then
                    ' The print page gets the complete string including inertia data. The three
                    ' quick search keys get only the QUICKSEARCHPAGE entity followed by the
                    ' UNITPAGE entity. Every other key gets the complete string without inertia
                    ' data.
                    strFeedback = General.SizingDataStore.GetCompleteStringWithInertia()
                Else
                    If strKeyString = "QUICKSEARCHPAGE" Or strKeyString = "QS_RESULTSPAGE" Or strKeyString = "QS_PRINTPAGE" Then
                        strFeedback = General.SizingDataStore.GetSizingEntityValue("QUICKSEARCHPAGE") & General.SizingDataStore.GetSizingEntityValue("UNITPAGE")
                    Else
                        strFeedback = General.SizingDataStore.GetCompleteString()
                    End If
                End If

                objInComming.setPageData(strFeedback)

                If General.GlobalDebugOn = True Then MsgBox(strFeedback)

                objInComming.PresentationPath = General.PRESENTATIONPATH

                ' The title reads "project - axis". Example: strProjName "Line A" and pFileName
                ' "C:\Work\Axis1.msz" give "C:\Work\Axis1", then "Axis1", so setAppName receives
                ' "Line A - Axis1". A pFileName without ".msz" makes Left receive -1 and throw;
                ' the Catch then clears the title.
                Try
                    If strProjName = "" Then
                        objInComming.setAppName("")
                    Else
                        strAxisName = Microsoft.VisualBasic.Left(pFileName, InStr(1, pFileName, ".msz", CompareMethod.Binary) - 1)
                        strAxisName = strAxisName.Substring(strAxisName.LastIndexOf(Path.DirectorySeparatorChar) + 1)
                        objInComming.setAppName(strProjName & " - " & strAxisName)
                    End If
                Catch ex As Exception
                    objInComming.setAppName("")
                End Try

                objInComming.generateHTML()

            ' The LEAVING case reads the browser through GetPageData and overwrites the whole
            ' entity; the page object passed in is not used in this branch.
            Case URL_HANDLE_STATE.STATE_URL_LEAVING
                'MUST DRAW DATA FROM THE WEB PAGE HERE
                General.SizingDataStore.SetSizingEntityValue(strKeyString, General.WebBrowserHandle.GetPageData)

        End Select

    End Sub

    ''' <summary>
    ''' Central dispatcher, called for each page transition with an upper-case page name such as
    ''' "LOAD.HTM" and a state. It saves or restores the page's entity through HandlePage and
    ''' applies page-specific edits to the SYSTEMPAGE string. It returns True only when the Load
    ''' page is left with an orientation outside -90 to 90 degrees, and False otherwise. Any
    ''' run-time error jumps to BailOutIgnore, which ends the call with False and skips the
    ''' remaining steps, including the closing INI refresh.
    ''' </summary>
    Public Function HandleURLChange(ByRef strURL As String, ByRef intURLState As URL_HANDLE_STATE) As Boolean

        Dim intAgain As String
        Dim ospos As Integer
        Dim pdtlpos As Integer
        Dim motorstringinfile As String
        Dim motorstring As String
        Dim sysstring As String
        Dim loadstring As String
        Dim unitstring As String
        Dim propaginfo As String

        On Error GoTo BailOutIgnore

        ' Example of the ignore branch: with bIgnoreURL = 4, a call sets it to 3. With bIgnoreURL
        ' = 2, an INITIALIZING call resets it to 0, while a LEAVING call leaves it at 2. In each
        ' case no page data moves.
        If bIgnoreURL > 0 Then
            If bIgnoreURL > 3 Then
                bIgnoreURL = URL_HANDLE_STATE.STATE_URL_COMPLETE
            Else
                If bIgnoreURL = intURLState Then
                    bIgnoreURL = 0
                End If
            End If
            HandleURLChange = False
        Else
            If GlobalDebugOn = True Then
                MsgBox(strURL & " -- Status -- " & intURLState)
            End If


            'Store off the current page...
            mvarCurrPageName = strURL

            'First, see if any page data needs to be saved before we move

            Select Case strURL
                ' Search page data moves first. The results page's solution indices are then
                ' reset, on entering and on leaving the search page alike.
                Case "QUICKSEARCH.HTM"
                    HandlePage(objQuickSearch, "QUICKSEARCHPAGE", intURLState)

                    objQSResultsPage.resetSolutionIndices()

                ' On leaving the solution list, the selected motor, drive and voltage are written
                ' into the QUICKSEARCHPAGE entity first. HandlePage then stores the browser's data
                ' under QS_RESULTSPAGE.
                Case "QSSOLUTIONLIST.HTM"
                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING Then
                        AddMotorDriveToQSPref()
                    End If

                    HandlePage(objQSResultsPage, "QS_RESULTSPAGE", intURLState)

                Case "QSSOLUTIONDETAIL.HTM"
                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING Then
                        AddMotorDriveToQSPref()
                    End If

                    HandlePage(objQSResultsPage, "QS_RESULTSPAGE", intURLState)

                ' Both quick search print pages share objQSPrintPage and the QS_PRINTPAGE key. The
                ' print page type set on the object is the only difference between this case and
                ' the next.
                Case "QSPRINTPAGE.HTM"
                    objQSPrintPage.setPrintPageType("QSPRINTPAGE")

                    HandlePage(objQSPrintPage, "QS_PRINTPAGE", intURLState)

                Case "QSPRINTLISTPAGE.HTM"
                    objQSPrintPage.setPrintPageType("QSPRINTLISTPAGE")

                    HandlePage(objQSPrintPage, "QS_PRINTPAGE", intURLState)

                ' After leaving, the reduction page object is refreshed from the complete store
                ' string, and a string that is only the bare
                ' "CmpSizeMechanicalComponentParameters=" prefix is sent as empty. Component names
                ' 1 and 2 are copied to strReducer1 and strReducer2 in either state.
                Case "REDUCTION.HTM"

                    HandlePage(objReductionPage, "REDUCTIONPAGE", intURLState)

                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING Then
                        propaginfo = General.SizingDataStore.GetCompleteString()
                        If propaginfo = "CmpSizeMechanicalComponentParameters=" Then
                            propaginfo = ""
                        End If
                        objReductionPage.setPageData(propaginfo)
                    End If

                    strReducer1 = objReductionPage.getComponentName(1)
                    strReducer2 = objReductionPage.getComponentName(2)

                ' On INITIALIZING, strLoad takes component 4 of the load page. ConvertAngleValue
                ' then runs in both states, folding a stored orientation above 90 or below -90 by
                ' subtracting 360 before the range check that follows.
                Case "LOAD.HTM"
                    HandlePage(objLoadPage, "LOADPAGE", intURLState)
                    If intURLState = URL_HANDLE_STATE.STATE_URL_INITIALIZING Then
                        strLoad = objLoadPage.getComponentName(4)
                    End If

                    Call ConvertAngleValue()

                    'If All the fields in the Load page are filled, then store the data
                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING Then
                        propaginfo = General.SizingDataStore.GetCompleteString()
                        objLoadPage.setPageData(propaginfo)

                        ' Returning True here leaves the function before GetSelectionStringfromINI
                        ' runs at the end.
                        If CheckAngleRange() = False Then
                            HandleURLChange = True
                            Exit Function
                        Else
                            'Do nothing
                        End If
                    End If

                ' The safety margin block, the text from SAFEMARG_RATIO up to but not including
                ' APPLICATION_NAME, is copied before HandlePage replaces SYSTEMPAGE with the
                ' page's own data. After validation it is spliced back in, unless bReadPrefFromINI
                ' is set. This keeps the stored margins whatever the System page returned.
                Case "SYSTEM.HTM"

                    sysstring = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
                    ospos = InStr(1, sysstring, "SAFEMARG_RATIO", CompareMethod.Text)
                    pdtlpos = InStr(ospos, sysstring, "APPLICATION_NAME", CompareMethod.Text)
                    ' Both InStr calls need SAFEMARG_RATIO to come before APPLICATION_NAME in the
                    ' string. Mid then takes pdtlpos - ospos characters, so the saved block stops
                    ' just before the second key.
                    intAgain = Mid(sysstring, ospos, pdtlpos - ospos)

                    HandlePage(objSystemPage, "SYSTEMPAGE", intURLState)

                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING Then
                        ' Validation runs on the page's data before the old margin block is put
                        ' back, so the spliced-in block is not validated here.
                        General.SizingDataStore.ValidateSizingStore()
                        If General.bReadPrefFromINI = False Then
                            sysstring = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
                            ospos = InStr(1, sysstring, "SAFEMARG_RATIO", CompareMethod.Text)
                            pdtlpos = InStr(ospos, sysstring, "APPLICATION_NAME", CompareMethod.Text)

                            motorstringinfile = Mid(sysstring, 1, ospos - 1)
                            motorstring = Mid(sysstring, pdtlpos, Len(sysstring))

                            sysstring = motorstringinfile & intAgain & motorstring

                            General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", sysstring)

                        End If
                    End If

                ' On INITIALIZING, the profile unit is generated once and guarded by
                ' bProfileUnitGenerated. LoadMSLoad, ChangeToRotary, ChangeToLinear,
                ' ResetAllProfile and UpdateAppUnitSystem clear that flag, which forces
                ' regeneration on the next visit. On LEAVING, the profile object receives the
                ' complete store string.
                Case "MULTISEGMENTMOTION.HTM"
                    HandlePage(objProfilePage, "PROFILEPAGE", intURLState)

                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING Then
                        propaginfo = General.SizingDataStore.GetCompleteString()
                        objProfilePage.setPageData(propaginfo)
                    Else
                        If intURLState = URL_HANDLE_STATE.STATE_URL_INITIALIZING Then
                            If bProfileUnitGenerated = False Then
                                objProfilePage.isFileAvailable(True)
                                objProfilePage.ReadFromIni(bProfileUnitFromIniReqd)
                                objProfilePage.generateProfileUnit()
                                bProfileUnitGenerated = True
                            End If
                        End If
                    End If


                ' Entering the results page first applies the INI defaults for selection and
                ' safety margin. Leaving it writes the current motor, drive and voltage into
                ' SYSTEMPAGE before HandlePage stores RESULTPAGE.
                Case "RESULTS.HTM"
                    If intURLState = URL_HANDLE_STATE.STATE_URL_INITIALIZING Then
                        GetSelectionStringfromINI()
                        GetSafetyMarginStringfromINI()
                    End If

                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING Then
                        AddMotorDriveToPref()
                    End If

                    HandlePage(objResultPage, "RESULTPAGE", intURLState)

                ' UNITPAGE is saved on leaving only when bPrefApplied was set by
                ' UpdateAppUnitSystem, so a plain visit writes nothing. When LeavingPreferences is
                ' HOME.HTM, the page object is flagged and bPrefApplied is cleared on entry.
                Case "PREF_UNITS.HTM"

                    If intURLState = URL_HANDLE_STATE.STATE_URL_INITIALIZING Then
                        If UCase(LeavingPreferences) = "HOME.HTM" Then
                            bPrefApplied = False
                            objUnitPage.setPrefLastPageFlag()
                        Else
                            objUnitPage.resetPrefLastPageFlag()
                        End If

                        HandlePage(objUnitPage, "UNITPAGE", intURLState)

                    End If

                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING And bPrefApplied = True Then
                        HandlePage(objUnitPage, "UNITPAGE", intURLState)
                        bPrefApplied = False
                    End If

                    If intURLState = URL_HANDLE_STATE.STATE_URL_INITIALIZING Then
                        GetSelectionStringfromINI()
                    End If

                ' When the user applied changes, leaving this page splices the browser's safety
                ' margin text into SYSTEMPAGE in place of the SAFEMARG_RATIO to APPLICATION_NAME
                ' block; no SAFETYMARGINPAGE entity is stored.
                Case "PREF_APP.HTM"

                    If intURLState = URL_HANDLE_STATE.STATE_URL_INITIALIZING Then
                        If UCase(LeavingPreferences) = "HOME.HTM" Then
                            objSafetyMarginPage.setPrefLastPageFlag()
                        Else
                            objSafetyMarginPage.resetPrefLastPageFlag()
                        End If

                        GetSafetyMarginStringfromINI()

                        HandlePage(objSafetyMarginPage, "SAFETYMARGINPAGE", intURLState)
                    ElseIf intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING And bPrefApplied = True Then
                        intAgain = WebBrowserHandle.GetPageData()
                        sysstring = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
                        ospos = InStr(1, sysstring, "SAFEMARG_RATIO", CompareMethod.Text)
                        pdtlpos = InStr(ospos, sysstring, "APPLICATION_NAME", CompareMethod.Text)
                        motorstringinfile = Mid(sysstring, 1, ospos - 1)
                        motorstring = Mid(sysstring, pdtlpos, Len(sysstring))
                        sysstring = motorstringinfile & intAgain & motorstring
                        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", sysstring)
                        bPrefApplied = False
                    End If


                ' Same save-on-apply pattern as the units page. Here bPrefApplied comes from
                ' UpdateUserInfoSystem and the data is stored under USERINFOPAGE.
                Case "PREF_USER.HTM"
                    If intURLState = URL_HANDLE_STATE.STATE_URL_INITIALIZING Then

                        If UCase(LeavingPreferences) = "HOME.HTM" Then
                            objUserInfoPage.setPrefLastPageFlag()
                        Else
                            objUserInfoPage.resetPrefLastPageFlag()
                        End If

                        HandlePage(objUserInfoPage, "USERINFOPAGE", intURLState)

                    End If

                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING And bPrefApplied = True Then
                        HandlePage(objUserInfoPage, "USERINFOPAGE", intURLState)
                        bPrefApplied = False
                    End If

                    If intURLState = URL_HANDLE_STATE.STATE_URL_INITIALIZING Then
                        GetSafetyMarginStringfromINI()
                    End If

                ' Leaving the print page turns the print menu and toolbar item 4 back on and
                ' re-reads the INI safety margin before HandlePage stores PRINTPAGE.
                Case "PRINTPAGE.HTM"
                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING Then
                        MDIParent_Renamed.mnuFilePrint.Enabled = True
                        MDIParent_Renamed.Toolbar1.Items(4).Enabled = True
                        GetSafetyMarginStringfromINI()
                    End If

                    HandlePage(objPrintPage, "PRINTPAGE", intURLState)

                ' Entering Home clears every store entity except SYSTEMPAGE and UNITPAGE, which
                ' are read first and written back after the reset.
                Case "HOME.HTM"

                    If intURLState = URL_HANDLE_STATE.STATE_URL_INITIALIZING Then
                        loadstring = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
                        unitstring = General.SizingDataStore.GetSizingEntityValue("UNITPAGE")
                        General.SizingDataStore.ResetAllEntities()
                        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", loadstring)
                        General.SizingDataStore.SetSizingEntityValue("UNITPAGE", unitstring)
                    End If

                    HandlePage(objHomePage, "HOMEPAGE", intURLState)

                    'If the page is being left, then store the load type
                    If intURLState = URL_HANDLE_STATE.STATE_URL_LEAVING Then

                        ' Leaving Home writes the load type chosen through AppNew, AxisNew or
                        ' ProjNew (strLoadFromURL), or LEADSCREW when it is empty. The head keeps
                        ' "LOAD_TYPE=1~" (9 + 3 = 12 characters), and the tail starts at the next
                        ' "~" searched from one character later. Example: "LOAD_TYPE=1~BELT~0~"
                        ' with CYLINDER becomes "LOAD_TYPE=1~CYLINDER~0~".
                        sysstring = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")

                        If sysstring <> "" Then
                            ospos = InStr(1, sysstring, "LOAD_TYPE", CompareMethod.Text)
                            pdtlpos = InStr(ospos + 13, sysstring, "~", CompareMethod.Text)
                            motorstringinfile = Mid(sysstring, 1, ospos - 1 + 12)
                            motorstring = Mid(sysstring, pdtlpos, Len(sysstring))

                            If strLoadFromURL.Equals("") Then
                                sysstring = motorstringinfile & "LEADSCREW" & motorstring
                            Else
                                sysstring = motorstringinfile & strLoadFromURL & motorstring
                            End If
                            ' The three rotary loads also set APPLICATION_TYPE to ROTARY. The head
                            ' kept is "APPLICATION_TYPE=1~" (16 + 3 = 19 characters). Any other
                            ' load leaves APPLICATION_TYPE as it was.
                            If strLoadFromURL.Equals("CYLINDER") Or strLoadFromURL.Equals("ROTARYTABLE") Or strLoadFromURL.Equals("ROTARYINDEXER") Then
                                ospos = InStr(1, sysstring, "APPLICATION_TYPE", CompareMethod.Text)
                                pdtlpos = InStr(ospos + 20, sysstring, "~", CompareMethod.Text)
                                motorstringinfile = Mid(sysstring, 1, ospos - 1 + 19)
                                motorstring = Mid(sysstring, pdtlpos, Len(sysstring))
                                sysstring = motorstringinfile & "ROTARY" & motorstring
                            End If

                            General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", sysstring)
                        End If

                        ' initializeQuickSearch switches on strHtmlName, not on the strURL it is
                        ' given.
                        initializeQuickSearch(strURL)
                    End If
            End Select
            ' Every call that is not suppressed and does not end early through an error or the
            ' Load angle check finishes here. This step swaps a placeholder safety margin block in
            ' SYSTEMPAGE for the INI value.
            GetSelectionStringfromINI()

            HandleURLChange = False
        End If
        Exit Function


        'Here's where we might get code, just in case we want to ignore...
BailOutIgnore:

    End Function
    ''' <summary>
    ''' Re-initialises the three quick search page objects when the global current page is
    ''' QUICKSEARCH.HTM; for any other page it does nothing.
    ''' </summary>
    Public Sub initializeQuickSearch(ByRef strURL As String)
        Select Case General.strHtmlName
            Case "QUICKSEARCH.HTM"
                objQSPrintPage.initializePage()
                objQuickSearch.initializePage()
                objQSResultsPage.initializePage()
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Runs a command encoded in a navigated URL by calling a public method of this class by name.
    ''' The first 12 characters are skipped, the name is the text before "(", and the text inside
    ''' the parentheses is split on commas. With no comma the method gets one string, with one comma
    ''' two, and with more commas five. CallByName resolves the name at run time, so renaming a
    ''' public method here breaks any URL that names it.
    ''' </summary>
    Public Sub ConsumeMessage(ByRef inUrl As String)

        Dim strActionName As String
        Dim ActPos As Integer
        Dim EndPos As Integer
        Dim strParams As String

        ' Example: when the text from the 13th character is "AppOpen(Demo)", strActionName becomes
        ' "AppOpen" and strParams becomes "Demo".
        strActionName = Mid(inUrl, 13)
        strParams = ""

        ActPos = InStr(1, strActionName, "(", CompareMethod.Text)
        EndPos = InStrRev(")", strActionName, -1, CompareMethod.Text)
        EndPos = Len(strActionName) - EndPos

        strParams = (Mid(strActionName, ActPos + 1, EndPos - ActPos - 1))
        strActionName = Microsoft.VisualBasic.Left(strActionName, ActPos - 1)

        If GlobalDebugOn = True Then
            MsgBox(strActionName & " Param: " & strParams)
        End If

        Dim pPar As Integer
        Dim pParOne As String
        Dim pParTwo As String
        Dim pParThree As String
        Dim pParFour As String
        Dim pParFive As String

        ' Example: "a,b" calls the method with "a" and "b". "a" alone goes to the final branch as
        ' a single argument.
        pPar = InStr(1, strParams, ",", CompareMethod.Text)
        If pPar > 0 Then
            pParOne = Mid(strParams, 1, pPar - 1)
            strParams = Microsoft.VisualBasic.Right(strParams, Len(strParams) - pPar)
            pPar = InStr(1, strParams, ",", CompareMethod.Text)
            If pPar > 0 Then
                pParTwo = Mid(strParams, 1, pPar - 1)
                strParams = Microsoft.VisualBasic.Right(strParams, Len(strParams) - pPar)
                pPar = InStr(1, strParams, ",", CompareMethod.Text)
                pParThree = Mid(strParams, 1, pPar - 1)
                strParams = Microsoft.VisualBasic.Right(strParams, Len(strParams) - pPar)
                pPar = InStr(1, strParams, ",", CompareMethod.Text)
                pParFour = Mid(strParams, 1, pPar - 1)
                pParFive = Mid(strParams, pPar + 1, Len(strParams))
                CallByName(Me, strActionName, CallType.Method, pParOne, pParTwo, pParThree, pParFour, pParFive)
            Else
                pParTwo = strParams
                CallByName(Me, strActionName, CallType.Method, pParOne, pParTwo)
            End If
        Else
            CallByName(Me, strActionName, CallType.Method, strParams)
        End If

    End Sub

    ''' <summary>
    ''' Replaces every "INDEXING" in SYSTEMPAGE with "MULTISEG", not just one entry, then reloads
    ''' the motion page. inVoid is not read; ConsumeMessage needs a one-string signature to call it.
    ''' </summary>
    Public Sub ChangeToMultiSeg(ByRef inVoid As String)

        Dim strpath As String

        strpath = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        strpath = Replace(strpath, "INDEXING", "MULTISEG")
        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strpath)
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiSegmentMotion.htm")

    End Sub
    ''' <summary>
    ''' Expects "app~mech~dynamics~entityPath", and each of the first three fields must end in "~";
    ''' otherwise the user is told and nothing else happens. Example: "1~2~3~INERTIA_X" gives "1",
    ''' "2", "3" and the entity path "INERTIA_X". The inertia page then receives the original text
    ''' plus "~" and that entity's value.
    ''' </summary>
    Public Sub LaunchInertiaCalc(ByRef strLaunchPrameters As String)

        Dim strAppType, strMechType, strDynamicsType As String

        Dim strDummyPath As String
        Dim strInertiaCalcParams As String

        Dim pPar As Short
        Dim strRemainingParams As String

        strRemainingParams = strLaunchPrameters
        pPar = InStr(1, strRemainingParams, "~", CompareMethod.Text)
        If pPar <= 0 Then
            MsgBox("Invalid input to Inertia Calculator Launcher ! Aborting Operation !", MsgBoxStyle.Exclamation, General.strReleaseID)
            Exit Sub
        End If

        strAppType = Mid(strRemainingParams, 1, pPar - 1)
        strRemainingParams = Mid(strRemainingParams, pPar + 1, Len(strRemainingParams))

        pPar = -1
        pPar = InStr(1, strRemainingParams, "~", CompareMethod.Text)

        If pPar <= 0 Then
            MsgBox("Invalid input to Inertia Calculator Launcher ! Aborting Operation !", MsgBoxStyle.Exclamation, General.strReleaseID)
            Exit Sub
        End If

        strMechType = Mid(strRemainingParams, 1, pPar - 1)
        strRemainingParams = Mid(strRemainingParams, pPar + 1, Len(strRemainingParams))

        pPar = -1
        pPar = InStr(1, strRemainingParams, "~", CompareMethod.Text)
        If pPar <= 0 Then
            MsgBox("Invalid input to Inertia Calculator Launcher ! Aborting Operation !", MsgBoxStyle.Exclamation, General.strReleaseID)
            Exit Sub
        End If

        strDynamicsType = Mid(strRemainingParams, 1, pPar - 1)
        strRemainingParams = Mid(strRemainingParams, pPar + 1, Len(strRemainingParams))

        strDummyPath = strRemainingParams
        ' The entity path is registered in the store with an empty value before it is read for the
        ' parameter string.
        SizingDataStore.CreateNewSizingEntity(strDummyPath, "")
        strInertiaCalcParams = strLaunchPrameters & "~" & SizingDataStore.GetSizingEntityValue(strDummyPath)

        ' The inertia page object writes its HTML and is uninitialised before the hidden
        ' "LaunchInertiaHandle" input of the current document is clicked, which hands control to
        ' the page's own script.
        Dim objWebCDCordination As New quavavia.velsavan.InertiaPage
        objWebCDCordination.setPageData(strInertiaCalcParams)
        objWebCDCordination.generateHTML()
        objWebCDCordination.uninitializePage()

        Dim HtmDoc As mshtml.HTMLDocument = WebBrowserHandle.IECtrlHandle.Document

        Dim intxtPartSelected As Object = HtmDoc.getElementsByTagName("INPUT").item("LaunchInertiaHandle")

        If HtmDoc Is Nothing Then
            If GlobalDebugOn = True Then MsgBox("Incorrect Page Format....Inertia Calculator Handle not found...")
            Exit Sub

        End If
        intxtPartSelected.onclick()

    End Sub

    ''' <summary>
    ''' Reverse of ChangeToMultiSeg: every "MULTISEG" in SYSTEMPAGE becomes "INDEXING" before the
    ''' same motion page is reloaded.
    ''' </summary>
    Public Sub ChangeToIndexing(ByRef inVoid As String)

        Dim strpath As String

        strpath = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        strpath = Replace(strpath, "MULTISEG", "INDEXING")
        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strpath)
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiSegmentMotion.htm")

    End Sub
    ''' <summary>
    ''' Switches every LINEAR in SYSTEMPAGE to ROTARY. A prompt appears only when a profile exists
    ''' beyond the empty "CmpSizeMotionProfileParameters=#!!#" form. With no prompt, strRetain keeps
    ''' its default of 0, which is not Cancel, so the switch goes ahead. The switch clears
    ''' PROFILEPAGE and marks the profile unit for regeneration from the INI. Load.htm is reloaded
    ''' whether or not the user cancelled.
    ''' </summary>
    Public Sub ChangeToRotary(ByRef inVoid As String)

        Dim strtmppath As String
        Dim strpath As String
        Dim strProString As String
        Dim strExtraLinePos As String
        Dim strRetain As MsgBoxResult

        strProString = General.SizingDataStore.GetSizingEntityValue("PROFILEPAGE")

        If strProString <> "" Then
            If strProString <> "CmpSizeMotionProfileParameters=#!!#" Then
                strRetain = MsgBox("Change of Load from Linear type to Rotary type has been detected! " & Chr(13) & "This will cause a entire Profile page to reset.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, General.strReleaseID)
            End If
        End If

        If strRetain <> MsgBoxResult.Cancel Then
            'Call some function to reset all
            strtmppath = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
            strtmppath = Replace(strtmppath, "LINEAR", "ROTARY")
            General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strtmppath)
            objProfilePage.isFileAvailable(True)
            bProfileUnitFromIniReqd = True
            bProfileUnitGenerated = False
            General.SizingDataStore.SetSizingEntityValue("PROFILEPAGE", "")

        Else
            'Stay on the System page
        End If

        objProfilePage.setPageData(General.SizingDataStore.GetCompleteString())
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Load.htm")

    End Sub
    ''' <summary>
    ''' Mirror of ChangeToRotary: every ROTARY in SYSTEMPAGE becomes LINEAR, with the same prompt,
    ''' reset and reload.
    ''' </summary>
    Public Sub ChangeToLinear(ByRef inVoid As String)

        Dim strtmppath As String
        Dim strpath As String
        Dim strProString As String
        Dim strExtraLinePos As String
        Dim strRetain As MsgBoxResult

        strProString = General.SizingDataStore.GetSizingEntityValue("PROFILEPAGE")

        If strProString <> "" Then
            If strProString <> "CmpSizeMotionProfileParameters=#!!#" Then
                strRetain = MsgBox("Change of Load from Rotary type to Linear type has been detected! " & Chr(13) & "This will cause a entire Profile page to reset.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, General.strReleaseID)
            End If
        End If

        If strRetain <> MsgBoxResult.Cancel Then
            'Call some function to reset all
            strtmppath = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
            strtmppath = Replace(strtmppath, "ROTARY", "LINEAR")
            General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strtmppath)
            objProfilePage.isFileAvailable(True)
            bProfileUnitFromIniReqd = True
            bProfileUnitGenerated = False
            General.SizingDataStore.SetSizingEntityValue("PROFILEPAGE", "")
        Else
            'Stay on the System page
        End If


        objProfilePage.setPageData(General.SizingDataStore.GetCompleteString())
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Load.htm")

    End Sub

    ''' <summary>
    ''' Shows one results view. The current motor and drive are saved first, inString becomes the
    ''' RESULTS_VIEWMODE value, SYSTEMPAGE is pushed to the system page object, and the results page
    ''' is rendered for that number before the browser refreshes. inString must convert with CInt.
    ''' </summary>
    Public Sub ShowResultsFor(ByRef inString As String)

        AddMotorDriveToPref()
        Dim currSysSzStr, headStr, tailStr As String
        Dim ospos, pdtlpos As Integer
        currSysSzStr = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        ' The head keeps the first 20 characters from the key, and the tail starts at the next "~"
        ' searched from there. Example: "RESULTS_VIEWMODE=1~~0~0~" with inString "3" becomes
        ' "RESULTS_VIEWMODE=1~~3~0~".
        ospos = InStr(1, currSysSzStr, "RESULTS_VIEWMODE", CompareMethod.Text)
        pdtlpos = InStr(ospos + 20, currSysSzStr, "~", CompareMethod.Text)
        headStr = Mid(currSysSzStr, 1, ospos - 1 + 20)
        tailStr = Mid(currSysSzStr, pdtlpos, Len(currSysSzStr))

        currSysSzStr = headStr & inString & tailStr

        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", currSysSzStr)
        objSystemPage.setPageData(currSysSzStr)

        objResultPage.setPageParameters(CInt(inString))
        objResultPage.generateHTML()

        WebBrowserHandle.IECtrlHandle.Refresh()

    End Sub

    ''' <summary>
    ''' -111 and -999 select the solution list; any other number selects that solution and the
    ''' detail page. The view mode is written into QUICKSEARCHPAGE in the same way as
    ''' ShowResultsFor. bIgnoreURL is set to 4 before navigating, so HandleURLChange skips the
    ''' transitions that follow.
    ''' </summary>
    Public Sub ShowQSResultsFor(ByRef inString As String)

        Dim currSysSzStr, headStr, tailStr As String
        Dim ospos, pdtlpos As Integer
        If inString = "-111" Or inString = "-999" Then
            'Display Your Intial Page, i.e. the one you come to when not showing a particular solution or details
        Else
            objQSResultsPage.setCurrentSolution(CInt(inString))
        End If

        AddMotorDriveToQSPref()

        currSysSzStr = General.SizingDataStore.GetSizingEntityValue("QUICKSEARCHPAGE")
        ospos = InStr(1, currSysSzStr, "RESULTS_VIEWMODE", CompareMethod.Text)
        pdtlpos = InStr(ospos + 20, currSysSzStr, "~", CompareMethod.Text)
        headStr = Mid(currSysSzStr, 1, ospos - 1 + 20)
        tailStr = Mid(currSysSzStr, pdtlpos, Len(currSysSzStr))

        currSysSzStr = headStr & inString & tailStr

        General.SizingDataStore.SetSizingEntityValue("QUICKSEARCHPAGE", currSysSzStr)
        objQuickSearch.setPageData(currSysSzStr)

        objQSResultsPage.setPageParameters(CInt(inString))
        objQSResultsPage.generateHTML()

        ' Writes the motion profile to a CSV file. The user is asked for a name until it ends in
        ' CSV, and the existing-file case is handled as in the Word exports. objEIPage.doExport
        ' then receives the complete store string, the target path and strSegmentCount. The
        ' function returns the dialog result, or None when it leaves early or on an error.
        bIgnoreURL = 4
        If inString = "-111" Or inString = "-999" Then
            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\QSSolutionList.htm")
        Else
            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\QSSolutionDetail.htm")
        End If

    End Sub

    ''' <summary>
    ''' Builds the feedback page for one motor. The motor text is wrapped in MotorPartSTART and
    ''' MotorPartEND markers ahead of the complete store string, the page is generated and released,
    ''' and "Feedback.htm" opens in a new window named "Feedback" from the current document.
    ''' </summary>
    Public Sub ShowFeedbackFor(ByRef sMotor As String, ByRef sPage As String)
        Dim objMotorNotOnResult As New quavavia.feedback.Feedback()
        Dim strFeedback As String = "MotorPartSTART" & sMotor & "MotorPartEND" & General.SizingDataStore.GetCompleteString()
        Dim HtmDoc As mshtml.HTMLDocument
        Dim oNewWindow As Object
        Dim itmcat As Short
        Dim vertpos As Short
        objMotorNotOnResult.initializePage()
        objMotorNotOnResult.setPageName(sPage)
        objMotorNotOnResult.setPageData(strFeedback)
        objMotorNotOnResult.generateHTML()
        objMotorNotOnResult.uninitializePage()
        itmcat = (VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / VB6.TwipsPerPixelX - 400) / 2
        vertpos = (VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) / VB6.TwipsPerPixelY - 200) / 2
        HtmDoc = WebBrowserHandle.IECtrlHandle.Document
        oNewWindow = HtmDoc.parentWindow.open("Feedback.htm", "Feedback", "menubar=no,status=no,titlebar=no,toolbar=no", False)

    End Sub

    ''' <summary>
    ''' Saves through the main window, then refreshes tool and menu state for the broker context.
    ''' </summary>
    Public Sub AppSave(ByRef inString As String)

        MDIParent_Renamed.doFileSave()
        frmMain.ValidateToolAndMenu("webcdbroker")

    End Sub

    ''' <summary>
    ''' Sets pFileName to "Untitled Application" before the same doFileSave call that AppSave uses.
    ''' </summary>
    Public Sub AppSaveas(ByRef inString As String)

        pFileName = "Untitled Application"
        MDIParent_Renamed.doFileSave()

    End Sub

    ''' <summary>
    ''' Records the load type; HandleURLChange writes it into LOAD_TYPE when Home is next left.
    ''' </summary>
    Public Sub AppNew(ByRef inString As String)


        strLoadFromURL = inString

    End Sub

    ''' <summary>
    ''' With bProdSetPresent, the load type is forced to ROTARYINDEXER whatever the page passed.
    ''' </summary>
    Public Sub AxisNew(ByRef inString As String)

        If bProdSetPresent = True Then
            strLoadFromURL = "ROTARYINDEXER"
        Else
            strLoadFromURL = inString
        End If

        MDIParent_Renamed.doAxisNew("Add", "", False)

    End Sub
    ''' <summary>
    ''' The decoded axis name is placed in currAxisName before the naming dialog opens modally.
    ''' </summary>
    Public Sub RenameAxis(ByRef inString As String)
        currAxisName = Replace(inString, "%20", " ")
        frmGetAxisName.ShowDialog()
    End Sub
    ''' <summary>
    ''' The default load for an inserted axis is LEADSCREW without bProdSetPresent and ROTARYINDEXER
    ''' with it. The %20-decoded inString is handed to doAxisNew as the insert target.
    ''' </summary>
    Public Sub AxisInsert(ByRef inString As String)

        If bProdSetPresent = False Then
            strLoadFromURL = "LEADSCREW"
        Else
            strLoadFromURL = "ROTARYINDEXER"
        End If
        inString = Replace(inString, "%20", " ")
        MDIParent_Renamed.doAxisNew("Insert", inString, False)

    End Sub

    ''' <summary>
    ''' Only Yes deletes. The axis is removed from both the multi-axis XML and the power sizing XML,
    ''' and the browser returns to the multi-axis page with strHtmlName set to match.
    ''' </summary>
    Public Sub AxisDelete(ByRef inString As String)

        inString = Replace(inString, "%20", " ")

        Dim strAxisNameFromFileName As String
        Dim intRetAns As MsgBoxResult

        intRetAns = MsgBox("Do you want to delete the axis ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.Question, strReleaseID)

        If intRetAns = MsgBoxResult.Yes Then 'Delete
            objProjectHandler.UpdateMultiAxisDetailXML("Delete", inString, "")
            objPowSizingHandler.UpdatePowerSizingXML("Delete", inString, "")

            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiAxisPage.htm")
            strHtmlName = "MULTIAXISPAGE.HTM"

        ElseIf intRetAns = MsgBoxResult.No Then 'Cancel
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Clears strAppName. When LeavingPreferences is HOME.HTM, the application name is cleared too
    ''' and the browser goes Home. Otherwise the main window's exit runs and bExitApp is set.
    ''' </summary>
    Public Sub ExitApplication(ByRef inString As String)
        strAppName = ""
        If UCase(LeavingPreferences) = "HOME.HTM" Then
            strApplicationName = ""
            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Home.htm")
        Else
            MDIParent_Renamed.doFileExit()
            bExitApp = True
        End If

    End Sub

    ''' <summary>
    ''' Forwards to the main window's project exit.
    ''' </summary>
    Public Sub ExitProj(ByRef inString As String)

        MDIParent_Renamed.doProjExit()

    End Sub

    ''' <summary>
    ''' Forwards to the main window's axis exit.
    ''' </summary>
    Public Sub ExitAxis(ByRef inString As String)

        MDIParent_Renamed.doAxisExit()

    End Sub
    ''' <summary>
    ''' Empty input falls back to "Untitled Application"; any other text is %20-decoded into
    ''' pFileName.
    ''' </summary>
    Public Sub AppOpen(ByRef inString As String)

        If inString <> "" Then
            pFileName = Replace(inString, "%20", " ")
        Else
            pFileName = "Untitled Application"
        End If
    End Sub
    ''' <summary>
    ''' The axis file is taken from the temporary folder. Example: "Axis%201" becomes the temp
    ''' folder path followed by "Axis 1.msz", since GetTempPath ends with a separator.
    ''' </summary>
    Public Sub AxisOpen(ByRef inString As String, Optional ByRef strPageType As String = "")

        inString = Replace(inString, "%20", " ")
        pFileName = System.IO.Path.GetTempPath & inString & ".msz"
        MDIParent_Renamed.doAxisOpen(inString, strPageType)

    End Sub
    ''' <summary>
    ''' Empty input keeps the previous pProjName before the project is opened.
    ''' </summary>
    Public Sub ProjOpen(ByRef inString As String)

        If inString <> "" Then
            pProjName = Replace(inString, "%20", " ")
        End If

        MDIParent_Renamed.doProjOpen()

    End Sub
    ''' <summary>
    ''' Given text becomes the load type. Empty input keeps ROTARYINDEXER and turns any other
    ''' earlier value into LEADSCREW.
    ''' </summary>
    Public Sub ProjNew(ByRef inString As String)

        If inString <> "" Then
            strLoadFromURL = inString
        Else
            If strLoadFromURL <> "ROTARYINDEXER" Then
                strLoadFromURL = "LEADSCREW"
            End If
        End If

        MDIParent_Renamed.doProjNew()

    End Sub
    ''' <summary>
    ''' inString is recorded as the load type, even when empty, before the project is saved.
    ''' </summary>
    Public Sub ProjSave(ByRef inString As String)

        strLoadFromURL = inString
        MDIParent_Renamed.doProjSave()

    End Sub
    ''' <summary>
    ''' Clears the dialog's file name and resets pProjName to "Untitled Project" before the same
    ''' project save.
    ''' </summary>
    Public Sub ProjSaveAs(ByRef inString As String)

        MDIParent_Renamed.CommonDialog1Save.FileName = ""

        pProjName = "Untitled Project"
        MDIParent_Renamed.doProjSave()

    End Sub
    ''' <summary>
    ''' inString is a %20-encoded full path, used both as pProjName and as the file to delete. Only
    ''' an existing file prompts. On Yes, the MRU entry is removed and the file is deleted, and an
    ''' exception from either step shows one message.
    ''' </summary>
    Public Sub ProjDelete(ByRef inString As String)

        Dim prfFile As String
        Dim intRetAns As MsgBoxResult

        pProjName = Replace(inString, "%20", " ")
        prfFile = pProjName

        If File.Exists(prfFile) = True Then
            intRetAns = MsgBox("Do you want to delete the Project ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.Question, strReleaseID)
            If intRetAns = MsgBoxResult.Yes Then

                Try
                    Read_ini.DeleteMRUItem(pProjName)
                    Kill(prfFile)
                Catch ex As Exception
                    intRetAns = MsgBox("The file could not be deleted !", , strReleaseID)
                End Try

            End If
        Else
            MsgBox("        File Not Found !        ", , strReleaseID)
        End If

    End Sub
    ''' <summary>
    ''' Only the axis name is %20-decoded; displayMode is passed through as received.
    ''' </summary>
    Public Sub UpdateDisplayMode(ByRef axisName As String, ByRef displayMode As String)
        axisName = Replace(axisName, "%20", " ")
        objProjectHandler.UpdateDisplayModeInXML(axisName, displayMode)
    End Sub
    ''' <summary>
    ''' Forwards to the main window's help.
    ''' </summary>
    Public Sub AppHelp(ByRef inString As String)
        MDIParent_Renamed.doHelp()
    End Sub

    ''' <summary>
    ''' Clicks the hidden txtInertiaOutput input and reads its Value afterwards, expecting
    ''' "entityPath~data". The text is split at the first "~" and the data is %20-decoded. Example:
    ''' "INERTIA_X~J%201" stores "J 1" under "INERTIA_X". The incoming InertiaData is replaced by
    ''' the page's value.
    ''' </summary>
    Public Sub StoreInertiaData(ByRef InertiaData As String)

        Dim HtmDoc As mshtml.HTMLDocument
        Dim intxtinertiaoutput As Object
        Dim pPar As Short
        Dim ApplyTo As String

        HtmDoc = WebBrowserHandle.IECtrlHandle.Document
        intxtinertiaoutput = HtmDoc.getElementsByTagName("INPUT").item("txtInertiaOutput")

        If HtmDoc Is Nothing Then
            If GlobalDebugOn = True Then MsgBox("Incorrect Page Format....Selection Page Handle not found...")
            Exit Sub
        Else
            intxtinertiaoutput.onClick()
            ApplyTo = intxtinertiaoutput.Value
            InertiaData = ApplyTo
            pPar = InStr(1, InertiaData, "~", CompareMethod.Text)
            If pPar <= 0 Then
                MsgBox("Invalid input to Inertia Calculator Data Saver ! Aborting Operation !", MsgBoxStyle.Exclamation, strReleaseID)
                Exit Sub
            End If
            ApplyTo = Mid(InertiaData, 1, pPar - 1)
            InertiaData = Mid(InertiaData, pPar + 1, Len(InertiaData))
            InertiaData = Replace(InertiaData, "%20", " ")
            SizingDataStore.SetSizingEntityValue(ApplyTo, InertiaData)
        End If

    End Sub
    ''' <summary>
    ''' Empty dispatch target, kept callable through ConsumeMessage.
    ''' </summary>
    Public Sub ChangeToShowPref(ByRef inVoid As String)

    End Sub

    ''' <summary>
    ''' Replaces every "~SHOW~" in SYSTEMPAGE with "~HIDE~", so any entry holding that value is
    ''' changed, not only one.
    ''' </summary>
    Public Sub ChangeToHidePref(ByRef inVoid As String)

        Dim strpath As String
        strpath = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        strpath = Replace(strpath, "~SHOW~", "~HIDE~")
        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strpath)

    End Sub

    ''' <summary>
    ''' Applies units chosen on the preference page. The hidden webcdintfhandle input is clicked,
    ''' and its Value is then stored as UNITPAGE and handed to the unit page object. Outside an open
    ''' application, the value is also written to SystemSizing.ini under [Units] Unit and becomes
    ''' the global default.
    ''' </summary>
    Public Sub UpdateAppUnitSystem(ByRef inString As String)

        Dim HtmDoc As mshtml.HTMLDocument
        Dim intwebcdintfhandle As Object 'MSHTML.HTMLInputElement
        Dim strTempPath As String
        Dim strSection, strKey, strFilename As String


        HtmDoc = WebBrowserHandle.IECtrlHandle.Document
        intwebcdintfhandle = HtmDoc.getElementsByTagName("INPUT").item("webcdintfhandle")

        If HtmDoc Is Nothing Then
            If GlobalDebugOn = True Then MsgBox("Incorrect Page Format....Unit Page Handle not found...")
            Exit Sub
        End If

        If intwebcdintfhandle Is Nothing Then
            If GlobalDebugOn = True Then MsgBox("Incorrect Page Format....Unit Page Handle not found...")
            Exit Sub
        End If

        ' Value is read after the click, so whatever the click handler leaves in the input is what
        ' gets stored.
        intwebcdintfhandle.onClick()
        strTempPath = intwebcdintfhandle.Value

        SizingDataStore.SetSizingEntityValue("UNITPAGE", strTempPath)
        objUnitPage.setPageData(strTempPath)
        ' bReadPrefFromINI is cleared after an explicit apply, so the System-page branch of
        ' HandleURLChange splices the stored safety margins back in and
        ' GetSafetyMarginStringfromINI returns early, unless LeavingPreferences is HOME.HTM.
        bReadPrefFromINI = False

        If bInsideApplication = False Then
            strSection = "Units"
            strKey = "Unit"
            strFilename = "SystemSizing.ini"
            Read_ini.writeINI(strSection, strKey, strTempPath, strFilename)

            GlobalUnitSelection = strTempPath

        End If
        SizingDataStore.ConvertUnits()

        bPrefApplied = True

        bProfileUnitGenerated = False

        objProfilePage.isFileAvailable(True)
        bProfileUnitFromIniReqd = True
        objProfilePage.generateProfileUnit()
        ChangePreftoApp("")

    End Sub

    ''' <summary>
    ''' Same flow as UpdateAppUnitSystem for user info, stored under USERINFOPAGE and in [UserInfo]
    ''' UserInfo. It sets bPrefApplied and returns through ChangeInfotoApp, without unit conversion
    ''' or profile regeneration.
    ''' </summary>
    Public Sub UpdateUserInfoSystem(ByRef inString As String)

        Dim HtmDoc As mshtml.HTMLDocument
        Dim intwebcdintfhandle As Object 'MSHTML.HTMLInputElement
        Dim strTempPath As String
        Dim strSection, strKey, strFilename As String


        HtmDoc = WebBrowserHandle.IECtrlHandle.Document
        intwebcdintfhandle = HtmDoc.getElementsByTagName("INPUT").item("webcdintfhandle")

        If HtmDoc Is Nothing Then
            If GlobalDebugOn = True Then MsgBox("Incorrect Page Format....Unit Page Handle not found...")
            Exit Sub
        End If

        If intwebcdintfhandle Is Nothing Then
            If GlobalDebugOn = True Then MsgBox("Incorrect Page Format....Unit Page Handle not found...")
            Exit Sub
        End If

        intwebcdintfhandle.onClick()
        strTempPath = intwebcdintfhandle.Value
        SizingDataStore.SetSizingEntityValue("USERINFOPAGE", strTempPath)
        objUserInfoPage.setPageData(strTempPath)
        bReadPrefFromINI = False

        If bInsideApplication = False Then
            strSection = "UserInfo"
            strKey = "UserInfo"
            strFilename = "SystemSizing.ini"
            Read_ini.writeINI(strSection, strKey, strTempPath, strFilename)

            GlobalUserInfoSelection = strTempPath
        End If

        bPrefApplied = True

        ChangeInfotoApp("")
    End Sub

    ''' <summary>
    ''' Writes an APPLICATION_NAME entry built from the file name, without its folder or ".msz".
    ''' Example: pFileName "C:\Work\Axis1.msz" gives "APPLICATION_NAME=1~Axis1~0~0~0~true&lt;&gt;".
    ''' An empty SYSTEMPAGE starts from strPreference.
    ''' </summary>
    Public Sub AddAppNameToPref()

        Dim DBSelfromGenericPref, DBSelfromFilePref, newpref, endPref, middlePref As String
        Dim ospos, pdtlpos, brkloc As Integer

        'set to blank
        DBSelfromGenericPref = ""

        'search for apllication name in the generic filters
        brkloc = InStrRev(pFileName, Path.DirectorySeparatorChar)
        ' Taking the text after the last separator makes the entry hold only the file name. When
        ' pFileName has no separator, brkloc is 0 and the whole string is kept.
        DBSelfromFilePref = Mid(pFileName, brkloc + 1, Len(pFileName))
        If InStr(1, DBSelfromFilePref, ".msz", CompareMethod.Text) Then
            DBSelfromFilePref = Replace(DBSelfromFilePref, ".msz", "")
        End If
        DBSelfromGenericPref = "APPLICATION_NAME=1~" & DBSelfromFilePref & "~0~0~0~true<>"

        newpref = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")

        If newpref = "" Then
            newpref = strPreference
        End If

        ' An existing entry is replaced from its key to just past the first following "true<>"
        ' (pdtlpos + 6 skips "true" and "<>"). With no entry, the new one goes before the last
        ' single quote in the string.
        ospos = InStr(1, newpref, "APPLICATION_NAME=", CompareMethod.Text)

        If ospos = 0 Then
            ospos = InStrRev(newpref, "'", , CompareMethod.Text)
            endPref = Mid(newpref, ospos, Len(newpref))
        Else
            pdtlpos = InStr(ospos, newpref, "true", CompareMethod.Text)
            endPref = Mid(newpref, pdtlpos + 6, Len(newpref))
        End If
        middlePref = Mid(newpref, 1, ospos - 1)
        newpref = middlePref & DBSelfromGenericPref & endPref
        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", newpref)


    End Sub

    ''' <summary>
    ''' Replaces the span from MOTOR_PARTNO up to, but not including, RESULTS_SORTFIELD with motor,
    ''' drive and voltage entries read from the results page. Anything else inside that span is
    ''' dropped. An empty SYSTEMPAGE starts from strPreference.
    ''' </summary>
    Public Sub AddMotorDriveToPref()

        Dim currSysSzStr, headStr, tailStr, motorDriveStr As String
        Dim ospos, pdtlpos As Integer
        currSysSzStr = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")

        If currSysSzStr = "" Then
            currSysSzStr = General.strPreference
        End If

        motorDriveStr = "MOTOR_PARTNO=1~" & objResultPage.getCurrentMotorName & "~0~0~0~true<>"

        motorDriveStr = motorDriveStr & "DRIVE_PARTNO=1~" & objResultPage.getCurrentDriveName & "~0~0~0~true<>"

        motorDriveStr = motorDriveStr & "CURRENT_SYSVOLTAGE=1~" & objResultPage.getCurrentSysVoltage & "~0~0~0~true<>"

        ' Both keys must be present in this order; InStr returns 0 for a missing key, and the Mid
        ' arithmetic then no longer brackets the span.
        ospos = InStr(1, currSysSzStr, "MOTOR_PARTNO", CompareMethod.Text)
        pdtlpos = InStr(ospos, currSysSzStr, "RESULTS_SORTFIELD", CompareMethod.Text)
        headStr = Mid(currSysSzStr, 1, ospos - 1)
        tailStr = Mid(currSysSzStr, pdtlpos, Len(currSysSzStr))

        currSysSzStr = headStr & motorDriveStr & tailStr

        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", currSysSzStr)

    End Sub
    ''' <summary>
    ''' Quick search counterpart of AddMotorDriveToPref. It works on QUICKSEARCHPAGE and replaces
    ''' the span from CURRENT_MOTOR_MODEL up to RESULTS_VIEWMODE with entries taken from the quick
    ''' search results page.
    ''' </summary>
    Public Sub AddMotorDriveToQSPref()

        Dim currSysSzStr, headStr, tailStr, motorDriveStr As String
        Dim ospos, pdtlpos As Integer
        currSysSzStr = General.SizingDataStore.GetSizingEntityValue("QUICKSEARCHPAGE")

        If currSysSzStr = "" Then
            currSysSzStr = General.strPreference
        End If

        motorDriveStr = "CURRENT_MOTOR_MODEL=1~" & objQSResultsPage.getCurrentMotorName & "~0~0~0~true<>"

        motorDriveStr = motorDriveStr & "CURRENT_AMP_MODEL=1~" & objQSResultsPage.getCurrentDriveName & "~0~0~0~true<>"

        motorDriveStr = motorDriveStr & "CURRENT_SYSVOLTAGE=1~" & objQSResultsPage.getCurrentSysVoltage & "~0~0~0~true<>"


        ospos = InStr(1, currSysSzStr, "CURRENT_MOTOR_MODEL", CompareMethod.Text)
        pdtlpos = InStr(ospos, currSysSzStr, "RESULTS_VIEWMODE", CompareMethod.Text)
        headStr = Mid(currSysSzStr, 1, ospos - 1)
        tailStr = Mid(currSysSzStr, pdtlpos, Len(currSysSzStr))

        currSysSzStr = headStr & motorDriveStr & tailStr

        General.SizingDataStore.SetSizingEntityValue("QUICKSEARCHPAGE", currSysSzStr)

    End Sub
    ''' <summary>
    ''' From either preference page named in LeavingAppInfo, it goes straight to the units page.
    ''' Otherwise it first records the current page in LeavingPreferences, re-enables printing, and
    ''' then opens the units page.
    ''' </summary>
    Public Sub AppPreferences(ByRef inString As String)

        If LeavingAppInfo = "SystemSizing/PREF_UNITS.htm" Or LeavingAppInfo = "SystemSizing/Pref_App.htm" Then
            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\PREF_UNITS.htm")
        Else
            Dim HtmDoc As mshtml.HTMLDocument
            Dim posofnewwin As Short, lengthofnewwin As Short


            HtmDoc = WebBrowserHandle.IECtrlHandle.Document
            LeavingPreferences = HtmDoc.url
            posofnewwin = InStr(1, LeavingPreferences, "SystemSizing", CompareMethod.Text)
            lengthofnewwin = InStr(posofnewwin, LeavingPreferences, "?", CompareMethod.Text)

            If lengthofnewwin < 1 Then
                lengthofnewwin = Len(LeavingPreferences) + 1
            End If

            LeavingPreferences = Mid(LeavingPreferences, posofnewwin, lengthofnewwin - posofnewwin)

            MDIParent_Renamed.mnuFilePrint.Enabled = True
            MDIParent_Renamed.Toolbar1.Items(4).Enabled = True
            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\PREF_UNITS.htm")
        End If
    End Sub
    ''' <summary>
    ''' Only an empty argument navigates back to the page stored in LeavingPreferences; the Update
    ''' methods call it with "".
    ''' </summary>
    Public Sub ChangePreftoApp(ByRef inString As String)

        If inString <> "" Then

        Else

            WebBrowserHandle.Navigate2("/Presentation/SystemSizing/" & LeavingPreferences)
        End If

    End Sub

    ''' <summary>
    ''' Unless LeavingPreferences is the user preference page, the current page is recorded in
    ''' LeavingAppInfo, cut like in AppPreferences. From the splash or Home page the user is asked
    ''' to define parameters. Otherwise, except from the print or user preference page,
    ''' Pref_User.htm opens only when SYSTEMPAGE holds data.
    ''' </summary>
    Public Sub AppInfo1(ByRef inString As String)

        Dim lengthofnewwin As Short, posofnewwin As Short
        If LeavingPreferences = "SystemSizing/Pref_User.htm" Then

        Else
            LeavingAppInfo = (WebBrowserHandle.IECtrlHandle.Document.Url.ToString())
            posofnewwin = InStr(1, LeavingAppInfo, "SystemSizing", CompareMethod.Text)
            lengthofnewwin = InStr(posofnewwin, LeavingAppInfo, "?", CompareMethod.Text)
            If lengthofnewwin < 1 Then
                lengthofnewwin = Len(LeavingAppInfo) + 1
            End If
            LeavingAppInfo = Mid(LeavingAppInfo, posofnewwin, lengthofnewwin - posofnewwin)
        End If


        If LeavingAppInfo = "SystemSizing/anim_splash.htm" Or LeavingAppInfo = "SystemSizing/Home.htm" Then

            MsgBox("Please define Application parameters", MsgBoxStyle.Information, strApplicationName)

        Else

            If LeavingAppInfo <> "SystemSizing/PrintPage.htm" And LeavingAppInfo <> "SystemSizing/Pref_User.htm" Then

                If Len(SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")) > 0 Then
                    MDIParent_Renamed.mnuFilePrint.Enabled = True
                    MDIParent_Renamed.Toolbar1.Items(4).Enabled = True
                    WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Pref_User.htm")
                Else
                    MsgBox("Please define Application parameters", MsgBoxStyle.Information, strApplicationName)
                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' Print flow. The current page name is the upper-cased text after the last backslash of the
    ''' document URL. Unless that page is Home, the print page or the user preference page, and
    ''' provided SYSTEMPAGE holds data, the current page's data is saved, a print page is chosen and
    ''' initialised, and the hidden "printing" input is clicked.
    ''' </summary>
    Public Sub AppInfo(ByRef inString As String)

        Dim lengthofnewwin, posofnewwin As Short
        Dim HtmDoc, HtmDocPrint As mshtml.HTMLDocument
        Dim intprinting As Object 'MSHTML.HTMLInputElement

        If LeavingPreferences = "PrintPage.htm" Then

        Else
            HtmDoc = WebBrowserHandle.IECtrlHandle.Document
            LeavingAppInfo = HtmDoc.url.ToString()
            ' Example: "C:\App\Presentation\SystemSizing\Load.htm" gives "Load.htm", which becomes
            ' "LOAD.HTM" after UCase. A URL without a backslash keeps its whole text.
            posofnewwin = InStrRev(LeavingAppInfo, "\", , CompareMethod.Text) + 1
            lengthofnewwin = Len(LeavingAppInfo) + 1
            If lengthofnewwin < 1 Then
                lengthofnewwin = Len(LeavingAppInfo) + 1
            End If
            LeavingAppInfo = Mid(LeavingAppInfo, posofnewwin, lengthofnewwin - posofnewwin)
        End If

        LeavingAppInfo = UCase(LeavingAppInfo)

        If LeavingAppInfo = "HOME.HTM" Then

            MsgBox("Please define Application parameters", MsgBoxStyle.Information, strApplicationName)

        Else

            If LeavingAppInfo <> "PRINTPAGE.HTM" And LeavingAppInfo <> "PREF_USER.HTM" Then

                If Len(SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")) > 0 Then
                    MDIParent_Renamed.mnuFilePrint.Enabled = True
                    MDIParent_Renamed.Toolbar1.Items(4).Enabled = True

                    HandleURLChange(LeavingAppInfo, URL_HANDLE_STATE.STATE_URL_LEAVING)

                    ' Quick search and the solution list print as a list, the solution detail
                    ' prints a single solution, and every other page uses the standard print page.
                    If LeavingAppInfo = "QUICKSEARCH.HTM" Or LeavingAppInfo = "QSSOLUTIONLIST.HTM" Then
                        strHtmlName = "QSPRINTLISTPAGE.HTM"
                    Else
                        If LeavingAppInfo = "QSSOLUTIONDETAIL.HTM" Then
                            strHtmlName = "QSPRINTPAGE.HTM"
                        Else
                            strHtmlName = "PRINTPAGE.HTM"
                        End If
                    End If

                    HandleURLChange(strHtmlName, URL_HANDLE_STATE.STATE_URL_INITIALIZING)

                    HtmDocPrint = WebBrowserHandle.IECtrlHandle.Document
                    intprinting = HtmDocPrint.getElementsByTagName("INPUT").item("printing")
                    intprinting.onClick()

                Else
                    MsgBox("Please define Application parameters", MsgBoxStyle.Information, strApplicationName)
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Only an empty argument acts. LeavingPreferences is prefixed in place with the presentation
    ''' folder, so the variable holds the full path after this call.
    ''' </summary>
    Public Sub ChangeInfotoApp(ByRef inString As String)

        If inString <> "" Then

        Else

            LeavingPreferences = "/Presentation/SystemSizing/" & LeavingPreferences
            WebBrowserHandle.Navigate2(LeavingPreferences)
        End If

    End Sub

    ''' <summary>
    ''' Clicks the hidden webcdintfhandle input and splices its Value into SYSTEMPAGE in place of
    ''' the SAFEMARG_RATIO to APPLICATION_NAME block. Outside an application the value is also
    ''' written to [SafetyMargin], bPrefApplied is set, and the browser returns. Here ospos and
    ''' pdtlpos are strings that hold the head and tail text.
    ''' </summary>
    Public Sub UpdateAppSafetyMargin(ByRef inVoid As String)

        Dim ospos, pdtlpos, loadstring, winstring As String
        Dim strtmppath As String
        Dim posofsysstr, lengthofsysstr As Integer

        Dim HtmDoc As mshtml.HTMLDocument
        Dim intwebcdintfhandle As Object 'MSHTML.HTMLInputElement
        Dim strSection, strKey, strFilename As String


        HtmDoc = WebBrowserHandle.IECtrlHandle.Document
        intwebcdintfhandle = HtmDoc.getElementsByTagName("INPUT").item("webcdintfhandle")

        If HtmDoc Is Nothing Then
            If GlobalDebugOn = True Then MsgBox("Incorrect Page Format....Safety Margin Page Handle not found...")
            Exit Sub
        End If
        intwebcdintfhandle.onClick()
        strtmppath = intwebcdintfhandle.Value

        winstring = SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        If winstring = "" Then
            winstring = strPreference
        End If
        ' An empty SYSTEMPAGE starts from strPreference, so the two keys are searched in the
        ' default preference text.
        posofsysstr = InStr(1, winstring, "SAFEMARG_RATIO", CompareMethod.Text)
        lengthofsysstr = InStr(posofsysstr, winstring, "APPLICATION_NAME", CompareMethod.Text)
        ospos = Mid(winstring, 1, posofsysstr - 1)
        pdtlpos = Mid(winstring, lengthofsysstr, Len(winstring))
        winstring = ospos & strtmppath & pdtlpos
        SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", winstring)
        bReadPrefFromINI = False

        If bInsideApplication = False Then
            strSection = "SafetyMargin"
            strKey = "SafetyMargin"
            strFilename = "SystemSizing.ini"
            Read_ini.writeINI(strSection, strKey, strtmppath, strFilename)
        End If

        bPrefApplied = True

        ChangePreftoApp("")

    End Sub

    ''' <summary>
    ''' Runs only when bReadPrefFromINI is set or LeavingPreferences is HOME.HTM. For an untitled or
    ''' unnamed project, the INI [SafetyMargin] value replaces the margin block. SYSTEMPAGE is then
    ''' stored back and pushed to the safety margin page even when unchanged.
    ''' </summary>
    Public Sub GetSafetyMarginStringfromINI()

        'Read SafetyMargin info from ini only when productionsetup is running and 
        'if the saftey margin info is not already present in the system page
        Dim wdpstr, winstring, datastring As String
        Dim strtmppathfromini As String
        Dim posofsysstr, lengthofsysstr As Integer
        Dim strSection, strKey As String

        'lets check when to read SafetyMargin info fromthe ini
        If bReadPrefFromINI = False And UCase(LeavingPreferences) <> "HOME.HTM" Then
            Exit Sub
        Else
            winstring = SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
            If winstring = "" Then 'this part is to access application always from the disk
                winstring = strPreference
            End If
            ' Named projects keep their stored margins; only the untitled or empty project name
            ' takes the INI text.
            If strProjName = "Untitled Application" Or strProjName = "" Then
                strSection = "SafetyMargin"
                strKey = "SafetyMargin"
                strtmppathfromini = Read_ini.readINI(strSection, strKey, "SystemSizing.ini")
                posofsysstr = InStr(1, winstring, "SAFEMARG_RATIO", CompareMethod.Text)
                lengthofsysstr = InStr(posofsysstr, winstring, "APPLICATION_NAME", CompareMethod.Text)
                datastring = Mid(winstring, 1, posofsysstr - 1)
                wdpstr = Mid(winstring, lengthofsysstr, Len(winstring))
                winstring = datastring & strtmppathfromini & wdpstr
            End If
            SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", winstring)
            objSafetyMarginPage.setPageData(winstring)
        End If

    End Sub


    ''' <summary>
    ''' Copies the filter, voltage and brake settings from the selection page into SYSTEMPAGE,
    ''' depending on the current SELECTION_TYPE. The page value comes from clicking the hidden
    ''' webcdintfhandle input. An empty SYSTEMPAGE starts from strPreference.
    ''' </summary>
    Public Sub UpdateAppSelection(ByRef inVoid As String)


        Dim Selstr As String
        Dim datastring As String
        Dim ospos, type1, pdtlpos As Integer

        Try

            Dim HtmDoc As mshtml.HTMLDocument
            Dim intwebcdintfhandle As Object 'MSHTML.HTMLInputElement

            HtmDoc = WebBrowserHandle.IECtrlHandle.Document
            intwebcdintfhandle = HtmDoc.getElementsByTagName("INPUT").item("webcdintfhandle")

            If HtmDoc Is Nothing Then
                If GlobalDebugOn = True Then MsgBox("Incorrect Page Format....Selection Page Handle not found...")
                Exit Sub
            End If

            If intwebcdintfhandle Is Nothing Then
                If GlobalDebugOn = True Then MsgBox("Incorrect Page Format....Selection Page Handle not found...")
                Exit Sub
            End If

            intwebcdintfhandle.onClick()
            Selstr = intwebcdintfhandle.Value

            datastring = SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
            If datastring = "" Then
                datastring = strPreference
            End If
            'check if the selection is changed
            ospos = InStr(1, datastring, "SELECTION_TYPE", CompareMethod.Text)
            type1 = InStr(ospos + 20, datastring, "~", CompareMethod.Text)
            ' The value starts 17 characters after the key ("SELECTION_TYPE=1~" is 14 + 3) and
            ' ends at the next "~". Example: "SELECTION_TYPE=1~DATABASE~0~" gives "DATABASE".
            Dim Result As String = Mid(datastring, ospos + 17, type1 - ospos - 17)
            ' DATABASE mode makes three splices. The page's MOTOR_FILTER-to-MOTOR_NAME text
            ' replaces MOTOR_FILTER-to-SAFEMARG_RATIO, the page's VOLTAGE-to-WITH_BRAKE text
            ' replaces VOLTAGE-to-MOTOR_TYPE, and the page's WITH_BRAKE-to-CONTINUOUS_TORQUE1 text
            ' replaces WITH_BRAKE-to-RESULTS_SORTORDER.
            If Result = "DATABASE" Then
                'change selection type to database in system page
                'as filter will be shown or newly defined filter to be replaced by original db filter
                ospos = InStr(1, datastring, "MOTOR_FILTER", CompareMethod.Text)
                pdtlpos = InStr(ospos, datastring, "SAFEMARG_RATIO", CompareMethod.Text)
                Dim datastring1 As String = Mid(datastring, 1, ospos - 1)
                Dim datastring2 As String = Mid(datastring, pdtlpos, Len(datastring))


                'strip only motor filter from the Selstr and copy it to the system page
                ospos = InStr(1, Selstr, "MOTOR_FILTER", CompareMethod.Text)
                ' Each source piece runs from its first key up to the start of its second, so the
                ' second key is not copied.
                pdtlpos = InStr(1, Selstr, "MOTOR_NAME", CompareMethod.Text)
                Dim StripedSelStr As String = Mid(Selstr, ospos, pdtlpos - ospos)
                datastring = datastring1 & StripedSelStr & datastring2

                'strip only voltage from the Selstr and copy it to the system page
                ospos = InStr(1, Selstr, "VOLTAGE", CompareMethod.Text)
                pdtlpos = InStr(1, Selstr, "WITH_BRAKE", CompareMethod.Text)
                ' (Len - ospos) - (Len - pdtlpos) equals pdtlpos - ospos. Example: VOLTAGE at 40
                ' and WITH_BRAKE at 70 copy 30 characters starting at 40.
                StripedSelStr = Mid(Selstr, ospos, (Len(Selstr) - ospos) - (Len(Selstr) - pdtlpos))

                ospos = InStr(1, datastring, "VOLTAGE", CompareMethod.Text)
                pdtlpos = InStr(1, datastring, "MOTOR_TYPE", CompareMethod.Text)
                datastring1 = Mid(datastring, 1, ospos - 1)
                datastring2 = Mid(datastring, pdtlpos, Len(datastring))
                datastring = datastring1 & StripedSelStr & datastring2

                'strip only with_brake from the Selstr and copy it to the system page
                ospos = InStr(1, Selstr, "WITH_BRAKE", CompareMethod.Text)
                pdtlpos = InStr(1, Selstr, "CONTINUOUS_TORQUE1", CompareMethod.Text)
                StripedSelStr = Mid(Selstr, ospos, (Len(Selstr) - ospos) - (Len(Selstr) - pdtlpos))

                ' This target span ends at RESULTS_SORTORDER, so entries stored between WITH_BRAKE
                ' and that key are replaced by the page's brake text.
                ospos = InStr(1, datastring, "WITH_BRAKE", CompareMethod.Text) 'all with brake y/n
                pdtlpos = InStr(ospos, datastring, "RESULTS_SORTORDER", CompareMethod.Text)
                datastring1 = Mid(datastring, 1, ospos - 1)
                datastring2 = Mid(datastring, pdtlpos, Len(datastring))
                datastring = datastring1 & StripedSelStr & datastring2

                SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", datastring)


            ElseIf Result = "USERDEFINED" Then
                'change selection type to newly selectioin in system page
                'as filter will be shown or db filter to be replaced by selected filter

                ospos = InStr(1, datastring, "MOTOR_FILTER", CompareMethod.Text)
                pdtlpos = InStr(ospos, datastring, "SAFEMARG_RATIO", CompareMethod.Text)
                Dim datastring1 As String = Mid(datastring, 1, ospos - 1)
                Dim datastring2 As String = Mid(datastring, pdtlpos, Len(datastring))
                ' USERDEFINED mode puts the fixed motor and drive filter entries back in place of
                ' the MOTOR_FILTER-to-SAFEMARG_RATIO span and rewrites SELECTION_TYPE to
                ' USERDEFINED.
                Dim StripedSelStr As String = "MOTOR_FILTER=1~004~0~1~1~true<>DRIVE_FILTER=1~010~0~1~1~true<>"
                datastring = datastring1 & StripedSelStr & datastring2

                'strip everything else apart from the filter from the Selstr 
                ospos = InStr(1, Selstr, "MOTOR_FILTER", CompareMethod.Text)
                pdtlpos = InStr(1, Selstr, "MOTOR_NAME", CompareMethod.Text)
                datastring1 = Mid(Selstr, 1, ospos - 1)
                datastring2 = Mid(Selstr, pdtlpos, Len(Selstr))
                Selstr = datastring1 & datastring2

                datastring = Replace(datastring, "SELECTION_TYPE=1~DATABASE~0~0~0~true<>", "SELECTION_TYPE=1~USERDEFINED~0~0~0~true<>")
                SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", datastring)


            Else 'No change in selection type
            End If

        Catch
            ' Error 13 is reported as a corrupted file; any other error is dropped silently by the
            ' Catch.
            If Err.Number = 13 Then
                MsgBox("Error, File has been corrupted. Unable to proceed", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, strReleaseID)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' An empty SYSTEMPAGE is seeded from strPreference and stored. If the five SAFEMARG entries
    ''' appear as one exact run that all hold 9999999999, the first such run is replaced with the
    ''' INI [SafetyMargin] text. Any other margin text is left as it is.
    ''' </summary>
    Public Sub GetSelectionStringfromINI()

        Dim winstring As String
        Dim wdpstr As Short
        winstring = SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        If winstring = "" Then 'this part is to access application always from the disk
            winstring = strPreference
            SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", winstring)
        End If
        ' InStr here is only a presence test; Replace below changes one occurrence, counted from
        ' the first character.
        wdpstr = InStr(1, winstring, "SAFEMARG_RATIO=1~9999999999~0~0~0~true<>SAFEMARG_PEAK_TORQUE=1~9999999999~0~0~0~true<>SAFEMARG_CONT_TORQUE=1~9999999999~0~0~0~true<>SAFEMARG_SPEED=1~9999999999~0~0~0~true<>SAFEMARG_SHUNT=1~9999999999~0~0~0~true<>", CompareMethod.Text)

        If wdpstr > 0 Then
            Dim strSection As String = "SafetyMargin"
            Dim strKey As String = "SafetyMargin"
            Dim strtmppathfromini As String = Read_ini.readINI(strSection, strKey, "SystemSizing.ini")
            'put this value from the ini into system page
            winstring = Replace(winstring, "SAFEMARG_RATIO=1~9999999999~0~0~0~true<>SAFEMARG_PEAK_TORQUE=1~9999999999~0~0~0~true<>SAFEMARG_CONT_TORQUE=1~9999999999~0~0~0~true<>SAFEMARG_SPEED=1~9999999999~0~0~0~true<>SAFEMARG_SHUNT=1~9999999999~0~0~0~true<>", strtmppathfromini, 1, 1, CompareMethod.Text)
            SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", winstring)
        End If

    End Sub
    ''' <summary>
    ''' Opens the inertia calculator on its own, with application and mechanism type "1", empty
    ''' dynamics and the entity INERTIA_DUMMY. The page data is "1~1~~INERTIA_DUMMY~" plus that
    ''' entity's value.
    ''' </summary>
    Public Sub LaunchInertiaFromUtility()


        Dim HtmDoc As mshtml.HTMLDocument
        Dim oNewWindow As Object
        Dim strAppType, strMechType, strDynamicsType As String
        Dim strDummyPath As String
        Dim strInertiaCalcParams As String
        Dim itmcat As Short
        Dim vertpos As Short

        ' Integers assigned to strings convert to "1" under Option Strict Off.
        strAppType = 1
        strMechType = 1
        strDynamicsType = ""
        strDummyPath = "INERTIA_DUMMY"

        strInertiaCalcParams = strAppType & "~" & strMechType & "~" & strDynamicsType & "~" & strDummyPath & "~" & SizingDataStore.GetSizingEntityValue(strDummyPath)
        Dim objWebBrokerCordination As New quavavia.velsavan.InertiaPage
        objWebBrokerCordination.setPageData(strInertiaCalcParams)
        objWebBrokerCordination.generateHTML()
        objWebBrokerCordination.uninitializePage()

        ' Converting pixels to twips and dividing by twips per pixel gives back the pixel size,
        ' which centres a 640 by 500 window. Example: a 1280 by 1024 screen gives left 320 and top
        ' 262.
        itmcat = (VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / VB6.TwipsPerPixelX - 640) / 2
        vertpos = (VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) / VB6.TwipsPerPixelY - 500) / 2

        HtmDoc = WebBrowserHandle.IECtrlHandle.Document
        oNewWindow = HtmDoc.parentWindow.open("InertiaCalc\Inertia_Shell.htm", "InertiaCalc", "menubar=no,status=no,titlebar=no,toolbar=no,top=" & vertpos & ",left=" & itmcat & ",width=640,height=500,resizable=no", False)

    End Sub

    ''' <summary>
    ''' Stores the mode and saves motor and drive entries. Only "2" moves on, opening the results
    ''' page with parameter -1.
    ''' </summary>
    Public Sub checkStatus(ByRef check As String)

        'Will check if results page or load page should be displayed based on the
        'selected/unselected value of 2/4

        [checked] = check
        AddMotorDriveToPref()

        If check = "2" Then 'Results mode should selected  as the first page is the Result Page

            objResultPage.setPageParameters(-1)
            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\RESULTS.HTM")

        End If


    End Sub

    ''' <summary>
    ''' Called from New, so [checked] starts at "2" for every instance.
    ''' </summary>
    Private Sub Class_Initialize()

        'Either load page or result pag would  be displayed dpepending upon motor selection
        [checked] = "2"

    End Sub
    Public Sub New()

        MyBase.New()
        Class_Initialize()

    End Sub

    ''' <summary>
    ''' Dispatch target that ignores its argument; it is the only handler here taking ByVal.
    ''' </summary>
    Public Sub DoNothing(ByVal inString As String)

    End Sub

    ''' <summary>
    ''' Sets the TYPE entry for ReducerType to ReducerVal and its ENTRYTYPE entry to MODEL in
    ''' SYSTEMPAGE. Reducer inertia entities are removed before SYSTEMPAGE is stored. The reduction
    ''' page is then regenerated from the complete string and reloaded.
    ''' </summary>
    Public Sub LoadReducer(ByRef ReducerType As String, ByRef ReducerVal As String)

        'Sets appropriate vals into system page, and nuukes everything and then
        'Redirects to reduction page

        Dim posofSel, lengthofSel As Integer
        Dim currSysSzStr, headStr, tailStr As String

        currSysSzStr = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        ' The head widths are fixed at 16 and 21 characters counted from the key start, whatever
        ' the length of ReducerType. Each tail begins at the next "~" searched one character
        ' beyond the head.
        posofSel = InStr(1, currSysSzStr, ReducerType & "_TYPE", CompareMethod.Text)
        lengthofSel = InStr(posofSel + 17, currSysSzStr, "~", CompareMethod.Text)
        headStr = Mid(currSysSzStr, 1, posofSel - 1 + 16)
        tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))
        currSysSzStr = headStr & ReducerVal & tailStr

        posofSel = InStr(1, currSysSzStr, ReducerType & "_ENTRYTYPE", CompareMethod.Text)
        lengthofSel = InStr(posofSel + 22, currSysSzStr, "~", CompareMethod.Text)
        headStr = Mid(currSysSzStr, 1, posofSel - 1 + 21)
        tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))
        currSysSzStr = headStr & "MODEL" & tailStr

        'Remove all entities if required
        'On entry of reducer model or ratio, we want to remove dynamic data
        General.SizingDataStore.RemoveAllReducerInertiaEntities(ReducerVal, ReducerType)

        ' Stored only after RemoveAllReducerInertiaEntities has run, so the page below is built
        ' without the removed dynamic entries.
        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", currSysSzStr)
        General.objReductionPage.setPageData(General.SizingDataStore.GetCompleteString)
        objReductionPage.generateHTML()
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Reduction.htm")

    End Sub

    ''' <summary>
    ''' Writes LoadVal into LOAD_TYPE and sets APPLICATION_TYPE to ROTARY for CYLINDER or
    ''' ROTARYTABLE, or LINEAR otherwise. When this crosses the LoadType the page reports,
    ''' PROFILEPAGE is cleared and the profile unit is marked for regeneration. Load inertia
    ''' entities are then removed and Load.htm is reloaded.
    ''' </summary>
    Public Sub LoadMSLoad(ByRef LoadVal As String, ByRef LoadType As String)

        Dim posofSel, lengthofSel As Integer
        Dim currSysSzStr, headStr, tailStr As String

        'Check if the load type Linear/Rotary has been changed / switched. If so then reset the Profile page completely.
        Dim tmpProString As String 'Clean the profile string
        Dim strRetain As MsgBoxResult

        tmpProString = General.SizingDataStore.GetSizingEntityValue("PROFILEPAGE")

        ' The prompt appears only when a real profile exists and the load crosses between linear
        ' and rotary.
        If tmpProString <> "" Then
            If tmpProString <> "CmpSizeMotionProfileParameters=#!!#" Then
                If (LoadVal = "CYLINDER" Or LoadVal = "ROTARYTABLE") And LoadType = "LINEAR" Then
                    strRetain = MsgBox("Change of Load from Linear type to Rotary type has been detected! " & Chr(13) & "This will cause a entire Profile page to reset.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, General.strReleaseID)
                ElseIf LoadType = "ROTARY" And (LoadVal <> "CYLINDER" And LoadVal <> "ROTARYTABLE") Then
                    strRetain = MsgBox("Change of Load from Rotary type to Linear type has been detected! " & Chr(13) & "This will cause a entire Profile page to reset.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, General.strReleaseID)
                End If
            End If
        End If

        ' Without a prompt strRetain stays 0, which is not Cancel, so the change is applied.
        ' Cancel stores SYSTEMPAGE unchanged.
        If strRetain <> MsgBoxResult.Cancel Then
            currSysSzStr = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
            posofSel = InStr(1, currSysSzStr, "LOAD_TYPE", CompareMethod.Text)
            lengthofSel = InStr(posofSel + 13, currSysSzStr, "~", CompareMethod.Text)
            headStr = Mid(currSysSzStr, 1, posofSel - 1 + 12)
            tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))
            currSysSzStr = headStr & LoadVal & tailStr

            'if all  CYLINDER, ROTARYTABLE then application is rotary
            If LoadVal = "CYLINDER" Or LoadVal = "ROTARYTABLE" Then
                If LoadType = "LINEAR" Then
                    objProfilePage.isFileAvailable(True)
                    bProfileUnitFromIniReqd = True
                    bProfileUnitGenerated = False
                    General.SizingDataStore.SetSizingEntityValue("PROFILEPAGE", "")
                    objProfilePage.setPageData(General.SizingDataStore.GetCompleteString())
                End If
                ' APPLICATION_TYPE head is "APPLICATION_TYPE=1~" (19 characters). Example:
                ' "APPLICATION_TYPE=1~LINEAR~" becomes "APPLICATION_TYPE=1~ROTARY~".
                posofSel = InStr(1, currSysSzStr, "APPLICATION_TYPE", CompareMethod.Text)
                lengthofSel = InStr(posofSel + 20, currSysSzStr, "~", CompareMethod.Text)
                headStr = Mid(currSysSzStr, 1, posofSel - 1 + 19)
                tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))
                currSysSzStr = headStr & "ROTARY" & tailStr

            Else
                If LoadType = "ROTARY" Then
                    objProfilePage.isFileAvailable(True)
                    bProfileUnitFromIniReqd = True
                    bProfileUnitGenerated = False
                    General.SizingDataStore.SetSizingEntityValue("PROFILEPAGE", "")
                    objProfilePage.setPageData(General.SizingDataStore.GetCompleteString())
                End If
                posofSel = InStr(1, currSysSzStr, "APPLICATION_TYPE", CompareMethod.Text)
                lengthofSel = InStr(posofSel + 20, currSysSzStr, "~", CompareMethod.Text)
                headStr = Mid(currSysSzStr, 1, posofSel - 1 + 19)
                tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))
                currSysSzStr = headStr & "LINEAR" & tailStr
            End If

            ' Load inertia data is removed only on an accepted change, never after Cancel.
            General.SizingDataStore.RemoveAllLoadInertiaEntities(LoadVal)

        Else
            ' Cancel path: SYSTEMPAGE is re-read and written back as it was before Load.htm
            ' reloads.
            currSysSzStr = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        End If

        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", currSysSzStr)
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Load.htm")

    End Sub

    ''' <summary>
    ''' Acts only when PROFILEPAGE is not empty, and asks nothing. It writes LOAD_TYPE and
    ''' APPLICATION_TYPE like LoadMSLoad, clears PROFILEPAGE when LoadType equals the quoted
    ''' literal, resets the profile unit flags, refreshes the profile page and opens System.htm.
    ''' </summary>
    Public Sub ResetAllProfile(ByRef LoadVal As String, ByRef LoadType As String)

        Dim posofSel, lengthofSel As Integer
        Dim currSysSzStr, headStr, tailStr As String

        Dim tmpProString As String

        tmpProString = General.SizingDataStore.GetSizingEntityValue("PROFILEPAGE")

        If tmpProString <> "" Then

            currSysSzStr = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
            posofSel = InStr(1, currSysSzStr, "LOAD_TYPE", CompareMethod.Text)
            lengthofSel = InStr(posofSel + 13, currSysSzStr, "~", CompareMethod.Text)
            headStr = Mid(currSysSzStr, 1, posofSel - 1 + 12)
            tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))
            currSysSzStr = headStr & LoadVal & tailStr

            If LoadVal = "CYLINDER" Or LoadVal = "ROTARYTABLE" Then
                posofSel = InStr(1, currSysSzStr, "APPLICATION_TYPE", CompareMethod.Text)
                lengthofSel = InStr(posofSel + 20, currSysSzStr, "~", CompareMethod.Text)
                headStr = Mid(currSysSzStr, 1, posofSel - 1 + 19)
                tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))
                currSysSzStr = headStr & "ROTARY" & tailStr

                General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", currSysSzStr)
                If LoadType = "'LINEAR'" Then
                    General.SizingDataStore.SetSizingEntityValue("PROFILEPAGE", "")
                End If
            Else
                posofSel = InStr(1, currSysSzStr, "APPLICATION_TYPE", CompareMethod.Text)
                lengthofSel = InStr(posofSel + 20, currSysSzStr, "~", CompareMethod.Text)
                headStr = Mid(currSysSzStr, 1, posofSel - 1 + 19)
                tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))
                currSysSzStr = headStr & "LINEAR" & tailStr
                General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", currSysSzStr)
                If LoadType = "'ROTARY'" Then
                    General.SizingDataStore.SetSizingEntityValue("PROFILEPAGE", "")
                End If
            End If
            objProfilePage.isFileAvailable(True)
            bProfileUnitFromIniReqd = True
            bProfileUnitGenerated = False
            objProfilePage.setPageData(General.SizingDataStore.GetCompleteString())
            WebBrowserHandle.Navigate2("\Presentation\SystemSizing\System.htm")

        End If

    End Sub
    ''' <summary>
    ''' Plain read and write wrapper over mAdditionalString.
    ''' </summary>
    Public Property additionalString() As String
        Get
            additionalString = mAdditionalString
        End Get

        Set(ByVal Value As String)
            mAdditionalString = Value
        End Set
    End Property

    ''' <summary>
    ''' Swaps SELECTION_TYPE only when the full literal entry is present; any other inString leaves
    ''' the store untouched.
    ''' </summary>
    Public Sub ChangeSelection(ByRef inString As String)

        'changes the selection type in the systempage according to the input variable

        Dim datastring As String
        datastring = SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")

        If datastring = "" Then
            datastring = strPreference
        End If

        ' An empty SYSTEMPAGE replaced from strPreference is stored only through one of these two
        ' branches.
        If inString = "DATABASE" Then
            datastring = Replace(datastring, "SELECTION_TYPE=1~USERDEFINED~0~0~0~true<>", "SELECTION_TYPE=1~DATABASE~0~0~0~true<>")
            SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", datastring)
        ElseIf inString = "USERDEFINED" Then
            datastring = Replace(datastring, "SELECTION_TYPE=1~DATABASE~0~0~0~true<>", "SELECTION_TYPE=1~USERDEFINED~0~0~0~true<>")
            SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", datastring)
        End If

    End Sub

    ''' <summary>
    ''' Folds a stored orientation outside -90 to 90 degrees by subtracting 360 and writes it back
    ''' in its original unit. An empty or "#!!#" LOADPAGE, or one with no ORIENTATION, is left
    ''' alone.
    ''' </summary>
    Public Sub ConvertAngleValue()
        Dim ospos As Integer
        Dim lengthofsysstr As Integer
        Dim dblnewval As Double
        Dim strOrientVal As String
        Dim strConvType As String
        Dim strtemp As String

        strOrientVal = ""
        strConvType = ""
        dblnewval = 0

        strtemp = General.SizingDataStore.GetSizingEntityValue("LOADPAGE")

        ' Empty and "#!!#" both mean no load data has been stored.
        If strtemp = "#!!#" Or strtemp = "" Then
            Exit Sub
        End If

        ospos = InStr(1, strtemp, "ORIENTATION", CompareMethod.Text)
        If ospos = 0 Then
            Exit Sub
        End If
        lengthofsysstr = InStr(ospos + 15, strtemp, "~", CompareMethod.Text)

        'Convert angle value
        strOrientVal = Mid(strtemp, ospos + 15, lengthofsysstr - ospos - 15)
        ' The value sits 15 characters after the key and ends at the next "~". An empty value or
        ' one starting "0-" is read as 0 before CDbl.
        If strOrientVal = "" Or Microsoft.VisualBasic.Left(strOrientVal, 2) = "0-" Then
            strOrientVal = "0"
        End If
        ' The unit code is the single character just after the "~" that ends the value. Example:
        ' "ORIENTATION=1~~120~2~" gives value "120" and code "2".
        strConvType = Mid(strtemp, ospos + 16 + Len(strOrientVal), 1)
        dblnewval = CDbl(strOrientVal)

        ' Code 1 is radians, converted at 57.29579 degrees each. Code 2 is degrees, left as is.
        ' Code 3 is multiplied by 360. The one-character string is compared with numbers through
        ' late conversion.
        Select Case strConvType
            Case 1
                'radian to degree
                dblnewval = dblnewval * 57.29579
            Case 2
                'degree
            Case 3
                'RPS to RPM
                dblnewval = dblnewval * 360
        End Select

        ' Example: 120 degrees becomes -240. For radians, 2 becomes 114.59 degrees, then -245.41,
        ' then -4.2832 radians, which is what gets stored.
        If dblnewval > 90 Or dblnewval < -90 Then 'value should not > 90 and < -90
            dblnewval = dblnewval - 360

            Select Case strConvType
                Case 1

                    dblnewval = dblnewval / 57.29579
                Case 2
                Case 3
                    dblnewval = dblnewval / 360

            End Select

            ' Only the value between the 15-character head and the ending "~" is replaced.
            strtemp = Mid(strtemp, 1, ospos - 1 + 15) & dblnewval & Mid(strtemp, lengthofsysstr, Len(strtemp))
            General.SizingDataStore.SetSizingEntityValue("LOADPAGE", strtemp)
        Else
        End If

    End Sub


    ''' <summary>
    ''' Reads the orientation the same way as ConvertAngleValue and shows a message, returning
    ''' False, when it lies outside -90 to 90 degrees. A LOADPAGE without ORIENTATION returns True.
    ''' </summary>
    Public Function CheckAngleRange() As Boolean

        Dim ospos As Integer
        Dim lengthofsysstr As Integer
        Dim dblnewval As Double
        Dim datastring1 As String
        Dim strcnvtype As String
        Dim strOrientVal As String
        Dim strtemp As String

        strOrientVal = ""
        strcnvtype = ""
        dblnewval = 0

        strtemp = General.SizingDataStore.GetSizingEntityValue("LOADPAGE")
        ospos = InStr(1, strtemp, "ORIENTATION", CompareMethod.Text)
        If ospos = 0 Then
            CheckAngleRange = True
            Exit Function
        End If

        lengthofsysstr = InStr(ospos + 15, strtemp, "~", CompareMethod.Text)

        'Convert angle value
        strOrientVal = Mid(strtemp, ospos + 15, lengthofsysstr - ospos - 15)
        If strOrientVal = "" Or Microsoft.VisualBasic.Left(strOrientVal, 2) = "0-" Then
            strOrientVal = "0"
        End If
        strcnvtype = Mid(strtemp, ospos + 16 + Len(strOrientVal), 1)
        dblnewval = CDbl(strOrientVal)

        Select Case strcnvtype
            Case 1
                'radian to degree
                dblnewval = dblnewval * 57.29579
            Case 2
                'degree
            Case 3
                'RPS to RPM
                dblnewval = dblnewval * 360
        End Select

        ' The range test uses the converted degree value, so a radian or code-3 value is checked
        ' after scaling.
        If dblnewval < -90 Or dblnewval > 90 Then 'value should not > 90 and < -90
            MsgBox("Invalid Orientation value. " & Chr(13) & "Please specify Orientation in the range of -90 deg to +90 deg.", MsgBoxStyle.Exclamation, General.strReleaseID)
            CheckAngleRange = False
        Else
            CheckAngleRange = True
        End If

        'While converting from negative to positive angle
        If Math.Abs(dblnewval) <> dblnewval Then

            Select Case strcnvtype

                Case 1
                    dblnewval = dblnewval + 360
                    dblnewval = dblnewval / 57.29579
                Case 2
                    dblnewval = dblnewval + 360
                Case 3
                    dblnewval = dblnewval + 360
                    dblnewval = dblnewval / 360
            End Select

            ' The same 15-character head and "~" tail as ConvertAngleValue keep the rest of
            ' LOADPAGE unchanged.
            datastring1 = Mid(strtemp, 1, ospos - 1 + 15)
            datastring1 = datastring1 & dblnewval & Mid(strtemp, lengthofsysstr, Len(strtemp))
            strtemp = datastring1


            General.SizingDataStore.SetSizingEntityValue("LOADPAGE", strtemp)
        Else
        End If

    End Function
    ''' <summary>
    ''' Empty dispatch target for the file menu.
    ''' </summary>
    Public Sub CallFileNew(ByRef inString As String)

    End Sub

    ''' <summary>
    ''' Resets pProjName to "Untitled Project" before opening a project.
    ''' </summary>
    Public Sub CallFileOpen(ByRef inString As String)

        pProjName = "Untitled Project"
        MDIParent_Renamed.doProjOpen()

    End Sub

    ''' <summary>
    ''' Same save as AppSave, without the tool and menu refresh.
    ''' </summary>
    Public Sub CallFileSave(ByRef inString As String)

        MDIParent_Renamed.doFileSave()

    End Sub

    ''' <summary>
    ''' Same as AppSaveas: resets pFileName to "Untitled Application" before saving.
    ''' </summary>
    Public Sub CallFileSaveAs(ByRef inString As String)

        pFileName = "Untitled Application"
        MDIParent_Renamed.doFileSave()

    End Sub
    ''' <summary>
    ''' Forwards to the main window's print.
    ''' </summary>
    Public Sub CallFilePrint(ByRef inString As String)
        MDIParent_Renamed.doFilePrint()
    End Sub
    ''' <summary>
    ''' Opens the about box modally; LaunchAbout opens the same box without blocking.
    ''' </summary>
    Public Sub CallFileAbout(ByRef inString As String)

        frmAbout.ShowDialog()

    End Sub

    ''' <summary>
    ''' Writes RedEntryType into the ENTRYTYPE entry for RedName with the same fixed 21-character
    ''' head as LoadReducer. Unlike LoadReducer, no inertia entities are removed. The reduction page
    ''' is regenerated and reloaded.
    ''' </summary>
    Public Sub SetReducerEntryType(ByRef RedName As String, ByRef RedEntryType As String)
        Dim posofSel, lengthofSel As Integer
        Dim currSysSzStr, headStr, tailStr As String

        currSysSzStr = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        posofSel = InStr(1, currSysSzStr, RedName & "_ENTRYTYPE", CompareMethod.Text)
        lengthofSel = InStr(posofSel + 22, currSysSzStr, "~", CompareMethod.Text)
        headStr = Mid(currSysSzStr, 1, posofSel - 1 + 21)
        tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))
        currSysSzStr = headStr & RedEntryType & tailStr

        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", currSysSzStr)
        General.objReductionPage.setPageData(General.SizingDataStore.GetCompleteString)
        objReductionPage.generateHTML()
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Reduction.htm")
    End Sub

    ''' <summary>
    ''' Rebuilds the sort entries in SYSTEMPAGE and re-sorts the rendered results. Example: field
    ''' "2" and order "1" give
    ''' "RESULTS_SORTFIELD=1~~2~0~0~true&lt;&gt;RESULTS_SORTORDER=1~~1~0~0~true&lt;&gt;". Both
    ''' values must convert with CInt.
    ''' </summary>
    Public Sub SortResultsUsing(ByRef SortByField As String, ByRef SortOrder As String)
        Dim posofSel, lengthofSel As Integer
        Dim currSysSzStr, headStr, tailStr, sortStr As String

        currSysSzStr = General.SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")

        If currSysSzStr = "" Then
            currSysSzStr = General.strPreference
        End If

        sortStr = "RESULTS_SORTFIELD=1~~" & SortByField & "~0~0~true<>"

        sortStr = sortStr & "RESULTS_SORTORDER=1~~" & SortOrder & "~0~0~true<>"

        ' The replaced span runs from RESULTS_SORTFIELD to the "'#$@#!!#" marker, so every entry
        ' stored between them is replaced by the two new ones.
        posofSel = InStr(1, currSysSzStr, "RESULTS_SORTFIELD", CompareMethod.Text)
        lengthofSel = InStr(posofSel, currSysSzStr, "'#$@#!!#", CompareMethod.Text)
        headStr = Mid(currSysSzStr, 1, posofSel - 1)
        tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))

        currSysSzStr = headStr & sortStr & tailStr

        General.SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", currSysSzStr)

        objResultPage.SortResults(CInt(SortByField), CInt(SortOrder))
        objResultPage.generateHTML()

        WebBrowserHandle.IECtrlHandle.Refresh()

    End Sub
    ''' <summary>
    ''' Quick search version of SortResultsUsing. It edits QUICKSEARCHPAGE and also hands the new
    ''' string to the results page as its search criteria before sorting.
    ''' </summary>
    Public Sub SortQSResultsUsing(ByRef SortByField As String, ByRef SortOrder As String)
        Dim posofSel, lengthofSel As Integer
        Dim currSysSzStr, headStr, tailStr, sortStr As String

        currSysSzStr = General.SizingDataStore.GetSizingEntityValue("QUICKSEARCHPAGE")

        If currSysSzStr = "" Then
            currSysSzStr = General.strPreference
        End If
        'RESULTS_SORTFIELD=1~~1~0~0~true<>RESULTS_SORTORDER=1~~0~0~0~true<>
        sortStr = "RESULTS_SORTFIELD=1~~" & SortByField & "~0~0~true<>"

        sortStr = sortStr & "RESULTS_SORTORDER=1~~" & SortOrder & "~0~0~true<>"

        posofSel = InStr(1, currSysSzStr, "RESULTS_SORTFIELD", CompareMethod.Text)
        lengthofSel = InStr(posofSel, currSysSzStr, "'#$@#!!#", CompareMethod.Text)
        headStr = Mid(currSysSzStr, 1, posofSel - 1)
        tailStr = Mid(currSysSzStr, lengthofSel, Len(currSysSzStr))

        currSysSzStr = headStr & sortStr & tailStr

        General.SizingDataStore.SetSizingEntityValue("QUICKSEARCHPAGE", currSysSzStr)
        ' Search criteria are set before SortResults so the sort sees the updated sort entries.
        objQSResultsPage.setSearchCriteria(currSysSzStr)

        objQSResultsPage.SortResults(CInt(SortByField), CInt(SortOrder))
        objQSResultsPage.generateHTML()

        WebBrowserHandle.IECtrlHandle.Refresh()

    End Sub
    ''' <summary>
    ''' Closes the popup form for pages that request it through a URL command.
    ''' </summary>
    Public Sub UnloadPopupForm(ByRef inString As String)
        frmPopup.Close()
    End Sub
    ''' <summary>
    ''' Sets the global bFlagIgnoreBrowser; nothing in this class clears it.
    ''' </summary>
    Public Sub SetIgnoreNewWindow(ByRef inString As String)
        bFlagIgnoreBrowser = True
    End Sub
    ''' <summary>
    ''' Copies a reference file chosen from a page to a place the user picks. A missing source shows
    ''' the not-found page in mainFrame.
    ''' </summary>
    Public Sub SaveRefInfoFile(ByRef strFilePath As String)
        Dim intPos As Short
        ' The proposed name is the text after the last "/", %20-decoded. The source path is
        ' decoded and its slashes turned into backslashes.
        intPos = InStrRev(strFilePath, "/", , CompareMethod.Text)
        Dim outFileName As String = Microsoft.VisualBasic.Right(strFilePath, Len(strFilePath) - intPos)
        outFileName = Replace(outFileName, "%20", " ")
        strFilePath = Replace(strFilePath, "%20", " ")
        strFilePath = Replace(strFilePath, "/", "\")

        ' Existence is checked on the converted path, after decoding and slash replacement.
        If (General.FileExists(strFilePath) = False) Then
            frmMain.WebBrowser1.Navigate2(My.Application.Info.DirectoryPath & "\Presentation\CDNotFound.htm", "", "mainFrame", "", "")
            Exit Sub
        End If

        If outFileName <> "" Then
            Dim saveResult As DialogResult
            MDIParent_Renamed.CommonDialog1Save.FileName = outFileName
            With MDIParent_Renamed.CommonDialog1Save
                .Filter = "All Files (*.*)|*.*"
                .OverwritePrompt = True 'Provide Overwrite Prompt
                saveResult = .ShowDialog()

            End With

            If saveResult = DialogResult.OK Then
                ' Only OK copies; the dialog already asked about overwriting, and CopyFile with 0
                ' replaces an existing target.
                CopyFile(strFilePath, MDIParent_Renamed.CommonDialog1Save.FileName, 0)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Exports the current sizing to a Word document. The current page is saved, the export page is
    ''' built from the complete string with inertia data, and a .doc name is requested. Word opens
    ''' the generated HTML, saves it under that name, embeds linked images at their file size and
    ''' closes saving changes. The function returns the dialog result, or None when it stops before
    ''' assigning one.
    ''' </summary>
    Public Function ExportToWord(ByRef inString As String) As DialogResult

        On Error GoTo ErrHandler

        Dim str_SizingData As String
        Dim strTempProdFileName, strDocName As String
        Dim bOverWriteStatus As MsgBoxResult
        Dim imgDim As IMG_DIM

        Dim docMotionSizing As Word.Document
        Dim imageObject As Word.InlineShape

        Dim myFileToMakePath As String

        Dim fileName As String

        Dim imageDir As String
        Dim title As String

        Dim strRev As String
        Dim objfso As FileInfo
        Dim str_AppPath As String

        Dim dlgRes As DialogResult

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The LEAVING call runs through the global WebBrowserBroker, so the export reflects edits
        ' on the visible page.
        WebBrowserBroker.HandleURLChange(strHtmlName, URL_HANDLE_STATE.STATE_URL_LEAVING)

        'prepare the page for printing
        str_SizingData = General.SizingDataStore.GetCompleteStringWithInertia
        General.objExportToWord.setPageData(str_SizingData)
        objExportToWord.generateHTML()

        str_AppPath = SystemProperties.getApplicationPath()

        Do

            frmProgressBar.lblExportStatus.Text = "Preparing for Exporting to Word ..."

            ' The proposed name comes from pFileName without ".msz": imageDir gets its folder and
            ' title its last part. Example: "C:\Work\Axis1.msz" gives "C:\Work\" and "Axis1", so
            ' the dialog proposes "Proj - Axis1".
            If (pFileName = "") Then
                fileName = "Untitled Application"
            ElseIf (pFileName = "Untitled Application") Then
                fileName = "Untitled Application"
            Else
                fileName = Microsoft.VisualBasic.Left(pFileName, InStr(1, pFileName, ".msz", CompareMethod.Binary) - 1)
            End If

            Dim jdx As Integer
            ' LastIndexOfAny accepts either slash; with neither, jdx is -1, imageDir is empty and
            ' title is the whole name.
            jdx = fileName.LastIndexOfAny("\/".ToCharArray())
            imageDir = fileName.Substring(0, jdx + 1)
            title = Microsoft.VisualBasic.Right(fileName, Len(fileName) - Len(imageDir))

            MDIParent_Renamed.CommonDialog1Save.FileName = strProjName & " - " & title

            'set options for show save dialog
            With MDIParent_Renamed.CommonDialog1Save

                .Filter = "Word Documents(*.doc)|*.doc"

                .OverwritePrompt = False 'Don't Provide Overwrite Prompt
                dlgRes = MDIParent_Renamed.CommonDialog1Save.ShowDialog()

                If (dlgRes = Windows.Forms.DialogResult.OK) Then
                    strTempProdFileName = "" & Trim(MDIParent_Renamed.CommonDialog1Save.FileName)
                    frmProgressBar.setFileName(strTempProdFileName)
                    frmProgressBar.displayFullFileName()
                ElseIf (dlgRes = Windows.Forms.DialogResult.Cancel) Then
                    bCancelPressed = True
                    MDIParent_Renamed.CommonDialog1Save.FileName = ""
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    ExportToWord = dlgRes
                    Exit Function
                End If
            End With

            strDocName = MDIParent_Renamed.CommonDialog1Save.FileName
            objfso = New System.IO.FileInfo(strDocName)
            strDocName = objfso.Name

            frmProgressBar.lblDocumentName.Text = strDocName

            frmProgressBar.Show()

            frmProgressBar.Refresh()

            ' The upper-cased name is reversed and its first three characters are compared with
            ' "DOC" reversed, which means the name must end in DOC in any case. Otherwise the bar
            ' closes, a message is shown and the dialog opens again.
            strRev = UCase(Microsoft.VisualBasic.StrReverse(strTempProdFileName))


            If Microsoft.VisualBasic.Mid(strRev, 1, 3) <> Microsoft.VisualBasic.StrReverse("DOC") Or InStr(1, "strRevRVTemp", ".", CompareMethod.Text) Then

                frmProgressBar.Close()
                MsgBox("NordaZa support only doc file format. Please change the file extension.")

            Else
                Exit Do
            End If

        Loop

        ' For an existing file, No or Cancel ends the export. Yes deletes the file first so Word
        ' can save to that name.
        If FileExists(strTempProdFileName) = True Then

            bOverWriteStatus = MsgBox(strTempProdFileName & " already exists." & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Do you want to overwrite the existing file ? ", MsgBoxStyle.YesNoCancel, strReleaseID)

            If bOverWriteStatus = MsgBoxResult.No Or bOverWriteStatus = MsgBoxResult.Cancel Then
                frmProgressBar.Close()
                Exit Function

            ElseIf bOverWriteStatus = MsgBoxResult.Yes Then
                'Open the file with Write privileges

                DeleteFile(strTempProdFileName)

                ' Progress values 20, 30, 50, 75 and 100 mark the steps; the bar is shown before
                ' Word is started.
                frmProgressBar.PBar.Value = 20

            Else
                GoTo CONTINUE_EXITTASK
            End If

        End If

        ' InitializeWordObject has already told the user when it returns 0; execution then falls
        ' to CONTINUE_EXITTASK.
        If InitializeWordObject() = 1 Then

            frmProgressBar.PBar.Value = 30
            frmProgressBar.lblExportStatus.Text = "Export to Word in progress. Please wait ..."

            ' Versions below 9 end the export; Word is quit and released first.
            If GetWordVersion() < 9 Then
                MsgBox("NordaZa could not find Microsoft Word 2000 or higher version on your computer." & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Export to Word incomplete!!")
                If Not objWordApp Is Nothing Then
                    frmProgressBar.Close()
                    objWordApp.Quit()
                    objWordApp = Nothing
                End If

                System.Windows.Forms.Cursor.Current = Cursors.Default
                frmProgressBar.Close()
                Exit Function

            End If

            myFileToMakePath = str_AppPath & "\Presentation\SystemSizing\ExportToWord.htm"

            ' The second argument of Documents.Open turns off the file conversion prompt for the
            ' HTML template.
            docMotionSizing = objWordApp.Documents.Open(myFileToMakePath, _
                                                 False)

            imageDir = str_AppPath & "\Presentation\SystemSizing\Images\"

            objWordApp.Visible = False

            frmProgressBar.PBar.Value = 50

            System.Windows.Forms.Application.DoEvents()

            System.Windows.Forms.Application.DoEvents()

            ' SaveAs writes the chosen file before the image loop, and the Close with
            ' wdSaveChanges below writes the image changes into it.
            docMotionSizing.SaveAs(strTempProdFileName)

            'iterate through all the images in the word object
            For Each imageObject In docMotionSizing.InlineShapes

                ' Only linked pictures are changed. The aspect lock is released so both sides can
                ' be set, the size is taken from the image file in the Images folder, and the
                ' picture is embedded in the document.
                If imageObject.LinkFormat Is Nothing = False Then
                    imageObject.LockAspectRatio = 0 'Dont lock aspect ratio

                    ' GetImgDim gets the plain source name joined to the application's Images
                    ' folder, not the folder the link points to.
                    imgDim = GetImgDim((imageDir & imageObject.LinkFormat.SourceName))
                    imageObject.Height = imgDim.n_height
                    imageObject.Width = imgDim.n_width
                    imageObject.LinkFormat.SavePictureWithDocument = True
                End If
            Next

            frmProgressBar.PBar.Value = 75

            ' Print view and hidden gridlines are set on the window before the document is closed.
            objWordApp.ActiveWindow.View.Type = Word.WdViewType.wdPrintView

            objWordApp.ActiveWindow.View.TableGridlines = False

            docMotionSizing.Close(Word.WdSaveOptions.wdSaveChanges, Word.WdOriginalFormat.wdWordDocument)
            frmProgressBar.PBar.Value = 100
            frmProgressBar.lblExportStatus.Text = "Export to Word is complete."
            objWordApp.Quit()
            objWordApp = Nothing
            MDIParent_Renamed.CommonDialog1Save.FileName = ""
        End If
' Reached by normal completion, by an unhandled overwrite answer, or when Word could not start.
' Err.Number is checked here as well as in ErrHandler, so both paths show the same messages and
' release Word.
CONTINUE_EXITTASK:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If (Err.Number = -2147417851) Then
            frmProgressBar.Close()
            MsgBox("NordaZa could not find Microsoft Word 2000 or higher version on your computer. " & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Export to Word not complete !!")
        End If
        If Err.Number = 4198 Then
            MsgBox("Document was not closed")

        End If
        If (Err.Number = 32755) Then
            bCancelPressed = True
            MDIParent_Renamed.CommonDialog1Save.FileName = ""
            System.Windows.Forms.Cursor.Current = Cursors.Default

        End If

        'Either object is not formed or unable to quit
        If Err.Number = 462 Then
            frmProgressBar.Close()
            MsgBox("NordaZa found another instance of MS Word on your computer. Please try again.", MsgBoxStyle.Information)

        End If
        If Err.Number = 5356 Or Err.Number = 5153 Then
            If (docMotionSizing Is Nothing = False) Then
                docMotionSizing.Close()
            End If
            MsgBox("NordaZa cannot save changes to this file because its already open. Please close the file and try again!", MsgBoxStyle.Information)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            frmProgressBar.Close()

            Exit Function
        End If

        If (Not objWordApp Is Nothing) Then
            objWordApp.Quit()
            objWordApp = Nothing
        End If


        frmProgressBar.cmdClose.Enabled = True
        frmProgressBar.cmdOpen.Enabled = True
        frmProgressBar.cmdOpenFolder.Enabled = True

        ExportToWord = dlgRes
        Exit Function

' Same handling as CONTINUE_EXITTASK. For codes 5356 and 5153, the document is closed and the
' function returns before Word is quit or the dialog result is set.
ErrHandler:
        If (Err.Number = -2147417851) Then
            frmProgressBar.Close()
            MsgBox("NordaZa could not find Microsoft Word 2000 or higher version on your computer. " & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Export to Word not complete !!")
        End If
        If Err.Number = 4198 Then
            MsgBox("Document was not closed")

        End If
        If (Err.Number = 32755) Then
            bCancelPressed = True
            MDIParent_Renamed.CommonDialog1Save.FileName = ""
            System.Windows.Forms.Cursor.Current = Cursors.Default

        End If

        'Either object is not formed or unable to quit
        If Err.Number = 462 Then
            frmProgressBar.Close()
            MsgBox("NordaZa found another instance of MS Word on your computer. Please try again.", MsgBoxStyle.Information)

        End If
        ' These two codes also skip enabling the progress bar's close and open buttons.
        If Err.Number = 5356 Or Err.Number = 5153 Then
            If (docMotionSizing Is Nothing = False) Then
                docMotionSizing.Close()
            End If
            MsgBox("NordaZa cannot save changes to this file because its already open. Please close the file and try again!", MsgBoxStyle.Information)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            frmProgressBar.Close()

            Exit Function
        End If

        If (Not objWordApp Is Nothing) Then
            objWordApp.Quit()
            objWordApp = Nothing
        End If


        frmProgressBar.cmdClose.Enabled = True
        frmProgressBar.cmdOpen.Enabled = True
        frmProgressBar.cmdOpenFolder.Enabled = True

        ExportToWord = dlgRes
    End Function
    ''' <summary>
    ''' Quick search version of ExportToWord. inString "ExportSoln" selects the single solution
    ''' template and "ExportList" the list template. Data comes from QUICKSEARCHPAGE and UNITPAGE
    ''' through HandlePage. The dialog proposes no file name, and all four page margins are set to
    ''' 50 points before closing.
    ''' </summary>
    Public Function QSExportToWord(ByRef inString As String) As DialogResult

        On Error GoTo ErrHandler


        Dim strTempProdFileName, strDocName As String
        Dim bOverWriteStatus As MsgBoxResult
        Dim imgDim As IMG_DIM

        Dim docMotionSizing As Word.Document
        Dim imageObject As Word.InlineShape

        Dim myFileToMakePath As String

        Dim imageDir As String

        Dim strRev As String
        Dim objfso As FileInfo
        Dim str_AppPath As String
        Dim dlgRes As DialogResult

        str_AppPath = SystemProperties.getApplicationPath()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The page type set here decides which of the two quick search layouts objQSExportToWord
        ' renders.
        If inString = "ExportSoln" Then
            objQSExportToWord.setWordPageType("QSEXPORTTOWORD")
            myFileToMakePath = str_AppPath & "\Presentation\SystemSizing\QSExportToWord.htm"
        ElseIf inString = "ExportList" Then
            objQSExportToWord.setWordPageType("QSEXPORTLISTTOWORD")
            myFileToMakePath = str_AppPath & "\Presentation\SystemSizing\QSExportListToWord.htm"
        End If

        ' Saves the visible page before the export page is filled, as in ExportToWord.
        WebBrowserBroker.HandleURLChange(strHtmlName, URL_HANDLE_STATE.STATE_URL_LEAVING)

        'prepare the page for printing
        HandlePage(objQSExportToWord, "QS_PRINTPAGE", URL_HANDLE_STATE.STATE_URL_INITIALIZING)


        Do

            frmProgressBar.lblExportStatus.Text = "Preparing for Exporting to Word ..."

            With MDIParent_Renamed.CommonDialog1Save
                .Filter = "Word Documents(*.doc)|*.doc"
                .OverwritePrompt = False 'Don't Provide Overwrite Prompt
                dlgRes = MDIParent_Renamed.CommonDialog1Save.ShowDialog()
                If (dlgRes = Windows.Forms.DialogResult.OK) Then
                    strTempProdFileName = "" & Trim(MDIParent_Renamed.CommonDialog1Save.FileName)
                    frmProgressBar.setFileName(strTempProdFileName)
                    frmProgressBar.displayFullFileName()

                ElseIf (dlgRes = Windows.Forms.DialogResult.Cancel) Then
                    QSExportToWord = dlgRes
                    Exit Function
                End If
            End With

            strDocName = MDIParent_Renamed.CommonDialog1Save.FileName
            objfso = New System.IO.FileInfo(strDocName)
            strDocName = objfso.Name

            frmProgressBar.lblDocumentName.Text = strDocName

            frmProgressBar.Show()
            frmProgressBar.Show()

            strRev = UCase(Microsoft.VisualBasic.StrReverse(strTempProdFileName))

            If Microsoft.VisualBasic.Mid(strRev, 1, 3) <> Microsoft.VisualBasic.StrReverse("DOC") Or InStr(1, "strRevRVTemp", ".", CompareMethod.Text) Then

                frmProgressBar.Close()
                MsgBox("NordaZa support only doc file format. Please change the file extension.")

            Else
                Exit Do
            End If
        Loop

        If FileExists(strTempProdFileName) = True Then
            bOverWriteStatus = MsgBox(strTempProdFileName & " already exists." & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Do you want to overwrite the existing file ? ", MsgBoxStyle.YesNoCancel, strReleaseID)

            If bOverWriteStatus = MsgBoxResult.No Or bOverWriteStatus = MsgBoxResult.Cancel Then

                frmProgressBar.Close()
                Exit Function

            ElseIf bOverWriteStatus = MsgBoxResult.Yes Then
                'Open the file with Write privileges

                DeleteFile(strTempProdFileName)

                frmProgressBar.PBar.Value = 20

            Else
                GoTo CONTINUE_EXITTASK
            End If


        End If

        If InitializeWordObject() = 1 Then

            frmProgressBar.PBar.Value = 30
            frmProgressBar.lblExportStatus.Text = "Export to Word in progress. Please wait ..."

            If GetWordVersion() < 9 Then

                MsgBox("NordaZa could not find Microsoft Word 2000 or higher version on your computer." & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Export to Word incomplete!!")


                If Not objWordApp Is Nothing Then
                    frmProgressBar.Close()
                    objWordApp.Quit()
                    objWordApp = Nothing
                End If

                System.Windows.Forms.Cursor.Current = Cursors.Default
                frmProgressBar.Close()
                Exit Function

            End If

            docMotionSizing = objWordApp.Documents.Open(myFileToMakePath, _
                                                 False)

            imageDir = str_AppPath & "\Presentation\SystemSizing\Images\"


            objWordApp.Visible = False

            frmProgressBar.PBar.Value = 50

            System.Windows.Forms.Application.DoEvents()

            System.Windows.Forms.Application.DoEvents()

            docMotionSizing.SaveAs(strTempProdFileName)

            'iterate through all the images in the word object
            For Each imageObject In docMotionSizing.InlineShapes

                If imageObject.LinkFormat Is Nothing = False Then

                    imageObject.LockAspectRatio = 0 'Dont lock aspect ratio

                    imgDim = GetImgDim((imageDir & imageObject.LinkFormat.SourceName))
                    imageObject.Height = imgDim.n_height
                    imageObject.Width = imgDim.n_width
                    imageObject.LinkFormat.SavePictureWithDocument = True
                End If
            Next


            frmProgressBar.PBar.Value = 75

            objWordApp.ActiveWindow.View.Type = Word.WdViewType.wdPrintView


            objWordApp.ActiveWindow.View.TableGridlines = False
            ' Word margins are in points, so each margin here is 50 points.
            docMotionSizing.PageSetup.LeftMargin = 50
            docMotionSizing.PageSetup.RightMargin = 50
            docMotionSizing.PageSetup.TopMargin = 50
            docMotionSizing.PageSetup.BottomMargin = 50

            docMotionSizing.Close(Word.WdSaveOptions.wdSaveChanges, Word.WdOriginalFormat.wdWordDocument)


            frmProgressBar.PBar.Value = 100
            frmProgressBar.lblExportStatus.Text = "Export to Word is complete."
            objWordApp.Quit()
            objWordApp = Nothing
            MDIParent_Renamed.CommonDialog1Save.FileName = ""
        End If
CONTINUE_EXITTASK:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If (Err.Number = -2147417851) Then
            frmProgressBar.Close()
            MsgBox("NordaZa could not find Microsoft Word 2000 or higher version on your computer. " & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Export to Word not complete !!")
        End If
        If Err.Number = 4198 Then
            MsgBox("Document was not closed")

        End If
        If (Err.Number = 32755) Then
            bCancelPressed = True
            MDIParent_Renamed.CommonDialog1Save.FileName = ""
            System.Windows.Forms.Cursor.Current = Cursors.Default

        End If

        'Either object is not formed or unable to quit
        If Err.Number = 462 Then
            frmProgressBar.Close()
            MsgBox("NordaZa found another instance of MS Word on your computer. Please try again.", MsgBoxStyle.Information)

        End If
        If Err.Number = 5356 Or Err.Number = 5153 Then
            If (docMotionSizing Is Nothing = False) Then
                docMotionSizing.Close()
            End If
            MsgBox("NordaZa cannot save changes to this file because its already open. Please close the file and try again!", MsgBoxStyle.Information)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            frmProgressBar.Close()

            Exit Function
        End If

        If (Not objWordApp Is Nothing) Then
            objWordApp.Quit()
            objWordApp = Nothing
        End If


        frmProgressBar.cmdClose.Enabled = True
        frmProgressBar.cmdOpen.Enabled = True
        frmProgressBar.cmdOpenFolder.Enabled = True

        QSExportToWord = dlgRes
        Exit Function

ErrHandler:
        If (Err.Number = -2147417851) Then
            frmProgressBar.Close()
            MsgBox("NordaZa could not find Microsoft Word 2000 or higher version on your computer. " & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Export to Word not complete !!")
        End If
        If Err.Number = 4198 Then
            MsgBox("Document was not closed")

        End If
        If (Err.Number = 32755) Then
            bCancelPressed = True
            MDIParent_Renamed.CommonDialog1Save.FileName = ""
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If

        'Either object is not formed or unable to quit
        If Err.Number = 462 Then
            frmProgressBar.Close()
            MsgBox("NordaZa found another instance of MS Word on your computer. Please try again.", MsgBoxStyle.Information)

        End If
        If Err.Number = 5356 Or Err.Number = 5153 Then
            If (docMotionSizing Is Nothing = False) Then
                docMotionSizing.Close()
            End If
            MsgBox("NordaZa cannot save changes to this file because its already open. Please close the file and try again!", MsgBoxStyle.Information)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            frmProgressBar.Close()

            Exit Function
        End If

        If (Not objWordApp Is Nothing) Then
            objWordApp.Quit()
            objWordApp = Nothing
        End If


        frmProgressBar.cmdClose.Enabled = True
        frmProgressBar.cmdOpen.Enabled = True
        frmProgressBar.cmdOpenFolder.Enabled = True

        QSExportToWord = dlgRes
    End Function
    ''' <summary>
    ''' Measures an image by loading it into an auto-sized picture box and converting its pixel size
    ''' to points. Twips divided by 20 give points. Example: 200 pixels at 15 twips per pixel give
    ''' 3000 twips, so 150 points.
    ''' </summary>
    Private Function GetImgDim(ByRef strImgPath As String) As IMG_DIM
        frmMain.Picture1.Scale(New System.Drawing.SizeF(2, 2))
        frmMain.Picture1.Image = System.Drawing.Image.FromFile(strImgPath.Replace("\", Path.DirectorySeparatorChar))
        frmMain.Picture1.SizeMode = PictureBoxSizeMode.AutoSize
        ' ClientRectangle follows the image once AutoSize is set, so its size is the image's pixel
        ' size.
        GetImgDim.n_height = VB6.PixelsToTwipsY(frmMain.Picture1.ClientRectangle.Height) / 20
        GetImgDim.n_width = VB6.PixelsToTwipsX(frmMain.Picture1.ClientRectangle.Width) / 20
    End Function
    Private Function InitializeWordObject() As Integer

        'Start Word through its ProgId. Returns 1 when objWordApp holds a running Word,
        '0 when Word could not be started (the user is told so here)

        On Error GoTo ErrHandler

        objWordApp = CreateObject("Word.Application")
        InitializeWordObject = 1
        Exit Function

ErrHandler:
        objWordApp = Nothing
        frmProgressBar.Close()
        MsgBox("NordaZa could not find Microsoft Word 2000 or higher version on your computer." & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Export to Word not complete !!")
        InitializeWordObject = 0

    End Function
    Private Function GetWordVersion() As Integer

        'Need to check if the user has the minimum requirement of
        'word 2000. Word 2000 should be the minimum word application
        'available on the user's system

        'If an earlier version of word is available on the user's system
        'then we tell the user that we cannot launch word for reporting
        'purposes and that they need to upgrade to word to 2000 or higher

        GetWordVersion = objWordApp.Version

    End Function

    ''' <summary>
    ''' Non-modal about box, unlike CallFileAbout.
    ''' </summary>
    Public Sub LaunchAbout(ByRef inString As String)

        frmAbout.Show()

    End Sub
    ''' <summary>
    ''' Opens a slide show in the presentation viewer. When no viewer is found, the user can open
    ''' the download page with the shell; either answer stops here.
    ''' </summary>
    Public Sub LaunchPPS(ByRef strPPSPath As String)
        strPPTViewerPath = GetPPTViewerPath()
        If strPPTViewerPath = "" Then
            Dim ans As MsgBoxResult
            ans = MsgBox("NordaZa could not find Microsoft PowerPoint Viewer 2003 on your computer." & Chr(13) & Chr(10) & _
                         "Please install PPT Viewer 2003 first and try again!" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                         "The viewer can be downloaded from Microsoft website. Do you want to install it now?", _
                         MsgBoxStyle.Information + MsgBoxStyle.YesNo, strReleaseID)
            If ans = MsgBoxResult.Yes Then
                ShellExecute(frmMain.Handle.ToInt32, "Open", "http://www.microsoft.com/downloads/details.aspx?familyid=428d5727-43ab-4f24-90b7-a94784af71a4&displaylang=en", "", "", 0)
                Exit Sub
            ElseIf ans = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        'Remove viewer name from the path
        strPPTViewerPath = Mid(strPPTViewerPath, 1, Len(strPPTViewerPath) - 5)

        ' The page sends a URL-style path, so slashes are turned into backslashes and %20 is
        ' decoded before the existence check.
        strPPSPath = Replace(strPPSPath, "/", "\")

        strPPSPath = Replace(strPPSPath, "%20", " ")

        ' A missing file shows the not-found page in mainFrame. An existing file is quoted and
        ' passed as a parameter to the viewer path, which is run through ShellExecute.
        If (General.FileExists(strPPSPath) = False) Then
            frmMain.WebBrowser1.Navigate2(My.Application.Info.DirectoryPath & "\Presentation\CDNotFound.htm", "", "mainFrame", "", "")
        Else
            strPPSPath = Chr(34) & strPPSPath & Chr(34)
            ShellExecute(frmMain.Handle.ToInt32, "Open", strPPTViewerPath, strPPSPath, "", 0)
        End If
    End Sub

    ''' <summary>
    ''' Opens the tutorial page from the install folder with show command 1.
    ''' </summary>
    Public Sub AppTut(ByRef inString As String)
        Dim strtutpath As String
        strtutpath = My.Application.Info.DirectoryPath & "\Presentation\SystemSizing\Sizing Tutorial\SizingTut.htm"
        ShellExecute(frmMain.Handle.ToInt32, "Open", strtutpath, "", "", 1)
    End Sub

    ''' <summary>
    ''' Decodes the path and shows the not-found page when the file is missing; an existing file
    ''' gets no further action here.
    ''' </summary>
    Public Sub LaunchAVI(ByRef strAVIPath As String)

        strAVIPath = Replace(strAVIPath, "/", "\")
        strAVIPath = Replace(strAVIPath, "%20", " ")

        If (General.FileExists(strAVIPath) = False) Then
            frmMain.WebBrowser1.Navigate2(My.Application.Info.DirectoryPath & "\Presentation\CDNotFound.htm", "", "mainFrame", "", "")
            Exit Sub
        Else
        End If

    End Sub

    ''' <summary>
    ''' Decodes the path and opens it with its shell association, show command 1. A missing file
    ''' shows a message asking for the asset disk.
    ''' </summary>
    Public Sub LaunchEXE(ByRef strPath As String)
        strPath = Replace(strPath, "/", "\")
        strPath = Replace(strPath, "%20", " ")
        If (General.FileExists(strPath) = False) Then
            MsgBox("NordaZa Asset disk is not available in your CD drive." & Chr(13) & Chr(10) & _
            "Please insert NordaZa Asset CD to view the link!   ", MsgBoxStyle.Exclamation, strReleaseID)
            Exit Sub
        Else
            ShellExecute(frmMain.Handle.ToInt32, "Open", strPath, "", "", 1)
        End If
    End Sub

    ''' <summary>
    ''' Returns to the main Home page, clears the three section flags and refreshes tool and menu
    ''' state.
    ''' </summary>
    Public Sub ResetToolBar(ByRef strTemp As String)

        'Home button from PI toolbar pressed.
        'Navigate to home page

        WebBrowserHandle.Navigate2("\Presentation\Home.htm")
        bInsideSystemSizing = False
        bInsideReferenceInfo = False
        bInsideProductCatalog = False
        frmMain.ValidateToolAndMenu("webcdbroker")
    End Sub
    ''' <summary>
    ''' Same path handling and shell open as LaunchEXE.
    ''' </summary>
    Public Sub LaunchXLS(ByRef strPath As String)

        strPath = Replace(strPath, "/", "\")
        strPath = Replace(strPath, "%20", " ")

        If (General.FileExists(strPath) = False) Then
            MsgBox("NordaZa Asset disk is not available in your CD drive." & Chr(13) & Chr(10) & _
            "Please insert NordaZa Asset CD to view the link!   ", MsgBoxStyle.Exclamation, strReleaseID)
            Exit Sub
        Else
            ShellExecute(frmMain.Handle.ToInt32, "Open", strPath, "", "", 1)
        End If
    End Sub

    ''' <summary>
    ''' Entering quick search clears every store entity, including SYSTEMPAGE and UNITPAGE, unlike
    ''' entering Home.
    ''' </summary>
    Public Sub QuickSearch(ByRef inString As String)
        bInsideQuickSearch = True
        General.SizingDataStore.ResetAllEntities()
        WebBrowserHandle.Navigate2("/Presentation/SystemSizing/QuickSearch.htm")
        frmMain.ValidateToolAndMenu("SYSTEMSIZING")
    End Sub

    ''' <summary>
    ''' Leaving quick search also clears the whole store before returning Home.
    ''' </summary>
    Public Sub ExitQuickSearch(ByRef inString As String)
        bInsideQuickSearch = False
        General.SizingDataStore.ResetAllEntities()
        WebBrowserHandle.Navigate2("/Presentation/SystemSizing/Home.htm")
        frmMain.ValidateToolAndMenu("webcdbroker")
    End Sub

    ''' <summary>
    ''' Stores the profile domain template on the profile object and reloads the motion page so it
    ''' renders with it.
    ''' </summary>
    Public Sub ChangeProfileDomain(ByRef inString As String)
        objProfilePage.setProfileDomainTypeTemplate(inString)
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiSegmentMotion.htm")
    End Sub

    Public Function ExportProfileToCSV(ByRef strSegmentCount As String) As DialogResult

        On Error GoTo ErrHandler

        Dim str_SizingData As String = Nothing
        Dim strTempProdFileName As String = Nothing
        Dim objfso As FileInfo
        Dim strDocName As String
        Dim str_AppPath As String
        Dim strRev As String
        Dim bOverWriteStatus As MsgBoxResult
        Dim dlgRes As DialogResult
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        str_AppPath = SystemProperties.getApplicationPath()
        Dim fileName, title As String
        Dim imageDir As String
        Dim jdx As Integer

        Do

            ' Same proposed name as ExportToWord, built from pFileName without ".msz" and prefixed
            ' with the project name.
            If (pFileName = "") Then
                fileName = "Untitled Application"
            ElseIf (pFileName = "Untitled Application") Then
                fileName = "Untitled Application"
            Else
                fileName = Microsoft.VisualBasic.Left(pFileName, InStr(1, pFileName, ".msz", CompareMethod.Binary) - 1)
            End If

            jdx = fileName.LastIndexOfAny("\/".ToCharArray())
            imageDir = fileName.Substring(0, jdx + 1)
            title = Microsoft.VisualBasic.Right(fileName, Len(fileName) - Len(imageDir))

            MDIParent_Renamed.CommonDialog1Save.FileName = strProjName & " - " & title

            'set options for show save dialog
            With MDIParent_Renamed.CommonDialog1Save
                .Filter = "CSV (Comma delimited)(*.csv)|*.csv"
                .OverwritePrompt = True 'Provide Overwrite Prompt
                dlgRes = MDIParent_Renamed.CommonDialog1Save.ShowDialog()


                If (dlgRes = Windows.Forms.DialogResult.OK) Then
                    strTempProdFileName = "" & Trim(MDIParent_Renamed.CommonDialog1Save.FileName)
                    frmProgressBar.setFileName(strTempProdFileName)
                    frmProgressBar.displayFullFileName()
                ElseIf (dlgRes = Windows.Forms.DialogResult.Cancel) Then
                    MDIParent_Renamed.CommonDialog1Save.FileName = ""
                    ExportProfileToCSV = dlgRes
                    Exit Function
                End If
            End With

            strDocName = MDIParent_Renamed.CommonDialog1Save.FileName
            objfso = New System.IO.FileInfo(strDocName)
            strDocName = objfso.Name

            frmProgressBar.lblDocumentName.Text = strDocName
            frmProgressBar.Text = "Export Profile"

            frmProgressBar.PBar.Value = 20
            frmProgressBar.Show()


            ' The reversed upper-cased name must start with "VSC", meaning it ends in CSV;
            ' otherwise the bar closes, a message is shown and the dialog opens again.
            strRev = Microsoft.VisualBasic.UCase(Microsoft.VisualBasic.StrReverse(strTempProdFileName))

            If Microsoft.VisualBasic.Mid(strRev, 1, 3) <> Microsoft.VisualBasic.StrReverse("CSV") Or InStr(1, "strRevRVTemp", ".", CompareMethod.Text) Then

                frmProgressBar.Close()
                MsgBox("NordaZa support only doc file format. Please change the file extension.")
            Else
                Exit Do
            End If
        Loop


        ' For an existing file, No or Cancel ends the export, and Yes deletes the file before
        ' writing.
        If FileExists(strTempProdFileName) = True Then

            bOverWriteStatus = MsgBox("Do you want to overwrite the existing file ? ", MsgBoxStyle.YesNoCancel, strReleaseID)

            If bOverWriteStatus = MsgBoxResult.No Or bOverWriteStatus = MsgBoxResult.Cancel Then
                frmProgressBar.Close()
                Exit Function
            ElseIf bOverWriteStatus = MsgBoxResult.Yes Then
                'Open the file with Write privileges
                DeleteFile(strTempProdFileName)
            Else
                GoTo CONTINUE_EXITTASK
            End If
        End If

        ' The whole store string is handed over, and doExport receives the segment count exactly
        ' as the page sent it.
        str_SizingData = General.SizingDataStore.GetCompleteString
        objEIPage.doExport(str_SizingData, strTempProdFileName, strSegmentCount)
        frmProgressBar.PBar.Value = 50
        frmProgressBar.PBar.Value = 75
        frmProgressBar.PBar.Value = 100
        frmProgressBar.Close()

' The normal path ends here, clearing the dialog's file name, restoring the cursor and closing the
' bar.
CONTINUE_EXITTASK:
        MDIParent_Renamed.CommonDialog1Save.FileName = ""
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        frmProgressBar.Close()
        ExportProfileToCSV = dlgRes
        Exit Function

' On an error only the progress bar is closed; the cursor and the dialog's file name are left as
' they were.
ErrHandler:
        frmProgressBar.Close()
        Exit Function

    End Function

End Class
