Option Strict Off
Option Explicit On
Partial Friend Class dbacompform
	Inherits System.Windows.Forms.Form


	' dba comparison form


	Private form_array() As System.Windows.Forms.Form
	Public f As dbadata

	Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
		Close()
	End Sub

	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		' user has made a selection
		If lstform.SelectedIndex >= 0 Then
			dbacompform_f = form_array(lstform.SelectedIndex)
		End If
		Me.Close()
	End Sub

	Private Sub dbacompform_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		' initialise the listbox with a list of all current mdi
		' child forms that contain dbadata. Actually they should
		' all do, but just in case ...


		Dim x As Short

		initialise_form(Me, False)

		lstform.Items.Clear()
		x = 0
		For Each form1 As System.Windows.Forms.Form In dbamdi.MdiChildren
			x = x + 1
		Next form1
		' ReDim x gives x+1 slots, more than the listed forms can ever need.
		ReDim form_array(x)

		For Each form1 As System.Windows.Forms.Form In dbamdi.MdiChildren
			If form1.Name = "dbadata" Then
				If Not form1.Handle.ToInt32 = dbacompform_f.Handle.ToInt32 Then
					Dim button As System.Windows.Forms.ToolStripItem = dbamdi.GetButtonFromForm(form1)
					If button IsNot Nothing Then
						lstform.Items.Add(button.Text)
						' Store at the index just added so each list position maps to its form for
						' comok_Click.
						form_array(lstform.Items.Count - 1) = form1
					End If
				End If
			End If
		Next form1
		' dbacompform_f carried the current window in; clearing it after the loop means Cancel
		' leaves it Nothing, and only OK sets it.
		dbacompform_f = Nothing
	End Sub

	Private Sub lstform_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstform.SelectedIndexChanged
		comok.Enabled = True
	End Sub
End Class
