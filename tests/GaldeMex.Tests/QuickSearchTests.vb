Imports System.Text.RegularExpressions

''' <summary>
''' Quick search of motors and drives on the seed database, from the program's
''' start: Home.htm, then webcdbroker:QuickSearch(). The criteria are what QuickSearch.htm's script
''' puts into webcdintfhandle before its Search link goes to QSSolutionList.htm.
''' </summary>
Public Class QuickSearchTests

    ''' <summary>
    ''' The page's criteria string: families and parts by their ids ("$" between several, -999 for
    ''' all), the brake as Yes or No, the peak torque (N-m, unit 3) and its speed (rpm, unit 4).
    ''' </summary>
    Private Shared Function Criteria(ByVal motorFamily As String, ByVal driveFamily As String, ByVal motor As String, ByVal drive As String, ByVal voltage As String, ByVal brake As String, Optional ByVal peakTorque As String = "0", Optional ByVal peakSpeed As String = "0") As String
        Return "CmpSizeSelectorParameters=DATA0='quavavia.quicksearch.SearchCriteria<>" &
            "PEAK_TORQUE=2~10~" & peakTorque & "~3~10~true<>PEAK_TORQUE_SPEED=2~10~" & peakSpeed & "~4~4~true<>" &
            "CONT_TORQUE=2~10~0~3~10~true<>CONT_TORQUE_SPEED=2~10~0~4~4~true<>MAX_SPEED=2~10~0~4~4~true<>ROTOR_INERTIA=2~10~0~8~11~true<>" &
            "AMP_FAMILY=1~" & driveFamily & "~0~0~0~true<>VOLTAGE=1~" & voltage & "~0~0~0~true<>MOTOR_FAMILY=1~" & motorFamily & "~0~0~0~true<>" &
            "WITH_BRAKE=1~" & brake & "~0~0~0~true<>MOTOR_MODEL=1~" & motor & "~0~0~0~true<>AMP_MODEL=1~" & drive & "~0~0~0~true<>" &
            "AMP_FAMILY_TEXT=1~ALL~0~0~0~true<>VOLTAGE_TEXT=1~ALL~0~0~0~true<>MOTOR_FAMILY_TEXT=1~ALL~0~0~0~true<>MOTOR_MODEL_TEXT=1~ALL~0~0~0~true<>AMP_MODEL_TEXT=1~ALL~0~0~0~true<>" &
            "CURRENT_MOTOR_MODEL=1~~0~0~0~true<>CURRENT_AMP_MODEL=1~~0~0~0~true<>CURRENT_SYSVOLTAGE=1~~0~0~0~true<>" &
            "RESULTS_VIEWMODE=1~~-111~0~0~true<>RESULTS_SORTFIELD=1~~0~0~0~true<>RESULTS_SORTORDER=1~~0~0~0~true<>'#$@#!!#"
    End Function

    ''' <summary>AKM and YSM motors, any drive, 230 V, no brake, 3 N-m peak at 3000 rpm.</summary>
    Private Shared ReadOnly PeakAt3000 As String = Criteria("1$7", "-999", "-999", "-999", "3", "No", "3", "3000")

    Private Shared Function Js(ByVal name As String) As String
        Return File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/JS/" & name)
    End Function

    ''' <summary>The list's rows: motor, drive, voltage, peak and continuous torque (N-m), speed (rad/s), status.</summary>
    Private Shared Function Rows() As List(Of String)
        Return Regex.Matches(Js("QSListData.js"), "arrSolutions\[\d+\] = new Array\(\d+, '([^']*)', '([^']*)', '([^']*)', ([^,]*), ([^,]*), ([^,]*), (\d)\);").Cast(Of Match) _
            .Select(Function(m) String.Join(" ", m.Groups.Cast(Of Group).Skip(1).Select(Function(g) g.Value))).ToList()
    End Function

    Private Shared Sub OpenQuickSearch()
        StartProgram(Sub(f) Answer(f))
        Follow("/Presentation/Home.htm")
        Follow("webcdbroker:QuickSearch()")
    End Sub

    Private Shared Sub Search(ByVal pageData As String)
        SetPageData(pageData)
        Follow("/Presentation/SystemSizing/QSSolutionList.htm")
    End Sub

    <Fact>
    Public Sub QuickSearchOpensWithTheCriteriaListsOfTheDatabase()
        RunProgram(Sub()
                       OpenQuickSearch()

                       Assert.EndsWith("\Presentation\SystemSizing\QuickSearch.htm", Url())
                       Assert.True(General.bInsideQuickSearch)
                       Dim script As String = Js("QuickSearchPage.js")
                       Assert.Contains("new Option('Centurion DSA/DSM Family of Servo Drives', '1', false, false)", script)
                       Assert.Contains("new Option('MMC-SD Family of Servo Drives', '2', false, false)", script)
                       Assert.Contains("new Option('230', '3', false, false)", script)
                       Assert.DoesNotContain("'115/230'", script)
                       Assert.Contains("getNewCheckBoxElement( 'YSM', '7')", script)
                       Assert.Contains("new Option('DDR-M1', '3', false, false)", script)
                       ' The drive at two voltage settings is one choice that stands for both rows.
                       Assert.Matches("new Option\('DSA-06', '1\$2', false, false\);\s+arr_FullAmpModel\[0\]", script)
                   End Sub)
    End Sub

    ''' <summary>
    ''' Seed: at 230 V (VoltageID 3, and 2 for 115/230) AKM-M1 runs with DSA-06 and MMC-SD-2.4-230,
    ''' YSM-M1 with MMC-SD-2.4-230. At 3000 rpm their peak curves give 3.64, 3.276 and 1.455 N-m; the
    ''' last is below 3 N-m less 10 %.
    ''' </summary>
    <Fact>
    Public Sub SearchListsTheMatchingCombinationsWithTheirTorqueSpeedFigures()
        RunProgram(Sub()
                       OpenQuickSearch()
                       Search(PeakAt3000)

                       Assert.EndsWith("\Presentation\SystemSizing\QSSolutionList.htm", Url())
                       Assert.Contains("var totalSoln = '2';", Js("QSListData.js"))
                       Assert.Equal({"AKM-M1 DSA-06 230 3.64 1.2 628.3 1", "AKM-M1 MMC-SD-2.4-230 115/230 3.276 1.2 628.3 1"}, Rows())
                   End Sub)
    End Sub

    <Fact>
    Public Sub ShowQSResultsForShowsOneCombinationWithItsTorqueSpeedGraph()
        RunProgram(Sub()
                       Dim graph As String = OutputFolder & "/Presentation/SystemSizing/Images/generatedQS_TS_print.gif"
                       OpenQuickSearch()
                       Search(PeakAt3000)
                       File.Delete(graph)
                       Follow("webcdbroker:ShowQSResultsFor(1)")

                       Assert.EndsWith("\Presentation\SystemSizing\QSSolutionDetail.htm", Url())
                       Dim data As String = Js("QSSolutionData.js")
                       Assert.Contains("var vMotor = 'AKM-M1';", data)
                       Assert.Contains("var vAmplifier = 'MMC-SD-2.4-230';", data)
                       Assert.Contains("var vPeakTorqueAvail = '3.276';", data)
                       Assert.Contains("var vPeakTorqueReq = '3';", data)
                       Assert.Equal("GIF8", System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(graph), 0, 4))
                   End Sub)
    End Sub

    <Fact>
    Public Sub SortQSResultsUsingOrdersTheListByAvailablePeakTorque()
        RunProgram(Sub()
                       OpenQuickSearch()
                       Search(PeakAt3000)
                       Follow("webcdbroker:SortQSResultsUsing(4,0)")

                       Assert.EndsWith("\Presentation\SystemSizing\QSSolutionList.htm", Url())
                       Assert.Equal({"AKM-M1 MMC-SD-2.4-230 115/230 3.276 1.2 628.3 1", "AKM-M1 DSA-06 230 3.64 1.2 628.3 1"}, Rows())
                       Assert.Contains("v_SortByField = 4;", Js("QSCriteria.js"))
                   End Sub)
    End Sub

    ''' <summary>
    ''' The list of all combinations numbers its rows over all of them. Sorted by available peak torque,
    ''' YSM-M1's, below the criteria, comes first, and its row opens YSM-M1.
    ''' </summary>
    <Fact>
    Public Sub ARowOfTheListOfAllCombinationsOpensThatCombination()
        RunProgram(Sub()
                       OpenQuickSearch()
                       Search(PeakAt3000)
                       Follow("webcdbroker:SortQSResultsUsing(4,0)")
                       Follow("webcdbroker:ShowQSResultsFor(-999)")
                       Assert.StartsWith("YSM-M1 MMC-SD-2.4-230 230 1.455 ", Rows()(0))
                       Follow("webcdbroker:ShowQSResultsFor(0)")

                       Assert.Contains("var vMotor = 'YSM-M1';", Js("QSSolutionData.js"))
                   End Sub)
    End Sub

    ''' <summary>
    ''' The detail page's Print link (javascript:openQSPrintPage();) has the print page written, then
    ''' its script opens it in a new window: a new frmPopup.
    ''' </summary>
    <Fact>
    Public Sub QSPrintWritesThePrintPageAndOpensItInANewPopup()
        RunProgram(Sub()
                       OpenQuickSearch()
                       Search(PeakAt3000)
                       Follow("webcdbroker:ShowQSResultsFor(0)")
                       Dim detail As Object = My.Forms.frmMain.WebBrowser1.Document
                       Dim popups As Integer = Application.OpenForms.OfType(Of frmPopup).Count()
                       WhileAnswering(Sub() My.Forms.frmMain.WebBrowser1.Navigate("javascript:openQSPrintPage();"))
                       WhileAnswering(Sub() detail.parentWindow.open("QSPrintPage.htm", "", "", False))

                       Dim printPage As String = File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/QSPrintPage.htm")
                       Assert.Contains("AKM-M1", printPage)
                       Assert.Contains("DSA-06", printPage)
                       ' The brake's derating is a torque, in the torque unit of the figures.
                       Assert.Matches("continuous torque ratings by:\s+0\.05\s+N-m\s+\.", printPage)
                       Assert.Matches("Derating factor \(\s+N-m\s+\)", printPage)
                       Assert.Equal(popups + 1, Application.OpenForms.OfType(Of frmPopup).Count())
                       Dim popup As frmPopup = Application.OpenForms.OfType(Of frmPopup).Last()
                       Assert.True(popup.Visible)
                       Assert.EndsWith("\Presentation\SystemSizing\QSPrintPage.htm", popup.WebBrowser3.Document.url)
                       ' Its Close Window link (self.close()) closes the popup.
                       popup.WebBrowser3.Document.parentWindow.close()
                       Assert.DoesNotContain(popup, Application.OpenForms.OfType(Of frmPopup))
                   End Sub)
    End Sub

    <Fact>
    Public Sub QSExportToWordSavesTheSolutionAsAWordDocument()
        Dim doc As String = Path.Combine(Path.GetTempPath(), "QuickSearchSolution.doc")
        File.Delete(doc)
        RunProgram(Sub()
                       OpenQuickSearch()
                       Search(PeakAt3000)
                       Follow("webcdbroker:ShowQSResultsFor(0)")
                       Answer = Sub(f)
                                    Assert.Equal("Save As", f.Text)
                                    ChooseFile(f, doc)
                                End Sub
                       Follow("webcdbroker:QSExportToWord(ExportSoln)")

                       Assert.True(My.Forms.frmProgressBar.Visible)
                       Assert.Equal("Export to Word is complete.", My.Forms.frmProgressBar.lblExportStatus.Text)
                       Assert.Equal("QuickSearchSolution.doc", My.Forms.frmProgressBar.lblDocumentName.Text)
                       Dim exported As String = File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/QSExportToWord.htm")
                       Assert.Contains("AKM-M1", exported)
                       Assert.Equal(exported, File.ReadAllText(doc))
                   End Sub)
        File.Delete(doc)
    End Sub

    <Fact>
    Public Sub ExitQuickSearchReturnsHome()
        RunProgram(Sub()
                       OpenQuickSearch()
                       Search(PeakAt3000)
                       Follow("webcdbroker:ExitQuickSearch()")

                       Assert.EndsWith("\Presentation\SystemSizing\Home.htm", Url())
                       Assert.False(General.bInsideQuickSearch)
                   End Sub)
    End Sub

    ''' <summary>
    ''' Each filter against the seed: a drive family at 400 V (VoltageID 4, and 5 for 400/460), one
    ''' motor with the drive that stands for two rows, a motor family with and without brake (DDR-M1
    ''' has no brake version: nothing matches, and the list says there is no solution), and the list
    ''' of all combinations, where the one below the requirement is marked as failed (2).
    ''' </summary>
    <Fact>
    Public Sub EachFilterReturnsTheSeedCombinationsThatMatchIt()
        RunProgram(Sub()
                       OpenQuickSearch()
                       Search(Criteria("-999", "2", "-999", "-999", "4", "No"))
                       Assert.Equal({"AKM-M2 MMC-SD-1.3-460 400 13 4.5 450.3 1", "DDR-M1 MMC-SD-1.3-460 400/460 55 20 41.89 1"}, Rows())

                       Follow("/Presentation/SystemSizing/QuickSearch.htm")
                       Search(Criteria("-999", "-999", "1", "1$2", "-999", "No"))
                       Assert.Equal({"AKM-M1 DSA-06 115 4 1.2 314.2 1", "AKM-M1 DSA-06 230 4 1.2 628.3 1"}, Rows())

                       Follow("/Presentation/SystemSizing/QuickSearch.htm")
                       Search(Criteria("3", "-999", "-999", "-999", "-999", "No"))
                       Assert.Equal({"DDR-M1 MMC-SD-1.3-460 400/460 55 20 41.89 1"}, Rows())

                       Follow("/Presentation/SystemSizing/QuickSearch.htm")
                       Search(Criteria("3", "-999", "-999", "-999", "-999", "Yes"))
                       Assert.Empty(Rows())
                       Assert.Contains("var totalSoln = '0';", Js("QSListData.js"))

                       Follow("/Presentation/SystemSizing/QuickSearch.htm")
                       Search(PeakAt3000)
                       Follow("webcdbroker:ShowQSResultsFor(-999)")
                       Assert.Equal({"AKM-M1 DSA-06 230 3.64 1.2 628.3 1", "AKM-M1 MMC-SD-2.4-230 115/230 3.276 1.2 628.3 1", "YSM-M1 MMC-SD-2.4-230 230 1.455 0.6 523.6 2"}, Rows())
                   End Sub)
    End Sub

End Class
