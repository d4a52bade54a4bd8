' Fills an admin object's parameters either from database queries or from their defaults.
' adm_get_object_values_obj clears the values, then runs each query the object defines and copies
' result columns into the parameters through adm_gen_sql_obj, tracking which parameters hold the
' schema and the name. It then fetches each sub-object into a flattened string and resolves
' $fn(subobj tags. Query results reach it through variables declared outside these methods
' (query_results, query_results_rows, query_results_cols, query_colnames, sql_parms_value,
' errmsg), so each query call must finish before those are read. admin_get_object_defaults_obj
' resets the same fields and refills them from each parameter's DefaultVal.
Option Strict Off
Option Explicit On

Imports System.Text
Imports Microsoft.Win32
Imports Syncfusion
Imports Syncfusion.XlsIO
Imports Xceed.Editors
Imports Xceed.Grid
Imports Xceed.Grid.Viewers
Imports Xceed.Chart.Core
Imports Xceed
Imports Xceed.Chart
Imports Xceed.Chart.Standard
Imports Xceed.Chart.Utilities
Imports Xceed.Grid.Reporting
Imports System.ComponentModel
Imports Syncfusion.Diagram
Imports System.Threading
Imports System.Reflection
Imports System.Environment
Imports System.Data.SqlClient
Imports System.Management

Imports Microsoft.Win32.TaskScheduler

