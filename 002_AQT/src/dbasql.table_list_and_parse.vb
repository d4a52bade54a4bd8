' Keeps the editor's table list in step with the SQL being edited. parse_sql turns the first
' non-empty statement into a "select * from" query and lets QB.InterpretSQL fill QB.QTabs.
' build_table_list then reads QB.QTabs to fill lsttab, open a table, or pop up a table menu.
' change_table records the chosen QTab in dbasql_tab, which filter_table later uses to build a
' where-filtered query. The rest loads keyword files, sets menu images and handlers, and places
' the list panels according to listboxpos, showdata and listboxesatbot.
Partial Friend Class dbasql
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Closes at most one form, the first open form whose Name is "dbareplace"; the loop stops as
	''' soon as it has closed it.
	''' </summary>
	Private Sub close_replace_window()
		
		Dim i As Short
		
		For i = 0 To My.Application.OpenForms.Count - 1
			If My.Application.OpenForms.Item(i).Name = "dbareplace" Then
				My.Application.OpenForms.Item(i).Close()
				Exit For
			End If
		Next 
		
	End Sub
	
	Private Sub filter_table()
		
		Dim searchinfo As String
		Dim Searchfor As String
		
		On Error GoTo err_filter
		
		' The filter dialog opens only when the database check passes, check_file_save returns
		' False and check_dbasql_tab passes.
		If Not check_database() Then Exit Sub
		
		If check_file_save() Then Exit Sub
		If Not check_dbasql_tab() Then Exit Sub
		
		' A current table with no columns is taken to mean the table was not found, so the user
		' gets a status message instead of the dialog.
		If dbasql_tab.Cols.Count = 0 Then
			statsql.Text = "Could not find table " & dbasql_tab.tabname_quoted
			Exit Sub
		End If
		
		frmquery.ckbCloseWindow.Checked = True
		frmquery.ckbCloseWindow.Enabled = False
		
		' frmquery_query is cleared before the modal dialog, so an empty value afterwards means
		' the dialog returned no condition and nothing is changed.
		frmquery_query = ""
		frmquery.db = db
		frmquery.comefrom = "S"
		frmquery.detach_window()
		frmquery.Tname = dbasql_tab.tabname_quoted
		frmquery.rowno = 0
		frmquery.setvars()
		frmquery.ShowDialog()
		
		If frmquery_query = "" Then Exit Sub
		
		searchinfo = dbasql_tab.SQL
		
		' "*" means no condition. For example, an SQL of "select * from t" with a result of "a =
		' 1" becomes "select * from t where a = 1".
		If frmquery_query <> "*" Then searchinfo = searchinfo & " where " & frmquery_query
		set_edit_control_text(searchinfo)
		Searchfor = ""
		set_query(Searchfor, "")
		ed_goto_end()
		lastinsert = ""
		
		Exit Sub

' Any runtime error in the dialog sequence is reported under the "data_filt" label.
err_filter: 
		Searchfor = "data_filt"
		Err_msg_simple(Searchfor, Err.Description, "")
		
	End Sub
	
	Private Sub get_sql_text_before_after(ByRef beforetext As String, ByRef aftertext As String)
		
		
		Dim i As Integer
		Dim startline, startpos As Integer
		Dim upto_line, upto_pos As Integer
		
		On Error GoTo err_get_sel
		
		i = 0
		startpos = 0
		startline = 0
		upto_line = 0
		upto_pos = 0
		beforetext = ""
		aftertext = ""
		
		If ec.SelectedText <> "" Then
			ec_get_line_col_pos(ec, startline, startpos, upto_line, upto_pos)
			
			For i = 0 To startline - 1
				beforetext = beforetext & ec.GetLineText(i) & vbCrLf
			Next 
			' Left keeps startpos characters, so startpos works as a zero-based column on the
			' start line.
			beforetext = beforetext & Strings.Left(ec.GetLineText(startline), startpos)
			
			' Mid is one-based, so upto_pos + 1 skips the first upto_pos characters; vbCrLf is
			' added even when upto_line is the last line.
			aftertext = Mid(ec.GetLineText(upto_line), upto_pos + 1) & vbCrLf
			For i = upto_line + 1 To ec.Lines.Length - 1
				aftertext = aftertext & ec.GetLineText(i) & IIf(i < ec.Lines.Length - 1, vbCrLf, "")
			Next 
		End If
		
		Exit Sub

