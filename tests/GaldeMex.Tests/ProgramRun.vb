Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' Starts GaldeMex inside the test host as My.MyApplication starts it: frmMain's default instance,
''' shown, its messages pumped. The ProjectReference copies the program's output (data, settings,
''' pages) into this test's output folder, and the program runs from there.
''' </summary>
Module ProgramRun

    Public ReadOnly OutputFolder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)

    Private hostArguments As String()

    ' Mono's runtime (the mono executable) keeps the arguments that Environment.GetCommandLineArgs returns.
    <DllImport("__Internal")>
    Public Function mono_runtime_set_main_args(ByVal argc As Integer, <MarshalAs(UnmanagedType.LPArray, ArraySubType:=UnmanagedType.LPStr)> ByVal argv As String()) As Integer
    End Function

    ''' <summary>
    ''' Runs a test on a new STA thread, as the program's own UI thread is, and rethrows what it threw.
    ''' </summary>
    Public Sub OnUiThread(ByVal body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     body()
                                 Catch e As Exception
                                     failure = ExceptionDispatchInfo.Capture(e)
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>
    ''' Shows frmMain and pumps messages until the browser holds Default.htm. Every other form that is
    ''' open meanwhile (a dialog or message box of the program) is handed to onDialog, as a person
    ''' would meet it; onDialog must close it.
    ''' </summary>
    Public Function StartProgram(ByVal onDialog As Action(Of Form)) As frmMain
        BecomeTheOnlyInstance()
        AsANewProcess()

        Dim thrown As ExceptionDispatchInfo = Nothing
        Dim onThrown As ThreadExceptionEventHandler = Sub(sender, e) thrown = ExceptionDispatchInfo.Capture(e.Exception)
        ' Each time the message loop (a dialog's too) has nothing left to do. A Timer would keep
        ' Mono's Application.DoEvents, which the program calls, busy until its next tick.
        Dim watcher As EventHandler = Sub()
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                              If f.Visible AndAlso Not TypeOf f Is frmMain AndAlso Not TypeOf f Is MDIParent_Renamed Then onDialog(f)
                                          Next
                                      End Sub
        AddHandler Application.ThreadException, onThrown
        AddHandler Application.Idle, watcher
        Try
            Dim main As frmMain = My.Forms.frmMain
            main.Show()
            Dim limit As Date = Date.Now.AddSeconds(60)
            Do Until thrown IsNot Nothing OrElse (main.WebBrowser1.Document IsNot Nothing AndAlso main.WebBrowser1.Document.url.Replace("\", "/").EndsWith("/Presentation/Default.htm"))
                If Date.Now > limit Then Throw New TimeoutException("frmMain did not reach Default.htm; its browser holds " & If(main.WebBrowser1.Document Is Nothing, "no page", main.WebBrowser1.Document.url))
                Application.DoEvents()
                Thread.Sleep(10)
            Loop
            If thrown IsNot Nothing Then thrown.Throw()
            Return main
        Finally
            RemoveHandler Application.Idle, watcher
            RemoveHandler Application.ThreadException, onThrown
        End Try
    End Function

    ''' <summary>
    ''' Runs a job on the started program (OnUiThread), then closes the windows it left open and
    ''' stops the program; the dialogs' answerer is put back as it was.
    ''' </summary>
    Public Sub RunProgram(ByVal job As Action)
        Dim answering As Action(Of Form) = Answer
        OnUiThread(Sub()
                       Try
                           job()
                       Finally
                           Answer = answering
                           For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                               If Not TypeOf f Is frmMain AndAlso Not TypeOf f Is MDIParent_Renamed Then f.Close()
                           Next
                           StopProgram()
                       End Try
                   End Sub)
    End Sub

    ''' <summary>
    ''' The program's module state as a new process has it (no project open, no section entered,
    ''' units not loaded): the test host keeps the modules from one start to the next.
    ''' </summary>
    Public Sub AsANewProcess()
        For Each field As FieldInfo In GetType(General).GetFields(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            If Not field.IsLiteral AndAlso Not field.IsInitOnly Then field.SetValue(Nothing, Nothing)
        Next
        GetType(General).TypeInitializer.Invoke(Nothing, Nothing)
        GetType(sellaro.units.UnitSelection).GetField("m_bIsLoaded", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, False)
    End Sub

    ''' <summary>
    ''' Disposes the program's forms without closing them (closing the MDI parent asks to save and
    ''' ends the process), so that the next start creates new default instances; gives the test host
    ''' its arguments back.
    ''' </summary>
    Public Sub StopProgram()
        My.Forms.frmMain = Nothing
        My.Forms.frmVersionCheck = Nothing
        My.Forms.MDIParent_Renamed = Nothing
        ' Windows a test left open (print popups, progress windows) go with the program.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        Application.DoEvents()
        If hostArguments IsNot Nothing Then mono_runtime_set_main_args(hostArguments.Length, hostArguments)
        hostArguments = Nothing
    End Sub

    ''' <summary>
    ''' Makes the test host look like `mono GaldeMex.exe` started without arguments in the output
    ''' folder, once the program would see no other instance of itself; StopProgram undoes it. The
    ''' host is the SDK's testhost.net48.exe, started with the test platform's arguments, and the
    ''' program takes arguments (Command()) as a project to open and its folder from
    ''' Application.ExecutablePath (Mono: the first argument). The INI, which the kernel32 stand-in
    ''' reads by bare name, is found in the current folder.
    ''' </summary>
    Public Sub BecomeTheOnlyInstance()
        If hostArguments IsNot Nothing Then Return
        hostArguments = Environment.GetCommandLineArgs()
        mono_runtime_set_main_args(1, {OutputFolder & "/GaldeMex.exe"})
        Environment.CurrentDirectory = OutputFolder
        ' Mono's file dialogs open in the desktop folder, and say so when it is missing, as on a new machine.
        Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        If desktop <> "" Then Directory.CreateDirectory(desktop)
        WaitUntilNoOtherInstance()
    End Sub

    ''' <summary>
    ''' PrevInstance counts the processes named like this one: here every test host of the machine
    ''' (testhost.net48), and `dotnet test` on the solution runs the test projects at once. This waits
    ''' until the program sees no other, or MDIParent's Load would say "already running" and End. Another
    ''' host running these tests would wait for this one in turn, so that stops the test at once.
    ''' </summary>
    Private Sub WaitUntilNoOtherInstance()
        Dim limit As Date = Date.Now.AddMinutes(5)
        Do While My.Forms.MDIParent_Renamed.PrevInstance()
            For Each other As Process In Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
                If other.Id <> Process.GetCurrentProcess.Id AndAlso RunsTheseTests(other) Then
                    Throw New InvalidOperationException("process " & other.Id & " runs GaldeMex.Tests too; the program takes it for a running instance of itself")
                End If
            Next
            If Date.Now > limit Then Throw New TimeoutException("another " & Process.GetCurrentProcess.ProcessName & " is still running")
            Thread.Sleep(500)
        Loop
    End Sub

    Private Function RunsTheseTests(ByVal host As Process) As Boolean
        Try
            Return File.ReadAllText("/proc/" & host.Id & "/maps").Contains("/GaldeMex.Tests.dll")
        Catch e As IOException
            Return False
        End Try
    End Function

End Module
