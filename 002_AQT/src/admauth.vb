' Windows form that lists database authorities in a grid, lets the user change them cell by cell,
' and turns the changes into grant and revoke SQL. setvars must be called first: it loads the
' admin definition into adm, prepares the skeleton grant and revoke statements, builds the grid
' columns and loads rows through populate_grid. Each authority cell keeps its loaded value in Tag
' and its current value in Value. Cell events compare the two to highlight changes and mark rows
' "alt", comreset copies Tag back, and process_results copies Value into Tag once a statement
' succeeds. comprev and comrun both call gen_sql, which fills the shared adm_sql_entries list that
' is then shown, run directly or passed to the log window.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Editors
Imports aqtdbinterface
Imports Microsoft.Win32
Friend Class admauth
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Connection the grid is loaded from and the generated SQL is run against; set only by
	''' setvars, so every handler that uses it needs setvars to have run.
	''' </summary>
	Dim db As AQTDatabase
  Dim dbg As AQTDBGroup
  Dim objtype As String 'runtime list, set by call
	''' <summary>
	''' Set to 3 by setvars and passed unchanged to the grid setup routine.
	''' </summary>
	Dim modeindex As Short
	''' <summary>
	''' Calling window; its filter text seeds this grid's filter when the admin definition asks for
	''' filtering.
	''' </summary>
	Dim f As dbatab
  ''' <summary>
  ''' Raised while populate_grid writes txtfilter itself, so txtfilter_TextChanged does not filter
  ''' the grid a second time.
  ''' </summary>
  Dim do_not_do_filter As Boolean
	''' <summary>
	''' Generation option chosen by the _optgen buttons (0, 1 or 2) and handed to the SQL generator
	''' on each preview or run.
	''' </summary>
	Dim gen_mode As Short
	''' <summary>
	''' True when a parameter has Special_Type "n", False when one has "u"; the first such parameter
	''' found decides it, and it is passed to the generator.
	''' </summary>
	Dim user_mode As Boolean
	''' <summary>
	''' Taken from the first two admin values when user_mode is set; both are passed to the
	''' generator.
	''' </summary>
	Dim username As String
	Dim usertype As String
	''' <summary>
	''' One-based position of the parameter with Special_Type "an", kept so txtauthname edits can be
	''' written back to it; it stays 0 when there is none.
	''' </summary>
	Dim authname_parmno As Short
	''' <summary>
	''' Skeleton grant and revoke statements loaded from the first two SQL entries of the
	''' definition; they can be edited through menviewg_Click before generation.
	''' </summary>
	Dim skelsql_grant As String
  Dim skelsql_revoke As String

	''' <summary>
	''' Action for each of the three show buttons, filled from the even-numbered entries of the
	''' definition's button list.
	''' </summary>
	Dim button_action(2) As String
	
	''' <summary>
	''' Admin definition: parameters, queries, skeleton SQL and the current parameter values. It is
	''' created in setvars and released when the form closes.
	''' </summary>
	Dim adm As admobj

''' <summary>
''' Tracks the rectangular block of selected cells that ChangeAccess and the selection menus work
''' on.
''' </summary>
Dim gridsel As GridSelection
''' <summary>
''' True while setvars builds and loads the grid, so the cell-change and current-cell handlers
''' ignore the events this raises.
''' </summary>
Dim gridLoading As Boolean
''' <summary>
''' Column index recorded when the current cell changes; the value-changed handler compares Tag and
''' Value in this column.
''' </summary>
Dim previousCol As Integer
''' <summary>
''' Index of the first authority column, counted only over columns tagged with a parameter; change
''' highlighting starts here.
''' </summary>
Dim first_authcol As Short
	
  ''' <summary>
  ''' The abort button is enabled only while the generator walks the grid, so a long generation can
  ''' be cancelled through comabort_Click.
  ''' </summary>
  Private Sub gen_sql(ByRef gen_mode As Short)
    Try
      comabort.Enabled = True
      adm_gen_auth_fromgrid_xg(db, dbg, xg, adm, gen_mode, user_mode, "", username, usertype, Trim(Me.txtauth.Text), skelsql_grant, skelsql_revoke, ToolStripStatusLabel1)
      comabort.Enabled = False
    Catch ex As Exception
      err_msg_simple("admauth > gen_sql: ", ex.Message, "")
    End Try

  End Sub
	''' <summary>
	''' Loads existing authorities using the definition's queries, or falls back to xgload when
	''' there are none. It then writes the filter into the filter box without refiltering and
	''' resizes columns only for grids under 1000 rows, so large loads stay fast.
	''' </summary>
	Private Sub populate_grid(ByRef filter As String)
    Try
      Dim explain As String = ""
      Dim newsql As String = ""
      If adm.queries.Count > 0 Then
        ToolStripStatusLabel1.Text = "Populating data for the grid"
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        comref.Enabled = False
        adm_populate_grid_auth_xg(db, xg, newsql, adm, ToolStripStatusLabel1, comabort, False, filter)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        comref.Enabled = True
      Else
        ' explain is always empty here, so xgload always receives False.
        xgload(Len(explain) > 0)
      End If
      ' The guard must be raised before the text is set, otherwise txtfilter_TextChanged filters
      ' the rows that were just loaded.
      Me.do_not_do_filter = True
      Me.txtfilter.Text = filter
      FilterReset(txtfilter, "Filter objects")
      Me.do_not_do_filter = False
      InsertionRow1.ReadOnly = False
      If xg.DataRows.Count < 1000 Then
        resize_grid_xg(xg, 1.4)
      End If
    Catch ex As Exception
      err_msg_simple("admauth > populate_grid: ", ex.Message, "")
    End Try

  End Sub