' Errors are swallowed, so the ByRef outputs keep whatever had been built before the failure.
err_get_sel: 
		
	End Sub
	
	Private Sub init_menu()
		
		Dim cmitem As ToolStripMenuItem
		Dim i As Integer
		
		init_menubar(MainMenu1)
		set_menu_image(menconn, "conn")
		set_menu_image(menreconnect, "reconn")
		set_menu_image(menget, "open")
		set_menu_image(mensave, "save")
		set_menu_image(menanother, "sql")
		set_menu_image(menprint, "print")
		set_menu_image(menhist, "history")
		set_menu_image(menrunquery, "run")
		set_menu_image(meneditor, "editfile")
		set_menu_image(_mencomm_0, "comment")
		set_menu_image(_mencomm_1, "uncomment")
		set_menu_image(mencommb, "commb")
		set_menu_image(menuncommb, "uncommb")
		set_menu_image(mendb2, "db2")
		set_menu_image(menrunc, "selcurrent")
		set_menu_image(menformat, "format")
		set_menu_image(menunformat, "unformat")
		set_menu_image(_menbrak_0, "brak")
		set_menu_image(_menbrak_1, "braksel")
		set_menu_image(menclear, "cancel")
		set_menu_image(mencopysel, "copy")
		set_menu_image(mencut, "cut")
		set_menu_image(menpastepos, "paste")
		set_menu_image(_menfind_0, "find")
		set_menu_image(_menfind_1, "findnext")
		set_menu_image(_menfind_2, "replace")
		set_menu_image(mengoto, "goto")
		set_menu_image(menundo, "undo")
		set_menu_image(menredo, "redo")
		set_menu_image(mencase0, "lcase")
		set_menu_image(mencase1, "ucase")
		set_menu_image(menfilter, "search")
		set_menu_image(menfile, "export")
		set_menu_image(menrows, "sum")
		set_menu_image(mendistinct, "distinct")
		set_menu_image(menanal, "analcol")
		set_menu_image(mendup, "dupcol")
		set_menu_image(mendata, "viewg")
		set_menu_image(mendbs, "dbs")
		set_menu_image(menhelp, "help")
		set_menu_image(menbook, "book")
		set_menu_image(menbookp, "bookprev")
		set_menu_image(menbookn, "booknext")
		set_menu_image(menoraout, "oradbms")
		set_menu_image(mensumm, "summary")
		
		AddHandler mencaset.DropDownItemClicked, AddressOf cm_DropDownItemClicked
		
		' The context menu shares the main menu's image list, so items copied from menedit can
		' show the same images.
		cmsql.ImageList = MainMenu1.ImageList
		
		FillContextMenuFromMenu(cmsql, menedit, False)
		DisplayMultipeGridsToolStripMenuItem.Checked = ShowMultipleGrids
		
		' Only ToolStripMenuItem entries that have sub-items get the drop-down click handler;
		' separators and plain items are skipped.
		For i = 0 To cmsql.Items.Count - 1
			If TypeOf cmsql.Items(i) Is ToolStripMenuItem Then
				cmitem = cmsql.Items(i)
				If cmitem.DropDownItems.Count > 0 Then
					AddHandler cmitem.DropDownItemClicked, AddressOf cm_DropDownItemClicked
				End If
			End If
		Next 
		
	End Sub
	
	''' <summary>
	''' Lines of the keywords file before the "&lt;opslist&gt;" marker go to lstsql and keywordlist,
	''' and lines after it go to lstop; the marker itself is added to neither list.
	''' </summary>
	Private Sub load_keywords()
		
		Dim getting_operators As Boolean
		Dim keyword As String
		Dim lines As Collection
		Dim i As Short
		
		On Error GoTo err_keys
		
		keywordlist = New Collection
		
		lstsql.Items.Clear()
		lstop.Items.Clear()
		
		keyword = sql_keywords_file
		
		lines = read_file_lines(keyword, "", 0)
		
		' An empty file falls back to the built-in arrays at indices 1 to 30, skipping empty
		' entries; keywordlist is filled only from the file.
		If lines.Count = 0 Then
			
			For i = 1 To 30
				If Len(lstsql_array(i)) > 0 Then
					lstsql.Items.Add((lstsql_array(i)))
				End If
			Next 
			
			For i = 1 To 30
				If Len(lstop_array(i)) > 0 Then
					lstop.Items.Add((lstop_array(i)))
				End If
			Next 
			
		End If
		
		getting_operators = False
		
		For	Each keyword In lines
			
			If keyword = "<opslist>" Then
				getting_operators = True
			Else
				If getting_operators Then
					lstop.Items.Add((keyword))
				Else
					lstsql.Items.Add((keyword))
					keywordlist.Add(keyword)
				End If
			End If
			
		Next keyword
		
		Exit Sub

