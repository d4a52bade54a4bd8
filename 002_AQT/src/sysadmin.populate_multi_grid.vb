' Fills an Xceed grid, or in one mode a Syncfusion edit control, from the first query of an admin
' object. The SQL comes from inquery or the query itself, is narrowed by the pass-through and
' caller where clauses and adjusted for the database type, then runs through do_sql_new and is
' read row by row with FetchOne. Each fetched row takes one of three paths: the first value goes
' into the edit control (do_sqlval), the first row is listed as name/value pairs (do_oneval), or
' each row becomes a grid row built from the parameters' source expressions, with selection,
' read-only and warn/crit colouring applied. Failures go to uherr or errh, which jump back to
' passover so the open query is closed. Execution then falls into skip, which disables the abort
' buttons, filters, sizes and shows the grid.
Imports System.Management
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Syncfusion.Windows.Forms.Edit
Imports System.Runtime.InteropServices

Partial Module sysadmin

    ''' <summary>
    ''' Returns nothing. The grid, the edit control, the status label and the shared errmsg carry
    ''' the outcome.
    ''' </summary>
    Public Sub adm_populate_grid_mult_xg(ByRef db As AQTDatabase, ByRef xg As GridControl, ByRef adm As admobj, ByRef selected_item As Collection, ByRef stat As ToolStripStatusLabel, ByRef comabort As Button, Optional ByRef set_readonly As Boolean = False, Optional ByRef filter_Renamed As String = "", Optional ByRef inquery As String = "", Optional ByRef do_oneval As Boolean = False, Optional ByRef doresize As Boolean = True, Optional ByRef amend_where_clause As String = "", Optional ByRef do_sqlval As Boolean = False, Optional ByRef ec As EditControl = Nothing, Optional ByVal showmsg As Boolean = True, Optional ByRef abortbutton As ToolStripButton = Nothing, Optional ByVal filter_allcols As Boolean = False)
        Dim sql_ok As Boolean
        Dim gen_flag2 As Boolean
        Dim gen_flag1 As Boolean
        Dim ncols As Short
        Dim fetchrc As Short
        Dim i As Short
        Dim errmsg_local As String = ""
        Dim tmp As String
        Dim value As String
        Dim primary_key_oneval As String
        Dim str As String
        Dim oneval_filter As Boolean
        Dim style As String
        Dim q As admquery
        Dim np As Short
        Dim p As admparm
        Dim amend_sql_for_display As Boolean
        Dim query_parms() As String
        Dim tbl_colnames() As String
        Dim q2 As aqtdbinterface.aqtquery
        Dim col2 As aqtdbinterface.aqtcolinfo
        Dim firstrow As DataRow
        Dim db_group As AQTDBGroup = db.db_group
        Dim caller As String = "adm_pop_grid_mult"
        On Error GoTo errh
        q2 = Nothing
        firstrow = Nothing
        abort = False
        amend_sql_for_display = False
        Dim row As DataRow
        Dim gcell As Cell
        Dim time_eclipsed As Boolean = False
        ' A filter starting with a dot has the dot stripped, so ".EMP" filters on "EMP". Either
        ' way the text is applied after loading, in the skip section.
        oneval_filter = Left(filter_Renamed, 1) = "."
        If oneval_filter Then
            primary_key_oneval = Mid(filter_Renamed, 2)
        Else
            primary_key_oneval = filter_Renamed
        End If
        ' With no admin object or no queries, the code jumps to skop2, which only clears the grid.
        If adm Is Nothing Then GoTo skop2
        If adm.queries.Count = 0 Then GoTo skop2
        q = adm.queries.Item(1)
        np = adm.Parameters.Count
        If Len(inquery) > 0 Then
            tmp = inquery
        Else
            tmp = q.get_sql(db, db_group, False)
        End If
        ' Blank SQL clears the grid but still passes through skip, so the filter, status text and
        ' visibility are still handled.
        If Len(tmp) = 0 Then
            If Not do_sqlval Then xg.DataRows.Clear()
            If dbug Then Call mod_trace(caller, "sql blank", "", "", "", "", "", "", "")
            GoTo skip
        End If
        If adm.passquery <> "" Then
            tmp = adm_amend_where_clause(tmp, adm.passquery)
        End If
        If amend_where_clause <> "" Then
            tmp = adm_amend_where_clause(tmp, amend_where_clause)
        End If


        ' Fills the shared sql_parms_value slots 1 to 4 from the query's items. They feed the
        ' "show " substitution below and the Parm list in the error message.
        For i = 1 To 4
            sql_parms_value(i) = adm_gen_sql_obj(db, q.Item(i), adm, gen_flag1, gen_flag2, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
        Next
        If dbug Then Call mod_trace(caller, get_dbname(db), adm.title, tmp, sql_parms_value(1), sql_parms_value(2), "", "", "")
        ' Any parameter with a warn or crit rule turns on per-cell colouring for the whole load.
        For Each p In adm.Parameters
            If p.warn <> "" Or p.crit <> "" Then
                amend_sql_for_display = True
            End If
        Next
        ' For database types Y and R, only statements beginning with "show " (case-insensitive)
        ' get parameter substitution.
        If (db.aqt_type = "Y" Or db.aqt_type = "R") Then
            If StrComp(Left(tmp, 5), "show ", vbTextCompare) = 0 Then
                tmp = replace_parms(tmp, sql_parms_value, 3, True)
            End If
        End If
        If db.is_oracle Then
            tmp = amend_oracle_system_query(db, tmp)
        End If

        Call do_sql_new(db, tmp, caller, DLIM, 100000, Nothing, "P", sql_ok, errmsg_local, ncols, False, stat, comabort, q2, True,
                        False, False, False, False, Nothing, Nothing, True, False, 1, False, 1, False, False, False, False, True,
                        False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, abortbutton, Nothing, "", Nothing, True)
        ' A failed run or an empty result clears the grid. The shared errmsg is only overwritten
        ' when it is empty, so an earlier message is kept.
        If Not sql_ok Or ncols = 0 Then
            If errmsg = "" Then errmsg = errmsg_local
            If Not do_sqlval Then xg.DataRows.Clear()
            GoTo uherr
        End If
        ' New String(ncols) {} gives indices 0..ncols, so the 1-based loops fit. With ncols = 3
        ' there are 4 slots, and slot 0 is unused.
        query_parms = New String(ncols) {}
        tbl_colnames = New String(ncols) {}
        For i = 1 To ncols
            col2 = q2.Columns(i)
            query_colnames(i) = col2.colname
        Next
        Call grid_coltype_info(xg, tbl_colnames)

        ' The abort controls are enabled only while fetching. The skip section disables them again
        ' on every path that reaches it.
        If Not comabort Is Nothing Then comabort.Enabled = True
        If Not abortbutton Is Nothing Then abortbutton.Enabled = True
        If Not do_sqlval Then
            xg.Visible = False
            xg.DataRows.Clear()
        End If
        With q2
            ' FetchOne fills query_parms with the next row and returns 0 while rows keep coming.
            ' Any other code ends the loop and is checked at passover.
            fetchrc = .FetchOne(query_parms, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False)
            Do While fetchrc = 0
                ' SQL-value mode copies only the first column of the first row into the edit
                ' control. Nothing becomes "", the caret moves to the start and the grid is left
                ' untouched.
                If do_sqlval Then
                    If query_parms(1) Is Nothing Then
                        ec.Text = ""
                    Else
                        ec.Text = query_parms(1).ToString
                    End If
                    ec.MoveToBeginning()
                    Exit Do
                End If
                ' One-value mode lists the first row as name/value rows. With more than two
                ' parameters, each column whose ParmOK holds takes the parameter name and the
                ' value computed from its source.
                If do_oneval Then
                    For i = 1 To ncols
                        If i <= ncols Then
                            str = q2.Columns(i).colname
                        Else
                            str = ""
                        End If
                        value = query_parms(i)
                        If np > 2 Then
                            If adm.ParmOK(i) Then
                                p = adm.Parameters.Item(i)
                                str = p.parmname
                                value = adm_gen_sql_obj(db, p.source, adm, gen_flag1, gen_flag2, 0, Nothing, Nothing, False, False, 1, query_parms, query_colnames, ncols, False)
                            End If
                        End If
                        row = xg.DataRows.AddNew
                        row.Cells(0).Value = str
                        row.Cells(1).Value = value
                        row.EndEdit()
                        row = Nothing
                    Next
                    Exit Do
                End If
                ' Each grid column i maps to parameter i. Columns beyond the parameter count get
                ' "".
                row = xg.DataRows.AddNew()
                row.EndEdit()
                For i = 1 To xg.Columns.Count
                    gcell = row.Cells(i - 1)
                    If i <= np Then
                        p = adm.Parameters.Item(i)
                        value = adm_gen_sql_obj(db, p.source, adm, gen_flag1, gen_flag2, 0, Nothing, Nothing, False, False, 1, query_parms, query_colnames, ncols, False)
                    Else
                        value = ""
                    End If
                    grid_set_cell_value(gcell, value, tbl_colnames(i))
                    ' Only the value in column 2 is matched, case-insensitively, against
                    ' selected_item. Matches tick cell 0, and the last match is kept as firstrow
                    ' to scroll to later.
                    If i = 2 And Not selected_item Is Nothing Then
                        For Each sel As String In selected_item
                            If StrComp(value, sel, vbTextCompare) = 0 Then
                                row.Cells(0).Value = True
                                firstrow = row
                            End If
                        Next
                    End If
                    If set_readonly And i <= np And Not adm Is Nothing Then
                        p = adm.Parameters.Item(i)
                        gcell.ReadOnly = Not p.Can_Alter
                    End If
                    If Not adm Is Nothing And amend_sql_for_display Then
                        If i <= np Then
                            p = adm.Parameters.Item(i)
                            style = "n"
                            ' Crit is checked after warn, so a value matching both ends as "c":
                            ' red background, white text. A value matching neither is reset to
                            ' default colours.
                            If adm.Parameters.Item(i).warn <> "" Then
                                If adm_set_cellstyle(value, p.warn) Then
                                    style = "w"
                                End If
                            End If
                            If adm.Parameters.Item(i).crit <> "" Then
                                If adm_set_cellstyle(value, p.crit) Then
                                    style = "c"
                                End If
                            End If
                            Select Case style
                                Case "n"
                                    gcell.ResetBackColor()
                                    gcell.ResetForeColor()
                                Case "w"
                                    gcell.BackColor = Color.Yellow
                                Case "c"
                                    gcell.BackColor = Color.Red
                                    gcell.ForeColor = Color.White
                            End Select
                        End If
                    End If
                Next
                ' Rows loaded in read-only mode are tagged with ADM_STATUS_EXISTING.
                If set_readonly Then
                    row.Tag = ADM_STATUS_EXISTING
                End If


                ' DoEvents runs at row indexes 0, 100, 200 and so on, so the UI and the abort
                ' controls stay responsive during long loads.
                If (row.Index Mod 100) = 0 Then Call DoEvents()
                ' Column widths are sized once, when exactly 100 rows exist. time_eclipsed then
                ' stops the second sizing in skip.
                If xg.DataRows.Count = 100 And doresize Then
                    time_eclipsed = True
                    Call GridSetColWidth(xg, opt.maxwidthSys(db), False, -1, False, Nothing)
                End If
                fetchrc = .FetchOne(query_parms, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False)
            Loop
        End With
passover:
        If Not q2 Is Nothing Then
            ' Codes 0 and 100 count as normal. Any other code takes its text from q2.GetError
            ' before the query is closed.
            If fetchrc <> 100 And fetchrc <> 0 Then
                errmsg = q2.GetError()
            End If
            q2.CloseQuery(caller, True)
            ' q2 is cleared before jumping to uherr. When uherr returns here, this block is
            ' skipped and control reaches skip instead of looping.
            q2 = Nothing
            If fetchrc <> 100 And fetchrc <> 0 Then GoTo uherr
        End If
skip:
        If Not comabort Is Nothing Then comabort.Enabled = False
        If Not abortbutton Is Nothing Then abortbutton.Enabled = False
        If Not do_sqlval Then
            If Len(primary_key_oneval) > 0 Then
                If xg.Columns.Count > 0 Then
                    ' filter_allcols passes -1 as the column argument to do_filter_xg, otherwise
                    ' 0.
                    If filter_allcols Then
                        do_filter_xg(primary_key_oneval, xg, stat, -1, 0, "object", -1, -1, "")
                    Else
                        do_filter_xg(primary_key_oneval, xg, stat, 0, 0, "object", -1, -1, "")
                    End If
                End If
            End If
            If doresize And xg.DataRows.Count > 0 And Not time_eclipsed Then
                GridSetColWidth(xg, opt.maxwidthSys(db), False, -1, False, Nothing)
            End If
            If xg.DataRows.Count <> 0 And xg.Columns.Count > 0 Then
                ' Errors while positioning the current row or scrolling are ignored here. The errh
                ' handler is restored right after.
                On Error Resume Next
                xg.CurrentRow = get_first_visible_row(xg)
                If Not firstrow Is Nothing Then
                    If firstrow.Visible Then
                        firstrow.Cells(0).BringIntoView()
                    End If
                End If
                On Error GoTo errh
            End If
            xg.Visible = True
            ' Reports the final row count, built with format_word and followed by " loaded".
            stat.Text = format_word("row", xg.DataRows.Count, False) & " loaded"
        End If
        Exit Sub

uherr:
        ' Builds a message from the first 200 characters of the SQL and the non-empty parameters,
        ' e.g. "Parm1=X;Parm3=Y;", followed by errmsg.
        str = ""

        For i = 1 To 4
            If sql_parms_value(i) <> "" Then
                str = str & "Parm" & CStr(i) & "=" & sql_parms_value(i) & ";"
            End If
        Next
        str = "Processing error at " & caller & vbCrLf & Left(tmp, 200) & vbCrLf & IIf(str <> "", str & vbCrLf, "") & errmsg
        If showmsg Then Call err_msg(str)
        If dbug Then Call mod_trace(caller, str, "", "", "", "", "", "", "")
        ' Returns to passover so any open query is closed and the abort buttons are reset.
        GoTo passover
errh:
        ' Runtime errors show the first 100 characters of the SQL, then follow the same cleanup
        ' route through passover.
        MsgBox("Error processing: " & Left(tmp, 100) & vbCrLf & errmsg)
        Call err_msg_simple(caller, Err.Description, errmsg)
        GoTo passover
        Resume Next
skop2:
        ' Reached only by jumping here when there is no admin object or query. The grid is cleared
        ' unless SQL-value mode is active.
        If Not do_sqlval Then xg.DataRows.Clear()
    End Sub

End Module
