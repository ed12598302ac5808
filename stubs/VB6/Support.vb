' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support (the VB6 compatibility library): twips conversions.
Imports System.Drawing

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ' A twip is 1/1440 inch, so a pixel is 1440/dpi twips.
        Private Function ScreenDpi(ByVal horizontal As Boolean) As Single
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return If(horizontal, g.DpiX, g.DpiY)
            End Using
        End Function

        Public Function TwipsPerPixelX() As Single
            Return 1440.0F / ScreenDpi(True)
        End Function

        Public Function TwipsPerPixelY() As Single
            Return 1440.0F / ScreenDpi(False)
        End Function

        Public Function TwipsToPixelsX(ByVal Twips As Double) As Double
            Return Twips / TwipsPerPixelX()
        End Function

        Public Function TwipsToPixelsY(ByVal Twips As Double) As Double
            Return Twips / TwipsPerPixelY()
        End Function

        Public Function PixelsToTwipsX(ByVal Pixels As Double) As Double
            Return Pixels * TwipsPerPixelX()
        End Function

        Public Function PixelsToTwipsY(ByVal Pixels As Double) As Double
            Return Pixels * TwipsPerPixelY()
        End Function

    End Module

End Namespace
