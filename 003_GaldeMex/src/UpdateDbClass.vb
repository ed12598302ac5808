Imports ADODB

Public Class SystemProperties

    ''' <summary>
    ''' The executable's full path is cut at its last directory separator, so an executable at
    ''' D:\Tools\App.exe gives D:\Tools; every path getter below builds on this value.
    ''' </summary>
    Private Shared strAppFolder As String = Application.ExecutablePath.Substring(0, Application.ExecutablePath.LastIndexOf(System.IO.Path.DirectorySeparatorChar))

    ''' <summary>
    ''' A private constructor means no instances can be created, so callers use only the shared
    ''' getters.
    ''' </summary>
    Private Sub New()
        'Private constructor
    End Sub

    Public Shared Function getPresentationPath() As String
        ' The result is the application folder with "\Presentation" appended.
        Dim strPresentationPath As String = strAppFolder & "\Presentation"
        Return strPresentationPath
    End Function

    Public Shared Function getResourcePath() As String
        Dim strResourcePath As String = IO.Path.Combine(strAppFolder, "Resources")
        Return strResourcePath
    End Function

    Public Shared Function getApplicationPath() As String
        Return strAppFolder
    End Function

    Public Shared Function getDatabasePath() As String
        Return strAppFolder & "\Data"
    End Function

    Public Shared Function getMultiAxisXMLPath() As String
        ' Both XML paths sit under Presentation\SystemSizing\JS, so moving the presentation folder
        ' moves them too.
        Return getPresentationPath() & "\SystemSizing\JS\MultiAxisDetail.xml"
    End Function

    Public Shared Function getPowerSizingXMLPath() As String
        Return getPresentationPath() & "\SystemSizing\JS\PowerSizing.xml"
    End Function

