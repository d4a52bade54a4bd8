''' <summary>
''' Shows and sets DB2 monitor switches through seven checkboxes. Load fills an ordered collection
''' of the boxes and then refreshes. Refresh runs the monitor-switch system query and ticks each box
''' from the matching column of the first result row. Apply builds an "update monitor switches
''' using" command from each box's caption and state, and runs it in a DB2 Command window attached
''' to an instance the user confirms. The collection must be filled before either refresh or apply
''' can run.
''' </summary>
Friend Class dbamonflags
	Inherits System.Windows.Forms.Form
	
	Public db As AQTDatabase
	''' <summary>
	''' Position matters: box i mirrors query column i in refresh. Each box's Text is used as the
	''' switch name in the command.
	''' </summary>
	Private chkboxes As Collection 'holds the checkboxes in order
	
	Private Sub comclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comclose.Click
		Me.Close()
	End Sub
	
	Private Sub Command1_Click()
		
	End Sub
	
	Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
		Call show_help(702, Me)
	End Sub
	
	Private Sub comref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comref.Click
		
		Dim query_text As String
		Dim i As Short
		
		Try
			query_text = Get_System_Query_Text(db, db_group.monitor_switches)
			
            Call disp_colinfo_array_new(db, query_text, ToolStripStatusLabel1, Nothing, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)
			
			For i = 1 To query_results_cols
				If i <= chkboxes.Count Then
					' A column value of "1" ticks the box and any other value clears it. Columns
					' past the seventh are skipped.
					CType(chkboxes(i), CheckBox).Checked = (query_results(1, i) = "1")
				End If
			Next 
			
		Catch excep As Exception
			Call err_msg_simple("dbamonflags > comref_click: ", excep.Message, "")
		End Try
	End Sub
	
	Private Sub comupd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comupd.Click
		On Error GoTo err_out
		
		Dim command_string, response, err_msg As String
		
		command_string = ""
		err_msg = "In order to set the monitor switches, AQT must attach to the Instance running your database. " & "Please enter the instance name. This can be found by running the command " & "'List Node Directory' in a DB2 Command window"
		response = InputBox(err_msg, "", db.db2_instance)
		' Cancel also returns "", so either one aborts before the stored instance is changed.
		If response = "" Then Exit Sub
		' Saved on db so the next prompt offers it as the default.
		db.db2_instance = UCase(response)
		
		command_string = command_string & "update monitor switches using "
		
		For Each chk As CheckBox In chkboxes
			' Each box adds "<caption> on " or "<caption> off ", so the command ends with a
			' trailing space.
			command_string = command_string & chk.Text & " " & IIf(chk.Checked, "on", "off") & " "
		Next 
		
		If MsgBox("AQT is changing the Monitor Switches by " & "opening a DB2 Command window. This change only remains in effect " & "while this window is open. Please keep the DB2 Command " & "window open until you no longer need these Monitor Switches.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
		
		Call run_db2_command(db, command_string, ToolStripStatusLabel1, False, db.db2_instance, False)
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Sub
		
err_out: 
		Call err_msg_simple("comupd_Click", Err.Description, "")
	End Sub
	
	Private Sub dbamonflags_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Call initialise_form(Me, False)
		'fill in the collection used in refresh and apply
		chkboxes = New Collection
		chkboxes.Add(chkuow)
		chkboxes.Add(chkstmt)
		chkboxes.Add(chktab)
		chkboxes.Add(chkbp)
		chkboxes.Add(chklock)
		chkboxes.Add(chksort)
        chkboxes.Add(chktstamp)
		' Runs only after the collection is built, because refresh indexes into it.
		Call comref_Click(comref, New System.EventArgs())
	End Sub
End Class
