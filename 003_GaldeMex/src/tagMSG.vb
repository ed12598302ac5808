' A window message record with handle, message id, parameters, time and cursor point.
Option Strict Off
Option Explicit On


Imports System
Imports System.Windows.Forms

Public Structure tagMSG
    Public hwnd As IntPtr
    Public message As Integer
    Public wParam As Integer
    Public lParam As Integer
    Public time As Integer
    Public pt As tagPoint
End Structure 'tagMSG
