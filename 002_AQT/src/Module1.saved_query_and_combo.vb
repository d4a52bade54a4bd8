' Shows the properties of saved query results and saved charts in Xceed grids, reads the SQL
' behind saved charts and Access views, and loads combo boxes from query results. Saved results
' flow through saved_results_sql and saved charts through AQTChart.LoadLayoutFile into name/value
' grid rows. The combo loaders run do_sql_new, which hands back an open aqtquery, read it row by
' row with FetchOne, and close it at the done1 label on every path. The remaining routines build
' the version string, copy per-database options into the interface options object, and set up
' default directories and settings for a new user.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Partial Module Module1


    Public Sub disp_savedquery_info_xg(ByRef xg As Xceed.Grid.GridControl, ByRef fname As String)
        Dim nrows As Object = 0
        Dim ncols As Object = 0
        Dim tables As String = ""
        Dim db As String = ""
        Dim grid_title As String = ""
        Dim pb_title As String = ""
        Dim patts As String = ""
        Dim timex As String = ""
        Dim parms As String = ""
        Dim msg As String = ""
        Dim sqlx As String = ""

        ' Rows are resized before the grid is refilled.
        grid_resize_rows_xg(xg, Nothing)

        ' saved_results_sql fills the ByRef outputs from the saved file and returns the SQL that
        ' was run, which becomes the "Run SQL" row.
        msg = saved_results_sql(fname, False, tables, db, nrows, ncols, patts, grid_title, pb_title, timex, parms, sqlx)

        xg.DataRows.Clear()
        grid_add_row(xg, "Database", db)
        grid_add_row(xg, "Query or Table", patts)
        grid_add_row(xg, "Time", timex)
        grid_add_row(xg, "Rows", nrows)
        grid_add_row(xg, "Cols", ncols)
        ' Caption rows appear only when a caption was saved.
        If grid_title <> "" Then grid_add_row(xg, "Grid Caption", grid_title)
        If pb_title <> "" Then grid_add_row(xg, "Button Caption", pb_title)
        If parms <> "" Then
            Dim parm_coll As Collection
            ' Parameters are stored as one comma-separated string, and each one becomes its own
            ' dequoted "Queryparm" row.
            parm_coll = splitup_line_coll(parms, ",", True, True, False)
            For Each v As String In parm_coll
                v = dequote(v)
                grid_add_row(xg, "Queryparm", v)
            Next
        End If

        grid_add_row(xg, "Run SQL", msg)
        ' A separate "Query SQL" row is added only when the stored query text is non-empty and
        ' differs from the SQL that was run.
        If msg <> sqlx And sqlx <> "" Then
            grid_add_row(xg, "Query SQL", sqlx)
        End If
        resize_grid_xg(xg, 1.4)
    End Sub

    Public Sub disp_savedchart_info(ByVal xc As Xceed.Chart.ChartControl, ByVal chartname As String, ByRef xg As Xceed.Grid.GridControl, ByRef fname As String)
        Dim chart As AQTChart
        Dim nrows As Integer
        Dim ncols As Integer
        Dim db As String
        Dim tables As String
        Dim timex As String
        Dim colname As String
        ' Any failure is reported, and the grid may be left partly filled.
        Try

            ' The chart layout is loaded first so that get_data and GetNumValues work on that
            ' layout; get_data runs with get_data_from_sql cleared.
            chart = New AQTChart(xc)
            chart.LoadLayoutFile(xc, fname)
            chart.get_data_from_sql = False
            chart.get_data(xc, xg, Nothing, Nothing)
            nrows = 0
            ncols = 0
            db = ""
            tables = ""
            timex = ""
            xg.DataRows.Clear()
            colname = ""
            For Each chartseries As AQTChartSeries In chart.chart_series_active()
                ' Active series names are joined with commas, e.g. series A and B give "A,B".
                colname = colname & IIf(colname <> "", ",", "") & chartseries.ColName
            Next
            grid_add_row(xg, "Series Columns", colname)
            grid_add_row(xg, "Label Column", chart.LabelColumnName)
            grid_add_row(xg, "Database", chart.dbname)
            grid_add_row(xg, HIST_SQL, chart.sql)
            grid_add_row(xg, "Time", chart.DataTime)
            grid_add_row(xg, "#Values", chart.GetNumValues(xc))
            ' The "Show" row describes the row limit, e.g. ChartHighest with ChartNumVals 10 gives
            ' "Highest 10 values".
            If chart.ChartAll = True Then
                colname = "All rows"
            Else
                If chart.ChartHighest Then colname = "Highest " Else colname = "First "
                colname = colname & chart.ChartNumVals & " values"
            End If
            grid_add_row(xg, "Show", colname)
            For Each chartex As AQTChartEx In chart.ExcludeVals
                ' Column, operator and value are concatenated with no spaces, e.g. "Qty", ">", "5"
                ' give "Qty>5".
                grid_add_row(xg, "Exclude", chartex.ExcludeCol & chartex.ExcludeOp & chartex.ExcludeVal)
            Next
            resize_grid_xg(xg, 1.4)
        Catch e As Exception
            err_msg_simple("disp_savedchart_info", e.Message)
        End Try
    End Sub


    Public Function get_savedchart_sql(ByVal xc As Xceed.Chart.ChartControl, ByVal chartname As String, ByRef fname As String) As String
        Dim chart As AQTChart

        ' Failures are returned as message text instead of being raised, so callers always get a
        ' string and must check for the "Error retrieving chart:" prefix.
        Try
            chart = New AQTChart(xc)
            chart.LoadLayoutFile(xc, fname)
            Return chart.sql
        Catch e As Exception
            Return "Error retrieving chart: " & e.Message
        End Try
    End Function

    Public Function get_access_viewdefn(ByRef db As AQTDatabase, ByRef viewname As String) As String
        'gets underlying sql for a saved access view
        Dim dao_workspace As DAO.Workspace
        Dim dao_database As DAO.Database
        Dim dao_querydef As DAO.QueryDef
        Dim sq As String
        Dim dbname As String
        Dim pwd As String

        ' On failure the function returns an empty string and leaves the reason in the
        ' module-level errmsg.
        On Error GoTo err
        get_access_viewdefn = ""
        errmsg = ""
        ' The Access file path is the DBQ= entry of the connection info; without it, or without a
        ' view name, the function returns "" with errmsg empty.
        dbname = text_between(db.dbinfo, "DBQ=", ";")
        If dbname = "" Or viewname = "" Then
            Exit Function
        End If
        ' A uid/pwd connect string is passed only when both values are present.
        If db.uid <> "" And db.pwd <> "" Then
            pwd = ";uid=" & db.uid & ";pwd=" & db.pwd
        Else
            pwd = ""
        End If
        dao_workspace = UpgradeSupport.DAODBEngine_definst.Workspaces(0)
        ' The database is opened non-exclusive and read-only, since the query definition is only
        ' read.
        dao_database = dao_workspace.OpenDatabase(dbname, False, True, pwd)
        dao_querydef = dao_database.QueryDefs(viewname)
        sq = dao_querydef.SQL
        ' The trailing line break is stripped before the semicolon, so SQL ending in ";" plus CRLF
        ' loses both.
        sq = remove_last_char(sq, vbCrLf)
        sq = remove_last_char(sq, ";")  'causes problems
        get_access_viewdefn = sq

