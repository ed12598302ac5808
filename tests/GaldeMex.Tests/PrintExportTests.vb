Imports System.Text.RegularExpressions

''' <summary>
''' Print, export to Word and export of the motion profile to CSV on the
''' lead-screw axis of ProfileResultsTests with its fourth valid solution chosen: AKM-M2 on
''' MMC-SD-1.3-460 at 400 V, peak torque 1.854 of 10.93 N-m available, no shunt needed.
''' </summary>
Public Class PrintExportTests

    ' Where the person saves the exported files.
    Shared ReadOnly Chosen As String = Path.Combine(Path.GetTempPath(), "PrintExportTests")

    ' Dialogs met that were not expected.
    Shared ReadOnly Unexpected As New List(Of String)

    ''' <summary>A save dialog gets the chosen folder and the proposed name; asked to save a project left by an earlier run, the person answers No.</summary>
    Shared Sub AnswerAsAPerson(ByVal f As Form)
        Dim buttons As Button() = f.Controls.OfType(Of Button).ToArray()
        Dim no As Button = buttons.FirstOrDefault(Function(b) b.Text = "No")
        Dim name As ComboBox = FileNameBox(f)
        If no IsNot Nothing Then
            no.PerformClick()
        ElseIf name IsNot Nothing AndAlso f.Text.StartsWith("Save") Then
            Saved.Add(name.Text)
            ChooseFile(f, Path.Combine(Chosen, name.Text))
        Else
            Unexpected.Add(f.GetType().Name & ": " & f.Text)
            f.Close()
        End If
    End Sub

    ' The names the save dialogs proposed.
    Shared ReadOnly Saved As New List(Of String)

    ''' <summary>New lead-screw project, its axis with every motor and drive family, the load, the index move; the fourth valid solution is chosen on the results page.</summary>
    Shared Sub StartWithChosenMotor()
        ProfileResultsTests.StartWithLeadScrewAxis()
        Answer = AddressOf AnswerAsAPerson
        SetPageData(ProfileResultsTests.IndexMove)
        Follow("/Presentation/SystemSizing/Results.htm")
        Follow("webcdbroker:ShowResultsFor(3)")
        If Directory.Exists(Chosen) Then Directory.Delete(Chosen, True)
        Directory.CreateDirectory(Chosen)
    End Sub

    ''' <summary>The page's text without its tags, each run of white space one space.</summary>
    Shared Function PlainText(ByVal page As String) As String
        Return Regex.Replace(Regex.Replace(page, "<[^>]*>|&nbsp;", " "), "\s+", " ")
    End Function

    ''' <summary>The chosen solution's figures as the print and Word pages write them.</summary>
    Shared Sub AssertHoldsTheChosenSolution(ByVal page As String)
        Dim text As String = PlainText(page)
        For Each expected As String In {"Motor : AKM-M2", "Drive : MMC-SD-1.3-460", "Voltage : 400", "Shunt : Not Required", "Peak Torque Requirements : 1.854", "Torque Available : 10.93", "Appln. Cont. Torque of 0.7983 N-m at 163.2 rad/s"}
            Assert.Contains(expected, text)
        Next
    End Sub

    Shared Sub Run(ByVal job As Action)
        Unexpected.Clear()
        Saved.Clear()
        RunProgram(Sub()
                       job()
                       Assert.Empty(Unexpected)
                   End Sub)
    End Sub

    ' File > Print from the results page writes Printpage.htm from the whole axis; the page's
    ' script (openPrintpage, run here as it would) opens it in a new popup window.
    <Fact>
    Public Sub Print_WritesThePrintPageOfTheAxis_AndOpensItInANewPopup()
        Run(Sub()
                StartWithChosenMotor()
                Dim popups As Integer = Application.OpenForms.OfType(Of frmPopup).Count()
                WhileAnswering(Sub() My.Forms.MDIParent_Renamed.mnuFilePrint.PerformClick())
                AssertHoldsTheChosenSolution(File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/Printpage.htm"))

                My.Forms.frmMain.WebBrowser1.Document.parentWindow.open("Printpage.htm", "", "", False)
                Dim shown As frmPopup = Application.OpenForms.OfType(Of frmPopup).Last()
                Assert.Equal(popups + 1, Application.OpenForms.OfType(Of frmPopup).Count())
                Assert.EndsWith("Printpage.htm", shown.WebBrowser3.Document.url)
                ' A link of the popup's page to Sheffield.htm closes the popup.
                shown.WebBrowser3.Navigate("Sheffield.htm")
                Assert.DoesNotContain(shown, Application.OpenForms.OfType(Of frmPopup))
            End Sub)
    End Sub

    ' The rack and pinion's rows each name their own unit: the thrust in N after the masses in kg.
    <Fact>
    Public Sub Print_OfARackAndPinionAxis_NamesTheThrustsUnit()
        SystemLoadTests.Run("RACKPINION", Sub()
                                              SystemLoadTests.Leave(Stored("SYSTEMPAGE"), "Load.htm")
                                              SystemLoadTests.Leave(SystemLoadTests.Loads("RACKPINION")(0), "MultiSegmentMotion.htm")
                                              SystemLoadTests.Leave(ProfileResultsTests.IndexMove, "Results.htm")
                                              WhileAnswering(Sub() My.Forms.MDIParent_Renamed.mnuFilePrint.PerformClick())
                                              Dim text As String = PlainText(File.ReadAllText(OutputFolder & "/Presentation/SystemSizing/Printpage.htm"))
                                              Assert.Contains("Const Speed Thrust Force : 40 N ", text)
                                          End Sub)
    End Sub

    ' Export to Word: the person saves under the proposed name in a folder of theirs; Word opens
    ' the export page and saves it there; frmProgressBar's Open shows the document and closes.
    <Fact>
    Public Sub ExportToWord_SavesTheAxisReportWhereThePersonChose()
        Run(Sub()
                StartWithChosenMotor()
                Follow("webcdbroker:ExportToWord()")
                Assert.Equal({"Untitled Project - Axis 1"}, Saved)
                AssertHoldsTheChosenSolution(File.ReadAllText(Path.Combine(Chosen, "Untitled Project - Axis 1.doc")))

                Dim progress As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "frmProgressBar")
                Assert.Equal("Export to Word is complete.", AllControls(progress).Single(Function(c) c.Name = "lblExportStatus").Text)
                Assert.Equal("Untitled Project - Axis 1.doc", AllControls(progress).Single(Function(c) c.Name = "lblDocumentName").Text)
                AllControls(progress).OfType(Of Button).Single(Function(b) b.Name = "cmdOpen").PerformClick()
                Assert.DoesNotContain(progress, Application.OpenForms.Cast(Of Form))
            End Sub)
    End Sub

    ' Export profile to CSV in 8 slices of 0.1 s: up 0.5 x 4.5 x 0.1^2 = 22.5 mm, two slices of
    ' 0.45 x 0.1 = 45 mm, down 22.5 mm, then the dwell.
    <Fact>
    Public Sub ExportProfileToCSV_WritesTheMoveInTimeSlices()
        Run(Sub()
                StartWithChosenMotor()
                Follow("/Presentation/SystemSizing/MultiSegmentMotion.htm")
                Follow("webcdbroker:ExportProfileToCSV(8)")
                Assert.Equal({"Untitled Project - Axis 1"}, Saved)
                Assert.Equal({"Segment No.,Slave Distance(m),Time(s)", "1,0.0225,0.1", "2,0.045,0.1", "3,0.045,0.1", "4,0.0225,0.1", "5,0,0.1", "6,0,0.1", "7,0,0.1", "8,0,0.1", ""},
                             File.ReadAllText(Path.Combine(Chosen, "Untitled Project - Axis 1.csv")).Split(ChrW(10)))
                Assert.DoesNotContain("frmProgressBar", Application.OpenForms.Cast(Of Form).Select(Function(f) f.Name))

                ' A Save As cancelled in its dialog leaves the application untitled; the export
                ' proposes that name.
                Answer = Sub(f) f.Close()
                Follow("webcdbroker:CallFileSaveAs()")
                Answer = AddressOf AnswerAsAPerson
                Follow("webcdbroker:ExportProfileToCSV(8)")
                Assert.Equal({"Untitled Project - Axis 1", "Untitled Project - Untitled Application"}, Saved)
                Assert.True(File.Exists(Path.Combine(Chosen, "Untitled Project - Untitled Application.csv")))
            End Sub)
    End Sub

End Class
