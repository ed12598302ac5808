' Sizes the window to 800 by 600 pixels, centers it on the primary screen when loaded, and
' stretches WebBrowser2 from the form's top-left corner on every resize.
Partial Friend Class Form1
	Inherits System.Windows.Forms.Form

	Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Multiplying by TwipsPerPixelX and converting back cancels out, so the width is simply
		' 800 pixels.
		Me.Width = CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(800 * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX()))
		Me.Height = CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsY(600 * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelY()))
		' On a 1920-pixel screen, (1920 - 800) / 2 gives Left = 560; Top follows the same rule
		' vertically.
		Me.Left = CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX((Microsoft.VisualBasic.Compatibility.VB6.Support.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - Microsoft.VisualBasic.Compatibility.VB6.Support.PixelsToTwipsX(Me.Width)) / 2))
		Me.Top = CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsY((Microsoft.VisualBasic.Compatibility.VB6.Support.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - Microsoft.VisualBasic.Compatibility.VB6.Support.PixelsToTwipsY(Me.Height)) / 2))
	End Sub
	Private Sub Form1_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		WebBrowser2.Width = Me.Width
		' The height is the form height minus (metric 31 - metric 15 + 2) pixels, computed in
		' twips; Math.Abs stops a negative height when that deduction exceeds the form height.
		WebBrowser2.Height = CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsY(Math.Abs(Microsoft.VisualBasic.Compatibility.VB6.Support.PixelsToTwipsY(Me.Height) - (General.GetSystemMetrics(31) - General.GetSystemMetrics(15) + 2) * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelY())))
		'not the picture.. the webbrowser
		WebBrowser2.Left = 0
		WebBrowser2.Top = 0


	End Sub
End Class
