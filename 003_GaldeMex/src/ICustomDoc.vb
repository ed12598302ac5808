' A COM interface through which a document object is handed an IDocHostUIHandler; PreserveSig
' stops HRESULT failures from being raised as exceptions.
Option Strict Off
Option Explicit On


Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<ComImport(), Guid("3050f3f0-98b5-11cf-bb82-00aa00bdce0b"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> Public Interface ICustomDoc
    <PreserveSig()> Sub SetUIHandler(ByVal customUIHandler As IDocHostUIHandler)
End Interface 'ICustomDoc
