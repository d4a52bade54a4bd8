' Turns raw column text and date, time and timestamp records into display strings, and builds
' TO_DATE and TO_TIMESTAMP SQL wrappers from a database's date and time formats. resize_parms
' keeps the module's shared parameter arrays the same size. Most formatters read the connection's
' formats through db and the global options through opt; format_timestamp falls back to the global
' options when db is Nothing. schemaobj caches a schema's object list. It fills the list from a
' system query, but only after loading the shared sql_parms_value slots with the schema name.
Option Strict Off
Option Explicit On
Module ODBCCode
    ''' <summary>
    ''' Upper bound last given to resize_parms, which the parameter arrays now share.
    ''' </summary>
    Public odbc_parms_count As Short
    Public odbc_numparms As Short
    Public sql_parms() As String
    Public sql_parms_len() As Integer

    ''' <summary>
    ''' All the arrays are resized together so that any parameter index valid in one is valid in
    ''' all. ReDim Preserve keeps existing entries up to newsize and drops any above it.
    ''' </summary>
    Public Sub resize_parms(ByRef newsize As Short)

        ReDim Preserve parms_value(newsize)
        ReDim Preserve parms_type(newsize)
        ReDim Preserve parms_len(newsize)
        ReDim Preserve parms_filedir(newsize)
        ReDim Preserve parms_filetype(newsize)
        ReDim Preserve parms_idparms(newsize)
        ReDim Preserve parms_idparmvalue(newsize)
        ReDim Preserve sql_parms_value(newsize)
        ReDim Preserve sql_parms_ptype(newsize)
        ReDim Preserve sql_parms_dtype(newsize)
        ReDim Preserve sql_gotparms(newsize)
        ReDim Preserve sql_parms_outfile(newsize)

        If dbug Then
            mod_trace("resize_parms", CStr(newsize), "", "", "", "", "", "", "")
        End If
        odbc_parms_count = newsize
    End Sub

    ''' <summary>
    ''' The dtype values follow the ODBC SQL type codes: 9 date, 10 time, 11 timestamp, 2/3/6/7/8
    ''' numeric kinds, -7 bit. "?" passes through unchanged so parameter markers survive. Null text
    ''' becomes the connection's null display.
    ''' </summary>
    Public Function do_disp_nondisp(ByRef s As String, ByRef dtype As Short, ByRef dlen As Integer, ByRef db As AQTDatabase) As String
        ' Receives a flag from the date and time formatters; this function never reads it.
        Dim date_dud As Boolean
        If s = "?" Then
            do_disp_nondisp = s
            Exit Function
        End If
        If isnullstring(s) Then
            do_disp_nondisp = opt.null_display(db)
            Exit Function
        End If

        Select Case dtype
            Case 9
                Dim ddt As New Database.date_type
                do_disp_nondisp = format_date_change(s, opt.date_format(db), True, date_dud, ddt, db)
            Case 10
                Dim ttt As New Database.time_type
                do_disp_nondisp = format_time_change(s, opt.time_format(db), True, date_dud, ttt, db)

            Case 11
                do_disp_nondisp = format_timestamp_change(s, opt.date_format(db), opt.time_format(db), db.dformat, db.tformat, True, dlen, db.showts = "A", db)

            Case 2, 3, 6, 7, 8
                ' A value such as "3,14" becomes "3.14". Every comma is replaced, not just a
                ' decimal separator.
                do_disp_nondisp = Replace(s, ",", ".") 'clean up dodgy locales (commas for stops)
            Case -7
                ' Because Option Strict is Off, s is compared numerically with 0 and 1, so "0"
                ' shows as False and "1" as True.
                Select Case s
                    Case 0
                        do_disp_nondisp = "False"
                    Case 1
                        do_disp_nondisp = "True"
                    Case Else
                        do_disp_nondisp = s
                End Select
            Case Else
                do_disp_nondisp = s
        End Select
    End Function
    ''' <summary>
    ''' A negative length marks a null value and gives the null display text. A length of zero or
    ''' more gives an empty string.
    ''' </summary>
    Public Function format_nullblank(ByVal db As AQTDatabase, ByRef l As Integer) As String

        If l < 0 Then
            format_nullblank = opt.null_display(db)
        Else
            format_nullblank = ""
        End If
    End Function


    Public Function format_tstamp_d2u(ByRef s As String) As String
        format_tstamp_d2u = s
    End Function
    ''' <summary>
    ''' A length of 19 fits a date, a space and hh:mm:ss, and 20 adds the point. For inlen 23, dec
    ''' is 3 fraction digits. For inlen 16, trunc is 3 characters to drop. For 19 or 20, both stay
    ''' 0.
    ''' </summary>
    Public Sub get_ts_lengths(ByRef inlen As Integer, ByRef dec As Short, ByRef trunc As Short)
        'Look at timestamp length and work out the decimal point display
        dec = 0
        trunc = 0
        If inlen > 20 Then
            dec = inlen - 20
        ElseIf inlen < 19 Then
            trunc = 19 - inlen
        End If
    End Sub
    Public Function format_timestamp(ByRef ts As Database.timestamp_type, ByRef nativedt_format As Boolean, ByRef l As Integer, ByRef dec As Short, ByRef trunc As Short, ByRef db As AQTDatabase, Optional ByRef showtime As Boolean = False) As String
        ' Any failure, such as an out-of-range month in DateSerial, jumps to ts_error, which
        ' returns "Invalid date" with the raw fields.
        On Error GoTo ts_error
        Dim s, s1 As String
        Dim d, t As Date
        d = DateSerial(ts.yy, ts.mm, ts.dd)
        t = TimeSerial(ts.hh, ts.nn, ts.ss)
        Dim my_time_format, my_date_format, delim, tstype As String
        ' With no connection, the global option formats and a single-space delimiter are used.
        ' tstype stays empty, so the fraction uses nine digits.
        If (db Is Nothing) Then
            my_time_format = opt.time_format.value
            my_date_format = opt.date_format.value
            delim = " "
            tstype = ""
        Else
            If nativedt_format Then my_time_format = db.tformat Else my_time_format = opt.time_format(db)
            my_date_format = db.dformat
            delim = db.tsdelim
            tstype = db.aqt_type
        End If
        s1 = VB6Format(t, my_time_format)
        'Must handle 24 hours different way !!!!!!!!!!
        '12 hour format is not catered for yet
        If ts.hh = 24 Then
            ' TimeSerial wraps hour 24 round to 00, so the first two characters are overwritten
            ' with "24". This assumes the time format starts with the hour.
            Mid(s1, 1, 2) = "24"
        End If

        If nativedt_format Then
            ' A midnight value with no fraction shows as a date only, unless showtime forces the
            ' time part.
            If t = #12:00:00 AM# And ts.fraction = 0 And Not showtime Then
                s = VB6Format(d, my_date_format)
            Else
                s = VB6Format(d, my_date_format) & delim & s1

                If (dec > 0 And (showtime Or ts.fraction > 0)) Then
                    ' The fraction is padded to nine digits and then cut to dec digits. With
                    ' fraction 123456789 and dec 3, this appends ".123".
                    s = s & "." & Left(VB6Format(ts.fraction, "000000000"), dec)
                Else
                    If trunc > 0 Then
                        ' With no fraction appended, trunc characters are cut from the end. For
                        ' trunc 3 this removes a trailing ":ss".
                        s = Left(s, Len(s) - trunc)
                    End If
                End If
            End If
            If ts.yy < 100 Then
                ' DateSerial moves years below 100 into a nearby century, so the real year is
                ' written back into the yyyy position.
                format_timestamp = format_date_low(s, my_date_format, ts.yy)
            Else
                format_timestamp = s
            End If
        Else
            ' The non-native branch uses the option date format for this connection instead of
            ' db.dformat.
            If t = #12:00:00 AM# And ts.fraction = 0 And Not showtime Then
                s = VB6Format(d, opt.date_format(db))
            Else
                s = VB6Format(d, opt.date_format(db)) & delim & s1

                If (dec > 0 And (showtime Or ts.fraction > 0)) Then
                    ' For connection type "H", the fraction is padded to six digits rather than
                    ' nine before dec digits are taken.
                    If (tstype = "H") Then
                        s = s & "." & Left(VB6Format(ts.fraction, "000000"), dec)
                    Else
                        s = s & "." & Left(VB6Format(ts.fraction, "000000000"), dec)
                    End If
                Else
                    If trunc > 0 Then
                        s = Left(s, Len(s) - trunc)
                    End If
                End If
            End If
            If ts.yy < 100 Then
                format_timestamp = format_date_low(s, opt.date_format(db), ts.yy)
            Else
                format_timestamp = s
            End If
        End If
        Exit Function
ts_error:
        format_timestamp = "Invalid date " & ts.yy & "-" & ts.mm & "-" & ts.dd
    End Function
    ''' <summary>
    ''' Same hour-24 overwrite as format_timestamp, but with no error handler, so an invalid time
    ''' raises to the caller.
    ''' </summary>
    Public Function format_time(ByRef td As Database.time_type, ByRef nativedt_format As Boolean, ByRef db As AQTDatabase) As String
        Dim s As String
        Dim t As Date
        t = TimeSerial(td.hh, td.nn, td.ss)

        If nativedt_format Then
            s = VB6Format(t, db.tformat)
        Else
            s = VB6Format(t, opt.time_format(db))
        End If
        If td.hh = 24 Then
            Mid(s, 1, 2) = "24"
        End If

        format_time = s
    End Function
    ''' <summary>
    ''' The native flag picks the connection's date format over the option format. Two-digit years
    ''' are repaired by format_date_low.
    ''' </summary>
    Public Function format_date(ByRef td As Database.date_type, ByRef nativedt_format As Boolean, ByRef db As AQTDatabase) As String
        Dim s As String
        Dim d As Date
        d = DateSerial(td.yy, td.mm, td.dd)
        Dim sdf As String
        If nativedt_format Then
            sdf = db.dformat
        Else
            sdf = opt.date_format(db)
        End If
        s = VB6Format(d, sdf)
        If td.yy < 100 Then
            s = format_date_low(s, sdf, td.yy)
        End If
        format_date = s
    End Function
    ''' <summary>
    ''' Finds "yyyy" in the format, ignoring case, and overwrites the same position in indate with
    ''' the year padded to four digits. For format dd/mm/yyyy and yy 5, characters 7 to 10 become
    ''' "0005". This relies on the rendered date lining up with the format string.
    ''' </summary>
    Public Function format_date_low(ByRef indate As String, ByRef dformat As String, ByRef yy As Short) As String
        'Change am display of year to yyyy
        Dim n1 As String
        n1 = InStr(1, dformat, "yyyy", CompareMethod.Text)
        format_date_low = indate
        If n1 > 0 Then
            Mid(format_date_low, n1, 4) = VB6Format(yy, "0000")

        End If
    End Function
    ''' <summary>
    ''' Picks the wrapper by a case-sensitive prefix of the column type. Types that are neither DATE
    ''' nor TIMESTAMP are returned untouched.
    ''' </summary>
    Function format_date_todate(ByVal coltype As String, ByRef db As AQTDatabase, ByRef s As String, Optional ByRef havequotes As Boolean = True) As String
        If coltype.StartsWith("DATE") Then
            Return format_date_todate(db, s, havequotes)
        ElseIf coltype.StartsWith("TIMESTAMP") Then
            Return format_date_totimestamp(db, s, havequotes)
        Else
            Return s

        End If
    End Function
    Function format_date_todate(ByRef db As AQTDatabase, ByRef s As String, Optional ByRef havequotes As Boolean = True) As String
        On Error GoTo err_format_date_todate
        'Safest way to do this is to determine the date type used for date literal
        '(whether it is time only, date only whatever)
        '- TO_DATE always includes a date but the resultant cell will just display the
        'Date without the time
        'Therefore select portion of str matching int len in the TO_DATE statement

        If isnullstring(s) Or StrComp(Left(s, 3), "sys", CompareMethod.Text) = 0 Then
            format_date_todate = s
        Else
            Dim fmt As String
            If (s = "?") Then
                ' A "?" marker gives no length to match, so the full date and time format is used.
                fmt = db.dformat & " " & db.tformat
            Else
                Dim sz As Short
                sz = Len(s)
                If (Left(s, 1) = "'" And Right(s, 1) = "'") Then
                    sz = sz - 2
                End If
                ' The joined format is cut to the literal's length without its quotes. With
                ' dformat yyyy-MM-dd and a quoted 10-character value, fmt is "yyyy-MM-dd".
                fmt = Left(db.dformat & " " & db.tformat, sz)
            End If
            ' Replacement order matters. mmm (any case) becomes mon and nn becomes mi. Lowercase
            ' mm then becomes mi for minutes, and only after that does uppercase MM become the
            ' month token mm. hh in any case becomes hh24.
            fmt = Replace(fmt, "mmm", "mon", , , CompareMethod.Text)
            fmt = Replace(fmt, "nn", "mi")
            fmt = Replace(fmt, "hh", "hh24", , , CompareMethod.Text)
            fmt = Replace(fmt, "mm", "mi")
            fmt = Replace(fmt, "MM", "mm")

            If havequotes Then
                format_date_todate = "TO_DATE('" & s & "','" & fmt & "')"
            Else
                ' Without havequotes, s is placed as is, for a value that is already quoted or is
                ' an expression.
                format_date_todate = "TO_DATE(" & s & ",'" & fmt & "')"
            End If

        End If

        Exit Function
