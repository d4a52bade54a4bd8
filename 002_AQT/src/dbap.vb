' A form that encodes a typed password with Module2.do_enc, using a mode chosen by three radio
' buttons, then decodes the result with Module2.do_dec to check that it round-trips. The mode is
' kept in ptype, which is set on load and changed when a button becomes checked. Each mode change
' re-runs the text handler so that both output boxes stay current.
Option Strict Off
Option Explicit On

Friend Class dbap
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Mode passed to do_enc. It is 0, 1 or 2 on load, and afterwards the Val of the checked
	''' button's Tag.
	''' </summary>
	Dim ptype As Short

	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		Me.Close()
	End Sub

	Private Sub dbap_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Module1.initialise_form(Me, False)
		
		If _optwho_0.Checked Then
			ptype = 0
		Else
			If _optwho_1.Checked Then
				ptype = 1
			Else
				ptype = 2
			End If
		End If
		Call Module1.init_menubar(MainMenu1)
	End Sub


	Private Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy.Click
        Try
            Module1.do_copy((txtepass.Text), ToolStripStatusLabel1)
        Catch excep As Exception
            Module1.err_msg_simple("dbap > mencopy_click: ", excep.Message, "")
        End Try
	End Sub

	Private Sub optwho_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optwho_0.CheckedChanged, _optwho_1.CheckedChanged, _optwho_2.CheckedChanged
		' The event fires for the button losing its check too. Only the newly checked one updates
		' ptype. Late-bound access relies on Option Strict Off.
		If eventSender.Checked Then
			ptype = Val(eventSender.tag)
			txtpass_TextChanged(txtpass, New System.EventArgs())
		End If
	End Sub

	Private Sub txtpass_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtpass.TextChanged
		txtepass.Text = Module2.do_enc(txtpass.Text, ptype)
		txtdec.Text = Module2.do_dec((txtepass.Text))
        ' Red marks text that decoding fails to restore.
        If txtpass.Text = txtdec.Text Then
            txtdec.BackColor = System.Drawing.SystemColors.Window
            txtdec.ForeColor = System.Drawing.SystemColors.WindowText
        Else
            txtdec.BackColor = System.Drawing.Color.Red
            txtdec.ForeColor = System.Drawing.Color.White
        End If
    End Sub
    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        Module1.show_help(270, Me)
    End Sub
End Class
