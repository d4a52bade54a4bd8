' Validation and dispatch helpers for the admin object screens. The check functions scan a grid
' row or a parameter list and build a comma-separated warning naming every offending parameter.
' They also report a 1-based position for the first offender through the ByRef parmno.
' adm_get_one_parm_obj and admin_split_queryno parse action and query specification strings.
' admin_show_object opens the window that matches an action's type. adm_set_readonly_onerow_xg
' applies per-parameter enable conditions to one grid row, and adm_get_relobject_list_obj runs a
' related-object query whose results land in module-level state such as query_results_rows.
Imports System.Math

Partial Module sysadmin

    ''' <summary>
    ''' Only visible columns are checked, and each column's Tag holds its parameter number. parmno
    ''' receives the 1-based column position, not the parameter number. For example, if the third
    ''' column is tagged "5" and parameter 5 is mandatory and empty, parmno becomes 3 and the
    ''' warning names parameter 5.
    ''' </summary>
    Function check_mandatory_grid_xg(ByRef xg As Xceed.Grid.GridControl, ByVal dr As Xceed.Grid.InsertionRow, ByRef adm As admobj, ByRef parmno As Short) As String
        Dim errmsg As String
        Dim i, parmnumber As Short
        Dim blankval As Boolean
        On Error GoTo erh
        errmsg = ""
        check_mandatory_grid_xg = ""
        parmno = 0
        For i = 1 To xg.Columns.Count
            If xg.Columns(i - 1).Visible Then
                parmnumber = Val(xg.Columns(i - 1).Tag)
                If adm.ParmOK(parmnumber) Then
                    If adm.Parameters(parmnumber).mand Then
                        Dim cell_value As String
                        cell_value = CStr(dr.Cells(i - 1).Value)
                        ' A cell counts as not applicable, and is exempt from the mandatory check,
                        ' when either its Tag or its NullText is "n/a".
                        blankval = dr.Cells(i - 1).Tag = "n/a"
                        If dr.Cells(i - 1).NullText = "n/a" Then
                            blankval = True
                        End If
                        If (cell_value = "" Or cell_value Is Nothing) And Not blankval Then
                            errmsg = errmsg & IIf(Len(errmsg) > 0, ", ", "") & adm.Parameters(parmnumber).parmname
                            ' Only the first missing column is recorded, so the caller can move
                            ' focus there while the message still lists all of them.
                            If parmno = 0 Then
                                parmno = i
                            End If
                        End If
                    End If
                End If
            End If
        Next i

        If Len(errmsg) > 0 Then
            Return "Warning: you must supply a value for the following parameters: " & errmsg
        Else
            ' When nothing is missing this returns the empty string set at the top, which callers
            ' can treat as success.
            Return check_mandatory_grid_xg
        End If
        Exit Function
erh:
        err_msg_simple("check_mand_gr", Err.Description, Str(parmno))
        Exit Function
    End Function

    ''' <summary>
    ''' Checks only displayed parameters of type "n"; blank and "n/a" values are skipped. parmno is
    ''' the 1-based position in adm.Parameters, counting hidden parameters too.
    ''' </summary>
    Function check_numeric_obj(ByRef adm As admobj, ByRef parmno As Short) As String
        '----------------------------
        'check that the input parameters are numeric
        '----------------------------
        Dim i As Short
        Dim parmvalue, errmsg, ch As String
        On Error GoTo erh
        check_numeric_obj = ""
        errmsg = ""
        parmno = 0
        ' With no object there is nothing to validate, so the result is an empty string, the same
        ' as success.
        If adm Is Nothing Then Exit Function
        i = 0
        For Each ap As admparm In adm.Parameters
            i += 1
            If ap.DataType = "n" And ap.is_displayed = True Then
                parmvalue = Trim(ap.Value)
                If parmvalue <> "n/a" And parmvalue <> "" Then
                    ' A single trailing K, M or G in either case is dropped before the numeric
                    ' test. For example, "10k" becomes "10" and passes, while "10KB" keeps its
                    ' last character, fails IsNumeric and is reported.
                    ch = UCase(Microsoft.VisualBasic.Right(parmvalue, 1))
                    If ch = "K" Or ch = "M" Or ch = "G" Then
                        parmvalue = Microsoft.VisualBasic.Left(parmvalue, Len(parmvalue) - 1)
                    End If
                    If Not IsNumeric(parmvalue) Then
                        errmsg = errmsg & IIf(Len(errmsg) > 0, ", ", "") & ap.parmname
                        If parmno = 0 Then
                            parmno = i
                        End If
                    End If
                End If
            End If
        Next ap

        If Len(errmsg) > 0 Then
            Return "Warning: the following parameters are not numeric: " & errmsg
        Else
            Return check_numeric_obj
        End If
        Exit Function
