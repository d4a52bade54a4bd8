' Event handlers for the query form that copy each option, checkbox, scroll bar and text box
' choice into Qopt or QB and then call gensql(db) to rebuild the SQL. add_table and
' add_related_tables add tables to QB, either through the modal dbanewtab dialog or from the joins
' of dbagui_seltab. After adding, they rebuild the table and join lists, the SQL and the diagram.
' The gui_setting_up and setting_options flags make handlers return early while the form sets
' controls from code, which stops feedback loops. SetComments and the tab handlers keep the status
' bar and on-screen hints in line with the number of tables and joins.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports Syncfusion.Diagram.Base
Imports Syncfusion.Windows.Forms.Diagram


Partial Friend Class dbagui
	Inherits System.Windows.Forms.Form

	'This change of method for fueling group events is intended to avoid the instantiation of controls and events when the form loads.
	Private Sub optbcol_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optbcol_0.CheckedChanged, _optbcol_1.CheckedChanged, _optbcol_2.CheckedChanged
		' Errors are ignored here, and Val returns 0 for a Tag it cannot parse, so a bad Tag
		' stores option 0 instead of failing.
		On Error Resume Next
		Dim rb As System.Windows.Forms.RadioButton = CType(eventSender, System.Windows.Forms.RadioButton)
		With rb
			' CheckedChanged fires on the button being cleared as well as on the one being set, so
			' only the newly checked one acts and gensql runs once per change.
			If .Checked Then
				Dim tempTag As Short = Val(.Tag)
				Qopt.colb = tempTag
				' The form-case checkbox is enabled only while the button with Tag 2 is selected.
				chkformcase.Enabled = (tempTag = 2)
				gensql(db)
			End If
		End With
	End Sub
	Private Sub optcolcase_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optcolcase_0.CheckedChanged, _optcolcase_3.CheckedChanged, _optcolcase_2.CheckedChanged, _optcolcase_1.CheckedChanged
		On Error Resume Next
		Dim rb As System.Windows.Forms.RadioButton = CType(eventSender, System.Windows.Forms.RadioButton)
		With rb
			If .Checked Then
				Dim tempTag As Short = Val(.Tag)
				Qopt.colnames_case = tempTag
				gensql(db)
			End If
		End With
	End Sub
	''' <summary>
	''' Unlike the handlers above, this one has no Handles clause, so it runs only when it is
	''' attached at run time.
	''' </summary>
	Private Sub optgroupname_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		On Error Resume Next
		Dim rb As System.Windows.Forms.RadioButton = CType(eventSender, System.Windows.Forms.RadioButton)
		With rb
			If .Checked Then
				Dim tempTag As Short = Val(.Tag)
				Qopt.groupnames = tempTag
				gensql(db)
			End If
		End With
	End Sub
	''' <summary>
	''' This takes the button and its group index instead of event arguments, so it is called from a
	''' dispatcher. The final argument to GenWhereText is whether the second button of the group,
	''' opthaving(1), is the checked one.
	''' </summary>
	Private Sub opthaving_CheckedChanged(ByVal eventSender As System.Windows.Forms.RadioButton, ByVal index As Short)
		On Error Resume Next
		If eventSender.Checked Then
			txtwhere.Text = QB.GenWhereText(db, chkwnum.CheckState = System.Windows.Forms.CheckState.Checked, 0, "", opthaving(1).Checked)
			vwDraw()
		End If
	End Sub
	Private Sub optinnerjoin_CheckedChanged(ByVal eventSender As System.Windows.Forms.RadioButton, ByVal index As Short)
		On Error Resume Next
		If eventSender.Checked Then
			' The button's position in its group is stored directly as the join type. For example,
			' index 1 stores inner_jtype = 1.
			Qopt.inner_jtype = index
			gensql(db)
		End If
	End Sub
	Private Sub optkeycase_CheckedChanged(ByVal eventSender As System.Windows.Forms.RadioButton, ByVal index As Short)
		On Error Resume Next
		If eventSender.Checked Then
			Qopt.keywords_case = index
			gensql(db)
		End If
	End Sub
	Private Sub optordname_CheckedChanged(ByVal eventSender As System.Windows.Forms.RadioButton, ByVal index As Short)
		On Error Resume Next
		If eventSender.Checked Then
			Qopt.ordnames = index
			gensql(db)
		End If
	End Sub
	Private Sub optouterjoin_CheckedChanged(ByVal eventSender As System.Windows.Forms.RadioButton, ByVal index As Short)
		On Error Resume Next
		If eventSender.Checked Then
			Qopt.outer_jtype = index
			gensql(db)
		End If
	End Sub
	Private Sub optstype_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

	End Sub
	''' <summary>
	''' This keeps exactly one statement-type checkbox in effect. Clearing the other boxes fires
	''' their events, which call back in here, and the setting_options flag makes those nested calls
	''' return at once.
	''' </summary>
	Private Sub opt_stmt_type(ByVal c As System.Windows.Forms.CheckBox)
		Try
			If setting_options Then Exit Sub
			setting_options = True

			If c.Checked Then
				'checkboxes aree not mutuallly exclusive, only radio buttons are -
				'so have to do the logic here rather than just depend on it
				For Each cc As CheckBox In stmt_type_chkboxes
					' The clicked box itself is left as it is; only the others are cleared.
					If c Is cc Then
					Else
						cc.Checked = False
					End If
				Next
				' The statement type code is taken from the checkbox Tag.
				QB.StmtType = c.Tag
			Else
				' Unchecking the current box falls back to chk_type_sel with type "S", so one type
				' always stays selected. The nested event from this line exits on the flag.
				chk_type_sel.Checked = True
				QB.StmtType = "S"
			End If
			' Each input box is enabled only for its own type: INTO text for "I", view name and
			' view columns for "V", and wrapper for "O".
			txtselinto.Enabled = (QB.StmtType = "I")
			txtviewname.Enabled = (QB.StmtType = "V")
			chkviewcol.Enabled = (QB.StmtType = "V")
			txtwrapper.Enabled = (QB.StmtType = "O")
			If QB.StmtType = "O" Then
				txtwrapper.Text = QB.SQLWrapper
				' Setting txtwrapper.Text fires txtwrapper_TextChanged, which writes "$sql" back
				' into QB.SQLWrapper and calls gensql before this method's own gensql call.
				If QB.SQLWrapper = "" Then txtwrapper.Text = "$sql"
			End If
			' The flag is cleared before gensql so that later user clicks are handled normally.
			setting_options = False
			gensql(db)
		Catch ex As Exception
		End Try
	End Sub
	Private Sub opttabcase_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _opttabcase_0.CheckedChanged, _opttabcase_3.CheckedChanged, _opttabcase_2.CheckedChanged, _opttabcase_1.CheckedChanged
		On Error Resume Next
		Dim rb As System.Windows.Forms.RadioButton = CType(eventSender, System.Windows.Forms.RadioButton)
		With rb
			If .Checked Then
				Dim tempTag As Short = Val(.Tag)
				Qopt.tabnames = tempTag
				gensql(db)
			End If
		End With
	End Sub

	Private Sub opttabid_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _opttabid_4.CheckedChanged, _opttabid_3.CheckedChanged, _opttabid_0.CheckedChanged, _opttabid_1.CheckedChanged, _opttabid_2.CheckedChanged
		' Any error jumps to the label below, which reports it under the name "opttabid".
		On Error GoTo already_set_error
		Dim rb As System.Windows.Forms.RadioButton = CType(eventSender, System.Windows.Forms.RadioButton)
		Dim index As Short
		With rb
			If .Checked Then
				Dim tempTag As Short = Val(.Tag)
				If gui_setting_up Then Exit Sub
				' The Tag is not used here. Instead all five buttons are scanned and the index of
				' the checked one is stored; for example, if opttabid(3) is checked, tabid_opt
				' becomes 3.
				For index = 0 To 4
					If opttabid(index).Checked Then
						Qopt.tabid_opt = index
					End If
				Next
				do_change_correl_options()
			End If
		End With
		Exit Sub
