' A host UI settings record with size, flag bits, double-click mode, and CSS and namespace strings
' marshaled as BSTRs.
Option Strict Off
Option Explicit On


Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Structure DOCHOSTUIINFO
    Public cbSize As Integer
    Public dwFlags As Integer
    Public dwDoubleClick As Integer
    <MarshalAs(UnmanagedType.BStr)> Public pchHostCss As String
    <MarshalAs(UnmanagedType.BStr)> Public pchHostNS As String
End Structure 'DOCHOSTUIINFO
