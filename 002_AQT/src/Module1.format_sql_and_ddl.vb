Partial Module Module1


    Public Sub get_FK_system(ByRef db As AQTDatabase, ByRef j As Short, ByRef creator As String, ByRef Tname As String, ByRef querytype As String, ByRef qno As Short)
        On Error GoTo eh
        Dim s As String
        Dim count As Short
        s = ""
        count = 0
        Dim fkref As fkobj
        Dim tabfld As String
        Dim refcolfld As String
        If dbug Then mod_trace("get_FK_system", get_dbname(db), creator, Tname, querytype, CStr(qno), "", "", "")
        sql_parms_value(1) = creator
        sql_parms_value(2) = Tname

        ' With no DBMS owner and no creator, the table name moves into parameter 1, so the catalog
        ' query takes it as its first parameter.
        If db.dbms_owner = "" And creator = "" Then
            sql_parms_value(1) = Tname
        End If
        s = Get_System_Query_Text(db, qno)

        'SQLMX has to implement database and table specific queries as views, because
        'there is no way of creatin a macro to cope with the bizarre way of using catalogues -
        'so we modify the qiery text accordingly
        If db.aqt_type = "H" Then s = amend_sqlmx_system_query(db, s)
        ' The values are substituted into the query text when either the global option or the
        ' database group turns parameters off.
        If (Not opt.useparms(db) Or Not db.db_group.useparms) Then

            s = replace_parms(s, sql_parms_value, 0, False)
        End If
        With db
            ' Results land in the module-level query_results, query_results_rows and
            ' query_results_cols, which the loop below reads.
            disp_colinfo_array_new(db, s, Nothing, Nothing, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)
        End With


        For count = 1 To query_results_rows
            fkref = New fkobj
            fkref.pk_dbname = ""
            fkref.fk_dbname = ""
            ' For "D", each row is a table that references the given table, so the given table is
            ' the parent. Otherwise the given table is the child. Columns 4 and 5 swap roles
            ' between the two cases.
            If querytype = "D" Then
                fkref.pk_schema = creator
                fkref.pk_tabname = Tname
                fkref.fk_schema = query_results(count, 1)
                fkref.fk_tabname = query_results(count, 2)
                refcolfld = query_results(count, 4)
                tabfld = query_results(count, 5)

            Else
                fkref.fk_schema = creator
                fkref.fk_tabname = Tname
                fkref.pk_schema = query_results(count, 1)
                fkref.pk_tabname = query_results(count, 2)
                tabfld = query_results(count, 4)
                refcolfld = query_results(count, 5)
            End If
            ' Delete and update rules are read only when the query returns a sixth or seventh
            ' column. Otherwise they keep their defaults.
            If query_results_cols >= 6 Then
                fkref.del_rule = query_results(count, 6)
            End If
            If query_results_cols >= 7 Then
                fkref.upd_rule = query_results(count, 7)
            End If
            'V11.2.0.6
            fkref.f_kname = query_results(count, 3)
            fkref.pk_fullname = get_tabname(db, fkref.pk_schema, fkref.pk_tabname, False, "", False, False, "")
            fkref.fk_fullname = get_tabname(db, fkref.fk_schema, fkref.fk_tabname, False, "", False, False, "")
            get_fk_addone(db, fkref, refcolfld, tabfld)

        Next

        Exit Sub