already_set_error:
		err_msg_simple("opttabid", Err.Description, "")
	End Sub

	''' <summary>
	''' This is shared by the table-id buttons and both scroll-bar handlers. It reassigns table
	''' correlation ids in QB first, then regenerates the SQL from them.
	''' </summary>
	Public Sub do_change_correl_options()
		If gui_setting_up Then Exit Sub
		QB.SetTableCorrelids(True)
		gensql(db)
	End Sub

	Private Function format_tabname(ByRef tab As QTab) As String
		Return tab.formatted_name()
	End Function
	Private Sub pictgui_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pictgui.Click
		On Error Resume Next
		reset_selected_cols()
	End Sub
	Private Sub pictgui_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pictgui.DoubleClick
		' The current query tab number is recorded before the dialog opens, and ComeFrom "I" marks
		' this route for add_table.
		newtab_querytabnum = querytabnum
		add_table("I", True)
	End Sub
	Private Sub pictgui_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles pictgui.MouseMove
		' noclick is True only when no mouse button is held, and it becomes SetComments' leftclick
		' argument.
		Dim noclick As Boolean = (eventArgs.Button = System.Windows.Forms.MouseButtons.None)

		' Hints replace the status text only while statmsg keeps its ButtonFace background, so a
		' message shown with another background is left alone.
		If statmsg.BackColor = System.Drawing.SystemColors.ButtonFace Then
			SetComments(noclick)
		End If
		HideToolTip()
	End Sub

	Private Sub SetMesssage(ByVal txt As String)
		If statmsg.BackColor = System.Drawing.SystemColors.ButtonFace Then statmsg.Text = txt
	End Sub
	Private Sub SetComments(ByVal leftclick As Boolean)
		On Error Resume Next

		' A pending join started from sql_startjoin_form is cancelled when the mouse moves with no
		' button held.
		If sql_startjoin_form IsNot Nothing And leftclick Then
			reset_doing_join()
		End If

		' The note about comments takes priority over every other hint while QB has comments and
		' chkcomm is unchecked.
		If QB.Comments <> "" And chkcomm.Checked = False Then
			statmsg.Text = "Note: your query has Comments/Commands. These can be edited in Statement Options > Comments and Commands"
			Exit Sub
		End If
		Dim txt As String = "DOUBLE CLICK to add a new table to your query."
		Dim txt2 As String = "Click on the WHERE tab to add a search condition to your query." & vbNewLine & "Click on the COLUMNS tab to review or change your query columns."
		If QB.QTabs.Count = 0 Then
			do_screen_msg(txt, Me, 50, 1, "")
			statmsg.Text = "Note: " & txt
		ElseIf QB.QTabs.Count = 1 Then
			do_screen_msg(txt & vbNewLine & txt2, Me, 50, 3, "gui")
			statmsg.Text = Replace(txt2, vbNewLine, " ")
		Else
			' The hint is chosen from the counts. With 2 tables and 0 joins the user is told to
			' join them. With 3 tables and 1 join, 1 < 2 gives the unjoined-tables warning. With 3
			' tables and 2 joins, the general hint is shown.
			If QB.QTabs.Count = 2 And QB.QJoins.Count = 0 Then
				txt = "You must join your tables." & vbNewLine & "Click on a column and drag it to a related column in the other table."
				do_screen_msg(txt, Me, 50, 2, "gui")
				statmsg.Text = "Note: " & Replace(txt, vbNewLine, " ")
			ElseIf QB.QJoins.Count < QB.QTabs.Count - 1 Then
				txt = "Warning: you have some tables that are not joined to any other tables." & vbNewLine &
				  "For your query to be valid, all table must be in a join."
				do_screen_msg(txt, Me, 50, 2, "gui")
				statmsg.Text = "Note: " & Replace(txt, vbNewLine, " ")
			Else
				do_screen_msg(txt2, Me, 50, 3, "gui")
				statmsg.Text = Replace(txt2, vbNewLine, " ")
			End If
		End If
	End Sub
	Private Sub SSTab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sstab.SelectedIndexChanged
		' A Static variable is initialised only on the first call and keeps its value across
		' calls.
		Static last_selected_sstab_index As Short = sstab.SelectedIndex
		#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
		On Error GoTo tab_click_err
		#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance

		' The contents of each tab are rebuilt only when that tab is selected. Tab 5, and any
		' index not listed here, rebuilds nothing.
		Select Case sstab.SelectedIndex
			Case 0
				build_guicols()
			Case 1
				build_tablist()
				build_joinlist()
				resize_tablist()
			Case 2
				build_tabcmb()
				build_colgrid()
			Case 3
				build_wherelist()
				set_where_buttons()
				txtwhere.Text = QB.GenWhereText(db, False, 0, "", False)
				vwDraw()
				resize_where()
			Case 4
				build_uniongrid()
				build_unioncolsgrid()
			Case 6
				build_parmsgrid()
		End Select

		' Leaving the first tab clears any selected join.
		If sstab.SelectedIndex > 0 Then
			reset_selected_join()
		End If
		Exit Sub
