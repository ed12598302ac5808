Imports System.Text.RegularExpressions

''' <summary>
''' Describing an axis from the program's start: the home
''' page's new-project link, the axis opened from the project page, then the System, Reduction and
''' Load pages. Before a page is left, its webcdintfhandle input gets what the page's script would put
''' there: the page strings of SizingStringFactory (Name=type~text~value~unit~entity~entered, units of
''' xmlUnits/allUnits.xml).
''' </summary>
Public Class SystemLoadTests

    Const Reducers As String = "CmpSizeMechanicalComponentParameters="

    ' A lead screw: 25 kg load, 12 kg carriage, 5 mm/rev, 30 deg up.
    Const LeadScrew As String = "COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~25~1~8~true<>THRUST=2~~0~1~9~true'#$@COMP4='quavavia.mechanicalcomponent.MSLeadScrew<>CAR_MASS=2~~12~1~8~true<>PITCH=2~~5~2~26~true<>EFFICIENCY=2~~90~1~999~true<>INERTIA=2~~40~1~11~true<>COUPLING_INERTIA=2~~10~1~11~true<>COF_FRICTION=2~~0.1~1~999~true<>ORIENTATION=2~~30~2~2~true'#$@#!!#"

    ' A move entered on the motion page: 135 mm in 0.4 s, then 0.4 s dwell.
    Const IndexMove As String = "CmpSizeAdvancedMotionProfileParameters=DATA0='quavavia.motionProfile.AdvancedMotionProfile<>1<>LINEARPROFILE<>'#!!#CmpSizeMotionGroupParameters=DATA0='quavavia.motionProfile.MotionGroup<>GRP1=<>4<>LINEARPROFILE<>DATA0='quavavia.motionProfile.MSIndexing<>NAME=1~Index 1~0~0~0~true<>MOVE_DISPLACEMENT=2~~135~2~1~true<>MOVE_TIME=2~~0.4~1~7~true<>DWELL_TIME=2~~0.4~1~7~true<>MAXIMUM_VELOCITY=2~~0.45~1~3~true<>ACCELERATION=2~~4.5~1~5~true<>DECELERATION=2~~-4.5~1~5~true<>ACCELERATION_TIME=2~~0.1~1~7~true<>DECELERATION_TIME=2~~0.1~1~7~true<>ACCELERATION_DISPLACEMENT=2~~22.5~2~1~true<>DECELERATION_DISPLACEMENT=2~~22.5~2~1~true<>CONSTANT_DISPLACEMENT=2~~90~2~1~true<>CONSTANT_TIME=2~~0.2~1~7~true<>CURVE_TYPE=1~CURVE_LINEAR~0~0~0~true<>CURVE_ID=2~~1~1~999~true<>GROUP_ID=2~~1~1~999~true<>JERK_PERCENTAGE=2~~0~1~999~true<>SHORTCUT_TYPE=1~~0~0~0~true'#$G@#!!#"

    ' Per load type: the load page's data, then lines the load page shows for it when it is opened again.
    Friend Shared ReadOnly Loads As New Dictionary(Of String, String()) From {
        {"LEADSCREW", {LeadScrew, "LoadLoadMass.SetEditValue(12);", "LoadLead.SetEditValue(5);", "LoadLead.SetCurrentUnitIndex(2);", "LoadOrientation.SetEditValue(30);"}},
        {"RACKPINION", {"COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~25~1~8~true<>THRUST=2~~40~1~9~true'#$@COMP4='quavavia.mechanicalcomponent.MSRackPinion<>DIAMETER_PINION=2~~40~2~1~true<>INERTIA_PINION=2~~0.2~2~11~true<>RACK_MASS=2~~3~1~8~true<>EFFICIENCY=2~~95~1~999~true<>COF_FRICTION=2~~0.05~1~999~true<>ORIENTATION=2~~0~2~27~true'#$@#!!#",
                        "LoadObjComboPinionDia.SetEditValue(40);", "LoadObjComboPinionDia.SetCurrentUnitIndex(2);", "LoadObjComboLoadMass.SetEditValue(25);", "LoadObjComboThrust.SetEditValue(40);"}},
        {"CONVEYOR", {"COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~8~1~8~true<>THRUST=2~~0~1~9~true'#$@COMP4='quavavia.mechanicalcomponent.MSConveyor<>DRIVER_DIAMETER=2~~80~2~1~true<>DRIVEN_DIAMETER=2~~80~2~1~true<>BELT_MASS=2~~2~1~8~true<>EFFICIENCY=2~~90~1~999~true<>COF_FRICTION=2~~0.05~1~999~true<>ORIENTATION=2~~0~2~2~true'#$@#!!#",
                      "LoadObjCombo1.SetEditValue(80);", "LoadObjCombo1.SetCurrentUnitIndex(2);", "LoadObjCombo8.SetEditValue(2);", "LoadObjCombo9.SetEditValue(8);"}},
        {"FEEDROLL", {"COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~0~1~8~true<>THRUST=2~~15~1~9~true'#$@COMP4='quavavia.mechanicalcomponent.MSFeedRoll<>DRIVER_DIAMETER=2~~60~2~1~true<>DRIVEN_DIAMETER=2~~60~2~1~true<>MATERIAL_MASS=2~~4~1~8~true<>ROLLER_TENSION=2~~20~1~9~true<>EFFICIENCY=2~~100~1~999~true'#$@#!!#",
                      "LoadObjCombo1.SetEditValue(60);", "LoadObjCombo1.SetCurrentUnitIndex(2);", "LoadObjCombo6.SetEditValue(4);", "LoadObjCombo8.SetEditValue(15);"}},
        {"CHAINSPROCKET", {"COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~30~1~8~true<>THRUST=2~~0~1~9~true'#$@COMP4='quavavia.mechanicalcomponent.MSChainSprocket<>DRSP_DIAMETER=2~~100~2~1~true<>DNSP_DIAMETER=2~~100~2~1~true<>CHAIN_MASS=2~~1.5~1~8~true<>EFFICIENCY=2~~90~1~999~true<>COEFF_OF_FRICTION=2~~0.01~1~999~true<>ORIENTATION=2~~0~2~27~true'#$@#!!#",
                           "LoadObjCombo1.SetEditValue(100);", "LoadObjCombo1.SetCurrentUnitIndex(2);", "LoadObjCombo8.SetEditValue(1.5);", "LoadObjCombo9.SetEditValue(30);"}},
        {"CYLINDER", {"COMP0='sellaro.mechanicalcomponent.UserDefinedRotaryLoad<>INERTIA=2~~50~2~11~true<>LOSSES=2~~0.3~3~10~true<>INERTIA_COUPLING=2~~5~2~11~true'#$@#!!#",
                      "LoadObjCombo1.SetEditValue(50);", "LoadObjCombo1.SetCurrentUnitIndex(2);", "LoadObjCombo2.SetEditValue(0.3);", "LoadObjCombo5.SetEditValue(5);"}},
        {"ROTARYTABLE", {"COMP0='quavavia.mechanicalcomponent.MSRotaryTable<>INERTIA=2~~2000~1~11~true<>COUPLING_INERTIA=2~~5~2~11~true<>EXTERNAL_TORQUE=2~~1.5~3~10~true<>MASS=2~~20~1~8~true<>RADIUS_OF_GYRATION=2~~150~2~1~true<>QUANTITY=2~~4~1~999~true'#$@#!!#",
                         "LoadObjCombo1.SetEditValue(2000);", "LoadObjCombo4.SetEditValue(20);", "LoadObjCombo5.SetCurrentUnitIndex(2);", "LoadObjCombo6.SetEditValue(4);"}},
        {"ROTARYINDEXER", {"COMP0='quavavia.productset.RotaryIndexer<>INERTIA=2~~800~1~11~true<>COUPLING_INERTIA=2~~2~2~11~true<>EXTERNAL_TORQUE=2~~0.5~3~10~true<>MASS=2~~12~1~8~true<>RADIUS_OF_GYRATION=2~~100~2~1~true<>QUANTITY=2~~6~1~999~true'#$@#!!#",
                           "LoadObjCombo1.SetEditValue(800);", "LoadObjCombo4.SetEditValue(12);", "LoadObjCombo5.SetCurrentUnitIndex(2);", "LoadObjCombo6.SetEditValue(6);"}}}

    ' Per reducer: the reduction page's data, then lines the page shows for it when it is opened again.
    Shared ReadOnly Gears As New Dictionary(Of String, String()) From {
        {"BELTPULLEY", {"COMP1='quavavia.mechanicalcomponent.MSBeltPulley<>DR_DIAMETER=2~~50~2~1~true<>DN_DIAMETER=2~~150~2~1~true<>DR_INERTIA=2~~0.5~2~11~true<>DN_INERTIA=2~~4~2~11~true<>BELT_MASS=2~~0.2~1~8~true<>EFFICIENCY=2~~95~1~999~true'#$@",
                        "DriverPulleyDiameter1.SetEditValue(50)", "DriverPulleyDiameter1.SetCurrentUnitIndex(2)", "DrivenPulleyInertia1.SetEditValue(4)"}},
        {"SPURGEAR", {"COMP1='quavavia.mechanicalcomponent.MSSpurGear<>DR_GEAR_NO_OF_TEETH=2~~20~1~999~true<>DN_GEAR_NO_OF_TEETH=2~~60~1~999~true<>DR_GEAR_INERTIA=2~~0.3~2~11~true<>DN_GEAR_INERTIA=2~~2.5~2~11~true<>EFFICIENCY=2~~97~1~999~true'#$@",
                      "DriverGearTeethCount1.SetEditValue(20)", "DrivenGearInertia1.SetEditValue(2.5)", "DrivenGearInertia1.SetCurrentUnitIndex(2)"}},
        {"CHAINSPROCKET", {"COMP1='quavavia.mechanicalcomponent.MSChainSprocket_Red<>DRIVER_TEETH_NO=2~~15~1~999~true<>DRIVEN_TEETH_NO=2~~45~1~999~true<>DRSP_INERTIA=2~~0.4~2~11~true<>CHAIN_MASS=2~~0.8~1~8~true<>EFFICIENCY=2~~96~1~999~true<>RATIO_TYPE=1~TEETH~0~0~0~true'#$@",
                           "DrivenSprocketTeethCount1.SetEditValue(45)", "ReducerChainMass1.SetEditValue(0.8)", "document.frmReduction.REDUCER1_TYPERATIO[1].checked=true;"}},
        {"USERGEARBOX", {"COMP1='quavavia.mechanicalcomponent.MSUserDefinedGearBox<>REDUCTION_RATIO=2~~10~1~999~true<>GEARBOX_INERTIA=2~~1.2~2~11~true<>EFFICIENCY=2~~92~1~999~true'#$@",
                         "ReducerRatio1.SetEditValue(10)", "ReducerInertia1.SetEditValue(1.2)", "ReducerInertia1.SetCurrentUnitIndex(2)"}},
        {"SIMPLE", {"COMP2='quavavia.mechanicalcomponent.MSUserDefinedGearBox<>REDUCTION_RATIO=2~~3~1~999~true<>EFFICIENCY=2~~90~1~999~true'#$@",
                    "ReducerRatio2.SetEditValue(3)", "toggleSimpleModel(2,""MODEL"")", "<script language='javascript'>v_componentIndex=0</script>"}}}

    ' Message boxes met, other than the save question of a project an earlier test left open.
    Shared ReadOnly Messages As New List(Of String)
    ' The button the person presses on a message box.
    Shared Reply As String

    Shared Sub AnswerAsAPerson(ByVal f As Form)
        Dim text As String = MessageText(f)
        Dim button As String = Reply
        If text Is Nothing Then
            Messages.Add(f.GetType().Name & ": " & f.Text)
        ElseIf text.StartsWith("Do you want to save the changes") Then
            button = "No"
        Else
            Messages.Add(text)
        End If
        Dim pressed As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = button)
        If pressed Is Nothing Then f.Close() Else pressed.PerformClick()
    End Sub

    ''' <summary>Starts the program, opens a new project for the load from the home page, and its axis.</summary>
    Shared Sub Run(ByVal load As String, ByVal job As Action)
        Messages.Clear()
        Reply = "OK"
        RunProgram(Sub()
                       StartProgram(Sub(f) Answer(f))
                       Answer = AddressOf AnswerAsAPerson
                       Follow("/Presentation/Home.htm")
                       Follow("/Presentation/SystemSizing/Home.htm")
                       Follow("webcdbroker:ProjNew(" & load & ")")
                       Assert.EndsWith("\MultiAxisPage.htm", Url())
                       Follow("webcdbroker:AxisOpen(Axis%201)")
                       Assert.EndsWith("\System.htm", Url())
                       job()
                   End Sub)
    End Sub

    ''' <summary>Leaves the page with the data its script gives, by a page of SystemSizing or a webcdbroker link.</summary>
    Shared Sub Leave(ByVal pageData As String, ByVal target As String)
        SetPageData(pageData)
        Follow(If(target.StartsWith("webcdbroker:"), target, "/Presentation/SystemSizing/" & target))
    End Sub

    Shared Function Shown(ByVal page As String) As String
        Return File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/" & page)
    End Function

    ''' <summary>The named parameter of a page string: type~text~value~unit~entity~entered.</summary>
    Shared Function Param(ByVal page As String, ByVal name As String) As String
        Return Regex.Match(page, "<>" & name & "=([^<']*)").Groups(1).Value
    End Function

    ''' <summary>The system page's data with the texts of the named preferences changed, as the page's script gives it.</summary>
    Shared Function Edit(ByVal page As String, ByVal ParamArray nameText As String()) As String
        For i As Integer = 0 To nameText.Length - 1 Step 2
            page = Regex.Replace(page, "(<>" & nameText(i) & "=\d+~)[^~]*", "${1}" & nameText(i + 1))
        Next
        Return page
    End Function

    ''' <summary>The person enters a move on the motion page and comes back to the system page.</summary>
    Shared Sub EnterMove()
        Leave(Stored("SYSTEMPAGE"), "MultiSegmentMotion.htm")
        Leave(IndexMove, "System.htm")
        Assert.Equal(IndexMove, Stored("PROFILEPAGE"))
    End Sub

    ' The choices of the system page are kept under SYSTEMPAGE with the axis's safety margins,
    ' and the pages show them.
    <Fact>
    Public Sub SystemPage_KeepsLoadReducerDriveVoltageAndBrake()
        Run("LEADSCREW", Sub()
                             Dim margins As String = Param(Stored("SYSTEMPAGE"), "SAFEMARG_PEAK_TORQUE")
                             Leave(Edit(Stored("SYSTEMPAGE"), "LOAD_TYPE", "CONVEYOR", "REDUCER1_TYPE", "SPURGEAR", "DRIVE_FILTER", "1", "VOLTAGE", "6",
                                        "WITH_BRAKE", "Yes", "MOTOR_FILTER", "1,3", "SAFEMARG_PEAK_TORQUE", "9999999999"), "Reduction.htm")

                             Dim system As String = Stored("SYSTEMPAGE")
                             Assert.Equal("1~CONVEYOR~0~0~0~true", Param(system, "LOAD_TYPE"))
                             Assert.Equal("1~SPURGEAR~0~0~0~true", Param(system, "REDUCER1_TYPE"))
                             Assert.Equal("1~NONE~0~0~0~true", Param(system, "REDUCER2_TYPE"))
                             Assert.Equal("1~1~0~0~0~true", Param(system, "DRIVE_FILTER"))
                             Assert.Equal("1~6~0~0~0~true", Param(system, "VOLTAGE"))
                             Assert.Equal("1~Yes~0~0~0~true", Param(system, "WITH_BRAKE"))
                             Assert.Equal("1~1,3~0~0~0~true", Param(system, "MOTOR_FILTER"))
                             Assert.Equal(margins, Param(system, "SAFEMARG_PEAK_TORQUE"))
                             Assert.EndsWith("\Reduction.htm", Url())
                             Assert.Matches("<option value='SPURGEAR' +selected>", Shown("Reduction.htm"))

                             Leave(Reducers, "System.htm")
                             Dim page As String = Shown("System.htm")
                             Assert.Contains("objLoadType[2].checked = true", page)
                             Assert.Contains("objRed1Type[2].checked = true", page)
                             Assert.Contains("objDriveSeries.selectedIndex = 0", page)
                             Assert.Contains("objVoltage.selectedIndex = 3", page)
                             Assert.Contains("objBrake[0].checked = true", page)
                             Assert.Contains("document.forms[0].DDR.checked = true;", page)
                             Assert.Empty(Messages)
                         End Sub)
    End Sub

    ' LoadReducer and SetReducerEntryType: a reducer chosen on the reduction page, entered
    ' by model or (SIMPLE, as reducer 2) as a plain gearbox, is kept under REDUCTIONPAGE and shown
    ' again when the axis is reopened on that page.
    <Theory>
    <InlineData("BELTPULLEY", "MODEL")>
    <InlineData("SPURGEAR", "MODEL")>
    <InlineData("CHAINSPROCKET", "MODEL")>
    <InlineData("USERGEARBOX", "MODEL")>
    <InlineData("SPURGEAR", "SIMPLE")>
    Public Sub ReductionPage_KeepsTheReducerEntered(ByVal reducer As String, ByVal entryType As String)
        Run("LEADSCREW", Sub()
                             Dim gear As String() = Gears(If(entryType = "SIMPLE", entryType, reducer))
                             Dim position As String = If(entryType = "SIMPLE", "REDUCER2", "REDUCER1")
                             Leave(Stored("SYSTEMPAGE"), "Reduction.htm")
                             Leave(Reducers, "webcdbroker:LoadReducer(" & position & "," & reducer & ")")
                             If entryType = "SIMPLE" Then Leave(Reducers, "webcdbroker:SetReducerEntryType(REDUCER2,SIMPLE)")
                             Assert.EndsWith("\Reduction.htm", Url())
                             Assert.Matches("<select name='" & position & "_TYPE'[^>]*>\s*(<option[^>]*>[^<]*</option>\s*)*<option value='" & reducer & "' +selected>", Shown("Reduction.htm"))

                             Leave(Reducers & gear(0), "System.htm")
                             Assert.Equal(Reducers & gear(0), Stored("REDUCTIONPAGE"))
                             Assert.Equal("1~" & reducer & "~0~0~0~true", Param(Stored("SYSTEMPAGE"), position & "_TYPE"))
                             Assert.Equal("1~" & entryType & "~0~0~0~true", Param(Stored("SYSTEMPAGE"), position & "_ENTRYTYPE"))

                             Leave(Stored("SYSTEMPAGE"), "webcdbroker:ExitAxis()")
                             Follow("webcdbroker:AxisOpen(Axis%201,REDUCER)")
                             Assert.EndsWith("\Reduction.htm", Url())
                             Assert.Equal(Reducers & gear(0), Stored("REDUCTIONPAGE"))
                             For Each line As String In gear.Skip(1)
                                 Assert.Contains(line, Shown("Reduction.htm"))
                             Next
                             Assert.Empty(Messages)
                         End Sub)
    End Sub

    ' The load of each type, the rotary indexer of a product-set project included, is kept under
    ' LOADPAGE and shown again when the axis is reopened on that page.
    <Theory>
    <InlineData("LEADSCREW")>
    <InlineData("RACKPINION")>
    <InlineData("CONVEYOR")>
    <InlineData("FEEDROLL")>
    <InlineData("CHAINSPROCKET")>
    <InlineData("CYLINDER")>
    <InlineData("ROTARYTABLE")>
    <InlineData("ROTARYINDEXER")>
    Public Sub LoadPage_KeepsTheLoadEntered(ByVal load As String)
        Run(load, Sub()
                      Dim entered As String() = Loads(load)
                      Leave(Stored("SYSTEMPAGE"), "Load.htm")
                      Assert.EndsWith("\Load.htm", Url())

                      Leave(entered(0), "System.htm")
                      Assert.EndsWith("\System.htm", Url())
                      Assert.Equal(entered(0), Stored("LOADPAGE"))

                      Leave(Stored("SYSTEMPAGE"), "webcdbroker:ExitAxis()")
                      Follow("webcdbroker:AxisOpen(Axis%201,LOAD)")
                      Assert.EndsWith("\Load.htm", Url())
                      Assert.Equal(entered(0), Stored("LOADPAGE"))
                      For Each line As String In entered.Skip(1)
                          Assert.Contains(line, Shown("Load.htm"))
                      Next
                      Assert.Empty(Messages)
                  End Sub)
    End Sub

    ' An orientation outside -90..+90 deg keeps the person on the load page; an angle below the
    ' horizontal is kept as the same angle in 0..360 and shown as entered.
    <Fact>
    Public Sub LoadPage_OrientationOutsidePlusMinus90_KeepsThePersonOnThePage()
        Run("LEADSCREW", Sub()
                             Leave(Stored("SYSTEMPAGE"), "Load.htm")
                             Leave(LeadScrew.Replace("ORIENTATION=2~~30~", "ORIENTATION=2~~120~"), "System.htm")
                             Assert.Equal({"Invalid Orientation value. " & vbCr & "Please specify Orientation in the range of -90 deg to +90 deg."}, Messages)
                             Assert.EndsWith("\Load.htm", Url())
                             Assert.Equal("2~~120~2~2~true", Param(Stored("LOADPAGE"), "ORIENTATION"))

                             Messages.Clear()
                             Leave(LeadScrew.Replace("ORIENTATION=2~~30~", "ORIENTATION=2~~-30~"), "System.htm")
                             Assert.Empty(Messages)
                             Assert.EndsWith("\System.htm", Url())
                             Assert.Equal("2~~330~2~2~true", Param(Stored("LOADPAGE"), "ORIENTATION"))
                             Leave(Stored("SYSTEMPAGE"), "Load.htm")
                             Assert.Contains("LoadOrientation.SetEditValue(-30);", Shown("Load.htm"))
                         End Sub)
    End Sub

    ' LoadMSLoad: going from a linear to a rotary load asks, and OK resets the motion profile.
    <Fact>
    Public Sub LoadMSLoad_ToARotaryLoad_AsksAndResetsTheMotion()
        Run("LEADSCREW", Sub()
                             EnterMove()
                             Leave(Edit(Stored("SYSTEMPAGE"), "LOAD_TYPE", "CYLINDER", "APPLICATION_TYPE", "ROTARY"), "webcdbroker:LoadMSLoad(CYLINDER,LINEAR)")
                             Assert.Equal({"Change of Load from Linear type to Rotary type has been detected! " & vbCr & "This will cause a entire Profile page to reset."}, Messages)
                             Assert.Equal("", Stored("PROFILEPAGE"))
                             Assert.EndsWith("\Load.htm", Url())
                             Assert.Contains("<p>Cylinder load</p>", Shown("Load.htm"))
                         End Sub)
    End Sub

    ' ResetAllProfile: a rotary load chosen over a linear one drops the motion and shows the system page again.
    <Fact>
    Public Sub ResetAllProfile_DropsTheMotionAndShowsTheSystemPage()
        Run("LEADSCREW", Sub()
                             EnterMove()
                             Leave(Edit(Stored("SYSTEMPAGE"), "LOAD_TYPE", "ROTARYTABLE", "APPLICATION_TYPE", "ROTARY"), "webcdbroker:ResetAllProfile(ROTARYTABLE,'LINEAR')")
                             Assert.Equal("", Stored("PROFILEPAGE"))
                             Assert.EndsWith("\System.htm", Url())
                             Assert.Contains("objLoadType[4].checked = true", Shown("System.htm"))
                             Assert.Empty(Messages)
                         End Sub)
    End Sub

    ' ChangeToRotary and ChangeToLinear: both ask before the motion is reset and go to the load
    ' page; Cancel keeps the motion, OK drops it and makes the system rotary or linear.
    <Fact>
    Public Sub ChangeToRotaryAndToLinear_AskBeforeTheMotionIsReset()
        Run("LEADSCREW", Sub()
                             EnterMove()
                             Reply = "Cancel"
                             Leave(Edit(Stored("SYSTEMPAGE"), "LOAD_TYPE", "CYLINDER", "APPLICATION_TYPE", "ROTARY"), "webcdbroker:ChangeToRotary()")
                             Assert.Equal({"Change of Load from Linear type to Rotary type has been detected! " & vbCr & "This will cause a entire Profile page to reset."}, Messages)
                             Assert.Equal(IndexMove, Stored("PROFILEPAGE"))
                             Assert.EndsWith("\Load.htm", Url())

                             Messages.Clear()
                             Reply = "OK"
                             Leave(Loads("CYLINDER")(0), "webcdbroker:ChangeToLinear()")
                             Assert.Equal({"Change of Load from Rotary type to Linear type has been detected! " & vbCr & "This will cause a entire Profile page to reset."}, Messages)
                             Assert.Equal("", Stored("PROFILEPAGE"))
                             Assert.EndsWith("\Load.htm", Url())
                             Assert.Equal("1~LINEAR~0~0~0~true", Param(Stored("SYSTEMPAGE"), "APPLICATION_TYPE"))

                             ' With the motion reset there is nothing to ask; the system turns rotary.
                             Messages.Clear()
                             Leave(Loads("LEADSCREW")(0), "webcdbroker:ChangeToRotary()")
                             Assert.Empty(Messages)
                             Assert.Equal("1~ROTARY~0~0~0~true", Param(Stored("SYSTEMPAGE"), "APPLICATION_TYPE"))
                         End Sub)
    End Sub

    ' ChangeToMultiSeg and ChangeToIndexing: the motion page's links switch PROFILE_TYPE.
    <Fact>
    Public Sub ChangeToMultiSegAndBackToIndexing_SwitchTheProfileType()
        Run("LEADSCREW", Sub()
                             Leave(Stored("SYSTEMPAGE"), "MultiSegmentMotion.htm")
                             Leave("", "webcdbroker:ChangeToMultiSeg()")
                             Assert.Equal("1~MULTISEG~0~0~0~true", Param(Stored("SYSTEMPAGE"), "PROFILE_TYPE"))
                             Assert.EndsWith("\MultiSegmentMotion.htm", Url())
                             Leave("", "webcdbroker:ChangeToIndexing()")
                             Assert.Equal("1~INDEXING~0~0~0~true", Param(Stored("SYSTEMPAGE"), "PROFILE_TYPE"))
                             Assert.EndsWith("\MultiSegmentMotion.htm", Url())
                             Assert.Empty(Messages)
                         End Sub)
    End Sub

    ' ChangeSelection: the motor selection by database or user-defined motors.
    <Fact>
    Public Sub ChangeSelection_SetsTheSelectionType()
        Run("LEADSCREW", Sub()
                             Follow("webcdbroker:ChangeSelection(USERDEFINED)")
                             Assert.Equal("1~USERDEFINED~0~0~0~true", Param(Stored("SYSTEMPAGE"), "SELECTION_TYPE"))
                             Follow("webcdbroker:ChangeSelection(DATABASE)")
                             Assert.Equal("1~DATABASE~0~0~0~true", Param(Stored("SYSTEMPAGE"), "SELECTION_TYPE"))
                             Assert.EndsWith("\System.htm", Url())
                         End Sub)
    End Sub

    ' ValidateSizingStore: leaving the system page with other reducer and load types drops the
    ' reducer and load entered for the old ones.
    <Fact>
    Public Sub SystemPage_OtherTypes_DropTheReducerAndLoadOfTheOldOnes()
        Run("LEADSCREW", Sub()
                             Leave(Stored("SYSTEMPAGE"), "Reduction.htm")
                             Leave(Reducers, "webcdbroker:LoadReducer(REDUCER1,BELTPULLEY)")
                             Leave(Reducers & Gears("BELTPULLEY")(0), "Load.htm")
                             Leave(LeadScrew, "System.htm")

                             Leave(Edit(Stored("SYSTEMPAGE"), "REDUCER1_TYPE", "SPURGEAR", "LOAD_TYPE", "CONVEYOR"), "Load.htm")
                             Assert.Equal(Reducers, Stored("REDUCTIONPAGE"))
                             Assert.Equal("", Stored("LOADPAGE"))
                             Assert.Contains("LoadObjCombo1.SetEditValue(0);", Shown("Load.htm"))
                         End Sub)
    End Sub

End Class