done1:
        ' Cleanup ignores errors so that a failed Close does not stop the other Close or re-enter
        ' the handler.
        On Error Resume Next
        If dao_database IsNot Nothing Then dao_database.Close()
        If dao_workspace IsNot Nothing Then dao_workspace.Close()
        Exit Function

err:
        If dbug Then mod_trace("Get_access_view", dbname, viewname, Err.Description)
        If Err.Number = 3265 Then 'item not found
            errmsg = "Error: View definiton could not be found for " & viewname
        Else
            errmsg = "Error in get_access_view " & Err.Description
        End If
        GoTo done1
    End Function


    ''' <summary>
    ''' Rows go into cmb when it is given, otherwise into cmb2; with allow_idparm and at least two
    ''' columns each item is a twovals pair of the chosen column and column 2.
    ''' </summary>
    Public Sub get_data_cmb(ByRef db As AQTDatabase, ByVal maxrows As Integer, ByRef cmb As ComboBox, ByRef sql As String,
                                ByRef comabort As Button, ByRef statmsg As ToolStripStatusLabel,
                                 Optional ByRef clear_combo As Boolean = True, Optional ByRef cmb2 As ComboBox = Nothing,
                                 Optional allow_idparm As Boolean = False, Optional colno As Integer = 1)
        'get data to load into a combobox or several combo boxes
        Dim resmsg, errmsg2, calling_proc As String
        Dim has_data As Boolean = False
        Dim lastmsg As String
        Dim cur As Cursor
        Dim msg As String
        Dim action As String
        Dim data(), drdata As String
        Dim aqtq As aqtdbinterface.aqtquery = Nothing
        Dim numcols As Short
        Dim cmb2val As String
        Dim res As twovals

        On Error GoTo err
        resmsg = ""
        lastmsg = ""
        drdata = ""
        ' The module-level abort flag is reset so that an earlier cancel does not stop this query.
        abort = False
        calling_proc = "get_data_cmb"
        action = "P"
        numcols = colno   'this could be changed if flds_to_select is empy

        If dbug Then mod_trace(calling_proc, AQT_MSG_HIGHLIGHT, get_dbname(db), sql)

        ' The combo is cleared before the db check, so a call with no database leaves it empty.
        If clear_combo Then
            If cmb IsNot Nothing Then
                cmb.Items.Clear()
            Else
                cmb2.Items.Clear()
            End If
        End If
        If db Is Nothing Then Exit Sub

        cur = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        msg = "Getting drop-down data for dropdown list...."
        If statmsg IsNot Nothing Then statmsg.Text = msg


        ' do_sql_new runs the query, sets has_data and resmsg, may change numcols to the real
        ' column count, and returns the open query in aqtq.
        Call do_sql_new(db, sql, calling_proc, maxrows, opt.maxcol(db), Nothing, action, has_data, resmsg, numcols, False, statmsg, comabort, aqtq, True)
        If has_data = False Then
            msg = "Error loading drop-down list: " & resmsg
            ' Jumping to done1 still closes aqtq if it was opened and restores the cursor.
            GoTo done1
        End If
        If statmsg IsNot Nothing Then statmsg.Text = msg


        ' Columns are read from index 1 up to numcols.
        ReDim data(numcols)
        ' Rows are fetched while FetchOne returns 0.
        While aqtq.FetchOne(data, opt.maxcol(db)) = 0     'fetch data one record at a time
            ' A requested column beyond the result falls back to the first one, e.g. colno 3 on a
            ' two-column result shows column 1.
            If colno > numcols Then colno = 1
            drdata = data(colno)
            ' Null values are shown using the database's null display option.
            If drdata Is Nothing Then drdata = opt.null_display(db)
            If numcols > 1 And allow_idparm = True Then
                cmb2val = data(2)
                If cmb2val Is Nothing Then cmb2val = opt.null_display(db)
                res = New twovals(drdata, cmb2val)
                If cmb IsNot Nothing Then
                    cmb.Items.Add(res)
                Else
                    cmb2.Items.Add(res)
                End If
            Else
                If cmb IsNot Nothing Then
                    cmb.Items.Add(drdata)
                Else
                    cmb2.Items.Add(drdata)
                End If
            End If
        End While
        ' The status text is cleared only after a complete load; on failure done1 shows the error
        ' message instead.
        msg = ""
