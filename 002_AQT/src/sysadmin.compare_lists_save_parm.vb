' Compares the objects of one kind in two schemas, possibly on two connections, by fetching a name
' list from each side, filtering and sorting both, then walking them together like a merge. Each
' name found on only one side is written to the grid and report and may produce a create or drop
' resync script. Names found on both sides are handed to adm_compare_xg for a detailed comparison.
' Shared module state carries across calls: errmsg, abort, abort2, pause, batchmode and
' sql_parms_value. A second routine turns one parameter's attributes into the "(n=...,key=value)"
' text used when saving parameters.
Imports Microsoft.Win32

Imports System.Data.Odbc
Imports System.Net.Mail
Imports Xceed.Grid
Imports Xceed.Grid.DataCard
Imports Xceed.Grid.Editors
Imports System.Runtime.CompilerServices
Imports System.Web
Imports Syncfusion.Edit
Imports Syncfusion.Diagram
Imports Syncfusion.XlsIO
Imports Xceed.Chart.Standard
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Gantt
Imports System.Math
Imports System.Collections.Generic
Imports System.ComponentModel


Partial Module sysadmin

    '--------------------------------------------------------------
    Public Sub adm_compare_mult_xg(ByRef db() As AQTDatabase, ByRef action_number() As Short, ByRef adm() As admobj, ByRef xg As Xceed.Grid.GridControl, ByRef ca As Button, ByRef stat As ToolStripStatusLabel, ByRef compare_obj() As admobj, objcomp As aqtobjcomp)

        '--------------------------------------------------------------
        ' Compare sorted 2 lists of objects
        '--------------------------------------------------------------
        Dim eof1, eof2 As Boolean
        ' e1 and e2 say whether the next pass must advance list 1 or list 2. compdone1 and
        ' compdone2 say which side or sides the current pass has handled.
        Dim e1, e2 As Boolean
        Dim compdone1, compdone2 As Boolean
        Dim i As Short
        Dim num1, num2 As Integer
        Dim objname1, objname2 As String
        Dim objname, cmd1 As String
        Dim list_errmsg As String
        Dim compare_result As Short
        Dim okk, odbc1, odbc2 As Boolean
        Dim slist1, slist2 As Collection
        Dim errmsg2 As String

        Dim schema1_diff_title As String
        Dim schema2_diff_title As String = ""
        Dim objname0 As String = ""

        Dim diff_current As Boolean

        Dim adm_object_temp As admobj
        Dim create_objname As String
        Dim drop_objname As String

        Dim count_same As Integer
        Dim count_diff As Integer
        Dim count_totdiffs As Integer
        Dim count_notinschema As Integer
        Dim resync_stats As String

        Dim action_name As String
        Dim trace_method As String

        Dim filt As String
        Dim check_filter As Boolean
        Dim ignorecase As Boolean

        Dim objschema1, objschema2 As String
        Dim comp_objname As String
        Dim diff_dbname As String

        Dim resync_schema As String
        Dim repfile_has_parms As Boolean
        Dim resfile_has_parms As Boolean

        Dim rep1 As String = ""
        Dim rep2 As String = ""
        Dim cmp As String

        ' Any runtime error jumps to Err_Handler, which reports it and resumes at Get_Out, so the
        ' cursor, status text and report summary are still finalised.
        On Error GoTo Err_Handler

        trace_method = "adm_compare_mult"

        ' Both flags start True so the first pass reads the first element of each list.
        e1 = True
        e2 = True

        ' errmsg is shared with the called routines. The list fetches below leave their error text
        ' in it, and a non-empty value at Get_Out replaces the summary in the status bar.
        errmsg = ""
        abort = False
        pause = False

        objschema1 = Trim(objcomp.schema(0))
        objschema2 = Trim(objcomp.schema(1))

        comp_objname = objcomp.objname
        filt = objcomp.filt
        ' The text "Filter objects" counts as no filter, so a box still showing that text does not
        ' restrict the lists.
        check_filter = Len(filt) > 0 And filt <> "Filter objects"

        ' The report name is resolved with only the schema and an empty object name. If a "<"
        ' remains, the name still holds a per-object parameter, so a separate report is written
        ' for each object inside the loop instead of one file for the whole run.
        objcomp.report_filename_actual = export_replace_parms(objcomp.report_filename, objschema1, "", "", True)
        repfile_has_parms = objcomp.report_filename_actual.Contains("<")

        ' The resync file is named after the schema that would be altered: schema1 when
        ' resync_schema1 is set, otherwise schema2.
        If objcomp.resync_schema1 Then
            resync_schema = objschema1
        Else
            resync_schema = objschema2
        End If

        objcomp.resync_file_actual = export_replace_parms(objcomp.resync_file, resync_schema, "", "", True)
        resfile_has_parms = objcomp.resync_file_actual.Contains("<")

        '============================================================
        objname1 = ""
        objname2 = ""
        list_errmsg = ""
        cmd1 = ""

        slist1 = Nothing
        slist2 = Nothing
        num1 = 0
        num2 = 0

        ignorecase = objcomp.ignorecase ' Do comparisons ignore case?
        diff_dbname = objcomp.dbname(1)

        pause = False

        '============================================================
        ' Get the list-query of each side
        '============================================================
        Dim sql(1) As String

        ' Both admin entries and both list queries must exist. If either is missing, errmsg is set
        ' and everything up to Get_Out is skipped, so nothing is fetched or written.
        For i = 0 To 1
            If adm(i) Is Nothing Then
                errmsg = "Admin entry undefined"
                GoTo Get_Out
            End If
            sql(i) = adm_get_sql2(db(i), adm(i).List_Query)
            If sql(i) = "" Then
                errmsg = "No list-query defined for " & db(i).name
                GoTo Get_Out
            End If
        Next i

        ' A non-empty dbname(1) points the second list query at that database, so two databases on
        ' the same connection can be compared.
        If diff_dbname <> "" Then
            sql(1) = change_sql_database(db(1), sql(1), diff_dbname, "")
        End If

        Dim objname_xg1_root As String
        Dim objname_xg2_root As String

        ' The list queries serve either as SQL or, when they begin with "O", as a marker for the
        ' ODBC catalog. "OT" lists tables and "OV" lists views.
        objname_xg1_root = sql(0)
        objname_xg2_root = sql(1)

        ' The ODBC catalog is used when the connection is flagged for ODBC or when the list query
        ' begins with "O". If the query is another "O" value, cmd1 keeps its earlier value, which
        ' is "" on the first side.
        odbc1 = db(0).useodbc Or (Left(objname_xg1_root, 1) = "O")
        odbc2 = db(1).useodbc Or (Left(objname_xg2_root, 1) = "O")

        ' write title of difference in the report

        If Len(db(0).dbms_owner) > 0 Then
            schema1_diff_title = "Schema " & objschema1
        Else
            schema1_diff_title = "All " & adm_get_object_title_plural(adm(0).title)
        End If

        ' The second title is built only when db(1) exists. Without an owner, the title becomes
        ' "All" plus the plural object title instead of the schema name.
        If Not db(1) Is Nothing Then
            If Len(db(1).dbms_owner) > 0 Then
                schema2_diff_title = "Schema " & objschema2
            Else
                schema2_diff_title = "All " & adm_get_object_title_plural(adm(1).title)
            End If
        End If

        ' In single-report mode the file is cleared unless appending is requested, and the title
        ' is written once before any object is compared.
        If objcomp.report_filename_actual <> "" And repfile_has_parms = False Then
            If objcomp.fileappend = False Then
                DeleteFile(objcomp.report_filename_actual)
            End If
            adm_compare_do_report_title_obj(objcomp.report_filename_actual, compare_obj, filt, comp_objname, schema1_diff_title, schema2_diff_title, db(0).name, db(1).name, True, objcomp, True)
        End If

        schema1_diff_title = schema1_diff_title & " in "
        schema2_diff_title = schema2_diff_title & " in "

        '------------------------------------
        If objcomp.gen_resync And resfile_has_parms = False Then
            ' A fully resolved resync file is deleted once here. Per-object resync files are
            ' deleted one by one inside the loop instead.
            DeleteFile(objcomp.resync_file_actual)
        End If
        '------------------------------------

        action_name = "Fetching object-list...."
        If Not stat Is Nothing Then stat.Text = action_name
        If dbug Then mod_trace(trace_method, action_name, "", "", "", "", "", "", "")
        DoEvents()

        '============================================================
        ' Get object list in schema1
        '============================================================
        If odbc1 Then

            ' The schema is passed as the owner filter only when the connection has a dbms_owner.
            ' Otherwise an empty name is passed.
            If Len(db(0).dbms_owner) > 0 Then
                objname = objschema1
            Else
                objname = ""
            End If

            If objname_xg1_root = "OT" Then cmd1 = "TABLE"
            If objname_xg1_root = "OV" Then cmd1 = "VIEW"
            slist1 = GetODBCTables_coll(db(0), cmd1, objname, okk)
            list_errmsg = errmsg
        Else
            ' The non-ODBC list query reads the schema from sql_parms_value(1), so it must be set
            ' just before the fetch. The second side overwrites it later.
            sql_parms_value(1) = objschema1
            slist1 = get_data_into_collection(db(0), objname_xg1_root, DLIM, stat, ca, okk, False)
            list_errmsg = errmsg
        End If

        ' okk holds the result of the latest fetch. If the first list fails, the second list is
        ' never fetched and control falls through to Get_Out.
        If okk = False Then
            errmsg = "Error getting object-list for schema " & objschema1 & " for database " & db(0).name & ": " & list_errmsg
        Else
            If Not ca Is Nothing Then
                ca.Enabled = True
                Application.DoEvents()
            End If

            If odbc2 Then

                If Len(db(1).dbms_owner) > 0 Then
                    objname = objschema2
                Else
                    objname = ""
                End If

                If objname_xg2_root = "OT" Then cmd1 = "TABLE"
                If objname_xg2_root = "OV" Then cmd1 = "VIEW"
                slist2 = GetODBCTables_coll(db(1), cmd1, objname, okk)
                list_errmsg = errmsg
            Else
                sql_parms_value(1) = objschema2
                slist2 = get_data_into_collection(db(1), objname_xg2_root, DLIM, stat, ca, okk, False)
                list_errmsg = errmsg
            End If

            If okk = False Then
                errmsg = "Error getting object-list for schema " & objschema2 & " for database " & db(1).name & ": " & list_errmsg
            Else

                action_name = "Sorting object-lists...."
                If Not stat Is Nothing Then stat.Text = action_name
                If dbug Then mod_trace(trace_method, action_name, "", "", "", "", "", "", "")
                DoEvents()

                ' Filtering happens before sorting, so only the names that pass the filter are
                ' sorted and merged.
                If check_filter Then
                    slist1 = collection_filter(slist1, filt)
                    slist2 = collection_filter(slist2, filt)
                End If

                ' Both lists are sorted with the same ignorecase flag that String.Compare uses in
                ' the loop. The merge needs both lists in the order that comparison expects, or
                ' matching names would be reported as missing on both sides.
                slist1 = collection_sort(slist1, ignorecase)
                slist2 = collection_sort(slist2, ignorecase)

                '============================================================

                If Not batchmode Then
                    Cursor.Current = Cursors.WaitCursor
                End If

                If Not ca Is Nothing Then
                    ca.Enabled = True
                End If

                action_name = "Comparing...."
                If Not stat Is Nothing Then stat.Text = action_name
                If dbug Then mod_trace(trace_method, action_name, "", "", "", "", "", "", "")

                DoEvents()

                ' Besides the exit when both lists are exhausted, the loop also stops as soon as
                ' abort, abort2 or pause is set, leaving the rest of the lists unprocessed.
                Do Until abort = True Or abort2 = True Or pause = True

                    ' Only a list flagged in the previous pass advances. At the end of a list,
                    ' objname1 or objname2 keeps its last value, and the eof flags decide what
                    ' happens.
                    If e1 = True Then
                        num1 = num1 + 1
                        eof1 = (num1 > slist1.Count)
                        If eof1 = False Then
                            objname1 = CStr(slist1(num1))
                            objname0 = objname1
                        End If
                    End If
                    If e2 = True Then
                        num2 = num2 + 1
                        eof2 = (num2 > slist2.Count)
                        If eof2 = False Then
                            objname2 = CStr(slist2(num2))
                            objname0 = objname2
                        End If
                    End If

                    If Not ca Is Nothing Then
                        ca.Enabled = True
                    End If

                    If Not batchmode Then
                        Cursor.Current = Cursors.WaitCursor
                    End If

                    ' We are done if both lists are at their end
                    If eof1 And eof2 Then Exit Do

                    ' Flags are cleared each pass, and only the branch chosen below sets them
                    ' again.
                    e1 = False
                    e2 = False
                    diff_current = False

                    ' Example: with list 1 = A, C and list 2 = B, C, pass 1 gives A < B, so A is
                    ' missing in schema 2 and only list 1 advances. Pass 2 gives C > B, so B is
                    ' missing in schema 1 and only list 2 advances. Pass 3 finds C equal on both
                    ' sides, so it is compared and both lists advance.
                    compare_result = String.Compare(objname1, objname2, ignorecase)

                    ' if list1 is at its end, then anything left in list2 is missing in schema1

                    If eof1 Then
                        ' When one list is exhausted, every name left in the other list is treated
                        ' as missing from the exhausted side, whatever compare_result says.
                        compdone2 = True
                        compdone1 = False
                    Else
                        If eof2 Then
                            compdone1 = True
                            compdone2 = False
                        Else
                            If compare_result < 0 Then
                                ' Table missing in set 2
                                compdone1 = True
                                compdone2 = False
                            Else
                                If compare_result > 0 Then
                                    ' Table missing in set 1
                                    compdone2 = True
                                    compdone1 = False
                                Else
                                    compdone1 = True
                                    compdone2 = True
                                End If
                            End If
                        End If
                    End If

                    If compdone1 Then
                        e1 = True
                    End If

                    If compdone2 Then
                        e2 = True
                    End If

                    ' objname0 is the name of the current object, taken from list 2 whenever that
                    ' side is involved. It fills the object parameter in per-object file names.
                    If compdone2 Then objname0 = objname2 Else objname0 = objname1

                    ' In per-object mode each object gets its own resync file, which is deleted
                    ' here so that this object's script starts fresh.
                    If objcomp.gen_resync And resfile_has_parms Then

                        objcomp.resync_file_actual = export_replace_parms(objcomp.resync_file, resync_schema, objname0, "", False)
                        DeleteFile(objcomp.resync_file_actual)

                    End If

                    ' Each per-object report is recreated and titled with the qualified names of
                    ' the object on both sides before results are written to it.
                    If repfile_has_parms Then

                        objcomp.report_filename_actual = export_replace_parms(objcomp.report_filename, objschema1, objname0, "", False)
                        DeleteFile(objcomp.report_filename_actual)

                        schema1_diff_title = get_tabname(db(0), objschema1, objname0, False, "", False, False, "")
                        schema2_diff_title = get_tabname(db(1), objschema2, objname0, False, "", False, False, "")

                        adm_compare_do_report_title_obj(objcomp.report_filename_actual, compare_obj, "", comp_objname, schema1_diff_title, schema2_diff_title, db(0).name, db(1).name, False, objcomp, True)

                    End If

                    If compdone1 = False And compdone2 = False Then
                        GoTo end_of_loop1
                    End If

                    ' This count rises for every object name processed, matched or not. In the A,C
                    ' / B,C example it ends at 3: one compared pair and two names missing on the
                    ' other side.
                    count_totdiffs = count_totdiffs + 1

                    objname0 = objname1

                    If compdone1 = True And compdone2 = False Then

                        cmp = ""

                        ' An empty second name puts the object only in the schema 1 column of the
                        ' grid.
                        adm_compare_set_result_xg(objname1, cmp, xg, compare_obj)

                        errmsg2 = "Table not in Schema2"
                        count_notinschema = count_notinschema + 1
                        diff_current = True

                        If objcomp.report_filename_actual <> "" Then
                            rep1 = get_tabname(db(0), objschema1, objname1, False, "", False, False, "")
                            rep2 = ""
                            ' The report line leaves rep2 empty to mark the object as absent from
                            ' schema 2.
                            adm_compare_do_report_obj(adm(0), rep1, rep2, compare_obj, objcomp.report_filename_actual, objcomp)
                        End If

                        If objcomp.gen_resync Then
                            If objcomp.resync_schema1 Then
                                ' The object exists only in schema 1. If schema 1 is the resync
                                ' target, the script can drop it there. Otherwise the script can
                                ' create it in schema 2.
                                If objcomp.resync_drop Then
                                    ' drop table from schema1
                                    adm(0).Set_Schema_Name(db(0), objschema1, objname1)
                                    ' Set_Schema_Name points adm(0) at the object before the drop
                                    ' script is generated from it.
                                    adm_compare_generate_resync("d", db(0), adm(0), objcomp, Nothing,
                                    "", "", Nothing, True, True)
                                End If
                            Else
                                If objcomp.resync_create Then
                                    ' create table in schema2 from table in schema1

                                    create_objname = get_tabname(db(0), objschema1, objname1, True, "", False, False, "")

                                    ' The order matters here. Load the parameters and definition
                                    ' of the schema 1 object, copy it into an object shaped for
                                    ' db(1), swap the schema name inside its parameters, retarget
                                    ' it to schema 2, and only then generate the create script.
                                    adm_set_object_parms_obj(adm(0), objschema1, objname1, create_objname, "", "", "", "", "")

                                    adm_get_object_values_obj(db(0), adm(0), stat, ca, True, False, False, "", False, False)

                                    adm_object_temp = adm_resync_copy(db(1), adm(1), db(0), adm(0))

                                    adm_replace_schemaname_in_parms(adm_object_temp, objschema1, objschema2)

                                    adm_object_temp.Set_Schema_Name(db(1), objschema2, objname1)

                                    adm_compare_generate_resync("c", db(1), adm_object_temp, objcomp, Nothing,
                                    "", "", db(0), True, True)

                                End If
                            End If

                        End If

                    End If

                    If compdone2 = True And compdone1 = False Then

                        cmp = ""
                        ' An empty first name puts the object only in the schema 2 column of the
                        ' grid.
                        adm_compare_set_result_xg(cmp, objname2, xg, compare_obj)

                        objname0 = objname2

                        errmsg2 = "Table not in Schema1"
                        count_notinschema = count_notinschema + 1
                        diff_current = True

                        If objcomp.report_filename_actual <> "" Then
                            rep1 = ""
                            rep2 = get_tabname(db(1), objschema2, objname2, False, "", False, False, "")
                            ' The report line leaves rep1 empty to mark the object as absent from
                            ' schema 1.
                            adm_compare_do_report_obj(adm(0), rep1, rep2, compare_obj, objcomp.report_filename_actual, objcomp)
                        End If

                        If objcomp.gen_resync Then

                            ' This mirrors the branch above. If schema 1 is the target, the object
                            ' is created there from the schema 2 definition. Otherwise it is
                            ' dropped from schema 2.
                            If objcomp.resync_schema1 Then
                                If objcomp.resync_create Then
                                    ' create table in schema1 from table in schema2

                                    create_objname = get_tabname(db(1), objschema2, objname2, True, "", False, False, "")
                                    ' The definition is read from db(1) and adm(1), copied into an
                                    ' object shaped for db(0), and given schema 1 in place of
                                    ' schema 2 before the create script is generated.
                                    adm_set_object_parms_obj(adm(1), objschema2, objname2, create_objname, "", "", "", "", "")
                                    adm_get_object_values_obj(db(1), adm(1), stat, ca, True, False, False, "", False, False)
                                    adm_object_temp = adm_resync_copy(db(0), adm(0), db(1), adm(1))
                                    adm_replace_schemaname_in_parms(adm_object_temp, objschema2, objschema1)
                                    adm_object_temp.Set_Schema_Name(db(0), objschema1, objname2)
                                    adm_compare_generate_resync("c", db(0), adm_object_temp, objcomp, Nothing,
                                    "", "", db(1), True, True)

                                End If
                            Else
                                If objcomp.resync_drop Then
                                    ' drop table from schema2
                                    adm(1).Set_Schema_Name(db(1), objschema2, objname2)
                                    adm_compare_generate_resync("d", db(1), adm(1), objcomp, Nothing,
                                    "", "", db(1), True, True)
                                End If
                            End If

                        End If

                    End If

                    '============================================================
                    ' Do comparison of 2 objects
                    '============================================================
                    If compdone1 = True And compdone2 = True Then

                        ' Despite their names, create_objname and drop_objname here simply hold
                        ' the qualified names of the matching objects in schema 1 and schema 2.
                        ' They load each side's parameters before the detailed comparison.
                        create_objname = get_tabname(db(0), objschema1, objname1, True, "", False, False, "")
                        adm_set_object_parms_obj(adm(0), objschema1, objname1, create_objname, "", "", "", "", "")
                        drop_objname = get_tabname(db(1), objschema2, objname2, True, "", False, False, "")
                        adm_set_object_parms_obj(adm(1), objschema2, objname2, drop_objname, "", "", "", "", "")

                        ' On connections of type "E" that have a logon database,
                        ' set_sqlserver_database is called for each side before every detailed
                        ' comparison.
                        For i = 0 To 1
                            If db(i).aqt_type = "E" And db(i).logon_database <> "" Then
                                set_sqlserver_database(db(i))
                            End If
                        Next i

                        ' The header flag is cleared for every matched pair, so adm_compare_xg
                        ' starts each object with no resync header marked as written.
                        objcomp.resync_header_written = False
                        ' adm_compare_xg returns True when the two objects match, which counts
                        ' them as the same. False counts them as different.
                        If adm_compare_xg(db, action_number, adm, stat, ca, comp_objname, xg, compare_obj, False, False, objcomp, False, objcomp.report_filename_actual) Then
                            count_same = count_same + 1
                        Else
                            diff_current = True
                            count_diff = count_diff + 1
                        End If
                    End If

                    ' In per-object mode with resync enabled, the current resync statistics are
                    ' appended to that object's report.
                    If objcomp.gen_resync And repfile_has_parms Then
                        save_file(objcomp.report_filename_actual, objcomp.Resync_Stats(), True, True, False, False, False, False)
                    End If

