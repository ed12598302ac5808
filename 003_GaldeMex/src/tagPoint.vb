' Two private integer coordinates laid out like a Win32 POINT.
Option Strict Off
Option Explicit On


Imports System.Windows.Forms

Public Structure tagPoint
    Private x As Integer
    Private y As Integer
End Structure 'tagPoint
