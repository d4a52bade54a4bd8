' Code behind the data loader form. It previews a delimited text file or a range of an Excel sheet
' in the detail form's grid, and opens input or output files in an external editor. It also shows
' the source option panel for the chosen tree node, saves and reloads load specifications as text,
' and stores the recent file and table lists when the form closes. The load_options object is
' central: set_options fills it from the controls before a preview or save, and FromString
' followed by get_options fills it from a file and then back into the controls. The native Excel
' objects excelEngine and excelFile are shared by OpenNativeExcel, comview_Click and
' CloseNativeExcel, and the abort flag is polled while rows load and cleared afterwards.
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports Syncfusion.XlsIO
Partial Friend Class dbaload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 0 previews a text file and index 1 previews an Excel range. Both paths fill the reused
    ''' dbadetail grid and then show dbadetail modally. Runtime errors jump to err, which closes the
    ''' reader and makes the grid visible again. Every exit after the options are read passes
    ''' through check_reset, which clears abort, turns the run buttons off and restores the culture
    ''' when it was changed.
    ''' </summary>
    Private Sub comview_Click(ByVal index As Integer)
        Dim dline As String
        Dim xg As Xceed.Grid.GridControl
        Dim ncols As Integer
        Dim col As Integer
        Dim cellrow As Xceed.Grid.DataRow
        Dim row1, row2, col1, col2 As Integer
        Dim xlsheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim wsheet As Syncfusion.XlsIO.IWorksheet = Nothing
        Dim xlrange As Microsoft.Office.Interop.Excel.Range
        Dim colnum As Short
        Dim infile As StreamReader
        Dim c As Xceed.Grid.Column
        Dim maxcols As Short
        Dim setwidth As Boolean
        Dim filename As String
        Dim numrowsdisp As Integer
        Dim row As Xceed.Grid.DataRow
        Dim errmsg As String

        On Error GoTo err

        dline = ""
        Dim endoffile = False
        Dim maxrows As Long = 0
        Dim maxcolrow As Short
        Dim reset_culture As Boolean = False
        maxcols = 0
        setwidth = False
        ' set_options(False) copies the controls into load_options. If it fails, the sub returns
        ' before the grid is touched.
        If Not set_options(False) Then
            Exit Sub
        End If
        xg = dbadetail.xgDetail
        grid_setup_xg(xg, True, True, "simple")
        ' The grid stays hidden while rows are added and is shown again at the end or in the error
        ' handler.
        xg.Visible = False
        xg.DataRows.Clear()

        ' The NumberedRowSelector template makes each row added below show its number in the
        ' visible selector pane.
        row = New Xceed.Grid.DataRow(New NumberedRowSelector)
        xg.DataRowTemplate = row
        xg.RowSelectorPane.Visible = True
        errmsg = ""
        filename = load_options.local_filename
        ' There are two Excel paths. The native path uses the engine kept by OpenNativeExcel and
        ' stores the returned workbook back in excelFile. The interop path works through xa and
        ' xw, and it sets reset_culture so that CultureReset runs at check_reset.
        If index = 1 Then
            If chkxlnative.Checked Then
                OpenNativeExcel()
                excelFile = excel_open_workbook(filename, excelEngine.Excel, excelFile, errmsg, xa, ToolStripStatusLabel1, chkro.Checked)
                ' An error from opening the workbook skips the sheet open and goes straight to the
                ' message at errexit.
                If errmsg <> "" Then
                    GoTo errexit
                End If
                wsheet = excel_open_sheet(excelFile, load_options.sheetname, errmsg)
            Else
                reset_culture = True
                CultureSet()
                xlsheet = excel_open_file(filename, load_options.sheetname, xa, xw, errmsg, False, False, chkro.Checked)
            End If
            If errmsg <> "" Then
                GoTo errexit
            End If
        End If
        ' The matching SetRunButtons(False) is at check_reset, which every later exit reaches.
        SetRunButtons(True)
        Dim lrow = 0
        If index = 0 Then
            '   Open text file and load into spreadsheet

            Dim enc As System.Text.Encoding = load_options.GetEncoding
            ' When load_options gives no encoding, the StreamReader is created with its default
            ' encoding.
            If enc IsNot Nothing Then
                infile = New StreamReader(filename, enc)
            Else
                infile = New StreamReader(filename)
            End If

            numparms = 0

            col = 0
            While Not endoffile

                If infile.EndOfStream = True Then
                    Exit While
                End If

                dline = infile.ReadLine

                ' With a space delimiter the line is trimmed first, so leading and trailing spaces
                ' do not become empty fields.
                If load_delim_decode(load_options.delim) = " " Then
                    dline = Trim(dline)
                End If
                ' words is read as 1-based below, from words(1) to words(words_count).
                words_count = splitup_line_simple(dline, load_delim_decode(load_options.delim), 500,
                words, False, False, False, False,
                load_options.sdelim, False, False, False)

                lrow += 1

                ' Columns grow to the widest line seen so far. For example, if maxcols is 3 and a
                ' line splits into 5 words, "Column 4" and "Column 5" are added and maxcols
                ' becomes 5. Earlier, shorter rows keep empty cells in the new columns.
                If words_count > maxcols Then
                    For col1 = maxcols + 1 To words_count
                        c = New Xceed.Grid.Column("Column " & col1.ToString)
                        xg.Columns.Add(c)
                    Next
                    maxcols = words_count
                End If
                cellrow = xg.DataRows.AddNew()
                For col1 = 1 To words_count

                    'Removing the Defined Start and End Char for each words of imported grid record.

                    words(col1) = removechar(words(col1), load_options.sdelim, False)
                    ' Grid cells are 0-based while words is 1-based, so word col1 goes to cell
                    ' col1 - 1, after removechar strips load_options.sdelim.
                    cellrow.Cells(col1 - 1).Value = words(col1)
                Next
                cellrow.EndEdit()
                cellrow = Nothing
                ' Every 10 rows the count is shown and DoEvents lets the form handle clicks, so
                ' the Abort button can set the abort flag that is tested below.
                If lrow Mod 10 = 0 Then
                    ToolStripStatusLabel1.Text = "Note: " & lrow & " rows loaded. Click on Abort to stop loading."
                    Application.DoEvents()
                End If
                ' Column widths are sized once, from the first 100 rows. setwidth then stops the
                ' resize after the loop, which otherwise sizes shorter loads.
                If lrow = 100 Then
                    GridSetColWidth(xg, opt.maxwidth.value, False, -1, False, Nothing)
                    setwidth = True
                End If
                If abort Then
                    Exit While
                End If
            End While
            infile.Close()
        Else
            ' This call sets the start and end rows and columns in load_options. It receives both
            ' sheet variables, and only the one opened by the chosen path is set.
            excel_check_startend_rowcol(load_options, xlsheet, wsheet)
            row1 = load_options.xl_start_row
            col1 = load_options.xl_start_col
            row2 = load_options.xl_end_row
            col2 = load_options.xl_end_col
            ' Only the columns are checked. If the start row is greater than the end row, the row
            ' loop runs zero times and an empty grid is shown.
            If col1 > col2 Then
                MsgBox("End cell less than start cell")
                GoTo check_reset
            End If
            ' Worked example: a start column of 3 and an end column of 7 give 5 grid columns. Grid
            ' column colnum reads sheet column colnum + col1, so colnum 0 reads column 3 and
            ' colnum 4 reads column 7.
            ncols = col2 - col1 + 1

            For col = 1 To ncols
                c = New Xceed.Grid.Column("Column " & col.ToString)
                xg.Columns.Add(c)
            Next
            For numrowsdisp = row1 To row2

                lrow = lrow + 1
                cellrow = xg.DataRows.AddNew()

                ' The column count does not change inside this loop, so maxcolrow is always ncols
                ' - 1.
                maxcolrow = CShort(xg.Columns.Count - 1)
                For colnum = 0 To maxcolrow

                    ' This branch follows load_options.xl_use_native, not the checkbox read when
                    ' the file was opened.
                    If load_options.xl_use_native Then
                        If wsheet.Range(numrowsdisp, colnum + 1 + col1 - 1).DisplayText IsNot Nothing Then
                            cellrow.Cells(colnum).Value = wsheet.Range(numrowsdisp, colnum + 1 + col1 - 1).DisplayText
                        End If
                    Else

                        xlrange = xlsheet.Cells(numrowsdisp, colnum + 1 + col1 - 1)

                        ' Empty interop cells are skipped. Otherwise the formatted Text is used,
                        ' but a date is replaced by Value.ToString, which formats it in the
                        ' culture that CultureSet put in place for this path.
                        If xlrange.Value IsNot Nothing Then

                            cellrow.Cells(colnum).Value = xlrange.Text
                            If IsDate(xlrange.Value) Then
                                cellrow.Cells(colnum).Value = xlrange.Value.ToString
                            End If

                        End If
                    End If
                Next
                cellrow.EndEdit()
                cellrow = Nothing
                If lrow Mod 10 = 0 Then
                    ToolStripStatusLabel1.Text = "Note: " & lrow & " rows loaded. Click on Abort to stop loading."
                    Application.DoEvents()
                End If
                If lrow = 100 Then
                    GridSetColWidth(xg, opt.maxwidth.value, False, -1, False, Nothing)
                    setwidth = True
                End If
                If abort Then
                    Exit For
                End If
            Next

        End If
        xg_set_rowselector_width(xg)
        If Not setwidth Then
            GridSetColWidth(xg, opt.maxwidth.value, False, -1, False, Nothing)
        End If
        xg.Visible = True
        ToolStripStatusLabel1.Text = ""

        ' dbadetail's f, db and dbg references and its button_id are cleared, and its ec control
        ' is hidden, so the form opens on the file grid alone.
        dbadetail.f = Nothing

        dbadetail.db = Nothing
        dbadetail.dbg = Nothing

        dbadetail.ec.Visible = False
        dbadetail.xgDetail.BorderStyle = BorderStyle.None
        dbadetail.ToolStripStatusLabel1.Text = ""

        dbadetail.Text = "View File " & load_options.local_filename 'have to set back to file text
        dbadetail.button_id = ""
        ' ShowDialog blocks until the detail form closes, and only then does the cleanup at
        ' check_reset run.
        dbadetail.ShowDialog(Me)
' Common exit: it clears abort so the next load is not stopped at once, and it undoes the run
' buttons and the culture change.
check_reset:
        abort = False

        SetRunButtons(False)
        If reset_culture Then
            CultureReset()
        End If
        Exit Sub
errexit:
        MsgBox(errmsg)
        GoTo check_reset
' The reader is closed here because the normal path closes it only after the read loop ends.
err:
        If infile IsNot Nothing Then
            infile.Close()
        End If
        xg.Visible = True
        err_msg_simple("comview",
    Err.Description, "")
        GoTo check_reset
    End Sub
    Private Sub comviewf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comviewf.Click
        EditFile(_cmbfile_0.Text)
    End Sub
    ''' <summary>
    ''' Resolves the name with DLGetFile, checks that the file exists, and launches the editor
    ''' command through Shell, which returns without waiting for the editor. Any errmsg set by
    ''' DLGetFile is not shown here.
    ''' </summary>
    Private Sub EditFile(infname As String)
        Try
            Dim fname = infname
            Dim errmsg = ""
            fname = DLGetFile(fname, errmsg)
            If fileexists(fname, True) Then
                Shell(Get_EditFile_Command(fname), vbNormalFocus)
            Else
                MsgBox("File does not exist")
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > EditFile: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Unlike EditFile, an empty result from DLGetFile is reported with its errmsg and stops the
    ''' sub.
    ''' </summary>
    Private Sub comviewoutfile_Click(ByVal index As Integer)
        Dim infname As String
        Try

            infname = txtoutfile(index).Text
            infname = DLGetFile(infname, errmsg)
            If infname = "" Then
                MsgBox(errmsg)
                Exit Sub
            End If
            If fileexists(infname, True) Then
                Shell(Get_EditFile_Command(infname), vbNormalFocus)
            Else
                MsgBox("File does not exist")
            End If

        Catch ex As Exception
            err_msg_simple("dbaload > comviewoutfile_Click: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' k is ByRef, so the "opt" to "F" mapping is seen by the caller. All six panels are hidden,
    ''' and the one for k is shown, docked to the right of tvsource on the first tab page. The key
    ''' is then stored as load_options.source_type.
    ''' </summary>
    Private Sub nodeclick(ByRef k As String)
        Dim frame As GroupBox
        Try
            If k = "opt" Then
                k = "F"
            End If

            _frm_4.Visible = False
            _frm_5.Visible = False
            _frm_2.Visible = False
            _frm_3.Visible = False
            gbjson.Visible = False
            gbxml.Visible = False
            Select Case k
                Case "F"
                    frame = _frm_4
                    ' File and Excel sources read their scan row count from saved settings, with
                    ' defaults of 1000 and 100.
                    txtnumrows.Text = Get_Setting("Settings", "LoadFileScan", "1000", False, False)
                Case "X"
                    frame = _frm_5
                    txtnumrows.Text = Get_Setting("Settings", "LoadXLScan", "100", False, False)
                Case "T"
                    frame = _frm_2
                Case "Q"
                    frame = _frm_3
                Case "J"
                    frame = gbjson
                Case "XML"
                    frame = gbxml
                Case Else
                    frame = Nothing
            End Select
            frame.Visible = True
            frame.Top = tvsource.Top
            frame.Left = tvsource.Left + tvsource.Width + 5
            ' The panel fills the tab width left of the tree, minus 35 for margins.
            frame.Width = ss.Width - tvsource.Width - 35
            frame.Parent = _ss_TabPage0
            load_options.source_type = k
            ' The scan button is shown only when chkcreate is checked.
            btnscan.Visible = chkcreate.Checked
            reset_source()
        Catch ex As Exception
            err_msg_simple("dbaload > nodeclick: ", ex.Message, "")
        End Try
    End Sub

    Private Sub dbaload_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Form initialization
        Try

            initialise_form(Me, False)
            mapping_items = 0
            ' The saved window position is restored before the tabs and menus are set up.
            window_setpos_simple(Me, 3, 20, "DataLoader", True, False, 0, 0, 0, 0, False, True)

            ss.SelectedTab = _ss_TabPage0

            check_dir(lobfiledir)
            init_menubar(MainMenu1)
            set_menu_image(menopen, "open")
            set_menu_image(mensave, "save")
            set_menu_image(menhelp, "help")
            cmbmode.Items.Clear()
            ' The three modes are added in a fixed order, so their indexes in cmbmode are 0, 1 and
            ' 2.
            cmbmode.Items.Add("load")
            cmbmode.Items.Add("load-update")
            cmbmode.Items.Add("update")
            doresize()
            ss.TabPages.Remove(tpx)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' An empty table name clears the key box and returns. Otherwise get_primary_key is run for the
    ''' table on db, and set_pk_list then refreshes the key list.
    ''' </summary>
    Private Sub get_pk_for_table()
        Dim tabnam As String
        Dim dblevel As Short
        Dim schemaname As String
        Dim objowner As String
        Dim msg As String
        Try
            tabnam = _cmbtable_0.Text()
            If tabnam = "" Then
                txtkey.Text = ""
                Exit Sub
            End If

            get_primary_key(db, 3, "", "", "", ToolStripStatusLabel1, comabort, False, tabnam, Nothing)
            set_pk_list()

        Catch ex As Exception
            err_msg_simple("dbaload > get_pk_for_table: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Closes interop Excel when xa is set and always closes the native engine. It saves the window
    ''' position and stores each of the six recent lists as a "+"-joined string under Settings. Only
    ''' the final dbamdi activation runs with errors ignored.
    ''' </summary>
    Private Sub dbaload_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim v As String
        If xa IsNot Nothing Then
            excel_close_file(xa, xw, False, False)
        End If
        CloseNativeExcel()
        window_savepos_simple(Me, 3, 20, False, 0, 0)
        v = collection_tostring(load_tables, "+", False, False, False)
        Save_Setting("Settings", "LoadTables", v, False, False, False)
        v = collection_tostring(load_files, "+", False, False, False)
        Save_Setting("Settings", "LoadFiles", v, False, False, False)
        v = collection_tostring(load_files_excel, "+", False, False, False)
        Save_Setting("Settings", "LoadExcelFiles", v, False, False, False)
        v = collection_tostring(load_files_json, "+", False, False, False)
        Save_Setting("Settings", "LoadJsonFiles", v, False, False, False)
        v = collection_tostring(load_files_xml, "+", False, False, False)
        Save_Setting("Settings", "LoadXMLFiles", v, False, False, False)
        v = collection_tostring(load_tables_source, "+", False, False, False)
        Save_Setting("Settings", "LoadSourceTables", v, False, False, False)
        On Error Resume Next
        dbamdi.Activate()

    End Sub
    ''' <summary>
    ''' The workbook is closed before its engine is disposed. Both are set to Nothing so that
    ''' OpenNativeExcel builds a new engine next time.
    ''' </summary>
    Private Sub CloseNativeExcel()
        'close previous occurences of native excel
        If excelFile IsNot Nothing Then
            excelFile.Close()

            excelFile = Nothing
        End If

        If excelEngine IsNot Nothing Then
            excelEngine.Dispose()
            excelEngine = Nothing
        End If
    End Sub
    ''' <summary>
    ''' An existing engine is reused, and the current excelFile is kept with it. With a new engine,
    ''' excelFile is cleared so that no workbook from an earlier engine is passed to
    ''' excel_open_workbook.
    ''' </summary>
    Private Sub OpenNativeExcel()
        ' open native excel file stream which will be used by all reader
        'Initialize the Excel Engine
        If excelEngine Is Nothing Then
            excelEngine = New Syncfusion.XlsIO.ExcelEngine
            excelFile = Nothing
        End If

    End Sub
    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
    Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click

        show_help(505, Me)
    End Sub
    ''' <summary>
    ''' FromString returns error text, which is empty on success. Only after a successful parse does
    ''' get_options(True) copy load_options into the controls. load_filename is updated even when
    ''' reading or parsing fails.
    ''' </summary>
    Private Sub menopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopen.Click
        'IDU functionality with file, open menu option
        Dim errmsg As String, s As String, fname As String
        On Error GoTo err
        errmsg = ""

        fname = get_open_file_name(load_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv", 2, "", Nothing, "")
        If fname = "" Then Exit Sub
        load_filename = fname
        s = get_file_text(fname, errmsg)
        If errmsg <> "" Then
            MsgBox(errmsg)
            Exit Sub
        End If
        errmsg = load_options.FromString(s, True)
        If errmsg <> "" Then
            MsgBox(errmsg)
            Exit Sub
        End If

        get_options(True)
        ToolStripStatusLabel1.Text = "Load spec retrieved OK"
        Exit Sub
err:
        ' Any runtime error while reading or applying the file ends up here with this one message.
        MsgBox("Note: file in invalid format. Will not be loaded.")
    End Sub
    ''' <summary>
    ''' set_options(True) must succeed before a file is chosen, so only options that pass it are
    ''' written. The text written is what menopen reads back through FromString. Runtime errors end
    ''' the sub silently.
    ''' </summary>
    Private Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
        ' save load spec to file
        Dim fname As String
        Dim s As String
        On Error GoTo err

        If Not set_options(True) Then
            Exit Sub
        End If
        fname = get_save_file_name(load_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv", 2, "", "", True)
        If fname = "" Then Exit Sub
        load_filename = fname
        s = load_options.ToString
        save_to_file(fname, s, True, True, False)
        Exit Sub
err:
    End Sub
    Private Sub menviewload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menviewload.Click
        Dim s As String
        ' The options are rebuilt from the controls first, so the text shown matches what a save
        ' would write.
        If Not set_options(True) Then Exit Sub
        s = load_options.ToString

        msg_box(s, Me, "Load Options", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub

    ''' <summary>
    ''' Only the button that becomes checked acts. Index 0 disables both the duplicate option pairs
    ''' and the other option pairs, and any higher index enables them.
    ''' </summary>
    Private Sub optcommit_CheckedChanged(ByVal eventSender As System.Windows.Forms.RadioButton, ByVal index As Short)
        Try
            If eventSender.Checked Then
                Dim b = index > 0
                optdup(0).Enabled = b
                optdup(1).Enabled = b
                optother(0).Enabled = b
                optother(1).Enabled = b

            End If
        Catch ex As Exception
            err_msg_simple("dbaload > optcommit_CheckedChanged: ", ex.Message, "")
        End Try
    End Sub
    Private Sub optdupstop_CheckedChanged(ByVal eventSender As System.Windows.Forms.RadioButton, ByVal index As Short)
        Try
            If eventSender.Checked Then
                ' Only index 1 enables the duplicate pair.
                optdup(0).Enabled = (index = 1)
                optdup(1).Enabled = (index = 1)
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > optdupstop_CheckedChanged: ", ex.Message, "")
        End Try

    End Sub
    Private Sub optotherstop_CheckedChanged(ByVal eventSender As System.Windows.Forms.RadioButton, ByVal index As Short)
        Try
            If eventSender.Checked Then
                optother(0).Enabled = (index = 1)
                optother(1).Enabled = (index = 1)
            End If
        Catch ex As Exception
            err_msg_simple("dbaload > optotherstop_CheckedChanged: ", ex.Message, "")
        End Try

    End Sub

    Private Sub ss_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ss.SelectedIndexChanged
        Try
            ' The Static initializer runs once, on the first call, and takes the index selected at
            ' that moment. After that, last_tab holds the tab left by each change.
            Static last_tab As Short = CShort(ss.SelectedIndex)

            ' On entering tab 1, changed options cause a reload with True as the second argument.
            ' Otherwise a pending redo_source_data reloads with False.
            If ss.SelectedIndex = 1 Then
                If something_changed Then 'reload source data if options changed, redo if data changed
                    load_xgsource(load_options.source_type, True, True)
                ElseIf redo_source_data Then
                    load_xgsource(load_options.source_type, False, True)
                End If
            ElseIf last_tab = 1 Then
                ' Leaving tab 1 saves the mapping only when mapping_changed is set.
                If mapping_changed Then
                    save_mapping_info()
                End If
            End If
            last_tab = CShort(ss.SelectedIndex)
        Catch ex As Exception
            err_msg_simple("dabload > ss_SelectedIndexChanged: ", ex.Message, "")
        End Try
    End Sub


    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.Click
        ' Status text longer than 30 characters is shown in full in a message box when the label
        ' is clicked.
        If Len(ToolStripStatusLabel1.Text) > 30 Then
            msg_box(ToolStripStatusLabel1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub

    Private Sub cmbdelim_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Index 0 is the text file combo and index 1 is the Excel combo. Nothing happens while
    ''' reloading_combo is set. reset_source runs only when neither branch exits early.
    ''' </summary>
    Private Sub cmbfile_TextChanged(ByVal index As Integer)
        Dim filename As String, s As String, errmsg As String
        On Error GoTo err
        errmsg = ""

        If reloading_combo Then Exit Sub
        If index = 0 Then

            s = file_ext(_cmbfile_0.Text)
            ' The comparison ignores case, so any extension containing "xls", such as "XLSX", is
            ' rejected and the combo is cleared.
            If InStr(s, "xls", VB.CompareMethod.Text) > 0 Then
                MsgBox("Use Excel File option")
                _cmbfile_0.Text = ""
                Exit Sub

            End If
            comviewf.Enabled = True
            _comview_0.Enabled = True
        Else
            ' The sheet is cleared before the new workbook's sheets are listed by
            ' excel_load_sheets, which also follows the native Excel checkbox.
            cmbsheet.Text = ""
            filename = _cmbfile_1.Text()
            filename = DLGetFile(filename, errmsg)
            If errmsg <> "" Then
                ToolStripStatusLabel1.Text = errmsg
                Exit Sub
            End If

            If fileexists(filename, True) Then
                excel_load_sheets(filename, chkxlnative.Checked)
                _comview_1.Enabled = False
            Else
                ToolStripStatusLabel1.Text = "File " & filename & " does not exist"
            End If
        End If
        reset_source()


        Exit Sub
err:
        err_msg_simple("cmbfile_Change",
    Err.Description, "")
    End Sub

End Class
