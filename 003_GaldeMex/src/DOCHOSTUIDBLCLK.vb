' Named values for a double-click mode: default, show properties, show code.
Option Strict Off
Option Explicit On


Imports System
Imports System.Windows.Forms

Public Enum DOCHOSTUIDBLCLK
    DOCHOSTUIDBLCLK_DEFAULT = 0
    DOCHOSTUIDBLCLK_SHOWPROPERTIES = 1
    DOCHOSTUIDBLCLK_SHOWCODE = 2
End Enum 'DOCHOSTUIDBLCLK
