' Reads per-column metadata from the Xceed grid and keeps the dbadata form's menus, toolbar,
' captions and status bar in step with its state. Column lookups read the aqtcolinfo object held
' in each grid column's Tag, and report 0 or an empty string when a column has none. Table-level
' facts such as a default or a description map a grid column to a table column through
' get_col_number_in_table and then read tabinfo(slotno). set_buttons, set_checked, set_info and
' set_caption all read shared form state such as upd_mode, more_rows, mult_result_sets,
' allow_update and qinfo, which set_qinfo reloads from the grid's Tag. set_edit_mode_xg applies a
' change of upd_mode to the insertion row and key columns, then refreshes check marks and the
' context menu.
Imports Syncfusion.Diagram
Imports Xceed.Editors
Imports aqtdbinterface
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Chart.GraphicsCore
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports Xceed.Grid
Imports Xceed.Grid.Reporting
Imports System.Data.OleDb
Imports Syncfusion.Windows.Forms.Edit
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Xceed.Chart
Imports System.Management
Imports Syncfusion.Windows.Forms.Tools

Partial Class dbadata
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Scans the grid columns in order and matches the tagged column name without regard to case,
    ''' so "custid" finds a column tagged "CUSTID". On a match it returns the grid column Index and
    ''' passes the type code back through coltype. With no match it returns -1 and coltype 0.
    ''' </summary>
    Private Function get_col_number_in_query(ByRef cname As String, ByRef coltype As Short) As Short
        On Error GoTo get_col_number_in_query_err

        Dim col As Xceed.Grid.Column
        Dim tinfo As aqtcolinfo
        ' These defaults are set before the loop, so a name that isn't found, or an error raised
        ' inside the loop, still leaves -1 and 0 for the caller.
        get_col_number_in_query = -1
        coltype = 0

        For Each col In xgData.Columns
            ' Columns whose Tag is not an aqtcolinfo carry no column name and are skipped rather
            ' than cast.
            If TypeOf CType(col, GridElement).Tag Is aqtcolinfo Then
                tinfo = CType(col, GridElement).Tag
                If StrComp(tinfo.colname, cname, CompareMethod.Text) = 0 Then
                    get_col_number_in_query = col.Index
                    coltype = tinfo.coltype
                    Exit Function
                End If
            End If
        Next col
        Exit Function
get_col_number_in_query_err:
        err_msg_debug("get_col_number_in_query", Err.Description, "")
    End Function
    ''' <summary>
    ''' Gives the current row's position among the data rows only. Under Resume Next, an exception
    ''' leaves the function's default of 0.
    ''' </summary>
    Private Function get_rowno() As Integer
        On Error Resume Next

        '4/25/2011
        get_rowno = CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).IndexOf(xgData.CurrentRow)      '4/25/2011
    End Function
    ''' <summary>
    ''' gridcolnum is a position in xgData.Columns. There is no handler here, so an index out of
    ''' range throws to the caller. An untagged column gives type code 0.
    ''' </summary>
    Private Function getcoltype_xg(ByRef gridcolnum As Short) As Short
        Dim tinfo As aqtcolinfo
        If TypeOf CType(xgData.Columns(gridcolnum), GridElement).Tag Is aqtcolinfo Then
            tinfo = CType(xgData.Columns(gridcolnum), GridElement).Tag
            getcoltype_xg = tinfo.coltype
        Else
            getcoltype_xg = 0
        End If
    End Function
    ''' <summary>
    ''' Returns the column's precision (colprec) as its length, or 0 when the column carries no
    ''' aqtcolinfo tag.
    ''' </summary>
    Private Function getcollen_xg(ByRef gridcolnum As Short) As Integer
        Dim tinfo As aqtcolinfo
        If TypeOf CType(xgData.Columns(gridcolnum), GridElement).Tag Is aqtcolinfo Then
            tinfo = CType(xgData.Columns(gridcolnum), GridElement).Tag
            getcollen_xg = tinfo.colprec
        Else
            getcollen_xg = 0
        End If
    End Function
    ''' <summary>
    ''' Maps the grid column to its table column by name through get_col_number_in_table. Only a
    ''' result above 0 is used as an index into tabinfo(slotno).cols, and any other result gives an
    ''' empty default.
    ''' </summary>
    Private Function getcoldef(ByRef gridcolnum As Short) As String
        Dim cnum As Short

        cnum = get_col_number_in_table(getcolname_xg(gridcolnum), gridcolnum, "")
        If cnum > 0 Then
            Dim col As column_type = tabinfo(slotno).cols(cnum)
            getcoldef = col.default_Renamed
        Else
            getcoldef = ""
        End If
    End Function

    ''' <summary>
    ''' Builds a display type string by passing the type name from col_type for connection dbg,
    ''' together with the column's precision and scale, to format_col_type. Untagged columns give
    ''' "".
    ''' </summary>
    Private Function getcoltypef_xg(ByRef gridcolnum As Short) As String
        Dim tinfo As aqtcolinfo
        If TypeOf CType(xgData.Columns(gridcolnum), GridElement).Tag Is aqtcolinfo Then
            tinfo = CType(xgData.Columns(gridcolnum), GridElement).Tag
            getcoltypef_xg = format_col_type(col_type(dbg, tinfo.coltype, False), tinfo.colprec, tinfo.colscale)
        Else
            getcoltypef_xg = ""
        End If
    End Function
    Private Function unused_getcoltypec(ByRef gridcolnum As Short) As String
        unused_getcoltypec = ""
    End Function
    ''' <summary>
    ''' Same lookup as getcoltypef_xg but returns the bare type name, without precision or scale.
    ''' </summary>
    Private Function getcoltypec_xg(ByRef gridcolnum As Short) As String
        Dim tinfo As aqtcolinfo
        If TypeOf CType(xgData.Columns(gridcolnum), GridElement).Tag Is aqtcolinfo Then
            tinfo = CType(xgData.Columns(gridcolnum), GridElement).Tag
            getcoltypec_xg = col_type(dbg, tinfo.coltype, False)
        Else
            getcoltypec_xg = ""
        End If
    End Function
    ''' <summary>
    ''' Same grid-to-table mapping as getcoldef, but returns the table column's Desc, or "" when the
    ''' mapping gives 0 or less.
    ''' </summary>
    Private Function getcoldesc_xg(ByRef gridcolnum As Short) As String
        Dim ctable As column_type
        Dim cnum As Short

        cnum = get_col_number_in_table(getcolname_xg(gridcolnum), gridcolnum, "")
        If cnum > 0 Then
            ctable = tabinfo(slotno).cols(cnum)
            getcoldesc_xg = ctable.Desc
        Else
            getcoldesc_xg = ""
        End If
    End Function

    ''' <summary>
    ''' auto_col_list is searched with the name wrapped in semicolons, so whole names match and
    ''' parts of names do not. With a list of ";id;rowver;", the column "id" finds ";id;" and gives
    ''' True, while "d" looks for ";d;" and gives False. An untagged column searches for ";;".
    ''' </summary>
    Private Function getautoval_xg(ByRef gridcolnum As Short) As Boolean
        Dim col As String = ""
        If TypeOf CType(xgData.Columns(gridcolnum), GridElement).Tag Is aqtcolinfo Then
            Dim colinfo As aqtcolinfo = CType(xgData.Columns(gridcolnum), GridElement).Tag
            col = colinfo.colname
        End If
        ' The list is loaded on first use only; got_auto_cols prevents reloading it on every call.
        If Not got_auto_cols Then get_auto_cols_xg()
        getautoval_xg = InStr(auto_col_list, ";" & col & ";") > 0
    End Function
    '4/20/2011
    Private Function getcolname_xg(ByRef gridcolnum As Short) As String
        ' Gives the name stored in the column's aqtcolinfo tag, or "" when there is none. Callers
        ' pass this to name-based lookups such as get_col_number_in_table.
        If TypeOf CType(xgData.Columns(gridcolnum), GridElement).Tag Is aqtcolinfo Then
            Dim colinfo As aqtcolinfo = CType(xgData.Columns(gridcolnum), GridElement).Tag
            getcolname_xg = colinfo.colname
        Else
            getcolname_xg = ""
        End If
    End Function
    Private Function getlocked() As Boolean
        getlocked = dbadata_locked
    End Function
    ''' <summary>
    ''' True only for an ordinary current row whose Tag value, read through get_obj_value, is "*".
    ''' The filter and insertion rows, and a missing current row, give False, and so does any error,
    ''' because the handler just ends the function.
    ''' </summary>
    Private Function is_modified_row() As Boolean
        On Error GoTo is_modified_row_err

        is_modified_row = False

        If xgData.CurrentRow Is Nothing Then Exit Function
        If TypeOf xgData.CurrentRow Is FilterRow Then Exit Function
        If TypeOf xgData.CurrentRow Is InsertionRow Then Exit Function

        If xgData.CurrentRow Is Nothing Then
            is_modified_row = False
            Exit Function
        End If

        If get_obj_value(CType(xgData.CurrentRow, GridElement).Tag) = "*" Then
            is_modified_row = True
        End If
        Exit Function
