''' <summary>
''' The inertia calculator: InertiaPage writes the calculator's pages, the calculator
''' opens in frmPopup, its result goes into the axis through StoreInertiaData, and Utilities > Inertia
''' Calculator is offered again once the popup is closed. The calculator's own script (it works out
''' the inertia of the shapes) never runs here; what it would write into the page is set on the page.
''' </summary>
Public Class InertiaTests

    Private Shared ReadOnly Calculator As String = OutputFolder & "/Presentation/SystemSizing/InertiaCalc/"

    <Fact>
    Public Sub UtilitiesOpensTheCalculatorInItsPopupAndOffersItAgainWhenClosed()
        RunProgram(Sub()
                       StartProgram(Sub(f) Answer(f))
                       Follow("\Presentation\Home.htm")
                       Follow("\Presentation\SystemSizing\Home.htm")
                       Dim menu As ToolStripMenuItem = My.Forms.MDIParent_Renamed.mnuInertiaCalc
                       Assert.True(menu.Enabled)
                       File.Delete(Calculator & "Left_Bottom.htm")
                       File.Delete(Calculator & "InertiaUnits.js")

                       WhileAnswering(AddressOf menu.PerformClick)

                       Dim popup As frmPopup = My.Forms.frmPopup
                       Assert.True(popup.Visible)
                       Assert.Equal("NordaZa - Inertia Calculator", popup.Text)
                       Assert.EndsWith("\Presentation\SystemSizing\InertiaCalc\Inertia_Shell.htm", popup.WebBrowser3.Document.url)
                       Assert.Contains("CurrField ='INERTIA_DUMMY';", File.ReadAllText(Calculator & "Left_Bottom.htm"))
                       Assert.Contains("var InertiaPrefUnit = ", File.ReadAllText(Calculator & "InertiaUnits.js"))
                       Assert.False(menu.Enabled)

                       WhileAnswering(AddressOf popup.Close)

                       Assert.True(menu.Enabled)
                   End Sub)
    End Sub

    ''' <summary>
    ''' The load page's calculator link names the axis field; the calculator's Apply puts
    ''' "field~data" into the load page's txtInertiaOutput and calls StoreInertiaData, which stores
    ''' the data (%20 read as a space) under that field.
    ''' </summary>
    <Fact>
    Public Sub LoadPageCalculatorStoresItsResultIntoTheAxis()
        ' A steel lead screw shaft, 50 mm by 100 mm: m = 7850 · π · 0.025² · 0.1 = 1.541 kg,
        ' J = ½ m r² = 0.5 · 1.541 · 0.025² = 0.0004817 kg·m², as the calculator gives it.
        Dim shaft As String = "1$$$INC0=10@@@TYPE~2~~0~1~999~true< >DESCRIPTION~1~Screw%20shaft~1~1~1~true< >INERTIA~2~~0.0004817~1~11~true< >" _
            & "OUTER_DIA~2~~0.05~1~1~true< >LENGTH~2~~0.1~1~1~true< >MASS~2~~1.541~1~8~true< >MATERIAL_ID~2~~1~1~999~true< >" _
            & "DENSITY~2~~7850~1~23~true< >ENTRY_TYPE~2~~2~1~999~true< >EFFECT_ON_NET~2~1~1~1~999~true"
        RunProgram(Sub()
                       StartProgram(Sub(f) Answer(f))
                       Follow("\Presentation\Home.htm")
                       Follow("\Presentation\SystemSizing\Home.htm")
                       Follow("webcdbroker:ProjNew(LEADSCREW)")
                       Follow("webcdbroker:AxisOpen(Axis%201,LOAD)")
                       Assert.Equal("LOAD.HTM", General.strHtmlName)

                       Follow("webcdbroker:LaunchInertiaCalc(1~1~~INERTIA_LEADSCREW)")
                       Assert.Contains("CurrField ='INERTIA_LEADSCREW';", File.ReadAllText(Calculator & "Left_Bottom.htm"))
                       ' What the script of the LaunchInertiaHandle input, which the broker clicked, does.
                       WhileAnswering(Sub() My.Forms.frmMain.WebBrowser1.Document.parentWindow.open("InertiaCalc\Inertia_Shell.htm", "InertiaCalc", "width=640,height=500", False))
                       Dim popup As frmPopup = My.Forms.frmPopup
                       Assert.True(popup.Visible)

                       Input("txtInertiaOutput").Value = "INERTIA_LEADSCREW~" & shaft
                       Follow("webcdbroker:StoreInertiaData()")

                       Assert.Equal(shaft.Replace("%20", " "), Stored("INERTIA_LEADSCREW"))
                       WhileAnswering(AddressOf popup.Close)
                       Assert.True(My.Forms.MDIParent_Renamed.mnuInertiaCalc.Enabled)
                   End Sub)
    End Sub

End Class
