' Builds and drives a single-row detail form for reading and changing one table row. SetUpdbaLoad
' turns each visible, typed column of a source grid, or a supplied column collection, into one row
' of the local grid xg. Each row holds the column name, Where and Upd flags, the type text and the
' value. The user fills values and ticks flags, then do_insert, do_update or do_delete build SQL
' text into the shared fields dosql and dosql_parms. Update, delete and the affected-row check all
' take their filter from do_where and stop when it returns an empty string.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports AQT.AQTDBInterface
Imports System.Data.Odbc
Imports Syncfusion.XlsIO
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Imports Xceed.Grid.Editors
Imports Syncfusion.Windows.Forms.Diagram

Partial Friend Class dbarownew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills xg from either the source grid xgrid, whose Tag supplies the grid info, or, when xgrid
    ''' is Nothing, from ginfo and querycols. Errors are reported through err_msg_simple and are not
    ''' rethrown to the caller.
    ''' </summary>
    Public Sub SetUpdbaLoad(ByVal xgrid As Xceed.Grid.GridControl, ByVal dbref As AQTDatabase, Optional ByVal ginfo As aqtsqlgridinfo = Nothing, Optional ByVal querycols As Collection = Nothing, Optional ByVal is_external_file As Boolean = False)
        Dim actual_column As Xceed.Grid.Column
        Dim colinfo As aqtdbinterface.aqtcolinfo
        Dim colinfoc As Collection
        Dim collnamesc As Collection
        Dim gridinfo As aqtsqlgridinfo
        Dim pos As Integer
        Dim qinfo As query_info
        Dim new_row As Xceed.Grid.DataRow
        With Me
            Try
                ' Gridloading stays True while the rows are built and is set back to False only at
                ' the end of a load that completes.
                Gridloading = True
                formload = False
                display_mode = True
                quotestrings = False
                ' -1 means no rowid column has been found; the loop below replaces it with the
                ' zero-based row index of a matching column.
                haverowid = -1
                has_made_changes = False
                set_backcolor(Me, dbref)

                xgdata = xgrid
                ' With no source grid the caller must pass ginfo, because gridinfo.grid_queryinfo
                ' is read on the next step.
                If xgdata Is Nothing Then
                    gridinfo = ginfo
                Else
                    gridinfo = xgdata.Tag
                End If

                ' The quoted table name used by every generated statement comes from the query
                ' info; without query info it is an empty string.
                If Not gridinfo.grid_queryinfo Is Nothing Then
                    qinfo = gridinfo.grid_queryinfo
                    dbarow_tabname_quoted = qinfo.tab1_quoted
                Else
                    dbarow_tabname_quoted = ""
                End If


                db = dbref
                ' A missing connection only produces a warning, and loading continues; for
                ' external files no warning is shown.
                If db Is Nothing And Not is_external_file Then
                    MsgBox("You are not connect to the database")
                End If
                init_ts(ts)
                ts.ImageList = dbamdi.imglAQT
                ' This list is the fallback that get_toolbar_info receives for toolbar id "row"
                ' and is used again by show_toolbar.
                default_toollist = "print,,cut,copy,paste,,refresh,,rowdisp,rowupd,rowdel,rowdup,rownew,,first,left,right,last,,quote,prop,key,getvals,text"
                toolbar_id = "row"
                toollist = ModMenuToolBar.get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)
                show_toolbar()
                set_menu_image(mencut, "cut")
                set_menu_image(mencopy, "copy")
                set_menu_image(menpaste, "paste")
                set_menu_image(menrun, "run")
                set_menu_image(menstype, "prop")
                set_menu_image(Me.menmode(0), "rowdisp")
                set_menu_image(Me.menmode(1), "rowupd")
                set_menu_image(Me.menmode(2), "rowdel")
                set_menu_image(Me.menmode(3), "rowdup")
                set_menu_image(Me.menmode(4), "rownew")
                set_menu_image(menreload, "refresh")
                set_menu_image(menfirst, "first")
                set_menu_image(comprev, "left")
                set_menu_image(comnext, "right")
                set_menu_image(menlast, "last")
                set_menu_image(menhelp, "help")
                set_menu_image(menextend, "text")
                set_menu_image(_menvals_0, "getvals")
                set_menu_image(menquotes, "quote")
                set_menu_image(menpk, "key")

                set_menu_image(cm_mencut, "cut")
                set_menu_image(cm_mencopy, "copy")
                set_menu_image(cm_menpaste, "paste")
                set_menu_image(cm_menrun, "run")
                set_menu_image(cm_menstype, "prop")
                set_menu_image(cm_menextend, "text")
                set_menu_image(cm__menvals_0, "getvals")
                set_menu_image(cm_menquotes, "quote")
                set_menu_image(cm_menpk, "key")

                ' With a source grid, rowno is the index of its current row and maxrow is its last
                ' row index; with querycols only the column count is taken.
                If Not xgdata Is Nothing Then
                    maxdatarow = xgdata.Columns.Count
                    rowno = xgdata.DataRows.IndexOf(xgdata.CurrentRow)
                    maxrow = xgdata.DataRows.Count - 1
                Else
                    maxdatarow = querycols.Count
                End If
                ' An index of 0 is raised to 1, so source rows 0 and 1 both give rowno 1.
                If rowno = 0 Then rowno = 1
                quotestrings = False
                Call grid_setup_xg(xg, True, True, "row")
                xg.SingleClickEdit = True
                ' The cell indexes used throughout the form follow this order: 0 name, 1 Where, 2
                ' Upd, 3 type text, 4 value, 5 raw type, 6 length, 7 previous value.
                grid_setcols_xg(xg, "Column,Where,Upd,Type,Value,ctype,len,prevval", "150,40,40,100,200,200,100", False, "s,b,b,s,s,s,i,s", "t,t,t,f,t,f,f,f", "t,f,f,t,f,f,f,f", True, "", False, "")
                With xg
                    .ResetBackColor()
                    .GridLineColor = Color.LightGray
                    .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    .RowSelectorPane.Visible = True
                    .RowSelectorPane.AllowRowResize = True
                    .ScrollBars = Xceed.Grid.GridScrollBars.Vertical
                End With
                With ColumnManagerRow1
                    .AllowColumnReorder = False
                    .AllowSort = False
                End With
                ModGrid.Grid_Add_Numbers(xg)
                With xg.DataRowTemplate
                    .MinHeight = 22
                    .MaxHeight = 200
                    .AutoHeightMode = Xceed.Grid.AutoHeightMode.CurrentRowAndEditor
                    .FitHeightToEditors = True
                End With
                xg.RowSelectorPane.Visible = True

                ' The name, Where, Upd and Type columns are fixed.
                For pos = 0 To 3
                    xg.Columns(pos).Fixed = True
                Next
                xg.Columns(0).BackColor = Color.FromArgb(214, 219, 231)
                ColumnManagerRow1.Cells(0).BackColor = ColumnManagerRow1.BackColor
                GridSetHotStyle(xg)

                If Not xgdata Is Nothing Then
                    xg.Font = xgdata.Font
                End If
                ' The grid stays hidden while rows are added and is shown again once the fill is
                ' done.
                xg.Visible = False
                colinfoc = New Collection
                collnamesc = New Collection
                ' Source columns are walked by visible index. Only visible columns whose Tag is an
                ' aqtcolinfo are kept, and each title is added to collnamesc at the same position.
                ' Because a Collection is 1-based, collnamesc.Item(i + 1) matches the i-th
                ' colinfo.
                If Not xgdata Is Nothing Then
                    For pos = 0 To maxdatarow - 1
                        actual_column = xgdata.Columns.GetColumnAtVisibleIndex(pos)
                        If Not actual_column Is Nothing AndAlso CType(actual_column, Xceed.Grid.GridElement).Visible Then
                            If TypeOf (CType(actual_column, Xceed.Grid.GridElement).Tag) Is aqtdbinterface.aqtcolinfo Then
                                colinfo = CType(actual_column, Xceed.Grid.GridElement).Tag
                                collnamesc.Add(actual_column.Title)
                                colinfoc.Add(colinfo)
                            End If
                        End If
                    Next
                Else
                    colinfoc = querycols
                End If
                ' The row-change handler is detached so that adding rows does not run
                ' xg_CurrentRowChanged; it is attached again after the fill.
                RemoveHandler xg.CurrentRowChanged, AddressOf xg_CurrentRowChanged
                Dim i As Integer = 0
                For Each colinfo In colinfoc
                    new_row = xg.DataRows.AddNew
                    ' A colinfo with no Tag supplies its own colname; otherwise the source column
                    ' title gathered above is shown.
                    If colinfo.Tag Is Nothing Then
                        CType(new_row, Xceed.Grid.CellRow).Cells(0).Value = colinfo.colname
                    Else
                        CType(new_row, Xceed.Grid.CellRow).Cells(0).Value = collnamesc.Item(i + 1)
                    End If
                    CType(new_row, Xceed.Grid.CellRow).Cells(1).Value = False
                    CType(new_row, Xceed.Grid.CellRow).Cells(2).Value = False
                    CType(new_row, Xceed.Grid.GridElement).Tag = colinfo
                    If Not db Is Nothing Then
                        ' If several columns match, haverowid keeps the index of the last one,
                        ' converted to Short.
                        If is_rowid_column(db, CType(new_row, Xceed.Grid.CellRow).Cells(0).Value) Then
                            haverowid = CShort(i)
                        End If
                    End If
                    If Not db Is Nothing Then
                        ' The Type cell gets database-specific type text built from type,
                        ' precision and scale; without a connection it is left empty.
                        CType(new_row, Xceed.Grid.CellRow).Cells(3).Value = format_col_type_new(db, col_type(db.db_group, colinfo.coltype, False), colinfo.colprec, colinfo.colscale)
                    Else
                        CType(new_row, Xceed.Grid.CellRow).Cells(3).Value = ""
                    End If
                    If Not db Is Nothing Then
                        ' For aqt_type "O", a column with coltype 11 and precision 26 has its Type
                        ' text replaced by TIMESTAMP.
                        If db.aqt_type = "O" Then
                            If colinfo.coltype = 11 And colinfo.colprec = 26 Then
                                CType(new_row, Xceed.Grid.CellRow).Cells(3).Value = "TIMESTAMP"
                            End If
                        End If
                    End If
                    ' Cells 5 and 6 keep the raw type text and the precision next to the formatted
                    ' Type cell.
                    CType(new_row, Xceed.Grid.CellRow).Cells(5).Value = col_type2(colinfo.coltype)
                    CType(new_row, Xceed.Grid.CellRow).Cells(6).Value = colinfo.colprec
                    CType(new_row, Xceed.Grid.CellRow).FitHeightToEditors = True
                    CType(new_row, Xceed.Grid.CellRow).EndEdit()
                    new_row = Nothing
                    i += 1
                Next
                SetFirstColumnWidth()
                AddHandler xg.CurrentRowChanged, AddressOf xg_CurrentRowChanged

                AddHandler xg.Columns(4).CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
                AddHandler xg.Columns(4).CellEditorManager.DeactivatingControl, AddressOf CellEditorManager_DeactivatingTextControl
                ' The row selector widens by 5 pixels per digit of the row count; for example, 120
                ' rows gives 3 digits and a width of 25 + 15 = 40.
                xg.RowSelectorPane.Width = 25 + xg.DataRows.Count.ToString.Length * 5
                ' The first row becomes current and its column name goes to the status strip; with
                ' no rows this step is skipped.
                If xg.DataRows.Count > 0 Then
                    xg.CurrentRow = xg.DataRows(0)
                    set_col_names(Me.StatusStrip1, xg.DataRows(0))
                End If

                xg.Visible = True
                ' The selection helper is attached only after the grid is filled and visible.
                gridsel = New GridSelection(False)
                gridsel.SetGrid(xg)
                gridsel.StartSel()
                Gridloading = False
            Catch ex As Exception
                err_msg_simple("dbarow2 > SetUpdbaLoad", ex.Message, "")
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Runs each time a Value cell editor opens. It hooks the editor's change event to
    ''' editor_TextChanged: SelectedValueChanged for a combo box, TextChanged on the text area for a
    ''' text box. It also makes the text area multiline, with Enter handling taken from
    ''' acceptsReturn. Any other editor type is left as it is.
    ''' </summary>
    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Try
            If TypeOf (e.Control) Is Xceed.Editors.WinComboBox Then
                With CType(e.Control, Xceed.Editors.WinComboBox)
                    AddHandler .SelectedValueChanged, AddressOf editor_TextChanged
                    CType(.TextBoxArea, System.Windows.Forms.TextBox).Multiline = True
                    CType(.TextBoxArea, System.Windows.Forms.TextBox).AcceptsReturn = acceptsReturn
                End With
            ElseIf TypeOf (e.Control) Is Xceed.Editors.WinTextBox Then
                With CType(e.Control, Xceed.Editors.WinTextBox)
                    AddHandler DirectCast(.TextBoxArea, System.Windows.Forms.Control).TextChanged, AddressOf editor_TextChanged
                    CType(.TextBoxArea, System.Windows.Forms.TextBox).Multiline = True
                    CType(.TextBoxArea, System.Windows.Forms.TextBox).AcceptsReturn = acceptsReturn
                End With
            End If
        Catch ex As Exception
            err_msg_simple("dbarow2 > CellEditorManager_ActivatingControl: ", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' On load the form is initialised and positioned under the key "RowDetail", the previous-row
    ''' reference is cleared, and the toolbar is rebuilt. Failures are reported through the On Error
    ''' handler.
    ''' </summary>
    Private Sub dbarownew_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo dbarow_load_err
        initialise_form(Me, False)
        window_setpos_simple(Me, 3, 8, "RowDetail", False, False, 0, 0, 0, 0, False, False)
        PreviousRow = Nothing
        show_toolbar()
        Exit Sub
