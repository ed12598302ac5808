Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Projects and axes from the program's start:
''' new, axes, save, open, delete, close. Dialogs are answered as a
''' person would: a message box by its button, a file dialog by typing the file name and clicking
''' Save or Open, frmGetAxisName by typing a name and clicking OK.
''' </summary>
Public Class ProjectTests
    Implements IDisposable

    ' The program's files that these jobs write, kept as they were before each test.
    Shared ReadOnly Written As String() = {"/SystemSizing.ini", "/Presentation/SystemSizing/JS/SystemSizingMRU.xml",
        "/Presentation/SystemSizing/JS/MultiAxisDetail.xml", "/Presentation/SystemSizing/JS/PowerSizing.xml"}
    ReadOnly kept As String() = Written.Select(Function(f) File.ReadAllText(OutputFolder & f)).ToArray()
    ' Where the person keeps project files (kept from test to test: the file dialogs start in the
    ' folder used last).
    ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ProjectTests")).FullName & "/"

    ' The system page as the person leaves it: brake chosen.
    Shared ReadOnly WithBrake As Func(Of String, String) = Function(s) s.Replace("WITH_BRAKE=1~No", "WITH_BRAKE=1~Yes")
    ' The load page of a lead screw as the person fills it in: 50 kg on a 5 mm screw.
    Const LeadScrewLoad As String = "COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~50~1~8~true<>THRUST=2~~0~1~9~true'#$@COMP4='quavavia.mechanicalcomponent.MSLeadScrew<>PITCH=2~~5~2~26~true<>EFFICIENCY=2~~90~1~999~true<>CAR_MASS=2~~5~1~8~true<>INERTIA=2~~20~1~11~true<>COUPLING_INERTIA=2~~5~1~11~true<>COF_FRICTION=2~~0.1~1~999~true<>ORIENTATION=2~~0~2~2~true<>LS_THRUST=2~~0~1~9~true<>PL_TORQUE=2~~0~3~10~true'#$@#!!#"

    ' What the person was asked, in turn (a message box's text, another dialog's title), and the
    ' answers they give in turn: a button's text, a file name, an axis name.
    ReadOnly asked As New List(Of String)
    ReadOnly replies As New Queue(Of String)

    Public Sub Dispose() Implements IDisposable.Dispose
        For i As Integer = 0 To Written.Length - 1
            File.WriteAllText(OutputFolder & Written(i), kept(i))
        Next
        Array.ForEach(Directory.GetFiles(folder), AddressOf File.Delete)
    End Sub

    Sub Reply(ByVal f As Form)
        Dim message As String = MessageText(f)
        asked.Add(If(message Is Nothing, f.Text, message.Trim()))
        If replies.Count = 0 Then
            f.Close()
            Return
        End If
        Dim reply As String = replies.Dequeue()
        Dim button As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = reply)
        If button Is Nothing AndAlso TypeOf f Is frmGetAxisName Then
            CType(f, frmGetAxisName).TextBox1.Text = reply
            button = CType(f, frmGetAxisName).Button1
        ElseIf button Is Nothing Then
            ChooseFile(f, reply)
            Return
        End If
        ' A dialog that the click shows in turn is answered by WhileAnswering.
        button.PerformClick()
    End Sub

    ''' <summary>Runs a job on the started program, then stops the program, leaving no project open.</summary>
    Sub Run(ByVal job As Action)
        Dim answering As Action(Of Form) = Answer
        OnUiThread(Sub()
                       Try
                           job()
                       Finally
                           objProjectHandler.DeleteTempFiles()
                           Answer = answering
                           StopProgram()
                       End Try
                   End Sub)
    End Sub

    ''' <summary>
    ''' Starts the program and goes to System Sizing's home page. The test host keeps the program's
    ''' modules from one start to the next; a new process has no project open.
    ''' </summary>
    Sub Start()
        StartProgram(AddressOf Reply)
        Answer = AddressOf Reply
        Follow("/Presentation/Home.htm")
        Follow("/Presentation/SystemSizing/Home.htm")
    End Sub

    ''' <summary>
    ''' Starts the program as `mono GaldeMex.exe file` (after a start by StartProgram, whose
    ''' StopProgram gives the test host its arguments back). frmMain's Load opens the file.
    ''' </summary>
    Sub StartWith(ByVal fileName As String)
        Dim host As String() = Environment.GetCommandLineArgs()
        AsANewProcess()
        mono_runtime_set_main_args(2, {OutputFolder & "/GaldeMex.exe", fileName})
        Try
            Do While My.Forms.MDIParent_Renamed.PrevInstance()
                Thread.Sleep(500)
            Loop
            WhileAnswering(Sub() My.Forms.frmMain.Show())
        Finally
            mono_runtime_set_main_args(host.Length, host)
        End Try
    End Sub

    Private Shared Function Main() As MDIParent_Renamed
        Return My.Forms.MDIParent_Renamed
    End Function

    Shared Function Shown() As String
        Return Path.GetFileName(My.Forms.frmMain.WebBrowser1.Document.url.Replace("\", "/"))
    End Function

    Shared Function Axes() As String
        Return String.Join(",", objProjectHandler.strAxisNamesArr.ToArray())
    End Function

    ''' <summary>MultiAxisDetail.xml's project and axes (name, DISPLAY, LOAD), then PowerSizing.xml's axes.</summary>
    Shared Function Listed() As String
        Dim detail As String = File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/JS/MultiAxisDetail.xml")
        Dim power As String = File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/JS/PowerSizing.xml")
        Return Regex.Match(detail, "<PROJECT NAME=""([^""]*)""").Groups(1).Value & ": " &
            String.Join(",", From m As Match In Regex.Matches(detail, "<AXISNAME DISPLAY=""(\w+)"">([^<]*)</AXISNAME>.*?<LOAD>([^<]*)</LOAD>", RegexOptions.Singleline) Select m.Groups(2).Value & " " & m.Groups(1).Value & " " & m.Groups(3).Value) &
            " / " & String.Join(",", From m As Match In Regex.Matches(power, "<AXISNAME>([^<]*)</AXISNAME>") Select m.Groups(1).Value)
    End Function

    Shared Function TempAxes() As String
        Return String.Join(",", objProjectHandler.strAxisNamesArr.ToArray().Where(Function(a) File.Exists(Path.GetTempPath() & a & ".msz")))
    End Function

    ''' <summary>The recent-file items of the File menu that are shown: text and path.</summary>
    Shared Function Recent() As String
        Return String.Join(",", {Main()._mnuFileList_0, Main()._mnuFileList_1, Main()._mnuFileList_2}.Where(Function(m) m.Available).Select(Function(m) m.Text & "=" & CStr(m.Tag)))
    End Function

    ''' <summary>SystemSizingMRU.xml's entries: name, axis count and the axes' loads.</summary>
    Shared Function MruNames() As String
        Dim mru As String = File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/JS/SystemSizingMRU.xml")
        Return String.Join(",", From m As Match In Regex.Matches(mru, "<ProjName AxisCount=""(\d+)""[^>]*>([^<]*)</ProjName>((?:\s*<AxisComponent>[^<]*</AxisComponent>)*)")
                                Select m.Groups(2).Value & " " & m.Groups(1).Value & " " & String.Join("+", From c As Match In Regex.Matches(m.Groups(3).Value, "<AxisComponent>([^<]*)<") Select c.Groups(1).Value))
    End Function

    Const SaveQuestion As String = "Do you want to save the changes ?"

    ' A new project starts as Untitled Project with Axis 1 of the chosen load; New with a
    ' changed project open asks first: Yes saves it (a new file is named in the save dialog),
    ' Cancel, or Yes and then Cancel in the save dialog, keeps it open.
    <Fact>
    Public Sub NewProject_StartsWithAxis1_AndOffersToSaveTheOpenOne()
        Run(Sub()
                Start()
                Follow("webcdbroker:ProjNew(CONVEYOR)")
                Assert.Equal("MultiAxisPage.htm", Shown())
                Assert.Equal(strReleaseID & " - Untitled Project", Main().Text)
                Assert.Equal("Untitled Project: Axis 1 block CONVEYOR / Axis 1", Listed())
                Assert.Equal("Axis 1", TempAxes())

                Follow("webcdbroker:AxisNew(LEADSCREW)")
                replies.Enqueue("Yes")
                replies.Enqueue(folder & "Before New")
                ClickTool(Main().toolNew)
                Assert.Equal({SaveQuestion, "Save As"}, asked)
                Assert.StartsWith("MULTIAXIS*********************NUMBEROFAXIS=2", File.ReadAllText(folder & "Before New.mpj"))
                Assert.Equal(strReleaseID & " - Untitled Project", Main().Text)
                Assert.Equal("Untitled Project: Axis 1 block LEADSCREW / Axis 1", Listed())
                Assert.False(File.Exists(Path.GetTempPath() & "Axis 2.msz"))

                asked.Clear()
                Follow("webcdbroker:AxisNew(CONVEYOR)")
                replies.Enqueue("Cancel")
                WhileAnswering(Sub() Main().mnuFileNew.PerformClick())
                Assert.Equal({SaveQuestion}, asked)
                Assert.Equal("Axis 1,Axis 2", Axes())
                Assert.Equal("Axis 1,Axis 2", TempAxes())

                asked.Clear()
                replies.Enqueue("Yes")
                replies.Enqueue("Cancel")
                WhileAnswering(Sub() Main().mnuFileNew.PerformClick())
                Assert.Equal({SaveQuestion, "Save As"}, asked)
                Assert.Equal("Axis 1,Axis 2", TempAxes())
            End Sub)
    End Sub

    ' Axes are added and inserted as "Axis N", opened on each of their pages, saved when left,
    ' renamed (a name in use, whatever its case, or an empty one is refused), shown or hidden and
    ' deleted after confirmation; MultiAxisDetail.xml, PowerSizing.xml and the temp files follow.
    <Fact>
    Public Sub Axes_AreAddedOpenedLeftRenamedAndDeleted()
        Run(Sub()
                Start()
                WhileAnswering(Sub() Main().mnuFileNew.PerformClick())
                Follow("webcdbroker:AxisNew(CONVEYOR)")
                Follow("webcdbroker:AxisInsert(Axis%202)")
                Assert.Equal("Axis 1,Axis 3,Axis 2", Axes())
                Assert.Equal("Untitled Project: Axis 1 block LEADSCREW,Axis 3 block LEADSCREW,Axis 2 block CONVEYOR / Axis 1,Axis 3,Axis 2", Listed())
                Assert.Equal("Axis 1,Axis 3,Axis 2", TempAxes())

                For Each page As String() In {({"", "System.htm", "SYSTEMPAGE"}), ({",LOAD", "Load.htm", "LOADPAGE"}), ({",REDUCER", "Reduction.htm", "REDUCTIONPAGE"}), ({",PROFILE", "MultiSegmentMotion.htm", "PROFILEPAGE"})}
                    Follow("webcdbroker:AxisOpen(Axis%203" & page(0) & ")")
                    Assert.Equal(page(1), Shown())
                    Assert.Contains("Untitled Project - Axis 3", File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/" & page(1)))
                    SetPageData(Stored(page(2)))
                    Follow("webcdbroker:ExitAxis()")
                    Assert.Equal("MultiAxisPage.htm", Shown())
                Next
                Follow("webcdbroker:AxisOpen(Axis%203)")
                SetPageData(WithBrake(Stored("SYSTEMPAGE")).Replace("LOAD_TYPE=1~LEADSCREW", "LOAD_TYPE=1~RACKPINION"))
                Follow("webcdbroker:ExitAxis()")
                Assert.Contains("WITH_BRAKE=1~Yes", File.ReadAllText(Path.GetTempPath() & "Axis 3.msz"))
                Assert.Contains("APPLICATION_NAME=1~Axis 3~", File.ReadAllText(Path.GetTempPath() & "Axis 3.msz"))
                Assert.Contains("Axis 3 block RACKPINION", Listed())

                replies.Enqueue("axis 1")
                replies.Enqueue("OK")
                replies.Enqueue(" ")
                replies.Enqueue("OK")
                replies.Enqueue("Rack")
                Follow("webcdbroker:RenameAxis(Axis%203)")
                Assert.Equal({"Axis Name", "This Axis name already exists.", "Axis Name", "Please enter a valid Axis name.", "Axis Name"}, asked)
                Assert.Equal("Axis 1,Rack,Axis 2", Axes())
                Assert.Equal("Untitled Project: Axis 1 block LEADSCREW,Rack block RACKPINION,Axis 2 block CONVEYOR / Axis 1,Rack,Axis 2", Listed())
                Assert.Equal("Axis 1,Rack,Axis 2", TempAxes())
                Assert.False(File.Exists(Path.GetTempPath() & "Axis 3.msz"))

                Follow("webcdbroker:UpdateDisplayMode(Axis%201,none)")
                Assert.Contains("Axis 1 none LEADSCREW", Listed())

                asked.Clear()
                replies.Enqueue("No")
                Follow("webcdbroker:AxisDelete(Axis%202)")
                replies.Enqueue("Yes")
                Follow("webcdbroker:AxisDelete(Axis%201)")
                Assert.Equal({"Do you want to delete the axis ?", "Do you want to delete the axis ?"}, asked)
                Assert.Equal("Rack,Axis 2", Axes())
                Assert.Equal("Untitled Project: Rack block RACKPINION,Axis 2 block CONVEYOR / Rack,Axis 2", Listed())
                Assert.False(File.Exists(Path.GetTempPath() & "Axis 1.msz"))
                Assert.Equal("MultiAxisPage.htm", Shown())

                ' A new axis takes a row ID that no kept row has.
                Follow("webcdbroker:AxisNew(LEADSCREW)")
                Assert.Equal({"ROW2", "ROW1", "ROW3"}, From m As Match In Regex.Matches(File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/JS/PowerSizing.xml"), "<ID>([^<]*)</ID>") Select m.Groups(1).Value)
            End Sub)
    End Sub

    ' Save names an untitled project in the save dialog and writes the .mpj; Save As
    ' asks for a new name; each joins the recent files (SystemSizingMRU.xml, the File menu, newest
    ' first), and a recent-file item opens its project.
    <Fact>
    Public Sub SaveAndSaveAs_WriteTheProject_AndAddItToTheRecentFiles()
        Run(Sub()
                Start()
                Follow("webcdbroker:ProjNew(LEADSCREW)")
                replies.Enqueue(folder & "Saved Once")
                ClickTool(Main().toolSave)
                Assert.Equal({"Save As"}, asked)
                Dim axis As String = File.ReadAllText(Path.GetTempPath() & "Axis 1.msz")
                Assert.StartsWith("VERSION=5.2.1" & vbCrLf & "SYSTEMPAGE**********************CmpSizeSelectorParameters=", axis)
                Assert.Equal("MULTIAXIS*********************NUMBEROFAXIS=1" & vbCrLf & "APPLOADTYPE=SIZINGLOAD" & vbCrLf & vbCrLf &
                             "STARTAXIS************************AXISNAME=Axis 1" & vbCrLf & axis & "ENDAXIS************************Axis 1", File.ReadAllText(folder & "Saved Once.mpj"))
                Assert.Equal(strReleaseID & " - Saved Once", Main().Text)
                Assert.Equal("Saved Once: Axis 1 block LEADSCREW / Axis 1", Listed())
                Assert.StartsWith("Saved Once 1 LEADSCREW,", MruNames() & ",")
                Assert.StartsWith("Saved Once=" & folder & "Saved Once.mpj,", Recent() & ",")

                Follow("webcdbroker:AxisNew(CONVEYOR)")
                WhileAnswering(Sub() Main().mnuFileSave.PerformClick())
                Assert.StartsWith("MULTIAXIS*********************NUMBEROFAXIS=2", File.ReadAllText(folder & "Saved Once.mpj"))

                replies.Enqueue(folder & "Saved Twice")
                WhileAnswering(Sub() Main().mnuFileSaveAs.PerformClick())
                Assert.Equal({"Save As", "Save As"}, asked)
                Assert.Equal(File.ReadAllText(folder & "Saved Once.mpj"), File.ReadAllText(folder & "Saved Twice.mpj"))
                Assert.Equal(strReleaseID & " - Saved Twice", Main().Text)
                Assert.StartsWith("Saved Twice 2 LEADSCREW+CONVEYOR,Saved Once 2 LEADSCREW+CONVEYOR,", MruNames() & ",")
                Assert.StartsWith("Saved Twice=" & folder & "Saved Twice.mpj,Saved Once=" & folder & "Saved Once.mpj,", Recent() & ",")

                Follow("webcdbroker:ExitProj()")
                WhileAnswering(Sub() Main()._mnuFileList_1.PerformClick())
                Assert.Equal(strReleaseID & " - Saved Once", Main().Text)
                Assert.Equal("Axis 1,Axis 2", Axes())
                Assert.StartsWith("Saved Once=" & folder & "Saved Once.mpj,Saved Twice=" & folder & "Saved Twice.mpj,", Recent() & ",")
            End Sub)
    End Sub

    ' A cancelled save dialog writes nothing and leaves the project untitled; a file that is
    ' not a project, or a recent file that is gone, is refused and the open project stays.
    <Fact>
    Public Sub CancelledSaveAndRefusedFiles_LeaveTheOpenProjectAsItWas()
        Run(Sub()
                Start()
                Follow("webcdbroker:ProjNew(LEADSCREW)")
                replies.Enqueue("Cancel")
                WhileAnswering(Sub() Main().mnuFileSave.PerformClick())
                Assert.Empty(Directory.GetFiles(folder))
                Assert.Equal(strReleaseID & " - Untitled Project", Main().Text)

                File.WriteAllText(folder & "Notes.txt", "Motor for the press")
                replies.Enqueue(folder & "Notes.txt")
                replies.Enqueue("OK")
                ClickTool(Main().toolOpen)

                replies.Enqueue(folder & "Gone")
                Follow("webcdbroker:ProjSaveAs()")
                File.Delete(folder & "Gone.mpj")
                replies.Enqueue("OK")
                WhileAnswering(Sub() Main()._mnuFileList_0.PerformClick())
                Assert.Equal({"Save As", "Open", "File can not be open using NordaZa", "Save As", "File Not Found !"}, asked)
                Assert.Equal("Motor for the press", File.ReadAllText(folder & "Notes.txt"))
                Assert.Equal(strReleaseID & " - Gone", Main().Text)
                Assert.Equal("Axis 1", TempAxes())
                Assert.Equal("MultiAxisPage.htm", Shown())
            End Sub)
    End Sub

    ' A two-axis project saved, closed and opened again (File > Open) comes back with its axes
    ' and the same values on their pages; a copy that lacks the last axis's end line opens too.
    <Fact>
    Public Sub TwoAxisProject_SavedAndOpenedAgain_ShowsTheSamePages()
        Run(Sub()
                Start()
                Follow("webcdbroker:ProjNew(LEADSCREW)")
                Follow("webcdbroker:AxisOpen(Axis%201)")
                SetPageData(WithBrake(Stored("SYSTEMPAGE")))
                Follow("/Presentation/SystemSizing/Load.htm")
                SetPageData(LeadScrewLoad)
                Follow("webcdbroker:ExitAxis()")
                Follow("webcdbroker:AxisNew(CONVEYOR)")
                replies.Enqueue(folder & "Two Axes.mpj")
                Follow("webcdbroker:ProjSaveAs()")

                Follow("webcdbroker:AxisOpen(Axis%201)")
                Dim systemPage As String = File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/System.htm")
                SetPageData(Stored("SYSTEMPAGE"))
                Follow("/Presentation/SystemSizing/Load.htm")
                Dim loadPage As String = File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/Load.htm")
                SetPageData(Stored("LOADPAGE"))
                Follow("webcdbroker:ExitAxis()")
                Follow("webcdbroker:ExitProj()")
                Assert.Equal({"Save As"}, asked)
                Assert.Equal("Home.htm", Shown())
                Assert.Equal("", Axes())

                replies.Enqueue(folder & "Two Axes.mpj")
                WhileAnswering(Sub() Main().mnuFileOpen.PerformClick())
                Assert.Equal({"Save As", "Open"}, asked)
                Assert.Equal("MultiAxisPage.htm", Shown())
                Assert.Equal(strReleaseID & " - Two Axes", Main().Text)
                Assert.Equal("Two Axes: Axis 1 block LEADSCREW,Axis 2 none CONVEYOR / Axis 1,Axis 2", Listed())
                Follow("webcdbroker:AxisOpen(Axis%201)")
                Assert.Equal(systemPage, File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/System.htm"))
                Assert.Contains("WITH_BRAKE=1~Yes", Stored("SYSTEMPAGE"))
                SetPageData(Stored("SYSTEMPAGE"))
                Follow("/Presentation/SystemSizing/Load.htm")
                Assert.Equal(loadPage, File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/Load.htm"))
                Assert.Contains("PITCH=2~~5~2~26~true", Stored("LOADPAGE"))

                Dim saved As String = File.ReadAllText(folder & "Two Axes.mpj")
                File.WriteAllText(folder & "Cut Short.mpj", saved.Remove(saved.LastIndexOf("ENDAXIS")))
                Follow("webcdbroker:ExitAxis()")
                Follow("webcdbroker:ExitProj()")
                replies.Enqueue(folder & "Cut Short.mpj")
                WhileAnswering(Sub() Main().mnuFileOpen.PerformClick())
                Assert.Equal("Cut Short: Axis 1 block LEADSCREW,Axis 2 none CONVEYOR / Axis 1,Axis 2", Listed())
                Assert.Contains("LOAD_TYPE=1~CONVEYOR~", File.ReadAllText(Path.GetTempPath() & "Axis 2.msz"))
            End Sub)
    End Sub

    ' From the command line: a project given to the program opens on the project page;
    ' an application file (.msz, here written by the old single-application Save As) is offered
    ' for conversion, and Yes replaces it by a project of that name with one axis.
    <Fact>
    Public Sub CommandLine_OpensAProject_AndConvertsAnOldApplicationFile()
        Run(Sub()
                Start()
                Follow("webcdbroker:ProjNew(CONVEYOR)")
                Follow("webcdbroker:AxisNew(LEADSCREW)")
                replies.Enqueue(folder & "Given.mpj")
                Follow("webcdbroker:ProjSave()")
                Follow("webcdbroker:AxisOpen(Axis%201)")
                SetPageData(WithBrake(Stored("SYSTEMPAGE")))
                replies.Enqueue(folder & "Old Conveyor")
                Follow("webcdbroker:CallFileSaveAs()")
                Assert.True(File.Exists(folder & "Old Conveyor.msz"))
                objProjectHandler.DeleteTempFiles()
                StopProgram()

                StartWith(folder & "Given.mpj")
                Assert.Equal("MultiAxisPage.htm", Shown())
                Assert.Equal(strReleaseID & " - Given", Main().Text)
                Assert.Equal("Given: Axis 1 block CONVEYOR,Axis 2 none LEADSCREW / Axis 1,Axis 2", Listed())
                objProjectHandler.DeleteTempFiles()
                StopProgram()

                asked.Clear()
                replies.Enqueue("Yes")
                StartWith(folder & "Old Conveyor.msz")
                Assert.Equal({"MSZ file detected !"}, asked)
                Assert.False(File.Exists(folder & "Old Conveyor.msz"))
                Assert.StartsWith("MULTIAXIS*********************NUMBEROFAXIS=1" & vbCrLf & vbCrLf & "STARTAXIS************************AXISNAME=Axis 1" & vbCrLf & "VERSION=", File.ReadAllText(folder & "Old Conveyor.mpj"))
                Assert.Equal("MultiAxisPage.htm", Shown())
                Assert.Equal(strReleaseID & " - Old Conveyor", Main().Text)
                Assert.Equal("Old Conveyor: Axis 1 block CONVEYOR / Axis 1", Listed())
                Follow("webcdbroker:AxisOpen(Axis%201)")
                Assert.Contains("WITH_BRAKE=1~Yes", Stored("SYSTEMPAGE"))
            End Sub)
    End Sub

    ' A project file is deleted only after confirmation, and leaves the recent files; the
    ' home page's "Open project" link then asks for the project to open.
    <Fact>
    Public Sub DeleteProject_AfterConfirmation_LeavesTheRecentFiles()
        Run(Sub()
                Start()
                Follow("webcdbroker:ProjNew(LEADSCREW)")
                replies.Enqueue(folder & "To Delete")
                Follow("webcdbroker:ProjSave()")
                Follow("webcdbroker:ExitProj()")
                File.Copy(folder & "To Delete.mpj", folder & "Kept.mpj")
                Dim link As String = "webcdbroker:ProjDelete(" & (folder & "To Delete.mpj").Replace(" ", "%20") & ")"

                replies.Enqueue("No")
                Follow(link)
                Assert.True(File.Exists(folder & "To Delete.mpj"))
                Assert.StartsWith("To Delete=" & folder & "To Delete.mpj,", Recent() & ",")

                replies.Enqueue("Yes")
                Follow(link)
                Assert.Equal({"Save As", "Do you want to delete the Project ?", "Do you want to delete the Project ?"}, asked)
                Assert.False(File.Exists(folder & "To Delete.mpj"))
                Assert.DoesNotContain("To Delete", MruNames())
                Assert.DoesNotContain("To Delete", Recent())
                Assert.Equal("HOME.htm", Shown())

                replies.Enqueue(folder & "Kept.mpj")
                Follow(Regex.Match(File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/Home.htm"), "href=""([^""]*)"">Open project").Groups(1).Value)
                Assert.Equal("Open", asked.Last())
                Assert.Equal(strReleaseID & " - Kept", Main().Text)
                Assert.Equal("MultiAxisPage.htm", Shown())
            End Sub)
    End Sub

    ' Closing the project (from an axis page) offers to save the changes, then drops the temp
    ' files and goes home; File > Exit asks as the close box does, and Cancel keeps the program
    ' and the project. (Yes or No there ends the process, which would end the test host.)
    <Fact>
    Public Sub CloseAndExit_OfferToSave_AndDropTheTempFiles()
        Run(Sub()
                Start()
                Follow("webcdbroker:ProjNew(LEADSCREW)")
                replies.Enqueue(folder & "Closing")
                ClickTool(Main().toolSave)
                Dim saved As String = File.ReadAllText(folder & "Closing.mpj")
                Follow("webcdbroker:AxisOpen(Axis%201)")
                SetPageData(WithBrake(Stored("SYSTEMPAGE")))
                replies.Enqueue("No")
                Follow("webcdbroker:ExitProj()")
                Assert.Equal({"Save As", SaveQuestion}, asked)
                Assert.Equal(saved, File.ReadAllText(folder & "Closing.mpj"))
                Assert.False(File.Exists(Path.GetTempPath() & "Axis 1.msz"))
                Assert.Equal("Home.htm", Shown())
                Assert.Equal(strReleaseID, Main().Text)

                Follow("webcdbroker:ProjOpen(" & (folder & "Closing.mpj").Replace(" ", "%20") & ")")
                Follow("webcdbroker:AxisNew(CONVEYOR)")
                replies.Enqueue("Yes")
                Follow("webcdbroker:ExitProj()")
                Assert.Equal({"Save As", SaveQuestion, SaveQuestion}, asked)
                Assert.StartsWith("MULTIAXIS*********************NUMBEROFAXIS=2", File.ReadAllText(folder & "Closing.mpj"))
                Assert.False(File.Exists(Path.GetTempPath() & "Axis 2.msz"))
                Assert.Equal("Home.htm", Shown())

                Follow("webcdbroker:ProjOpen(" & (folder & "Closing.mpj").Replace(" ", "%20") & ")")
                Follow("webcdbroker:AxisNew(CONVEYOR)")
                replies.Enqueue("Cancel")
                Dim closeCancelled As Boolean? = Nothing
                AddHandler Main().FormClosing, Sub(sender, e) closeCancelled = e.Cancel
                WhileAnswering(Sub() Main().mnuFileExit.PerformClick())
                Assert.True(closeCancelled)
                Assert.Equal(SaveQuestion, asked.Last())
                Assert.True(Main().Visible)
                Assert.Equal(strReleaseID & " - Closing", Main().Text)
                Assert.Equal("Axis 1,Axis 2,Axis 3", TempAxes())
            End Sub)
    End Sub

End Class
