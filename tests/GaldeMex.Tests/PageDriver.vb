Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' Drives the started program's pages as its browser and a person would:
''' links are followed by navigating frmMain's browser (a page of the program's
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

    ''' <summary>The url of the page frmMain's browser shows.</summary>
    Public Function Url() As String
        Return My.Forms.frmMain.WebBrowser1.Document.url
    End Function

    ''' <summary>The page string the sizing store holds under the name.</summary>
    Public Function Stored(ByVal page As String) As String
        Return General.SizingDataStore.GetSizingEntityValue(page)
    End Function

    ''' <summary>The text of a message box (Mono's MessageBoxForm), Nothing for another form.</summary>
    Public Function MessageText(ByVal f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(f))
    End Function

    ''' <summary>
    ''' A click on a toolbar button as the mouse gives it, its dialogs answered (Mono's PerformClick
    ''' raises the button's Click only, not the toolbar's ItemClicked).
    ''' </summary>
    Public Sub ClickTool(ByVal tool As ToolStripItem)
        If tool.Enabled Then WhileAnswering(Sub() GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tool.Owner, {New ToolStripItemClickedEventArgs(tool)}))
    End Sub

    ''' <summary>The named input of the page the browser shows.</summary>
    Public Function Input(ByVal name As String) As Object
        Return My.Forms.frmMain.WebBrowser1.Document.getElementsByTagName("INPUT").item(name)
    End Function

    ''' <summary>
    ''' Runs an action of the program (a menu item's click, a link) while its dialogs are answered:
    ''' the dialog on top goes to Answer from the message loop, not from the timer's Tick, so that a
    ''' dialog that Answer's click opens in turn is answered too (Mono does not tick a timer again
    ''' while its Tick runs).
    ''' </summary>
    Public Sub WhileAnswering(ByVal action As Action)
        Dim watcher As New Windows.Forms.Timer With {.Interval = 100}
        Dim answering As Form = Nothing
        ' What an answer threw: the dialog is closed and the action's caller gets it.
        Dim failure As ExceptionDispatchInfo = Nothing
        AddHandler watcher.Tick, Sub()
                                     Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(o) o.Visible AndAlso o.Modal)
                                     If f Is Nothing OrElse f Is answering Then Return
                                     answering = f
                                     f.BeginInvoke(Sub()
                                                       Try
                                                           Answer(f)
                                                       Catch e As Exception
                                                           If failure Is Nothing Then failure = ExceptionDispatchInfo.Capture(e)
                                                           f.Close()
                                                       End Try
                                                       answering = Nothing
                                                   End Sub)
                                 End Sub
        watcher.Start()
        Try
            action()
            Application.DoEvents()
            If failure IsNot Nothing Then failure.Throw()
        Finally
            watcher.Dispose()
        End Try
    End Sub

    ''' <summary>Types a path into a file dialog's "File name:" box and clicks its Save or Open button.</summary>
    Public Sub ChooseFile(ByVal dialog As Form, ByVal path As String)
        FileNameBox(dialog).Text = path
        AllControls(dialog).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Save" OrElse b.Text.Replace("&", "") = "Open").PerformClick()
    End Sub

    ''' <summary>A file dialog's "File name:" box, which holds the name the program proposes.</summary>
    Public Function FileNameBox(ByVal dialog As Form) As ComboBox
        Return AllControls(dialog).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
    End Function

    Public Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

End Module
