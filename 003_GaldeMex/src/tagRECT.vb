' Four private integer edges laid out like a Win32 RECT.
Option Strict Off
Option Explicit On


Imports System.Windows.Forms

Public Structure tagRECT
    Private left As Integer
    Private top As Integer
    Private right As Integer
    Private bottom As Integer
End Structure 'tagRECT