is_modified_row_err:
    End Function
    ''' <summary>
    ''' Builds a suffix starting with ". " that is appended to a status sentence. The checks run in
    ''' priority order: a paused query wins over an active query with more rows to fetch, which wins
    ''' over a display-limit cut. When none applies, it returns "".
    ''' </summary>
    Private Function open_cursor_msg() As String
        Const msg As String = ". This may be locking database resources. Click on More (Ctrl+M) to get more rows or Close (Ctrl+Z) to close the query"

        If Not aqtq Is Nothing Then
            If aqtq.GetStatus = "Paused" Then
                open_cursor_msg = ". Warning: query is Paused" & msg
                Exit Function
            End If
        End If

        If more_rows Then
            open_cursor_msg = ". Warning: your query is still active" & msg
            Exit Function
        End If
        '8/11/07
        If Strings.Left(Me.ToolStripStatusLabel1.Text, 5) = "First" Then
            open_cursor_msg = ". Note: to display more rows, use Options > Display Limits."
            Exit Function
        End If
        '8/11/07
        open_cursor_msg = ""
    End Function
    ''' <summary>
    ''' The query info comes from the Tag of the grid passed in, not from the form's qinfo field.
    ''' The cast throws if that Tag is not an aqtsqlgridinfo. The row window is refused while a
    ''' fetch is in progress.
    ''' </summary>
    Private Sub open_dbarow(ByRef upmoden As Short, ByVal xg As Xceed.Grid.GridControl)
        '9/11/07 chg
        If fetching_data Then
            MsgBox("Cannot do this while still fetching data")
            Exit Sub
        End If

        Dim qinfo As query_info
        Dim sqlinfo As aqtsqlgridinfo
        sqlinfo = CType(xg.Tag, aqtsqlgridinfo)
        qinfo = sqlinfo.grid_queryinfo

        OpenDbarowWindow(upmoden, db, xg, dbarow_window, Me, qinfo.tab1_quoted, is_external_file, False)
    End Sub
    Private Sub unused_open_dbarow_xg(ByRef upmoden As Short)
        On Error GoTo open_dbarow_err
        Dim updaten As Boolean
        Dim updstr As String


        If upmoden > 0 And Not dbadata_dbsactive Then
            MsgBox("There is no connection to database " & dbadata_dbname & " - you can only display the row.")
            Exit Sub
        End If
        '9/11/07 chg
        If fetching_data Then
            MsgBox("Cannot do this while still fetching data")
            Exit Sub
        End If

        updstr = Mid$("*UDIN", upmoden + 1, 1)
        If upd_mode Then
            updaten = True
        Else
            updaten = qinfo.ReadOnly_Renamed
        End If
        If dbarow_window Is Nothing Then
            dbarow_window = New dbarownew()
        Else
            If dbarow_window.has_made_changes Then
                If MsgBox("You have a Data Display window open with unsaved changes. Do you want to continue and lose the changes?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.No Then
                    GoTo msgout
                End If
            End If
        End If
        Call dbarow_window.setvars(Me, xgData, db, qinfo.tab1_quoted, updstr, upmoden, dbadata_dbsactive, dbadata_dbname, updaten, dbadata_button_caption, allow_update, qinfo.procquery Or mult_result_sets, Nothing)
        dbarow_window.Show()
        setmode()
msgout:
        On Error Resume Next
        dbarow_window.BringToFront()
        If dbarow_window.WindowState = FormWindowState.Minimized Then
            dbarow_window.WindowState = FormWindowState.Normal
        End If
        Exit Sub
open_dbarow_err:
        err_msg_simple("open_dbarow", Err.Description, "")
    End Sub
    ''' <summary>
    ''' For each auto-valued column, writes "(auto)" into the current data row's cell when the cell
    ''' is empty, or in every case when alwaysset is True. The row is found by IndexOf on the data
    ''' rows, so the current row must be one of them.
    ''' </summary>
    Private Sub set_auto_fields(Optional ByRef alwaysset As Boolean = False)
        Dim col As Short
        For col = 0 To xgData.Columns.Count - 1
            If getautoval_xg(col) And (CType(CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Item(CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).IndexOf(xgData.CurrentRow)), CellRow).Cells(col).Value = "" Or alwaysset) Then
                '4/29/2011
                CType(CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Item(CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).IndexOf(xgData.CurrentRow)), CellRow).Cells(col).Value = "(auto)"
            End If
        Next col
    End Sub
    ''' <summary>
    ''' Recomputes the enabled and visible state of every row, edit, refresh, query and fetch
    ''' command from the form's flags. With 10 rows from a writable table in display mode and no
    ''' pending fetch, the update, delete and duplicate commands are enabled; switching to edit mode
    ''' disables them, because hasrowdup requires Not upd_mode.
    ''' </summary>
    Friend Sub set_buttons()
        ' An empty toolbar makes the routine stop before touching any menu.
        If ts.Items.Count = 0 Then
            'not sure why menu can be empty
            Exit Sub
        End If
        ' With Resume Next, one failing assignment does not stop the later controls from being
        ' updated.
        On Error Resume Next

        Dim hasrows As Boolean

        Dim hasrowsupd As Boolean
        Dim hasrownew As Boolean
        Dim hasrowdup As Boolean

        hasrows = CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Count > 0
        If Not qinfo Is Nothing Then
            ' New rows need a table query: a procedure, a read-only query, multiple result sets or
            ' rows still pending all block them. When qinfo is Nothing, hasrownew stays False.
            hasrownew = Not (xgData.DataRows Is Nothing Or qinfo.procquery Or qinfo.ReadOnly_Renamed Or mult_result_sets Or more_rows)
        End If

        ' hasrowdup adds display mode to hasrownew, and hasrowsupd also needs at least one data
        ' row.
        hasrowdup = hasrownew And ((Not upd_mode))      '5/9/2006
        hasrowsupd = CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Count > 0 And hasrowdup

        Dim showedit1 As Boolean
        showedit1 = (CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Count > 0) And (Not upd_mode) '10/09/04
        butt_setenabled(ts, "rowdisp", showedit1)

        butt_setenabled(ts, "rowupd", hasrowsupd)
        butt_setenabled(ts, "rowdel", hasrowsupd)
        butt_setenabled(ts, "rowdup", hasrowsupd) ' the duplicate edit2 button should be available only to users with update privileges on the table.
        butt_setenabled(ts, "rownew", hasrowdup)
        menedata.Visible = hasrownew And allow_update
        butt_setenabled(ts, "edit", hasrownew And allow_update)

        _menshowrow_0.Enabled = CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Count > 0 And Not upd_mode
        _menrowu_0.Enabled = CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Count > 0 And Not upd_mode

        _menrowu_1.Enabled = hasrowsupd
        _menrowu_2.Enabled = hasrowsupd
        _menrowu_3.Enabled = hasrowsupd
        _menshowrow_1.Enabled = hasrowsupd
        _menshowrow_2.Enabled = hasrowsupd
        _menshowrow_3.Enabled = hasrowsupd
        _menrowu_4.Enabled = hasrowdup
        _menshowrow_4.Enabled = hasrowdup
        menpaste.Enabled = upd_mode
        menpastea.Enabled = upd_mode

        '9/4/2007
        menapply.Enabled = has_pending_changes And upd_mode

        menrempend.Enabled = has_pending_changes And upd_mode
        menapply2.Enabled = has_pending_changes
        menrempend2.Enabled = has_pending_changes

        butt_setvis(ts, "rowupd", allow_update)
        butt_setvis(ts, "rowdel", allow_update)
        butt_setvis(ts, "rowdup", allow_update)
        butt_setvis(ts, "rownew", allow_update)


        _menshowrow_1.Visible = allow_update
        _menshowrow_2.Visible = allow_update
        _menshowrow_3.Visible = allow_update
        _menshowrow_4.Visible = allow_update

        _menrowu_1.Visible = allow_update
        _menrowu_2.Visible = allow_update
        _menrowu_3.Visible = allow_update
        _menrowu_4.Visible = allow_update

        ' Unhide commands are available only while hidden_cols holds at least one column.
        Dim hasundohide As Boolean
        hasundohide = hidden_cols.Count > 0
        menundoh2.Enabled = hasundohide
        menundoha2.Enabled = hasundohide
        menunhideL.Enabled = hasundohide
        ConColHUndoAll.Enabled = hasundohide
        menunhideall.Enabled = hasundohide

        Dim refsqlok As Boolean
        ' hasundohide is reused here to mean "refresh allowed": it needs SQL text and must not be
        ' an external file. When qinfo is Nothing, both this and refsqlok stay False.
        hasundohide = False
        If Not qinfo Is Nothing Then
            refsqlok = Not qinfo.procquery And Not pivot_display And Not mult_result_sets And Not is_external_file
            hasundohide = Len(qinfo.sql) > 0 And Not is_external_file
        End If
        menref0.Enabled = hasundohide
        menref1.Enabled = hasundohide
        butt_setenabled(ts, "refresh", hasundohide)

        menquery.Enabled = refsqlok And Not upd_mode
        butt_setenabled(ts, "search", refsqlok And Not upd_mode)

        mensql.Enabled = refsqlok
        butt_setenabled(ts, "sqla", refsqlok)

        mengui.Enabled = refsqlok
        butt_setenabled(ts, "query", refsqlok)

        If db Is Nothing Then
            mentranst.Visible = False
        Else
            ' The transaction menu shows while a transaction is open or the form is in edit mode.
            If db.dbobj Is Nothing Then mentranst.Visible = False Else mentranst.Visible = db.dbobj.InTransaction Or upd_mode
        End If

        menerdel.Enabled = upd_mode

        menex.Enabled = upd_mode
        mengby.Enabled = Not upd_mode
        butt_setenabled(ts, "groupbar", Not upd_mode)

        ' These run last so that check marks and find buttons reflect the state computed above.
        set_checked()
        set_find_buttons()

        ' Fetch-more and close-query commands exist only while the query still has rows to fetch.
        butt_setvis(ts, "more", more_rows)
        butt_setvis(ts, "closequery", more_rows)
        mengetmore.Visible = more_rows
        menqclose.Visible = more_rows
        menqdiv.Visible = more_rows
        mengetmoreR.Visible = more_rows

        butt_setenabled(ts, "security", Not more_rows)
        mengetmore.Enabled = more_rows
        menqclose.Enabled = more_rows
        menqdiv.Enabled = more_rows
        mengetmoreR.Enabled = more_rows

        menhidenull.Enabled = hasrows
        menhidew.Enabled = hasrows

        Dim linkok As Boolean
        linkok = Not mult_result_sets And Not db Is Nothing
        menlinkb.Enabled = linkok
        butt_setenabled(ts, "link", linkok)

        set_layout_visible(show_layout)
        ' The pause button's visibility comes from the allow_more_rows option for this connection.
        butt_setvis(ts, "pause", opt.allow_more_rows.Item(db))
        _mensel_0.Enabled = hasrows
        _mensel_1.Enabled = hasrows
        _mensel_2.Enabled = hasrows
        menc3.Enabled = hasrows
        _menshowval_0.Enabled = hasrows
        menshowanother.Enabled = hasrows
        _menshowval_1.Enabled = hasrows
        menval.Enabled = hasrows
        mensas.Enabled = hasrows
    End Sub
    ''' <summary>
    ''' Sets the window title from the mode. In edit mode it uses the quoted table name from qinfo,
    ''' so qinfo must be set. Otherwise it uses "Results - " or, for an external file, "File " plus
    ''' the button caption. With caption "Q1" and database "sales", display mode gives "Results - Q1
    ''' - sales". The sbutt tooltip mirrors the title.
    ''' </summary>
    Private Sub set_caption()
        Dim dbname As String = ""
        dbamdi.set_caption(db)

        If upd_mode Then
            Text = "Editing - " & qinfo.tab1_quoted
        Else
            Text = "Results - " & dbadata_button_caption
            If is_external_file Then Text = "File " & dbadata_button_caption
        End If

        If dbadata_dbname <> "" Then
            dbname = " - " & dbadata_dbname
        End If
        Text = Text & dbname
        If Not sbutt Is Nothing Then
            sbutt.ToolTipText = Text
        End If
    End Sub
    ''' <summary>
    ''' Mirrors grid and form state into menu check marks and the matching toolbar buttons.
    ''' Exceptions are reported, not raised.
    ''' </summary>
    Private Sub set_checked()
        Try
            menrownumbers.Checked = CType(xgData.RowSelectorPane, GridElement).Visible
            mengby.Checked = CType(GroupByRow1, GridElement).Visible  '4/2/2011
            ' grid_varh is re-derived from the first data row's AutoHeightMode only when there are
            ' at least two rows. With 0 or 1 row, its previous value is kept.
            If CType(xgData.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Count > 1 Then        '4/22/2011
                grid_varh = CType(xgData.DataRows(0), Xceed.Grid.Row).AutoHeightMode = AutoHeightMode.AllContent    '4/22/2011
            End If      '4/22/2011
            menrh.Checked = grid_varh
            menlock.Checked = dbadata_locked
            menemode.Checked = upd_mode

            ' Now set the checked status of corresponding toolbar buttons
            butt_setchecked(ts, "rownum", CType(xgData.RowSelectorPane, GridElement).Visible)
            butt_setchecked(ts, "varwidth", grid_varh)
            butt_setchecked(ts, "security", dbadata_locked)
            butt_setchecked(ts, "groupbar", CType(GroupByRow1, GridElement).Visible)
            butt_setchecked(ts, "edit", upd_mode)

            butt_setchecked(ts, "colsplit", CType(xgData.FixedColumnSplitter, GridElement).Visible)
        Catch ex As Exception
            err_msg_simple("set_checked", ex.Message, "")
        End Try
    End Sub
    Private Sub set_edit_mode()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Applies upd_mode to the grid. Edit mode shows row selectors, adds the insertion row at the
    ''' top or bottom according to edit_newline_top, colours it yellow, clears values and the
    ''' insertion cells' idle values, and makes the row template writable. Display mode turns off
    ''' single-click editing, makes the template read-only and hides the insertion and spacer rows.
    ''' </summary>
    Private Sub set_edit_mode_xg()
        Try
            If (upd_mode) Then  ' if changed from display to edit mode
                CType(xgData.RowSelectorPane, GridElement).Visible = True
                If opt.edit_newline_top.value Then
                    InsertionrowAdd(xgData, True, InsertionRow1, m_spacerRow)
                Else
                    InsertionrowAdd(xgData, False, InsertionRow1, m_spacerRow)
                End If
                CType(InsertionRow1, GridElement).Visible = True
                CType(m_spacerRow, GridElement).Visible = True
                ' set background of insertion row.
                CType(InsertionRow1, GridElement).BackColor = Color.Yellow
                values.Clear()
                If Not InsertionRow1 Is Nothing Then
                    For Each cell As InsertionCell In CType(InsertionRow1, CellRow).Cells
                        cell.IdleValue = Nothing
                    Next
                End If
                CType(dataRowTemplate1, GridElement).ReadOnly = False
                ' The current-cell handler is called directly, with no sender or arguments, so its
                ' per-cell setup runs for the current cell without waiting for a real cell change.
                Call xgData_CurrentCellChanged(Nothing, Nothing)

            Else  ' Changing from edit mode to display mode
                xgData.SingleClickEdit = False
                CType(dataRowTemplate1, GridElement).ReadOnly = True

                CType(InsertionRow1, GridElement).Visible = False
                CType(m_spacerRow, GridElement).Visible = False
            End If
            set_checked()
            ' Key columns are pinned and coloured, or released, to match the new mode before the
            ' context menu is rebuilt.
            set_pk_cols_xg()
            SetContextMenu(xgData, gridsel)

        Catch ex As Exception
            err_msg_simple("set_edit_mode", ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Fills the status panels from qinfo. The SQL is cleaned and limited through clean_text with a
    ''' limit of 200, and the same SQL is copied to dbadata_sql. With qinfo Nothing, nothing
    ''' changes.
    ''' </summary>
    Private Sub set_info()
        If qinfo Is Nothing Then Exit Sub
        statinfo1.Text = clean_text(qinfo.sql, 200)
        dbadata_sql = qinfo.sql

        statinfo3.Text = format_word("row", xgData.DataRows.Count, False)
        statinfo4.Text = format_word("col", xgData.Columns.Count, False)
        statinfo5.Text = dbadata_elap & " secs"
        statinfo6.Text = dbadata_rtime
        statinfo7.Text = dbadata_dbname

        set_caption()
    End Sub
    ''' <summary>
    ''' A pivot view gets a fresh read-only query_info with empty SQL. In set_buttons, ReadOnly then
    ''' blocks new, update and delete, empty SQL blocks refresh, and pivot_display blocks query and
    ''' SQL edits.
    ''' </summary>
    Private Sub set_pivot()
        On Error Resume Next

        qinfo = New query_info
        qinfo.ReadOnly_Renamed = True
        qinfo.sql = ""

        pivot_display = True
        set_info()
        set_buttons()
        set_checked()
        dbadata_elap = "0.00"
        menpiv.Enabled = False

        ' These are disabled after set_buttons, which would otherwise re-enable linking whenever a
        ' connection exists and there is one result set.
        menfilt.Enabled = False
        menlinkb.Enabled = False
        menudr.Enabled = False
        mencalc.Enabled = False

        butt_setenabled(ts, "link", False)
        butt_setenabled(ts, "pivot", False)
    End Sub
    ''' <summary>
    ''' For each key name from 1 to ind_num, finds the grid column whose Title matches without
    ''' regard to case and stores it in key_column. The first key not found shows a message and
    ''' returns False, leaving earlier matches stored. When ind_num is 0, it returns True.
    ''' </summary>
    Private Function check_pk_cols() As Boolean
        Dim col As Xceed.Grid.Column
        Dim ctree As Short
        For ctree = 1 To ind_num
            For Each col In xgData.Columns
                If StrComp(ind_name(ctree), col.Title, CompareMethod.Text) = 0 Then
                    key_column(ctree) = col
                    ' Jumps to the next key name once a column has matched, skipping the not-found
                    ' message.
                    GoTo next_ind
                End If
            Next col
            MsgBox("Could not find key column """ & ind_name(ctree) & """ in your table or query-results. Please specify the unique columns for your table.")
            check_pk_cols = False
            Exit Function
next_ind:
        Next ctree
        check_pk_cols = True
    End Function
    Private Sub set_pk_cols()
    End Sub
    ''' <summary>
    ''' In edit mode, key columns are fixed in place and shaded light blue; in display mode their
    ''' back colour is reset. Empty key_column slots are skipped.
    ''' </summary>
    Private Sub set_pk_cols_xg()
        Dim ctree As Short
        For ctree = 1 To ind_num
            If Not key_column(ctree) Is Nothing Then
                key_column(ctree).Fixed = upd_mode
                If upd_mode Then
                    CType(key_column(ctree), GridElement).BackColor = Color.LightBlue
                Else
                    CType(key_column(ctree), GridElement).ResetBackColor()
                End If
            End If
        Next ctree
        If upd_mode = False Then
            If xgData.CurrentCell Is Nothing Then Exit Sub
            ' On leaving edit mode, a cell still being edited is closed by LeaveEdit(True).
            If xgData.CurrentCell.IsBeingEdited Then
                xgData.CurrentCell.LeaveEdit(True)
            End If
        End If
    End Sub
    Public Sub set_qinfo()      '5/6/2009
        ' qinfo becomes Nothing when the grid's Tag holds no aqtsqlgridinfo; the set_* routines
        ' above check for that case.
        If TypeOf xgData.Tag Is aqtsqlgridinfo Then
            Dim sqlinfo As aqtsqlgridinfo
            sqlinfo = CType(xgData.Tag, aqtsqlgridinfo)
            qinfo = sqlinfo.grid_queryinfo
        Else
            qinfo = Nothing
        End If
    End Sub
    Private Sub set_style()
        On Error Resume Next

        Dim s As String

        s = "Normal"
        If is_modified_row() Then s = "upd"
    End Sub
    ''' <summary>
    ''' Resets hidden_cols to an empty collection. set_buttons then disables the unhide commands.
    ''' </summary>
    Public Sub setcols(ByVal qcols As Collection)
        On Error GoTo setcols_err

        hidden_cols = New Collection    '5/5/06

        Exit Sub
setcols_err:
    End Sub
    ''' <summary>
    ''' Like setcols, but hidden_cols is reset only when the query reports at least one column; a
    ''' query with no columns leaves it as it was.
    ''' </summary>
    Private Sub setcolsQ(ByVal q As aqtdbinterface.aqtquery)
        On Error GoTo setcolsQ_err
        Dim nitems As Short

        nitems = q.Columns.Count
        If nitems = 0 Then Exit Sub

        hidden_cols = New Collection    '5/5/06

        Exit Sub
setcolsQ_err:
        err_msg_simple("dbadata.setcols", Err.Description, "")
    End Sub
    ''' <summary>
    ''' tbd is True only when a transaction is open and has at least one update. An open transaction
    ''' with NumUpdates 0 still allows starting a transaction and keeps commit and rollback
    ''' disabled.
    ''' </summary>
    Friend Sub setmode()
        If db Is Nothing Then Exit Sub
        If db.dbobj Is Nothing Then Exit Sub  '7/15/04
        Dim tbd As Boolean
        tbd = db.dbobj.InTransaction And db.dbobj.NumUpdates > 0
        mentrans.Enabled = Not tbd
        mentransc.Enabled = tbd
        mentransr.Enabled = tbd
        If Not tbd Then
            mentranst.Visible = upd_mode
        Else
            mentranst.Visible = True
        End If
        stattran.Visible = tbd
        If tbd Then stattran.Text = TransactionModeMessage(db)
    End Sub

    ''' <summary>
    ''' Replaces the row template with a data row that uses NumberedRowSelector, so data rows built
    ''' from it show numbers in the row selector.
    ''' </summary>
    Private Sub GridNumbers()
        Dim r As New Xceed.Grid.DataRow(New NumberedRowSelector)
        xgData.DataRowTemplate = r

    End Sub

#End Region

End Class
