' Parses and rebuilds comma-separated "--aqt load" option strings, and expands column placeholders
' in a load spec. unused_load_set_options resets an AQTLoadOptions to defaults, then maps each
' key=value word onto its fields. unused_load_save_settings does the reverse from the load_options
' in scope, mostly writing keys whose values differ from defaults, so its output can be fed back
' to the parser. load_setvalue rewrites each <col:func...> token in a spec with a value taken from
' one row's data array and passed through the listed functions.
Partial Module ModLoad

#Region "Unused"
    'unused 08Jun2012
    Public Function unused_load_set_options(ByVal load_options As AQTLoadOptions, ByVal s As String) As String
        On Error GoTo err_

        Dim answer As String
        Dim i As Short = 0
        Dim j As String = ""
        Dim k As String = ""
        answer = ""
        'user may paste option settings delimited with spaces or commas
        If Left(s, 10) = "--aqt load" Then
            ' Mid from position 12 skips the 10-character prefix plus the one separator character
            ' that follows it.
            s = Mid(s, 12)
        Else
            ' The prefix check happens before SetDefaults, so a rejected string leaves the passed
            ' options untouched.
            Return "Not an AQT load spec"
        End If

        'write down all non-empty values
        load_options.SetDefaults()
        'split the line into words
        Call splitup_line(s, ",", True, True)

        ' The loop relies on the splitup_line call above to fill words and words_count; each word
        ' is split at its first "=" into key j and value k.
        For i = 1 To words_count
            Call split_two(words(i), "=", j, k, True)
            Select Case j
                Case "dbs" : load_options.dbname = k
                Case "tab" : load_options.Tname = k
                Case "tabcols" : load_options.column_spec = removebrak(k)
                Case "tabcols_types" : load_options.column_spec_types = removebrak(k)
                ' This key is accepted but sets nothing, so it never produces the
                ' unknown-parameter message.
                Case "tabcols_lens"
                Case "tabcols_nulls" : load_options.column_null = removebrak(k)
                ' Any value except "n" (any case) turns the flag on, so a missing or empty value
                ' means yes.
                Case "nullifblank" : load_options.nullifblank = LCase(k) <> "n"
                Case "todate" : load_options.todate = LCase(k) <> "n"
                Case "source"
                    ' A source value outside these four leaves source_type at its default.
                    Select Case k
                        Case "file" : load_options.source_type = "F"
                        Case "excel" : load_options.source_type = "X"
                        Case "table" : load_options.source_type = "T"
                        Case "query" : load_options.source_type = "Q"
                    End Select
                Case "loadcols" : load_options.load_spec = removebrak(k)
                Case "loadcols_names" : load_options.load_spec_names = removebrak(k)
                Case "loadcols_types" : load_options.load_spec_types = removebrak(k)
                Case "filename" : load_options.filename = k
                    load_options.local_filename = k
                ' Unlike nullifblank and todate, these flags are on only for "y", compared
                ' case-insensitively.
                Case "fileheader" : load_options.fileheader = (StrComp(k, "y", vbTextCompare) = 0)
                Case "ignoreblank" : load_options.ignoreblank = (StrComp(k, "y", vbTextCompare) = 0)
                Case "sdelim" : load_options.sdelim = batch_delim_decode(k)
                Case "fromtab" : load_options.source_tname = k
                Case "fromdbs" : load_options.source_dbname = k
                Case "sheet" : load_options.sheetname = k
                Case "startrow" : load_options.startrow = Val(k)
                Case "numrows" : load_options.numrows = Val(k)
                ' An empty value keeps the default path set by SetDefaults instead of blanking it.
                Case "dupfile" : If (k <> "") Then load_options.dupfile = k
                Case "errorfile" : If (k <> "") Then load_options.errorfile = k
                Case "reportfile" : If (k <> "") Then load_options.reportfile = k
                Case "dupcont" : load_options.dup_continue = k
                Case "dupstopafter" : load_options.dup_stopafter = Val(k)
                Case "dupcommit" : load_options.dup_commit = k
                Case "errcont" : load_options.err_continue = k
                Case "errstopafter" : load_options.err_stopafter = Val(k)
                Case "errcommit" : load_options.err_commit = k
                Case "xl_srow" : load_options.xl_start_row = Val(k)
                Case "xl_scol" : load_options.xl_start_col = Val(k)
                Case "xl_erow" : load_options.xl_end_row = Val(k)
                Case "xl_ecol" : load_options.xl_end_col = Val(k)
                Case "querytext"
                    ' Reverses the "&dquote." escape that unused_load_save_settings writes for
                    ' double quotes in query text.
                    k = Replace(k, "&dquote.", """")
                    load_options.querytext = k
                Case "commitrows" : load_options.rows_before_commit = Val(k)
                Case "delim" : load_options.delim = batch_delim_decode(k)
                Case "tabcreate" : load_options.create_table = CBool(StrComp(k, "y", vbTextCompare) = 0)
                Case "tabprompt" : load_options.create_table_prompt = CBool(StrComp(k, "y", vbTextCompare) = 0)
                Case "tabspace" : load_options.tablespace_name = k
                Case "tabdrop" : load_options.drop_table = CBool(StrComp(k, "y", vbTextCompare) = 0)
                Case "imode" : load_options.insert_mode = CBool(StrComp(k, "y", vbTextCompare) = 0)
                Case "umode" : load_options.update_mode = CBool(StrComp(k, "y", vbTextCompare) = 0)
                Case "script" : load_options.gen_script = CBool(StrComp(k, "y", vbTextCompare) = 0)
                Case "del" : load_options.delete_contents = CBool(StrComp(k, "y", vbTextCompare) = 0)
                Case "mode" : load_options.Mode = load_unformat_mode(k)
                Case "pk" : load_options.update_pk = removebrak(k)
                Case "ident" : load_options.identity_insert = is_yes(k)
                Case Else
                    ' Parsing goes on after an unknown key, so the other keys still take effect
                    ' and only the last unknown name is reported.
                    answer = "Unknown parameter: " & j
            End Select

        Next i
        Return answer

' On a runtime error the options stay partly filled and the function returns whatever message it
' had built.
err_:
        Dim fn As String = "load_set_options"
        Dim er As ErrObject = Err()
        err_msg_simple(fn, er.Description, "")
        Return answer
    End Function


    Public Function unused_load_save_settings() As String
        'save the load options so that they can be used as commands 
        'to a future load
        Dim answer As String

        ' Keys are joined with commas in the same key=value form the parser reads, and list values
        ' are wrapped in brackets.
        answer = "--aqt load"
        'db information
        answer &= ",dbs=" & load_options.dbname
        answer &= ",tab=" & load_options.Tname
        If load_options.column_spec <> "" Then answer &= ",tabcols=(" & load_options.column_spec & ")"
        If load_options.column_spec_types <> "" Then answer &= ",tabcols_types=(" & load_options.column_spec_types & ")"
        'don't do it if the table already existed
        If (load_options.column_null <> "") And (load_options.create_table) Then answer &= ",tabcols_nulls=(" & load_options.column_null & ")"
        If load_options.nullifblank = False Then answer &= ",nullifblank=" & IIf(load_options.nullifblank, "y", "n")
        If Not load_options.todate Then answer &= ",todate=" & IIf(load_options.todate, "y", "n")
        'source column information and table column names can be regenerated
        'source information
        If load_options.source_type = "F" Then
            answer &= ",source=file"
            answer &= ",filename=" & load_options.filename
            If load_options.fileheader <> False Then answer &= ",fileheader=" & IIf(load_options.fileheader, "y", "n")
            If load_options.ignoreblank Then answer &= ",ignoreblank=y"
            answer &= ",delim=" & batch_delim_encode(load_options.delim)
            ' A double quote is the string delimiter the save assumes by default, so it is written
            ' only when changed.
            If load_options.sdelim <> """" Then answer &= ",sdelim=" & batch_delim_encode(load_options.sdelim)
        ElseIf load_options.source_type = "X" Then
            answer &= ",source=excel"
            answer &= ",filename=" & load_options.filename
            If load_options.fileheader <> False Then answer &= ",fileheader=" & IIf(load_options.fileheader, "y", "n")
            answer &= ",sheet=" & load_options.sheetname
            answer &= ",xl_srow=" & load_options.xl_start_row
            answer &= ",xl_scol=" & load_options.xl_start_col
            answer &= ",xl_erow=" & load_options.xl_end_row
            answer &= ",xl_ecol=" & load_options.xl_end_col
        ElseIf load_options.source_type = "T" Then
            answer &= ",source=table"
            answer &= ",fromdbs=" & load_options.source_dbname
            answer &= ",fromtab=" & load_options.source_tname
        ElseIf load_options.source_type = "Q" Then
            answer &= ",source=query"
            Dim s As String
            ' Query text is cleaned and its double quotes escaped so the whole query fits in one
            ' quoted value.
            s = clean_text(load_options.querytext, 10000)
            s = Replace(s, """", "&dquote.")
            answer &= ",querytext=" & """" & s & """"
            answer &= ",fromdbs=" & load_options.source_dbname
        End If
        If load_options.load_spec <> "" Then answer &= ",loadcols=(" & load_options.load_spec & ")"
        If load_options.load_spec_names <> "" Then answer &= ",loadcols_names=(" & load_options.load_spec_names & ")"
        If load_options.load_spec_types <> "" Then answer &= ",loadcols_types=(" & load_options.load_spec_types & ")"
        ' Start row 1, zero rows and one row per commit count as defaults and are left out.
        If load_options.startrow > 1 Then answer &= ",startrow=" & load_options.startrow
        If load_options.numrows > 0 Then answer &= ",numrows=" & load_options.numrows
        If load_options.rows_before_commit <> 1 Then answer &= ",commitrows=" & load_options.rows_before_commit

        ' Each file path is written only if it differs from the standard name under opt.defdir.
        If load_options.dupfile <> opt.defdir.value & "\load_dups.csv" Then answer &= ",dupfile=" & load_options.dupfile
        If load_options.errorfile <> opt.defdir.value & "\load_errors.csv" Then answer &= ",errorfile=" & load_options.errorfile
        If load_options.reportfile <> opt.defdir.value & "\load_report.csv" Then answer &= ",reportfile=" & load_options.reportfile
        If Not load_options.dup_continue Then answer &= ",dupcont=" & CStr(load_options.dup_continue)
        ' 20 is the stop-after count taken as default here for both duplicates and errors.
        If load_options.dup_stopafter <> 20 Then answer &= ",dupstopafter=" & load_options.dup_stopafter
        If Not load_options.dup_commit Then answer &= ",dupcommit=" & CStr(load_options.dup_commit)
        If load_options.err_continue Then answer &= ",errcont=" & CStr(load_options.err_continue)
        If load_options.err_stopafter <> 20 Then answer &= ",errstopafter=" & load_options.err_stopafter
        If Not load_options.err_commit Then answer &= ",errcommit=" & CStr(load_options.err_commit)

        If load_options.create_table Then answer &= ",tabcreate=" & IIf(load_options.create_table, "y", "n")
        If Not load_options.create_table_prompt Then answer &= ",tabprompt=" & IIf(load_options.create_table_prompt, "y", "n")
        If load_options.tablespace_name <> "" Then answer &= ",tabspace=" & load_options.tablespace_name
        If load_options.drop_table Then answer &= ",tabdrop=" & IIf(load_options.drop_table, "y", "n")

        If load_options.insert_mode Then answer &= ",imode=y"
        If load_options.update_mode Then answer &= ",umode=y"
        ' The script flag is written only when insert or update mode is also on.
        If (load_options.insert_mode Or load_options.update_mode) And load_options.gen_script Then answer &= ",script=y"
        If load_options.delete_contents Then answer &= ",del=y"

        If load_options.Mode <> load_modes.none Then
            answer &= ",mode=" & load_format_mode(load_options.Mode)
        End If

        If load_options.update_pk <> "" Then answer &= ",pk=(" & load_options.update_pk & ")"
        If load_options.identity_insert Then answer &= ",ident=y"

        Return answer

    End Function

#End Region

    ''' <summary>
    ''' Takes lineno for the "n" placeholder; data_array is read from index 1 up to data_array_size.
    ''' </summary>
    Public Function load_setvalue(ByVal loadspec As String, ByRef data_array() As String, ByRef data_array_size As Short, ByVal lineno As Integer) As String
        'replace each <col:func:func...> placeholder in the spec with the column value
        Dim func As String, colspec As String, value As String
        Dim colnum As Short
        Dim parts(10) As String
        colspec = ""
        func = ""
        value = ""
        colnum = 0
        Call init_array(parts)
        Dim nparts As Short = 0
        Dim result As String = ""
        Dim token As String
        Dim startpos As Short = 0
        Dim endpos As Short = 0
        token = ""
        Dim f As Short = 0
        Dim orig_value As String = ""

        result = loadspec
        ' The search restarts from the start of each placeholder; a "<" with no later ">" ends the
        ' loop and the rest of the spec is left as it stands.
        startpos = InStr(result, "<")
        Do While startpos > 0
            endpos = InStr(startpos, result, ">")
            If endpos = 0 Then Exit Do
            ' For "<3:f1:f2>" the token is "3:f1:f2"; a token without a colon is used whole as the
            ' column spec.
            token = Mid(result, startpos + 1, endpos - startpos - 1)
            If InStr(token, ":") = 0 Then
                colspec = token
                nparts = 1
            Else
                ' Splits into at most 10 parts; part 1 is the column and each later part names a
                ' function.
                nparts = splitup_line_simple(token, ":", 10, parts, True, False, False, False, "", False, False, False)
                colspec = parts(1)
            End If
            ' Val gives 0 for non-numeric specs such as "n", which sends them to the else branch.
            colnum = Val(colspec)
            If colnum > 0 And colnum <= data_array_size Then
                value = data_array(colnum)
            Else
                ' "n" yields the current line number; any other spec, including an out-of-range
                ' column number, yields opt.null_display.
                If colspec = "n" Then
                    value = lineno.ToString()
                Else
                    value = ""
                    value = opt.null_display.value
                End If
            End If
            ' The untransformed value is passed to every function, even after earlier ones changed
            ' value.
            orig_value = value
            'apply each function to the value in turn
            For f = 2 To nparts
                func = parts(f)
                ' Empty parts, as from "<2::f>", are skipped.
                If Len(func) > 0 Then value = dofunc(value, func, orig_value)
            Next f
            ' For spec "A<2>B" with data_array(2) = "x", the result becomes "AxB".
            result = Left(result, startpos - 1) & value & Mid(result, endpos + 1)
            ' Searching resumes after the inserted value, so a "<" inside a column value is never
            ' expanded as a placeholder.
            startpos = InStr(startpos + Len(value), result, "<")
        Loop
        Return result
    End Function

End Module
