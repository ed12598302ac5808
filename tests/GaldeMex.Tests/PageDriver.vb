Imports System.Threading

''' <summary>
''' Drives the started program's pages as its browser and a person would (DESIGN.md, "Jobs without a
''' browser engine"): links are followed by navigating frmMain's browser (a page of the program's
''' folder, or a webcdbroker:Action(args) link that frmMain hands to the broker), and before leaving a
''' page the value its script would have put into the webcdintfhandle input is set on that input.
''' Forms the program opens meanwhile (dialogs, message boxes) go to Answer, as a person meets them.
''' </summary>
Module PageDriver

    ''' <summary>Answers each dialog the program shows; it must close the form.</summary>
    Public Answer As Action(Of Form) = Sub(f) Throw New InvalidOperationException("unexpected dialog " & f.GetType().Name & ": " & f.Text)

    ''' <summary>Follows a link of the current page: "webcdbroker:Action(args)" or a page path below the program folder.</summary>
    Public Sub Follow(ByVal link As String)
        Dim browser As AxSHDocVw.AxWebBrowser = My.Forms.frmMain.WebBrowser1
        If Not link.StartsWith("webcdbroker:", StringComparison.OrdinalIgnoreCase) Then
            link = New Uri(OutputFolder & link.Replace("\", "/")).ToString
        End If
        WhileAnswering(Sub() browser.Navigate(link))
    End Sub

    ''' <summary>Sets the page's webcdintfhandle input, as the page's script does before a link is followed.</summary>
    Public Sub SetPageData(ByVal value As String)
        Input("webcdintfhandle").Value = value
    End Sub

    ''' <summary>The named input of the page the browser shows.</summary>
    Public Function Input(ByVal name As String) As Object
        Return My.Forms.frmMain.WebBrowser1.Document.getElementsByTagName("INPUT").item(name)
    End Function

    ''' <summary>Runs an action of the program (a menu item's click, a link) while its dialogs are answered.</summary>
    Public Sub WhileAnswering(ByVal action As Action)
        Dim watcher As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler watcher.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If f.Visible AndAlso f.Modal Then Answer(f)
                                     Next
                                 End Sub
        watcher.Start()
        Try
            action()
            Application.DoEvents()
        Finally
            watcher.Dispose()
        End Try
    End Sub

End Module
