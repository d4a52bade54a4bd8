' Resolves date/time text, host, database alias and schema names, and expands the parameter
' strings used by aqtcomm commands. interpret_aqtcomm_parmvalue works in stages on one string.
' First a "$type(arg)" prefix is split into the text before it, the argument and the trailing
' text. The $result, $parm, $env and $option stages then substitute a value, and a
' "<NAME:modifiers>" token is replaced by a date, time or script value. Next, a string wholly in
' parentheses that holds a select statement is run and its first cell is taken, and $list builds a
' delimited list from a query, file, spreadsheet or literal values. The host name is cached in the
' module-level hostname, and the function reads the shared last_query_results, last_parms,
' query_results and errmsg.
Imports System.Net

Partial Module Module2

    ''' <summary>
    ''' Takes the date format, time format and timestamp delimiter from db when one is given,
    ''' otherwise from the options with a single space as delimiter. dtype is matched
    ''' case-insensitively: "d", "t" and "s" give date, time, or date+delimiter+time; "df" uses the
    ''' caller's dateformat; anything else returns "?". For "s", Now is read twice, once for each
    ''' half.
    ''' </summary>
    Public Function get_current_datetime(ByRef db As AQTDatabase, ByRef dtype As String, Optional ByVal dateformat As String = "") As String

        'returns current date/time

        Dim dformat As String
        Dim tformat As String
        Dim tsdelim As String
        If Not db Is Nothing Then
            dformat = db.dformat
            tformat = db.tformat
            tsdelim = db.tsdelim
        Else
            dformat = opt.date_format.value
            tformat = opt.time_format.value
            tsdelim = " "
        End If

        Select Case LCase(dtype)
            Case "d"
                get_current_datetime = VB6Format(Now, dformat)
            Case "t"
                get_current_datetime = VB6Format(Now, tformat)
            Case "s"
                get_current_datetime = VB6Format(Now, dformat) & tsdelim & VB6Format(Now, tformat)
            Case "df"
                get_current_datetime = VB6Format(Now, dateformat)
            Case Else
                get_current_datetime = "?"
        End Select

    End Function
    ''' <summary>
    ''' The lookup runs only while hostname is empty, and the result stays in the module-level
    ''' hostname for later calls. With On Error Resume Next, a failing lookup leaves hostname empty,
    ''' so the next call tries again. GetHostNameMethod values 1 to 3 pick a source; any other value
    ''' resolves "localhost" through DNS. Lookups over 5 seconds are traced when dbug is set.
    ''' </summary>
    Public Function get_host_name() As String

        'returns current Host Name

        On Error Resume Next

        If hostname = "" Then
            Dim tmr As New aqttimer(1)

            Select Case opt.GetHostNameMethod.value
                Case 1 : hostname = Dns.GetHostEntry("127.0.0.1").HostName
                Case 2 : hostname = My.Computer.Name()
                Case 3 : hostname = System.Environment.MachineName()
                Case Else : hostname = Dns.GetHostEntry("localhost").HostName
            End Select

            Dim secs As Double = tmr.GetElapsedSecs

            If secs > 5 And dbug Then
                mod_trace("get_host_name", opt.GetHostNameMethod.value, secs, "", "", "", "", "", "")
            End If
        End If

        get_host_name = hostname

    End Function
    ''' <summary>
    ''' Takes the text after "DBALIAS=" up to the next ";" in dbinfo and falls back to dsn_name when
    ''' that is absent or empty. Example: dbinfo "X=1;DBALIAS=SAMPLE;Y=2" gives "SAMPLE".
    ''' </summary>
    Public Function get_db2_alias(ByVal db As AQTDatabase) As String

        'returns DB alias property from dbinfo
        Dim DBALIAS, t As String
        DBALIAS = "DBALIAS="
        t = ""

        If InStr(db.dbinfo, DBALIAS) > 0 Then t = text_between(db.dbinfo, DBALIAS, ";")

        If t = "" Then t = db.dsn_name

        get_db2_alias = t

    End Function
    ''' <summary>
    ''' An empty creator returns "" even when dbname is set. Otherwise dbname is prefixed, joined
    ''' with ":" when aqt_type is "I" and with "." for every other type. Example: creator "dbo",
    ''' dbname "sales" gives "sales.dbo".
    ''' </summary>
    Public Function get_schemaname(ByRef db As AQTDatabase,
                                   ByRef creator As String,
                                   ByRef dbname As String) As String

        'returns qualified schema name based on creator & dbname

        Dim sch As String
        sch = ""
        If Len(creator) = 0 Then Return sch
        sch = creator

        If Len(dbname) > 0 Then
            If db.aqt_type = "I" Then sch = dbname & ":" & sch Else sch = dbname & "." & sch
        End If

        get_schemaname = sch

    End Function
    ''' <summary>
    ''' Returns the system directory from Environment, not the Windows root directory.
    ''' </summary>
    Public Function GetWinDir() As String

        GetWinDir = System.Environment.SystemDirectory

    End Function
    Public Function interpret_aqtcomm_parmvalue(ByRef db As AQTDatabase,
                                            ByVal s As String,
                                            ByRef parmmsg As Boolean,
                                            ByRef emsg As String) As String

        'interprets aqtcomm parameter value string & returns value of that parameter

        Dim v, ss, param, inst As String, j, i As Short, ifunc As Boolean
        v = "" : emsg = ""
        Dim [cstr], stype, aval, str, loptstr As String, enc As Boolean
        [cstr] = "" : stype = "" : aval = "" : str = "" : loptstr = "" : ifunc = False
        ' A string wholly in parentheses gets parms_replace first, and after the "<...>" stage it
        ' is checked as a select statement.
        enc = False : If s.StartsWith("(") And s.EndsWith(")") Then enc = True

        If enc Then s = parms_replace(s)

        ' Text before the first "$" is kept in str, and the type runs from "$" up to the first "("
        ' or space. Example: "abc$parm(2)xyz" gives str "abc", stype "$parm", s "2" and aval
        ' "xyz".
        i = InStr(s, "$")

        If i > 0 Then

            str = Left(s, i - 1)
            j = instr_any(s, "( ", i, 0)

            If j > 0 Then

                stype = Mid(s, i, j - i).ToLower
                s = Mid(s, j).Trim

                If s.StartsWith("(") Then s = Mid(s, 2)

                If stype.ToLower = "$list" Then
                    ' $list searches for its closing parenthesis with findstring; every other type
                    ' takes the first ")".
                    j = findstring(s, 1, 0, ")", True, "", False, "", False, False, False, False, True)
                Else
                    j = InStr(1, s, ")")
                End If

                ' When no ")" is found, s keeps the rest of the string and aval stays empty.
                If j > 0 Then
                    aval = Mid(s, j + 1)
                    s = Left(s, j - 1)
                End If

            End If

        End If

        ' The index comes from Val of the argument and is used only from 1 to Length-1. An index
        ' outside that range, or an empty slot, gives an empty value while str and aval are still
        ' kept.
        If stype = "$result" Then
            j = CInt(Val(s)) : v = ""
            If j > 0 And j < last_query_results.Length Then If Not (last_query_results(j) Is Nothing) Then v = last_query_results(j)
            s = str & v & aval
            parmmsg = True
        End If

        If stype = "$parm" Then
            j = CInt(Val(s)) : v = ""
            ' Same indexing as $result, with trailing spaces removed from the stored parameter.
            If j > 0 And j < last_parms.Length Then If Not (last_parms(j) Is Nothing) Then v = RTrim(last_parms(j))
            s = str & v & aval
            parmmsg = True
        End If

        If stype = "$env" Then
            v = GetEnvVariable(s)
            s = str & v & aval
            parmmsg = True
        End If

        ' s becomes only the option's value, dropping str and aval, or "" for an unknown name. For
        ' DefExportDirectory the function returns at once with the resolved default directory,
        ' skipping every later stage.
        If stype = "$option" Then

            Dim o As AQTOptionBase
            o = opt.get_option_with_name(s)

            If Not o Is Nothing Then

                s = o.valueS

                If o.name = opt.DefExportDirectory.name Then
                    Return opt.DefaultExportDirectory
                End If
            Else
                s = ""
            End If

            parmmsg = True

        End If

        ' Only the first "<" and the next ">" after it are used. The inner text is split on ":",
        ' the first part names the function, and DATE walks all parts as modifiers.
        i = InStr(1, s, "<", CompareMethod.Text)

        If i > 0 Then

            j = InStr(i, s, ">")

            If j > 0 Then v = Mid(s, i + 1, j - i - 1)
            Dim a As Collection
            a = splitup_line_coll(v, ":", True, False, True, "", False, False, False, False, False, False, False, False)

            If a.Count > 1 Then v = a(1)

            ifunc = True
            Select Case AQTUcase(v, True)
                Case "DATE"
                    Dim dt As Date = Now
                    Dim dformat As String = opt.date_format.value
                    Dim dpart, subval As String
                    ' Modifiers apply left to right on a date starting at Now. Example:
                    ' "<date:startof(m):add(d,14)>" moves to the 1st of the month at midnight,
                    ' then adds 14 days, giving the 15th.
                    For Each dpart In a
                        param = text_before(dpart, "(").ToLower
                        subval = text_between_brak(dpart, 1)
                        Select Case param
                            Case "startof"
                                Select Case subval
                                    ' Clears minutes and seconds of the current hour; milliseconds
                                    ' are left as they are.
                                    Case "h" : dt = dt.AddSeconds(dt.Second * -1) : dt = dt.AddMinutes(dt.Minute * -1)
                                    Case "d" : dt = DateSerial(dt.Year, dt.Month, dt.Day)
                                    ' DayOfWeek counts Sunday as 0, so weeks run Sunday to
                                    ' Saturday here and in endof(w). Both take the weekday from
                                    ' dt.
                                    Case "w" : Dim dow As Integer = dt.DayOfWeek : dt = DateSerial(dt.Year, dt.Month, dt.Day) : dt = dt.AddDays(dow * -1)
                                    Case "m" : dt = DateSerial(dt.Year, dt.Month, 1)
                                    Case "y" : dt = DateSerial(dt.Year, 1, 1)
                                End Select
                            Case "endof"
                                Select Case subval
                                    ' Moves to minute 59, second 59 of the same hour.
                                    Case "h" : dt = dt.AddSeconds(59 - dt.Second) : dt = dt.AddMinutes(59 - dt.Minute)
                                    Case "d" : dt = DateEndOfDay(dt)
                                    Case "w" : Dim fdow As Integer = 6 - dt.DayOfWeek : dt = DateSerial(dt.Year, dt.Month, dt.Day) : dt = dt.AddDays(fdow) : dt = DateEndOfDay(dt)
                                    ' First of the month plus one month minus one day lands on the
                                    ' last day for any month length. Example: 10 Feb 2024 goes to
                                    ' 1 Mar, then to 29 Feb, then to the end of that day.
                                    Case "m" : dt = DateSerial(dt.Year, dt.Month, 1) : dt = dt.AddMonths(1) : dt = dt.AddDays(-1) : dt = DateEndOfDay(dt)
                                    Case "y" : dt = DateSerial(dt.Year, 1, 1) : dt = dt.AddYears(1) : dt = dt.AddDays(-1) : dt = DateEndOfDay(dt)
                                End Select

                            Case "add", "sub"
                                ' The argument is "unit,count". A non-numeric count stays 0, so
                                ' the date does not move; "sub" negates the count, and an unknown
                                ' unit is ignored.
                                Dim incr = "", adate = "", adateval As Integer
                                split_two(subval, ",", incr, adate, True)
                                If IsNumeric(adate) Then adateval = CInt(Val(adate))
                                If param = "sub" Then adateval = adateval * -1
                                Select Case incr
                                    Case "h" : dt = dt.AddHours(adateval)
                                    Case "d" : dt = dt.AddDays(adateval)
                                    Case "w" : dt = dt.AddDays(adateval * 7)
                                    Case "m" : dt = dt.AddMonths(adateval)
                                    Case "y" : dt = dt.AddYears(adateval)
                                End Select

                            Case "format"
                                ' The bracketed text becomes a .NET format string for dt.ToString
                                ' below, replacing the date_format option.
                                dformat = text_between_brak(dpart, 1)

                            Case "from"
                                ' A single value is used only if IsDate accepts it. The
                                ' "value,format" form goes through ToDate; on error the message is
                                ' shown and dt keeps its current value.
                                If InStr(subval, ",") = 0 Then
                                    If IsDate(subval) Then dt = CDate(subval)
                                Else
                                    Dim yymmd As String = ""
                                    Dim aqtd As String = ""
                                    split_two(subval, ",", yymmd, aqtd, True)
                                    If yymmd <> "" Then
                                        Dim newd As Date = ToDate(yymmd, aqtd, errmsg)
                                        If errmsg <> "" Then
                                            err_msg_simple("date conversion", subval, errmsg)
                                        Else
                                            dt = newd
                                        End If
                                    End If
                                End If

                        End Select
                    Next

                    v = dt.ToString(dformat)

                ' TIME and TIMESTAMP format Now with the database's own formats and ignore any
                ' modifiers.
                Case "TIME"
                    v = get_current_datetime(db, "t")

                Case "TIMESTAMP"
                    v = get_current_datetime(db, "s")

                Case "SCRIPTNAME"
                    v = file_name(file_fname(batch_script_file))

                Case "SCRIPTPATH"
                    ' The trailing backslash is removed, and an empty directory falls back to the
                    ' current directory.
                    v = file_dir(batch_script_file)
                    v = remove_last_char(v, "\")

                    If v = "" Then
                        v = GetCurrDir()
                    End If

                ' An unmatched name leaves the token in s unless the "date(...)" form below
                ' applies.
                Case Else
                    ifunc = False

            End Select

            ' Handles a token written as "date(fmt)", which is not an exact "DATE" and so reaches
            ' Case Else. The format is converted by convert_dateformat2 and applied to the current
            ' date through "df"; the "date(" test is case-sensitive.
            If v.StartsWith("date(") And v.EndsWith(")") Then
                Dim dformat As String = Mid(v, 6, Len(v) - 6)
                dformat = convert_dateformat2(dformat)
                v = get_current_datetime(db, "df", dformat)
                ifunc = True
            End If

            ' Splices the value over the "<...>" token; any later tokens stay untouched.
            If ifunc Then s = Left(s, i - 1) & v & Mid(s, j + 1)

            parmmsg = True

        End If

        If enc Then

            ' The outer parentheses are stripped, and only a select statement is run, after
            ' dequoting and parameter replacement. The first column of the first row becomes the
            ' whole value. With no rows, s is left "" and the shared errmsg is passed back in
            ' emsg; a non-select string keeps its parentheses.
            ss = Trim(Mid(s, 2, Len(s) - 2))

            If IsSelectStmt(ss) Then

                s = ""
                ss = dequote(ss)
                ss = parms_replace(ss)
                disp_colinfo_array_new(db, ss, Nothing, Nothing, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)

                If query_results_cols > 0 And query_results_rows > 0 Then
                    v = query_results(1, 1)
                    s = v
                    parmmsg = True
                Else
                    If errmsg <> "" Then emsg = errmsg
                End If

            End If

        End If

        If stype = "$list" Then

            Dim a As Collection, db2 As AQTDatabase
            db2 = db
            ' Arguments are "name=value" pairs separated by ",", with double quotes removed from
            ' values. "db=" switches to another connection and stops with a message if that
            ' connection is not open.
            a = splitup_line_coll(s, ",", True, True, True, "", False, False, False, False, False, False, False, False)

            Dim sql As String = "", listfname As String = ""
            Dim xlfname As String = ""
            Dim filedelim As String = ","
            Dim startrow As Integer = 1, maxrows As Integer = 0
            Dim vals As String = ""
            Dim valdelim As String = ",", sheetname As String = ""
            Dim d, pn, pv As String, quote As Boolean = True
            Dim colnum As Short = 1
            Dim delim As String = ","

            For Each d In a

                pn = "" : pv = "" : split_two(d, "=", pn, pv, True) : pv = removechar(pv, """", False)

                Select Case pn.ToLower
                    Case "sql" : sql = pv
                    Case "file" : listfname = pv
                    Case "xlfile" : xlfname = pv
                    Case "db" : db2 = get_db(pv) : If db2 Is Nothing Then emsg = "You are not connected to database " & pv : Return ""
                    Case "quote" : quote = is_yes(pv)
                    Case "delim" : delim = batch_delim_decode(pv)
                    Case "filedelim" : filedelim = batch_delim_decode(pv)
                    Case "startrow" : startrow = CInt(Val(pv))
                    Case "sheet" : sheetname = pv
                    Case "maxrows" : maxrows = CInt(Val(pv))
                    Case "colno" : colnum = CShort(Val(pv))
                    Case "vals" : vals = pv
                    Case "valdelim" : valdelim = batch_delim_decode(pv)
                End Select

            Next

            s = ""
            Dim c As Collection = Nothing, s1 As String = "", ok As Boolean

            ' Only one source is used, checked in order: sql, file, xlfile, vals. A query is
            ' capped at opt.maxrows for its database and returns column colnum.
            If sql <> "" Then

                If Not IsSelectStmt(sql) Then
                    emsg = "SQL is not a select statement"
                    Return ""
                End If

                c = disp_colinfo_onecol(db2, sql, Nothing, Nothing, opt.maxrows(db2),
                                            colnum, ok, False, Nothing, s1)
                If Not ok Then emsg = s1 : Return ""

            ElseIf listfname <> "" Then

                c = read_file_lines_onecol(listfname, filedelim, colnum, emsg)
                If emsg <> "" Then Return ""

            ElseIf xlfname <> "" Then

                c = read_file_lines_onecol_xl(xlfname, sheetname, colnum, emsg)
                If emsg <> "" Then Return ""

            ElseIf vals <> "" Then

                c = splitup_line_coll(vals, valdelim, True, False, False, "", False, False, False, False, False, False, False, False)

            End If

            Dim v1 As String, i1 As Integer = 0, i2 As Integer = 0

            If Not c Is Nothing Then

                ' startrow counts every item from 1, maxrows counts only kept items, and maxrows 0
                ' means no limit. Example: items x, y, z with startrow=2 and maxrows=1 give "'y'".
                For Each v1 In c

                    i1 = i1 + 1

                    If i1 < startrow Then Continue For

                    i2 = i2 + 1

                    If maxrows > 0 And i2 > maxrows Then Exit For

                    ' With quote on, embedded single quotes are doubled and the item is wrapped,
                    ' so b'c becomes 'b''c'.
                    If quote Then v1 = Replace(v1, "'", "''") : If v1 Is Nothing Then v1 = ""
                    If quote Then v1 = "'" & v1 & "'"
                    If s <> "" Then s = s & delim
                    s = s & v1

                Next

            End If

            ' The list sits between the text before "$" and the text after ")".
            s = str & s & aval

        End If

        ' Trailing spaces are removed on every path except the early returns.
        Return RTrim(s)

    End Function

End Module
