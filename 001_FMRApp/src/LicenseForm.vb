' Shows the license dialog centred on the screen that holds the main module's root form and keeps
' it above other windows. OK only hides the form, so the instance is kept rather than disposed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Friend Class LicenseForm
	Inherits System.Windows.Forms.Form

	Private Sub OkBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkBtn.Click
		Me.Hide()
	End Sub

	Private Sub LicenseForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' ===========================================================================================
		' Procedure:    Form_Load()
		' Purpose:      To Initialize the LicenseForm filled
		' ===========================================================================================
		Dim Left As Integer
		Dim Top As Integer
		Dim rect As Rectangle
		Try
			'*** Set Startup location
			rect = Screen.GetBounds(qst.GetMainModNew.RootForm)
			' Integer division centres the form: a 1920-wide screen at Left 0 with a 400-wide form
			' gives 0 + 960 - 200 = 760.
			Left = rect.Left + (rect.Width \ 2) - (Me.Width \ 2)
			Top = rect.Top + (rect.Height \ 2) - (Me.Height \ 2)
			Me.Location = New Point(Left, Top)
			Me.TopMost = True
		Catch ex As Exception
			' If getting the screen bounds or placing the form fails, ExceptionHandler gets the
			' error and the form keeps its default location.
			ExceptionHandler(ex, "sysLicense", "Load")
		End Try
	End Sub
End Class
