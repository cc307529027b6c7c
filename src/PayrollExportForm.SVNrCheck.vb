' Clicking the check button replaces the SVNr field's text with whatever GenerateSVNr returns for
' it.
Option Strict Off
Option Explicit On
Partial Friend Class frmLohnEx1
	Inherits System.Windows.Forms.Form
	
	Private Sub ctlSVNrCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlSVNrCheck.Click
		
		ctlSVNr.Text = CStr(GenerateSVNr(ctlSVNr.Text))
		
	End Sub
End Class
