' Exports the rows of a query result, or the visible rows of a grid, to a file or worksheet in the
' format chosen by the one-character export_options.delim: delimited text, fixed width (" "), HTML
' ("H"), XML ("M"), JSON ("J"), SQL inserts ("I"), Excel ("X") through interop or native workbook
' objects, or a grid ("G"). The function first resolves file and sheet names, directories, column
' display names, types and formats. It then fetches a first row before its main loop. Each pass of
' the loop may close the current output and open a new one when a split name changes, writes a row
' prefix, formats every column for the target, writes a row suffix and fetches the next row. Fast
' mode and grid output are passed to get_data_file_fast and ExportToGrid. Except for the early
' returns, exits run through get_data_file_exit and qmto_exit2, which write trailers, log history,
' format and save Excel output, upload DL exports, restore the culture and buttons, and return the
' status message.
Imports System.IO
Imports Syncfusion.XlsIO

Partial Module ModExport
   ''' <summary>
   ''' Returns the status message shown to the user and sets procok to False on failure. When smode
   ''' is "W", delimited rows are collected in sqlline and the row limit comes from opt.maxrows.
   ''' When smode starts with "F" and the target is not Excel, a text output file is opened. Here
   ''' numrows is only passed on to fast mode and traced.
   ''' </summary>
   Function get_data_file(ByRef export_options As export_options_type, ByRef db As AQTDatabase, ByVal q As aqtdbinterface.aqtquery, _
                        ByVal querycols As Collection, ByRef procok As Boolean, ByRef numrows As Integer, _
                        ByRef s As ToolStripStatusLabel, ByRef ca As Button, _
                        ByRef smode As String, ByRef sqlline As String, ByRef query_caption As String, _
                        ByRef tablename As String, _
                        Optional ByRef xg As Xceed.Grid.GridControl = Nothing, _
                        Optional ByVal abortbutton As ToolStripButton = Nothing, _
                        Optional ByVal qinfo As query_info = Nothing, _
                        Optional ByVal keep_abort_button_active As Boolean = False, _
                        Optional ByVal qr As AQTQueryReq = Nothing) As String

      ' Width of one fixed-format line, filled in by export_fixedformat_ctl_file together with the
      ' colpos start positions.
      Dim maxcolsize As Integer
      Dim time_openclose As Single
      Dim step_time As TimeSpan
      Dim file_opened, total_row_found, xlavailable, new_multi_file As Boolean
      Dim rowstart As String = "<tr>"
      Dim rowend As String = "</tr>"
      Dim nprefix As String = ""
      Dim nsuffix As String = ""
      ' From here on, a runtime error jumps to qmto_init_error. That handler builds a message and
      ' falls into the shared get_data_file_exit cleanup.
      On Error GoTo qmto_init_error
      Dim append_to_file As Boolean = False
      Dim colpos() As Integer
      Dim coltypes() As String
      Dim colformats() As String
      Dim stringdelim As Boolean = False
      Dim querycols_count As Integer
      Dim xlws As Microsoft.Office.Interop.Excel.Worksheet = Nothing
      Dim db_grp As AQTDBGroup = Nothing
      Dim pos As Integer = 0
      Dim xlsheets_written As Boolean = False
      Dim format_excel As Boolean = False
      Dim showinggrid As Boolean = False
      ' Status of the last FetchOne call. Zero means a row was returned and any other value ends
      ' the loop. After the loop, a value other than 0 or 100 is reported as a fetch error.
      Dim fetchone As Short = 0
      Dim delchars As New Collection
      Dim outrow As Integer = 0
      Dim maxcol_none As Boolean = False
      Dim ebtablename As String = ""
      Dim ebtabschema As String = ""
      Dim filespec As String = ""
      Dim sqltname As String = ""
      Dim tabname As String = ""
      Dim headerspec, dtdxsdspec As String
      Dim write_endstuff_done As Boolean = False
      Dim xmldatanode As Short = 0
      Dim showblobs As Boolean = False
      Dim lobfiles_dir As String = ""
      Dim lob_subdir As String = ""
      Dim setq_dirlobs As Boolean = False
      Dim addlpieces As Short = 0
      Dim lobfullname As String = ""
      Dim fetch_msg As String = ""
      Dim do_right_trim As Boolean = False
      Dim sdelim As String = ""
      Dim blob_prefix As String = ""
      Dim islobcol As Boolean = False
      Dim isstring As Boolean = False
      Dim has_status As Boolean = False
      ' Stage marker assigned as the export advances. Nothing in this function reads it back.
      Dim dync As Short = 0
      Dim do_fr_numbers As Boolean = False
      Dim insert_txt As String
      Dim delimited_format As Boolean = False
      Dim maxrows As Integer = 0
      Dim time_write As Single = 0
      Dim time_doevents As Single = 0
      Dim time_init As Single = 0
      Dim time_format_row As Single = 0
      Dim time_elapsed As Single = 0
      Dim time_term As Single = 0
      Dim secs As Single = 0
      Dim time_fetch As Single = 0
      Dim time_format_cells As Single = 0
      Dim start_time, clock_start As TimeSpan
      ' Receives one fetched row at indexes 1 to querycols_count after the ReDim below. At the end
      ' it is copied to last_query_results.
      Dim colvals(1) As String
      Dim firstrow As Integer = 0
      Dim fastmode_rows As Short = 0
      ' Buffer for Excel fast mode, resized to (fastmode_rows, columns - 1) so rows can be written
      ' to a worksheet range in one assignment.
      Dim datarray(1, 1) As String
      ' Index of the last filled row of datarray. It is -1 while the buffer is empty, so flushes
      ' test for a value that is not negative.
      Dim datarowcount As Short = 0
      Dim xlretries As Short = 0
      Dim get_data_file_result As String = ""
      Dim colinfo As aqtdbinterface.aqtcolinfo
      Dim outfile As StreamWriter = Nothing
      Dim dbdescn As String
      Dim newrow As Integer = 0
      Dim xlrow As Integer = 0
      Dim firstrowwritten As Integer = 0
      Dim firstcol As Integer = 0
      Dim protect_sheet_password As String = ""
      Dim the_rows As Collection = Nothing
      Dim the_total_data_row As Xceed.Grid.ValueRow = Nothing
      Dim xl_native_export As Boolean
      Dim dlgWorkBook As IWorkbook = Nothing
      Dim dlgWorkSheet As IWorksheet = Nothing
      Dim dlgWorkSheet2 As IWorksheet = Nothing
      Dim hype As IHyperLink
      Dim dbg_function_name As String = "get_data_file"
      Dim stop_xl_native_exports As Boolean = False
      Dim datefmt As String
      Dim culture_set As Boolean = False
      Dim resized_cols As Boolean = False
      Dim null_as_space As Boolean
      Dim lobfile As String = ""
      Dim ecol As String
      ' Rows written to the current output file. It is reset whenever a file is opened and drives
      ' the max_rows_per_file split, the history log and the filenames list.
      Dim multrows As Integer = 0
      Dim filespec_multi As String = ""
      Dim multobjnames As Collection = Nothing
      Dim tabname_multi As String = ""
      Dim multobjns_tabs As Collection = Nothing
      Dim errorinoutput As Boolean = False
      Dim excel_export, use_sqlout As Boolean
      Dim useasdb As AQTDatabase = Nothing
      Dim fmtfile As Boolean = False
      Dim tmpstr As String = ""
      Dim cellval As String = ""
      Dim outline As String = ""
      Dim coltype As Short = 0
      Dim data_row_count As Integer = 0
      Dim rows_since_status As Integer = 0
      Dim maxdatalen As Integer = 0
      Dim colidx As Integer
      Dim fieldsdone As Integer
      Dim span As TimeSpan

      datefmt = opt.date_format(db)
      querycols_count = querycols.Count
      excel_export = (export_options.delim = "X")
      xl_native_export = export_options.xl_native_export
      ' Per-call results are reset so numfiles and filenames describe only this export.
      export_options.numfiles = 0
      export_options.filenames.Clear()
      export_options.NoExportFile = False

      'Exit if user has disabled export
      If opt.DisableExport(db) Then
         Return "You are not authorized to run this function"
      End If

      ' ecol is the column separator placed between values in the default delimited branch,
      ' decoded from the delim code.
      ecol = ModLoad.load_delim_decode(export_options.delim)

      'Check batch mode to see if file has been set
      If batchmode Then
         If export_options.filename = "" Then
            get_data_file = "Must specify an export file with '--aqt export' command"
            Exit Function
         End If
      End If

      Dim result As Single
      Dim db_name As String
      Dim title_cols, cols_dispnames As Collection
      Dim write_to_mult_files, writing_sheets_to_mult_files As Boolean
      Dim sql_insert_pieces As Collection
      Dim the_drow As Xceed.Grid.DataRow
      Dim deleted_all_rows As Boolean
      Dim multifileseq As Integer

      ' Fast mode is handled entirely by get_data_file_fast, so none of the cursor, culture or
      ' button handling below runs for it.
      If export_options.fastmode Then
         get_data_file = get_data_file_fast(export_options, db, q, procok, numrows, querycols_count, s, ca, smode, sqlline, query_caption, tablename, abortbutton)
         Exit Function
      End If

      Cursor.Current = Cursors.WaitCursor
      xlretries = 0
      export_result = ""
      do_right_trim = opt.right_trim(db)
      ' The text form of 1.2 under the current culture shows the decimal separator. If it prints
      ' as "1,2", numeric values fetched with "." get "," for text output, and the Excel and
      ' insert branches turn them back to ".".
      result = 1.2F
      do_fr_numbers = (result.ToString = "1,2")

      'Export maximum number of rows to 50 if this is a trial version
      maxrows = export_options.maxrows
      ' Without a licence the limit is 50 rows, and an unlimited setting (0) becomes 50 as well.
      If Not ModLicense.IsLicensed() Then
         If maxrows > 50 Or maxrows = 0 Then maxrows = 50
      End If
      ' This runs after the licence cap, so output to the SQL window always takes its limit from
      ' opt.maxrows.
      If smode = "W" Then maxrows = opt.maxrows(db)

      ' The buffer has indexes 0 to 9, so it holds 10 rows and is flushed when datarowcount
      ' reaches 9.
      fastmode_rows = 9 ' the number of rows held in the data array before it is written to Excel
      time_write = 0 : time_doevents = 0 : time_init = 0 : time_format_row = 0

      start_time = Now.TimeOfDay
      If dbug Then step_time = start_time
      has_status = s IsNot Nothing
      dync = 0

      ' use_sqlout is True only for a native Excel export of every table in a schema into one file
      ' whose name has no split pattern or ",<tname" part. In that case the workbook is saved
      ' rather than closed at the end.
      use_sqlout = (export_options.delim = "X") And xl_native_export And export_options.export_all_tables_in_schema _
                                    And Not export_options.write_to_mult_files And InStr(export_options.filename.ToLower, ",<tname") = 0
      ' Fixed-width output never writes blobs as files. The blob directory is the export file's
      ' directory followed by lob_subdir.
      showblobs = export_options.show_blobs_as_files And export_options.delim <> " "
      If export_options.show_blobs_as_files Then
         lob_subdir = export_options.lob_subdir
         lobfiles_dir = file_dir(export_options.filename) & lob_subdir
      End If

      showinggrid = (xg IsNot Nothing)
      ' maxcol_none is passed to every FetchOne call.
      maxcol_none = opt.maxcol(db) = 32000
      write_endstuff_done = False

      If showinggrid Then
         fetch_msg = "Reading grid..."
      Else
         fetch_msg = "Fetching data..."
      End If

      If db IsNot Nothing Then db_grp = db.db_group
      If db Is Nothing Then
         db_name = ""
      Else
         db_name = db.ToString
      End If
      If dbug Then
         mod_trace(dbg_function_name, db_name, export_options.delim, export_options.filename, numrows.ToString, tabname, showinggrid.ToString, "", "")
      End If

      dync = 1

      ' For SQL inserts, sdelim ends each statement. A "go" (any case) or "/" terminator goes on
      ' its own line because a CRLF is put before it, while other terminators such as ";" follow
      ' the closing parenthesis directly.
      If export_options.delim = "I" Then
         sdelim = export_options.insert_stmt_delim
         If StrComp(export_options.insert_stmt_delim, "go", CompareMethod.Text) = 0 Or export_options.insert_stmt_delim = "/" Then
            sdelim = vbCrLf & sdelim
         End If
         ' useasdb picks the database whose SQL dialect formats the literals. When InsertExportFor
         ' is empty or names no known database, it falls back to the source db.
         If export_options.InsertExportFor <> "" Then
            useasdb = get_db(export_options.InsertExportFor)
            If useasdb Is Nothing And dbug Then
               mod_trace(dbg_function_name, "Cannot find database " & export_options.InsertExportFor & ". SQL will be genned in format for database " & db.name, "", "", "", "", "", "", "")
            End If
         End If
         If useasdb Is Nothing Then useasdb = db
      End If

      dync = 2
      maxdatalen = export_options.insert_maxlen - 3
      If export_options.insert_maxlen = 0 Then maxdatalen = 10000
      procok = True
      protect_sheet_password = ""
      firstcol = 1
      data_row_count = 0
      outrow = 0
      ' A text output file is opened only when smode starts with "F" and the target is not Excel.
      fmtfile = (Left(smode, 1) = "F" And Not excel_export)
      ' Formats other than X, M, I, H, J and fixed width are plain delimited. Only these get the
      ' string-delimiter and line-break characters that are later replaced by spaces in character
      ' and binary columns. For example, with remlf set, "a" CR LF "b" becomes "a  b".
      If InStr("XMIHJ ", export_options.delim) = 0 Then
         If export_options.remdel Then
            delchars.Add(export_options.stringdelimval)
         End If
         If export_options.remlf Then
            delchars.Add(vbCr)
            delchars.Add(vbLf)
         End If
         delimited_format = True
      Else
         delimited_format = False
      End If
      ' NUL characters are added to the same replacement list for every format.
      If export_options.replace_x00 Then delchars.Add(ControlChars.NullChar)
      ' XML output turns off the binary fetch option and right trimming before any row is fetched.
      If export_options.delim = "M" Then
         If Not q Is Nothing Then
            If Not q.Options Is Nothing Then
               q.Options.optbin = 0 'Set binary option to 0 so we do not get binary fetched for M delim
            End If
         End If
         do_right_trim = False
      End If

      ' The table name is split into ebtablename and ebtabschema, which replace the table and
      ' schema parameters in the file, sheet, insert-table and blob-prefix specs below.
      split_tabname(db, tablename, ebtablename, ebtabschema, False, "", "")

      'Replace parameters in filename
      If export_options.delim = "X" Then
         filespec = export_replace_parms(export_options.filename, ebtablename, ebtabschema, "", False)
      Else
         filespec = export_replace_parms(export_options.filename, ebtablename, ebtabschema, export_options.append_date, False)
      End If
      headerspec = export_replace_parms(export_options.ctlfile_name, ebtablename, ebtabschema, export_options.append_date, False)
      dtdxsdspec = export_replace_parms(export_options.xml_dtd_filename, ebtablename, ebtabschema, export_options.append_date, False)
      sqltname = export_replace_parms(export_options.insert_tabname, ebtablename, ebtabschema, "", False)
      tabname = export_replace_parms(export_options.sheetname, ebtablename, ebtabschema, export_options.append_date, False)
      blob_prefix = export_replace_parms(export_options.lob_prefix, ebtablename, ebtabschema, "", False)
      filespec = format_filename(filespec)

      'Custom file format, descr replacement
      dbdescn = export_replace_parms(export_options.desc, ebtablename, ebtabschema, "", False)
      dbdescn = format_filename(dbdescn)

      export_options.Is_DL_Export = False
      ' When the target is a DL file, filespec is switched to a local working copy, which is
      ' uploaded and then deleted in qmto_exit2. When appending, or for Excel, an existing
      ' repository file is fetched first so new data is added to it rather than replacing it.
      If opt.DLEnableInterface.value Then
         If ModDocLoc.IsDLFile(filespec) Then
            If export_options.DLinfo Is Nothing Then export_options.DLinfo = New DLdata
            export_options.DLinfo.DLFileName = filespec 'The document locator file
            filespec = ModDocLoc.DLGetLocalFile(filespec) 'The export file is fetched to the share directory
            If export_options.append Or excel_export Then
               Dim file_exists As Boolean = ModDocLoc.DLFileExists(export_options.DLinfo.DLFileName, errmsg)
               If errmsg <> "" Then
                  Return "Error checking Document Locator file " & errmsg
               End If
               'If Not export_options.append then we will be overwriting the file not appending to it.
               If file_exists Then
                  filespec = ModDocLoc.DLGetFileFromRepository(export_options.DLinfo.DLFileName, errmsg, False)
                  If errmsg <> "" Then
                     Return "Error fetching Document Locator file " & errmsg
                  End If
               End If
            End If
            Dim directory As String = file_dir(filespec)
            ModFile.Create_Dir_If_Doesnt_Exist(directory, True)
            export_options.Is_DL_Export = True
         Else
            ' With DLExportMustUse set, any other target is refused before anything is written.
            If opt.DLExportMustUse.value Then
               Return "You must export to a Document Locator file"
            End If
         End If
      End If

      If Not export_options.Is_DL_Export Then
         Dim directory As String = file_dir(filespec)
         ' A name with no directory is placed in opt.DefaultExportDirectory. Both
         ' export_options.filename and filespec are prefixed so that FullName() later matches the
         ' file actually written.
         If directory = "" Then
            export_options.filename = opt.DefaultExportDirectory & "\" & export_options.filename
            filespec = opt.DefaultExportDirectory & "\" & filespec
            directory = file_dir(filespec)
         End If
         ModFile.Create_Dir_If_Doesnt_Exist(directory, True) 'Ensure that the output file directory exists
      End If
      append_to_file = export_options.append
      'Increment output sequence to differentiate multiple exports in one sql_command_string
      outseq = CShort(outseq + 1)
      If outseq > 1 Then
         If export_options.FullName() = export_options.FullName(filespec, tabname) Then
            append_to_file = True
         End If
      End If
      export_options.filename_actual = format_filename(filespec)

      ' The arrays are indexed 1 to querycols_count, so they get one spare slot at each end.
      ReDim colpos(querycols_count + 1)
      ReDim coltypes(querycols_count + 1) 'Store datatypes of columns
      ReDim colformats(querycols_count + 1) 'Store display formats of columns
      colpos(1) = 1

      ' Strings are quoted only in file mode and never for fixed-width output.
      If Left(smode, 1) = "F" And export_options.delim <> " " Then
         stringdelim = export_options.stringdelim
      Else
         stringdelim = False
      End If

      Dim start_msg As String
      If excel_export Then
         xlrow = 0
         xa = Nothing
         dync = 90
         If xl_native_export Then
            start_msg = "Starting Native Excel export..."
         Else
            start_msg = "Starting Excel..."
         End If
         If has_status Then
            s.Text = start_msg
            DoEvents()
         End If
         If dbug Then
            mod_trace(dbg_function_name, start_msg, "", "", "", "", "", "", "")
         End If

         ' Native export writes through workbook objects and needs no interop application. For
         ' interop, a failure to start it sets delim to "?" and skips straight to the exit.
         If xl_native_export Then
            xa = Nothing
         Else
            xa = get_excel_application(get_data_file_result, xlavailable)
            If get_data_file_result <> "" Then
               err_msg(get_data_file_result)
               export_options.delim = "?"
               procok = False
               GoTo get_data_file_exit
            End If
         End If
         If dbug Then
            mod_trace(dbg_function_name, "Started Excel", "", "", "", "", "", "", "")
         End If

         If xlfirsttime And xlavailable Then
            xlalreadyopen = True
         End If
         If xa IsNot Nothing Then
            xa.Visible = True
         End If
         ' The culture is changed for the whole Excel export. culture_set ensures that
         ' CultureReset runs in qmto_exit2.
         CultureSet() 'Set current culture info to invariant culture
         culture_set = True
         If export_options.xl_fastmode Then
            ReDim datarray(fastmode_rows, querycols_count - 1) 'Data array used by xl_fastmode
            datarowcount = -1
            init_data_array(datarray)
         End If
      End If

      title_cols = New Collection
      ' User headers from colheaders replace the column names by position. For example, "A,B" with
      ' three columns gives A, B and the third column's own name. Inserts never use them.
      If Len(export_options.colheaders) > 0 And export_options.delim <> "I" Then
         title_cols = splitup_line_coll(export_options.colheaders, ",", True, True, True, "", False, False, False, False, False, False, False, False)
      End If

      cols_dispnames = New Collection
      Dim dnamein As String
      For colidx = 1 To querycols_count
         If Not (colidx > title_cols.Count) Then
            dnamein = removebrak(CStr(title_cols(colidx)))
         Else
            colinfo = CType(querycols(colidx), aqtdbinterface.aqtcolinfo)
            dnamein = colinfo.colname
         End If
         ' Delimited headers are quoted only when insert_inc_cols and stringdelim are both set.
         ' JSON names are escaped as character values.
         If delimited_format And export_options.insert_inc_cols And export_options.stringdelim Then
            dnamein = enquote(dnamein, export_options.delim, export_options.stringdelimval, """")
         End If
         If export_options.delim = "J" Then
            dnamein = CStr(modJson.replace_JSON_chars(dnamein, "C"))
         End If
         cols_dispnames.Add(dnamein)
      Next

      write_to_mult_files = False
      writing_sheets_to_mult_files = False
      If export_options.write_to_mult_files Then
         filespec_multi = filespec
         ' export_parse_multfile_spec reads the split pattern from the file and sheet names,
         ' returns the object names that fill it, and reports whether a split column was found.
         multobjnames = export_parse_multfile_spec(filespec_multi, querycols, write_to_mult_files)
         If excel_export Then
            tabname_multi = tabname
            multobjns_tabs = export_parse_multfile_spec(tabname_multi, querycols, writing_sheets_to_mult_files)
         End If
         ' A row limit per file with no split column adds a "*m*" marker and an "m" object, so
         ' that only the sequence number changes the name. Text files get the marker before the
         ' extension; Excel gets it on the sheet name.
         If export_options.max_rows_per_file <> 0 And Not write_to_mult_files And Not writing_sheets_to_mult_files Then
            If excel_export Then
               tabname_multi &= "*m*"
               multobjns_tabs.Add("m")
            Else
               filespec_multi = file_name(filespec_multi) & "*m*." & file_ext(filespec_multi)
               multobjnames.Add("m")
            End If
         End If
      End If

      If q IsNot Nothing Then export_options.query_sql = q.sql

      ' Grid output is done by ExportToGrid. It counts as one file, and its row count becomes
      ' multrows for the history log.
      If export_options.delim = "G" Then
         export_options.append = False
         get_data_file_result = ExportToGrid(db, xg, q, s, ca, export_options, qr, qinfo, outrow, procok, keep_abort_button_active, maxrows)
         multrows = outrow
         export_options.numfiles += 1
         GoTo get_data_file_exit
      End If

      ' The control file step also computes colpos and maxcolsize, which the fixed-width rows rely
      ' on.
      If export_options.delim = " " Then
         If Not export_fixedformat_ctl_file(export_options, headerspec, export_options.gen_ctl_file, db, cols_dispnames, querycols_count, querycols, colpos, maxcolsize, errmsg) Then
            get_data_file_result = "Unable to create control file " & errmsg
            procok = False
            GoTo get_data_file_exit
         End If
      End If

      If export_options.delim = "M" Then
         ' "xmldataset" writes each row as a <row> element with <value> children. Any other format
         ' writes one self-closed element per row, with a column attribute per value, named after
         ' xml_node_name or else the query caption.
         Select Case LCase(export_options.xml_format)
            Case "xmldataset"
               xmldatanode = 2
               nprefix = "<row>"
               nsuffix = "</row>"
            Case Else
               xmldatanode = 1
               If export_options.xml_node_name <> "" Then
                  nprefix = "<" & export_options.xml_node_name
               Else
                  nprefix = "<" & query_caption
               End If
               nsuffix = "/>"
         End Select
      End If
      If export_options.delim = "M" Then
         If export_options.xml_gen_dtd And export_options.xml_dtd_filename <> "" Then
            query_caption = replace_xml_attribute(query_caption)
            If Not get_data_file_gendtd(export_options, dtdxsdspec, cols_dispnames, xmldatanode, querycols_count, query_caption, querycols, errmsg) Then
               get_data_file_result = "Unable to create DTD file " & errmsg
               procok = False
               GoTo get_data_file_exit
            End If
         End If
      End If

      Dim dbdynamic As Boolean
      For fieldsdone = 1 To querycols_count
         colinfo = CType(querycols(fieldsdone), aqtdbinterface.aqtcolinfo)
         ' col_type2 maps each column to one letter that decides all later formatting. The Excel
         ' format string follows from it: text "@", date, time, timestamp or General.
         coltypes(fieldsdone) = col_type2(colinfo.coltype)
         Select Case coltypes(fieldsdone)
            Case "C" 'Character
               colformats(fieldsdone) = "@"
            Case "D"
               colformats(fieldsdone) = opt.date_format(db)
            Case "T"
               ' Time formats use "nn" for minutes, which Excel reads as "mm". For example,
               ' "hh:nn:ss" becomes "hh:mm:ss".
               colformats(fieldsdone) = Replace(opt.time_format(db), "nn", "mm")
            Case "S"
               colformats(fieldsdone) = opt.date_format(db) & " " & opt.time_format(db)
               ' Interop timestamps get ".000" so milliseconds show; native export keeps the plain
               ' date and time format.
               If Not xl_native_export Then colformats(fieldsdone) = colformats(fieldsdone) & ".000"
            Case Else
               colformats(fieldsdone) = "General"
         End Select
         If showblobs Then
            If export_options.delim = "M" Then
               islobcol = isblobtype(colinfo.coltype)
            Else
               dbdynamic = False
               If db IsNot Nothing Then
                  dbdynamic = db.aqt_type = "M"
               End If
               If dbdynamic Then
                  islobcol = islobtype(colinfo.coltype)
                  If Not islobcol Then islobcol = islobtype(db, col_type(db_grp, colinfo.coltype, False), colinfo.colprec)
               Else
                  islobcol = islobtype(db, col_type(db_grp, colinfo.coltype, False), colinfo.colprec)
               End If
            End If
            ' Each blob column is bound to a file for fetching. The blob sequence number is taken
            ' only once per export and wraps from 99 back to 1.
            If islobcol Then
               If q IsNot Nothing Then
                  q.SetColBindToFile(CShort(fieldsdone))
               End If
               If Not setq_dirlobs Then 'Only get a new lobfile sequence once per export
                  lobfileseq = CShort(lobfileseq + 1)
                  If lobfileseq = 100 Then lobfileseq = 1
                  setq_dirlobs = True
                  If lobfiles_dir <> "" Then
                     ModFile.Create_Dir_If_Doesnt_Exist(lobfiles_dir, True)
                  End If
               End If
            End If
         End If
      Next

      ' The fixed part of each insert statement is prepared once and stored in pieces that are
      ' each about insert_maxlen long.
      sql_insert_pieces = New Collection
      If export_options.delim = "I" Then
         If export_options.insert_colname = "" Then
            insert_txt = ""
            For colidx = 1 To querycols_count
               colinfo = CType(querycols(colidx), aqtdbinterface.aqtcolinfo)
               insert_txt = concat(insert_txt, format_col_name(useasdb, colinfo.colname, False, False), ", ")
            Next
         Else
            insert_txt = export_options.insert_colname
         End If
         outline = "Insert into " & sqltname
         If export_options.insert_inc_cols Then
            outline = outline & " (" & insert_txt & ")"
         End If
         outline &= " values("

         'break line up into insert_maxlen pieces
         If export_options.insert_maxlen > 0 Then pos = InStrRev(outline, ",", export_options.insert_maxlen) Else pos = 0
         ' The text is cut after the last comma at or before insert_maxlen. For example, a
         ' 60-character prefix with a limit of 40 is cut at its last comma within the first 40
         ' characters, and the rest continues. Cutting stops when the rest is shorter than the
         ' limit or has no comma. A limit of 0 gives one piece.
         Do While Len(outline) >= export_options.insert_maxlen And pos <> 0
            sql_insert_pieces.Add(Left(outline, pos))
            outline = Mid(outline, pos + 1)
            pos = InStrRev(outline, ",", export_options.insert_maxlen)
         Loop
         sql_insert_pieces.Add(outline)
      End If

      firstrow = xlrow + 1
      data_row_count = 0
      If smode = "W" Then sqlline = "" 'Default string for SQL Window

      dync = 9
      If dbug Then
         span = Now.TimeOfDay
         span = span.Subtract(step_time)
         time_init = span.TotalSeconds
         step_time = Now.TimeOfDay
      End If

      If querycols_count > 0 Then
         ReDim colvals(querycols_count)
      End If

      ' The buttons are enabled and tagged with the query key. qmto_exit2 clears them again unless
      ' keep_abort_button_active is set.
      If ca IsNot Nothing Then
         ca.Enabled = True
         If q IsNot Nothing Then
            ca.Tag = q.GetKey()
         End If
      End If
      If abortbutton IsNot Nothing Then
         abortbutton.Enabled = True
         If q IsNot Nothing Then
            abortbutton.Tag = q.GetKey()
         End If
      End If

      'Fetch the first row
      the_drow = Nothing
      deleted_all_rows = False
      ' An empty grid still enters the loop, so the output file and its header row are created.
      If showinggrid Then
         the_rows = ModGrid.GetSortedVisibleDataRows(xg)
         If the_rows.Count = 0 Then
            deleted_all_rows = True 'Grid with no rows but we can still export the header row
         End If
         fetchone = 0
      Else
         ' The first row is fetched before the loop so that split file and sheet names can be
         ' built from its values when the first output is opened.
         fetchone = q.FetchOne(colvals, opt.maxcol(db), Nothing, Not export_options.user_defined_dates, False, showblobs, maxcol_none, False, do_right_trim, lobfiles_dir, export_options.lob_filetype, blob_prefix, opt.ebcdic.value, False)
         If fetchone <> 0 Then deleted_all_rows = True
      End If
      dync = 10
      If dbug Then
         span = Now.TimeOfDay
         span = span.Subtract(step_time)
         time_fetch = span.TotalSeconds
      End If

      multifileseq = 1

      Dim newmultiname, spreadsheetname As String
      Dim currcolcnt As Integer
      Dim fmt_start_time As TimeSpan
      Dim ok_to_overwrite_dest_file As Boolean
      Dim tempfile As String
      Dim cellobj As Object
      Dim opx As Short
      Dim daformat As String
      Dim xlcol As Integer
      Dim ll As Integer
      Dim lcn As String

      'Loop through all rows returned by the query
      Do While outrow < maxrows Or maxrows = 0
         data_row_count += 1
         pos = 1
         rows_since_status += 1
         If dbug Then
            step_time = Now.TimeOfDay
         End If

         If showinggrid Then
            If Not total_row_found Then
               If the_rows IsNot Nothing Then
                  ' Grid rows are taken by the 1-based pass number. Once a total row has been
                  ' found, the_drow is no longer refreshed.
                  If data_row_count > the_rows.Count Then
                     the_drow = Nothing
                  Else
                     the_drow = CType(the_rows(data_row_count), Xceed.Grid.DataRow)
                  End If
               End If
            End If
         End If

         Dim recall_export_filename As Boolean = False
         Dim too_many_rows As Boolean = False

         If export_options.write_to_mult_files Then
            clock_start = Now.TimeOfDay
            new_multi_file = False

            ' When the current file has reached max_rows_per_file, the sequence moves on. For
            ' example, with a limit of 1000, the 1001st row finds multrows = 1000, so multifileseq
            ' becomes 2 and the name built from the *m* marker changes.
            too_many_rows = export_options.max_rows_per_file > 0 And multrows >= export_options.max_rows_per_file

            If too_many_rows Then
               multifileseq += 1
            End If
            ' The name is rebuilt from the current row's values. A change of file or sheet name
            ' marks the output to be reopened.
            If filespec_multi.Contains("*") Or excel_export And tabname_multi.Contains("*") Then
               newmultiname = export_get_filename(filespec_multi, multobjnames, colvals, the_drow, xg, querycols_count, multifileseq)
               If newmultiname <> filespec Then
                  new_multi_file = True
                  filespec = newmultiname
                  recall_export_filename = True
               End If

               If excel_export Then
                  spreadsheetname = export_get_filename(tabname_multi, multobjns_tabs, colvals, the_drow, xg, querycols_count, multifileseq)
                  If spreadsheetname <> tabname Then
                     tabname = spreadsheetname
                     recall_export_filename = True
                  End If
               End If
               'A new file or sheet restarts the file sequence
               If recall_export_filename And Not too_many_rows Then
                  multifileseq = 1
               End If
            End If

            span = Now.TimeOfDay
            span = span.Subtract(clock_start)
            time_openclose += span.TotalSeconds
         End If

         ' Before the next output opens, the previous one is finished. Its history is logged, its
         ' name and row count are recorded, and any buffered Excel rows are flushed. The sheet is
         ' then formatted, or the text trailer is written and the file closed.
         If recall_export_filename And data_row_count > 1 Then
            'Finish off the previous file
            clock_start = Now.TimeOfDay
            If dbug Then
               mod_trace(dbg_function_name, "Finished exporting to " & export_options.FullName() & " rows=" & CStr(multrows), "", "", "", "", "", "", "")
            End If
            ModHistory.LogExportHistory(export_options, ModHistory.JobHistory, db, multrows, dbdescn)
            export_options.filenames.Add(New twovals(export_options.FullName(), multrows.ToString))
            If excel_export And xlsheets_written Then
               If showinggrid Then
                  currcolcnt = xg.Columns.DisplayableColumnCount
               Else
                  currcolcnt = querycols_count
               End If
               If export_options.xl_fastmode Then
                  If Not (datarowcount < 0) Then
                     xlws.Range(xlws.Cells(firstrow, firstcol), xlws.Cells(firstrow + datarowcount, firstcol + querycols_count - 1)).Value = datarray
                     get_data_set_excel_cells(xlws, datarray, datarowcount + 1, querycols_count, firstrow, firstcol, lobfile)
                     datarowcount = -1
                  End If
               End If

               export_write_endstuff_excel(export_options, xlws, dlgWorkSheet, xl_native_export, xlrow, firstcol, outrow)

               'Format & Save & Close the Excel file
               If format_excel Or xl_native_export Then
                  fmt_start_time = Now.TimeOfDay
                  export_format_excel_data(export_options, xlws, dlgWorkSheet, xl_native_export, xlrow, firstcol, outrow, currcolcnt, querycols_count, coltypes, firstrowwritten, newrow, colformats, total_row_found, resized_cols, stop_xl_native_exports)
                  span = Now.TimeOfDay
                  span = span.Subtract(fmt_start_time)
                  time_format_cells += span.TotalSeconds
                  ' The workbook is saved and closed only when the file name changed. A new sheet
                  ' name alone keeps the same workbook open.
                  If new_multi_file Then
                     export_save_close_excel(export_options.excelEngine, dlgWorkBook, dlgWorkSheet, dlgWorkSheet2, xw, xa, xlws, xl_native_export, False)
                  End If
                  If has_status Then
                     s.Text = get_data_file_result
                  End If
               End If
            Else
               export_write_endstuff(export_options, outfile, outrow, xmldatanode, smode)
               write_endstuff_done = True
               If outfile IsNot Nothing Then outfile.Close()
            End If
         End If

         If recall_export_filename Or data_row_count = 1 Then
            clock_start = Now.TimeOfDay
            ' Without append or newfile, reopening a name already written would overwrite it. This
            ' happens when the split column values come back in an order where one repeats after
            ' another, so the export stops with an error instead.
            If Not append_to_file And Not export_options.newfile Then
               tempfile = export_options.FullName(filespec, tabname)
               For Each twoval As twovals In export_options.filenames
                  If twoval.s1 = tempfile Then
                     get_data_file_result = "Error: AQT has already exported to " & tempfile & ". Export terminated. " & vbCrLf _
                        & "This can happen if your query is not returning data in the order of the split column"
                     procok = False
                     errorinoutput = True
                     GoTo get_data_file_exit
                  End If
               Next
            End If

            ' Overwrite permission is passed to the open routines only when none of append,
            ' overwrite or newfile is set.
            ok_to_overwrite_dest_file = Not append_to_file And Not export_options.overwrite And Not export_options.newfile
            If fmtfile Then
               outfile = export_open_file(export_options, filespec, append_to_file, file_opened, errmsg, ok_to_overwrite_dest_file)
               If Not file_opened Then
                  get_data_file_result = "Cannot open file " & filespec & vbCrLf & errmsg
                  procok = False
                  GoTo get_data_file_exit
               End If
            End If

            If excel_export Then
               export_options.filename_actual = filespec
               export_open_file_excel(export_options, filespec, tabname, append_to_file, xl_native_export, xlrow, firstcol, export_options.excelEngine, dlgWorkBook, dlgWorkSheet, dlgWorkSheet2, xw, xa, xlws, format_excel, newrow, file_opened, errmsg, protect_sheet_password, Not new_multi_file, ok_to_overwrite_dest_file, s)
               If Not file_opened Then
                  get_data_file_result = "Cannot open Excel file " & export_options.FullName(filespec, tabname) & vbCrLf & errmsg
                  procok = False
                  If xl_native_export Then
                     stop_xl_native_exports = True
                  End If
                  GoTo get_data_file_exit
               End If
               xlsheets_written = True
               xlfirsttime = False
            End If

            ' Each opened output restarts the per-file row count and adds one to numfiles.
            multrows = 0
            export_options.numfiles += 1

            If s IsNot Nothing Then
               s.Text = "Exporting to " & export_options.FullName()
               DoEvents()
            End If

            ' The header row is written to every new file or sheet. firstrowwritten marks the
            ' Excel row after the header for the later formatting step.
            If excel_export Then
               export_write_header_Excel(export_options, xlws, dlgWorkBook, dlgWorkSheet, xl_native_export, xlrow, firstcol, smode, outrow, querycols_count, cols_dispnames, colformats, append_to_file)
               firstrowwritten = xlrow
            Else
               export_write_header(export_options, outfile, ebtablename, ebtabschema, tablename, smode, outrow, querycols_count, cols_dispnames, fmtfile, ecol, delimited_format, xmldatanode, query_caption, colpos)
            End If

            span = Now.TimeOfDay
            span = span.Subtract(clock_start)
            time_openclose += span.TotalSeconds
            firstrow = xlrow + 1
         End If

         ' When no data row is left, the header is already written. A grid pass jumps to
         ' qmto_retry so the status, abort and total-row checks still run; a query pass leaves the
         ' loop.
         If deleted_all_rows And Not total_row_found Then
            If showinggrid Then
               GoTo qmto_retry
            End If
            Exit Do
         End If

         xlrow += 1 'Increment output row number
         addlpieces = 0
         dync = 11
         multrows += 1
         outrow += 1
         outline = ""

         Select Case export_options.delim
            Case "H"
               outfile.WriteLine(rowstart)
            Case "M"
               outfile.WriteLine(nprefix)
            Case " "
               outline = New String(" "c, maxcolsize)
            Case "J"
               ' multrows resets per file, so each file's first JSON object opens with "{" and
               ' later ones with ",{", which keeps the array elements separated.
               If multrows = 1 Then
                  outline = "   {"
               Else
                  outline = "  ,{"
               End If
               outfile.WriteLine(outline)
            Case "I"
               ' All insert pieces but the last are written as their own lines, and the last one
               ' starts the row's outline.
               For pos = 1 To sql_insert_pieces.Count - 1
                  outfile.WriteLine(sql_insert_pieces(pos))
               Next
               'Now write the last piece of the insert statement
               outline = CStr(sql_insert_pieces(sql_insert_pieces.Count))
         End Select

         dync = 12
         For fieldsdone = 1 To querycols_count
            colinfo = CType(querycols(fieldsdone), aqtdbinterface.aqtcolinfo)

            If showinggrid Then
               ' Grid columns are read in displayable order and stop at the displayable count.
               ' Hidden columns are skipped, and once a total row has been found its cells are
               ' read instead.
               If Not (fieldsdone - 1 < xg.Columns.DisplayableColumnCount) Then
                  Exit For
               End If

               If Not xg.Columns.GetColumnAtDisplayableIndex(fieldsdone - 1).Visible Then
                  Continue For
               End If

               If the_total_data_row Is Nothing Then
                  cellobj = the_drow.Cells(xg.Columns.GetColumnAtDisplayableIndex(fieldsdone - 1).Index).Value
               Else
                  cellobj = the_total_data_row.Cells(xg.Columns.GetColumnAtDisplayableIndex(fieldsdone - 1).Index).Value
               End If
               If cellobj Is Nothing Then
                  cellval = CStr(cellobj)
               Else
                  cellval = CStr(cellobj)
                  ' Grid date values use the user's date format for text output, and yyyy-MM-dd
                  ' for Excel.
                  If coltypes(fieldsdone) = "D" Then
                     If IsDate(cellobj) Then
                        If Not excel_export Then
                           cellval = CDate(cellobj).ToString(datefmt)
                        Else
                           cellval = CDate(cellobj).ToString("yyyy-MM-dd")
                        End If
                     End If
                  End If
               End If

               'If blob created from cell then copy it to the lob directory
               If isaqtfile(cellval) And export_options.show_blobs_as_files Then
                  tmpstr = Mid(cellval, 10)
                  lobfullname = lobfiles_dir & "\" & file_fname(tmpstr) & "." & export_options.lob_filetype
                  ModFile.CopyFile(tmpstr, lobfullname, False)
                  cellval = "<aqtfile>" & lobfullname
                  If Not export_options.lob_use_qualified_filenames Then
                     cellval = file_fname(tmpstr) & "." & export_options.lob_filetype
                  End If
               End If
            Else
               cellval = colvals(fieldsdone)
               ' Query numbers are switched to the comma decimal form when the culture uses it.
               If do_fr_numbers And cellval IsNot Nothing Then
                  If coltypes(fieldsdone) = "N" Then
                     If InStr(cellval, ".") > 0 Then
                        cellval = Replace(cellval, ".", ",")
                     End If
                  End If
               End If
            End If

            null_as_space = False
            If cellval Is Nothing Then
               ' With export_nulls_as_space, a null character column becomes one space.
               ' null_as_space keeps the insert branch from right-trimming it away.
               If export_options.export_nulls_as_space And coltypes(fieldsdone) = "C" Then
                  cellval = " "
                  null_as_space = True
               Else
                  cellval = export_options.outnull
                  ' An empty HTML cell gets &nbsp;. A non-empty null text in JSON becomes the
                  ' literal null.
                  If export_options.delim = "H" And cellval = "" Then cellval = "&nbsp;"
                  If export_options.delim = "J" And cellval <> "" Then cellval = "null"
               End If
               If export_options.delim = "J" And cellval.Trim = "" Then
                  cellval = CStr(modJson.replace_JSON_chars(cellval, "C"))
               End If
            Else
               coltype = colinfo.coltype
               ' The collected characters are replaced by spaces, and only in character and binary
               ' columns.
               If (coltypes(fieldsdone) = "C" Or coltypes(fieldsdone) = "B") And delchars.Count > 0 Then
                  For Each delchar As String In delchars
                     If InStr(cellval, delchar) > 0 Then
                        cellval = Replace(cellval, delchar, " ")
                     End If
                  Next
               End If
               Select Case export_options.delim
                  Case "H"
                     ' HTML links to blob files and http values, and escapes any other text,
                     ' adding Unicode escaping when opt.do_unicode is on.
                     If isaqtfile(cellval) Then
                        lobfile = Mid(cellval, 10)
                        cellval = "<A HREF=""" & lobfile & """>" & file_fname(lobfile) & "</A>"
                     Else
                        If IsHttp(cellval) Then
                           cellval = "<A HREF=""" & cellval & """>" & cellval & "</A>"
                        Else
                           cellval = replace_html_chars(cellval)
                           If opt.do_unicode.value Then
                              cellval = modunicode.format_html_unicode(cellval)
                           End If
                        End If
                     End If
                  Case "J"
                     cellval = CStr(modJson.replace_JSON_chars(cellval, coltypes(fieldsdone)))
                  Case "M"
                     ' In XML, blob file values are read and base64-encoded unless blobs are shown
                     ' as files, and inline binary values are base64-encoded. Text is escaped,
                     ' with escaping for the dataset layout when xmldatanode is 2.
                     If isaqtfile(cellval) Then
                        cellval = Mid(cellval, 10)
                        If Not export_options.show_blobs_as_files And coltypes(fieldsdone) = "B" Then
                           tmpstr = ModFile.read_file(cellval, 0, False, True, False, True, True, "")
                           cellval = Base64Encode(tmpstr)
                        End If
                     Else
                        If coltypes(fieldsdone) = "B" Then
                           cellval = Base64Encode(cellval)
                        Else
                           cellval = replace_xml_chars(cellval, xmldatanode = 2)
                           If opt.do_unicode.value Then
                              cellval = modunicode.format_html_unicode(cellval)
                           End If
                        End If
                     End If
                  Case "I"
                     'If the column has been declared as an aqtfilename
                     If isaqtfile(cellval) Then
                        'Replace the column value with a ? marker to bind the file to that column
                        addlpieces = CShort(addlpieces + 1)
                        cellval = parm_text(addlpieces, cellval, "", "")
                        outfile.WriteLine(cellval)
                        cellval = "?"
                     Else
                        If do_right_trim And Not null_as_space Then
                           cellval = RTrim(cellval)
                        End If
                        ' Other values become literals in useasdb's dialect. For coltype 11 with
                        ' insert_todate on an aqt_type "O" target, format_date_todate is used when
                        ' colprec is 19, otherwise format_date_totimestamp.
                        cellval = format_literal(useasdb, cellval, coltype, 0, False, True, False, "", False)
                        If useasdb IsNot Nothing Then
                           If coltype = 11 And export_options.insert_todate And useasdb.aqt_type = "O" Then
                              If colinfo.colprec = 19 Then
                                 cellval = ODBCCode.format_date_todate(useasdb, cellval, False)
                              Else
                                 cellval = ODBCCode.format_date_totimestamp(useasdb, cellval, False, False)
                              End If
                           End If
                        End If
                        ' Numeric literals always use "." whatever the culture.
                        If coltypes(fieldsdone) = "N" Then cellval = Replace(cellval, ",", ".")
                     End If
                  ' Fixed-width and Excel values are handled in the output step below.
                  Case " "
                  Case "X"
                  Case Else
                     isstring = True
                     ' Query values in character and other non-numeric, non-binary columns are cut
                     ' to opt.maxcol and optionally wrapped in the string delimiter. Numbers pass
                     ' unchanged. Binary, and every grid value, leaves isstring True and goes
                     ' through the type checks that follow.
                     If Not showinggrid Then
                        If coltypes(fieldsdone) <> "B" And coltypes(fieldsdone) <> "N" Then
                           cellval = Left(cellval, opt.maxcol(db))
                           If stringdelim Then
                              cellval = export_options.stringdelimval & cellval & export_options.stringdelimval
                           End If
                           isstring = False
                        Else
                           If coltypes(fieldsdone) = "N" Then
                              isstring = False
                           End If
                        End If
                     End If
                     If isstring Then
                        If coltypes(fieldsdone) = "C" Then
                           cellval = Left(cellval, opt.maxcol(db))
                           If stringdelim Then
                              cellval = export_options.stringdelimval & cellval & export_options.stringdelimval
                           End If
                        Else
                           If coltypes(fieldsdone) = "N" Then
                              cellval = cellval
                           Else 'binary
                              If q IsNot Nothing Then
                                 opx = q.Options.optbin
                              Else
                                 opx = 0
                              End If
                              cellval = format_value(db, cellval, coltype, Len(cellval), False, opx, stringdelim, opt.maxcol(db), do_right_trim, export_options.stringdelimval)
                           End If
                        End If
                     End If
                     ' With blobs shown as files, the marker is dropped, and the name is given
                     ' relative to lob_subdir unless qualified names are requested.
                     If isaqtfile(cellval) And export_options.show_blobs_as_files Then
                        cellval = Mid(cellval, 10)
                        If Not export_options.lob_use_qualified_filenames Then
                           cellval = lob_subdir & "\" & file_fname(cellval)
                        End If
                     End If
               End Select
            End If

            Select Case export_options.delim
               Case "H"
                  ' HTML rows alternate between the oddrows and evenrows classes, by the total
                  ' output row count.
                  If outrow Mod 2 = 1 Then
                     outline = "<td class=oddrows>" & RTrim(cellval) & "</td>"
                  Else
                     outline = "<td class=evenrows>" & RTrim(cellval) & "</td>"
                  End If
                  outfile.WriteLine(outline)
               Case "J"
                  ' JSON writes name:value pairs with a comma after every column but the last.
                  outline = "      " & cols_dispnames(fieldsdone) & ":" & cellval & IIf(fieldsdone < querycols_count, ",", "")
                  outfile.WriteLine(outline)
               Case "M"
                  Select Case xmldatanode
                     Case 1
                        ' In attribute mode a null column gets no attribute, and a value already
                        ' starting with "<" is written without quotes.
                        If cellval IsNot Nothing Then
                           lcn = Replace(CStr(cols_dispnames(fieldsdone)), " ", "_")
                           If Left(cellval, 1) = "<" Then
                              outline = lcn & "=" & cellval
                           Else
                              outline = lcn & "=""" & cellval & """"
                           End If
                           outfile.WriteLine(outline)
                        End If
                     Case 2
                        If cellval Is Nothing Then
                           outline = "<null/>"
                        Else
                           outline = "<value>" & cellval & "</value>"
                        End If
                        outfile.WriteLine(outline)
                  End Select
               Case "I"
                  'Chop INSERT text up into insert_maxlen chunks
                  If export_options.insert_maxlen > 0 And Len(outline & RTrim(cellval)) >= export_options.insert_maxlen Then
                     outfile.WriteLine(outline)
                     outline = ""
                  End If
                  If fieldsdone > 1 Then outline &= ", "
                  outline &= RTrim(cellval)
               Case "X"
                  If do_right_trim Then
                     cellval = RTrim(cellval)
                  End If

                  ' Interop fast mode fills the row buffer instead of single cells. Its row index
                  ' moves on at the first column, and numbers go back to "." for Excel.
                  If export_options.xl_fastmode And Not xl_native_export Then
                     If fieldsdone = 1 Then
                        datarowcount = CShort(datarowcount + 1)
                     End If
                     If do_fr_numbers And coltypes(fieldsdone) = "N" Then
                        cellval = Replace(cellval, ",", ".")
                     End If
                     datarray(datarowcount, fieldsdone - 1) = cellval
                  Else
                     ' http values and blob files become hyperlinks. A blob link shows the plain
                     ' file name and points to the path formatted by format_html_filename.
                     If IsHttp(cellval) Then
                        If xl_native_export Then
                           hype = dlgWorkSheet.HyperLinks.Add(dlgWorkSheet.Range(xlrow, firstcol + fieldsdone - 1))
                           hype.Type = ExcelHyperLinkType.Url
                           hype.Address = cellval
                        Else
                           xlws.Hyperlinks.Add(xlws.Cells(xlrow, firstcol + fieldsdone - 1), cellval)
                        End If
                     Else
                        If isaqtfile(cellval) Then
                           lobfile = Mid(cellval, 10)
                           cellval = format_html_filename(lobfile)
                           lobfile = file_fname(lobfile)
                           If xl_native_export Then
                              hype = dlgWorkSheet.HyperLinks.Add(dlgWorkSheet.Range(xlrow, firstcol + fieldsdone - 1))
                              hype.Type = ExcelHyperLinkType.File
                              hype.Address = cellval
                              hype.TextToDisplay = lobfile
                           Else
                              xlws.Hyperlinks.Add(xlws.Cells(xlrow, firstcol + fieldsdone - 1), cellval, "", "", lobfile)
                           End If
                        Else
                           If coltypes(fieldsdone) = "N" Then cellval = Replace(cellval, ",", ".")
                           If cellval Is Nothing Then cellval = ""
                           daformat = colformats(fieldsdone)

                           ' A date format applies only to values that parse as dates; others are
                           ' stored as text. A parsed value of 10 or more characters keeps only
                           ' that many format characters. For example, a 10-character value with a
                           ' 23-character timestamp format uses the first 10.
                           If daformat.ToLower.Contains("yyyy") Then
                              If Not IsDate(cellval) Then
                                 daformat = "@"
                              Else
                                 ll = Len(cellval)
                                 If Not (ll < 10) Then
                                    daformat = Left(colformats(fieldsdone), ll)
                                 End If
                              End If
                           End If

                           ' With xl_format_numbers_as_numeric, numeric text in a text column is
                           ' written as General so Excel stores it as a number.
                           If export_options.xl_format_numbers_as_numeric And daformat = "@" Then
                              If IsNumeric(cellval) Then daformat = "General"
                           End If

                           xlcol = firstcol + fieldsdone - 1
                           If xl_native_export Then
                              If daformat = "@" Then
                                 dlgWorkSheet.Range(xlrow, xlcol).Text = cellval
                              Else
                                 dlgWorkSheet.Range(xlrow, xlcol).NumberFormat = daformat
                                 If daformat.ToLower.Contains("yyyy") Then
                                    ' Native date cells are given the value parsed by CDate and
                                    ' turned back into a string.
                                    dlgWorkSheet.Range(xlrow, xlcol).Value = CStr(CDate(cellval))
                                 Else
                                    dlgWorkSheet.Range(xlrow, xlcol).Value = cellval
                                 End If
                              End If
                           Else
                              xlws.Cells(xlrow, xlcol) = cellval
                              xlws.Cells(xlrow, xlcol).NumberFormat = daformat
                           End If
                        End If
                     End If
                  End If
               Case " "
                  ' Mid assignment overwrites text at the column's start position and never
                  ' lengthens the line, so each row stays maxcolsize characters long.
                  Mid(outline, colpos(fieldsdone)) = cellval
               Case Else
                  If fieldsdone > 1 Then
                     outline &= ecol
                  End If
                  outline &= cellval
            End Select
         Next

         dync = 13
         If dbug Then
            span = Now.TimeOfDay
            span = span.Subtract(step_time)
            time_format_row += span.TotalSeconds
            step_time = Now.TimeOfDay
         End If

         Select Case export_options.delim
            Case "H"
               outfile.WriteLine(rowend)
            Case "J"
               outline = "   }"
               outfile.WriteLine(outline)
            Case "M"
               outfile.WriteLine(nsuffix)
            Case "I"
               outline = outline & ")" & sdelim
               outfile.WriteLine(outline)
            Case "X"
               ' Native sheets autofit their columns once, on the 1000th row. resized_cols is then
               ' passed on to the formatting step.
               If dlgWorkSheet IsNot Nothing And data_row_count >= 1000 And Not resized_cols Then
                  For col As Integer = 1 To dlgWorkSheet.Columns.Length
                     dlgWorkSheet.AutofitColumn(col)
                  Next
                  resized_cols = True
               End If
               ' A full buffer of 10 rows is written to the sheet in one range assignment. For
               ' example, with firstrow 2, rows 2 to 11 are written and the next block starts at
               ' 12.
               If export_options.xl_fastmode And datarowcount = fastmode_rows Then
                  datarowcount = -1
                  dync = 131
                  If xl_native_export Then
                  Else
                     xlws.Range(xlws.Cells(firstrow, firstcol), xlws.Cells(firstrow + fastmode_rows, firstcol + querycols_count - 1)).Value = datarray
                     dync = 132
                     get_data_set_excel_cells(xlws, datarray, fastmode_rows, querycols_count, firstrow, firstcol, lobfile)
                     dync = 133
                     firstrow = firstrow + fastmode_rows + 1
                  End If
               End If
            Case Else
               ' In SQL-window mode, delimited rows are collected in sqlline instead of a file.
               If smode = "W" Then
                  sqlline = sqlline & outline & vbCrLf
               Else
                  outfile.WriteLine(outline)
               End If
         End Select

         dync = 14
         If dbug Then
            span = Now.TimeOfDay
            span = span.Subtract(step_time)
            time_write += span.TotalSeconds
         End If

' Grid passes that have no data row left jump here, skipping the row output.
qmto_retry:
         If dbug Then
            step_time = Now.TimeOfDay
         End If

         ' Yielding every 10 rows keeps the UI responsive and lets the abort flag be set during
         ' the export.
         If data_row_count Mod 10 = 0 Then
            Application.DoEvents()
         End If

         If data_row_count = 1 And has_status Then
            s.Text = fetch_msg
         End If

         'Periodically display rows being processed and rows/sec
         If rows_since_status Mod 100 = 0 And has_status Then
            span = Now.TimeOfDay
            span = span.Subtract(start_time)
            secs = span.TotalSeconds
            If secs = 0 Then secs = 1

            tmpstr = CStr(Int(data_row_count / secs)) & " rows/sec"
            s.Text = fetch_msg & ". " & CStr(data_row_count) & " rows processed so far (" & CStr(Int(secs)) & " secs, " & tmpstr & "). Limit=" & IIf(maxrows = 0, "none", maxrows)
            rows_since_status = 0
         End If

         If dbug Then
            span = Now.TimeOfDay
            span = span.Subtract(step_time)
            time_doevents += span.TotalSeconds
            step_time = Now.TimeOfDay
         End If
         ' abort is shared with the caller's UI and is reset in qmto_exit2.
         If abort Then
            Exit Do
         End If
         If Not showinggrid Then
            fetchone = q.FetchOne(colvals, opt.maxcol(db), Nothing, Not export_options.user_defined_dates, False, showblobs, maxcol_none, False, do_right_trim, lobfiles_dir, export_options.lob_filetype, blob_prefix, opt.ebcdic.value, False)
            If fetchone <> 0 Then
               deleted_all_rows = True
            End If
         Else
            If total_row_found Then Exit Do 'Do not proceed to next row if a total row has been written
            ' After the last grid row, HTML and Excel exports fetch the grid's total row. One more
            ' pass writes it from the_total_data_row, and the check at the top of this block then
            ' ends the loop. For example, with 3 rows, pass 3 finds the total, pass 4 writes it
            ' and then exits.
            If Not (data_row_count < the_rows.Count) Then
               deleted_all_rows = True
            End If
            If data_row_count > the_rows.Count Then Exit Do
            If deleted_all_rows And (export_options.delim = "H" Or excel_export) Then
               the_total_data_row = ModGrid.grid_get_total_row(xg)
               If the_total_data_row IsNot Nothing Then
                  total_row_found = True
               End If
            End If
         End If

         dync = 15
         If dbug Then
            span = Now.TimeOfDay
            span = span.Subtract(step_time)
            time_fetch += span.TotalSeconds
         End If

         If deleted_all_rows And Not total_row_found Then
            Exit Do
         End If
      Loop

      If dbug Then
         mod_trace(dbg_function_name, "Finished exporting " & CStr(data_row_count) & " rows in " & CStr(export_options.numfiles) & " files", "", "", "", "", "", "", "")
      End If

      If Not showinggrid Then
         ' A fetch status other than 0 or 100 ends in qmto_exit2 with the driver's error. This
         ' path skips the trailer, the history log and the Excel formatting.
         If fetchone <> 0 And Not (fetchone = 100) Then
            procok = False
            get_data_file_result = "Export failed with error during Fetch" & vbCrLf & q.GetError()
            GoTo qmto_exit2
         End If
      End If
      If q IsNot Nothing Then
         If q.IsAborted() Then
            get_data_file_result = "Query aborted after writing " & CStr(outrow) & " rows of data to file " & filespec
            If has_status Then
               s.Text = get_data_file_result
            End If
            GoTo get_data_file_exit
         End If
      End If
      dync = 16
      step_time = Now.TimeOfDay
      If Not showinggrid And Len(get_data_file_result) > 0 Then
         procok = False
      End If

      ' Any partly filled fast-mode buffer (datarowcount + 1 rows) is written after the loop.
      If excel_export And export_options.xl_fastmode Then
         If Not (datarowcount < 0) Then
            dync = 162
            xlws.Range(xlws.Cells(firstrow, firstcol), xlws.Cells(firstrow + datarowcount, firstcol + querycols_count - 1)).Value = datarray
            get_data_set_excel_cells(xlws, datarray, datarowcount + 1, querycols_count, firstrow, firstcol, lobfile)
         End If
      End If

      span = Now.TimeOfDay
      span = span.Subtract(start_time)
      time_elapsed = span.TotalSeconds
      ' The success message gives rows per second. For example, 1200 rows in 4 seconds gives 300.
      ' A zero elapsed time is raised to 0.1 first, and exports of all tables in a schema report
      ' elapsed seconds instead.
      If get_data_file_result = "" Then
         If abort Then
            get_data_file_result = "Export aborted after writing " & format_word("row", outrow, False) & " to " & _
               IIf(smode = "W", "SQL Window", filespec)
            procok = False
         Else
            get_data_file_result = format_word("row", outrow, False) & " written to " & IIf(smode = "W", "SQL Window", export_options.FullNameMsg())
         End If
         If time_elapsed = 0 Then time_elapsed = 0.1F 'Avoid divide by zero
         If export_options.export_all_tables_in_schema Then
            get_data_file_result = get_data_file_result & " (" & format_elapsed(time_elapsed) & " sec)"
         Else
            get_data_file_result = get_data_file_result & " (" & CStr(Int(outrow / time_elapsed)) & " rows/sec)"
         End If
      End If

      If has_status Then
         s.Text = get_data_file_result
      End If
      get_data_file = get_data_file_result
      dync = 17
      flag1 = True
      ' A failed query export goes through qmto_init_error2, which takes Err.Description when no
      ' message was set.
      If Not showinggrid And Not procok Then GoTo qmto_init_error2
      GoTo get_data_file_exit

qmto_init_error:
      ' xlretries counts entries into this handler. After more than 3, the function exits at once
      ' without any cleanup.
      xlretries = CShort(xlretries + 1)
      If xlretries > 3 Then
         Exit Function
      End If

      If Err.Number = 1004 Then
         If InStr(get_data_file_result, "object-defined") > 0 Then
            tmpstr = "This error can happen if your Start Cell is invalid (eg. very high) OR if you have an invalid worksheet name"
         End If
         get_data_file_result = tmpstr
      End If
      If Err.Number = 9 And db Is Nothing Then
         get_data_file_result = "No database connection"
         errmsg = get_data_file_result
      Else
         If Err.Number = 76 Then
            get_data_file_result = Err.Description
         Else
            If Err.Number = 57 Then
               get_data_file_result = "File is still open"
            Else
               get_data_file_result = Err.Description
            End If
         End If
      End If
      ' Each mapped error is prefixed with the full target name, and native Excel exports are
      ' flagged so later ones stop.
      get_data_file_result = "Error exporting data to file " & export_options.FullName() & " " & get_data_file_result
      flag1 = False
      procok = False
      If xl_native_export Then
         stop_xl_native_exports = True
      End If

' Shared cleanup for success and most failures. A failure message is shown to the user before
' totals and history are recorded.
get_data_file_exit:
      If Not procok And get_data_file_result <> "" Then
         err_msg(get_data_file_result, MsgBoxStyle.Exclamation)
      End If

      ' outnumrows restarts on the first export of a command and accumulates over later ones.
      If outseq = 1 Then
         export_options.outnumrows = outrow
      Else
         export_options.outnumrows += outrow
      End If
      export_options.numrows_exported = outrow

      If dbug Then
         mod_trace(dbg_function_name, "Finished exporting to " & export_options.FullName() & " rows=" & CStr(multrows), "", "", "", "", "", "", "")
      End If
      If export_options.write_history Then
         ModHistory.LogExportHistory(export_options, ModHistory.JobHistory, db, multrows, dbdescn)
      End If
      ' The duplicate-file error skips adding the name, so the list holds only outputs that were
      ' actually completed.
      If Not errorinoutput Then
         export_options.filenames.Add(New twovals(export_options.FullName(), multrows.ToString))
      End If

      If excel_export And xlsheets_written Then
         If showinggrid Then
            currcolcnt = xg.Columns.DisplayableColumnCount
         Else
            currcolcnt = querycols_count
         End If

         ' Excel output gets its closing rows first. Formatting and saving then run when
         ' format_excel is set and the export succeeded, was aborted, or is native.
         export_write_endstuff_excel(export_options, xlws, dlgWorkSheet, xl_native_export, xlrow, firstcol, outrow)

         If format_excel And (procok Or abort Or xl_native_export) Then
            If has_status Then
               s.Text = "Formatting Excel data..."
               DoEvents()
            End If
            fmt_start_time = Now.TimeOfDay
            export_format_excel_data(export_options, xlws, dlgWorkSheet, xl_native_export, xlrow, firstcol, outrow, currcolcnt, querycols_count, coltypes, firstrowwritten, newrow, colformats, total_row_found, resized_cols, stop_xl_native_exports)
            span = Now.TimeOfDay
            span = span.Subtract(fmt_start_time)
            time_format_cells += span.TotalSeconds

            If has_status Then
               s.Text = "Saving Excel file..."
               DoEvents()
            End If
            If use_sqlout Then
               If Not export_options.xl_only_save_at_end Then
                  SaveExcelFile(dlgWorkBook)
               End If
            Else
               export_save_close_excel(export_options.excelEngine, dlgWorkBook, dlgWorkSheet, dlgWorkSheet2, xw, xa, xlws, xl_native_export, True)
            End If
            If has_status Then
               s.Text = get_data_file_result
            End If
         End If
      Else
         export_write_endstuff(export_options, outfile, outrow, xmldatanode, smode)
         write_endstuff_done = True
         If outfile IsNot Nothing Then outfile.Close()
      End If
      ' With DoNotCreateIfEmpty, a text file that received no rows and was not appended to is
      ' deleted. Excel files are kept.
      If outrow = 0 And export_options.DoNotCreateIfEmpty And Not excel_export And Not export_options.append Then
         ModFile.DeleteFile(export_options.FullName())
         export_options.NoExportFile = True
         If dbug Then mod_trace(dbg_function_name, "No rows written - export file deleted", "", "", "", "", "", "", "")
      End If

      dync = 19
      ' Blobs fetched without a chosen directory were placed in a sequenced temporary directory.
      ' It is purged, and the sequence is rolled back so the next export reuses it.
      If setq_dirlobs And lobfiles_dir = "" Then
         purgedir(lobfiledir, lobfileseq)
         lobfileseq = CShort(lobfileseq - 1) 'cancel out increment and reuse this directory for next blob export
      End If

      'Store results for calling form
      If colvals.Length > 0 Then
         ReDim last_query_results(colvals.Length - 1)
         Array.Copy(colvals, last_query_results, colvals.Length)
      End If

      If dbug Then
         span = Now.TimeOfDay
         span = span.Subtract(start_time)
         time_elapsed = span.TotalSeconds
         span = Now.TimeOfDay
         span = span.Subtract(step_time)
         time_term = span.TotalSeconds
         mod_trace(dbg_function_name, "Timing info: Rows=" & CStr(export_options.outnumrows) & " Elapsed=" & CStr(time_elapsed) & " Init=" & CStr(time_init) & " Fetch=" & CStr(time_fetch) & " Format export row=" & CStr(time_format_row) & " Format excel cells=" & CStr(time_format_cells) & " Write to file=" & CStr(time_write) & " DoEvents=" & CStr(time_doevents) & " Term=" & CStr(time_term) & " OpenClose=" & CStr(time_openclose), "", "", "", "", "", "", "")
      End If

' Reached by every path except the early returns. From here errors are ignored so that resetting
' the culture, buttons and file always completes.
qmto_exit2:
      Cursor.Current = Cursors.Default
      dync = 20
      If culture_set Then
         CultureReset() 'Reset to default culture info settings
      End If
      dync = 21
      On Error Resume Next 'Prevent stray errors (such as error if button has disappeared)
      If Not batchmode And ca IsNot Nothing And Not keep_abort_button_active Then
         ca.Enabled = False
         ca.Tag = ""
      End If
      If abortbutton IsNot Nothing And Not keep_abort_button_active Then
         abortbutton.Enabled = False
         abortbutton.Tag = ""
      End If
      abort = False
      If outfile IsNot Nothing Then
         outfile.Close()
      End If
      ' A DL export uploads the local copy using the export's profile, or the default profile when
      ' none is set. It then deletes the local copy and appends the upload outcome to the returned
      ' message.
      If export_options.Is_DL_Export Then
         If export_options.DLinfo IsNot Nothing Then
            Dim prof As String = ""
            prof = export_options.DL_profile
            If prof = "" Then prof = opt.DLProfileName.value
            ModDocLoc.DLSaveFileToRepository(filespec, export_options.DL_mode, prof, export_options.DLinfo.DLFileName, export_options.DL_desc, export_options.DL_keywords, export_options.DL_properties, errmsg, Nothing, Nothing)
            Dim msg As String
            If errmsg <> "" Then
               msg = "Upload to repository failed " & errmsg
            Else
               msg = "File uploaded to repository " & export_options.DLinfo.DLFileName
            End If
            get_data_file_result = get_data_file_result & vbCrLf & msg
            mod_trace(dbg_function_name, msg, "", "", "", "", "", "", "")
            If batchmode Then
               Modbatch.batch_message(msg, "")
            End If
            ModFile.DeleteFile(filespec)
         End If
      End If

      span = Now.TimeOfDay
      span = span.Subtract(start_time)
      time_elapsed = span.TotalSeconds
      ' On failure, the message is also left in the module-level export_result.
      If Not procok Then
         export_result = get_data_file_result
      End If
      get_data_file = get_data_file_result
      DoEvents()
      Exit Function

' Sets the failure flag and a fallback message, then joins the shared cleanup.
qmto_init_error2:
      If Len(get_data_file_result) = 0 Then
         get_data_file_result = Err.Description
      End If
      procok = False
      GoTo get_data_file_exit
      Resume Next
   End Function

End Module
