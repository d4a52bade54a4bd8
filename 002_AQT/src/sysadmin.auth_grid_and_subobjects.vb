' Loads grant data from a database query into an Xceed grid and fills the related subobject grids
' and object lists used by the system administration routines. The main routine runs the first
' query of an admobj and walks its rows in order. It folds consecutive rows that share the same
' non-"a" parameter values into one grid record whose columns hold Y or G flags, and hands each
' finished record to adm_populate_grid_auth_outone_xg. The module-level arrays sql_parms_value,
' query_colnames and query_results carry values between these routines and the SQL generators they
' call. Subobject grids are filled from each subobject's flattened text, tagged new or existing,
' and can be emptied again, while the relation list routine returns query rows as a collection of
' row collections.
Partial Module sysadmin

    ''' <summary>
    ''' Rows are merged only while their third-source values (the non-"a" parameters) stay the same,
    ''' so rows for one recipient must arrive together; any change flushes the accumulated record.
    ''' row holds the lowercased "a" parameter names used as grant columns, and row2 holds the
    ''' matching Y/G flags of the record being built. On a runtime error the handler reports it and
    ''' resumes at Ending, so an opened query is still closed.
    ''' </summary>
    Sub adm_populate_grid_auth_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef outgrants As String, ByRef adm As admobj, ByRef stat As ToolStripStatusLabel, ByRef comabort As Button, ByRef set_readonly As Boolean, ByRef filter As String)

        'fills xg with whole table
        ' xg is a table capable of displaying data

        Dim row(30) As String
        Dim row2(30) As String
        Dim sqllines As Integer
        Dim sqlstring As String = ""
        Dim op_sql As String
        Dim s As admparm
        Dim num_alt_grants As Short
        Dim outdata As String = ""

        Dim auth_regime As String
        Dim auth_regime_def As String
        Dim op_cnt As Integer
        Dim maxrow As Short
        Dim alt_regime As Boolean
        Dim multi_rows As Boolean
        Dim alt_thirdsrc_value As Short
        Dim alt_thirdsrc_criteria As Short
        Dim thirdsrc_values(5) As String
        Dim query_thirdsrc_values(5) As String
        Dim colno As Short
        Dim num_third_srcs As Short
        Dim q_results(30) As String
        Dim op_start_action As String
        Dim q_query_change As Boolean
        Dim qry As admquery
        Dim s1() As String
        Dim sql_ok As Boolean
        Dim gen_flag1, gen_flag2 As Boolean
        Dim qn As aqtdbinterface.aqtquery
        Dim ci As aqtdbinterface.aqtcolinfo
        Dim grp As AQTDBGroup

        Dim FUNCNAME As String = "adm_pop_grid_auth"

        On Error GoTo errhandler

        abort = False
        qn = Nothing
        grp = db.db_group

        auth_regime = adm.Auth_Flags  'auth_regime is based on modifiers in Flags field of admobj when queried from database

        ' A flag such as "alt25" switches on the alternate regime. The fourth character picks the
        ' result column whose value is matched against the grant column names, and the fifth picks
        ' the column whose "yes" means G. A missing or zero digit means column 3, so plain "alt"
        ' uses column 3 for both.
        If Microsoft.VisualBasic.Left(auth_regime, 3) = "alt" Then
            alt_regime = True
            alt_thirdsrc_value = Val(Mid(auth_regime, 4, 1))
            alt_thirdsrc_criteria = Val(Mid(auth_regime, 5, 1))
            If alt_thirdsrc_value = 0 Then alt_thirdsrc_value = 3
            If alt_thirdsrc_criteria = 0 Then alt_thirdsrc_criteria = 3
        Else
            alt_regime = False
        End If
        abort = False

        If Microsoft.VisualBasic.Left(filter, 1) = "." Then
            auth_regime_def = Mid(filter, 2)  'just get the recipient of the alt type of grant
        Else
            auth_regime_def = filter
        End If

        outgrants = "" ' reset the collection string


        ' The first SQL entry, resolved against the group, is passed to every output call as the
        ' start action.
        op_start_action = adm.sql(1).sql
        op_start_action = adm_get_sql_obj(grp, op_start_action, adm)

        'get the number of input param to build the result set
        colno = 0
        ' Each "a" parameter becomes one grant column, and its position in this loop is the index
        ' used for row and row2 below, so later loops must walk adm.Parameters in the same order.
        ' The arrays are dimensioned to 30, so a 31st such parameter would exceed them.
        For Each s In adm.Parameters
            Select Case s.Special_Type
                Case "a"
                    colno = colno + 1
                    row(colno) = LCase(s.parmname)
                Case "s"
                Case Else
            End Select
        Next
        'get the total number of third source parameters
        num_alt_grants = 0

        ' num_alt_grants bounds the per-row comparison of third-source values, which are held in
        ' arrays dimensioned to 5.
        For Each s In adm.Parameters
            If s.Special_Type <> "a" Then
                num_alt_grants = num_alt_grants + 1
            End If
        Next

        If xg IsNot Nothing Then
            xg.DataRows.Clear()
            op_cnt = xg.DataRows.Count
        Else
            op_cnt = 0
        End If

        ' multi_rows is passed to the output routine and is set only when more than one data row
        ' exists at this point.
        If op_cnt > 1 Then
            multi_rows = True
        Else
            multi_rows = False
        End If
        If adm.queries.Count > 0 Then
            qry = adm.queries(1)
            op_sql = qry.sql(db, grp, False)
        Else
            op_sql = ""
            qry = Nothing
        End If

        ' With no query text there is nothing to fetch; Ending2 skips closing a query that was
        ' never opened but still restores the grid and status.
        If Len(op_sql) = 0 Then GoTo Ending2
        ' Fills the module-level sql_parms_value slots 1 to 4 from the query's parameter
        ' expressions.
        For i As Short = 1 To 4
            sql_parms_value(i) = adm_gen_sql_obj(db, qry(i), adm, gen_flag1, gen_flag2)
        Next i

        ' In debug mode auth_regime is reused to build the input-parameter trace text; the regime
        ' was already parsed above, so the appended text does not change it.
        If dbug Then
            For i As Short = 1 To 4
                auth_regime = auth_regime & qry(i) & ":"
                outdata = outdata & sql_parms_value(i) & ":"
            Next i
            mod_trace(FUNCNAME, get_dbname(db), op_sql, "inparms=" & auth_regime, "outparms=" & outdata)
        End If

        If xg IsNot Nothing Then xg.SelectedRows.Clear()  'remove the current selection so no events get generated.
        If db.is_oracle Then op_sql = amend_oracle_system_query(db, op_sql)

        sqllines = 0 ' for grid

        ' The grid stays hidden while rows are added and is shown again at Ending2 on every exit,
        ' including after an error, which resumes at Ending and falls through.
        If xg IsNot Nothing Then xg.Visible = False

        do_sql_new(db, op_sql, FUNCNAME, DLIM, opt.maxcol(db), Nothing, "P", sql_ok, sqlstring, maxrow, False, stat, comabort, qn, True, False, False, False, True)

        ' maxrow is used below as the number of result columns, so a result with no columns is
        ' treated like a failure.
        If Not sql_ok Or maxrow = 0 Then
            sqlstring = AuthMsg(db, sqlstring)
            If errmsg = "" Then errmsg = sqlstring
            MsgBox("Unable to retrive data for the grid:" & vbCrLf & errmsg)
            GoTo Ending
        End If

        'store the query results colnames for the app
        ' keep a record of the original query result set len
        ReDim s1(maxrow)
        ' query_colnames and query_results_cols are module-level and let adm_gen_sql_obj resolve
        ' column references against the current row s1.
        For i As Short = 1 To maxrow
            ci = qn.columns(i)
            query_colnames(i) = ci.colname
        Next
        query_results_cols = maxrow

        comabort.Enabled = True
        ' FetchOne returns 0 while it delivers a row into s1; the abort button is enabled so the
        ' user can interrupt, and the flag is checked every 100 rows.
        Do While qn.FetchOne(s1, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False) = 0

            sqllines = sqllines + 1

            ' change any nulls to empty strings
            For i As Integer = 1 To maxrow
                If s1(i) Is Nothing Then s1(i) = ""
            Next
            'obtain a query from the source operand
            colno = 0
            num_third_srcs = 0
            ' The third-source values computed from the current row identify which record the row
            ' belongs to.
            For Each s In adm.Parameters
                If s.Special_Type <> "a" Then
                    colno = colno + 1
                    query_thirdsrc_values(colno) = adm_gen_sql_obj(db, s.source, adm, gen_flag1, gen_flag2, 1, , , , , , s1, query_colnames, maxrow, False)
                End If
            Next

            q_query_change = False
            ' Example: with one non-"a" parameter, rows yielding A, A, B register a change only on
            ' the third row, so the two A rows are written as one record before B starts.
            For i As Short = 1 To num_alt_grants
                If thirdsrc_values(i) <> query_thirdsrc_values(i) Then
                    q_query_change = True
                End If
            Next

            ' On the first row the previous values are still empty, so the apparent change is
            ' ignored rather than writing an empty record.
            If q_query_change And sqllines > 1 Then
                'write out the old record
                adm_populate_grid_auth_outone_xg(db, xg, adm, filter, op_cnt, row2, row, thirdsrc_values, outgrants, op_start_action, multi_rows, s1, query_colnames, maxrow)
            End If

            'if we get to here then either this is the first record or the same as the last third source
            colno = 0
            num_third_srcs = 0
            ' Every parameter's Value is refreshed from the current row: non-"a" ones take the
            ' third-source value already computed, and "a" ones are generated now and read below
            ' as the Y/G flag.
            For Each s In adm.Parameters
                If s.Special_Type <> "a" Then
                    colno = colno + 1
                    s.Value = query_thirdsrc_values(colno)
                Else
                    s.Value = adm_gen_sql_obj(db, s.source, adm, gen_flag1, gen_flag2, 1, , , , , , s1, query_colnames, maxrow, False)
                End If
            Next

            'blank out a perviously completed authority if the name changed but the higher level is the same
            If q_query_change Then
                ' Clearing comes after the flush, so the written record keeps its flags, and
                ' before this row's flags are merged in.
                For i As Short = 1 To UBound(row2)
                    row2(i) = ""
                Next
            End If

            'now determine the Y or G grant for that colname entry
            colno = 0
            ' In the standard regime G overrides Y but Y never downgrades G, so rows giving Y then
            ' G end as G, and G then Y stays G. Any other value leaves the flag unchanged.
            If alt_regime = False Then
                For Each s In adm.Parameters
                    If s.Special_Type = "a" Then
                        colno = colno + 1
                        Select Case s.Value
                            Case "Y"
                                If row2(colno) = "" Then row2(colno) = "Y"
                            Case "G"
                                row2(colno) = "G"
                            Case Else
                        End Select
                    End If
                Next
            End If

            If alt_regime Then
                'special case to handle author (third source) grants
                For i As Short = 1 To UBound(row2)
                    ' Each grant column whose name equals the row's value in column
                    ' alt_thirdsrc_value, ignoring case, becomes G when column
                    ' alt_thirdsrc_criteria holds "yes" in any case, and Y otherwise. Unlike the
                    ' standard regime, a later row can turn G back to Y.
                    If StrComp(row(i), s1(alt_thirdsrc_value), CompareMethod.Text) = 0 Then
                        'this is the name that we want
                        'now determine if grant should be reset
                        If StrComp(s1(alt_thirdsrc_criteria), "yes", CompareMethod.Text) = 0 Then

                            row2(i) = "G"
                        Else
                            row2(i) = "Y"
                        End If
                    End If
                Next
            End If
            ' These values are kept for the comparison with the next row.
            For i As Short = 1 To num_alt_grants
                thirdsrc_values(i) = query_thirdsrc_values(i)
            Next

            ' Every 100 rows the status shows the fetch count, and DoEvents lets the abort button
            ' be clicked. An abort still writes the record accumulated so far at Ending1.
            If sqllines Mod 100 = 0 Then
                fetch_message(stat, qn.GetNumFetches)
                Windows.Forms.Application.DoEvents()
                If abort Then GoTo Ending1
            End If
        Loop
Ending1:
        If sqllines > 0 Then
            ' The last record is written here because inside the loop a record is flushed only
            ' when the next row's third-source values differ.
            adm_populate_grid_auth_outone_xg(db, xg, adm, filter, op_cnt, row2, row, query_thirdsrc_values, outgrants, op_start_action, multi_rows, s1, query_colnames, maxrow)
        End If

Ending:
        ' The query is closed only when execution succeeded; Ending is also where errhandler
        ' resumes.
        If sql_ok And Not qn Is Nothing Then
            qn.CloseQuery()
            qn = Nothing
        End If
Ending2:
        comabort.Enabled = False
        If Not xg Is Nothing Then
            ' Selecting the first row, if any, gives the grid a current row again after its
            ' selection was cleared before loading.
            If xg.DataRows.Count > 0 Then
                xg.CurrentRow = xg.DataRows(0)
            End If
            xg.Visible = True
            stat.Text = format_word("row", sqllines) & " loaded"
        End If
        Exit Sub

errhandler:
        err_msg_simple(FUNCNAME, Err.Description)
        Resume Ending

    End Sub

    ''' <summary>
    ''' Modes "alt" and ADM_MODE_REDEF make the rows read-only; ADM_MODE_REDEF and "new" tag rows
    ''' "new", and any other mode tags them ADM_STATUS_EXISTING. A subobject without a subobj is
    ''' skipped entirely, including its grid. An error is reported and ends the sub, leaving later
    ''' subobjects unfilled.
    ''' </summary>
    Sub adm_populate_subobjects_obj(ByRef db As AQTDatabase, ByRef adm As admobj, ByRef Mode As String)
        Dim s As String
        Dim subobj As admobj
        Dim gen_flag1, gen_flag2 As Boolean

        Dim [readonly] As Boolean
        On Error GoTo errhandler

        [readonly] = (Mode = "alt" Or Mode = ADM_MODE_REDEF)
        For Each so As admsubobj In adm.SubObjects
            subobj = so.subobj
            If subobj Is Nothing Then Continue For

            ' Generates the subobject's four parameter values in the context of the parent adm.
            For i As Short = 1 To 4
                subobj(i) = adm_gen_sql_obj(db, so(i), adm, gen_flag1, gen_flag2)
            Next i

            Dim sub_xg = so.xg

            If sub_xg IsNot Nothing Then
                sub_xg.DataRows.Clear()
                s = so.flattened_object
                ' Null characters are removed before grid_import, which receives Chr(3) and Chr(4)
                ' as its separators.
                s = Replace(s, vbNullChar, "")

                grid_import(sub_xg, Nothing, s, Chr(3), Chr(4), False)

                GridSetColWidth(sub_xg, opt.maxwidthSys(db))
                For Each r As Xceed.Grid.DataRow In sub_xg.DataRows
                    r.Visible = True

                    If Mode = ADM_MODE_REDEF Or Mode = "new" Then
                        r.Tag = "new"
                    Else
                        r.Tag = ADM_STATUS_EXISTING
                    End If
                    If [readonly] Then
                        adm_set_readonly_onerow_xg(db, Mode, r, subobj)
                    End If
                Next
            End If
        Next
        Exit Sub

errhandler:
        err_msg_simple("adm_popsub", Err.Description)
    End Sub

    ''' <summary>
    ''' Empties each subobject grid without touching the subobject data; an error stops at that
    ''' subobject.
    ''' </summary>
    Sub adm_clear_subobjects_obj(ByRef adm As admobj)
        Dim ctl As Xceed.Grid.GridControl

        On Error GoTo errhandler

        For Each so As admsubobj In adm.SubObjects
            ctl = so.xg
            If Not ctl Is Nothing Then ctl.DataRows.Clear()
        Next
        Exit Sub
errhandler:
        err_msg_simple("adm_clear_sub", Err.Description)
    End Sub

    ''' <summary>
    ''' Returns Nothing when adm or admrel is missing or the get_list query text is empty, and in
    ''' that case leaves numrows and numcols as passed in. Before either path runs, the four
    ''' get_list parameters are generated into sql_parms_value. Query text starting with "O" goes
    ''' through adm_get_object_values_odbc, whose rows and sizes are read back from the module-level
    ''' query_results array into a collection of row collections. Any other text goes to
    ''' disp_colinfo_collection, which sets numrows and numcols itself.
    ''' </summary>
    Function adm_get_relobject_list2_obj(ByRef db As AQTDatabase, ByRef adm As admobj, ByRef admrel As admrelobj, ByRef numrows As Integer, ByRef numcols As Short, ByRef stat As ToolStripStatusLabel, ByRef comabort As Button) As Collection
        'uses the list of objects chosen in the admrel object to derive the parameters of the edit target objects so that it can
        'describe the other (source) object with the get_list query in admrel

        'we can do a regular get to obtain the keys for the list of objects

        Dim source_recipient_obj As String 'results of the get_rel_list query against the table of objects
        Dim j, c, i As Short
        Dim sourceno As String
        Dim row As Collection
        Dim gen_flag1, gen_flag2, list_flag As Boolean

        ' Errors jump to Catcherrors, which returns whatever the function value held at that
        ' moment, possibly a partly filled collection.
        On Error GoTo Catcherrors

100:    Dim FUNCNAME As String = "adm_get_rel_list2"

102:    adm_get_relobject_list2_obj = Nothing
104:    If adm Is Nothing Or admrel Is Nothing Then Exit Function

106:    sourceno = admrel.get_list_queryno
108:    source_recipient_obj = adm_get_sql2(db, sourceno)

110:    If Len(source_recipient_obj) <> 0 Then
            'substitute the key value(s) into the objtarg object
112:        For c = 1 To 4
114:            sql_parms_value(c) = adm_gen_sql_obj(db, admrel.get_list_parm(c), adm, gen_flag1, gen_flag2)
116:        Next

118:        If Microsoft.VisualBasic.Left(source_recipient_obj, 1) = "O" Then
120:            adm_get_object_values_odbc(db, source_recipient_obj, sql_parms_value(1), sql_parms_value(2), sql_parms_value(3), sql_parms_value(4), stat, comabort)
122:            adm_get_relobject_list2_obj = New Collection
124:            For j = 1 To query_results_rows
126:                row = New Collection
128:                For i = 1 To query_results_cols
130:                    row.Add(query_results(j, i))
                    Next i
132:                adm_get_relobject_list2_obj.Add(row)
134:            Next
136:            numrows = query_results_rows
138:            numcols = query_results_cols

            Else
140:            adm_get_relobject_list2_obj = disp_colinfo_collection(db, source_recipient_obj, stat, comabort, numrows, numcols, list_flag, True)
            End If
142:        If errmsg <> "" Then
            End If
        End If
144:    If dbug Then
            mod_trace(FUNCNAME, "RelObj=" & admrel.obj_name, " Rows=" & numrows & " Cols=" & numcols, "InParms=" & admrel.get_list_parm(1) & " " & admrel.get_list_parm(2) & " " & admrel.get_list_parm(3), "SQLParms=" & sql_parms_value(1) & " " & sql_parms_value(2) & " " & sql_parms_value(3), "Query=" & sourceno, "Sql=" & clean_text(source_recipient_obj, 50))
        End If
        Exit Function
errhandler:

146:    MsgBox("Error processing: " & source_recipient_obj & vbCrLf & errmsg, MsgBoxStyle.OkOnly)
148:    err_msg_simple(FUNCNAME, Err.Description)
150:
152:    Resume Next
        Exit Function
' Erl gives the last numeric label reached before the failure, which narrows down where in this
' function it happened.
Catcherrors:
        MsgBox(Err.Description & vbCrLf & "in AQT.sysadmin.adm_get_relobject_list2_obj at line " & Erl())
        Exit Function

    End Function

End Module
