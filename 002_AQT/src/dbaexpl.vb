' Shows stored explain plans for the current database. load_cmbexpl fills cmbexpl with plan
' identifiers, and each change of selection runs get_cost, get_explain and get_sql, which fill
' txtcost, the xgex grid and txtsql for that identifier. Each query sent to the database is either
' built for its aqt_type or taken from a group-configured system query, then passed through
' replace_sql_parms, which fills <schema>, <queryno> and each ? with the quoted identifier. xgdet
' mirrors the current xgex row as column/value pairs. For aqt_type "D" the form also writes and
' runs batch files for the DB2 index advisor and explain formatter, and keeps the temp file names
' in fields so FormClosed can delete them.
Option Strict Off
Option Explicit On
Imports System.IO
Imports Xceed.Grid.Collections

Friend Class dbaexpl
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Never assigned in this form, so it must be set before the form loads; dbaexpl_Load reads it
    ''' at once.
    ''' </summary>
    Public db As AQTDatabase

    ''' <summary>
    ''' Both flags are set in dbaexpl_Load from aqt_type "O" and "D". is_db2 decides whether the SQL
    ''' option frame and the advisor and formatter buttons are visible.
    ''' </summary>
    Dim is_oracle As Boolean
    Dim is_db2 As Boolean
    ''' <summary>
    ''' True for "O", for "D", or when the group has an explain_cost query; it gates get_cost on
    ''' each selection and the visibility of txtcost.
    ''' </summary>
    Dim showcost As Boolean
    ''' <summary>
    ''' Temp file holding the statement given to the index advisor; only comadv_Click sets it.
    ''' </summary>
    Dim fname2 As String
    ''' <summary>
    ''' Temp batch file path, shared by comadv_Click and comex_Click.
    ''' </summary>
    Dim fname As String
    ''' <summary>
    ''' Output file that the batch writes and the editor then opens.
    ''' </summary>
    Dim fname3 As String
    ''' <summary>
    ''' Set once either batch tool has started, so FormClosed knows to delete the temp files.
    ''' </summary>
    Dim doneadv As Boolean
    ''' <summary>
    ''' True while dbaexpl_Load runs. cmbq_SelectedIndexChanged and xgdet_Load return early while it
    ''' is set, because filling cmbq and cmbexpl fires their events before the form is ready.
    ''' </summary>
    Dim loading As Boolean
    ''' <summary>
    ''' Set only for aqt_type "3": the plan table name, qualified by db2390_plan_schema, used by
    ''' load_cmbexpl and comdelthis_Click.
    ''' </summary>
    Dim db2390_plan_table As String
    ''' <summary>
    ''' replace_sql_parms puts this schema plus a dot in place of &lt;schema&gt; for type "3"; type
    ''' "D" overrides it.
    ''' </summary>
    Dim db2390_plan_schema As String
    ''' <summary>
    ''' Zero-based cmbq position. get_explain adds 1 to read the one-based expl_queries, and a
    ''' negative value skips the explain query.
    ''' </summary>
    Dim optexplq As Short

    Private Sub get_cost(ByRef id As String)

        On Error GoTo get_cost_err
        Dim sql As String
        sql = ""
        ' A group-level cost query overrides the built-in SQL for every type.
        If db.db_group.explain_cost > 0 Then
            sql = Get_System_Query(db, db.db_group.explain_cost).text
        Else
            Select Case db.aqt_type
                Case "O"
                    ' The root row (id=0) of the statement is read, and its first column,
                    ' position, is what is shown as the cost.
                    sql = "select position, optimizer from plan_table where statement_id='" & Replace(id, "'", "''") & "' and id=0"
                ' Type "3" has no cost query, so the sub leaves txtcost and lblmsg as they were.
                Case "3"
                    Exit Sub
                Case "D"
                    ' <schema> is filled by replace_sql_parms below.
                    sql = "Select trunc(TOTAL_COST,2) from <schema>EXPLAIN_STATEMENT WHERE EXPLAIN_TIME='" & Replace(id, "'", "''") & "' AND EXPLAIN_LEVEL = 'P'"

            End Select
        End If
        sql = replace_sql_parms(db, sql, id)
        disp_colinfo_array_new(db, sql, ToolStripStatusLabel1, comabort, applyreplace:=True)
        ' The first value of the result is query_results(1, 1). A blank value gives a blank cost,
        ' not 0.
        If query_results_rows > 0 AndAlso Trim(query_results(1, 1) & "") <> "" Then
            ' For example, Val("12345.678") is shown as 12,345.68.
            txtcost.Text = VB6Format(Val(query_results(1, 1)), "###,###,###.00")
        Else
            txtcost.Text = ""
        End If
        ' Only type "O" explains a blank cost; any other case clears the message.
        If db.aqt_type = "O" And txtcost.Text = "" Then
            lblmsg.Text = "The COST is blank because Oracle is using RULES-based optimisation, rather than COST-based. See HELP for a discussion on this."
        Else
            lblmsg.Text = ""
        End If
        Exit Sub
