' Splits SQL scripts into statements, rewrites catalog queries to target another database, saves
' grid text to files, reads settings from the registry, and filters Xceed grid rows by text, regex
' or prefix flags. split_sql_delim leaves its statements in the shared words array and words_count
' rather than returning them. save_to_file and save_to_file_net return status codes and put
' failure text in errmsg. do_filter_xg strips the filter's prefix flags once, then asks
' do_filter_xg_one to test each row. Get_Setting checks the machine-wide registry branch through
' Get_Setting_reg before the per-user settings key.
Option Strict Off
Option Explicit On

Imports AQTDBINTERFACE
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Partial Module Module2
    ''' <summary>
    ''' Returns an empty string; the real result is words(1..words_count), one entry per statement
    ''' or per "--aqt" line, and numaqt counts the "--aqt" lines found. Statements are rebuilt in
    ''' place in words, which works because p rises by at most one per line read, so words(p) never
    ''' overwrites a line not yet read.
    ''' </summary>
    Function split_sql_delim(ByRef s As String, ByRef delim As String, ByRef db As AQTDatabase, ByRef numaqt As Short) As String
        Dim w, p, isdel As Short
        Dim eos As Integer
        Dim dlen As Short
        Dim line As String
        Dim buf As String
        Dim ltrim1 As String

        split_sql_delim = ""

        dlen = Len(delim)
        ' Line count is the number of line feeds plus one; only counts above 1000 resize the
        ' shared array before it is cleared and filled.
        words_count = count_char(s, Chr(10)) + 1
        If words_count > 1000 Then ReDim words(words_count)
        init_array(words)

        words_count = splitup_line_simple(s, Chr(10), words_count, words, False, False, False, False, "", False, False, False)
        p = 0
        numaqt = 0

        buf = ""
        For w = 1 To words_count
            words(w) = remove_last_char(words(w), Chr(13))
            line = Trim(words(w))
            ' A line is a delimiter when its trimmed text starts with delim, ignoring case. For
            ' example, with delim "go", "GO" and "go -- end" are delimiters but "goto x" is not,
            ' because the next character is "t".
            isdel = StrComp(Left(line, dlen), delim, CompareMethod.Text)
            If isdel = 0 Then
                'select next char
                ltrim1 = Mid(line, dlen + 1, 1)
                If ltrim1 <> "" And ltrim1 <> " " And ltrim1 <> vbTab And ltrim1 <> "-" Then isdel = 1
            End If
            If isdel = 0 Then
                ' Consecutive delimiter lines, or a delimiter at the very start, produce no empty
                ' statement because only a non-empty buffer is flushed.
                If Len(buf) > 0 Then
                    p = p + 1
                    words(p) = buf
                    buf = ""
                End If
            Else
                ' Lines beginning "rem " or "@" are dropped only when the database's aqt_type is
                ' "O".
                If (StrComp(Left(line, 4), "rem ", CompareMethod.Text) = 0) And (db.aqt_type = "O") Then
                    GoTo continue1
                End If
                If (StrComp(Left(line, 1), "@", CompareMethod.Text) = 0) And (db.aqt_type = "O") Then
                    GoTo continue1
                End If
                ' An "--aqt" line becomes its own entry and is not added to the buffer, so the
                ' statement text after it forms the next entry.
                If StrComp(Left(line, 5), "--aqt", CompareMethod.Text) = 0 Then
                    p = p + 1
                    words(p) = words(w) 'assume always have an aqtcmd in first line followed by sql text
                    numaqt = numaqt + 1
                    GoTo continue1
                End If
                eos = InStr(words(w), "--")
                ' A line whose very first character starts "--" is skipped whole. Leading spaces
                ' before "--" make eos greater than 1, so such a line goes through the
                ' trailing-comment check instead.
                If eos = 1 Then GoTo continue1 'ignore all-comment line
                If eos > 1 Then
                    'check whether -- is following a semi-colon
                    'and not in a /*  */ comment or a string
                    eos = findstring(words(w), 1, outlen, "--", False, "", False, "", False, False, False, False, True)
                    If eos > 0 Then
                        If InStrRev(words(w), "/*", eos) = 0 And InStr(eos, words(w), "*/") = 0 Then
                            'not in a comment
                            words(w) = Left(words(w), eos - 1)   ' strip off whole comment at end of line
                        End If
                    End If
                End If
                ' Lines that are blank after stripping are not added; the kept lines are joined
                ' with CR LF.
                If Len(Trim(words(w))) > 0 Then
                    buf = concat(buf, words(w), Chr(13) + Chr(10))
                End If
            End If
