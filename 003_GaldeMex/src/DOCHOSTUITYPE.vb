' Host UI mode values: 0 for browsing, 1 for authoring.
Option Strict Off
Option Explicit On


Imports System
Imports System.Windows.Forms

Public Enum DOCHOSTUITYPE
    DOCHOSTUITYPE_BROWSE = 0
    DOCHOSTUITYPE_AUTHOR = 1
End Enum 'DOCHOSTUITYPE
