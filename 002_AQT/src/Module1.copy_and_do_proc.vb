' Helpers that run queries and stored procedures through do_sql_new and copy text or grid cells to
' the clipboard. disp_colinfo_array_basic runs a query and fills the shared query_results_basic
' array, publishing its size in query_results_rows_basic and query_results_cols_basic. do_copy and
' do_copy_new_xg both end in clipboard_copy; do_copy first waits for other windows to release the
' clipboard, and do_copy_new_xg sends multi-cell selections to the dbacopy dialog. do_proc runs
' call text it is given, while do_proc_old builds the ODBC call text itself from procparmnum_disp
' and procretval; both bind parminfo and report failures through err_msg_simple and the shared
' errmsg.
Option Infer Off

Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports Xceed.Grid


Partial Module Module1


    ''' <summary>
    ''' Reads at most 200 rows into query_results_basic, which is 1-based in both dimensions. Rows
    ''' and columns are each capped by SQL_ODBC_VER. j comes back from do_sql_new and is used as the
    ''' column count.
    ''' </summary>
    Sub disp_colinfo_array_basic(ByRef db As AQTDatabase, ByRef sql As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, Optional ByRef trimdata As Boolean = True)
        'copied from xgenquery_get_table_info
        Dim j As Short
        Dim msg As String = ""
        Dim success As Boolean
        Dim row_cnt As Integer
        Dim col_cnt As Short
        Dim q As aqtdbinterface.aqtquery = Nothing
        Dim cdi() As String
        Dim col_val As String
        Dim thisproc As String

        On Error GoTo L3

        success = False
        row_cnt = 0
        col_cnt = 0
        col_val = ""

        thisproc = "disp_colinfo_array_basic"
        If dbug Then mod_trace(thisproc, sql, "", "", "", "", "", "", "")

        Cursor.Current = Cursors.WaitCursor
        ' Returns before the cleanup at X, so the result counters keep their previous values.
        If db Is Nothing Then Exit Sub

        errmsg = ""
        do_sql_new(db, sql, thisproc, 200, 10000, Nothing, "P", success, msg,
            j, False, stat, ca, q, True, False, False, True, False,
            Nothing, Nothing, True, True, 2, False, 1, False,
            False, False, True, True, False, False, False,
            Nothing, False, False, Nothing, Nothing,
            Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
        If success = False Then
            errmsg = "Query failed with: " & msg
            GoTo e
        End If
        If j = 0 Then
            errmsg = "Query returned no data"
            GoTo e
        End If

        ' Gives cdi indexes 0 to j; the copy loop reads only 1 to j.
        ReDim cdi(j)
        'limit display to documented standard ODBC maximum # of columns unless it is less
        query_results_cols_basic = minI(j, SQL_ODBC_VER)
        row_cnt = 0

        ' A row is copied only while FetchOne returns 0 and fewer than 200 rows are stored.
        Do While q.FetchOne(cdi, 10000, "", False, False, False, False, False, True, "", "", "", False, False) = 0 And row_cnt < 200
            ' The same SQL_ODBC_VER limit that caps columns also caps rows here.
            If row_cnt >= SQL_ODBC_VER Then Exit Do
            row_cnt += 1
            For col_cnt = 1 To query_results_cols_basic
                If trimdata Then
                    col_val = RTrim(cdi(col_cnt))
                Else
                    col_val = cdi(col_cnt)
                End If
                query_results_basic(row_cnt, col_cnt) = col_val
            Next

            'post fetch code - stop when maxrow is reached
            If row_cnt = 200 Then
                Exit Do
            End If
        Loop
        ' A message left in msg by do_sql_new is still reported even when rows were copied.
        If Len(msg) > 0 Then
            errmsg = "Query failed with: " & msg
        End If
        GoTo X
' A runtime error is logged, then falls through to the shared cleanup below.
L3:
        err_msg_simple(thisproc, Err.Description, "")
e:
X:
        ' Every exit except a missing db reaches this point, so the query is closed and the row
        ' count is published even after a failure or partial read.
        Cursor.Current = Cursors.Default
        If q IsNot Nothing Then
            q.CloseQuery(thisproc, True)
            q = Nothing
            If dbug Then mod_trace_spacer()
        End If
        query_results_rows_basic = row_cnt
    End Sub
    ''' <summary>
    ''' Status text is set only on success or empty input; a lock or error is shown in a message box
    ''' instead.
    ''' </summary>
    Sub do_copy(ByRef t As String, ByRef stat As ToolStripStatusLabel)
        'copy string to the clipboard
        Dim win As IntPtr
        On Error GoTo e
        If Len(t) = 0 Then
            If Not stat Is Nothing Then stat.Text = "Nothing copied"
            Exit Sub
        End If
        Dim cnt As Short
        ' Polls up to 5 times with 100 ms pauses, so it waits about half a second for another
        ' window to release the clipboard.
        For cnt = 1 To 5
            win = GetOpenClipboardWindow()
            If win = Nothing Then
                Exit For
            End If
            Sleep(100)
        Next

        ' If a window still holds the clipboard, its title is shown so the user can tell which
        ' program is blocking the copy.
        If Not win = Nothing Then
            Dim sText As New StringBuilder(256)
            GetWindowText(win, sText, sText.Capacity)
            MsgBox("Unable to copy text - Clipboard is locked by " + sText.ToString, , )
        Else
            Clipboard.Clear()
            clipboard_copy(t)

            If Not stat Is Nothing Then stat.Text = format_word("byte", Len(t), False) & " copied to clipboard"
        End If
        Exit Sub
e:
        MsgBox("Error copying text: " & Err.Description)
    End Sub

    ''' <summary>
    ''' On Error Resume Next means a missing label or unreadable clipboard leaves the status text
    ''' unchanged.
    ''' </summary>
    Sub do_copy_msg(ByRef stat As ToolStripStatusLabel)
        On Error Resume Next
        stat.Text = format_word("byte", Len(My.Computer.Clipboard.GetText), False) & " copied"
    End Sub

    ''' <summary>
    ''' Without a selection object, or with a single selected cell, only the current cell is copied.
    ''' Larger selections are passed with the copy options to the dbacopy dialog, and copy_msg is
    ''' shown afterwards.
    ''' </summary>
    Sub do_copy_new_xg(ByRef xg As GridControl, ByRef stat As ToolStripStatusLabel, ByRef f As Form,
        Optional ByRef trimvals As Boolean = False,
        Optional ByRef xgsel As GridSelection = Nothing,
        Optional cut As Boolean = False, Optional ByVal trimleftval As Boolean = False,
        Optional copy_graphics As Boolean = False, Optional remove_crlf As Boolean = False,
        Optional schema As String = "", Optional db As AQTDatabase = Nothing
        )
        'copy system - new tables
        Dim str As String = ""
        On Error GoTo e
        If xgsel Is Nothing Then
        Else
            If xgsel.SingleCellSelected = True Then GoTo onecell
            ' Stops early so the dialog is never opened for an empty selection.
            If xgsel.GetNumberOfCellsSelected = 0 Then
                MsgBox("No cells selected")
                Exit Sub
            End If

            With dbacopy
                .copy_graphics = copy_graphics
                .xg = xg
                .gridsel = xgsel
                .trimvals = trimvals
                .trimleftval = trimleftval
                .remove_crlf = remove_crlf
                .schema = schema
                .ShowDialog()
            End With
            stat.Text = copy_msg
            Exit Sub
        End If
