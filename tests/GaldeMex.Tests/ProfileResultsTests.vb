Imports System.Text.RegularExpressions

''' <summary>
''' Sizing a lead-screw axis from the program's start: the
''' motion profile page, the results with motor selection, and power sizing. The system, load and
''' profile pages' data are the strings their scripts would put into webcdintfhandle.
''' </summary>
''' <remarks>
''' The axis, worked by hand (g = 9.81, the seed of Data/NordaZa.sql, the margins of SystemSizing.ini:
''' 15 % peak torque, 15 % RMS torque, 15 % speed, inertia ratio below 10000; a margin is
''' (available - required) / available):
''' Load: 120 kg on a horizontal 10 mm/rev lead screw, 90 % efficient, 10 kg carriage, screw 40 and
''' coupling 10 kg-mm^2, friction coefficient 0.1. Motion: 135 mm in 0.4 s (0.1 s up to 0.45 m/s,
''' 0.2 s at speed, 0.1 s down), then 0.4 s dwell.
''' At the motor shaft: k = 2 pi / 0.01 m = 628.32 rad/m; speed 0.45 k = 282.74 rad/s (2700 rpm);
''' acceleration 4.5 k = 2827.4 rad/s^2. Load inertia 130 kg / k^2 = 3.2929e-4, plus screw and coupling
''' 5.0e-5: system inertia 3.793e-4 kg-m^2. Friction 130 x 9.81 x 0.1 / k = 0.20297 N-m.
''' Load torque (driving: divided by 0.9; driven back: times 0.9; screw and coupling inertia at 100 %):
''' up (0.93106 + 0.20297) / 0.9 + 0.14137 = 1.4014; run 0.20297 / 0.9 = 0.22552;
''' down (-0.93106 + 0.20297) x 0.9 - 0.14137 = -0.79665; dwell 0.
''' Each motor adds Jm x 2827.4 up and takes it down: peak = 1.4014 + Jm a; RMS over the 0.8 s cycle
''' = sqrt((up^2 0.1 + 0.22552^2 0.2 + down^2 0.1) / 0.8) at the RMS speed 163.2 rad/s; the peak is
''' read off the peak curve at 282.7 rad/s, the RMS off the continuous curve at 163.2 rad/s.
''' AKM-M1 (Jm 3.3e-5): peak 1.495, RMS 0.6253, ratio 11.49. AKM-M2 (1.6e-4): 1.854, 0.7983, 2.371.
''' YSM-M1 (1.1e-5): 1.433, 0.5957, 34.48. DDR-M1 (0.005): 15.54, 7.620, 0.07586.
''' Combination                        peak avail   RMS avail   rated speed    verdict
''' 1 AKM-M1 DSA-06 115 V               2.384 (37%)  1.117 (44%) 314.2 (10%)    speed fails
''' 2 AKM-M1 DSA-06 230 V               3.748 (60%)  1.172 (47%) 628.3 (55%)    accepted
''' 3 AKM-M1 MMC-SD-2.4-230 115/230 V   3.373 (56%)  1.172 (47%) 628.3 (55%)    accepted
''' 4 AKM-M2 MMC-SD-1.3-460 460 V       11.55 (84%)  4.374 (82%) 523.6 (46%)    accepted
''' 5 AKM-M2 MMC-SD-1.3-460 400 V       10.93 (83%)  4.337 (82%) 450.3 (37%)    accepted
''' 6 DDR-M1 MMC-SD-1.3-460 400/460 V   beyond its 41.9 rad/s curve: -1         peak, RMS, speed fail
''' 7 YSM-M1 DSA-06 115 V               1.073 (-34%) 0.5585 (-7%) 314.2 (10%)   peak, RMS, speed fail
''' 8 YSM-M1 MMC-SD-2.4-230 230 V       1.510 (5%)   0.5832 (-2%) 523.6 (46%)   peak, RMS fail
''' For example combination 2's peak curve (0, 4), (209.4, 4), (418.9, 3.28), (628.3, 2) gives at
''' 282.7: 4 - 0.72 x 73.3 / 209.4 = 3.748.
''' </remarks>
Public Class ProfileResultsTests

    ' The load page's data: COMP0 the load, COMP4 the lead screw (sizing-string parameters
    ' Name=type~text~value~unit~entity~entered, units as in xmlUnits/allUnits.xml).
    Friend Const LeadScrewLoad As String = "COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~120~1~8~true<>THRUST=2~~0~1~9~true'#$@COMP4='quavavia.mechanicalcomponent.MSLeadScrew<>PITCH=2~~10~2~26~true<>EFFICIENCY=2~~90~1~999~true<>CAR_MASS=2~~10~1~8~true<>INERTIA=2~~40~1~11~true<>COUPLING_INERTIA=2~~10~1~11~true<>COF_FRICTION=2~~0.1~1~999~true<>ORIENTATION=2~~0~2~2~true<>LS_THRUST=2~~0~1~9~true<>PL_TORQUE=2~~0~3~10~true'#$@#!!#"

    ' The profile page's data for one index group: 135 mm in 0.4 s, a third each up, at speed and down, 0.4 s dwell.
    Friend Const IndexMove As String = "CmpSizeAdvancedMotionProfileParameters=DATA0='quavavia.motionProfile.AdvancedMotionProfile<>1<>LINEARPROFILE<>'#!!#CmpSizeMotionGroupParameters=DATA0='quavavia.motionProfile.MotionGroup<>GRP1=<>4<>LINEARPROFILE<>DATA0='quavavia.motionProfile.MSIndexing<>NAME=1~Index 1~0~0~0~true<>MOVE_DISPLACEMENT=2~~135~2~1~true<>MOVE_TIME=2~~0.4~1~7~true<>DWELL_TIME=2~~0.4~1~7~true<>MAXIMUM_VELOCITY=2~~0.45~1~3~true<>ACCELERATION=2~~4.5~1~5~true<>DECELERATION=2~~-4.5~1~5~true<>ACCELERATION_TIME=2~~0.1~1~7~true<>DECELERATION_TIME=2~~0.1~1~7~true<>ACCELERATION_DISPLACEMENT=2~~22.5~2~1~true<>DECELERATION_DISPLACEMENT=2~~22.5~2~1~true<>CONSTANT_DISPLACEMENT=2~~90~2~1~true<>CONSTANT_TIME=2~~0.2~1~7~true<>CURVE_TYPE=1~CURVE_LINEAR~0~0~0~true<>CURVE_ID=2~~1~1~999~true<>GROUP_ID=2~~1~1~999~true<>JERK_PERCENTAGE=2~~0~1~999~true<>SHORTCUT_TYPE=1~~0~0~0~true'#$G@#!!#"

    ' The valid solutions of the hand calculation, as the results page lists them: motor, drive, volts,
    ' peak available, (peak required, ok), RMS available, (RMS required, ok), (rated speed, ok), (inertia ratio, ok), status.
    Shared ReadOnly Accepted As String() = {
        "'AKM-M1', 'DSA-06', '230', 3.748, new Array(1.495, 1), 1.172, new Array(0.6253, 1), new Array(628.3, 1), new Array('11.49', 1), 1",
        "'AKM-M1', 'MMC-SD-2.4-230', '115/230', 3.373, new Array(1.495, 1), 1.172, new Array(0.6253, 1), new Array(628.3, 1), new Array('11.49', 1), 1",
        "'AKM-M2', 'MMC-SD-1.3-460', '460', 11.55, new Array(1.854, 1), 4.374, new Array(0.7983, 1), new Array(523.6, 1), new Array('2.371', 1), 1",
        "'AKM-M2', 'MMC-SD-1.3-460', '400', 10.93, new Array(1.854, 1), 4.337, new Array(0.7983, 1), new Array(450.3, 1), new Array('2.371', 1), 1"}

    Shared Function Segment(ByVal group As Integer, ByVal name As String, ByVal v0 As String, ByVal v1 As String, ByVal a As String, ByVal mm As String, ByVal s As String) As String
        Return "GRP" & group & "=<>CmpSizeMotionSegmentParameters=SEG0='sellaro.motionprofile.LinearSegment<>INITIAL_VELOCITY=2~~" & v0 & "~1~3~true<>FINAL_VELOCITY=2~~" & v1 & "~1~3~true<>ACCELERATION=2~~" & a & "~1~5~true<>DISPLACEMENT=2~~" & mm & "~2~1~true<>TIME=2~~" & s & "~1~7~true<>JERK_PERCENTAGE=2~~0~1~999~true<>CURVE_TYPE=1~CURVE_LINEAR~0~0~0~true<>CURVE_ID=2~~1~1~999~true<>GROUP_ID=2~~2~1~999~true<>NAME=1~" & name & "~0~0~0~true@#@#@LinearLoad<>0<>1<>0<>1'#$G@"
    End Function

    ' The same move entered as four segments.
    Shared ReadOnly Segments As String = "CmpSizeAdvancedMotionProfileParameters=DATA0='quavavia.motionProfile.AdvancedMotionProfile<>4<>LINEARPROFILE<>'#!!#CmpSizeMotionGroupParameters=DATA0='quavavia.motionProfile.MotionGroup<>" &
        Segment(1, "Up", "0", "0.45", "4.5", "22.5", "0.1") & Segment(2, "Run", "0.45", "0.45", "0", "90", "0.2") &
        Segment(3, "Down", "0.45", "0", "-4.5", "22.5", "0.1") & Segment(4, "Dwell", "0", "0", "0", "0", "0.4") & "#!!#"

    Shared Function Page(ByVal name As String) As String
        Return File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/" & name)
    End Function

    ''' <summary>The results page's solution rows, each without its row number.</summary>
    Shared Function Rows() As String()
        Return (From m As Match In Regex.Matches(Page("Results.htm"), "arrSolutions\[\d+\] = new Array\(\d+, (.*)\);") Select m.Groups(1).Value).ToArray()
    End Function

    Shared Function Lines(ByVal text As String, ByVal start As String) As String()
        Return text.Split(ChrW(10)).Where(Function(l) l.TrimStart().StartsWith(start)).Select(Function(l) l.Trim()).ToArray()
    End Function

    ' Dialogs met that were not the save question.
    Shared ReadOnly Unexpected As New List(Of String)

    ' Asked whether to save a project left by an earlier run, the person answers No.
    Shared Sub AnswerNo(ByVal f As Form)
        Dim no As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "No")
        If no Is Nothing Then
            Unexpected.Add(f.GetType().Name & ": " & f.Text)
            f.Close()
        Else
            no.PerformClick()
        End If
    End Sub

    Shared Function SystemPage() As String
        Return Stored("SYSTEMPAGE")
    End Function

    ''' <summary>
    ''' Starts the program and describes the axis as a person would: new lead-screw project, its axis,
    ''' the system page with every motor family, drive family and voltage (the page's ALL boxes,
    ''' -999), the load page; ends on the motion profile page.
    ''' </summary>
    Shared Sub StartWithLeadScrewAxis(Optional ByVal system As Func(Of String, String) = Nothing, Optional ByVal load As String = LeadScrewLoad)
        StartProgram(Sub(f) Answer(f))
        Answer = AddressOf AnswerNo
        Follow("webcdbroker:ProjNew(LEADSCREW)")
        Follow("webcdbroker:AxisOpen(Axis%201)")
        Dim all As String = SystemPage().Replace("MOTOR_FILTER=1~1~", "MOTOR_FILTER=1~-999~").Replace("DRIVE_FILTER=1~2~", "DRIVE_FILTER=1~-999~")
        SetPageData(If(system Is Nothing, all, system(all)))
        Follow("/Presentation/SystemSizing/Load.htm")
        SetPageData(load)
        Follow("/Presentation/SystemSizing/MultiSegmentMotion.htm")
    End Sub

    Shared Sub Run(ByVal job As Action)
        Unexpected.Clear()
        RunProgram(Sub()
                       job()
                       Assert.Empty(Unexpected)
                   End Sub)
    End Sub

    ' The index move entered on the profile page is kept with the axis and shown again in SI
    ' when the axis is reopened; the units script follows the units the move was entered in.
    <Fact>
    Public Sub IndexMove_IsShownAgainWhenTheAxisIsReopened_WithItsUnits()
        Run(Sub()
                StartWithLeadScrewAxis()
                Assert.Contains("var vProfileType = 'LINEAR'", Page("js/ProfileUnits.js"))
                Assert.Contains("t_DistUnitID = 1", Page("js/ProfileUnits.js"))
                Assert.Contains("t_MasterDistance = 1", Page("js/ProfileUnits_Cam.js"))

                SetPageData(IndexMove)
                Follow("webcdbroker:ExitAxis()")
                Follow("webcdbroker:AxisOpen(Axis%201,PROFILE)")

                Assert.EndsWith("\MultiSegmentMotion.htm", Url())
                Dim shown As String() = Lines(Page("MultiSegmentMotion.htm"), "vIndexUIData[")
                Assert.Contains("vIndexUIData[Distance] = 0.135;", shown)
                Assert.Contains("vIndexUIData[Time] = 0.4;", shown)
                Assert.Contains("vIndexUIData[Dwell_Time] = 0.4;", shown)
                Assert.Contains("vIndexUIData[FinalVelocity] = 0.45;", shown)
                Assert.Contains("vIndexUIData[Acceleration] = 4.5;", shown)
                Assert.Contains("vIndexUIData[End_Index] = 3;", shown)
                ' Distances in mm (unit 2 of entity 1), speeds in m/s.
                Assert.Contains("t_DistUnitID = 2", Page("js/ProfileUnits.js"))
                Assert.Contains("t_IVelUnitID = 1", Page("js/ProfileUnits.js"))
            End Sub)
    End Sub

    ' Multi-segment profiles; the same move as four segments needs the same motors as the index.
    <Fact>
    Public Sub SegmentsOfTheSameMove_GiveTheSameSolutionsAsTheIndexMove()
        Run(Sub()
                StartWithLeadScrewAxis()
                SetPageData("")
                Follow("webcdbroker:ChangeToMultiSeg()")
                Assert.Contains("PROFILE_TYPE=1~MULTISEG~", SystemPage())

                SetPageData(Segments)
                Follow("/Presentation/SystemSizing/Results.htm")
                Assert.Equal(Accepted, Rows())

                Follow("/Presentation/SystemSizing/MultiSegmentMotion.htm")
                Assert.Equal({"vIndexSegmentData[ProfileGroupName] = 'Up';", "vIndexSegmentData[ProfileGroupName] = 'Run';", "vIndexSegmentData[ProfileGroupName] = 'Down';", "vIndexSegmentData[ProfileGroupName] = 'Dwell';"},
                             Lines(Page("MultiSegmentMotion.htm"), "vIndexSegmentData[ProfileGroupName]"))
            End Sub)
    End Sub

    ' ChangeProfileDomain switches the profile page between the cam and the velocity templates.
    <Fact>
    Public Sub ChangeProfileDomain_ShowsTheCamPageAndBack()
        Run(Sub()
                StartWithLeadScrewAxis()
                SetPageData("")
                Follow("webcdbroker:ChangeProfileDomain(CAMPROFILE)")
                Assert.Contains("Cam profile:", Page("MultiSegmentMotion.htm"))
                Assert.Contains("js/GroupWebCDIntf_Cam.js", Page("MultiSegmentMotion.htm"))

                SetPageData("")
                Follow("webcdbroker:ChangeProfileDomain(VELOCITYPROFILE)")
                Assert.DoesNotContain("Cam profile:", Page("MultiSegmentMotion.htm"))
                Assert.Contains("js/GroupWebCDIntf.js", Page("MultiSegmentMotion.htm"))
            End Sub)
    End Sub

    ' The page's script hands the velocity points to window.external.PaintGraph, which writes the
    ' graph as a GIF and puts it into the page.
    <Fact>
    Public Sub PaintGraph_WritesTheProfileGraphAndShowsItInThePage()
        Run(Sub()
                StartWithLeadScrewAxis()
                Dim gif As String = OutputFolder & "/Presentation/SystemSizing/Images/Generated Velocity .gif"
                File.Delete(gif)
                Dim external As Object = CType(My.Forms.frmMain, IDocHostUIHandler).GetExternal()
                external.PaintGraph("ProfileGraph", "0,0~0.1,0.45~0.3,0.45~0.4,0~0.8,0", "Time", "Velocity", "Velocity", "s", "m/s", "0,0,255")

                Assert.Equal("GIF8", Text.Encoding.ASCII.GetString(File.ReadAllBytes(gif), 0, 4))
                Dim graph As String = My.Forms.frmMain.WebBrowser1.Document.all.item("ProfileGraph", 0).innerHTML
                Assert.Contains("Generated Velocity .gif' width='600' height='200'", graph)
            End Sub)
    End Sub

    ' Which seed combinations move the axis, and why the others fail (the hand calculation above).
    <Fact>
    Public Sub Results_ListTheCombinationsThatMeetTheMargins_AndWhyTheOthersFail()
        Run(Sub()
                StartWithLeadScrewAxis()
                SetPageData(IndexMove)
                Follow("/Presentation/SystemSizing/Results.htm")
                Assert.Equal(Accepted, Rows())

                Follow("webcdbroker:ShowResultsFor(-999)")
                Assert.Equal({
                    "'AKM-M1', 'DSA-06', '115', 2.384, new Array(1.495, 1), 1.117, new Array(0.6253, 1), new Array(314.2, 0), new Array('11.49', 1), 2",
                    Accepted(0), Accepted(1), Accepted(2), Accepted(3),
                    "'DDR-M1', 'MMC-SD-1.3-460', '400/460', -1, new Array(15.54, 0), -1, new Array(7.62, 0), new Array(41.89, 0), new Array('0.07586', 1), 2",
                    "'YSM-M1', 'DSA-06', '115', 1.073, new Array(1.433, 0), 0.5585, new Array(0.5957, 0), new Array(314.2, 0), new Array('34.48', 1), 2",
                    "'YSM-M1', 'MMC-SD-2.4-230', '230', 1.51, new Array(1.433, 0), 0.5832, new Array(0.5957, 0), new Array(523.6, 1), new Array('34.48', 1), 2"},
                    Rows())
            End Sub)
    End Sub

    ' SortResultsUsing(4, 1): available peak torque, descending; kept in the system page.
    <Fact>
    Public Sub SortResultsUsing_OrdersTheSolutionsByAvailablePeakTorque()
        Run(Sub()
                StartWithLeadScrewAxis()
                SetPageData(IndexMove)
                Follow("/Presentation/SystemSizing/Results.htm")
                Follow("webcdbroker:SortResultsUsing(4,1)")

                Assert.Equal({Accepted(2), Accepted(3), Accepted(0), Accepted(1)}, Rows())
                Assert.Contains("RESULTS_SORTFIELD=1~~4~0~0~true<>RESULTS_SORTORDER=1~~1~0~0~true<>'#$@#!!#", SystemPage())
            End Sub)
    End Sub

    ' ShowResultsFor(3) shows the fourth valid solution with its torque-speed graph and shunt
    ' figures: bus limit 0.5 x 470 uF x (780^2 - (400 x 1.414)^2) = 67.77 J; the down segment gives back
    ' (-0.72809 x 0.9 - 1.6e-4 x 2827.4) N-m x 141.37 rad/s x 0.1 s = -15.66 J, so no shunt is needed.
    ' Back to the list, the shown combination is the selected one.
    <Fact>
    Public Sub ShowResultsFor_ShowsOneSolutionWithItsShuntFigures()
        Run(Sub()
                StartWithLeadScrewAxis()
                SetPageData(IndexMove)
                Follow("/Presentation/SystemSizing/Results.htm")
                Dim graph As String = OutputFolder & "/Presentation/SystemSizing/Images/generatedTS_print.gif"
                File.Delete(graph)
                Follow("webcdbroker:ShowResultsFor(3)")

                Dim shown As String() = Lines(Page("Results.htm"), "var ")
                For Each expected As String In {"var Motor = 'AKM-M2';", "var Drive = 'MMC-SD-1.3-460';", "var v_Voltage = '400';", "var v_SolnStatus = 'Accepted';",
                                                "var PeakTorqueReq = '1.854';", "var PeakTorqueAvail = '10.93';", "var CtsTorqueReq =  '0.7983';", "var MaxSpeedReq =  '282.7';",
                                                "var RefSystemInertia = '0.0003793';", "var vShuntText = 'Not Required'", "var TotalRegenEnergy = '-15.66';",
                                                "var AbsorptionEnergyLimit = '67.77';", "var ExcessJoulesDumped = '0';"}
                    Assert.Contains(expected, shown)
                Next
                Assert.Contains("objExternalShunt[0][SHUNT_PARTNUMBER] = 'ERH-68';", Lines(Page("Results.htm"), "objExternalShunt[0]"))
                Assert.True(File.Exists(graph))

                Follow("webcdbroker:ShowResultsFor(-111)")
                Assert.Equal(Accepted, Rows())
                Assert.Contains("var v_LastSelectedIdx =  3;", Lines(Page("Results.htm"), "var v_LastSelectedIdx"))
                Assert.Contains("MOTOR_PARTNO=1~AKM-M2~0~0~0~true<>DRIVE_PARTNO=1~MMC-SD-1.3-460~0~0~0~true<>CURRENT_SYSVOLTAGE=1~400~", SystemPage())
            End Sub)
    End Sub

    ' UpdateAppSelection takes the selection page's choice (AKM motors, 230 V, with brake) into
    ' the system page. 230 V keeps voltage ids 3 and 2: combinations 2 and 3, now with the brake
    ' rotor 3.9e-5: peak 1.4014 + 3.9e-5 x 2827.4 = 1.512, ratio 3.793e-4 / 3.9e-5 = 9.725.
    <Fact>
    Public Sub UpdateAppSelection_TheNextResultsUseTheSelectedMotorsVoltageAndBrake()
        Run(Sub()
                StartWithLeadScrewAxis()
                SetPageData(IndexMove)
                Follow("/Presentation/SystemSizing/Results.htm")
                Dim selection As String = SystemPage().Replace("MOTOR_FILTER=1~-999~", "MOTOR_FILTER=1~1~").Replace("VOLTAGE=1~-999~", "VOLTAGE=1~3~").Replace("WITH_BRAKE=1~No~", "WITH_BRAKE=1~Yes~") &
                    "CmpSizeUserDefinedApp=DATA0='sellaro.sizing.PriraTorUserDefinedApp<>MOTOR_NAME=1~USERDEFINED~0~1~1~true<>CONTINUOUS_TORQUE1=2~~0.0~3~10~true'#$@#!!#"
                SetPageData(selection)
                Follow("webcdbroker:UpdateAppSelection(DATABASE)")
                Follow("/Presentation/SystemSizing/Results.htm")

                Assert.Equal({
                    "'AKM-M1', 'DSA-06', '230', 3.748, new Array(1.512, 1), 1.172, new Array(0.6334, 1), new Array(628.3, 1), new Array('9.725', 1), 1",
                    "'AKM-M1', 'MMC-SD-2.4-230', '115/230', 3.373, new Array(1.512, 1), 1.172, new Array(0.6334, 1), new Array(628.3, 1), new Array('9.725', 1), 1"},
                    Rows())
            End Sub)
    End Sub

    ' CheckStatus(2) goes to the results; with a motor family that has no motor (CDDR, 2) no
    ' combination is left and the no-solution page says so.
    <Fact>
    Public Sub CheckStatus_WithNoCombinationForTheFilter_ShowsTheNoSolutionPage()
        Run(Sub()
                StartWithLeadScrewAxis(Function(s) s.Replace("MOTOR_FILTER=1~-999~", "MOTOR_FILTER=1~2~"))
                SetPageData(IndexMove)
                Follow("webcdbroker:checkStatus(2)")

                Assert.EndsWith("\RESULTS.HTM", Url())
                Assert.Contains("No motor and drive combination meets the requirements", Page("Results.htm"))
                Assert.Contains("v_InvalidDataHint = 'NODATA';", Lines(Page("Results.htm"), "v_InvalidDataHint"))
                Assert.Empty(Rows())
            End Sub)
    End Sub

    ' Branches: no profile entered names the profile as the fault; an axis too heavy for every
    ' combination (2000 kg) lists none as valid, all of them failing on torque.
    <Fact>
    Public Sub Results_WithoutProfile_OrTooHeavyForAll_ShowNoValidSolution()
        Run(Sub()
                StartWithLeadScrewAxis(load:=LeadScrewLoad.Replace("LOAD=2~~120~", "LOAD=2~~2000~"))
                SetPageData("")
                Follow("/Presentation/SystemSizing/Results.htm")
                Assert.Contains("v_InvalidDataHint = 'profile';", Lines(Page("Results.htm"), "v_InvalidDataHint"))

                Follow("/Presentation/SystemSizing/MultiSegmentMotion.htm")
                SetPageData(IndexMove)
                Follow("/Presentation/SystemSizing/Results.htm")
                Assert.Empty(Rows())
                Follow("webcdbroker:ShowResultsFor(-999)")
                Assert.Equal(8, Rows().Length)
                Assert.All(Rows(), Sub(row) Assert.Matches("new Array\([\d.]+, 0\), [-\d.]+, new Array\([\d.]+, 0\), .*, 2$", row))
            End Sub)
    End Sub

    ' ShowFeedbackFor writes Feedback.htm from the encoder data and opens it in the popup: counts
    ' per motor revolution, and per mm of travel through the 10 mm/rev screw; a pair missing from
    ' the seed shows NA.
    <Fact>
    Public Sub ShowFeedbackFor_WritesTheEncoderResolutionsAtMotorAndLoad()
        Run(Sub()
                StartWithLeadScrewAxis()
                SetPageData(IndexMove)
                Follow("/Presentation/SystemSizing/Results.htm")
                Follow("webcdbroker:ShowFeedbackFor(AKM-M1,RESULTPAGE)")

                Assert.EndsWith("\Feedback.htm", My.Forms.frmPopup.WebBrowser3.Document.url)
                Assert.Equal({"document.writeln('(Counts/mm)');", "document.writeln(65536);", "document.writeln(6553.6);", "document.writeln(0.05);", "document.writeln(0.08);",
                              "document.writeln(1048576);", "document.writeln(104857.6);", "document.writeln(0.03);", "document.writeln(0.06);",
                              "document.writeln(8192);", "document.writeln(819.2);", "document.writeln(0.03);", "document.writeln(0.06);"},
                             Lines(Page("Feedback.htm"), "document.writeln("))

                Follow("webcdbroker:ShowFeedbackFor(YSM-M1,RESULTPAGE)")
                Dim ysm As String() = Lines(Page("Feedback.htm"), "document.writeln(")
                Assert.Equal(4, ysm.Count(Function(l) l = "document.writeln('NA');"))
                Assert.Contains("document.writeln(819.2);", ysm)
                WhileAnswering(AddressOf My.Forms.frmPopup.Close)
            End Sub)
    End Sub

    ' ExitAxis, power sizing of the chosen system (AKM-M2 on MMC-SD-1.3-460 at 400 V). Energy per
    ' segment = (load torque without the screw and coupling inertia + rotor torque) x average speed x
    ' time: up (1.26003 + 1.6e-4 x 2827.4) x 141.37 x 0.1 = 24.209 J, run 0.22552 x 282.74 x 0.2 =
    ' 12.753 J, down -1.10767 x 141.37 x 0.1 = -15.659 J. Bus (24.209 + 12.753) / 0.8 = 46.20 W,
    ' average regeneration -15.659 / 0.8 = -19.57 W, peak -15.659 / 0.1 = -156.6 W.
    <Fact>
    Public Sub ExitAxis_WritesTheChosenSystemsBusPowerAndRegenerationToPowerSizingXml()
        Run(Sub()
                StartWithLeadScrewAxis()
                SetPageData(IndexMove)
                Follow("/Presentation/SystemSizing/Results.htm")
                Follow("webcdbroker:ShowResultsFor(3)")
                Follow("webcdbroker:ExitAxis()")

                Assert.EndsWith("\MultiAxisPage.htm", Url())
                Dim xml As New Xml.XmlDocument()
                xml.Load(OutputFolder & "/Presentation/SystemSizing/JS/PowerSizing.xml")
                Dim axis As Xml.XmlNode = xml.SelectSingleNode("/POWERSIZING/AXIS[AXISNAME='Axis 1']")
                Assert.Equal("AKM-M2 / MMC-SD-1.3-460", axis("SYSTEMSELECTED").InnerText)
                Assert.Equal(46.2, CDbl(axis("BUSWATT").InnerText), 2)
                Assert.Equal(-19.57, CDbl(axis("AVGREGEN").InnerText), 2)
                Assert.Equal(-156.6, CDbl(axis("PEAKREGEN").InnerText), 1)
            End Sub)
    End Sub

    ' For a product set: a rotary indexer axis uses the Template_ProdSet pages and lists the
    ' indexers fitted with the seed motors (5 kg at 50 mm radius of gyration, 90 degrees in 0.3 s).
    <Fact>
    Public Sub ProductSet_ProfileAndResultsPagesListTheIndexers()
        Run(Sub()
                StartProgram(Sub(f) Answer(f))
                Answer = AddressOf AnswerNo
                Follow("webcdbroker:ProjNew(ROTARYINDEXER)")
                Follow("webcdbroker:AxisOpen(Axis%201)")
                SetPageData(SystemPage().Replace("MOTOR_FILTER=1~3~", "MOTOR_FILTER=1~-999~").Replace("DRIVE_FILTER=1~2~", "DRIVE_FILTER=1~-999~"))
                Follow("/Presentation/SystemSizing/Load.htm")
                SetPageData("COMP0='quavavia.productset.RotaryIndexer<>MASS=2~~5~1~8~true<>RADIUS_OF_GYRATION=2~~50~2~1~true<>QUANTITY=2~~1~1~999~true<>COUPLING_INERTIA=2~~0~1~11~true<>EXTERNAL_TORQUE=2~~0~3~10~true'#$@#!!#")
                Follow("/Presentation/SystemSizing/MultiSegmentMotion.htm")
                Assert.Contains("Rotary indexer motion profile", Page("MultiSegmentMotion.htm"))

                SetPageData("CmpSizeAdvancedMotionProfileParameters=DATA0='quavavia.motionProfile.AdvancedMotionProfile<>1<>ROTARYPROFILE<>'#!!#CmpSizeMotionGroupParameters=DATA0='quavavia.motionProfile.MotionGroup<>GRP1=<>4<>ROTARYPROFILE<>DATA0='quavavia.motionProfile.MSIndexing<>NAME=1~Index 1~0~0~0~true<>MOVE_DISPLACEMENT=2~~90~2~2~true<>MOVE_TIME=2~~0.3~1~7~true<>DWELL_TIME=2~~0.3~1~7~true<>MAXIMUM_VELOCITY=2~~75~4~4~true<>ACCELERATION=2~~750~4~6~true<>DECELERATION=2~~-750~4~6~true<>ACCELERATION_TIME=2~~0.1~1~7~true<>DECELERATION_TIME=2~~0.1~1~7~true<>ACCELERATION_DISPLACEMENT=2~~22.5~2~2~true<>DECELERATION_DISPLACEMENT=2~~22.5~2~2~true<>CONSTANT_DISPLACEMENT=2~~45~2~2~true<>CONSTANT_TIME=2~~0.1~1~7~true<>CURVE_TYPE=1~CURVE_LINEAR~0~0~0~true<>CURVE_ID=2~~1~1~999~true<>GROUP_ID=2~~1~1~999~true<>JERK_PERCENTAGE=2~~0~1~999~true<>SHORTCUT_TYPE=1~~0~0~0~true'#$G@#!!#")
                Follow("/Presentation/SystemSizing/Results.htm")
                Assert.Contains("js/ProdSetSolutionList.js", Page("Results.htm"))
                Assert.Equal({"RI-90-AKM-M1", "RI-90-AKM-M1", "RI-90-AKM-M1", "RI-140-AKM-M2", "RI-140-AKM-M2"}, Rows().Select(Function(r) r.Split("'"c)(1)).ToArray())
            End Sub)
    End Sub

End Class
