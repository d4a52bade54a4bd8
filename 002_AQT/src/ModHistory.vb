''' <summary>
''' Records the history of SQL statements, exports and batch jobs as single text lines and reads
''' export and job history files back into Xceed grids. Export_History and Job_History each write a
''' line with To_String and WriteHistory, and rebuild themselves with FromHistory, which reads the
''' fields in the same order. LogExportHistory builds an export record from the export options,
''' counts it against the running job and appends it to the export history file. The history_read
''' functions read a file line by line, skip comment and blank lines, parse each line, filter by
''' batch file, SQL file or run key, and fill one grid row per match with the parsed record kept in
''' the row Tag. SQL_History lines use Chr(3) between fields, while export and job lines use
''' semicolons.
''' </summary>
Module ModHistory
#Region "Types"

#Region "SQL History"
    ''' <summary>
    ''' Module-wide holder for the current SQL history record; it is declared here but never
    ''' assigned or read in this module.
    ''' </summary>
    Public SQLHistory As SQL_History
    Public Class SQL_History
        ''' <summary>
        ''' Init sets it to the time of day as six digits, so a call at 14:05:09 gives "140509".
        ''' </summary>
        Public key As String ' used to identify this sql sent to server
        Public sqltext As String
        Public time As Date
        Public result As String
        Public elapsed As String
        Public savedas As String
        Public query As String ' the query name - the OUTER one if an inner one executes - this is queryname of form expanded
        Public querytime As String ' the start time for the query execute - used to orgainse sql in log history - used in form
        Public dbs As String
        Public expl As String
        Public runfrom As String
        Public have_written_record As Boolean = False ' had the record been written to the history file ?
        ''' <summary>
        ''' Resets the record for a new statement; with no database it exits at once and leaves
        ''' every field as it was.
        ''' </summary>
        Public Sub Init(ByRef db As AQTDatabase, ByRef sqlline As String, Optional ByRef queryname As String = "", Optional ByRef querytime As String = "")
            If db Is Nothing Then
                Exit Sub
            End If

            ' Surrounding spaces are trimmed before storing, so To_String sees an empty string for
            ' all-blank SQL and writes nothing.
            sqltext = Trim(sqlline)

            time = Now ' not good except to sort results !
            result = ""
            elapsed = ""
            savedas = ""
            expl = ""
            dbs = db.name
            query = queryname
            Me.querytime = querytime
            key = TimeOfDay.ToString("HHmmss") ' fine for uniqueness 
            have_written_record = False
        End Sub
        ''' <summary>
        ''' Builds one history line of eleven Chr(3)-separated fields: time, elapsed, result,
        ''' savedas, SQL, database, query, expl, querytime, key and runfrom.
        ''' </summary>
        Public Function To_String(maxlength As Integer) As String
            Dim s = ""
            ' No SQL means no record, so callers get an empty string rather than a line of empty
            ' fields.
            If Len(sqltext) = 0 Then
                Return s
            End If

            s = time.ToString("yyyy-MM-dd HH:mm:ss") & Chr(3) &
                elapsed
            Dim res As String
            ' Line breaks become Chr(1) for CR and Chr(2) for LF so the record stays on one line;
            ' "a" CR LF "b" becomes "a" Chr(1) Chr(2) "b".
            res = Replace(result, Chr(13), Chr(1))
            res = Replace(res, Chr(10), Chr(2))
            ' Only the first 1000 characters of the result are kept.
            s &= Chr(3) & Left(res, 1000)
            s &= Chr(3) & savedas

            ' This overwrites the stored sqltext with the cleaned text, so calling To_String
            ' changes the record as well as formatting it.
            sqltext = clean_text_start(sqltext)
            ' The SQL is cut to maxlength before its line breaks are replaced, so the limit counts
            ' the original CR and LF characters.
            res = Left(sqltext, maxlength)
            res = Replace(res, Chr(13), Chr(1))
            res = Replace(res, Chr(10), Chr(2))

            s &= Chr(3) & res & Chr(3) & dbs & Chr(3) & query & Chr(3) & expl & Chr(3) & querytime & Chr(3) & key & Chr(3) & runfrom
            Return s
        End Function
    End Class
