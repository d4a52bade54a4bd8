' Dialog for editing the shared opt_errcodes list: Load shows the current value, OK normalises and
' saves it through Save_Setting, and Cancel closes without changing it.
Option Strict Off
Option Explicit On
Partial Friend Class dbalogcode
	Inherits System.Windows.Forms.Form
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

		Me.Close()

	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

		' Spaces are removed and letters upper-cased, so " 23000, s0002" becomes "23000,S0002".
		opt_errcodes = UCase(Replace(Me.txtcodes.Text, " ", ""))
		Call Save_Setting("Options", "ErrCodes", opt_errcodes, False, False, False)

		Me.Close()

	End Sub

	Private Sub dbalogcode_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		initialise_form(Me, False)

		Me.Label1.Text = "You can specify a number of error codes that represent successful execution. When these are encountered, the script will continue running." + vbNewLine + "In the box below, enter a list of SQLState codes, separated by commas. The SQLState is given as the first part of error messages." + vbNewLine + "Example: 23000,S0002"
		' Prefilling with the current value means OK without edits saves it back unchanged.
		Me.txtcodes.Text = opt_errcodes

	End Sub
End Class
