' Holds one shared Word Global object created with the module.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.ComTypes

Module UpgradeSupport
    Friend WordGlobal_definst As New Word.Global
End Module