end_of_loop1:
                Loop
            End If
        End If
' This point is reached after the loop, after an early failure, or from the error handler. The
' remaining steps run in every case.
Get_Out:

        If Not batchmode Then
            Cursor.Current = Cursors.Default
        End If

        ' This summary is shown in the status bar unless errmsg holds an error, which takes its
        ' place.
        errmsg2 = count_totdiffs & " objects compared. same=" & count_same & " diff=" & count_diff & " not in other schema=" & count_notinschema

        resync_stats = ""
        If objcomp.gen_resync Then
            resync_stats = objcomp.Resync_Stats()
            errmsg2 = errmsg2 & ". " & resync_stats
        End If

        If errmsg <> "" Then
            errmsg2 = errmsg
        End If

        If Not stat Is Nothing Then
            stat.Text = errmsg2
        End If
        If Not xg Is Nothing Then
            ' The current grid row is cleared.
            xg.CurrentRow = Nothing
        End If

        ' The control passed in as ca is disabled at the end of the run.
        If Not ca Is Nothing Then
            ca.Enabled = False
        End If

        ' The closing summary and resync statistics go only to the single shared report. In
        ' per-object mode they are not written here, and any error text is added to the report
        ' ahead of the summary.
        If objcomp.do_report And objcomp.report_filename_actual <> "" And Not repfile_has_parms Then
            If errmsg <> "" Then
                save_file(objcomp.report_filename_actual, errmsg, True, True, False, False, False, False)
            End If

            ' A line of 50 "=" characters separates the summary from the per-object results above
            ' it.
            action_name = New String("="c, 50) & vbCrLf &
            count_totdiffs & " tables compared. same=" & count_same & " diff=" & count_diff & " not in other schema=" & count_notinschema

            save_file(objcomp.report_filename_actual, action_name, True, True, False, False, False, False)

            save_file(objcomp.report_filename_actual, resync_stats, True, True, False, False, False, False)
        End If

        If batchmode = False Then
            ' The report opens in the editor only in interactive runs where both do_report and
            ' show_report are set.
            If objcomp.do_report And objcomp.report_filename_actual <> "" And objcomp.show_report Then
                edit_file(objcomp.report_filename_actual, Nothing)
            End If
        End If

        ' After a pause, the resync file is not shown, because the lists were only partly
        ' processed.
        If pause = False Then
            adm_show_resync_file(objcomp)
        End If

        Exit Sub