' Errors are reported and not raised again, so rows handled before the failure stay added.
eh:
        err_msg_simple("get_FK_system", Err.Description, "")

    End Sub

    Public Function is_coltype_numeric(db As AQTDatabase, ByRef coltype As String) As Boolean
        Dim [ctype] As ODBC_ColType
        'V9.3.3 - correct identification of data types
        [ctype] = get_column_typeno(db.db_group, coltype)
        ' A type not found in the group's type list falls back to matching on the name.
        If ([ctype] Is Nothing) Then
            Dim ucoltype As String = coltype.ToUpper
            Dim prefix4 As String = Left(ucoltype, 4)
            'Flat files do not handle LONGs
            Return InStr(ucoltype, "INT") > 0 Or prefix4 = "NUMB" Or prefix4 = "DOUB" Or prefix4 = "NUME" Or prefix4 = "CURR" Or prefix4 = "DECI" Or prefix4 = "COUN" Or prefix4 = "MONE" Or prefix4 = "REAL" Or prefix4 = "FLOA" Or db.aqt_type <> "O" And ucoltype = "LONG"
        Else
            ' A type is numeric when the driver gives its literals no prefix, or only a "$"
            ' prefix.
            Return ([ctype].literal_prefix = "" Or [ctype].literal_prefix = "$")
        End If
    End Function

    Public Sub get_options_export_unused(export_options As Object)

    End Sub

    Public Sub unsued_get_options_lobs()

    End Sub

    Function get_schema(ByRef db As AQTDatabase) As String

        Dim sql_txt As String
        Dim dbms_schema As String
        dbms_schema = ""
        ' Only aqt_type "D" and "3" are queried. Every other type returns an empty schema.
        If db.aqt_type = "D" Then
            sql_txt = "values current schema, user"
        ElseIf db.aqt_type = "3" Then
            sql_txt = "select current schema, user from sysibm.sysdummy"
        Else
            GoTo get_schema_exit
        End If

        With db
            disp_colinfo_array_new(db, sql_txt, Nothing, Nothing, True, "", "", "", Nothing, Nothing, -1, "", False, False, Nothing, False)
        End With
        If query_results_rows > 0 AndAlso query_results(1, 1) <> query_results(1, 2) Then
            dbms_schema = query_results(1, 1)
        End If
get_schema_exit:
        Return dbms_schema
    End Function

    Function gen_tab_ddl(ByRef source_db As AQTDatabase, ByRef target_db As AQTDatabase, ByRef slotno As Short, ByRef tabname As String, ByRef tabtype As String, ByRef tabcomm As String, ByRef typenative As Boolean) As String
        On Error GoTo eh
        Dim indent As Integer
        Dim ddl_txt As String
        Dim colname As String
        Dim coltype As String
        Dim icol As Integer 'Loop counter used at column loop level
        If dbug Then mod_trace("gen_tab_ddl", get_dbname(target_db), tabname, tabtype, "", "", "", "", "")
        ddl_txt = New String("-", 60) & vbCrLf & "-- DDL statements for " & LCase(tabtype) & tabname & vbCrLf & New String("-", 60) & vbCrLf
        ddl_txt = ddl_txt + "--Drop " & tabtype & tabname & ";" & vbCrLf
        ddl_txt = ddl_txt + "Create " & tabtype & tabname & "(" & vbCrLf
        gen_tab_ddl = ""
        ' The header text above is discarded here: a zero slot or a table with no columns returns
        ' an empty string.
        If slotno = 0 Then Exit Function
        If tabinfo(slotno).cols.Count = 0 Then Exit Function
        'V8
        Cursor.Current = Cursors.WaitCursor

        icol = 0
        For Each ci As column_type In tabinfo(slotno).cols
            icol = icol + 1
            colname = format_col_name(target_db, ci.Name, True, False)

            'Gaps between columns should depend on widths, not be fixed.
            colname = colname & New String(" ", 200) 'make sure it is wide enough
            'column name will be max of 12 bytes just now - must give another 2 followed by a type - say 20. Bung 40 is left to allow for schema owner name etc
            If Left(tabtype, 1) = "V" Then
                'don't do columns
            Else
                indent = maxl(Len(Trim(colname)) + 2, SQL_MAX_CURSOR_NAME_LEN)
                coltype = ci.type
                coltype = convert_coltype(source_db.db_group, target_db.db_group, coltype)
                ' For these target types the column's original description replaces the converted
                ' type, unless typenative is set or the description is empty.
                If (target_db.aqt_type = "E" Or target_db.aqt_type = "M" Or target_db.aqt_type = "S" Or target_db.aqt_type = "Q" Or target_db.aqt_type = "SQ") And Not typenative Then
                    'For these db types we will try to get the type & size used originally if there is no clash
                    If ci.Desc <> "" Then
                        coltype = ci.Desc
                    End If
                End If
                ' The Mid statement overwrites the padding in place without changing the length,
                ' which is why colname was padded with 200 spaces. Text past that width is cut
                ' off.
                Mid(colname, indent) = format_col_type_new(target_db, coltype, ci.len_Renamed, ci.dscale)
                'column type will be 31 bytes - add column default next - must give another 2 followed by 10 default
                indent = maxl(Len(Trim(colname)) + 2, SQL_MAX_CURSOR_NAME_LEN + 20)
                ' Defaults are written only when the Default box is checked, the default is not
                ' blank and the target is not ODBC.
                If dbaddl.chkdef.CheckState = System.Windows.Forms.CheckState.Checked And Trim(ci.default_Renamed) <> "" And Not target_db.useodbc Then
                    Mid(colname, indent) = "Default " & ci.default_Renamed
                End If
                'column default will be 10 bytes - add default followed by 10 for not null
                indent = maxl(Len(Trim(colname)) + 2, SQL_MAX_CURSOR_NAME_LEN + 30)
                If ci.nulls = "N" Then
                    Mid(colname, indent) = "NOT NULL"
                End If
            End If
            'column not null will be 8 bytes - do not add anymore
            If icol = tabinfo(slotno).cols.Count Then
                ' ")" closing the table creation context
                ddl_txt = ddl_txt + Trim(colname) + ")" & vbCrLf
            Else
                ddl_txt = ddl_txt + Trim(colname) + "," & vbCrLf
            End If
        Next
        ' A view's script ends with AS, leaving the query body to follow.
        If Left(tabtype, 1) = "V" Then
            ddl_txt = ddl_txt + " AS " & vbCrLf
        Else
            ddl_txt = ddl_txt + ";" + vbCrLf
        End If
        'V8
        Cursor.Current = Cursors.Default
        Return ddl_txt
