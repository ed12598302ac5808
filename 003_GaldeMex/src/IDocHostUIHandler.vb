Option Strict Off
Option Explicit On


Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Member order must match the COM vtable exactly. Reordering, inserting or removing a method sends
''' calls to the wrong implementation.
''' </summary>
<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("bd3f23c0-d43e-11cf-893b-00aa00bdce1a")> Public Interface IDocHostUIHandler
    ''' <summary>
    ''' PreserveSig returns the raw HRESULT, so S_OK (0) versus S_FALSE (1) reaches MSHTML and picks
    ''' host or default behaviour instead of raising an exception.
    ''' </summary>
    <PreserveSig()> Function ShowContextMenu(ByVal dwID As Integer, ByRef ppt As tagPoint, <MarshalAs(UnmanagedType.IUnknown)> ByVal pcmdtReserved As Object, <MarshalAs(UnmanagedType.IDispatch)> ByVal pdispReserved As Object) As Integer
    ''' <summary>
    ''' GetHostInfo has no PreserveSig, so its COM signature returns an HRESULT; an exception thrown
    ''' by the implementation reaches MSHTML as a failure code, and returning normally gives S_OK.
    ''' </summary>
    Sub GetHostInfo(ByRef pInfo As DOCHOSTUIINFO)
    Sub ShowUI(ByVal dwID As Integer, ByRef pActiveObject As Object, ByRef pCommandTarget As Object, ByRef pFrame As Object, ByRef pDoc As Object)
    Sub HideUI()
    Sub UpdateUI()
    ''' <summary>
    ''' The Integer flags here and on the next two lines carry a Win32 BOOL, where any nonzero value
    ''' means true.
    ''' </summary>
    Sub EnableModeless(ByVal fEnable As Integer)
    Sub OnDocWindowActivate(ByVal fActivate As Integer)
    Sub OnFrameWindowActivate(ByVal fActivate As Integer)
    Sub ResizeBorder(ByRef prcBorder As tagRECT, ByVal pUIWindow As Integer, ByVal fRameWindow As Integer)
    ''' <summary>
    ''' Raw HRESULT again: 0 means the host handled the key, 1 lets MSHTML process it.
    ''' </summary>
    <PreserveSig()> Function TranslateAccelerator(ByRef lpMsg As tagMSG, ByRef pguidCmdGroup As Guid, ByVal nCmdID As Integer) As Integer
    Sub GetOptionKeyPath(<MarshalAs(UnmanagedType.BStr)> ByRef pchKey As String, ByVal dw As Integer)
    ''' <summary>
    ''' Without PreserveSig the declared return value becomes the trailing out parameter of the COM
    ''' method, so pDropTarget is the incoming target and the returned object is the one handed
    ''' back.
    ''' </summary>
    Function GetDropTarget(ByRef pDropTarget As Object) As Object
    ''' <summary>
    ''' The returned object is marshaled as IDispatch, so scripts can bind to its members late.
    ''' </summary>
    Function GetExternal() As <MarshalAs(UnmanagedType.IDispatch)> Object
    ''' <summary>
    ''' The raw HRESULT lets the implementation tell MSHTML whether ppchURLOut holds a replacement
    ''' URL or the original should be used.
    ''' </summary>
    <PreserveSig()> Function TranslateUrl(ByVal dwTranslate As Integer, <MarshalAs(UnmanagedType.BStr)> ByVal pchURLIn As String, <MarshalAs(UnmanagedType.BStr)> ByRef ppchURLOut As String) As Integer
    ''' <summary>
    ''' With the imports above, IDataObject resolves to the Windows Forms interface.
    ''' </summary>
    Function FilterDataObject(ByVal pDO As IDataObject) As IDataObject
End Interface 'IDocHostUIHandler
''' <summary>
''' A .NET COM interface's vtable does not include the methods of the interface it inherits, so
''' every base method is declared again below, in the same order, before the new one.
''' </summary>
<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("3050f6d0-98b5-11cf-bb82-00aa00bdce0b")> Public Interface IDocHostUIHandler2
Inherits IDocHostUIHandler
    ''' <summary>
    ''' Shadows hides the base member in Visual Basic; PreserveSig must match the base declaration
    ''' or the slot's signature changes.
    ''' </summary>
    <PreserveSig()> Shadows Function ShowContextMenu(ByVal dwID As Integer, ByRef ppt As tagPoint, <MarshalAs(UnmanagedType.IUnknown)> ByVal pcmdtReserved As Object, <MarshalAs(UnmanagedType.IDispatch)> ByVal pdispReserved As Object) As Integer
    Shadows Sub GetHostInfo(ByRef pInfo As DOCHOSTUIINFO)
    Shadows Sub ShowUI(ByVal dwID As Integer, ByRef pActiveObject As Object, ByRef pCommandTarget As Object, ByRef pFrame As Object, ByRef pDoc As Object)
    Shadows Sub HideUI()
    Shadows Sub UpdateUI()
    Shadows Sub EnableModeless(ByVal fEnable As Integer)
    Shadows Sub OnDocWindowActivate(ByVal fActivate As Integer)
    Shadows Sub OnFrameWindowActivate(ByVal fActivate As Integer)
    Shadows Sub ResizeBorder(ByRef prcBorder As tagRECT, ByVal pUIWindow As Integer, ByVal fRameWindow As Integer)
    <PreserveSig()> Shadows Function TranslateAccelerator(ByRef lpMsg As tagMSG, ByRef pguidCmdGroup As Guid, ByVal nCmdID As Integer) As Integer
    Shadows Sub GetOptionKeyPath(<MarshalAs(UnmanagedType.BStr)> ByRef pchKey As String, ByVal dw As Integer)
    Shadows Function GetDropTarget(ByRef pDropTarget As Object) As Object
    Shadows Function GetExternal() As <MarshalAs(UnmanagedType.IDispatch)> Object
    <PreserveSig()> Shadows Function TranslateUrl(ByVal dwTranslate As Integer, <MarshalAs(UnmanagedType.BStr)> ByVal pchURLIn As String, <MarshalAs(UnmanagedType.BStr)> ByRef ppchURLOut As String) As Integer
    Shadows Function FilterDataObject(ByVal pDO As IDataObject) As IDataObject
    ''' <summary>
    ''' The only new method; it takes the sixteenth slot after IUnknown's three, following the
    ''' fifteen redeclared base methods.
    ''' </summary>
    Sub GetOverrideKeyPath(<MarshalAs(UnmanagedType.BStr)> ByRef pchKey As String, ByVal dw As Integer)
End Interface 'IDocHostUIHandler2
''' <summary>
''' Lets a document view be activated by its hosting site.
''' </summary>
<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("b722bcc7-4e68-101b-a2bc-00aa00404770")> Public Interface IOleDocumentSite
    ''' <summary>
    ''' ActivateMe is the only member, so its slot directly follows IUnknown's three.
    ''' </summary>
    Sub ActivateMe(ByRef pViewToActivate As Object)
End Interface 'IOleDocumentSite
