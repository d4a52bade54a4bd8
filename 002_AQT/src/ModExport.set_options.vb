' Parses an AQT export specification string into an export_options_type and returns an empty
' string on success or a message on failure. The string must start with "aqt output" or "aqt
' export", optionally after "--". The rest is split on commas into name=value pairs, and each pair
' is handled by one Select Case branch. Defaults are applied first, so only named options change,
' and pairs apply left to right, so a later pair overrides an earlier one that sets the same
' field. HTML table and style settings go to the shared output_html_options and
' output_html_style_options rather than to the passed structure.
Partial Module ModExport

    ''' <summary>
    ''' Returns "" when the spec parses and names a file, a message for a bad FILEMODE, a bad NULLS
    ''' value or a missing file, and "Unknown parameter: x" for an unrecognised name. An unknown
    ''' name does not stop parsing, and only the last one is reported.
    ''' </summary>
    Public Function export_set_options(ByRef export_options As export_options_type, ByVal s As String, ByVal AllTablesInSchemaMode As Boolean, ByVal runfromscript As Boolean) As String
        Dim parmname, parmvalue, err_out As String
        Dim i, s_index As Integer
        Dim t_aa(10) As String
        Dim showwarning As String
        Dim err_flag As Boolean
        Dim parms_coll As Collection

        On Error GoTo err_handler

        ' export_options is ByRef, so a caller that passes Nothing gets back the new instance
        ' built here.
        If export_options Is Nothing Then
            export_options = New export_options_type(False)
        End If
        parmname = ""
        parmvalue = ""
        err_out = ""
        s_index = 0
        err_flag = False
        showwarning = ""
        export_set_options = ""

        ' t_aa is only used by the "style" branch, which reads slots 1 to 8 from it.
        init_array(t_aa)

        ' set defaults
        export_set_defaults(export_options, AllTablesInSchemaMode)
        ' Scripted runs start with native Excel export off, but because parsing comes afterwards
        ' an explicit xlnative=yes in the spec still turns it back on.
        If runfromscript Then
            'if we ever have an option to export with ODBC, need to turn ODBC off here
            export_options.xl_native_export = False

        End If

        If Left(s, 2) = "--" Then
            s = Mid(s, 3)
        End If
        ' The 10-character keyword is compared in lower case. Mid(s, 12) then skips the keyword
        ' plus one separator, so "--AQT Export file=a.csv" leaves "file=a.csv".
        showwarning = LCase(Left(s, 10))
        If showwarning = "aqt output" Or showwarning = "aqt export" Then
            s = Mid(s, 12)
        Else
            export_set_options = "Not an AQT export spec"
            Exit Function
        End If

        'parameters need to be comma delimited or just have EOR?
        parms_coll = Module1.splitup_line_coll(s, ",", True, True, True, "", False, False, False, False, False, False, False, False)

        ' Each pair is split at "=" into name and value, and the name is matched
        ' case-insensitively.
        For Each parms As String In parms_coll
            'partitionn on = sign - simple function
            Call split_two(parms, "=", parmname, parmvalue, True)
            ' Double quotes are stripped from every value before it is used, so file="C:\my
            ' out.csv" yields C:\my out.csv.
            parmvalue = removechar(parmvalue, Chr(34), False)
            Select Case LCase(parmname)

                Case "file"
                    ' A drive letter ("C:\out.csv"), a UNC path ("\\srv\out.csv"), a rooted path
                    ' ("/home/out.csv") or a DL file is kept as given. Anything else is placed in the
                    ' default export directory, so "out.csv" becomes "<dir>\out.csv".
                    If Mid(parmvalue, 2, 1) <> ":" And Left(parmvalue, 2) <> "\\" And Left(parmvalue, 1) <> "/" And (Not IsDLFile(parmvalue)) Then
                        export_options.filename = opt.DefaultExportDirectory & "\" & parmvalue
                    Else
                        export_options.filename = parmvalue
                    End If
                Case "type"
                    ' Most types set delim to a single-letter code (H, I, X, M, G, J) rather than
                    ' a real delimiter. An unrecognised type is taken literally as the delimiter,
                    ' and "delim" clears it. Because pairs apply in order, "type=csv,delim=|" ends
                    ' with "|" as the delimiter.
                    Select Case LCase(parmvalue)
                        Case "fixed"
                            export_options.delim = Chr(32)
                            export_options.write_as_unicode = False
                        Case "csv"
                            export_options.delim = Chr(44)
                            export_options.write_as_unicode = False
                        Case "tab"
                            export_options.delim = Chr(9)
                            'can't do unicode any more
                        Case "html"
                            ' HTML, insert, Excel and XML also choose their null text. A NULLS
                            ' pair placed after the TYPE pair overrides it, so
                            ' "type=insert,nulls=blank" writes empty strings.
                            export_options.delim = "H"
                            export_options.outnull = ""
                        Case "insert"
                            export_options.delim = "I"
                            export_options.outnull = "NULL"
                            export_options.write_as_unicode = opt.do_unicode.value
                        Case "excel"
                            export_options.delim = "X"
                            export_options.outnull = ""
                        Case "xml"
                            export_options.delim = "M"
                            export_options.outnull = "NULL"
                        Case "delim"
                            export_options.delim = ""
                        Case "grid"
                            export_options.delim = "G"
                        Case "json"
                            export_options.delim = "J"
                        Case Else
                            export_options.delim = parmvalue
                    End Select
                Case "filemode"
                    ' Each mode sets only its own flag and leaves the others at what the defaults
                    ' gave them.
                    Select Case LCase(parmvalue)
                        Case "append"
                            export_options.append = True
                        Case "replace"
                            export_options.overwrite = True
                        Case "new"
                            export_options.newfile = True
                        Case Else
                            err_out = "FILEMODE invalid, must be APPEND, REPLACE or NEW"
                            GoTo err_exit
                    End Select
                Case "delim"
                    ' DELIM, CDELIM, CDELIM2 and SDELIM values go through batch_delim_decode
                    ' instead of being used as typed.
                    export_options.delim = batch_delim_decode(parmvalue)
                Case "cdelim"
                    export_options.csv_delim = batch_delim_decode(parmvalue)
                Case "cdelim2"
                    export_options.csv_delim2 = batch_delim_decode(parmvalue)
                Case "prompt"
                    export_options.prompt = is_yes(parmvalue)
                Case "header"
                    export_options.inc_colheaders = is_yes(parmvalue)
                Case "colheader"
                    export_options.colheaders = parmvalue
                Case "maxrows"
                    ' Val reads leading digits and gives 0 for non-numeric text, so "maxrows=abc"
                    ' stores 0 and "maxrows=50x" stores 50.
                    export_options.maxrows = Val(parmvalue)
                Case "nulls"
                    Select Case LCase(parmvalue)
                        Case "null"
                            export_options.outnull = "NULL"
                        Case "blank"
                            export_options.outnull = ""
                        Case "(null)"
                            export_options.outnull = "(null)"
                        Case Else
                            err_out = "NULLS invalid, must be NULL, (null) or blank"
                            GoTo err_exit
                    End Select
                Case "sheet"
                    export_options.sheetname = parmvalue
                Case "insert_tab"
                    export_options.insert_tabname = parmvalue
                Case "stext"
                    export_options.start_text = parmvalue
                Case "etext"
                    export_options.end_text = parmvalue
                Case "sdelim"
                    export_options.stringdelimval = batch_delim_decode(parmvalue)
                    ' String delimiting is switched on only when the decoded value is non-empty,
                    ' so the flag follows the delimiter.
                    export_options.stringdelim = (export_options.stringdelimval <> "")
                Case "startrow"
                    export_options.startrow = Val(parmvalue)
                    ' Giving either a start row or a start column turns on startfrom. The other
                    ' coordinate keeps its default.
                    export_options.startfrom = True
                Case "startcol"
                    export_options.startcol = Val(parmvalue)
                    export_options.startfrom = True
                Case "remdel"
                    export_options.remdel = is_yes(parmvalue)
                Case "remlf"
                    export_options.remlf = is_yes(parmvalue)
                Case "incblank"
                    export_options.include_blank = is_yes(parmvalue)
                Case "userdate"
                    export_options.user_defined_dates = is_yes(parmvalue)
                Case "todate"
                    export_options.insert_todate = is_yes(parmvalue)
                Case "uniwrite"
                    export_options.write_as_unicode = is_yes(parmvalue)
                Case "maxlen"
                    export_options.insert_maxlen = Val(parmvalue)
                Case "isrtcols"
                    export_options.insert_inc_cols = is_yes(parmvalue)
                Case "colnames"
                    ' Naming insert columns also turns column lists on. A later "isrtcols=no"
                    ' would turn them back off.
                    export_options.insert_inc_cols = True
                    export_options.insert_colname = removebrak(parmvalue)
                Case "insert_delim"
                    export_options.insert_stmt_delim = parmvalue
                Case "exportfor"
                    export_options.InsertExportFor = parmvalue
                Case "border"
                    ' These HTML settings are written to module-level output_html_options, not to
                    ' export_options.
                    output_html_options.cellborder = Val(parmvalue)
                Case "padding"
                    output_html_options.cellpadding = Val(parmvalue)
                Case "spacing"
                    output_html_options.cellspacing = Val(parmvalue)
                Case "styletype"
                    output_html_options.styletype = Val(parmvalue)
                Case "stylefile"
                    output_html_options.stylefile = parmvalue
                Case "title"
                    output_html_options.title = parmvalue
                Case "style"
                    ' The value is a comma list: style index, font name, size, bold, italic,
                    ' alignment, fore colour and back colour. For example,
                    ' "(1,Arial,10,yes,no,left,0,255)" sets style 1 to 10-point bold Arial.
                    Call splitup_line_simple(removebrak(parmvalue), ",", 10, t_aa, True, True, True, False, "", False, False, False)
                    i = Val(t_aa(1))
                    ' Only indexes 0 to 3 are applied, and any other index is ignored silently.
                    ' Val of a non-numeric index gives 0, so such a value updates style 0.
                    If i >= 0 And i <= 3 Then
                        output_html_style_options(i).fontname = t_aa(2)
                        output_html_style_options(i).fontsize = Val(t_aa(3))
                        output_html_style_options(i).fontbold = is_yes(t_aa(4))
                        output_html_style_options(i).fontitalic = is_yes(t_aa(5))
                        output_html_style_options(i).alignment = t_aa(6)
                        output_html_style_options(i).forecolor = Val(t_aa(7))
                        output_html_style_options(i).backcolor = Val(t_aa(8))
                    End If
                Case "xmlformat"
                    export_options.xml_format = parmvalue
                Case "dtdname"
                    export_options.xml_dtd_filename = parmvalue
                    export_options.xml_gen_dtd = True
                Case "showlobs"
                    export_options.show_blobs_as_files = is_yes(parmvalue)
                Case "lobtype"
                    export_options.lob_filetype = parmvalue
                Case "lobdir"
                    export_options.lob_subdir = parmvalue
                Case "lobpref"
                    export_options.lob_prefix = parmvalue
                Case "lobqual"
                    export_options.lob_use_qualified_filenames = is_yes(parmvalue)
                Case "bulkmode"
                    export_options.xl_fastmode = is_yes(parmvalue)
                Case "genctl"
                    export_options.gen_ctl_file = is_yes(parmvalue)
                Case "ctlfile"
                    export_options.ctlfile_name = parmvalue
                Case "fastmode"
                    export_options.fastmode = is_yes(parmvalue)
                Case "batchonly"
                    export_options.batchonly = is_yes(parmvalue)
                Case "xlpwd"
                    ' A value starting with *, @, $ or # is passed through do_dec, and any other
                    ' value is stored as the password exactly as written.
                    If InStr("*@$#", Left(parmvalue, 1)) > 0 Then
                        'decrypt if up to 20 chars - we may have lost 1 if hash value
                        export_options.worksheet_password = do_dec(parmvalue)
                    Else
                        export_options.worksheet_password = parmvalue
                    End If
                Case "xlnative"
                    export_options.xl_native_export = is_yes(parmvalue)
                Case "xlfiletype"
                    export_options.xl_native_filetype = parmvalue
                Case "xlsaveatend"
                    export_options.xl_only_save_at_end = is_yes(parmvalue)
                Case "xlnumeric"
                    export_options.xl_format_numbers_as_numeric = is_yes(parmvalue)
                Case "xlfilename"
                    export_options.filename_excel = parmvalue
                Case "xlbulkdate"
                    export_options.xl_bulk_date_formatting = is_yes(parmvalue)
                Case "replacex00"
                    export_options.replace_x00 = is_yes(parmvalue)
                Case "xlpwdopen"
                    export_options.open_with_worksheet_password = is_yes(parmvalue)
                Case "xlmacro"
                    export_options.run_macro = parmvalue
                Case "spacenull"
                    export_options.export_nulls_as_space = is_yes(parmvalue)
                Case "dlmode"
                    export_options.DL_mode = parmvalue
                Case "dlprof"
                    export_options.DL_profile = parmvalue
                Case "dldesc"
                    export_options.DL_desc = removechar(parmvalue, Chr(34), False)
                Case "dlvernotes"
                    export_options.DL_keywords = removechar(parmvalue, Chr(34), False)
                Case "dlprop"
                    export_options.DL_properties = removebrak(parmvalue)
                Case "encoding"
                    export_options.file_encoding = removebrak(parmvalue)
                Case "multfiles"
                    export_options.write_to_mult_files = is_yes(parmvalue)
                Case "filelimit"
                    export_options.max_rows_per_file = Val(parmvalue)
                Case "alltablesinschema"
                    export_options.export_all_tables_in_schema = is_yes(parmvalue)
                Case "dbs"
                    export_options.dbname = removechar(parmvalue, Chr(34), False)
                Case "schema"
                    export_options.schema = removechar(parmvalue, Chr(34), False)
                Case "filter"
                    export_options.filter = removechar(parmvalue, Chr(34), False)
                Case "include"
                    ' INCLUDE and EXCLUDE become collections of table names split on commas, for
                    ' use with all-tables-in-schema exports.
                    export_options.include_tables = splitup_line_coll(removebrak(parmvalue), ",", True, True, False, "", False, False, False, False, False, False, False, False)
                Case "exclude"
                    export_options.exclude_tables = splitup_line_coll(removebrak(parmvalue), ",", True, True, False, "", False, False, False, False, False, False, False, False)
                Case "stoponerror"
                    export_options.stop_on_error = is_yes(parmvalue)
                Case "desc"
                    export_options.desc = removebrak(parmvalue)
                Case "hist"
                    export_options.write_history = is_yes(parmvalue)
                Case "tname"
                    export_options.save_tname = removechar(parmvalue, Chr(34), False)
                Case "query"
                    export_options.save_queryname = removechar(parmvalue, Chr(34), False)
                Case "adddate"
                    export_options.append_date = removechar(parmvalue, Chr(34), False)
                Case "delempty"
                    export_options.DoNotCreateIfEmpty = is_yes(parmvalue)
                Case Else
                    ' Parsing continues after an unknown name, and a later unknown name replaces
                    ' this message.
                    export_set_options = "Unknown parameter: " & parmname
            End Select
        Next
        ' The file check comes after the loop, so FILE may appear anywhere in the spec. A name
        ' made only of spaces counts as missing.
        If Trim(export_options.filename) = "" Then
            err_out = "File name not specified"
        Else
            ' On success this returns export_set_options, which is "" unless an unknown parameter
            ' was met.
            Exit Function
        End If

' Reached from the FILEMODE and NULLS branches and from the missing-file check. Parsing stops at
' that point, and the message is returned.
err_exit:
        Return err_out
err_handler:
        ' On a runtime error the message is shown through err_msg_simple, and the function returns
        ' whatever export_set_options held at that moment.
        err_msg_simple("export_set_options", Err.Description, "")
        Exit Function
    End Function

End Module
