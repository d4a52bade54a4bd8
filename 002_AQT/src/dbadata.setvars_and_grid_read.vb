' Sets up the query-results form, either from a query run or from a saved results file, and keeps
' its database link current. setvars copies the query, database and timing values into form state
' and resolves the layout file. It then runs the grid and button setup helpers, builds the
' parameters panel and gives the form a session data number. grid_read rebuilds the grid through
' grid_import_from_file and restores captions, filter strings and query info from the returned
' aqtsqlgridinfo, and grid_copy_xg clones another grid's columns and rows. Activated finds the
' database again by saved name when it has gone inactive, and Deactivate stores the window
' position.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text
Imports aqtdbinterface
Imports Syncfusion.Windows.Forms.Tools
Imports Xceed.Grid
Imports Xceed.Grid.Editors

Partial Friend Class dbadata
    Inherits System.Windows.Forms.Form
#Disable Warning BC42024 ' Unused local variable: 'indb'.
#Disable Warning BC42024 ' Unused local variable: 'elap'.
#Disable Warning BC42024 ' Unused local variable: 'query_caption'.
#Disable Warning BC42024 ' Unused local variable: 'mult'.
#Disable Warning BC42024 ' Unused local variable: 'layoutfile'.
#Disable Warning BC42024 ' Unused local variable: 'session_dbname'.
    ''' <summary>
    ''' Loads a query's context into the form. The ByRef arguments are only read here, so callers'
    ''' values are never changed. Errors jump to the handler, which skips the rest of the setup.
    ''' </summary>
    Public Sub setvars(ByVal aq As aqtdbinterface.aqtquery, ByRef indb As AQTDatabase, ByRef elap As String, ByRef query_caption As String, ByRef mult As Boolean, Optional ByRef layoutfile As String = "",
                       Optional ByRef piv_display As Boolean = False, Optional ByVal qparms As Collection = Nothing, Optional ByVal show_parms_panel As Boolean = False,
                       Optional ByVal GridCaption As String = "", Optional ByVal GridOptions As aqtGridOptions = Nothing, Optional ByVal displaying_csv_file As Boolean = False,
                       Optional ByVal session_dbname As String = "")