erh:
        err_msg_simple("check_num", Err.Description, Str(parmno))
    End Function

    ''' <summary>
    ''' Returns the trimmed text after the first "=" of the first ActionParms entry that begins with
    ''' parm followed by "=", compared without regard to case. For example, parm "table" matches
    ''' "TABLE=abc " and returns "abc". If there is no match, or admact is Nothing, the result is
    ''' "".
    ''' </summary>
    Function adm_get_one_parm_obj(ByRef admact As admactionobj, ByRef parm As String) As String
        '---------------------------
        'Get the value of a parameter out of the action definition
        '---------------------------
        Dim ch As String
        Dim parmsearch, parmvalue As String
        Dim parmstart As Short
        On Error GoTo erh

        adm_get_one_parm_obj = ""
        If admact Is Nothing Then Exit Function

        parmsearch = parm & "="
        For Each s As Object In admact.ActionParms
            ch = s
            ' Requiring the match at position 1 keeps a parameter whose name merely ends with parm
            ' from being picked up.
            If InStr(1, ch, parmsearch, vbTextCompare) = 1 Then
                parmstart = InStr(ch, "=")
                parmvalue = Trim(Microsoft.VisualBasic.Mid(ch, parmstart + 1))
                adm_get_one_parm_obj = parmvalue
                Exit Function
            End If
        Next s

        Exit Function