Partial Module sysadmin


    ''' <summary>
    ''' When pop_tab_parms is False, parameters with Name_Parm set keep their current values
    ''' throughout, so the name that identifies the object survives and can feed the queries;
    ''' set_orig also copies query results into Original_Value.
    ''' </summary>
    Public Sub adm_get_object_values_obj(ByRef db As AQTDatabase, ByRef adm As admobj, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As Button, Optional ByRef pop_tab_parms As Boolean = True, Optional ByRef set_orig As Boolean = False, Optional ByRef showmsg As Boolean = False, Optional ByRef basemsg As String = "", Optional ByRef do_not_always_get_subobj As Boolean = False, Optional ByRef replace_ctl_chars As Boolean = False)
        Dim i, j, k As Short, sql As String = ""
        Dim q As Boolean = False, p1 As Boolean, p2 As Boolean, p3 As Boolean
        Dim fn, res As String
        Dim al, n As Short
        Dim t, tz As Single
        Dim fnname As String = "adm_get_object_values"
        Dim parm As admparm
        Dim query As admquery
        Dim subobj As admsubobj
        Dim subadm As admobj
        Dim rset() As String
        Dim ascii As Boolean = False
        Dim qn As Short
        Dim dbgrp As AQTDBGroup
        dbgrp = db.db_group


        ' Start time for the total timing written to the trace at the end.
        t = DateAndTime.Timer

        On Error GoTo errhandler
        If adm Is Nothing Then Exit Sub


        For Each parm In adm.Parameters
            If pop_tab_parms Or parm.Name_Parm = False Then
                parm.Value = ""
            End If
        Next parm
        adm.Schema = ""
        adm.Tname = ""
        adm.fullname = ""
        ' Positions of the schema and name parameters; they are compared with the 1-based counter
        ' n while walking Parameters in order.
        k = adm.Schema_Parmno
        j = adm.Name_Parmno
        If showmsg Then
            If stat IsNot Nothing Then stat.Text = basemsg & "Getting data for the " & LCase(adm.title)
        End If
        qn = 0
        For Each query In adm.queries
            qn = qn + 1
            ' An empty SQL string ends the whole query loop, not just this query.
            sql = query.get_sql(db, dbgrp)

            If Len(sql) = 0 Then Exit For
            al = 0
            q = True
            ' The runif condition is expanded and then checked; when it fails this query is
            ' skipped and no parameter takes a value from it.
            If query.runif <> "" Then
                fn = adm_gen_sql_obj(db, query.runif, adm, p1, p3, 0)
                q = adm_check_condition(fn, True)
                If Not q Then GoTo nextquery
            End If
            ascii = query.query_flag = "ascii"


            ' The four query inputs are expanded into the shared sql_parms_value slots that the
            ' query call reads.
            For n = 1 To 4
                sql_parms_value(n) = adm_gen_sql_obj(db, query(n), adm, p1, p3, 0, , , , , , , , , False)
            Next
            If dbug Then mod_trace(fnname & "---------->", "Objname=" & adm.objname, "Query=" & qn, "InParms=" & query(1) & " " & query(2) & " " & query(3) & " " & query(4), "SQLParms=" & sql_parms_value(1) & " " & sql_parms_value(2) & " " & sql_parms_value(3) & " " & sql_parms_value(4), "SQL=" & query.Query & "=" & clean_text(sql, 100))


            ' SQL starting with "O" is routed to the ODBC call, and errmsg is then cleared so no
            ' stale message is shown afterwards.
            If Left(sql, 1) = "O" Then 'new flag for odbc oject call
                adm_get_object_values_odbc(db, sql, sql_parms_value(1), sql_parms_value(2), sql_parms_value(3), sql_parms_value(4), stat, ca)
                errmsg = ""
            Else
                ' p2 is True unless the flag is "notrim", compared without regard to case.
                p2 = StrComp(query.query_flag, "notrim", CompareMethod.Text) <> 0
                If stat IsNot Nothing Then stat.Text = basemsg & "Getting data for the " & LCase(adm.title)
                ' Lets the status label repaint before the query runs.
                DoEvents()

                disp_colinfo_array_new(db, sql, stat, ca, p2, query.concat, query.concat_delim, query.query_flag, , , , , , ascii)

            End If


            If errmsg <> "" Then
                If stat IsNot Nothing Then stat.Text = errmsg
            End If
            ' With no rows, the column count is zeroed and no parameter is updated from this
            ' query.
            If query_results_rows < 1 Then
                query_results_cols = 0
            Else

                ' rset is 1-based and slot 0 is unused; each row overwrites the previous one, so
                ' with 3 rows only row 3's values remain.
                ReDim rset(query_results_cols)
                For i = 1 To query_results_rows
                    For n = 1 To query_results_cols
                        rset(n) = query_results(i, n)
                    Next
                Next i
                If dbug Then
                    Dim sss As String = ""
                    Dim colname As String
                    For i = 1 To query_results_cols
                        colname = i.ToString
                        ' Falls back to the column number when query_colnames has no entry for
                        ' this column.
                        If (i < query_colnames.Length) Then colname = query_colnames(i)
                        If sss <> "" Then sss &= ","
                        sss &= colname & "=" & rset(i)
                    Next
                    mod_trace(fnname, "Data Values: " & sss)
                End If

                n = 0
                For Each parm In adm.Parameters
                    n = n + 1
                    If pop_tab_parms Or parm.Name_Parm = False Then

                        'pass the relevent value from the result set to the variable if any
                        If parm.showif <> "" Then
                            ' A failed showif gives "0" for type "c" and "" otherwise, clears p1
                            ' and jumps past the source evaluation, so that value is still
                            ' assigned.
                            If Not adm_showif(db, parm.showif) Then
                                If parm.ParmType = "c" Then 'the other datatypes will return "null" if no value and null valueor no value is ok
                                    res = "0"
                                Else
                                    res = ""
                                End If
                                p1 = False
                                GoTo skipit
                            End If
                        End If

                        'NOTE - convert spacial chartacters in the result set to alt codes if appropriate
                        'nove the parm to the available params
                        res = adm_gen_sql_obj(db, parm.source, adm, p1, p3, qn, parm, , , , , rset, query_colnames, query_results_cols, replace_ctl_chars)
skipit:
                        ' p1 comes back True from adm_gen_sql_obj when no value was produced; the
                        ' parameter then keeps its cleared value. al counts the assigned
                        ' parameters for the trace.
                        If Not p1 Then
                            parm.Value = res
                            If set_orig Then parm.Original_Value = res
                            If n = k Then adm.Schema = res
                            If n = j Then adm.Tname = res

                            al = al + 1
                        End If
                    End If
                Next parm

            End If
nextquery:
            If dbug Then mod_trace(fnname & "(end)", "Rows=" & query_results_rows, "Numparms=" & adm.Parameters.Count, "Matches=" & al)
        Next query
        ' With no queries, each parameter's source is evaluated with query number 0; only
        ' non-empty results are assigned, and Original_Value is not set on this path even when
        ' set_orig is True.
        If adm.queries.Count = 0 Then
            'no perm sql to build parms so look for sql in the parms instead
            al = 0
            n = 0
            For Each parm In adm.Parameters
                n = n + 1
                If pop_tab_parms Or parm.Name_Parm = False Then

                    'nove the parm to the available params
                    fn = adm_gen_sql_obj(db, parm.source, adm, p1, p3, 0, parm)
                    If fn <> "" Then
                        parm.Value = fn
                        If n = k Then adm.Schema = fn
                        If n = j Then adm.Tname = fn
                        al = al + 1
                    End If
                End If
            Next parm
            If dbug Then mod_trace(fnname & "(end)", "Objname=" & adm.objname, " No sql, Matches=" & al, "Showif=" & q)


        End If
        tz = DateAndTime.Timer
        For Each subobj In adm.SubObjects
            ' Sub-objects marked compare_this "n" are blanked and not fetched when
            ' do_not_always_get_subobj is set.
            If do_not_always_get_subobj And subobj.compare_this = "n" Then
                subobj.flattened_object = ""
                GoTo nextsub
            End If
            subadm = subobj.subobj
            ' A missing definition is reported and ends the loop, so later sub-objects are not
            ' fetched either.
            If subadm Is Nothing Then
                fn = "no definition for " & subobj.obj_name
                MsgBox(fnname & ": " & fn)
                If dbug Then mod_trace(fnname, fn)
                Exit For
            End If
            ' j is reused as a loop counter here; the name position it held was only needed in the
            ' query loops above.
            For j = 1 To 4
                ' Sub-object inputs are expanded against the parent object and stored into the
                ' sub-object's four slots before it is fetched.
                subadm(j) = adm_gen_sql_obj(db, subobj(j), adm, p1, p3, 0)
            Next
            If showmsg And stat IsNot Nothing Then stat.Text = basemsg & "Getting data for the " & LCase(subadm.title)

            subobj.flattened_object = adm_get_subobject_from_dbs_obj(db, subadm, stat, ca)

nextsub:
        Next subobj
        subadm = Nothing
        tz = DateAndTime.Timer - tz

        'and do any flattened object n fn() tags - $fn(subobj,1234,wv)
        For Each parm In adm.Parameters
            ' Runs after the sub-object loop because these tags read the flattened_object strings
            ' filled there.
            If InStr(1, parm.source, "$fn(subobj", CompareMethod.Text) > 0 Then
                parm.Value = adm_do_flattened_subobj_obj(adm, parm.source)
            End If
        Next parm

        ' The full name is built from whatever schema and name the steps above left, which may be
        ' empty.
        adm.fullname = get_tabname(db, adm.Schema, adm.Tname, True)

        If dbug Then mod_trace(fnname & "(finish)", "Timing tot=" & DateAndTime.Timer - t, "sub=" & tz)

        Exit Sub
errhandler:
        ' Any runtime error is reported with the method name and the method exits, leaving values
        ' partly filled.
        err_msg_simple(fnname, Err.Description)
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Clears values, original values and flattened sub-objects; with clear_values True it stops
    ''' after clearing.
    ''' </summary>
    Public Sub admin_get_object_defaults_obj(ByRef db As AQTDatabase, ByRef adm As admobj, Optional ByRef pop_tab_parms As Boolean = True, Optional ByRef clear_values As Boolean = False)

        Dim i As Short, val As String
        Dim parm As admparm, subobj As admsubobj
        Dim p1, p2 As Boolean
        On Error GoTo errhandler
        If adm Is Nothing Then Exit Sub
        For Each parm In adm.Parameters
            parm.Value = ""
            parm.Original_Value = ""
        Next parm
        adm.Schema = ""
        adm.Tname = ""
        adm.fullname = ""
        For Each subobj In adm.SubObjects
            subobj.flattened_object = ""
        Next subobj
        If clear_values Then Exit Sub
        i = 0
        For Each parm In adm.Parameters
            i = i + 1
            If parm.DefaultVal <> "" Then
                ' The default text is expanded and then passed through adm_unreplace_ctl_chars;
                ' Value and Original_Value get the same result, so the object starts out
                ' unchanged.
                val = adm_gen_sql_obj(db, parm.DefaultVal, adm, p1, p2, 0, , , , , , , , , True)
                val = adm_unreplace_ctl_chars(val)
                parm.Value = val
                parm.Original_Value = val
                ' i is the 1-based parameter position, matched against the schema and name
                ' positions as in the query path.
                If i = adm.Schema_Parmno Then adm.Schema = val
                If i = adm.Name_Parmno Then adm.Tname = val
            End If
        Next
        ' Unlike the query path, get_tabname is called here with False.
        adm.fullname = get_tabname(db, adm.Schema, adm.Tname, False)
        Exit Sub
errhandler:

        err_msg_simple("adm_get_obj_def", Err.Description)
    End Sub
End Module
