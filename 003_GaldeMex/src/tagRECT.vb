Option Strict Off
Option Explicit On


Imports System.Windows.Forms

''' <summary>
''' Border rectangle passed to IDocHostUIHandler.ResizeBorder.
''' </summary>
Public Structure tagRECT
    Private left As Long
    Private top As Long
    Private right As Long
    Private bottom As Long
End Structure 'tagRECT
