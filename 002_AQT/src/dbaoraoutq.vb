' Dialog that sets the name of a helper database function, either by creating it from the
' connection group's dbms_function SQL template or by picking an existing one from the dbanewtab
' selector. The shared function_name fills the textbox on load and is uppercased, saved to
' settings and kept on OK. The db field must be set before OK or Select is used.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class dbaoraoutq
	Inherits System.Windows.Forms.Form
	Public db As AQTDatabase
	
	Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
		Me.Close()
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		Dim sql As String
		Dim ret As String
        Try
            ' The uppercased name feeds both the <name> substitution and the saved setting, so
            ' "myfunc" is created and stored as MYFUNC.
            function_name = UCase(txtfunc.Text)
            If _Option1_0.Checked Then
                sql = db.db_group.dbms_function
                sql = replace_adm_strings(sql)
                sql = Replace(sql, "<name>", function_name)
                sql = Replace(sql, vbCrLf, Chr(10))
                ret = SQLExecD(db, sql, True, "", True, True, Nothing, 0, Nothing)
                ' SQLExecD's empty return means success; any other text is the error shown to the
                ' user.
                If ret <> "" Then
                    MsgBox("Unable to create Function " & function_name & vbCrLf & ret)
                Else
                    MsgBox("Function " & function_name & " created successfully")
                End If
            End If
            ' The name is saved even when creation failed or an existing function was chosen, so
            ' the dialog reopens with it.
            Save_Setting("Options", "dbmsfunc", function_name, False, False, False)
            Me.Close()
        Catch ex As Exception
            err_msg_simple("dbaoraoutq > comok_Click: ", ex.Message, "")
        End Try
	End Sub
	
	Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsel.Click
        Try
            ' dbanewtab is configured through shared globals before ShowDialog; type "F" makes it
            ' list functions rather than tables.
            dbanewtab_tabonly = True
            dbanewtab_schemaonly = False
            dbanewtab_comfrom = "S"
            dbanewtab.db = db
            dbanewtab.dbg = db.db_group
            dbanewtab.title = "Select Function"
            dbanewtab.set_table_list("")
            dbanewtab.showdblist = False
            dbanewtab.allow_diffdb = False
            dbanewtab.showcopy = False
            dbanewtab_type = "F"
            dbanewtab.ShowDialog()
            ' An empty selection (for example on cancel) keeps the current textbox value.
            If Len(dbanewtab_tabname) = 0 Then Exit Sub
            txtfunc.Text = dbanewtab_tabname
        Catch ex As Exception
            err_msg_simple("dbaoraoutq > comsel_Click: ", ex.Message, "")
        End Try
	End Sub
	
	Private Sub dbaoraoutq_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me, False)
            Label1.Text = "In order to use this function, AQT needs to create a Function on your database. Select whether you want AQT to:" & vbCrLf &
            ". create this function for you" & vbCrLf &
            ". use the function created by another user"
            txtfunc.Text = function_name
        Catch ex As Exception
            err_msg_simple("dbaoraoutq > dbaoraoutq_Load: ", ex.Message, "")
        End Try
	End Sub
	
	Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
		Call show_help(65, Me)
	End Sub
	
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_1.CheckedChanged, _Option1_0.CheckedChanged
        Try
            ' Both radio buttons share this handler and it fires on uncheck too, so only the newly
            ' checked button acts; Tag 1 means "use existing", which locks the textbox and opens
            ' the selector at once.
            If eventSender.Checked Then
                Dim Index As Short = Val(eventSender.tag)
                txtfunc.ReadOnly = Index = 1
                If Index = 1 Then comsel_Click(comsel, New EventArgs())
                comsel.Enabled = Index = 1
            End If
        Catch ex As Exception
            err_msg_simple("dbaoraoutq > Option1_CheckedChanged: ", ex.Message, "")
        End Try
	End Sub
End Class