' On error the function returns the empty value set before the column loop, not the partial
' script.
eh:
        err_msg_simple("gen_tab_dll", Err.Description, "")
        'V8
        Cursor.Current = Cursors.Default
    End Function

    Public Sub do_trans(ByRef db As AQTDatabase, ByRef opt_ As Short)
        'Handle transaction at odbc level - clears SQL Server transaction buffers

        On Error GoTo eh
        ' opt_ 0 starts transaction mode, 1 commits and 2 rolls back. A non-empty return from
        ' db_trans, db_commit or db_rollback marks failure, and the text shown comes from errmsg.
        Select Case opt_
            Case 0

                If Len(db_trans(db, True, True)) > 0 Then
                    MsgBox(errmsg, , Nothing)
                    Exit Sub
                Else
                    MsgBox("System put into Transaction mode." + vbCr + "Changes will not be committed until Commit or Rollback is selected.", , Nothing)
                End If
            Case 1 'Commit
                If Len(db_commit(db, True, True)) > 0 Then
                    MsgBox(errmsg, , Nothing)
                    Exit Sub
                End If
                ' With autocommit set, db_trans is called with False once the commit succeeds.
                If opt.autocommit(db) Then
                    If Len(db_trans(db, False, True)) > 0 Then
                        MsgBox(errmsg, , Nothing)
                        Exit Sub
                    End If
                End If

            Case 2
                ' A failed rollback shows its message but still goes on to the autocommit step,
                ' unlike a failed commit.
                If Len(db_rollback(db, True, True)) > 0 Then
                    MsgBox(errmsg, , Nothing)
                End If
                If opt.autocommit(db) Then
                    If Len(db_trans(db, False, True)) > 0 Then
                        MsgBox(errmsg, , Nothing)
                        Exit Sub
                    End If
                End If

        End Select
        Exit Sub