erh:
        err_msg_simple("adm_get_oneparm", Err.Description, admact.actionno.ToString)
        Exit Function

    End Function
    ''' <summary>
    ''' Looks up the action in the database group and opens the form that matches its action type.
    ''' An unknown type or a missing action opens nothing. right_grid reaches each form as the
    ''' string form of the Boolean.
    ''' </summary>
    Sub admin_show_object(ByRef dbg As AQTDBGroup, ByRef db As AQTDatabase, ByRef pass_parms() As String, ByRef action_number As Short, ByRef Mode As String, ByRef objtype As String, ByVal selected_object As Collection, Optional ByRef link_mode As Boolean = False, Optional ByRef f As dbatab = Nothing, Optional ByVal right_grid As Boolean = False)
        Dim admt As admtab
        Dim admm As admmult
        Dim admsf As admsing
        Dim act As admactionobj
        Dim admcomp As admcompare
        Dim admauth As admauth
        Dim action_type As String
        '--------------------------------------------
        'show an object selected by a line action
        '--------------------------------------------
        On Error GoTo erh

        act = adm_get_action(db.db_group, action_number)
        If act Is Nothing Then Exit Sub
        action_type = act.actiontype
        Select Case action_type
            Case "sing", "index", "pk", "fk"
                admsf = New admsing()
                admsf.setvars(db, action_number, pass_parms, Mode, objtype, act.actiontype, link_mode, CStr(right_grid))
                ' In link mode the single-object form is shown modally, so this call does not
                ' return until the form is closed.
                If link_mode Then
                    admsf.ShowDialog()
                Else
                    admsf.Show()
                    admsf.Activate()
                    admsf.do_resize()

                End If
            Case "tab"
                admt = New admtab()
                admt.setvars(db, action_number, pass_parms, Mode, objtype, CStr(right_grid))
                admt.Show()
                admt.Activate()
            Case "mult"
                admm = New admmult
                ' From the middle grid, the multi-object form receives the table grid, the current
                ' filter text and the favourites and schema state of f. From the right grid, it
                ' receives the data grid with an empty filter and fixed flags. Both paths require
                ' f to be supplied.
                If Not right_grid Then
                    admm.setvars(db, action_number, pass_parms, objtype, False, f.getxgtab, f.txtfilter.Text, f.fav_displayed, f.MiddleGridHasSchemas, selected_object, CStr(right_grid))
                Else
                    admm.setvars(db, action_number, pass_parms, objtype, False, f.getxgdata, "", False, True, selected_object, CStr(right_grid))
                End If
                admm.Show()
                admm.Activate()
            Case "comp"
                admcomp = New admcompare()
                ' The compare form is shown only when setvars reports success.
                If admcomp.setvars(db, action_number, pass_parms, f.txtfilter.Text, CStr(right_grid)) Then
                    admcomp.Show()
                    admcomp.Activate()
                End If
            Case "auth"
                admauth = New admauth()
                admauth.setvars(db, action_number, pass_parms, f, objtype, CStr(right_grid))
                admauth.Show()
                admauth.Activate()
        End Select
        Exit Sub
erh:
        err_msg_simple("adm_show_object", Err.Description, Str(action_number))
        Exit Sub

    End Sub

    ''' <summary>
    ''' Sets each cell of one row editable or read-only from its parameter's rules and records the
    ''' outcome in the parameter's Is_Enabled. Cells and parameters are paired by position here,
    ''' cell i-1 with parameter i, not by column Tag.
    ''' </summary>
    Sub adm_set_readonly_onerow_xg(ByRef db As AQTDatabase, ByRef Mode As String, ByRef dr As Xceed.Grid.CellRow, ByRef adm As admobj)
        Dim can_set_ro, cell_enabled, samevalue, has_enabler, var_enabled, new_row As Boolean
        Dim i As Short
        Dim cond_generated As String
        Dim ap As admparm
        On Error GoTo erh
        If adm Is Nothing Then Exit Sub

        has_enabler = adm.Has_Enabler

        Dim drtag As String = dr.Tag
        new_row = drtag = "new"
        ' Conditions may refer to other parameters, so the row's current cell values are copied
        ' into the parameters before any condition is generated.
        If has_enabler Then
            'set up the parameter value in case an altenabled or enabled condition requires it
            For i = 1 To adm.Parameters.Count
                If i <= dr.Cells.Count Then
                    CType(adm.Parameters(i), admparm).Value = dr.Cells(i - 1).Value
                End If
            Next i
        End If

        For i = 1 To dr.Cells.Count
            'defer if the parameter has no number
            If adm.ParmOK(i) Then
                ap = adm.Parameters(i)
                'assume the cell is changeable
                can_set_ro = True
                samevalue = False
                var_enabled = True
                ' When an existing row is being altered, Can_Alter is checked first. If it is
                ' false, the cell stays read-only and neither enable condition is evaluated.
                If Not new_row And Mode = "alt" Then
                    can_set_ro = ap.Can_Alter
                    samevalue = True
                End If
                If can_set_ro And has_enabler Then
                    If ap.Enabled <> "" Then

                        ' The Enabled condition applies in every mode. Alt_Enabled below is
                        ' evaluated only for existing rows in "alt" mode, and only if the cell is
                        ' still editable at that point.
                        cond_generated = adm_gen_sql_obj(db, ap.Enabled, adm, False, False)
                        can_set_ro = adm_check_condition(cond_generated, True)
                        var_enabled = can_set_ro
                        samevalue = True
                    End If
                End If
                If can_set_ro And has_enabler And Not new_row And Mode = "alt" Then
                    If ap.Alt_Enabled <> "" Then

                        cond_generated = adm_gen_sql_obj(db, ap.Alt_Enabled, adm, False, False)
                        can_set_ro = adm_check_condition(cond_generated, True)
                        var_enabled = can_set_ro
                        samevalue = True
                    End If
                End If

                If can_set_ro Then
                    CType(dr.Cells(i - 1), Xceed.Grid.Cell).ReadOnly = False
                    CType(dr.Cells(i - 1), Xceed.Grid.Cell).ResetBackColor()
                Else

                    CType(dr.Cells(i - 1), Xceed.Grid.Cell).ReadOnly = True
                    ' Read-only cells are greyed only in alter mode; otherwise they keep the
                    ' default background.
                    If Mode = "alt" Then
                        CType(dr.Cells(i - 1), Xceed.Grid.Cell).BackColor = System.Drawing.SystemColors.ButtonFace
                    Else
                        CType(dr.Cells(i - 1), Xceed.Grid.Cell).ResetBackColor()
                    End If
                End If
                ap.Is_Enabled = var_enabled
            End If
        Next i

        Exit Sub