''' <summary>
''' Runs the first definition query and writes each parameter's derived value into the grid rows
''' already present, matching result rows to grid rows by position.
''' </summary>
Private Sub populate_grid_fromquery()
  ' This subroutine populates the grid based on the query_->sql is defined.
  ' To query objects only.

Dim slen As Short
On Error GoTo err_populate_grid
Dim i As Short
Dim retcode As Short
Dim doneany As Boolean = False
Dim errmsg As String = ""
Dim rownum As Integer
Dim sqltemp As String
Dim ref_result As String
Dim isvartable As Boolean = False
Dim isvarview As Boolean = False
Dim ref_query As admquery
Dim ref_parm As admparm
Dim results() As String
Dim metadesc() As String
Dim q As aqtquery = Nothing
Dim ref_sqlvalue As String


  If adm.queries.Count = 0 Then
    Exit Sub
  End If
  ' We run the first query only, assuming its main table is the tree object.
  ref_query = adm.queries.Item(1)
  sqltemp = ref_query.get_sql(db, dbg, False)
  If Len(sqltemp) = 0 Then Exit Sub
  ' Up to four query parameters are resolved into sql_parms_value before the query runs, so the
  ' statement can use their values; empty ones are left unchanged.
  For i = 1 To 4
    If Not ref_query(i) = "" Then
      sql_parms_value(i) = adm_gen_sql_obj(db, ref_query(i), adm, isvartable, isvarview, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
    End If
  Next i

  xg.SelectedRows.Clear()
  rownum = 0
  ' Opens the query and returns it in q, with the number of result columns in slen; if doneany
  ' comes back False, the error path still closes q.
  do_sql_new(db, sqltemp, "auth>pgf", opt.maxrows(db), opt.maxcol(db), Nothing, "P", doneany, errmsg, slen, False, ToolStripStatusLabel1, comabort, q, True, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
  If Not doneany Then GoTo err_populate_grid
  If slen = 0 Then
    Exit Sub
  Else
    ' Both arrays are indexed from 1 to slen; metadesc holds the column names, so parameter
    ' sources can refer to result columns by name.
    ReDim results(slen)
    ReDim metadesc(slen)
    For i = 1 To slen
      metadesc(i) = q.Columns(i).colname
    Next i
    ' Jumps to the first fetch, so the row-processing block below only runs after FetchOne has
    ' filled results.
    GoTo skip_read
  End If
nextrow:
  rownum = rownum + 1
  ' Null fields become empty strings before the values are substituted into parameter sources.
  For retcode = 1 To slen
    If results(retcode) Is Nothing Then results(retcode) = ""
  Next retcode
  ' Grid column i-1 belongs to parameter i. The loop starts at parameter 2, so the first grid
  ' column is never overwritten. With three result rows, rownum goes 1, 2, 3 and writes into data
  ' rows 0, 1, 2.
  For i = 2 To xg.Columns.Count
    If adm.ParmOK(i) Then
      ref_parm = adm.Parameters.Item(i)
      ref_sqlvalue = adm_gen_sql_obj(db, ref_parm.source, adm, isvartable, isvarview, 0, Nothing, Nothing, False, False, 1, results, metadesc, slen, False)
      ref_result = ref_sqlvalue
      xg.DataRows(rownum - 1).Cells(i - 1).Value = ref_result
    End If
  Next i
skip_read:
  ' FetchOne returns 0 when it read a row, which loops back to nextrow; any other value ends the
  ' loop and falls through to closing the query.
  If q.FetchOne(results, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False) = 0 Then GoTo nextrow
aftfill:
  If Not q Is Nothing Then
    q.CloseQuery("pop_grid", True)
    q = Nothing
  End If
  Exit Sub

err_populate_grid:
  ' Errors also go through aftfill, so an open query is always closed.
  err_msg_simple("popgrid", Err.Description, "")
  GoTo aftfill
End Sub

	''' <summary>
	''' Run after SQL execution, either directly by comrun or by the log window, to commit
	''' successful changes into the grid's baseline. Entries whose result is not "OK" leave their
	''' cells highlighted, so they can be retried or reset.
	''' </summary>
	Public Sub process_results()
Dim rownum As Short
Dim colnum As Short
On Error GoTo err_process_results
For Each r As AQT_adm_sql In adm_sql_entries
If r.result = "OK" Then
' source_num1 and source_num2 hold the one-based grid row and column the statement came from, so
' subtracting 1 gives grid indexes; entries pointing outside the grid are skipped.
rownum = r.source_num1 - 1
colnum = r.source_num2 - 1
If rownum >= 0 And rownum < xg.DataRows.Count And colnum >= 0 And colnum < xg.Columns.Count Then
  ' Copying Value into Tag makes the value just run the new baseline, so the cell is no longer
  ' highlighted or restored by Reset. The statement also holds the row's later authority columns
  ' that went from the same value to the same value (gen_sql merges them), so they move too.
  Dim oldv As String = authvalue(xg.DataRows(rownum).Cells(colnum).Tag), newv As String = authvalue(xg.DataRows(rownum).Cells(colnum).Value)
  For c As Short = colnum To xg.Columns.Count - 1
    If adm.Parameters(c + 1).Special_Type = "a" And authvalue(xg.DataRows(rownum).Cells(c).Tag) = oldv And authvalue(xg.DataRows(rownum).Cells(c).Value) = newv Then
      xg.DataRows(rownum).Cells(c).Tag = xg.DataRows(rownum).Cells(c).Value
      xg.DataRows(rownum).Cells(c).ResetBackColor()
    End If
  Next
End If
End If
Next
Exit Sub
err_process_results:
admauth_err_msg("procres", Err.Description)
End Sub
	
''' <summary>
''' Adds the form name to the location so error messages show where they came from.
''' </summary>
Private Sub admauth_err_msg(ByRef place As String, ByRef errcode As String, Optional ByRef v As String = "")
    err_msg_simple("admauth: " & place, errcode, v)
End Sub
	
Private Sub set_caption()

End Sub
	
  ''' <summary>
  ''' Builds one grid column per parameter in definition order; only parameters of type "c" pass "b"
  ''' as the column kind, and each column's read-only flag comes from its parameter.
  ''' </summary>
  Private Sub unused_setup_grid()
    Dim col As Short
    Dim ref_parm As admparm

    Try
      grid_setup_xg(xg, True, True, "simple")


      col = 0

      For Each ref_parm In adm.Parameters
        col = col + 1
        Select Case ref_parm.ParmType

          Case "c"
            grid_setcols_xg(xg, ref_parm.parmname, "", False, "b", "", CStr(ref_parm.ReadOnly_Renamed), True, "", True, "")

          Case Else

            grid_setcols_xg(xg, ref_parm.parmname, "", False, "", "", CStr(ref_parm.ReadOnly_Renamed), True, "", True, "")

        End Select

      Next ref_parm

    Catch ex As Exception
      err_msg_simple("admauth > setup_grid: ", ex.Message, "")
    End Try
  End Sub
	
  ''' <summary>
  ''' Entry point that must run before the form is used. It loads the definition for action_number,
  ''' applies the passed values, configures labels, buttons and skeleton SQL, shows the form, builds
  ''' the columns and loads the rows. If the definition cannot be found, it stops after a message
  ''' and the form is never shown.
  ''' </summary>
  Public Sub setvars(ByRef indb As AQTDatabase, ByRef action_number As Short, ByRef pass_parms() As String, ByRef in_f As dbatab, ByRef in_objtype As String, right_grid As String)
    ' right_grid is a string of column names, terminated by semicolons. The corresponding values in right_grid are
    ' checked values for a right hand table (type l ) in admobj.
    ' This subroutine must set the following module-level variables:
    ' db,  dbg, objtype, modeindex.
    On Error GoTo err_setvars
    Dim isvartable As Boolean = False
    Dim isvarview As Boolean = False
    Dim filter As String
    Dim ns As String = ""
    Dim ref_sql As admsql
    Dim ref_parm As admparm
    Dim i As Short
    Dim ref_slen As Short
    db = indb
    dbg = db.db_group
    f = in_f
    objtype = in_objtype
    modeindex = 3
    gen_mode = 0
    ' Stays True until the grid is fully loaded, so the value-changed and current-cell handlers do
    ' not mark rows or highlight cells during setup.
    gridLoading = True

    adm = New admobj()
    If Not adm.get_parms(dbg, db, action_number, True, False, True, True, 0, True, "") Then
      MsgBox("AQT admin component cannot find the definition of object ")
      Exit Sub
    End If

    adm_get_passparms(adm, pass_parms, right_grid)

    ' The first parameter with Special_Type "u" or "n" decides the mode and the word "on" or "to"
    ' used in the default label; when neither exists, user_mode stays False.
    For Each ref_parm In adm.Parameters
      Select Case ref_parm.Special_Type
        Case "u"
          user_mode = False
          ns = "on"
          Exit For

        Case "n" 'next level
          user_mode = True
          username = adm(1)
          usertype = adm(2)
          ns = "to"
          Exit For
      End Select
    Next ref_parm

    i = 0
    For Each ref_parm In adm.Parameters
      i = i + 1
      ' The "an" parameter's value is computed from its source and shown in txtauthname. If the
      ' result is empty, the box is hidden and the label loses its trailing word.
      If ref_parm.Special_Type = "an" Then
        Me.txtauthname.Text = adm_gen_sql_obj(db, ref_parm.source, adm, isvartable, isvarview, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
        Me.authname_parmno = i
        ref_parm.Value = txtauthname.Text
      End If
    Next ref_parm

    If Me.txtauthname.Text = "" Then
      ns = ""
      Me.txtauthname.Visible = False
    End If
    If adm.Caption = "" Then
      Label1.Text = "Grant authorities " & ns
    Else
      Label1.Text = adm.Caption
    End If

    ' Auth_buttons holds up to three label-and-action pairs separated by commas. For "Show
    ' users,S5,Show groups,S6" the count is 4, so buttons 0 and 1 show "users" and "groups" with
    ' actions "S5" and "S6", and button 2 stays hidden.
    words_count = splitup_line_simple(adm.Auth_buttons, ",", 8, words, True, False, False, False, "", False, False, False)
    If words_count >= 2 Then
      i = 1
      ' Only labels, at the odd positions 1, 3 and 5, lose a leading "show " prefix; the action
      ' entries are left as they are.
      Do
        If words(i).ToLower.StartsWith("show ") Then
          words(i) = Trim(Mid(words(i), 6))
        End If
        i = i + 2
      Loop While i <= 6
      _comshow_0.Text = words(1)
      button_action(0) = words(2)
      _comshow_0.Visible = True
      If words_count > 5 Then
        _comshow_2.Text = words(5)
        button_action(2) = words(6)
        _comshow_2.Visible = True
      Else
        _comshow_2.Visible = False
      End If
      If words_count > 3 Then
        _comshow_1.Text = words(3)
        button_action(1) = words(4)
        _comshow_1.Visible = True
      Else
        _comshow_1.Visible = False
      End If
    End If

    ' The definition's first SQL entry is the grant skeleton and its second is the revoke
    ' skeleton.
    ref_sql = adm.sql.Item(1)

    skelsql_grant = ref_sql.sql
    skelsql_grant = adm_get_sql_obj(dbg, skelsql_grant, adm)

    ref_sql = adm.sql.Item(2)

    skelsql_revoke = ref_sql.sql
    skelsql_revoke = adm_get_sql_obj(dbg, skelsql_revoke, adm)

    ' 12 May 2008 the <database> variable is being used in adm.xml to define databases as db properties.
    ' The following ensures that these properties are replaced by database names.
    If db.aqt_type = "Y" Then
      skelsql_grant = Replace(skelsql_grant, "<database>", db.logon_database)
      skelsql_revoke = Replace(skelsql_revoke, "<database>", db.logon_database)
    End If

    ' adm_setup_grid_mult_xg builds the grid columns only after the form is shown; each column tag
    ' then holds its admparm, which the loop below reads.
    Me.Text = db.name & " - " & adm.title
    If adm.queries.Count = 0 Then
      comref.Visible = False
    End If
    Me.Show()


    adm_setup_grid_mult_xg(db, xg, adm, modeindex, ToolStripStatusLabel1, comabort, True, False, Nothing, True, False)

    i = 0
    first_authcol = 0
    For Each gc As Column In xg.Columns
      ' Authority columns cannot be sorted, while other parameter columns can. i counts only
      ' parameter-tagged columns, so first_authcol is an index among those columns.
      If TypeOf gc.Tag Is admparm Then
        If CType(gc.Tag, admparm).Special_Type = "a" Then
                    If first_authcol = 0 Then first_authcol = i
          gc.CanBeSorted = False
        Else
          gc.CanBeSorted = True
        End If
        i = i + 1
      End If

    Next

    ColumnManagerRow1.AllowSort = True

		' The grantor frame is shown only for database types "3" and "I", and type "I" relabels it
		' "Grantor".
		frmauth.Visible = db.aqt_type = "3" Or db.aqt_type = "I"
		If db.aqt_type = "I" Then
			frmauth.Text = "Grantor"
		End If
    ' optauthname is saved when the form closes, so the last grantor entry is offered again next
    ' time.
    txtauth.Text = optauthname

    set_caption()

    Dim isgrant As Boolean
    Dim num_values As Short

    isgrant = False

    i = 0
    For Each ref_parm In adm.Parameters
      i = i + 1

      If ref_parm.ParmType <> "l" Then Continue For
      ' isgrant is true if there are some 'grant' PERMISSIONS
      num_values = ref_parm.num_datavals
      For ref_slen = 1 To num_values
        ' The grant-option button and menu item are shown only if some list parameter offers "G"
        ' as a display value.
        If ref_parm.dataval_array_dispval(ref_slen) = "G" Then
          isgrant = True
          Exit For
        End If
      Next ref_slen
    Next ref_parm

    _comgrant_1.Visible = isgrant
    conG.Visible = isgrant

    xg.SelectedRows.Clear()

    ' With DoFilter set, the first load uses the calling window's filter text, so f must have been
    ' passed in.
    If adm.DoFilter Then
      filter = f.txtfilter.Text
    Else
      filter = ""
    End If
    populate_grid(filter)

    ' An empty grid with at least one show button means there are no existing entries, so the user
    ' is pointed to the add buttons.
    If xg.DataRows.Count = 0 And _comshow_0.Visible = True Then
      ns = _comshow_0.Text
      If _comshow_1.Visible = True Then
        ns = ns & " or " & _comshow_1.Text
      End If
      MsgBox("There are no existing authorities" & IIf(txtauthname.Text <> "", " for " & txtauthname.Text, "") & ". Use " & ControlChars.Quote & "Add to grid" & ControlChars.Quote & " to add some entries to the grid.")
    End If

    ' The first two cells of the insertion row are made editable so new entries can be typed into
    ' the grid.
    CType(InsertionRow1.Cells(0), Cell).ReadOnly = False
    CType(InsertionRow1.Cells(1), Cell).ReadOnly = False
    gridLoading = False
    Exit Sub
err_setvars:
		err_msg_simple("auth_setvars", Err.Description, "")
  End Sub
	
  ''' <summary>
  ''' Sets the shared abort flag and cancels the running query identified by the button's Tag.
  ''' </summary>
  Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click

    abort = True
    Database.AbortQuery(db, Me.comabort.Tag)

  End Sub

	Private Sub comclear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comclear.Click

    ' Only the displayed rows are removed; no SQL is generated for them.
    xg.DataRows.Clear()

  End Sub
	
	Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
    Me.Close()
  End Sub
	
  ''' <summary>
  ''' Generates the statements for the current changes and shows them without running them; nothing
  ''' is shown when there are no changes.
  ''' </summary>
  Private Sub comprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comprev.Click
    Try
      gen_sql(gen_mode)
      If adm_sql_entries.Count = 0 Then Exit Sub
      Dim save_saving As String = ToolStripStatusLabel1.Text
      ToolStripStatusLabel1.Text = save_saving & ". Displaying results...."
      Dim s As String = adm_sql_from_array(db, False)
      msg_box(s, Me, "Generated SQL", False, True, False, False, Nothing, True, db, True, 0, regtype <> "X", False, "", False, False, Nothing)

      ToolStripStatusLabel1.Text = save_saving

    Catch ex As Exception
      err_msg_simple("admauth > comprev_Click: ", ex.Message, "")
    End Try
  End Sub

  ''' <summary>
  ''' Reloads the grid with the current filter text, which drops unsaved changes.
  ''' </summary>
  Private Sub comref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comref.Click
        populate_grid(txtfilter.Text)
  End Sub
	
  ''' <summary>
  ''' Only rows marked "alt" are checked. Their authority cells get the loaded Tag value back and
  ''' lose the change colour, and the row mark is cleared.
  ''' </summary>
  Private Sub comreset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comreset.Click
    Try
      Dim row, col As Short
      For row = 0 To xg.DataRows.Count - 1
        Select Case xg.DataRows(row).Tag
          Case "alt"
            xg.DataRows(row).Tag = ""
            For col = 0 To xg.Columns.Count - 1
              ' Grid column col belongs to parameter col+1, because the parameter list is
              ' one-based and grid columns are zero-based.
              If adm.Parameters(col + 1).Special_Type = "a" AndAlso xg.DataRows(row).Cells(col).Tag <> xg.DataRows(row).Cells(col).Value Then
                xg.DataRows(row).Cells(col).Value = xg.DataRows(row).Cells(col).Tag
                xg.DataRows(row).Cells(col).ResetBackColor()
              End If
            Next
        End Select
      Next row
    Catch ex As Exception
      err_msg_simple("admauth > comreset_Click: ", ex.Message, "")
    End Try
  End Sub
	
  ''' <summary>
  ''' Generates the statements and runs them. A single statement runs here and its result goes
  ''' straight to process_results; more than one goes to the log window, which reports back later.
  ''' </summary>
  Private Sub comrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrun.Click
    Try
      Dim ok_sql As Boolean = False
      Dim errmsg As String = ""
      gen_sql(gen_mode)
      If adm_sql_entries.Count = 0 Then Exit Sub
      If adm_sql_entries.Count = 1 Then
        do_sql_new(db, adm_sql_entries(1).sql, "auth>comrun", opt.maxrows(db), opt.maxcol(db), Nothing, "N", ok_sql, errmsg, 0, False, ToolStripStatusLabel1, comabort, Nothing, False, False, True, False, False, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
        If ok_sql Then
          ToolStripStatusLabel1.Text = "SQL Processed OK"
          adm_sql_entries(1).result = "OK"
        Else
          ' Line breaks are removed so the error fits on the one-line status bar; the full text
          ' can be read by clicking the label.
          ToolStripStatusLabel1.Text = Replace(errmsg, Chr(13) & Chr(10), " ")
          adm_sql_entries(1).result = errmsg
        End If
        process_results()

      Else
        ' Several statements are handed to the log window with their entries; it hands their
        ' results back to process_results after its run.
        Dim dbalog As New dbalog
        dbalog.setvars(db, "S", Nothing, "", "", "", False, Nothing, Nothing, Nothing, Nothing, Me)
        dbalog.loadgrid_xg(";", False, False, "", 1, adm_sql_entries, True)
        dbalog.Show()

      End If


    Catch ex As Exception
      err_msg_simple("admauth > comrun_Click: ", ex.Message, "")
    End Try

  End Sub

  ''' <summary>
  ''' Handles one of the three show buttons through its stored action. A number other than 0, or "S"
  ''' followed by a number, is taken as a stored SQL entry that lists users. Any other text opens
  ''' the schema picker with that text as the object type, and the tables chosen there are added.
  ''' "0" does nothing, "S12" lists users, and "T" opens the picker.
  ''' </summary>
  Private Sub comshow_Click(ByVal index As Integer)
    Dim gt As Boolean
    On Error GoTo err_comshow
    Dim newsql As String
    Dim sqlnum As String = button_action(index)

    If IsNumeric(sqlnum) Then
      gt = True
      If CDbl(sqlnum) = 0 Then Exit Sub

    Else
      If sqlnum.Substring(0, 1) = "S" Then
        newsql = Mid(sqlnum, 2)
        If newsql <> "" And IsNumeric(newsql) Then
          gt = True
        End If
      End If
    End If

    If gt Then
      newsql = adm_get_sql2(db, sqlnum)
      adm_populate_users_xg(db, xg, newsql, adm, ToolStripStatusLabel1, comabort, False, "", "")
    Else
      ' The picker is configured through shared variables and returns its choice in
      ' dbanewtab_tabname and dbanewtab_tablelist; an empty name means it was cancelled.
      dbanewtab_tabonly = False
      dbanewtab_schemaonly = True
      dbanewtab_comfrom = "A"
      dbanewtab_type = sqlnum
      dbanewtab.db = db
      dbanewtab.showdblist = False
      dbanewtab.allow_diffdb = False
      dbanewtab.dbg = dbg
      dbanewtab.title = "Select Schema"
      dbanewtab.ShowDialog(dbamdi)
      If Len(dbanewtab_tabname) > 0 Then
        comabort.Enabled = True
        adm_populate_tables_xg(db, xg, dbanewtab_tabname, dbanewtab_tablelist, adm, ToolStripStatusLabel1, comabort, False, "")
        comabort.Enabled = False
      End If
    End If
    comabort.Enabled = False
    If xg.DataRows.Count < 1000 Then
      resize_grid_xg(xg, 1.4)
    End If
    Exit Sub
err_comshow:
    err_msg_simple("comshow", Err.Description, "")
	End Sub
	
	Private Sub admauth_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
  setmode()
	End Sub

  ''' <summary>
  ''' Keeps the transaction menu matched to the connection: item 0 is enabled only outside a
  ''' transaction, items 1 and 2 only inside one. It runs on every activation, because other windows
  ''' may change the transaction state.
  ''' </summary>
  Public Sub setmode()
    If db Is Nothing Then Exit Sub
    If db.dbobj.InTransaction Then
      Me._mentrans_0.Enabled = False
      Me._mentrans_1.Enabled = True
      Me._mentrans_2.Enabled = True
    Else
      Me._mentrans_0.Enabled = True
      Me._mentrans_1.Enabled = False
      Me._mentrans_2.Enabled = False
    End If
  End Sub

  Private Sub admauth_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    Try
      initialise_form(Me, False)
      set_backcolor(Me, db)

      ' Running SQL needs the extended licence; preview stays available without it.
      Me.comrun.Enabled = IsLicensedExtended()
      Me.menrun.Enabled = IsLicensedExtended()

      ' The selection tracker is bound to the grid here, so the click and selection handlers can
      ' use it after the form has loaded.
      gridsel = New GridSelection(False)
      gridsel.SetGrid(xg)

      xg.SingleClickEdit = True
      xg.DataRowTemplate.FitHeightToEditors = True
      InsertionRow1.FitHeightToEditors = True

      xg.FixedFooterRows.Insert(0, New SpacerRow())

      menu_set_image(conY, "OK", "", "")
      set_menu_image(conG, "grant")
      set_menu_image(conN, "cancel")

      window_setpos_simple(Me, 3, 22, "ManageAuthorities", False, False, 0, 0, 0, 0, False, False)

    Catch ex As Exception
      err_msg_simple("admauth > admauth_Load: ", ex.Message, "")
    End Try
  End Sub


  ''' <summary>
  ''' Releases the definition, keeps the grantor text for the next session, saves the window
  ''' position and returns focus to the main window.
  ''' </summary>
  Private Sub admauth_FormClosed(ByVal eventSender As Object, _
                               ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
    Try
      adm = Nothing
      optauthname = txtauth.Text
      window_savepos_simple(Me, 3, 22, False, 0, 0)

      dbamdi.Activate()
    Catch ex As Exception
      err_msg_simple("admauth > admauth_FormClosed: ", ex.Message, "")
    End Try
  End Sub

	Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
    Me.Close()
	End Sub
	
	Private Sub menh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menh.Click
    Dim helpitem As Integer
    helpitem = 513
    show_help(helpitem, Me)
	End Sub
	
	Private Sub menprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprev.Click
    comprev_Click(comprev, New System.EventArgs())
	End Sub
	
	Private Sub menrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrun.Click
    comrun_Click(comrun, New System.EventArgs())
	End Sub
	
  ''' <summary>
  ''' Extends the selected column span to every data row, keeping the selected start and end
  ''' columns.
  ''' </summary>
  Private Sub menselrow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comall.Click
    ' select all values in the selected rows
    Try
      Dim s, e As Integer

      s = gridsel.GetStartCol
      e = gridsel.GetEndCol

      gridsel.ResetSelection()

      gridsel.SetSelection(0, xg.DataRows.Count - 1, s, e)

    Catch ex As Exception
      err_msg_simple("admauth > menselrow_Click: ", ex.Message, "")
    End Try

  End Sub
	
	''' <summary>
	''' Passes the menu index to do_trans, then refreshes the menu so it shows the new transaction
	''' state.
	''' </summary>
	Private Sub mentrans_Click(ByVal index As Short)
    ' Perform transaction
    Try
      do_trans(db, index)
      setmode()
    Catch ex As Exception
      err_msg_simple("admauth > mentrans_Click: ", ex.Message, "")
    End Try

  End Sub

  ''' <summary>
  ''' Edits a skeleton statement through the shared detail dialog; the edited text replaces the
  ''' skeleton used by later previews and runs, but is not saved to the definition.
  ''' </summary>
  Public Sub menviewg_Click(ByVal index As Integer)
    If index = 0 Then
      txtdetail = skelsql_grant
      dbatxtdetail.Text = "Grant SQL"
      dbatxtdetail.ShowDialog()
      skelsql_grant = txtdetail
    Else
      txtdetail = skelsql_revoke
      dbatxtdetail.Text = "Revoke SQL"
      dbatxtdetail.ShowDialog()
      skelsql_revoke = txtdetail
    End If
	End Sub
	
  ''' <summary>
  ''' Marks a row "alt" when one of its values really changes, so comreset knows which rows to
  ''' restore. Edits to non-authority parameter columns mark the row at once. For authority cells,
  ''' blank and "N" count as the same, so a change from "" to "N" leaves the row mark as it is. Rows
  ''' whose first cell is empty are never marked.
  ''' </summary>
  Private Sub dataRowTemplate1_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.CellValueChanged
    On Error GoTo err_cellvaluechanged

    If gridLoading Then Exit Sub
    If adm Is Nothing Then Exit Sub
    If xg.CurrentColumn Is Nothing Then Exit Sub
    If xg.CurrentRow Is Nothing Then Exit Sub

    If adm.ParmOK(xg.CurrentColumn.Index + 1) AndAlso adm.Parameters(xg.CurrentColumn.Index + 1).Special_Type <> "a" Then
      If CType(sender, Xceed.Grid.DataRow).Cells(0).Value <> "" Then
        CType(sender, Xceed.Grid.DataRow).Tag = "alt"
      End If
      Exit Sub
    End If


    ' previousCol is set by xg_CurrentCellChanged, so this compares the cell the user was editing,
    ' not necessarily the current column.
    Dim prevalue As String = CStr(CType(sender, Xceed.Grid.DataRow).Cells(previousCol).Tag)
    Dim thisvalue As String = CStr(CType(sender, Xceed.Grid.DataRow).Cells(previousCol).Value)

    If prevalue = "" Then prevalue = "N"
    If thisvalue = "" Then thisvalue = "N"

    If prevalue = thisvalue Then
      Exit Sub
    End If

    If CType(sender, Xceed.Grid.DataRow).Cells(0).Value <> "" Then
      CType(sender, Xceed.Grid.DataRow).Tag = "alt"
    Else
      CType(sender, Xceed.Grid.DataRow).Tag = ""
    End If
    Exit Sub
err_cellvaluechanged:
    err_msg_simple("sg_ae", Err.Description, "")
  End Sub

  Private Sub InsertionRow1_EditBegun(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertionRow1.EditBegun

  End Sub

  ''' <summary>
  ''' Clicking a column header selects that whole column across all data rows.
  ''' </summary>
  Private Sub ColumnManagerRow1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColumnManagerRow1.Click

    Try
      ' select all cells in column
      xg.SelectedRows.Clear()
      gridsel.ResetSelection()
      gridsel.SetSelection(0, xg.DataRows.Count - 1, xg.CurrentColumn.Index, xg.CurrentColumn.Index)
    Catch ex As Exception
      err_msg_simple("admauth > ColumnManagerRow1_Click: ", ex.Message, "")
    End Try

  End Sub

  Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.Click
    ' Messages longer than 30 characters may be cut off on the status bar, so a click shows them
    ' in full.
    If Len(ToolStripStatusLabel1.Text) > 30 Then
      ' Extended status. Show the full in a message box
      msg_box(ToolStripStatusLabel1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)

    End If
  End Sub

  ''' <summary>
  ''' Kept in step so skeleton SQL that uses the authorisation name sees the edited text; the ParmOK
  ''' check covers the case where no "an" parameter exists.
  ''' </summary>
  Private Sub txtauthname_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtauthname.TextChanged

    ' change the value in the hidden authname parameter (available to replace in 'show users' etc skeleton SQL to allow it to find users.

    Try
      If adm.ParmOK(authname_parmno) Then
        adm.Parameters(authname_parmno).Value = txtauthname.Text
      End If
    Catch ex As Exception
      err_msg_simple("admauth > txtauthname_TextChanged: ", ex.Message, "")
    End Try

  End Sub

  Private Sub txtauthname_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtauthname.DoubleClick
    Try
      txtdetail = txtauthname.Text
      dbatxtdetail.ShowDialog()
      Me.txtauthname.Text = txtdetail
    Catch ex As Exception
      err_msg_simple("admauth > txtauthname_DoubleClick: ", ex.Message, "")
    End Try
  End Sub
	
  ''' <summary>
  ''' The colour is always updated, but rows are filtered only when the text came from the user and
  ''' not from populate_grid.
  ''' </summary>
  Private Sub txtfilter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.TextChanged
    Try
      SetFilterColour(txtfilter, "Filter objects")
      If Me.do_not_do_filter Then Exit Sub
      do_filter_xg(txtfilter.Text, Me.xg, Me.ToolStripStatusLabel1, 0, 0, "object", -1, -1, "")
    Catch ex As Exception
      err_msg_simple("admauth > txtfilter_TextChanged: ", ex.Message, "")
    End Try
  End Sub

  ''' <summary>
  ''' Holding Shift extends the selection to the new cell; otherwise a new selection starts there.
  ''' Every change of current cell then repaints yellow each authority cell whose value differs from
  ''' its loaded Tag.
  ''' </summary>
  Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentCellChanged
    ' highlight all changed cells
    If gridLoading Then Exit Sub

    If My.Computer.Keyboard.ShiftKeyDown = True Then
      gridsel.EndSelection()
    Else

      Me.gridsel.StartSel()

    End If

    Dim dataRow As Xceed.Grid.DataRow

    previousCol = xg.Columns.IndexOf(xg.CurrentColumn)

    For Each dataRow In xg.DataRows
      For i As Short = Me.first_authcol To CType(dataRow, CellRow).Cells.Count - 1
        ' authvalue treats "N" and Nothing as blank, so a cell loaded empty and now set to "N" is
        ' not highlighted.
        If authvalue(CType(dataRow, CellRow).Cells(i).Tag) <> authvalue(CType(dataRow, CellRow).Cells(i).Value) Then
          CType(dataRow, CellRow).Cells(i).BackColor = Color.Yellow
        End If
      Next
    Next

    xg.SingleClickEdit = True

  End Sub

  Private Sub _comgrant_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comgrant_0.Click
    ChangeAccess("Y")
  End Sub

  Private Sub _comgrant_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comgrant_1.Click
    ChangeAccess("G")
  End Sub

  Private Sub _comgrant_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comgrant_2.Click
    ChangeAccess("N")
  End Sub

  ''' <summary>
  ''' Sets every editable cell in the selected block to newtype, as used by the grant buttons and
  ''' menu items: "Y", "G" or "N". Read-only cells are skipped.
  ''' </summary>
  Private Sub ChangeAccess(ByVal newtype As String)
    On Error GoTo err_changeaccess
    Dim dr As Xceed.Grid.DataRow
    Dim r, c As Integer

    If gridsel.GetStartRow = -1 Or gridsel.GetStartCol = -1 Then
      MsgBox("You must select some cells first")
      Exit Sub
    End If

    ' Selection indexes refer to the displayed order, so rows are read from the sorted list and
    ' not from DataRows. This is also why sorting clears the selection.
    Dim sorteddatarows As Xceed.Grid.Collections.ReadOnlyDataRowList = xg.GetSortedDataRows(True)
    For r = gridsel.GetStartRow To gridsel.GetEndRow
      For c = gridsel.GetStartCol To gridsel.GetEndCol
        dr = sorteddatarows.Item(r)
        If CType(dr, CellRow).Cells(c).ReadOnly Then Continue For
        CType(dr, CellRow).Cells(c).Value = newtype
        If newtype = "" Then newtype = "N"
      Next c
    Next r
    Exit Sub

err_changeaccess:
    err_msg_simple("meng", Err.Description, "")

  End Sub

  Private Sub _comshow_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comshow_0.Click
    comshow_Click(0)
  End Sub

  Private Sub _comshow_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comshow_1.Click
    comshow_Click(1)
  End Sub

  Private Sub _comshow_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comshow_2.Click
    comshow_Click(2)
  End Sub

  Private Sub _optgen_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _optgen_0.Click
    If _optgen_0.Checked Then gen_mode = 0
  End Sub

  Private Sub _optgen_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _optgen_1.Click
    If _optgen_1.Checked Then gen_mode = 1
  End Sub

  Private Sub _optgen_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _optgen_2.Click
    If _optgen_2.Checked Then gen_mode = 2
  End Sub

  Private Sub _mentrans_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mentrans_0.Click
    mentrans_Click(0)
  End Sub

  Private Sub _mentrans_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mentrans_1.Click
    mentrans_Click(1)
  End Sub

  Private Sub _mentrans_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mentrans_2.Click
    mentrans_Click(2)
  End Sub

  Private Sub _menviewg_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menviewg_0.Click
    menviewg_Click(0)
  End Sub

  Private Sub _menviewg_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menviewg_1.Click
    menviewg_Click(1)
  End Sub

  Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
 
  End Sub

  Private Sub CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
    
  End Sub

  Private Sub conG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conG.Click
    ChangeAccess("G")
  End Sub

  Private Sub conN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conN.Click
    ChangeAccess("N")
  End Sub

  Private Sub conY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles conY.Click
    ChangeAccess("Y")
  End Sub

  Private Sub ToolStripStatusLabel1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.TextChanged
    set_toolstrip_color(ToolStripStatusLabel1)
  End Sub

  ''' <summary>
  ''' Normalises authority values for comparison: Nothing and "N" both become "", and any other
  ''' value is returned unchanged.
  ''' </summary>
  Public Function authvalue(ByVal cellvalue As String) As String
    If cellvalue Is Nothing Or cellvalue = "N" Then
      Return ""
    Else
      Return cellvalue

    End If
  End Function

  ''' <summary>
  ''' A sort changes which rows the selected positions point to, so the selection is cleared rather
  ''' than left on different rows.
  ''' </summary>
  Private Sub xg_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.Sorted
    If Not gridsel Is Nothing Then
      gridsel.ResetSelection()
    End If
  End Sub

  Private Sub xg_SortedColumnsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.SortedColumnsChanged
    If Not gridsel Is Nothing Then
      gridsel.ResetSelection()
    End If
  End Sub
 
  Private Sub mensel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensel.Click
    If Not gridsel Is Nothing Then
      gridsel.SelectAll()
    End If
  End Sub

  Private Sub menselc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselc.Click
    menselrow_Click(Nothing, Nothing)
  End Sub

  ''' <summary>
  ''' The filter box shows "Filter objects" as placeholder text while it is empty and unfocused;
  ''' entering and leaving swap it in and out.
  ''' </summary>
  Private Sub txtfilter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.Enter
    FilterEnter(txtfilter, "Filter objects")
  End Sub

  Private Sub txtfilter_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.Leave
    FilterReset(txtfilter, "Filter objects")
  End Sub

End Class
