' Exports query and table data to files. A filename template such as rpt_<region>_<n>.txt is first
' rewritten by export_parse_multfile_spec into numbered placeholders plus a token list, and
' export_get_filename later fills those placeholders from a data row, a grid row or a file
' sequence number. Export_multiple_Tables runs one export per entry of a table list built by
' ExportGetTablesToProcess, tracking the module-level abort flag and updating a status row for
' each table. export_fixedformat_ctl_file computes fixed-width column positions and can write a
' layout file. ExportToGrid writes query results through a grid, creating a temporary one when
' none is supplied.
Imports Xceed.Grid
Imports System.IO
Imports Syncfusion.XlsIO

Partial Module ModExport


    ' Parse a filename sequence e.g qtrpt<n>.txt containing <n> replaced by sequence number
    ' s = file name with tokens between < and > symbols
    ' colnames = name of table/query columns
    Private Function export_parse_multfile_spec(ByRef s As String, colnames As Collection, ByRef has_fileno As Boolean) As Collection
        ' The Catch below swallows errors, so on failure the caller gets whatever tokens were
        ' collected so far and a partly rewritten s.
        has_fileno = False
        export_parse_multfile_spec = New Collection
        Try
            Dim p As Integer = 1
            Dim p1 As Integer = 1
            Dim col As String
            Dim spos As Short
            Dim sw_seqno As String

            ' Each found <...> is replaced by *...*, so the next InStr finds the following token.
            ' The loop ends when no "<" remains or a "<" has no closing ">". Example:
            ' "rpt_<region>_<n>.txt" with region as column 3 returns {"3","n"} and leaves s as
            ' "rpt_*1*_*n*.txt".
            Do Until p = 0 Or p1 = 0
                p = InStr(s, "<", CompareMethod.Binary)
                If p > 0 Then
                    p1 = InStr(p, s, ">", CompareMethod.Binary)
                    If p1 > 0 Then
                        col = Mid(s, p + 1, p1 - p - 1)
                        ' n and m are file sequence tokens; their placeholders are *n* and *m*
                        ' rather than a position.
                        If col = "n" Or col = "m" Then
                            sw_seqno = col
                            has_fileno = True
                        Else
                            If Not (IsNumeric(col)) Then
                                ' Convert name to column number
                                For spos = 1 To colnames.Count
                                    If colnames(spos).colname.ToLower = col.ToLower Then
                                        col = spos.ToString
                                        Exit For
                                    End If
                                Next
                            End If
                            ' Names that match no column become "0", which export_get_filename
                            ' treats as out of range, so the placeholder becomes "unknown".
                            If Not (IsNumeric(col)) Then col = "0"
                            ' The placeholder number is this token's 1-based position in the
                            ' returned collection, not the column number; export_get_filename
                            ' recomputes the same position as spos.
                            sw_seqno = (export_parse_multfile_spec.Count + 1)
                        End If
                        export_parse_multfile_spec.Add(col)
                        ' Replace <..> with *pos* where pos identifies the column number
                        s = Left(s, p - 1) & "*" & sw_seqno & "*" & Mid(s, p1 + 1)
                    End If
                End If
            Loop
        Catch ex As Exception
        End Try
    End Function

    Function export_get_filename(base_filename As String, parsed_spec As Collection,
                                 sqldata() As String, dr As DataRow, xg As GridControl, numcols As Integer,
                                 fileseqno As Integer) As String
        ' The template must already be rewritten by export_parse_multfile_spec, and parsed_spec
        ' must be the collection it returned, in the same order.
        export_get_filename = base_filename

        Dim tokval As String
        Dim token As String
        Dim s_spos As String
        Dim spos As Short

        Try
            spos = 0
            ' spos counts tokens in collection order, so "*" & spos & "*" matches the placeholder
            ' written during parsing.
            For Each s In parsed_spec
                token = s
                tokval = "unknown"
                s_spos = tokval
                spos += 1
                If IsNumeric(token) Then
                    Dim col As Integer = Val(token)
                    If col > 0 And col <= numcols Then
                        ' Without a grid row, the column number indexes sqldata directly. With a
                        ' row, column col maps to displayable grid index col-1. Hidden columns and
                        ' out-of-range numbers keep "unknown".
                        If dr Is Nothing Then
                            tokval = sqldata(col)
                        Else
                            If col > 0 And col <= xg.Columns.DisplayableColumnCount Then
                                'Exclude hidden columns
                                If xg.Columns.GetColumnAtDisplayableIndex(col - 1).Visible Then
                                    Dim value = dr.Cells(xg.Columns.GetColumnAtDisplayableIndex(col - 1).Index).Value
                                    tokval = value
                                End If
                            End If
                        End If
                    End If
                    ' Null values give "null" and empty ones "blank", so a column never leaves an
                    ' empty segment in the name.
                    If tokval Is Nothing Then tokval = "null"
                    If tokval = "" Then tokval = "blank"
                    tokval = tokval.Trim
                    s_spos = spos.ToString
                ElseIf token = "n" Then
                    ' For example, fileseqno 7 gives "0007".
                    tokval = Format(fileseqno, "0000")
                    s_spos = "n"
                ElseIf token = "m" Then
                    ' The first file gets no suffix and later files get the previous number, e.g.
                    ' fileseqno 3 gives "_0002".
                    If fileseqno > 1 Then
                        tokval = "_" & Format(fileseqno - 1, "0000")
                    Else
                        tokval = ""
                    End If
                    s_spos = "m"
                End If
                ' Tokens that are neither numeric nor n or m keep s_spos "unknown", so no
                ' placeholder matches and the name is unchanged.
                export_get_filename = Replace(export_get_filename, "*" & s_spos & "*", tokval)
            Next
        Catch ex As Exception
        End Try

    End Function

    'Ensure file is unique
    Private Function export_get_new_filename(filename As String) As String
        ' The name is returned unchanged if no file of that name exists, or if all 1000 numbered
        ' candidates already exist.
        export_get_new_filename = filename
        Dim n As Integer
        Dim newname As String
        If fileexists(filename, True) Then
            For n = 1 To 1000
                ' Candidates are tried in order from _0001 upward, and the first free name is
                ' returned.
                newname = export_filename_addseq(filename, n)
                If Not fileexists(newname, True) Then Return newname
            Next
        End If
    End Function

    ' Add sequence number to filename e.g. xxx.txt -> xxx_0001.txt
    Private Function export_filename_addseq(filename As String, seq As Integer) As String
        Dim nam, ext As String
        nam = file_name(filename)
        ext = file_ext(filename)
        ' Joins the parts from file_name and file_ext with an underscore, a four-digit sequence
        ' and a dot; seq 12 gives "_0012".
        export_filename_addseq = nam & "_" & Format(seq, "0000") & "." & ext
    End Function

    Private Function export_fixedformat_ctl_file(ByRef export_options As export_options_type, fname As String, write_to_file As Boolean,
                                                 db As AQTDatabase, colnames As Collection, numcols As Integer, querycols As Collection,
                                                 ByRef fixedpos() As Integer, ByRef maxlen As Integer, ByRef errmsg As String) As Boolean
        ' fixedpos(1) must be set by the caller, and fixedpos needs room for index numcols+1. Each
        ' column's start is read from fixedpos(colnum), and the next start is written to
        ' fixedpos(colnum+1).
        errmsg = ""
        export_fixedformat_ctl_file = False
        Dim colnum, l As Integer
        Dim s As String
        Dim fnum As Integer
        Dim qcol As aqtdbinterface.aqtcolinfo
        Dim colwidth As Integer
        Dim col_type_name As String
        Try
            If write_to_file Then
                fnum = FreeFile()
                FileOpen(fnum, fname, OpenMode.Output)
                ' The header and each detail line are 80-character templates with fields at
                ' positions 1, 35, 50, 60 and 70.
                s = New String(" "c, 80)
                Mid(s, 1) = "COLUMN" : Mid(s, 35) = "TYPE" : Mid(s, 50) = "START" : Mid(s, 60) = "LENGTH" : Mid(s, 70) = "END"
                PrintLine(fnum, s)
            End If
            ' Loop thru query columns and calculate approx column widths
            For colnum = 1 To numcols
                qcol = DirectCast(querycols(colnum), aqtdbinterface.aqtcolinfo)
                col_type_name = col_type2(qcol.coltype)
                ' Widths are computed only for the space delimiter. For other delimiters the loop
                ' changes nothing and the function still returns True.
                If export_options.delim = " " Then  ' Fixed format only
                    colwidth = qcol.colprec
                    If col_type_name = "N" Then
                        colwidth = colwidth + 2   ' Increase width of numeric columns needed to show negative symbol, decimal sign
                    End If
                    ' Width is the larger of precision (plus 2 for numerics) and the null text
                    ' length. It is then capped by maxcol, widened to the header length if headers
                    ' are exported, and capped at 10000. Because the header check comes after the
                    ' maxcol cap, a long header can exceed maxcol.
                    l = maxl(colwidth, Len(export_options.outnull))
                    l = minL(l, opt.maxcol(db)) ' Allow trunc
                    If export_options.inc_colheaders Then
                        l = maxl(l, Len(colnames(colnum)))
                    End If
                    If l > 10000 Then l = 10000
                    ' Example: numeric precision 8 gives width 10; starting at 1 with
                    ' include_blank, the next column starts at 12.
                    fixedpos(colnum + 1) = fixedpos(colnum) + l + IIf(export_options.include_blank, 1, 0)
                    ' After the loop, maxlen holds the last column's end position, not counting
                    ' the blank separator; in the example it is 10.
                    maxlen = fixedpos(colnum) + l - 1
                    If write_to_file Then
                        s = New String(" "c, 80)
                        Mid(s, 1) = Left(colnames(colnum), 34)
                        Mid(s, 35) = Left(format_col_type(col_type(db.db_group, qcol.coltype, False), qcol.colprec, qcol.colscale), 14)
                        Mid(s, 50) = fixedpos(colnum)
                        Mid(s, 60) = l
                        ' END excludes the separator, so the example column is listed as START 1,
                        ' LENGTH 10, END 10.
                        Mid(s, 70) = fixedpos(colnum + 1) - 1 - IIf(export_options.include_blank, 1, 0)
                        PrintLine(fnum, Trim(s))
                    End If
                End If
            Next
            export_fixedformat_ctl_file = True
        Catch ex As Exception
            errmsg = ex.Message
        End Try
        ' The close is in its own Try so a close error does not replace the result or errmsg; fnum
        ' stays 0 when no file was opened.
        Try
            If fnum <> 0 And write_to_file Then FileClose(fnum)
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Export multilple tables to file with same settings
    ''' Assumes export_options captured
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="export_options"></param>
    ''' <param name="tablelist"></param>
    ''' <param name="statmsg"></param>
    ''' <param name="procok"></param>
    ''' <param name="comabort"></param>
    ''' <param name="abortbutton"></param>
    ''' <returns></returns>
    Friend Function Export_multiple_Tables(db As AQTDatabase, export_options As export_options_type, tablelist As Collection,
        statmsg As ToolStripStatusLabel, ByRef procok As Boolean, comabort As Button, abortbutton As ToolStripButton) As String
        Dim sqlrc As Integer
        Dim s As String = ""
        Dim tottime As Single
        Const ML As String = "Export_multiple_Tables"
        Export_multiple_Tables = ""
        procok = False
        Dim full_tabname, owner, tabname, sql As String
        Try
            Dim rc As Integer
            owner = ""
            tabname = ""
            If dbug Then mod_trace(ML, "Starts.....", "", "", "", "", "", "", "")
            Dim num_completed_export_tables, num_aborted_export_tables, num_export_tables_with_errors As Integer
            num_completed_export_tables = 0 : num_aborted_export_tables = 0 : num_export_tables_with_errors = 0
            Dim tabentry As Export_Table_Type
            Dim dr As DataRow
            ' Resetting the module-level abort flag keeps an earlier abort from stopping this run.
            ' It is checked after each table.
            abort = False
            ' An empty list skips straight to the cleanup block, which still resets the controls
            ' and returns "No tables to export".
            If IsCollectionEmpty(tablelist) Then
                s = "No tables to export"
                procok = False
                GoTo Export_multiple_Tables_end
            End If
            If dbug Then mod_trace(ML, "Number of tables to export=" & tablelist.Count, "", "", "", "", "", "", "")
            Dim starttime As Date = Now
            If Not (comabort Is Nothing) Then comabort.Enabled = True
            If Not (abortbutton Is Nothing) Then abortbutton.Enabled = True
            Cursor.Current = Cursors.WaitCursor
            For Each tabentry In tablelist
                full_tabname = tabentry.tabname
                dr = tabentry.dr
                ' The counter rises before the export runs, so it includes a table that fails or
                ' is aborted.
                num_completed_export_tables += 1
                Call split_tabname(db, full_tabname, owner, tabname, False, "", "") ' Split owner & tabname
                ' Get export definition 
                rc = get_colinfo(db, "", owner, tabname, "", "", "", statmsg, Nothing, False, True, False, "", Nothing, False, "T", True, "", False)
                ' Create query
                If rc > 0 Then
                    sql = tabinfo(rc).sql
                Else
                    sql = "Select * from " & full_tabname
                End If
                export_options.query_sql = sql
                ' When the table came from a grid row, cell 2 shows the status, cell 0 is cleared
                ' after the run, and cell 3 receives the exported row count.
                If Not (dr Is Nothing) Then
                    With dr
                        .Cells(2).Value = "Running export....."
                        .Cells(2).BackColor = Color.LightGreen
                        .Cells(2).ResetForeColor()
                        .BringIntoView()
                    End With
                End If

                Dim qr As New AQTQueryReq
                Call do_sql_new(db, sql, ML, opt.maxrows(db), opt.maxcol(db), Nothing, "F", procok, s, sqlrc, False, statmsg, comabort,
                      Nothing, False, False, True, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, True, False, True,
                      False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, Nothing, Nothing, "", export_options, True)
                If abort Then
                    owner = "aborted" : num_aborted_export_tables += 1
                Else
                    owner = "completed"
                End If
                If batchmode Then batch_message(s, "")
                If Not (dr Is Nothing) Then
                    With dr
                        .Cells(2).Value = s
                        .Cells(0).Value = False
                        .Cells(3).Value = export_options.numrows_exported
                        ' Colours: red-orange for failure, orange for a successful export during
                        ' an abort, and the default otherwise.
                        If Not procok Then
                            .Cells(2).BackColor = Color.OrangeRed
                        Else
                            If Module1.abort Then
                                .Cells(2).BackColor = Color.Orange
                            Else
                                .Cells(2).ResetBackColor()
                            End If
                        End If
                    End With
                End If
                If Not procok Then
                    num_export_tables_with_errors = num_export_tables_with_errors + 1
                    ' With stop_on_error, the first failing table ends the loop; an abort always
                    ' ends it after the current table.
                    If export_options.stop_on_error Then Exit For
                End If
                If abort Then Exit For
            Next
            Dim s0, s1 As String
            If num_export_tables_with_errors > 0 Then
                s0 = ". " & format_word("export", num_export_tables_with_errors, False).ToLower & " had errors"
            Else
                s0 = ""
            End If
            If num_aborted_export_tables > 0 Then
                s1 = ". " & format_word("export", num_aborted_export_tables, False).ToLower & " aborted"
            Else
                s1 = ""
            End If
            s = "Completed after processing " & format_word("table", num_completed_export_tables, False).ToLower
            ' procok is set True here only when no table had errors or aborts. Otherwise it keeps
            ' the value left by the last export.
            If s0 <> "" Or s1 <> "" Then
                s = s & s1 & s0
            Else
                s = s & ". All tables exported successfully"
                procok = True
            End If
            tottime = Now.Subtract(starttime).TotalSeconds
            s = s & " (" & format_elapsed(tottime) & " sec)"
            If dbug Then mod_trace(ML, s, "", "", "", "", "", "", "")
        Catch ex As Exception
            procok = False
            s = ex.Message
            Call err_msg_simple(ML, ex, "")
        End Try

' Reached both normally and through the GoTo for an empty list, so cleanup always runs.
Export_multiple_Tables_end:
        Try
            If statmsg IsNot Nothing Then
                statmsg.Text = "Saving Excel file..."
                DoEvents()
            End If
            If Not (comabort Is Nothing) Then comabort.Enabled = False
            If Not (abortbutton Is Nothing) Then abortbutton.Enabled = False
            Cursor.Current = Cursors.Default
            ' For Excel output, the engine held in export_options is saved and closed once, after
            ' all tables are done.
            If export_options.delim = "X" Then
                export_save_close_excel(export_options.excelEngine, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True, True)
            End If
            If batchmode Then batch_message(s, "")
            If statmsg IsNot Nothing Then statmsg.Text = s
        Catch ex As Exception
        End Try
        Export_multiple_Tables = s
    End Function

    Friend Function ExportGetTablesToProcess(db As AQTDatabase, export_options As export_options_type) As Collection
        Const ML As String = "ExportGetTablesToProcess"
        Try
            ExportGetTablesToProcess = New Collection
            Dim s, s1 As String
            Dim AllTables As Collection
            ' An include list takes precedence. The filter and exclude list apply only when every
            ' table of the schema is listed.
            If export_options.include_tables IsNot Nothing Then
                For Each tabnam As String In export_options.include_tables
                    If dbug Then mod_trace(ML, "Number of tables in include list=" & export_options.include_tables.Count, "", "", "", "", "", "", "")
                    ' Unqualified include names get the export schema added only when the database
                    ' uses owners and a schema is set.
                    If db.dbms_owner <> "" And export_options.schema <> "" Then
                        ' Convert to fully qualified name if not already
                        If Not (IsTabnameQualified(db, tabnam)) Then tabnam = get_tabname(db, export_options.schema, tabnam, False, "", False, False, "")
                    End If
                    ExportGetTablesToProcess.Add(New Export_Table_Type(tabnam, "", Nothing))
                Next
            Else
                AllTables = GetTableCollection2(db, export_options.schema, False, False)
                If dbug Then
                    s1 = "Number of tables found for schema " & export_options.schema & " is " & AllTables.Count
                    mod_trace(ML, s1, "", "", "", "", "", "", "")
                    If export_options.exclude_tables IsNot Nothing Then mod_trace(ML, "Number of tables in exclude list=" & export_options.exclude_tables.Count, "", "", "", "", "", "", "")
                End If
                For Each s In AllTables
                    If matches_filter(export_options.filter, s) Then
                        If Not (collection_contains_value(export_options.exclude_tables, s, True)) Then
                            s = get_tabname(db, export_options.schema, s, False, "", False, False, "")
                            ExportGetTablesToProcess.Add(New Export_Table_Type(s, "", Nothing))
                        End If
                    End If
                Next
            End If
            If dbug Then mod_trace(ML, "Number of tables to export=" & ExportGetTablesToProcess.Count, "", "", "", "", "", "", "")
        Catch ex As Exception
            Call err_msg_simple(ML, ex, "")
            ' On error the caller receives Nothing rather than an empty collection.
            ExportGetTablesToProcess = Nothing
        End Try
    End Function

    ' Query the underlying sqlds table and create a new grid
    Private Function ExportToGrid(db As AQTDatabase, inxg As GridControl, q As aqtdbinterface.aqtquery,
        ts As ToolStripStatusLabel, ca As Button, export_options As export_options_type, qr As AQTQueryReq, qinfo As query_info,
        ByRef num_rows_written As Integer, ByRef procok As Boolean, keep_abort_button_active As Boolean, max_export_rows As Integer) As String
        Dim numcols As Integer
        Dim xg_new As GridControl = Nothing
        Try
            ' Set title row
            Dim xg_created = LCase(Now.ToString("HH:mm tt"))
            If db Is Nothing Then procok = False : Return "No database connection"
            Dim stylesheet As String
            ' Without a supplied grid, a temporary one is filled by get_data_xg, which also sets
            ' procok and the returned message. A supplied grid is exported with the procok passed
            ' in.
            If inxg Is Nothing Then
                ' Running grid in background
                xg_new = New GridControl
                grid_setup_xg(xg_new, True, True, "simple")
                ' Fill in (based on grid export_options)
                ExportToGrid = get_data_xg(db, q, xg_new, max_export_rows, numcols, ts, ca, False, procok, False, 1, False, Nothing, Nothing, Nothing, qr, qinfo)
                If qr IsNot Nothing Then
                    If qr.qc.GridCaption IsNot Nothing Then GridSetCaption(xg_new, db, qr.qc.GridCaption, True)
                End If
            Else
                xg_new = inxg
            End If
            ' Only a successful fill, or a caller-set procok, leads to writing the file.
            If procok Then
                ' Set up title for grid
                Dim task_caption As String = ""
                get_query_caption(db, qinfo, 0, task_caption, "")
                task_caption = Left(task_caption, opt.taskbar_cap_width.value)
                stylesheet = opt.stylesheet_name(db)
                Dim grid_dbname As String = ""
                If db IsNot Nothing Then
                    grid_dbname = db.name
                Else
                    grid_dbname = ""
                End If
                ' With newfile, an existing target is replaced by the first free numbered name
                ' before writing.
                If export_options.newfile Then export_options.filename_actual = export_get_new_filename(export_options.filename_actual)
                ExportToGrid = grid_export_to_file(grid_dbname, xg_new, max_export_rows, export_options.filename_actual, "", stylesheet, ts, ca,
                            False, qinfo, xg_created, num_rows_written, procok, task_caption, "", "", keep_abort_button_active, "0.00", True, Nothing)
            End If
        Catch ex As Exception
            procok = False
            ExportToGrid = ex.Message
        Finally
            ' Only a grid created here is disposed; a caller's grid is left alone.
            If inxg Is Nothing AndAlso xg_new IsNot Nothing Then xg_new.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Get name to save export layout file
    ''' </summary>
    ''' <param name="grdfilename"></param>
    ''' <returns></returns>
    Friend Function GetExportLayoutName(grdfilename As String) As String
        ' Appends "_layout.txt" to whatever file_name returns for the grid file name.
        GetExportLayoutName = file_name(grdfilename) & "_layout.txt"
    End Function

End Module