continue1:
        Next
        ' Flushes the last statement when the script does not end with a delimiter line.
        If Len(buf) > 0 Then
            p = p + 1
            words(p) = buf
        End If

        words_count = p

    End Function

    ''' <summary>
    ''' Points catalog queries at database D by plain text replacement, chosen by db.aqt_type. For
    ''' "M" and "E" with D "sales" and no server, "dbo.tables" becomes the formatted name of sales
    ''' followed by ".dbo.tables"; a server name adds one more formatted prefix. Types not listed
    ''' return sql unchanged.
    ''' </summary>
    Function change_sql_database(ByRef db As AQTDatabase, ByRef sql As String, ByRef D As String, servername As String) As String
        Dim qdatabase As String
        Dim newsql, definition_schema As String

        Select Case db.aqt_type
            Case "M", "E"
                qdatabase = format_col_name(db, D, False, False)
                If servername <> "" Then
                    qdatabase = format_col_name(db, servername, False, False) & "." & qdatabase
                End If
                newsql = sql
                ' Replace here is case-sensitive and rewrites every occurrence, including ones
                ' inside string literals.
                newsql = Replace(newsql, "dbo.", qdatabase & ".dbo.")
                newsql = Replace(newsql, "sys.", qdatabase & ".sys.")
                change_sql_database = newsql
            Case "I"
                ' The ":informix." check stops a second run from adding the database prefix twice.
                If InStr(1, sql, ":informix.", CompareMethod.Text) = 0 Then
                    change_sql_database = Replace(sql, "informix.", D & ":informix.", 1, -1, CompareMethod.Text)
                Else
                    change_sql_database = sql
                End If
            Case "H"
                qdatabase = format_col_name(db, D, False, False)
                newsql = sql
                definition_schema = "DEFINITION_SCHEMA"
                newsql = Replace(newsql, definition_schema, qdatabase & "." & definition_schema)
                change_sql_database = newsql
            Case "Y"
                ' "database()" is replaced by D as a quoted literal, with no escaping of quotes
                ' inside D.
                change_sql_database = Replace(sql, "database()", "'" & D & "'")
            Case "P", "YB"
                qdatabase = format_col_name(db, D, False, False)
                change_sql_database = Replace(sql, "pg_catalog.", qdatabase & ".pg_catalog.")
            Case Else
                change_sql_database = sql
        End Select
    End Function
    ''' <summary>
    ''' When t starts with the nine-character "&lt;aqtfile&gt;" tag, the rest of t is a file path
    ''' and is used as the starting directory of the file dialog. Any runtime error jumps to err_ren
    ''' and ends the sub without a message.
    ''' </summary>
    Sub copy_gridtext_tofile(ByRef dlg As Object, ByRef t As String, ByRef sdir As String)
        Dim sfile, dir1 As String
        Dim p As Short
        On Error GoTo err_ren

        If Left(t, 9) = "<aqtfile>" Then
            dir1 = Mid(t, 10)
        Else
            dir1 = sdir
        End If
        sfile = cfname(dir1, , , "All Files (*.*)|*.*")
        If sfile = "" Then Exit Sub
        p = InStrRev(sfile, "\")
        ' Stores the chosen folder, including its trailing backslash, in the shared copylobdir.
        If p > 0 Then copylobdir = Left(sfile, p)

        If fileexists(sfile) Then
            If MsgBox("Overwrite contents of " & sfile & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            ' The existing file is deleted only after the user confirms, so a refused prompt
            ' leaves it untouched.
            DeleteFile(sfile)
        End If
        If isaqtfile(t) Then
            dir1 = Mid(t, 10)
            CopyFile(dir1, sfile, False)
            MsgBox("File copied to " & sfile)
        Else
            If save_to_file(sfile, t) <> 0 Then
                MsgBox("Saved failed")
            Else
                MsgBox("Value copied to " & sfile)
            End If
        End If
err_ren:
    End Sub

    ''' <summary>
    ''' Returns 0 on success, 1 when the user declines to overwrite, and 2 when the write fails or
    ''' raises an error. On a reported failure the message from save_file is also copied into
    ''' errmsg.
    ''' </summary>
    Function save_to_file(ByRef fname As String, ByRef t As String, Optional ByRef promptoverride As Boolean = False, Optional ByRef savemsg As Boolean = False, Optional ByRef appendmode As Boolean = False) As Short
        Dim r As String
        Dim mb As MsgBoxResult

        On Error GoTo no_outfile

        ' No overwrite prompt is shown for names that IsDLFile accepts, even when promptoverride
        ' is set.
        If promptoverride And Not IsDLFile(fname) Then
            If fileexists(fname) Then
                mb = MsgBox("Overwrite contents of " & fname & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If mb = MsgBoxResult.No Then
                    save_to_file = 1
                    Exit Function
                End If
            End If
        End If

        r = save_file(fname, t, appendmode)

        If r = "" Then
            If savemsg Then MsgBox("Saved to " & fname)
            save_to_file = 0
        Else
            If savemsg Then MsgBox("Saved to " & fname & " failed" & vbCrLf & r, MsgBoxStyle.Exclamation)
            errmsg = r
            save_to_file = 2
        End If
        Exit Function
no_outfile:
        save_to_file = 2
    End Function

    ''' <summary>
    ''' Has the same return codes as save_to_file, but prompts before overwriting whenever
    ''' promptoverride is set, with no IsDLFile exception.
    ''' </summary>
    Function save_to_file_net(ByRef fname As String, ByRef t As String, Optional ByRef promptoverride As Boolean = False, Optional ByRef savemsg As Boolean = False, Optional ByRef appendmode As Boolean = False) As Short
        Dim r As String
        Dim mb As MsgBoxResult

        On Error GoTo no_outfile

        If promptoverride Then
            If fileexists(fname) Then
                mb = MsgBox("Overwrite contents of " & fname & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If mb = MsgBoxResult.No Then
                    save_to_file_net = 1
                    Exit Function
                End If
            End If
        End If
        r = save_file(fname, t, appendmode) 'using 'new' write method

        If r = "" Then
            If savemsg Then MsgBox("Saved to " & fname)
            save_to_file_net = 0
        Else
            If savemsg Then MsgBox("Saved to " & fname & " failed" & vbCrLf & r, MsgBoxStyle.Exclamation)
            errmsg = r
            save_to_file_net = 2
        End If
        Exit Function
no_outfile:
        save_to_file_net = 2
    End Function

    ''' <summary>
    ''' Drops any folder path and a trailing ".sql". For example, "C:\q\sales.sql" gives "sales".
    ''' The check is case-sensitive, so "SALES.SQL" keeps its extension.
    ''' </summary>
    Function get_short_queryname(ByRef s As String) As String
        Dim p As Short
        Dim result As String = ""
        If Len(s) = 0 Then Return result
        p = InStrRev(s, "\")
        If p = 0 Then
            result = s
        Else
            result = Mid(s, p + 1)
        End If
        If Right(result, 4) = ".sql" Then
            'if result ends in .sql then remove it
            result = Left(result, Len(result) - 4)
        End If
        Return result
    End Function

    Function geterror() As String
        'Return a message based on GetLastDLLError if it's non-zero
        'otherwise return a null string indicating no error
        Dim ErrCode As Integer
        ' Reads the error code left by the last Win32 call made through Declare; zero means no
        ' error.
        ErrCode = Err.LastDllError
        If ErrCode <> 0 Then
            geterror = FormatError(ErrCode) 'formats the error code into a string
        Else
            geterror = ""
        End If
    End Function
    ''' <summary>
    ''' Reuses a running Excel instance when GetObject finds one and sets xl_already_open, which
    ''' lets the caller tell a shared instance from one it started. Otherwise it creates a new
    ''' instance from the COM class id. If both fail, it returns Nothing and puts the reason in
    ''' result.
    ''' </summary>
    Function get_excel_application(ByRef result As String, Optional ByRef xl_already_open As Boolean = False) As Excel.Application
        Dim xlApp As Excel.Application = Nothing
        Dim ex1 As Exception
        Dim typ As Type
        result = ""
        xl_already_open = False
        Try
            xlApp = CType(GetObject(, "Excel.Application"), Excel.Application)
            If xlApp IsNot Nothing Then xl_already_open = True
        Catch e As Exception
            Try
                typ = Marshal.GetTypeFromCLSID(New Guid("00024500-0000-0000-C000-000000000046"))
                xlApp = CType(Activator.CreateInstance(typ), Excel.Application)
            Catch ex As Exception
                ex1 = ex
                result = "Unable to start Excel:" + ex1.Message
            End Try
        End Try
        Return (xlApp)
    End Function

    Function FormatError(ByRef errcode As Integer) As String
        Dim sBuf As String

        ' Retrieve the system error message for the last-error code
        sBuf = Space(200)
        ' The system message is written into a 200-character buffer; only the text before the
        ' first null character is kept and trimmed.
        FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, errcode, 0, sBuf, 200, 0)

        FormatError = Trim(text_before(sBuf, vbNullChar))
        ' Two specific codes get fixed messages that replace the system text.
        If errcode = &H80004005 Then
            FormatError = "Insufficient authority"
        End If
        If errcode = &H80040200 Then
            FormatError = "Undefined error - may be insufficient authority"
        End If

    End Function
    ''' <summary>
    ''' With machine_key set, a non-empty machine-wide value wins. With machine_key_only set as
    ''' well, the machine value is returned even when empty, and a missing value becomes "".
    ''' Otherwise it reads the per-user key used by VB's SaveSetting; on any error it returns
    ''' default_value and traces when dbug is on.
    ''' </summary>
    Function Get_Setting(ByRef sys2 As String, ByRef key As String, ByRef default_value As String,
                      Optional ByRef machine_key As Boolean = False, Optional ByRef machine_key_only As Boolean = False) As String
        'get setting from registry

        Dim retkey As String = ""

        On Error GoTo err_ren

        Dim retkey2 As String
        If machine_key Then
            retkey2 = Get_Setting_reg(sys2, key)
            If machine_key_only Then
                If retkey2 Is Nothing Then
                    retkey2 = ""
                End If
                Return retkey2
            End If
            If Not retkey2 Is Nothing And retkey2 <> "" Then
                Return retkey2
            End If
        End If
        Dim k As String = "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\Zalvitra\" & sys2
        ' Registry.GetValue returns default_value when the value name is missing but Nothing when
        ' the key itself does not exist, so both cases need handling.
        retkey2 = My.Computer.Registry.GetValue(k, key, default_value)

        If retkey2 Is Nothing Then
            'not found
            Get_Setting = default_value
        Else
            Get_Setting = retkey2
        End If
        Exit Function

err_ren:
        Get_Setting = default_value
        If dbug Then Call mod_trace("Get_Setting", sys2, key, Err.Description)
    End Function
    ''' <summary>
    ''' Shows only the rows that match sstring, writes the match count to dispcount, and updates the
    ''' status label. Prefixes are removed in a fixed order: "#", "-", ".", "*", "+". So "-.abc"
    ''' sets two flags, but ".-abc" searches for "-abc" from the start.
    ''' </summary>
    Sub do_filter_xg(ByVal sstring As String, ByRef xg As Xceed.Grid.GridControl, ByRef s As ToolStripStatusLabel,
                     Optional ByRef cellno As Short = 0, Optional ByRef dispcount As Integer = 0, Optional objname As String = "object",
                     Optional cellno2 As Short = -1, Optional extra_test_cell As Short = -1, Optional extra_test_value As String = "")
        Dim fs As Xceed.Grid.Cell
        Dim b As Boolean
        Dim fn As String
        Dim notstart, notend As Boolean
        Dim notmatch As Boolean
        Dim is_regex As Boolean
        Dim is_valid_regex As Boolean = True
        Dim at_start As Boolean = False
        Dim msg As String
        Dim numrows As Long = 0
        Dim rows_to_be_removed As Collection
        Dim test_value As String
        Dim val1 As String
        Dim f1 As Xceed.Grid.DataRow

        notstart = False
        notend = False
        notmatch = False
        ' The placeholder texts shown in an empty filter box are treated as no filter.
        If sstring = "Filter objects" Or sstring = "Filter entries" Then sstring = ""

        rows_to_be_removed = New Collection
        Try
            fn = sstring
            If Left(fn, 1) = "#" Then
                at_start = True
                fn = Mid(fn, 2)
            End If
            If Left(fn, 1) = "-" Then
                notstart = True
                fn = Mid(fn, 2)
            End If
            If Left(fn, 1) = "." Then
                fn = Mid(fn, 2)
                notend = True
            End If
            If fn.StartsWith("*") Then
                is_regex = True
                fn = Mid(fn, 2)
            End If
            If fn.StartsWith("+") Then
                notmatch = True
                fn = Mid(fn, 2)
            End If


            If Not s Is Nothing Then s.Text = "Applying filter..."
            DoEvents()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Dim r2 As Long = 0
            For Each f1 In xg.DataRows
                r2 = r2 + 1
                b = False
                ' A cellno of -1 or the "#" prefix tests every cell and stops at the first match.
                ' Otherwise cellno is tested, with cellno2 as a fallback when cellno does not
                ' match.
                If cellno = -1 Or at_start Then
                    'check all the cells in this row
                    For Each fs In f1.Cells
                        ' Prefix flags are passed positionally: "." makes the test require a match
                        ' at position 1, "-" inverts the result, and "+" requires the text to end
                        ' the value.
                        b = do_filter_xg_one(fs.Value, fn, notend, notstart, notmatch, is_regex, is_valid_regex)
                        If b Then Exit For
                    Next
                Else
                    val1 = Trim(f1.Cells(cellno).Value)
                    b = do_filter_xg_one(val1, fn, notend, notstart, notmatch, is_regex, is_valid_regex)
                    If cellno2 <> -1 Then
                        If Not b Then
                            val1 = Trim(f1.Cells(cellno2).Value)
                            b = do_filter_xg_one(val1, fn, notend, notstart, notmatch, is_regex, is_valid_regex)
                        End If
                    End If
                End If
                ' When extra_test_cell is given, a row that matched must also hold
                ' extra_test_value in that cell, compared without case.
                If extra_test_cell <> -1 And b Then
                    'see if both met
                    test_value = f1.Cells(extra_test_cell).Value
                    b = (test_value.ToLower = extra_test_value.ToLower)
                End If


                If b Then
                    numrows = numrows + 1
                End If
                ' Every 1000th row that does not match is first made visible, then collected and
                ' hidden after the loop.
                If r2 Mod 1000 = 0 And Not b Then
                    'remove the row so cleanup is easier
                    b = True
                    rows_to_be_removed.Add(f1)
                End If
                f1.Visible = b
            Next
        Catch ex As Exception
            msg = "do_filter"
            err_msg_simple(msg, ex, "")
        End Try
        Try
            For Each f1 In rows_to_be_removed
                f1.Visible = False
            Next

            xg.Visible = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            dispcount = numrows
            If Not s Is Nothing Then
                s.Text = format_word(objname, xg.DataRows.Count, False) & " displayed" 'show number shown
                If Len(sstring) > 0 Then
                    'only show this if filter applied
                    'if no filter not applied then it is the same as the number shown (and will be confusing)
                    s.Text = format_word(objname, numrows, False) & " (" & dispcount & " displayed)"
                    ' When a filter is set, the label shows the total row count with the matched
                    ' count in brackets.
                    s.Text = format_word(objname, xg.DataRows.Count, False) & " (" & numrows & " displayed)"
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Returns whether val1 passes one filter test. When regex is on, a pattern that fails to parse
    ''' clears is_valid_regex through ByRef, so later calls skip the regex and return True, inverted
    ''' if findnot is set. As a result, an invalid pattern shows every row unless negated.
    ''' </summary>
    Function do_filter_xg_one(ByVal val1 As String, ByVal fstring As String, ByVal findstart As Boolean,
                              ByVal findnot As Boolean, ByVal endswith As Boolean, ByVal is_regex As Boolean,
                              ByRef is_valid_regex As Boolean) As Boolean
        Dim result As Boolean
        Dim p As Integer

        If is_regex Then
            result = True 'default result if regex cannot be processed
            If is_valid_regex Then
                Try
                    'if the regex is invalid then once and subsquent time set a boolean to false to bypass do_filter
                    result = System.Text.RegularExpressions.Regex.IsMatch(val1, fstring, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Catch e As System.Exception
                    is_valid_regex = False
                End Try
            End If
        Else
            p = AQTInstr(val1, fstring)
            If findstart Then
                result = (p = 1)
            ElseIf endswith Then
                ' For the ends-with test, the match position must equal the length of val1 minus
                ' the length of fstring, plus one. For example, val1 "orders" and fstring "ers"
                ' give p 4, which equals 6 - 3 + 1, so the test passes.
                result = (p > 0) And (p = Len(val1) - Len(fstring) + 1)
            Else
                result = (p > 0)
            End If
        End If
        If findnot Then result = Not result
        Return result
    End Function
    ''' <summary>
    ''' An empty or placeholder filter matches everything. A leading "-" inverts the result, and a
    ''' following "." requires the match to start at position 1. Any exception returns False.
    ''' </summary>
    Function matches_filter(ByVal filter As String, ByVal inval As String) As Boolean
        Try
            Dim parm, testend, test_not As Boolean
            Dim p As Long
            If filter = "Filter objects" Or filter.ToLower = "filter" Then filter = ""
            If filter Is Nothing Or filter = "" Then
                matches_filter = True
                Exit Function
            End If
            test_not = False
            testend = False
            If Left(filter, 1) = "-" Then
                test_not = True
                filter = Mid(filter, 2)
            End If
            If Left(filter, 1) = "." Then
                filter = Mid(filter, 2)
                testend = True
            End If
            p = AQTInstr(inval, filter)
            If testend Then
                parm = (p = 1)
            Else
                parm = (p > 0)
            End If
            If test_not Then
                parm = Not parm
            End If
            matches_filter = parm
        Catch ex As Exception
            matches_filter = False
        End Try

    End Function
    ''' <summary>
    ''' Returns Nothing when the machine-wide key or value is missing; Get_Setting handles that
    ''' case.
    ''' </summary>
    Function Get_Setting_reg(ByRef sys2 As String, ByRef key As String) As String
        'look up registry entries in key "HKEY_LOCAL_MACHINE\SOFTWARE\Zalvitra\AQT\" & sys2
        Dim k As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Zalvitra\AQT\" & sys2
        Dim v As String = My.Computer.Registry.GetValue(k, key, Nothing)
        Return v
    End Function

End Module