dbarow_load_err:
        err_msg_simple("dbarow_load", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Re-reads the toolbar setup for toolbar_id and then refreshes check marks, mode marks,
    ''' movement state, update buttons and enabled buttons, in that order. Both SetUpdbaLoad and the
    ''' Load handler call it, so it must work before and after the grid is filled.
    ''' </summary>
    Private Sub show_toolbar()
        Try
            toollist = ModMenuToolBar.get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)
            setup_toolbar_ts(Me.ts, toolbar_id, toollist, showcaption)
            set_checked()
            set_mode_checked()
            set_move_mode()
            set_update_buttons()
            setup_buttons(buttons_enabled)
        Catch ex As Exception
            err_msg_simple("dbarow2 > show_toolbar: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs a count(*) over the table with the same where clause that update and delete would use,
    ''' and reports the result. The count comes from query_results(1, 1), which
    ''' disp_colinfo_array_new fills. For example, a count of "1" shows "1 row will be affected",
    ''' and "3" shows "3 rows will be affected".
    ''' </summary>
    Private Sub do_update_check()
        Dim wherec As String
        Dim sqlc As String
        Dim num_rows As Short
        On Error GoTo err_proc
        wherec = do_where()
        ' An empty where clause ends the check without running any query.
        If Len(wherec) = 0 Then Exit Sub
        sqlc = "Select count(*) from " & dbarow_tabname_quoted & wherec
        disp_colinfo_array_new(db, sqlc, statupd, comabort, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)
        If query_results_rows > 0 And query_results_cols > 0 Then
            ' num_rows is a Short, so a count above 32767 raises an error that goes to err_proc.
            num_rows = Val(query_results(1, 1))
            MsgBox(num_rows & IIf(num_rows = 1, " row", " rows") & " will be affected by this statement")
        Else
            MsgBox("Error processing query")
        End If
        Exit Sub
err_proc:
        err_msg_simple("do_update_check", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Builds an INSERT from every row whose Where cell (index 1) is ticked and returns True only
    ''' when the text was built into dosql and dosql_parms. Two passes run over the rows in the same
    ''' order, so names and values line up. For example, ticked rows A with 5 and C with ? give
    ''' "Insert into T (A, C) VALUES(&lt;literal for 5&gt;, ?)".
    ''' </summary>
    Private Function do_insert() As Boolean
        Dim sqlc As String
        Dim whereclause As String
        Dim pos As Short
        Dim coltype As Short
        Dim actual_colname As String
        Dim colval As String
        Dim parmno As Short
        Dim parms As String
        Dim colinfo As aqtdbinterface.aqtcolinfo
        Dim row As Xceed.Grid.DataRow
        Dim colvalstring As String
        On Error GoTo insert_err
        do_insert = False
        parmno = 0
        parms = ""
        colval = ""
        pos = 0
        whereclause = ""
        colval = ""
        sqlc = "Insert into " & dbarow_tabname_quoted & " ("
        dosql_parms = ""
        ' Process Insert part
        pos = 0
        For Each row In xg.DataRows
            ' The first pass writes only column names; pos switches the separator to ", " after
            ' the first name.
            If CType(CType(row, Xceed.Grid.CellRow).Cells(1).Value, Boolean) Then
                If TypeOf (CType(row, Xceed.Grid.GridElement).Tag) Is aqtdbinterface.aqtcolinfo Then
                    colinfo = CType(row, Xceed.Grid.GridElement).Tag
                Else
                    colinfo = Nothing
                End If
                actual_colname = get_actual_colname(db, xgdata, colinfo, "")
                sqlc = sqlc & IIf(pos = 0, "", ", ") & format_col_name(db, actual_colname, False, False)
                pos = 1
            End If
        Next
        ' No ticked rows means no statement: the user is told and the function returns False.
        If pos = 0 Then
            MsgBox("You must specify at least one column to insert")
            Exit Function
        End If
        sqlc = sqlc & ") " &
            "VALUES("
        pos = 0
        For Each row In xg.DataRows
            If CType(CType(row, Xceed.Grid.CellRow).Cells(1).Value, Boolean) Then
                If TypeOf (CType(row, Xceed.Grid.GridElement).Tag) Is aqtdbinterface.aqtcolinfo Then
                    coltype = CType(CType(row, Xceed.Grid.GridElement).Tag, aqtdbinterface.aqtcolinfo).coltype
                Else
                    coltype = 0
                End If
                colval = CType(CType(row, Xceed.Grid.CellRow).Cells(4).Value, String)
                ' When quotestrings is set, the value is inserted exactly as typed. Otherwise "?"
                ' stays a parameter marker and is counted, and a value that isaqtfile accepts
                ' becomes "?" with a parm_text line added to parms. Any other value goes through
                ' format_literal.
                If quotestrings Then
                    colvalstring = colval
                Else
                    If colval = "?" Then
                        colvalstring = colval
                        parmno = parmno + 1
                    Else
                        If isaqtfile(colval) Then
                            parmno = parmno + 1
                            colvalstring = "?"
                            parms = parms & parm_text(parmno, colval, db.aqt_type, CType(CType(row, Xceed.Grid.CellRow).Cells(3).Value, String)) & vbCrLf
                        Else
                            colvalstring = format_literal(db, colval, coltype, 0, False, False, False, CType(CType(row, Xceed.Grid.CellRow).Cells(3).Value, String), True)
                        End If
                    End If
                    ' When the date option is visible and checked, a coltype 11 value is replaced
                    ' by format_date_todate output, whatever text was chosen above.
                    If chktdate.Visible And chktdate.Checked And coltype = 11 Then
                        colvalstring = format_date_todate(CType(CType(row, Xceed.Grid.CellRow).Cells(3).Value, String), db, colval, True)
                    End If
                End If
                sqlc = sqlc & IIf(pos = 0, "", ", ") & colvalstring
                pos = 1
            End If
        Next
        sqlc = sqlc & ")"
        do_insert = True
        dosql = sqlc
        dosql_parms = parms
        Exit Function
insert_err:
        err_msg_simple("do_insert", Err.Description, "")
    End Function

    ''' <summary>
    ''' Builds "Update T Set a=x, b=y" from every row whose Upd cell (index 2) is ticked, then
    ''' appends do_where's clause. Values are converted with the same rules as do_insert. Returns
    ''' False when no row is ticked or the where clause is empty, and in that case leaves dosql
    ''' unchanged.
    ''' </summary>
    Private Function do_update() As Boolean
        Dim sqlc As String
        Dim whereclause As String
        Dim pos As Short
        Dim coltype As Short
        Dim actual_colname As String
        Dim colname As String
        Dim upd_colname As String
        Dim colval, colval_save As String
        Dim parmno As Short
        Dim parms As String
        Dim colinfo As aqtdbinterface.aqtcolinfo
        Dim row As Xceed.Grid.DataRow
        On Error GoTo insupd_err
        do_update = False
        parms = ""
        sqlc = "Update " & dbarow_tabname_quoted & " Set "
        ' Generate an Update clause based on specified columns
        dosql_parms = ""
        parmno = 0
        pos = 0
        For Each row In xg.DataRows
            If TypeOf (CType(row, Xceed.Grid.GridElement).Tag) Is aqtdbinterface.aqtcolinfo Then
                colinfo = CType(row, Xceed.Grid.GridElement).Tag
                coltype = colinfo.coltype
            Else
                colinfo = Nothing
                coltype = 0
            End If
            ' pos counts the SET pairs; every pair after the first is preceded by ", ".
            If CType(CType(row, Xceed.Grid.CellRow).Cells(2).Value, Boolean) Then
                If pos > 0 Then
                    sqlc = sqlc & ", "
                End If
                pos = pos + 1
                colval = CType(CType(row, Xceed.Grid.CellRow).Cells(4).Value, String)
                If quotestrings Then
                    colval_save = colval
                Else
                    If colval = "?" Then
                        colval_save = colval
                        parmno = parmno + 1
                    Else
                        If isaqtfile(colval) Then
                            parmno = parmno + 1
                            colval_save = "?"
                            parms = parms & parm_text(parmno, colval, db.aqt_type, CType(CType(row, Xceed.Grid.CellRow).Cells(3).Value, String)) & vbCrLf
                        Else
                            colval_save = format_literal(db, colval, coltype, 0, False, False, False, CType(CType(row, Xceed.Grid.CellRow).Cells(3).Value, String), True)
                        End If
                    End If
                    If chktdate.Visible And chktdate.CheckState = System.Windows.Forms.CheckState.Checked And coltype = 11 Then
                        colval_save = format_date_todate(CType(CType(row, Xceed.Grid.CellRow).Cells(3).Value, String), db, colval, True)
                    End If
                End If
                actual_colname = ""
                ' get_actual_colname supplies the name to write; the check below compares
                ' actual_colname with the text in cell 0.
                colname = get_actual_colname(db, xgdata, colinfo, actual_colname)
                upd_colname = CType(CType(row, Xceed.Grid.CellRow).Cells(0).Value, String)
                ' When the resolved name differs from the name shown in cell 0, the shown name is
                ' used. The mismatch is traced when dbug is set and displayed when ralmevel is
                ' set.
                If actual_colname <> upd_colname Then
                    colname = upd_colname
                    Dim msg As String = "dbarow > do_update colname=" & upd_colname & " colname2=" & actual_colname
                    If dbug Then mod_trace(msg, "", "", "", "", "", "", "", "")
                    If ralmevel Then MsgBox(msg)
                End If
                ' The column name is formatted for the target database before "=" and the prepared
                ' value are appended.
                sqlc = sqlc & format_col_name(db, colname, False, False) & "=" & colval_save
            End If
        Next
        ' Generate the where clause
        If pos = 0 Then
            MsgBox("You must specify at least one column to update")
            Exit Function
        End If

        ' The where clause is built only after at least one SET pair exists, so an update with
        ' nothing ticked never reaches do_where.
        whereclause = do_where()
        If Len(whereclause) = 0 Then
            Exit Function
        End If
        sqlc = sqlc & whereclause
        do_update = True
        dosql = sqlc
        dosql_parms = parms
        Exit Function
insupd_err:
        err_msg_simple("do_update", Err.Description, "")
    End Function

    ''' <summary>
    ''' Builds "Delete from T" plus do_where's clause into dosql and clears dosql_parms, since a
    ''' delete takes no parameters. An empty where clause returns False and produces no statement.
    ''' </summary>
    Private Function do_delete() As Boolean
        Dim sqlc As String
        Dim wherec As String

        On Error GoTo del_err
        do_delete = False
        wherec = do_where()
        If Len(wherec) = 0 Then Exit Function
        sqlc = "Delete from " & dbarow_tabname_quoted & wherec
        dosql = sqlc
        dosql_parms = ""
        do_delete = True
        Exit Function

del_err:
        err_msg_simple("do_delete", Err.Description, "")
    End Function

    ''' <summary>
    ''' Enables commit and rollback and shows the transaction status only while the connection
    ''' reports an open transaction; begin is enabled only when there is none. Without a database or
    ''' its dbobj, nothing changes.
    ''' </summary>
    Private Sub set_trans_mode()
        Try
            If db Is Nothing Then Exit Sub
            If Not db.dbobj Is Nothing Then
                Dim found_trans As Boolean = db.dbobj.InTransaction()
                mencom.Enabled = found_trans
                menroll.Enabled = found_trans
                menbegin.Enabled = Not found_trans
                stattran.Visible = found_trans
                If found_trans Then stattran.Text = TransactionModeMessage(db)
            End If
        Catch ex As Exception
            err_msg_simple("dbarow2 > set_trans_mode: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Closing is cancelled when check_changes returns False; otherwise the Cancel value already in
    ''' the event arguments is kept.
    ''' </summary>
    Private Sub dbarownew_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        If check_changes() = False Then
            Cancel = True
        End If
        eventArgs.Cancel = Cancel
    End Sub

End Class
