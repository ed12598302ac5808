''' <summary>
''' The program's start: frmMain_Load checks the versions, writes the home page,
''' creates the page objects and sends the browser to Default.htm.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' A normal start must show no form at all, set every page object, leave the browser on
    ''' Default.htm and copy the sizing-enabled template to Home.htm.
    ''' </summary>
    <Fact>
    Public Sub StartReachesDefaultPageWithPageObjectsAndNoDialog()
        OnUiThread(Sub()
                       Dim dialogs As New List(Of String)
                       ' StopProgram sits in Finally, so the program is stopped even when an
                       ' assertion fails.
                       Try
                           ' Each form passed to the callback is recorded by type and caption and
                           ' then closed, so an unexpected dialog cannot hold up the start but
                           ' still fails the empty check below.
                           Dim main As frmMain = StartProgram(Sub(f)
                                                                  dialogs.Add(f.GetType().Name & ": " & f.Text)
                                                                  f.Close()
                                                              End Sub)

                           Assert.Empty(dialogs)
                           Assert.False(General.bDatabaseMismatch)
                           Assert.NotNull(General.objHomePage)
                           Assert.NotNull(General.objSystemPage)
                           Assert.NotNull(General.objReductionPage)
                           Assert.NotNull(General.objLoadPage)
                           Assert.NotNull(General.objProfilePage)
                           Assert.NotNull(General.objResultPage)
                           Assert.NotNull(General.objUnitPage)
                           Assert.NotNull(General.objSafetyMarginPage)
                           Assert.NotNull(General.objUserInfoPage)
                           Assert.NotNull(General.objPrintPage)
                           Assert.NotNull(General.objPowerSizing)
                           Assert.NotNull(General.objExportToWord)
                           Assert.NotNull(General.objEIPage)
                           Assert.NotNull(General.objQuickSearch)
                           Assert.NotNull(General.objQSResultsPage)
                           Assert.NotNull(General.objQSPrintPage)
                           Assert.NotNull(General.objQSExportToWord)
                           ' The page name is kept in upper case, while the browser URL below
                           ' keeps the file's own casing.
                           Assert.Equal("DEFAULT.HTM", General.strHtmlName)
                           ' Backslashes are turned into slashes so the comparison holds whichever
                           ' separators OutputFolder and the browser use.
                           Assert.Equal("file://" & OutputFolder & "/Presentation/Default.htm", main.WebBrowser1.Document.url.Replace("\", "/"))
                           Assert.True(main.Visible)
                           ' With matching versions, Home.htm is byte for byte the sizing-enabled
                           ' template; the mismatch test below expects the disabled one.
                           Assert.Equal(File.ReadAllText(OutputFolder & "/Presentation/Temp_Home/home_sizingEnabled.htm"), File.ReadAllText(OutputFolder & "/Presentation/Home.htm"))
                       Finally
                           StopProgram()
                       End Try
                   End Sub)
    End Sub

    ''' <summary>
    ''' An INI DBVersion whose major differs from the database's: frmVersionCheck asks, and Yes goes
    ''' on with sizing disabled. (No ends the process, so it is not run here.)
    ''' </summary>
    <Fact>
    Public Sub VersionMismatchAsksAndYesGoesOnWithSizingDisabled()
        OnUiThread(Sub()
                       Dim ini As String = OutputFolder & "/SystemSizing.ini"
                       ' Nothing until the INI is read, so Finally writes the file back only when
                       ' there is a copy to restore.
                       Dim original As String = Nothing
                       Dim message As String = Nothing
                       Dim others As New List(Of String)
                       Try
                           BecomeTheOnlyInstance()
                           original = File.ReadAllText(ini)
                           ' With (?m), ^ matches at every line start, so only the text after
                           ' DBVersion= on that key's own line is replaced and the line ending
                           ' stays.
                           File.WriteAllText(ini, Regex.Replace(original, "(?m)^DBVersion=[^\r\n]*", "DBVersion=4.0.0"))
                           Dim main As frmMain = StartProgram(Sub(f)
                                                                  ' Only the first frmVersionCheck is answered with
                                                                  ' Yes; a second one, or any other form, is recorded
                                                                  ' and closed, which fails the empty check.
                                                                  If TypeOf f Is frmVersionCheck AndAlso message Is Nothing Then
                                                                      Dim check As frmVersionCheck = f
                                                                      message = check.Label1.Text
                                                                      ' Clicking Yes lets the start go on; the disabled
                                                                      ' Home.htm and the mismatch flag checked below
                                                                      ' follow from that answer.
                                                                      check.Command_Yes.PerformClick()
                                                                  Else
                                                                      others.Add(f.GetType().Name & ": " & f.Text)
                                                                      f.Close()
                                                                  End If
                                                              End Sub)

                           ' If no version check appeared, message is still Nothing and these
                           ' checks fail.
                           Assert.Contains("System Sizing will be disabled", message)
                           Assert.Contains("Do you want to continue?", message)
                           Assert.Empty(others)
                           Assert.True(General.bDatabaseMismatch)
                           Assert.Equal(File.ReadAllText(OutputFolder & "/Presentation/Temp_Home/home_sizingDisabled.htm"), File.ReadAllText(OutputFolder & "/Presentation/Home.htm"))
                           Assert.NotNull(General.objHomePage)
                           Assert.Equal("DEFAULT.HTM", General.strHtmlName)
                       Finally
                           ' The INI is restored before StopProgram, so later tests read the
                           ' original DBVersion.
                           If original IsNot Nothing Then File.WriteAllText(ini, original)
                           StopProgram()
                       End Try
                   End Sub)
    End Sub

End Class
