' Lets the user add a favourite to the favourites file: a database object, a schema, or a saved
' query, results or chart file, filed under a folder chosen in a tree. The caller fills the public
' fields (db, dbname, objname, objtype, AddSchema and the schema settings) before showing the
' form, and Load needs db to be set. Load reads the favourites file path from db and builds the
' tree. Node clicks, the object picker and the file picker then update the fields and text boxes.
' comok checks for a duplicate, writes the entry and closes the form.
Option Strict Off
Option Explicit On
Friend Class dbafavadd
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Path copied from db.fav_fname in Load; every favourites read and write in this form goes to
	''' this file.
	''' </summary>
	Dim fav_fname As String
	
	'local variables to be returned to calling form
	Public creator_id, objname, objtype, tname_id, tname_id2 As String 'for database objects
	
	Public db As AQTDatabase
	Public dbname As String
	
	''' <summary>
	''' Name (key) of the last clicked tree node, "db" until a node is clicked; used both as the
	''' target folder and as the parent key for a new folder.
	''' </summary>
	Private selected_foldername As String
	''' <summary>
	''' Set when a folder is created or a schema is added, so comok calls favourites_changed_folders
	''' before closing.
	''' </summary>
	Private changed_folders As Boolean
	
	''' <summary>
	''' When True, Load disables the query-file button so the file preset by the caller is kept.
	''' </summary>
	Public cannot_change_query As Boolean
	Public queryno As Short
	Public AddSchema As Boolean
	Public schema As String
	Public showpref As Boolean
	
	''' <summary>
	''' Searches the whole tree for a node whose Name equals nodekey; Result stays False unless
	''' RecurseNodes finds a match.
	''' </summary>
	Private Function folder_exists(ByRef nodekey As String) As Boolean
		
		Dim Result As Boolean
		RecurseNodes(tv.Nodes, nodekey, Result)
		If Result = True Then
			'if there are results, there will be at least one child node
			folder_exists = True
		Else
			'there are no child nodes, so there are no results
			folder_exists = False
		End If
		
	End Function
	
	''' <summary>
	''' Depth-first search that only ever sets result to True, so the caller must pass False. Exit
	''' Sub leaves only the current level, and the outer levels keep scanning.
	''' </summary>
	Private Sub RecurseNodes(ByVal col As TreeNodeCollection, ByVal nodekey As String, ByRef result As Boolean)
		'This recursive call may change to a non-recursive function if the population of child nodes
		'is changed from complete to on-demand
		Try
			'loop through all nodes in this collection
			Dim node As TreeNode
			For	Each node In col
				If node.Name = nodekey Then
					result = True
					Exit Sub
				End If
				'if there are any child nodes, call this function recursively
				If node.Nodes.Count > 0 Then
					RecurseNodes(node.Nodes, nodekey, result)
				End If
			Next 
		Catch eR As Exception
			Dim emsg As String = "dbafavadd > RecurseNodes: "
			err_msg_simple(emsg, eR.Message, "")
		End Try
	End Sub
	
	Private Sub get_objname()
		
		Try
			' The object dialog is configured through shared dbanewtab_* globals and reports the
			' chosen object back through them. dbanewtab_tabname is cleared first, so it is still
			' empty after a cancel.
			dbanewtab_tabonly = True
			dbanewtab_show_objects = True
			dbanewtab_schemaonly = False
			dbanewtab_comfrom = "S"
			dbanewtab_tabname = ""
			dbanewtab.db = db
			dbanewtab.dbg = db.db_group
			dbanewtab.title = "Select object to be added to Favorites"
			dbanewtab.set_table_list("")
			dbanewtab.showdblist = False
			dbanewtab.allow_diffdb = False
			dbanewtab.showcopy = False
			dbanewtab_type = "%"
			dbanewtab.ShowDialog()
			
			' On cancel the previously chosen object and the text boxes are kept; a new pick
			' clears txtquery.
			If Len(dbanewtab_tabname) > 0 Then
				objname = dbanewtab_tabname
				objtype = dbanewtab_type
				creator_id = dbanewtab_schema_id
				tname_id = dbanewtab_tabname_id
				txtname.Text = objname
				txttype.Text = get_objdesc_from_type(db.db_group, objtype)
				txtquery.Text = ""
			End If
			set_comok_enabled()
			
		Catch ee As Exception
			Dim emsg As String = "dbafavadd > get_objname: "
			err_msg_simple(emsg, ee.Message, "")
		End Try
		
	End Sub
	
	Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
		Me.Close()
	End Sub
	
	
	Private Sub comnew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comnew.Click
		
		Try
			' InputBox returns "" both for cancel and for empty input, and either one ends the
			' sub.
			Dim foldername As String = InputBox("Enter folder name")
			If foldername = "" Then
				Exit Sub
			End If
			' "\" separates levels in node keys, so it is replaced, and ";" is removed here as in
			' comok. For example, folder "db" and input "a\b;c" give the key "db\a/b c".
			foldername = Replace(foldername, ";", " ")
			foldername = Replace(foldername, "\", "/")
			Dim nodekey As String = selected_foldername & "\" & foldername
			If folder_exists(nodekey) = True Then
				MsgBox("A folder with this name already exists")
				Exit Sub
			End If
			Dim obj As New favobj
			obj.entry_type = "node"
			obj.database = dbname
			obj.folder = nodekey
			' The folder is appended as a "node" entry, and the tree is rebuilt so that the new
			' folder shows and later folder_exists checks can find it.
			Dim fstring As String = favourites_to_string(obj)
			Call save_file(fav_fname, fstring, True, False, False, False, False, False)
			Call favourites_show_tree(db, tv, dbname, False, "%")
			changed_folders = True
			
		Catch ee As Exception
			Dim emsg As String = "dbafavadd > comnew_Click: "
			err_msg_simple(emsg, ee.Message, "")
		End Try
		
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		
		Dim obj_type As String
		
		Try
			' The database argument is empty only when the all-databases checkbox is visible and
			' ticked; the query-file branch below always passes "".
			Dim lookfordb As String = dbname
			If chkdbs.Visible And chkdbs.Checked Then
				lookfordb = ""
			End If
			
			' Only the literal type text "schema" is treated as a schema in the duplicate check;
			' everything else is checked as "obj".
			If txttype.Text = "schema" Then
				obj_type = "schema"
			Else
				obj_type = "obj"
			End If
			If favourites_object_exists(fav_fname, lookfordb, obj_type, selected_foldername, objname, objtype) Then
				'check if the favourite already exists in the same folder
				MsgBox("An object of this name already exists in this folder")
				Exit Sub
			End If
			
			' optschema is set only by Load from AddSchema, so this branch runs exactly when the
			' form was opened for a schema.
			If optschema.Checked Then 'ADDING SCHEMA
				Call favourites_add(fav_fname, selected_foldername, lookfordb, objname, objtype, Replace(txtdesc.Text, ";", ""), creator_id, tname_id, tname_id2, True, queryno, schema, showpref)
				changed_folders = True
			Else
				If optfavtype(0).Checked Then 
					Call favourites_add(fav_fname, selected_foldername, lookfordb, objname, objtype, Replace(txtdesc.Text, ";", ""), creator_id, tname_id, tname_id2, False, 0, "", False)
				Else
					Call favourites_add(fav_fname, selected_foldername, "", objname, objtype, Replace(txtdesc.Text, ";", ""), "", txtquery.Text, "", False, 0, "", False)
				End If
			End If
			If changed_folders = True Then
				Call favourites_changed_folders(fav_fname)
			End If
			Me.Close()
			
		Catch ee As Exception
			
			Dim emsg As String = "dbafavadd > comok_Click: "
			err_msg_simple(emsg, ee.Message, "")
		End Try
		
	End Sub
	
	Private Sub comquery_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comquery.Click
		
		Dim qfname As String
		
		Try
			
			' opt.dialog(db) chooses between the standard open dialog in the query directory and
			' the dbasave dialog in "R" mode; a cancel from either leaves every field unchanged.
			If opt.dialog(db) = True Then
				qfname = get_open_file_name(opt.querydir.value, "Queries (*.sql)|*.sql|Saved Results (*.grd)|*.grd|Chart (*.xcf)|*.xcf", 1, "Select File", dbamdi.dlgOpen, "")
				If qfname = "" Then Exit Sub
			Else
				dbasave_fname = ""
				dbasave.smode = "R"
				dbasave.allow_multiselect = False
				dbasave.db = Nothing
				dbasave.show_chart_files = True
				dbasave.ShowDialog()
				If Not dbasave_ok Then
					Exit Sub
				Else
					qfname = dbasave_fname
				End If
			End If
			
			txtquery.Text = qfname
			' Setting txtqshort also fires txtqshort_TextChanged, which copies the name into
			' objname and refreshes the OK button.
			txtqshort.Text = file_name(file_fname(qfname))
			txtname.Text = ""
			objname = txtqshort.Text
			
			' For example, "sales.grd" gives "grd", and an unlisted extension falls back to
			' "query".
			Select Case file_extL(qfname)
				Case "grd"
					objtype = "grd"
				Case "sql"
					objtype = "query"
				Case "xcf"
					objtype = "xcf"
				Case Else
					objtype = "query"
			End Select
			set_comok_enabled()
		Catch ee As Exception
			Dim emsg As String = "dbafavadd > comquery_click: "
			err_msg_simple(emsg, ee.Message, "")
		End Try
		
	End Sub
	
	Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsel.Click
		
		Try
			Call get_objname()
		Catch ee As Exception
			Dim emsg As String = "dbafavadd > comsel_click: "
			err_msg_simple(emsg, ee.Message, "")
		End Try
		
	End Sub
	
	Private Sub dbafavadd_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Try
			Call initialise_form(Me, False)
			fav_fname = db.fav_fname
			Call favourites_show_tree(db, tv, dbname, False, "%")
			txtdesc.Text = ""
			' A preset file type from the caller selects the query-file mode; any other objtype is
			' treated as a database object.
			If objtype = "query" Or objtype = "grd" Or objtype = "xcf" Then 'this is specific to the Save Results screens
				optfavtype(1).Checked = True
				txtquery.Text = objname
				txtqshort.Text = file_name(file_fname(objname))
				txtname.Text = ""
				objname = txtqshort.Text
				txttype.Text = objtype
			Else 'this is specific to the Tables screens
				' Both radio buttons are cleared for a schema, and the object panel is shown
				' directly because no CheckedChanged handler will show it.
				If AddSchema = True Then
					optfavtype(0).Checked = False
					optfavtype(1).Checked = False
					fpobj.Visible = True
					fpquery.Visible = False
				Else
					optfavtype(0).Checked = True
				End If
				
				txtname.Text = objname
				txttype.Text = get_objdesc_from_type(db.db_group, objtype)
			End If
			Me.optschema.Checked = AddSchema
			optfavtype(0).Enabled = Not AddSchema
			optfavtype(1).Enabled = Not AddSchema
			' optschema is never user-editable; it only mirrors AddSchema.
			optschema.Enabled = False
			txtdesc.Enabled = Not AddSchema
			
			selected_foldername = "db"
			set_comok_enabled()
			comquery.Enabled = (cannot_change_query = False)
			
			' The all-databases option appears only when dbsysowner is non-empty, so lookfordb can
			' be emptied only then.
			chkdbs.Visible = (db.dbsysowner <> "")
			
		Catch ee As Exception
			
			Dim emsg As String = "dbafavadd > dbafavadd_Load: "
			err_msg_simple(emsg, ee.Message, "")
		End Try
		
	End Sub
	
	Private Sub set_comok_enabled()
		Try
			' Object and schema modes need a name; query mode needs both the full path and the
			' short name.
			If optfavtype(0).Checked = True Then
				comok.Enabled = objname <> ""
			ElseIf optschema.Checked = True Then
				comok.Enabled = objname <> ""
			Else
				comok.Enabled = txtquery.Text <> "" And txtqshort.Text <> ""
			End If
		Catch ee As Exception
			Dim emsg As String = "dbafavadd > set_comok_enabled(): "
			err_msg_simple(emsg, ee.Message, "")
		End Try
	End Sub
	
	Private Sub optfavtype_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optfavtype_1.CheckedChanged, _optfavtype_0.CheckedChanged
		
		Try
			' Both buttons fire CheckedChanged when the selection switches, so only the newly
			' checked one acts. Its Tag ("0" or "1") picks the panel to show, read late-bound
			' under Option Strict Off.
			If eventSender.Checked Then
				Dim my_index As Short = Val(eventSender.tag)
				fpobj.Visible = (my_index = 0)
				fpquery.Visible = (my_index = 1)
			End If
		Catch ee As Exception
			Dim emsg As String = "dbafavadd > optfavtype_CheckedChanged: "
			err_msg_simple(emsg, ee.Message, "")
		End Try
	End Sub
	
	Private Sub tv_NodeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tv.NodeMouseClick
		Dim Node As TreeNode = eventArgs.Node
		' The node's Name is its full folder key, for example "db\a".
		selected_foldername = Node.Name
	End Sub
	
	Private Sub txtqshort_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtqshort.TextChanged
		Try
			objname = txtqshort.Text
			Call set_comok_enabled()
		Catch ee As Exception
			Dim emsg As String = "dbafavadd > txtqshort_TextChanged: "
			err_msg_simple(emsg, ee.Message, "")
		End Try
	End Sub
	
	''' <summary>
	''' Maps an index to the two radio buttons; any index other than 0 returns _optfavtype_1.
	''' </summary>
	Private Function optfavtype(ByVal Index As Short) As RadioButton
		Select Case Index
			Case 0
				optfavtype = _optfavtype_0
			Case Else
				optfavtype = _optfavtype_1
		End Select
	End Function
End Class