erh:
        err_msg_simple("adm_set_ro_one", Err.Description, "")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Fetches the SQL for the related object's list query and fills the module-level
    ''' sql_parms_value(1..4) from its four list parameters. The query then runs through the ODBC
    ''' path or the column-info display path, which leave their results in module-level state such
    ''' as query_results_rows. The trace at out runs on success, on an empty query and after an
    ''' error.
    ''' </summary>
    Sub adm_get_relobject_list_obj(ByRef db As AQTDatabase, ByRef adm As admobj, ByRef admr As admrelobj, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef comabort As System.Windows.Forms.Button)
        '---------------------------------
        'get a list of records which are related objects based on some condition - in this case
        '1--alter_display (or other: can_alter) and deferred to the keys grid
        '2--alter_row: the relationship will add new rows to the prikeys grid
        '             if alter_row is on, it will generate a list of related objects as if add_same
        '             is to be applied with each of those new objects
        '             Can_Add and Can_Alter are not considered, as this is not a manual update
        'Return a collection of objects for which the object is to be added
        '2008 jan - can only show one relo query (first one if more than one condition applies)
        '--------------------------------
        Dim i As Short
        Dim objname, get_list_queryno, sqls As String
        Dim RO_ProcName As String = "adm_get_rel_list"
        On Error GoTo erh

        If adm Is Nothing Or admr Is Nothing Then Exit Sub


        get_list_queryno = admr.get_list_queryno
        sqls = adm_get_sql2(db, get_list_queryno)
        ' An empty query text sets the row count to zero, so callers see no related objects, and
        ' skips straight to the trace.
        If Len(sqls) = 0 Then
            query_results_rows = 0
            'should not continue
            GoTo out
        End If
        For i = 1 To 4
            sql_parms_value(i) = adm_gen_sql_obj(db, admr.get_list_parm(i), adm, False, False)
        Next i
        ' SQL text beginning with "O" is sent to the ODBC routine with the four generated
        ' parameter values.
        If Left(sqls, 1) = "O" Then
            'odbc query
            adm_get_object_values_odbc(db, sqls, sql_parms_value(1), sql_parms_value(2), sql_parms_value(3), sql_parms_value(4), stat, comabort)
        Else
            disp_colinfo_array_new(db, sqls, stat, comabort, True)
        End If
out:
        If dbug Then
            mod_trace(RO_ProcName, "RelObj=" & admr.obj_name, " Rows=" & query_results_rows, _
            "InParms=" & admr.get_list_parm(1) & " " & admr.get_list_parm(2) & " " & _
            admr.get_list_parm(3), "SQLParms=" & sql_parms_value(1) & " " & _
            sql_parms_value(2) & " " & sql_parms_value(3), "Sql=" & clean_text(sqls, 50), "", "", "")
        End If
        Exit Sub
erh:
        MsgBox("Error processing: " & sqls & vbCrLf & errmsg)
        err_msg_simple(RO_ProcName, Err.Description, "")
        GoTo out
    End Sub

    ''' <summary>
    ''' Reads the type letter from the second character of qspec: "Q" loads a stored query and "S" a
    ''' system query. The number, an optional ".column" suffix, an optional "(p1,p2,p3)" list and an
    ''' optional ",fn" tail come from the rest. If the number is below 1, sql is left unchanged.
    ''' </summary>
    Sub admin_split_queryno(ByRef db As AQTDatabase, ByRef qspec As String, ByRef sql As String, ByRef colno As Short, ByRef fn As String, ByRef parm1 As String, ByRef parm2 As String, ByRef parm3 As String)
        '---------------------------------
        'take a query specification in the form ^Pnn,fn
        '-- refers to a query no
        'or ^Snn --refers to a built in system query name
        'or ^Tnn refers to a disabled query
        '- return the type and the query reference
        '-- or the function name if it is a function
        ' there will also be 3 possible parameters in comma delimited form inside of parentheses
        '------------------------------
        Dim i, qno, j, k As Short
        Dim ch, qs As String
        Dim pvalue(5) As String
        On Error GoTo erh
        parm1 = ""
        parm2 = ""
        parm3 = ""
        Dim grp As AQTDBGroup
        grp = db.db_group
        qs = Microsoft.VisualBasic.Mid(qspec, 3)
        qs = remove_last_char(qs, ">")
        i = findstring(qs, 1, outlen, ",", True)
        If i > 0 Then
            ' Everything after the comma is returned as the function name, and qs keeps only the
            ' part before it.
            fn = Microsoft.VisualBasic.Mid(qs, i + 1)
            qs = Microsoft.VisualBasic.Left(qs, i - 1)
            qno = Val(Microsoft.VisualBasic.Mid(qspec, 2, i - 2))
        Else
            fn = ""
        End If

        ' For example, qs "12.3(x)" gives ch "x)". If remove_last_char drops the ")", parm1
        ' becomes "x" and qs "12.3". The dot step below then yields colno 3 and qno 12.
        i = InStr(qs, "(")
        'get the input parameters if any and trim then off the end of qs, which can then be converted to numeric
        If i > 0 Then
            ch = Microsoft.VisualBasic.Mid(qs, i + 1)
            ch = remove_last_char(ch, ")")
            qs = Microsoft.VisualBasic.Left(qs, i - 1)
            'look in ch for the parameters to pass
            j = splitup_line_simple(ch, ",", 5, pvalue, True)
            If j > 0 Then
                parm1 = pvalue(1)
            End If
            If j > 1 Then
                parm2 = pvalue(2)
            End If
            If j > 2 Then
                parm3 = pvalue(3)
            End If
        End If
        'if there is a computed column reference, that is '.' followed by digits only, remove before converting
        'default to column 1
        i = InStr(qs, ".")
        If i > 0 Then
            colno = Val(Microsoft.VisualBasic.Mid(qs, i + 1))
            qs = Microsoft.VisualBasic.Left(qs, i - 1)
            qno = Val(Microsoft.VisualBasic.Left(qs, i - 1))
        Else
            qno = Val(qs)
        End If
        ' colno is ByRef and is only overwritten by a ".n" suffix, so a caller's nonzero value is
        ' kept when there is no suffix. Zero defaults to column 1.
        If colno = 0 Then
            colno = 1
        End If
        If qno < 1 Then
            Exit Sub
        End If
        qs = Microsoft.VisualBasic.Mid(qspec, 2, 1)
        If qs = "Q" Then
            ' The first lookup passes True; if it returns nothing, the query is looked up again
            ' with False so that a query that is not enabled can still be used.
            sql = adm_get_query_text(grp, qno, True)
            If sql = "" Then
                'if the query was disabled, get it now
                sql = adm_get_query_text(grp, qno, False)
            End If
        ElseIf qs = "S" Then
            sql = Get_System_Query_Text(db, qno)
        End If
        Exit Sub
erh:
        err_msg_simple("admin_split_query", Err.Description, qspec)
        Exit Sub
    End Sub

End Module
