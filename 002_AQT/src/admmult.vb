' Lets the user tick rows in a grid of database objects, turns each ticked, visible row into a
' statement built from a skeleton SQL text, and previews or runs the result. setvars must be
' called first: it loads the definition for an action number into adm, builds skelsql, shows the
' form, and then calls setup_grid and populate_grid. gen_sql copies each selected row's cells into
' adm's parameters and joins the generated statements with Chr(1) into outsql. comprev_Click
' displays outsql, and comrun_Click runs it as a db2 command, as package explains, as one
' statement, or through the log window. process_results then unticks the rows whose result
' character is Y, matching characters either to the currently ticked rows in order or to log_rows.
Imports Xceed.Utils.Collections
Imports Xceed.Grid
''' <summary>
''' Used for administering (running) multiple rows of a database object.
''' </summary>
Partial Friend Class admmult
    Inherits System.Windows.Forms.Form
    Dim action_no As Short
    Dim db As AQTDatabase
    Dim dbg As AQTDBGroup
    ''' <summary>
    ''' Statements built by gen_sql for the ticked rows, separated by Chr(1); when empty,
    ''' comprev_Click and comrun_Click have nothing to do.
    ''' </summary>
    Dim outsql As String
    Dim parm_name(10), parm_value(10) As String
    Dim parm_count As Short
    Dim objtype As String
    Dim modeindex As Short
    ''' <summary>
    ''' Skeleton SQL taken from adm's first sql entry in setvars and editable through menskel_Click;
    ''' a leading "db2 " or "$explain" decides which path comrun_Click takes.
    ''' </summary>
    Dim skelsql As String
    ''' <summary>
    ''' Raised while populate_grid writes txtfilter.Text so that the TextChanged handler does not
    ''' filter the grid a second time.
    ''' </summary>
    Dim do_not_do_filter As Boolean
    Dim auth_mode As Boolean
    ''' <summary>
    ''' True when a favourites list is shown; gen_sql then takes the object name and other values
    ''' from fixed cell positions instead of adm's schema and name parameter numbers.
    ''' </summary>
    Dim fav_displayed As Boolean
    ''' <summary>
    ''' True when adm has queries and favourites are not shown; it makes populate_grid use
    ''' adm_populate_grid_mult_xg rather than xgload, and it shows the refresh button.
    ''' </summary>
    Dim populate_from_query As Boolean
    Dim pass_xg As Xceed.Grid.GridControl
    Dim pass_filter As String
    Dim pass_showing_fav As String
    Dim pass_grid_has_creator As Boolean
    ''' <summary>
    ''' Handed to adm_populate_grid_mult_xg only when populate_grid is asked to show selected items.
    ''' </summary>
    Dim pass_selected_item As Collection
    ''' <summary>
    ''' Last status label height seen; it starts at 0, so the first height change resizes the grid.
    ''' </summary>
    Private oldpanelheight As Integer = 0
    Dim adm As admobj
    Dim enable_filter As Boolean
    ''' <summary>
    ''' Grid column that txtfilter filters on, found on the first keystroke and kept for the life of
    ''' the form; 0 means not yet chosen.
    ''' </summary>
    Dim filter_colno As Integer
    ' The rows whose statements were last handed to the log window, in its order.
    Dim log_rows As New List(Of Xceed.Grid.DataRow)

    ''' <summary>
    ''' Walks the data rows in order unless aborted; a row counts as selected when its column 0 cell
    ''' is true and the row is visible, so ticked rows hidden by the filter are skipped. For each
    ''' selected row, the cells are copied into adm's parameters, adm_gen_sql_obj expands the
    ''' working skeleton, and the statement plus Chr(1) is appended to outsql. With resetflag true
    ''' each used row is unticked; both callers here pass false, so the ticks stay in place for
    ''' process_results to match against.
    ''' </summary>
    Public Sub gen_sql(ByRef resetflag As Boolean)
        ' generate the sql statement - loop through the grid and for
        ' each selected row generate the sql
        Dim has_tranparms As Boolean, has_globals As Boolean
        On Error GoTo ErrHandler
        Dim i, j As Integer, k As Short, sq As String, s As String, f As admparm
        Dim wsql As String
        Dim tabname As String, tabschema As String, cname As String
        Dim schema_parmno As Short, name_parmno As Short
        ' The working copy loses a leading "db2 " so the prefix never reaches the generated
        ' statements; comrun_Click still reads the prefix from skelsql itself.
        wsql = skelsql
        If Microsoft.VisualBasic.Left(wsql, 4) = "db2 " Then
            wsql = Mid(wsql, 5)
        End If
        tabschema = ""
        tabname = ""
        outsql = ""
        ' Parameter numbers holding the schema and the object name; a value of 0 or less leaves
        ' Schema or Tname empty in the non-favourite branch.
        schema_parmno = adm.Schema_Parmno
        name_parmno = adm.Name_Parmno
        Dim rowcount As Integer
        ' rowcount starts at 1 and is passed to addstring with each piece; after the loop the text
        ' is cut to rowcount - 1 characters, so a value still at 1 gives an empty outsql.
        rowcount = 1
        outsql = ""
        adm.Schema = ""
        adm.Tname = ""
        adm.fullname = ""
        ' abort is set by comabort_Click; clearing it here lets a new run start after an earlier
        ' abort.
        abort = False
        If xg.Columns.Count = 0 Then
            Exit Sub
        End If
        comabort.Enabled = True
        comrun.Enabled = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ToolStripStatusLabel1.Text = "Generating SQL...."
        ' Ends any open cell edit so that a value still being typed is in its cell before it is
        ' read.
        Call grid_end_edit(xg)
        For i = 1 To xg.DataRows.Count
            If abort Then
                Exit For
            End If
            With xg.DataRows(i - 1)
                ' Column 0 holds the tick; in its query branch populate_grid replaces empty tick
                ' cells with False so that this test sees a Boolean.
                If CType(xg.DataRows(i - 1), CellRow).Cells(0).Value And (xg.DataRows(i - 1)).Visible Then
                    ' selected row
                    ' set the parms in the adm object from the values in the grid
                    If fav_displayed Then
                        ' For a favourite, cell 1 holds the full object name, which is split into
                        ' schema and name; cells 3, 4 and 5 go straight to
                        ' adm_set_object_parms_obj along with them.
                        cname = CStr(CType(xg.DataRows(i - 1), CellRow).Cells(1).Value)
                        Call split_tabname(db, cname, tabschema, tabname, False, "", "")
                        Call adm_set_object_parms_obj(adm, tabschema, tabname, cname, CStr(CType(xg.DataRows(i - 1), CellRow).Cells(3).Value), _
                            CStr(CType(xg.DataRows(i - 1), CellRow).Cells(4).Value), "", "", CStr(CType(xg.DataRows(i - 1), CellRow).Cells(5).Value))
                        adm.Schema = tabschema
                        adm.Tname = tabname
                        adm.fullname = cname
                    End If
                    ' The loop runs from 1 while cells are indexed from 0, so column k-1 feeds
                    ' parameter k.
                    For k = 1 To xg.Columns.Count
                        ' Boolean columns are detected by comparing type names and are turned into
                        ' "Y" or "N" before they reach the skeleton.
                        If xg.Columns(k - 1).DataType.ToString = GetType(Boolean).ToString Then
                            ' need to set VB boolean for checkboxes
                            If CType(xg.DataRows(i - 1), CellRow).Cells(k - 1).Value Then
                                sq = "Y"
                            Else
                                sq = "N"
                            End If
                        Else
                            sq = CType(xg.DataRows(i - 1), CellRow).Cells(k - 1).Value
                        End If
                        ' change for notes by amalgamating name and schema and making it a builtin
                        If fav_displayed And k = 2 Then sq = tabname
                        If adm.ParmOK(k) Then
                            f = CType(adm.Parameters(k), admparm)
                            f.Value = sq
                        End If
                    Next k
                    If fav_displayed = False Then
                        'code to set the adm sys vars, i.e. table schema, table name etc. used in make_objects procs
                        If schema_parmno > 0 Then
                            f = CType(adm.Parameters(schema_parmno), admparm)
                            adm.Schema = f.Value
                        End If
                        If name_parmno > 0 Then
                            f = CType(adm.Parameters(name_parmno), admparm)
                            adm.Tname = f.Value
                        End If
                        ' fullname is formed by get_tabname from the formatted schema and name, so
                        ' statements that use it refer to this row's object.
                        adm.fullname = get_tabname(db, format_col_name(db, adm.Schema, False, False), format_col_name(db, adm.Tname, False, False), False, "", False, False, "")
                    End If
                    s = adm_gen_sql_obj(db, wsql, adm, has_tranparms, has_globals, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                    ' Any Chr(4) in a statement becomes Chr(1), so when comrun_Click later splits
                    ' outsql on Chr(1) that statement splits into separate statements.
                    s = Replace(s, Chr(4), Chr(1))
                    Call addstring(outsql, s & Chr(1), rowcount)
                    If resetflag Then .Cells(0).Value = False
                End If
            End With
            ' DoEvents lets the abort button's click run between rows; that is how the abort check
            ' at the top of the loop can become true.
            Application.DoEvents()
        Next i
        If rowcount > 1 Then
            outsql = Microsoft.VisualBasic.Left(outsql, rowcount - 1)
        Else
            outsql = ""
        End If
        ' An empty result is reported to the user, and callers then stop because outsql is empty.
        If Len(outsql) = 0 Then
            MsgBox("No entries selected")
        End If
        GoTo CleanUp
' On error outsql is emptied so callers see nothing to run; CleanUp runs on both paths and
' restores the buttons and cursor.
ErrHandler:
        err_msg_simple("gen_sql", Err.Description, "")
        outsql = ""
CleanUp:
        ToolStripStatusLabel1.Text = ""
        comabort.Enabled = False
        comrun.Enabled = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills the grid through adm_populate_grid_mult_xg when the definition has queries, otherwise
    ''' through xgload, then sets the filter box text and hooks the last column's editor.
    ''' show_selected_item decides whether pass_selected_item is passed in the query branch, and a
    ''' non-empty filter_Renamed filters on grid column 1.
    ''' </summary>
    Public Sub populate_grid(ByRef show_selected_item As Boolean, ByRef filter_Renamed As String)
        'populate the grid, first seeing if there are any favorites to display
        'i.e. list of objects already checked, 
        On Error GoTo ErrHandler
        Dim sq, suffix As String, i As Short, j As Integer
        Dim temp_coll As Collection = Nothing
        sq = ""
        suffix = ""
        If populate_from_query Then
            ' reset current grid rows
            If show_selected_item Then
                temp_coll = pass_selected_item
            End If
            ToolStripStatusLabel1.Text = "Populating data for the grid"
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            comref.Enabled = False
            Call adm_populate_grid_mult_xg(db, xg, adm, temp_coll, ToolStripStatusLabel1, comabort, False, "", "", False, True, "", False, Nothing, True, Nothing, False)
            ' A last column whose title starts with "Desc" or "Comm" gains 100 and is then raised
            ' to at least 300, so a width of 150 ends at 300 and a width of 250 ends at 350.
            i = xg.Columns.Count - 1
            suffix = Microsoft.VisualBasic.Left(xg.Columns.Item(i).Title, 4)
            If suffix = "Desc" Or suffix = "Comm" Then
                xg.Columns.Item(i).Width = xg.Columns.Item(i).Width + 100
                If xg.Columns.Item(i).Width < 300 Then xg.Columns.Item(i).Width = 300
            End If
            ' Initialise selected column
            For j = 0 To xg.DataRows.Count - 1
                If CType(xg.DataRows(j), CellRow).Cells(0).Value Is Nothing Then
                    CType(xg.DataRows(j), CellRow).Cells(0).Value = False
                End If
            Next
            If filter_Renamed <> "" Then
                Call do_filter_xg(filter_Renamed, xg, ToolStripStatusLabel1, 1, 0, "object", -1, -1, "")
            End If
            comref.Enabled = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Else
            Call xgload(show_selected_item)
            sq = docase(adm.objname, 3, False)
        End If
        ' do_not_do_filter is raised around the write so txtfilter_TextChanged does not filter
        ' again; an empty filter shows the placeholder text instead.
        do_not_do_filter = True
        If filter_Renamed = "" Then
            txtfilter.Text = "Filter objects"
        Else
            txtfilter.Text = filter_Renamed
        End If
        do_not_do_filter = False
        'reset cols of last grid
        grid_resize_lastcol(xg)
        ' With more than two columns, the last column's text editor is hooked so that typing into
        ' it ticks or unticks the row; see editor_TextChanged.
        If xg.Columns.Count > 2 Then
            AddHandler xg.Columns.Item(xg.Columns.Count - 1).CellEditorManager.ActivatingControl, New Xceed.Grid.Editors.CellEditorEventHandler(AddressOf CellEditorManager_ActivatingControl)
            AddHandler xg.Columns.Item(xg.Columns.Count - 1).CellEditorManager.DeactivatingControl, New Xceed.Grid.Editors.CellEditorEventHandler(AddressOf CellEditorManager_DeactivatingControl)
        End If
        Exit Sub
' The normal path that restores the cursor and the refresh button was skipped, so they are
' restored here.
ErrHandler:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        comref.Enabled = True
        err_msg_simple("pop_grid", Err.Description, "")
    End Sub
    ' Handles CellEditorManager_ActivatingControl event for grid
    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Try
            If TypeOf e.Control Is Xceed.Editors.WinTextBox Then
                Dim textBox As Xceed.Editors.WinTextBox = CType(e.Control, Xceed.Editors.WinTextBox)
                AddHandler textBox.TextBoxArea.TextChanged, New EventHandler(AddressOf Me.editor_TextChanged)
            End If
        Catch excep As Exception
            err_msg_simple("admmult > CellEditorManager_ActivatingControl: ", excep.Message, "")
        End Try
    End Sub

    ' Handles CellEditorManager_DeactivatingControl event for grid
    Private Sub CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        If TypeOf e.Control Is Xceed.Editors.WinTextBox Then
            Dim textBox As Xceed.Editors.WinTextBox = CType(e.Control, Xceed.Editors.WinTextBox)
            RemoveHandler textBox.TextBoxArea.TextChanged, New EventHandler(AddressOf Me.editor_TextChanged)
        End If
    End Sub
    ''' <summary>
    ''' Ticks the current row when the edited text is not empty and unticks it when the text is
    ''' cleared, so entering a value is enough to select a row; the row is found by taking the index
    ''' of CurrentRow in DataRows.
    ''' </summary>
    Private Sub editor_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        If CType(sender, Xceed.Editors.TextBoxArea).Text = "" Then
            CType(xg.DataRows(xg.DataRows.IndexOf(CType(xg.CurrentRow, Xceed.Grid.DataRow))), CellRow).Cells(0).Value = False
        Else
            CType(xg.DataRows(xg.DataRows.IndexOf(CType(xg.CurrentRow, Xceed.Grid.DataRow))), CellRow).Cells(0).Value = True
        End If
    End Sub
    ''' <summary>
    ''' Runs adm's first query and adds a grid row for each fetched result row. Each parameter from
    ''' 2 upward fills column i-1 with its source expanded by adm_gen_sql_obj against the fetched
    ''' values and column names, so the tick column is not set here.
    ''' </summary>
    Private Sub unused_populate_grid_fromquery()
        ' Unused subroutine - 
        ' populates the grid from a query
        Dim has_tranparms As Boolean, has_globals As Boolean
        Dim noparms As Short
        Dim tempresult As String, i, j As Integer, errmsg As String = ""
        Dim rowno As Integer
        Dim s, parmval As String
        Dim query As admquery
        Dim p As admparm
        Dim parms() As String
        Dim query_resultset As aqtdbinterface.aqtquery
        Dim colnames() As String
        Dim r As aqtdbinterface.aqtcolinfo
        Dim colcount As Short
        Dim tranparms_available As Boolean
        Dim datarow As Xceed.Grid.DataRow
        Dim dbg As AQTDBGroup = db.db_group

        On Error GoTo ErrHandler
        ' reset current grid rows
        errmsg = ""
        query_resultset = Nothing
        colcount = xg.Columns.Count

        ' With no queries, or a query whose SQL comes back empty, the grid is left untouched.
        If adm.queries.Count = 0 Then
            Exit Sub
        End If
        query = CType(adm.queries.Item(1), admquery)
        tempresult = query.get_sql(db, dbg, False)
        If Len(tempresult) = 0 Then
            Exit Sub
        End If

        ' precreate the selects for automatically completing items in the grid
        For i = 1 To 4
            If query(i) <> "" Then
                sql_parms_value(i) = adm_gen_sql_obj(db, query(i), adm, has_tranparms, has_globals, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
            End If
        Next
        ' The grid is hidden while rows are added and is shown again in CleanUp.
        xg.DataRows.Clear()
        xg.Visible = False
        rowno = 0
        Call do_sql_new(db, tempresult, "admmult>pgf", opt.maxrows(db), opt.maxcol(db), Nothing, "P", tranparms_available, errmsg, noparms, False, ToolStripStatusLabel1, comabort, query_resultset, True, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
        If Not tranparms_available Then
            GoTo ErrHandler
        End If
        If noparms = 0 Then
            Exit Sub
        End If
        ' noparms is the result set's column count; the arrays are sized noparms, which gives
        ' indexes 0 to noparms, and values sit at 1 to noparms.
        ReDim parms(noparms)
        ReDim colnames(noparms)
        For i = 1 To noparms
            r = query_resultset.Columns(i)
            colnames(i) = r.colname
        Next
        Do While query_resultset.FetchOne(parms, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False) = 0
            For j = 1 To noparms
                ' Null fetched values become empty strings before they are substituted.
                If parms(j) Is Nothing Then parms(j) = ""
            Next
            datarow = xg.DataRows.AddNew()
            rowno = rowno + 1
            For i = 2 To colcount
                If adm.ParmOK(i) Then
                    p = CType(adm.Parameters(i), admparm)
                    s = adm_gen_sql_obj(db, p.source, adm, _
                        has_tranparms, has_globals, 0, Nothing, Nothing, False, False, 1, parms, colnames, noparms, False)
                    parmval = s
                    CType(datarow, CellRow).Cells(i - 1).Value = parmval
                End If
            Next i
            ' adds to the grid
            CType(datarow, CellRow).EndEdit()
            datarow = Nothing
        Loop
' Reached after the fetch loop ends and after errors: closes the result set, sizes the grid, makes
' the first row current and shows the grid.
CleanUp:
        ' Clean up resultset
        If Not query_resultset Is Nothing Then
            query_resultset.CloseQuery("popgrid", True)
            query_resultset = Nothing
        End If
        Call resize_grid_xg(xg, 1.4)
        If xg.DataRows.Count > 0 Then
            xg.CurrentRow = xg.DataRows(0)
        End If
        xg.Visible = True
        Exit Sub
ErrHandler:
        err_msg_simple("popgrid", Err.Description, "")
        GoTo CleanUp
    End Sub
    ''' <summary>
    ''' Without from_log, the j-th character is matched to the j-th row that is ticked and visible
    ''' at call time, so the ticks must still be the ones gen_sql read. Example: of four rows, rows
    ''' 2 and 4 are ticked and visible, and "NY" unticks only row 4. A shorter string leaves the
    ''' remaining rows ticked, because Mid returns an empty string past the end.
    ''' </summary>
    Public Sub process_results(ByRef result_string As String, Optional ByVal from_log As Boolean = False)
        ' if we are processing a large number of rows, process_results
        ' returns a string of Ys and Ns that indicates whether an scd object in the 
        ' collection parameter should be unselected or not => i.e. if the corresponding 
        ' char in the string is a Y then the SCD objects should bee unselected
        Dim i, j As Integer
        On Error GoTo ErrHandler
        ' The log window's string has a character for each of its rows (a space for a row not
        ' run), and its j-th row is the j-th row handed to it, whether or not still ticked.
        If from_log Then
            ' Math.Min keeps both sides in range: a 5-character string against 3 logged rows reads
            ' only the first 3 characters.
            For j = 1 To Math.Min(Len(result_string), log_rows.Count)
                If Mid(result_string, j, 1) = "Y" Then CType(log_rows(j - 1), CellRow).Cells(0).Value = False
            Next j
            Exit Sub
        End If
        For i = 1 To xg.DataRows.Count
            If (CType(xg.DataRows(i - 1), CellRow).Cells(0).Value) And ((xg.DataRows(i - 1)).Visible) Then
                j = j + 1
                If Mid(result_string, j, 1) = "Y" Then
                    CType(xg.DataRows(i - 1), CellRow).Cells(0).Value = False
                End If
            End If
        Next i
        Exit Sub
ErrHandler:
        err_msg_simple("popres", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Builds the columns through adm_setup_grid_mult_xg and makes the grid editable and sortable,
    ''' with multi-row selection tracked by xgsel, which the mark menu items and the context menu
    ''' use. Columns whose parameter has a showif expression that evaluates to false are hidden; the
    ''' loop starts at parameter 2, so column 0 is never hidden.
    ''' </summary>
    Public Sub setup_grid()
        'set up the array for the grid
        On Error GoTo ErrHandler
        Dim i As Short, colno As Short, xcol As Xceed.Grid.Column, f As admparm
        adm_setup_grid_mult_xg(db, xg, adm, modeindex, ToolStripStatusLabel1, comabort, True, False, Nothing, False, False)

        ' setup other grid properties
        With xg
            .ReadOnly = False
            .RowSelectorPane.Visible = True
            .SingleClickEdit = True

        End With
        For Each xcol In xg.Columns
            xcol.CanBeSorted = True
        Next xcol
        xgsel = New GridSelection(False)
        xgsel.SetGrid(xg)
        xg.SelectionMode = SelectionMode.MultiExtended
        GridEnableMouseOverSelect(xg, xgsel)

        ' Set the visible status for control column params - make visible if
        ' showif expression is true for the parm
        For i = 2 To xg.Columns.Count
            If adm.ParmOK(i) Then
                f = CType(adm.Parameters(i), admparm)
                If f.showif <> "" Then
                    If adm_showif(db, f.showif, Nothing) = False Then xg.Columns(i - 1).Visible = False
                End If
            End If
        Next
        Exit Sub
ErrHandler:
        err_msg_simple("setup_grid", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Must run before the form is used. It stores the caller's database, grid, filter and
    ''' selection, loads the definition for action_number into a new adm, and builds skelsql from
    ''' the first sql entry. It then sets the captions, lays out the labels and grid, shows the
    ''' form, and only after that calls setup_grid and populate_grid, which need adm. When get_parms
    ''' returns False, a message is shown and nothing after it runs.
    ''' </summary>
    Public Sub setvars(ByRef indb As AQTDatabase, ByRef action_number As Short, ByRef pass_parms() As String, ByRef in_objtype As String, _
           ByRef in_auth_mode As Boolean, ByVal passxg As Xceed.Grid.GridControl, ByVal filter_text As String, ByVal _showing_fav As String, _
           ByVal grid_has_creator As String, ByVal selected_item As Microsoft.VisualBasic.Collection, ByVal right_grid As String)
        Dim has_tranparms As Boolean, has_globals As Boolean
        On Error GoTo ErrHandler
        Dim isql, sq, objname, dispname As String

        db = indb

        dbg = db.db_group

        action_no = action_number
        objname = ""
        pass_xg = passxg
        pass_filter = filter_text

        pass_showing_fav = _showing_fav
        pass_grid_has_creator = CBool(grid_has_creator)
        pass_selected_item = selected_item

        adm = New admobj

        If Not adm.get_parms(db.db_group, db, action_number, True, False, True, True, 0, True, "") Then
            MsgBox("AQT admin component cannot find the definition of object ")
            Exit Sub
        End If
        Call adm_get_passparms(adm, pass_parms, right_grid)
        If adm.sql.Count > 0 Then
            isql = CType(adm.sql.Item(1), admsql).sql
            skelsql = adm_get_sql_obj(db.db_group, isql, adm)
        Else
            skelsql = ""
        End If
        objtype = in_objtype
        auth_mode = in_auth_mode
        modeindex = 3
        ' if the pass_showing_fav is not empty, then we are doing a copyfav
        ' do not display the queries

        Dim fav_flag As Boolean = (pass_showing_fav <> "")
        ' A non-empty favourites value counts as true unless it is numeric or Boolean text, in
        ' which case CBool decides: "0" and "False" give false, "1" and "True" give true, and any
        ' other text stays true.
        If fav_flag AndAlso (IsNumeric(pass_showing_fav) OrElse Boolean.TryParse(pass_showing_fav, New Boolean)) Then fav_flag = CBool(pass_showing_fav)
        ' Favourites are shown only when the definition also allows copying a favourites list.
        fav_displayed = fav_flag And adm.Fav_CopyList
        populate_from_query = (adm.queries.Count > 0) And Not fav_displayed
        comref.Visible = populate_from_query
        'The text in the caption depends on whether we are handling objects or a favorites list
        If fav_displayed = False Then
            sq = adm_gen_sql_obj(db, adm.title, adm, has_tranparms, has_globals, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
            Me.Text = db.name & " - " & sq
            lblcaption.Text = adm_gen_sql_obj(db, adm.Caption, adm, has_tranparms, has_globals, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
        Else
            dispname = "Favorite " & LCase(get_objname_from_type(db.db_group, objtype, True))
            Me.Text = db.name & " - " & dispname
            lblcaption.Text = dispname
        End If
        lbldesc.Text = Trim(adm.Desc)
        ' Only a non-empty description moves its label 3 pixels below the caption and the grid 3
        ' pixels below the label; in either case the grid then reaches to 10 pixels above frame1.
        If lbldesc.Text <> "" Then
            lbldesc.Top = (lblcaption.Top + lblcaption.Height) + 3
            xg.Top = lbldesc.Top + lbldesc.Height + 3
        End If
        xg.Height = frame1.Top - xg.Top - 10
        MyBase.Show()
        setup_grid()
        ' The caller's filter text reaches populate_grid only when the definition asks for
        ' filtering; otherwise the grid is filled unfiltered.
        If adm.DoFilter Then
            objname = pass_filter
        End If
        enable_filter = True
        Call populate_grid(adm.DoSelected, objname)
        txtfilter.Enabled = enable_filter
        Exit Sub
ErrHandler:
        err_msg_simple("setvars", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Sets the abort flag that gen_sql checks for each row and comrun_Click checks afterwards, and
    ''' asks the database to stop the query named by the button's Tag.
    ''' </summary>
    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        abort = True
        Database.AbortQuery(db, CStr(Me.comabort.Tag))
    End Sub

    Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
        ' Allow the exit procedure to be handled by the form closing sub
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the statements one per line, each ending in a semicolon: outsql "A" &amp; Chr(1) &amp;
    ''' "B" becomes "A;" and "B" on two lines. Ticks are not reset, so a later run uses the same
    ''' rows.
    ''' </summary>
    Private Sub comprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comprev.Click
        Dim resetflag As Boolean, s_out As String
        resetflag = False
        Call gen_sql(resetflag)
        If abort Then Exit Sub
        If Len(outsql) = 0 Then Exit Sub
        s_out = Replace(outsql, Chr(1), ";" & vbNewLine)
        msg_box(s_out, Me, "Generated SQL", False, True, False, False, Nothing, True, db, True, 0, (regtype <> "X"), False, "", False, False, Nothing)
    End Sub

    Private Sub comref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comref.Click
        On Error GoTo ErrHandler
        Call grid_clear_filter_xg(xg)
        ' Wrapping txtfilter.Text in parentheses passes a copy, so the ByRef parameter cannot
        ' write back into the text box.
        Call populate_grid(False, (txtfilter.Text))
        Exit Sub
ErrHandler:
        err_msg_simple("comref", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Generates the statements and takes one of four paths: a skeleton starting "db2 " runs as one
    ''' db2 command, one starting "$explain" explains one package per statement, a single statement
    ''' runs through do_sql_new, and several statements go to a dbalog window. Every path but the
    ''' last calls process_results at once to untick the rows that succeeded.
    ''' </summary>
    Private Sub comrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrun.Click
        ' run the generated sql for all rows selected
        Dim result_success As Boolean
        Dim colcount As Integer
        On Error GoTo ErrHandler
        Dim result_string As String
        Dim errmsg As String = ""
        Dim res As Microsoft.VisualBasic.Collection
        ' Generate the sql
        Dim resetflag As Boolean
        resetflag = False
        Call gen_sql(resetflag)
        If abort Then Exit Sub
        If Len(outsql) = 0 Then Exit Sub
        If Microsoft.VisualBasic.Left(skelsql, 4) = "db2 " Then
            outsql = Replace(outsql, Chr(1), ";" & vbNewLine)
            Call run_db2_command(db, outsql, ToolStripStatusLabel1, True, "", False)
            ' The db2 path has no result per statement, so a Y is passed for every grid row and
            ' every ticked, visible row is unticked.
            result_string = New String("Y"c, xg.DataRows.Count)
            Call process_results(result_string)
            Exit Sub
        End If
        res = splitup_line_coll(outsql, Chr(1), True, False, False, "", False, False, False, False, False, False, False, False)
        If skelsql.StartsWith("$explain", StringComparison.CurrentCultureIgnoreCase) Then
            result_string = ""
            SetCursor(True)
            For Each s As String In res
                ' Mid from 9 drops the first eight characters, as many as "$explain" has, leaving
                ' a dotted name; when it splits into exactly two parts an empty third is added, so
                ' "A.B" is explained with "A", "B" and "".
                s = Mid(s, 9).Trim
                Dim elem As Collection = splitup_line_coll(s, ".", True, False, False, "", False, False, False, False, False, False, False, False)
                If elem.Count >= 2 Then
                    If elem.Count = 2 Then ' add in the schema
                        elem.Add("")
                    End If
                    ToolStripStatusLabel1.Text = "Explaining package " & elem.Item(2) & "..."
                    errmsg = adm_explain_db2_package(db, CStr(elem.Item(1)), CStr(elem.Item(2)), CStr(elem.Item(3)))
                    If errmsg = "" Then
                        errmsg = "Explain Completed OK"
                        ' Every name adds one character to result_string, and names with fewer
                        ' than two dotted parts add "N". The status bar ends up showing the message of the last
                        ' package explained.
                        result_string = result_string & "Y"
                    Else
                        result_string = result_string & "N"
                    End If
                Else
                    result_string = result_string & "N"
                End If
            Next
            ToolStripStatusLabel1.Text = errmsg
            Call process_results(result_string)
            SetCursor(False)
            Exit Sub
        End If
        ' Run the gen_sql
        If res.Count = 1 Then
            ' A single statement gives a one-character result, Y when do_sql_new reports success
            ' and N otherwise; the status bar shows the returned message or "SQL Processed OK".
            Call do_sql_new(db, CStr(res(1)), "admmult>comrun", opt.maxrows(db), opt.maxcol(db), Nothing, "N", result_success, errmsg, colcount, False, ToolStripStatusLabel1, comabort, Nothing, False, False, True, False, False, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
            If result_success = True Then
                If errmsg = "" Then
                    errmsg = "SQL Processed OK"
                End If
                result_string = "Y"
            Else
                result_string = "N"
            End If
            ToolStripStatusLabel1.Text = errmsg
            Call process_results(result_string)
        Else
            ' Display multiple explains
            Dim dlg As New dbalog
            ' Built with the same tick-and-visible test and row order that gen_sql used, so
            ' process_results with from_log set can map the dialog's rows back to grid rows.
            log_rows = xg.DataRows.Cast(Of Xceed.Grid.DataRow).Where(Function(r) CType(r, CellRow).Cells(0).Value And r.Visible).ToList()
            dlg.setvars(db, "S", Nothing, "", "", "", False, Nothing, Nothing, Nothing, Me, Nothing)
            ' adms, db2 command and caption for dialog
            dlg.loadgrid_xg(";", False, False, "", 1, res, True)
            dlg.Show()
        End If
        Exit Sub
ErrHandler:
        ' The cursor is also restored here because the explain path sets it busy.
        err_msg_simple("comref", Err.Description, "")
        SetCursor(False)
    End Sub

    ''' <summary>
    ''' An index of 0 ticks every row and any other index unticks every row, hidden rows included.
    ''' </summary>
    Private Sub comsel_Click(ByRef index As Short)
        ' selects or unselects all entries in the grid based on the
        ' index
        ' Perform the operation on all entries in the horrible grid
        Dim c As Xceed.Grid.DataRow
        Dim sel As Boolean
        sel = (index = 0)
        On Error GoTo ErrHandler
        For Each c In xg.DataRows
            With CType(c, CellRow)
                .Cells(0).Value = sel
            End With
        Next
        Exit Sub
ErrHandler:
        err_msg_simple("comsel", Err.Description, "")
    End Sub
    Private Sub admmult_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' so that transaction points return: mdistore
        'this form
        Call setmode()
    End Sub
    ''' <summary>
    ''' comrun and menrun stay disabled unless IsLicensedExtended returns true; preview is not
    ''' affected.
    ''' </summary>
    Private Sub admmult_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        Call initialise_form(Me, False)
        Call set_backcolor(Me, db)
        frame1.BackColor = Me.BackColor

        MainMenu1.ImageList = dbamdi.imagetab

        'not licensed for the text box
        comrun.Enabled = IsLicensedExtended()
        menrun.Enabled = IsLicensedExtended()
        window_setpos_simple(Me, 3, 21, "AdministerMultiple", True, False, 0, 0, 0, 0, False, False) ' Main window, create, resizeable
        init_menubar(MainMenu1)
        set_menu_image(menrun, "run")
        set_menu_image(menh, "help")
        Exit Sub
ErrHandler:
        err_msg_simple("mult_load", Err.Description, "")
    End Sub

    ''' <summary>
    ''' When the database is in a transaction with rows updated, the user must confirm, and
    ''' answering No cancels the close; in every other state the form closes without asking.
    ''' </summary>
    Private Sub admmult_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        On Error GoTo ErrHandler
        If Not db Is Nothing Then
            If Not db.dbobj Is Nothing Then
                If db.dbobj.InTransaction And db.dbobj.NumRowsUpdated > 0 Then
                    Dim s As String = do_msg(4, db)
                    If MsgBox(s & vbNewLine & "Do you still want to exit?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation) = MsgBoxResult.No Then
                        eventArgs.Cancel = True
                        Exit Sub
                    End If
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        err_msg_simple("mult_closing", Err.Description, "")
    End Sub

    Private Sub admmult_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

    End Sub

    ''' <summary>
    ''' Saves the window position, empties the grid and brings the main window forward; errors after
    ''' On Error Resume Next are ignored.
    ''' </summary>
    Private Sub admmult_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Call window_savepos_simple(Me, 3, 21, False, 0, 0)
        If xg IsNot Nothing Then
            xg.DataRows.Clear()
        End If
        On Error Resume Next
        dbamdi.Activate()
    End Sub

    Public Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub

    Public Sub menh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menh.Click
        show_help(512, Me)
    End Sub

    Public Sub menprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprev.Click
        Call comprev_Click(comprev, New System.EventArgs())
    End Sub

    Public Sub menrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrun.Click
        Call comrun_Click(comrun, New System.EventArgs())
    End Sub

    Public Sub mensell_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mensell_0.Click, mengselall.Click
        SelectItems(True)
    End Sub

    Private Sub _mensell_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mensell_1.Click, mengselnone.Click
        SelectItems(False)
    End Sub

    Private Sub SelectItems(ByVal sel As Boolean)
        Try
            GridSelectItems(xg, sel, False)
            GridSelectedMsg(ToolStripStatusLabel1, xg)
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Lets the user edit the skeleton in a modal dialog through the shared txtdetail variable; the
    ''' edited text replaces skelsql and is used by the next preview or run.
    ''' </summary>
    Public Sub menskel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menskel.Click
        txtdetail = skelsql
        dbatxtdetail.Text = "Skeleton SQL"
        dbatxtdetail.ShowDialog()
        skelsql = txtdetail
    End Sub

    ''' <summary>
    ''' The clicked item's Tag gives the index passed to do_trans; setmode then refreshes which of
    ''' the three items are enabled.
    ''' </summary>
    Public Sub mentrans_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mentrans_0.Click, _mentrans_1.Click, _mentrans_2.Click
        Dim index As Short = CShort(Val(eventSender.tag))
        do_trans(db, index)
        setmode()
    End Sub

    ''' <summary>
    ''' While the database is in a transaction, item 0 is disabled and items 1 and 2 are enabled;
    ''' otherwise the reverse. Without a database or dbobj, nothing changes.
    ''' </summary>
    Public Sub setmode()
        If db Is Nothing Then Exit Sub
        If db.dbobj Is Nothing Then Exit Sub
        If db.dbobj.InTransaction Then
            _mentrans_0.Enabled = False
            _mentrans_1.Enabled = True
            _mentrans_2.Enabled = True
        Else
            _mentrans_0.Enabled = True
            _mentrans_1.Enabled = False
            _mentrans_2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only status text longer than 30 characters opens a message box, which shows it in full.
    ''' </summary>
    Private Sub statmsg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.Click
        If Len(ToolStripStatusLabel1.Text) > 30 Then
            msg_box(ToolStripStatusLabel1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub

    Private Sub txtfilter_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.Leave
        FilterReset(txtfilter, "Filter objects")
    End Sub

    ''' <summary>
    ''' The colour is updated on every change, but filtering is skipped while populate_grid sets the
    ''' text. The filter column is the index of the first non-Boolean column, and at least 1: with a
    ''' Boolean tick column first and a text column second, it is 1.
    ''' </summary>
    Private Sub txtfilter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.TextChanged
        SetFilterColour(txtfilter, "Filter")
        If do_not_do_filter Then Exit Sub
        If filter_colno = 0 Then
            For Each c As Xceed.Grid.Column In xg.Columns
                If Not (c.DataType Is GetType(Boolean)) Then
                    filter_colno = c.Index
                    Exit For
                End If
            Next
            If filter_colno < 1 Then filter_colno = 1
        End If
        Call do_filter_xg(txtfilter.Text, xg, ToolStripStatusLabel1, filter_colno, 0, "object", -1, -1, "")
    End Sub

    Private Sub txtsql_Change()

    End Sub

    Private Sub txtfilter_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.DoubleClick
        FilterDoubleClick(txtfilter, lblcaption.Text, "Filter objects")
    End Sub

    Private Sub txtfilter_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.Enter
        FilterEnter(txtfilter, "Filter objects")
    End Sub

    Private Sub xg_DataRowsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.DataRowsChanged

    End Sub

    Private Sub xg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.Resize
        grid_resize_lastcol(xg)
    End Sub

    ''' <summary>
    ''' Sets the grid height so that its bottom meets the top of frame1.
    ''' </summary>
    Public Sub form_resize()
        Try
            xg.Height = frame1.Top - xg.Top
        Catch excep As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The grid is resized only when the status label's height changes; the colour is reset on
    ''' every change.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.TextChanged
        Dim sheight As Integer
        sheight = ToolStripStatusLabel1.Height
        set_toolstrip_color(ToolStripStatusLabel1)
        If sheight <> oldpanelheight Then
            form_resize()
            oldpanelheight = sheight
        End If
    End Sub

    Private Sub menmarksel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselhigh.Click, menmarksel.Click
        GridSelectItems(xg, xgsel, True, False)
    End Sub


    Private Sub menmarkunsel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menunselhigh.Click, menmarkunsel.Click
        GridSelectItems(xg, xgsel, False, False)
    End Sub

    ''' <summary>
    ''' Selection tracker created in setup_grid; the context menu and the mark and unmark items use
    ''' it, so they depend on setup_grid having run.
    ''' </summary>
    Dim xgsel As GridSelection
    ''' <summary>
    ''' The mark and unmark items and their separator show only when the selection is more than a
    ''' single cell; if SingleCellSelected throws, the menu opens with the items as they were.
    ''' </summary>
    Private Sub cm_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cm.Opening
        Try
            Dim isVis As Boolean = Not xgsel.SingleCellSelected()
            menselsep.Visible = isVis
            menmarksel.Visible = isVis
            menmarkunsel.Visible = isVis
        Catch ex As Exception

        End Try
    End Sub

End Class
