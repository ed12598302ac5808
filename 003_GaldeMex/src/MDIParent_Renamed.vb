' Main window of the sizing program. It stops when another copy is running, checks the database
' version, and then drives projects made of several axes. Each axis is kept as a temporary .msz
' file and listed in the project XML kept by objProjectHandler and objPowSizingHandler. The new,
' open, save and exit methods share module-wide state: pProjName (project file), pFileName (open
' axis file), strProjName, strHtmlName (current browser page), and the flags bUnloadFlag and
' bCloseMS, which FormClosing reads to decide whether the window may close. Changes are found by
' comparing the sizing store's string with the saved file, and pages are shown by navigating an
' embedded browser.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Friend Class MDIParent_Renamed
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Command value that ActivateWindow passes to ShowWindow to restore a minimised window before
	''' bringing it to the front.
	''' </summary>
	Const SW_RESTORE As Short = 9
	''' <summary>
	''' Set to True by doFileExit before it saves on exit and by doAxisExit; only MDIParent_Load
	''' sets it back to False.
	''' </summary>
	Dim bInExit As Boolean
	Private Declare Function SendMessage Lib "user32"  Alias "SendMessageA"(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As String) As Integer
	Private Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
	''' <summary>
	''' Full paths of the recent single-application files, with index 0 the newest. ReadFromIni
	''' fills four slots (0 to 3) and WriteIniForOpen shuffles them, but only the first three are
	''' written back to the INI file.
	''' </summary>
	Private FullFileName(3) As String
    ''' <summary>
    ''' Path taken from a recent-files menu item's Tag. When it is empty, doFileOpen shows the open
    ''' dialog instead. getFileList and openFileFromMenu clear it after use, and doAxisOpen clears
    ''' it too.
    ''' </summary>
    Private MenuFileName As String
    ''' <summary>
    ''' Raised by doFileExit and doProjExit when the user cancels. MDIParent_FormClosing then
    ''' cancels the close and resets it to False.
    ''' </summary>
    Public bUnloadFlag As Boolean
    Public bRunningApplication As Boolean
    ''' <summary>
    ''' Longest project name, in characters, that FillFileMenu shows on a recent-files item before
    ''' cutting it and adding "...".
    ''' </summary>
    Public mruMaxLen As Integer = 40
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function IsIconic Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Private Declare Function SetEnvironmentVariable Lib "kernel32" Alias "SetEnvironmentVariableA" (ByVal lpName As String, ByVal lpValue As String) As Integer
    ''' <summary>
    ''' Brings the window with handle h to the front, restoring it first if it is minimised. A zero
    ''' handle is ignored. h is ByRef but is never changed here.
    ''' </summary>
    Private Sub ActivateWindow(ByRef h As Integer)
        If h = 0 Then Exit Sub
        If IsIconic(h) Then ShowWindow(h, SW_RESTORE)
        SetForegroundWindow(h)
    End Sub

    ''' <summary>
    ''' Runs once when the window loads. It resets the exit flags and moves into the executable's
    ''' folder when the program was given command-line arguments. It stops at once if another copy
    ''' is running; otherwise it titles the window and fills the recent-files menu.
    ''' </summary>
    Private Sub MDIParent_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim ExtractPath As String
        Dim ExtractPos As String
        Dim tmpCString As String
        Dim strPath As String

        bInExit = False
        bUnloadFlag = False

        strPath = SystemProperties.getApplicationPath()
        PRESENTATIONPATH = SystemProperties.getPresentationPath()
        CmdLine = VB.Command()
        CmdLnLen = Len(CmdLine)

        ' CmdLnLen is an integer used as a condition, so any non-empty command line enters this
        ' block.
        If CmdLnLen Then
            tmpCString = GetExePath()
            ' Strips surrounding double quotes. Example: for a quote, then C:\App\Bin, then a
            ' quote, the first quote is at position 1, so Mid from 2 drops it. The second test
            ' then finds the closing quote, and the last character is removed, leaving C:\App\Bin.
            ' With no quotes InStr returns 0, Mid starts at 1 and the string stays whole.
            ExtractPos = InStr(1, tmpCString, Chr(34))
            If ExtractPos >= 0 Then
                tmpCString = Mid(tmpCString, ExtractPos + 1, Len(tmpCString))
            End If

            ExtractPos = InStr(1, tmpCString, Chr(34))
            If ExtractPos > 0 Then
                tmpCString = Mid(tmpCString, 1, Len(tmpCString) - 1)
            End If

            ' The first two characters are taken as the drive, for example "C:", before changing
            ' into the folder. Where paths have no drives there is none to change.
            ExtractPath = VB.Left(tmpCString, 2)
            If Path.VolumeSeparatorChar = ":"c Then ChDrive(ExtractPath)
            ChDir(tmpCString)
        End If

        bRunningApplication = True


        ' With another copy running, the message is shown and Me.Close runs FormClosing. There
        ' PrevInstance reports True again, so no save question is asked, and End then stops the
        ' process.
        If Not (PrevInstance()) Then
            If bRunningApplication Then
                If strApplicationName = "" Then
                    Me.Text = strReleaseID
                Else
                    Me.Text = strReleaseID & " - " & strApplicationName
                End If

                ' ReadFromIni loads the old single-application slots from the INI file, while
                ' FillFileMenu builds the project menu items from the XML list; the two lists are
                ' kept separately.
                ReadFromIni()
                FillFileMenu()
            End If
        Else
            MsgBox("NordaZa executable is already running on this computer! Please close the instance and try again.", 64)
            Me.Close()
            End
        End If
        
        ' The file commands and the toolbar start disabled, and this method does not turn them
        ' back on.
        mnuFileNew.Enabled = False
        mnuFileOpen.Enabled = False
        mnuFileSave.Enabled = False
        mnuFileSaveAs.Enabled = False
        mnuFilePrint.Enabled = False
        Toolbar1.Enabled = False
        Toolbar1.Items().Item(0).Enabled = False
        Toolbar1.Items().Item(1).Enabled = False
        Toolbar1.Items().Item(2).Enabled = False
        Toolbar1.Items().Item(3).Enabled = False

    End Sub

    

    ''' <summary>
    ''' Acts only when the program was started with command-line arguments. It reports the version
    ''' clash, sets bDatabaseMismatch so FormClosing closes the other forms, and ends the process.
    ''' Callers therefore reach their own version dialog only in an interactive start.
    ''' </summary>
    Private Sub commandLineDataVersionPrompt()
        If CmdLnLen Then
            MsgBox("NordaZa System Sizing cannot execute this file as it has detected an incompatible version of database." _
            & Chr(13) + Chr(10) + "In order to run System Sizing please install the correct version of NordaZa or update the database.", MsgBoxStyle.Critical, "NordaZa database major version mismatch!")
            bDatabaseMismatch = True
            Me.Close()
            End
        End If

    End Sub

    ''' <summary>
    ''' Entry point of the version check. If the DBVersion entry fails CheckDBVersionFormatinINI,
    ''' the check ends as a mismatch and, when showVerDialog is "0", shows the critical dialog.
    ''' Otherwise HandleDatabaseVersionCheck compares the versions.
    ''' </summary>
    Public Sub FormVersionCheckData()
        Dim strResourcePath As String

        strResourcePath = SystemProperties.getResourcePath()
        GetNordaZaSettings()
        If Not CheckDBVersionFormatinINI() Then
            bDatabaseMismatch = True
            commandLineDataVersionPrompt()
            If (showVerDialog = "0") Then
                frmVersionCheck.Label1.Text = "System Sizing will be disabled as the Database version entry in the configuration file appears to be corrupted!" _
                  & vbNewLine & "In order to run System Sizing please install the correct version of NordaZa or update the database." _
                & vbNewLine & vbNewLine & "Do you want to continue?"
                frmVersionCheck.Picture1.Image = Image.FromFile(IO.Path.Combine(strResourcePath, "critical.gif"))
                frmVersionCheck.ShowDialog()
            End If
        Else
            HandleDatabaseVersionCheck()
        End If
    End Sub

    ''' <summary>
    ''' Compares the part before the first dot of the INI's DBVersion with the same part of
    ''' dbVersion. Example: 5.2 against 5.7 gives 5 and 5, so ValidateDatabaseVers_EXEandINI decides
    ''' the case. 5.2 against 6.0 gives 5 and 6, which takes the Else branch with its critical
    ''' dialog.
    ''' </summary>
    Public Sub HandleDatabaseVersionCheck()
        Dim strIniName As String
        Dim strbDBVersionEXEApp As String
        Dim strbDBVersion As String
        Dim sVer As String
        Dim strResourcePath As String

        Dim dpos As Short
        Dim dpos1 As Short

        GetNordaZaSettings()

        strIniName = "SystemSizing.ini"
        strbDBVersionEXEApp = readINI("VERSION", "DBVersion", strIniName)
        strResourcePath = SystemProperties.getResourcePath()

        ' InStr with CompareMethod.Text gives the 1-based position of the first dot, so Mid with
        ' length dpos - 1 keeps only the characters before it.
        dpos = VB.InStr(1, strbDBVersionEXEApp, ".", VB.CompareMethod.Text)
        strbDBVersion = Mid(strbDBVersionEXEApp, 1, (dpos - 1))

        dpos1 = VB.InStr(1, dbVersion, ".", VB.CompareMethod.Text)
        sVer = Mid(dbVersion, 1, (dpos1 - 1))

        If (strbDBVersion = sVer) Then
            ' Every case except EXEequalsToDB sets bDatabaseMismatch first. The lower and higher
            ' cases also call commandLineDataVersionPrompt, which ends the process in a
            ' command-line start. The two changed cases only warn, using the non-critical image.
            Select Case ValidateDatabaseVers_EXEandINI
                Case StringEquality.EXEequalsToDB
                    bDatabaseMismatch = False

                Case StringEquality.DBLessThanEXE
                    bDatabaseMismatch = True
                    commandLineDataVersionPrompt()
                    If (showVerDialog = "0") Then
                        frmVersionCheck.Label1.Text = "System Sizing will be disabled as NordaZa has detected a higher and incompatible version of Database!" _
                        & vbNewLine & "In order to run System Sizing please install the correct version of NordaZa or update the database." _
                        & vbNewLine & vbNewLine & "Do you want to continue?"
                        frmVersionCheck.Picture1.Image = Image.FromFile(IO.Path.Combine(strResourcePath, "critical.gif"))
                        frmVersionCheck.ShowDialog()
                    End If

                Case StringEquality.DBGreaterThanEXE
                    bDatabaseMismatch = True
                    commandLineDataVersionPrompt()
                    If (showVerDialog = "0") Then
                        frmVersionCheck.Label1.Text = "System Sizing will be disabled as NordaZa has detected a lower and incompatible version of Database!" _
                        & vbNewLine & "In order to run System Sizing please install the correct version of NordaZa or update the database." _
                        & vbNewLine & vbNewLine & "Do you want to continue?"
                        frmVersionCheck.Picture1.Image = Image.FromFile(IO.Path.Combine(strResourcePath, "critical.gif"))
                        frmVersionCheck.ShowDialog()
                    End If
                Case StringEquality.DBChangedMajor
                    bDatabaseMismatch = True
                    If (showVerDialog = "0") Then
                        frmVersionCheck.Label1.Text = "NordaZa has detected an incompatible version of Database!" & Chr(13) + Chr(10) _
                                   & "Continuing with the current operation might cause inconsistent results." & vbNewLine & vbNewLine _
                                   & "Do you want to continue?"
                        frmVersionCheck.Picture1.Image = Image.FromFile(IO.Path.Combine(strResourcePath, "noncritical.gif"))
                        frmVersionCheck.ShowDialog()
                    End If
                    ' The flag is reset when Command_No's DialogResult property is None and stays
                    ' True otherwise. The test runs whether or not the dialog was shown.
                    If frmVersionCheck.Command_No.DialogResult = DialogResult.None Then
                        bDatabaseMismatch = False
                    End If
                Case StringEquality.DBChangedMinor
                    bDatabaseMismatch = True
                    If (showVerDialog = "0") Then
                        frmVersionCheck.Label1.Text = "NordaZa has detected an incompatible version of Database! " & Chr(13) + Chr(10) _
                                & "Continuing with the current operation might cause inconsistent results." & vbNewLine & vbNewLine _
                                & "Do you want to continue?"
                        frmVersionCheck.Picture1.Image = Image.FromFile(IO.Path.Combine(strResourcePath, "noncritical.gif"))
                        frmVersionCheck.ShowDialog()
                    End If
                    ' Same reset rule as in the major case above.
                    If frmVersionCheck.Command_No.DialogResult = DialogResult.None Then
                        bDatabaseMismatch = False
                    End If

            End Select
        Else
            ' Different major parts always count as a mismatch, whatever
            ' ValidateDatabaseVers_EXEandINI would report.
            bDatabaseMismatch = True
            commandLineDataVersionPrompt()
            If (showVerDialog = "0") Then
                frmVersionCheck.Label1.Text = "System Sizing will be disabled as NordaZa has detected an incompatible version of Database! " _
                          & vbNewLine & "In order to run System Sizing please install the correct version of NordaZa Database. " _
                          & vbNewLine & vbNewLine & "Do you want to continue?"
                frmVersionCheck.Picture1.Image = Image.FromFile(IO.Path.Combine(strResourcePath, "critical.gif"))
                frmVersionCheck.ShowDialog()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps the current page in strHtmlName to a context number for LaunchHTMLHelp. For the
    ''' reduction, load and multi-axis pages, the chosen component also decides the number. The help
    ''' file is the one beside the executable. A page or component that is not listed leaves
    ''' lContext at 0.
    ''' </summary>
    Public Sub doHelp()
        Dim lContext As Integer
        Dim Res As Boolean
        Dim strFileName As String

        Select Case strHtmlName

            Case "HOME.HTM"
                lContext = 1

            Case "SYSTEM.HTM"
                lContext = 2

            ' HOME.HTM# shares context 2 with SYSTEM.HTM.
            Case "HOME.HTM#"
                lContext = 2
            Case "MULTISEGMENTMOTION.HTM"
                lContext = 3

            Case "PREF_UNITS.HTM"
                lContext = 4
            Case "PREF_APP.HTM"
                lContext = 5

            Case "PREF_USER.HTM"
                lContext = 6
            ' REDUCER1 takes precedence: strReducer2 is looked at only when strReducer1 is NONE,
            ' and both NONE gives 19. A reducer value not in the list leaves lContext at 0.
            Case "REDUCTION.HTM"

                If (strReducer1 <> "NONE") Then

                    If (strReducer1 = "BELTPULLEY") Then
                        lContext = 8
                    ElseIf (strReducer1 = "CHAINSPROCKET") Then
                        lContext = 9
                    ElseIf (strReducer1 = "SPURGEAR") Then
                        lContext = 10
                    ElseIf (strReducer1 = "USERGEARBOX") Then
                        lContext = 11
                    End If

                ElseIf (strReducer2 <> "NONE") Then

                    If (strReducer2 = "BELTPULLEY") Then
                        lContext = 8
                    ElseIf (strReducer2 = "CHAINSPROCKET") Then
                        lContext = 9
                    ElseIf (strReducer2 = "SPURGEAR") Then
                        lContext = 10
                    ElseIf (strReducer2 = "USERGEARBOX") Then
                        lContext = 11
                    End If

                Else
                    lContext = 19

                End If


            ' A load type not in the list leaves lContext at 0.
            Case "LOAD.HTM"

                If (strLoad = "LEADSCREW") Then

                    lContext = 12

                ElseIf (strLoad = "RACKPINION") Then

                    lContext = 13

                ElseIf (strLoad = "CONVEYOR") Then

                    lContext = 14

                ElseIf (strLoad = "FEEDROLL") Then

                    lContext = 15

                ElseIf (strLoad = "CYLINDER") Then

                    lContext = 16

                ElseIf (strLoad = "ROTARYTABLE") Then

                    lContext = 20

                ElseIf (strLoad = "CHAINSPROCKET") Then

                    lContext = 17

                End If

            Case "RESULTS.HTM"
                lContext = 18

            Case "QUICKSEARCH.HTM"
                lContext = 21

            Case "QSSOLUTIONLIST.HTM"
                lContext = 22

            Case "QSSOLUTIONDETAIL.HTM"
                lContext = 22

            ' bProdSetPresent, which doProjNew sets for the rotary indexer load, chooses between
            ' the two multi-axis contexts.
            Case "MULTIAXISPAGE.HTM"
                If (bProdSetPresent) Then
                    lContext = 23
                Else
                    lContext = 24
                End If

        End Select


        ' The help file is looked for in a Help folder under the executable's directory, joined
        ' with a backslash.
        strFileName = My.Application.Info.DirectoryPath & ("\Help\MotionSolution.chm")
        Res = LaunchHTMLHelp(strFileName, Me.Handle.ToInt32, lContext)

    End Sub

    ''' <summary>
    ''' Print only hands an empty string variable to WebBrowserBroker.AppInfo; nothing else is
    ''' printed here.
    ''' </summary>
    Public Sub doFilePrint()
        Dim strRet As String
        strRet = ""
        WebBrowserBroker.AppInfo(strRet)
    End Sub


    ''' <summary>
    ''' Older variant of doAxisNew. It saves the current page, resets the sizing store, names the
    ''' axis with GenerateAxisName, writes it to a temp .msz file and registers it in the multi-axis
    ''' XML. Unlike doAxisNew, it keeps strLoadFromURL even when empty, has no rotary handling,
    ''' leaves the power sizing XML alone, and leaves pFileName as the bare axis name.
    ''' </summary>
    Public Sub doFileNew(ByVal strMode As String, Optional ByRef strtmpAxisName As String = "", Optional ByRef bExitMode As Boolean = False)
        Dim strSystemPage As String
        Dim StartPosition As Short
        Dim EndPosition As Short
        Dim strToken As String
        Dim LenOfString As Short
        Dim strUpToSYSPG As String
        Dim strAfterSYSPG As String
        Dim strMechanicalStr As String
        Dim strCompleteString As String
        Dim arrAxisNames() As String
        Dim strTempFileName As String

        strMechanicalStr = ""
        strAfterSYSPG = ""

        WebBrowserBroker.SavePageData()

        strMechanicalStr = "CmpSizeMechanicalComponentParameters=" & "#!!#"

        strAfterSYSPG = SizingDataStore.GetSizingEntityValue("REDUCTIONPAGE") + SizingDataStore.GetSizingEntityValue("LOADPAGE") + SizingDataStore.GetSizingEntityValue("PROFILEPAGE")
        strSystemPage = "CmpSizeMechanicalComponentParameters="
        bFlagSaveMsgStatus = False
        ' The generated name serves as the application name and as the temp file name below. The
        ' project list is not yet updated, so GenerateAxisName sees only the existing axes.
        pFileName = GenerateAxisName()
        strApplicationName = pFileName
        strAppName = strApplicationName

        If (objSystemPage.ToString <> "") Then
            CType(objSystemPage, quavavia.velsavan.NordaZaTemplate).setAppName(strApplicationName)
        End If

        bProfileUnitGenerated = False
        bProfileUnitFromIniReqd = True
        System.Windows.Forms.Application.DoEvents()
        ' The store is cleared before GetCompleteString, so the pages below are filled with the
        ' reset values rather than the previous axis.
        SizingDataStore.ResetAllEntities()
        objProfilePage.setProfileDomainTypeTemplate("VELOCITYPROFILE")

        System.Windows.Forms.Application.DoEvents()
        Me.Text = strReleaseID & " - " & strApplicationName

        System.Windows.Forms.Application.DoEvents()

        strCompleteString = SizingDataStore.GetCompleteString()

        System.Windows.Forms.Application.DoEvents()
        Dim strClientURL_Parameter As String
        Dim bIsSavedStatusOn As Boolean

        bIsSavedStatusOn = False

        strClientURL_Parameter = strPreference

        If Not (bFlagSaveMsgStatus) Then
            ' Replaces the LOAD_TYPE value in the preference string. "LOAD_TYPE=1~" is 12
            ' characters, so the first slice ends on its "~" and the search for the closing "~"
            ' starts on the value. Example: LOAD_TYPE=1~CONVEYOR~0~... becomes LOAD_TYPE=1~, then
            ' strLoadFromURL, then ~0~....
            StartPosition = InStr(1, strClientURL_Parameter, "LOAD_TYPE", VB.CompareMethod.Text)
            EndPosition = InStr(StartPosition + 12, strClientURL_Parameter, "~", VB.CompareMethod.Text)
            strUpToSYSPG = Mid(strClientURL_Parameter, 1, StartPosition - 1 + 12)
            strAfterSYSPG = Mid(strClientURL_Parameter, EndPosition, Len(strClientURL_Parameter))
            strClientURL_Parameter = strUpToSYSPG & strLoadFromURL & strAfterSYSPG

            SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strClientURL_Parameter)
            bFlagIgnoreBrowser = False
        End If

        LeavingAppInfo = ""
        LeavingPreferences = ""
        bInsideApplication = True

        objReductionPage.setPageData(strCompleteString)
        objLoadPage.setPageData(strCompleteString)
        objProfilePage.setPageData(strCompleteString)

        If Not bExitMode Then
            SizingDataStore.CreateNewSizingEntity("UNITPAGE", GlobalUnitSelection)
            SizingDataStore.CreateNewSizingEntity("USERINFOPAGE", GlobalUserInfoSelection)
        End If

        bReadPrefFromINI = True
        ' The name ExitApp skips refreshing the browser with the new preferences and leaves
        ' strHtmlName as it was.
        If Not (strtmpAxisName = "ExitApp") Then
            WebBrowserHandle.Refresh2(strClientURL_Parameter)
            strHtmlName = "SYSTEM.HTM"
        End If

        ' GetTempPath ends with a separator, so an axis named Axis 2 is stored as Axis 2.msz
        ' directly in the user's temp folder.
        strTempFileName = System.IO.Path.GetTempPath & pFileName & ".msz"

        SizingDataStore.SaveToFile(strTempFileName)


        ' When axes are already listed, the new one is added or edited according to strMode.
        ' Otherwise a fresh multi-axis XML is created that holds just this name.
        If objProjectHandler.strAxisNamesArr.Count > 0 Then
            objProjectHandler.UpdateMultiAxisDetailXML(strMode, pFileName, strtmpAxisName)
        Else

            ReDim arrAxisNames(0)
            arrAxisNames(0) = pFileName
            objProjectHandler.CreateMultiAxisDetailXML(arrAxisNames)
        End If

        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiAxisPage.htm")
        strHtmlName = "MULTIAXISPAGE.HTM"

    End Sub


    ''' <summary>
    ''' Creates a new axis in the open project. It saves the current page, takes the next free Axis
    ''' n name, resets the store, and rewrites the preference string for the chosen load type. It
    ''' then fills the pages, saves the axis to a temp .msz file, registers it in the multi-axis and
    ''' power sizing XML, and returns to the multi-axis page. Afterwards pFileName holds the temp
    ''' file's full path, which doAxisSave and compareAxisFile use.
    ''' </summary>
    Public Sub doAxisNew(ByVal strMode As String, Optional ByRef strtmpAxisName As String = "", Optional ByRef bExitMode As Boolean = False)
        Dim strSystemPage As String
        Dim StartPosition As Short
        Dim EndPosition As Short
        Dim strToken As String
        Dim LenOfString As Short
        Dim strUpToSYSPG As String
        Dim strAfterSYSPG As String
        Dim strMechanicalStr As String
        Dim strCompleteString As String
        Dim arrAxisNames() As String
        Dim strT As String
        Dim strEndLoad As String
        Dim strTempFileName As String
        '   ROTARY INDEXER PRODUCT ADDED TO THE PRODUCTSET XML FILE AS APPLICATION_TYPE ROTARY INDEXER
        Dim strAppType As String

        strMechanicalStr = ""
        strAfterSYSPG = ""

        WebBrowserBroker.SavePageData()

        bFlagSaveMsgStatus = False
        pFileName = GenerateAxisName()
        If pFileName = "" Then Exit Sub

        strAppName = pFileName
        strApplicationName = pFileName

        If (objSystemPage.ToString <> "") Then
            CType(objSystemPage, quavavia.velsavan.NordaZaTemplate).setAppName(strApplicationName)
        End If

        bProfileUnitGenerated = False
        bProfileUnitFromIniReqd = True
        System.Windows.Forms.Application.DoEvents()
        SizingDataStore.ResetAllEntities()
        objProfilePage.setProfileDomainTypeTemplate("VELOCITYPROFILE")

        System.Windows.Forms.Application.DoEvents()

        System.Windows.Forms.Application.DoEvents()

        strCompleteString = SizingDataStore.GetCompleteString()

        System.Windows.Forms.Application.DoEvents()
        Dim strClientURL_Parameter As String
        Dim bIsSavedStatusOn As Boolean

        bIsSavedStatusOn = False

        strClientURL_Parameter = strPreference

        If Not (bFlagSaveMsgStatus) Then
            StartPosition = InStr(1, strClientURL_Parameter, "LOAD_TYPE", VB.CompareMethod.Text)
            EndPosition = InStr(StartPosition + 12, strClientURL_Parameter, "~", VB.CompareMethod.Text)
            strUpToSYSPG = Mid(strClientURL_Parameter, 1, StartPosition - 1 + 12)
            strAfterSYSPG = Mid(strClientURL_Parameter, EndPosition, Len(strClientURL_Parameter))
            ' An empty strLoadFromURL falls back to LEADSCREW; the slicing is the same as in
            ' doFileNew.
            If (strLoadFromURL.Equals("")) Then strClientURL_Parameter = strUpToSYSPG & "LEADSCREW" & strAfterSYSPG Else strClientURL_Parameter = strUpToSYSPG & strLoadFromURL & strAfterSYSPG

            ' For cylinder and rotary table loads, APPLICATION_TYPE is set to ROTARY.
            ' "APPLICATION_TYPE=1~" is 19 characters, so the kept prefix ends on its "~" and the
            ' value up to the next "~" is replaced. The search starts at StartPosition + 20, one
            ' character into the value.
            If (strLoadFromURL.Equals("CYLINDER") Or strLoadFromURL.Equals("ROTARYTABLE")) Then
                StartPosition = InStr(1, strClientURL_Parameter, "APPLICATION_TYPE", VB.CompareMethod.Text)
                EndPosition = InStr(StartPosition + 20, strClientURL_Parameter, "~", VB.CompareMethod.Text)
                strUpToSYSPG = Mid(strClientURL_Parameter, 1, StartPosition - 1 + 19)
                strAfterSYSPG = Mid(strClientURL_Parameter, EndPosition, Len(strClientURL_Parameter))
                strClientURL_Parameter = strUpToSYSPG & "ROTARY" & strAfterSYSPG
            End If
            ' The rotary indexer replaces the whole preference string with a fixed one: an
            ' indexing profile, a rotary application, no reducers, a servo motor, and fixed values
            ' for the other settings.
            If (strLoadFromURL.Equals("ROTARYINDEXER")) Then

                strClientURL_Parameter = "CmpSizeSelectorParameters=DATA0='quavavia.accessories.MSPreferences<>" _
                            & "VOLTAGE=1~-999~0~0~0~true<>" _
                            & "MOTOR_TYPE=1~SERVO~0~0~0~true<>" _
                            & "REDUCER1_TYPE=1~NONE~0~0~0~true<>" _
                            & "REDUCER2_TYPE=1~NONE~0~0~0~true<>" _
                            & "LOAD_TYPE=1~ROTARYINDEXER~0~0~0~true<>" _
                            & "PROFILE_TYPE=1~INDEXING~0~0~0~true<>" _
                            & "APPLICATION_TYPE=1~ROTARY~0~0~0~true<>" _
                            & "WITH_BRAKE=1~No~0~0~0~true<>" _
                            & "SHOW_IN_APPLICATION=1~HIDE~0~0~0~true<>" _
                        & "SELECTION_TYPE=1~DATABASE~0~0~0~true<>" _
                            & "MOTOR_FILTER=1~3~0~0~0~true<>" _
                            & "DRIVE_FILTER=1~2~0~0~0~true<>" _
                            & "SAFEMARG_RATIO=1~9999999999~0~0~0~true<>" _
                            & "SAFEMARG_PEAK_TORQUE=1~9999999999~0~0~0~true<>" _
                            & "SAFEMARG_CONT_TORQUE=1~9999999999~0~0~0~true<>" _
                            & "SAFEMARG_SPEED=1~9999999999~0~0~0~true<>" _
                            & "SAFEMARG_SHUNT=1~9999999999~0~0~0~true<>" _
                            & "APPLICATION_NAME=1~Untitled Application~0~0~0~true<>" _
                            & "REDUCER1_ENTRYTYPE=1~MODEL~0~0~0~true<>" _
                            & "REDUCER2_ENTRYTYPE=1~MODEL~0~0~0~true<>" _
                            & "RESULTS_VIEWMODE=1~~-111~0~0~true<>" _
                            & "MOTOR_PARTNO=1~~0~0~0~true<>" _
                            & "DRIVE_PARTNO=1~~0~0~0~true<>" _
                            & "CURRENT_SYSVOLTAGE=1~~0~0~0~true<>" _
                            & "RESULTS_SORTFIELD=1~~0~0~0~true<>" _
                            & "RESULTS_SORTORDER=1~~0~0~0~true<>'#$@#!!#"

            End If

            ' The preference string is stored as SYSTEMPAGE, so the axis file saved below carries
            ' the chosen load type.
            SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strClientURL_Parameter)
            bFlagIgnoreBrowser = False
        End If


        LeavingAppInfo = ""
        LeavingPreferences = ""
        bInsideApplication = True

        objReductionPage.setPageData(strCompleteString)
        objLoadPage.setPageData(strCompleteString)
        objProfilePage.setPageData(strCompleteString)

        ' In exit mode the unit and user info pages are not recreated from the global selections.
        If Not bExitMode Then
            SizingDataStore.CreateNewSizingEntity("UNITPAGE", GlobalUnitSelection)
            SizingDataStore.CreateNewSizingEntity("USERINFOPAGE", GlobalUserInfoSelection)
        End If

        bReadPrefFromINI = True
        If Not (strtmpAxisName = "ExitApp") Then
            WebBrowserHandle.Refresh2(strClientURL_Parameter)
            strHtmlName = "SYSTEM.HTM"
        End If


        strTempFileName = System.IO.Path.GetTempPath & pFileName & ".msz"


        SizingDataStore.SaveToFile(strTempFileName)

        ' The power sizing XML is updated right after the multi-axis XML with the same mode and
        ' names, so both lists follow the same axes.
        If objProjectHandler.strAxisNamesArr.Count > 0 Then
            objProjectHandler.UpdateMultiAxisDetailXML(strMode, pFileName, strtmpAxisName)
            objPowSizingHandler.UpdatePowerSizingXML(strMode, pFileName, strtmpAxisName)
        Else

            ReDim arrAxisNames(0)
            arrAxisNames(0) = pFileName
            objProjectHandler.CreateMultiAxisDetailXML(arrAxisNames)
            objPowSizingHandler.CreatePowerSizingXML(arrAxisNames)
        End If

        ' From here on, pFileName is the temp file path rather than the axis name.
        pFileName = strTempFileName
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiAxisPage.htm")
        strHtmlName = "MULTIAXISPAGE.HTM"
    End Sub
    ''' <summary>
    ''' Finds the lowest free number n for a name of the form Axis n. Names that are Axis, a space
    ''' and a number are collected and sorted. Counting starts at 1 and stops at the first gap or
    ''' after the last number. Examples: no such names, or 2 and 3, give Axis 1; 1, 2 and 4 give
    ''' Axis 3; 1, 2 and 3 give Axis 4.
    ''' </summary>
    Public Function GenerateAxisName() As String
        Dim strAxisName As String
        Dim iIndex As Integer
        Dim i, j, autoAxisNo As Integer
        Dim iCount As Long
        Dim iStartNum As Long
        Dim iEndNum As Long
        Dim iChkVal As Long
        Dim arrAxisNo As New ArrayList

        autoAxisNo = 1
        For i = 0 To objProjectHandler.strAxisNamesArr.Count - 1
            strAxisName = objProjectHandler.strAxisNamesArr.Item(i).ToString
            Dim strAxisNumber As String = strAxisName
            If (strAxisName.Length > 5) Then
                strAxisName = strAxisName.Substring(0, 5)
            End If
            If (strAxisName.Equals("Axis ")) Then
                Dim strAxisNo As String = strAxisNumber.Substring(5)
                ' Text that IsNumeric accepts but Convert.ToInt64 rejects, such as a decimal, is
                ' skipped by the empty Catch.
                Try
                    If IsNumeric(strAxisNo) Then
                        arrAxisNo.Add(Convert.ToInt64(strAxisNo))
                    End If
                Catch ex As Exception
                End Try
            End If
        Next
        arrAxisNo.Sort()
        ' The loop bound reaches arrAxisNo.Count, but the last real index always leaves through
        ' the Else branch, so Item is never read past the end.
        For j = 0 To arrAxisNo.Count
            If (objProjectHandler.strAxisNamesArr.Count < 1 Or arrAxisNo.Count < 1) Then Exit For
            iChkVal = arrAxisNo.Item(j)
            ' If the smallest number is not 1, Axis 1 is free and autoAxisNo stays 1.
            If (arrAxisNo.Item(0) <> 1) Then Exit For
            If (j < (arrAxisNo.Count - 1)) Then
                iEndNum = arrAxisNo.Item(j + 1)
                If ((iEndNum - iChkVal) <> 1) Then
                    autoAxisNo = autoAxisNo + 1
                    Exit For
                End If
                autoAxisNo = autoAxisNo + 1
            Else
                autoAxisNo = autoAxisNo + 1
                Exit For
            End If
        Next
        GenerateAxisName = "Axis " & autoAxisNo
    End Function

    ''' <summary>
    ''' Acts on the extension of pProjName: .mpj passes silently, .msz opens frmChkFileExtension,
    ''' and anything else gets a message.
    ''' </summary>
    Public Sub FileExtensionCheck()
        Dim strExtn As String
        Dim tmpCString As String

        tmpCString = ""

        tmpCString = VB.Left(CmdLine, InStrRev(CmdLine, "\"))  'this command was not working with FileTitle. ALthough Title display
        strExtn = VB.Right(pProjName, 4)

        If (strExtn = ".mpj") Then
        ElseIf (strExtn = ".msz") Then
            frmChkFileExtension.ShowDialog()
        Else
            Dim msgResult As MsgBoxResult = MsgBox("File can not be open using NordaZa", MsgBoxStyle.Exclamation, strReleaseID)
        End If


    End Sub

    ''' <summary>
    ''' Starts a new project. It marks the load as a product set or a sizing load, then offers to
    ''' save the open axis and then the project. When it goes ahead, it deletes the temp axis files,
    ''' clears both axis lists and creates Axis 1 through doAxisNew.
    ''' </summary>
    Public Sub doProjNew()
        Dim res As MsgBoxResult
        Dim tpath As String
        Dim lonFileLen As Integer
        Dim lonActualWritelen As Integer
        Dim arrAxisNames() As String
        Dim i As Integer

        bExitProj = False
        Dim bProjFileSaved As Boolean = False
        Dim bAxisSaved As Boolean = False
        If strLoadFromURL = "ROTARYINDEXER" Then
            bProdSetPresent = True
            CType(objSystemPage, quavavia.velsavan.NordaZaTemplate).setAppLoadType(quavavia.velsavan.NordaZaTemplate.PRODUCTSETLOAD)
        Else
            bProdSetPresent = False
            CType(objSystemPage, quavavia.velsavan.NordaZaTemplate).setAppLoadType(quavavia.velsavan.NordaZaTemplate.SIZINGLOAD)
        End If

        ' Only a page other than the multi-axis or home page has an open axis whose store can
        ' differ from its temp file.
        If Not (strHtmlName = "MULTIAXISPAGE.HTM" Or strHtmlName = "HOME.HTM") Then
            WebBrowserBroker.SavePageData()
            WebBrowserBroker.AddAppNameToPref()
            bCompareAxis = compareAxisFile()
            If Not bCompareAxis Then
                res = MsgBox("Do you want to save the changes ?" _
                    , MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton1, strReleaseID)
                ' Cancelling the save dialog inside doProjSave abandons the new project.
                If (res = MsgBoxResult.Yes) Then
                    If (doProjSave() = DialogResult.Cancel) Then Exit Sub
                    bAxisSaved = True
                ElseIf (res = MsgBoxResult.No) Then
                    ' No sets both flags, so the project-level question below is skipped. Yes sets
                    ' only bAxisSaved, so that question can still appear when the project check
                    ' finds a difference.
                    bProjFileSaved = True
                    bAxisSaved = True
                ElseIf (res = MsgBoxResult.Cancel) Then
                    Exit Sub
                End If
            End If
        End If

        ' The project counts as changed when the axis count differs from actualAxisNo or
        ' CompareProjFiles finds the files differ.
        If (objProjectHandler.actualAxisNo <> objProjectHandler.strAxisNamesArr.Count) Or (Not objProjectHandler.CompareProjFiles()) Then

            If Not bProjFileSaved Or Not bAxisSaved Then

                res = MsgBox("Do you want to save the changes ?" _
                    , MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton1, strReleaseID)
                If (res = MsgBoxResult.Yes) Then
                    If (doProjSave() = DialogResult.Cancel) Then Exit Sub
                ElseIf (res = MsgBoxResult.No) Then
                    GoTo proceedWithNew
                ElseIf (res = MsgBoxResult.Cancel) Then
                    Exit Sub
                Else
                End If


            End If
        End If

' Both lists are cleared before doAxisNew, so it takes the create branch and builds fresh XML
' holding only the new axis.
proceedWithNew:
        objProjectHandler.DeleteTempFiles()
        objProjectHandler.actualAxisNo = 0
        objProjectHandler.strAxisNamesArr.Clear()
        objPowSizingHandler.strAxisArrPS.Clear()
        pProjName = "Untitled Project"
        ' Clearing the save dialog's file name and setting Untitled Project make the next
        ' doProjSave ask for a file.
        CommonDialog1Save.FileName = ""
        strProjName = pProjName
        doAxisNew("Add")
        Me.Text = strReleaseID & " - " & pProjName
    End Sub

    ''' <summary>
    ''' Opens the project file in pProjName, or the one chosen in the open dialog when pProjName
    ''' is empty or "Untitled Project". Callers set pProjName to the file to open, so the current
    ''' project is not offered for saving here.
    ''' </summary>
    Public Sub doProjOpen()
        Dim dlgRes As DialogResult

        ' A pProjName that is already a real path skips the dialog, as openFileFromMenu relies on.
        If (pProjName = "" Or pProjName = "Untitled Project") Then
            CommonDialog1Open.Filter = "NordaZa Project Files (*.mpj)|*.mpj"
            CommonDialog1Open.FileName = ""
            dlgRes = CommonDialog1Open.ShowDialog()
            If (dlgRes = DialogResult.Cancel) Then
                Exit Sub
            End If
            pProjName = CommonDialog1Open.FileName
        End If

        ' handleProjectOpen finds the project name by ".mpj", the same test as
        ' FileExtensionCheck.
        If (VB.Right(pProjName, 4) <> ".mpj") Then
            MsgBox("File can not be open using NordaZa", MsgBoxStyle.Exclamation, strReleaseID)
            Exit Sub
        End If
        ' Both checks stop before any temp file is deleted, so a bad choice leaves the current
        ' project as it was.
        If Not File.Exists(pProjName) Then
            MsgBox("        File Not Found !        ", , strReleaseID)
            Exit Sub
        End If

        ' The temp axis files of the project being closed go first, while their names are
        ' still in strAxisNamesArr.
        objProjectHandler.DeleteTempFiles()
        objProjectHandler.handleProjectOpen(pProjName)

        ' CompareProjFiles finds the project again as FileSave plus strProjName plus ".mpj".
        writeINI("FileSave", "FileSave", VB.Left(pProjName, InStrRev(pProjName, Path.DirectorySeparatorChar)), "SystemSizing.ini")
        ' The opened project moves to the recent list, and the File menu is rebuilt from that
        ' list.
        Read_ini.AddMRUItem(pProjName)
        FillFileMenu()
        Me.Text = strReleaseID & " - " & strProjName
    End Sub

    ''' <summary>
    ''' Saves the open axis, if any, to its temp file and then the whole project to pProjName.
    ''' When pProjName is empty or "Untitled Project" the save dialog asks for the file, and
    ''' Cancel there returns DialogResult.Cancel with nothing written to a project file.
    ''' </summary>
    Public Function doProjSave() As DialogResult
        Dim dlgRes As DialogResult
        Dim iLen As Integer

        dlgRes = DialogResult.OK
        bCancelPressed = False

        ' On the multi-axis and home pages no axis is open, as in doProjNew.
        If Not (strHtmlName = "MULTIAXISPAGE.HTM" Or strHtmlName = "HOME.HTM") Then
            ' doAxisSave runs before SaveToProject, so the open axis is written before the project
            ' file.
            doAxisSave()
        End If

        If (pProjName = "" Or pProjName = "Untitled Project") Then
            With CommonDialog1Save
                .Filter = "NordaZa Project Files (*.mpj)|*.mpj"
                .DefaultExt = "mpj"
                .AddExtension = True
                .OverwritePrompt = True
                dlgRes = .ShowDialog()
            End With
            If (dlgRes = DialogResult.Cancel) Then
                bCancelPressed = True
                doProjSave = dlgRes
                Exit Function
            End If
            pProjName = CommonDialog1Save.FileName
            ' The extension is appended when the chosen name lacks it, so the project file always
            ' ends in .mpj for the checks in doProjOpen.
            If (VB.Right(pProjName, 4) <> ".mpj") Then
                pProjName = pProjName & ".mpj"
            End If
        End If

        objProjectHandler.SaveToProject(pProjName)

        ' The project name is taken from the file name the same way handleProjectOpen does.
        strProjName = VB.Left(pProjName, InStr(1, pProjName, ".mpj", CompareMethod.Binary) - 1)
        iLen = strProjName.Length
        strProjName = VB.Right(strProjName, iLen - strProjName.LastIndexOf(Path.DirectorySeparatorChar) - 1)

        ' The folder is stored with its trailing separator, C:\Work\ in the example above.
        writeINI("FileSave", "FileSave", VB.Left(pProjName, InStrRev(pProjName, Path.DirectorySeparatorChar)), "SystemSizing.ini")
        objProjectHandler.UpdateProjName()
        Read_ini.AddMRUItem(pProjName)
        FillFileMenu()
        Me.Text = strReleaseID & " - " & strProjName

        doProjSave = dlgRes
    End Function

    ''' <summary>
    ''' Loads the axis whose temp file is pFileName into the sizing store and every page.
    ''' strAxisName is used only in the displayed name, so callers must set pFileName first.
    ''' strPageType chooses the page to open; an empty or unknown value opens the system page.
    ''' </summary>
    Public Sub doAxisOpen(ByVal strAxisName As String, Optional ByRef strPageType As String = "")
        Dim strCompleteString As String
        bProfileUnitGenerated = False
        bProfileUnitFromIniReqd = False
        bReadPrefFromINI = False
        ' The inertia entries of the current load and reducers are removed before the new file is
        ' read. They are keyed by the component names the pages still hold, and a reducer set to
        ' NONE has none to remove.
        SizingDataStore.RemoveAllLoadInertiaEntities(objLoadPage.getComponentName(4))
        If (objReductionPage.getComponentName(1) <> "NONE") Then
            SizingDataStore.RemoveAllReducerInertiaEntities(objReductionPage.getComponentName(1), "REDUCER1")
        End If
        If (objReductionPage.getComponentName(2) <> "NONE") Then
            SizingDataStore.RemoveAllReducerInertiaEntities(objReductionPage.getComponentName(2), "REDUCER2")
        End If

        bInsideApplication = True

        SizingDataStore.ReadFromOldFile(pFileName)
        CType(objSystemPage, quavavia.velsavan.NordaZaTemplate).setAppName(strProjName & " - " & strAxisName)
        bProfileUnitGenerated = False
        bProfileUnitFromIniReqd = False
        strCompleteString = SizingDataStore.GetCompleteString()
        Application.DoEvents()
        objReductionPage.setPageData(strCompleteString)
        objLoadPage.setPageData(strCompleteString)
        objProfilePage.setPageData(strCompleteString)
        objSystemPage.setPageData(strCompleteString)
        objUnitPage.setPageData(strCompleteString)
        Application.DoEvents()

        Application.DoEvents()

        ' checked becomes 2 when the store holds the empty motor part number entry, and 1 when
        ' that exact entry is absent.
        If InStr(1, strCompleteString, "<>MOTOR_PARTNO=1~~0~0~0~true<>", VB.CompareMethod.Text) = 0 Then
            WebBrowserBroker.checked = "1"
        Else
            WebBrowserBroker.checked = "2"
        End If


        ' The broker is put in the leaving state before the browser navigates.
        WebBrowserBroker.bIgnoreURL = WebCDBroker.URL_HANDLE_STATE.STATE_URL_LEAVING
Select Case strPageType
            Case "LOAD"
                WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Load.htm")
            Case "REDUCER"
                WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Reduction.htm")
            Case "PROFILE"
                'sets the location of html to MultiSegmentMotion.HTM 
                WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiSegmentMotion.htm")
            Case Else
                WebBrowserHandle.Navigate2("\Presentation\SystemSizing\System.htm")

        End Select
        MenuFileName = ""

    End Sub

    ''' <summary>
    ''' Reads File0 to File3 from the FileList section into the four slots. The display name is the
    ''' text after the last backslash. A name over 50 characters is cut to its first 20 plus "...",
    ''' 23 in all. A path with no backslash is kept whole.
    ''' </summary>
    Private Sub ReadFromIni()
        Dim pNum As Short
        Dim strSection As String
        Dim strKey As String
        Dim buf As String
        Dim pos As Short

        pNum = 0
        Do
            strSection = "FileList"
            strKey = "File" & pNum
            buf = readINI(strSection, strKey, "SystemSizing.ini")

            FullFileName(pNum) = buf
            pos = InStrRev(buf, "\")
            FileName_Original(pNum) = Mid(buf, pos + 1, Len(buf))
            If (Len(FileName_Original(pNum)) > 50) Then
                FileName(pNum) = VB.Left(FileName_Original(pNum), 20) & "..."
            Else
                FileName(pNum) = FileName_Original(pNum)
            End If
            pNum = pNum + 1
        Loop While pNum <= 3
    End Sub

    ''' <summary>
    ''' Lists the recent projects of SystemSizingMRU.xml (at most three, newest first) on the File
    ''' menu. The text is the project name, cut to mruMaxLen; the Tag is the .mpj path that
    ''' openFileFromMenu opens. Items without an entry are hidden.
    ''' </summary>
    Public Sub FillFileMenu()
        Dim objXMLDoc As New MSXML2.DOMDocument30
        Dim objRoot As MSXML2.IXMLDOMElement
        Dim objMRU As MSXML2.IXMLDOMElement
        Dim objProjName As MSXML2.IXMLDOMElement
        Dim strText As String
        Dim n As Short

        ' All three items are cleared and hidden first, so missing entries, or an XML file that
        ' fails to load, leave nothing stale on the menu.
        For n = 0 To 2
            mnuFileList(n).Text = ""
            mnuFileList(n).Tag = ""
            mnuFileList(n).Visible = False
        Next n

        objXMLDoc.async = False
        objXMLDoc.validateOnParse = False
        If Not objXMLDoc.load(PRESENTATIONPATH & "\SystemSizing\JS\SystemSizingMRU.xml") Then
            Exit Sub
        End If
        objRoot = objXMLDoc.documentElement

        n = 0
        ' n counts only entries that have a ProjName child, so a node without one takes no menu
        ' slot. Only the first ProjName in each node is used.
        For Each objMRU In objRoot.childNodes
            If n > 2 Then Exit For
            For Each objProjName In objMRU.childNodes
                If objProjName.tagName = "ProjName" Then
                    strText = objProjName.text
                    If (Len(strText) > mruMaxLen) Then
                        strText = VB.Left(strText, mruMaxLen) & "..."
                    End If
                    mnuFileList(n).Text = strText
                    mnuFileList(n).Tag = (objProjName.getAttribute("Location")).ToString
                    mnuFileList(n).Visible = True
                    n = n + 1
                    Exit For
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' Moves pFileName to the top of the recent single-application list and writes slots 0 to 2
    ''' back as File0 to File2. A name already in slots 0 to 2 moves up, and the entries above it
    ''' shift down one. A new name pushes all down one, so old slot 2 lands in slot 3, which is not
    ''' written. Example: A, B, C with B opened gives B, A, C; with D opened it gives D, A, B.
    ''' </summary>
    Private Sub WriteIniForOpen()
        Dim Index As Short
        Dim n As Short
        Dim strSection As String
        Dim strKey As String
        Dim pos As Short
        Dim FilName As String
        Dim arrFileName(2) As String
        Dim arrFullFileName(2) As String
        pos = InStrRev(pFileName, "\")
        FilName = Mid(pFileName, pos + 1, Len(pFileName))
        If (Len(FilName) > 50) Then
            FilName = VB.Left(FilName, 20) & "..."
        End If

        Index = -1
        For n = 0 To 2
            ' Matching uses the shortened display name, so two long names with the same first 20
            ' characters are treated as one entry.
            If (FileName(n) = FilName) Then
                Index = n
                Exit For
            End If
        Next n

        For n = 0 To 2
            arrFileName(n) = FileName(n)
            arrFullFileName(n) = FullFileName(n)
        Next n

        If Index >= 0 Then
            If Index = 1 Then
                FileName(1) = arrFileName(0)
                FullFileName(1) = arrFullFileName(0)
            End If
            If Index = 2 Then
                FileName(1) = arrFileName(0)
                FullFileName(1) = arrFullFileName(0)
                FileName(2) = arrFileName(1)
                FullFileName(2) = arrFullFileName(1)
            End If
            If Index = 3 Then
                FileName(1) = arrFileName(0)
                FullFileName(1) = arrFullFileName(0)
                FileName(2) = arrFileName(1)
                FullFileName(2) = arrFullFileName(1)
                FileName(3) = arrFileName(2)
                FullFileName(3) = arrFullFileName(2)
            End If
            FileName(0) = FilName
            FullFileName(0) = pFileName
        Else

            For n = 0 To 2
                FileName(n + 1) = arrFileName(n)
                FullFileName(n + 1) = arrFullFileName(n)
            Next n

            FileName(0) = FilName
            FullFileName(0) = pFileName
        End If

        For n = 0 To 2
            strSection = "FileList"
            strKey = "File" & n
            writeINI(strSection, strKey, FullFileName(n), "SystemSizing.ini")
        Next n


    End Sub

    ''' <summary>
    ''' Old single-application open: reads the .msz named by MenuFileName, or the one chosen in
    ''' the open dialog, into the sizing store and shows its system page.
    ''' </summary>
    Public Sub doFileOpen()
        Dim pos As Short

        ' getFileList fills MenuFileName from a menu item's Tag; when it is empty, the dialog asks
        ' for a .msz file.
        If MenuFileName = "" Then
            CommonDialog1Open.Filter = "NordaZa Application Files (*.msz)|*.msz"
            CommonDialog1Open.FileName = ""
            If (CommonDialog1Open.ShowDialog() = DialogResult.Cancel) Then
                Exit Sub
            End If
            pFileName = CommonDialog1Open.FileName
        Else
            pFileName = MenuFileName
        End If

        ' On a read error ReadFromFile has already reported it and reset the names to
        ' "Untitled Application".
        SizingDataStore.ReadFromFile(pFileName)
        If bErrorOccured Then Exit Sub

        ' The application name is the file name with its extension, the text after the last
        ' backslash.
        pos = InStrRev(pFileName, "\")
        strApplicationName = Mid(pFileName, pos + 1, Len(pFileName))
        ' WriteIniForOpen reads pFileName, so it runs only after pFileName is set and the file has
        ' been read without error.
        WriteIniForOpen()
        Me.Text = strReleaseID & " - " & strApplicationName

        bInsideApplication = True
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\System.htm")
        strHtmlName = "SYSTEM.HTM"
    End Sub

    ''' <summary>
    ''' Old single-application save of the sizing store to pFileName. An untitled application
    ''' (pFileName empty or "Untitled Application") asks for the file in the save dialog first.
    ''' </summary>
    Public Sub doFileSave()
        Dim pos As Short
        Dim bNewFile As Boolean

        bCancelPressed = False
        WebBrowserBroker.SavePageData()

        If (pFileName = "" Or pFileName = "Untitled Application") Then
            With CommonDialog1Save
                .Filter = "NordaZa Application Files (*.msz)|*.msz"
                .DefaultExt = "msz"
                .AddExtension = True
                .OverwritePrompt = True
                If (.ShowDialog() = DialogResult.Cancel) Then
                    bCancelPressed = True
                    Exit Sub
                End If
            End With
            pFileName = CommonDialog1Save.FileName
            bNewFile = True
        End If

        pos = InStrRev(pFileName, "\")
        strApplicationName = Mid(pFileName, pos + 1, Len(pFileName))
        WebBrowserBroker.AddAppNameToPref()
        SizingDataStore.SaveToFile(pFileName)

        ' Inside a project pFileName is the open axis's temp file, which is neither a recent file
        ' nor the title.
        If bNewFile Then
            WriteIniForOpen()
            Me.Text = strReleaseID & " - " & strApplicationName
        End If
    End Sub


    ''' <summary>
    ''' Saves the open axis to its temp file at pFileName. Page data is taken from the browser, and
    ''' bCompareAxis records whether the store matched the file before this save. doPowerSizing then
    ''' stores the power sizing result as RESULTPAGE so it is written too. Finally the browser is
    ''' refreshed and sent back to the current page.
    ''' </summary>
    Public Sub doAxisSave()
        Dim n As Integer
        Dim strcompleteString As String

        bCancelPressed = False
        WebBrowserBroker.SavePageData()
        ' For a temp axis file, strApplicationName becomes the file name after the last backslash,
        ' such as Axis 2.msz.
        n = InStrRev(pFileName, "\")
        strApplicationName = Mid(pFileName, (n + 1), Len(pFileName))
        WebBrowserBroker.AddAppNameToPref()
        bCompareAxis = compareAxisFile()

        doPowerSizing()

        SizingDataStore.SaveToFile(pFileName)

        strcompleteString = SizingDataStore.GetCompleteString()

        System.Windows.Forms.Application.DoEvents()
        'Added 1/12/05
        System.Windows.Forms.Application.DoEvents()
        ' The browser is refreshed with the saved data. Except on the print page, it then
        ' navigates back to the page named in strHtmlName, using forward slashes.
        WebBrowserHandle.Refresh2(strcompleteString)
        WebBrowserBroker.bIgnoreURL = WebCDBroker.URL_HANDLE_STATE.STATE_URL_COMPLETE
        If strHtmlName <> "PRINTPAGE.HTM" Then
            WebBrowserHandle.Navigate2("/Presentation/SystemSizing/" & strHtmlName)
        End If

        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub MDIParent_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

    End Sub

    ''' <summary>
    ''' Closing runs doProjExit unless another copy is running or the database mismatched.
    ''' doProjExit may end the process itself. When the user cancels, it clears bCloseMS and raises
    ''' bUnloadFlag, which cancels this close. If bCloseMS is still True, the other forms are closed
    ''' and the process ends.
    ''' </summary>
    Private Sub MDIParent_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        If (Not PrevInstance() And Not bDatabaseMismatch) Then

            bCloseMS = True
            doProjExit()
            If bCloseMS Then
                frmPopup.Close()
                frmMain.Close()
                End
            End If
            If bUnloadFlag = True Then
                Cancel = True
                bUnloadFlag = False
            End If
        ElseIf (bDatabaseMismatch) Then
            frmPopup.Close()
            frmMain.Close()
            End
        End If
        eventArgs.Cancel = Cancel
    End Sub
    'UPGRADE_WARNING: MDI Form event Form.QueryUnload has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2BF5AE5A-B024-4BE7-A307-3DC3D9D8F5AF"'
    'UPGRADE_WARNING: Event MDIParent_Renamed.Unload has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2BF5AE5A-B024-4BE7-A307-3DC3D9D8F5AF"'

    Public Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reports whether the store equals the saved application file, named by strApplicationName, in
    ''' the FileSave folder. Each saved line loses its first 32 characters before the lines are
    ''' joined, so a 40-character line contributes its last 8. Any error, such as a missing file,
    ''' counts as equal, so callers ask nothing.
    ''' </summary>
    Public Function fileCompare() As Boolean

        Dim FileSaveFileName As String
        Dim strCurrentString As String
        Dim strSavedString As String
        Dim strAppendedString As String
        Dim ffile As Short
        Dim strFilePath As String
        On Error GoTo ErrorHandler
        Dim nBrowsers() As Integer

        strFilePath = "FileSave"
        strCurrentString = ""
        strSavedString = ""
        strCurrentString = SizingDataStore.GetCompleteStringForFile
        FileSaveFileName = readINI("FileSave", "FileSave", "SystemSizing.ini")
        ffile = FreeFile()

        ' doProjSave stores FileSave with a trailing separator, so the name is simply appended.
        FileOpen(ffile, FileSaveFileName & strApplicationName, OpenMode.Input)

        Do While Not EOF(ffile)  ' Loop until end of file.
            strAppendedString = LineInput(ffile) ' Read line into variable.
            strAppendedString = Mid(strAppendedString, 33, Len(strAppendedString))
            strSavedString = strSavedString & strAppendedString

        Loop

        ReDim nBrowsers(0)
        nBrowsers(0) = ffile
        ' FileClose takes an array of file numbers, so the single number is wrapped in one.
        FileClose(nBrowsers)
        If (strCurrentString = strSavedString) Then
            fileCompare = True
        Else
            fileCompare = False
        End If

        Exit Function
ErrorHandler:

        fileCompare = True


    End Function


    ''' <summary>
    ''' Same comparison as fileCompare, but against the open axis's temp file at pFileName. An error
    ''' again counts as unchanged, so no save question follows.
    ''' </summary>
    Public Function compareAxisFile() As Boolean

        Dim ffile As Short
        Dim strCurrentString As String
        Dim strSavedString As String
        Dim strAppendedString As String
        Dim strFilePath As String

        Dim nBrowsers() As Integer

        On Error GoTo ErrorHandler

        strSavedString = ""
        strAppendedString = ""
        strCurrentString = SizingDataStore.GetCompleteStringForFile
        strFilePath = System.IO.Path.GetTempPath
        ffile = FreeFile()

        FileOpen(ffile, pFileName, OpenMode.Input)

        Do While Not EOF(ffile)  ' Loop until end of file.

            strAppendedString = LineInput(ffile) ' Read line into variable.
            strAppendedString = Mid(strAppendedString, 33, Len(strAppendedString))
            strSavedString = strSavedString & strAppendedString

        Loop

        ReDim nBrowsers(0)
        nBrowsers(0) = ffile
        FileClose(nBrowsers)
        If (strCurrentString = strSavedString) Then
            compareAxisFile = True
        Else
            compareAxisFile = False
        End If

        Exit Function
ErrorHandler:

        compareAxisFile = True


    End Function

    ''' <summary>
    ''' Older menu path that opens an item's .msz file through doFileOpen. The menu handlers below
    ''' use openFileFromMenu and doProjOpen instead.
    ''' </summary>
    Public Sub getFileList(ByVal Index As Integer)
        bMenuOpen = False
        MenuFileName = mnuFileList(Index).Tag
        doFileOpen()
        MenuFileName = ""
    End Sub
    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        doFilePrint()
    End Sub
    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        doProjSave()
    End Sub
    ''' <summary>
    ''' Setting Untitled Project and clearing the file name make doProjSave show the save dialog
    ''' even for a named project.
    ''' </summary>
    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        CommonDialog1Save.FileName = ""
        pProjName = "Untitled Project"
        doProjSave()
    End Sub
    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        frmAbout.ShowDialog()
    End Sub
    Private Sub mnuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpIndex.Click
        doHelp()
    End Sub
    Public Sub mnuInertiaCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInertiaCalc.Click
        WebBrowserBroker.LaunchInertiaFromUtility()
        ' The menu item is disabled once the calculator is launched; nothing in this class enables
        ' it again.
        Me.mnuInertiaCalc.Enabled = False
    End Sub
    Private Sub mnuTest_Click1()
        LaunchPPS("F:\SA\Introducing Example Controls.pps")
    End Sub

    'UPGRADE_NOTE: ErrorCode was upgraded to ErrorCode_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'

    Public Sub LaunchPPS(ByRef strPPSPath As String)
        Dim ErrorCode_Renamed As String

        ErrorCode_Renamed = 0
        strPPTViewerPath = GetPPTViewerPath()

        If strPPTViewerPath = "" Then
            MsgBox("NordaZa could not find Microsoft PowerPoint Viewer 2003 on you computer." & vbNewLine _
            & "Please install PPT Viewer 2003 first and try again!", MsgBoxStyle.Information)
        Else
            ShellExecute(ErrorCode_Renamed, "Open", strPPSPath, "", "", 0)
        End If

    End Sub


    ''' <summary>
    ''' Counts processes named like this executable, plus runtime processes whose /proc command line
    ''' names it. This process is normally in that count, so a total above 1 means another copy.
    ''' Example: a lone copy counts 1 and gives False; a second copy started beside it counts 2 and
    ''' gives True.
    ''' </summary>
    Public Function PrevInstance() As Boolean
        Dim strAppExeName As String
        Dim strAppName As String

        strAppExeName = System.Diagnostics.Process.GetCurrentProcess.MainModule.ModuleName

        strAppName = System.IO.Path.GetFileNameWithoutExtension(strAppExeName)

        ' Any process whose executable name matches counts, whatever folder it runs from. Under
        ' Mono another instance shows as the runtime, with this executable on its command line.
        If System.Diagnostics.Process.GetProcessesByName(strAppName).Length + Array.FindAll(System.Diagnostics.Process.GetProcesses(), Function(p)
            ' A process that ends while the list is read is not another instance.
            Try
                Return p.ProcessName.StartsWith("mono") AndAlso IO.File.Exists("/proc/" & p.Id & "/cmdline") AndAlso IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(strAppExeName)
            Catch ex As Exception
                Return False
            End Try
        End Function).Length > 1 Then
            PrevInstance = True
            Exit Function
        End If
        PrevInstance = False

    End Function

    ''' <summary>
    ''' Toolbar buttons are told apart by item Name. New sets the load to LEADSCREW unless a rotary
    ''' indexer load is kept. Open sets Untitled Project so that doProjOpen shows its dialog.
    ''' </summary>
    Private Sub Toolbar1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Toolbar1.ItemClicked
        Dim strTool As String

        strTool = e.ClickedItem.Name

        Select Case strTool

            Case "toolNew"
                If Not strLoadFromURL = "ROTARYINDEXER" Then
                    strLoadFromURL = "LEADSCREW"
                End If

                doProjNew()
            Case "toolOpen"
                pProjName = "Untitled Project"
                doProjOpen()
            Case "toolSave"
                doProjSave()
            Case "toolHelp"
                doHelp()
            Case "toolPrint"
                doFilePrint()
        End Select
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        pProjName = "Untitled Project"
        doProjOpen()

    End Sub

    ''' <summary>
    ''' Same load default as the toolbar's New button.
    ''' </summary>
    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        If Not strLoadFromURL = "ROTARYINDEXER" Then strLoadFromURL = "LEADSCREW"
        doProjNew()
    End Sub

    ''' <summary>
    ''' Exit for the single-application mode. No question is asked on the home page, the splash page
    ''' or an empty page. An Untitled Application counts as changed when any page value differs from
    ''' its empty form; a named one, when fileCompare finds a difference. Yes saves through
    ''' doProjSave. A cancelled dialog or the Cancel answer raises bUnloadFlag to keep the window
    ''' open.
    ''' </summary>
    Public Sub doFileExit()
        WebBrowserBroker.SavePageData()
        WebBrowserBroker.AddAppNameToPref()


        Dim strLoad As String = SizingDataStore.GetSizingEntityValue("LOADPAGE")
        Dim strReducer As String = SizingDataStore.GetSizingEntityValue("REDUCTIONPAGE")
        Dim strProfile As String = SizingDataStore.GetSizingEntityValue("PROFILEPAGE")
        Dim strInfo As String = SizingDataStore.GetSizingEntityValue("USERINFOPAGE")

        On Error GoTo ErrHandler    'The handler has been set.
        Dim strMsg As String
        Dim lResult As MsgBoxResult
        Dim bExitDone As Boolean
        lResult = MsgBoxResult.No
        If (Not (strHtmlName = "") And strHtmlName <> "HOME.HTM" And strHtmlName <> "ANIM_SPLASH.HTM") Then
            If (strApplicationName = "Untitled Application") Then
                ' The empty forms are the bare reducer prefix, the load marker #!!#, and empty
                ' profile and user info strings.
                If (strReducer <> "CmpSizeMechanicalComponentParameters=" Or strLoad <> "#!!#" Or strProfile <> "" Or strInfo <> "") Then
                    lResult = MsgBox("Do you want to save the changes ?" _
                        , MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton1, strReleaseID)
                Else
                    lResult = MsgBoxResult.No
                End If
            Else
                If Not fileCompare() Then
                    lResult = MsgBox("Do you want to save the changes ?" _
                        , MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton1, strReleaseID)
                Else
                    lResult = MsgBoxResult.No
                End If
            End If

        End If
        If (lResult = MsgBoxResult.Yes) Then
            bInExit = True
            Dim res As DialogResult
            res = doProjSave()
            If (res = DialogResult.Cancel) Then
                bUnloadFlag = True
                Exit Sub
            Else
                bInsideApplication = False
                System.Windows.Forms.Application.DoEvents()
                ' bExitApp decides between ending the whole process and returning to the home page
                ' with the bare release title.
                If (bExitApp) Then
                    UnInitializeApplication()
                    frmPopup.Close()
                    frmMain.Close()
                    bExitDone = True
                    End
                Else
                    strApplicationName = ""
                    Me.Text = strReleaseID
                    WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Home.htm")
                End If
            End If
        ElseIf (lResult = MsgBoxResult.No) Then
            bInsideApplication = False
            System.Windows.Forms.Application.DoEvents()
            If (bExitApp) Then
                UnInitializeApplication()
                frmPopup.Close()
                frmMain.Close()
                bExitDone = True
                End
            Else
                strApplicationName = ""
                Me.Text = strReleaseID
                WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Home.htm")
            End If
        Else
            bInsideApplication = True
            bUnloadFlag = True
        End If
        bReadPrefFromINI = True
        Exit Sub
' Any error after the handler is set shows its text and ends the process, uninitialising first
' only when bExitApp is set.
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, strReleaseID & "- Error")

        Application.DoEvents()
        If bExitApp Then
            UnInitializeApplication()
            frmMain.Close()
        End If
        End
    End Sub

    ''' <summary>
    ''' Exit for the project mode. It ends at once when bExitProj is set, inside quick search, or
    ''' outside system sizing. Otherwise it offers to save the open axis, unless the multi-axis page
    ''' is showing, and then the project, skipping the second question once the first was answered.
    ''' Cancel raises bUnloadFlag and clears bCloseMS, which FormClosing reads to keep the window.
    ''' Going ahead deletes the temp axis files, clears the project names and shows the home page.
    ''' </summary>
    Public Sub doProjExit()

        Dim strMsg As String
        Dim lResult As MsgBoxResult
        Dim reqSaveCalled As Boolean = False
        Dim res As DialogResult
        If (bExitProj Or bInsideQuickSearch Or Not bInsideSystemSizing) Then
            UnInitializeApplication()
            frmPopup.Close()
            frmMain.Close()
            End
        End If

        If (strHtmlName = "MULTIAXISPAGE.HTM") Then
            'Do Nothing
        Else
            WebBrowserBroker.SavePageData()
            WebBrowserBroker.AddAppNameToPref()

            bCompareAxis = compareAxisFile()
            If Not bCompareAxis Then
                lResult = MsgBox("Do you want to save the changes ?" _
                    , MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton1, strReleaseID)
                If (lResult = MsgBoxResult.Yes) Then
                    res = doProjSave()
                    If (res = DialogResult.Cancel) Then
                        bUnloadFlag = True
                        bCloseMS = False
                        Exit Sub
                    End If
                    reqSaveCalled = True
                    bInsideApplication = False
                    System.Windows.Forms.Application.DoEvents()
                    If (bExitProj) Then
                        UnInitializeApplication()
                        frmPopup.Close()
                        frmMain.Close()
                        End
                    Else

                    End If
                ElseIf (lResult = MsgBoxResult.No) Then

                    reqSaveCalled = True
                    bInsideApplication = False
                    System.Windows.Forms.Application.DoEvents()
                    If (bExitProj) Then
                        UnInitializeApplication()
                        frmPopup.Close()
                        frmMain.Close()
                        End
                    Else

                    End If
                ElseIf (lResult = MsgBoxResult.Cancel) Then
                    bInsideApplication = True
                    bUnloadFlag = True
                    bCloseMS = False
                    Exit Sub
                End If
            End If
        End If

        ' Same project change test as in doProjNew: an axis count different from actualAxisNo, or
        ' CompareProjFiles reporting a difference.
        If (objProjectHandler.actualAxisNo <> objProjectHandler.strAxisNamesArr.Count) Or (Not objProjectHandler.CompareProjFiles()) Then
            If Not reqSaveCalled Then
                lResult = MsgBox("Do you want to save the changes ?" _
                    , MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton1, strReleaseID)
                If (lResult = MsgBoxResult.Yes) Then
                    res = doProjSave()
                    If (res = DialogResult.Cancel) Then
                        bUnloadFlag = True
                        bCloseMS = False
                        Exit Sub
                    End If
                    bInsideApplication = False
                    System.Windows.Forms.Application.DoEvents()
                    If (bExitProj) Then
                        UnInitializeApplication()
                        frmPopup.Close()
                        frmMain.Close()
                        End
                    End If
                ElseIf (lResult = MsgBoxResult.No) Then
                    bInsideApplication = False
                    System.Windows.Forms.Application.DoEvents()
                    If (bExitProj) Then
                        UnInitializeApplication()
                        frmPopup.Close()
                        frmMain.Close()
                        End
                    End If
                ElseIf (lResult = MsgBoxResult.Cancel) Then
                    bInsideApplication = True
                    bUnloadFlag = True
                    bCloseMS = False
                    Exit Sub
                Else
                End If
            End If
        End If

        bReadPrefFromINI = True
        bProdSetPresent = False
        'Added 5-4-05
        objProjectHandler.DeleteTempFiles()
        UnInitializeProject()
        strProjName = ""
        pFileName = ""
        pProjName = ""
        Me.Text = strReleaseID
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\Home.htm")

    End Sub

    ''' <summary>
    ''' Leaves an axis for the multi-axis page. It saves the axis, takes the axis name from
    ''' pFileName, and updates both XML lists in Edit mode. Example: a pFileName ending in Axis
    ''' 2.msz gives Axis 2.
    ''' </summary>
    Public Sub doAxisExit()
        Dim StartPosition As Integer
        Dim strAxisName As String
        bInExit = True
        'saving the current axis before exit
        doAxisSave()
        StartPosition = InStrRev(pFileName, Path.DirectorySeparatorChar)
        strAxisName = Mid(pFileName, StartPosition + 1, pFileName.Length)
        strAxisName = Replace(strAxisName, ".msz", "")
        objProjectHandler.UpdateMultiAxisDetailXML("Edit", strAxisName, "")
        objPowSizingHandler.UpdatePowerSizingXML("Edit", strAxisName, "")
        WebBrowserHandle.Navigate2("\Presentation\SystemSizing\MultiAxisPage.htm")
        strHtmlName = "MULTIAXISPAGE.HTM"
      
    End Sub

    ''' <summary>
    ''' Feeds the whole store to objPowerSizing and stores the string that objPowSizingHandler then
    ''' returns as RESULTPAGE. doAxisSave calls it just before writing the file.
    ''' </summary>
    Public Sub doPowerSizing()
        Dim strCompleteString As String
        Dim strPowString As String
        strCompleteString = SizingDataStore.GetCompleteString()
        objPowerSizing.setPageData(strCompleteString)
        strPowString = objPowSizingHandler.GetPowSizingString()
        SizingDataStore.SetSizingEntityValue("RESULTPAGE", strPowString)
    End Sub

    ''' <summary>
    ''' Each of the three recent-project items passes its index to openFileFromMenu.
    ''' </summary>
    Private Sub _mnuFileList_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mnuFileList_0.Click
        openFileFromMenu(0)
    End Sub

    Private Sub _mnuFileList_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mnuFileList_1.Click
        openFileFromMenu(1)
    End Sub

    Private Sub _mnuFileList_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mnuFileList_2.Click
        openFileFromMenu(2)
    End Sub

    ''' <summary>
    ''' Putting the item's Tag, a .mpj path, into pProjName makes doProjOpen skip its dialog.
    ''' MenuFileName is cleared again afterwards.
    ''' </summary>
    Private Sub openFileFromMenu(ByVal index As Integer)
        bMenuOpen = False
        MenuFileName = mnuFileList(index).Tag

        pProjName = MenuFileName

        doProjOpen()

        MenuFileName = ""
    End Sub
    Private Sub mnuUpdateDb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdateDb.Click
        objUpdateDBclass.Main()
    End Sub

    Private Sub MainMenu1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MainMenu1.ItemClicked
    End Sub
End Class
