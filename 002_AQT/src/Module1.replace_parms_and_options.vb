' Fills SQL parameter markers, loads saved options into the opt fields, and maps column types to
' one-letter classes. replace_parms copies up to nine values from Parms into the "?" markers in
' order and reports how many it used. set_options_from_v8 decodes the packed "List1" string, in
' which each character position holds one option, and reads several separate settings. It then
' calls set_options_from_v8_date and saves, so the date and time formats are set before
' opt.SaveOptions runs. col_type2 maps a numeric type code, or a type name through col_type_rev,
' to a class letter, and col_type2_string does the same from a type name alone.
Imports System.Management

Partial Module Module1





    ''' <summary>
    ''' Parms is read from index 1 upward, so index 0 is never used, and every index the loop
    ''' reaches must exist. Substitution stops at the first empty value, when no "?" remains, or
    ''' after nine values.
    ''' </summary>
    Public Function replace_parms(ByVal sql As String, ByRef Parms() As String, ByRef numparms As Int16, Optional ByRef noquote As Boolean = False) As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim str As String

        i = 1
        k = 1
        Do While True
            ' Each pass searches past the previous substitution for the next "?". For example, "a = ? and b
            ' = '?'" with Parms "x" and "5" gives "a = 'x' and b = '5'". The second value gets no
            ' extra quotes because a quote comes just before its marker.
            j = InStr(k, sql, "?")
            If j = 0 Then Exit Do
            If Len(Parms(i)) = 0 Then Exit Do
            ' A value is left bare if it is numeric, already starts with a quote, sits after a
            ' quote in the SQL, or noquote is set. For example, "12" stays 12, while "abc" becomes
            ' 'abc'.
            If IsNumeric(Parms(i)) Or Left(Parms(i), 1) = "'" _
            Or Mid(sql, j - 1, 1) = "'" _
            Or noquote _
            Then
                str = ""
            Else
                str = "'"
            End If
            sql = Left(sql, j - 1) & str & Parms(i) & str & Mid(sql, j + 1)
            ' Searching resumes just past the inserted text, so a "?" inside a value is never
            ' replaced. For example, "a=?" with "x?" gives "a='x?'" and k = 3 + 2 + 2 = 7, which
            ' is past the value.
            k = j + Len(str) * 2 + Len(Parms(i))
            i = i + 1
            If i > 9 Then Exit Do
        Loop
        numparms = i - 1 'i = # of parameters plus 1 for tabname.

        replace_parms = sql

    End Function

    Public Sub set_options(ByRef optval As String)
        On Error GoTo L0


        Exit Sub
L0:
        Call err_msg_simple("set_options", Err.Description, "")
    End Sub


    ''' <summary>
    ''' Mid returns "" for any position beyond the stored string, so an option missing from a short
    ''' string takes its comparison default. Flags tested with = "Y" become False, and flags tested
    ''' with &lt;&gt; "N" become True. Any error, including a failed CShort conversion below, jumps
    ''' to L4, skips the remaining options and SaveOptions, and is reported under the name
    ''' "set_options".
    ''' </summary>
    Public Sub set_options_from_v8()
        On Error GoTo L4
        Dim def_val As String
        Dim sect As String
        Dim value As String
        Dim value2 As String
        Dim i As Integer
        Dim c As String
        Dim s As String
        Dim s2 As String
        Dim force_get As Boolean
        Dim get_current As Boolean

        sect = OPTIONS
        s = "List1"
        s2 = ""
        force_get = False
        get_current = False
        value = Get_Setting(sect, s, s2, force_get, get_current)
        opt.uncommitted_read.value = Val(Mid(value, 2, 1)) = "1"
        opt.use_odbc_functions.value = Mid(value, 3, 1) = "Y"
        opt.useparms.value = Mid(value, 4, 1) = "Y"

        ' Positions 5 to 8 hold the row limit. An empty field gives 50, and codes 9999, 9998 and
        ' 9997 select fixed limits. Otherwise the number is used as written, so "0200" gives 200.
        c = Mid(value, 5, 4)
        If c = "" Then
            i = 50
        Else
            ' Without a license, and when regtype is not "?", any stored limit is replaced by 50
            ' before the codes are checked.
            If Not IsLicensed() And regtype <> "?" Then
                c = "50"
            End If
            If c = "9999" Then
                i = 10000
            ElseIf c = "9998" Then
                i = MAXCOLSLIMIT
            ElseIf c = "9997" Then
                i = MAXROWSLIMIT
            Else
                i = Val(c)
            End If
        End If
        opt.maxrows.value = i




        c = Mid(value, 9, 1)
        ' A missing character counts as Y, so stopping on error is on by default.
        opt.stoponerror.value = (c = "" Or c = "Y")

        ' Positions 10 to 12 give the timeout. For example, "060" gives 60, and an empty field
        ' gives 30.
        c = Mid(value, 10, 3)
        If c = "" Then
            opt.timeout.value = 30
        Else
            opt.timeout.value = Val(c)
        End If

        ' Position 13 set to Y gives mode 1. Only otherwise is the separate ShowCancel setting
        ' read, where Y gives mode 2 and anything else gives 0.
        If Mid(value, 13, 1) = "Y" Then
            opt.asyncmode.value = 1
        Else
            sect = OPTIONS
            s = "ShowCancel"
            s2 = ""
            force_get = False
            get_current = False
            c = Get_Setting(sect, s, s2, force_get, get_current)
            If c = "Y" Then
                opt.asyncmode.value = 2
            Else
                opt.asyncmode.value = 0
            End If
        End If

        ' Positions 14 to 17 give the column limit. Empty gives 200, "0000" gives MAXCOLSLIMIT,
        ' "9999" gives 10000, and any other value is used as its number.
        c = Mid(value, 14, 4)
        If c = "" Then
            opt.maxcol.value = 200
        Else
            If c = "0000" Then
                opt.maxcol.value = MAXCOLSLIMIT
            ElseIf c = "9999" Then
                opt.maxcol.value = 10000
            Else
                opt.maxcol.value = Val(c)
            End If
        End If

        ' Both "0" and any unknown or missing character give AQTNULLB, and "1" shows nulls as an
        ' empty string.
        c = Mid(value, 18, 1)
        Select Case c
            Case "0" : def_val = AQTNULLB
            Case "1" : def_val = ""
            Case "2" : def_val = AQTNULL
            Case Else : def_val = AQTNULLB
        End Select
        opt.null_display.value = def_val

        c = Trim(Mid(value, 19, 1))
        If c = "" Then
            opt.quotenames.value = False
        Else
            opt.quotenames.value = (Val(c) <> 0)
        End If

        opt.runsql.value = Mid(value, 20, 1) = "Y"
        opt.chartstamps.value = Mid(value, 21, 1) = "Y"
        opt.newdatawindow.value = Mid(value, 22, 1) <> "N"
        opt.numjust.value = (Val(Mid(value, 23, 1)) <> 0)
        opt.newsqlwindow.value = Mid(value, 24, 1) = "Y"
        opt.newguiwindow.value = Mid(value, 25, 1) = "Y"
        opt.showrownum.value = Mid(value, 26, 1) = "Y"

        ' The SQLDelim setting, or ";" when it is empty, is only a starting value. Positions 27
        ' and 28 override it, and if both are Y, AQTGO wins because it is assigned last.
        value2 = Get_Setting(OPTIONS, "SQLDelim", "", False, False) ' v9
        If value2 <> "" Then
            opt.semidelim.value = value2
        Else
            opt.semidelim.value = ";"
        End If
        If Mid(value, 27, 1) = "Y" Then
            opt.semidelim.value = "/"
        End If
        If Mid(value, 28, 1) = "Y" Then
            opt.semidelim.value = AQTGO
        End If

        opt.close_when_all_windows_closed.value = Mid(value, 29, 1) = "Y"
        opt.prompt_to_close.value = Mid(value, 30, 1) = "Y"
        opt.showgby.value = Mid(value, 31, 1) <> "N"
        opt.dialog.value = Mid(value, 34, 1) = "Y"
        opt.readonlymode.value = Mid(value, 35, 1) = "Y"
        ' In oem_mode, read-only is forced on whatever the stored flag says.
        If oem_mode Then
            opt.readonlymode.value = True
        End If


        opt.prompt_query.value = (Mid(value, 36, 1) <> "N")
        opt.enforce_safemode.value = Mid(value, 38, 1) = "Y"

        opt.autocommit.value = (Mid(value, 40, 1) <> "N")

        opt.grid_sel.value = Mid(value, 42, 1) = "Y"
        ' This flag is inverted: a stored Y turns it off.
        opt.adm_hide_adm.value = Mid(value, 43, 1) <> "Y"
        opt.mult_same_window.value = Mid(value, 44, 1) = "Y"
        opt.mult_same_window2.value = Mid(value, 45, 1) = "Y"
        opt.mult_blank.value = Mid(value, 46, 1) <> "N"

        opt.allow_more_rows.value = Mid(value, 47, 1) = "Y"
        opt.cont_on_fetch_err.value = Mid(value, 48, 1) = "Y"

        ' A missing character gives 1. A non-digit character gives 0, because Val returns 0.
        c = Mid(value, 49, 1)
        If c = "" Then
            opt.safenum.value = 1
        Else
            opt.safenum.value = Val(Mid(value, 49, 1))
        End If

        opt.do_unicode.value = Mid(value, 50, 1) <> "N"
        opt.add_fetch_rows_for_db2.value = Mid(value, 51, 1) = "Y"

        opt.sqlclear.value = Mid(value, 52, 1) = "Y"

        opt.bind_as_char.value = Mid(value, 53, 1) = "Y"
        opt.use_getdata_all.value = Mid(value, 54, 1) = "Y"

        opt.unicode_oracle.value = Mid(value, 56, 1) = "Y"
        opt.unicode_sqlserver.value = Mid(value, 57, 1) <> "N"
        opt.rowcount.value = Mid(value, 58, 1) = "Y"
        opt.execdirect.value = Mid(value, 59, 1) = "Y"


        opt.unicode_sybase.value = Mid(value, 61, 1) <> "N"
        opt.linkdatawindow.value = Mid(value, 62, 1) = "Y"

        opt.unicode_sybaseASA.value = Mid(value, 63, 1) <> "N"
        opt.replace_hex00.value = Mid(value, 64, 1) = "Y"
        opt.prompt_tran.value = Mid(value, 65, 1) <> "N"
        opt.grid_format.value = Mid(value, 66, 1) <> "N"

        opt.deferred_prepare.value = Mid(value, 67, 1) <> "N"
        opt.unicode_cols.value = Mid(value, 68, 1) = "Y"
        opt.disable_save_pwd.value = Mid(value, 69, 1) = "Y"

        opt.right_trim.value = Mid(value, 71, 1) <> "N"

        opt.showfav.value = Mid(value, 73, 1) = "Y"

        opt.autosave.value = Mid(value, 74, 1) = "Y"
        opt.showsaved.value = Mid(value, 75, 1) <> "N"

        opt.ebcdic.value = Mid(value, 76, 1) = "Y"
        opt.show_user_in_dbname.value = Mid(value, 77, 1) = "Y"

        opt.apply_layout_to_query.value = Mid(value, 78, 1) = "Y"

        opt.apply_layout_to_table.value = Mid(value, 79, 1) = "Y"
        opt.as400_show_headers.value = Mid(value, 80, 1) = "Y"
        opt.oracle_tochar_tstamp.value = Mid(value, 81, 1) <> "N"
        opt.more_rows_append.value = Mid(value, 82, 1) = "Y"
        opt.postgres_setlimit.value = Mid(value, 83, 1) = "Y"
        opt.remove_comments.value = Mid(value, 84, 1) <> "N"
        opt.disable_odbc_admin.value = Mid(value, 85, 1) = "Y"
        opt.use_server_name.value = Mid(value, 86, 1) = "Y"
        opt.oracle_replace_crlf.value = Mid(value, 87, 1) <> "N"
        opt.disable_sysmon.value = Mid(value, 88, 1) = "Y"
        opt.binary_display.value = Val(Mid(value, 89, 1))
        opt.as400_sys_naming_convention.value = Mid(value, 90, 1) = "Y"
        opt.exclude_blob.value = Mid(value, 91, 1) = "Y"
        opt.qualify_unqual_tabname.value = Mid(value, 92, 1) <> "N"

        ' The LOB flags come from their own setting. Its default, "0YNN", turns off the first
        ' flag, turns on blob_blob and turns off the other two.
        value2 = Get_Setting(SETTINGS, "lobs", "0YNN", False, False)
        opt.blob_showblob.value = (Val(Mid(value2, 1, 1)) <> 0)
        opt.blob_blob.value = Mid(value2, 2, 1) = "Y"
        opt.blob_clob.value = Mid(value2, 3, 1) = "Y"
        opt.blob_char.value = Mid(value2, 4, 1) = "Y"

        opt.audit_dir.value = Get_Setting("Audit", "dir", opt.defdir.value & "\audit", False, False)
        opt.audit_file.value = Get_Setting("Audit", "file", "aqt_audit_yyyymmdd.txt", False, False)
        opt.audit_rows.value = Get_Setting("Audit", "rows", "50", False, False)
        ' CShort raises an error if the stored width is not numeric, which sends control to L4.
        opt.audit_Width.value = CShort(Get_Setting("Audit", "width", "1000", False, False))

        value2 = Get_Setting("Audit", "opts", "00000", False, False)
        opt.audit_on.value = Mid(value2, 1, 1) = "1"
        opt.audit_date.value = Mid(value2, 2, 1) = "1"
        opt.audit_results.value = Mid(value2, 3, 1) = "1"
        opt.audit_sels.value = Mid(value2, 4, 1) = "1"
        ' Results auditing is allowed only when select auditing is on, so turning sels off also
        ' clears results.
        If Not opt.audit_sels.value Then opt.audit_results.value = False 'auditing results means sels must be audited, regardless.

        opt.db2explain_schema.value = Get_Setting("DBOptions", "exp390schema", "", False, False)
        opt.db2explain_queryno.value = Get_Setting("DBOptions", "exp390qno", "678", False, False)

        'look for a userlast to use for safemode
        value2 = Get_Setting(OPTIONS, "SafeMode", "", False, False)
        ' With no stored SafeMode, safe mode is turned on and marked as not remembered. A stored
        ' value sets both from what was saved.
        If value2 = "" Then
            opt.safemode.value = True
            opt.safemode_remembered.value = False
        Else
            opt.safemode.value = value2 = "Y"
            opt.safemode_remembered.value = True
        End If

        opt.driverlist.value = Get_Setting(SETTINGS, "DriverList", "", True, True)
        ' The date and time formats must be filled before SaveOptions runs.
        set_options_from_v8_date()
        opt.SaveOptions()

        Exit Sub
