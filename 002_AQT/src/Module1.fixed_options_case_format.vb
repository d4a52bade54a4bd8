' Applies administrator-fixed option values, sets form colours, maps column type names between
' database groups, and lays out SQL column text with CASE expressions and subselects on indented
' lines. The fixed options come from the "FixedOptions" setting as semicolon-separated name=value
' pairs that write into the shared opt object and usually lock the entry. convert_coltype goes
' through a shared type number: it finds the type's number in the source group, then looks up a
' name for that number in the target group, stepping to fallback numbers when there is none.
' format_sql_col picks a layout and hands the text to format_sql_case or format_sql_select.
Imports System.Management
Imports System.IO
Imports System.Data.Odbc
Imports Xceed.Grid
Imports Xceed.Chart.Core
Imports System.Text.RegularExpressions

Partial Module Module1

    '' SAG CLI defines - SQLGetInfo and SQLGetFunctions definitions
    ''== Additional defines in sqlext.h

    Public Sub set_options_fixed_new()
        Dim colldbs As Collection
        Try
            Dim sz As Short = 0
            Dim mar As String
            Dim fld As String = ""
            Dim valstr As String = ""

            ' An empty setting means no options are fixed, so every opt entry keeps its current
            ' value and lock state.
            opt.fixed_options = Get_Setting(SETTINGS, "FixedOptions", "", True, True)

            If opt.fixed_options = "" Then
                Exit Sub
            End If

            ' Each item is one name=value pair, and split_two cuts it at the "=". The name is
            ' compared in lower case, so "MaxRows=200" works the same as "maxrows=200".
            colldbs = splitup_line_coll(opt.fixed_options, ";", True, False, False, "", False, False, False, False, False, False, False, False)

            For Each mar In colldbs

                split_two(mar, "=", fld, valstr, True)

                Select Case LCase(fld)

                    Case "maxrows"
                        ' Val gives 0 for non-numeric text instead of raising an error. Exactly
                        ' 10000, 100000 and 10000000 are then moved to 9999, 9998 and 9997.
                        ' Without a licence, 0 or anything above 50 becomes 50, so 200 gives 50
                        ' and 30 stays 30.
                        opt.maxrows.value = CInt(Val(valstr))
                        'override any values already in setup (old versions)
                        ' changed so that max of maxrows is 10,000, more available only if you buy license to produce more than 10,000 rows
                        ' 30/9/02 read critera for licence  needs to be here - after licence file has been read 
                        Select Case opt.maxrows.value
                            Case 10000
                                opt.maxrows.value = 9999
                            Case 100000
                                opt.maxrows.value = 9998
                            Case 10000000
                                opt.maxrows.value = 9997
                        End Select
                        If Not IsLicensed() Then
                            If opt.maxrows.value = 0 Or opt.maxrows.value > 50 Then
                                opt.maxrows.value = 50
                            End If
                        End If
                        opt.maxrows.locked = True
                    Case "ur"
                        ' "ur" and "autocommit" set a value without locking it, so these two can
                        ' still be changed later.
                        opt.uncommitted_read.value = is_yes(valstr)
                    Case "safe"
                        'this triggers lots of warning messages and disables functionality
                        opt.safemode.value = is_yes(valstr)
                        opt.safemode.locked = True
                    Case "getmore"
                        opt.allow_more_rows.value = is_yes(valstr)
                        If Not IsLicensed() Then
                            opt.allow_more_rows.value = False
                        End If
                        opt.allow_more_rows.locked = True
                    Case "lobs"
                        opt.blob_showblob.value = CBool(IIf(is_yes(valstr), 1, 0))
                        opt.blob_showblob.locked = True
                    Case "edcheck"
                        opt.edit_check_number.value = CBool(IIf(is_yes(valstr), 1, 0))
                        opt.edit_check_number.locked = True
                    Case "discint"
                        opt.discint.value = CInt(Val(valstr))
                        opt.discint.locked = True

                    Case "audit_on"
                        opt.audit_on.value = is_yes(valstr)
                        opt.audit_on.locked = True

                    Case "audit_dir"
                        opt.audit_dir.value = valstr
                        opt.audit_dir.locked = True

                    Case "audit_filename"
                        opt.audit_file.value = valstr
                        opt.audit_file.locked = True
                    Case "audit_sepfiles"
                        opt.audit_date.value = is_yes(valstr)
                        opt.audit_date.locked = True

                    Case "audit_select"
                        opt.audit_sels.value = is_yes(valstr)
                        opt.audit_sels.locked = True
                    Case "audit_results"
                        opt.audit_results.value = is_yes(valstr)
                        opt.audit_results.locked = True

                    Case "audit_maxrows"
                        ' CLng raises an error on non-numeric text, unlike Val. The catch below
                        ' then ends the loop, and pairs after this one are not applied.
                        opt.audit_rows.value = CInt(CLng(valstr))
                        opt.audit_rows.locked = True
                    Case "audit_maxrowlen"
                        opt.audit_Width.value = CInt(CLng(valstr))
                        opt.audit_Width.locked = True
                    Case "autocommit"
                        opt.autocommit.value = is_yes(valstr)
                    ' Unknown names are ignored; they are traced only when dbug is on.
                    Case Else
                        If dbug Then
                            mod_trace("FixedOptions", "invalid option", fld, "", "", "", "", "", "")
                        End If
                End Select
            Next
        Catch ex As Exception
            err_msg_simple("Code > set_options_fixed_new: ", ex.Message, "")
        End Try


    End Sub

    Public Sub set_backcolor(f As Form, db As AQTDatabase)
        Try
            ' The colour is chosen per database. When the system-colours option is on it is
            ' replaced by the window colours, which also set the text colour. Any exception is
            ' swallowed, so the form keeps whatever colours were already set.
            f.BackColor = opt.backcolor(db)
            If opt.UseSystemColors.value Then
                f.BackColor = System.Drawing.SystemColors.Window
                f.ForeColor = System.Drawing.SystemColors.WindowText
            End If
        Catch ex As Exception

        End Try

    End Sub


    Function convert_coltype(ByRef from_grp As AQTDBGroup, ByRef to_grp As AQTDBGroup, ByRef from_type As String) As String
        Dim default_typeno As Short
        Dim strMsg As String
        convert_coltype = from_type
        ' Without both groups, or when both are the same group, the type name comes back
        ' unchanged.
        If from_grp Is Nothing Or to_grp Is Nothing Then Exit Function

        If Equals(from_grp, to_grp) Then
            Exit Function
        End If
        '1. find typeno of col_type in from_grp
        default_typeno = col_type_rev(from_grp, from_type, True)

        ' A result of 0 means the source group has no number for this type name, so the name is
        ' returned as it is.
        If default_typeno = 0 Then
            Return from_type
        End If
        '2. find col_type for default_typeno in to_grp
        strMsg = col_type(to_grp, default_typeno, False)
        ' A numeric result from col_type is treated as "no name in the target group". The loop
        ' then keeps stepping to a fallback number until it gets a non-numeric name.
        If (IsNumeric(strMsg)) Then
            'just in case ret typeNo with an error message
            Dim count As Short = 0
            While (IsNumeric(strMsg))
                count = count + 1
                ' Unlisted numbers fall to 1. Some pairs cycle: 7 gives 8, 8 gives 7, and 2 and 3
                ' swap. A cycle only ends when count passes 5, which replaces the name with a
                ' commented "Unknown datatype" prefix on from_type. That text is non-numeric, so
                ' the loop stops after at most six extra lookups.
                Select Case default_typeno
                    Case -99
                        default_typeno = -1
                    Case -98
                        default_typeno = -4
                    Case -10
                        default_typeno = -1
                    Case -9
                        default_typeno = 12
                    Case -8
                        default_typeno = 1
                    Case -7
                        default_typeno = 5
                    Case -6
                        default_typeno = 5
                    Case -5
                        default_typeno = 3
                    Case -2
                        default_typeno = -3
                    Case 2
                        default_typeno = 3
                    Case 3
                        default_typeno = 2
                    Case 4
                        default_typeno = 3
                    Case 5
                        default_typeno = 4
                    Case 7
                        default_typeno = 8
                    Case 8
                        default_typeno = 7
                    Case 9
                        default_typeno = 11
                    Case 10
                        default_typeno = 11
                    Case 91
                        default_typeno = 9
                    Case 92
                        default_typeno = 10
                    Case 93
                        default_typeno = 11
                    Case Else
                        default_typeno = 1
                End Select
                'and then try to match that type again...
                strMsg = col_type(to_grp, default_typeno, False)
                If IsNumeric(strMsg) Then
                    ' When even number 1 has no name, "CHARACTER" is used, which also stops the
                    ' loop.
                    If default_typeno = 1 Then
                        strMsg = "CHARACTER" 'need standard default
                    Else
                        If count > 5 Then ' too many loops...

                            strMsg = "/*Unknown datatype*/" & from_type
                        End If
                    End If
                End If
            End While
        End If
        Return strMsg
    End Function

    Function unused_format_col_type_colinfo(ByRef slotno As Short, ByRef colno As Short) As String
        'NO LONGER USED
        ' This matches format of the get column information functions
        unused_format_col_type_colinfo = ""
        ' Both indices must be positive; otherwise the result is an empty string.
        If slotno > 0 And colno > 0 Then

            Dim colinfo As column_type = tabinfo(slotno).cols(colno)
            unused_format_col_type_colinfo = colinfo.typefull
        End If

    End Function
    Function format_sql_case(ByRef casesql As String, ByRef indent As Short) As String
        ' puts in carriage returns and indents					
        Dim fnme As String
        Dim fcom As Boolean
        Dim fstr As Boolean
        Dim comm As Boolean

        Dim mac, newcase As String
        Dim cl As Short
        Dim caseno As Integer
        Dim ins As Boolean
        Dim upos As Integer
        Dim quote As Boolean
        Dim line As String
        Dim ss(5) As Short

        newcase = ""
        cl = 0
        caseno = 0
        ins = False
        upos = 0
        quote = False
        line = ""
        ' A trailing space is added so that a final END is still followed by a space and matches
        ' the "end " test.
        mac = clean_text3(casesql, 0, True) & " "

        'put leading blanks (set to indent for level 1, increase for each
        'level down
        ss(1) = indent
        For caseno = 1 To Len(mac)
            fnme = Mid(mac, caseno, 1)

            ins = True
            If fstr Then
                If fnme = "'" Then
                    fstr = False ' flag if string
                End If
            ElseIf fcom Then
                If fnme = """" Then
                    fcom = False
                End If
            Else
                If Not fstr And Not fcom Then
                    If Mid(mac, caseno, 2) = "/*" Then comm = True
                    If caseno > 2 Then
                        If Mid(mac, caseno - 2, 2) = "*/" Then comm = False
                    End If
                End If
                If Not fstr And Not fcom Then
                    If Mid(mac, caseno, 2) = "--" Then quote = True
                    If caseno > 2 Then
                        If Mid(mac, caseno - 2, 2) = vbCrLf Then quote = False
                    End If
                End If
                If comm Or quote Then GoTo nextcase
                Select Case fnme
                    Case "'"
                        If Not comm Then fstr = True
                    Case """"
                        If Not comm Then fcom = True
                    Case vbTab, vbCr, vbLf
                        fnme = " "

                    Case Else
                End Select

                ' Keywords count only at a word start: the previous character must not be a
                ' letter, digit or underscore. This stops "endcase" or "my_case" from matching.
                If caseno = 1 OrElse Not (Char.IsLetterOrDigit(Mid(mac, caseno - 1, 1), 0) OrElse Mid(mac, caseno - 1, 1) = "_") Then
                If StrComp(Mid(mac, caseno, 5), "case ", vbTextCompare) = 0 Then
                    cl = cl + 1
                    ' For nested levels 2 to 5, the indent is the column where this CASE begins on
                    ' the current output line. For example, with "SELECT", a CRLF and then "     x
                    ' = " in line, Len is 17 and InStrRev finds position 7, so ss(cl) = 17 - 7 - 1
                    ' = 9.
                    If cl > 1 And cl <= 5 Then
                        upos = InStrRev(line, vbCrLf)
                        ss(cl) = Len(line) - upos - 1
                    End If
                    ' Deeper than five levels, the level-5 indent is reused. The CASE word itself
                    ' is not moved; only the break used before WHEN, ELSE and END is set.
                    newcase = vbCrLf & Space(ss(Math.Min(cl, UBound(ss))))

                ElseIf StrComp(Mid(mac, caseno, 5), "when ", vbTextCompare) = 0 Then
                    ' WHEN and ELSE start a new line five spaces further in than their CASE.
                    line = line & newcase & "     "

                ElseIf StrComp(Mid(mac, caseno, 5), "else ", vbTextCompare) = 0 Then

                    line = line & newcase & "     "
                ElseIf StrComp(Mid(mac, caseno, 4), "end ", vbTextCompare) = 0 Then

                    ' END lines up with its CASE. After that the enclosing level's indent applies,
                    ' or the caller's indent once outside all levels or after an unmatched END.
                    line = line & newcase
                    cl = cl - 1
                    If cl > 0 And cl <= 5 Then
                        newcase = vbCrLf & Space(ss(cl))
                    Else
                        newcase = vbCrLf & Space(indent)
                    End If
                End If
                End If
            End If

            If ins Then
                line = line & fnme
            End If