eh:
        err_msg_simple("Transaction error", Err.Description, Str(opt_))
    End Sub

    Public Function format_sql_one(ByRef s As String, ByRef fstring As String, ByRef indentchars As Short) As String
        Dim subst As String
        Dim startpos As Integer
        Dim bpos As Integer
        Dim indentstring As String
        'V10.4.3 - issue 87
        format_sql_one = s
        indentstring = ""
        If indentchars > 0 Then indentstring = New String(" ", indentchars)
        ' Both the text and fstring are upper-cased, so the match ignores case.
        startpos = findstring(UCase(format_sql_one), 1, outlen, UCase(fstring), False, "", False, "", False, False, False, False, True)
        While (startpos > 0)
            subst = Mid(format_sql_one, startpos + Len(fstring), 1)
            'Search followed by space or tab or line feed or carriagre return
            If is_ctl_char(subst) Then
                'Find previous character - if it is a control character, move upwards till you find
                'the first one so that any control characters added with the insrt do not split up cr lf pairs
                If startpos > 1 Then
                    subst = Mid(format_sql_one, startpos - 1, 1)
                    If (is_ctl_char(subst)) Then
                        'Search backwards for start of control character run
                        bpos = findnb(format_sql_one, startpos - 1, -1, True)
                        ' The run of control characters before the match is replaced by one CR LF
                        ' plus the indent, so an existing CR LF pair is never split.
                        format_sql_one = Left(format_sql_one, bpos) + vbCr + vbLf + indentstring + Mid(format_sql_one, startpos)
                    End If
                End If
            End If
            ' The text is upper-cased again because the insert above changed it.
            subst = UCase(format_sql_one)
            ' The next search skips the inserted CR, LF and indent plus one character. With an
            ' indent of 4 it resumes 7 past the old match start.
            startpos = findstring(subst, startpos + indentchars + 3, outlen, UCase(fstring), False, "", False, "", False, False, False, False, True)
        End While

    End Function

    Public Function format_sql(ByRef db As AQTDatabase, ByRef s As String, ByRef msg As String, Optional rewrite As Boolean = False, Optional showallcols As Boolean = False) As String
        Dim firstword As String
        Dim p As String
        Dim wp As Integer
        Dim getbracketed As Boolean
        Dim endbrack As String
        On Error GoTo eh
        msg = ""
        ' Non-breaking spaces become ordinary spaces so that word splitting treats them as
        ' separators.
        s = Replace(s, Chr(160), " ")
        p = clean_text3(s, 0, False)
        format_sql = s
        If s = "" Then Exit Function
        endbrack = ""
        p = Trim(p)
        'sql_split_into_words returns a blank at the start of the words array - don't know why. This is leading to a bug where the first word in a statement
        'passed as a parm (eg ? and ) is not recognised, as the array subscript is 2.
        If Left(p, 1) = "(" Then
            wp = findstring(p, 2, outlen, ")", True, "", False, "", False, False, False, False, True)
            If wp > 0 Then
                getbracketed = True
                endbrack = Mid(p, wp + 1)
                p = Mid(p, 2, wp - 2).Trim 'handle w whitespace at end of select
            End If
        End If
        firstword = ""
        'split_two will strip leading spaces after the word (V7.1.)
        'V9.1.4 trim extra spaces between words
        'This was tripping up if a parm ? was between ( and )
        Dim restofline As String = ""
        split_two(p, " ", firstword, restofline, True)
        splitup_line_simple(p, " ", 4, words, True, True, True, False, "", False, False, False)
        firstword = words(1)

        Select Case LCase(firstword)
            Case AQT_SELECT
                format_sql = format_sql_select(db, p, 0, rewrite, showallcols)
            Case "insert"
                format_sql = format_sql_insert(db, p)
            Case "create", "replace"
                ' For CREATE OR REPLACE, the fourth word is moved into place so that the
                ' object-type check sees VIEW.
                If LCase(words(2)) = "or" And LCase(words(3)) = "replace" Then
                    words(2) = words(4)
                End If
                Select Case LCase(words(2))
                    Case "view"
                        'V4.26
                        format_sql = format_sql_view(db, p)
                    Case Else
                        GoTo not_formatted
                End Select
                'End v4.26
            Case Else
                GoTo not_formatted
        End Select
        If getbracketed Then
            format_sql = "(" & format_sql & ")" & endbrack
        End If
        Exit Function
not_formatted:
        format_sql = s
        msg = "SQL not formatted, as not a SELECT, INSERT or CREATE VIEW statement"
        Exit Function
eh:
        err_msg_simple("format_sql", Err.Description, "")
    End Function

    Function get_aqtfile(ByRef s As String) As String
        If Left(s, Len(AQTFILE)) = AQTFILE Then
            ' SQL_ODBC_VER is 10, one past the nine-character AQTFILE marker, so "<aqtfile>x.sql"
            ' gives "x.sql".
            get_aqtfile = Mid(s, SQL_ODBC_VER)

        Else
            get_aqtfile = ""
        End If
    End Function

    Public Function get_driver_for_dbs(ByRef dbs As String) As String
        'Retain until sql extraction reinstated (uses QueryDefs)
        Dim datasource As aqtdbinterface.aqtdb_DataSource

        get_driver_for_dbs = ""
        Try
            For Each datasource In dbenv.GetDataSources
                ' The data source name is compared without regard to case, and the first match
                ' wins. Any exception, or no match, leaves an empty result.
                If StrComp(datasource.DataSourceName, dbs, CompareMethod.Text) = 0 Then
                    get_driver_for_dbs = datasource.DataSourceDesc
                    Exit Function
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

End Module
