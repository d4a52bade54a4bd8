' Fetches and displays catalog information about a database object. It looks up a system query by
' statement number, adapts it to the target database and parameters, and then sends the results to
' a grid, tree node, editor, chart or shared results array. The destination depends on the query's
' entry type, marker prefixes in the query text and the grid number. Early outcomes jump to
' store_caption, which turns the module-level errmsg into gsi_result, restores the cursor and
' binary display option, and records elapsed time. Module-level state (errmsg, abort, Parms,
' sql_parms_value, numparms, query_results) is shared with the called routines, and the return
' value is only the window caption.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports Xceed.Utils.Math
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Collections.Generic
Imports System.Security.AccessControl
Imports Syncfusion.Windows.Forms.Edit
Imports Microsoft.Win32.TaskScheduler


Partial Module Module1

	''' <summary>
	''' Results come back mostly through ByRef arguments: gsi_result carries the error or status
	''' text, and have_read_from_cache, procok and elapsed report cache use, tree success and
	''' timing, while the function value is the caption.
	''' </summary>
	Public Function get_system_info_xg(ByRef xg As Xceed.Grid.GridControl, ByRef gridno As Short, _
		  ByRef stmtno As Short, ByRef db As AQTDatabase, ByRef gsi_result As String, _
		  ByRef creator As String, ByRef Tname As String, ByRef dbname As String, _
		  ByRef showpref As Boolean, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, _
		  Optional ByRef ec As EditControl = Nothing, _
				  Optional ByRef creator_id As String = "", Optional ByRef tname_id As String = "", _
				  Optional ByRef objtype As String = "", Optional ByRef basenode As TreeNode = Nothing, _
				  Optional ByRef filter As String = "", _
				  Optional ByVal abortbutton As ToolStripButton = Nothing, _
				  Optional ByRef xc As Xceed.Chart.ChartControl = Nothing, _
				  Optional ByVal appendmode As Boolean = False, _
				  Optional ByVal tabtype As String = "T", Optional ByVal get_from_cache As Boolean = False, _
				  Optional ByRef have_read_from_cache As Boolean = False, Optional ByRef procok As Boolean = False, _
				  Optional ByVal tname_id2 As String = "", Optional ByVal UseCache As Boolean = False, Optional ByRef elapsed As Double = Nothing) As String

		Const ThisProc = "GetSystemInfo"
		' Started on entry so elapsed covers the whole call, including the cleanup at
		' store_caption.
		Dim timer As New aqttimer(1)
		Dim gsi_caption As String = ""
		' reset_optbin is set only after ps_optbin holds the saved option, so exits that happen
		' before then never write an unset ps_optbin back into the connection options.
		Dim reset_optbin As Boolean
		Dim ps_optbin As Short
		' These outputs are cleared first so that early exits report no cache read and no success,
		' and abort is cleared so a stop request from an earlier call does not cancel this one.
		have_read_from_cache = False
		procok = False
		abort = False

		Try

			' With no connection, control jumps past store_caption, so gsi_result keeps this
			' message and is not replaced by errmsg; the cursor has not yet been changed at this
			' point.
			If Not IsDBOpen(db, stat) Then
				err_msg_debug(ThisProc, "db nothing", "")
				gsi_result = "Unable to display info - no database connection"
				GoTo return_line
			End If

			Dim entry As String
			Dim query As String
			Dim ok As Boolean = False
			Dim procparms As Short
			Dim entrytype As String
			Dim tname2 As String
			Dim all_objects As Boolean
			Dim colno As Integer
			Dim newcreator As String
			Dim colcount As Short
			Dim sql As String
			Dim procname As String
			Dim package As String
			Dim parmcol As String = ""
			Dim coll As Collection = Nothing
			Dim checkcase As Boolean
			Dim sqlobj As ExSysQuery
			Dim stmtname As String
			Dim parmoption As String
			Dim oreader As OleDbDataReader
			Dim oNetReader As SqlClient.SqlDataReader
			Dim returnresult As String
			Dim ref_to_field1 As Short
			Dim ref_to_field2 As Short
			Dim ref_to_field3 As Short
			Dim dt As Integer
			Dim ei As Integer
			Dim qinfo As AQTDBGroup
			Dim vqselect_stmtno As String  ' for MS Access
			Dim tabkey As String

			qinfo = db.db_group
			entry = ""
			all_objects = False
			procparms = 0
			entrytype = ""
			query = ""
			ok = False
			procname = ""

			procparms = 0
			newcreator = ""
			tabkey = ""
			package = ""
			returnresult = ""

			If dbug Then
				mod_trace(ThisProc, "Query=" & stmtno, "Parms=" & creator & "," & Tname & "," & creator_id & "," & tname_id & "," & dbname, "", "", "", "", "", "")
			End If

			' errmsg is module-level and is copied into gsi_result at store_caption, so it is
			' cleared here to keep errors from earlier calls out of this result.
			errmsg = ""
			gsi_result = ""

			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

			' 4/7/2019 add creator_id argument for $u, and tname_id2 argument for $3
			sqlobj = Get_System_Query(db, stmtno)

			' Without a system query for this statement number, the caption and gsi_result both
			' stay empty.
			If sqlobj Is Nothing Then GoTo return_line
			query = sqlobj.text
			entrytype = sqlobj.type

			If query = "" Then
				GoTo store_caption
			End If

			' newcreator, procname and tabkey become parameter slots 1 to 3 for the query, so the
			' arguments are copied and then reshaped below without altering the caller's values.
			newcreator = creator
			procname = Tname
			tabkey = ""

			' 10/5/2024
			query = amend_system_query(db, query, dbname, sqlobj.schemalist_query)

			' The database name is spliced into the query only when one is supplied.
			If Len(dbname) > 0 Then
				query = change_sql_database(db, query, dbname, "")
			End If

			' The binary display option is switched for this query according to the query's ascii
			' flag (0 when ascii, otherwise 1) and is restored from ps_optbin after store_caption.
			ps_optbin = db.dbobj.Options.optbin
			If sqlobj.display_data_as_ascii Then
				db.dbobj.Options.optbin = 0
			Else
				db.dbobj.Options.optbin = 1
			End If
			reset_optbin = True
			stat.Text = "Processing query - please wait"

			' Column-info queries do not run the query text; get_colinfo gathers the columns and
			' disp_column_info_xg fills the grid and supplies the caption, while any error just
			' empties the grid.
			If entrytype = "C" Then

				If gridno = 3 Then
					colcount = 1
				Else
					colcount = 3
				End If

				colcount = get_colinfo(db, "", newcreator, procname, dbname, creator_id, tname_id, stat, ca, True, False, False, "", abortbutton, False, tabtype, True, "", False)

				If Len(errmsg) > 0 Then
					If xg IsNot Nothing Then xg.DataRows.Clear()
				Else
					If xg Is Nothing Then
					Else
						gsi_caption = disp_column_info_xg(db, xg, colcount, newcreator, procname)
					End If
				End If
				GoTo store_caption

			Else

				' When prefixes are hidden and no creator is given, the names shift one slot left:
				' creator "" with Tname "EMP" gives newcreator "EMP", and procname takes tabkey,
				' which is still "".
				If Not showpref And Len(newcreator) = 0 Then
					newcreator = procname
					procname = tabkey
					tabkey = ""
				End If

				' For an owner list on a DBMS without an owner setting, only one name is passed:
				' an existing creator keeps its value, otherwise the table name moves into the
				' creator slot, and slot 2 is always emptied.
				If entrytype = "O" And db.dbms_owner = "" Then
					If Len(newcreator) > 0 Then
						procname = ""
					Else
						newcreator = procname
						procname = ""
					End If
				End If

				' 2/9/2023
				gsi_caption = get_window_caption(db, CShort(Val(stmtno)), newcreator, procname, "", "")

				' The caption above is computed from the user-facing names, and parm_type then
				' replaces the slots with id values. Case "1" sends a single value: tname_id "T9"
				' with creator_id "U1" gives newcreator "T9", and an empty tname_id falls back to
				' "U1".
				Select Case sqlobj.parm_type
					Case "1"
						procname = ""
						If tname_id <> "" Then
							newcreator = tname_id
						Else
							newcreator = creator_id
						End If
					Case "2", "3"
						newcreator = creator_id
						If newcreator = "" Then
							newcreator = creator
						End If
						procname = tname_id
					Case "4"
						tabkey = tname_id
						' A VB string comparison with Nothing is true for both Nothing and "", so
						' this normalizes tabkey to an empty string.
						If tabkey = Nothing Then
							tabkey = ""
						End If
					Case "5"
						procname = tname_id
						tabkey = tname_id2
					Case "6"
						newcreator = creator
						procname = creator
						tabkey = creator
					Case "7"
						' 2/9/2023
						tabkey = creator_id
						package = tname_id
						' An empty package becomes "0" before the caption is recomputed with the
						' tabkey and package values.
						If package = "" Then package = "0"
						gsi_caption = get_window_caption(db, CShort(Val(stmtno)), newcreator, procname, tabkey, package)
				End Select

				' For this marker, tname_id names a file whose first 10240 bytes go to the editor,
				' and errmsg is reused as a status label. For example, a 15000-byte file yields
				' "First 10K bytes of the query text shown".
				If query = AQT_QUERY Then
					' 3/7/2023 display the 1st 10k of the file
					Dim getbytes = 1024 * 10
					If stat IsNot Nothing Then stat.Text = "Reading file..."
					query = AQT.get_query_text(tname_id, errmsg, getbytes)
					' 2/21/2022 if this is xceed sql - the only one I know if is SSMS
					ec.Text = query
					ec.MoveToBeginning()
					If errmsg = "" Then
						errmsg = "Query text"
						If FileSize(tname_id) > getbytes Then errmsg = "First 10K bytes of the " & errmsg.ToLower & " shown"
					End If
					entry = errmsg
					GoTo store_caption

				ElseIf Left(query, 3) = AQT_GRD Then

					' The fourth character of the marker selects the view of a saved grid file:
					' its SQL text, its details, or the grid itself.
					Select Case Mid(query, 4, 1)
						Case "1"
							query = saved_results_sql(tname_id, False, "", "", 0, 0, "", "", "", "", "", "")
							ec.Text = query
							ec.MoveToBeginning()
							If errmsg = "" Then errmsg = "SQL Text"
						Case "2"
							disp_savedquery_info_xg(xg, tname_id)
							If errmsg = "" Then errmsg = "Details"
						Case "3"
							' this code derived from from query_to_grid

							Dim qlayout2 As aqtsqlgridinfo = Nothing
							' The imported grid keeps its layout object in xg.Tag, with FullSQL
							' copied from grid_sql, and a saved export layout is applied only when
							' its file exists.
							errmsg = grid_import_from_file(xg, tname_id, Nothing, qlayout2, coll, 100, Nothing, False)
							If errmsg = "" Then
								qlayout2.FullSQL = qlayout2.grid_sql
								xg.Tag = qlayout2
								Dim layoutname = GetExportLayoutName(tname_id)
								If fileexists(layoutname, True) Then
									grid_apply_layout_simple(xg, layoutname)
								End If
							End If
					End Select
					GoTo store_caption

				ElseIf Left(query, 3) = AQT_XCF Then

					' substance of this - from aqt_query_file

					Dim queryname = tname_id
					' A chart name without a directory is resolved against the configured query
					' directory, and a missing file ends the call with an error message.
					If file_dir(queryname) = "" Then
						queryname = opt.querydir.value & "\" & queryname
					End If

					If Not fileexists(queryname, True) Then
						errmsg = "Error: chart file " & queryname & " does not exist"
						GoTo store_caption
					End If

					Select Case Mid(query, 4, 1)
						Case "1"
							Dim chartobj As New AQTChart(xc)
							chartobj.LoadLayoutFile(xc, queryname, True, True, False)
							chartobj.saveFileName = queryname
							xc.Tag = chartobj

						Case "2"
							disp_savedchart_info(xc, Tname, xg, queryname)
						Case "3"
							If ec Is Nothing Then
							Else
								ec.Text = get_savedchart_sql(xc, Tname, queryname)
							End If

					End Select
					GoTo store_caption

				End If

				' Over ODBC, every entry type except "M" is answered by the ODBC metadata routines
				' instead of the query text, and the status bar then shows the grid's row count.
				If db.useodbc And entrytype <> "M" Then
					db.last_active = TimeString
					Select Case entrytype
						Case "S"

							If gridno = 1 Then
								GetODBCSchemas(db, query, basenode)
							Else
								GetODBCTables_xg(db, xg, newcreator, query, objtype, filter)
							End If

						Case "T"

							' 8/16/2023 get just user-defined tables
							If showpref Then
								get_tab_odbc_xg(db, newcreator, query, xg, basenode, objtype, filter, showpref)
							Else
								get_tab_odbc_xg(db, "%", query, xg, basenode, objtype, filter, showpref)
							End If

						Case "A"
							get_odbc_tabacc_xg(db, xg, newcreator, procname, showpref)
						Case "P"
							get_odbc_pk_xg(db, xg, newcreator, procname, dbname)
						Case "B"
							' 3/1/2024 need to avoid pre_query() for informix
							' See comment in get_odbc_procparm_col_index
							' Does it need to be more complicated
							If db.aqt_type = "I" Then
								get_odbc_procparm_xg(db, xg, newcreator, procname, dbname)
							Else
								get_odbc_procparm_xg(db, xg, newcreator, procname, "")
							End If

						Case "F"
							get_odbc_fk_xg(db, xg, newcreator, procname, "D", 0)
						Case "I"
							get_odbc_index_xg(db, xg, newcreator, procname, 0)
						Case "R"
							get_odbc_fk_xg(db, xg, newcreator, procname, "F", 0)
						Case "Q", "X", "V"

							' not used

							' 7/1/2021 this appears to be legacy code that is not used
							' 6/13/2021 Access query text - there is no SQL in the system catalog table or view
							query = get_access_viewdefn(db, Tname)
							If entrytype = "Q" Or entrytype = "V" Then
								' query_results is allocated lazily (500 rows by 1 column) when no
								' column limit exists yet, and the query text is put into cell
								' (1,1) for get_viewdef_xg to read.
								If query_results_col_limit = 0 Then
									query_results_row_limit = 500
									query_results_col_limit = 1
									ReDim query_results(query_results_row_limit, query_results_col_limit)
								End If
								query_results_rows = 1
								query_results_cols = 1

								query_results(1, 1) = query
								get_viewdef_xg(db, xg, gridno, entrytype, creator, Tname, creator_id, tname_id, ok, stat, ca, ec, abortbutton)

							Else
								ec.Text = query
								ec.MoveToBeginning()

							End If

					End Select
					' 9/6/2023 show the count of objects in the status
					stat.Text = format_word("object", xg.DataRows.Count, False) & " displayed"
					GoTo store_caption
				End If
				all_objects = False
				' On these DBMS types, a query beginning with "show " (in any case) marks
				' all_objects, which forces the parameter substitution below and is passed to
				' replace_parms.
				If db.aqt_type = "R" Or db.aqt_type = "Y" Or db.aqt_type = "YY" Then
					If StrComp(Left(query, 5), "show ", CompareMethod.Text) = 0 Then
						all_objects = True
					End If
				End If

				' if I'm not using parms from opt.useparms, or it's an owner list, replace parms here
				numparms = 0
				If Not AQT.opt.useparms.Item(db) Or entrytype = "O" Or all_objects Or (Not qinfo.useparms) Then
					Parms(1) = newcreator
					Parms(2) = procname
					Parms(3) = tabkey
					query = replace_parms(query, Parms, numparms, all_objects)
				End If

				' When exactly one parameter was substituted and no parm_type is set, the caption
				' is rebuilt from the creator alone.
				If numparms = 1 And Trim(sqlobj.parm_type) = "" And Len(creator) > 0 And Len(Tname) > 0 Then
					gsi_caption = get_window_caption(db, CShort(Val(stmtno)), creator, "", "", "")
				End If

				' Only grid 4 asks the display routines to check case.
				checkcase = (gridno = 4)
				' sql_parms_value holds the four final slot values, including the package, for the
				' display routines.
				sql_parms_value(1) = newcreator
				sql_parms_value(2) = procname
				sql_parms_value(3) = tabkey
				sql_parms_value(4) = package

				' hexcheck is true when the query's flag is "hex", ignoring case.
				Dim hexcheck = sqlobj.flag.ToLower() = "hex"

				Select Case entrytype

					Case "S", "T"
						disp_colinfo_array_new(db, query, stat, ca, True, "", "", "", coll, abortbutton, -1, returnresult, hexcheck, False, Nothing, False)
						disp_colinfo_detail_xg(xg, checkcase, entrytype, coll)

					Case "X", "W"
						procparms = disp_colinfo_oneval_xg(db, xg, query, gridno, checkcase, entry, stat, ca, ec)

					Case "V", "Q"
						disp_colinfo_array_new(db, query, stat, ca, True, "text", "", "", Nothing, abortbutton, -1, returnresult, hexcheck, False, Nothing, False)

						' Access query - used to display query in grid for edit
						get_viewdef_xg(db, xg, gridno, entrytype, creator, Tname, creator_id, tname_id, checkcase, stat, ca, ec, abortbutton)

					Case "A"
						If db.aqt_type = "O" Or db.aqt_type = "M" Or db.aqt_type = "E" Or db.PostgreSQLType Then
							disp_access_grid_xg(db, xg, checkcase, query, stat, ca, objtype)
						Else
							procparms = disp_colinfo_xg(db, xg, query, stmtno, gridno, objtype, entry, stat, ca, filter, Nothing, abortbutton, returnresult, False)
						End If

					' The procedure-parameter query leaves its results in query_results, and its
					' first cell is split into parameters before display; when errmsg is set,
					' display is skipped and the message is reported.
					Case "N"
						disp_colinfo_array_new(db, query, stat, ca, True, "", "", "", coll, abortbutton, -1, returnresult, hexcheck, False, Nothing, False)
						If errmsg <> "" Then
							' message caused by comment (which appears before returncode)
							' drop through to display current value
							GoTo store_caption
						End If

						disp_colinfo_split_procparms(query_results(1, 1))

						disp_colinfo_procparms(db, xg, stmtno, coll)

					Case "O"
						' For owner-type entries, the first character of the query text picks the
						' ODBC routine, and the exact text "IC" lists index columns instead of
						' indexes.
						Select Case Left(query, 1)
							Case "X"

								If gridno = 1 Then
									GetODBCSchemas(db, query, basenode)
								Else
									GetODBCTables_xg(db, xg, newcreator, query, objtype, filter)
								End If
							Case "S"
								If basenode Is Nothing Then
								Else
									GetODBCTables_xg(db, xg, newcreator, query, objtype, filter)
								End If
							Case "T"
								If showpref Then
									get_tab_odbc_xg(db, Tname, query, xg, basenode, objtype, filter, showpref)
								Else
									get_tab_odbc_xg(db, "%", query, xg, basenode, objtype, filter, showpref)
								End If
							Case "P"
								get_odbc_pk_xg(db, xg, newcreator, procname, dbname)
							Case "D"
								get_odbc_fk_xg(db, xg, newcreator, procname, "D", 0)
							Case "F"
								get_odbc_fk_xg(db, xg, newcreator, procname, "F", 0)
							Case "B"
								If db.aqt_type = "I" Then
									get_odbc_procparm_xg(db, xg, newcreator, procname, dbname)
								Else
									get_odbc_procparm_xg(db, xg, newcreator, procname, "")
								End If

							Case "I"
								If query = "IC" Then
									get_odbc_indexcols_xg(db, xg, newcreator, procname, 0)

								Else
									get_odbc_index_xg(db, xg, newcreator, procname, 0)
								End If

						End Select

					' For the remaining entry types, gridno picks the destination: 1 and 8 fill
					' tree nodes, 2 fills a grid (from the cache when possible), 3 to 7 fill a
					' grid directly, and 9 fills query_results.
					Case Else

						' query should have an entry type of S, T, X, V, N or O
						' but older versions of AQT allow empty entry types
						' or stmtno=4 is a parameter query where the value may represent a list of objects
						' so call normal function to implement these

						Dim syscoll As Collection = Nothing
						coll = Nothing
						If Not gridno = 1 Then
							' The disk cache is consulted only when it is enabled for objects and
							' the caller allows it; any error discards the collection so grid 2
							' falls back to running the query.
							If opt.use_disk_cache_objects(db) And UseCache Then
								Dim cacheobj As DiskCache
								If gridno = 1 Then
									cacheobj = db.CacheA
								Else
									cacheobj = db.CacheB
								End If

								syscoll = Database.get_system_info_coll(db, query, stmtno, coll,
								  stat, ca, newcreator, procname, tabkey, get_from_cache, errmsg, have_read_from_cache, cacheobj, abortbutton)  ' 8/26/2023
								If errmsg <> "" Then syscoll = Nothing
							End If
						End If

						' if this is an AQT query, then the Schema col should contain a filter - add code here to skip filtering
						' a can populate temptable

						If gridno > 2 And gridno < 8 Then
							procparms = disp_colinfo_xg(db, xg, query, stmtno, gridno, objtype, entry, stat, ca, filter, Nothing, abortbutton, returnresult, False)

							' 4/21/2023 if empty procedure list then check for error description in DBMS system table
							If entrytype = "F" Then
								If db.aqt_type = "O" And xg.DataRows.Count = 0 Then
									If newcreator = AQT_PUBLIC Then
										query = procname
									Else
										query = get_tabname(db, newcreator, procname, False, "", False, False, "")
									End If

									query = "(select * from " & query & ")"
									colcount = get_colinfo(db, query, "", "", "", "", "", stat, ca, True, False, False, "", Nothing, False, "T", True, "", False)
									If Len(errmsg) > 0 Then
										gsi_result = errmsg
									Else
										If xg Is Nothing Then
										Else
											gsi_caption = disp_column_info_xg(db, xg, colcount, newcreator, procname)
										End If
									End If
								End If
							End If
						End If

						If gridno = 1 Then
							If basenode Is Nothing Then
							Else
								' Oracle stuff - impossible to say what owner to use for synonyms
								' just list ones that belong to the login id for now - Show All to get all owners
								Dim schemalist_query As Collection = Nothing
								' The schema list is passed to the tree only when this statement
								' is the group's schema query.
								If stmtno = db.db_group.schema_query Then schemalist_query = db.schemalist
								Dim newcache As DiskCache = Nothing
								If opt.use_disk_cache_schemas(db) And UseCache Then
									newcache = db.CacheA
								End If
								syscoll = Database.get_system_info_coll(db, query, stmtno, coll, stat, ca, newcreator, procname, tabkey, get_from_cache, errmsg, have_read_from_cache, newcache, abortbutton)
								If check_return_message(db, errmsg) Then
								End If
								' On error the tree is left untouched, and the collection is
								' filtered only after a successful fetch.
								If errmsg <> "" Then GoTo store_caption

								syscoll = collection_filter2(syscoll, filter)

								disp_colinfo_tv_coll(db, basenode, syscoll, schemalist_query, ei, procok)

							End If

						End If

						If gridno = 2 Then

							' these are system tables of accessible tables
							Dim sobj As schemaobj
							Dim tablecoll As Collection = Nothing
							' For the group's table query, the schema object supplies up to the
							' configured IntelliSense limit of table entries to the grid routine.
							If stmtno = db.db_group.table_query Then
								sobj = get_schemaobj(db, newcreator)
								If sobj IsNot Nothing Then tablecoll = sobj(opt.Intellisense_MaxItems.value, False, False)
							End If

							' A cached collection is displayed directly; otherwise the query is
							' run against the database.
							If syscoll IsNot Nothing Then
								procparms = disp_colinfo_coll(db, xg, syscoll, stmtno, coll, gridno, objtype, entry, stat, ca, filter, tablecoll, appendmode)
							Else
								procparms = disp_colinfo_xg(db, xg, query, stmtno, gridno, objtype, entry, stat, ca, filter, tablecoll, abortbutton, returnresult, appendmode)
							End If
						End If

						If gridno = 8 Then
							If basenode Is Nothing Then
							Else
								procparms = disp_colinfo_tv_new(db, basenode, query, stat, ca, Nothing, dt, procok)
							End If

						End If

						If gridno = 9 Then
							disp_colinfo_array_new(db, query, stat, ca, True, "", "", "", Nothing, abortbutton, -1, returnresult, False, False, Nothing, False)
						End If


				End Select

				' On this DBMS type, an error paired with return code "S1000" is reported as an
				' empty object list.
				If db.aqt_type = "V" Then
					If errmsg <> "" And returnresult = "S1000" Then
						errmsg = "No objects defined"
					End If
				End If

			End If

			elapsed = timer.GetElapsedSecs()

		Catch ex As Exception
			' After the error is logged, control falls through to store_caption, where gsi_result
			' is set again from errmsg.
			err_msg_simple(ThisProc, ex, "")
			gsi_result = errmsg
		End Try


store_caption:

		' On every path that reaches this label, gsi_result ends up derived from errmsg, so
		' messages from the callees become the caller's result.
		gsi_result = errmsg

		' 2/7/2023 don't really need this anymore
		If db.aqt_type = "O" And Not procok And gridno < 3 Then
			Check_Oracle_Error(db, gsi_result)
		End If

		gsi_result = Database.AuthMsg(db, gsi_result)
		' Clearing the current row leaves the newly filled grid with no row selected.
		If xg IsNot Nothing Then xg.CurrentRow = Nothing

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

		elapsed = timer.GetElapsedSecs()
		If dbug Then mod_trace(ThisProc, timer.GetElapsed(), "", "", "", "", "", "", "")

		' The saved binary option is restored only when it was actually changed above.
		If reset_optbin Then
			db.dbobj.Options.optbin = ps_optbin
		End If

return_line:
		' The caption is empty whenever no path computed one, such as a missing connection or an
		' empty query.
		Return gsi_caption

	End Function

End Module
