' Runs SQL from the editor and maintains the form's side lists and menus. do_sql checks whether
' the query is blank and records a history entry. It then either runs a file of statements,
' handles the editor text as one statement, or hands a multi-statement script to do_sql_mult or a
' dbalog window. Status text, autosave, history and a transaction prompt are handled at the shared
' label "again". The other methods fill the database combo, the actions menu, column, SQL and
' operator lists, and load query text or undo history into the editor. They share form state such
' as db, ec, statsql, elap and runningquery.
Imports Xceed.Grid
Imports Syncfusion.Windows.Forms.Edit

Partial Friend Class dbasql
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Results come back through processed_ok and run_result, which hold the outcome of the last
  ''' statement that ran. Unless onlyonestmt is True, the statements are split from the editor
  ''' control ec, not from sql. sql itself is used only for the blank check, the history entry and
  ''' the run-from-file test.
  ''' </summary>
  Public Sub do_sql(ByRef sql As String, ByVal smode As String, ByRef qname As String, ByRef qtime As String, Optional ByRef onlyonestmt As Boolean = False,
                    Optional ByRef processed_ok As Boolean = True, Optional ByRef run_result As String = "",
                    Optional ByVal DisplayGrid As GridControl = Nothing, Optional ByVal DisplayDB As AQTDatabase = Nothing, Optional get_explain_cost As Boolean = False,
                    Optional ByVal qr As AQTQueryReq = Nothing)

    '----------------------------
    ' do_sql - run one or more SQL statements
    ' SQL    = SQL query to execute
    ' DisplayGrid = grid control to display results in
    ' onlyonestmt = True to run sql as a single statement without splitting it up
    '----------------------------------------------------------------------------------

    Const PROC = "sql>do_sql"
    Dim query_ok As Boolean
    Dim return_rows As Integer
    Dim run_msg As String
    Dim return_status As Short
    Dim return_db As AQTDatabase
    Dim onestmt As Boolean
    Dim saveparms As Boolean
    Dim amcold As String
    Dim savehist As Boolean
    Dim amc As String
    Dim exp_options As ModExport.export_options_type = Nothing
    Dim delta As Integer
    Dim semiquotes As Boolean
    Dim multsemiquotes As Boolean
    Dim ibtn As Short

    Try

      query_ok = False
      run_msg = ""
      return_rows = 0
      return_status = 0
      elap = ""
      return_db = Nothing
      onestmt = False
      saveparms = False
      amcold = ""
      savehist = False
      processed_ok = True
      run_result = ""

      ' amc is the statement delimiter for the current database. It is passed to the splitter and
      ' to the dbalog grid loader.
      amc = opt.semidelim(db)

      ' When tab 4 is selected, any cell still being edited in xgparms is committed first, so the
      ' run sees the value just typed.
      If Me.ss.SelectedIndex = 4 Then
        Dim vcr As Xceed.Grid.DataRow = CType(xgparms.CurrentRow, Xceed.Grid.DataRow)
        If (vcr IsNot Nothing) Then
          If (CType(vcr, CellRow).IsBeingEdited) Then
            CType(vcr, CellRow).EndEdit()
          End If
        End If
      End If

      ' GridLoading stays True for the whole run. The Finally block clears it, including on Exit
      ' Sub paths inside the Try.
      GridLoading = True

      ' A request supplied by the caller keeps its own show_parms_dialog setting. Only a newly
      ' created one forces the dialog on.
      If qr Is Nothing Then
        qr = New AQTQueryReq
        qr.show_parms_dialog = True
      End If
      qr.button_id = button_id
      qr.sql_window = Me
      qr.queryname = qname
      qr.querytime = qtime
      qr.DisplayGrid = DisplayGrid
      qr.has_export_stmt = False

      ' DisplayDB falls back to the form's db, so the check below fails only when both are
      ' Nothing.
      If DisplayDB Is Nothing Then DisplayDB = db

      outseq = 0

      ' Blank text jumps to end_of_proc, outside the Try, so no status message, history or
      ' transaction prompt is produced.
      If Len(Trim(sql)) = 0 Then
        statsql.Text = "Query is blank"
        GoTo end_of_proc
      End If

      If DisplayDB Is Nothing Then
        MsgBox("No database connection", MsgBoxStyle.Exclamation)
        statsql.Text = "No database connection"
        processed_ok = False
        run_result = "No database connection"
        Exit Sub
      End If

      savehist = True

      ' The same text on the same database that was not saved under another name is not written to
      ' history again.
      If SQLHistory.sqltext = Trim(sql) And SQLHistory.dbs = DisplayDB.name And SQLHistory.savedas = "" Then
        savehist = False
      End If

      ' EXPLAIN on database types O and 3 is always recorded in history, even when it repeats.
      If smode = "X" And (DisplayDB.aqt_type = "O" Or DisplayDB.aqt_type = "3") Then
        savehist = True
      End If

      SQLHistory.have_written_record = False
      SQLHistory.runfrom = "SQL"

      SQLHistory.Init(DisplayDB, sql, queryname, querytime)

      gotparms = False

      ' File-driven runs skip splitting and go straight to "again", so status and history are
      ' still handled.
      If IsRunFromFile(sql) Then
        '---------------------------------------------------------------------------------------
        ' The query asks to run statements from a file
        '---------------------------------------------------------------------------------------
        Call do_sql_runfromfile(sql, smode)
        GoTo again
      End If

      Dim Stmts As Collection

      If onlyonestmt Then   'do not split into statements
        onestmt = True
        Stmts = New Collection
        Stmts.Add(sql)
      Else
        ' delta comes back from the splitter. A value of 0 or 1 keeps the single-statement path; 2
        ' or more, for example "select 1; select 2;", takes the script path below.
        Stmts = splitup_sql_ec(db, ec, amc, semiquotes, errmsg, Nothing, 2, Nothing, Nothing, False, opt.remove_comments(db), delta)
        onestmt = (delta < 2)   ' are there no embedded semicolons
      End If

      If Stmts.Count = 0 Then
        statsql.Text = "Query is blank"
        GoTo end_of_proc
      End If

      ' One statement with empty text counts as a blank query.
      If Stmts.Count = 1 And Stmts(1).ToString = "" Then
        statsql.Text = "Query is blank"
        GoTo end_of_proc
      End If


      If onestmt Then

        Dim ss As String

        For i As Integer = 1 To Stmts.Count
          ss = Stmts(i).ToString

          ' In any mode except X, AQT commands run with a 1000-row cap. If the command returns a
          ' database, later statements in the loop run on it. An export statement switches the
          ' mode to F, and a failed command stops the loop.
          If isaqtcomm(ss) Then
            If smode <> "X" Then
              qr.show_parms_dialog = True
              return_db = Nothing
              do_sql_new(DisplayDB, ss, PROC, 1000, opt.maxcol(DisplayDB), Nothing, smode, query_ok, run_msg, return_rows,
                         False, statsql, comabort, Nothing, False,
                         sql_syntax, True, False, True, Me, dbasql_dbadata, False, False, 1, False, 1, False,
                         saveparms, True, False, True, False, False, False, Nothing, False, False,
                         return_db, Nothing, Nothing, abortbutton, pausebutton, qr, "", exp_options, True)

              If query_ok And return_db IsNot Nothing Then
                'changed to another database - update db
                DisplayDB = return_db
              End If
              If qr.has_export_stmt Then
                smode = "F"
              End If
              elap = ""
              Call setmode()
              If Not query_ok Then Exit For
            End If
          Else
            ' In MP mode the statement is wrapped as the string literal of a SELECT and run as S.
            ' The mode change also applies to later statements in the loop.
            If smode = "MP" Then
              ss = "SELECT ""tdm: sql " & ss & """"
              smode = "S"
            End If
            ' For MySQL types (Y, YY) and R, EXPLAIN is sent as an ordinary statement and shown as a
            ' result set. Other types go through do_expl.
            If smode = "X" And (DisplayDB.MySQLType Or DisplayDB.aqt_type = "R") Then
              ss = "explain " & ss
              smode = "S"
            End If
            If smode = "X" Then
              run_msg = do_expl(ss, savehist, qr, get_explain_cost)
            Else
              If dbug Then
                mod_trace("run_sql", "---------->", "", "", "", "", "", "", "")
              End If
              runningquery = True

              ' FT mode opens the dbatabexp dialog with a suggested target table, for example the
              ' current table name plus "_new". Cancelling leaves the method with runningquery
              ' cleared, so nothing is executed.
              If smode = "FT" Then
                dbatabexp.db = DisplayDB
                Dim QLastRow As Integer = ec.Lines.Length
                dbatabexp.sql = ss
                If dbasql_tab Is Nothing Then
                  dbatabexp.txttable.Text = "newtable"
                Else
                  dbatabexp.txttable.Text = dbasql_tab.tabname_quoted & "_new"
                End If
                dbatabexp.ShowDialog()
                If Not dbatabexp_ok Then
                  runningquery = False
                  Exit Sub
                End If
              End If

              ' A locked data window is unlinked from this form, so do_sql_new receives Nothing
              ' and does not reuse it.
              If dbasql_dbadata IsNot Nothing Then
                If dbasql_dbadata.dbadata_locked Then
                  dbasql_dbadata.dbadata_dbasql = Nothing
                  dbasql_dbadata = Nothing
                End If
              End If

              ' Leading comments are stripped only when neither the remove-comments option, which
              ' the splitter already received, nor the retain-at-top option is set.
              If Not opt.remove_comments(DisplayDB) And Not opt.sql_retain_comments_at_top(DisplayDB) Then
                ss = remove_comments_from_start_of_sql(ss)
              End If
              Dim maxrows As Integer = GetMaxRows(DisplayDB)
              ' last_xg and created_tabs are reset so that after the run they refer only to the
              ' grids and tabs this statement created.
              If showMultipleGrids = False Then cleargrids = True
              last_xg = Nothing

              If created_tabs Is Nothing Then created_tabs = New Collection
              created_tabs.Clear()

              qr.queryname = qname
              qr.querytime = qtime

              ' The pause button is offered only when more rows may be fetched and results are not
              ' being shown in showdata mode.
              If pausebutton IsNot Nothing Then pausebutton.Visible = opt.allow_more_rows(DisplayDB) And Not showdata

              Cursor.Current = Cursors.WaitCursor

              do_sql_new(DisplayDB, ss, PROC, maxrows, opt.maxcol(DisplayDB), Nothing, smode, query_ok, run_msg,
                         return_rows, False, statsql, comabort, Nothing,
                         False, sql_syntax, True, False, True, Me, dbasql_dbadata, False, False, 1, False, 1, False,
                         saveparms, True, False, True, False, False, False, Nothing, False, False,
                         Nothing, Nothing, Nothing, abortbutton, pausebutton, qr, "", exp_options, True)

              Cursor.Current = Cursors.Default

              ' Settings that earlier command statements in the loop put on qr are reset after an
              ' ordinary statement runs.
              If Not isaqtcomm(ss) Then
                qr.ResetSettings()
              End If

              ' After a select shown in grids, the first cell is made current and the cell-change
              ' handler is called to refresh the column display. Header mouse and column-reorder
              ' handlers are attached, and each new tab's grid gets cell events and is saved to
              ' the session.
              If showdata And smode = "S" Then

                If qr IsNot Nothing Then
                  ' elap is formatted with two decimals, so 1.234 seconds becomes "1.23".
                  elap = qr.elap.ToString("F2")
                End If

                If last_xg IsNot Nothing Then
                  If last_xg.DataRows.Count > 0 Then
                    last_xg.CurrentCell = last_xg.DataRows(0).Cells(0)
                    xg_CurrentCellChanged(Nothing, Nothing)
                  End If

                  'set mouse events for the grid column headers
                  Dim gg As Cell
                  For Each gg In CType(grid_get_column_manager_row(last_xg), CellRow).Cells
                    AddHandler gg.MouseDown, AddressOf ColumnManagerRow1_MouseDown
                    AddHandler gg.MouseUp, AddressOf ColumnManagerRow1_MouseUp
                  Next
                  For Each gc As Column In last_xg.Columns
                    AddHandler gc.VisibleIndexChanged, AddressOf ColVisibleIndexChanged
                  Next

                  For Each tp As TabPage In created_tabs
                    Dim xg As GridControl = CType(tp.Tag, GridControl)
                    If xg IsNot Nothing Then
                      SetCellEvents(xg)
                    End If
                    If sqlsess IsNot Nothing Then
                      SessionSaveGrid(tp, sqlsess, True)
                    End If
                  Next
                End If
              End If

              If pausebutton IsNot Nothing Then pausebutton.Visible = False
              If abortbutton IsNot Nothing Then abortbutton.Enabled = False
              comabort.Enabled = False
              If qr IsNot Nothing Then
                elap = qr.elap.ToString("F2")
              End If

              runningquery = False
              ' Any return parameters from the run are copied for the form, and the menproc2 item
              ' is shown only when there are some.
              dbasql_return_parms = return_parms
              If return_parms <> "" Then
                menproc2.Visible = True
              Else
                menproc2.Visible = False
              End If
              ' These are overwritten on each pass, so a caller sees the result of the last
              ' statement processed.
              processed_ok = query_ok
              run_result = run_msg
              If opt.MsgOnError(db) And Not query_ok And run_msg <> "" Then
                MsgBox(run_msg)
              End If

            End If
          End If
        Next   'no semi-colon

        ' Once every statement has run, the parameters dialog and the redo check are run once for
        ' the whole batch.
        ShowParmsDialog(qr, db, True)
        CheckRedoParms()

      Else  'multiple semi-colons

        ' EXPLAIN applies to one statement only, so a script is refused before anything runs.
        If smode = "X" Then
          MsgBox("Cannot do EXPLAIN with multiple SQL statements. Select a single statement")
          Exit Sub
        End If

        set_abort_enabled(True)
        '-------------------------------------------------------------------------------------
        ' Beginning of block to execute multiple SQL statements
        '-------------------------------------------------------------------------------------
        If btnmult.Checked Then

          ' With no log file chosen, the script log defaults to runsql.log in the default
          ' directory.
          If mult_logfile = "" Then
            mult_logfile = opt.defdir.value & "\runsql.log"
          End If
          menlog.Visible = True
          ' The script is split again with mode 0 and comments kept, and its quote flag goes into
          ' multsemiquotes rather than semiquotes.
          Stmts = splitup_sql_ec(db, ec, amc, multsemiquotes, errmsg, Nothing, 0, statsql, comabort, False, False, 0)
          do_sql_mult(db, Stmts, run_msg, multsemiquotes, qname, True, False, False, mult_logfile, True, 1, True, "", qr, comabort, statsql, smode)

        Else
          ' Without btnmult checked, a dbalog window takes over running the script, so only a
          ' summary message is set here.
          Dim db_log As New dbalog
          db_log.setvars(DisplayDB, smode, Me, button_id, get_short_queryname(qname), qname, sql_syntax, qr, Nothing, Nothing, Nothing, Nothing)
          db_log.loadgrid_xg(amc, False, True, "", 1, Nothing, False)
          db_log.Show(Me)
          run_msg = "Ran multiple statements"
        End If
        set_abort_enabled(False)

        '-------------------------------------------------------------------------------------
        ' End of block to execute multiple SQL statements
        '-------------------------------------------------------------------------------------
        elap = ""
        ' Clearing smode means any export message below is written, because only mode W suppresses
        ' it.
        smode = ""

        If opt.hist_inc_script(DisplayDB) Then savehist = False

      End If   'one stmt

' Shared tail for the file, single-statement and script paths.
again:

      '----------------
      ' Write export data file message if an export was done from a command string
      '----------------
      If outseq > 0 And smode <> "W" Then
        get_data_file_msg(exp_options)
      End If

      If Len(run_msg) = 0 Then run_msg = amcold

      ' Messages with more than three line breaks are folded onto one status line using Chr(1). A
      ' five-line message, for example, gets four Chr(1) markers, and the history write turns them
      ' back into line breaks.
      If count_char(run_msg, vbCrLf) > 3 Then run_msg = Replace(run_msg, vbCrLf, Chr(1))
      ' When a time is known, the status reads, for example, "3 rows (1.23 secs)". An empty
      ' message with a time clears the status.
      If Len(elap) = 0 Then
        statsql.Text = run_msg
      Else
        If Len(run_msg) = 0 Then
          statsql.Text = ""
        Else
          statsql.Text = run_msg & " (" & elap & " secs)"
        End If
      End If
      dbamdi.SetTransactionMessage(db)
      Call setmode()


      ' Autosave stores the editor text under the current query name, and only after a successful
      ' run.
      If opt.autosave(DisplayDB) And query_ok And queryname <> "" Then
        sql_query_save(queryname, ec.Text, False, False, False)
      End If

      If savehist Then

        ' The record is written here only if the run itself has not already written it.
        If Not SQLHistory.have_written_record Then  'tried and failed to write first time
          SQLHistory.result = Replace(run_msg, Chr(1), vbCrLf)
          SQLHistory.elapsed = elap
          history_write_one(history_filename_new, SQLHistory.To_String(opt.hist_sql_length.value))
        End If

      End If

      sql_syntax = False

      ' The transaction prompt appears only when a transaction is open and has updated at least
      ' one row.
      If DisplayDB IsNot Nothing And opt.prompt_tran.value Then
        If DisplayDB.dbobj IsNot Nothing Then
          If DisplayDB.dbobj.InTransaction() And DisplayDB.dbobj.NumRowsUpdated > 0 Then
            ibtn = MsgBoxStyle.YesNo
            MsgBox(do_msg(ibtn, DisplayDB))
          End If
        End If
      End If

    Catch ex As Exception

      ' After an error the run button is enabled again and runningquery is cleared, so another
      ' query can be started.
      err_msg_simple(PROC, ex.Message, "")
      comrunnew.Enabled = True
      runningquery = False

    Finally
      GridLoading = False
    End Try

' Jumps here skip both the status update and the history write.
end_of_proc:
  End Sub

  Sub ed_goto_endline()
    ' Moves the caret to the end of the whole text, whereas ed_goto_end moves only to the end of
    ' the current line.
    ec.MoveToEnd()
  End Sub
  Sub ed_goto_end()
    ec.MoveToLineEnd()
  End Sub

  Private Function unused_get_text(Optional ByRef maxlines As Integer = 0) As String

    unused_get_text = ""

  End Function
  ''' <summary>
  ''' Builds tlist as a comma-separated list of the selected columns, each formatted for the
  ''' database. With usetabid set and an alias of t, selected columns A and B give "t.A, t.B". With
  ''' nothing selected, lstcol.Text is used without the alias.
  ''' </summary>
  Private Sub get_tlist(ByRef usetabid As Boolean)

    Dim j As Short
    Dim col As String
    Dim tabid As String
    Dim tabalias As String
    Dim systemtab As Boolean
    tlist = ""
    If (usetabid) And Len(txttabid.Text) > 0 Then
      tabalias = txttabid.Text & "."
    Else
      tabalias = ""
    End If
    For j = 0 To lstcol.Items.Count - 1
      col = VB6GetItemString(lstcol, j)
      systemtab = False
      tabid = format_col_name(db, col, systemtab, False)
      If tabalias <> "" Then tabid = tabalias & tabid

      If lstcol.GetSelected(j) = True Then
        tlist = tlist & IIf(Len(tlist) = 0, "", ", ") & tabid
      End If
    Next
    If tlist = "" Then
      tlist = format_col_name(db, lstcol.Text, False, False)
    End If

  End Sub
  ''' <summary>
  ''' Restores editor text and query name from undo_hist by change number, searching slots 0 to 10.
  ''' A number of 0 does nothing, and a number above max_change_no or missing from those slots is
  ''' only reported in the status bar.
  ''' </summary>
  Private Sub get_undoredo(ByRef cno As Short)

    Dim i As Short

    If cno > max_change_no Then
      statsql.Text = "Change " & cno & " too high"
    Else

      If cno = 0 Then Return
      i = 0
      Do
        If undo_hist(i).change_no = cno Then
          Exit Do
        End If
        i = i + 1
      Loop While i <= 10
      If i > 10 Then
        statsql.Text = "Change " & cno & " not found"
      Else
        statsql.Text = "Change " & cno & " retrieved"
        curr_change_no = cno
        ec.Text = undo_hist(i).txt
        Call set_query(undo_hist(i).qname, "")
        comrunnew.Focus()
      End If
    End If

  End Sub
  ''' <summary>
  ''' Rebuilds the action menu only when the database group differs from the one cached in
  ''' actions_dbg. The fixed DDL item is tagged "c" and each action is tagged with its number. The
  ''' menu is shown only when there is at least one action, and the fixed item does not count.
  ''' </summary>
  Private Sub load_actions()

    Dim amc As Collection
    Dim amcitem As admactionobj
    Dim ma As ToolStripItem
    Dim i, k, newitem As Short
    Dim maction As ToolStripItem
    Dim ss As String
    Dim spcnt As Short
    Dim arr(10) As Short

    On Error GoTo err_handler

    i = 0
    k = 0
    newitem = 0
    ss = ""
    spcnt = 0
    init_array_int(arr)
    If db Is Nothing Then
      Exit Sub
    End If
    If Object.Equals(actions_dbg, db.db_group) Then
      Exit Sub
    End If

    actions_dbg = db.db_group
    amc = New Collection

    sysadmin.get_actions_for_obj(db, "sql", amc)

    mencret.DropDownItems.Clear()
    maction = mencret.DropDownItems.Add("Generate query table DDL")
    maction.Visible = True
    maction.Tag = "c"
    maction = Nothing
    For Each amcitem In amc

      newitem = newitem + 1
      ma = mencret.DropDownItems.Add("&" & amcitem.title)
      ma.Visible = True
      ma.Tag = amcitem.actionno
      ma = Nothing
    Next
    mencret.Visible = newitem > 0

    Exit Sub

err_handler:
    err_msg_simple("load_actions: ", Err.Description, "")

  End Sub
  ''' <summary>
  ''' Fills the toolbar database combo and clears db when no entry ends up selected. It then
  ''' attaches the selection handler and sizes the combo.
  ''' </summary>
  Private Sub load_dbs_list()

    Dim cmb As ComboBox

    On Error GoTo err_handler
    If ts.Items("dbslist") Is Nothing Then Exit Sub

    Dim cb As ToolStripComboBox = CType(ts.Items("dbslist"), ToolStripComboBox)
    cmb = cb.ComboBox

    dbasql_cmbdbs_changed = False
    Databases.LoadComboBox(cmb, db, False)

    If cmb.SelectedItem Is Nothing Then
      db = Nothing
    End If
    AddHandler cmb.SelectedIndexChanged, AddressOf dbs_clicked
    Set_CMB_Width(cmb)

    Exit Sub
err_handler:
    err_msg_simple("ld_dbs", Err.Description, "")
  End Sub
  ''' <summary>
  ''' The editor selection is saved before switching databases and restored afterwards, so changing
  ''' the database keeps the user's selection.
  ''' </summary>
  Private Sub dbs_clicked(sender As Object, e As EventArgs)

    Dim r1, c1, r2, c2 As Integer
    Try
      Dim cmb As ComboBox
      cmb = CType(sender, ComboBox)
      Dim restoreselection As Boolean
      restoreselection = False
      If ec.Selection IsNot Nothing Then
        c1 = ec.Selection.Start.VirtualColumn
        r1 = ec.Selection.Start.VirtualLine
        c2 = ec.Selection.End.VirtualColumn
        r2 = ec.Selection.End.VirtualLine
        restoreselection = True
      End If
      Call set_database(Databases.GetComboItem(cmb))
      If restoreselection Then ec.SetSelection(c1, r1, c2, r2)
    Catch ex As Exception
      err_msg_simple("dbasql_new > dbs_clicked: ", ex.Message, "")
    End Try

  End Sub
  ''' <summary>
  ''' Copies slots 1 to 30 of the SQL and operator arrays into their lists, skipping empty slots.
  ''' </summary>
  Private Sub load_lists()

    Dim ctr As Short

    lstsql.Items.Clear()
    For ctr = 1 To 30
      If Len(lstsql_array(ctr)) > 0 Then
        lstsql.Items.Add(lstsql_array(ctr))
      End If
    Next
    lstop.Items.Clear()
    For ctr = 1 To 30
      If Len(lstop_array(ctr)) > 0 Then
        lstop.Items.Add(lstop_array(ctr))
      End If
    Next

  End Sub
  ''' <summary>
  ''' Fills lstcol with the table's columns whose names match the filter, then records the table and
  ''' resets the column-detail controls and value list for it.
  ''' </summary>
  Private Sub loadcollist(ByVal tab As QTab, Optional ByVal filter As String = "")

    Dim co As QTabCol
    Dim colco As Collection

    lstcol.Items.Clear()
    colco = GetColumnList(tab, cols_sorted)
    If colco IsNot Nothing Then
      For Each co In colco
        If matches_filter(filter, co.Colname) Then
          lstcol.Items.Add(co)
        End If
      Next
    End If

    collist_tab = tab
    comvals.Enabled = False
    comconsts.Enabled = False
    comex.Enabled = False
    selected_col = Nothing
    ctype_Renamed = ""
    lstval.Items.Clear()
    statcol1.Text = ""
    statcol2.Text = ""
    statcol3.Text = ""
    set_col_buttons()

  End Sub
  ''' <summary>
  ''' Text longer than 10000 characters is cleared first, then replaced and the change tracking
  ''' reset. For a named file, the query name and read-only flag come from the file, except DL
  ''' files, which get no timestamp and are treated as writable.
  ''' </summary>
  Private Sub open_query(ByRef fname As String, ByRef sql As String, Optional ByRef clearundo As Boolean = True)

    Try

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
      If ec.Text.Length > 10000 Then edit_clear_text(ec)
      ec.Text = sql
      ec.MoveToBeginning()
      Call ResetChanges()

      If Len(fname) Then
        If Not IsDLFile(fname) Then
          Call set_query(fname, FileDateTimeS(fname))
          query_read_only = FileReadOnly(fname)
        Else
          Call set_query(fname, "")
          query_read_only = False
        End If
        build_query_hist()
      End If

    Catch ex As Exception
      MsgBox("Unable to open query " & fname & vbCrLf & ex.Message)
      Exit Sub
    Finally
      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Try
  End Sub
  ''' <summary>
  ''' Stops if check_file_save returns True or no table is current. A table with no columns is
  ''' reported rather than loaded. Otherwise the table's SQL replaces the editor text, and the query
  ''' name and lastinsert are cleared.
  ''' </summary>
  Private Sub reset_sql()

    If check_file_save() Then Exit Sub
    If Not check_dbasql_tab() Then Exit Sub

    If dbasql_tab.Cols.Count = 0 Then
      statsql.Text = "Could not find table " & dbasql_tab.tabname_quoted
      Exit Sub
    End If
    set_edit_control_text(dbasql_tab.SQL)

    Call set_query("", "")
    ed_goto_end()

    lastinsert = ""

  End Sub
End Class