#End Region
    ''' <summary>
    ''' Module-wide holder for a stored procedure history record; no code in this module fills it.
    ''' </summary>
    Public ProcHistory As proc_history_type
    Public Class proc_history_type
        Public pcreator As String
        Public pname As String
        Public dbs As String
        Public time As Date
        Public elapsed As String
        Public Parms As String
        Public result As String
        Public pname_id As String
        Public pname_id2 As String
        Public SectionName As String
        Public Overload As String
    End Class

    ''' <summary>
    ''' Module-wide job record; no code in this module sets it, while LogExportHistory takes the job
    ''' as a parameter instead.
    ''' </summary>
    Public JobHistory As Job_History

#Region "Export History"
    Class Export_History
        ''' <summary>
        ''' Defaults to the moment the object is created; FromHistory overwrites it with the stored
        ''' text.
        ''' </summary>
        Public dt As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Public batchfilename As String = ""
        Public filename As String = ""
        Public sheet As String = ""
        Public numrows As Integer = 0
        Public delim As String = ""
        Public stringdelim As String = ""
        Public dbname As String = ""
        Public sql As String = ""
        Public jobrunkey As String = ""
        Public desc As String = ""   ' user desc
        Public append As Boolean
        ''' <summary>
        ''' Empty for exports not run from a batch file; otherwise the base name of that file, which
        ''' history_read_export shows and collects.
        ''' </summary>
        Friend ReadOnly Property jobname As String
            Get
                If batchfilename = "" Then
                    Return ""
                End If

                Return file_basename(batchfilename)
            End Get
        End Property

        ''' <summary>
        ''' Writes twelve semicolon-separated fields in the order FromHistory reads them back: dt,
        ''' filename, sheet, numrows, dbname, delim, stringdelim, sql, batchfilename, jobrunkey,
        ''' desc and append.
        ''' </summary>
        Friend Function To_String() As String
            Dim sd As String
            ' A semicolon string delimiter would add an extra field when the line is split, so it
            ' is written as the word semi.
            If stringdelim = ";" Then
                sd = "semi"
            Else
                sd = stringdelim
            End If

            ' The SQL is cut to 1000 characters, then its semicolons and double quotes are swapped
            ' for <semi> and <dquote> so that neither the field split nor the enquoting sees them.
            Dim sss = clean_text(sql, 1000)
            sss = Replace(sss, ";", "<semi>")
            sss = Replace(sss, Chr(34), "<dquote>")


            Dim s As String = dt & ";" &
                filename & ";" &
                sheet & ";" &
                numrows & ";" &
                dbname & ";" &
                delim & ";" &
                sd & ";" &
                enquoteD(sss) & ";" &
                enquoteD(batchfilename) & ";" &
                jobrunkey & ";" &
                enquoteD(Replace(desc, ";", "")) & ";" &
                set_yn(append)

            Return s
        End Function
        ''' <summary>
        ''' Fields are taken by position from 1; a short line leaves the later fields at their
        ''' defaults, and fields after the twelfth are ignored.
        ''' </summary>
        Friend Sub FromHistory(histline As String)
            Try
                Dim x As Collection
                Dim i As Integer
                x = splitup_line_coll(histline, ";")
                For Each item As String In x
                    i += 1
                    Select Case i
                        Case 1
                            dt = item
                        Case 2
                            filename = item
                        Case 3
                            sheet = item
                        Case 4
                            ' A non-numeric row count leaves numrows at its current value, which
                            ' is 0 on a new object.
                            If IsNumeric(item) Then
                                numrows = CInt(item)
                            End If
                        Case 5
                            dbname = item
                        Case 6
                            delim = item
                        Case 7
                            stringdelim = item
                        Case 8
                            ' Reverses To_String: the quotes come off first, then <semi> and
                            ' <dquote> become ";" and a double quote again.
                            item = dequote(item)
                            If item <> "" Then
                                item = Replace(item, "<semi>", ";")
                                item = Replace(item, "<dquote>", Chr(34))
                            End If
                            sql = item
                        Case 9
                            batchfilename = dequote(item)
                        Case 10
                            jobrunkey = item
                        Case 11
                            desc = dequote(item)
                        Case 12
                            append = is_yes(item)
                    End Select
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Write errors are swallowed and only reported when dbug is set.
        ''' </summary>
        Friend Sub WriteHistory(filename As String)
            Try
                save_file(filename, To_String(), True, True)
            Catch ex As Exception
                If dbug Then
                    err_msg_debug("Exp>Write", ex.Message, filename)
                End If
            End Try
        End Sub
        ''' <summary>
        ''' Empty when there is no file name; otherwise the lower-cased extension, so the test below
        ''' ignores case.
        ''' </summary>
        Friend ReadOnly Property FileExt As String
            Get
                If filename = "" Then
                    Return ""
                End If

                Return file_ext(filename).ToLower
            End Get
        End Property
        ''' <summary>
        ''' True for any extension beginning "xls" after lower-casing, so the older and newer Excel
        ''' extensions both match.
        ''' </summary>
        Friend ReadOnly Property IsExcelFile As Boolean
            Get
                Return FileExt.StartsWith("xls")
            End Get
        End Property
    End Class
#End Region
    Class Job_History
        Public dt As String = ""
        Public jobrunkey As String = "" '2021-09-23
        Public batfile As String = ""
        Public sqlfile As String = ""
        Public logfile As String = ""
        Public elapsed As String = ""
        Public username As String = "" '2021-09
        Public machinename As String
        Public rc As Integer
        Public num_stmts As Integer
        Public num_failed As Integer
        Public num_exports As Integer
        Public job_history_file As String = ""
        Public rundesc As String = "" ' user desc

        Public ReadOnly Property jobname As String
            Get
                ' Unlike the export record, there is no empty check here; the batch file name goes
                ' straight to file_basename.
                Return file_basename(batfile)
            End Get
        End Property
        ''' <summary>
        ''' Writes thirteen semicolon-separated fields, read back by position in FromHistory; the
        ''' four free-text path and name fields are enquoted.
        ''' </summary>
        Friend Function To_String() As String
            Dim s As String = dt & ";" &
                enquoteD(batfile) & ";" &
                jobrunkey & ";" &
                enquoteD(sqlfile) & ";" &
                enquoteD(logfile) & ";" &
                elapsed & ";" &
                rc & ";" &
                username & ";" &
                enquoteD(machinename) & ";" &
                num_stmts & ";" &
                num_failed & ";" &
                num_exports & ";" &
                enquoteD(Replace(rundesc, Chr(34), ""))
            Return s
        End Function
        ''' <summary>
        ''' Reads fields by position, as the export record does; counts that are not numeric keep
        ''' their previous values, and a parse error stops silently.
        ''' </summary>
        Friend Sub FromHistory(histline As String)
            Try
                Dim x As Collection
                Dim i As Integer
                x = splitup_line_coll(histline, ";")
                For Each item As String In x
                    i += 1
                    Select Case i
                        Case 1
                            dt = item
                        Case 2
                            batfile = dequote(item)
                        Case 3
                            jobrunkey = item
                        Case 4
                            sqlfile = dequote(item)
                        Case 5
                            logfile = dequote(item)
                        Case 6
                            elapsed = item
                        Case 7
                            If IsNumeric(item) Then
                                rc = CInt(item)
                            End If
                        Case 8
                            username = item
                        Case 9
                            machinename = dequote(item)
                        Case 10
                            If IsNumeric(item) Then
                                num_stmts = CInt(item)
                            End If
                        Case 11
                            If IsNumeric(item) Then
                                num_failed = CInt(item)
                            End If
                        Case 12
                            If IsNumeric(item) Then
                                num_exports = CInt(item)
                            End If
                        Case 13
                            rundesc = dequote(item)
                    End Select
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' As with exports, failures are only reported in debug mode.
        ''' </summary>
        Friend Sub WriteHistory(filename As String)
            Try
                save_file(filename, To_String(), True, True)
            Catch ex As Exception
                If dbug Then
                    err_msg_debug("JobHist>Write", ex.Message, filename)
                End If
            End Try
        End Sub

    End Class
