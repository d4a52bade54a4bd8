' Converts date, time and timestamp literals from a source pattern into the database's own format,
' splits SQL text into statements at a delimiter, and offers small helpers for filter boxes, drawn
' lines, cursors and connection strings. The timestamp converter cuts its input by the lengths of
' the date and time patterns and feeds the pieces through the date and time converters, which fill
' the caller's date_type and time_type records before format_date, format_time or format_timestamp
' render them. SplitSQLIntoStmts calls ScanForDelim repeatedly, each time starting just past the
' previous delimiter, and collects the trimmed, non-empty pieces in order. Most helpers report
' failure through a ByRef flag or by returning their input or an empty string rather than raising.
Option Strict Off
Option Explicit On

Imports Xceed.Grid

Partial Module Module2
    ''' <summary>
    ''' Reads the year, day and month from s at the positions where "yyyy", "dd" and "MMM" or "MM"
    ''' appear in from_type, stores them in td and returns format_date's rendering with e False.
    ''' Example: from_type "dd.MM.yyyy" and s "05.11.2023" give yy 2023, dd 5, mm 11. If from_type
    ''' lacks "yyyy" or "dd", or any step raises, control falls to L1 and s is returned, already
    ''' stripped of its quotes, with e True.
    ''' </summary>
    Public Function format_date_change(ByVal s As String, ByRef from_type As String, ByRef nativedt_format As Boolean, ByRef e As Boolean, ByRef td As Database.date_type, ByRef db As AQTDatabase) As String
        Dim ts As String
        Dim datein As Date
        Dim apos As Boolean
        On Error GoTo L1
        If s = "" Then Return ""
        ' A leading apostrophe marks a quoted literal; the first and last characters are dropped
        ' before parsing and quotes are put back around the result.
        apos = (Left(s, 1) = "'")
        If apos Then s = Mid(s, 2, Len(s) - 2)
        Dim i As Short
        Dim dstr As String
        i = InStr(from_type, "yyyy")
        If i = 0 Then
        Else
            td.yy = Val(Mid(s, i, 4))
            i = InStr(from_type, "dd")
            If i = 0 Then
            Else
                td.dd = Val(Mid(s, i, 2))
                ' "MMM" is tested before "MM" because "MM" would also match inside "MMM"; the
                ' month name is resolved by building a "d-Mon-yyyy" string and letting DateValue
                ' parse it under the current culture.
                i = InStr(from_type, "MMM")
                If i > 0 Then
                    dstr = CStr(td.dd) & "-" & Mid(s, i, 3) & "-" & CStr(td.yy)
                    datein = DateValue(dstr)
                    td.mm = Month(datein)
                Else
                    i = InStr(from_type, "MM")
                    ' With no month token, td.mm keeps whatever value the caller's record already
                    ' held.
                    If i = 0 Then
                    Else
                        td.mm = Val(Mid(s, i, 2))
                    End If
                End If
                ts = format_date(td, nativedt_format, db)
                If apos Then ts = "'" & ts & "'"
                e = False
                Return ts
            End If
        End If
L1:
        ts = s
        e = True
        Return ts
    End Function


    ''' <summary>
    ''' Fills td.hh, td.nn and td.ss from s at the positions of "HH", "mm" and "ss" in from_type,
    ''' then returns format_time's text with e False; a missing token or a runtime error returns s
    ''' with e True. Example: from_type "HH:mm:ss" and s "14:30" (length 5) give hh 14, nn 30 from
    ''' position 4, and ss 0 because 5 &lt; 7 + 1.
    ''' </summary>
    Public Function format_time_change(ByVal s As String, ByRef from_type As String, ByRef nativedt_format As Boolean, ByRef e As Boolean, ByRef td As Database.time_type, ByRef db As AQTDatabase) As String
        Dim ts As String
        Dim apos As Boolean
        Dim i As Short
        On Error GoTo L1
        If s = "" Then Return ""
        apos = (Left(s, 1) = "'")
        If apos Then s = Mid(s, 2, Len(s) - 2)
        i = Len(s)
        Dim j As Short
        j = InStr(from_type, "HH")
        If j = 0 Then
        Else
            ' Hours become 0 for any input shorter than 4 characters, whatever the position of
            ' "HH".
            If i < 4 Then
                td.hh = 0
            Else
                td.hh = CShort(Val(Mid(s, j, 2)))
            End If
            ' Lower-case "mm" means minutes here; convert_timeformat turns "hh:nn:ss" into this
            ' "HH:mm:ss" form.
            j = InStr(from_type, "mm")
            If j = 0 Then GoTo L1
            If i < j + 1 Then
                td.nn = 0
            Else
                td.nn = CShort(Val(Mid(s, j, 2)))
            End If
            j = InStr(from_type, "ss")
            If j = 0 Then GoTo L1
            If i < j + 1 Then
                td.ss = 0
            Else
                td.ss = CShort(Val(Mid(s, j, 2)))
            End If
            ts = format_time(td, nativedt_format, db)
            e = False
            If apos Then
                Return "'" & ts & "'"
            Else
                Return ts
            End If
        End If
L1:
        e = True
        Return s
    End Function

    ''' <summary>
    ''' Expects s as a date of Len(fd) characters, one separator, a time of Len(ft) characters, one
    ''' separator, then fraction digits. Example: fd "yyyy-MM-dd", ft "HH:mm:ss" and s "2023-11-05
    ''' 14:30:00.123456" give the date from 1 to 10, the time "14:30:00" from 12, and the fraction
    ''' "123456" from 21.
    ''' </summary>
    Public Function format_timestamp_change(ByRef s As String, ByRef fd As String, ByRef ft As String, ByRef td As String, ByRef tt As String, ByRef nativedt_format As Boolean, ByRef datalen As Integer, ByRef always_show_time As Boolean, ByRef db As AQTDatabase) As String
        Dim ts As String
        Dim sdt As String
        Dim stm As String
        Dim sfr As String
        Dim tfs As String
        Dim apos As Boolean
        Dim dt As Database.date_type
        Dim tm As Database.time_type
        Dim ts1 As Database.timestamp_type
        Dim e As Boolean
        Dim i As Short
        Dim type As String
        type = ""
        On Error GoTo L1
        If s = "" Then Return ""
        ' An apostrophe or "#" is accepted as the enclosing mark; the opening character is
        ' remembered in type and used at both ends of the result. Because s is ByRef, the
        ' stripping also changes the caller's variable.
        apos = (Left(s, 1) = "'") Or (Left(s, 1) = "#")
        If apos Then
            type = Left(s, 1)
            s = Mid(s, 2, Len(s) - 2)
        End If
        If isnullstring((s)) Then Return s
        sdt = Left(s, Len(fd))
        stm = Mid(s, Len(fd) + 2, Len(ft))
        sfr = Mid(s, Len(fd) + Len(ft) + 3)
        dt = New Database.date_type
        ' Only the dt and tm records filled by reference are used; the returned strings are
        ' discarded, and an error flag from either step returns s unchanged from this point.
        tfs = format_date_change(sdt, fd, nativedt_format, e, dt, db)
        If e Then Return s
        tm = New Database.time_type
        tfs = format_time_change(stm, ft, nativedt_format, e, tm, db)
        If e Then Return s
        ts1 = New Database.timestamp_type
        ts1.yy = dt.yy
        ts1.mm = dt.mm
        ts1.dd = dt.dd
        ts1.hh = tm.hh
        ts1.nn = tm.nn
        ts1.ss = tm.ss
        ' Val("123") gives fraction 123000; only whether it is nonzero matters below, because the
        ' printed digits come from sfr.
        ts1.fraction = Val(sfr) * 1000
        Dim l1 As Short
        Dim l2 As Short
        get_ts_lengths(datalen, l1, l2)
        ts = format_timestamp(ts1, nativedt_format, 1, l1, l2, db, always_show_time)
        ' Everything after the last "." in the formatted text is replaced by the original fraction
        ' digits, so the input's precision is kept whatever lengths format_timestamp used.
        If ts1.fraction > 0 Then
            i = InStrRev(ts, ".")
            If i > 0 Then ts = Mid(ts, 1, i) & sfr
        End If
        If apos Then
            Return type & ts & type
        Else
            Return ts
        End If
L1:
        Return s
    End Function

    ''' <summary>
    ''' Draws a horizontal line along the top or bottom edge of the panel's client area on a
    ''' Graphics from CreateGraphics, which is not kept, so a later repaint of the panel erases it;
    ''' any exception is ignored.
    ''' </summary>
    Public Sub draw_panel_line(ByVal p As Panel, ByVal c As Color, Optional ByVal linewidth As Integer = 2, Optional ByVal top As Boolean = False)
        Try
            Dim p1 As Pen
            Dim rect As System.Drawing.Rectangle
            Dim yval As Integer
            Dim g As System.Drawing.Graphics
            p1 = New Pen(c, linewidth)
            rect = p.ClientRectangle
            If top Then
                yval = rect.Top
            Else
                yval = rect.Bottom
            End If
            g = p.CreateGraphics
            g.DrawLine(p1, rect.Left, yval, rect.Right, yval)
            p1.Dispose()
            g.Dispose()
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as draw_panel_line but for a TreeView's client area.
    ''' </summary>
    Public Sub draw_tv_line(ByVal tv As TreeView, ByVal c As Color, Optional ByVal linewidth As Integer = 2, Optional ByVal top As Boolean = False)
        Try
            Dim p1 As Pen
            Dim rect As System.Drawing.Rectangle
            Dim g As System.Drawing.Graphics
            p1 = New Pen(c, linewidth)
            rect = tv.ClientRectangle
            g = tv.CreateGraphics
            If top Then
                g.DrawLine(p1, rect.Left, rect.Top, rect.Right, rect.Top)
            Else
                g.DrawLine(p1, rect.Left, rect.Bottom, rect.Right, rect.Bottom)
            End If
            p1.Dispose()
            g.Dispose()
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' IIf returns Object, converted to FontStyle under Option Strict Off; since Regular is 0,
    ''' font_bold(True) Or font_italic(True) yields Bold plus Italic.
    ''' </summary>
    Function font_bold(ByVal bold As Boolean) As FontStyle
        Return IIf(bold, FontStyle.Bold, FontStyle.Regular)
    End Function
    Function font_italic(ByVal italic As Boolean) As FontStyle
        Return IIf(italic, FontStyle.Italic, FontStyle.Regular)
    End Function

    '-------------------------------------------------------------------------------
    ' Procedure: GetCurrDir
    ' Purpose: Returns the current directory.
    '-------------------------------------------------------------------------------
    '
    Function GetCurrDir() As String

        GetCurrDir = System.Environment.CurrentDirectory

    End Function

    ''' <summary>
    ''' Looks for "parmname=" in db.dbinfo ignoring case and returns the text up to the next ";"
    ''' with double quotes removed. Example: dbinfo "DSN=abc;UID=""u1"";" and parmname "uid" give
    ''' u1. Returns "" when db is Nothing or the name is absent.
    ''' </summary>
    Function get_connection_parm(ByVal db As AQTDatabase, ByVal parmname As String) As String
        If db Is Nothing Then Return ""
        Dim parm As String
        Dim dbparm As String
        parm = ""
        dbparm = parmname & "="

        If InStr(1, db.dbinfo, dbparm, CompareMethod.Text) > 0 Then
            parm = text_between(db.dbinfo, dbparm, ";")
            parm = removechar(parm, """", False)
        End If
        Return parm
    End Function
    ''' <summary>
    ''' Replace compares case-sensitively, and "mmm" is handled first so "dd-mmm-yyyy" becomes
    ''' "dd-MMM-yyyy" instead of "dd-MMm-yyyy"; "mm/dd/yyyy" becomes "MM/dd/yyyy".
    ''' </summary>
    Function convert_dateformat(ByVal df As String) As String
        Dim s As String
        s = Replace(df, "mmm", "MMM")
        s = Replace(s, "mm", "MM")
        Return s
    End Function
    ''' <summary>
    ''' Leaves a lone "mm" alone and upper-cases only an "hh" that precedes minutes, so "yyyy-mm-dd
    ''' hh:mm" becomes "yyyy-mm-dd HH:mm".
    ''' </summary>
    Function convert_dateformat2(ByVal df As String) As String
        Dim s As String
        s = Replace(df, "mmm", "MMM")
        s = Replace(s, "hhmm", "HHmm")
        s = Replace(s, "hh:mm", "HH:mm")
        Return s
    End Function
    Function convert_timeformat(ByVal tf As String) As String
        Dim s As String
        s = Replace(tf, "nn", "mm")
        s = Replace(s, "hh", "HH")
        Return s
    End Function
    ''' <summary>
    ''' Restores a minimized form before focusing it; any exception, for example from a disposed
    ''' form, is ignored.
    ''' </summary>
    Sub ActivateWindow(ByVal f As System.Windows.Forms.Form)
        Try
            If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
            f.Focus()
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Besides IsDate, rejects text with exactly one "." or exactly one "-", and any comma, so
    ''' "2023-11" is refused while "2023-11-05" passes.
    ''' </summary>
    Function is_date(ByVal inval As String) As Boolean
        If IsDate(inval) = False Then Return False
        If InStr(inval, ".") > 0 Then
            If count_char(inval, ".") = 1 Then Return False
        End If
        If InStr(inval, "-") > 0 Then
            If count_char(inval, "-") = 1 Then Return False
        End If
        If InStr(inval, ",") > 0 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' The Enter handlers clear the placeholder msg so the user types into an empty box, and
    ''' FilterReset puts it back when the box is left empty; only the TextBox form also selects the
    ''' text.
    ''' </summary>
    Public Sub FilterEnter(ByVal txtfilter As TextBox, Optional ByVal msg As String = "Filter objects")
        If txtfilter.Text = msg Then
            txtfilter.Text = ""
        End If
        select_text(txtfilter)
    End Sub
    Public Sub FilterEnter(ByVal txtfilter As ToolStripTextBox, Optional ByVal msg As String = "Filter")
        If txtfilter.Text = msg Then
            txtfilter.Text = ""
        End If
    End Sub
    Public Sub FilterEnter(ByVal cmbfilter As ComboBox, Optional ByVal msg As String = "Filter objects")
        If cmbfilter.Text = msg Then
            cmbfilter.Text = ""
        End If
    End Sub
    Public Sub FilterReset(ByVal txtfilter As TextBox, Optional ByVal msg As String = "Filter objects")
        If txtfilter.Text = "" Then txtfilter.Text = msg
    End Sub
    Public Sub FilterReset(ByVal txtfilter As ToolStripTextBox, Optional ByVal msg As String = "Filter")
        If txtfilter.Text = "" Then txtfilter.Text = msg
    End Sub
    Public Sub FilterReset(ByVal cmbfilter As ComboBox, Optional ByVal msg As String = "Filter")
        If cmbfilter.Text = "" Then cmbfilter.Text = msg
    End Sub
    ''' <summary>
    ''' Passes the current filter, minus the placeholder, to the dbatabfilt dialog through the
    ''' shared dbatabfilt_value, shows it modally and writes the result back only if it differs; an
    ''' empty result restores the placeholder.
    ''' </summary>
    Public Sub FilterDoubleClick(ByVal txtfilter As TextBox, ByVal caption As String, Optional ByVal msg As String = "Filter objects")
        If caption = "" Then
            caption = "Filter rows"
        End If
        dbatabfilt_value = txtfilter.Text
        If dbatabfilt_value = msg Then dbatabfilt_value = ""
        dbatabfilt.dbatabfilt_title = caption
        dbatabfilt.ShowDialog()
        If dbatabfilt_value <> txtfilter.Text Then
            txtfilter.Text = dbatabfilt_value
            If txtfilter.Text = "" Then txtfilter.Text = msg
        End If
    End Sub
    ''' <summary>
    ''' Tests substrings in order and the first match wins, so a name containing both "db2" and "sql
    ''' server" maps to "db2"; an Access driver name containing "(*.mdb)" maps to "access".
    ''' </summary>
    Public Function get_image_for_driver(ByVal drivername As String) As String
        Dim dn As String
        dn = drivername.ToLower
        If dn.Contains("db2") Then
            Return "db2"
        ElseIf dn.Contains("oracle") Then
            Return "oracle"
        ElseIf dn.Contains(".mdb") Then
            Return "access"
        ElseIf dn.Contains("sqlite") Then
            Return "sqllite"
        ElseIf dn.Contains(".xls") Then
            Return "excel"
        ElseIf dn.Contains("mysql") Then
            Return "mysql"
        ElseIf dn.Contains("informix") Then
            Return "informix"
        ElseIf dn.Contains("teradata") Then
            Return "teradata"
        ElseIf dn.Contains("sql server") Then
            Return "sqlserver"
        ElseIf dn.Contains("netezza") Then
            Return "netezza"
        ElseIf dn.Contains("postgres") Then
            Return "postgres"
        ElseIf dn.Contains("sybase") Then
            Return "sybase"
        Else
            Return "other"
        End If
    End Function

    ''' <summary>
    ''' Starts from opt.semidelim(db); when sql is an "sdelim" command it clears the shared
    ''' batch_delim, lets interpret_aqtcomm set it, and returns that value with found_delim True.
    ''' Errors are ignored and the default is returned.
    ''' </summary>
    Public Function sql_get_delim_unused(ByVal sql As String, ByVal db As AQTDatabase, ByRef found_delim As Boolean) As String
        Dim s As String
        s = opt.semidelim(db)
        found_delim = False
        Try
            If get_aqtcomm_command(sql) = "sdelim" Then
                batch_delim = ""
                interpret_aqtcomm(sql, db, Nothing, "", Nothing, Nothing, Nothing, Nothing, Nothing)
                If batch_delim <> "" Then
                    s = batch_delim
                    found_delim = True
                End If
            End If
        Catch e As Exception
        End Try
        Return s
    End Function

    Function GetAQTCommands_unused(ByVal insql As String, ByRef outsql As String) As Collection
        Return Nothing
    End Function
    Public Function SplitSQLIntoStmts_old(ByVal sqltext As String, ByVal db As AQTDatabase, ByRef delim As String) As Collection
        Return Nothing
    End Function
    ''' <summary>
    ''' The loop ends only through the Exit While once ScanForDelim finds no further delimiter,
    ''' because done is never set. Example with ";": "a;b" gives delimpos 2 and piece "a", then
    ''' scanning from 3 finds nothing and "b" is taken, so the collection holds "a" and "b".
    ''' </summary>
    Public Function SplitSQLIntoStmts(ByVal sqltext As String, ByVal db As AQTDatabase, ByRef delim As String) As Collection
        Dim scan_point As Integer
        Dim line As String
        Dim foundit As Boolean
        Dim outlines As New Collection
        Dim prev_line As String
        Dim lineno As Integer
        Dim actual_startline As Integer
        Dim x As Short
        Dim linestruns As Short
        Dim done As Boolean
        Dim delimpos As Integer
        Try

            prev_line = ""
            foundit = False
            lineno = 0
            line = ""
            actual_startline = 0
            linestruns = 0

            words_count = 0

            x = 0

            scan_point = 1
            done = False
            lineno = 1
            While Not (done And Len(prev_line) = 0)
                delimpos = ScanForDelim(db, sqltext, delim, scan_point)
                If delimpos = 0 Then
                    line = Mid(sqltext, scan_point)
                Else
                    ' The length delimpos - scan_point - Len(delim) + 1 drops one extra character
                    ' per additional delimiter character: for "select 1" + LF + "go" the delimiter
                    ' is at 10, the length is 8, and the LF before "go" is cut.
                    line = Mid(sqltext, scan_point, delimpos - scan_point - Len(delim) + 1)
                End If
                'remove any trailing crlf's
                line = remove_last_char(line, vbCr)
                'trim off any possible leading crlf
                While line.StartsWith(vbCrLf)
                    line = Mid(line, 3)
                End While
                ' Trim removes only spaces, so the CrLf loop above is what strips leading blank
                ' lines; empty pieces, as from ";;", are not added.
                line = Trim(line)
                If line <> "" Then outlines.Add(line)
                If delimpos = 0 Then
                    Exit While
                End If
                scan_point = delimpos + Len(delim)
            End While
        Catch e As Exception
            ' Statements collected before the error are still returned.
            Call err_msg_simple("SplitSQLIntoStmts", e.Message, "")
        End Try

        Return outlines
    End Function
    Public Function GetOneSQLStmt(ByVal lines As Collection, ByRef db As AQTDatabase, ByVal delim As String, ByRef spos As Integer, ByRef remove_comments_from_sql As Boolean, ByRef nomore As Boolean, ByRef line_no As Integer, ByRef start_line As Integer) As String
        Return ""
    End Function
    ''' <summary>
    ''' Returns the text before the first "--", "" when the line starts with it, or the line
    ''' unchanged; "select 1 -- x" gives "select 1 " with its trailing space.
    ''' </summary>
    Public Function RemoveCommentFromLine(ByVal inline As String) As String
        Dim i As Integer
        i = InStr(inline, "--")
        If i = 0 Then
            Return inline
        ElseIf i = 1 Then
            Return ""
        Else
            Return Left(inline, i - 1)
        End If
    End Function

    Public Function ScanForDelim(ByRef db As AQTDatabase, ByRef inline As String, ByVal delim As String, ByVal spos As Integer) As Integer
        Dim str_2byte As String
        Dim usedelim As Boolean
        Dim dchar As String
        Dim startofline As Boolean
        Dim endofline As Boolean
        Dim delimlen As Short
        Dim apos As Boolean
        ScanForDelim = 0
        On Error GoTo L2
        If iscomment(db, inline, False) Then
            Return ScanForDelim
        End If
        If Len(inline) = 0 Then Return ScanForDelim

        ' The delimiter and each slice are lower-cased, so "GO" and "Go" match "go".
        delim = delim.ToLower
        usedelim = False

        If delim = "/" Or delim = "go" Then usedelim = True

        If delim = " " Then Return ScanForDelim

        delimlen = Len(delim)


        'check if beginning or end of line. for normal delim char like ; it is ok for it to be in middle of line
        'to be instruction end
        While spos <= Len(inline)
            str_2byte = Mid(inline, spos, delimlen).ToLower
            If str_2byte = delim Then
                ' For "/" and "go" a match counts only when the character before it is a line feed
                ' (or it is at position 1) and the character right after the whole match is LF,
                ' CR or space (or the match ends the text).
                If usedelim Then
                    startofline = False
                    endofline = False
                    If spos = 1 Then
                        startofline = True
                    Else
                        If Mid(inline, spos - 1, 1) = vbLf Then
                            startofline = True
                        End If
                    End If
                    ' Example: in "select 1" + LF + "go" + LF, "go" at 10 follows an LF and is
                    ' followed by an LF, so 10 is returned; "good" fails because "o" follows the
                    ' match.
                    If Not (spos + delimlen - 1 < Len(inline)) Then
                        endofline = True
                    Else
                        dchar = Mid(inline, spos + delimlen, 1)
                        If dchar = vbLf Or dchar = vbCr Or dchar = " " Then
                            endofline = True
                        End If
                    End If
                    'only consider delim at start, or end, of line, or if it is the last delim in file
                    If startofline And endofline Then
                        Return spos
                    End If
                Else
                    Return spos
                End If
            ElseIf str_2byte = "'" Then
                apos = False
                If db IsNot Nothing Then
                    ' When db.aqt_type is "Y", an apostrophe preceded by a backslash is taken as
                    ' escaped and does not open a string.
                    If db.aqt_type = "Y" And spos > 1 Then
                        If Mid(inline, spos - 1, 1) = "\" Then apos = True
                    End If
                End If
                If apos = False Then
                    ' Jumps to the closing apostrophe, and the increment below resumes after it,
                    ' so 'it''s' is read as two adjacent strings; an unclosed string means no
                    ' delimiter in the rest of the text.
                    spos = InStr(spos + 1, inline, "'")
                    If spos = 0 Then Return ScanForDelim
                End If
            ElseIf str_2byte = """" Then
                spos = InStr(spos + 1, inline, """")
                If spos = 0 Then Return ScanForDelim
            ElseIf str_2byte = "/" Then
                If Mid(inline, spos + 1, 1) = "*" Then
                    spos = InStr(spos + 1, inline, "*/")
                    If spos = 0 Then Return ScanForDelim
                End If
                'skip comments until end of line
            ElseIf str_2byte = "-" Then
                If Mid(inline, spos + 1, 1) = "-" Then
                    ' A line comment runs to the next LF; with no LF the rest of the text is
                    ' comment and 0 is returned.
                    spos = InStr(spos + 1, inline, vbLf)
                    If spos = 0 Then Return ScanForDelim
                End If
            End If
            spos = spos + 1
        End While
        Return ScanForDelim
L2:
        Call err_msg_simple("ScanForDelim", Err.Description, "")
        Return ScanForDelim
    End Function

    ''' <summary>
    ''' Returns the file's last-write time as a string in the current culture, or "" for paths
    ''' IsDLFile accepts and on any error such as a missing file.
    ''' </summary>
    Function FileDateTimeS(ByVal fname As String) As String
        Try
            If IsDLFile(fname) Then 'skip check for doclib
                Return ""
            End If
            Return CStr(FileDateTime(fname))
        Catch e As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Sets the wait cursor by default, and the default cursor when called with False.
    ''' </summary>
    Friend Sub SetCursor(Optional ByVal waitcursor As Boolean = True)

        If waitcursor Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

End Module
