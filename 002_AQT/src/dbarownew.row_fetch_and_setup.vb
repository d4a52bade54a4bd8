' Loads one row of a source grid, xgdata, into the form's grid xg, whose rows are matched to
' source columns by Tag, and sets up the buttons, menus and check boxes around it. setvars is the
' entry point: it stores the source grid, table name, database and mode, calls get_row_new,
' applies the mode through menmode_Click, then sets button state. get_row_new writes each value
' into cells 4 and 7 of its xg row, or uses get_row_new_NewRow when upmode is "N", then runs
' setup_check_boxes, resize_cols_new and set_move_mode. The upmode string ("*", "U", "D", "I" or
' "N") decides which values, checks and controls appear, and formload is True while rows are being
' filled.
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Drawing
Imports System.IO
Imports System.IO.Stream
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Edit
Imports Xceed.Grid

Partial Friend Class dbarownew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies source row rowno into xg, or fills defaults when upmode is "N". With
    ''' reset_auto_fields True the pending-change check is skipped and only auto-value columns are
    ''' rewritten, so edits in other fields stay. set_where_check is passed on to setup_check_boxes.
    ''' </summary>
    Private Sub get_row_new(Optional ByRef set_where_check As Boolean = False, Optional ByVal reset_auto_fields As Boolean = False) 'can only handle 1 row at a time
        ' The error path sets formload back to False before reporting, so a failed load does not
        ' leave the form in loading state.
        On Error GoTo get_row_new_err
        'updates the rows in the dbarow window
        Dim col_value, colstr As String
        Dim coldef As String
        Dim i As Short

        Dim rowser As Integer
        Dim xgrow, outrow As DataRow
        Dim aqt_coltype As Short

        ' Outside mode "N", an empty source grid or a rowno past the last row ends the call before
        ' anything changes.
        If xgdata IsNot Nothing And upmode <> "N" Then
            If xgdata.DataRows.Count <= 0 Then Exit Sub
            If rowno > xgdata.DataRows.Count - 1 Then Exit Sub
            outrow = xgdata.DataRows(rowno)
        Else
            outrow = Nothing
        End If
        ' When check_changes returns False the load stops and pending edits are not overwritten;
        ' auto-field resets skip the check because they leave non-auto fields untouched.
        If reset_auto_fields = False Then
            If check_changes() = False Then Exit Sub
        End If
        ' A cell still being edited is taken out of edit mode before its row is rewritten.
        If xg.CurrentCell IsNot Nothing Then
            If xg.CurrentCell.IsBeingEdited Then
                xg.CurrentCell.LeaveEdit(False)
            End If
        End If
        has_made_changes = False
        set_caption()
        ' formload stays True until values and check boxes are set; it is cleared at the end and
        ' in the error handler.
        formload = True

        If upmode = "N" Then
            get_row_new_NewRow()
        Else
            If upmode <> "N" Then
                ' A current row that is not a DataRow, such as a group-by header, has no cells to
                ' show.
                If TypeOf xgdata.CurrentRow IsNot DataRow Then
                    MsgBox("Cannot display a Group-by header")
                    formload = False
                    Exit Sub
                End If
            End If
            Cursor.Current = Cursors.WaitCursor
            Dim aqtcolr As aqtdbinterface.aqtcolinfo
            Dim null_display As String = opt.null_display(db)
            ' Each source column index rowser is matched to the xg row with the same Tag; columns
            ' with no matching row, or whose row Tag is not an aqtcolinfo, are skipped. The same
            ' index rowser then reads the source cell, so cell positions must follow column order.
            For rowser = 0 To xgdata.Columns.Count - 1
                xgrow = Nothing
                For Each xgrow1 As DataRow In xg.DataRows
                    If Object.Equals(xgrow1.Tag, xgdata.Columns(rowser).Tag) Then
                        xgrow = xgrow1
                        Exit For
                    End If
                Next
                If xgrow Is Nothing Then Continue For
                If TypeOf xgrow.Tag IsNot aqtdbinterface.aqtcolinfo Then Continue For
                aqtcolr = CType(xgrow.Tag, aqtdbinterface.aqtcolinfo)
                col_value = ""
                aqt_coltype = aqtcolr.coltype
                If upmode <> "N" Then
                    ' The source cell's display text is used, not its raw value; in mode "I"
                    ' auto-value columns show "(auto)" instead.
                    col_value = CType(outrow, CellRow).Cells(rowser).GetDisplayText
                    If upmode = "I" Then
                        If get_autoval(dbarow_tabname_quoted, aqtcolr.colname) Then
                            col_value = "(auto)"
                        End If
                    End If
                Else
                End If

                ' On an auto-field reset, auto columns become "(auto)" in modes "I" and "N" and
                ' keep the source value in other modes; every non-auto column is skipped so its
                ' current contents stay.
                If reset_auto_fields = True Then
                    If get_autoval(dbarow_tabname_quoted, aqtcolr.colname) Then
                        If upmode = "I" Or upmode = "N" Then
                            col_value = "(auto)"
                        End If
                    Else
                        Continue For
                    End If
                End If

                If quotestrings Then col_value = format_literal(db, col_value,
                                                                          aqt_coltype)
                ' Cells 4 and 7 get the same text, except for a Nothing value: cell 4 then shows
                ' the null display string and cell 7 is left empty.
                If col_value IsNot Nothing Then
                    CType(xgrow, CellRow).Cells(4).Value = col_value                    'is_value
                    CType(xgrow, CellRow).Cells(7).Value = col_value                    'is_value
                Else
                    CType(xgrow, CellRow).Cells(4).Value = null_display                 'is_value
                    CType(xgrow, CellRow).Cells(7).Value = ""                           'is_value
                End If
                xgrow.BackColor = Color.White
            Next rowser
            ' change_disp_nondisp runs only on a full load and only in modes other than "*" and
            ' "N".
            If reset_auto_fields = False Then
                If upmode <> "*" And upmode <> "N" Then
                    change_disp_nondisp()
                End If
            End If
        End If
        Cursor.Current = Cursors.Default
        setup_check_boxes(set_where_check)

        formload = False
        resize_cols_new()
        set_move_mode()
        Exit Sub
get_row_new_err:
        formload = False
        err_msg_simple("get_row_new", Err.Description)
    End Sub

    ''' <summary>
    ''' Fills every xg row with a starting value for a new row. The choice order is "(auto)" for
    ''' auto-value columns, then the column default from get_coldef passed through removechar, then
    ''' a value picked by type code. The result then goes through format_literal and into cells 4
    ''' and 7 as in get_row_new.
    ''' </summary>
    Public Sub get_row_new_NewRow()
        Dim col_value, coldef As String
        Dim used_timestamp As Database.timestamp_type
        Dim aqt_coltype As Short
        Dim col_str As String
        Dim aqtcolr As aqtdbinterface.aqtcolinfo
        Dim null_display As String = opt.null_display(db)
        For Each xgrow As DataRow In xg.DataRows
            ' Unlike get_row_new, each row's Tag is cast to aqtcolinfo with no type check, so
            ' every xg row must carry one here.
            aqtcolr = CType(xgrow.Tag, aqtdbinterface.aqtcolinfo)
            col_value = ""
            aqt_coltype = aqtcolr.coltype
            coldef = get_coldef(dbarow_tabname_quoted, aqtcolr.colname)
            If get_autoval(dbarow_tabname_quoted, aqtcolr.colname) Then
                col_value = "(auto)"
            ElseIf Len(coldef) > 0 Then
                col_value = removechar(coldef, "'")
            Else
                ' col_str is only used by the LOB check below.
                col_str = col_type(db.db_group, aqt_coltype)
                Select Case aqt_coltype
                    ' Type codes 2 through 8 start at "0"; date and time types take the current
                    ' moment in the database's own date or time format.
                    Case 2 To 8
                        col_value = "0"
                    Case 9  'AQT5a: AQT_DTYPE_SQL_TYPE_DATE
                        col_value = Format(Now(), db.dformat)
                    Case 10 'AQT_DTYPE_SQL_TYPE_TIME
                        col_value = Format(Now(), db.tformat)
                    Case 11 'AQT_DTYPE_SQL_TYPE_TIMESTAMP
                        ' The timestamp fields are filled one by one from Now and then formatted
                        ' by format_timestamp.
                        used_timestamp = New Database.timestamp_type
                        used_timestamp.yy = Year(Now)
                        used_timestamp.mm = Month(Now)
                        used_timestamp.dd = DateAndTime.Day(Now)
                        used_timestamp.hh = Hour(Now)
                        used_timestamp.nn = Minute(Now)
                        used_timestamp.ss = Second(Now)
                        col_value = format_timestamp(used_timestamp, True, 0, 0, 0,
                                                     db, False)
                        ' With quoting on and chktdate visible and checked, the timestamp is
                        ' passed to format_date_todate together with cell 3 of the row; the
                        ' aqt_coltype = 11 test always holds inside this case.
                        If quotestrings = True And chktdate.Visible = True And chktdate.CheckState = CheckState.Checked And aqt_coltype = 11 Then
                            'IN UPPER DATA WINDOW COL_VALUE = 1/1/98 15:23:03
                            col_value = format_date_todate(CType(xgrow, CellRow).Cells(3).Value, db, col_value, True)
                        End If
                    Case -7 'SQL_BIT
                        col_value = "FALSE"
                    Case Else
                        col_value = ""
                End Select
                ' For LOB columns the type-based value is replaced by an "<aqtfile>" prompt; auto
                ' values and column defaults are never replaced, since this sits in the last
                ' branch.
                If islobtype(db, col_str, aqtcolr.colprec) Then col_value = "<aqtfile>click on LOAD FROM FILE to select a file"

            End If
            If quotestrings Then col_value = format_literal(db, col_value, aqt_coltype)
            If col_value IsNot Nothing Then
                CType(xgrow, CellRow).Cells(4).Value = col_value                    'is_value
                CType(xgrow, CellRow).Cells(7).Value = col_value                    'is_value
            Else
                CType(xgrow, CellRow).Cells(4).Value = null_display                 'is_value
                CType(xgrow, CellRow).Cells(7).Value = ""                           'is_value
            End If
            xgrow.BackColor = Color.White
        Next
    End Sub

    ''' <summary>
    ''' Sets the status text: a fixed label in mode "N", otherwise the row's place in the sorted
    ''' source rows, counted from 1, against maxrow + 1. For example, if the row at rowno is third
    ''' in sort order and maxrow is 9, the text is "Row 3 of 10".
    ''' </summary>
    Private Sub resize_cols_new()
        'this is just called whne the new rows arrive - updates the statupd.text bit on the form
        On Error GoTo resize_cols_err
        Dim aqtdr As Xceed.Grid.Collections.ReadOnlyDataRowList
        Dim row_idx As Integer
        If upmode = "N" Then
            statupd.Text = "Insert new row"
        Else
            aqtdr = xgdata.GetSortedDataRows(True)
            row_idx = aqtdr.IndexOf(xgdata.DataRows(rowno))
            statupd.Text = "Row " & row_idx + 1 & " of " & maxrow + 1
        End If
        Exit Sub