#End Region
#Region "Log Export History"
    ''' <summary>
    ''' Turns the options of one finished export into an Export_History line and appends it to the
    ''' export history file; any error is swallowed so logging never stops the export.
    ''' </summary>
    Friend Sub LogExportHistory(export_options As ModExport.export_options_type,
                                jh As Job_History,
                                db As AQTDatabase,
                                numrows As Integer,
                                desc As String)
        Try
            Dim eh As New Export_History
            With eh
                ' A missing database or job leaves those fields empty, so the record reads back as
                ' a stand-alone export.
                If db Is Nothing Then
                    .dbname = ""
                Else
                    .dbname = db.name
                End If
                If jh IsNot Nothing Then
                    .batchfilename = jh.batfile
                    .jobrunkey = jh.jobrunkey
                End If
                .filename = export_options.filename_actual
                .sheet = export_options.sheetname_actual
                .numrows = numrows
                .sql = replace_sql_chars(export_options.query_sql)
                .delim = export_options.delim
                ' The string delimiter is encoded first so the stored text matches what batch
                ' files use.
                .stringdelim = batch_delim_encode(export_options.stringdelimval)
                .desc = parms_replace(desc)
                .append = export_options.append
            End With
            ' The job export count goes up even when the history write below fails.
            If jh IsNot Nothing Then
                jh.num_exports += 1
            End If
            eh.WriteHistory(history_filename_export_new)
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Read Export History"
    ''' <summary>
    ''' Fills the grid with export records from fname and returns in jobnames each distinct job name
    ''' among the rows shown.
    ''' </summary>
    Friend Sub history_read_export(ByRef fname As String,
                            ByRef xg As Xceed.Grid.GridControl,
                            ByRef jobnames As Collection,
                            batfilename As String,
                            jobrunkey As String,
                            do_resize As Boolean)
        ' jobnames is replaced before anything is read, so callers get an empty collection when
        ' the file cannot be read.
        jobnames = New Collection
        Dim s As String
        Try
            Dim strs As Collection = read_file_lines(fname)
            Dim c = 0 ' first screen row
            xg.DataRows.Clear()
            For Each str As String In strs
                s = str
                ' Lines starting with an apostrophe are comments and are never parsed.
                If s.StartsWith("'") Then
                    Continue For
                End If
                If Trim(s) = "" Then
                    Continue For
                End If
                Dim eh As New Export_History
                eh.FromHistory(s)
                c += 1

                Dim select_this As Boolean
                ' With no batch file and no run key every record is shown; a run key alone matches
                ' on key; a batch file must match without regard to case and the key must also
                ' match exactly. So "Nightly.bat" with an empty key shows only Nightly.bat exports
                ' that have no run key.
                If batfilename = "" Then
                    If jobrunkey = "" Then
                        select_this = True
                    Else
                        select_this = (eh.jobrunkey = jobrunkey) ' batfilename cannot be "" if jobrunkey <> ""
                    End If
                Else
                    select_this = (eh.batchfilename.ToLower = batfilename.ToLower And eh.jobrunkey = jobrunkey)
                End If


                If select_this Then ' 2021-10-09
                    Dim dr As Xceed.Grid.DataRow = xg.DataRows.AddNew
                    dr.Cells(0).Value = eh.dt
                    BatchHighlightRecentTime(dr.Cells(0), eh.dt, False)
                    dr.Cells(1).Value = eh.jobname
                    dr.Cells(2).Value = eh.dbname
                    dr.Cells(3).Value = eh.desc
                    dr.Cells(4).Value = eh.filename
                    dr.Cells(5).Value = eh.sheet
                    dr.Cells(6).Value = eh.append
                    dr.Cells(7).Value = eh.numrows
                    ' The full record stays on the row so handlers can reach fields that are not
                    ' shown.
                    dr.Tag = eh

                    ' jobs  only 2021-01-05
                    If eh.jobname <> "" Then
                        If Not collection_contains_value(jobnames, eh.jobname) Then
                            jobnames.Add(eh.jobname)
                        End If
                    End If

                    dr.EndEdit()

                End If
            Next
            ' Clears the selection so no row appears chosen after a reload.
            xg.CurrentRow = Nothing
        Catch ex As Exception
            err_msg_simple("history_read_export_xg", ex)
        End Try

        Try
            ' Styling and sorting are skipped when the caller keeps its own layout; dt is stored
            ' as yyyy-MM-dd HH:mm:ss, so a descending sort on column 0 puts the newest export
            ' first.
            If do_resize Then
                GridApplyStyle(xg)
                GridSetColWidth(xg, 500, False)
                SetRowSelectorWidth(xg)
                xg.Columns(0).SortDirection = Xceed.Grid.SortDirection.Descending
            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region