get_cost_err:
        err_msg_simple("get_cost", Err.Description)
    End Sub
    ''' <summary>
    ''' Runs one of three fixed explain-table queries, chosen by index, for the explain time id and
    ''' puts the result in xgex: 0 is the instance row, 1 the objects used, 2 the plan steps.
    ''' </summary>
    Private Sub get_db2_explain(ByRef index As Short, ByRef id As String)

        Dim proc_name As String = "dbaexlp > get_db2_explain"
        Try
            Dim sql As String = ""
            Dim error_occurred As Boolean = False
            Dim dummy As String = ""
            Select Case index
                Case 0
                    sql = "select * from <schema>EXPLAIN_INSTANCE where explain_time=?"
                Case 1
                    sql = "select OBJECT_SCHEMA, OBJECT_NAME, OBJECT_TYPE, STATISTICS_TIME, COLUMN_COUNT, ROW_COUNT  from <schema>explain_object where explain_time=?"
                Case 2

                    ' Each stream row becomes one step. A source of -1 means the input is a table,
                    ' shown as schema.name; otherwise the input is named as the source step. Rows
                    ' are ordered by the fourth column, the cumulative cost.
                    sql = "SELECT  s.target_id as ""Step Id"", NOP.OPERATOR_TYPE as ""Step Type"", case S.SOURCE_ID when -1 then s.object_schema || '.' || s.object_name else 'Step '  || char(S.SOURCE_ID) end AS ""Step Input"",  TRUNC(NOP.TOTAL_COST,2) AS ""Cummulative Cost"", S.COLUMN_NAMES as ""Columns input to step"", trunc(S.STREAM_COUNT,1) as ""Estimated Rows input to step"" FROM     <schema>EXPLAIN_STREAM S  LEFT OUTER JOIN <schema>EXPLAIN_OPERATOR POP ON S.SOURCE_ID=POP.OPERATOR_ID AND S.EXPLAIN_TIME=POP.EXPLAIN_TIME  LEFT OUTER JOIN <schema>EXPLAIN_OPERATOR NOP ON S.EXPLAIN_TIME=NOP.EXPLAIN_TIME AND S.TARGET_ID=NOP.OPERATOR_ID WHERE S.EXPLAIN_TIME = ? order by 4"

            End Select

            ' The id is quoted into each ? here, with single quotes doubled, so replace_sql_parms
            ' then only has <schema> and <queryno> left to fill.
            sql = Replace(sql, "?", "'" & Replace(id, "'", "''") & "'")
            sql = replace_sql_parms(db, sql, id)
            If dbug Then mod_trace("explain", "---------->")
            do_sql_new(db, sql, proc_name, 100, 100, xgex, "Y", error_occurred, dummy, 0, False, ToolStripStatusLabel1, comabort)
            ' Any text left in dummy by do_sql_new is shown in the status bar.
            If Len(dummy) > 0 Then ToolStripStatusLabel1.Text = dummy

        Catch ex As System.Exception
            err_msg_simple(proc_name, ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Fills txtsql with the statement text for an explain id. For type "D" the text comes from the
    ''' explain tables; for other types it comes from the SQL history.
    ''' </summary>
    Private Sub get_sql(ByRef explainid As String)
        Dim sql As String
        Dim exptype As String
        On Error GoTo get_sql_err
        txtsql.Text = ""
        ' An empty id leaves txtsql cleared.
        If explainid = "" Then Exit Sub
        If db.aqt_type = "D" Then
            ' Option 2 reads the instance remarks. Option 0 reads the EXPLAIN_STATEMENT row at
            ' level 'O' and option 1 the row at level 'P'.
            If _optsql_2.Checked Then
                sql = "Select REMARKS from <schema>EXPLAIN_INSTANCE WHERE explain_time='" & Replace(explainid, "'", "''") & "'"
            Else
                If _optsql_0.Checked Then
                    exptype = "O"
                Else
                    exptype = "P"
                End If
                sql = "Select STATEMENT_TEXT from <schema>EXPLAIN_STATEMENT WHERE EXPLAIN_LEVEL = '" & exptype & _
                "' AND explain_time='" & Replace(explainid, "'", "''") & "'"
            End If
            sql = replace_sql_parms(db, sql, explainid)
            disp_colinfo_array_new(db, sql, ToolStripStatusLabel1, comabort, applyreplace:=True)
            If query_results_rows > 0 Then txtsql.Text = query_results(1, 1)


        Else
            ' An id that matches SQLHistory.expl uses its sqltext directly; any other id is looked
            ' up in the history by explain id.
            If explainid = SQLHistory.expl Then
                txtsql.Text = SQLHistory.sqltext
            Else
                txtsql.Text = history_get_sql_with_explainid(explainid)
            End If
        End If


        Exit Sub
get_sql_err:
        err_msg_simple("get_sql", Err.Description)
    End Sub
    ''' <summary>
    ''' Refills cmbexpl with plan identifiers in descending order and selects the first. That
    ''' selection raises cmbexpl_SelectedIndexChanged and so loads its cost, plan and SQL.
    ''' </summary>
    Private Sub load_cmbexpl()
        Dim sql As String
        Dim j As Short
        Dim pt As Short

        Dim proc_name As String = "dbaexlp > load_cmbexpl"
        Try
            sql = ""
            ' pt records the last step reached and is passed to err_msg_simple, so an error report
            ' shows where it failed.
            pt = 0
            cmbexpl.Items.Clear()
            If db.db_group.explain_list > 0 Then
                pt = 2
                sql = Get_System_Query(db, db.db_group.explain_list).text
            Else
                pt = 3
                Select Case db.aqt_type
                    Case "O"
                        sql = "select distinct statement_id from plan_table where statement_id like 'aqt%' order by 1 desc"
                    Case "3"
                        ' queryno limits the list to plans saved under the configured query
                        ' number.
                        sql = "select distinct char(timestamp) from " & db2390_plan_table & " where queryno = " & opt.db2explain_queryno(db) & " order by 1 desc"
                    Case "D"
                        sql = "select distinct char(EXPLAIN_TIME) from <schema>EXPLAIN_STATEMENT where queryno = " & opt.db2explain_queryno(db) & " order by 1 desc"
                    Case "C"
                        sql = "select distinct SECTION from " & opt.idms_access_plan_name.value & " order by 1 desc"
                End Select
            End If

            pt = 4
            sql = replace_sql_parms(db, sql, "")

            pt = 5
            disp_colinfo_array_new(db, sql, ToolStripStatusLabel1, comabort, applyreplace:=True)
            pt = 6
            For j = 1 To query_results_rows
                ' Blank entries are skipped, so each item is a usable id.
                If query_results(j, 1) <> "" And query_results(j, 1) IsNot Nothing Then
                    cmbexpl.Items.Add(query_results(j, 1))
                End If
            Next j
            pt = 7
            ' After Clear the index is -1, so setting 0 always raises the change event. An empty
            ' list triggers no refresh.
            If cmbexpl.Items.Count > 0 Then cmbexpl.SelectedIndex = 0
            ' errmsg is not set in this sub; any text left in it is shown in the status bar.
            If errmsg <> "" Then
                ToolStripStatusLabel1.Text = errmsg
            End If
        Catch ex As System.Exception
            err_msg_simple(proc_name, ex.Message, pt.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Expands a DB2 tool command template. The first [ ] pair is dropped when db.pwd is empty, and
    ''' the first { } pair when ExplainTablesExist; after that the brackets of every pair are
    ''' stripped but their text is kept, and the &lt;...&gt; tokens are filled. Example: "-d
    ''' &lt;dbname&gt; [-a &lt;uid&gt;/&lt;pwd&gt;] {-n SYSTOOLS}" with no password and explain
    ''' tables present becomes "-d " plus the alias; with a password and no tables it becomes "-d
    ''' alias -a uid/pwd -n SYSTOOLS".
    ''' </summary>
    Private Function replace_dbparms(ByVal s As String,
ByRef infile As String,
ByRef outfile As String,
ByRef timestamp As String,
ByRef expschema As String,
ByRef expsource As String) As String

        Try
            Dim p1 As Short
            Dim p2 As Short
            If db.pwd = "" Then
                p1 = InStr(s, "[")
                If p1 > 0 Then
                    p2 = InStr(p1, s, "]")
                    If p2 > 0 Then
                        s = Strings.Left(s, p1 - 1) & Mid(s, p2 + 1)
                    End If
                End If
            End If
            s = Replace(s, "[", "")
            s = Replace(s, "]", "")
            If db.ExplainTablesExist Then
                p1 = InStr(s, "{")
                If p1 > 0 Then
                    p2 = InStr(p1, s, "}")
                    If p2 > 0 Then
                        s = Strings.Left(s, p1 - 1) & Mid(s, p2 + 1)
                    End If
                End If
            End If
            s = Replace(s, "{", "")
            s = Replace(s, "}", "")
            s = Replace(s, "<dbname>", get_db2_alias(db))
            s = Replace(s, "<uid>", db.uid)
            s = Replace(s, "<pwd>", db.pwd)
            s = Replace(s, "<infile>", infile)
            s = Replace(s, "<outfile>", outfile)
            s = Replace(s, "<user>", db.dbms_user)
            s = Replace(s, "<timestamp>", timestamp)
            s = Replace(s, "<expsource>", expsource)
            s = Replace(s, "<expschema>", expschema)
            replace_dbparms = s
        Catch ex As Exception
            err_msg_simple("dbaexlp > replace_dbparms", ex.Message)
            ' An error yields an empty string rather than a partly filled command.
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Enables the previous and next buttons only when a neighbour exists. With an empty list
    ''' SelectedIndex is -1, so both are disabled.
    ''' </summary>
    Sub set_lr()
        comleft.Enabled = cmbexpl.SelectedIndex > 0
        comright.Enabled = cmbexpl.SelectedIndex < cmbexpl.Items.Count - 1
    End Sub
    ''' <summary>
    ''' Central refresh, which cmbq, comleft, comright and load_cmbexpl all end in. It loads the
    ''' cost when shown, then the plan grid, the SQL text and the arrow buttons.
    ''' </summary>
    Private Sub cmbexpl_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbexpl.SelectedIndexChanged
        Try
            If showcost Then
                get_cost((cmbexpl.Text))
            End If

            get_explain((cmbexpl.Text))
            get_sql((cmbexpl.Text))
            set_lr()
            ' Selecting the first plan row raises CurrentRowChanged, which fills xgdet for it.
            If xgex.DataRows.Count > 0 Then
                xgex.CurrentRow = xgex.DataRows(0)
            End If
            Exit Sub
        Catch ex As Exception
            err_msg_simple("dbaexlp > cmbexpl_SelectedIndexChanged", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the explain query chosen in cmbq for plan id into xgex, then refreshes xgdet.
    ''' </summary>
    Private Sub get_explain(ByRef id As String)
        On Error GoTo get_explain_err
        Dim proc_name As String = "expl>get_explain"
        Dim sql As String
        Dim dummy As String
        Dim success As Boolean
        Dim expl_numrows As Short
        sql = ""
        dummy = ""
        success = False
        expl_numrows = 0
        If optexplq < 0 Then Exit Sub
        ' expl_numrows holds a system query id. For example, optexplq 2 reads expl_queries(3), and
        ' its text is fetched next.
        expl_numrows = db.db_group.expl_queries(optexplq + 1)
        sql = Get_System_Query_Text(db, expl_numrows)
        sql = replace_sql_parms(db, sql, id)
        do_sql_new(db, sql, proc_name, 100, 100, xgex, "Y", success, dummy, 0, False, ToolStripStatusLabel1, comabort)
        xgex.BorderStyle = BorderStyle.FixedSingle
        If Len(dummy) > 0 Then
            ToolStripStatusLabel1.Text = dummy
        End If
        ' Called directly as well as through the row event; it does nothing while loading is set.
        xgdet_Load()
        Exit Sub
get_explain_err:
        err_msg_simple(proc_name, Err.Description)
    End Sub

    ''' <summary>
    ''' Switching the explain query reruns the full refresh for the current plan. It is ignored
    ''' while dbaexpl_Load is filling cmbq.
    ''' </summary>
    Private Sub cmbq_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbq.SelectedIndexChanged
        If loading Then Exit Sub
        optexplq = cmbq.SelectedIndex
        cmbexpl_SelectedIndexChanged(cmbexpl, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Only sets the global abort flag; nothing in this form reads it.
    ''' </summary>
    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        abort = True
    End Sub
    ''' <summary>
    ''' Writes txtsql, ended by ;, to fname2 and builds a batch file from the group's db2advis
    ''' template or the default. It runs the batch and waits for it, then opens the output in the
    ''' configured editor.
    ''' </summary>
    Private Sub comadv_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comadv.Click
        Dim a As String
        Dim s As String
        Dim outfile As Short
        With db.db_group
            ' On a repeat run (fname already set), output from the previous run is removed first,
            ' with errors ignored.
            On Error Resume Next
            If fname <> "" And File.Exists(fname) Then
                Kill(fname3)
            End If
            On Error GoTo comadv_err
            ' The template writes the password into the batch file, so the tool is refused when a
            ' user id is set and disable_save_pwd is on.
            If db.uid <> "" Then
                If opt.disable_save_pwd.value Then
                    MsgBox("For security reasons, this function can not be run")
                    Exit Sub
                End If
            End If
            ' Set before anything is written, so FormClosed still deletes the temp files if a
            ' later step fails.
            doneadv = True
            ' Checking option 0 raises its CheckedChanged handler, which reloads txtsql with the
            ' level 'O' statement that the advisor is given.
            _optsql_0.Checked = True
            If Len(Trim(txtsql.Text)) = 0 Then
                MsgBox("Unable to determine SQL")
                Exit Sub
            End If
            fname = wintempdir & "aqtdb2.bat"
            fname2 = wintempdir & "aqtdb2.sql"
            fname3 = wintempdir & "aqtout.txt"
            a = "rem Running DB2 Index Advisor" & vbCrLf
            s = .db2advis
            If s = "" Then
                s = "db2advis -d <dbname> [-a <uid>/<pwd>] {-n SYSTOOLS} -i <infile> > <outfile>"
            End If
            a = a & replace_dbparms(s, fname2, fname3, "", "", "")
            outfile = FreeFile()
            FileOpen(outfile, fname2, OpenMode.Output)
            PrintLine(outfile, txtsql.Text & ";")
            FileClose(outfile)
            ' The pause keeps the console open until the user presses Enter; only then does the
            ' wait below return and the editor open.
            a = a & vbCrLf & "echo Finished... hit enter to see the results" & vbCrLf & "pause"
            ' write the batch file
            FileOpen(outfile, fname, OpenMode.Output)
            PrintLine(outfile, a)
            FileClose(outfile)
        End With
        Dim startInfo As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo
        Dim NewProcess As New System.Diagnostics.Process
        startInfo.FileName = fname
        startInfo.WindowStyle = ProcessWindowStyle.Normal

        If File.Exists(fname) Then
            NewProcess = System.Diagnostics.Process.Start(startInfo)
            ' Blocks the form until the batch, including its pause, has ended.
            NewProcess.WaitForExit()
        Else
            MessageBox.Show(fname & " does not exist.")
            Exit Sub
        End If

        ' now run the editor

        startInfo = New System.Diagnostics.ProcessStartInfo
        NewProcess = New System.Diagnostics.Process
        startInfo.FileName = opt.EditorProgram.value
        startInfo.Arguments = fname3
        startInfo.WindowStyle = ProcessWindowStyle.Normal
        If File.Exists(fname3) Then
            ' The editor is not waited for.
            NewProcess = System.Diagnostics.Process.Start(startInfo)
        Else
            MessageBox.Show(fname3 & " does not exist.")
            Exit Sub
        End If

        ' Only the batch file is deleted now. fname2 and fname3 stay for the open editor and are
        ' removed in FormClosed.
        On Error Resume Next
        If File.Exists(fname) Then
            Kill(fname)
        End If

        Exit Sub
comadv_err:
        ' Closes the file number in case the error came between FileOpen and FileClose.
        FileClose(outfile)
        MsgBox("Error during processing" & Err.Description.ToString)

    End Sub
    Private Sub comex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comex.Click
        ' Runs the DB2 explain formatter on the explain chosen in cmbexpl, the way comadv_Click
        ' runs the index advisor, and opens its output in the editor.
        Dim a As String
        Dim outfile As Short
        Try
            If cmbexpl.Text = "" Then Exit Sub
            If db.uid <> "" And opt.disable_save_pwd.value Then
                MsgBox("For security reasons, this function can not be run")
                Exit Sub
            End If
            ' FormClosed removes the temp files once this is set.
            doneadv = True
            ' These reuse the same temp names as comadv_Click, so either tool overwrites the
            ' other's files.
            fname = wintempdir & "aqtdb2.bat"
            fname3 = wintempdir & "aqtout.txt"
            a = db.db_group.db2exfmt
            If a = "" Then a = "db2exfmt -d <dbname> [-u <uid> <pwd>] -e <expschema> -w <timestamp> -n <expsource> -s % -# 0 -g TIC -o <outfile>"
            ' The explain schema is the user's name when ExplainTablesExist and SYSTOOLS
            ' otherwise, the same split replace_sql_parms uses for <schema>. The source is the
            ' wildcard %.
            a = "rem Running DB2 Explain Formatter" & vbCrLf & replace_dbparms(a, "", fname3, cmbexpl.Text, IIf(db.ExplainTablesExist, db.dbms_user, "SYSTOOLS"), "%")
            outfile = FreeFile()
            FileOpen(outfile, fname, OpenMode.Output)
            PrintLine(outfile, a)
            FileClose(outfile)
            ' Old output is deleted first, so the File.Exists check below only passes if this run
            ' wrote the file.
            If File.Exists(fname3) Then Kill(fname3)
            System.Diagnostics.Process.Start(fname).WaitForExit()
            If File.Exists(fname3) Then
                System.Diagnostics.Process.Start(opt.EditorProgram.value, fname3)
            Else
                MessageBox.Show(fname3 & " does not exist.")
            End If
            ' fname3 stays for the editor and is removed when the form closes.
            Kill(fname)
        Catch ex As Exception
            err_msg_simple("dbaexpl > comex_Click", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Index 0 deletes the selected plan. Index 1 deletes the other plans, keeping the selected
    ''' one: for "O" every aqt statement id, and for "3" and "D" those under the configured query
    ''' number or 666. A successful delete reloads the list.
    ''' </summary>
    Private Sub comdelthis_Click(ByVal index As Integer)

        Dim sql As String
        Dim sqlret As String
        Dim e As String
        Dim proc_name As String = "dbaexlp > comdelthis_Click"
        Try

            sql = ""
            If index = 0 Then
                Select Case db.aqt_type
                    Case "O"
                        sql = "delete from plan_table where statement_id='" & Replace(cmbexpl.Text, "'", "''") & "' "
                    Case "3"
                        sql = "delete from " & db2390_plan_table & " where timestamp='" & Replace(cmbexpl.Text, "'", "''") & "'"
                    Case "D"
                        sql = "delete from <schema>EXPLAIN_INSTANCE where explain_time='" & Replace(cmbexpl.Text, "'", "''") & "'"
                    Case "C"
                        sql = "delete from " & opt.idms_access_plan_name.value & " where SECTION=" & cmbexpl.Text
                End Select
            Else
                Select Case db.aqt_type
                    Case "O"
                        sql = "delete from plan_table where statement_id like 'aqt%' and statement_id<>'" & Replace(cmbexpl.Text, "'", "''") & "' "
                    Case "3"
                        sql = "delete from " & db2390_plan_table & " where queryno in (" & opt.db2explain_queryno(db) & ", 666) and timestamp<>'" & Replace(cmbexpl.Text, "'", "''") & "'"
                    Case "D"
                        ' Explain times are picked through EXPLAIN_STATEMENT, where load_cmbexpl
                        ' also filters by queryno, and are then deleted from EXPLAIN_INSTANCE.
                        sql = "delete from <schema>EXPLAIN_INSTANCE where explain_time in " & _
                        "(select distinct explain_time from <schema>EXPLAIN_STATEMENT where queryno in (" & _
                        opt.db2explain_queryno(db) & ", 666) and explain_time <> '" & Replace(cmbexpl.Text, "'", "''") & "')"
                    Case "C"
                        sql = "delete from " & opt.idms_access_plan_name.value & " where SECTION <> " & cmbexpl.Text
                End Select

            End If
            sql = replace_sql_parms(db, sql, "")
            ' An empty return means success; any other text is the error shown below.
            sqlret = SQLExecD(db, sql, False, "", True, True)

            If sqlret = "" Then
                ToolStripStatusLabel1.Text = "Plan(s) deleted OK"
                ' Reloading selects the first remaining entry and refreshes the view for it.
                load_cmbexpl()
            Else
                MsgBox("Delete failed" & vbCrLf & sqlret)
            End If
        Catch ex As System.Exception
            err_msg_simple(proc_name, ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Changing SelectedIndex fires the refresh. set_lr disables this button at the first entry and
    ''' comright at the last, so the index stays in range.
    ''' </summary>
    Private Sub comleft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comleft.Click
        cmbexpl.SelectedIndex = cmbexpl.SelectedIndex - 1
    End Sub
    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        Me.Close()
    End Sub
    Private Sub comright_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comright.Click
        cmbexpl.SelectedIndex = cmbexpl.SelectedIndex + 1
    End Sub
    ''' <summary>
    ''' Saves txtsql as the remarks of the selected explain instance; comset is only enabled while
    ''' option 2 is checked.
    ''' </summary>
    Private Sub comset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comset.Click
        Dim sql As String
        Dim e As String
        Dim proc_name As String = "dbaexlp > comset_Click"
        Try
            ' Single quotes in the remark are removed, not doubled, so the stored text contains
            ' none.
            sql = "update <schema>EXPLAIN_INSTANCE set remarks='" & Replace(txtsql.Text, "'", "") & "' WHERE explain_time='" & Replace(cmbexpl.Text, "'", "''") & "'"
            sql = replace_sql_parms(db, sql, "")
            ' An empty return means the update worked, and the button caption flashes.
            e = SQLExecD(db, sql, True, "", True, True)
            If e <> "" Then
                MsgBox("Comments cannot be updated." & vbCrLf & e)
            Else
                flash_caption(comset)
            End If

        Catch ex As System.Exception
            err_msg_simple(proc_name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Puts the flags and temp file names back to their defaults. With doneadv False, FormClosed
    ''' deletes nothing.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()

        is_oracle = False
        is_db2 = False
        showcost = False
        fname = ""
        fname2 = ""
        fname3 = ""
        doneadv = False

    End Sub

    ''' <summary>
    ''' Order matters here. The flags and the "3" schema are set before any query uses
    ''' &lt;schema&gt;, and cmbq is filled while loading is True. load_cmbexpl then runs the first
    ''' refresh while loading still blocks xgdet_Load, so the detail grid is filled explicitly at
    ''' the end.
    ''' </summary>
    Private Sub dbaexpl_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim cnt As Short
        Dim qid As Short
        Dim i As Integer
        Dim g As AQTDBGroup
        Dim e As String

        Try
            loading = True
            initialise_form(Me)
            is_oracle = db.aqt_type = "O"
            is_db2 = db.aqt_type = "D"
            frmsql.Visible = is_db2
            comadv.Visible = is_db2
            comex.Visible = is_db2
            showcost = is_oracle Or is_db2 Or db.db_group.explain_cost > 0
            txtcost.Visible = showcost
            Label2.Visible = showcost
            window_setpos_simple(Me, 3, 11)
            grid_setup_xg(xgex, True, True, "simple")
            grid_setup_xg(xgdet, True, True, "simple")
            grid_setcols_xg(xgdet, "Column,Value", "160,160", False)

            ' The "3" plan table is resolved once here for replace_sql_parms, load_cmbexpl and
            ' comdelthis_Click.
            If db.aqt_type = "3" Then
                db2390_plan_schema = get_db2390_explain_schema(db, opt.db2explain_schema(db))
                db2390_plan_table = concat(db2390_plan_schema, "plan_table", ".")
            End If
            xgdet.Visible = optexpldet
            menvd.Checked = optexpldet
            With db.db_group
                ' cmbq only appears when there is more than one explain query to choose from;
                ' otherwise the single query is used.
                If .expl_queries.Count > 1 Then
                    lblq.Visible = True
                    cmbq.Visible = True
                    cmbq.Items.Clear()
                    For i = 1 To .expl_queries.Count
                        qid = .expl_queries(i)
                        Dim sq As ExSysQuery = Get_System_Query(db, qid)
                        If sq IsNot Nothing Then
                            cmbq.Items.Add(sq.label)
                            If i = 1 Then
                                cmbq.Text = sq.label
                            End If
                        End If
                    Next
                Else
                    cmbq.Visible = False
                    lblq.Visible = False
                End If
            End With
            ' Defaults to the first explain query before the list load triggers get_explain.
            optexplq = 0
            load_cmbexpl()
            set_lr()
            loading = False
            If xgex.DataRows.Count > 0 Then
                xgex.CurrentRow = xgex.DataRows(0)
                xgdet_Load()
            End If

        Catch ex As Exception
            err_msg_simple("dbaexlp > dbaexpl_Load", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Saves the window position, then deletes the temp files only if a batch tool was started
    ''' during this session.
    ''' </summary>
    Private Sub dbaexpl_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            window_savepos_simple(Me, 3, 11)

            If doneadv Then
                If File.Exists(fname) Then
                    Kill(fname)
                End If
                If File.Exists(fname2) Then
                    Kill(fname2)
                End If
                If File.Exists(fname3) Then
                    Kill(fname3)
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dabexpl > dbaexpl_FormClosed: ", ex.Message)
        End Try
    End Sub
    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
    Private Sub menhlp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhlp.Click
        show_help(260, Me)
    End Sub
    Private Sub menpg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Toggles the detail pane and stores the choice in optexpldet, which dbaexpl_Load reads to set
    ''' xgdet and menvd on the next open.
    ''' </summary>
    Private Sub menvd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menvd.Click
        Dim ops As Boolean

        ops = Not menvd.Checked()
        menvd.Checked = ops
        optexpldet = menvd.Checked()
        SplitContainer2.Panel2Collapsed = Not menvd.Checked
        xgdet.Visible = menvd.Checked
    End Sub
    ''' <summary>
    ''' Unchecking also raises the event, so only the newly checked button acts. Option 2 (remarks)
    ''' makes txtsql editable and enables comset; options 0 and 1 are read-only.
    ''' </summary>
    Private Sub optsql_CheckedChanged(ByVal [checked] As Boolean, ByVal index As Integer)
        If [checked] Then
            get_sql((cmbexpl.Text))
            txtsql.ReadOnly = Not index = 2
            comset.Enabled = index = 2
        End If
    End Sub
    Private Sub xgex_CurrentRowChanged(sender As Object, e As EventArgs) Handles xgex.CurrentRowChanged
        xgdet_Load()
    End Sub
    ''' <summary>
    ''' Rebuilds xgdet as one Column/Value row per xgex column for the current row, turning a wide
    ''' plan row into a vertical list; a Nothing value is shown as empty.
    ''' </summary>
    Private Sub xgdet_Load()
        Dim i As Integer
        Try

            If loading Then Exit Sub

            If xgex.DataRows.Count < 1 Then Exit Sub
            If xgex.CurrentRow Is Nothing Then
                Exit Sub
            End If

            Dim xr As Xceed.Grid.DataRow = xgex.CurrentRow

            xgdet.DataRows.Clear()

            For i = 0 To xgex.Columns.Count - 1

                Dim dr As Xceed.Grid.DataRow = xgdet.DataRows.AddNew
                dr.Cells.Item(0).Value = xgex.Columns(i).Title
                If xr.Cells.Item(i).Value Is Nothing Then
                    dr.Cells.Item(1).Value = ""
                Else
                    dr.Cells.Item(1).Value = xr.Cells.Item(i).Value.ToString
                End If
                dr.EndEdit()
                dr = Nothing
            Next
        Catch ex As Exception
            err_msg_simple("xgdet_load", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A status message longer than 30 characters opens in full in a message box on click.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.Click
        If Len(ToolStripStatusLabel1.Text) > 30 Then
            msg_box((ToolStripStatusLabel1.Text), Me)
        End If

    End Sub
    ''' <summary>
    ''' Shows the cell text in a box when it is longer than 10 characters, using the cell's NullText
    ''' when the value is Nothing.
    ''' </summary>
    Private Sub xgdet_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles xgdet.MouseDoubleClick
        Dim c As Xceed.Grid.Cell

        c = xgdet.CurrentCell
        If xgdet.DataRows.Count < 1 Then Exit Sub
        If c Is Nothing Then Exit Sub
        If Not TypeOf xgdet.CurrentRow Is Xceed.Grid.DataRow Then Exit Sub


        Dim s As String
        If IsNothing(c.Value) Then
            s = c.NullText
        Else
            s = c.Value.ToString
        End If

        If Len(s) > 10 Then
            MsgBox(s)
        End If


    End Sub
    ''' <summary>
    ''' Same rule as xgdet_MouseDoubleClick, applied to the plan grid.
    ''' </summary>
    Private Sub xgex_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles xgex.MouseDoubleClick

        Dim c As Xceed.Grid.Cell

        c = xgex.CurrentCell
        If xgex.DataRows.Count < 1 Then Exit Sub
        If c Is Nothing Then Exit Sub
        If Not TypeOf xgex.CurrentRow Is Xceed.Grid.DataRow Then Exit Sub


        Dim s As String
        If IsNothing(c.Value) Then
            s = c.NullText
        Else
            s = c.Value.ToString
        End If

        If Len(s) > 10 Then
            MsgBox(s)
        End If


    End Sub

    Private Sub _menpg_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menpg_0.Click
        Grid_Print(xgex)
    End Sub

    Private Sub _menpg_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _menpg_1.Click
        Grid_Print(xgdet)
    End Sub
    ''' <summary>
    ''' Fills placeholders in explain SQL. For "D" and "3", &lt;queryno&gt; and &lt;schema&gt; are
    ''' replaced without regard to case; for "C" the text goes through amend_idms_explain_sql. Then
    ''' each ? becomes id. Example: type "D" without explain tables turns
    ''' "&lt;schema&gt;EXPLAIN_STATEMENT where t=?" with id O'X into "SYSTOOLS.EXPLAIN_STATEMENT
    ''' where t='O''X'".
    ''' </summary>
    Function replace_sql_parms(ByVal db As AQTDatabase, ByVal sql As String, ByVal id As String) As String
        ' Starts as the input, so after an exception the caller gets the text as far as
        ' replacement had got.
        replace_sql_parms = sql
        Try
            Dim s As String
            Select Case db.aqt_type
                Case "D", "3"
                    replace_sql_parms = Replace(replace_sql_parms, "<queryno>", opt.db2explain_queryno(db), , , CompareMethod.Text)
                    If db2390_plan_schema = "" Then
                        s = ""
                    Else
                        s = db2390_plan_schema & "."
                    End If
                    ' For "D", explain tables of the user's own leave <schema> unqualified;
                    ' otherwise SYSTOOLS is used.
                    If db.aqt_type = "D" Then
                        If db.ExplainTablesExist Then
                            s = ""
                        Else
                            s = "SYSTOOLS."
                        End If
                    End If
                    replace_sql_parms = Replace(replace_sql_parms, "<schema>", s, , , CompareMethod.Text)
                Case "C"
                    replace_sql_parms = amend_idms_explain_sql(sql, opt.idms_access_plan_name(db), opt.idms_access_code_name(db))
            End Select
            ' A "C" id is inserted unquoted, like the SECTION values compared in comdelthis_Click.
            If db.aqt_type = "C" Then
                s = id
            Else
                s = "'" & Replace(id, "'", "''") & "'"
            End If

            replace_sql_parms = Replace(replace_sql_parms, "?", s)
        Catch ex As Exception
            err_msg_simple("replace_sql_parms", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each radio button passes its checked state and its position, 0 to 2.
    ''' </summary>
    Private Sub _optsql_0_CheckedChanged(sender As Object, e As EventArgs) Handles _optsql_0.CheckedChanged
        optsql_CheckedChanged(_optsql_0.Checked, 0)
    End Sub

    Private Sub _optsql_1_CheckedChanged(sender As Object, e As EventArgs) Handles _optsql_1.CheckedChanged
        optsql_CheckedChanged(_optsql_1.Checked, 1)
    End Sub

    Private Sub _optsql_2_CheckedChanged(sender As Object, e As EventArgs) Handles _optsql_2.CheckedChanged
        optsql_CheckedChanged(_optsql_2.Checked, 2)
    End Sub

    ''' <summary>
    ''' Button 0 deletes the selected plan and button 1 deletes the others.
    ''' </summary>
    Private Sub _comdelthis_0_Click(sender As Object, e As EventArgs) Handles _comdelthis_0.Click
        comdelthis_Click(0)
    End Sub

    Private Sub _comdelthis_1_Click(sender As Object, e As EventArgs) Handles _comdelthis_1.Click
        comdelthis_Click(1)
    End Sub
End Class
