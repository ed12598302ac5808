Imports System.Text.RegularExpressions

''' <summary>
''' Preferences, home page, About, Help and reference links, run
''' from the program's start through its pages, menus and broker as a person would.
''' </summary>
Public Class PreferencesHomeHelpTests

    ' What the units page's script hands over for English units, and the other two preference pages' values.
    Const EnglishUnits As String = "CmpSizeUnitsSelection=DATA0='sellaro.units.UnitSelection<>EntityID8=2~~0.0~4~8~true<>EntityID26=2~~0.0~4~26~true<>EntityID1=2~~0.0~4~1~true<>UNITSYSTEM=1~ENGLISH~0~0~0~true<>'#$@#!!#"
    Const Margins As String = "SAFEMARG_RATIO=1~5~0~0~0~true<>SAFEMARG_PEAK_TORQUE=1~20~0~0~0~true<>SAFEMARG_CONT_TORQUE=1~25~0~0~0~true<>SAFEMARG_SPEED=1~10~0~0~0~true<>SAFEMARG_SHUNT=1~12~0~0~0~true<>"
    Const UserInfo As String = "CmpSizeUserInfo=DATA0='quavavia.sizing.MSUserInfo<>APPLNAME=1~Press feed~0~1~999~false<>COMPANYNAME=1~Acme Tools~0~1~999~false<>CONTACTNAME=1~Ann Lee~0~1~999~false'#$@#!!#"
    ' A lead screw a person entered on the load page: 10 kg carriage, 5 mm/rev.
    Const LeadScrew As String = "CmpSizeMechanicalComponentParameters=COMP0='sellaro.sizing.LinearLoad<>LOAD=2~~0~1~8~false'#$@COMP4='quavavia.mechanicalcomponent.MSLeadScrew<>CAR_MASS=2~~10~1~8~true<>PITCH=2~~5~2~26~true'#$@#!!#"

    ''' <summary>
    ''' Settings file that the home-page preference links rewrite; FromTheStart restores its text
    ''' after each job, and the in-project preferences test compares it before and after.
    ''' </summary>
    Private Shared ReadOnly Ini As String = OutputFolder & "/SystemSizing.ini"
    ''' <summary>
    ''' Named by STANDIN_LOG only in the tests that check calls handed to the shell or to help;
    ''' HandedOver reads it and FromTheStart deletes it.
    ''' </summary>
    Private Shared ReadOnly StandInLog As String = Path.Combine(Path.GetTempPath(), "PreferencesHomeHelpTests.log")

    ''' <summary>
    ''' Runs a job from the program's start and puts back the files the program writes. Module General
    ''' and the unit defaults are set as a new process has them first and again afterwards (the test host
    ''' keeps them from one start to the next).
    ''' </summary>
    Private Shared Sub FromTheStart(ByVal job As Action, Optional ByVal beforeStart As Action = Nothing)
        ' Holds the text of each file the program may rewrite, read before anything runs; if one
        ' of these files is missing, ReadAllText throws here, before the program starts.
        Dim kept As New Dictionary(Of String, String)
        For Each name As String In {Ini, OutputFolder & "/Presentation/SystemSizing/JS/SystemSizingMRU.xml", OutputFolder & "/Presentation/SystemSizing/JS/MultiAxisDetail.xml", OutputFolder & "/Presentation/SystemSizing/JS/PowerSizing.xml"}
            kept(name) = File.ReadAllText(name)
        Next
        ' The job may replace Answer with a dialog handler of its own, so the old one is put back
        ' in Finally and the next test still fails on unexpected dialogs.
        Dim answering As Action(Of Form) = Answer
        OnUiThread(Sub()
                       Try
                           ' beforeStart runs after the files are kept, so whatever it writes (the
                           ' MRU list of the recent-projects test) is read by the starting program
                           ' and undone afterwards.
                           If beforeStart IsNot Nothing Then beforeStart()
                           ' The lambda reads Answer when each dialog appears rather than
                           ' capturing it now, so an Answer the job assigns later is the one used.
                           StartProgram(Sub(f) Answer(f))
                           job()
                       Finally
                           Answer = answering
                           ' Drops the default about form so that a later start shows a new
                           ' instance rather than this run's one.
                           My.Forms.frmAbout = Nothing
                           StopProgram()
                           For Each pair In kept
                               File.WriteAllText(pair.Key, pair.Value)
                           Next
                           ' Logging stops and the log file goes, so a later test's HandedOver
                           ' starts from an empty string.
                           Environment.SetEnvironmentVariable("STANDIN_LOG", Nothing)
                           File.Delete(StandInLog)
                       End Try
                   End Sub)
    End Sub

    ''' <summary>The document url of a page of the program's folder, as the browser gives it.</summary>
    Private Shared Function PageUrl(ByVal page As String) As String
        Return "file://" & (OutputFolder & page).Replace("/", "\")
    End Function

    ''' <summary>A parameter of a stored page string: its value and unit id.</summary>
    Private Shared Function Param(ByVal pageString As String, ByVal name As String) As Tuple(Of Double, Integer)
        ' Matches name=digit~text~value~unit~, so for "CAR_MASS=2~~10~1~8~true" the groups are 10
        ' and 1. The name is used as a regex pattern and the first match anywhere wins; with no
        ' match both groups are empty and Double.Parse throws FormatException.
        Dim found As Match = Regex.Match(pageString, name & "=\d~[^~]*~([^~]*)~(\d+)~")
        Return Tuple.Create(Double.Parse(found.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), Integer.Parse(found.Groups(2).Value))
    End Function

    ''' <summary>The calls the shell32 and hhctrl stand-ins were handed since logging began.</summary>
    Private Shared Function HandedOver() As String
        ' An absent log means nothing was handed over, which the missing-files test checks as "".
        Return If(File.Exists(StandInLog), File.ReadAllText(StandInLog), "")
    End Function

    Private Shared Sub Press(ByVal f As Form, ByVal button As String)
        ' Searches only the form's direct children, unlike ChooseFile's AllControls; First throws
        ' when no button has exactly that text.
        f.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
    End Sub

    Private Shared Sub ToSystemSizingHome()
        ' Goes through the main home page first, as a person would, before the system sizing home
        ' page.
        Follow("/Presentation/Home.htm")
        Follow("/Presentation/SystemSizing/Home.htm")
    End Sub

    Private Shared Sub ToLoadPageOfANewProject()
        ToSystemSizingHome()
        Follow("webcdbroker:ProjNew(LEADSCREW)")
        ' AxisOpen here has no LOAD argument, so the load page is followed by path next.
        Follow("webcdbroker:AxisOpen(Axis%201)")
        Follow("/Presentation/SystemSizing/Load.htm")
        ' Leaves the lead screw on the load page, so the next broker link that leaves the page
        ' takes it as the entered load.
        SetPageData(LeadScrew)
    End Sub

    <Fact>
    Public Sub PreferencesSetOnTheHomePageGoToTheIniAndTheNextProject()
        FromTheStart(Sub()
                         ToSystemSizingHome()
                         Follow("/Presentation/SystemSizing/Pref_Units.htm")
                         SetPageData(EnglishUnits)
                         Follow("webcdbroker:UpdateAppUnitSystem()")
                         ' With no project open, the unit update returns the browser to the system
                         ' sizing home page.
                         Assert.EndsWith("\SystemSizing\HOME.HTM", Url(), StringComparison.OrdinalIgnoreCase)

                         Follow("/Presentation/SystemSizing/Pref_App.htm")
                         ' The page shows the margins of the INI.
                         Assert.Contains("SetSingleParameter('SAFEMARG_PEAK_TORQUE','15');", File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/Pref_App.htm"))
                         SetPageData(Margins)
                         Follow("webcdbroker:UpdateAppSafetyMargin()")
                         Follow("/Presentation/SystemSizing/Pref_User.htm")
                         SetPageData(UserInfo)
                         Follow("webcdbroker:UpdateUserInfoSystem()")
                         Assert.EndsWith("\SystemSizing\HOME.HTM", Url(), StringComparison.OrdinalIgnoreCase)

                         ' Each update writes its page string verbatim after its own key, one INI
                         ' line per preference page.
                         Dim lines As String() = File.ReadAllLines(Ini)
                         Assert.Contains("Unit=" & EnglishUnits, lines)
                         Assert.Contains("SafetyMargin=" & Margins, lines)
                         Assert.Contains("UserInfo=" & UserInfo, lines)

                         ' The new project takes its unit, user and system pages from the INI; the
                         ' system page begins with the margins and goes on with APPLICATION_NAME.
                         Follow("webcdbroker:ProjNew(LEADSCREW)")
                         Follow("webcdbroker:AxisOpen(Axis%201)")
                         Assert.Equal(EnglishUnits, Stored("UNITPAGE"))
                         Assert.Equal(UserInfo, Stored("USERINFOPAGE"))
                         Assert.Contains(Margins & "APPLICATION_NAME=", Stored("SYSTEMPAGE"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub PreferencesInsideAProjectChangeTheOpenAxisNotTheIni()
        FromTheStart(Sub()
                         ' Captured before any preference is set, to show that the in-project
                         ' updates leave the INI exactly as it was.
                         Dim before As String = File.ReadAllText(Ini)
                         ToLoadPageOfANewProject()

                         Follow("webcdbroker:AppPreferences()")
                         ' Inside a project the preferences link opens the units page instead of
                         ' going home.
                         Assert.EndsWith("\SystemSizing\PREF_UNITS.htm", Url(), StringComparison.OrdinalIgnoreCase)
                         SetPageData(EnglishUnits)
                         Follow("webcdbroker:UpdateAppUnitSystem()")
                         ' Back on the load page, which shows the same screw in inch and pound: 10 kg = 22.046 lb, 5 mm = 0.19685 in.
                         Assert.EndsWith("\SystemSizing\LOAD.HTM", Url(), StringComparison.OrdinalIgnoreCase)
                         Dim load As String = Stored("LOADPAGE")
                         ' Precision 3 compares both numbers rounded to three decimals, so 22.0462
                         ' matches a stored 22.046; both parameters also move to unit id 4.
                         Assert.Equal(22.0462, Param(load, "CAR_MASS").Item1, 3)
                         Assert.Equal(4, Param(load, "CAR_MASS").Item2)
                         Assert.Equal(0.196850, Param(load, "PITCH").Item1, 5)
                         Assert.Equal(4, Param(load, "PITCH").Item2)
                         ' The regenerated page file carries the converted value and the new unit
                         ' index in its script calls.
                         Dim page As String = File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/Load.htm")
                         Assert.Contains("LoadLoadMass.SetEditValue(22.046", page)
                         Assert.Contains("LoadLoadMass.SetCurrentUnitIndex(4);", page)

                         ' AppInfo1 opens the user page; after the update the browser returns to
                         ' the load page, and the user info lands only in the open project's
                         ' store.
                         Follow("webcdbroker:AppInfo1()")
                         Assert.EndsWith("\SystemSizing\Pref_User.htm", Url(), StringComparison.OrdinalIgnoreCase)
                         SetPageData(UserInfo)
                         Follow("webcdbroker:UpdateUserInfoSystem()")
                         Assert.EndsWith("\SystemSizing\LOAD.HTM", Url(), StringComparison.OrdinalIgnoreCase)
                         Assert.Equal(UserInfo, Stored("USERINFOPAGE"))
                         Assert.Equal(EnglishUnits, Stored("UNITPAGE"))
                         Assert.Equal(before, File.ReadAllText(Ini))
                     End Sub)
    End Sub

    <Fact>
    Public Sub HomePageListsRecentProjectsAndEnteringItKeepsOnlySystemAndUnits()
        ' An earlier session saved one project.
        Dim mru As Action = Sub() File.WriteAllText(OutputFolder & "/Presentation/SystemSizing/JS/SystemSizingMRU.xml",
                                                    "<MRULIST><MRU><ProjName AxisCount=""1"" Location=""/home/ann/Press Line.mpj"">Press Line</ProjName><AxisComponent>LEADSCREW</AxisComponent></MRU></MRULIST>")
        FromTheStart(Sub()
                         ' With one saved MRU entry, the first recent-file item shows its name as
                         ' text and its path as Tag, and the second item stays hidden.
                         Dim recent As ToolStripMenuItem = My.Forms.MDIParent_Renamed._mnuFileList_0
                         Assert.Equal("Press Line", recent.Text)
                         Assert.Equal("/home/ann/Press Line.mpj", recent.Tag)
                         Assert.False(My.Forms.MDIParent_Renamed._mnuFileList_1.Available)

                         ToSystemSizingHome()
                         Dim home As String = File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/Home.htm")
                         ' The home page is assembled from these three templates, each found in it
                         ' after trimming.
                         For Each template As String In {"HomePage.htm", "Home_LeftNav.htm", "Home_TabBar.htm"}
                             Assert.Contains(File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/Template/" & template).Trim(), home)
                         Next
                         Assert.True(My.Forms.MDIParent_Renamed.mnuFileNew.Enabled)

                         ' An axis with a load, in units of its own.
                         ToLoadPageOfANewProject()
                         Follow("webcdbroker:AppPreferences()")
                         SetPageData(EnglishUnits)
                         Follow("webcdbroker:UpdateAppUnitSystem()")
                         Dim system As String = Stored("SYSTEMPAGE")
                         ' Before the home button, the load page string holds the screw;
                         ' afterwards it is reset to the bare "#!!#" ending that closes the page
                         ' strings here.
                         Assert.NotEqual("#!!#", Stored("LOADPAGE"))
                         ' The home button of the toolbar page: the store keeps only the system and unit pages.
                         Follow("webcdbroker:ResetToolBar()")
                         ' The home button returns to the program's main home page, not to the
                         ' system sizing one.
                         Assert.Equal(PageUrl("/Presentation/Home.htm"), Url())
                         Assert.Equal("#!!#", Stored("LOADPAGE"))
                         Assert.Equal(system, Stored("SYSTEMPAGE"))
                         Assert.Equal(EnglishUnits, Stored("UNITPAGE"))
                         ' Leaving system sizing also clears the flag and disables File > New.
                         Assert.False(General.bInsideSystemSizing)
                         Assert.False(My.Forms.MDIParent_Renamed.mnuFileNew.Enabled)
                     End Sub, mru)
    End Sub

    <Fact>
    Public Sub AboutShowsTheReleaseFromMenuAndPages()
        FromTheStart(Sub()
                         Dim seen As New List(Of String)
                         ' The cast throws for any dialog other than the about form, and
                         ' WhileAnswering rethrows that to the test.
                         Answer = Sub(f)
                                      Dim about As frmAbout = f
                                      seen.Add(about.lblTitle.Text & " | " & about.lblRelease.Text)
                                      about.cmdOK.PerformClick()
                                  End Sub
                         WhileAnswering(AddressOf My.Forms.MDIParent_Renamed.mnuHelpAbout.PerformClick)
                         ToSystemSizingHome()
                         Follow("webcdbroker:CallFileAbout()")
                         ' One entry comes from the menu and one from the page link, with the same
                         ' title and release text.
                         Assert.Equal({"NordaZa Version 5.2 | Release 5.2, 2024-01-15", "NordaZa Version 5.2 | Release 5.2, 2024-01-15"}, seen)

                         ' The page's about link shows it without waiting for it.
                         Follow("webcdbroker:LaunchAbout()")
                         ' LaunchAbout shows the form without waiting, so WhileAnswering, which
                         ' answers only modal forms, leaves it open and the test closes it.
                         Dim shown As frmAbout = My.Forms.frmAbout
                         Assert.True(shown.Visible)
                         Assert.False(shown.Modal)
                         shown.cmdOK.PerformClick()
                         Assert.False(shown.Visible)
                     End Sub)
    End Sub

    <Fact>
    Public Sub HelpOpensTheTopicOfThePageShown()
        FromTheStart(Sub()
                         Environment.SetEnvironmentVariable("STANDIN_LOG", StandInLog)
                         ToSystemSizingHome()
                         ' Clicked through ClickTool so that the toolbar's ItemClicked handler
                         ' runs; this fifth item gives the first logged help call, with topic 1 of
                         ' the home page, and AppHelp on the load page gives the second.
                         ClickTool(My.Forms.MDIParent_Renamed.Toolbar1.Items(4))
                         ToLoadPageOfANewProject()
                         Follow("webcdbroker:AppHelp()")
                         ' The help file ships with the program. 15 is HH_HELP_CONTEXT; 1 is the home page, 12 the lead screw load.
                         Assert.Equal({"HtmlHelpA " & OutputFolder & "\Help\MotionSolution.chm 15 1", "HtmlHelpA " & OutputFolder & "\Help\MotionSolution.chm 15 12"}, HandedOver().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
                     End Sub)
    End Sub

    <Fact>
    Public Sub ReferenceLinksCopyTheFileOrHandItToTheShell()
        ' A temporary folder standing for the reference disc; Finally deletes it with its files.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "NordaZa Asset CD")
        Dim manual As String = Path.Combine(folder, "Drive Manual.pdf")
        Dim saved As String = Path.Combine(folder, "Saved Manual.pdf")
        Dim viewer As String = "PowerPointViewer.Show.11\shell\Show\command"
        Directory.CreateDirectory(folder)
        File.WriteAllText(manual, "manual")
        ' The default value of this class key is the command LaunchPPS hands to the shell, with
        ' the file path in place of %1, as the second logged call shows.
        Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(viewer).SetValue("", """/opt/pptview/PPTVIEW.EXE"" ""%1""")
        Try
            FromTheStart(Sub()
                             Environment.SetEnvironmentVariable("STANDIN_LOG", StandInLog)
                             ToSystemSizingHome()
                             Dim offered As String = Nothing
                             Answer = Sub(f)
                                          offered = FileNameBox(f).Text
                                          ' The file dialog proposes only the file name; the
                                          ' answer saves under another name in the same folder,
                                          ' and the saved file's text shows the manual was copied.
                                          ChooseFile(f, saved)
                                      End Sub
                             ' Spaces go into broker links as %20, which the program reads back as
                             ' spaces.
                             Follow("webcdbroker:SaveRefInfoFile(" & manual.Replace(" ", "%20") & ")")
                             Assert.Equal("Drive Manual.pdf", offered)
                             Assert.Equal("manual", File.ReadAllText(saved))

                             Follow("webcdbroker:LaunchEXE(" & manual.Replace(" ", "%20") & ")")
                             Follow("webcdbroker:LaunchPPS(" & manual.Replace(" ", "%20") & ")")
                             Follow("webcdbroker:AppTut()")
                             Dim tutorial As String = OutputFolder & "\Presentation\SystemSizing\Sizing Tutorial\SizingTut.htm"
                             ' The page's path reaches the shell with backslashes, as on Windows.
                             Dim onCD As String = manual.Replace("/", "\")
                             ' LaunchEXE and AppTut hand over the path with empty parameters,
                             ' hence the trailing space; LaunchPPS hands over the viewer command
                             ' with the path quoted.
                             Assert.Equal({"ShellExecuteA Open " & onCD & " ", "ShellExecuteA Open ""/opt/pptview/PPTVIEW.EXE"" """ & onCD & """", "ShellExecuteA Open " & tutorial & " "}, HandedOver().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
                             Assert.True(File.Exists(tutorial))
                         End Sub)
        Finally
            ' False keeps the delete from throwing when the key is absent; this cleanup runs even
            ' when the job fails.
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("PowerPointViewer.Show.11", False)
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub MissingReferenceFilesShowCDNotFoundOrAskForTheDisk()
        ' A file in the disc folder that these tests never write, with %20 already in place of its
        ' spaces for the links.
        Dim missing As String = Path.Combine(Path.GetTempPath(), "NordaZa Asset CD", "Intro.avi").Replace(" ", "%20")
        FromTheStart(Sub()
                         Environment.SetEnvironmentVariable("STANDIN_LOG", StandInLog)
                         For Each link As String In {"SaveRefInfoFile", "LaunchAVI"}
                             ' Each link starts again from the home page, and both links end on
                             ' the CD-not-found page without showing a dialog.
                             ToSystemSizingHome()
                             Follow("webcdbroker:" & link & "(" & missing & ")")
                             Assert.Equal(PageUrl("/Presentation/CDNotFound.htm"), Url())
                         Next

                         Dim messages As New List(Of String)
                         Answer = Sub(f)
                                      messages.Add(MessageText(f))
                                      ' Presses No when the box offers it and OK otherwise,
                                      ' recording each box's text first.
                                      Press(f, If(f.Controls.OfType(Of Button)().Any(Function(b) b.Text = "No"), "No", "OK"))
                                  End Sub
                         Follow("webcdbroker:LaunchXLS(" & missing & ")")
                         Follow("webcdbroker:LaunchPPS(" & missing & ")")
                         ' One box per link: the first asks for the disc and the second reports
                         ' the viewer missing, while the empty log shows that neither call reached
                         ' the shell.
                         Assert.Equal(2, messages.Count)
                         Assert.Contains("Please insert NordaZa Asset CD", messages(0))
                         Assert.Contains("could not find Microsoft PowerPoint Viewer", messages(1))
                         Assert.Equal("", HandedOver())
                     End Sub)
    End Sub

End Class
