' Dialog for editing the name held in the shared variable dbarename_file: loading copies it into
' the old and new boxes, OK writes the new box back to it, and Cancel closes without changing it.
#Region "Imports"
Imports System.Drawing
Imports Microsoft.Win32
#End Region

Friend Partial Class dbarename
	Inherits System.Windows.Forms.Form
	
	Private Sub comcan_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comcan.Click
		Me.Close()
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comok.Click
        dbarename_file = txtnew.Text
        Me.Close()
	End Sub
	
	Private Sub dbarename_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		
		On Error Resume Next
		txtnew.Focus()
		
	End Sub
	
	Private Sub dbarename_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		
		initialise_form(Me, False)
		
        txtold.Text = dbarename_file
        txtnew.Text = dbarename_file
		
		On Error Resume Next
		txtnew.Focus()
		
	End Sub
	
	Private Sub txtnew_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtnew.TextChanged
		' OK is disabled while the new name is empty, so OK never writes an empty string back.
		comok.Enabled = Len(txtnew.Text) > 0
	End Sub
End Class
