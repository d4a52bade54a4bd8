' Loads the rows of the current query result (aqtq) into the xgData grid and handles the
' related-table controls of this data window. get_data fetches rows one at a time, fills the grid,
' reports progress, and then finishes through a shared display block that calls grid_after_load to
' rewire event handlers and apply any saved layout. setup_grid_cols gets xgData's columns ready
' from the query's column definitions. It should run before get_data fills the grid. The
' relationship handlers pass a chosen QTabJoin through cmbrel to show_related_table, or copy the
' xgRel grid into a linked data window.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports aqtdbinterface  'for MySQL tabledefs

Partial Friend Class dbadata
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Header row of xgData. grid_after_load attaches mouse enter, leave and down handlers to each
    ''' of its cells.
    ''' </summary>
    Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    ''' <summary>
    ''' Grid of related rows. Its Tag holds the aqtsqlgridinfo that comrel_Click reads to rebuild
    ''' the query in another window.
    ''' </summary>
    Private WithEvents xgRel As Xceed.Grid.GridControl
    ''' <summary>
    ''' Insertion row. grid_after_load gives each of its cells a LeavingEdit handler.
    ''' </summary>
    Private WithEvents InsertionRow1 As Xceed.Grid.InsertionRow
    ''' <summary>
    ''' Main result grid that get_data fills and ColumnSum reads.
    ''' </summary>
    Private WithEvents xgData As Xceed.Grid.GridControl

    ''' <summary>
    ''' get sum of items in column
    ''' </summary>
    ''' <param name="colno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ColumnSum(ByVal colno As Short) As Double
        ' Running total. A grid with no visible rows gives 0.
        Dim dblData As Double
        Dim strVal As String
        Dim r As DataRow
        dblData = 0

        'for each visible row in col
        For Each r In xgData.DataRows
            ' Rows hidden by filtering or grouping are left out of the sum. colno is a zero-based
            ' cell index.
            If r.Visible Then
                strVal = CStr(CType(r, CellRow).Cells(colno).Value)
                ' Cells that don't parse as numbers, such as text or empty values, are skipped and
                ' don't raise an error. For example, visible cells "3", "abc" and "4.5" sum to
                ' 7.5.
                If IsNumeric(strVal) Then
                    'Column is numeric; get the value
                    dblData = dblData + CDbl(strVal)
                End If
            End If
        Next r
        Return dblData
    End Function

    ''' <summary>
    ''' Fetches at most maxrows rows from aqtq into xgData, replacing or appending to the existing
    ''' rows, and returns a status message. The message is also written to sb2 when it is given.
    ''' Normal completion, runtime errors and user aborts all end at Display_it, so the grid becomes
    ''' visible, the cursor is reset and grid_after_load runs in each of those cases.
    ''' </summary>
    Private Function get_data(ByVal append_mode As Boolean, ByVal maxrows As Integer, ByVal sb2 As ToolStripStatusLabel) As String
        On Error GoTo err_renamed
        Dim msg As String
        Dim elap As String 'elapsed time
        Dim retrieved As Integer
        Dim total_retrieved As Integer
        Dim errmsg As String
        Dim i As Short
        Dim modname_Renamed As String
        Dim ncols As Integer
        Dim dt_convert As Boolean
        Dim t1time, t2time, ttime As System.TimeSpan
		Dim telapsed, tfetch, tgrid, tdisplay, tdoevents, tsize As Single 'coverage stats
        Dim grid_size As Boolean 'TRUE if Table has been sized explicitly, otherwise false
        Dim nrows As Integer 'number of rows returned
        Dim mycolnum, mycolnumto As Integer
        Dim colnum As Short
        Dim colval As String
        Dim rtnval As Short
        Dim rowcarray() As String
        Dim audit_results As String
        Dim colinfo As aqtdbinterface.aqtcolinfo 'used to access definition of columns
        Dim colinfo2() As String 'used to carry information about each column for grid_setval, and grid_coltype functions
        Dim null_display As String 'what to display when a NULL value is returned from the database
        Dim mylogbool As Boolean

        ' Text shown in place of database NULLs. It is applied through each cell's NullText.
        null_display = opt.null_display(db)
        errmsg = ""
        modname_Renamed = "dbadata.get_data"

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        get_data = ""
        If dbug Then
            t1time = DateAndTime.Now.TimeOfDay
        End If
        If dbug Then mod_trace(modname_Renamed & "Start", "", "", "", "", "", "", "", "")
        Me.more_rows = False

        ' Number of rows aqtq had fetched before this call. When it is zero, this is the first
        ' batch and the message counts the rows displayed. Otherwise the message gives the fetch
        ' range, for example 500 earlier plus 500 now gives "Rows 501 to 1000 retrieved".
        nrows = aqtq.GetNumFetches()
        audit_results = ""
        telapsed = 0
		tfetch = 0
		tgrid = 0
		tdisplay = 0
		tdoevents = 0
        tsize = 0
        grid_size = False

        ' A failure to activate the window is ignored so that loading still goes ahead.
        On Error Resume Next 'disable error handling

        Me.Activate()
        On Error GoTo err_renamed 'enable error handling
        Me.doresize()
        Me.lblmsg.Text = sb2.Text
        Me.ToolStripStatusLabel1.Text = Me.lblmsg.Text
        ' The grid stays hidden while rows are added and is shown again after the loop or at
        ' Display_it.
        xgData.Visible = False
        xgData.BorderStyle = BorderStyle.None

        ' Flag raised for the length of the fetch. It is cleared again at Display_it or on the
        ' zero-column exit.
        fetching_data = True
        'Display results
        'Add the new records
        If append_mode Then
            total_retrieved = 0
        Else
            ' A fresh load discards earlier rows. Append mode keeps them and adds after them.
            xgData.DataRows.Clear()
        End If
        System.Windows.Forms.Application.DoEvents()
        abort = False

        ' A count of -1 means no result set, so the fetch is skipped and only the display step
        ' runs. Zero columns leave early without a status update or grid_after_load.
        ncols = aqtq.Columns.Count
        If ncols = -1 Then
            'No select or update executed
            GoTo Display_it
        End If
        mycolnum = 0
        If ncols = 0 Then
            xgData.Visible = True
            fetching_data = False
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Function
        End If
        ' Indices 1 to ncols are used. FetchOne fills them with the column values of each row.
        ReDim rowcarray(ncols)

        ' Adds string columns named Column1, Column2 and so on until the grid has at least ncols
        ' columns. Surplus columns from an earlier wider result are kept. Tag holds the 1-based
        ' column number.
        If ncols > xgData.Columns.Count Then
            For colnum = xgData.Columns.Count + 1 To ncols
                Dim colname As String = "Column" & CStr(colnum)
                Dim ColObj As New Column(colname, GetType(String))
                xgData.Columns.Add(ColObj)
                With ColObj
                    .Tag = colnum
                    .WordWrap = True
                End With
                AddHandler ColObj.SortDirectionChanged, New EventHandler(AddressOf ResetSelection)
                AddHandler ColObj.VisibleIndexChanged, New EventHandler(AddressOf ColVisibleIndexChanged)
            Next
        End If

        If append_mode Then
            ' In append mode the row counter starts from the rows already shown, so progress, the
            ' 100-row resize and the abort message all count the whole grid.
            mycolnum = xgData.DataRows.Count
            If opt.mult_blank.value Then
                'Add blank line before appended data
                If xgData.DataRows.Count > 0 Then
                    With xgData.DataRows.AddNew()
                        For i = 1 To ncols
                            .Cells(i - 1).Value = ""
                        Next
                        .EndEdit()
                    End With
                End If
                mycolnum = mycolnum + 1
            End If
        End If

        '-------------------------set up the column types---------------
        ReDim colinfo2(ncols)
        ' Fills colinfo2 with a type code per grid column. The code "s" marks string columns,
        ' which skip the conversion below.
        grid_coltype_info(xgData, colinfo2)
        ' When auditing is on, the comma-joined column names go to the audit as a header line.
        If opt.audit_results(db) Then
            For i = 1 To ncols
                colinfo = aqtq.Columns(i)
                If i = 1 Then
                    audit_results = colinfo.colname
                Else
                    audit_results = audit_results & "," & colinfo.colname
                End If
            Next i
            do_audit_results(db, audit_results)
        End If

        ' Starting count saved so that mycolnum - mycolnumto gives the rows added by this call.
        mycolnumto = mycolnum
        retrieved = 0

        If dbug Then t2time = DateAndTime.Now.TimeOfDay 'start

        'for each row to insert
        mylogbool = opt.showlen(db)

        ' First fetch, made before the loop. A return of 0 means a row was placed in rowcarray,
        ' and any other value ends the loop.
        rtnval = aqtq.FetchOne(rowcarray, opt.maxcol(db), False, mylogbool, False, True, False, dt_convert, True, "", "", opt.ebcdic.value, False, False)

        Do While rtnval = 0 And retrieved < maxrows
            If dbug Then
                tfetch = tfetch + DateAndTime.Now.TimeOfDay.Subtract(t2time).TotalSeconds
                t2time = DateAndTime.Now.TimeOfDay
                ttime = t2time
            End If
            mycolnum = mycolnum + 1
            retrieved = retrieved + 1
            If opt.audit_results(db) Then
                audit_results = ""
            End If

            Dim currow As DataRow = xgData.DataRows.AddNew()

            For i = 1 To ncols
                colval = rowcarray(i)
                ' Cleanup is applied to colval only. The null test below checks the raw rowcarray
                ' value, so NULLs still show null_display.
                If opt.replace_hex00(db) Or opt.replace_nonprintable.value Then colval = replace_hex00(colval) 'replace invalid 00 characters with blanks
                If dt_convert Then colval = RTrim(colval) 'assume string result from db2 functions
                If rowcarray(i) Is Nothing Then
                    currow.Cells(i - 1).NullText = null_display
                    currow.Cells(i - 1).Value = Nothing
                Else
                    'Special display for string columns for performance reasons
                    If colinfo2(i) = "s" Then
                        currow.Cells(i - 1).Value = colval
                    Else
                        grid_set_cell_value(currow.Cells(i - 1), colval, colinfo2(i))
                    End If
                End If

                ' Only rows whose grid number is below audit_rows are audited. In append mode that
                ' number includes earlier rows.
                If opt.audit_results(db) And mycolnum < opt.audit_rows(db) Then
                    audit_results = audit_results & colval & IIf(i < ncols, ",", "")
                End If
            Next i

            ' Commits the new row to the grid.
            CType(currow, CellRow).EndEdit()

            If dbug Then
                tgrid = tgrid + DateAndTime.Now.TimeOfDay.Subtract(t2time).TotalSeconds
            End If

            'Update the status bar every 1000 times
            If mycolnum Mod 1000 = 0 Then
                If dbug Then t2time = DateAndTime.Now.TimeOfDay
                Database.fetch_message(ToolStripStatusLabel1, mycolnum, False)
                If sb2 IsNot Nothing Then Database.fetch_message(sb2, mycolnum, False)
                System.Windows.Forms.Application.DoEvents()
                If dbug Then tdoevents = tdoevents + DateAndTime.Now.TimeOfDay.Subtract(t2time).TotalSeconds
            End If

            ' Column widths are sized once when the grid reaches row 100. grid_size then makes the
            ' final step call GridSetColWidthH instead of a full resize.
            If mycolnum = 100 Then
                'Resize cols after 100 rows. Subsequent resizes are handled by window resize
                grid_size = True
                GridSetColWidth(xgData, opt.maxwidth(db), False, -1, False, Nothing)
            End If

            ' On abort the current row stays in the grid and no further fetch is made.
            If abort Then GoTo Aborted

            If opt.audit_results(db) And mycolnum < opt.audit_rows(db) Then
                do_audit_results(db, audit_results)
            End If
            ' Leaving here avoids one more FetchOne call, which would consume a row that would
            ' never be displayed.
            If retrieved = maxrows Then
                Exit Do
            End If
            If abort Then GoTo Aborted 'aborted

            If dbug Then tdisplay = tdisplay + DateAndTime.Now.TimeOfDay.Subtract(ttime).TotalSeconds
            If dbug Then t2time = DateAndTime.Now.TimeOfDay 'stop
            rtnval = aqtq.FetchOne(rowcarray, opt.maxcol(db), False, mylogbool, False, True, False, dt_convert, True, "", "", opt.ebcdic.value, False, False)
        Loop  'rtnval = 0 and retrieved < maxrows

        xgData.Visible = True

        If dbug Then mod_trace(modname_Renamed & " end fetch " & errmsg, "", "", "", "", "", "", "", "")
        If Len(errmsg) > 0 Then
            GoTo Display_text
        End If

        ' Reaching maxrows sets more_rows even if the source had exactly maxrows rows left. With
        ' 50 of 50 on a first load, the message becomes "First ... displayed".
        If retrieved = maxrows Then more_rows = True
        If nrows = 0 Then
            get_data = format_word("row", mycolnum - mycolnumto, False) & " displayed"
            If more_rows And mycolnum <> mycolnumto Then
                get_data = "First " & get_data
            End If
        Else
            If retrieved = 0 Then
                get_data = "No more rows retrieved"
            Else
                get_data = "Rows " & CStr(nrows + 1) & " to " & CStr(aqtq.GetNumFetches) & " retrieved"
            End If
        End If


