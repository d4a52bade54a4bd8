' Loads, saves and reapplies a data window's grid layout, and refetches the window's query without
' losing that layout. Layout text is produced by grid_save_state_net and consumed by
' grid_set_state_net. apply_layout reads that text from a file and save_layout writes it, while
' refresh_data keeps it in memory across the refetch and then reapplies it. After a layout is
' applied, both paths follow the same order: FilterRow, then ApplyGroupCalc, then totals if the
' layout had calculations, then cell highlights. get_layout_filename derives the per-query or
' per-table layout path, and the relation helpers keep the related-table combo and split panel in
' step with the shown table.
Option Strict Off
Option Explicit On


Imports System.Xml
Imports System.Resources
Imports System.IO
Imports System.Drawing.Printing
Imports System.Collections.ObjectModel
Imports Xceed.Grid
Imports Xceed.Grid.Scrolling
Imports Xceed.Grid.Editors
Imports Xceed.Utils.Math
Imports Xceed.Grid.Collections
Imports Xceed.Grid.Reporting
Imports Xceed.Chart.Core
Imports Xceed.Utils.Collections
Imports aqtdbinterface.aqtdbinterface
Imports Syncfusion.XlsIO
Imports Xceed.Grid.LabelProviders
Imports Syncfusion.Windows

Partial Friend Class dbadata
    Inherits System.Windows.Forms.Form

    Public WithEvents optfind2 As System.Windows.Forms.RadioButton
    Public WithEvents optfind1 As System.Windows.Forms.RadioButton
    Public WithEvents optfind0 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Reads a layout file and applies it to the grid. When setvis is set, the grid is hidden while
    ''' it is formatted and shown again at L0.
    ''' </summary>
    Public Sub apply_layout(ByRef fname As String, Optional ByRef msg_if_file_not_exist As Boolean = False, Optional ByRef V8 As Boolean = False, _
                            Optional ByVal setvis As Boolean = False, Optional ByVal do_not_chg_layoutfile As Boolean = False)

        Dim buff As String
        Dim show_find As Boolean

        On Error GoTo err_handler

        ' In a single-line If, both colon-separated statements belong to the Then part. The name
        ' is recorded before the read, so a missing or empty file still becomes the current
        ' layout_file.
        If Not do_not_chg_layoutfile Then layout_file = fname : layout_fileV8 = ""
        buff = read_file(fname, 0, False, True, False, True, True, "")
        If buff = "" Then
            If msg_if_file_not_exist Then MsgBox("File " & fname & " does not exist or is empty")
            Exit Sub
        End If

        On Error GoTo err_handler

        ' groupcals, got_calcs and m_showGridFilter are reset so that, after grid_set_state_net
        ' fills them, they reflect only this file's layout.
        groupcals = New Collection
        Dim got_calcs As Boolean = False
        m_showGridFilter = False
        If setvis Then xgData.Visible = False
        lblmsg.Text = "Formatting data - please wait"

        ' The argument after V8 sits in the same position as reapply_colwidths_on_refresh in
        ' refresh_data's call. Here it is always True.
        grid_set_state_net(xgData, buff, GroupByRow1, groupcals, groupcalsText, groupcalsTxtRow, got_calcs, m_showGridFilter, stylesheet, False, grid_varh, db, V8, True, groupcalsShowWhenCollapsed, cellhighlights, cellhighlight_onlyshow)

        ' These run only after the layout state is in place, in the same order refresh_data uses
        ' after its own reapply.
        FilterRow()
        ApplyGroupCalc()

        If got_calcs Then
            show_totals(True, True)
        End If


        If cellhighlights IsNot Nothing Then
            GridHighlightCells(xgData, cellhighlights, cellhighlight_onlyshow)
        End If

        ' Pending window messages are processed before the checked states and expand buttons are
        ' set from the newly formatted grid.
        System.Windows.Forms.Application.DoEvents()
        set_checked()
        show_expand_buttons()

        ' refresh_data reads this flag: while it is False, the expand buttons may be shown after a
        ' fetch.
        have_applied_layout = True

        If show_find Then
            If datasearch_style = 0 Then
                findit(1, 1, False, False, True)
            Else
                findit2(1, 1, datasearch_style)
            End If
            set_find_buttons()
        End If

L0:
        If setvis Then xgData.Visible = True
        Exit Sub