onecell:
        'single cell copy
        If xg.CurrentCell Is Nothing Then
            MsgBox("No cell selected")
            Exit Sub
        End If
        str = ""
        ' A null cell copies the grid's NullText rather than an empty string.
        If xg.CurrentCell.Value Is Nothing Then
            str = ""
            str = xg.CurrentCell.NullText
        Else
            ' With copy_graphics set, a bitmap cell copies the text stored in its Tag.
            If copy_graphics And TypeOf xg.CurrentCell.Value Is Bitmap Then
                str = CStr(CType(xg.CurrentCell.Value, Bitmap).Tag)
            Else
                ' When cut is True, a non-bitmap value is not read, so str stays empty.
                If cut = False Then
                    str = xg.CurrentCell.GetDisplayText()
                End If
            End If
        End If
        ' An empty character array makes TrimStart remove leading white space.
        If trimleftval Then str = str.TrimStart(New Char() {})
        ' When a schema is given, the cell text is treated as a table name and qualified by
        ' get_tabname.
        If schema <> "" Then str = get_tabname(db, schema, str, True, "", False, False, "")
        ' Clipboard.SetText throws on an empty string, so it is skipped then. The trim below
        ' affects only the value passed to clipboard_copy.
        If str <> "" Then Clipboard.SetText(str)
        If trimvals Then str = RTrim(str)
        clipboard_copy(str)
        copy_msg = "One cell copied to the clipboard"
        stat.Text = copy_msg
        Exit Sub