' Shared exit used by success, errors and abort. It shows the grid, posts the message with the
' query time, and restores column styling and widths.
Display_it:

        'display result
        xgData.Visible = True
        If sb2 IsNot Nothing Then sb2.Text = get_data
        If dbug Then t2time = DateAndTime.Now.TimeOfDay 'start

        fetching_data = False

        total_retrieved = total_retrieved + retrieved

        ' Query info and search-column values are refreshed only on a fresh load. Appends keep
        ' those from the first load.
        If Not append_mode Then
            'Display the query info
            set_qinfo()

            'Display the column values for each of searchcol
            setcolsQ(aqtq)
        End If

        elap = aqtq.GetQueryTime.ToString("F2")
        msg = get_data & " (" & elap & " secs)"
        ToolStripStatusLabel1.Text = msg
        If sb2 IsNot Nothing Then sb2.Text = msg
        ' Stores the diagnostic information from aqtq for this window.
        diagrec = aqtq.GetDiagInfo()

        ' apply colors
        GridApplyStyle(xgData, "", "AQT1")
        'Resize grid columns
        If Not grid_size Then
            GridSetColWidth(xgData, opt.maxwidth(db), False, -1, False, Nothing)
        Else
            GridSetColWidthH(xgData, opt.maxwidth(db))
        End If
        If dbug Then tsize = DateAndTime.Now.TimeOfDay.Subtract(t2time).TotalSeconds
        If dbug Then telapsed = DateAndTime.Now.TimeOfDay.Subtract(t1time).TotalSeconds
        If dbug Then mod_trace(modname_Renamed, "Elapsed=" & telapsed.ToString("F2") & " Fetch=" & tfetch.ToString("F2") & " Display=" & tdisplay.ToString("F2") & " Grid write=" & tgrid.ToString("F2") & " DoEvents=" & tdoevents.ToString("F2") & " Grid Resize=" & tsize, "", "", "", "", "", "", "")
        elap = aqtq.GetQueryTime.ToString("F2")

        System.Windows.Forms.Cursor.Current = Cursors.Default
        grid_after_load(False)
        Exit Function