' Resume Next continues with the statement after the failing one. A failed step reports its
' message, but the remaining formatting still runs and setvis can still make the grid visible
' again.
err_handler:
        Call err_msg_simple("apply_layout", Err().Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Sums column colno over visible data rows only, so rows hidden by filtering are skipped. Null
    ''' or blank cells are ignored. The first non-numeric value returns the label at once and
    ''' discards the partial sum. Example: "3", blank, "4.5" gives "7.5". "3", "abc" gives "" (or
    ''' "(total)" for column 1). With no numeric values at all the label is returned.
    ''' </summary>
    Private Function calc_col_tot(ByRef colno As Short) As String
        Dim tot As Double
        Dim row As Xceed.Grid.DataRow

        Dim ret As String
        Dim sval As String

        tot = 0
        If colno = 1 Then
            ret = "(total)"
        Else
            ret = ""
        End If
        Dim got_val As Boolean = False
        For Each row In xgData.DataRows
            If row.Visible Then
                If row.Cells(colno).Value IsNot Nothing Then
                    sval = row.Cells(colno).Value.ToString()
                    If Not isnullstring(sval) Then
                        If IsNumeric(sval) Then
                            ' CDbl reads the value with the same separators IsNumeric accepted,
                            ' so "2,5" adds 2.5 where "," is the decimal point.
                            tot = tot + CDbl(sval)
                            got_val = True
                        Else
                            Return ret
                        End If
                    End If
                End If
            End If
        Next

        If got_val Then
            ' The String conversion uses the current culture, so 7.5 may come back as "7,5".
            ret = CType(tot, String)

        End If
        calc_col_tot = ret
    End Function

    ''' <summary>
    ''' Builds the layout path as dir\layout_&lt;query or table&gt;_v9.txt and sets v8layoutfile to
    ''' the same path without "_v9". Example: first table "Sales Data.Orders" gives the name
    ''' layout_sales_data_orders. With no query and no table, default_layout is set and both results
    ''' stay "".
    ''' </summary>
    Private Function get_layout_filename(ByVal fname As String, ByRef default_layout As Boolean, ByRef v8layoutfile As String) As String
        'v8layoutfile - use this layoutfile if doesn't exists (earlier V8 version)
        Dim s As String
        Dim lname As String
        Dim tablename As String
        Dim i As Short
        Dim ltext As String

        get_layout_filename = ""
        v8layoutfile = ""

        Try
            s = ""
            lname = ""
            i = 0
            ltext = "layout"

            default_layout = False
            If Not qinfo Is Nothing Then
                tablename = qinfo.tab1
            Else
                tablename = ""
            End If
            s = opt.LayoutDirectory.value
            ' A LayoutDirectory equal to querydir counts as unset. The directory then falls back
            ' to the query's own folder for saved queries, or to querydir for tables.
            If s = opt.querydir.value Then s = ""
            If queryname <> "" Then
                If s = "" Then s = file_dir(queryname)
                ' With i at 0, Mid starts at the first character and keeps the whole name.
                lname = ltext & "_" & Mid(file_name(file_fname(queryname)), i + 1)
            ElseIf tablename <> "" Then
                If s = "" Then s = opt.querydir.value
                lname = LCase(Replace(qinfo.tab1, " ", "_"))
                lname = (ltext & "_" & Replace(lname, ".", "_"))
            Else   ' no tables
                If s = "" Then s = opt.querydir.value
                lname = ltext
                default_layout = True
                ' Leaving here skips the assignments below, so the caller gets "" together with
                ' default_layout True.
                GoTo L0
            End If
            If fname <> "" Then
                ' A name containing a backslash is taken as a complete path and returned
                ' unchanged, with no v8 fallback. A bare name replaces only the name part.
                If InStr(fname, "\") > 0 Then      'see if it's got a path
                    get_layout_filename = fname
                    GoTo L0
                Else
                    lname = fname
                End If
            End If


            ' The directory is normalised before the separator is added, so a trailing backslash
            ' in the option gives no doubled separator.
            s = remove_last_char(s, "\")
            get_layout_filename = s & "\" & lname & "_v9.txt"
            v8layoutfile = s & "\" & lname & ".txt"

        Catch ex As Exception
            ' Errors are only logged; the function returns whatever was assigned before the
            ' failure, normally "".
            Call err_msg_debug("get_layout_filename", ex.Message, "")
        End Try
L0:
    End Function

    ''' <summary>
    ''' Gives the query's directory when a query name is set, otherwise the first table name,
    ''' otherwise "".
    ''' </summary>
    Public Function GetTableNamexx() As String
        If queryname <> "" Then
            GetTableNamexx = file_dir(queryname)
        ElseIf qinfo.tab1 <> "" Then
            GetTableNamexx = qinfo.tab1
        Else
            GetTableNamexx = ""
        End If
    End Function

    ''' <summary>
    ''' Lists only joins with at least one join column. The item whose rel_tabname equals Tname is
    ''' reselected; otherwise the first item is selected. An empty list is left with no selection.
    ''' </summary>
    Private Sub load_cmbrel(ByRef Tname As String)
        Dim jtab As QTabJoin
        Dim selndx As Short = 0

        cmbrel.Items.Clear()
        For Each jtab In tab.TabJoins
            If jtab.JoinCols.Count > 0 Then
                cmbrel.Items.Add(jtab)
                If Tname = jtab.rel_tabname Then
                    selndx = cmbrel.Items.Count - 1
                End If
            End If
        Next
        If cmbrel.Items.Count > 0 Then cmbrel.SelectedIndex = selndx

    End Sub

    ''' <summary>
    ''' The combo text is captured before the joins are rebuilt, so load_cmbrel can reselect the
    ''' same related table when it is still present.
    ''' </summary>
    Private Sub redo_udrs()
        Dim Tname As String

        If tab Is Nothing Then Exit Sub
        Tname = cmbrel.Text
        tab.GetAllJoinsForTable()
        load_cmbrel(Tname)
    End Sub

    Private Sub unused_save_grid_info(ByRef numcols As Short, ByVal haslobfiles As Boolean)
    End Sub


    Private Sub do_selection_msg()
        Dim msg As String
        Dim show_msg As Boolean

        msg = "Selection: "

        If show_msg Then ToolStripStatusLabel1.Text = msg

    End Sub


    ''' <summary>
    ''' Refetches the query and restores the grid's layout, edit mode and display settings
    ''' afterwards. index 1 returns right after the fetch without reapplying formatting, and a
    ''' filter is passed to the fetch only when index is 0.
    ''' </summary>
    Private Sub refresh_data(ByRef index As Short, ByRef save_in_history As Boolean, Optional apply_filter As Boolean = True, Optional UseSQLWithParms As Boolean = False, Optional RunningWithChangedParms As Boolean = False)

        Dim sqlt As String
        Dim fetch_ok As Boolean
        Dim nrows As Integer
        Dim old_tot_vis As Boolean
        Dim ret As String
        Dim got_calcs As Boolean
        Dim i As Integer
        Dim tmask As String
        Dim tstartcell As Short
        Dim datexstartrow As Short
        Dim datexstartcol As Short
        Dim datexconvert As Short
        Dim title As String
        Dim s As String
        Dim sql_parms_text As String
        Dim parm As aqtdbinterface.aqtparminfo
        Dim old_scrolling As Boolean
        Dim old_html As Boolean
        Dim l_refreshing As Boolean
        Dim do_filter As Boolean

        Dim old_font As System.Drawing.Font
        Dim new_font As System.Drawing.Font = Nothing
        Dim tmprow As Xceed.Grid.TextRow
        Dim gstyle As String

        Dim groupcals_str As String
        Dim sbutt_tooltip As String

        Const fname As String = "dbadata>refresh_data"

        On Error GoTo err_handler

        sqlt = ""
        fetch_ok = False
        ret = ""
        i = 0
        tmask = ""
        title = ""
        s = ""
        sql_parms_text = ""
        datexstartrow = 0
        datexstartcol = 0
        datexconvert = 0

        gstyle = ""
        groupcals_str = ""
        sbutt_tooltip = ""


        If Not check_dbs_active() Then Exit Sub

        ' The refetch replaces the grid rows, so unapplied new rows would be lost.
        If has_pending_changes Then
            MsgBox("Cannot Refresh data while you have new rows pending. Apply or Remove these (see Edit Data)")
            Exit Sub
        End If

        xgData.SelectedRows.Clear()
        gridsel.ClearSelection()

        ' fetching_data and dbadata_refresh are cleared again on every exit after this point: the
        ' index 1 return, the normal end and the error handler.
        fetching_data = True
        l_refreshing = True
        dbadata_refresh = True

        ' Captured so they can be restored after do_sql_new, which reformats the grid.
        old_scrolling = xgData.RowSelectorPane.Visible
        old_html = GroupByRow1.Visible

        ' Both the grid font and the text row font are captured and put back separately near the
        ' end.
        old_font = xgData.Font
        tmprow = grid_get_textrow(xgData)
        If tmprow IsNot Nothing Then new_font = tmprow.Font

        ' The form's own stylesheet wins; otherwise the per-database option is used, and gstyle
        ' stays "" when neither is set.
        If stylesheet = "" Then
            ret = opt.stylesheet_name(db)
            If ret <> "" Then gstyle = ret
        Else
            gstyle = stylesheet
        End If

        ' Snapshot of the current layout in the same text format save_layout writes. It is
        ' reapplied after the fetch, so grouping, calculations and highlights survive the refresh.
        groupcals_str = grid_save_state_net(xgData, groupcals, groupcalsTxtRow, groupcalsText, gstyle, old_html, old_scrolling, grid_varh, groupcalsShowWhenCollapsed, cellhighlights, cellhighlight_onlyshow)

        do_filter = hasfilter And apply_filter

        Dim sql_orig As String

        'save off things
        Dim sav_updmode As Boolean
        Dim sav_indnum As Short
        Dim sav_dataloced As Boolean
        Dim sav_showrelated As Boolean
        Dim sav_sbutt As String

        ' Edit mode, index number, lock state, related-panel flag and button caption are saved
        ' here and put back after the fetch.
        sav_updmode = upd_mode
        sav_indnum = ind_num
        sav_dataloced = dbadata_locked
        sav_showrelated = show_related
        sav_sbutt = sbutt.Text
        ' Parameter values are copied 1-based, matching the queryparms collection index.
        If num_parms > 0 Then
            For i = 1 To num_parms
                parm = queryparms.Item(i)
                sql_parms_value(i) = parm.parmvalue
            Next
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        datacolno = 0

        ToolStripStatusLabel1.Text = "Fetching data - please wait"
        If dbug Then mod_trace("dbadata>refresh_data", "---------->", "", "", "", "", "", "", "")

        SQLHistory.runfrom = "Search Table"
        ' The request is marked as a refresh with no parameters dialog, and each completed path
        ' sets the grid visible explicitly.
        Dim bargs As New AQTQueryReq
        bargs.qc = qinfo.qc
        bargs.BuildParmsPanel = qinfo.BuildParmsPanel
        bargs.DoingRefresh = True
        bargs.show_parms_dialog = False
        bargs.run_setparms = False
        bargs.KeepInvisible = True
        bargs.button_id = button_id

        If index = 0 And do_filter Then
            bargs.DoRowFilter = True
            bargs.datasearch_style = datasearch_style
            bargs.datasearch_string = datasearch_string
            bargs.datasearch2_string = datasearch2_string
        End If

        bargs.queryname = queryname
        bargs.querytime = querytime
        sql_orig = qinfo.sql_original

        ' Go in the parameters panel runs the SQL kept in panelparms.Tag with the panel's values put in.
        do_sql_new(db, If(UseSQLWithParms, parms_replace(CStr(panelparms.Tag), qinfo.qc.queryparms), qinfo.sql), "dbadata>GeMoreRows", opt.maxrows(db), opt.maxcol(db), Nothing, "S", fetch_ok, sqlt, nrows, False, ToolStripStatusLabel1, Nothing, Nothing, True, False, False, False, True, dbadata_dbasql, Me, False, False, 1, False, 1, save_in_history, False, False, False, True, False, True, False, Nothing, False, False, Nothing, Nothing, queryparms, abortbutton, pausebutton, bargs, "", Nothing, True)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        ' restore it after difference because of refresh
        qinfo.sql_original = sql_orig
        ' On failure, the status bar shows the message the fetch returned in sqlt.
        If Not fetch_ok Then ToolStripStatusLabel1.Text = sqlt
        If session_autosave And Not datasess Is Nothing Then SessionSaveGrid(True, datasess, True)

        s = ToolStripStatusLabel1.Text
        Dim show_parms As Boolean = True
        ' When rerun with changed parameters and the window caption already shows them, the saved
        ' caption is not restored, and the caption set during the fetch stays.
        If RunningWithChangedParms And qinfo.qc IsNot Nothing Then
            show_parms = Not qinfo.qc.WindowCaptionHasParms()
        End If

        If show_parms Then sbutt.Text = sav_sbutt

        show_related = sav_showrelated
        set_rel_buttons()
        set_buttons()
        basemsg = ToolStripStatusLabel1.Text

        'Font size changes in do_sql so need to restore other properties
        GroupByRow1.Visible = old_html
        xgData.RowSelectorPane.Visible = old_scrolling

        upd_mode = sav_updmode
        ind_num = sav_indnum
        dbadata_locked = sav_dataloced

        ' Edit mode survives only when the new result has rows and columns and check_pk_cols
        ' passes. The current cell is moved to the first cell before that check.
        If upd_mode Then

            If xgData.DataRows.Count = 0 Or xgData.Columns.Count = 0 Then
                upd_mode = False
            Else
                xgData.CurrentCell = xgData.DataRows(0).Cells(0)
                If Not check_pk_cols() Then
                    upd_mode = False
                End If

                set_edit_mode_xg()

                set_buttons()

                set_pk_cols_xg()
            End If
        End If

        ' This path skips the layout reapply, filter row, totals and highlights; it only restarts
        ' selection and shows the grid.
        If index = 1 Then
            gridsel.StartSel()
            xgData.Visible = True
            fetching_data = False
            dbadata_refresh = False
            Exit Sub
        End If

        If Not have_applied_layout Then
            If Len(sql_parms_text) > 10 Then
                show_expand_buttons()
            End If
        End If

        If do_filter Then
            set_find_buttons()
            hasfilter = True
        End If

        ToolStripStatusLabel1.Text = "Reapplying grid formatting..."

        ' Reapplies the snapshot with l_refreshing set. The column-width flag is then forced True,
        ' so every later refresh reapplies widths.
        grid_set_state_net(xgData, groupcals_str, GroupByRow1, groupcals, groupcalsText, groupcalsTxtRow, got_calcs, m_showGridFilter, gstyle, l_refreshing, grid_varh, db, False, reapply_colwidths_on_refresh, groupcalsShowWhenCollapsed, cellhighlights, cellhighlight_onlyshow)


        Dim col As Xceed.Grid.Column
        ' Fixed columns are recolored after the reapply so the option's fixed-column color is what
        ' shows.
        For Each col In xgData.Columns
            If col.Fixed Then col.BackColor = opt.grid_fixedcols_back.value
        Next

        reapply_colwidths_on_refresh = True

        ' The chosen style is kept in stylesheet, so a per-database default picked up now is
        ' reused by later refreshes and saves.
        If gstyle <> "" Then
            stylesheet = gstyle
        Else
            stylesheet = ""
        End If

        ToolStripStatusLabel1.Text = "Setting Filter Row..."

        FilterRow()
        ApplyGroupCalc()

        If got_calcs Then
            ToolStripStatusLabel1.Text = "Calculating Totals..."
            show_totals(True, True)
        End If

        ' The old font is put back only when there are rows to apply it to.
        If xgData.DataRows.Count > 0 Then
            set_font_xg(xgData, old_font)
        End If

        tmprow = grid_get_textrow(xgData)
        If tmprow IsNot Nothing And new_font IsNot Nothing Then
            tmprow.Font = new_font
        End If

        xgData.RowSelectorPane.Visible = old_scrolling
        GroupByRow1.Visible = old_html

        If xgData.DataRows.Count > 0 Then
            If xgData.DataRows(0).Visible Then xgData.CurrentRow = xgData.DataRows(0)
        End If

        If upd_mode Then
            set_pk_cols_xg()
        End If

        gridsel.StartSel()
        doresize()

        If cellhighlights IsNot Nothing Then
            GridHighlightCells(xgData, cellhighlights, cellhighlight_onlyshow)
        End If

        ' A nonzero font_change_amount raises row heights by three times that amount, for example
        ' 2 adds 6.
        If font_change_amount Then
            grid_increase_rowheights(xgData, font_change_amount * 3)
        End If

        xgData.Visible = True
        set_checked()

        fetching_data = False
        l_refreshing = False
        dbadata_refresh = False
        ' Progress messages are replaced by the status text captured right after the fetch.
        ToolStripStatusLabel1.Text = s

        ' The row-change handler is called directly with empty arguments, so views that depend on
        ' the current row update for the first row.
        If xgData.DataRows.Count > 0 Then
            Call xgData_CurrentRowChanged(Nothing, Nothing)
        End If

        Exit Sub
' No Resume here, so the refresh stops at the error. Only visibility, the two flags and the cursor
' are restored.
err_handler:
        xgData.Visible = True
        fetching_data = False
        dbadata_refresh = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Call err_msg_simple(fname, Err().Description, "")
    End Sub

    ''' <summary>
    ''' Saves the current grid state, including the live visibility of the group-by row and the row
    ''' selector pane. save_file returns "" on success.
    ''' </summary>
    Public Sub save_layout(ByRef fname As String, Optional set_layout_file As Boolean = True)
        Dim buff As String

        buff = grid_save_state_net(xgData, groupcals, groupcalsTxtRow, groupcalsText, stylesheet, GroupByRow1.Visible, xgData.RowSelectorPane.Visible, grid_varh, groupcalsShowWhenCollapsed, cellhighlights, cellhighlight_onlyshow)

        Dim f As String
        f = save_file(fname, buff, False, True, False, False, False, False)

        If f = "" Then
            If set_layout_file Then layout_file = fname : layout_fileV8 = ""
            ' The layout button is hidden after a successful save.
            butt_setvis(ts, "layout", False)    'not necssarily setting the layout namee
        Else
            MsgBox("Error while writing to file " & fname & vbCrLf & Err().Description)
        End If

    End Sub

    Private Sub set_layout_visible(ByRef show_layout As Boolean)
        menlaya.Enabled = show_layout
        butt_setvis(ts, "layout", show_layout)
    End Sub

    ''' <summary>
    ''' The related panel collapses when related data is hidden. comrel is updated only while the
    ''' panel is shown, enabled when the related grid has rows.
    ''' </summary>
    Private Sub set_rel_buttons()
        sc.Panel2Collapsed = Not show_related
        menlinkb.Checked = show_related
        butt_setchecked(ts, "link", show_related)
        If show_related Then comrel.Enabled = xgRel.DataRows.Count > 0
    End Sub

    ''' <summary>
    ''' Keeps both menu items and the toolbar button in step with the totals display, and flags the
    ''' grid style as changed.
    ''' </summary>
    Private Sub show_totals(ByRef showtot As Boolean, ByRef showtotrow As Boolean)

        On Error GoTo err_handler

        mentot.Checked = showtot
        mentotals.Checked = showtot
        butt_setchecked(ts, "totals", showtot)
        grid_show_totals(xgData, showtot, True)
        grid_style_changed = True

        Exit Sub
err_handler:
        Call err_msg_simple("show_totals", Err().Description, "")
    End Sub

    ''' <summary>
    ''' Fills the first fixed footer row, when it is a visible value row, with column sums. Column 0
    ''' is labelled "Totals" only if it is still empty.
    ''' </summary>
    Private Sub unused_CalcColumnTotals()
        Dim col As Xceed.Grid.Column
        Dim keycol As Short
        Dim row As Xceed.Grid.ValueRow
        Dim cell As Xceed.Grid.ValueCell

        If xgData.FixedFooterRows.Count = 0 Then Exit Sub
        If Not xgData.FixedFooterRows(0).Visible Then Exit Sub
        row = Nothing
        If TypeOf xgData.FixedFooterRows(0) Is Xceed.Grid.ValueRow Then
            row = xgData.FixedFooterRows(0)
            For Each col In xgData.Columns
                ' The type is matched by its full name, so only Decimal columns get a sum.
                If col.DataType.ToString() = "System.Decimal" Then                    'Keep and display only the value text
                    keycol = col.Index
                    cell = row.Cells(keycol)
                    cell.Value = ColumnSum(keycol)

                    cell.NullText = xgData.Columns(keycol).NullText
                End If
            Next
        End If

        If Not row Is Nothing Then
            If row.Cells(0).Value Is Nothing Then
                row.Cells(0).Value = "Totals"
            End If
        End If

    End Sub


End Class