L4:

        Call err_msg_simple("set_options", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Reads four format settings, trimmed, with defaults AQT_YMD for dates and "HH:mm:ss" for
    ''' times. The general formats and the Informix formats are stored separately, each passed
    ''' through convert_dateformat or convert_timeformat.
    ''' </summary>
    Public Sub set_options_from_v8_date()
        Dim s As String

        s = Trim$(Get_Setting(OPTIONS, "DateFormat", AQT_YMD, False, False))
        opt.date_format.value = convert_dateformat(s)

        s = Trim$(Get_Setting(OPTIONS, "TimeFormat", "HH:mm:ss", False, False))
        opt.time_format.value = convert_timeformat(s)

        s = Trim$(Get_Setting(OPTIONS, "DateFormatInformix", AQT_YMD, False, False))
        opt.date_format_informix.value = convert_dateformat(s)

        s = Trim$(Get_Setting(OPTIONS, "TimeFormatInformix", "HH:mm:ss", False, False))
        opt.time_format_informix.value = convert_timeformat(s)
    End Sub

    ''' <summary>
    ''' Class letters are B for binary, C for character, N for numeric, D for date, T for time, S
    ''' for timestamp and Y for bit. Wide character types also give C. Any code not listed,
    ''' including complex types, falls back to C.
    ''' </summary>
    Public Function col_type2(ByRef c As Int16) As String
        Select Case c
            Case SQL_BINARY, SQL_VARBINARY, SQL_LONGVARBINARY, -98
                col_type2 = "B"
            Case SQL_CHAR, SQL_VARCHAR, SQL_LONGVARCHAR, 13, -99
                col_type2 = "C"
            Case SQL_DECIMAL, SQL_NUMERIC, SQL_FLOAT, SQL_REAL, SQL_DOUBLE, SQL_SMALLINT, SQL_INTEGER, SQL_BIGINT, SQL_TINYINT, -360
                col_type2 = "N"
            Case SQL_DATE
                col_type2 = "D"
            Case SQL_TIME
                col_type2 = "T"
            Case SQL_TIMESTAMP
                col_type2 = "S"
            Case SQL_WCHAR, SQL_WVARCHAR, SQL_WLONGVARCHAR
                col_type2 = "C"
            Case SQL_BIT
                col_type2 = "Y"
            Case Else
                col_type2 = "C" 'complex type
        End Select
    End Function 'col_type2

    ''' <summary>
    ''' The name is first turned into a numeric code by col_type_rev, and the code-based overload
    ''' then picks the letter.
    ''' </summary>
    Public Function col_type2(ByRef dbg As AQTDBGroup, ByRef coltype As String) As String
        Dim i As Int16

        i = col_type_rev(dbg, coltype, True)
        Return col_type2(i)

    End Function


    ''' <summary>
    ''' All checks ignore case. Names starting with dec, num, cur, big or mon are numeric, as are
    ''' names containing numeric, decimal or int. The exception is a name starting with "interv":
    ''' "INTERVAL DAY" fails the int test and gives I. "datetime" and "timestamp" give D, and
    ''' "varchar" falls through to C.
    ''' </summary>
    Public Function col_type2_string(ByRef coltype As String) As String
        Dim c3, c6 As String

        c3 = LCase(Left(coltype, 3))
        c6 = LCase(Left(coltype, 6))

        If c3 = "dec" Or c3 = "num" Or c3 = "cur" Or c3 = "big" _
           Or InStr(1, coltype, "numeric", vbTextCompare) > 0 _
            Or InStr(1, coltype, "decimal", vbTextCompare) > 0 _
            Or (InStr(1, coltype, "int", vbTextCompare) > 0 And c6 <> "interv") _
            Or c3 = "mon" _
        Then
            col_type2_string = "N"
        ElseIf c3 = "dat" Or c6 = "timest" Then
            col_type2_string = "D"
        ElseIf c6 = "interv" Then
            col_type2_string = "I"
        Else
            col_type2_string = "C" 'complex type
        End If

    End Function
End Module