resize_cols_err:
        err_msg_simple("resize_cols", Err.Description)
    End Sub

    ''' <summary>
    ''' Checks the toolbar button matching upmode and unchecks the others; On Error Resume Next lets
    ''' the later calls run if one fails.
    ''' </summary>
    Private Sub set_mode_checked()
        On Error Resume Next
        butt_setchecked(ts, "rowdisp", upmode = "*")
        butt_setchecked(ts, "rowupd", upmode = "U")
        butt_setchecked(ts, "rowdel", upmode = "D")
        butt_setchecked(ts, "rowdup", upmode = "I")
        butt_setchecked(ts, "rownew", upmode = "N")
    End Sub

    ''' <summary>
    ''' Buttons follow sort order, not storage order: rowno is compared with the Index of the first
    ''' and last sorted rows. A row stored last but sorted first gets Next enabled and Previous
    ''' disabled; with a single row both directions are off.
    ''' </summary>
    Private Sub set_move_mode()
        'sets the mode of stepping through rows to first/next/previous/last 

        Try
            Dim nextrow As Integer
            Dim prevrow As Integer

            ' A Nothing mode leaves every control as it is.
            If upmode Is Nothing Then Exit Sub

            If upmode = "N" Then
                comnext.Enabled = False
                comprev.Enabled = False
                menfirst.Enabled = False
                menlast.Enabled = False
                mengoto.Enabled = False
            Else
                If xgdata.DataRows.Count > 0 Then

                    ' nextrow holds the storage Index of the last sorted row and prevrow that of
                    ' the first, so they compare directly with rowno, which is a storage index.
                    nextrow = xgdata.GetSortedDataRows(True)(xgdata.GetSortedDataRows(True).Count - 1).Index

                    prevrow = xgdata.GetSortedDataRows(True)(0).Index

                    If nextrow = rowno Then
                        comnext.Enabled = False
                        menlast.Enabled = False
                    Else
                        comnext.Enabled = True
                        menlast.Enabled = True
                    End If
                    If prevrow = rowno Then
                        comprev.Enabled = False
                        menfirst.Enabled = False
                    Else
                        comprev.Enabled = True
                        menfirst.Enabled = True
                    End If
                Else
                    comprev.Enabled = False
                    menfirst.Enabled = False
                    comnext.Enabled = False
                    menlast.Enabled = False
                End If
            End If
            ' The toolbar items copy the states set above, so these lines must stay after them.
            Me.ts.Items("right").Enabled = Me.comnext.Enabled
            Me.ts.Items("left").Enabled = Me.comprev.Enabled
            Me.ts.Items("first").Enabled = Me.menfirst.Enabled
            Me.ts.Items("last").Enabled = Me.menlast.Enabled

        Catch ex As Exception
            err_msg_simple("dbarow2 > set_move_mode: ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' All dbapk fields are set before ShowDialog, which blocks until the dialog closes; automatic
    ''' saving is on and the save prompt is off.
    ''' </summary>
    Private Sub set_pk(ByRef Tname As String)
        Try
            dbapk.db = db
            dbapk.Tname = Tname
            dbapk.ask_to_save_pk = False
            dbapk.called_by_data = True
            dbapk.auto_save_pk = True
            dbapk.ShowDialog()
        Catch ex As Exception
            err_msg_simple("dbarow2 > set_pk: ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A row is a key when haverowid is -1 and its name from get_actual_colname matches indname(3,
    ''' 1) to indname(3, indnum(3)) ignoring case, or when its position xgrowc equals haverowid. For
    ''' example, haverowid = 2 marks only the third row. Both tests sit inside the index loop, so
    ''' nothing is marked when indnum(3) is 0.
    ''' </summary>
    Private Sub set_pk_cols()
        'sets the column to blue if it is a primary key
        On Error GoTo set_pk_cols_err
        Dim i, xgrowc As Short
        Dim xgrow As DataRow                    'xceed
        Dim is_pk As Boolean
        Dim aqt_colnam As String
        Dim aqtcolr As aqtdbinterface.aqtcolinfo
        xgrowc = 0
        For Each xgrow In xg.DataRows
            is_pk = False
            ' A row without an aqtcolinfo Tag passes Nothing to get_actual_colname.
            If TypeOf xgrow.Tag Is aqtdbinterface.aqtcolinfo Then
                aqtcolr = CType(xgrow.Tag, aqtdbinterface.aqtcolinfo)
            Else
                aqtcolr = Nothing
            End If

            aqt_colnam = get_actual_colname(db, xgdata, aqtcolr)
            For i = 1 To indnum(3)
                'is this a pk?
                If (haverowid = -1 And StrComp(indname(3, i), aqt_colnam, CompareMethod.Text) = 0) Or haverowid = xgrowc Then
                    is_pk = True
                End If
            Next
            If is_pk Then
                CType(xgrow, Xceed.Grid.CellRow).Cells(0).ForeColor = Color.Blue
                CType(xgrow, Xceed.Grid.CellRow).Cells(0).Font = New Font(CType(xgrow, Xceed.Grid.CellRow).Cells(0).Font, FontStyle.Bold)
                CType(xgrow, CellRow).Cells(1).Value = True                                             'chk66
            Else
                CType(xgrow, Xceed.Grid.CellRow).Cells(0).ForeColor = Color.Black       'chk33
                CType(xgrow, Xceed.Grid.CellRow).Cells(0).Font = New Font(CType(xgrow, Xceed.Grid.CellRow).Cells(0).Font, FontStyle.Regular)
                ' In modes "N" and "I" a non-key row keeps its cell 1 value, so insert checks from
                ' setup_check_boxes survive.
                If upmode <> "N" And upmode <> "I" Then
                    CType(xgrow, CellRow).Cells(1).Value = False                                        'chk66
                End If
            End If
            xgrowc += 1
        Next
        Exit Sub
set_pk_cols_err: err_msg_simple("set_pk_cols", Err.Description)
    End Sub

    ''' <summary>
    ''' Viewing needs at least one source row; _menmode_1 to _menmode_3 and the rowupd, rowdel and
    ''' rowdup buttons also need display_mode_only False, while rownew and _menmode_4 need only
    ''' that. Visibility of the editing items follows allow_update alone, and rowdisp is never
    ''' hidden here.
    ''' </summary>
    Private Sub set_update_buttons()
        On Error Resume Next
        Dim can_update, can_view As Boolean
        can_update = False
        can_view = False
        If xgdata IsNot Nothing Then
            can_view = xgdata.DataRows.Count > 0
        End If
        can_update = can_view And display_mode_only = False
        butt_setenabled(ts, "rowdisp", can_view)
        butt_setenabled(ts, "rowupd", can_update)
        butt_setenabled(ts, "rowupd", can_update)
        butt_setenabled(ts, "rowdel", can_update)
        butt_setenabled(ts, "rowdup", can_update)
        butt_setenabled(ts, "rownew", Not display_mode_only)

        'enabled if both view and update are enabled (NOT display_mode_only) and rows OK
        _menmode_0.Visible = True
        _menmode_1.Visible = True
        _menmode_2.Visible = True
        _menmode_3.Visible = True
        _menmode_4.Visible = True
        _menmode_0.Enabled = can_view
        _menmode_1.Enabled = can_update
        _menmode_2.Enabled = can_update
        _menmode_3.Enabled = can_update
        _menmode_4.Enabled = Not display_mode_only          'NOT readonly and DBs are active

        'File, Values, Cut, Paste, Modestring
        menfile.Visible = allow_update
        _menvals_0.Visible = allow_update
        _menvals_1.Visible = allow_update
        x9.Visible = allow_update
        menpaste.Visible = allow_update
        mencut.Visible = allow_update
        menmodet.Visible = allow_update
        menmodet.Enabled = allow_update

        butt_setvis(ts, "rowupd", allow_update)
        butt_setvis(ts, "rowupd", allow_update)
        butt_setvis(ts, "rowdel", allow_update)
        butt_setvis(ts, "rowdup", allow_update)
        butt_setvis(ts, "rownew", allow_update)

    End Sub

    ''' <summary>
    ''' Runs each time the window opens for a source grid. The parameter xg hides the form's own xg
    ''' field, so here the plain name means the source grid and Me.xg means the form's grid. Order:
    ''' store settings, load the row with get_row_new(True), apply the mode, then set transaction
    ''' and button state.
    ''' </summary>
    Public Sub setvars(ByVal f As Form, ByRef xg As Xceed.Grid.GridControl, ByRef dbref As AQTDatabase, ByRef tnq As String,
                       ByRef umode As String, ByRef umoden As Short, ByRef dbsactive As Boolean, ByRef dbname As String,
                       ByRef ro As Boolean, ByRef qcaption As String, ByRef allowu As Boolean,
                       ByRef procquery As Boolean,
                       Optional ByVal query_cols As Microsoft.VisualBasic.Collection = Nothing)
        'called when new upd window is opened
        On Error GoTo setv1_err
        Dim resiz As Boolean
        ' Gridloading stays True until the settings and handlers are in place.
        Gridloading = True

        db = dbref      'AQT3
        If db IsNot Nothing Then        'may be null if it is view from field 'set column referents'
            aqt_type = db.aqt_type
        Else
            aqt_type = ""
        End If

        set_backcolor(Me, db)

        xgdata = xg                                 'grid control
        dbarow_tabname_quoted = tnq                     'the table name
        dbarow_dbsactive = dbsactive                    'if the data is from a live dataabase or a text file
        dbarow_dbname = dbname                          'the database name
        dbarow_readonly = ro                            'if the data is read-only
        dbarow_caption = qcaption

        upmode = umode
        upmoden = umoden
        dbarow_f = f
        ' A dbadata caller is told the window is open and given a reference to it.
        If TypeOf f Is dbadata Then
            CType(f, dbadata).dbarow_window_open = True
            CType(f, dbadata).dbarow_window = Me            'AQT14 master-detail

        End If
        ' allow_update is set twice; the later value, which also needs procquery False, is the one
        ' kept.
        allow_update = allowu
        has_auto_fields = True
        has_made_changes = False
        set_caption()
        got_pks = False
        allow_update = allowu And Not procquery
        slotno = 0
        formload = True 'table row loaded
        ' Updates are off when the data is not from a live database, is read-only, or no database
        ' object was given.
        display_mode_only = Not dbarow_dbsactive Or dbarow_readonly Or db Is Nothing  'no update allowed if reaqdonly, or a pure file is supplied
        'and no update buttons visible
        If xgdata IsNot Nothing Then
            rowno = xgdata.DataRows.IndexOf(xgdata.CurrentRow)
        End If
        Call get_row_new(True)

        ' get_row_new clears formload on exit, so it is set again before menmode_Click.
        formload = True
        ' upmoden picks the menmode item whose click handler applies the starting mode.
        Call menmode_Click(menmode(upmoden), New System.EventArgs())

        Call set_trans_mode()

        Call set_update_buttons()

        formload = False

        ' Hiding, showing or moving any column of the form's grid resets the selection.
        For Each gcol As Xceed.Grid.Column In Me.xg.Columns
            AddHandler CType(gcol, Xceed.Grid.GridElement).VisibleChanged, AddressOf ResetSelection
            AddHandler gcol.VisibleIndexChanged, AddressOf ResetSelection
        Next
        ' mensort is checked only when the saved EnableSorting value is "y"; a missing setting
        ' reads as "n".
        Dim setting_val As String = Get_Setting("Settings", "EnableSorting", "n")
        mensort.Checked = (setting_val = "y")
        Gridloading = False
        ' The row-change handler is called directly after loading ends, with Nothing for sender
        ' and arguments.
        xg_CurrentRowChanged(Nothing, Nothing)
        Exit Sub
setv1_err:
        err_msg_simple("row_setvars", Err.Description)
    End Sub

    ''' <summary>
    ''' Restarts the selection in gridsel, returning early if the grid or its columns are gone, such
    ''' as after disposal.
    ''' </summary>
    Private Sub ResetSelection(sender As Object, e As EventArgs)
        Try
            If xg Is Nothing Then Exit Sub
            If xg.Columns Is Nothing Then Exit Sub 'if columns diosposed then can't be resetting selections.
            If gridsel IsNot Nothing Then
                gridsel.ResetSelection()
                gridsel.StartSel()
            End If
        Catch ex As Exception
            err_msg_simple("dbarow2 > ResetSelection: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' f shows or hides the action buttons. Editing commands need f True and a mode other than "*"
    ''' and "D". Include/Select options appear in modes "I", "N" and "U", labelled "Select" in "U"
    ''' and "Include" otherwise; picted is hidden in "*" and "D".
    ''' </summary>
    Private Sub setup_buttons(ByRef f As Boolean)
        Dim i As Short
        Dim l, m As String
        buttons_enabled = f
        menreload.Enabled = f   'DATE-NOV-11

        comupd.Visible = f
        compreview.Visible = f
        comabort.Visible = f
        comhow.Visible = f
        comclose.Visible = f
        comcheck.Visible = f
        mencut.Enabled = f
        cm_mencut.Enabled = f
        menpaste.Enabled = f
        cm_menpaste.Enabled = f
        ' From here errors are ignored, so a toolbar key missing from ts, where Items returns
        ' Nothing, skips only its own line; errors in the lines above still reach the caller.
        On Error Resume Next
        Dim butt_editval = f And (upmode <> "*") And (upmode <> "D")
        ts.Items("cut").Enabled = butt_editval
        ts.Items("paste").Enabled = butt_editval

        ts.Items("quote").Visible = butt_editval
        ts.Items("getvals").Enabled = butt_editval
        ts.Items("getvals").Visible = butt_editval
        ts.Items("refresh").Enabled = butt_editval
        menquotes.Enabled = butt_editval
        cm_menquotes.Enabled = butt_editval
        For i = 0 To 2
            menvals(i).Enabled = butt_editval  'Date: 18-Nov-11
        Next
        'current row, all rows, and columns
        cm__menvals_0.Enabled = butt_editval
        cm__menvals_1.Enabled = butt_editval
        cm__menvals_2.Enabled = butt_editval
        menfile.Enabled = butt_editval
        cm_menfile.Enabled = butt_editval
        menrunx.Visible = f
        ToolStripSeparator5.Visible = f
        menrun.Visible = f
        cm_menrun.Visible = f
        menent.Visible = f
        cm_menent.Visible = f
        Dim include_all_prev_optexist = upmode = "I" Or upmode = "N" Or upmode = "U"  'chk111
        meninc(0).Visible = include_all_prev_optexist
        cm__meninc_0.Visible = include_all_prev_optexist
        meninc(1).Visible = include_all_prev_optexist
        cm__meninc_1.Visible = include_all_prev_optexist
        p.Visible = include_all_prev_optexist
        ToolStripSeparator4.Visible = include_all_prev_optexist
        Dim incorsel As String
        If include_all_prev_optexist = True Then
            If upmode = "U" Then
                incorsel = "Select"
            Else
                incorsel = "Include"

            End If
            meninc(0).Text = incorsel & " All"
            cm__meninc_0.Text = incorsel & " All"
            meninc(1).Text = incorsel & " None"
            cm__meninc_1.Text = incorsel & " None"
        End If
        Dim mode_disp As String
        Dim mode_info As String
        ' Mode "*" shows "Display" and "Display Detail"; every other mode shows "Edit" and
        ' "Extended Edit".
        If upmode = "*" Then
            mode_disp = "Display"
            mode_info = "Display Detail"
        Else
            mode_disp = "Edit"
            mode_info = "Extended Edit"
        End If

        If ts.Items("text") IsNot Nothing Then
            ts.Items("text").Text = mode_disp
            ts.Items("text").ToolTipText = mode_info
        End If
        menextend.Text = mode_info
        cm_menextend.Text = mode_info
        resize_form()
        If upmode = "*" Or upmode = "D" Then
            picted.Visible = False
        Else
            picted.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' In modes "I" and "N" cell 1 is checked unless the row is the haverowid row, its value passes
    ''' isaqtfile, or it is "(auto)": "(auto)" gives False, "42" gives True. Modes "U" and "D" only
    ''' get the clearing loop.
    ''' </summary>
    Private Sub setup_check_boxes(ByRef set_where_checkbox As Boolean)
        'AQT20 : small changes to accomodate new prec and scale columns. (chk3)
        'OWN: all checked except NULL, LOB
        'DEFAULT:all unchecked
        On Error GoTo setup_cb_err
        Dim rowser As Short
        Dim xgcell As String
        Dim key_col As Short
        ' Cell 2 is always cleared here; cell 1 only when set_where_checkbox is True, so a reload
        ' can keep earlier WHERE choices.
        If upmode = "U" Or upmode = "D" Then        'the 'where' checks
            For rowser = 0 To xg.DataRows.Count - 1           'AQT5 (1st column change)
                If set_where_checkbox Then CType(xg.DataRows(rowser), DataRow).Cells(1).Value = False    'WHERE (1ST COL)
                CType(xg.DataRows(rowser), DataRow).Cells(2).Value = False    'SET   (2ND COL)
            Next
        End If
        ' key_col indexes both the rows of xg and the columns of xgdata, so both must be in the
        ' same order; rows for hidden source columns are left unchanged.
        For key_col = 0 To xg.DataRows.Count - 1

            'check to see it current column is visible
            If xgdata IsNot Nothing Then        'view from field 'sett column referents' have xgdata= nothing
                If xgdata.Columns(key_col).Visible = False Then Continue For
            End If

            xgcell = CType(xg.DataRows(key_col), DataRow).Cells(4).Value    'is_value
            Select Case upmode

                Case Is = "I", "N"
                    If key_col <> haverowid And isaqtfile(xgcell) = False And xgcell <> "(auto)" Then          'key is autoinc no inc if insert (in updn.rownew)
                        CType(xg.DataRows(key_col), DataRow).Cells(1).Value = True         'WHERE
                    Else
                        CType(xg.DataRows(key_col), DataRow).Cells(1).Value = False                        '1ST
                    End If

                Case Is = "D", "U"

            End Select
        Next
        Exit Sub
setup_cb_err:
        err_msg_simple("setup_cb", Err.Description)
    End Sub

    ''' <summary>
    ''' The transaction menu shows only when db and its dbobj exist and report an open transaction.
    ''' setup_buttons(False) hides the action buttons and disables editing, and
    ''' change_nondisp_disp_xg runs only while display_mode is False.
    ''' </summary>
    Private Sub setup_display_mode()
        'just changes the menu items and buttons so they are disabled for view mode
        Dim disab As Boolean
        Try
            If db IsNot Nothing Then
                If db.dbobj Is Nothing Then
                    mentran.Visible = False
                Else
                    mentran.Visible = db.dbobj.InTransaction()
                End If
            Else
                mentran.Visible = False
            End If
            disab = False
            Call setup_buttons(disab)
            resize_form()
            If display_mode = False Then
                Call change_nondisp_disp_xg()
            End If
        Catch ex As Exception
            err_msg_simple("dbarow2 > setup_display_mode: ", ex.Message)
        End Try
    End Sub
End Class