err_format_date_todate:
        ' On any error, such as a lone quote making sz negative for Left, the input is returned
        ' unchanged.
        format_date_todate = s


    End Function
    ''' <summary>
    ''' Works like format_date_todate but emits TO_TIMESTAMP. When s contains a point, or
    ''' always_do_fractional_part is set, ".ff" is appended to the format.
    ''' </summary>
    Public Function format_date_totimestamp(ByVal db As AQTDatabase, ByVal s As String, Optional ByVal havequotes As Boolean = True, Optional ByVal always_do_fractional_part As Boolean = False) As String
        On Error GoTo err_format_date_todate
        'Safest way to do this is to determine the date type used for date literal
        '(whether it is time only, date only whatever)
        '- TO_DATE always includes a date but the resultant cell will just display the
        'Date without the time
        'Therefore select portion of str matching int len in the TO_DATE statement

        If isnullstring(s) Or StrComp(Left(s, 3), "sys", CompareMethod.Text) = 0 Then
            Return s
        End If

        Dim fmt As String
        If (s = "?") Then
            fmt = db.dformat & " " & db.tformat
        Else
            Dim sz As Integer
            sz = Len(s)
            If (Left(s, 1) = "'" And Right(s, 1) = "'") Then
                sz = sz - 2
            End If
            fmt = Left(db.dformat & " " & db.tformat, sz)
        End If
        fmt = Replace(fmt, "mmm", "mon", , , CompareMethod.Text)
        fmt = Replace(fmt, "nn", "mi")
        fmt = Replace(fmt, "mm", "mi")
        fmt = Replace(fmt, "MM", "mm")
        fmt = Replace(fmt, "hh", "hh24", , , CompareMethod.Text)
        If (InStr(s, ".") > 0 Or always_do_fractional_part) Then
            fmt = fmt & ".ff"
        End If
        If havequotes Then
            Return "TO_TIMESTAMP('" & s & "','" & fmt & "')"
        Else
            Return ("TO_TIMESTAMP(" & s & ",'" & fmt & "')")
        End If

