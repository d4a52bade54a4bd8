' Fills the data-load form from a saved set of load options and refreshes the source-column grid
' from whatever source is selected. get_options copies load_options into the controls and, on a
' full load, rebuilds the target grid (xgTab) and the source grid (xgSource) so that each source
' entry sits on the row of the target column it feeds. After that it calls load_xgsource, which
' reads the column layout of the chosen table, file, workbook, query or JSON/XML source. The
' shared setting_up flag is raised while controls are filled so that change handlers can tell
' programmatic changes apart. excel_load_sheets and load_file_list fill combo boxes with sheet
' names and file or table names.
Imports System.IO
Imports Xceed.Grid
Imports Xceed.Grid.Printing
Imports Xceed.Grid.Collections
Imports Xceed.Editors
Imports System.Data.OleDb
Imports Xceed.Grid.History
Imports System.Web
Imports System.DirectoryServices
Imports System.Convert
Imports System.Runtime.InteropServices
Imports Xceed.Chart
Imports System.Xml
Imports Syncfusion.XlsIO
Imports Microsoft.Office.Interop
Partial Friend Class dbaload
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Copies load_options into the form. With loadall True it also clears and rebuilds both grids
    ''' and rebinds the database and source; with loadall False, as when a template is applied, only
    ''' the option controls are refreshed and drop/create table are forced off.
    ''' </summary>
    Private Sub get_options(ByRef loadall As Boolean)
        Dim l As Short
        Dim lastmap As Collection
        Dim rwp As Xceed.Grid.DataRow
        Dim loadlist As Collection
        Dim i As Short
        Dim m As Short
        Dim rw As Xceed.Grid.DataRow
        Dim SaveSettingUP As Boolean
        Dim colspec As Collection
        Dim coltype As Collection
        Dim colnull As Collection
        Dim name As String
        Dim num As Short
        Dim noload As String
        Try
            ' The previous setting_up value is saved so it can be restored both at the end and in
            ' the Catch, so that a failure never leaves the form stuck in setting-up mode.
            SaveSettingUP = setting_up
            setting_up = True
            lastmap = New Collection

            ' A full load starts from empty grids and zeroed counters, so that rows from an
            ' earlier options set cannot mix with the new mapping.
            If loadall Then
                xgTab.DataRows.Clear()
                xgSource.DataRows.Clear()
                source_data_size = 0
                mapping_items = 0
            End If

            If xgTab.Columns.Count = 0 Then
                setup_xgtab()
            End If

            ' rebuild the grids based on load_options

            If loadall = True Then
                Dim TestDB As AQTDatabase
                TestDB = get_db(load_options.dbname)
                _cmbtable_0.Text = load_options.Tname
                ' When get_db returns Nothing, the current db is left as it was, the user is
                ' warned and the database box is blanked.
                If TestDB IsNot Nothing Then
                    db = TestDB
                    cmbdbs(0).Text = load_options.dbname

                    Call change_table_name(0)
                Else
                    MsgBox("Note: " & "You are not signed onto database ".ToLower & load_options.dbname, MsgBoxStyle.Exclamation)
                    cmbdbs(0).Text = ""
                End If

            End If

            ' Blank delimiters fall back to a comma for fields and a double quote for strings
            ' before they are pushed into the controls.
            If load_options.delim = "" Then
                load_options.delim = ","
            End If

            If load_options.sdelim = "" Then
                load_options.sdelim = """"
            End If

            Set_Delim(load_options.delim)
            txtsdelim.Text = load_options.sdelim

            If loadall = True Then
                Call nodeclick(load_options.source_type)

                Call set_tv_selected(load_options.source_type)


                Select Case load_options.source_type
                    Case "F"     ' file
                        _cmbfile_0.Text = load_options.filename
                        chkrowflag.Checked = load_options.fileheader

                    Case "X" ' excel
                        chkxlnative.Checked = load_options.xl_use_native
                        _cmbfile_1.Text = load_options.filename
                        chkrowflag_xl.Checked = load_options.fileheader
                        cmbsheet.Text = load_options.sheetname
                        txtscellr.Text = CStr(load_options.xl_start_row)
                        txtscellc.Text = CStr(load_options.xl_start_col)
                        txtecellr.Text = CStr(load_options.xl_end_row)
                        txtecellc.Text = CStr(load_options.xl_end_col)
                        comact.Enabled = Not chkxlnative.Checked
                        chkro.Checked = load_options.xl_readonly
                        chkxlraw.Checked = load_options.xl_use_raw_value

                    Case "T"    ' table
                        _cmbtable_1.Text = load_options.source_tname
                        cmbdbs(1).Text = load_options.source_dbname
                    Case "Q"    ' query
                        ' get the data from this query
                        txtquery.Text = load_options.querytext
                        cmbdbs(2).Text = load_options.source_dbname
                    Case "J"    'JSON
                End Select

                Call reset_source()
            End If


            chkfblank.CheckState = IIf(load_options.ignoreblank, 1, 0)
            txtignore.Text = load_options.IgnoreIf

            txtsrow.Text = CStr(load_options.startrow)

            txtmaxrows.Text = CStr(load_options.numrows)

            txtoutfile(0).Text = load_options.dupfile
            txtoutfile(1).Text = load_options.errorfile
            txtoutfile(2).Text = load_options.reportfile

            chkcreate.Checked = load_options.create_table

            If loadall Then
                ' Every target column is first unticked; only the columns named in column_spec are
                ' ticked again below.
                For Each rwp In xgTab.DataRows
                    CType(rwp, Xceed.Grid.CellRow).Cells(0).Value = False ' deselect all target columns / don't load
                    ' if no value then don't load
                Next rwp

                'now walk through them
                colspec = splitup_line_coll(load_options.column_spec, ",", True, False, True, "", False, False, False, False, False, False, False, False)
                coltype = splitup_line_coll(load_options.column_spec_types, ",", True, False, True, "", False, False, False, False, False, False, False, False)
                colnull = splitup_line_coll(load_options.column_null, ",", True, False, True, "", False, False, False, False, False, False, False, False)

                num = 0
                ' Each name, with its quotes removed, is matched against column 1 of xgTab. When
                ' no row matches, a new row with a blank type and blank null flag is appended. The
                ' row is ticked and its index is recorded in lastmap in spec order. Example:
                ' column_spec "a,b" with types ",int" leaves a's existing type unchanged and sets
                ' b to "int".
                For Each name In colspec
                    num = num + 1
                    noload = removechar(name, """", False)
                    rwp = Nothing
                    For Each rw In xgTab.DataRows
                        If CType(rw, Xceed.Grid.CellRow).Cells(1).Value = noload Then
                            rwp = rw
                            Exit For
                        End If
                    Next rw
                    If rwp Is Nothing Then
                        rwp = xgTab.DataRows.AddNew
                        rwp.EndEdit()
                        CType(rwp, Xceed.Grid.CellRow).Cells(1).Value = noload
                        CType(rwp, Xceed.Grid.CellRow).Cells(2).Value = ""
                        CType(rwp, Xceed.Grid.CellRow).Cells(3).Value = ""
                    End If
                    CType(rwp, Xceed.Grid.CellRow).Cells(0).Value = True ' select columns we want to load
                    lastmap.Add(rwp.Index)
                    ' The type and null lists can be shorter than column_spec, so each is read
                    ' only when position num exists. A blank type keeps the existing cell, whereas
                    ' a null value is copied even when blank.
                    If num <= coltype.Count Then
                        If coltype(num) <> "" Then
                            CType(rwp, Xceed.Grid.CellRow).Cells(2).Value = coltype(num)
                        End If
                    End If
                    If num <= colnull.Count Then CType(rwp, Xceed.Grid.CellRow).Cells(3).Value = colnull(num)

                Next

                xg_set_rowselector_width(xgTab)
                resize_grid_xg(xgTab, 1.4)
            End If

            If loadall Then
                xgSource.DataRows.Clear()
                'now setup the xgsource
                'get the collection
                loadlist = load_options.Get_load_spec()
                Dim vars As Collection = splitup_line_coll(load_options.load_spec_names, ",", True, False, True, "", False, False, False, False, False, False, False, False)
                Dim typs As Collection = splitup_line_coll(load_options.load_spec_types, ",", True, False, True, "", False, False, False, False, False, False, False, False)
                ' add rows equal to the size of the loaded that spec
                'max here of load spec or target grid?
                l = loadlist.Count
                Dim rwsp As Xceed.Grid.DataRow
                Dim rs As Short

                rs = xgTab.DataRows.Count

                ' The source grid gets as many rows as the larger of the load-spec count and the
                ' target row count. Each row holds a placeholder "<i>" in cell 2 and i in cell 4.
                ' Example: 3 load-spec entries and 5 target rows give 5 rows, <1> to <5>.
                m = maxI(l, rs)
                For i = 1 To m
                    rwsp = xgSource.DataRows.AddNew
                    rwsp.EndEdit()
                    CType(rwsp, Xceed.Grid.CellRow).Cells(0).Value = ""
                    CType(rwsp, Xceed.Grid.CellRow).Cells(1).Value = ""
                    CType(rwsp, Xceed.Grid.CellRow).Cells(2).Value = "<" & i & ">"
                    CType(rwsp, Xceed.Grid.CellRow).Cells(3).Value = ""
                    CType(rwsp, Xceed.Grid.CellRow).Cells(4).Value = CInt(i)
                Next i


                ' now fill in the load spec names
                ' target row for i 
                i = 0
                ' The i-th load-spec entry is written into the xgSource row at the index lastmap
                ' recorded for the i-th target column. This keeps each source entry aligned with
                ' its target. Entries beyond the length of lastmap, or whose index exceeds the
                ' target row count, are skipped.
                For Each n As String In loadlist
                    i = i + 1
                    If i <= lastmap.Count Then
                        m = lastmap.Item(i)
                        If m <= xgTab.DataRows.Count Then
                            rwsp = xgSource.DataRows.Item(m)
                            CType(rwsp, Xceed.Grid.CellRow).Cells(2).Value = n
                            If i <= vars.Count Then
                                If vars.Item(i) <> "" Then
                                    CType(rwsp, Xceed.Grid.CellRow).Cells(0).Value = vars.Item(i)
                                End If
                            End If
                            If i <= typs.Count Then
                                If typs.Item(i) <> "" Then
                                    CType(rwsp, Xceed.Grid.CellRow).Cells(1).Value = typs.Item(i)
                                End If
                            End If
                        End If
                    End If
                Next
                xg_set_rowselector_width(xgSource)
                resize_grid_xg(xgSource, 1.4)
                xgSource.CurrentRow = Nothing

            End If

            txtmsg.Text = ""
            txtcomm.Text = ""

            ' A value of 1 selects the first commit option and 0 the second. Any other count
            ' selects the third and shows the count, so 500 gives optcommit(2) and "500" in
            ' txtcomm.
            Select Case load_options.rows_before_commit
                Case 1
                    optcommit(0).Checked = True
                Case 0
                    optcommit(1).Checked = True
                Case Else
                    optcommit(2).Checked = True
                    txtcomm.Text = CStr(load_options.rows_before_commit)
            End Select

            optdupstop(0).Checked = load_options.dup_continue
            optdupstop(1).Checked = Not load_options.dup_continue
            Dim s As Integer

            ' s is 0 when loading continues after duplicates and 1 when it stops. The handler for
            ' the button that is now checked is called directly with that index.
            s = CInt(IIf(load_options.dup_continue = True, 0, 1))

            optdupstop_CheckedChanged(optdupstop(s), s)

            txtdup.Text = CStr(load_options.dup_stopafter)
            optdup(0).Checked = load_options.dup_commit
            optdup(1).Checked = Not load_options.dup_commit

            optotherstop(0).Checked = load_options.err_continue
            optotherstop(1).Checked = Not load_options.err_continue

            s = CInt(IIf(load_options.err_continue = True, 0, 1))
            Call optotherstop_CheckedChanged(optotherstop(s), s)

            txterr.Text = CStr(load_options.err_stopafter)
            optother(0).Checked = load_options.err_commit
            optother(1).Checked = Not load_options.err_commit

            ' setting_up is restored and something_changed is raised before load_xgsource runs;
            ' otherwise its early-exit guard would skip reading the source.
            setting_up = SaveSettingUP
            something_changed = True
            load_xgsource(load_options.source_type, False, False)

            If Not db Is Nothing Then
                If db.allow_other Then ' postgres does not use a server name - therefore you can't create a table remotely in postgres  

                    load_options.create_table = False
                    chkcreate.Enabled = False
                End If

            End If

            ' This runs after the database check, so a template load clears drop/create table in
            ' load_options itself before the checkboxes are set from it.
            If loadall = False Then
                load_options.drop_table = False ' don't automatically set these options if loading template
                load_options.create_table = False
            End If
            chkcreate.Checked = load_options.create_table
            chkdrop.Checked = load_options.drop_table
            chkdropwarn.Checked = load_options.drop_warning

            chkremcom.Checked = load_options.remove_commas


            txttspace.Text = load_options.tablespace_name
            txtdbname.Text = load_options.database_name
            chkreview.CheckState = IIf(load_options.create_table_prompt = True, 1, 0)

            txtmapping.Text = load_options.type_mapping

            ' CheckState 1 is Checked and 0 is Unchecked, so each IIf maps a Boolean option onto a
            ' checkbox state.
            chkmode(0).CheckState = IIf(load_options.insert_mode = True, 1, 0)
            chkmode(1).CheckState = IIf(load_options.update_mode = True, 1, 0)

            chkscript.CheckState = IIf(load_options.gen_script = True, 1, 0)
            chkbulk.Checked = load_options.use_bulk_insert
            txtbulk.Text = CStr(load_options.bulk_statement_limit)

            chkdel.Checked = load_options.delete_contents
            chkdelwarn.Checked = load_options.del_warning

            set_warning() ' sets the warning cells
            ' The mode list is rebuilt on every call, and load_options.Mode indexes it: 0 is load,
            ' 1 is load-update and 2 is update.
            cmbmode.Items.Clear()
            cmbmode.Items.Add("load")
            cmbmode.Items.Add("load-update")
            cmbmode.Items.Add("update")
            cmbmode.SelectedIndex = load_options.Mode
            txtkey.Text = load_options.update_pk
            chkidentity.CheckState = IIf(load_options.identity_insert = True, 1, 0)
            chkcommadec.Checked = load_options.convert_comma_to_dec

            cmbencoding.Text = load_options.file_encoding

            txtnumrows.Text = CStr(load_options.create_scan_rows)

            ' All column-function textboxes are cleared first. The n-th entry of colfunctions then
            ' fills the n-th type/function pair through the 1-based Item index, and any error in
            ' this step falls to the Catch.
            For Each tb As TextBox In coltypes
                tb.Text = ""
            Next tb
            For Each tb As TextBox In colfuncs
                tb.Text = ""
            Next tb
            i = 0
            For Each cf As AQTLoadOptions.colfunction_type In load_options.colfunctions
                i = i + 1
                CType(coltypes.Item(i), TextBox).Text = cf.coltype
                CType(colfuncs.Item(i), TextBox).Text = cf.colfunction
            Next

            chktrunc.Checked = load_options.truncate_strings
            chktruncR.Checked = load_options.truncate_string_report
            chkrtrim.Checked = load_options.right_trim_strings

            set_warning()

            Call change_load_mode()
        Catch ex As Exception
            setting_up = SaveSettingUP
            Call err_msg_simple("load:get_options", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Fills cmbsheet with the worksheet names of fname. It uses the in-process workbook engine
    ''' when xl_use_native_import is True and an Excel application object otherwise. A blank file
    ''' name returns before the cursor or the list is touched.
    ''' </summary>
    Private Sub excel_load_sheets(ByRef fname As String, xl_use_native_import As Boolean)
        Dim wsn As IWorksheet
        Dim err_message As String

        err_message = ""

        On Error GoTo err_trap
        If fname = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        cmbsheet.Items.Clear()

        If xl_use_native_import Then
            OpenNativeExcel()
            ' excel_open_workbook reports failure through err_message, and the sheet list is
            ' filled only when the message is empty and a workbook came back.
            excelFile = excel_open_workbook(fname, excelEngine.Excel, excelFile, err_message, xa, ToolStripStatusLabel1, chkro.Checked)

            If err_message = "" And Not excelFile Is Nothing Then
                For Each wsn In excelFile.Worksheets
                    cmbsheet.Items.Add(wsn.Name)
                Next wsn
            End If

        Else

            ToolStripStatusLabel1.Text = "Starting Excel..."
            DoEvents()
            ' The culture is switched before Excel starts. It is switched back at L0 only on this
            ' Excel path, and the error trap also jumps to L0.
            CultureSet()

            xa = New Microsoft.Office.Interop.Excel.Application
            xw = xa.Workbooks.Add

            ToolStripStatusLabel1.Text = "Opening Excel file..."
            DoEvents()


            ' excel_open_file likewise reports through err_message. On success, each sheet in xw
            ' is listed by name.
            xs = excel_open_file(fname, "", xa, xw, err_message, False, False, chkro.Checked)
            If err_message = "" And Not xw Is Nothing Then
                For Each xs In xw.Sheets
                    cmbsheet.Items.Add(xs.Name)
                Next
            End If

        End If

        ' The outcome shows in the status bar either as the error text, which is also shown in a
        ' message box, or as the sheet count.
        If err_message <> "" Then
            MsgBox(err_message)
            ToolStripStatusLabel1.Text = err_message
        Else
            ToolStripStatusLabel1.Text = "Excel file has " & cmbsheet.Items.Count & " Worksheets"
        End If