End Class
''' <summary>
''' The update runs in this order: setupApplication fills objDBVar and objFileSystem, then
''' processFile copies the database, calls checkVersion, and, if that passes, calls
''' CreateAndInsertIntoTable. The shared objDBVar, objFileSystem, objMainStatus, objSubStatus and
''' frmProgress must be ready before processFile runs.
''' </summary>
Public Class UpdateDbclass

    Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    Sub Main()
        ' Mono enables the forms that a modal dialog disabled only when the dialog closes; the
        ' updater and frmProgress hide instead, which left the updater and the open forms disabled.
        frmDBUpdater.Enabled = True
        ' ShowDialog blocks until the updater closes, so the loop below runs only after the update
        ' window is gone.
        frmDBUpdater.ShowDialog()
        For Each openForm As Form In Application.OpenForms
            openForm.Enabled = True
        Next
    End Sub

    ''' <summary>
    ''' INIname must be set before getINIDetails, because every INI read uses it as the file name.
    ''' </summary>
    Sub setupApplication()
        objFileSystem = New Scripting.FileSystemObjectClass()
        'SystemSizing.ini variables
        objDBVar.INIname = "SystemSizing.ini"
        getINIDetails()
        ' All three export paths point into the Export folder under the application folder, which
        ' createExportDirectory then makes sure exists.
        objDBVar.ExportMDBPath = SystemProperties.getApplicationPath() & "\Export\ExportData.mdb"
        objDBVar.ExportMSEPath = SystemProperties.getApplicationPath() & "\Export\ExportData.mse"
        objDBVar.DownloadMSEPath = SystemProperties.getApplicationPath() & "\Export\Check.mse"
        createExportDirectory()
    End Sub

    ''' <summary>
    ''' Version and server settings come from the INI file. MDBLocation is fixed to NordaZa.mdb in
    ''' the Data folder.
    ''' </summary>
    Sub getINIDetails()
        objDBVar.SSVersion = Read_ini.readINI("VERSION", "ver", objDBVar.INIname)
        objDBVar.DBVersion = Read_ini.readINI("VERSION", "DBVersion", objDBVar.INIname)
        objDBVar.ServerName = Read_ini.readINI("UpdateSettings", "Server", objDBVar.INIname)
        objDBVar.PortName = Read_ini.readINI("UpdateSettings", "Port", objDBVar.INIname)
        objDBVar.ServerPath = Read_ini.readINI("UpdateSettings", "Path", objDBVar.INIname)
        objDBVar.MDBLocation = SystemProperties.getDatabasePath() & "\NordaZa.mdb"
    End Sub

    Sub createExportDirectory()
        If objFileSystem.FolderExists(SystemProperties.getApplicationPath() & "\Export") = False Then
            objFileSystem.CreateFolder(SystemProperties.getApplicationPath() & "\Export")
        End If
    End Sub

    ''' <summary>
    ''' The update works on a copy of the live database and writes that copy back only when both the
    ''' version check and the import return True. In that case the function returns True through the
    ''' value assigned from CreateAndInsertIntoTable.
    ''' </summary>
    Function processFile() As Boolean
        objMainStatus.Text = "Updating System Sizing..."
        If objFileSystem.FileExists(objDBVar.ExportMDBPath) = True Then
            ' Any previous export copy is removed, with force set so read-only files go too,
            ' before the live database is copied fresh.
            objFileSystem.DeleteFile(objDBVar.ExportMDBPath, True)
        End If
        objSubStatus.Text = "Copying current database"
        objFileSystem.CopyFile(objDBVar.MDBLocation, objDBVar.ExportMDBPath)
        objSubStatus.Text = "Verifying version.."
        If checkVersion() = True Then
            ' The downloaded Check.mse is moved to ExportData.mse. The downloaded file is deleted
            ' in both branches, so a later run needs a fresh download.
            objFileSystem.CopyFile(objDBVar.DownloadMSEPath, objDBVar.ExportMSEPath)
            objFileSystem.DeleteFile(objDBVar.DownloadMSEPath, True)
            processFile = CreateAndInsertIntoTable()
            If processFile = False Then Return False
        Else
            objFileSystem.DeleteFile(objDBVar.DownloadMSEPath, True)
            Return False
        End If
        ' The live database is overwritten only at this point, after a successful import into the
        ' copy.
        objFileSystem.CopyFile(objDBVar.ExportMDBPath, objDBVar.MDBLocation)
        ' FinalVersion is the "major.minor" string that checkVersion built from the update file.
        Read_ini.writeINI("VERSION", "DBVersion", objDBVar.FinalVersion, objDBVar.INIname)
    End Function

    ''' <summary>
    ''' The update's version comes from the first row of the VERSION sheet. The current version
    ''' comes from the Version table in the export copy. The major parts must match as strings and
    ''' the current minor must not be higher. For example, current 3.5 with update 3.7 passes and
    ''' FinalVersion becomes "3.7"; current 3.9 with update 3.7 is rejected; an update of 4.0 is
    ''' rejected because its major part differs.
    ''' </summary>
    Private Function checkVersion() As Boolean
        On Error GoTo Err_Handler
        Dim dbImplementation As New ADODB.Connection, dbCheck As New ADODB.Connection
        Dim rs1 As New ADODB.Recordset, rs2 As New ADODB.Recordset
        Dim adoField As Field, ctr As Integer
        Dim strfile, strMajorVersionImp, strMinorVersionimp, strMajorVersionCheck, strMinorVersionCheck As String
        'OPEN BOTH RECORDSETS
        strfile = objDBVar.DownloadMSEPath
        With dbCheck
            .Provider = "Microsoft.Jet.OLEDB.4.0"
            .Open(objDBVar.ExportMDBPath)
        End With

        ' With Excel 8.0 extended properties, Jet reads the .mse file as a workbook, so its sheets
        ' are queried as [Name$].
        dbImplementation.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & strfile & ";Extended Properties=Excel 8.0;Persist Security Info=False")
        rs1.Open("Select * from [VERSION$]", dbImplementation, CursorTypeEnum.adOpenKeyset)

        'CHECK THE VERSION SHEET OF EXPORT FILE
        rs1.MoveFirst()
        ' Columns are matched by name, and only the first row is read.
        For Each adoField In rs1.Fields
            If adoField.Name = "MAJORVERSION" Then
                strMajorVersionImp = Trim((rs1.Fields.Item(adoField.Name).Value))
            End If
            If adoField.Name = "MINORVERSION" Then
                strMinorVersionimp = Trim((rs1.Fields.Item(adoField.Name).Value))
            End If
        Next

        ' FinalVersion is set only when both parts are present; otherwise it keeps whatever value
        ' it had before.
        If strMajorVersionImp <> Nothing Then
            If strMinorVersionimp <> Nothing Then
                objDBVar.FinalVersion = strMajorVersionImp & "." & strMinorVersionimp
            End If
        End If

        'CHECK THE VERSION TABLE OF CURRENT DB
        rs1.Close()
        rs2.Open("select * from Version", dbCheck, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        strMajorVersionCheck = (rs2.Fields.Item("MAJORVERSION").Value)
        strMinorVersionCheck = (rs2.Fields.Item("MINORVERSION").Value)
        rs2.Close()
        If strMajorVersionCheck <> strMajorVersionImp Then
            MsgBox("The version of update file provided is not applicable for the current version of System Sizing machine. The update cannot be installed.", MsgBoxStyle.Information)
            dbImplementation.Close()
            dbCheck.Close()
            Return False
        End If
        ' CDbl gives a numeric comparison, so a minor of "10" counts as higher than "9". A
        ' non-numeric value raises an error and jumps to Err_Handler.
        If CDbl(strMinorVersionCheck) > CDbl(strMinorVersionimp) Then
            MsgBox("You already have a version higher than the version of the update file. The update cannot be installed.", MsgBoxStyle.Information)
            dbImplementation.Close()
            dbCheck.Close()
            Return False
        End If
        dbImplementation.Close()
        dbCheck.Close()
        ' On success, execution falls into Err_Handler. The connections are already closed, so the
        ' State checks skip them, Err.Number is 0, and Exit Function returns True.
        checkVersion = True

Err_Handler:
        ' A State of 1 means open, so only objects that are still open get closed.
        If rs1.State = 1 Then rs1.Close()
        If rs2.State = 1 Then rs2.Close()
        If dbImplementation.State = 1 Then dbImplementation.Close()
        If dbCheck.State = 1 Then dbCheck.Close()
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " " & Err.Description)
            Return False
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' The Tables sheet lists one table name per row in its first column. For each name, every row
    ''' of the matching database table is deleted and refilled from the sheet of the same name.
    ''' Columns are copied by name, the END column is skipped, null cells become empty strings, and
    ''' all values are trimmed.
    ''' </summary>
    Private Function CreateAndInsertIntoTable() As Boolean
        On Error GoTo Err_Handler
        Dim blnError As Boolean
        Dim dbImplementation As New ADODB.Connection, dbCheck As New ADODB.Connection
        Dim rsCheck As New ADODB.Recordset, rsImplementation As New ADODB.Recordset
        Dim rsCurrentInsert As New ADODB.Recordset, rsCurrentCheck As New ADODB.Recordset
        Dim adoField As Field, UpdateField, CurrentTable, strInsert, strSelect, strTable As String
        Dim CreateTable As String, intCount, intRecordsCount, e, intSpread As Integer
        Dim strfile As String
        '/////TABLE SETUP
        'OPEN BOTH RECORDSETS
        blnError = False
        objSubStatus.Text = "Reading Export File"
        strfile = objDBVar.ExportMSEPath
        With dbCheck
            .Provider = "Microsoft.Jet.OLEDB.4.0"
            .Open(objDBVar.ExportMDBPath)
        End With
        dbImplementation.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & strfile & ";Extended Properties=Excel 8.0;Persist Security Info=False")
        rsCheck.Open("Select * from [Tables$]", dbImplementation, CursorTypeEnum.adOpenKeyset)

        frmProgress.ProgressBar1.Value = 0
        frmProgress.ProgressBar2.Value = 0
        'SET PROGRESS BAR VALUES
        intCount = 0
        'START PROCESSING PAGES
        rsCheck.MoveFirst()

        UpdateField = "None"
        frmProgress.ProgressBar1.Value = 10
        frmProgress.ProgressBar2.Value = 10
        While Not rsCheck.EOF
            ' While blnError is True, an error message reports the current table, field and record
            ' number.
            blnError = True
            CurrentTable = rsCheck.Fields(0).Value
            ' Removing "]" keeps the table name from closing the bracketed identifier in the SQL
            ' built below.
            strTable = Replace(CurrentTable, "]", "")
            objSubStatus.Text = "Updating Table: " & CurrentTable & "..."
            'METHOD OF DELETING RECORDS WHICH NEED UPDATING THEN GET ALL THIS DATA AT THE END
            'AND INSERT THAT DATA IN THE DB
            '1. DELETE ALL DATA WHICH NEEDS REPLACING
            rsCurrentInsert.Open("delete * from [" & strTable & "]", dbCheck, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            '2. POPULATE FOR ALL RECORDS
            strSelect = "Select * from [" & strTable & "$]"
            ' The sheet name is the table name followed by "$", so each sheet must be named
            ' exactly after its table.
            rsImplementation.Open(strSelect, dbImplementation, CursorTypeEnum.adOpenKeyset)
            rsCurrentCheck.Open("select * from [" & strTable & "]", dbCheck, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            ' intRecordsCount is the 1-based number of the row being written, and is used only in
            ' the error message.
            intRecordsCount = 1
            While Not rsImplementation.EOF
                Application.DoEvents()
                With rsCurrentCheck
                    .AddNew()
                    '#####THIS IS WHERE WE HANDLE OPTIONS AND RECIPES FOR DB##############################################################################################
                    For Each adoField In rsImplementation.Fields
                        UpdateField = adoField.Name
                        If adoField.Name <> "END" Then
                            ' Each sheet column other than END must exist under the same name in
                            ' the database table, or the assignment fails and reports that field.
                            .Fields.Item(adoField.Name).Value = If(IsDBNull(rsImplementation.Fields.Item(adoField.Name).Value), "", Trim((rsImplementation.Fields.Item(adoField.Name).Value)))
                        End If
                    Next
                    '#####END OF OPTIONS AND RECIPES######################################################################################################################
                    .Update()
                    frmProgress.ProgressBar1.Value = 30
                End With
                intRecordsCount = intRecordsCount + 1
                'GET THE NEXT ENTRY
                rsImplementation.MoveNext()
            End While
            ' intCount counts the tables already processed, so these bar values rise by one per
            ' table.
            frmProgress.ProgressBar1.Value = 20 + intCount
            rsImplementation.Close()
            rsCurrentCheck.Close()
            'GET THE NEXT PAGE
            rsCheck.MoveNext()
            Application.DoEvents()

            UpdateField = "None"
            frmProgress.ProgressBar1.Value = 100
            frmProgress.ProgressBar2.Value = 50 + intCount
            intCount = intCount + 1
        End While

        frmProgress.ProgressBar2.Value = 100
        'CLOSE CONNECTIONS AND RECORDSETS
        blnError = False

        rsCheck.Close()
        dbImplementation.Close()
        dbCheck.Close()
        CreateAndInsertIntoTable = True

Err_Handler:
        ' This handler runs on success as well, but by then the recordsets and connections are
        ' already closed, and Err.Number is 0, so the function returns True.
        If rsCheck.State = 1 Then rsCheck.Close()
        If rsImplementation.State = 1 Then rsImplementation.Close()
        If Err.Number <> 0 Then
            If blnError = True Then
                MsgBox("Error while updating Table: " & CurrentTable & " and Field: " & UpdateField & ". Record Number: " & intRecordsCount & ". Err Number: " & Err.Number & ". Error Description: " & Err.Description, MsgBoxStyle.Information)
            Else
                MsgBox("Error encountered while updating System Sizing. Error Number: " & Err.Number & ". Error Description: " & Err.Description, MsgBoxStyle.Information)
            End If
            ' On failure the connections are closed here, and the live database stays untouched
            ' because processFile returns before copying anything back.
            dbImplementation.Close()
            dbCheck.Close()
            Return False
        End If
        Exit Function
    End Function

End Class
