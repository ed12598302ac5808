''' <summary>
''' Utilities > Update Database: on the home page a person
''' opens frmDBUpdater, names an .mse package and clicks Next; frmProgress checks the package's
''' version against the database's and replaces each table the package lists; frmFinish shows the
''' outcome. The package is an SQLite file whose tables are named like the workbook's sheets.
''' </summary>
Public Class DatabaseUpdateTests

    Private Shared ReadOnly Database As String = OutputFolder & "/Data/NordaZa.mdb"
    Private Shared ReadOnly Ini As String = OutputFolder & "/SystemSizing.ini"
    Private Shared ReadOnly Settings As String = OutputFolder & "/Setting/MSSettingsDetail.xml"
    Private Const FeedbackSheet As String = "create table [PL_Feedback_Type$] (EncoderID text, FeedbackName text, [END] text)"
    ' The last row has an empty cell.
    Private Shared ReadOnly FeedbackRows As String() = {"1", "Resolver", "", "2", "Sine Encoder", "", "3", "Incremental Encoder", "", "4", " Absolute Encoder ", "", "5", Nothing, ""}

    ' The OleDb stand-in writes the database from Data/NordaZa.sql when it is first opened; these
    ' tests read it before the program starts.
    Shared Sub New()
        Dim access As New sellaro.dal.StdDataAccess()
        access.openConnection()
        access.closeConnection()
    End Sub

    <Fact>
    Public Sub NewerPackagesReplaceTheirTablesAndRecordTheirVersion_OneAfterTheOther()
        ' A package refused for its version comes first: its notice must not stay for the good ones.
        Dim seen As List(Of String) = UpdateFrom({"1.9", "2.2", "2.3"}, FeedbackSheet, FeedbackRows,
            Sub()
                Assert.Equal({"5|2.3"}, Rows("select MAJORVERSION || '|' || MINORVERSION from version"))
                Assert.Equal({"1|Resolver", "2|Sine Encoder", "3|Incremental Encoder", "4|Absolute Encoder", "5|"}, Rows("select EncoderID || '|' || FeedbackName from PL_Feedback_Type order by EncoderID"))
                Assert.Contains("DBVersion=5.2.3", File.ReadAllText(Ini))
                Assert.Contains("<DATABASEVERSION>5.2.3</DATABASEVERSION>", File.ReadAllText(Settings))
                ' Tables the package does not list keep their rows.
                Assert.Equal({"7"}, Rows("select count(*) from Pl_MotorFamily"))
            End Sub)

        Assert.Equal({"message: You already have a version higher than the version of the update file. The update cannot be installed.",
                      "frmFinish: NordaZa - System Sizing could not be updated. The database update did not complete, so the program keeps its previous database.",
                      "frmFinish: NordaZa - System Sizing has been updated. Current NordaZa Database Version: 5.2.2",
                      "frmFinish: NordaZa - System Sizing has been updated. Current NordaZa Database Version: 5.2.3"}, seen)
    End Sub

    ''' <summary>
    ''' A package that adds an eighth motor family: the quick search and system pages list it with
    ''' the seven before it.
    ''' </summary>
    <Fact>
    Public Sub AnEighthMotorFamilyIsOfferedOnTheQuickSearchAndSystemPages()
        Dim families As String() = {"1", "AKM", "", "2", "CDDR", "", "3", "DDR", "", "4", "FSM", "", "5", "LSM", "", "6", "MSM", "", "7", "YSM", "", "8", "KBM", ""}
        UpdateFrom({"2.2"}, "create table [Pl_MotorFamily$] (MotorFamilyID text, MotorFamily text, [END] text)", families,
            Sub()
                Follow("webcdbroker:QuickSearch()")
                Assert.Contains("getNewCheckBoxElement( 'KBM', '8')", File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/JS/QuickSearchPage.js"))

                Follow("webcdbroker:ExitQuickSearch()")
                Answer = AddressOf ProfileResultsTests.AnswerNo
                Follow("webcdbroker:ProjNew(LEADSCREW)")
                Follow("webcdbroker:AxisOpen(Axis%201)")
                Assert.Contains("getNewCheckBoxElement( 'KBM', '8')", File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/System.htm"))
            End Sub)
    End Sub

    <Fact>
    Public Sub PackageOfLowerVersionIsRefusedAndChangesNothing()
        Dim seen As List(Of String) = UpdateChangingNothing("1.9", FeedbackSheet, FeedbackRows)

        Assert.Equal({"message: You already have a version higher than the version of the update file. The update cannot be installed.",
                      "frmFinish: NordaZa - System Sizing could not be updated. The database update did not complete, so the program keeps its previous database."}, seen)
    End Sub

    <Fact>
    Public Sub PackageThatFailsPartWayLeavesTheDatabaseAndItsVersion()
        ' Pl_MotorFamily has no column MotorFamilyName; the package's Version rows come first.
        Dim seen As List(Of String) = UpdateChangingNothing("4.0", "create table [Pl_MotorFamily$] (MotorFamilyID text, MotorFamilyName text)", {"1", "AKM"},
            Sub() Assert.Equal({"7"}, Rows("select count(*) from Pl_MotorFamily")))

        Assert.Equal(2, seen.Count)
        Assert.StartsWith("message: Error while updating Table: Pl_MotorFamily and Field: MotorFamilyName. Record Number: 1.", seen(0))
        Assert.Equal("frmFinish: NordaZa - System Sizing could not be updated. The database update did not complete, so the program keeps its previous database.", seen(1))
    End Sub

    ''' <summary>
    ''' UpdateFrom with one package, checking, besides check, that the database, INI and settings
    ''' are as they were before it.
    ''' </summary>
    Private Shared Function UpdateChangingNothing(ByVal minorVersion As String, ByVal tableSheet As String, ByVal tableRows As String(), Optional ByVal check As Action = Nothing) As List(Of String)
        Dim database As Byte() = File.ReadAllBytes(DatabaseUpdateTests.Database)
        Dim ini As String = File.ReadAllText(DatabaseUpdateTests.Ini)
        Dim settings As String = File.ReadAllText(DatabaseUpdateTests.Settings)
        Return UpdateFrom({minorVersion}, tableSheet, tableRows,
            Sub()
                Assert.Equal(database, File.ReadAllBytes(DatabaseUpdateTests.Database))
                Assert.Equal(ini, File.ReadAllText(DatabaseUpdateTests.Ini))
                Assert.Equal(settings, File.ReadAllText(DatabaseUpdateTests.Settings))
                If check IsNot Nothing Then check()
            End Sub)
    End Function

    ''' <summary>
    ''' From the program's start: Home.htm, then for each package in turn Utilities > Update Database,
    ''' the package named in frmDBUpdater, Next, and each form or message answered as a person would.
    ''' check runs before the database, INI and settings are put back. Returns what the person saw.
    ''' </summary>
    Private Shared Function UpdateFrom(ByVal minorVersions As String(), ByVal tableSheet As String, ByVal tableRows As String(), ByVal check As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim package As String = Path.Combine(Path.GetTempPath(), "DatabaseUpdateTests.mse")
        Dim database As Byte() = File.ReadAllBytes(DatabaseUpdateTests.Database)
        Dim ini As String = File.ReadAllText(DatabaseUpdateTests.Ini)
        Dim settings As String = File.ReadAllText(DatabaseUpdateTests.Settings)
        Dim answering As Action(Of Form) = Answer
        OnUiThread(Sub()
                       Try
                           StartProgram(Sub(f) Answer(f))
                           Follow("\Presentation\Home.htm")
                           Dim menu As ToolStripMenuItem = My.Forms.MDIParent_Renamed.mnuUpdateDb
                           Assert.True(menu.Enabled)

                           Dim nextClicked As Boolean
                           Answer = Sub(f)
                                        If TypeOf f Is frmDBUpdater AndAlso Not nextClicked Then
                                            nextClicked = True
                                            Dim updater As frmDBUpdater = f
                                            updater.txtFile.Text = package
                                            ' Next waits in frmProgress's own dialog: clicked from the message loop, not from here.
                                            updater.BeginInvoke(New MethodInvoker(AddressOf updater.btNext.PerformClick))
                                        ElseIf TypeOf f Is frmFinish Then
                                            Dim finish As frmFinish = f
                                            seen.Add("frmFinish: " & String.Join(" ", From label In {finish.lblComment, finish.lblComment3, finish.lblVersion, finish.lblError} Where label.Visible Select label.Text))
                                            finish.btFinish.PerformClick()
                                        ElseIf f.GetType().Name = "MessageBoxForm" Then
                                            seen.Add("message: " & MessageText(f))
                                            f.Close()
                                        End If
                                    End Sub
                           For Each minorVersion As String In minorVersions
                               WritePackage(package, minorVersion, tableSheet, tableRows)
                               nextClicked = False
                               WhileAnswering(AddressOf menu.PerformClick)
                               ' The window takes the person's clicks again.
                               Assert.True(My.Forms.MDIParent_Renamed.Enabled)
                           Next

                           check()
                       Finally
                           Answer = answering
                           My.Forms.frmDBUpdater = Nothing
                           My.Forms.frmProgress = Nothing
                           My.Forms.frmFinish = Nothing
                           File.WriteAllBytes(DatabaseUpdateTests.Database, database)
                           File.WriteAllText(DatabaseUpdateTests.Ini, ini)
                           File.WriteAllText(DatabaseUpdateTests.Settings, settings)
                           MSSetting.getMSSetting().dataBaseVersion = Text.RegularExpressions.Regex.Match(settings, "<DATABASEVERSION>(.*)</").Groups(1).Value
                           StopProgram()
                           File.Delete(package)
                       End Try
                   End Sub)
        Return seen
    End Function

    ''' <summary>
    ''' An update package of version 5.minorVersion: the VERSION sheet, the Tables sheet listing the
    ''' tables Version (whose rows are the VERSION sheet's: sheet names ignore case) and the table
    ''' of the sheet created by tableSheet, and that sheet with its rows (a last column END is not copied).
    ''' </summary>
    Private Shared Sub WritePackage(ByVal file As String, ByVal minorVersion As String, ByVal tableSheet As String, ByVal tableRows As String())
        IO.File.Delete(file)
        Dim connection As Object = Sqlite(file)
        Try
            Sheet(connection, "create table [VERSION$] (MAJORVERSION text, MINORVERSION text)", "5", minorVersion)
            Sheet(connection, "create table [Tables$] (TableName text)", "Version", tableSheet.Split(" "c)(2).Trim("["c, "$"c, "]"c))
            Sheet(connection, tableSheet, tableRows)
        Finally
            connection.Dispose()
        End Try
    End Sub

    ''' <summary>Creates a sheet and fills it, row after row, with the values given.</summary>
    Private Shared Sub Sheet(ByVal connection As Object, ByVal create As String, ByVal ParamArray values As String())
        Dim command As Object = connection.CreateCommand()
        command.CommandText = create
        command.ExecuteNonQuery()
        Dim columns As Integer = create.Split(","c).Length
        command.CommandText = "insert into " & create.Split(" "c)(2) & " values (" & String.Join(", ", Enumerable.Range(0, columns).Select(Function(i) "@p" & i)) & ")"
        For row As Integer = 0 To values.Length \ columns - 1
            command.Parameters.Clear()
            For i As Integer = 0 To columns - 1
                command.Parameters.AddWithValue("@p" & i, values(row * columns + i))
            Next
            command.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>The first column of each row that the query reads from the program's database.</summary>
    Private Shared Function Rows(ByVal query As String) As String()
        Dim found As New List(Of String)
        Dim connection As Object = Sqlite(Database)
        Try
            Dim command As Object = connection.CreateCommand()
            command.CommandText = query
            Dim reader As Object = command.ExecuteReader()
            While reader.Read()
                found.Add(Convert.ToString(reader.GetValue(0)))
            End While
            reader.Close()
        Finally
            connection.Dispose()
        End Try
        Return found.ToArray()
    End Function

    ''' <summary>
    ''' An open Mono.Data.Sqlite connection to the file, late bound: the assembly is in the program's
    ''' output folder, but this project does not reference it.
    ''' </summary>
    Private Shared Function Sqlite(ByVal file As String) As Object
        Dim connection As Object = Activator.CreateInstance(Type.GetType("Mono.Data.Sqlite.SqliteConnection, Mono.Data.Sqlite", True), "Data Source=" & file)
        connection.Open()
        Return connection
    End Function

End Class
