' Expands placeholders in a batch parameter string through a fixed series of stages, each working
' on the output of the one before. It replaces the first $result(n), $parm(n), $env(name) and
' <keyword> token in turn. A string wholly wrapped in parentheses is then replaced by the first
' cell of a select query. Finally a $list(...) spec becomes a delimited list of values taken from
' a query, a text file or a spreadsheet column. It reads the shared arrays last_query_results and
' last_parms. Errors put text in emsg and return an empty string.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBA = Microsoft.VisualBasic.Strings
Imports System.IO

Partial Module Module2

    ''' <summary>
    ''' Each stage replaces only the first occurrence of its token. parmmsg is set when a token
    ''' stage finds its token, even if the value it substitutes is empty.
    ''' </summary>
    Public Function interpret_aqtcomm_parmvalue_old(ByRef db As AQTDatabase, ByVal s As String, ByRef parmmsg As Boolean, ByRef emsg As String) As String

        Dim p1, p2, p9 As Short
        Dim sx As String = ""
        Dim sx1, p3 As String
        Dim batch_result_line As String
        Dim lineno As Integer
        Dim startrow_no As Integer
        Dim lineobj As Object
        Dim X1 As Collection
        Dim newsql As String
        Dim sql_ok As Boolean
        Dim fdel As String
        Dim sqfile As String
        Dim sqxlfile As String
        Dim sqsheet As String
        Dim sqrowdel As String
        Dim sqquote As Boolean
        Dim sqcolno As Short
        Dim sqstartrow As Integer
        Dim sqmaxrows As Integer
        Dim sqdb_obj As AQTDatabase
        Dim sqrem, sqfldname As String
        Dim onecolcoll As Collection
        Dim sqfldvals As String
        Dim convertok As Boolean
        Dim sql As String
        Dim sqfldval As String
        Dim sqlist As String

        emsg = ""

        ' Example: for "a$result(2)b", p9 = 2 and p2 = 11, so sx1 = Mid(s, 10, 1) = "2", and slot
        ' 2 of last_query_results replaces the token.
        p9 = InStr(1, s, "$result(", CompareMethod.Text)
        If (p9 > 0) Then
            p2 = InStr(p9, s, ")")
            sx1 = s
            If (p2 > 0) Then
                sx1 = Mid(s, p9 + 8, p2 - p9 - 8)
            End If
            p1 = Val(sx1)
            sx = ""
            ' Slot 0 and indexes past the array end are never read; the token is then replaced by
            ' an empty string.
            If (p1 > 0 And p1 < last_query_results.Length) Then
                If last_query_results(p1) IsNot Nothing Then
                    sx = last_query_results(p1)
                End If
            End If
            s = VB.Left(s, p9 - 1) & sx & Mid(s, p2 + 1)

            parmmsg = True
        End If

        p9 = InStr(1, s, "$parm(", CompareMethod.Text)
        If (p9 > 0) Then
            p2 = InStr(p9, s, ")")
            sx1 = s
            If (p2 > 0) Then
                sx1 = Mid(s, p9 + 6, p2 - p9 - 6)
            End If
            p1 = Val(sx1)
            sx = ""
            If (p1 > 0 And p1 < last_parms.Length) Then
                If last_parms(p1) IsNot Nothing Then
                    ' Trailing spaces of a stored parameter are dropped.
                    sx = RTrim(last_parms(p1))
                End If
            End If
            s = VB.Left(s, p9 - 1) & sx & Mid(s, p2 + 1)

            parmmsg = True
        End If

        p9 = InStr(1, s, "$env(", CompareMethod.Text)
        If (p9 > 0) Then
            p2 = InStr(p9, s, ")")
            sx1 = s
            If (p2 > 0) Then
                sx1 = Mid(s, p9 + 5, p2 - p9 - 5)
            End If
            sx = GetEnvVariable(sx1)
            s = VB.Left(s, p9 - 1) & sx & Mid(s, p2 + 1)

            parmmsg = True
        End If

        ' A keyword inside angle brackets is matched case-insensitively through AQTUcase. An
        ' unknown keyword leaves the text in place, but parmmsg is still set.
        p9 = InStr(1, s, "<", CompareMethod.Text)
        If (p9 > 0) Then

            p2 = InStr(p9, s, ">")
            If (p2 > 0) Then
                sx = Mid(s, p9 + 1, p2 - p9 - 1)
            End If

            convertok = True
            Select Case AQTUcase(sx, True)
                Case "DATE"
                    sx = get_current_datetime(db, "d", "")
                Case "TIME"
                    sx = get_current_datetime(db, "t", "")
                Case "TIMESTAMP"
                    sx = get_current_datetime(db, "s", "")
                Case "SCRIPTNAME"
                    sx = file_name(file_fname(batch_script_file))
                Case "SCRIPTPATH"
                    sx = file_dir(batch_script_file)
                    ' The trailing backslash is removed. A script with no directory part falls
                    ' back to the current directory.
                    sx = remove_last_char(sx, "\")
                    If sx = "" Then sx = GetCurrDir()
                Case Else
                    convertok = False
            End Select
            ' The date(format) form is matched case-sensitively. Example: "date(yyyy)" has length
            ' 10, so Mid(sx, 6, 4) yields "yyyy", which convert_dateformat turns into the format
            ' passed to get_current_datetime.
            If sx.StartsWith("date(") And sx.EndsWith(")") Then
                p3 = Mid(sx, 6, Len(sx) - 6)
                p3 = convert_dateformat(p3)
                sx = get_current_datetime(db, "df", p3)
                convertok = True
            End If
            If convertok Then s = VB.Left(s, p9 - 1) & sx & Mid(s, p2 + 1)

            parmmsg = True
        End If

        ' Example: "(select max(id) from t)" runs the inner query and becomes the value in row 1,
        ' column 1 of the global query_results grid.
        If VB.Left(s, 1) = "(" And VB.Right(s, 1) = ")" Then

            'is sql so convert it and convert into a value

            sql = Trim(Mid(s, 2, (Len(s) - 2)))
            ' s is cleared first, so text in parentheses that is not a select, or a query with no
            ' rows, yields an empty string.
            s = ""
            If LCase(VB.Left(sql, 6)) = "select" Then
                disp_colinfo_array_new(db, sql, Nothing, Nothing, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)
                If query_results_cols > 0 And query_results_rows > 0 Then
                    sx = query_results(1, 1)
                    s = sx
                    parmmsg = True

                Else
                    ' When the query fails, the global errmsg filled by the query routine is
                    ' passed back through emsg.
                    If errmsg <> "" Then
                        emsg = errmsg
                    End If
                End If

            End If
        End If

        ' This stage sees the string left by the stages above, so a $list must be the whole
        ' remaining string.
        p9 = InStr(1, s, "$list(", CompareMethod.Text)
        If (p9 > 0) Then

            ' Defaults: comma output delimiter, quoted values, column 1, comma file delimiter, the
            ' caller's database, start at row 1, no row limit.
            fdel = ","

            sql_ok = False

            sqquote = True

            sqsheet = ""
            sqcolno = 1
            sqrowdel = ","
            sqxlfile = ""
            sqfile = ""
            sqdb_obj = db
            sqstartrow = 1
            sqmaxrows = 0

            newsql = ""
            ' Mid(s, 7, Len(s) - 7) strips "$list(" and the final ")". For example,
            ' "$list(sql=select a from t)" leaves "sql=select a from t".
            sqlist = Trim(Mid(s, 7, Len(s) - 7))

            ' Each comma-separated item is split on "=" into a key and a value with double quotes
            ' removed. Unknown keys are ignored, and a later duplicate key overrides an earlier
            ' one.
            X1 = splitup_line_coll(sqlist, ",", True, True, True, "", False, False, False, False, False, False, False, False)
            For Each lineobj In X1
                sqfldname = lineobj
                'check each statement
                sqrem = ""
                sqfldvals = ""
                split_two(sqfldname, "=", sqrem, sqfldvals, True)
                sqfldvals = removechar(sqfldvals, """", False)
                Select Case sqrem.ToLower()
                    Case "sql"
                        newsql = sqfldvals
                    Case "file"
                        sqfile = sqfldvals
                    Case "xlfile"
                        sqxlfile = sqfldvals
                    Case "db"
                        ' The "db" key switches the query to another named connection. An unknown
                        ' connection aborts with a message.
                        sqdb_obj = get_db(sqfldvals)
                        If sqdb_obj Is Nothing Then
                            emsg = "You are not connected to database " & sqfldvals
                            Return ""
                        End If
                    Case "quote"
                        sqquote = is_yes(sqfldvals)
                    Case "delim"
                        fdel = batch_delim_decode(sqfldvals)
                    Case "filedelim"
                        sqrowdel = batch_delim_decode(sqfldvals)
                    Case "startrow"
                        sqstartrow = Val(sqfldvals)
                    Case "sheet"
                        sqsheet = sqfldvals
                    Case "maxrows"
                        sqmaxrows = Val(sqfldvals)
                    Case "colno"
                        sqcolno = Val(sqfldvals)
                End Select

            Next lineobj

            s = ""
            onecolcoll = Nothing
            batch_result_line = ""

            ' Sources are tried in order sql, file, xlfile, and the first non-empty one wins; the
            ' GoTo skips the rest. With none given, onecolcoll stays Nothing and the result is
            ' empty.
            If newsql <> "" Then

                If LCase(VB.Left(newsql, 6)) <> "select" Then
                    emsg = "SQL is not a select statement"
                    Return ""
                End If

                ' Rows fetched are capped by the connection's maxrows option. On failure the
                ' message comes back in batch_result_line.
                onecolcoll = disp_colinfo_onecol(sqdb_obj, newsql, Nothing, Nothing, opt.maxrows(sqdb_obj), sqcolno, sql_ok, False, Nothing, batch_result_line)
                If Not sql_ok Then
                    emsg = batch_result_line
                    Return ""
                End If

                GoTo do_result
            End If

            If sqfile <> "" Then
                onecolcoll = read_file_lines_onecol(sqfile, sqrowdel, sqcolno, emsg)
                If emsg <> "" Then
                    Return ""
                End If
                GoTo do_result
            End If

            If sqxlfile <> "" Then
                onecolcoll = read_file_lines_onecol_xl(sqxlfile, sqsheet, sqcolno, emsg)
                If emsg <> "" Then
                    Return ""
                End If
                GoTo do_result
            End If

do_result:

            ' lineno counts every row, while startrow_no counts only the kept rows. Example:
            ' startrow=2, maxrows=2 over a,b,c,d skips a, keeps b and c, and stops at d, giving
            ' 'b','c'.
            lineno = 0
            startrow_no = 0
            If onecolcoll IsNot Nothing Then
                For Each lineobj In onecolcoll
                    sqfldval = lineobj
                    lineno = lineno + 1
                    If lineno >= sqstartrow Then
                        startrow_no = startrow_no + 1
                        If sqmaxrows > 0 And startrow_no > sqmaxrows Then
                            Exit For
                        End If
                        If sqquote Then
                            ' Embedded single quotes are doubled before wrapping, so "O'Neil"
                            ' becomes 'O''Neil'.
                            sqfldval = Replace(sqfldval, "'", "''")
                            If sqfldval Is Nothing Then
                                sqfldval = ""
                            End If
                            sqfldval = "'" & sqfldval & "'"
                        End If
                        ' The delimiter goes before every kept value except the first, so there is
                        ' no leading or trailing delimiter.
                        If startrow_no > 1 Then
                            s = s & fdel
                        End If
                        s = s & sqfldval
                    End If
                Next lineobj
            End If

        End If

        ' Trailing spaces are trimmed from whichever stage produced the final string.
        Return RTrim(s)

    End Function


End Module
