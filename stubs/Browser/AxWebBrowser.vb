' Stand-in for Internet Explorer's ActiveX browser control (AxSHDocVw.AxWebBrowser): it loads local pages into mshtml documents; no script engine, no drawing.
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Windows.Forms

Namespace AxSHDocVw

    Public Delegate Sub DWebBrowserEvents2_BeforeNavigate2EventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_BeforeNavigate2Event)
    Public Delegate Sub DWebBrowserEvents2_DocumentCompleteEventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)
    Public Delegate Sub DWebBrowserEvents2_NewWindow2EventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NewWindow2Event)
    Public Delegate Sub DWebBrowserEvents2_WindowClosingEventHandler(ByVal sender As Object, ByVal e As DWebBrowserEvents2_WindowClosingEvent)

    Public Class DWebBrowserEvents2_BeforeNavigate2Event
        Public pDisp As Object
        Public uRL As Object
        Public targetFrameName As Object
        Public cancel As Boolean

        Public Sub New(ByVal pDisp As Object, ByVal uRL As Object, ByVal targetFrameName As Object, ByVal cancel As Boolean)
            Me.pDisp = pDisp
            Me.uRL = uRL
            Me.targetFrameName = targetFrameName
            Me.cancel = cancel
        End Sub
    End Class

    Public Class DWebBrowserEvents2_DocumentCompleteEvent
        Public pDisp As Object
        Public uRL As Object

        Public Sub New(ByVal pDisp As Object, ByVal uRL As Object)
            Me.pDisp = pDisp
            Me.uRL = uRL
        End Sub
    End Class

    Public Class DWebBrowserEvents2_NewWindow2Event
        Public ppDisp As Object
        Public cancel As Boolean

        Public Sub New(ByVal ppDisp As Object, ByVal cancel As Boolean)
            Me.ppDisp = ppDisp
            Me.cancel = cancel
        End Sub
    End Class

    Public Class DWebBrowserEvents2_WindowClosingEvent
        Public isChildWindow As Boolean
        Public cancel As Boolean

        Public Sub New(ByVal isChildWindow As Boolean, ByVal cancel As Boolean)
            Me.isChildWindow = isChildWindow
            Me.cancel = cancel
        End Sub
    End Class

    Public Class AxWebBrowser
        Inherits AxHost

        ' Mono's AxHost.GetOcx() returns this private field.
        Private Shared ReadOnly InstanceField As FieldInfo = GetType(AxHost).GetField("instance", BindingFlags.Instance Or BindingFlags.NonPublic)
        Private Shared ReadOnly ControlCreateHandle As Action(Of Control) = MakeControlCreateHandle()

        Private ReadOnly m_ocx As SHDocVw.WebBrowserClass
        Private m_document As mshtml.HTMLDocument
        Private m_navigation As Integer

        Public Event BeforeNavigate2 As DWebBrowserEvents2_BeforeNavigate2EventHandler
        Public Event DocumentComplete As DWebBrowserEvents2_DocumentCompleteEventHandler
        Public Event NewWindow2 As DWebBrowserEvents2_NewWindow2EventHandler
        Public Event WindowClosing As DWebBrowserEvents2_WindowClosingEventHandler

        Public Sub New()
            MyBase.New("8856f961-340a-11d0-a96b-00c04fd705a2")
            m_ocx = New SHDocVw.WebBrowserClass(Me)
            InstanceField.SetValue(Me, m_ocx)
        End Sub

        ' Nothing until the first page has loaded.
        Public ReadOnly Property Document() As Object
            Get
                Return m_document
            End Get
        End Property

        ' The automation object that NewWindow2 hands back in ppDisp to receive the new window.
        Public ReadOnly Property Application() As Object
            Get
                Return m_ocx
            End Get
        End Property

        Public Sub Navigate(ByVal URL As String)
            Go(URL, Nothing)
        End Sub

        ' There are no frames: the target frame is only reported to BeforeNavigate2.
        Public Sub Navigate2(ByVal URL As Object, ByVal Flags As Object, ByVal TargetFrameName As Object, ByVal PostData As Object, ByVal Headers As Object)
            Go(CStr(URL), TargetFrameName)
        End Sub

        ' Reloads the page from its file; like the browser, it raises no navigation events.
        Public Shadows Sub Refresh()
            If m_document IsNot Nothing Then m_document = New mshtml.HTMLDocument(Me, m_document.Location)
        End Sub

        Private Sub Go(ByVal url As String, ByVal targetFrameName As Object)
            m_navigation += 1
            Dim navigation As Integer = m_navigation
            Dim before As New DWebBrowserEvents2_BeforeNavigate2Event(m_ocx, url, targetFrameName, False)
            RaiseEvent BeforeNavigate2(Me, before)
            ' A navigation started from a handler replaces this one.
            If before.cancel OrElse navigation <> m_navigation Then Exit Sub
            m_document = New mshtml.HTMLDocument(Me, url)
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(m_ocx, m_document.url))
        End Sub

        ' window.open: the handler of NewWindow2 hands back the browser that shows the page.
        Friend Function OpenWindow(ByVal url As String) As Object
            Dim e As New DWebBrowserEvents2_NewWindow2Event(Nothing, False)
            RaiseEvent NewWindow2(Me, e)
            If e.cancel OrElse e.ppDisp Is Nothing Then Return Nothing
            Dim target As AxWebBrowser = CType(e.ppDisp, SHDocVw.WebBrowserClass).Host
            target.Navigate(url)
            If target.m_document Is Nothing Then Return Nothing
            Return target.m_document.parentWindow
        End Function

        ' window.close: the browser asks its host, which closes the window that holds it.
        Friend Sub CloseWindow()
            RaiseEvent WindowClosing(Me, New DWebBrowserEvents2_WindowClosingEvent(False, False))
        End Sub

        ' Mono's AxHost throws here; the stand-in gets a plain window from Control.
        Protected Overrides Sub CreateHandle()
            ControlCreateHandle(Me)
        End Sub

        ' Mono's AxHost throws here; there is no ActiveX control to pass keys to.
        Public Overrides Function PreProcessMessage(ByRef msg As Message) As Boolean
            Return False
        End Function

        ' Mono's AxHost hands the field to Marshal.ReleaseComObject, which fails on a managed object.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then InstanceField.SetValue(Me, Nothing)
            MyBase.Dispose(disposing)
        End Sub

        ' A non-virtual call to Control.CreateHandle, past AxHost's override.
        Private Shared Function MakeControlCreateHandle() As Action(Of Control)
            Dim method As New DynamicMethod("ControlCreateHandle", Nothing, New Type() {GetType(Control)}, GetType(AxWebBrowser), True)
            Dim il As ILGenerator = method.GetILGenerator()
            il.Emit(OpCodes.Ldarg_0)
            il.Emit(OpCodes.Call, GetType(Control).GetMethod("CreateHandle", BindingFlags.Instance Or BindingFlags.NonPublic))
            il.Emit(OpCodes.Ret)
            Return CType(method.CreateDelegate(GetType(Action(Of Control))), Action(Of Control))
        End Function

    End Class

End Namespace