#Enable Warning BC42024 ' Unused local variable: 'session_dbname'.
#Enable Warning BC42024 ' Unused local variable: 'layoutfile'.
#Enable Warning BC42024 ' Unused local variable: 'mult'.
#Enable Warning BC42024 ' Unused local variable: 'query_caption'.
#Enable Warning BC42024 ' Unused local variable: 'elap'.
#Enable Warning BC42024 ' Unused local variable: 'indb'.
        Dim numfields As Short
        Dim f As Boolean
        Dim show_parms_panel_now As Boolean
        Dim setelement As Boolean
        Dim show As Boolean
        On Error GoTo ErrorHandler

        ' db must be set before set_backcolor and before the later calls that read it, such as
        ' opt.readonlymode and opt.Dbadata_ShowParmsPanel.
        db = indb
        set_backcolor(Me, db)
        aqtq = aq
        ' With no query object the parameter count is zero and queryparms is cleared. A non-empty
        ' qparms further down replaces queryparms either way.
        If aq Is Nothing Then
            num_parms = 0
            queryparms = Nothing
        Else
            num_parms = aq.Parms.Count
            queryparms = aq.Parms
        End If

        numfields = 0
        f = False
        default_layout = False

        If db Is Nothing Then dbg = Nothing Else dbg = db.db_group
        ' When there is no database, the name falls back to session_dbname so Activated can still
        ' look the database up by name later.
        If db Is Nothing Then dbadata_dbname = session_dbname Else dbadata_dbname = db.name
        dbadata_dbsactive = Not db Is Nothing
        dbadata_button_caption = query_caption
        dbadata_elap = elap
        ' The time is lowercased 24-hour time with a meridiem, so 2:15 PM becomes "14:15 pm".
        dbadata_rtime = LCase(Now.ToString("HH:mm tt"))
        ' set_qinfo is skipped while DoingGetMoreRows is set, which keeps the existing query info
        ' when more rows are being fetched.
        If Not DoingGetMoreRows Then
            set_qinfo()
        End If
        sqlsave_entry = SQLHistory.key
        QB = Nothing : QBMainQuery = Nothing
        pivot_display = piv_display
        mult_result_sets = mult
        show_related = False
        hasfilter = False
        set_rel_buttons()
        allow_update = True
        If Not db Is Nothing Then
            ' Updates are turned off when the database's allow_update is 2 or read-only mode is
            ' on. A CSV display below also turns them off and marks the data as an external file.
            If db.allow_update = 2 Or opt.readonlymode(db) Then allow_update = False
        End If
        If displaying_csv_file Then
            is_external_file = True
            allow_update = False
        End If
        ' queryname and querytime are taken from the grid's Tag only when that Tag holds grid
        ' info.
        gridinfo = xgData.Tag

        If Not gridinfo Is Nothing Then
            queryname = gridinfo.grid_queryname
            querytime = gridinfo.grid_querytime
        End If
        Dim got_layoutfile As Boolean
        Dim doing_refresh As Boolean
        Dim layok As Boolean

        If Not qinfo Is Nothing Then doing_refresh = qinfo.DoingRefresh
        ' An explicit layoutfile wins and clears the V8 name. Otherwise get_layout_filename
        ' supplies the name and is also handed default_layout and layout_fileV8.
        If layoutfile <> "" Then
            layout_file = layoutfile
            layout_fileV8 = ""
            got_layoutfile = True
        Else
            layout_file = get_layout_filename(layoutfile, default_layout, layout_fileV8)
            got_layoutfile = False
        End If
        ' The layout counts as present if either the current or the V8 file exists. It is shown
        ' only if it is also not the default layout and the form is not a pivot display. Example:
        ' the file exists, default_layout is False and pivot is False, so show_layout is True.
        layok = fileexists(layout_file, True)
        If Not layok Then layok = fileexists(layout_fileV8, True)
        show_layout = layok And Not default_layout And Not pivot_display
        ' got_layoutfile tells grid_after_load whether the caller named the layout explicitly.
        grid_after_load(got_layoutfile)
        set_checked()
        ' During a refresh the columns are left as they are, so setcols is not run.
        If Not dbadata_refresh Then setcols(Nothing)
        set_info()
        set_buttons()
        set_checked()
        setmode()
        show_expand_buttons()
        menexp0.Enabled = False : menexp1.Enabled = False
        sql_newquery = True
        sql_done_split = False : sql_changed_columns = False
        dbadata_retrieved = False
        upd_mode = False
        ind_num = 0
        got_colinfo = False : got_auto_cols = False
        ' The cursor message is appended to the status text, and basemsg keeps the combined text
        ' as the base status.
        ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & open_cursor_msg() : basemsg = ToolStripStatusLabel1.Text
        numparms = 0
        Dim setparms As Boolean
        ' Explicit qparms replace the query's parameters. The menu entries appear only when
        ' NumQueryParms finds at least one, so with qparms Nothing both stay hidden.
        If Not qparms Is Nothing Then
            numparms = qparms.Count
            queryparms = qparms
            setparms = NumQueryParms(queryparms) > 0
        End If
        menparms.Visible = setparms : mensepparms.Visible = setparms
        values = New Dictionary(Of String, Object)(0)
        is_retrieved_display = False
        show_parms_panel_now = opt.Dbadata_ShowParmsPanel(db)
        show = True
        ' During a refresh the panel is left untouched, because its values come from the query
        ' definition. Otherwise SetupParmsPanel reports whether it built any parameter elements.
        If Not qinfo Is Nothing Then
            If qinfo.DoingRefresh Then
                'parms are set when doing refresh based on what is in querydef so do not continually reset here
                show = False
            Else
                setelement = SetupParmsPanel(qinfo.qc.queryparms)
                If setelement Then
                    'set tag with unmodified sql so it can be referred to by grid refresh facility
                    panelparms.Tag = qinfo.sql_original
                End If
                doresize()
            End If
        Else
            ' With no qinfo there is nothing to build, so the panel ends up hidden.
            setelement = False
        End If
        If show Then
            ' The panel is shown only when both elements were built and the user option asks for
            ' it.
            show = setelement And show_parms_panel_now
            menparms.Checked = show
            panelparms.Visible = show
        End If

        If GridCaption <> "" Then
            GridSetCaption(xgData, db, GridCaption, True)
        End If

        'datasessnum set in query_after_retrieved so do not need to do again
        If datasessnum = 0 Then
            sess.Session_datanum = sess.Session_datanum + 1
            datasessnum = sess.Session_datanum
            If Not AQTSession Is Nothing And session_autosave Then datasess = AQTSession.AddDataSession(Me) : datasess.CreateSessionDir()
        End If
        ' With autosave on, the session is saved once setup is complete.
        If session_autosave And Not datasess Is Nothing Then
            SessSaveSession(datasess, False, True)
        End If
        Exit Sub