done1:

        If aqtq IsNot Nothing Then
            aqtq.CloseQuery(calling_proc)
            aqtq = Nothing
            If dbug Then mod_trace_spacer()
        End If
        If statmsg IsNot Nothing Then statmsg.Text = msg
        Cursor.Current = cur

        Exit Sub
' The handler reports the error and then runs the same cleanup as the normal path.
err:    'shouldn't get here but just in case
        errmsg2 = Err.Description
        err_msg_simple(calling_proc, errmsg2)
        GoTo done1
    End Sub

    Public Sub get_data_Wincmb_unused(ByRef db As AQTDatabase, ByRef WinCmb As Xceed.Editors.WinComboBox, ByRef sql As String,
                                ByRef comabort As Button, ByRef statmsg As ToolStripStatusLabel,
                                Optional ByRef clear_combo As Boolean = True, Optional ByRef Wincmb2 As Xceed.Editors.WinComboBox = Nothing)
        'get data to load into a combobox or several combo boxes
        Dim resmsg, errmsg2, calling_proc As String
        Dim has_data As Boolean = False
        Dim lastmsg As String
        Dim cur As Cursor
        Dim msg As String
        Dim action As String
        Dim data(), drdata As String
        Dim aqtq As aqtdbinterface.aqtquery = Nothing
        Dim numcols As Short

        On Error GoTo err
        resmsg = ""
        lastmsg = ""
        drdata = ""
        calling_proc = "get_data_cmb"
        action = "P"
        ' Only the first column of each row is loaded into the combo.
        numcols = 1   'this could be changed if flds_to_select is empy

        If dbug Then mod_trace(calling_proc, AQT_MSG_HIGHLIGHT, get_dbname(db), sql)

        ' As in get_data_cmb, WinCmb takes priority and Wincmb2 is used only when WinCmb is
        ' Nothing.
        If clear_combo Then
            If WinCmb IsNot Nothing Then
                WinCmb.Items.Clear()
            Else
                Wincmb2.Items.Clear()
            End If
        End If
        If db Is Nothing Then
            Exit Sub
        End If
        cur = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        msg = "Getting drop-down data for dropdown list...."
        If statmsg IsNot Nothing Then statmsg.Text = msg


        ' The row limit comes from the database's maxrows option, not from a parameter.
        Call do_sql_new(db, sql, calling_proc, opt.maxrows(db), opt.maxcol(db), Nothing, action, has_data, resmsg, numcols, False, statmsg, comabort, aqtq, True)
        If has_data = False Then
            msg = "Error loading drop-down list " & vbCrLf & errmsg
            GoTo done1
        End If
        If statmsg IsNot Nothing Then statmsg.Text = msg


        ReDim data(numcols)
        While aqtq.FetchOne(data, opt.maxcol(db)) = 0     'fetch data one record at a time
            drdata = data(1)
            If drdata Is Nothing Then drdata = opt.null_display(db)
            If WinCmb IsNot Nothing Then
                WinCmb.Items.Add(drdata)
            Else
                Wincmb2.Items.Add(drdata)
            End If


        End While
        msg = ""
