Friend Class dbaloadM
    Private source_coll As Collection               'source collection (eg table names, file names)
    Private target_coll As Collection               'target collection - existing tables in database/schema
    Private base_loadopt As AQTLoadOptions
    Private loading_grid As Boolean
    Private running_load As Boolean
    Private target_coll_needs_refreshing As Boolean        'true if target table coll needs to be refreshed
    Private options_coll0 As Collection                'mapping between option names and indexes
    Private has_been_paused As Boolean
    Private xgsel As GridSelection            'current grid cell selection (normally empty)
    Private Class loadinfo
        Public loadopt As AQTLoadOptions            'load options to be used
        Public loadstring As String                 'load details as a string - used to display scripts
    End Class
    Private Sub dbaloadM_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused while load_data_mult is running, because the load still writes to
        ' this form's grid and status bar.
        If running_load Then
            MsgBox("Cannot close the window while the load is running")
            e.Cancel = True
            Exit Sub
        End If
        window_savepos_simple(Me, 3, 35)
    End Sub
    Private Sub dbaloadM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        window_setpos_simple(Me, 3, 35, "LoadMult", False, False)
        initialise_form(Me)

        If Not IsLicensedExtended() And msgflag(4) Then
            ShowExtendedEvalMsg()
        End If

        build_tv()
        grid_setup_xg(xg, True, True, "simple")
        ' Column map: 0 Select, 1 table being loaded, 2 source, 3 comments, 4 to 7 counts shown
        ' only during a load, 8 message Tag. Code throughout uses these indexes.
        grid_setcols_xg(xg, "Select,Table (being loaded),Table (loading from),Comments,Read,Loaded,Dup,Error,err", "50,150,200,250,50,50,50,50", False, "b,s,s,s,i,i,i,i", "t,t,t,t,f,f,f,f,f", "f,t,t,t,t,t,t,t", True)
        xg.RowSelectorPane.Visible = True
        xg.ReadOnly = False
        xg.SingleClickEdit = True
        ' Handlers added to the template apply to every row created from it.
        AddHandler xg.DataRowTemplate.EditEnded, AddressOf xg_endedit
        xgsel = New GridSelection()
        xgsel.SetGrid(xg)
        GridEnableMouseOverSelect(xg, xgsel)

        'set the position of the other Panels
        For Each p As Panel In {PanelT, PanelF, PanelX}
            ' All three source panels share one position next to the tree. Only the panel for the
            ' current source type is visible.
            p.Top = tv.Top
            p.Left = tv.Left + tv.Width + 10
        Next
    End Sub
    Private Sub build_tv()
        Dim n, n2 As TreeNode, s0 As String
        Try
            ' Built once only. Each child node's Tag is the source type that AfterSelect passes to
            ' SetSourceType.
            If tv.Nodes.Count() > 0 Then Exit Sub
            s0 = "opt"
            n = tv.Nodes.Add(s0, "Load data from")
            n2 = n.Nodes.Add("T", "Tables") : n2.Tag = "T"
            n2 = n.Nodes.Add("F", "Files") : n2.Tag = "F"
            n2 = n.Nodes.Add("X", "Excel File") : n2.Tag = "X"
            n.Expand()
        Catch ex As Exception
            err_msg_simple("dbaloadM > build_tv: ", ex.Message)
        End Try
    End Sub
    'called when form is opening
    Public Sub setvars(indb As AQTDatabase, inschema As String, intabname As String, inxg As Xceed.Grid.GridControl, filter As String)
        Dim s As String
        ' load_options_mult is not a field of this form, so it is created only once and its
        ' settings carry over to later openings. The directory defaults from load_options.filename
        ' only on that first creation.
        If load_options_mult Is Nothing Then
            load_options_mult = New AQTLoadOptionsMult
            If load_options.filename <> "" Then load_options_mult.directory = file_dir(load_options.filename)
        End If
        running_load = False
        load_options_mult.db = indb
        load_options_mult.dbname = indb.name
        load_options_mult.schema = inschema
        load_options_mult.filter = filter       'this will be replaced by contents of text field on exit
        BackColor = get_background_color(load_options_mult.db)
        'get the source and target collections
        get_target_coll(False)
        ' This restores the screen from load_options_mult, including its loadopts. The LoadOptions
        ' call below then replaces the base options with the ones last saved in settings.
        set_screen_variables_from_options()
        ' This may prompt for the source. If a source is chosen, the prompt's own ChangeSource
        ' fills the grid as well.
        get_source_coll(True)
        s = Get_Setting("Settings", "loadoptM", "")
        LoadOptions(s)              'set the base load options
        ' LoadTablesGrid must run before CheckSourceTablesExist, because the check only walks the
        ' rows already in the grid.
        LoadTablesGrid()
        CheckSourceTablesExist()        'make sure the tables exist
    End Sub
    Private Sub LoadTablesGrid()
        'reload the grid with Tables in the database which match 'filter'
        Dim t As aqttimer, s_coll As Collection, tabfilter As String, tab As String
        Dim targcol As Short, srccol As Short, dr As Xceed.Grid.DataRow
        t = New aqttimer(1)
        On Error GoTo L1
        statmsg.Text = "Loading grid - please wait"
        ' In create-table mode the rows come from the source objects and go into column 2, and
        ' column 1 is derived from them. Otherwise the rows are existing target tables in column
        ' 1, and column 2 is derived.
        If chkcreate.Checked Then
            s_coll = source_coll        'now go and load the grid
            targcol = 2
            srccol = 1
        Else
            s_coll = target_coll        'now go and load the grid
            targcol = 1
            srccol = 2
        End If
        tabfilter = load_options_mult.filter
        Cursor.Current = Cursors.WaitCursor
        DoEvents()
        xg.DataRows.Clear()
        dr = Nothing
        If s_coll Is Nothing Then
            MsgBox("Unable to find any tables")
            Exit Sub
        End If
        ' Hiding the grid also means the error path must make it visible again, which L1 does.
        xg.Visible = False              'not convinced this makes it go faster or slower, but it might 
        ' While this is true, xg_endedit skips the selection message for every row added.
        loading_grid = True
        For Each tab In s_coll
            dr = xg.DataRows.AddNew()
            dr.Cells(0).Value = True
            dr.Cells(targcol).Value = tab
            dr.EndEdit()
            dr = Nothing
        Next
        loading_grid = False
        SetRowSelectorWidth(xg)
        'now filter the grid
        If Len(tabfilter) > 0 And tabfilter <> "Filter objects" Then
            do_filter_xg(tabfilter, xg, statmsg, 1, False, "object")
        End If
        SetSourceTableNamesFromMask()       'set the names of source tables (on the grid)
        GridSetColWidth(xg, 1000)
L0:
        If Not (s_coll Is Nothing) Then
            If dbug Then mod_trace("dbaloadM>xgload", "Total " & t.GetElapsed(), s_coll.Count)
        End If
        statmsg.Text = ""
        Cursor.Current = Cursors.Default
        xg.Visible = True
        ' The rows have just been rebuilt, so the last-load selection no longer applies until the
        ' next load.
        menlast.Enabled = False
        DoEvents()
Exit Sub
L1:
        xg.Visible = True
        err_msg_simple("LoadTablesGrid", Err.Description)