#Region "Read Job History"
    ''' <summary>
    ''' Shows job history in the grid; the filtering is done by history_read_jobs_coll, and this
    ''' routine only chooses how each record is displayed.
    ''' </summary>
    Friend Sub history_read_jobs(ByRef fname As String,
                          ByRef xg As Xceed.Grid.GridControl,
                          batfilename As String,
                          sqlfilename As String,
                          showfullnames As Boolean) ' 2021-04
        Try
            xg.DataRows.Clear()
            Dim coll As Collection = history_read_jobs_coll(fname, batfilename, sqlfilename)
            For Each job_h As Job_History In coll
                Dim dr As Xceed.Grid.DataRow = xg.DataRows.AddNew
                dr.Cells(0).Value = job_h.dt

                BatchHighlightRecentTime(dr.Cells(0), job_h.dt, False)
                dr.Cells(1).Value = file_basename(job_h.batfile)
                ' Full names show complete paths; otherwise the batch file shows its base name and
                ' the SQL and log files show their file names.
                If showfullnames Then
                    dr.Cells(1).Value = job_h.batfile
                    dr.Cells(2).Value = job_h.sqlfile
                    dr.Cells(3).Value = job_h.logfile
                Else
                    dr.Cells(1).Value = file_basename(job_h.batfile)
                    dr.Cells(2).Value = file_fname(job_h.sqlfile)
                    dr.Cells(3).Value = file_fname(job_h.logfile)
                End If
                dr.Cells(4).Value = job_h.rundesc
                dr.Cells(5).Value = job_h.elapsed
                ' Any non-zero return code shows as Error and is highlighted.
                dr.Cells(6).Value = IIf(job_h.rc = 0, "OK", "Error")
                Grid_Set_Cell_Highlight(dr.Cells(6), job_h.rc <> 0)
                dr.Cells(7).Value = job_h.num_stmts
                dr.Cells(8).Value = job_h.num_failed
                dr.Cells(9).Value = job_h.num_exports
                dr.Tag = job_h
                dr.EndEdit()
            Next job_h
            xg.CurrentRow = Nothing
        Catch ex As Exception
            err_msg_simple("history_read_jobs", ex)
        End Try

        Try
            ' Unlike the export grid, style, widths and the newest-first sort are always applied
            ' here.
            GridApplyStyle(xg)
            GridSetColWidth(xg, 500, False)
            SetRowSelectorWidth(xg)
            xg.Columns(0).SortDirection = Xceed.Grid.SortDirection.Descending
        Catch ex As Exception
            err_msg_simple("hist_read_jobs", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the parsed jobs from fname that match the filter; on a read error it reports it and
    ''' returns the jobs collected so far.
    ''' </summary>
    Friend Function history_read_jobs_coll(ByRef fname As String,
                             batfilename As String,
                             sqlfilename As String) As Collection
        Dim coll As New Collection
        Dim s As String
        Try
            Dim strs As Collection = read_file_lines(fname)
            For Each str As String In strs
                s = str
                If s.StartsWith("'") Then
                    Continue For
                End If
                If Trim(s) = "" Then
                    Continue For
                End If
                Dim job_h As New Job_History
                job_h.FromHistory(s)
                Dim matchsql, matchbat As Boolean
                ' A batch file name takes precedence and the SQL file name is then ignored; with
                ' neither, every job matches. Both comparisons ignore case.
                If batfilename <> "" Then
                    matchbat = (batfilename.ToLower = job_h.batfile.ToLower)
                ElseIf sqlfilename <> "" Then
                    matchsql = (sqlfilename.ToLower = job_h.sqlfile.ToLower)
                Else
                    matchbat = True
                End If
                If matchsql Or matchbat Then
                    coll.Add(job_h)
                End If
            Next
        Catch ex As Exception
            err_msg_simple("history_read_jobs_coll", ex)
        End Try
        Return coll
    End Function
#End Region

End Module