done1:

        ' The query is closed on both the success and error paths.
        If aqtq IsNot Nothing Then
            aqtq.CloseQuery(calling_proc)
            aqtq = Nothing
            If dbug Then mod_trace_spacer()
        End If
        If statmsg IsNot Nothing Then statmsg.Text = msg
        Cursor.Current = cur

        Exit Sub
err:    'shouldn't get here but just in case
        errmsg2 = Err.Description
        err_msg_simple(calling_proc, errmsg2)
        GoTo done1
    End Sub


    Public Function AQT_Version(Optional include_build As Boolean = True) As String
        AQT_Version = "AQT v11.0.8"
        If include_build = True Then
            ' The build number is taken with text_after_last from the assembly version string,
            ' split on its period delimiter.
            AQT_Version = AQT_Version & " (build " & text_after_last(My.Application.Info.Version.ToString, ".") & ")"
        End If
    End Function

    Public Sub setup_aqtoptions(ByVal dbopt As aqtdbinterface.aqtoptions, ByVal db As AQTDatabase)
        ' Each option is read for this specific database; an exception stops the copying and is
        ' reported only as a debug message.
        Try
            dbopt.do_unicode = opt.do_unicode(db)
            dbopt.deferred_prepare = opt.deferred_prepare(db)
            dbopt.unicode_cols = opt.unicode_cols(db)
            dbopt.Use_GetData = opt.use_getdata_all(db)
            dbopt.showblob = opt.blob_showblob(db)
            dbopt.show_blobs = opt.blob_blob(db)
            dbopt.show_clobs = opt.blob_clob(db)
            dbopt.show_longvarchar = opt.blob_char(db)
            dbopt.BindAsChar = opt.bind_as_char(db)
            dbopt.cont_on_fetch_err = opt.cont_on_fetch_err(db)
            dbopt.always_use_period_delim = opt_always_use_period_delim
            dbopt.replace_hex00 = opt.replace_hex00(db)
            Dim i As Integer = opt.maxcol(db)
            ' The column limit passed on is at least 50, e.g. a maxcol option of 20 becomes 50.
            If i < 50 Then i = 50 'just make sure something reasaonable is going to be passed here (if we increase array sizes we may end up never using it; to be discussed)
            dbopt.maxcol = i
            dbopt.optbin = opt.binary_display(db)
            ' Formatting 1.2 detects whether the current locale uses a comma as the decimal
            ' separator.
            dbopt.use_comma_dec_delimiter = (Format(1.2, "") = "1,2")
            dbopt.show_varchar_len = opt.showlen(db)
            dbopt.date_format = opt.date_format(db)
            dbopt.time_format = opt.time_format(db)
            dbopt.lobfiledir = lobfiledir
            dbopt.show_zero_time = opt.showzerotime(db)
            dbopt.AsyncMode = opt.asyncmode(db)
            dbopt.SupportUnSignedColumns = opt.support_unsigned_integers(db)
            dbopt.BindTimestampToChar = opt.bind_to_char_timestamp(db)
            dbopt.OnlyShowLOBSBiggerThan = opt.LOBSizeLimit(db)
            dbopt.BinaryData_AddSpace = opt.HexDisplayAddSpace(db)
            dbopt.BitDisplayOption = opt.BitDisplayOption(db)
            ' NTS is enabled when either the option or the database's own flag is set.
            dbopt.ODBCUseNTS = (opt.ODBCUseNTS(db) Or db.ODBCUseNTS)
        Catch e As Exception
            err_msg_debug("setup_aqtoptions", e.Message)
        End Try
    End Sub

    Public Function amend_idms_explain_sql(ByVal sql As String, ByVal acc_plan As String, ByVal acc_code As String) As String
        Dim sq2 As String
        ' Replace substitutes every occurrence of each placeholder, and text without placeholders
        ' is returned unchanged.
        sq2 = Replace(sql, "<access_plan>", acc_plan)
        sq2 = Replace(sq2, "<access_code>", acc_code)
        amend_idms_explain_sql = sq2
    End Function

    Public Function get_default_directory(ByRef dirtype As String) As String
        Try
            ' Codes are case-sensitive single letters: the cfg directory sits under the program
            ' directory, while the work, query, batch and export directories sit under appdir.
            Select Case dirtype
                Case "c"  'cfgdir
                    get_default_directory = My.Application.Info.DirectoryPath & "\cfg"
                Case "d" 'defdir
                    get_default_directory = appdir & "\workfiles"
                Case "q" 'querydir
                    get_default_directory = appdir & "\queries"
                Case "j"
                    get_default_directory = appdir & "\batch"
                Case "x"
                    get_default_directory = appdir & "\queries\exports"
                Case Else
                    ' An unrecognised code returns the program directory itself.
                    get_default_directory = My.Application.Info.DirectoryPath
            End Select
        Catch e As Exception
            ' On an exception a message is shown and "" is returned.
            Call do_msg("get_default_directory " & dirtype & " " & e.Message)
            Return ""
        End Try
    End Function

    Public Function get_driver_from_conn_string(ByRef conn As String) As String
        ' The driver entry is cut from the connection string and its braces are removed, e.g.
        ' "driver={X};..." gives "X".
        get_driver_from_conn_string = text_between(conn, "driver=", ";")
        get_driver_from_conn_string = text_between(get_driver_from_conn_string, "{", "}")
    End Function


    Public Sub init_newuser()
        'if version 9 or earlier did not exist then set work dir to same directory as for cfg files

        On Error Resume Next
        ' With Resume Next every step runs even if an earlier one fails, so settings are saved
        ' before their directories are known to exist.
        opt.inidir.value = get_default_directory("c")
        Save_Setting(OPTIONS, "CfgDir", opt.inidir.value)
        opt.querydir.value = get_default_directory("q")
        Save_Setting(OPTIONS, "QueryDir", opt.querydir.value)
        opt.defdir.value = get_default_directory("d")
        Save_Setting(OPTIONS, "DefDir", opt.defdir.value)

        Create_Dir_If_Doesnt_Exist(appdir, True) 'have to create this or errors on exit cause the app will crash
        Create_Dir_If_Doesnt_Exist(opt.querydir.value, True)
        Create_Dir_If_Doesnt_Exist(opt.defdir.value, True)
        ' Cfg files are moved out of the program directory into the cfg directory only when any
        ' are present there.
        If NumFilesInDir(My.Application.Info.DirectoryPath, "*.cfg") > 0 Then 'if this isn't 0 then program dir contains *.cfg files
            Create_Dir_If_Doesnt_Exist(opt.inidir.value, True)
            Call move_files("*.cfg", My.Application.Info.DirectoryPath, opt.inidir.value, 0, True)
        End If
        ' Work files from the program directory are copied into the new work directory.
        copy_workfiles(My.Application.Info.DirectoryPath, opt.defdir.value)

    End Sub

    Public Sub init_v9_upgrade()
        'correct querydir, defdir etc from the CfgVersion info

        On Error Resume Next
        ' Any error raised while converting the old settings is ignored.
        set_options_from_v8()

    End Sub


End Module