err_keys: 
		Err_msg_simple("load_keywords", Err.Description, "")
		
	End Sub
	
	''' <summary>
	''' Each line of the intellisense keywords file becomes one entry of keywordlistIntell; on an
	''' error the collection keeps the lines added so far.
	''' </summary>
	Private Sub load_intellKeywords()
		Dim keyword As String
		
		Try
			
			keywordlistIntell = New Collection
			
			Dim lines As Collection = read_file_lines(sql_keywords_Intell_file, "", 0)
			
			For Each keyword In lines
				keywordlistIntell.Add(keyword)
			Next keyword
			
		Catch ex As Exception
			Err_msg_simple("dbasql_new > load_intellkeywords: ", ex.Message, "")
		End Try
		
	End Sub
	
	
	
	''' <summary>
	''' While ss.SelectedIndex is 1 or listboxpos is 0, the current table is not changed; the first
	''' lsttab entry, if any, is selected and focus returns to the editor.
	''' </summary>
	Private Sub new_table(ByRef tab As QTab, Optional ByRef correl As String = "")
		
		If ss.SelectedIndex = 1 Or listboxpos = 0 Then
			If lsttab.Items.Count > 0 Then
				lsttab.SelectedIndex = 0
			End If
			ec.Focus()
		Else
			change_table(tab, correl)
		End If
		
	End Sub
	
	Private Sub unused_set_grid_tags(ByVal xg As Xceed.Grid.GridControl, ByVal qcols As Collection)
		
	End Sub
	
	Private Sub unused_set_linenumbers()
		
	End Sub
	
	''' <summary>
	''' listboxesatbot records whether the four list panels sit in Picture1 (mode 0) or in the ss
	''' tab pages (mode 1), so they are reparented only when the mode changes; mode 2 leaves them
	''' where they are.
	''' </summary>
	Private Sub setup_window()
		On Error GoTo err_setup
		
		setup_buttons_anal()
		
		pictvals.Parent = panvals
		pictcols.Parent = pancol
		
		Select Case listboxpos
			
			Case 0
				sc1.Panel2Collapsed = False
				sc2.Panel2Collapsed = True
				
				Picture1.Visible = True
				
				Picture2.Visible = Not showdata
				
				If Not listboxesatbot Then
					
					pansql.Parent = Picture1
					pancol.Parent = Picture1
					panops.Parent = Picture1
					panvals.Parent = Picture1
					
					pansql.Top = 5
					pancol.Top = 5
					panops.Top = 5
					panvals.Top = 5
					
					listboxesatbot = True
				End If
				
				Picture2.Parent = Picture1
				
				resize_picture1()
				
			Case 1
				sc1.Panel2Collapsed = Not showdata
				sc2.Panel2Collapsed = False
				
				Picture1.Visible = showdata
				
				Picture2.Visible = False
				
				If listboxesatbot Then
					
					pansql.Parent = _ss_TabPage0
					pancol.Parent = _ss_TabPage1
					panops.Parent = _ss_TabPage2
					panvals.Parent = _ss_TabPage3
					
					listboxesatbot = False
					
				End If
				
				resize_ss()
				
			Case 2
				sc1.Panel2Collapsed = Not showdata
				sc2.Panel2Collapsed = True
				
				Picture1.Visible = showdata
				
				Picture2.Visible = False
			Case Else
				
		End Select
		
		tcgrid.Visible = showdata
		menrefg.Enabled = showdata
		
		If Picture1.Visible Then
			resize_picture1()
		End If
		
		' For example, listboxpos 0 with showdata True hides the four lists, and listboxpos 1
		' always shows them.
		Dim htmllistvisible As Boolean = (listboxpos = 0 And Not showdata) Or listboxpos = 1
		
		lstsql.Visible = htmllistvisible
		lstcol.Visible = htmllistvisible
		lstop.Visible = htmllistvisible
		lstval.Visible = htmllistvisible
		
		
		Exit Sub
' Resume Next continues with the statement after the failing one, so one failed layout step does
' not stop the rest of the layout.
err_setup: 
		Resume Next
	End Sub
	
	Public Sub build_table_list(Optional ByRef showfirst As Boolean = True, Optional ByRef display_table As Boolean = False, Optional ByRef showpopup As Boolean = False, Optional ByRef show_column_msg As Boolean = True, Optional ByVal RefreshColList As Boolean = False)
		
		Dim stripname As String
		Dim tabname As String
		Dim stmp As String
		Dim tablecount As Short
		Dim i As Short
		Dim tab As QTab
		Dim quotedTable As String
		Dim idx_found As Short
		
		On Error GoTo err_build_tlist
		
		If Not check_database() Then Exit Sub
		
		With ec
			stmp = .Lines.Length
		End With
		
		' parse_sql refills QB.QTabs from the editor's SQL; everything below reads only that
		' collection.
		parse_sql(ecLinesLength:=CInt(stmp))
		
		tablecount = QB.QTabs.Count
		
		idx_found = 0
		For	Each tab In QB.QTabs
			
			If tab.IsExpression Then
				tabname = "(expression)"
				stripname = tab.ExpressionB
			Else
				tabname = tab.TabName
				stripname = tabname
			End If
			
			If Not dbasql_tab Is Nothing Then
				If InStr(tabname, ".") = 0 Then
					quotedTable = dbasql_tab.tname
				Else
					quotedTable = dbasql_tab.tabname_quoted
				End If
				
				If StrComp(tabname, quotedTable, CompareMethod.Text) = 0 Then
					idx_found = i
				End If
			End If
		Next tab
		
		' With no tables and show_column_msg False, control goes on into the Else branch, which
		' clears lsttab.
		If tablecount = 0 And show_column_msg Then
			
			stripname = "Could not find a table in your SQL"
			statsql.Text = stripname
			MsgBox(stripname, MsgBoxStyle.Information, Nothing)
			
		Else
			
			If opt.SQL_HighlightTableCols(db) Then
				HighlightTableCols(True)
			End If
			
			' When display_table is False the method always returns at the end of this block, so
			' showpopup and showfirst take effect only when display_table is True.
			If Not display_table Then
				
				lsttab.Items.Clear()
				For	Each tab In QB.QTabs
					
					lsttab.Items.Add(tab)
					
					If RefreshColList Then
						For i = 1 To 4
							' With RefreshColList, the tabinfo slots 1 to 4 whose tname matches a
							' listed table are blanked, so those entries no longer match that
							' table.
							If tabinfo(i).tname = tab.tabname_quoted Then
								tabinfo(i).tname = ""
							End If
						Next 
					End If
					
				Next tab
				
				If QB.QTabs.Count > 0 Then
					tab = QB.QTabs.Item(1)
					lsttab.Text = tab.ToString
				End If
				
				ec.Focus()
				
				Exit Sub
				
			End If
			
			If Not showpopup Then
				
				If tablecount > 0 Then
					tab = QB.QTabs.Item(1)
					new_table(tab, tab.Correl)
				End If
				
			Else
				
				' With one table, or with showfirst set, the first table is used directly;
				' otherwise the user picks from cmtabs.
				If tablecount = 1 Or showfirst Then
					tab = QB.QTabs.Item(1)
					If display_table Then
						display_tab(tab.TabName)
					Else
						If get_cols_for_table(tab, False) Then
							lsttab.Text = tab.TabName
							change_table(tab, tab.Correl)
						End If
					End If
				Else
					Dim pt As Point
					
					cmtabs.Items.Clear()
					For	Each tab In QB.QTabs
						Dim lblnewitem As ToolStripItem
						
						' Each popup item shows formatted_name and carries its QTab in Tag, and
						' display_table_mode keeps the mode for when an item is chosen.
						lblnewitem = cmtabs.Items.Add(tab.formatted_name)
						
						With lblnewitem
							.Tag = tab
							.Visible = True
						End With
					Next tab
					
					display_table_mode = display_table
					
					' The cursor's screen position is converted to editor coordinates, so the
					' popup opens at the mouse.
					pt = ec.PointToClient(Cursor.Position)
					cmtabs.Show(ec, pt)
				End If
			End If
		End If
		
		Exit Sub
		
err_build_tlist: 
		
		stmp = "sql_build_tlist"
		Err_msg_simple(stmp, Err.Description, "")
		
	End Sub
	
	
	''' <summary>
	''' Uses the first statement that is not empty after remove_comments. "update emp set a=1"
	''' yields emp, "delete from emp" and "insert into emp ..." yield their third word, and a short
	''' statement such as "emp e" is treated as a table name. The result, "select * from emp e" for
	''' that last case, goes to QB.InterpretSQL.
	''' </summary>
	Private Sub parse_sql(ByVal ecLinesLength As Integer, Optional ByRef querysql As String = "")
		
		Try
			
			
			' -- get the sql from the top of file
			Dim sqla As String = ""
			
			Dim ErrorMessage As String = ""
			
			Dim results_grid As Button = Nothing
			Dim block_end As Boolean = False
			Dim ib_FromAnal As Boolean = False
			Dim cursorline As Integer = 0
			
			Dim splitlines = splitup_sql_ec(db, ec, opt.semidelim(db), get_sql_text_partial, ErrorMessage, Nothing, 2, Nothing, results_grid, block_end, ib_FromAnal, cursorline)
			
			For lineIdx As Integer = 1 To splitlines.Count
				Dim oneLine As String = splitlines(lineIdx).ToString
				
				oneLine = remove_comments(oneLine, False)
				
				If oneLine <> "" Then
					sqla = oneLine
					Exit For
				End If
				
			Next
			
			
			' Returning here, and for run-from-file statements, leaves QB.QTabs as it was, because
			' it is cleared only further down.
			If sqla = "" Then
				statsql.Text = "No tables in query"
				Exit Sub
				
			End If
			
			If IsRunFromFile(sqla) Then Exit Sub
			
			
			Dim words As Collection
			Dim get_tablename As Boolean
			
			words = split_into_words(sqla, 1, 3)
			get_tablename = False
			If words.Count > 2 Then
				Select Case words.Item(1).ToString.ToLower
					Case "update"
						sqla = words.Item(2).ToString
						get_tablename = True
					Case "delete"
						If words.Item(2).ToString.ToLower = "from" Then
							sqla = words.Item(3).ToString
							get_tablename = True
						End If
					Case "insert"
						If words.Item(2).ToString.ToLower = "into" Then
							sqla = words.Item(3).ToString
							get_tablename = True
						End If
				End Select
				
				' With exactly three words, a first word of "as" also makes the text be treated as
				' a table reference.
				If words.Count = 3 And Not get_tablename Then
					If words.Item(1).ToString.ToLower = "as" Then
						get_tablename = True
					End If
				End If
				
			Else
				get_tablename = True
			End If
			
			'This is for a sql statement such as "{ call schema_name.packagename.procedurename( 'parm1', 'parm2' ) }"
			If words.Count > 1 Then
				Select Case words.Item(1).ToString.ToLower
					Case "call", "{call"
						sqla = ""
						get_tablename = False
				End Select
			End If
			
			If get_tablename Then sqla = "select * from " & sqla
			
			QB.QTabs.Clear()
			QB.Qopt.tabid_opt = 2
			QB.InterpretSQL(db, sqla, False)
			
			' querysql returns the rewritten SQL; on an exception the message is shown and
			' querysql is not changed.
			querysql = sqla
			
		Catch ex As Exception
			Err_msg_simple("parse_sql", ex.Message, "")
		End Try
		
	End Sub
	
	Private Sub parse_sql_old(ByVal ecLinesLength As Integer, Optional ByRef querysql As String = "")
		
		Dim sqla As String
		
		On Error GoTo err_parse_sql
		
		sqla = GetSQLText_Net(ec, ecLinesLength, get_sql_text_partial, 3, 100)
		
		sqla = Trim(sqla)
		sqla = strLeft(sqla, 10000)
		If sqla = "" Then Exit Sub
		
		If strLeft(sqla, 6) = "<file>" Then Exit Sub
		
		words_count = splitup_line_simple(sqla, " ", 5, words, True, False, True, False, "", False, False, False)
		
		' Two words or fewer are taken as a table name, for example "emp e" becomes "select * from
		' emp e".
		If words_count <= 2 Then
			sqla = "select * from " & sqla
			
		Else
			sqla = ""
			
			Dim tablename As String = ""
			
			Dim splitlines As Collection = splitup_sql_ec(db, ec, opt.semidelim(db), get_sql_text_partial, tablename, Nothing, 1, Nothing, Nothing, False, False, 0)
			
			For	Each line As String In splitlines
				
				If line.StartsWith("--") Then
					sqla = line
					Exit For
				End If
				
			Next line
			
			If Len(sqla) = 0 Then
				statsql.Text = "No tables in query"
				Exit Sub
			End If
			
		End If
		
		QB.QTabs.Clear()
		QB.Qopt.tabid_opt = 2
		QB.InterpretSQL(db, sqla, False)
		
		querysql = sqla
		
		Exit Sub
err_parse_sql: 
		
		Err_msg_simple("parse_sql", Err.Description, "")
		
	End Sub
	
	Private Sub change_font()
		
		
	End Sub
	
	''' <summary>
	''' changed_tablist and dbasql_tab are set before the Nothing check, so passing Nothing clears
	''' the current table.
	''' </summary>
	Private Sub change_table(ByVal tab As QTab, ByRef correl As String)
		
		changed_tablist = True
		dbasql_tab = tab
		If dbasql_tab Is Nothing Then Exit Sub
		dbasql_tab.Correl = correl
		
		If Not tab.IsExpression Then
			' Only real tables, not expressions, are recorded in savetabs and update the table
			' history menu and the caption; the correlation name is shown in both cases.
			set_list_value(dbasql_tab.tabname_quoted, savetabs, 10)
			
			build_table_hist_sm()
			
			set_caption(True)
		End If
		txttabid.Text = dbasql_tab.Correl
	End Sub
	
End Class