e:
        MsgBox("Error copying text: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Runs call text that is already built, binding parminfo through do_sql_new in mode "S". It
    ''' returns the error text, which is empty on success.
    ''' </summary>
    Function do_proc(ByRef db As AQTDatabase, ByVal proc_sql As String, parminfo As Collection,
        ByRef s As ToolStripStatusLabel, ByRef ca As Button, ByVal qr As AQTQueryReq,
        ByVal IsOraclePackage As Boolean, ByVal IsFunction As Boolean, ByRef FunctionReturnValue As String,
        ByVal proc_sql_vars As String
        ) As String

        Dim success As Boolean
        Dim err As String
        Dim ret As Integer
        Dim q As aqtdbinterface.aqtquery = Nothing
        Dim pi As aqtdbinterface.aqtparminfo
        Dim proc_disp As String
        Dim thisproc As String = "do_proc"

        On Error GoTo e
        success = False
        err = ""
        ret = 0

        'mixed proc
        Dim use_brackets_for_proc_call As Boolean = (db.aqt_type <> "P")
        comresult = ""
        If dbug Then mod_trace("do_proc", AQT_MSG_HIGHLIGHT, proc_sql, "", "", "", "", "", "")

        ' procparmnum and procparmnum_disp are restored after the call, so values left by the call
        ' do not persist.
        Dim parmnum_old As Integer = procparmnum
        Dim parmnum_disp_old As Integer = procparmnum_disp

        do_sql_new(db, proc_sql, thisproc, opt.maxrows(db), opt.maxcol(db), Nothing, "S", success, err,
            ret, True, s, ca, q, False, False, False, True, True,
            Nothing, Nothing, False, False, 1, False, 1, False,
            False, False, False, True, False, False, False,
            Nothing, False, False, Nothing, Nothing,
            parminfo, Nothing, Nothing, qr, "", Nothing, True)

        procparmnum = parmnum_old
        procparmnum_disp = parmnum_disp_old

        ' A failure or a non-empty global errmsg puts err on the status label and returns at once,
        ' skipping the trace and the cursor reset.
        If success = False Or errmsg <> "" Then
            s.Text = err
            Return err
        End If
        ' An optional second statement runs with the same parminfo and query request.
        If proc_sql_vars <> "" Then
            do_sql_new(db, proc_sql_vars, thisproc, opt.maxrows(db), opt.maxcol(db), Nothing, "S", success, err,
                ret, True, s, ca, q, False, False, False, True, True,
                Nothing, Nothing, False, False, 1, False, 1, False,
                False, False, False, True, False, False, False,
                Nothing, False, False, Nothing, Nothing,
                parminfo, Nothing, Nothing, qr, "", Nothing, True)
        End If
' The debug trace lists each parameter's type and the first 50 characters of its value, plus the
' return value for functions.
X:
        If dbug Then
            proc_disp = ""
            For Each pi In parminfo
                proc_disp = proc_disp & "ptype=" & pi.parmptype & " val=" & Left(pi.parmvalue, 50) & ";"
            Next
            If IsFunction Then proc_disp = proc_disp & "ptype=Return val=" & Left(FunctionReturnValue, 50) & ";"
            mod_trace("do_proc", proc_disp, "", "", "", "", "", "", "")
        End If
        Cursor.Current = Cursors.Default
        Return err
' After logging, the shared errmsg becomes the return value.
e:
        err_msg_simple(thisproc, Information.Err.Description, "")
        err = errmsg
        GoTo X
    End Function

    ''' <summary>
    ''' Builds the call text itself. For example, with aqt_type "S", procretval False,
    ''' procparmnum_disp = 2 and a resolved name dbo.p, the text is "{ call dbo.p (?,?) }". A
    ''' function becomes "select name (?) from dual" with no braces.
    ''' </summary>
    Function do_proc_old(ByRef db As AQTDatabase, ByRef pcreator As String, ByRef pname As String, parminfo As Collection, Optional ByRef pcreator_id As String = "", _
        Optional ByRef ptname_id As String = "", Optional ByRef s As ToolStripStatusLabel = Nothing, Optional ByRef ca As Button = Nothing, Optional ByVal qr As AQTQueryReq = Nothing,
    Optional IsOraclePackage As Boolean = False, Optional ByVal OracleSection As String = "", Optional IsFunction As Boolean = False) As String
        'mixed version that handles both cases: parameterized or parameterless stored procs
        Dim i As Short
        Dim success As Boolean
        Dim err As String, proc_sql As String
        Dim ret As Integer
        Dim q As aqtdbinterface.aqtquery = Nothing
        Dim pi As aqtdbinterface.aqtparminfo
        Dim proc_disp As String
        Dim thisproc As String = "do_proc"

        On Error GoTo e
        success = False
        proc_sql = ""
        ret = 0
        err = ""

        'mixed proc
        Dim use_brackets_for_proc_call As Boolean = (db.aqt_type <> "P")
        comresult = ""
        Dim tname As String = get_tabname(db, pcreator, pname, True, "", False, False, "")

        ' An Oracle package call appends the section name and drops the braces.
        If IsOraclePackage Then
            tname = tname & "." & OracleSection
            use_brackets_for_proc_call = False
        End If
        If dbug Then mod_trace("do_proc", AQT_MSG_HIGHLIGHT, tname, "", "", "", "", "", "")
        If IsFunction Then
            proc_sql = "select " & tname
            use_brackets_for_proc_call = False
        Else
            If use_brackets_for_proc_call Then
                proc_sql = "{ "
            Else
                proc_sql = ""
            End If
            If procretval Then
                proc_sql = proc_sql & "?=call " & tname
            Else
                proc_sql = proc_sql & "call " & tname
            End If
        End If
        If procparmnum_disp > 0 Then
            proc_sql = proc_sql & " ("
            For i = 1 To procparmnum_disp
                proc_sql = proc_sql & IIf(i < procparmnum_disp, "?,", "?)")
            Next i
        End If
        If IsFunction Then
            proc_sql = proc_sql & " from dual"
        End If
        ' A call without parameters gets "()" only when the use_brak_for_noparm_proc option is set
        ' for this database.
        If procparmnum_disp = 0 And Not IsFunction Then
            If opt.use_brak_for_noparm_proc(db) Then
                proc_sql = proc_sql & "()"
            End If
        End If
        If use_brackets_for_proc_call Then
            proc_sql = proc_sql & " }"
        End If
        do_sql_new(db, proc_sql, thisproc, opt.maxrows(db), opt.maxcol(db), Nothing, "S", success, err,
            ret, True, s, ca, q, False, False, False, True, True,
            Nothing, Nothing, False, False, 1, False, 1, False,
            False, False, False, True, False, False, False,
            Nothing, False, False, Nothing, Nothing,
            parminfo, Nothing, Nothing, qr, "", Nothing, True)
        If success = False Or errmsg <> "" Then
            s.Text = err
            Return err
        End If
X:
        If dbug Then
            proc_disp = ""
            ' Reads items 1 to procparmnum_disp, so parminfo must hold at least that many entries
            ' when tracing is on.
            For i = 1 To procparmnum_disp
                pi = CType(parminfo.Item(i), aqtdbinterface.aqtparminfo)
                proc_disp = proc_disp & "ptype=" & pi.parmptype & " val=" & Left(pi.parmvalue, 50) & ";"
            Next
            mod_trace("do_proc", proc_disp, "", "", "", "", "", "", "")
        End If
        Cursor.Current = Cursors.Default
        Return err
e:
        err_msg_simple(thisproc, Information.Err.Description, "")
        err = errmsg
        GoTo X
    End Function

End Module