tab_click_err:
		err_msg_simple("tab_click", Err.Description, "")
		last_selected_sstab_index = sstab.SelectedIndex
	End Sub
	Private Sub sstab_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles sstab.MouseMove

		#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
		On Error Resume Next
		#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
		Select Case sstab.SelectedIndex
			Case 0
			Case 1
			Case 2
				' Pointing at tab 2 runs check_summary only when the query uses GROUP BY.
				If QB.GroupBy Then
					check_summary()
				End If
			Case 3
				Dim txt As String = "Use this tab to add a WHERE statement (search condition) to your Query " & vbNewLine &
				  "A WHERE statement consists of a number of WHERE clauses, connected by ANDs and ORs." & vbNewLine & "To add a new Where Clause, click on NEW"
				do_screen_msg(txt, Me, 70, 3, "")
			Case 5
		End Select

	End Sub
	Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statmsg.Click

		' When a result grid is shown on this window and the status text begins with "(dbname) "
		' for that grid, a click shows the grid's SQL instead of the status text.
		If current_xg IsNot Nothing And DisplayQueryResultsOnThisWindow Then
			Dim sali As aqtsqlgridinfo = current_xg.Tag
			Dim gpref = "(" & sali.grid_dbname & ") "
			If statmsg.Text.StartsWith(gpref) Then
				msg_box(sali.grid_sql, Me, "SQL Text", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
				Exit Sub
			End If
		End If

		' Only status text longer than 30 characters is opened in a message box; shorter text is
		' already fully visible.
		If Len(statmsg.Text) > 30 Then
			msg_box(statmsg.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
		End If
	End Sub
	Private Sub add_table(ByVal ComeFrom As String, Optional ByVal newtab_setpos As Boolean = False)
		#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
		On Error GoTo add_table_err
		#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
		' The shared dbanewtab fields are set before ShowDialog, and its results are read after
		' the dialog closes.
		dbanewtab_comfrom = ComeFrom
		dbanewtab_tabonly = False
		dbanewtab_schemaonly = False
		dbanewtab.allow_diffdb = False
		dbanewtab.showdblist = True
		dbanewtab.db = db
		dbanewtab.fgui = Me
		dbanewtab.dbg = db.db_group
		dbanewtab.title = "Add Table to Query"
		dbanewtab_type = ""
		dbanewtab.QB = QB
		dbanewtab.Qopt = Qopt
		dbanewtab.set_table_list(QB)
		dbanewtab.ShowDialog()
		' A zero return value ends the method with the query unchanged.
		If sql_newtab_return = 0 Then Exit Sub
		' There are two result forms. The 1-based array seltabs, when seltabsnum > 0, adds plain
		' tables. Otherwise seljoins adds each table together with a join back to dbajn.tab.
		If seltabsnum > 0 Then
			For i As Integer = 1 To seltabsnum
				sql_newtab = QB.AddTable(db, "", seltabs(i).DBS, seltabs(i).Schema, seltabs(i).tabname, "", True, True)
				If Qopt.newcols Then QB.AddAllColsForTable(sql_newtab, False)
				newtab(sql_newtab, db, 0, False)
			Next i
		Else
			For Each dbajn As QTabJoin In seljoins
				sql_newtab = QB.AddTable(db, dbajn, True)
				If dbajn.udralias <> "" Then QB.SetTableCorrelid(sql_newtab, dbajn.udralias)
				If Qopt.newcols Then QB.AddAllColsForTable(sql_newtab, False)
				newtab(sql_newtab, db, 0, False)
				sql_addjoin(dbajn, dbajn.tab, sql_newtab)
			Next
		End If
		' When exactly one table was picked through ComeFrom "T" and the query now has more than
		' one table, the join dialog opens to link QTabs(1) to the new table.
		If seltabsnum = 1 And QB.QTabs.Count > 1 And ComeFrom = "T" Then
			dbajoin.joinmode = "a"
			dbajoin.QB = QB
			dbajoin.passtabfrom = QB.QTabs(1)
			dbajoin.passtabto = sql_newtab
			dbajoin.fgui = Me
			dbajoin.db = db
			dbajoin.ShowDialog()
		End If
		' The lists are rebuilt before gensql so that the table and join state they show matches
		' the regenerated SQL.
		opt_chgtabs = True 'so will regenerate the SQL staement
		build_tablist()
		build_joinlist()
		gensql(db)
		num_tables_message()
		do_repaint()

		Exit Sub
add_table_err:
		err_msg_simple("gui_newtab_click", Err.Description, "")
	End Sub
	Public Sub add_related_tables()

		'adds the tables related to the selected table

		On Error GoTo add_related_err
		If dbagui_seltab Is Nothing Then
			MsgBox("Select a table first (this function will add all the tables related to the table you select)")
			Exit Sub
		End If
		Dim numtabs_added As Short = 0

		' The joins for the selected table are loaded into TabJoins before the loop reads them.
		dbagui_seltab.GetAllJoinsForTable()
		newtab_querytabnum = querytabnum
		Dim tab As QTab = dbagui_seltab
		Dim mess1 As String = dbagui_seltab.TabName & " Num joins found=" & dbagui_seltab.TabJoins.Count & " added"
		For Each dbaj As QTabJoin In dbagui_seltab.TabJoins
			' A join that is already in the query jumps to the label before Next, so it adds
			' nothing and is not counted.
			If QB.JoinIsInQuery(dbaj) Then
				mess1 &= " join-already-exists=" & dbaj.rel_tabname
				GoTo already_in_query
			End If
			Dim dbs As String = dbaj.rel_dbname
			' A related table in the logon database is added with an empty database name, leaving
			' it unqualified.
			If dbs = db.logon_database Then dbs = ""
			sql_newtab = QB.AddTable(db, "", dbs, dbaj.rel_schema, dbaj.rel_tname, "", True, True)
			If dbaj.udralias <> "" Then QB.SetTableCorrelid(sql_newtab, dbaj.udralias)
			sql_addjoin(dbaj, tab, sql_newtab)
			If Qopt.newcols Then QB.AddAllColsForTable(sql_newtab, False)
			mess1 &= " table " & sql_newtab.TabName & " Join=" & dbaj.rel_tabname
			newtab(sql_newtab, db, 0, False)
			opt_chgtabs = True 'so will regenerate the SQL staement

			numtabs_added += 1
already_in_query:

		Next
		' A count of zero usually means every related table was already present, as the mess1
		' trace shows.
		If numtabs_added = 0 Then
			MsgBox("Did not find any tables related to " & tab.TabName)
			'no problem - this is normally becuase they are already in the query.
		End If

		If dbug Then mod_trace("add_related_tables", mess1, tab.TabName, "", "", "", "", "", "")

		gensql(db)
		do_repaint()
		' The handler for the current tab is called again so that a non-default tab shows the
		' newly added tables.
		If numtabs_added > 0 And sstab.SelectedIndex > 0 Then
			SSTab_SelectedIndexChanged(Nothing, Nothing)
		End If
		num_tables_message()
		Exit Sub


add_related_err:
		err_msg_simple("addrel", Err.Description, "")


	End Sub
	Public Sub sql_getpks(ByRef db As AQTDatabase)

		#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
		On Error GoTo get_pks_err
		#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
		If dbug Then mod_trace("sql_getpks", get_dbname(db), "", "", "", "", "", "", "")

		Dim num_tabs As Short = 0
		Dim pkname_i As Short = 0
		Dim col_i As Short = 0
		For Each tab As QTab In QB.QTabs
			num_tabs += 1
			' gotpks is set before the lookup, so each table is queried at most once, even if the
			' lookup raises an error.
			If tab.gotpks = False Then
				tab.gotpks = True
				get_primary_key(db, 3, tab.Schema, tab.tname, tab.dbname, statmsg, comabort, False, "", Nothing)
				' get_primary_key fills slot 3 of indnum and indname. Each key name is compared
				' with every column, so 2 key names against 5 columns makes 10 comparisons.
				For pkname_i = 1 To indnum(3)
					Dim num_cols As Short = tab.Cols.Count
					For col_i = 1 To num_cols
						If tab.Cols(col_i).colname = indname(3, pkname_i) Then
							tab.Cols(col_i).pkcol = True
						End If
					Next col_i
				Next pkname_i
			End If
		Next
		Exit Sub
get_pks_err:
		err_msg_simple("getpks", Err.Description, "")
	End Sub
	Private Sub tvopt_NodeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvopt.NodeMouseClick
		Dim nd As System.Windows.Forms.TreeNode = eventArgs.Node
		tvopt_clicked(nd)
	End Sub
	''' <summary>
	''' This shows the option group box whose Tag equals the clicked node's Name and places it to
	''' the right of the tree. Every other box is hidden, so all six stay hidden when none matches.
	''' </summary>
	Private Sub tvopt_clicked(ByVal nd As System.Windows.Forms.TreeNode)
		Dim i As Short
		'just shows a frame with the appropriate options

		Dim gps As Collection = New Collection
		gps.Add(fpopt0)
		gps.Add(fpopt1)
		gps.Add(fpopt2)
		gps.Add(fpopt3)
		gps.Add(fpopt4)
		gps.Add(fpopt5)
		Try
			Dim cgp As GroupBox = Nothing
			For Each g As System.Windows.Forms.GroupBox In gps
				If g.Tag = nd.Name Then
					cgp = g
				Else
					g.Visible = False
				End If
			Next
			If cgp IsNot Nothing Then
				cgp.Visible = True
				cgp.Top = tvopt.Top
				cgp.Left = tvopt.Left + tvopt.Width + 20
			End If
		Catch ex As Exception
			i = i
		End Try

	End Sub

	Private Sub txtselinto_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtselinto.TextChanged
		' Every keystroke rewrites the INTO clause and regenerates the SQL.
		QB.IntoClause = txtselinto.Text
		gensql(db)
	End Sub
	Private Sub txtsql_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

	End Sub
	Private Sub ec_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ec.TextChanged

		On Error GoTo ecsql_err
		' Change tracking runs only for a named query with saved SQL.
		If Len(queryname) = 0 Then Exit Sub
		If Len(query_sql) = 0 Then Exit Sub

		' The caption is refreshed only when sql_modified changes. Editing the text back to
		' exactly query_sql clears the flag.
		If ec.Text <> query_sql Then
			If Not sql_modified Then
				sql_modified = True
				set_caption()
			End If
		Else
			If sql_modified Then
				sql_modified = False
				set_caption()
			End If
		End If

		Exit Sub
ecsql_err:
		err_msg_simple("ecsql", Err.Description, "")
	End Sub
	Private Sub txtviewname_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtviewname.TextChanged
		' Every keystroke updates the view name in QB and regenerates the SQL.
		QB.viewname = txtviewname.Text
		gensql(db)
	End Sub
	Private Sub txtwrapper_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtwrapper.TextChanged
		' Every keystroke updates the wrapper text in QB and regenerates the SQL.
		QB.SQLWrapper = txtwrapper.Text
		gensql(db)

	End Sub

	Private Sub vsoff_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles vsoff1.Scroll, vsoff0.Scroll
		' The scroll bar's Tag chooses which offset option it controls: 0 for tabid_numchars_off,
		' 1 for tabid_numchars_end_off.
		Dim scrollbarindex As Short = eventSender.tag
		If gui_setting_up Then Exit Sub
		On Error GoTo scrollerr
		Dim eventArgs_Type As System.Windows.Forms.ScrollEventType = eventArgs.Type
		' The handler acts only on EndScroll, so correlation ids and SQL are rebuilt once a drag
		' finishes rather than at every step.
		If eventArgs_Type <> System.Windows.Forms.ScrollEventType.EndScroll Then Exit Sub
		Dim new_numchars As Short

		Select Case (scrollbarindex)
			Case 0
				new_numchars = vsoff0.Value
				Qopt.tabid_numchars_off = new_numchars
				txtoff0.Text = new_numchars.ToString
			Case 1
				new_numchars = vsoff1.Value
				Qopt.tabid_numchars_end_off = new_numchars
				txtoff1.Text = new_numchars.ToString
		End Select
		do_change_correl_options()

		Exit Sub
scrollerr:
		err_msg_simple("vsoff", Err.Description, "")

	End Sub

	Private Sub vstabid_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles vstabid0.Scroll
		Dim scrollbarindex As Short = eventSender.tag
		If gui_setting_up Then Exit Sub
		On Error GoTo scrollerr
		Dim eventArgs_Type As System.Windows.Forms.ScrollEventType = eventArgs.Type
		If eventArgs_Type <> System.Windows.Forms.ScrollEventType.EndScroll Then Exit Sub
		Dim new_numchars As Short

		Select Case (scrollbarindex)
			Case 0
				' Math.Abs stores the count as a positive number, so a value of -3 becomes 3 both
				' in Qopt and in the text box.
				new_numchars = Math.Abs(vstabid0.Value)
				Qopt.tabid_numchars = new_numchars
				txttabid0.Text = new_numchars.ToString
			Case 1
				new_numchars = Math.Abs(vstabid1.Value)
				Qopt.tabid_numchars_end = new_numchars
				txttabid1.Text = new_numchars.ToString
		End Select
		do_change_correl_options()

		Exit Sub
scrollerr:
		err_msg_simple("vstabid", Err.Description, "")

	End Sub

End Class
