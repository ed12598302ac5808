Option Strict Off
Option Explicit On
Friend Class SizingStringStore
	
	Private Structure SizingEntity
        Dim strEntityName As String
        Dim strEntityValue As String
    End Structure
    
	'-----------------------------------------------------------------------------
	'Name:          Private, mstrStringArray
	'Description:   An array to store sizing page string Data
	'               when new load/machine page is selected
	'Access Scope:  Class
	'-----------------------------------------------------------------------------
	Private mstrStringArray() As SizingEntity
    
    '-----------------------------------------------------------------------------
	'Name:          Private, mintStringCount
	'Description:   Count of strings stored in mstrStringArray
	'Access Scope:  Class
	'-----------------------------------------------------------------------------
	Private mintStringCount As Short
    
    '-----------------------------------------------------------------------------
    'Name:          Private, GlobLoadAppType
    'Description:   Load Application type  
    '               (Rotary or Linear)
    'Access Scope:  Class
    '-----------------------------------------------------------------------------
    Private GlobLoadAppType As String
    '-----------------------------------------------------------------------------
    'Name:          Private, strSysAppType
    'Description:   Load Application type  
    '               (Canned System or Non Canned)
    'Access Scope:  Class
    '-----------------------------------------------------------------------------
    Private strSysAppType As String
    '-----------------------------------------------------------------------------
	'Name:          Sub, ResetAllEntities
	'Description:   Resets all entities which have valid prefix
	'Input:         None
	'Output:        None
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
	Public Sub ResetAllEntities()
		Dim iCount As Integer
		
		For iCount = 0 To mintStringCount - 2
			' Only values are blanked; names and order stay, so later lookups still find every
			' page.
			mstrStringArray(iCount).strEntityValue = ""
		Next iCount
		
		'-----------------------------------------------------------------------------
		'Reset the default strings for following pages
		'Load Page
		'Reduction Page
		'Quick Search Page
		'User Info Page
		'-----------------------------------------------------------------------------
		System.Windows.Forms.Application.DoEvents()
		System.Windows.Forms.Application.DoEvents()
		System.Windows.Forms.Application.DoEvents()
		System.Windows.Forms.Application.DoEvents()
		
		' These defaults take effect only for pages that already exist in the store, because
		' SetSizingEntityValue never adds an entity.
		SetSizingEntityValue("LOADPAGE", "#!!#")
		SetSizingEntityValue("REDUCTIONPAGE", "CmpSizeMechanicalComponentParameters=")
    SetSizingEntityValue("QUICKSEARCHPAGE", "CmpSizeSelectorParameters=DATA0='quavavia.quicksearch.SearchCriteria<>PEAK_TORQUE=2~10~0~1~10~true<>" & _
                    "PEAK_TORQUE_SPEED=2~10~0~1~4~true<>" & _
                    "CONT_TORQUE=2~10~0~1~10~true<>" & _
                    "CONT_TORQUE_SPEED=2~10~0~1~4~true<>" & _
                    "MAX_SPEED=2~10~0~1~4~true<>" & _
                    "ROTOR_INERTIA=2~10~0~2~11~true<>" & _
                    "AMP_FAMILY=1~2~0~0~0~true<>" & _
                    "VOLTAGE=1~-999~0~0~0~true<>" & _
                    "MOTOR_FAMILY=1~1~0~0~0~true<>" & _
                    "WITH_BRAKE=1~No~0~0~0~true<>" & _
                    "MOTOR_MODEL=1~-999~0~0~0~true<>" & _
                    "AMP_MODEL=1~-999~0~0~0~true<>" & _
                    "AMP_FAMILY_TEXT=1~MMC-SD Family of Servo Drives~0~0~0~true<>" & _
                    "VOLTAGE_TEXT=1~ALL~0~0~0~true<>" & _
                    "MOTOR_FAMILY_TEXT=1~AKM~0~0~0~true<>" & _
                    "MOTOR_MODEL_TEXT=1~ALL~0~0~0~true<>" & _
                    "AMP_MODEL_TEXT=1~ALL~0~0~0~true<>" & _
                    "CURRENT_MOTOR_MODEL=1~~0~0~0~true<>" & _
                    "CURRENT_AMP_MODEL=1~~0~0~0~true<>" & _
                    "CURRENT_SYSVOLTAGE=1~~0~0~0~true<>" & _
                    "RESULTS_VIEWMODE=1~~-111~0~0~true<>" & _
                    "RESULTS_SORTFIELD=1~~0~0~0~true<>" & _
                    "RESULTS_SORTORDER=1~~0~0~0~true<>" & _
                    "'#$@#!!#")
   SetSizingEntityValue("RESULTPAGE", "CmpSizeSelectorParameters=")
		' The unit and user info pages are restored from the current global selections rather than
		' left blank.
		SetSizingEntityValue("UNITPAGE", GlobalUnitSelection)
		SetSizingEntityValue("USERINFOPAGE", GlobalUserInfoSelection)
	End Sub
    
 
	'-----------------------------------------------------------------------------
	'Name:          Sub, SaveToFile
	'Description:   Saves the array mstrStringArray to disk
	'Input:         strFileName:    name of file in which to save value
	'Output:        None
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
	Public Sub SaveToFile(ByRef strFileName As String)
		Dim intFileNumber As Short
        Dim iCount1 As Integer
        Dim tmpStr As String

        On Error GoTo err_saveClick
        intFileNumber = FreeFile
		'''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		' Open the given file and save the string array to disk
        FileOpen(intFileNumber, strFileName, OpenMode.Output)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Save the version info first using readIni as function
        tmpStr = Read_ini.readINI("VERSION", "ver", "Systemsizing.ini")
        ' The VERSION line comes before any entity line. ReadFromOldFile recognises it by its
        ' "VERSION=" prefix.
        PrintLine(intFileNumber, "VERSION=" & tmpStr)
        For iCount1 = 0 To mintStringCount - 2

            Select Case True
                ' Quick search pages are left out of the saved file. This matches the skip list
                ' used when reading.
                Case UCase(Left(mstrStringArray(iCount1).strEntityName, Len("QUICKSEARCHPAGE"))) = "QUICKSEARCHPAGE", UCase(Left(mstrStringArray(iCount1).strEntityName, Len("QS_RESULTSPAGE"))) = "QS_RESULTSPAGE", UCase(Left(mstrStringArray(iCount1).strEntityName, Len("QS_PRINTPAGE"))) = "QS_PRINTPAGE"
                    'Don't Save the Search Criteria for QuickSearch Page for now. It causes problems while either migrating or reading the file back
                    'into the sizing datastore.

                Case Else
                    ' Each line is the padded 32-character name followed directly by the value.
                    ' ReadFromFile and ReadFromOldFile depend on this and split every line at
                    ' character 32.
                    PrintLine(intFileNumber, mstrStringArray(iCount1).strEntityName & mstrStringArray(iCount1).strEntityValue)
            End Select
        Next ' iCount
        FileClose(intFileNumber)
        FileClose(intFileNumber)
        ' Only the listed error numbers produce this message. The handler below reports any other
        ' error with its description.
        If Err.Number = 70 Or Err.Number = 76 Or Err.Number = 75 Or Err.Number = 3 Or Err.Number = 5 Then 'permission denied or "Path not found" or "Path Access Error"
            MsgBox(" NordaZa encountered an error in saving your file! " & vbCrLf & "Description: " & Err.Description, MsgBoxStyle.Exclamation, strReleaseID & " - Error")
        End If
        Exit Sub

        err_saveClick:
        FileClose(intFileNumber)
        If Err.Number = 70 Or Err.Number = 76 Or Err.Number = 75 Or Err.Number = 3 Or Err.Number = 5 Then 'permission denied or "Path not found" or "Path Access Error"
            MsgBox(" NordaZa encountered an error in saving your file! " & vbCrLf & "Description: " & Err.Description, MsgBoxStyle.Exclamation, strReleaseID & " - Error")
        Else
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, strReleaseID & " - Error")
        End If
    End Sub
	
	'-----------------------------------------------------------------------------
	'Name:          Sub, ReadFromFile
	'Description:   Read the contents of the file whose name is given
	'Input:         strFileName:    name of the file to read
	'Output:        None
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
    Public Sub ReadFromFile(ByRef strFileName As String)

        'Read the original file from which to read string datastore
        Dim intOriginalFileNum As Short
        Dim strLineRead As String
        Dim strEntityName As String
        Dim strEntityVal As String

        On Error GoTo error_openfile

        intOriginalFileNum = FreeFile

        FileOpen(intOriginalFileNum, strFileName, OpenMode.Input)
        ' The flag is cleared before reading. The error handler sets it again so the caller can
        ' tell that the load failed.
        bErrorOccured = False

        ' We read all the lines from the file into StringArrayObject

        Do While Not EOF(intOriginalFileNum)
            strLineRead = LineInput(intOriginalFileNum)
            ' Every line must be at least 32 characters long, or the Right call below raises and
            ' control jumps to error_openfile.
            strEntityName = Left(strLineRead, 32)
            strEntityVal = Right(strLineRead, Len(strLineRead) - 32)

            Select Case strEntityName
                ' These names are compared in their padded form. The safety margin and quick
                ' search pages are never loaded from a file, even when present.
                Case "SAFETYMARGINPAGE****************", "QUICKSEARCHPAGE*****************", "QS_RESULTSPAGE******************", "QS_PRINTPAGE********************"
                    ' Do not create any new entity
                Case Else
                    CreateNewSizingEntity(strEntityName, strEntityVal)
            End Select

        Loop

        FileClose(intOriginalFileNum)

        Exit Sub

        error_openfile:
        FileClose(intOriginalFileNum)
        'If an error occurs then create a new application.
        bErrorOccured = True
        ' On any error the design falls back to an untitled application and the open dialog file
        ' name is cleared.
        pFileName = "Untitled Application"
        MDIParent_Renamed.CommonDialog1Open.FileName = ""
        strApplicationName = "Untitled Application"
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, strReleaseID & " - Error")
    End Sub
	'-----------------------------------------------------------------------------
	'Name:          Sub, ReadFromOldFile
	'Description:   Read the contents of the file whose name is given
	'Input:         strFileName:    name of the file to read
	'Output:        None
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
    Public Sub ReadFromOldFile(ByRef strFileName As String)
        'Read the original file from which to read string datastore

        Dim strLineRead As String
        Dim strEntityName As String
        Dim strEntityVal As String

        Dim intOriginalFileNum As Short
        Dim strSeg1, strSeg2 As String
        Dim SafetyMarginVal, strSegOriginal, strSegtotal As String
        Dim strSeg3 As String
        Dim intPosition, intPosition1, intPosition2 As Short
        Dim strReplace As String
        Dim strValue As String

        On Error GoTo error_openfile

        intOriginalFileNum = FreeFile

        FileOpen(intOriginalFileNum, strFileName, OpenMode.Input)
        bErrorOccured = False

        ' We read all the lines from the file into StringArrayObject
        ' Feed these to CreatesizingEntity routine

        Do While Not EOF(intOriginalFileNum)
            strLineRead = LineInput(intOriginalFileNum)

            ' Only this reader treats a "VERSION=" line separately and keeps its text in
            ' strMSZVersion instead of storing it as an entity.
            If UCase(Left(strLineRead, Len("VERSION="))) = "VERSION=" Then
                'Store the version number of the msz file
                strMSZVersion = Right(Trim(strLineRead), Len(strLineRead) - Len("VERSION="))
            Else
                strEntityName = Left(strLineRead, 32)
                strEntityVal = Right(strLineRead, Len(strLineRead) - 32)
                'Since the maximum length for a line is limited to 255
                ' we need to read and store all the entities by line
                ' we will break at this place when we encounter the first
                ' entity which is none other then the SAFETY MARGIN PAGE
                ' entity!!

                ' Modify the value of the SYSTEMPAGE by inserting the value of
                ' SAFTEY MARGIN PAGE into it !!
                ' We should do this only when we are converting the SafetyMargins
                ' from the SYSTEMPAGE to SAFETYMARGINPAGE. We do we get the values
                ' from the SystemSizing.ini file.

                ' We do not carry the safety margin page forward!! Just ignore it !!
                Select Case strEntityName
                    Case "SAFETYMARGINPAGE****************"
                        ' Do not create a new entity in the file.
                    Case Else
                        CreateNewSizingEntity(strEntityName, strEntityVal)
                End Select
            End If
        Loop

        FileClose(intOriginalFileNum)

        ' This runs only after every line is loaded, so SYSTEMPAGE holds the value from the file.
        strSeg1 = SizingDataStore.GetSizingEntityValue("SYSTEMPAGE")
        SafetyMarginVal = ("SAFEMARG_PEAK_TORQUE=1~9999999999~0~0~0~true<>" & _
                          "SAFEMARG_CONT_TORQUE=1~9999999999~0~0~0~true<>" & _
                          "SAFEMARG_SPEED=1~9999999999~0~0~0~true<>" & _
                          "SAFEMARG_RATIO=1~9999999999~0~0~0~true<>" & _
                          "SAFEMARG_SHUNT=1~9999999999~0~0~0~true<>")
        'Need to insert the SAFTEY MARGIN PAGE entity right after the workload data.
        'First we look for the first occurance of "SAFEMARG_PEAK_TORQUE".
        'We keep everything before that.
        intPosition = InStr(1, strSeg1, "SAFEMARG_PEAK_TORQUE", CompareMethod.Text)
        intPosition1 = InStr(intPosition, strSeg1, "APPLICATION_NAME", CompareMethod.Text)
        strSegOriginal = Mid(strSeg1, 1, intPosition - 1)
        'Store everything after application name
        strSegtotal = Mid(strSeg1, intPosition1, Len(strSeg1))
        'Get the string between the first occurrence of the SAFETYMARGIN and the Application Name
        strSeg2 = Mid(strSeg1, intPosition, intPosition1 - intPosition)
        ' The ini values replace the block only when it exactly equals the all-placeholder
        ' default, including each trailing "<>". Any edited margin falls to the Else branch.
        If strSeg2 = SafetyMarginVal Then
            'Get them from the SystemSizing.ini file. Go and get the values
            strValue = Read_ini.readINI("SafetyMargin", "SafetyMargin", "SystemSizing.ini")
            ' The result keeps everything before SAFEMARG_PEAK_TORQUE and everything from
            ' APPLICATION_NAME on, with the ini value in between.
            strSeg1 = strSegOriginal & strValue & strSegtotal
            SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strSeg1)
        Else
            'Find the start of the Ratio and then move forward from there till you encounter the application name
            intPosition = InStr(1, strSeg1, "SAFEMARG_RATIO", CompareMethod.Text)
            intPosition1 = InStr(intPosition, strSeg1, "APPLICATION_NAME", CompareMethod.Text)
            'Get the string between the Ratio values and the Application name - stuff we need 
            strSeg2 = Mid(strSeg1, intPosition, intPosition1 - intPosition)
            'Get the entity value for Drive Filter value
            intPosition = InStr(1, strSeg1, "DRIVE_FILTER", CompareMethod.Text)
            'Drive Filter replaces the Ratio entity.
            intPosition2 = InStr(intPosition, strSeg1, "true<>", CompareMethod.Text)
            intPosition1 = InStr(intPosition2, strSeg1, "APPLICATION_NAME", CompareMethod.Text)
            'Replace the Drive Filter value with the Old Ratio Value
            strSeg3 = Mid(strSeg1, intPosition2 + Len("true<>"), intPosition1 - intPosition2 - Len("true<>"))
            ' Replace changes every occurrence of strSeg3 in the whole page, not only the one
            ' after DRIVE_FILTER. If strSeg3 is empty, Replace returns the page unchanged.
            strReplace = Replace(strSeg1, strSeg3, strSeg2, 1, -1, CompareMethod.Binary)
            SizingDataStore.SetSizingEntityValue("SYSTEMPAGE", strReplace)
        End If

        Exit Sub

        error_openfile:
        FileClose(intOriginalFileNum)
        'If an error occurs then create a new application.
        bErrorOccured = True
        pFileName = "Untitled Application"
        MDIParent_Renamed.CommonDialog1Open.FileName = ""
        strApplicationName = "Untitled Application"
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, strReleaseID & " - Error")

    End Sub
	'-----------------------------------------------------------------------------
	'Name:          Function, GetCompleteString
	'Description:   Returns entire mstrStringArray as a string
	'Input:         Nothing
	'Output:        Completer string datastore
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
    Public Function GetCompleteString() As String
        ' Inertia Data boxes are not updated in stringstore and are not passed
        ' to the ini file.

        Dim iCount As Integer

        GetCompleteString = ""
        For iCount = 0 To mintStringCount - 2
            Select Case True
                ' Inertia, quick search, result and print pages are left out of the combined
                ' string, so page data passed through setPageData never includes them.
                Case UCase(Left(mstrStringArray(iCount).strEntityName, 7)) = "INERTIA", UCase(Left(mstrStringArray(iCount).strEntityName, Len("QUICKSEARCHPAGE"))) = "QUICKSEARCHPAGE", UCase(Left(mstrStringArray(iCount).strEntityName, Len("RESULTPAGE"))) = "RESULTPAGE", UCase(Left(mstrStringArray(iCount).strEntityName, Len("QS_PRINTPAGE"))) = "QS_PRINTPAGE", UCase(Left(mstrStringArray(iCount).strEntityName, Len("QS_RESULTSPAGE"))) = "QS_RESULTSPAGE"
                    'Do nothing
                Case Else
                    GetCompleteString = GetCompleteString & mstrStringArray(iCount).strEntityValue
            End Select
        Next
    End Function
    '-----------------------------------------------------------------------------
    'Name:          Function, GetCompleteStringForFile
    'Description:   Returns entire mstrStringArray as a string
    '               with the quicksearch criteria not written to the file
    'Input:         Nothing
    'Output:        Complete string datastore
    'Access Scope:  Public
    '-----------------------------------------------------------------------------
    Public Function GetCompleteStringForFile() As String
        Dim iCount As Integer
        GetCompleteStringForFile = ""
        For iCount = 0 To mintStringCount - 2
            Select Case True
                Case UCase(Left(mstrStringArray(iCount).strEntityName, Len("QUICKSEARCHPAGE"))) = "QUICKSEARCHPAGE", UCase(Left(mstrStringArray(iCount).strEntityName, Len("QS_RESULTSPAGE"))) = "QS_RESULTSPAGE", UCase(Left(mstrStringArray(iCount).strEntityName, Len("QS_PRINTPAGE"))) = "QS_PRINTPAGE"
                    'Do nothing
                Case Else
                    GetCompleteStringForFile = GetCompleteStringForFile & mstrStringArray(iCount).strEntityValue
            End Select
        Next
    End Function
	'-----------------------------------------------------------------------------
	'Name:          Function, GetCompleteStringWithInertia
	'Description:   Returns entire mstrStringArray as a string
	'Input:         Nothing
	'Output:        Completer string datastore
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
	Public Function GetCompleteStringWithInertia() As String

        Dim iCount As Integer
        Dim MyPosInt As Short
        Dim MyPosString As String

        GetCompleteStringWithInertia = ""
        For iCount = 0 To mintStringCount - 2
            Select Case True
                Case UCase(Left(mstrStringArray(iCount).strEntityName, Len("QUICKSEARCHPAGE"))) = "QUICKSEARCHPAGE", UCase(Left(mstrStringArray(iCount).strEntityName, Len("QS_RESULTSPAGE"))) = "QS_RESULTSPAGE", UCase(Left(mstrStringArray(iCount).strEntityName, Len("QS_PRINTPAGE"))) = "QS_PRINTPAGE" ' Do not put QuickSearchData into file
                    'Because Quick Search data should not be passed to the file.
                Case UCase(Left(mstrStringArray(iCount).strEntityName, 7)) = "INERTIA"
                    'Inertia data should be in the file
                    'Get only the room for the  name of the field.
                    MyPosString = mstrStringArray(iCount).strEntityName
                    ' Padding begins at the first "*", so this keeps the unpadded name. For
                    ' "INERTIA_X" plus 23 "*", MyPosInt is 10 and the field name is "INERTIA_X".
                    MyPosInt = InStr(MyPosString, "*", CompareMethod.Binary)
                    If MyPosInt > 0 Then
                        MyPosString = Mid(MyPosString, 1, MyPosInt - 1)
                    Else
                        ' A name filling all 32 characters has no "*" and gives an empty field
                        ' name.
                        MyPosString = Mid(MyPosString, 1, 0)
                    End If
                    ' Inertia values are written with a field-name suffix so each one can be told
                    ' apart in the combined string.
                    GetCompleteStringWithInertia = GetCompleteStringWithInertia & mstrStringArray(iCount).strEntityValue & "< >IN_FIELD_NAME~1~" & MyPosString & "~1~1~1~true"
                Case Else
                    GetCompleteStringWithInertia = GetCompleteStringWithInertia & mstrStringArray(iCount).strEntityValue
            End Select
        Next

    End Function
	'-----------------------------------------------------------------------------
	'Name:          Sub, CreateNewSizingEntity
	'Description:   Creates a new sizingEntity added to the existing one
	'Input:         
	'Output:        None
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
    Public Sub CreateNewSizingEntity(ByRef inName As String, ByRef inVal As String)

        Dim iCount As Integer

        'Add the entity at the end of mstrStringArray
        inName = PadEntityName(inName)
        For iCount = 0 To mintStringCount - 2
            'We do not create duplicate entities. Just update the previous
            'one. This ensures that the strigofentityname is not
            'repeated more than once in the entire datastore. An existing
            ' inertia field keeps its value unless it is blank.
            If mstrStringArray(iCount).strEntityName = inName Then
                ' An inertia entity that already holds a value keeps it. A repeated name only
                ' fills it in while it is blank.
                If UCase(Left(mstrStringArray(iCount).strEntityName, 7)) = "INERTIA" Then
                    If mstrStringArray(iCount).strEntityValue = "" Then
                        mstrStringArray(iCount).strEntityValue = inVal
                    End If
                Else
                    mstrStringArray(iCount).strEntityValue = inVal
                End If
                Exit Sub
            End If
        Next iCount

        ' ReDim to mintStringCount leaves one spare slot past the last entry. On the first add,
        ' mintStringCount is 1, so the array gets indexes 0 and 1 and the entry goes into index 0.
        ' The count then becomes 2.
        ReDim Preserve mstrStringArray(mintStringCount)
        mstrStringArray(mintStringCount - 1).strEntityName = inName
        mstrStringArray(mintStringCount - 1).strEntityValue = inVal

        mintStringCount = mintStringCount + 1
    End Sub
	
	Private Sub Class_Initialize()
		' The count always runs one ahead of the number of stored entries. That is why every loop
		' in this class stops at mintStringCount - 2. With three entries stored, mintStringCount
		' is 4 and the loops cover indexes 0 to 2.
		mintStringCount = 1
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize()
	End Sub
	
	'-----------------------------------------------------------------------------
	'Name:          Sub, SetSizingEntityValue
	'Description:   Sets the entity whose name is inName with value inVal
	'Input:         inName  - name of the entity whose value is to be set
	'               inVal   - value
	'Output:        None
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
	Public Sub SetSizingEntityValue(ByRef inName As String, ByRef inVal As String)
		Dim iCount As Integer
		
		inName = PadEntityName(inName)
		For iCount = 0 To mintStringCount - 2
			' An unknown name is ignored. This method never creates an entity, so values set on a
			' name not yet added are lost.
			If mstrStringArray(iCount).strEntityName = inName Then
				mstrStringArray(iCount).strEntityValue = inVal
				Exit Sub
			End If
		Next iCount
	End Sub
	
	'-----------------------------------------------------------------------------
	'Name:          Function, GetSizingEntityValue
	'Description:   Reieves the sizing entity for a particular name
	'Input:         inName  - name of the entity whose value is to be retrieved
	'Output:        Value of the sizing entity
	'Access Scope:  Public
	'----------------------------------------------------------------------------
	Public Function GetSizingEntityValue(ByRef inName As String) As String
		Dim iCount As Integer
		inName = PadEntityName(inName)
		' If no entity matches, the function returns Nothing. VB string comparison treats Nothing
		' as equal to "", which is what ValidateSizingStore's empty checks depend on.
		For iCount = 0 To mintStringCount - 2
			If mstrStringArray(iCount).strEntityName = inName Then
				GetSizingEntityValue = mstrStringArray(iCount).strEntityValue
				Exit For
			End If
		Next iCount
	End Function
	
	'-----------------------------------------------------------------------------
	'Name:          Function, PadEntityName
	'Description:   Pads the name to 32 characters
	'Input:         Name
	'Output:        return value padded name
	'Access Scope:  Private to the class
	'-----------------------------------------------------------------------------
	Private Function PadEntityName(ByRef inName As String) As String
		Dim intLen As Integer
		intLen = Len(inName)
		If intLen < 32 Then
			' Names are matched only in this padded 32-character form. For example, "LOADPAGE" (8
			' characters) becomes "LOADPAGE" followed by 24 "*". Since inName is ByRef, a caller's
			' string variable is padded in place.
			inName = inName & New String("*", 32 - intLen)
		Else
			' Names longer than 32 characters are cut. Two names that share their first 32
			' characters therefore map to the same entity.
			inName = Left(inName, 32)
		End If
		PadEntityName = inName
	End Function
	
	'-----------------------------------------------------------------------------
	'Name:          Sub, ValidateSizingStore
	'Description:   Validates the datastore and updates certain parameters
	'Input:         None
	'Output:        None
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
    Public Sub ValidateSizingStore()
        Dim strComponent1, strComponent2, strAppParam As String
        Dim strSystemPage, strLoadPage, strLoadPageCatName As String
        Dim strReducer1Type, strReducer2Type, strReducerSelection As String
        Dim strReducerEntryType1 As String
        Dim strReducerEntryType2 As String
        Dim strLoadSelectPS As String

        strComponent1 = ""
        strComponent2 = ""
        strAppParam = ""

        '-----------------------------------------------------------------------------
        'Get the system page
        '-----------------------------------------------------------------------------
        strSystemPage = GetSizingEntityValue("SYSTEMPAGE")
        ' With no system page there is nothing to check against, and no page is refreshed.
        If strSystemPage = "" Then
            Exit Sub
        End If
        '-----------------------------------------------------------------------------
        'Get selected Reducer1Type
        '-----------------------------------------------------------------------------
        strReducer1Type = GetValidatePrefParam(strSystemPage, "REDUCER1_TYPE", "REDUCER2_TYPE")
        '-----------------------------------------------------------------------------
        'Get selected Reducer2Type
        '-----------------------------------------------------------------------------
        strReducer2Type = GetValidatePrefParam(strSystemPage, "REDUCER2_TYPE", "LOAD_TYPE")
        '-----------------------------------------------------------------------------
        'Get selected LoadType
        '-----------------------------------------------------------------------------
        strLoadSelectPS = GetValidatePrefParam(strSystemPage, "LOAD_TYPE", "PROFILE_TYPE")
        'Store the apptype to use in load routines
        strSysAppType = GetValidatePrefParam(strSystemPage, "APPLICATION_TYPE", "SHOW_IN_APPLICATION")

        strReducerEntryType1 = GetValidatePrefParam(strSystemPage, "REDUCER1_ENTRYTYPE", "REDUCER2_ENTRYTYPE")
        strReducerEntryType2 = GetValidatePrefParam(strSystemPage, "REDUCER2_ENTRYTYPE", "RESULTS_VIEWMODE")
        '-----------------------------------------------------------------------------
        'Get the reducer page and remove everything till the reducer data
        '-----------------------------------------------------------------------------
        strReducerSelection = GetSizingEntityValue("REDUCTIONPAGE")
        If strReducerSelection <> "" Then
            ' 37 is the length of "CmpSizeMechanicalComponentParameters=", so this keeps only the
            ' component data after that prefix. A page holding just the prefix becomes "".
            strReducerSelection = Mid(strReducerSelection, 38, Len(strReducerSelection) - 37)
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' In the Sizing Control Browser mode,
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If strReducer1Type = "NONE" And _
            strReducer2Type = "NONE" And _
            strReducerSelection = "" Then
        ElseIf (strReducer1Type <> "NONE" Or strReducer2Type <> "NONE") And _
            strReducerSelection = "" Then
            ' If the user selects in the System Page reducer1 = component1
            'reducer2 = component 2, intialize the
            'reduction page data.

            If strReducer1Type <> "NONE" Then
                strComponent1 = ""
            End If
            If strReducer2Type <> "NONE" Then
                strComponent2 = ""
            End If
            ' Both components are still "" here, so the reduction page is reset to the bare
            ' prefix.
            SetSizingEntityValue("REDUCTIONPAGE", "CmpSizeMechanicalComponentParameters=" & strComponent1 & strComponent2 & strAppParam)
            ' GetCompleteString is built after SetSizingEntityValue, so the page receives the
            ' updated reduction data.
            objReductionPage.setPageData(GetCompleteString)
        Else

            ' strcomponent1 for reducer1. This will loop 3 times, once for each
            ' component stored.
            Dim strTempComp As String
            Dim iRedTestVar As Integer
            Dim strReducerType As String
            Dim iLoop As Integer
            Dim myPos As Integer
            iRedTestVar = 1
            iLoop = 1
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Get the components from the design already stored in the datastore 
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Do While iLoop < 4
                myPos = InStr(iRedTestVar, strReducerSelection, "@", CompareMethod.Text)
                If myPos = 0 Then
                    Exit Do
                Else
                    strTempComp = Mid(strReducerSelection, iRedTestVar, myPos - iRedTestVar + 1)
                End If
                strReducerType = Left(strTempComp, 5)

                Select Case strReducerType
                    Case "COMP1"
                        strComponent1 = strTempComp
                    Case "COMP2"
                        strComponent2 = strTempComp
                End Select
                iRedTestVar = myPos + 1

                iLoop = iLoop + 1
            Loop

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' In the Canned System mode,
            ' Check the strcomponent against the system page and if not matching then remove
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Dim strReducerString As String

            If strReducer1Type <> "NONE" Then
                strReducerString = GetValidateReductionParam(strComponent1)
                ' A component is dropped only when its type differs from the system page and the
                ' entry type is not SIMPLE. A SIMPLE entry keeps its component even when the types
                ' differ.
                If strReducer1Type <> strReducerString And strReducerEntryType1 <> "SIMPLE" Then
                    strComponent1 = ""
                End If
            Else
                ' A reducer set to NONE on the system page always loses any stored component.
                strComponent1 = ""
            End If

            If strReducer2Type <> "NONE" Then

                strReducerString = GetValidateReductionParam(strComponent2)
                If strReducer2Type <> strReducerString And strReducerEntryType2 <> "SIMPLE" Then
                    strComponent2 = ""
                End If
            Else
                strComponent2 = ""
            End If

            SetSizingEntityValue("REDUCTIONPAGE", "CmpSizeMechanicalComponentParameters=" & strComponent1 & strComponent2 & strAppParam)
            objReductionPage.setPageData(GetCompleteString)
        End If
        '-----------------------------------------------------------------------------
        'Get selected LoadCatName
        '-----------------------------------------------------------------------------
        strLoadPage = GetSizingEntityValue("LOADPAGE")
        strLoadPageCatName = GetValidateLoadParam(strLoadPage)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' the case where the user chooses UserDefined Load Application  but 
        ' previous load page is having Load Application as rotary table 
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If (strLoadSelectPS = "USERDEFINED") And (strLoadPageCatName = "CYLINDER") Then
            strLoadPageCatName = "USERDEFINED"
        End If

        If strLoadPageCatName = "" Then
        Else
            ' On a mismatch, LOADPAGE is cleared to "" rather than to the "#!!#" default that
            ' ResetAllEntities uses.
            If strLoadSelectPS <> strLoadPageCatName Then
                SetSizingEntityValue("LOADPAGE", "")
                objLoadPage.setPageData(GetCompleteString)
            End If
        End If

        ' The profile page is refreshed every time, whether or not anything above changed.
        objProfilePage.setPageData(GetCompleteString)
    End Sub
	'-----------------------------------------------------------------------------
	'Name:          Function, GetValidatePrefParam
	'Description:   Returns the value of a system page parameter
	'Input:         strStart    - Starting string name 
	'               strEnd      - Ending string name
	'Output:        Value of the parameter
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
    Public Function GetValidatePrefParam(ByRef strSystemPage As String, ByRef strStart As String, ByRef strEnd As String) As String

        Dim intPosition As Integer
        Dim intPosition1 As Integer
        Dim strValidate As String
        intPosition = InStr(1, strSystemPage, strStart, CompareMethod.Text)
        ' strEnd must appear after strStart, and the field must hold two "~". The search ignores
        ' case because of CompareMethod.Text.
        intPosition1 = InStr(intPosition, strSystemPage, strEnd, CompareMethod.Text)
        ' The length stops two characters before strEnd, so the "<>" separator is dropped. The
        ' value is then the text between the first and second "~". For
        ' "REDUCER1_TYPE=1~SPURGEAR~0~0~0~true<>REDUCER2_TYPE", the result is "SPURGEAR".
        strValidate = Mid(strSystemPage, intPosition, intPosition1 - 2 - intPosition)
        intPosition = InStr(1, strValidate, "~", CompareMethod.Text)
        intPosition1 = InStr(intPosition + 1, strValidate, "~", CompareMethod.Text)
        strValidate = Mid(strValidate, intPosition + 1, intPosition1 - 1 - intPosition)
        GetValidatePrefParam = strValidate
    End Function
	'-----------------------------------------------------------------------------
	'Name:          Function, GetValidateReductionParam
	'Description:   Returns the reducer type of a stored component
	'Input:         strComponent    - component string
	'Output:        Reducer type
	'Access Scope:  Private to the class
	'-----------------------------------------------------------------------------
	
	Private Function GetValidateReductionParam(ByRef strComponent As String) As String
		Dim intPosition As Integer
		Dim strReducerString As String
        If strComponent = "" Then
            strReducerString = "NONE"
        Else
            ' The component must contain "<" after character 8. The class name runs from character
            ' 8 up to that "<". With "<" at 50, this takes characters 8 to 49.
            intPosition = InStr(1, strComponent, "<", CompareMethod.Text)
            strReducerString = Mid(strComponent, 8, intPosition - 8)
            Select Case strReducerString
                Case "quavavia.mechanicalcomponent.MSSpurGear"
                    strReducerString = "SPURGEAR"
                Case "quavavia.mechanicalcomponent.MSBeltPulley"
                    strReducerString = "BELTPULLEY"
                Case "quavavia.mechanicalcomponent.MSChainSprocket_Red"
                    strReducerString = "CHAINSPROCKET"
                Case "quavavia.mechanicalcomponent.MSUserDefinedGearBox"
                    strReducerString = "USERGEARBOX"
            End Select
        End If
        ' A class name that is not listed is returned as is, and a blank component returns "NONE".
        GetValidateReductionParam = strReducerString

    End Function
	'-----------------------------------------------------------------------------
	'Name:          Function, GetValidateLoadParam
	'Description:   Returns the load category of the load page
	'Input:         strLoadPage - load page string
	'Output:        Load category
	'Access Scope:  Private to the class
	'-----------------------------------------------------------------------------
	
	Private Function GetValidateLoadParam(ByRef strLoadPage As String) As String
		Dim intPosition As Integer
		Dim intPosition1 As Integer
		Dim strValidateLoad As String
		
		' "#!!#" is the default that ResetAllEntities writes, and it counts as no load chosen.
		If strLoadPage = "#!!#" Or strLoadPage = "" Then
			GetValidateLoadParam = ""
			Exit Function
		End If
		
		' Without a COMP4 marker, parsing starts at the first character of the page.
		intPosition = InStr(1, strLoadPage, "COMP4", CompareMethod.Text)
		If intPosition = 0 Then
			intPosition = 1
		End If
		
		intPosition1 = InStr(intPosition, strLoadPage, "<", CompareMethod.Text)
		' The class name starts 7 characters after the marker and ends before the next "<". With
		' COMP4 at 1 and "<" at 50, this takes characters 8 to 49.
		strValidateLoad = Mid(strLoadPage, intPosition + 7, intPosition1 - 7 - intPosition)
		' GlobLoadAppType is set as a side effect. An unlisted class name leaves it unchanged and
		' is returned as is.
		Select Case strValidateLoad
			Case "quavavia.mechanicalcomponent.MSLeadScrew"
				strValidateLoad = "LEADSCREW"
				GlobLoadAppType = "LINEAR"
			Case "quavavia.mechanicalcomponent.MSRackPinion"
				strValidateLoad = "RACKPINION"
				GlobLoadAppType = "LINEAR"
			Case "quavavia.mechanicalcomponent.MSConveyor"
				strValidateLoad = "CONVEYOR"
				GlobLoadAppType = "LINEAR"
			Case "quavavia.mechanicalcomponent.MSFeedRoll"
				strValidateLoad = "FEEDROLL"
				GlobLoadAppType = "LINEAR"
			Case "quavavia.mechanicalcomponent.MSChainSprocket"
				strValidateLoad = "CHAINSPROCKET"
				GlobLoadAppType = "LINEAR"
			Case "sellaro.mechanicalcomponent.UserDefinedRotaryLoad"
				strValidateLoad = "CYLINDER"
				GlobLoadAppType = "ROTARY"
			Case "quavavia.mechanicalcomponent.MSRotaryTable"
				strValidateLoad = "ROTARYTABLE"
				GlobLoadAppType = "ROTARY"
			Case "sellaro.mechanicalcomponent.UserDefinedLinearLoad"
				strValidateLoad = "USERDEFINED"
				GlobLoadAppType = "LINEAR"
			Case "quavavia.productset.RotaryIndexer"
				strValidateLoad = "ROTARYINDEXER"
				GlobLoadAppType = "ROTARY"
		End Select
		GetValidateLoadParam = strValidateLoad
	End Function
	'-----------------------------------------------------------------------------
	'Name:          Sub, ResetInertiaEntities
	'Description:   Resets the inertia fields in the sizing store.
	'Input:         Name
	'Output:        None
	'Access Scope:  Public
	'-----------------------------------------------------------------------------
    Public Sub ResetInertiaEntities(ByRef inName As String, Optional ByRef inVal As String = "")
        Dim iCount As Integer

        For iCount = 0 To mintStringCount - 2
            Select Case True
                Case UCase(Left(mstrStringArray(iCount).strEntityName, 7)) = "INERTIA"
                    ' Characters from position 9 follow the 8-character "INERTIA_" prefix. inName
                    ' is compared against upper-cased text, so it must be upper case to match.
                    If UCase(Mid(mstrStringArray(iCount).strEntityName, 9, Len(inName))) = inName Then
                        mstrStringArray(iCount).strEntityValue = ""
                    End If
                Case Else
                    ' Do nothing
            End Select
        Next
    End Sub

    '-----------------------------------------------------------------------------
    'Name:          Sub, RemoveAllLoadInertiaEntities
    'Description:   Removes ALL load inertia entites from the sizing store
    '               When the user selects "Add Entity" option in the Inertia Dialogue,
    '               all existing load inertia entites are removed.
    'Input:         inName
    'Output:        None
    'Access Scope:  Public
    '-----------------------------------------------------------------------------
    Public Sub RemoveAllLoadInertiaEntities(ByRef inName As String)
        Dim iCount As Short
        Dim nLen As Integer
        Dim iPass As Integer
        '
        nLen = Len(inName)
        For iCount = 0 To mintStringCount - 2
            Select Case True
                Case UCase(Left(mstrStringArray(iCount).strEntityName, 8)) = "INERTIA_"
                    'Now just compare name to each in entity and remove if match
                    For iPass = 0 To UBound(LoadInertiaFields, 1)
                        ' The unpadded, upper-cased name is compared, so entries in
                        ' LoadInertiaFields must be upper case and unpadded.
                        If UCase(GetEntityName(iCount)) = LoadInertiaFields(iPass) Then
                            mstrStringArray(iCount).strEntityValue = ""
                        End If
                    Next
                Case Else
            End Select
        Next
    End Sub
    '-----------------------------------------------------------------------------
    'Name:          Sub, RemoveAllReducerInertiaEntities
    'Description:   Removes ALL Reducer inertia entites from the sizing store
    '               When the user selects "Add Entity" option in the Inertia Dialogue,
    '               Based on REDUCER type all existing REDUCER inertia entites
    '               are removed.
    'Input:         strReducerVal, strReducerType
    'Output:        None
    'Access Scope:  Public
    '-----------------------------------------------------------------------------
    Public Sub RemoveAllReducerInertiaEntities(ByRef strReducerVal As String, ByRef strReducerType As String)
        Dim iCount As Short
        Dim nLen As Integer
        Dim iPass As Integer
        '
        Dim inName As String
        inName = ""
        nLen = Len(inName)
        For iCount = 0 To mintStringCount - 2
            Select Case True
                Case UCase(Left(mstrStringArray(iCount).strEntityName, 8)) = "INERTIA_"
                    'Now just compare name to each in entity and remove if match
                    Select Case strReducerType
                        Case "REDUCER1"
                            For iPass = 0 To UBound(Red1InertiaFields, 1)
                                If UCase(GetEntityName(iCount)) = Red1InertiaFields(iPass) Then
                                    mstrStringArray(iCount).strEntityValue = ""
                                End If
                            Next
                        Case "REDUCER2"
                            For iPass = 0 To UBound(Red2InertiaFields, 1)
                                If UCase(GetEntityName(iCount)) = Red2InertiaFields(iPass) Then
                                    mstrStringArray(iCount).strEntityValue = ""
                                End If
                            Next
                    End Select
                Case Else

            End Select
        Next
    End Sub
    '-----------------------------------------------------------------------------
    'Name:          Sub, ConvertUnits
    'Description:   Converts the unit-bearing page strings of the open axis to the
    '               unit system just chosen. sellaro's AppUnitConverter brings each
    '               value to the default units of UnitSelection, which the unit page
    '               has set from the new UNITPAGE before this is called. Converted are
    '               the mechanical components (load and reducers) and the inertia
    '               calculator entities; the other pages hold no converter data.
    'Input:         None
    'Output:        None
    'Access Scope:  Public
    '-----------------------------------------------------------------------------
    Public Sub ConvertUnits()
        Dim iCount As Integer
        Dim strValue As String
        Dim objConverter As New sellaro.sizing.AppUnitConverter

        For iCount = 0 To mintStringCount - 2
            strValue = mstrStringArray(iCount).strEntityValue
            Select Case True
                Case InStr(1, strValue, "CmpSizeMechanicalComponentParameters=COMP", CompareMethod.Binary) > 0, _
                     UCase(Left(mstrStringArray(iCount).strEntityName, 7)) = "INERTIA" And strValue <> ""
                    Try
                        mstrStringArray(iCount).strEntityValue = objConverter.convertStringData(strValue)
                    Catch ex As Exception
                        ' A value the converter cannot read stays as it was. Every stored number
                        ' carries its own unit ID, so it is still right, only not shown in the
                        ' new units.
                    End Try
                Case Else
                    ' Nothing to convert
            End Select
        Next
    End Sub
    '-----------------------------------------------------------------------------
    'Name:          Function, GetEntityName
    'Description:   Get name of current entity to compare it to what's in table of
    '               names to remove.
    'Input:         iPos
    'Output:        Entity Name
    'Access Scope:  Public
    '-----------------------------------------------------------------------------
    Public Function GetEntityName(ByRef iPos As Short) As String
        Dim sName As String
        Dim nVal As Short
        sName = mstrStringArray(iPos).strEntityName
        ' iPos must lie between 0 and mintStringCount - 2. The text before the first "*" is the
        ' name as it was added.
        nVal = InStr(1, sName, "*", CompareMethod.Text)
        If nVal = 0 Then
            GetEntityName = sName
        Else
            GetEntityName = Left(sName, nVal - 1)
        End If
    End Function
End Class