' The normal path returns before this point, so it is reached only through the error handler.
err_format_date_todate:
        Return s


    End Function
    ''' <summary>
    ''' Undoes the wrappers above. For TO_DATE('x','fmt') it returns 'x', the text between the first
    ''' "(" and the comma that findstring locates after it. If no "(" or comma is found, execution
    ''' falls through and s comes back unchanged.
    ''' </summary>
    Public Function unformat_date_todate(ByRef db As AQTDatabase, ByRef s As String) As String
        Dim n As Short
        Dim e As Short
        n = InStr(s, "(")
        If n = 0 Then


        Else
            e = findstring(s, n + 1, outlen, ",", True, "", False, "", False, False, False, False, True)
            If e = 0 Then
            Else
                unformat_date_todate = Mid(s, n + 1, e - n - 1)
                Exit Function
            End If
        End If
ERR_unformat_date_todate:
        unformat_date_todate = s


    End Function
    Public Function unused_SQLErrMsg(ByRef db As AQTDatabase, ByRef shstmt As Integer, ByRef errplace As String, Optional ByRef setmsg As Boolean = True) As String
        unused_SQLErrMsg = ""

    End Function
    Public Sub unused_SQLCleanup(ByRef db As AQTDatabase, ByRef inthstmt As Integer, ByRef calledfrom As String, Optional ByRef do_dbug As Boolean = True)

    End Sub
    ''' <summary>
    ''' q is passed ByRef and set to Nothing after CloseQuery, so a second call with the same
    ''' variable does nothing.
    ''' </summary>
    Public Sub SQLCleanup(ByRef q As aqtdbinterface.aqtquery, ByRef calledfrom As String, Optional ByRef do_dbug As Boolean = True)
        If q IsNot Nothing Then
            q.CloseQuery(calledfrom, True)
            q = Nothing
        End If
    End Sub


End Module
Class schemaobj
    Public schemaname As String = ""
    Dim vtablist As Collection = New Collection
    Public db As AQTDatabase = Nothing
    ''' <summary>
    ''' Loads the object list only when the cache is empty or refresh is set. When
    ''' PopulateCollection is False, the cache is returned as it stands. Any exception returns
    ''' Nothing, so callers must allow for that.
    ''' </summary>
    Default Property tablist(ByVal maxentries As Long, Optional ByVal PopulateCollection As Boolean = True, Optional ByVal refresh As Boolean = False) As Collection
        Get
            Dim date_dud As Boolean
            Dim tsql As String
            Dim obj As String
            Try
                Dim otype As String
                Dim i, ncol As Short
                Dim ti(5) As String

                If Not PopulateCollection Then
                    Return vtablist

                End If
                If vtablist.Count = 0 Or refresh Then
                    vtablist.Clear()
                    If dbug Then
                        mod_trace("schemaobj.tablist", db.name, schemaname, "", "", "", "", "", "")
                    End If
                    Dim gouseit As Short
                    gouseit = db.db_group.table_query
                    otype = db.db_group.table_query_tabtype
                    ' A table_query of zero or less means the connection group has no list query,
                    ' and the cache stays empty.
                    If gouseit > 0 Then
                        tsql = Get_System_Query_Text(db, gouseit)
                        If tsql <> "" Then
                            ' All three query parameters are set to the schema name in the shared
                            ' sql_parms_value array before amend_system_query processes the text.
                            sql_parms_value(1) = schemaname
                            sql_parms_value(2) = schemaname
                            sql_parms_value(3) = schemaname
                            tsql = amend_system_query(db, tsql, "", "")
                            ' Rows are capped at the Intellisense maximum option. Each row is a
                            ' collection of column values, with the object name first.
                            For Each cin As Collection In Module1.disp_colinfo_collection(db, tsql, Nothing, Nothing, opt.Intellisense_MaxItems.value, 10, date_dud, True, Nothing, "", False, Nothing)
                                Dim schemat As New schematab
                                schemat.tabname = cin(1).ToString
                                ' The column count is taken from the first row only. ti grows only
                                ' when there are more than 5 columns, because indexes 1 to 5
                                ' already fit.
                                If ncol = 0 Then
                                    ncol = cin.Count()
                                    If ncol > 5 Then
                                        ReDim ti(ncol)
                                    End If
                                End If
                                obj = ""
                                For i = 1 To ncol
                                    ti(i) = cin(i).ToString

                                Next
                                obj = get_objtype_fromgrid(db.db_group, otype, 2, ti)
                                If obj = "" Then
                                    ' Rows whose type cannot be worked out from the grid values
                                    ' default to "T". The type code is then turned into the
                                    ' description stored as imagename.
                                    obj = "T"

                                End If
                                obj = get_objdesc_from_type(db.db_group, obj)
                                schemat.imagename = obj

                                vtablist.Add(schemat, , , )
                            Next cin
                        End If

                    End If
                End If
                Return vtablist

            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Collection)
            ' Replaces the cache outright. The next read returns it without reloading unless it is
            ' empty or refresh is passed.
            vtablist = value
        End Set
    End Property
End Class
''' <summary>
''' One cached entry: the object name and the description derived from its type.
''' </summary>
Class schematab
    Public tabname As String
    Public imagename As String
End Class
