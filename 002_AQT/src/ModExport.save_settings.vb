' Serialises export settings into a single "--aqt export" command string and writes the XML
' data-file header. It also holds small export helpers: clearing a 2-D string array, checking
' whether a worksheet is protected through Excel Interop or XlsIO, mapping a file-type code to an
' XlsIO default version, and opening the output StreamWriter with the right encoding.
' export_save_settings builds its string in a fixed key order and calls export_save_settings_html
' for the HTML keys. export_open_file reports failure through its ByRef openedOK and errmsg
' instead of throwing.
Imports System.IO
Imports Syncfusion.XlsIO
Imports XlsIOLib = Syncfusion.XlsIO

Partial Module ModExport

    ''' <summary>
    ''' Writes the XML declaration, a generator comment, an optional DOCTYPE and the opening dataset
    ''' tag, and for xml_export_type 2 also a table element with one column element per name. It
    ''' returns how many header lines were written, but the table and column lines are not included
    ''' in that count. On any exception it reports through err_msg_debug and returns the count
    ''' reached so far.
    ''' </summary>
    Public Function get_data_file_xmlheader(ByRef export_options As export_options_type, ByRef export_file As StreamWriter, colnames As Collection, ByRef query_caption As String, ByRef do_xml_dtd As Boolean, ByRef xml_export_type As Short, ByRef numcols As Short) As Short

        Dim outstr As String
        Dim i As Short
        Dim numlines As Short
        Try
            ' Starts at 3 for the declaration, the comment and the dataset line, so enabling the
            ' DTD gives 4.
            numlines = 3
            outstr = "<?xml version=""1.0"" encoding=""UTF-8""?>"
            export_file.WriteLine(outstr)

            outstr = "<!-- " & export_options.xml_format & " created by AQT on " & Now.ToString("yyyy-MM-dd HH:mm:ss") & " by " & regname & " -->"
            export_file.WriteLine(outstr)
            If do_xml_dtd Then
                outstr = "<!DOCTYPE dataset SYSTEM """ & export_options.xml_dtd_filename & """>"
                export_file.WriteLine(outstr)
                numlines = numlines + 1
            End If
            outstr = "<dataset>"
            export_file.WriteLine(outstr)
            Select Case xml_export_type
                Case 2
                    ' Escape turns characters such as &, < and quotes into entities, so a caption
                    ' cannot break the attribute or the markup.
                    outstr = "<table name=""" & System.Security.SecurityElement.Escape(query_caption) & """>"
                    export_file.WriteLine(outstr)
                    ' colnames is a 1-based Collection, so numcols larger than its Count makes
                    ' Item throw, and the Catch below handles that.
                    For i = 1 To numcols
                        outstr = "<column>" & System.Security.SecurityElement.Escape(CStr(colnames.Item(i))) & "</column>"
                        export_file.WriteLine(outstr)
                    Next i
            End Select

        Catch ex As Exception
            Call err_msg_debug("get_data_file_xmlheader", ex.Message, "")
        End Try
        Return numlines

    End Function
    ''' <summary>
    ''' Builds "--aqt export,file=...,type=..." and then appends comma-separated key=value pairs.
    ''' Most keys are written only for the export type they belong to, or when save_all_settings
    ''' forces every group out. Because export_options is ByRef and the blob section fills in
    ''' defaults, calling this can change the caller's options.
    ''' </summary>
    Public Function export_save_settings(ByRef export_options As export_options_type, ByRef db As AQTDatabase, Optional ByRef save_all_settings As Boolean = False) As String

        Dim savestr As String
        Dim savevalue As String
        Dim needs_delim As Boolean
        savestr = "--aqt export,file=""" & export_options.filename & """,type="
        ' The delimiter character selects the type. For example, delim "|" falls to Case Else and
        ' produces "type=delim,delim=" followed by the encoded "|".
        Select Case export_options.delim
            Case " "
                savestr = savestr & "fixed"
            Case ","
                savestr = savestr & "csv"
                ' needs_delim marks csv, tab and custom-delimited output, which later control the
                ' string-delimiter, remdel/remlf, uniwrite and lobqual keys.
                needs_delim = True
            Case vbTab
                savestr = savestr & "tab"
                needs_delim = True
            Case "H"
                savestr = savestr & "html"
            Case "I"
                savestr = savestr & "insert"
            Case "X"
                savestr = savestr & "excel"
            Case "M"
                savestr = savestr & "xml"
            Case "G"
                savestr = savestr & "grid"
            Case "J"
                savestr = savestr & "json"
            Case Else
                savestr = savestr & "delim,delim=" & batch_delim_encode(export_options.delim)
                needs_delim = True
        End Select

        'filemode: replace/append/new
        If export_options.overwrite Then
            savestr = savestr & ",filemode=replace"
        ElseIf export_options.append Then
            savestr = savestr & ",filemode=append"
        ElseIf export_options.newfile Then
            savestr = savestr & ",filemode=new"
        End If

        'maxrows - num rows to export
        If export_options.maxrows <> 0 Then savestr = savestr & ",maxrows=" & export_options.maxrows
        'Null Display type
        savestr = savestr & ",nulls=" & IIf(export_options.outnull = "", "blank", export_options.outnull)
        'exportnullsasspace 
        If export_options.export_nulls_as_space Then
            savestr = savestr & ",spacenull=y"
        End If
        savestr = savestr & ",prompt=" & IIf(export_options.prompt, "yes", "no")
        'header/colheader/start and end text are not exported for insert statements
        If export_options.delim <> "I" Or save_all_settings Then
            savestr = savestr & ",header=" & IIf(export_options.inc_colheaders, "yes", "no")
            If export_options.inc_colheaders And export_options.colheaders <> "" Then savestr = savestr & ",colheader=""" & export_options.colheaders & """"
            If export_options.start_text <> "" Then savestr = savestr & ",stext=" & export_options.start_text
            If export_options.end_text <> "" Then savestr = savestr & ",etext=" & export_options.end_text
        End If

        If export_options.delim = "X" Or save_all_settings Then
            If export_options.sheetname <> "" Then savestr = savestr & ",sheet=" & export_options.sheetname
            ' startrow and startcol are written only when startfrom is on and the value exceeds 1.
            If export_options.startfrom Then
                If export_options.startrow > 1 Then savestr = savestr & ",startrow=" & export_options.startrow
                If export_options.startcol > 1 Then savestr = savestr & ",startcol=" & export_options.startcol
            End If
            ' bulkmode=n is written when fast mode is off, except when native export is on and
            ' only the type's own settings are being saved.
            If Not export_options.xl_fastmode And (save_all_settings Or Not export_options.xl_native_export) Then savestr = savestr & ",bulkmode=n"
            If export_options.xl_fastmode And export_options.xl_bulk_date_formatting Then savestr = savestr & ",xlbulkdate=y"
            If export_options.xl_native_export Then
                savestr = savestr & ",xlnative=y,xlfiletype=" & export_options.xl_native_filetype
                If export_options.export_all_tables_in_schema And export_options.xl_only_save_at_end Then
                    savestr = savestr & ",xlsaveatend=y"
                End If
            Else
                If save_all_settings Then
                    savestr = savestr & ",xlnative=n"
                End If
            End If
            If export_options.xl_format_numbers_as_numeric Then
                savestr = savestr & ",xlnumeric=y"
            End If
        End If

        If needs_delim Or save_all_settings Then 'only export sdelim,remdel,remlf for csv/tab/delim
            ' A double-quote string delimiter is not written; any other delimiter is encoded, and
            ' delimiting switched off becomes "none". For example, stringdelim True with "'" gives
            ' sdelim followed by the encoded quote.
            If Not (export_options.stringdelim And export_options.stringdelimval = """") Then
                If export_options.stringdelim Then
                    savevalue = batch_delim_encode(export_options.stringdelimval)
                Else
                    savevalue = "none"
                End If
                savestr = savestr & ",sdelim=" & savevalue
            End If
            ' remdel and remlf appear only when they are switched off.
            If Not export_options.remdel Then
                savestr = savestr & ",remdel=no"
            End If
            If Not export_options.remlf Then
                savestr = savestr & ",remlf=no"
            End If

        End If
        'fixed only
        If export_options.delim = " " Or save_all_settings Then
            If export_options.include_blank Then savestr = savestr & ",incblank=yes"
            If export_options.gen_ctl_file Then savestr = savestr & ",genctl=yes,ctlfile=""" & export_options.ctlfile_name & """"
        End If

        If save_all_settings Then
            savestr = savestr & ",cdelim=" & export_options.csv_delim
            savestr = savestr & ",cdelim2=" & export_options.csv_delim2
        End If
        If export_options.user_defined_dates Then
            savestr = savestr & ",userdate=yes"
        End If

        If export_options.delim = "I" Or save_all_settings Then
            savestr = savestr & ",insert_tab=" & export_options.insert_tabname
            ' The Nothing check guards the aqt_type read; todate is written only when that type is
            ' "O".
            If Not db Is Nothing Then
                If db.aqt_type = "O" Then
                    If export_options.insert_todate Then savestr = savestr & ",todate=yes"
                End If
            End If
            ' A maxlen of 1000 is not written.
            If export_options.insert_maxlen <> 1000 Then
                savestr = savestr & ",maxlen=" & export_options.insert_maxlen
            End If
            If export_options.insert_inc_cols Then
                savestr = savestr & ",isrtcols=y,colnames=(" & export_options.insert_colname & ")"
            End If
            If export_options.insert_stmt_delim <> ";" Then savestr = savestr & ",insert_delim=" & export_options.insert_stmt_delim
            ' exportfor is saved only when it is set and differs from the name get_dbname returns
            ' for db.
            If export_options.InsertExportFor <> "" And export_options.InsertExportFor <> get_dbname(db) Then
                savestr = savestr & ",exportfor=" & export_options.InsertExportFor
            End If
        End If
        'uniwrite=y/n
        Dim save_uniwrite As Boolean = False
        ' For inserts, uniwrite is written only when the setting differs from the global
        ' do_unicode option.
        If export_options.delim = "I" Then save_uniwrite = (export_options.write_as_unicode <> opt.do_unicode.value)
        ' For fixed and delimited types, the flag itself decides, so only uniwrite=y can be
        ' written for them; other types never write it.
        If export_options.delim = " " Or needs_delim Then save_uniwrite = export_options.write_as_unicode
        If save_uniwrite Then savestr = savestr & ",uniwrite=" & IIf(export_options.write_as_unicode, "y", "n")
        'html options
        If export_options.delim = "H" Or save_all_settings Then
            ' The helper's result always begins with border=, so the comma added here never leaves
            ' an empty item.
            savestr = savestr & "," & export_save_settings_html(save_all_settings)
        End If
        'xml options
        If export_options.delim = "M" Or save_all_settings Then
            savestr = savestr & ",xmlformat=" & export_options.xml_format
            If export_options.xml_gen_dtd And export_options.xml_dtd_filename <> "" Then
                savestr = savestr & ",dtdname=" & export_options.xml_dtd_filename
            End If
        End If
        'blob stuff
        If export_options.delim <> " " Then
            If export_options.show_blobs_as_files Then
                savestr = savestr & ",showlobs=y"
                ' Empty lob settings are written back into export_options as jpg, files and aqt
                ' before being saved, so the caller sees these defaults afterwards.
                If export_options.lob_filetype = "" Then export_options.lob_filetype = "jpg"
                savestr = savestr & ",lobtype=" & export_options.lob_filetype
                If export_options.lob_subdir = "" Then export_options.lob_subdir = "files"
                savestr = savestr & ",lobdir=" & export_options.lob_subdir
                If export_options.lob_prefix = "" Then export_options.lob_prefix = "aqt"
                savestr = savestr & ",lobpref=" & export_options.lob_prefix
                ' lobqual=n is added only for delimited types that do not use qualified file
                ' names.
                If needs_delim And Not export_options.lob_use_qualified_filenames Then savestr = savestr & ",lobqual=n"
            End If
        End If
        ' The worksheet password goes through do_enc with 0 before it is written.
        If export_options.worksheet_password <> "" Then savestr = savestr & ",xlpwd=" & do_enc(export_options.worksheet_password, 0)
        If export_options.open_with_worksheet_password Then savestr = savestr & ",xlpwdopen=y"
        If export_options.replace_x00 Then savestr = savestr & ",replacex00=y"
        If export_options.run_macro <> "" Then
            savestr = savestr & ",xlmacro=" & enquoteD(export_options.run_macro)
        End If

        ' This group is written only when IsDLFile accepts the file name and the DLEnableInterface
        ' option is on.
        If IsDLFile(export_options.filename) And opt.DLEnableInterface.value Then

            If export_options.DL_mode <> "" Then
                savestr = savestr & ",DLmode=" & export_options.DL_mode
            End If
            If export_options.DL_profile <> "" Then
                savestr = savestr & ",DLprof=" & export_options.DL_profile
            End If
            If export_options.DL_desc <> "" Then
                ' Free-text values here go through enquote with double quotes as its other
                ' arguments.
                savestr = savestr & ",DLdesc=" & enquote(export_options.DL_desc, """", """", """")
            End If
            If export_options.DL_keywords <> "" Then
                savestr = savestr & ",DLvernotes=" & enquote(export_options.DL_keywords, """", """", """")
            End If
            If export_options.DL_properties <> "" Then savestr = savestr & ",DLprop=(" & export_options.DL_properties & ")"
        End If
        If export_options.file_encoding <> "" Then
            savestr = savestr & ",encoding=" & export_options.file_encoding
        End If
        'separate rows into multiple files.
        If export_options.write_to_mult_files Then
            savestr = savestr & ",multfiles=y"
            If export_options.max_rows_per_file > 0 Then
                savestr = savestr & ",filelimit=" & export_options.max_rows_per_file
            End If
        End If
        'output all tables in schema
        If export_options.export_all_tables_in_schema Then
            savestr = savestr & ",alltablesinschema=y"
            If export_options.dbname <> "" Then
                savestr = savestr & ",dbs=" & export_options.dbname
            End If
            If export_options.schema <> "" Then
                savestr = savestr & ",schema=" & export_options.schema
            End If
            If export_options.filter <> "" Then
                ' filter, tname, query and adddate go through enquote with "," as its second
                ' argument.
                savestr = savestr & ",filter=" & enquote(export_options.filter, ",", """", """")
            End If
            ' A Nothing list and an empty list both leave the include key out; exclude below
            ' follows the same rule.
            If Not export_options.include_tables Is Nothing Then
                If export_options.include_tables.Count > 0 Then
                    savestr = savestr & ",include=(" & collection_tostring(export_options.include_tables, ",", False, False, True) & ")"
                End If
            End If
            If Not export_options.exclude_tables Is Nothing Then
                If export_options.exclude_tables.Count > 0 Then
                    savestr = savestr & ",exclude=(" & collection_tostring(export_options.exclude_tables, ",", False, False, True) & ")"
                End If
            End If
            ' stoponerror is always written when all tables in the schema are exported.
            savestr = savestr & ",stoponerror=" & set_yn(export_options.stop_on_error, False)
        End If

        If export_options.desc <> "" Then savestr = savestr & ",desc=(" & export_options.desc & ")"

        ' hist is written only when it differs from the global write_export_history option.
        If export_options.write_history <> opt.write_export_history.value Then
            savestr = savestr & ",hist=" & set_yn(export_options.write_history, True)
        End If
        If save_all_settings Then
            savestr = savestr & ",xlfilename=" & export_options.filename_excel
        End If
        If save_all_settings Then
            savestr = savestr & ",tname=" & enquote(export_options.save_tname, ",", """", """")
            savestr = savestr & ",query=" & enquote(export_options.save_queryname, ",", """", """")
        End If
        If export_options.append_date <> "" Then savestr = savestr & ",adddate=" & enquote(export_options.append_date, ",", """", """")
        If export_options.DoNotCreateIfEmpty Then savestr = savestr & ",delempty=y"

        Return savestr

    End Function

    ''' <summary>
    ''' Reads the module-level output_html_options and output_html_style_options rather than
    ''' export_options. It emits border, padding, spacing, styletype, stylefile and title, then four
    ''' style tuples unless the style type is embedded and not every setting is being saved. The
    ''' result has no leading comma; the caller adds it.
    ''' </summary>
    Public Function export_save_settings_html(ByRef save_all_settings As Boolean) As String

        Dim tempstr As String
        Dim savestr As String
        Dim i As Short
        savestr = ""
        'html table border, padding and spacing
        savestr = savestr & "border=" & output_html_options.cellborder
        savestr = savestr & ",padding=" & output_html_options.cellpadding
        savestr = savestr & ",spacing=" & output_html_options.cellspacing
        savestr = savestr & ",styletype=" & output_html_options.styletype
        savestr = savestr & ",stylefile=""" & output_html_options.stylefile & """"
        ' Double quotes in the title become single quotes so they cannot close the quoted value
        ' early.
        savestr = savestr & ",title=""" & Replace(output_html_options.title, """", "'") & """"

        If output_html_options.styletype <> output_html_style_type.ENUM_STYLE_EMBEDDED Or save_all_settings Then
            For i = 0 To 3
                ' Each tuple reads "(index,font,size,bold y/n,italic
                ' y/n,alignment,forecolor,backcolor)". For example, index 0 in Arial 10 bold, not
                ' italic, gives "(0,Arial,10,y,n,...)".
                tempstr = "(" & i & "," & output_html_style_options(i).fontname & "," & output_html_style_options(i).fontsize & "," & IIf(output_html_style_options(i).fontbold, "y", "n") & "," & IIf(output_html_style_options(i).fontitalic, "y", "n") & "," & output_html_style_options(i).alignment & "," & output_html_style_options(i).forecolor & "," & output_html_style_options(i).backcolor & ")"
                savestr = savestr & ",style=" & tempstr
            Next i
        End If

        Return savestr
    End Function
    ''' <summary>
    ''' Sets every cell to "" for rows from 0 and columns from 1 up to the array's upper bounds,
    ''' leaving column 0 unchanged. The bounds pass through CShort, so an upper bound above 32767
    ''' overflows.
    ''' </summary>
    Public Sub init_data_array(ByRef da As String(,))

        Dim row_index As Short
        Dim col_index As Short
        Dim maxrow As Short
        Dim maxcol As Short
        row_index = 0
        col_index = 0

        maxrow = CShort(UBound(da, 1))
        maxcol = CShort(UBound(da, 2))
        For row_index = 0 To maxrow
            For col_index = 1 To maxcol
                da(row_index, col_index) = ""
            Next col_index
        Next row_index

    End Sub
    ''' <summary>
    ''' Through Interop, a sheet counts as protected when row deletion is not allowed; any failure
    ''' to read Protection returns False.
    ''' </summary>
    Public Function xl_is_sheet_protected(ByVal xs As Microsoft.Office.Interop.Excel.Worksheet) As Boolean
        Try
            Dim pt As Microsoft.Office.Interop.Excel.Protection
            pt = xs.Protection
            'avoid 0x800ACC13  Cannot display results in a read-only sheet. error
            If pt.AllowDeletingRows = False Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Casts the XlsIO sheet to ITabSheet and returns ProtectContents; a failed cast or read
    ''' returns False.
    ''' </summary>
    Public Function xl_is_sheet_protected(ByVal xsI As XlsIOLib.IWorksheet) As Boolean
        Try
            Return CType(xsI, ITabSheet).ProtectContents
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Maps a file-type code to the XlsIO default version. "1993" and "2003" both give
    ''' Excel97to2003, and any other value, including an empty one, gives Excel2007.
    ''' </summary>
    Friend Sub xl_set_application_type(ByVal xai As XlsIOLib.IApplication, ByVal filetype As String)
        Select Case filetype
            Case "2010"

                xai.DefaultVersion = XlsIOLib.ExcelVersion.Excel2010

            Case "1993"

                xai.DefaultVersion = XlsIOLib.ExcelVersion.Excel97to2003

            Case "2003"

                xai.DefaultVersion = XlsIOLib.ExcelVersion.Excel97to2003

            Case "2013"

                xai.DefaultVersion = XlsIOLib.ExcelVersion.Excel2013

            Case "2016"

                xai.DefaultVersion = XlsIOLib.ExcelVersion.Excel2016

            Case Else

                xai.DefaultVersion = XlsIOLib.ExcelVersion.Excel2007

        End Select
    End Sub

    ''' <summary>
    ''' The steps run in this order: pick a new name if requested, refuse an existing file when
    ''' asked to, create the folder, delete the file unless appending, choose the encoding, record
    ''' the real name, and open the writer. Success or failure comes back in openedOK and errmsg,
    ''' and the return value is Nothing on failure.
    ''' </summary>
    Private Function export_open_file(ByRef export_options As export_options_type, ByVal filename As String, ByVal fileappend As Boolean, ByRef openedOK As Boolean, ByRef errmsg As String, ByVal do_not_overwrite_existing_file As Boolean) As StreamWriter

        Dim file_encoding As System.Text.Encoding

        errmsg = ""
        Try

            If export_options.newfile Then
                ' filename is replaced here so the existence check, filename_actual and the writer
                ' all use the generated name.
                filename = export_get_new_filename(filename)
            End If
            If do_not_overwrite_existing_file Then
                If fileexists(filename, True) Then
                    openedOK = False
                    errmsg = "File already exists. Specify a different file name, or use the REPLACE or APPEND options"
                    Return Nothing
                End If

            End If

            Call Create_Dir_If_Doesnt_Exist(file_dir(filename), True)

            file_encoding = Nothing

            If fileappend Then
                ' When appending, the existing file's encoding is reused so the new text matches
                ' it; if none is returned, the choice below applies.
                file_encoding = get_file_encoding(filename, False)
            Else
                ' The existing file is removed first so a non-append export never keeps old
                ' contents.
                DeleteFile(filename)
            End If

            ' Encoding.Unicode (UTF-16) is used when write_as_unicode is set. Otherwise
            ' enc_8bit_Ascii is used, unless a named encoding replaces it through Get_Encoding.
            If fileappend = False Or file_encoding Is Nothing Then
                If export_options.write_as_unicode Then
                    file_encoding = System.Text.Encoding.Unicode
                Else
                    file_encoding = enc_8bit_Ascii
                    If export_options.file_encoding <> "" Then
                        file_encoding = Get_Encoding(export_options.file_encoding)
                    End If
                End If
            End If
            openedOK = True
            export_options.filename_actual = filename
            ' The append flag passed here decides whether the writer adds to the file or starts it
            ' anew.
            Return My.Computer.FileSystem.OpenTextFileWriter(filename, fileappend, file_encoding)

        Catch ex As Exception
            openedOK = False
            errmsg = ex.Message
            ' The inner exception's message is appended after a colon so the underlying cause
            ' reaches errmsg.
            If Not ex.InnerException Is Nothing Then
                errmsg = errmsg & ":" & ex.InnerException.Message
            End If

            Return Nothing
        End Try
    End Function

End Module