Err_Handler:
        ' err_msg_simple reports the runtime error. Then okk is set to False and cleanup continues
        ' at Get_Out.
        err_msg_simple(trace_method, Err.Description, "")

        okk = False
        GoTo Get_Out

    End Sub


    Function adm_save_parm(ByRef parm_name As String, ByRef parm_id As String, ByRef parm_source As String, ByRef parm_type As String, ByRef parm_dataval As String, ByRef parm_def As String, ByRef parm_mand As Boolean, ByRef parm_ro As Boolean, ByRef parm_dtype As String, ByRef parm_tab As String, ByRef parm_desc As String, ByRef parm_format As String, ByRef parm_altsql As String, ByRef parm_showparm As String, ByRef parm_spectype As String, ByRef parm_showif As String, ByRef parm_enab As String, ByRef parm_alt_enab As String, ByRef parm_comp As String, ByRef parm_warn As String, ByRef parm_crit As String, parm_saveparm As Boolean) As String

        ' Builds "(n=name,key=value,...)" and emits only attributes that differ from their
        ' default. Example: name "x", id "X", not mandatory, tab "2" gives "(n=x,m=n,f=2)",
        ' because the id equals the name when case is ignored.
        Dim tstr As String

        ' Generate parm for a save or update command

        adm_save_parm = "(n=" & parm_name
        ' The id is written only when it differs from the name other than in case, since an id
        ' matching the name adds nothing.
        If parm_id <> "" And StrComp(parm_name, parm_id, CompareMethod.Text) <> 0 Then
            adm_save_parm = adm_save_parm & ",id=" & parm_id
        End If
        If parm_source <> "" Then adm_save_parm = adm_save_parm & ",s=" & parm_source

        If parm_type <> "" Then adm_save_parm = adm_save_parm & ",t=" & parm_type
        If parm_dataval <> "" Then adm_save_parm = adm_save_parm & ",v=" & parm_dataval
        If parm_def <> "" Then adm_save_parm = adm_save_parm & ",def=" & parm_def
        ' Mandatory is the default, so only a non-mandatory parameter writes m=n. Read-only is
        ' written only when True.
        If parm_mand = False Then adm_save_parm = adm_save_parm & ",m=n"
        If parm_ro Then adm_save_parm = adm_save_parm & ",ro=y"

        ' "c" is the default data type and is left out, as is an empty type.
        If parm_dtype <> "" And parm_dtype <> "c" Then adm_save_parm = adm_save_parm & ",d=" & parm_dtype

        ' Val turns the tab value into a number, and non-numeric or empty text becomes 0. Only
        ' values above 1 are written, so "3" gives ",f=3", while "1", "0" and "abc" write nothing.
        tstr = CStr(Val(parm_tab))
        If CDbl(tstr) > 1 Then adm_save_parm = adm_save_parm & ",f=" & tstr

        ' Commas separate the fields of the parameter string. Commas inside these free-text values
        ' are therefore written as "<c>" so they cannot split a field.
        If parm_desc <> "" Then adm_save_parm = adm_save_parm & ",desc=" & Replace(parm_desc, ",", "<c>")
        If parm_format <> "" Then adm_save_parm = adm_save_parm & ",form=" & Replace(parm_format, ",", "<c>")
        If parm_altsql <> "" Then adm_save_parm = adm_save_parm & ",asql=" & Replace(parm_altsql, ",", "<c>")

        ' The show flags "yyyy" count as the default and are left out. A single "n" is expanded to
        ' the four-character form "nnnn".
        tstr = parm_showparm
        If tstr = "yyyy" Then tstr = ""

        If tstr <> "" Then
            If tstr = "n" Then tstr = "nnnn"
            adm_save_parm = adm_save_parm & ",show=" & tstr
        End If

        If parm_spectype <> "" Then
            adm_save_parm = adm_save_parm & ",stype=" & parm_spectype
        End If

        If parm_showif <> "" Then adm_save_parm = adm_save_parm & ",showif=" & parm_showif
        If parm_enab <> "" Then adm_save_parm = adm_save_parm & ",en=" & parm_enab
        If parm_alt_enab <> "" Then adm_save_parm = adm_save_parm & ",alten=" & parm_alt_enab

        ' A comp value of "y" is the default and is left out.
        If parm_comp <> "" And parm_comp <> "y" Then adm_save_parm = adm_save_parm & ",comp=" & parm_comp
        ' Warning and critical values are wrapped in double quotes inside the text. Unlike desc,
        ' their commas are not replaced.
        If parm_warn <> "" Then adm_save_parm = adm_save_parm & ",warn=""" & parm_warn & """"
        If parm_crit <> "" Then adm_save_parm = adm_save_parm & ",crit=""" & parm_crit & """"

        If parm_saveparm Then
            adm_save_parm = adm_save_parm & ",save=y"
        End If

        adm_save_parm = adm_save_parm & ")"


    End Function

End Module