Resume L0
    End Sub
    Private Sub menselall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselall.Click, mencmsel.Click
        Try
            ' CheckTabExists is passed as true only outside create-table mode.
            SelectItems(True, Not chkcreate.Checked)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SelectItems(sel As Boolean, CheckTabExists As Boolean)
        Try
            GridSelectItems(xg, sel, CheckTabExists)
            GridSelectedMsg(statmsg, xg)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub menselnone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselnone.Click, mengselnone.Click
        SelectItems(False, False)
    End Sub
    Private Sub btnsel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsel2.Click
        prompt_for_source_database()
    End Sub
    Sub prompt_for_source_database()
        Try
            dbanewtab_tabonly = False
            dbanewtab_schemaonly = True
            dbanewtab_comfrom = "C"
            dbanewtab.db = IIf(load_options_mult.source_db Is Nothing, load_options_mult.db, load_options_mult.source_db)
            dbanewtab.showdblist = True
            dbanewtab.allow_diffdb = True        'allow different database to be selected
            dbanewtab.dbg = load_options_mult.db.db_group
            dbanewtab.title = "Select Schema for Load Source"
            dbanewtab_type = ""                             'so everything matches

            dbanewtab.ShowDialog()
            If Len(dbanewtab_tabname) > 0 Then
                With load_options_mult
                    .source_db = dbanewtab_db
                    .source_dbname = dbanewtab_db.name
                    .source_schema = dbanewtab_tabname.Trim()
                    txtdbs2.Text = .source_dbname
                    txtschema2.Text = .source_schema
                End With
                ChangeSource()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Sub prompt_for_target_database()
        Try
            dbanewtab_tabonly = False
            dbanewtab_schemaonly = True
            dbanewtab_comfrom = "C"
            dbanewtab.db = load_options_mult.db
            dbanewtab.showdblist = True
            dbanewtab.allow_diffdb = True        'allow different database to be selected
            If Not load_options_mult.db Is Nothing Then dbanewtab.dbg = load_options_mult.db.db_group
            dbanewtab.title = "Select Schema for Tables to Load"
            dbanewtab_type = ""                             'so everything matches
            dbanewtab.ShowDialog()
            If Len(dbanewtab_tabname) > 0 Then
                With load_options_mult
                    .db = dbanewtab_db
                    .dbname = dbanewtab_db.name
                    .schema = dbanewtab_tabname.Trim()
                    txtdbs1.Text = .dbname
                    txtschema1.Text = .schema
                End With
                BackColor = get_background_color(load_options_mult.db)          'set the colour of the form based on the database type
                ' The default column functions depend on the target database type, so they are
                ' reset before the options grid is redrawn.
                set_db_load_options(load_options_mult.db, base_loadopt)
                LoadOptionGrid()                                 'reload the grid with the new options
                get_target_coll(False)        'should ensure connection to database is set
                ' In create-table mode the rows come from the source, so changing the target only
                ' needs the existence check.
                If Not load_options_mult.create_table_mode Then LoadTablesGrid()
                CheckSourceTablesExist()        'make sure the tables exist
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclose.Click
        Close()
    End Sub
    Private Sub SetSourceTableNamesFromMask()
        ' - sets the names of tables on the source
        'for each row in xg
        'row.cells(targcol).value is the table in load_options.db to be loaded to
        'row.cells(srccol).value is the table to be loaded from
        'set row.cells(srccol).value = row.cells(targcol).value, then change according to mask
        Dim r As Xceed.Grid.DataRow, targcol As Int16, srccol As Int16, t0, t As String, s As String
        ' Uses the same column swap as LoadTablesGrid. The name in targcol is the input to the
        ' mask, and the result always overwrites srccol for every row, visible or not.
        If chkcreate.Checked Then
            targcol = 2
            srccol = 1
        Else
            targcol = 1
            srccol = 2
        End If
        t0 = txtmask.Text
        For Each r In xg.DataRows
            t = r.Cells(targcol).Value            'name of table to be loaded in
            s = load_replace_mask(t0, load_options_mult.schema, t)
            r.Cells(srccol).Value = s
        Next
    End Sub
    Private Sub CheckSourceTablesExist(Optional DoNotChangeSelection As Boolean = False)
        'goes through grid, and highlights any tables which do not exist
        'what it actually does is change the selection flag if necessary
        Dim st As String, sn As String, srcstr As String, targcol As Int16
        Dim b As Boolean, b2 As Boolean, b3 As Boolean, found As Boolean, r As Xceed.Grid.DataRow, actualname As String
        Try
            If load_options_mult.source_type = "T" Then
                b = Object.Equals(load_options_mult.db, load_options_mult.source_db) And (txtschema1.Text = txtschema2.Text)           'set flag if tables are in the same schema
            Else
                b = False
            End If
            ' In create-table mode column 1 holds names derived from the sources and is checked
            ' against the existing target tables. Otherwise column 2 holds derived source names
            ' and is checked against source_coll. targcol here is the column being checked and
            ' highlighted.
            If chkcreate.Checked Then
                targcol = 1
                sn = "Table"
            Else
                targcol = 2
                Select Case load_options_mult.source_type
                    Case "T"
                        sn = "Table"
                    Case "F"
                        sn = "File"
                    Case Else
                        sn = "Worksheet"
                End Select
            End If
            For Each r In xg.DataRows
                ' "Tables are the same" needs both the same name in columns 1 and 2 and the same
                ' database and schema (b). With a file or worksheet source, b is always false.
                b2 = (r.Cells(1).Value = r.Cells(2).Value)          'set flag if tables have the same name
                srcstr = r.Cells(targcol).Value
                st = ""                         'comments to be shown on the grid
                b3 = False                       'set true if table/file/worksheet is missing
                actualname = ""
                If chkcreate.Checked Then           'check if the source table is present in the target collection, and if the case of the name has changed
                    found = SourceTableExists(target_coll, srcstr, actualname)
                    If actualname <> "" Then            'resets the name it it's changed
                        r.Cells(1).Value = actualname
                    End If
                Else                'check if the source table is present in the source collection, and if the case of the name has changed
                    found = SourceTableExists(source_coll, srcstr, actualname)
                    If actualname <> "" Then r.Cells(2).Value = actualname              'resets the name it it's changed
                End If
                ' The Tag holds whether the name was found. In create-table mode it is overwritten
                ' further down with the opposite flag (true when the table is missing and will be
                ' created), unless DoNotChangeSelection is set.
                r.Cells(0).Tag = found
                If found Then
                    If b2 And b Then
                        st = "Tables are the same"
                    Else
                        If load_options_mult.create_table_mode And base_loadopt.drop_table Then st = "Table will be dropped and created"
                    End If
                Else
                    st = sn & " does not exist"
                    If load_options_mult.create_table_mode Then st = st & " - will be created"
                    b3 = True
                End If
                If st = "" Then
                    r.Cells(targcol).ResetBackColor()
                    r.Cells(3).Value = ""
                    If Not DoNotChangeSelection Then r.Cells(0).Value = True
                Else
                    r.Cells(targcol).BackColor = Color.Yellow
                    r.Cells(3).Value = st
                    ' In create-table mode a row with any comment stays ticked, because missing
                    ' tables are meant to be created. In normal mode it is unticked, so missing
                    ' sources are skipped by default.
                    If Not DoNotChangeSelection Then r.Cells(0).Value = chkcreate.Checked            'set the cell to 'selected' if it's -in- table creation mode
                End If
                r.Cells(3).ResetBackColor()
                If chkcreate.Checked Then
                    If Not DoNotChangeSelection Then r.Cells(0).Tag = b3                         'true if source table is to be created
                End If
            Next
            st = ""
            If Not CheckSourceOK(st, True) Then
                statmsg.Text = st
            Else
                GridSelectedMsg(statmsg, xg)
            End If
            If chkshowsel.Checked And Not DoNotChangeSelection Then ShowSelected(True)      'show only the selected entries
            GridSetColWidth(xg, 1000)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtmask_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmask.TextChanged
        If loading_grid Then Exit Sub
        SetSourceTableNamesFromMask()
        'a change in the mask will have set the name of the table to be loaded
        'for each table, need to to check if the source table exists now, and set the status flag to 'green-light' load
        CheckSourceTablesExist()
    End Sub
    Private Sub btnsel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsel1.Click
        prompt_for_target_database()
    End Sub
    Function SourceTableExists(tablistcoll As Collection, tabname As String, ByRef ActualTableName As String) As Boolean
        'tablistcoll is a collection of source files/tables/worksheets etc.
        'tabname is the name of a (target) table to be loaded in
        'tablistcoll is source_coll or target_coll
        'returns true if the tables is present in tablistcoll
        'if not present, returns false
        'if true, the case of the table name may have changed, and the new case returned in ActualTableName
        'this is important because it affects the load order of the tables
        Dim tab As String
        ActualTableName = ""
        ' A missing collection means no source details yet, so every name counts as absent.
        If tablistcoll Is Nothing Then Return False
        For Each tab In tablistcoll
            ' The comparison ignores case and the first match wins. Example: "orders" against a
            ' collection holding "ORDERS" returns true with ActualTableName "ORDERS".
            If tab.ToLower = tabname.ToLower Then
                ActualTableName = tab
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub txtfilter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.Enter
        Try
            ' "Filter objects" is a placeholder. It is removed on entry, restored on leaving when
            ' the box is empty, and ignored when the grid loads.
            If txtfilter.Text = "Filter objects" Then txtfilter.Text = ""
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtfilter_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.Leave
        If txtfilter.Text = "" Then txtfilter.Text = "Filter objects"
    End Sub
    Private Sub txtfilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        ' The colour is updated before the loading_grid check, so a restored filter is coloured
        ' too.
        SetFilterColour(txtfilter, "Filter")
        If loading_grid Then Exit Sub
        xgsel.ResetSelection()
        load_options_mult.filter = txtfilter.Text          'set the filter
        do_filter_xg(txtfilter.Text, xg, statmsg, 1, False, "object")
        If chkshowsel.Checked Then ShowSelected(True)
        GridSelectedMsg(statmsg, xg)
    End Sub
    Private Function GenerateScript() As Collection
        'returns a collection of 'load' options containing all the tables to be loaded
        Dim coll As Collection, r As Xceed.Grid.DataRow, loadstr As String, options As AQTLoadOptions, loadtable As String
        coll = New Collection()
        ' SaveOptions runs before the Try, so a failure there propagates to the caller instead of
        ' yielding an empty script.
        SaveOptions()           'in case the user has changed any options
        Try
            ' Go through the DataGrid and generate an options structure for each 
            ' of the checked entries.
            For Each r In xg.DataRows
                If r.IsBeingEdited Then r.EndEdit()
                If r.Cells(0).Value And r.Visible Then
                    options = New AQTLoadOptions(False)          'create a new loadoptions structure
                    ' Copy the base options into our new structure and update 
                    ' values that differ between tables
                    options = base_loadopt.Clone()
                    ' The cloned options are kept on the row. CurrentRowChanged and showfile later
                    ' read report counts and file names from r.Tag.
                    r.Tag = options
                    ' Set the base load options
                    'dbname = the target database and schema (load into)
                    'tname - the name of the target table
                    'src = the name of the source table
                    If load_options_mult.create_table_mode Then
                        loadtable = r.Cells(2).Value        'need to decide whether to change column names!
                    Else
                        loadtable = r.Cells(1).Value
                    End If
                    load_data_set_load_options(load_options_mult, options, loadtable, target_coll)
                    loadstr = options.ToString()
                    loadstr = load_data_replace_tname(load_options_mult.db, loadstr, options.Tname)
                    coll.Add(loadstr)
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
        Return coll
    End Function

    Private Sub btnscript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrpt.Click
        'shows the load report file
        If Not fileexists(txtreportfile.Text) Then
            MsgBox("File does not exist")
            Exit Sub
        End If
        show_file(txtreportfile.Text, Me)
    End Sub
    Private Sub LoadOptions(loadoptionstring As String)
        Try
            grid_setup_xg(xgopts, True, True, "simple")
            grid_setcols_xg(xgopts, "Option,Value", "400,400", False, "s,s", "", "t,f", True)
            ' Make the options column read-only
            xgopts.Columns(0).Fixed = True
            ' a dummy set of base load options - used to populate the options grid with the 
            ' appropriate options to start with
            base_loadopt = New AQTLoadOptions(True)           'create a load options structure for a single table
            ' These two defaults are set before FromString, so a saved string can override them.
            base_loadopt.create_table_prompt = False
            base_loadopt.xl_use_native = True
            'Set the base load options
            'Any changes in the options dialog will be stored in this and copied to
            'each of the copies for the individual tables later
            If Not loadoptionstring = "" Then base_loadopt.FromString(loadoptionstring, False)        'set using AQTLoadOptionsMult load options
            'set database specific options
            If base_loadopt.colfunctions.Count = 0 Then set_db_load_options(load_options_mult.db, base_loadopt)
            LoadOptionGrid()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub LoadOptionGrid()
        Dim ff As Int16, s As String, mode_str As String = "c"
        xgopts.DataRows.Clear()                              'reload the options grid
        LoadOptionGridOne(xgopts, "Maximum rows to load (0=no limit)", base_loadopt.numrows, 18, "")
        LoadOptionGridOne(xgopts, "Delete table contents before loading?", base_loadopt.delete_contents, 1, mode_str)
        options_coll0 = New Collection          'used to map options to the actual parameter values
        options_coll0.Add("load")
        options_coll0.Add("load_update")
        options_coll0.Add("update")
        ' Mode is zero-based and options_coll0 is one-based. Mode 0 shows "load", 1 shows
        ' "load_update", 2 shows "update". Any other Mode value is shown as "load".
        ff = base_loadopt.Mode + 1
        If ff < 1 Or ff > 3 Then ff = 1         '1 for insert, 2 for update, or 3 for update+insert
        s = options_coll0.Item(ff)
        LoadOptionGridOne(xgopts, "Load Mode", s, 2, "d", options_coll0)
        LoadOptionGridOne(xgopts, "Load using Insert Statements?", base_loadopt.insert_mode, 3, mode_str)              'allow Insert
        LoadOptionGridOne(xgopts, "Use Bulk Insert?", base_loadopt.use_bulk_insert, 31, mode_str)         'allow Bulk Insert (select col1,col2 union all select...)
        LoadOptionGridOne(xgopts, "Max rows per Insert?", base_loadopt.bulk_statement_limit, 32)         'allow Bulk Insert (select col1,col2 union all select...)
        LoadOptionGridOne(xgopts, "Update using Update Statements?", base_loadopt.update_mode, 4, mode_str)               'allow update
        LoadOptionGridOne(xgopts, "Error File", base_loadopt.reportfile, 5)
        LoadOptionGridOne(xgopts, "Write Duplicate Rows to", base_loadopt.dupfile, 6)
        LoadOptionGridOne(xgopts, "Continue after duplicate row errors?", base_loadopt.dup_continue, 7, mode_str)          'dup options
        LoadOptionGridOne(xgopts, "Number of dup errors before stopping", base_loadopt.dup_stopafter, 8)
        LoadOptionGridOne(xgopts, "When stop - Commit or Rollback?", base_loadopt.dup_commit, 9, mode_str)
        LoadOptionGridOne(xgopts, "Write Error rows to", base_loadopt.errorfile, 10)    'error options
        LoadOptionGridOne(xgopts, "Continue after errors?", base_loadopt.err_continue, 11, mode_str)
        LoadOptionGridOne(xgopts, "Number of errors before stopping", base_loadopt.err_stopafter, 12)
        LoadOptionGridOne(xgopts, "When stop - Commit or Rollback?", base_loadopt.err_commit, 13, mode_str)
        LoadOptionGridOne(xgopts, "For Sybase/SQL Server, use IDENTITY INSERT", base_loadopt.identity_insert, 14, mode_str)
        LoadOptionGridOne(xgopts, "Commit frequency ", base_loadopt.rows_before_commit, 16)         'rows loaded between commits
        LoadOptionGridOne(xgopts, "For Oracle, use TO_DATE?", base_loadopt.todate, 17, mode_str)        'whether to convert dates to TO_DATE
        LoadOptionGridOne(xgopts, "Column Type Mapping", base_loadopt.type_mapping, 27)
        ' Five rows are always added, numbered 101 to 105, whether or not that many column
        ' functions exist. Example: "date;date(d)" shows type date with function date(d).
        For ff = 1 To 5
            If ff <= base_loadopt.colfunctions.Count Then
                Dim colfunc As String, colname As String
                colname = CType(base_loadopt.colfunctions.Item(ff), AQTLoadOptions.colfunction_type).coltype           'column names and their functions
                colfunc = CType(base_loadopt.colfunctions.Item(ff), AQTLoadOptions.colfunction_type).colfunction           'column names and their functions
                If colname <> "" And colfunc <> "" Then s = colname & ";" & colfunc
            Else
                s = ""
            End If
            LoadOptionGridOne(xgopts, "Column Function" & ff, s, 100 + ff)           'column names and their functions
        Next
        LoadOptionGridOne(xgopts, "Ignore blank lines (when loading files)?", base_loadopt.ignoreblank, 19, mode_str)
        LoadOptionGridOne(xgopts, "Treat zero-length strings as NULL (when loading files)?", base_loadopt.nullifblank, 20, mode_str)
        LoadOptionGridOne(xgopts, "Truncate char columns to col length?", base_loadopt.truncate_strings, 33, mode_str)       'strip strings which exceed col length
        LoadOptionGridOne(xgopts, "Report on column truncation?", base_loadopt.truncate_string_report, 34, mode_str)       'write a report on strings which exceed col length
        LoadOptionGridOne(xgopts, "Right-trim string values?", base_loadopt.right_trim_strings, 35, mode_str)       'right-trim string values
        LoadOptionGridOne(xgopts, "Replace commas with fullstops for numeric values?", base_loadopt.convert_comma_to_dec, 36, mode_str)     'replace "," with "." for numeric values
        LoadOptionGridOne(xgopts, "Remove commas from numeric values?", base_loadopt.remove_commas, 37, mode_str)     'remove "," from numeric values
        LoadOptionGridOne(xgopts, "Review Create Table stmt (create-table mode only)?", base_loadopt.create_table_prompt, 21, mode_str)           'review each table before creating
        LoadOptionGridOne(xgopts, "Drop Tables before Creating (create-table mode only)?", base_loadopt.drop_table, 24, mode_str)
        If base_loadopt.create_scan_rows = -1 Then s = "" Else s = base_loadopt.create_scan_rows.ToString
        LoadOptionGridOne(xgopts, "Rows to Scan (create-table mode only)?", s, 29)
        LoadOptionGridOne(xgopts, "Tablespace name (when creating tables)", base_loadopt.tablespace_name, 22, "")
        LoadOptionGridOne(xgopts, "Database name (when creating DB2 z/OS tables)", base_loadopt.database_name, 30, "")
        LoadOptionGridOne(xgopts, "Use Native Excel interface", base_loadopt.xl_use_native, 23, mode_str)      'true if native Excel interface used
        LoadOptionGridOne(xgopts, "Format Excel date values as yyyy-mm-dd", base_loadopt.format_dates, 28, mode_str)
    End Sub
    Private Sub SaveOptions()
        'set the variables based on the 'options' grid
        Dim a As Int16, options As String, colname As String = "", funcname As String = "", i As Int16
        Dim colfunc As AQTLoadOptions.colfunction_type
        ' The column functions are rebuilt only from rows 101 to 105. A row missing either part of
        ' "type;function" is dropped, so clearing a cell removes that function.
        base_loadopt.colfunctions.Clear()
        ' Clearing the current row before the cells are read makes a value still being edited
        ' reach Cells(1).Value.
        xgopts.CurrentRow = Nothing
        For Each r As Xceed.Grid.DataRow In xgopts.DataRows
            ' The Tag is the option number given to LoadOptionGridOne in LoadOptionGrid. Adding a
            ' grid row needs a matching Case here, or its edits are never stored.
            a = r.Tag               'a is the option being set (links options name to the actual structure)
            options = r.Cells(1).Value
            base_loadopt.source_type = load_options_mult.source_type        'just to be certain this is set
            Select Case a
                Case 1
                    base_loadopt.delete_contents = is_yes(options)
                Case 2          'load mode - insert, update or update+insert
                    ' This inverts the mapping above: index 1 gives Mode 0. If the cell text
                    ' matches no entry, Mode keeps its previous value.
                    For i = 1 To options_coll0.Count           'options_coll0 is the list of possible load modes
                        If options_coll0.Item(i) = options Then base_loadopt.Mode = i - 1          'returns the index
                    Next
                Case 3
                    base_loadopt.insert_mode = is_yes(options)
                Case 4
                    base_loadopt.update_mode = is_yes(options)
                Case 5
                    base_loadopt.reportfile = options
                Case 6
                    base_loadopt.dupfile = options
                Case 7
                    base_loadopt.dup_continue = is_yes(options)
                Case 8
                    base_loadopt.dup_stopafter = options
                Case 9
                    base_loadopt.dup_commit = is_yes(options)
                Case 10
                    base_loadopt.errorfile = options
                Case 11
                    base_loadopt.err_continue = is_yes(options)
                Case 12
                    base_loadopt.err_stopafter = options
                Case 13
                    base_loadopt.err_commit = is_yes(options)
                Case 14                 'whether identity insert is on (Sybase/SQL Server)
                    base_loadopt.identity_insert = options
                Case 16
                    base_loadopt.rows_before_commit = options
                Case 17
                    base_loadopt.todate = is_yes(options)
                Case 18
                    ' A non-numeric entry leaves numrows unchanged and only shows a message, so
                    ' the save still goes ahead with the old value.
                    If IsNumeric(options) Then
                        base_loadopt.numrows = Val(options)
                    Else
                        MsgBox("Maximum Rows is not numeric")
                    End If
                Case 19
                    base_loadopt.ignoreblank = is_yes(options)
                Case 20
                    base_loadopt.nullifblank = is_yes(options)
                Case 21
                    base_loadopt.create_table_prompt = is_yes(options)
                Case 22
                    base_loadopt.tablespace_name = options
                Case 23
                    base_loadopt.xl_use_native = is_yes(options)
                Case 24
                    base_loadopt.drop_table = is_yes(options)
                Case 27
                    base_loadopt.type_mapping = options
                Case 28
                    base_loadopt.format_dates = is_yes(options)
                Case 29
                    ' A blank cell is stored as -1, which LoadOptionGrid shows as blank again.
                    If options = "" Then
                        base_loadopt.create_scan_rows = -1
                    ElseIf IsNumeric(options) Then
                        base_loadopt.create_scan_rows = Val(options)
                    Else
                        MsgBox("Scan Rows is not numeric")
                    End If
                Case 30
                    base_loadopt.database_name = options
                Case 31
                    base_loadopt.use_bulk_insert = is_yes(options)
                Case 32
                    base_loadopt.bulk_statement_limit = Val(options)
                Case 33
                    base_loadopt.truncate_strings = is_yes(options)
                Case 34
                    base_loadopt.truncate_string_report = is_yes(options)
                Case 35
                    base_loadopt.right_trim_strings = is_yes(options)
                Case 36
                    base_loadopt.convert_comma_to_dec = is_yes(options)
                Case 37
                    base_loadopt.remove_commas = is_yes(options)
            End Select
            If a > 100 And a <= 105 Then                 'processing column names and their functions
                split_two(options, ";", colname, funcname, True)
                If colname <> "" And funcname <> "" Then
                    colfunc = New AQTLoadOptions.colfunction_type
                    colfunc.coltype = colname
                    colfunc.colfunction = funcname
                    base_loadopt.colfunctions.Add(colfunc)
                End If
            End If
        Next
        ' Every call persists the options under "loadoptM". setvars reads this back when the form
        ' next opens.
        Save_Setting("Settings", "loadoptM", base_loadopt.ToString())        'save to registry (in 'Settings' key)
    End Sub

    Private Sub btnload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnload.Click
        Dim r As Xceed.Grid.DataRow, emess As String
        Dim nitems As Integer, nrows As Int16, n As Collection, r1 As Xceed.Grid.DataRow, st As String, loadobj As AQTMultObjects.objlist
        Try
            r = Nothing
            r1 = Nothing
            st = ""
            nitems = 0
            nrows = 0
            emess = ""
            ' Both flags are shared with load_data_mult and are cleared before each run, so an
            ' earlier abort or pause does not end the new one.
            pause = False               'whether to pause the load - gets set by the user clicking the 'pause' button on the output screen
            abort = False               'whether to abort the load
            ' check_options is false here, so the drop-table note does not block the load. The
            ' user is asked about it below instead.
            If Not CheckSourceOK(emess, False) Then
                MsgBox(emess)
                Exit Sub
            End If
            If Not GridCheckSelected(xg) Then Exit Sub              'make sure we've got at least one table selected
            If target_coll_needs_refreshing Then get_target_coll(True)            'refresh the target collection if necessary
            set_options()                   'set the options from the screen
            If load_options_mult.create_table_mode And base_loadopt.drop_table Then
                If MsgBox("Warning: your existing tables will be dropped. Do you want this to proceed?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            emess = load_options_mult.InitializeReport()        'initialize the report file
            If emess <> "" Then
                MsgBox(emess)
                Exit Sub
            End If
            set_buttons(True)
            set_cols_vis(True)                      'make sure the extra fields (error, dups, err etc) are showing
            ' The comments column is widened to 180 when it is under 170, to make room for load
            ' messages.
            If xg.Columns(3).Width < 170 Then xg.Columns(3).Width = 180
            ' Go through the DataGrid and generate an options structure for each 
            ' of the checked entries.

            n = New Collection()

            ' Rows are taken in the grid's current sort order, which becomes the load order. Only
            ' rows that are both ticked and visible are loaded.
            For Each r In xg.GetSortedDataRows(True)
                If r.IsBeingEdited Then r.EndEdit()
                If r.Cells(0).Value And r.Visible Then
                    If r1 Is Nothing Then r1 = r
                    loadobj = New AQTMultObjects.objlist()
                    If load_options_mult.create_table_mode Then
                        ' In create-table mode the object is named from column 2, the source.
                        ' Otherwise it is named from column 1, the target table.
                        loadobj.objname = r.Cells(2).Value
                    Else
                        loadobj.objname = r.Cells(1).Value
                    End If
                    loadobj.dr = r
                    n.Add(loadobj)
                End If
            Next
            ' After a pause the selection saved for "Select tables used in last load" is kept. The
            ' next run then resumes without overwriting it with the remaining rows.
            If Not has_been_paused Then
                SaveCheckedItems(xg)
            End If
            running_load = True
            load_data_mult(n, load_options_mult, statmsg, target_coll, statload, Nothing)
            r1 = xg.CurrentRow
            xg.CurrentRow = Nothing
            menlast.Enabled = True              'allow the user to select the tables last loaded
            ' If the user paused this run, has_been_paused stays true until a run completes
            ' without pause.
            If Not pause Then                  'reset to show selected and no selections
                has_been_paused = False
            End If
            ' Tables may have been created, so the target list is refreshed at the start of the
            ' next load.
            If load_options_mult.create_table_mode Then target_coll_needs_refreshing = True
        Catch ex As Exception
            err_msg_simple("dbaloadM > btnload: ", ex.Message)
        End Try
        ' This runs even if the load raised an exception, so the form can always be closed and
        ' used again afterwards.
        running_load = False
        set_buttons(False)                  'reset the buttons
    End Sub
    Private Sub btnabort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnabort.Click
        abort = True
    End Sub

    Private Sub btnpause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnpause.Click
        pause = True
        has_been_paused = True
    End Sub
    Sub set_buttons(running As Boolean)
        'set load/abort/reset and pause buttons
        btnload.Enabled = Not running
        btnrpt.Enabled = Not running
        btnclose.Enabled = Not running
        btnabort.Visible = running                      'abort button is only visible when load is running
        btnpause.Visible = running                      'pause button is only visible when load is running
        btnreset.Enabled = Not running
    End Sub
    Private Sub xg_CurrentCellChanged(sender As Object, e As EventArgs) Handles xg.CurrentCellChanged
        Try
            ' Holding Shift extends the highlight from the anchor cell. Any other move starts a
            ' new highlight at the current cell.
            If My.Computer.Keyboard.ShiftKeyDown Then
                xgsel.EndSelection()
            Else
                xgsel.StartSel()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub xg_CurrentRowChanged(sender As Object, e As EventArgs) Handles xg.CurrentRowChanged
        ' -enable the show report button if there's a report to view (report for the selected row)
        ' -set the message box to show the message for the selected row
        Dim dr As Xceed.Grid.DataRow, loadopt As AQTLoadOptions, hasrows As Boolean = False
        Try
            dr = xg.CurrentRow
            If dr IsNot Nothing Then
                ' The results panel appears only for rows that carry load options and a comment.
                ' Reset clears both.
                If dr.Tag IsNot Nothing And dr.Cells(3).Value <> "" Then
                    'command was executed
                    hasrows = True
                    ' The full message is kept in the Tag of column 8, not in a cell value.
                    lblmsg.Text = clean_text(dr.Cells(8).Tag)       'the message field
                    loadopt = dr.Tag
                    btnreport.Enabled = loadopt.report_rows_written > 0                'activate the rows written button
                    btnerr.Enabled = loadopt.error_rows_written > 0                'activate the rows written button
                    btndup.Enabled = loadopt.dup_rows_written > 0                'activate the rows written button
                End If
            End If
            ' Viewing a file only applies to file sources. For other source types the button state
            ' is left as it is.
            If load_options_mult.source_type = "F" Then
                btnviewfile.Enabled = (dr IsNot Nothing)
            End If
            sc.Panel2Collapsed = Not hasrows
            If hasrows Then sc.Panel2MinSize = Panel1.Height
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnreport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreport.Click
        showfile(0)
    End Sub
    Sub showfile(index As Int32)
        'show the error file, dup file or report file (0=report file, 1=error rows, 2=dup rows
        Dim dr As Xceed.Grid.DataRow, loadopt As AQTLoadOptions, f As String
        Try
            dr = xg.CurrentRow
            If dr Is Nothing OrElse dr.Tag Is Nothing Then Exit Sub
            loadopt = dr.Tag
            Select Case index
                Case 0
                    ' Index 0 selects the report, 1 the error rows, and any other value the
                    ' duplicate rows.
                    f = loadopt.actual_reportfile
                Case 1
                    f = loadopt.actual_errorfile
                Case Else
                    f = loadopt.actual_dupfile
            End Select
            view_file(f, Me)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnerr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnerr.Click
        showfile(1)
    End Sub
    Private Sub btndup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndup.Click
        showfile(2)
    End Sub
    Private Sub btnreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreset.Click
        ' Reset everything to the original state and untick the entries
        ' on the table list.
        Dim i As Int16
        Try
            For Each r As Xceed.Grid.DataRow In xg.DataRows
                r.Cells(0).Value = True
                r.Cells(3).Value = ""
                For i = 3 To 7
                    r.Cells(i).Value = Nothing
                    r.Cells(i).ResetBackColor()
                Next
                ' Clearing both Tags removes the row colour coding and detaches the row from its
                ' last load options, so the results panel stays hidden.
                r.Cells(4).Tag = Nothing            'so the records aren't colour coded
                r.Tag = Nothing                     'no relationship to loadopt
            Next
            set_cols_vis(False)
            sc.Panel2Collapsed = True
            btnreport.Enabled = False
            ' Forced refresh, because a load may have created tables since the list was read.
            get_target_coll(True)
            CheckSourceTablesExist()        'make sure the tables exist
            ' Rows are first re-ticked and rechecked, then the selection saved at the last load
            ' start is restored.
            SetCheckedItems(xg)
            GridSelectedMsg(statmsg, xg)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub menviewopt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menviewopt.Click
        If Not GridCheckSelected(xg) Then Exit Sub              'make sure we've got at least one table selected
        set_options()
        msg_box(load_options_mult.ToString(), Me, "Load Options")
    End Sub
    Private Sub mensaveopt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensaveopt.Click
        'save the options to a file
        Dim t As String, fn As String
        On Error GoTo L0
        If Not GridCheckSelected(xg) Then Exit Sub              'make sure we've got at least one table selected
        set_options()
        fn = get_save_file_name(load_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv", 2, "")
        If fn = "" Then
            Exit Sub
        End If
        load_filename = fn
        t = load_options_mult.ToString()
        save_to_file(fn, t)
        Exit Sub
L0:
    End Sub
    Private Sub menopenopt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menopenopt.Click
        'get load options from a file
        Dim s As String, fn As String, mess As String = ""
        On Error GoTo L0
        fn = get_open_file_name(load_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt")
        ' The chosen name is remembered as the default for the next open or save dialog.
        load_filename = fn
        s = get_file_text(fn, mess)
        If Not mess = "" Then
            MsgBox(mess)
            Exit Sub
        End If
        mess = load_options_mult.FromString(s)
        If Not mess = "" Then
            MsgBox(mess)
            Exit Sub
        End If
        set_screen_variables_from_options()
        statmsg.Text = "Load spec retrieved OK"
        Exit Sub
' Any error while reading or applying the file lands here, and the screen is not refreshed.
L0:
        MsgBox("Note: file in invalid format. Will not be loaded.")
    End Sub
    Sub set_options()
        'reset load_options_mult and load_options based on what's showing on the screen
        ' Copy the load options from the UI into each copy of load_options (the individual options
        ' for each table
        Dim numgridentries As Int32, numentriesshown As Int32, selcol As Int16, visible_tables As Boolean
        Dim cr As Xceed.Grid.DataRow, t As String
        Dim onecol As Collection
        SaveOptions()           'in case the user has changed any options
        'db and schema are set based on the selection from the list of schemas
        'dbname and schema are set in setvars() / dbaloadM_Load to
        'the database and schema of the table being right-clicked on
        'if we change them, we can generate a script to load in to another database
        With load_options_mult
            .dbname = txtdbs1.Text
            .source_dbname = txtdbs2.Text
            .schema = txtschema1.Text
            .source_schema = txtschema2.Text
            .filter = txtfilter.Text
            .match_tables = txtmask.Text
            ' Only the options after the source-type prefix are stored, so one saved set applies
            ' whatever the source type.
            .loadopts = base_loadopt.ToString.Substring(11)          'this strips the leading characters which set the source type
            'this means that the current loaded options for the source tpe are copied to the other source types
            .report_filename = txtreportfile.Text
            .directory = txtdir.Text
            .filetype = txtftype.Text
            .delim = txtdelim.Text
            .excel_filename = txtxlfile.Text
            Select Case .source_type
                Case "F"
                    ' Files use their own header checkbox, and tables and worksheets share
                    ' chknames2. On restore both are set from the same value.
                    .first_line_has_colnames = chknames1.Checked
                Case Else
                    .first_line_has_colnames = chknames2.Checked
            End Select
            .create_table_mode = chkcreate.Checked
            ' The index follows the combo order: 0 No, 1 Prompt, 2 Yes.
            .show_report_file = cmbshowrpt.SelectedIndex
        End With
        'a script is a combination of these fields and the load string stored against each table in the table grid
        'form the list of tables to be loaded
        numgridentries = 0              'the number of entries in the grid
        numentriesshown = 0             'number of entries visible/displayed/shown in the grid
        For Each cr In xg.DataRows
            If cr.IsBeingEdited Then cr.EndEdit()
            If cr.Visible Then
                numentriesshown += 1
                If cr.Cells(0).Value Then
                    numgridentries += 1
                End If
            End If
        Next
        load_options_mult.include_tables = Nothing             'initialise to no tables in the include and exclude lists
        load_options_mult.exclude_tables = Nothing
        If load_options_mult.create_table_mode Then selcol = 2 Else selcol = 1                  'selcol is the column which gets selected (Table being load from, or Table being loaded to)
        ' The include/exclude choice keeps the stored list short. Example: with 10 visible rows
        ' and 3 ticked, 3 <= 10/2, so the 3 ticked names become include_tables. With 8 ticked, 8 >
        ' 5, so the 2 unticked names become exclude_tables. When every visible row is ticked, both
        ' lists stay Nothing.
        If numgridentries <> numentriesshown Then                  'if all tables are selected, then all tables will be brought back. No need to specify exclude or include tables
            'all tables aren't selected, so decide whether to specify which objects are selected
            'or which ones are not selected, based on which set is smaller
            visible_tables = numgridentries <= numentriesshown / 2
            onecol = New Collection
            For Each cr In xg.DataRows
                If cr.Visible Then
                    If (cr.Cells(0).Value And visible_tables) Or (Not cr.Cells(0).Value And Not visible_tables) Then       'tables are visible
                        ' Names are taken from column 2 in create-table mode and column 1
                        ' otherwise, in the case the target database uses. Hidden rows never enter
                        ' either list.
                        t = format_col_name(load_options_mult.db, cr.Cells(selcol).Value, False, True)            'the name of the table being loaded, in the database's case
                        onecol.Add(t)
                    End If
                End If
            Next
            If visible_tables Then
                load_options_mult.include_tables = onecol               'these tables are to be included
            Else
                load_options_mult.exclude_tables = onecol               'these tables are to be excluded
            End If
        End If
    End Sub
    Private Sub set_screen_variables_from_options()
        Dim allnodes As Collection, mess As String
        Try
            ' loading_grid stays true while the fields are restored. This stops the mask, filter
            ' and create-mode handlers from reloading the grid, and makes SetSourceType only
            ' switch panels. It is cleared again after the Catch, so an exception cannot leave it
            ' set.
            loading_grid = True
            With load_options_mult
                txtdbs1.Text = .dbname
                txtschema1.Text = .schema
                txtdbs2.Text = .source_dbname
                txtschema2.Text = .source_schema
                If .filter = "" Then txtfilter.Text = "Filter objects" Else txtfilter.Text = .filter
                txtmask.Text = .match_tables
                txtreportfile.Text = .report_filename
                chkcreate.Checked = .create_table_mode
                cmbshowrpt.SelectedIndex = .show_report_file
                ' The options are read into base_loadopt from the script's loadopts.
                LoadOptions(load_options_mult.loadopts)                     'set general load options (not col functions or options specific to source type)
            End With
            mess = load_options_mult.SetDatabases()             'correctly resets the connection information
            If mess <> "" Then MsgBox(mess)
            If load_options_mult.db Is Nothing Then txtdbs1.Text = ""
            If load_options_mult.source_db Is Nothing Then txtdbs2.Text = ""
            txtdir.Text = load_options_mult.directory
            txtftype.Text = load_options_mult.filetype
            txtdelim.Text = load_options_mult.delim
            chknames1.Checked = load_options_mult.first_line_has_colnames
            chknames2.Checked = load_options_mult.first_line_has_colnames
            allnodes = get_all_nodes(tv)
            For Each n As TreeNode In allnodes
                ' Setting SelectedNode raises AfterSelect and so SetSourceType. While loading_grid
                ' is true, that only sets source_type and panel visibility.
                If n.Tag = load_options_mult.source_type Then tv.SelectedNode = n      'just have to set the selected node
            Next
            loading_grid = False
            If Not (load_options_mult.include_tables Is Nothing) Or Not (load_options_mult.exclude_tables Is Nothing) Then
                For Each r1 As Xceed.Grid.DataRow In xg.DataRows
                    ' A restored include or exclude list re-ticks rows by the name in column 2 in create-table mode, otherwise column 1.
                    r1.Cells(0).Value = load_options_mult.ShowTable(r1.Cells(If(load_options_mult.create_table_mode, 2, 1)).Value)
                Next
            End If
        Catch ex As Exception
        End Try
        loading_grid = False
    End Sub
    Private Sub btnselfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselfile.Click
        Dim s As String
        s = get_save_file_name(txtreportfile.Text, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt", 2, "Select Report File")
        If s <> "" Then txtreportfile.Text = s
    End Sub
    Private Sub menscript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menscript.Click
        Dim a As String, sl As Collection, s2 As String
        Try
            If Not GridCheckSelected(xg) Then Exit Sub              'make sure we've got at least one table selected
            If load_options_mult.db Is Nothing Or load_options_mult.source_db Is Nothing Then
                MsgBox("You need to specify the Source database")
                Exit Sub
            End If
            a = ""
            sl = GenerateScript()           'the collection
            words_count = sl.Count
            For Each s2 In sl
                a &= s2 & vbNewLine
            Next
            If Not a = "" Then
                msg_box(a, Me, "Load Script")
            Else
                MsgBox("No tables selected")
            End If
        Catch ex As Exception
            err_msg_simple("dbaloadM > menscript: ", ex.Message)
        End Try
    End Sub
    Sub set_cols_vis(ByVal vis As Boolean)
        'set the columns which are only included once the load has started
        For i As Int16 = 4 To 7
            xg.Columns(i).Visible = vis
        Next
    End Sub
    Private Sub btnseldir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnseldir.Click
        txtdir.Text = get_directory("Select Directory for Files being loaded from", txtdir.Text)
        load_options_mult.directory = txtdir.Text
        ChangeSource()
    End Sub
    Private Sub btnselxl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselxl.Click
        Dim s As String
        s = get_open_file_name(txtxlfile.Text, "Excel Files (*.xlsx,*.xlsm,*.xlsb, *.xls)|*.xlsx;*.xlsm;*.xlsb;*.xls", 1, "Select Excel File")
        If s <> "" Then            'a file was selected
            txtxlfile.Text = s
            load_options_mult.excel_filename = s
            ChangeSource()
        End If
    End Sub
    Private Sub ChangeSource()
        get_source_coll(False)
        ' In create-table mode the rows themselves come from the source, so the whole grid is
        ' rebuilt. Otherwise only the derived source-name column changes.
        If load_options_mult.create_table_mode Then
            LoadTablesGrid()            'load each of the tables in the database/schema which match the mask
        Else
            SetSourceTableNamesFromMask()
        End If
        CheckSourceTablesExist()
    End Sub
    Sub SetSourceType(stype As String, Optional PromptIfMissing As Boolean = True)
        'set the type of the source objects (T=tables, F=files, X=Excel worksheets) and show the matching panel
        load_options_mult.source_type = stype
        ' Panel visibility is set before the loading_grid check, so restoring a script shows the
        ' right panel without reloading collections.
        PanelT.Visible = (stype = "T")
        PanelF.Visible = (stype = "F")
        PanelX.Visible = (stype = "X")
        If loading_grid Then Exit Sub
        get_source_coll(PromptIfMissing)
        ChangeSource()
    End Sub
    Sub get_source_coll(PromptIfMissing As Boolean)
        'get the collection of source objects (tables, files or worksheets)
        Dim sname As String, msg As String
        ' Reset first, so missing source details leave source_coll as Nothing. SourceTableExists
        ' then reports every row as not found.
        source_coll = Nothing
        statmsg.Text = ""
        Select Case load_options_mult.source_type
            Case "T"
                If load_options_mult.source_db Is Nothing Then
                    ' A successful prompt runs ChangeSource, which calls back here with
                    ' PromptIfMissing false and fills source_coll. The block below runs only when
                    ' the prompt was cancelled.
                    If PromptIfMissing Then prompt_for_source_database()
                    If load_options_mult.source_db Is Nothing Then
                        If load_options_mult.create_table_mode Then
                            LoadTablesGrid()
                        Else
                            SetSourceTableNamesFromMask()
                        End If
                        CheckSourceTablesExist()
                    End If
                Else
                    source_coll = load_options_mult.GetSourceColl(False)
                End If
                xg.Columns(2).Title = "Table (loading from)"
                sname = "Table"
            Case "F"
                If load_options_mult.directory = "" Then
                    If PromptIfMissing Then btnseldir_Click(Nothing, Nothing)
                Else
                    source_coll = load_options_mult.GetFilesInDirectory()
                End If
                sname = load_options_mult.filetype & " file"
            ' Any type other than T and F is treated as an Excel file.
            Case Else
                If load_options_mult.excel_filename = "" Then
                    If PromptIfMissing Then btnselxl_Click(Nothing, Nothing)
                Else
                    source_coll = load_options_mult.GetWorksheetsInExcelFile(statmsg)
                End If
                sname = "Worksheet"
        End Select
        xg.Columns(2).Title = "Load from " & sname
        msg = ""
        If Not CheckSourceOK(msg, True) Then statmsg.Text = msg
    End Sub
    Sub get_target_coll(refresh As Boolean)
        'get the collection of existing tables in the target database/schema
        target_coll = load_options_mult.GetTargetColl(refresh)
        If refresh Then target_coll_needs_refreshing = False
    End Sub

    Private Sub txtftype_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtftype.Leave
        load_options_mult.filetype = txtftype.Text
        ChangeSource()
    End Sub
    Private Sub ShowSourceObjects(objtype As String)
        'shows the source objects (tables/files/worksheets) which have been selected
        Try
            Dim hdr As String = "", sch As String, s1 As String
            s1 = collection_tostring(source_coll, vbNewLine)
            Select Case objtype
                Case "T"
                    If txtschema2.Text <> "" Then sch = " in schema " & txtschema2.Text Else sch = ""
                    hdr = "Tables" & sch & " in Database " & txtdbs2.Text
                Case "F"
                    hdr = "Files of type " & txtftype.Text & " in directory " & txtdir.Text
                Case "X"
                    hdr = "Worksheets in Excel file " & txtxlfile.Text
            End Select
            msg_box(s1, Me, hdr)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btngoto1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngoto1.Click
        If txtdir.Text <> "" Then OpenDirectoryInExplorer(txtdir.Text)
    End Sub
    Private Sub btngoto2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngoto2.Click
        OpenDirectoryInExplorer(file_dir(txtreportfile.Text))
    End Sub
    Private Sub chkcreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkcreate.CheckedChanged
        btnschema.Visible = chkcreate.Checked
        If Not loading_grid Then
            ' Switching mode swaps which collection supplies the rows, so the grid is always
            ' reloaded and rechecked.
            load_options_mult.create_table_mode = chkcreate.Checked
            LoadTablesGrid()
            CheckSourceTablesExist()
        End If
    End Sub
    Private Sub xg_endedit(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If loading_grid Then Exit Sub
        GridSelectedMsg(statmsg, xg)
    End Sub
    Private Sub btnschema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnschema.Click
        Dim s As String
        Try
            s = InputBox("Specify the Schema name")
            s = Trim(s)
            If s = "" Then Exit Sub
            txtschema1.Text = s
            load_options_mult.schema = s
            get_target_coll(False)
            If Not load_options_mult.create_table_mode Then LoadTablesGrid()
            CheckSourceTablesExist()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub statmsg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles statmsg.TextChanged
        set_toolstrip_color(statmsg)
    End Sub
    Function CheckSourceOK(ByRef msg As String, Optional check_options As Boolean = True) As Boolean
        'checks whether information is sufficient to attempt a load or generate script
        'if anything's missing, returns false
        msg = ""
        If load_options_mult.dbname = "" Or load_options_mult.db Is Nothing Then
            msg = "Note: you need to specify the Load database"
            Return False
        ElseIf load_options_mult.schema = "" And Not load_options_mult.db.dbms_owner = "" Then
            msg = "Note: you need to specify the Load Schema"
            Return False
        End If
        Select Case load_options_mult.source_type
            Case "T"
                If load_options_mult.source_db Is Nothing Then
                    msg = "Note: you need to specify the Source database"
                    Return False
                End If
            Case "F"
                If load_options_mult.directory = "" Then
                    msg = "Note: you need to specify the file Directory"
                    Return False
                End If
            Case "X"
                If load_options_mult.excel_filename = "" Then
                    msg = "Note: you need to specify the Excel file"
                    Return False
                End If
        End Select
        ' When check_options is true, the drop-table note makes this return false. Callers then
        ' show the note instead of the selection count.
        If check_options Then
            msg = CheckOptions()
            If msg <> "" Then Return False
        End If
        Return True
    End Function
    Function CheckOptions() As String
        'returns a message as to whether the options are sufficient for the load to be run
        If load_options_mult Is Nothing Or base_loadopt Is Nothing Then Return ""
        If load_options_mult.create_table_mode And base_loadopt.drop_table Then
            Return "Note: your tables will be dropped prior to being loaded"
        End If
        Return ""
    End Function
    Private Sub tc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tc.SelectedIndexChanged
        Dim s As String
        'if you click the 'Tables' tab (as opposed to the options tab), then redisplay
        If tc.SelectedIndex = 0 Then            'if you are changing to the tables screen
            SaveOptions()           'in case you've changed the options
            ' Options are still saved during a load, but the status bar is left to the load's own
            ' messages.
            If running_load Then Exit Sub                   'no changes in message if load running
            s = CheckOptions()          'check if the options are sufficient for the load to be run and display messages as appropriate
            If s <> "" Then statmsg.Text = s
        End If
    End Sub
    Private Sub menclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menclose.Click
        Close()
    End Sub
    Private Sub chkshowsel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkshowsel.CheckedChanged
        ShowSelected(chkshowsel.Checked)
    End Sub
    Private Sub ShowSelected(showsel As Boolean)
        'if showsel = true, show only the selected and filtered tables/objects
        'if showsel = false, show only filtered tables/objects
        Dim b As Boolean
        Try
            For Each r As Xceed.Grid.DataRow In xg.DataRows
                ' Visibility always follows the filter on column 1. When showsel is set, unticked
                ' rows are hidden as well.
                b = matches_filter(load_options_mult.filter, r.Cells(1).Value)
                If showsel Then
                    r.Visible = r.Cells(0).Value And b
                Else
                    r.Visible = b
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Sub set_db_load_options(db As AQTDatabase, loadopt As AQTLoadOptions)
        'set any database-specific options on the load options
        Dim clf As AQTLoadOptions.colfunction_type
        Try
            If db Is Nothing Then Exit Sub
            loadopt.colfunctions.Clear()
            Select Case db.aqt_type
                ' Only these database types get default functions. Every other type ends with an
                ' empty list, because Clear has already run. A Nothing db leaves loadopt
                ' untouched.
                Case "D", "3", "4"
                    clf = New AQTLoadOptions.colfunction_type
                    clf.coltype = "date"
                    clf.colfunction = "date(d)"
                    loadopt.colfunctions.Add(clf)
                    clf = New AQTLoadOptions.colfunction_type
                    clf.coltype = "timestamp"
                    clf.colfunction = "date(dt1)"
                    loadopt.colfunctions.Add(clf)
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Private Sub tv_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tv.AfterSelect
        Dim n As TreeNode, s As String
        Try
            n = tv.SelectedNode
            If n Is Nothing Then Exit Sub
            s = n.Tag
            If Not s Is Nothing Then SetSourceType(s, True)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnshowF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnshow.Click
        ShowSourceObjects("F")
    End Sub
    Private Sub btnshowT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnshowT.Click
        ShowSourceObjects("T")
    End Sub
    Private Sub btnshowX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnshowX.Click
        ShowSourceObjects("X")
    End Sub
    Private Sub btnviewfile_Click(sender As Object, e As EventArgs) Handles btnviewfile.Click
        Try
            Dim f As String, r As Xceed.Grid.DataRow
            r = xg.CurrentRow
            If r Is Nothing Then Exit Sub
            ' Example: directory D:\in, row source orders, file type csv gives D:\in\orders.csv.
            f = load_options_mult.directory & "\" & r.Cells(2).Value & "." & load_options_mult.filetype
            If fileexists(f) Then
                If Not f Is Nothing And f <> "" Then view_file(f, Me)
            Else
                MsgBox("File " & f & " does not exist")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub menhelp_Click(sender As Object, e As EventArgs) Handles menhelp.Click
        Dim hpt As Int32
        hpt = 1547
        show_help(hpt, Me)
    End Sub
    Private Sub menlast_Click(sender As Object, e As EventArgs) Handles menlast.Click
        'everything last loaded is auto checked
        SetCheckedItems(xg)
        GridSelectedMsg(statmsg, xg)
    End Sub
    Private Sub menbatch_Click(sender As Object, e As EventArgs) Handles menbatch.Click
        Dim s As String, sdb As AQTDatabase = Nothing
        Try
            If Not GridCheckSelected(xg) Then Exit Sub              'make sure we've got at least one table selected
            set_options()           'set the options

            s = load_options_mult.ToString                  'convert to string
            If load_options_mult.source_type = "T" Or load_options_mult.source_type = "Q" Then
                ' A source database is passed to the batch job only when tables are loaded from a
                ' different database. Otherwise sdb stays Nothing.
                If Not Object.Equals(load_options_mult.db, load_options_mult.source_db) Then
                    sdb = load_options_mult.source_db
                End If
            End If
            ShowBatchAdd(load_options_mult.db, sdb, s, "")
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cm_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cm.Opening
        Try
            Dim b As Boolean
            ' The highlight entries are offered only when more than a single cell is selected.
            b = Not xgsel.SingleCellSelected
            mensepsel.Visible = b
            menselhigh.Visible = b
            menunselhigh.Visible = b
        Catch ex As Exception
        End Try
    End Sub
    Private Sub menselhigh_Click(sender As Object, e As EventArgs) Handles menselhigh.Click, menselmarked.Click
        GridSelectItems(xg, xgsel, True, True)
    End Sub
    Private Sub menunselhigh_Click(sender As Object, e As EventArgs) Handles menunselhigh.Click, menunselmarked.Click
        GridSelectItems(xg, xgsel, False, False)
    End Sub
    Private Sub xgopts_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgopts.CurrentRowChanged
        Dim dr As Xceed.Grid.DataRow, msg As String = "Note: specify this as type;function. Example: date;date(d)"
        Try
            dr = xgopts.CurrentRow
            If dr Is Nothing Then Exit Sub
            If dr.Tag > 100 And dr.Tag <= 105 Then
                statmsg.Text = msg
            Else
                ' The hint is cleared only if it is still showing, so other status messages are
                ' kept.
                If statmsg.Text = msg Then statmsg.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
