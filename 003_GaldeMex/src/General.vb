' Shared application state and startup and shutdown helpers: handler singletons, the browser-page
' objects, status and mode flags, Win32 declarations and small file, registry and version
' utilities. InitializeApplication reads releaseVersion, which GetNordaZaSettings fills, so that
' call must come first; it then builds the page objects, the inertia field tables and the
' sizing-store entities. UnInitializeApplication and UnInitializeProject call uninitializePage on
' those page objects, so they need InitializeApplication to have run.
' ValidateDatabaseVers_EXEandINI returns one of the version codes that StringEquality names, and
' bDatabaseMismatch later chooses which home-page template SetPresentationHomePage copies.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32

Module General

    Public objMainStatus As New Label
    Public objSubStatus As New Label
    Public objUpdateDBclass As New UpdateDbclass
    Public objProjectHandler As New ProjectHandler
    Public objPowSizingHandler As New PowerSizingHandler
    Public objDBVar As New DBUpdateVar

    ''' <summary>
    ''' Upper bound 19 gives slots 0 to 19, matching the nineteen load entities that
    ''' InitializeApplication writes.
    ''' </summary>
    Public LoadInertiaFields(19) As String
    ''' <summary>
    ''' Upper bound 11 matches the eleven per-reducer entities; Red2InertiaFields is derived from
    ''' this table, not written by hand.
    ''' </summary>
    Public Red1InertiaFields(11) As String
    Public Red2InertiaFields(11) As String
    Public strReleaseID As String
    Public strApplicationName As String
    Public strProjectName As String
    Public GlobalDebugOn As Boolean
    Public GlobalUnitSelection As String
    Public GlobalUserInfoSelection As String
    Public bProfileUnitGenerated As Boolean
    Public bProfileUnitFromIniReqd As Boolean
    Public SizingEngineString As String

    Public Const MAX_PATH As Short = 260

    Public WebBrowserHandle As New BrowserWrapper
    Public WebBrowserBroker As New WebCDBroker
    Public SizingDataStore As New SizingStringStore

    ''' <summary>
    ''' MaxFiles is an upper bound, not a count, so these arrays have four slots, 0 to 3; the
    ''' constant may be declared below because module constants are visible throughout the module.
    ''' </summary>
    Public FileName(MaxFiles) As String
    Public FileName_Original(MaxFiles) As String
    Public strAppName As String
    Public strProjName As String
    Public pFileName As String
    Public pProjName As String
    Public currAxisName As String
    Public pFileName_Original As String
    Public Const MaxFiles As Short = 3
    Public bMenuOpen As Boolean
    Public bErrorOccured As Boolean
    Public bCompareAxis As Boolean
    Public bProdSetPresent As Boolean

    Public strHtmlName As String
    Public strLoad As String
    Public strReducer1 As String
    Public strReducer2 As String
    Public strPreference As String
    Public strQuickSearchPref As String
    Public strBeltPulley As String
    Public strSpurGear As String
    Public strChainSprocket As String
    Public strUserGearBox As String
    Public strVelledexGearBox As String

    Public objHomePage As QuavaVia.velsavan.HomePage
    Public objSystemPage As QuavaVia.velsavan.SystemPage
    Public objReductionPage As QuavaVia.velsavan.ReductionPage
    Public objLoadPage As QuavaVia.velsavan.LoadPage
    Public objProfilePage As QuavaVia.velsavan.ProfilePage
    Public objResultPage As QuavaVia.velsavan.ResultsPage
    Public objUnitPage As QuavaVia.velsavan.PreferencesUnitsPage
    Public objSelectionPage As QuavaVia.velsavan.SelectionPage
    Public objSafetyMarginPage As QuavaVia.velsavan.PreferencesAppPage
    Public objPrintPage As QuavaVia.velsavan.PrintPage
    Public objUserInfoPage As QuavaVia.velsavan.PreferencesUserInfoPage
    Public objPowerSizing As QuavaVia.velsavan.PowerSizing
    Public objExportToWord As QuavaVia.velsavan.ExportToWord


    Public objEIPage As QuavaVia.velsavan.ExportImportProfile

    Public objQuickSearch As QuavaVia.quicksearch.SearchPage
    Public objQSResultsPage As QuavaVia.quicksearch.QSResultsPage
    Public objQSPrintPage As QuavaVia.quicksearch.QSPrintPage
    Public objQSExportToWord As QuavaVia.quicksearch.QSExportToWord
    Public LeavingPreferences As String
    Public LeavingAppInfo As String

    ''' <summary>
    ''' uCommand values for HtmlHelp: LaunchHTMLHelp uses the first for a plain display and the
    ''' second when a context topic is given.
    ''' </summary>
    Public Const HH_DISPLAY_TOPIC As Short = &H0
    Public Const HH_HELP_CONTEXT As Short = &HF
    Public Const SM_CYMENU As Short = 15
    Public Const SM_CYSIZE As Short = 31

    Public PRESENTATIONPATH As String

    Public bCancelPressed As Boolean
    ''' <summary>
    ''' Shared by the window-enumeration callbacks: sName is the caption sought, EnumChildWinProc
    ''' sets bFound and hButton on a match, and EnumWinProc reads bFound to stop the outer
    ''' enumeration.
    ''' </summary>
    Private bFound As Boolean
    Private hButton As Integer
    Private sName As String

    Public CmdLine As String
    Public CmdLnLen As Short
    Public objFileSystem As Scripting.FileSystemObject

    ''' <summary>
    ''' Values that SYSTEM_INFO.dwProcessorType can report.
    ''' </summary>
    Public Const PROCESSOR_INTEL_386 As Short = 386
    Public Const PROCESSOR_INTEL_486 As Short = 486
    Public Const PROCESSOR_INTEL_PENTIUM As Short = 586
    Public Const PROCESSOR_MIPS_R4000 As Short = 4000
    Public Const PROCESSOR_ALPHA_21064 As Short = 21064

    Public bFlagIgnoreBrowser As Boolean
    Public bInsideSystemSizing As Boolean
    Public bInsideQuickSearch As Boolean
    Public bInsideProductCatalog As Boolean
    Public bInsideReferenceInfo As Boolean
    Public bShowInertiaCalc As Boolean
    Public bExitApp As Boolean
    Public bExitProj As Boolean
    Public bCloseMS As Boolean
    Public strMSZVersion As String
    Public bInsideApplication As Boolean
    Public bPrefApplied As Boolean
    Public nFileCounter As Short

    Public strLoadFromURL As String = ""

    ''' <summary>
    ''' Compared against FindFirstFile's return in FileExists.
    ''' </summary>
    Public Const INVALID_HANDLE_VALUE As Short = -1
    Public bReadPrefFromINI As Boolean

    Public strPPTViewerPath As String
    Public strInsType As String
    Public bFlagSaveMsgStatus As Boolean

    Public Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer

    Public Declare Function HtmlHelp Lib "Hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
    Private Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function EnumChildWindows Lib "user32" (ByVal hParent As Integer, ByVal lpEnumFunc As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' The caller must put the structure size into dwOSVersionInfoSize before the call, as
    ''' GetOSVersion does.
    ''' </summary>
    Public Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef LpVersionInformation As OSVERSIONINFO) As Integer
    ''' <summary>
    ''' Return codes of ValidateDatabaseVers_EXEandINI, which returns the literals 0, 1, 3, 4 and 6;
    ''' MAJ_VER_EQUAL and MIN_VER_EQUAL are not among them.
    ''' </summary>
    Public Const MAJ_VER_HIGHER As Short = 0, MAJ_VER_LOWER As Short = 1, MAJ_VER_EQUAL As Short = 2, MIN_VER_HIGHER As Short = 3
    Public Const MIN_VER_LOWER As Short = 4, MIN_VER_EQUAL As Short = 5, ALL_VER_EQUAL As Short = 6

    ''' <summary>
    ''' The cases of HandleDatabaseVersionCheck for the codes above. "EXE" is the INI's DBVersion,
    ''' "DB" the version table. DBLessThanEXE and DBGreaterThanEXE disable sizing under the
    ''' "major version mismatch" prompt, so they are the major codes, each where its message says
    ''' the database is higher or lower. The minor codes only warn, and both of their branches
    ''' act alike.
    ''' </summary>
    Public Enum StringEquality As Short
        EXEequalsToDB = ALL_VER_EQUAL
        DBLessThanEXE = MAJ_VER_LOWER
        DBGreaterThanEXE = MAJ_VER_HIGHER
        ''' <summary>
        ''' Value 3 is returned when the majors match and the INI's minor number exceeds the
        ''' database's; value 4, on the next line, when it is lower.
        ''' </summary>
        DBChangedMajor = MIN_VER_HIGHER
        DBChangedMinor = MIN_VER_LOWER
    End Enum

    ''' <summary>
    ''' Filled by GetNordaZaSettings from MSSetting.
    ''' </summary>
    Public exeVersion As String
    Public dbVersion As String
    Public releaseVersion As String
    Public releaseDate As String
    Public bestViewed As String
    Public showVerDialog As String

    ''' <summary>
    ''' Read by SetPresentationHomePage to choose the sizing-disabled or sizing-enabled home page,
    ''' so it must be set before that call.
    ''' </summary>
    Public bDatabaseMismatch As Boolean

    ''' <summary>
    ''' The fixed 128-element array keeps the layout GetVersionExA fills; GetOSVersion puts Len(os)
    ''' into the size field before calling.
    ''' </summary>
    Public Structure OSVERSIONINFO
        Public dwOSVersionInfoSize As Integer
        Public dwMajorVersion As Integer
        Public dwMinorVersion As Integer
        Public dwBuildNumber As Integer
        Public dwPlatformId As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128), VBFixedString(128)> Public szCSDVersion() As Char 'Maintenance string for PSS usage
    End Structure

    Public Declare Sub GetSystemInfo Lib "kernel32" (ByRef lpSystemInfo As SYSTEM_INFO)

    Public Structure FILETIME
        Public dwLowDateTime As Integer
        Public dwHighDateTime As Integer
    End Structure


    Public Structure SYSTEM_INFO
        Public dwOemID As Integer
        Public dwPageSize As Integer
        Public lpMinimumApplicationAddress As Integer
        Public lpMaximumApplicationAddress As Integer
        Public dwActiveProcessorMask As Integer
        Public dwNumberOrfProcessors As Integer
        Public dwProcessorType As Integer
        Public dwAllocationGranularity As Integer
        Public dwReserved As Integer
    End Structure

    Public Declare Sub GlobalMemoryStatus Lib "kernel32" (ByRef lpBuffer As MEMORYSTATUS)
    Public Structure MEMORYSTATUS
        Public dwLength As Integer
        Public dwMemoryLoad As Integer
        Public dwTotalPhys As Integer
        Public dwAvailPhys As Integer
        Public dwTotalPageFile As Integer
        Public dwAvailPageFile As Integer
        Public dwTotalVirtual As Integer
        Public dwAvailVirtual As Integer
    End Structure

    Private Declare Function CopyFile Lib "kernel32" Alias "CopyFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal bFailIfExists As Integer) As Integer
    Private Declare Function FindFirstFile Lib "kernel32" Alias "FindFirstFileA" (ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As Integer
    Private Declare Function FindClose Lib "kernel32" (ByVal hFindFile As Integer) As Integer

    ''' <summary>
    ''' cFileName (MAX_PATH, 260) and cAlternate (14) are fixed-length so the structure matches what
    ''' FindFirstFileA writes; FileExists only needs the returned handle, not these fields.
    ''' </summary>
    Public Structure WIN32_FIND_DATA
        Public dwFileAttributes As Integer
        Public ftCreationTime As FILETIME
        Public ftLastAccessTime As FILETIME
        Public ftLastWriteTime As FILETIME
        Public nFileSizeHigh As Integer
        Public nFileSizeLow As Integer
        Public dwReserved0 As Integer
        Public dwReserved1 As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=MAX_PATH), VBFixedString(MAX_PATH)> Public cFileName() As Char
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=14), VBFixedString(14)> Public cAlternate() As Char
    End Structure

    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Structure IMG_DIM
        Public n_height As Integer
        Public n_width As Integer
    End Structure

    Public Declare Function EmptyClipboard Lib "user32" () As Integer
    Public Declare Function OpenClipboard Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function CloseClipboard Lib "user32" () As Integer

    ''' <summary>
    ''' Runs once at start, after the version check. It creates the page objects and the sizing
    ''' store's page entities, and sets the default preferences that a new axis starts from.
    ''' </summary>
    Public Sub InitializeApplication()
        Dim iCount As Short

        ' GetNordaZaSettings has already run in the version check.
        strReleaseID = "NordaZa Version " & releaseVersion
        ' The window title shows strReleaseID, the prefix joined to releaseVersion, so it is blank
        ' after the prefix if GetNordaZaSettings has not run.
        MDIParent_Renamed.Text = strReleaseID
        GlobalDebugOn = False
        ' The inertia calculator is offered until a popup opens (frmPopup clears this, and sets it
        ' back when it closes).
        bShowInertiaCalc = True
        ' These start empty on each startup rather than keeping values from an earlier run.
        strInsType = ""
        strProjectName = ""
        SizingEngineString = ""

        ' The same INI values that the preference pages write back when used outside an
        ' application.
        GlobalUnitSelection = Read_ini.readINI("Units", "Unit", "SystemSizing.ini")
        GlobalUserInfoSelection = Read_ini.readINI("UserInfo", "UserInfo", "SystemSizing.ini")

        ' The default system page. The values are MSPreferences' defaults, in the order that
        ' the splicing code relies on. The 9999999999 safety margins are the placeholders that
        ' GetSelectionStringfromINI replaces with the INI's SafetyMargin.
        strPreference = "CmpSizeSelectorParameters=DATA0='quavavia.accessories.MSPreferences<>" _
                    & "VOLTAGE=1~-999~0~0~0~true<>" _
                    & "MOTOR_TYPE=1~SERVO~0~0~0~true<>" _
                    & "REDUCER1_TYPE=1~NONE~0~0~0~true<>" _
                    & "REDUCER2_TYPE=1~NONE~0~0~0~true<>" _
                    & "LOAD_TYPE=1~LEADSCREW~0~0~0~true<>" _
                    & "PROFILE_TYPE=1~INDEXING~0~0~0~true<>" _
                    & "APPLICATION_TYPE=1~LINEAR~0~0~0~true<>" _
                    & "WITH_BRAKE=1~No~0~0~0~true<>" _
                    & "SHOW_IN_APPLICATION=1~HIDE~0~0~0~true<>" _
                    & "SELECTION_TYPE=1~DATABASE~0~0~0~true<>" _
                    & "MOTOR_FILTER=1~1~0~0~0~true<>" _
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

        ' Inertia calculator entities of the loads and of each reducer position, by their
        ' unpadded names. They fill the slots from 1; slot 0 stays empty.
        LoadInertiaFields(1) = "INERTIA_LEADSCREW"
        ' Slots group by load type, each group ending in its coupling: 1–2 leadscrew, 3–5
        ' feedroll, 6–9 conveyor, 10–13 chain sprocket, 14–15 rack and pinion, 16–19 rotary load
        ' and rotary table.
        LoadInertiaFields(2) = "INERTIA_LEADSCREW_COUPLING"
        LoadInertiaFields(3) = "INERTIA_FEEDROLL_DRIVER"
        LoadInertiaFields(4) = "INERTIA_FEEDROLL_DRIVEN"
        LoadInertiaFields(5) = "INERTIA_FEEDROLL_COUPLING"
        LoadInertiaFields(6) = "INERTIA_CONVEYOR_DRIVER_PULLEY"
        LoadInertiaFields(7) = "INERTIA_CONVEYOR_DRIVEN_PULLEY"
        LoadInertiaFields(8) = "INERTIA_CONVEYOR_IDLER"
        LoadInertiaFields(9) = "INERTIA_CONVEYOR_COUPLING"
        LoadInertiaFields(10) = "INERTIA_CHAINSPROCKET_DRIVER"
        LoadInertiaFields(11) = "INERTIA_CHAINSPROCKET_DRIVEN"
        LoadInertiaFields(12) = "INERTIA_CHAINSPROCKET_IDLER"
        LoadInertiaFields(13) = "INERTIA_CHAINSPROCKET_COUPLING"
        LoadInertiaFields(14) = "INERTIA_RACKPINION"
        LoadInertiaFields(15) = "INERTIA_RACKPINION_COUPLING"
        LoadInertiaFields(16) = "INERTIA_ROTARYLOAD"
        LoadInertiaFields(17) = "INERTIA_ROTARY_COUPLING"
        LoadInertiaFields(18) = "INERTIA_ROTARY_TABLE"
        LoadInertiaFields(19) = "INERTIA_ROTARY_TABLE_COUPLING"

        ' Belt, spur and chain each have driver, driven and coupling in slots 1–3, 4–6 and 7–9;
        ' the gearbox has gear and coupling in 10–11.
        Red1InertiaFields(1) = "INERTIA_REDUCER_1_BELT_DRIVER"
        Red1InertiaFields(2) = "INERTIA_REDUCER_1_BELT_DRIVEN"
        Red1InertiaFields(3) = "INERTIA_REDUCER_1_BELT_COUPLING"
        Red1InertiaFields(4) = "INERTIA_REDUCER_1_SPUR_DRIVER"
        Red1InertiaFields(5) = "INERTIA_REDUCER_1_SPUR_DRIVEN"
        Red1InertiaFields(6) = "INERTIA_REDUCER_1_SPUR_COUPLING"
        Red1InertiaFields(7) = "INERTIA_REDUCER_1_CHAIN_DRIVER"
        Red1InertiaFields(8) = "INERTIA_REDUCER_1_CHAIN_DRIVEN"
        Red1InertiaFields(9) = "INERTIA_REDUCER_1_CHAIN_COUPLING"
        Red1InertiaFields(10) = "INERTIA_REDUCER_1_GEAR"
        Red1InertiaFields(11) = "INERTIA_REDUCER_1_GEAR_COUPLING"
        ' Reducer 2 has the same fields under its own number.
        For iCount = 1 To 11
            ' For example, slot 1 "INERTIA_REDUCER_1_BELT_DRIVER" becomes
            ' "INERTIA_REDUCER_2_BELT_DRIVER"; the loop starts at 1, so slot 0 of this table stays
            ' empty as well.
            Red2InertiaFields(iCount) = Replace(Red1InertiaFields(iCount), "_REDUCER_1_", "_REDUCER_2_")
        Next iCount

        ' New instances replace any earlier ones; the initializePage calls below need them to
        ' exist.
        objHomePage = New QuavaVia.velsavan.HomePage
        objSystemPage = New QuavaVia.velsavan.SystemPage
        objReductionPage = New QuavaVia.velsavan.ReductionPage
        objLoadPage = New QuavaVia.velsavan.LoadPage
        objProfilePage = New QuavaVia.velsavan.ProfilePage
        objResultPage = New QuavaVia.velsavan.ResultsPage
        objUnitPage = New QuavaVia.velsavan.PreferencesUnitsPage
        objSelectionPage = New QuavaVia.velsavan.SelectionPage
        objSafetyMarginPage = New QuavaVia.velsavan.PreferencesAppPage
        objPrintPage = New QuavaVia.velsavan.PrintPage
        objUserInfoPage = New QuavaVia.velsavan.PreferencesUserInfoPage
        objPowerSizing = New QuavaVia.velsavan.PowerSizing
        objExportToWord = New QuavaVia.velsavan.ExportToWord
        objEIPage = New QuavaVia.velsavan.ExportImportProfile
        objQuickSearch = New QuavaVia.quicksearch.SearchPage
        objQSResultsPage = New QuavaVia.quicksearch.QSResultsPage
        objQSPrintPage = New QuavaVia.quicksearch.QSPrintPage
        objQSExportToWord = New QuavaVia.quicksearch.QSExportToWord

        ' initializePage chooses each page's template; generateHTML needs it.
        objHomePage.initializePage()
        objSystemPage.initializePage()
        objReductionPage.initializePage()
        objLoadPage.initializePage()
        objProfilePage.initializePage()
        objResultPage.initializePage()
        objUnitPage.initializePage()
        objSelectionPage.initializePage()
        objSafetyMarginPage.initializePage()
        objPrintPage.initializePage()
        objUserInfoPage.initializePage()
        objPowerSizing.initializePage()
        objExportToWord.initializePage()
        objQuickSearch.initializePage()
        objQSResultsPage.initializePage()
        objQSPrintPage.initializePage()
        objQSExportToWord.initializePage()

        ' SetSizingEntityValue never adds an entity, so every page the broker stores or reads is
        ' created here. ResetAllEntities then gives each its empty default.
        SizingDataStore.CreateNewSizingEntity("SYSTEMPAGE", "")
        SizingDataStore.CreateNewSizingEntity("REDUCTIONPAGE", "")
        SizingDataStore.CreateNewSizingEntity("LOADPAGE", "")
        SizingDataStore.CreateNewSizingEntity("PROFILEPAGE", "")
        SizingDataStore.CreateNewSizingEntity("RESULTPAGE", "")
        SizingDataStore.CreateNewSizingEntity("UNITPAGE", "")
        SizingDataStore.CreateNewSizingEntity("USERINFOPAGE", "")
        SizingDataStore.CreateNewSizingEntity("QUICKSEARCHPAGE", "")
        SizingDataStore.ResetAllEntities()
        ' This must follow ResetAllEntities, since the reset gives every entity its empty default
        ' and would replace a value set earlier.
        SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strPreference)
        ' Read straight after the reset, so strQuickSearchPref starts as that entity's default
        ' value.
        strQuickSearchPref = SizingDataStore.GetSizingEntityValue("QUICKSEARCHPAGE")
    End Sub

    ''' <summary>
    ''' Releases the listed page objects at shutdown; each field is Nothing until
    ''' InitializeApplication has created it.
    ''' </summary>
    Public Sub UnInitializeApplication()

        General.objHomePage.uninitializePage()

        General.objProfilePage.uninitializePage()
        General.objReductionPage.uninitializePage()
        General.objLoadPage.uninitializePage()
        General.objSystemPage.uninitializePage()

        General.objUnitPage.uninitializePage()
        General.objSafetyMarginPage.uninitializePage()
        General.objResultPage.uninitializePage()
        General.objQSResultsPage.uninitializePage()
        General.objQuickSearch.uninitializePage()

        General.objPrintPage.uninitializePage()
        General.objExportToWord.uninitializePage()
        General.objQSExportToWord.uninitializePage()
    End Sub

    ''' <summary>
    ''' Releases only the pages that hold one project's data and clears the axis state, so the next
    ''' project starts with zero axes; the home, preference and quick-search pages stay initialized.
    ''' </summary>
    Public Sub UnInitializeProject()

        General.objProfilePage.uninitializePage()
        General.objReductionPage.uninitializePage()
        General.objLoadPage.uninitializePage()
        General.objSystemPage.uninitializePage()
        General.objResultPage.uninitializePage()

        General.objPrintPage.uninitializePage()
        General.objExportToWord.uninitializePage()
        General.objProjectHandler.actualAxisNo = 0
        General.objProjectHandler.strAxisNamesArr.Clear()
        General.objPowSizingHandler.strAxisArrPS.Clear()
    End Sub

    ''' <summary>
    ''' Dir checks that the help file exists; if it does not, HtmlHelp is not called and the
    ''' function returns its default, False. Otherwise the Integer result converts to Boolean, so
    ''' any nonzero value gives True. Topic 0 displays the file's default topic; any other value is
    ''' passed as a help context id.
    ''' </summary>
    Public Function LaunchHTMLHelp(ByRef HelpFile As String, Optional ByRef WindowHandle As Integer = 0, Optional ByRef Topic As Integer = 0) As Boolean
        Dim Result As Integer
        If Len(Dir(HelpFile, FileAttribute.Normal)) > 0 Then
            If (Topic = 0) Then
                Result = HtmlHelp(WindowHandle, HelpFile, HH_DISPLAY_TOPIC, 0)
            Else
                Result = HtmlHelp(WindowHandle, HelpFile, HH_HELP_CONTEXT, Topic)
            End If
            LaunchHTMLHelp = Result
        End If
    End Function

    ''' <summary>
    ''' Keeps everything before the last directory separator, without a trailing one: an executable
    ''' at D:\Apps\Tool.exe gives D:\Apps.
    ''' </summary>
    Public Function GetExePath() As String
        GetExePath = System.Windows.Forms.Application.ExecutablePath.Substring(0, System.Windows.Forms.Application.ExecutablePath.LastIndexOf(System.IO.Path.DirectorySeparatorChar))
    End Function

    ''' <summary>
    ''' Enumeration callback that ignores the window it receives: it returns 0, which stops the
    ''' enumeration, once EnumChildWinProc has set bFound, and 1 to go on otherwise.
    ''' </summary>
    Public Function EnumWinProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Integer
        If bFound Then
            EnumWinProc = 0
        Else
            EnumWinProc = 1
        End If
    End Function

    ''' <summary>
    ''' Compares each child window's text exactly with sName; on a match it records the handle in
    ''' hButton, sets bFound and returns 0 to stop enumerating.
    ''' </summary>
    Public Function EnumChildWinProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Integer
        Dim s As String

        s = GetWndText(hwnd)
        If s = sName Then
            EnumChildWinProc = 0
            bFound = True
            hButton = hwnd
        Else
            EnumChildWinProc = 1
        End If
    End Function

    ''' <summary>
    ''' The buffer holds 128 characters, so longer captions come back cut short. A window with no
    ''' text yields "No name", so a search for that caption also matches untitled windows.
    ''' </summary>
    Private Function GetWndText(ByRef hwnd As Integer) As String
        Dim ReturnLen As Integer
        Dim sTmp As String

        sTmp = Space(128)
        ReturnLen = GetWindowText(hwnd, sTmp, 128)
        If ReturnLen > 0 Then
            GetWndText = Left(sTmp, ReturnLen)
        Else
            GetWndText = "No name"
        End If
    End Function

    ''' <summary>
    ''' Stores the caption for EnumChildWinProc and returns hButton as it stands, which is the
    ''' handle from the most recent match, or 0 if none has occurred.
    ''' </summary>
    Public Function GetButtonHandle(ByVal sCaption As String) As Integer
        sName = sCaption
        GetButtonHandle = hButton
    End Function

    ''' <summary>
    ''' Encodes the version as major × 100 + minor, so 6.1 gives 601 and 5.1 gives 501; 0 means
    ''' GetVersionEx failed.
    ''' </summary>
    Public Function GetOSVersion() As Short
        Dim ReturnValue As Short
        Dim os As OSVERSIONINFO
        os.dwOSVersionInfoSize = Len(os)
        ReturnValue = GetVersionEx(os)
        If ReturnValue = 0 Then
            GetOSVersion = 0
        Else
            GetOSVersion = CShort(os.dwMajorVersion * 100 + os.dwMinorVersion)
        End If
    End Function

    ''' <summary>
    ''' FindFirstFile accepts wildcards, so a pattern that matches any file also gives True; the
    ''' search handle is closed before returning.
    ''' </summary>
    Public Function FileExists(ByVal sSource As String) As Boolean
        Dim RetVal As Boolean
        Dim FileHandle As Integer
        Dim wfd As WIN32_FIND_DATA
        FileHandle = FindFirstFile(sSource, wfd)
        RetVal = CBool(FileHandle <> INVALID_HANDLE_VALUE)
        FindClose(FileHandle)
        FileExists = RetVal
    End Function

    ''' <summary>
    ''' Returns the default value of the registry command key opened below, or "" when the key is
    ''' absent.
    ''' </summary>
    Public Function GetPPTViewerPath() As String
        Dim key As RegistryKey

        key = Registry.ClassesRoot.OpenSubKey("PowerPointViewer.Show.11\shell\Show\command")
        If key Is Nothing Then
            GetPPTViewerPath = ""
        Else
            GetPPTViewerPath = CStr(key.GetValue(""))
            key.Close()
        End If
    End Function

    ''' <summary>
    ''' Compares the INI's DBVersion with the first row of the version table and returns a
    ''' MAJ_/MIN_/ALL_ code. For example, INI "4.1.0" gives major 4 and minor Val("1.0") = 1;
    ''' against a database row of 4 and 3, the majors match and 1 &lt; 3, so the result is 4
    ''' (MIN_VER_LOWER).
    ''' </summary>
    Public Function ValidateDatabaseVers_EXEandINI() As Short

        Dim majorVersionExe As System.Double
        Dim majorVersionDB As System.Double
        Dim minorVersionExe As System.Double
        Dim minorVersionDB As System.Double

        Dim strMajorDB As String
        Dim strMinorDB As String
        Dim intPos As Object
        Dim strMajorExe As String
        Dim strMinorExe As String
        Dim strqy As String
        Dim iDBReader As System.Data.OleDb.OleDbDataReader
        Dim strFieldName As String
        Dim objDA As sellaro.dal.StdDataAccess

        strqy = "Select * from version"
        objDA = New sellaro.dal.StdDataAccess
        objDA.openConnection()
        iDBReader = objDA.getDataReader(strqy)
        ' Only the first row's MAJORVERSION and MINORVERSION are read; the connection is closed
        ' before the INI is consulted.
        iDBReader.Read()
        strMajorDB = iDBReader("MAJORVERSION")
        strMinorDB = iDBReader("MINORVERSION")
        objDA.closeConnection()
        strFieldName = Read_ini.readINI("VERSION", "DBVersion", "SystemSizing.ini")

        ' The split is at the first dot only, so everything after it, further dots included,
        ' becomes the minor part. A value with no dot gives intPos 0 and a negative length to Mid,
        ' which raises an error, so the INI value must contain a dot.
        intPos = InStr(1, strFieldName, ".", CompareMethod.Text)
        strMajorExe = Mid(strFieldName, 1, intPos - 1)
        strMinorExe = Mid(strFieldName, intPos + 1, Len(strFieldName))

        ' Val reads the leading number of each part, so "1.0" becomes 1 and text that does not
        ' start with a number becomes 0.
        majorVersionExe = Val(strMajorExe)
        majorVersionDB = Val(strMajorDB)
        minorVersionExe = Val(strMinorExe)
        minorVersionDB = Val(strMinorDB)

        If (majorVersionExe = majorVersionDB) Then

            If (minorVersionExe = minorVersionDB) Then
                ValidateDatabaseVers_EXEandINI = 6
            ElseIf minorVersionExe < minorVersionDB Then
                ValidateDatabaseVers_EXEandINI = 4
            Else
                ValidateDatabaseVers_EXEandINI = 3
            End If
        ElseIf (majorVersionExe < majorVersionDB) Then
            ValidateDatabaseVers_EXEandINI = 1
        Else
            ValidateDatabaseVers_EXEandINI = 0
        End If

    End Function

    ''' <summary>
    ''' Copies six settings from the MSSetting object into module fields; releaseVersion among them
    ''' is what InitializeApplication puts in the window title.
    ''' </summary>
    Public Sub GetNordaZaSettings()

        Dim ms As MSSetting = MSSetting.getMSSetting


        exeVersion = ms.exeVersion
        dbVersion = ms.dataBaseVersion
        releaseVersion = ms.releaseVersion
        releaseDate = ms.releaseDate
        bestViewed = ms.bestViewed
        showVerDialog = ms.showDialog


    End Sub

    Public Function CheckDBVersionFormatinINI() As Boolean

        Dim mintLooper As Short
        Dim mintPos As Object
        Dim m_strLeft As Object
        Dim strFieldName As String
        strFieldName = Read_ini.readINI("VERSION", "DBVersion", "SystemSizing.ini")

        ' Execution continues into the loop after this; "ERROR" has no dot, so the loop exits at 1
        ' and the result is False anyway.
        If strFieldName = "ERROR" Then
            CheckDBVersionFormatinINI = False
        End If

        For mintLooper = 1 To Len(strFieldName)

            mintPos = InStr(1, strFieldName, ".", CompareMethod.Text)

            If mintPos = 0 Then
                Exit For
            Else
                m_strLeft = Mid(strFieldName, 1, mintPos - 1)
                strFieldName = Mid(strFieldName, mintPos + 1, Len(strFieldName))
            End If

        Next mintLooper

        If mintLooper = 3 Then
            CheckDBVersionFormatinINI = True
        Else
            CheckDBVersionFormatinINI = False
        End If
    End Function

    ''' <summary>
    ''' Overwrites Home.htm in the presentation folder with one of two templates from its Temp_Home
    ''' subfolder, so the home page shown matches the current database state.
    ''' </summary>
    Public Sub SetPresentationHomePage()
        Dim strPresentationPath As String
        strPresentationPath = SystemProperties.getPresentationPath()
        If bDatabaseMismatch Then
            FileCopy(strPresentationPath & "\Temp_Home\home_sizingDisabled.htm", strPresentationPath & "\Home.htm")
        Else
            FileCopy(strPresentationPath & "\Temp_Home\home_sizingEnabled.htm", strPresentationPath & "\Home.htm")
        End If
    End Sub
End Module