' Reached only from the error-message check after the loop. It falls back to the current Err
' description when errmsg is empty.
Display_text:
        If Len(errmsg) = 0 Then errmsg = Err.Description
        get_data = errmsg
        GoTo Display_it

' Target of On Error GoTo. It reports the error and still goes through Display_it, so the grid
' isn't left hidden and the wait cursor is reset.
err_renamed:
        errmsg = Err.Description
        err_msg_simple(modname_Renamed, Err.Description, "")
        get_data = "Error displaying data: " & errmsg
        GoTo Display_it

Aborted:
        ' Clears the flag so the next fetch doesn't stop at once. The row count given includes
        ' rows already in the grid before this call.
        abort = False
        get_data = "Query aborted after " & CStr(mycolnum) & " rows"
        GoTo Display_it

    End Function

    ''' <summary>
    ''' Rewires the grid's event handlers after a load and optionally applies the saved layout. Each
    ''' handler is removed before it is added, so repeated loads leave one subscription per event,
    ''' including on columns created by get_data.
    ''' </summary>
    Private Sub grid_after_load(Optional apply_layout As Boolean = False)
        Dim c As Column
        Dim cell As Cell
        Dim incell As InsertionCell
        For Each c In xgData.Columns
            RemoveHandler c.SortDirectionChanged, New EventHandler(AddressOf ResetSelection)
            RemoveHandler c.VisibleChanged, New EventHandler(AddressOf ResetSelection)
            RemoveHandler c.VisibleIndexChanged, New EventHandler(AddressOf ColVisibleIndexChanged)
            RemoveHandler c.FixedChanged, New EventHandler(AddressOf FixedChanged)
            AddHandler c.SortDirectionChanged, New EventHandler(AddressOf ResetSelection)
            AddHandler c.VisibleChanged, New EventHandler(AddressOf ResetSelection)
            AddHandler c.VisibleIndexChanged, New EventHandler(AddressOf ColVisibleIndexChanged)
            AddHandler c.FixedChanged, New EventHandler(AddressOf FixedChanged)
        Next

        For Each cell In CType(Me.ColumnManagerRow1, CellRow).Cells
            RemoveHandler cell.MouseEnter, New EventHandler(AddressOf ColumnManagerRow1_MouseEnter)
            RemoveHandler cell.MouseLeave, New EventHandler(AddressOf ColumnManagerRow1_MouseLeave)
            RemoveHandler cell.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf ColumnManagerRow1_MouseDown)
            AddHandler cell.MouseEnter, New EventHandler(AddressOf ColumnManagerRow1_MouseEnter)
            AddHandler cell.MouseLeave, New EventHandler(AddressOf ColumnManagerRow1_MouseLeave)
            AddHandler cell.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf ColumnManagerRow1_MouseDown)
        Next

        For Each incell In CType(Me.InsertionRow1, CellRow).Cells
            RemoveHandler incell.LeavingEdit, New LeavingEditEventHandler(AddressOf insertionCell_LeavingEdit)
            AddHandler incell.LeavingEdit, New LeavingEditEventHandler(AddressOf insertionCell_LeavingEdit)
        Next

        ' set_checked runs after the handlers are rewired, and any stored cell highlights from the
        ' previous result are dropped.
        set_checked()

        cellhighlights = Nothing

        ' The layout is applied only when one is loaded and the window allows it. A named query
        ' needs the query option, a table needs the table option, and the caller can force it with
        ' apply_layout.
        If show_layout Then
            'apply layout
            If layout_file <> "" And (((opt.apply_layout_to_query(db) And queryname <> "") Or opt.apply_layout_to_table(db)) Or apply_layout) Then
                'apply layout
                menlaya_Click(Nothing, Nothing)
            End If
        End If
    End Sub


    ''' <summary>
    ''' things to do before grid load
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub grid_before_load(appendmode As Boolean)
        If Not appendmode Then
        End If

    End Sub

    Private Sub setup_window()


    End Sub

    ''' <summary>
    ''' setup that don't need to be done each time the window is redone
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub setup_grid_cols()
        ' Configures xgData's columns from the query's column definitions before rows are loaded.
        Dim v As aqtdbinterface.aqtcolinfo 'used to access definition of columns
        Dim colcount As Integer 'Number of columns in the query
        Dim colinfo2 As String(,)
        Dim colnum As Short
        Dim modname As String = "setup_grid_cols"
        Dim gcol As Column
        Dim groupcol As GroupByRow
        On Error GoTo err_renamed

        If dbug Then mod_trace(modname, "", "", "", "", "", "", "", "")
        System.Windows.Forms.Application.DoEvents()

        colcount = aqtq.Columns.Count
        If colcount = 0 Then Exit Sub

        ' A 1-based table with one row per column: slot 1 is the name, slot 2 is the type and slot
        ' 3 is empty. It is passed to grid_set_coltype_all_xg.
        ReDim colinfo2(colcount, 3)
        For colnum = 1 To colcount
            v = CType(aqtq.Columns.Item(colnum), aqtdbinterface.aqtcolinfo)

            colinfo2(colnum, 1) = v.colname
            colinfo2(colnum, 2) = v.coltype
            colinfo2(colnum, 3) = ""
        Next colnum

        ' The grid is hidden and its current-cell handler detached before the grid is
        ' reconfigured.
        xgData.Visible = False
        RemoveHandler xgData.CurrentCellChanged, New EventHandler(AddressOf xgData_CurrentCellChanged)

        grid_set_options_xg(Me.db, xgData, True)


        'if there is a groupby row, temporarily get rid of it. Must preserve it because otherwise it gets destroyed
        groupcol = Nothing
        ' Finds the first visible GroupByRow and removes it while the column types are rebuilt.
        ' The grouping row is kept in groupcol so it isn't destroyed.
        For colnum = 0 To (xgData.FixedHeaderRows.Count - 1)
            If TypeOf (xgData.FixedHeaderRows(colnum)) Is GroupByRow Then
                groupcol = CType(xgData.FixedHeaderRows(colnum), GroupByRow)
                If groupcol.Visible Then
                    xgData.FixedHeaderRows(colnum).Remove()
                    Exit For
                End If
            End If
        Next

        ' Applies names and types to every grid column. The handlers below are then attached to
        ' the resulting columns.
        Call grid_set_coltype_all_xg(Me.db, xgData, aqtq.Columns, True, colcount, colinfo2, False)
        For Each gcol In xgData.Columns
            AddHandler gcol.VisibleChanged, New EventHandler(AddressOf ResetSelection)
            AddHandler gcol.VisibleIndexChanged, New EventHandler(AddressOf ColVisibleIndexChanged)
            AddHandler gcol.SortDirectionChanged, New EventHandler(AddressOf ResetSelection)
        Next

        'Restore any group by row that's defined
        If Not groupcol Is Nothing Then
            If groupcol.Visible Then
                xgData.FixedHeaderRows.Insert(0, groupcol)
            End If
        End If
        Exit Sub

' On error the message is shown and the grid stays hidden.
err_renamed:
        err_msg_simple(modname, Err.Description, "")
        Exit Sub
    End Sub

    ''' <summary>
    ''' This routine displays the tables which use the join defined in dbaudr.xgrel.currentrow
    ''' </summary>
    ''' <param name="Tname"></param>
    ''' <remarks></remarks>
    Private Sub show_udr(ByRef Tname As String)
        If db Is Nothing Then
            MsgBox("Function not available." & "There is no connection to the database")
            Exit Sub
        End If

        dbaudr.Tname = Tname
        dbaudr.db = db
        dbaudr.called_from_dbagui = False
        dbaudr.addmode = True
        dbaudr.ShowDialog()
        ' When related tables are being shown, they are rebuilt so that a join added in the dialog
        ' takes effect.
        If show_related Then
            redo_udrs()
        End If


    End Sub

    ''' <summary>
    ''' Fires on user picks and when comsel_Click sets SelectedItem from its dialog. Only QTabJoin
    ''' items are acted on, and only when a query builder exists.
    ''' </summary>
    Private Sub cmbrel_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbrel.SelectedIndexChanged
        'used to show relationships
        Dim trel As QTabJoin

        If QB Is Nothing Then Exit Sub

        If Not TypeOf Me.cmbrel.SelectedItem Is QTabJoin Then Exit Sub
        trel = CType(Me.cmbrel.SelectedItem, QTabJoin)
        show_related_table(trel)

    End Sub

    ''' <summary>
    ''' Opens the rows of xgRel in another data window. The existing linked window is reused unless
    ''' it has closed or chknew asks for a new one.
    ''' </summary>
    Private Sub comrel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrel.Click
        On Error GoTo errhandler
        Dim table_name As String = ""
        Dim successor As String = ""
        Dim v As query_info
        Dim retcode As Short = 0
        Dim gridinfo As aqtsqlgridinfo = CType(Me.xgRel.Tag, aqtsqlgridinfo)
        v = gridinfo.grid_queryinfo

        ' Builds the window caption from the query info stored in xgRel's Tag. successor is filled
        ' here and passed on to dbamdi.getform.
        table_name = get_query_caption(db, v, 1, successor, "")


        If Not linked_form Is Nothing Then
            If Not dbamdi.is_form_active(linked_form) Then linked_form = Nothing

        End If
        If linked_form Is Nothing Or Me.chknew.CheckState = CheckState.Checked Then linked_form = dbamdi.getform(True, table_name, v.sql, successor, Me.button_id)
        If linked_form Is Nothing Then
            Exit Sub
        End If
        ' Copies the grid contents first, then clears state carried over from any earlier query in
        ' that window before setvars and Show.
        linked_form.grid_copy_xg(Me.xgRel, gridinfo.q)
        linked_form.dbadata_locked = opt.newdatawindow(db)
        'reset local variables that might have changed
        linked_form.queryname = ""
        linked_form.querytime = ""
        linked_form.diagrec = gridinfo.grid_diagrec
        linked_form.num_parms = ODBCCode.odbc_numparms
        linked_form.dbadata_dbasql = Nothing
        linked_form.dbadata_dbagui = Nothing
        linked_form.more_rows = False
        linked_form.set_qinfo()
        linked_form.startrow = 1
        linked_form.sqlsave_entry = ""
        linked_form.set_gridinfo(gridinfo)
        'now show the form
        linked_form.setvars(gridinfo.q, db, gridinfo.grid_elap, table_name, False, "", False, Nothing, False, "", Nothing, False, "")
        ' Errors while showing or activating the window are ignored, so the copied grid is kept
        ' even if focus fails.
        On Error Resume Next
        linked_form.Show()
        linked_form.Activate()

        Exit Sub