nextcase:
        Next


        Return RTrim(line)
    End Function
    Function format_sql_col(ByRef colsql As String, ByRef indent As Short, db As AQTDatabase, sindent As Short) As String
        Dim maccolsql As String = Trim(colsql)
        format_sql_col = colsql
        Dim caseok As Boolean
        ' A column wrapped in parentheses whose inside starts with "case" is laid out the same way
        ' as a bare CASE.
        If maccolsql.StartsWith("(") And (maccolsql.EndsWith(")")) Then
            Dim nextcol As String = Mid(maccolsql, 2, Len(maccolsql) - 2).Trim
            If nextcol.ToLower.StartsWith("case") Then
                caseok = True ' ready to handle complex format
            End If
        End If

        If StrComp(Left(maccolsql, 5), "case ", vbTextCompare) = 0 Or caseok Then

            ' The original untrimmed text is passed on, not the trimmed copy.
            format_sql_col = format_sql_case(colsql, indent)

        ElseIf Left(maccolsql, 1) = "(" Then
            ' see if sub select
            If IsSelect(maccolsql, 2) Then
                ' findstring looks for the closing ")" from position 2. If none is found beyond
                ' position 2, the column text is returned unchanged.
                Dim chkpos As String = findstring(maccolsql, 2, outlen, ")", True, "", False, "", False, False, False, False, True)
                If chkpos > 2 Then
                    Dim nextsel As String = Trim(Mid(maccolsql, 2, chkpos - 2))
                    ' The text between the parentheses is laid out as a SELECT, indented 10 beyond
                    ' sindent. The ")" and anything after it are appended without change.
                    format_sql_col = "(" & format_sql_select(db, nextsel, sindent + 10, False, False) & Mid(maccolsql, chkpos)
                End If

            End If
        End If
    End Function

End Module