L0:
        If xl_use_native_import = False Then CultureReset()
        Cursor.Current = Cursors.Default
        Exit Sub
err_trap:

        Call err_msg_simple("excel_sheets", Err.Description, "")
        GoTo L0

    End Sub

    ''' <summary>
    ''' Array version of load_file_list: items 0 to UBound of loadlist are added, blanks are skipped
    ''' and the text is then set to t.
    ''' </summary>
    Private Sub load_file_list_unused(ByRef cmb As ComboBox, ByRef loadlist() As String, ByRef t As String)
        Dim i As Short, ub As Short

        Try
            ' loading_table_list stays raised while the combo is refilled. It is cleared after the
            ' Try, so it drops even when an error is reported.
            loading_table_list = True
            ub = UBound(loadlist, 1)
            cmb.Items.Clear()
            For i = 0 To ub
                If loadlist(i) <> "" Then
                    cmb.Items.Add(loadlist(i))
                End If
            Next

            cmb.Text = t
        Catch ex As Exception
            Call err_msg_simple("dbaload > load_file_list: ", ex.Message, "")
        End Try
        loading_table_list = False

    End Sub

    ''' <summary>
    ''' Refills cmb from a collection of names, skipping blank entries, then puts t in the edit
    ''' text, which need not be one of the items.
    ''' </summary>
    Private Sub load_file_list(ByRef cmb As ComboBox, ByRef loadlist As Collection, ByRef t As String)
        Try
            loading_table_list = True
            cmb.Items.Clear()
            For Each n As String In loadlist
                If n <> "" Then
                    cmb.Items.Add(n)
                End If
            Next
            cmb.Text = t
        Catch ex As Exception
            Call err_msg_simple("dbaload > load_file_list: ", ex.Message, "")
        End Try
        loading_table_list = False

    End Sub
    ''' <summary>
    ''' Reads the column layout of the selected source type into the source grid, then rebuilds
    ''' either the source grid or the target grid. It does nothing unless something changed outside
    ''' setting-up mode, or unless redo_source_data asks for a reread.
    ''' </summary>
    Private Sub load_xgsource(ByRef source_type As String, ByRef redo_source_grid As Boolean, Optional ByVal load_target As Boolean = True)
        Dim nofile As Boolean
        Dim errmsg As String = ""
        On Error GoTo err_trap

        ' Example: with something_changed True and setting_up False the guard passes. With
        ' setting_up True it exits unless redo_source_data is True.
        If (something_changed = False Or setting_up = True) And redo_source_data = False Then Exit Sub
        ToolStripStatusLabel1.Text = "Getting info on source data"
        Cursor.Current = Cursors.WaitCursor

        ' errmsg holds the source label that is appended to the trSource caption below. A blank
        ' table, file name or query jumps to no_load, which skips the grid rebuild and leaves the
        ' change flags set.
        Select Case source_type
            Case "T"  ' table
                errmsg = "Table"
                If _cmbtable_1.Text = "" Then GoTo no_load
                load_xgsource_from_sql(source_db, "select * from " & _cmbtable_1.Text, True)
            Case "F"
                errmsg = "File"
                If _cmbfile_0.Text = "" Then GoTo no_load
                load_xgsource_fromfile(_cmbfile_0.Text, get_delim(), txtsdelim.Text, chkrowflag.Checked)
            Case "X" ' Excel
                errmsg = "Excel File"
                If _cmbfile_1.Text = "" Then
                    GoTo no_load
                End If
                If cmbsheet.Text <> "" Then
                    ' An Excel source is read only once a sheet has been chosen. Without one,
                    ' nofile stops the source grid from being rebuilt.
                    load_xgsource_from_excel(_cmbfile_1.Text, cmbsheet.Text, chkrowflag_xl.Checked, redo_source_grid)

                Else
                    nofile = True
                End If
            Case "Q"  ' Query
                errmsg = "Query"
                If txtquery.Text = "" Then GoTo no_load
                ' A query is run for its columns only in preview mode; otherwise this branch jumps
                ' to no_load.
                If load_options.preview_mode = False Then GoTo no_load
                load_xgsource_from_sql(source_db, txtquery.Text, False)
            Case "J" ' JSON array file
                errmsg = "JSON"
                ' JSON and XML sources go through the same loader, each with its own element and
                ' column-info sets.
                load_xgsource_fromJSON(jsonelements, jsoncolinfo)
            Case "XML"
                errmsg = "XML"
                load_xgsource_fromJSON(xmlelements, xmlcolinfo)
            Case Else
                errmsg = ""
        End Select

        trSource.Text = "Columns in Source " & errmsg
        ' Passing redo_source_grid True rebuilds the source grid from num_source_cols. Otherwise
        ' the target grid is rebuilt, unless load_target is False, as it is when get_options calls
        ' this routine.
        If redo_source_grid Then
            If nofile = True Then
            Else
                load_xgsource_grid(num_source_cols, False) ' load he xgsource only if loading from file
            End If
        Else
            If load_target = True Then
                load_xgtarget_grid()
            End If
        End If

        Call source_setvalue_all()
        ' Both change flags are cleared only after a completed read, so a later call skips work
        ' until something changes again.
        something_changed = False

        redo_source_data = False
' no_load and L0 share the cleanup that clears the status text and restores the cursor.
no_load:
L0:

        ToolStripStatusLabel1.Text = ""
        Cursor.Current = Cursors.Default
        Exit Sub
err_trap:

        ' The error trap reports the failure and ends the routine without reaching the cleanup at
        ' L0.
        Call err_msg_simple("load_source", Err.Description, "")

    End Sub

End Class