ErrorHandler:
        ' Any failure above is reported under "data_setvars" and the remaining setup is abandoned.
        err_msg_simple("data_setvars", Err.Description, "")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Splits qinfo.sql into three parts, a WHERE clause and a collection of per-column strings.
    ''' Each string is stored on the matching column's aqtcolinfo Tag by position. Resume Next means
    ''' a failing step is skipped rather than aborting the split.
    ''' </summary>
    Private Sub splitup_sql()
        On Error Resume Next
        Dim inno As Short
        Dim s As Collection
        Dim min_cols As Short
        Dim xgcol As Xceed.Grid.Column

        s = New Collection
        splitsql_queryinfo(db, qinfo.sql, qinfo, False, False)
        sql_splitup_into_parts(db, qinfo, ToolStripStatusLabel1, Nothing, sql_part1, sql_part2, sql_part3, s, abortbutton)
        sql_where = qinfo.Where
        sql_done_split = True

        ' Only as many columns as both sides have are paired. Five SQL items against three grid
        ' columns fills the first three.
        min_cols = minI(s.Count, xgData.Columns.Count)
        For inno = 1 To min_cols
            ' Grid columns are zero-based while the Collection is one-based, hence the offset.
            xgcol = xgData.Columns(inno - 1)
            If TypeOf xgcol.Tag Is aqtdbinterface.aqtcolinfo Then CType(xgcol.Tag, aqtdbinterface.aqtcolinfo).Tag = s.Item(inno)
        Next 'inno
    End Sub

    ''' <summary>
    ''' Runs on every activation. It resets the cursor position, refreshes buttons and mode, and
    ''' re-checks that the database is still active.
    ''' </summary>
    Private Sub dbadata_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error GoTo ErrorHandler

        formload = True
        If Not qinfo Is Nothing Then
            ' Group queries clear tab1 each time the form is activated.
            If qinfo.groupquery Then qinfo.tab1 = ""
        End If

        menrefindtext.Enabled = False

        rowno = 1
        datacolno = 0
        formload = False
        set_buttons()
        setmode()
        If showing_filter_window Then
            On Error Resume Next
            ' When the filter window is open it is activated again so it stays in front.
            frmquery.Activate() 'this makes sure dbadata stays in front if you are in filter window
        End If
        If sql_newquery Then sql_newquery = False
        dbadata_dbsactive = check_db_active(db, False)
        Dim reactivated_db As AQTDatabase
        ' If the database went inactive it is looked up again by its saved name. The result may be
        ' a new instance, so the SQL is split again against it and db_group is refreshed.
        If Not dbadata_dbsactive Then 'db may have been deactivated (and possibly even reactivated)
            reactivated_db = Databases.GetDBWithName(dbadata_dbname)
            If Not reactivated_db Is Nothing Then
                'db reactivated - possibly new instance
                db = reactivated_db
                dbadata_dbsactive = True
                If Not qinfo Is Nothing Then
                    splitsql_queryinfo(db, qinfo.sql, qinfo, False, False)
                End If
                dbg = db.db_group
                set_buttons()
            End If
        End If
        Dim dbadata_set As Boolean = False
        ' The "Go to" menu names the SQL window in preference to the Query-Builder window and is
        ' disabled when the form was opened from neither.
        If Not dbadata_dbasql Is Nothing Then
            dbamdi.mengoto.Text = "Go to SQL window" : dbadata_set = True
        ElseIf Not dbadata_dbagui Is Nothing Then
            dbamdi.mengoto.Text = "Go to Query-Builder window" : dbadata_set = True
        End If
        dbamdi.mengoto.Enabled = dbadata_set

        dbamdi.setactive(Me)
        dbamdi.set_caption(db)
        dbadata_Resize(Me, New System.EventArgs())
        ' The JSON, XML and grid menu items are visible only to test users.
        menopenjson.Visible = testuser
        menopenxml.Visible = testuser
        menexgrid.Visible = testuser

        Exit Sub

ErrorHandler:
        err_msg_simple("data_act", Err.Description, "")
        Exit Sub

    End Sub
    ''' <summary>
    ''' Always returns False and ignores its arguments.
    ''' </summary>
    Public Function grid_read_old(ByRef f As dbadata, ByRef fname As String, Optional ByVal setwidths As Boolean = False) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Rebuilds the grid from a results file. It restores database, captions, filter and query info
    ''' from the file's grid info, then applies an optional layout. Returns False only when an
    ''' exception is caught.
    ''' </summary>
    Public Function grid_read(ByRef fname As String, ByVal fname_layout As String, ByRef qinfo As query_info, ByVal stat As ToolStripStatusLabel, Optional ByVal setwidths As Boolean = False,
                              Optional ByVal showmsg As Boolean = True, Optional ByVal do_not_change_layout_file As Boolean = False) As Boolean
        'note: arg setwidths was from when pre-V11 command was called. sets col widths to max of prev saved widths and contents width for each col
        'arg do_not_change_layout_file is set when grid is being restored from session and don't want to mess with layout file
        Dim msg As String = ""
        Dim basefname As String = ""
        Dim headerline As String
        Dim FileBad As Boolean = False
        Dim Success As Boolean
        Dim intype() As Short
        Dim values() As String
        Dim error_line As Integer
        Dim tabname As String
        Dim tabname_quoted As String
        Dim P As aqtsqlgridinfo

        Try
            basefname = fname
            error_line = -1
            Success = True
            ReDim values(1) : ReDim intype(1)
            headerline = ""
            tabname = "" : tabname_quoted = ""
            ' The grid is emptied first, so a failed import leaves it blank rather than mixed with
            ' old rows.
            xgData.DataRows.Clear()
            xgData.Columns.Clear()
            If dbug Then mod_trace("grid_read", fname, "", "", "", "", "", "", "")
            ' A repository file is fetched to a local copy and basefname becomes that local path.
            ' Any message from the fetch aborts the read.
            If IsDLFile(fname) Then
                basefname = DLGetFileFromRepository(fname, msg, False)
                If msg <> "" Then
                    MsgBox("Unable to retrieve file " & fname & " from repository")
                    Return False
                End If
            End If

            fetching_data = True
            P = Nothing
            Dim save_msg As String
            save_msg = ""
            ' The status text is saved, replaced while loading and put back afterwards. DoEvents
            ' lets the label repaint.
            If Not stat Is Nothing Then
                save_msg = stat.Text
                stat.Text = "Loading grid....."
                DoEvents()
            End If

            ' P receives the saved grid info from the import. A non-empty message means the import
            ' failed.
            msg = grid_import_from_file(xgData, basefname, db, P, Nothing, 0, sbutt, True)
            fetching_data = False
            If Not stat Is Nothing Then
                stat.Text = save_msg
                DoEvents()
            End If
            If msg <> "" Then
                MsgBox(msg)
            Else
                AfterLoad()
                grid_after_load(False)
                is_retrieved_display = True
                ' FileBad is set only on a successful import, so the cannot-connect note further
                ' down appears only for a grid that actually loaded.
                FileBad = True
            End If
            dbadata_dbname = P.grid_dbname : dbadata_rtime = P.grid_runtime
            dbadata_button_caption = P.button_caption : dbadata_elap = P.grid_elap
            If dbadata_button_caption = "" Then dbadata_button_caption = "Retrieved Results"
            ' A saved first search string brings back the style-1 filter and turns on
            ' highlighting.
            If P.search1 <> "" Then
                hasfilter = True
                datasearch_style = 1
                datasearch_string = P.search1
                datasearch2_string = P.search2
                FindHighlight = True
            End If
            ' The database is looked up by the name saved in the file. When it is not open, dbg is
            ' cleared and the form works without a connection.
            db = Databases.GetDBWithName(dbadata_dbname)
            If db Is Nothing Then
                dbadata_dbsactive = False : dbg = Nothing
                If FileBad And showmsg Then
                    statmsg.Text = "Note: cannot connect to database " & dbadata_dbname & ". Some functions of the results-display may not be available"
                End If
            Else
                dbg = db.db_group
                dbadata_dbsactive = True
            End If
            ' The saved query info is used when present. Otherwise it is rebuilt by splitting the
            ' saved SQL.
            qinfo = P.grid_queryinfo
            If qinfo Is Nothing Then
                qinfo = New query_info
                splitsql_queryinfo(db, P.grid_sql, qinfo, False, False)
            End If
            ' tabname is still empty at this point, so an empty tab1 stays empty.
            If Len(qinfo.tab1) = 0 Then qinfo.tab1 = tabname : qinfo.tab1_quoted = tabname_quoted
            qinfo.sql = P.grid_sql

            set_info()
            set_buttons()
            dbadata_retrieved = True
            dbamdi.set_button_caption(sbutt, dbadata_button_caption, False)
            ' A layout is handled only when fname_layout is given. If that file is missing,
            ' layout_file is cleared, and in both cases the V8 name is dropped.
            If fname_layout <> "" Then
                show_layout = fileexists(fname_layout, True)
                If show_layout Then
                    apply_layout(fname_layout, False, False, False, do_not_change_layout_file)
                Else
                    layout_file = ""
                End If
                layout_fileV8 = ""
                set_layout_visible(show_layout)
            End If
        Catch ex As Exception
            ' On an exception the grid is made visible again, fetching_data is reset, and the
            ' method returns False.
            err_msg("Error while reading file " & basefname & Chr(13) & Chr(10) & ex.Message)
            xgData.Visible = True : fetching_data = False
            Success = False
        End Try
        Return Success
    End Function
    ''' <summary>
    ''' Clones another grid into this form's grid. It copies column settings and Tag objects first,
    ''' then the cell values by column index. Errors are reported as "grid_copy".
    ''' </summary>
    Public Sub grid_copy_xg(ByRef xg As Xceed.Grid.GridControl, ByVal q As aqtdbinterface.aqtquery)
        On Error GoTo ErrorHandler

        Dim colno, numcols As Short
        Dim coltype As String
        Dim usecol As String
        Dim SR0, SR1 As Xceed.Grid.DataRow
        Dim xgcol, newxgcol As Xceed.Grid.Column

        If dbug Then mod_trace("grid_copy", "", "", "", "", "", "", "", "")

        ' A source with no columns leaves this grid unchanged.
        If xg.Columns.Count < 1 Then Exit Sub

        If Not q Is Nothing Then queryparms = q.Parms Else queryparms = Nothing
        Activate()
        doresize()
        ' Row copying uses the source column count. The target columns are built one for one from
        ' the source, so the indexes line up.
        numcols = xg.Columns.Count
        grid_set_options_xg(db, xgData, True)
        grid_setup_xg(xgData, True, True, "simple")
        xgData.DataRows.Clear()
        xgData.Columns.Clear()

        For Each xgcol In xg.Columns
            coltype = grid_get_coltype(xgcol)
            If xgcol.Visible Then
                usecol = "t"
            Else
                usecol = "f"
            End If

            ' Each new column keeps the source field name and data type. The date format is copied
            ' only for Date columns, and alignment only for Decimal columns.
            newxgcol = New Xceed.Grid.Column(xgcol.FieldName, xgcol.DataType)
            xgData.Columns.Add(newxgcol)

            With newxgcol
                .Width = xgcol.Width
                .Visible = xgcol.Visible
                .Title = xgcol.Title
                .NullText = xgcol.NullText
                If Equals(xgcol.DataType, GetType(Date)) Then .FormatSpecifier = xgcol.FormatSpecifier
                If Equals(xgcol.DataType, GetType(Decimal)) Then .HorizontalAlignment = xgcol.HorizontalAlignment
                ' The same Tag object is assigned, so both grids refer to one column-info object.
                .Tag = xgcol.Tag
            End With 'newxgcol
        Next 'xgcol

        For Each SR0 In xg.DataRows
            SR1 = xgData.DataRows.AddNew()
            For colno = 0 To numcols - 1
                SR1.Cells(colno).Value = SR0.Cells(colno).Value
                ' Every copied row gets the configured minimum height and is committed with
                ' EndEdit.
                SR1.Height = opt.minheight.value
                SR1.EndEdit()
            Next colno
        Next SR0
        SetRowSelectorWidth(xgData)
        GridApplyStyle(xgData, opt.stylesheet_name(db), "AQT1")
        ColumnManagerRow1.AllowColumnReorder = True
        AfterLoad()
        Exit Sub
ErrorHandler:
        err_msg_simple("grid_copy", Err.Description, "")
        Exit Sub

    End Sub
    ''' <summary>
    ''' Writes the grid to a Unicode tab-separated file. It asks before overwriting and writes three
    ''' header lines, one line per row, and uploads repository files afterwards. Messages are shown
    ''' in the Finally block.
    ''' </summary>
    Public Sub grid_write_unused(ByRef db As AQTDatabase, ByRef tabname As String, ByRef xg As Xceed.Grid.GridControl, ByRef f As String, ByRef layout_filename As String)
        Dim baserowno As Integer
        Dim colno As Short
        Dim cellval As String
        Dim savestr As StreamWriter = Nothing
        Dim toff, scolname As String
        Dim searchstring1, searchstring2 As String
        Dim msg As String
        Dim loff As Integer
        Dim isdl As Boolean
        Dim loc_fname As String
        Dim line As String
        Dim fparms As String
        Dim qparm As aqt_query_parm

        loc_fname = f : msg = ""

        Try

            If dbug Then mod_trace("grid_write", f, "", "", "", "", "", "", "")
            isdl = False
            If IsDLFile(f) Then
                isdl = True
                loc_fname = DLGetLocalFile(f)
            End If
            If fileexists(loc_fname, True) Then
                If MsgBox("Overwrite contents of " & loc_fname & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            End If
            searchstring1 = "" : searchstring2 = ""

            ' Filter strings are written only for a style-1 search that is active.
            If datasearch_style = 1 And hasfilter Then
                searchstring1 = datasearch_string : searchstring2 = datasearch2_string
            End If

            'open file
            savestr = My.Computer.FileSystem.OpenTextFileWriter(loc_fname, False, System.Text.Encoding.Unicode)
            ' Query parameters are joined with commas, and each is quoted through enquote so
            ' embedded commas survive.
            fparms = ""
            If Not qinfo.qc.queryparms Is Nothing Then
                For Each qparm In qinfo.qc.queryparms
                    If fparms <> "" Then fparms = fparms & ","
                    fparms = fparms & enquote(qparm.To_String(True, False), ",", """", """")
                Next
            End If
            ' The first header line has 17 tab-terminated fields: counts, table, database, run
            ' time, caption, group and read-only flags, elapsed time, SQL, layout, searches,
            ' original SQL, parameters and grid caption. Both SQL texts are passed through
            ' clean_text with 1000.
            line = xg.DataRows.Count.ToString & vbTab & xg.Columns.Count.ToString() & vbTab & qinfo.tab1 & vbTab & dbadata_dbname & vbTab &
                dbadata_rtime & vbTab & sbutt.Text & vbTab & IIf(qinfo.groupquery, 1, 0) & vbTab & IIf(qinfo.ReadOnly_Renamed, 1, 0) & vbTab & qinfo.tab1_quoted & vbTab & dbadata_elap & vbTab &
                clean_text(qinfo.sql, 1000) & vbTab & layout_filename & vbTab & searchstring1 & vbTab & searchstring2 & vbTab & clean_text(qinfo.sql_original, 1000) & vbTab & fparms & vbTab & qinfo.qc.GridCaption & vbTab
            toff = line
            If abortbutton IsNot Nothing Then abortbutton.Enabled = True
            abort = False
            line = ""
            Cursor.Current = Cursors.WaitCursor
            ' The second line lists the column widths in column order.
            For colno = 0 To xg.Columns.Count - 1 : line = line & xg.Columns(colno).Width & vbTab : Next
            toff = toff & vbCrLf & line
            ' The third line holds the titles, an extra tab, and then "<coltypes>" followed by
            ' each column's type code.
            line = "" : scolname = "<coltypes>"
            For colno = 0 To xg.Columns.Count - 1
                line = line & xg.Columns(colno).Title & vbTab
                scolname = scolname & grid_get_coltype(xg.Columns(colno))
            Next colno
            line = line & vbTab & scolname
            toff = toff & vbCrLf & line
            ' The header block is padded with 1000 spaces before it is written.
            loff = Len(toff) + 1 : toff = toff & Space(1000)
            savestr.WriteLine(toff)

            For baserowno = 0 To xg.DataRows.Count - 1
                line = ""
                For colno = 0 To xg.Columns.Count - 1
                    ' A null cell becomes "(null)". Tabs, CR and LF are replaced with markers so
                    ' each row stays on one line, so "a<tab>b" is written as "a<aqttab>b". Each
                    ' cell is cut to 10000 characters.
                    If xg.DataRows.Item(baserowno).Cells(colno).Value Is Nothing Then
                        cellval = "(null)"
                    Else
                        cellval = xg.DataRows.Item(baserowno).Cells(colno).Value.ToString()
                    End If
                    cellval = Replace(cellval, vbTab, "<aqttab>")
                    cellval = Replace(cellval, Chr(13), "<aqtcr>")
                    cellval = Replace(cellval, Chr(10), "<aqtlf>")
                    cellval = VB.Left(cellval, 10000) & vbTab
                    line = line & cellval
                Next colno
                line = line   'should be vbnewline but don't have enough data to start a newline,
                savestr.WriteLine(line)
                ' Row 0 and every 100th row update the status and pump events, so a click on Abort
                ' can set the flag that stops the loop.
                If baserowno Mod 100 = 0 Then
                    ToolStripStatusLabel1.Text = "Saving results - " & baserowno & " rows processed so far. Click on Abort to cancel."
                    Application.DoEvents()
                End If
                If abort Then msg = "Save results aborted" : Exit For
            Next baserowno
            savestr.Close() : savestr = Nothing
            ' The success message and the repository upload happen only when the loop was not
            ' aborted.
            If Not abort Then
                msg = "Query Results written to " & f
                If isdl Then
                    Dim errmsg As String = ""
                    DLSaveFileToRepository(loc_fname, "default", opt.DLProfileName.value, f, "", "", "", errmsg, Nothing, Nothing)
                    If errmsg <> "" Then msg = "Unable to save file to repository " & errmsg
                End If
            End If
        Catch ex As Exception
            msg = "Error while writing to file " & loc_fname & Chr(13) & Chr(10) & Err.Description
        Finally
            ' The Finally block always shows any message, disables Abort, restores the cursor and
            ' closes the writer if it is still open.
            If msg <> "" Then
                MsgBox(msg)
                ToolStripStatusLabel1.Text = msg
            End If
            If abortbutton IsNot Nothing Then abortbutton.Enabled = False
            Cursor.Current = Cursors.Default
            Try
                If savestr IsNot Nothing Then savestr.Close()
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Stores the window position each time the form loses focus.
    ''' </summary>
    Private Sub dbadata_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate
        window_savepos_simple(Me, 2, 4, False, 0, 0)
    End Sub
End Class