errhandler:
        err_msg_simple("comrel_click", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Lists every join of tab in the dbaselrel dialog, one row per join with the QTabJoin stored
    ''' in the row's Tag. The type string marks the FK column as boolean.
    ''' </summary>
    Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsel.Click
        On Error GoTo err_renamed
        Dim trel As QTabJoin
        Dim rowobj As DataRow
        If tab Is Nothing Then Exit Sub

        With dbaselrel
            grid_setup_xg(.xgrel, True, True, "simple")
            grid_setcols_xg(.xgrel, "Related Table,Cols in Table,Cols in Related Table,FK?,Desc,Defined by,Alias,Where", "200,200,200,200,100", False, "s,s,s,b,s,s,s,s", "", "", True, "", False, "")
            .xgrel.RowSelectorPane.Visible = True
        End With


        For Each trel In tab.TabJoins
            rowobj = dbaselrel.xgrel.DataRows.AddNew
            rowobj.Cells(0).Value = trel.rel_tabname
            rowobj.Cells(1).Value = trel.get_collist(True)
            rowobj.Cells(2).Value = trel.get_collist(False)
            rowobj.Cells(3).Value = trel.isfkjoin
            rowobj.Cells(4).Value = trel.Desc
            rowobj.Cells(5).Value = trel.join_source
            rowobj.Cells(6).Value = trel.udralias
            rowobj.Cells(7).Value = trel.joinwhere
            rowobj.Tag = trel
            rowobj.EndEdit()
        Next trel

        'resize columns
        With dbaselrel
            resize_grid_xg(.xgrel, 1.4)
        End With

        ' Cleared before the dialog opens so that a stale choice isn't reapplied when the dialog
        ' closes without a selection.
        dbaselrel_return = Nothing
        dbaselrel.ShowDialog()
        If Not dbaselrel_return Is Nothing Then
            ' Setting SelectedItem raises cmbrel_SelectedIndexChanged, which shows the chosen
            ' related table.
            Me.cmbrel.SelectedItem = dbaselrel_return
        End If

        Exit Sub

err_renamed:

        err_msg_simple("comsel_Click", Err.Description, "")
    End Sub

End Class
