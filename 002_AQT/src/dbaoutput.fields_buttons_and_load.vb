' Drives the export options dialog: the load handler fills the lists, removes tabs and brings the
' shared export_options in line with the current query, and the button handlers open file, font,
' colour and column-name dialogs and write the results back into export_options or the HTML style
' settings. Callers set db, Tname, sql, queryname, querycols, numcols and export_options before
' the form loads, because Load reads them directly. After that, user edits change export_options
' until comrun validates it. comrun then either runs the multi-table exports or closes the form.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Data
Imports System.Collections.Generic
Imports Microsoft.Win32

Partial Friend Class dbaoutput
	Inherits System.Windows.Forms.Form
    Public dlgFont As System.Windows.Forms.FontDialog
    Public dlgColor As System.Windows.Forms.ColorDialog
	
	''' <summary>
	''' Connection used for the form colour, sheet-name unformatting, the export-history setting,
	''' the owner check and the column-header dialog.
	''' </summary>
	Public db As AQTDatabase
	Public Tname As String
    Public sql As String
    Public queryname As String
    ''' <summary>
    ''' Count of query columns; comhcol_Click reads querycols items 1 to numcols, so it must not
    ''' exceed the collection's count.
    ''' </summary>
    Public numcols As Integer
    ''' <summary>
    ''' Index into output_html_style_options that the font and colour buttons edit.
    ''' </summary>
    Dim html_style_item As Short
    ''' <summary>
    ''' Set during Load to the default sheet name derived from Tname.
    ''' </summary>
    Dim default_filename As String
    ''' <summary>
    ''' Collection of aqtcolinfo; Load joins the names into one string to detect that the query's
    ''' columns changed.
    ''' </summary>
    Public querycols As Collection
    ''' <summary>
    ''' True only while Load assigns the default cmbxl selection, so a selection made by Load can be
    ''' told apart from one made by the user.
    ''' </summary>
    Private setExcelTypeOnLoad As Boolean
    Public schema As String
    Public table As String
    ''' <summary>
    ''' Makes Load show the tables grid and makes comrun call RunMultipleExports instead of closing
    ''' the form.
    ''' </summary>
    Public export_all_tables_in_schema As Boolean
    Public filt As String
    Public export_options As ModExport.export_options_type
    ''' <summary>
    ''' Changes the caption and run button to batch-job wording and skips the filename and
    ''' sheet-name defaults in Load.
    ''' </summary>
    Friend CalledFromAddJob As Boolean
	
    ''' <summary>
    ''' Placeholder put in txtdesc when it is empty after loading.
    ''' </summary>
    Private Const DESC_TEXT As String = "This text will be shown in the Export History"

    ''' <summary>
    ''' Edits the insert column list; with no saved list it starts from the query column names.
    ''' </summary>
    Private Sub comcol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcol.Click
        Try
            If export_options Is Nothing Then
                Exit Sub
            End If
            If querycols Is Nothing Then
                Exit Sub
            End If

            Dim newcolname As String

            ' A saved list wins over the default so earlier edits survive reopening the dialog.
            If export_options.insert_colname <> "" Then
                newcolname = export_options.insert_colname
            Else
                newcolname = ""
                Dim col As aqtDBinterface.aqtcolinfo
                Dim cname As String
                For Each col In querycols
                    cname = col.colname
                    ' A name containing a comma is passed to enquote so the comma-separated list
                    ' stays unambiguous.
                    If cname.Contains(",") Then
                        cname = ModString.enquote(cname, """", """", """")
                    End If
                    newcolname = newcolname & cname & ","
                Next
                ' Drops the trailing comma, so columns id and name give "id,name," and then
                ' "id,name".
                newcolname = ModString.remove_last_char(newcolname, ",")
            End If

            dbainsertc.dbainsertc_colnames = newcolname
            dbainsertc.numcols = CShort(numcols)
            ' The database is chosen from InsertExportFor, so the dialog works against the export
            ' target rather than the source db.
            dbainsertc.db = GetDB(export_options.InsertExportFor)
            dbainsertc.ShowDialog()
            ' Stored back so that the next click reopens with the edited list.
            export_options.insert_colname = dbainsertc.dbainsertc_colnames
        Catch ex As Exception
        End Try
    End Sub
	
	''' <summary>
	''' Lets the user pick the control file; Cancel leaves txtctl as it was.
	''' </summary>
	Private Sub comctl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comctl.Click
		On Error GoTo L
		Dim text_sel As String = txtctl.Text
		Dim filespec As String = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt"
		' Index 2 preselects the Text Files filter.
		Dim filterindex As Short = 2
		Dim s As String = get_save_file_name(text_sel, filespec, filterindex, "", "", True)
		txtctl.Text = text_sel
        If (s = "") Then
            Exit Sub
        Else
            txtctl.Text = s
        End If

        Exit Sub
L: 
	End Sub
	
	''' <summary>
	''' Resets HTML options to their defaults, then reapplies the query title and redraws the style
	''' pane for the selected style.
	''' </summary>
	Private Sub comdef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdef.Click
		
        Try
            If output_html_options Is Nothing Then
                Exit Sub
            End If
            export_set_defaults_html()
            output_html_options.title = queryname
            load_style_info(lsthstyle.SelectedIndex)
        Catch ex As Exception
        End Try
    End Sub
	
	''' <summary>
	''' Picks a save file for the export, offering filters that match the delimiter code.
	''' </summary>
	Private Sub comfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comfile.Click
		On Error GoTo L
		
		Dim s2 As String
        Dim s2b As String
		
		Select Case export_options.delim
			Case "H"
				s2 = "All Files (*.*)|*.*|HTML Files (*.html)|*.html"
			Case "M"
				s2 = "All Files (*.*)|*.*|XML Files (*.xml)|*.xml"
			Case "J"
				s2 = "All Files (*.*)|*.*|JSON Files (*.json)|*.json"
			Case "I"
				s2 = "All Files (*.*)|*.*|SQL Files (*.sql)|*.sql"
			' For Excel, the current file's extension decides which filter comes first. For
			' example, out.xlsx lists Excel 2007 first and anything else lists xls first, so
			' filter index 1 matches the existing type.
			Case "X" 'EXCEL
                Select Case ModString.file_extL(cmbfile.Text)
                    Case "xlsx" : s2 = "Excel 2007 Files (*.xlsx)|*.xlsx|Excel Files (*.xls)|*.xls|XML Spreadsheet (*.xml)|*.xml"
                    Case Else : s2 = "Excel Files (*.xls)|*.xls|Excel 2007 Files (*.xlsx)|*.xlsx|XML Spreadsheet (*.xml)|*.xml"
                End Select
            Case Else
                s2 = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv"
		End Select
		
        s2b = format_filename(cmbfile.Text)

        Dim fileselected As String = get_save_file_name(s2b, s2, 1, "", "", True)
        If (fileselected = "") Then
            Exit Sub
        End If

        ' When the option requires Data Locator files, any other file is rejected before the
        ' filename is stored.
        If (opt.DLExportMustUse.value And Not IsDLFile(fileselected)) Then
            MsgBox("You must export to a Data Locator file")
            Exit Sub
        End If

        SetFileName(fileselected)

        'update the style file selected
		
		output_html_options.stylefile = file_dir(fileselected) & file_fname(output_html_options.stylefile)
		txthstyle.Text = output_html_options.stylefile
		
		Exit Sub
L: 
	End Sub
	
	''' <summary>
	''' Edits the descriptive column headers. If none are saved, it builds them from the column
	''' names.
	''' </summary>
	Private Sub comhcol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhcol.Click
        Try
            If export_options Is Nothing Then
                Exit Sub
            End If

            If export_options.colheaders = "" Then  'create the default for column heads, as the column names, enquoted
                export_options.colheaders = ""
                ' querycols is a 1-based Collection; the IIf keeps a comma from preceding the
                ' first name.
                For i As Short = 1 To numcols
                    Dim col As aqtDBinterface.aqtcolinfo = querycols.Item(i)
                    export_options.colheaders = export_options.colheaders & IIf(i = 1, "", ",") & enquote(col.colname, ",", "(", ")")
                Next
            End If
            'show descriptive names
            dbainsertc.numcols = CShort(numcols)     'number of columns
            dbainsertc.dbainsertc_colnames = export_options.colheaders
            ' Unlike comcol_Click, this dialog uses the source db.
            dbainsertc.db = db
            dbainsertc.ShowDialog()
            export_options.colheaders = dbainsertc.dbainsertc_colnames

        Catch ex As Exception
        End Try

    End Sub
	
	''' <summary>
	''' The button's Tag gives the index: 0 edits the foreground colour and 1 the background colour
	''' of the current style item.
	''' </summary>
	Private Sub comhcolor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comhcolor_1.Click, _comhcolor_0.Click
        Dim Index As Short = CShort(Val(eventSender.tag))
        On Error GoTo L
        dlgColor.FullOpen = True
        If dlgColor.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' The colour is stored as an OLE colour value and displayed in HTML colour format, then
        ' the preview is redrawn.
        txthcolor(Index).Text = format_html_color(System.Drawing.ColorTranslator.ToOle(dlgColor.Color))
        If Index = 0 Then
            output_html_style_options(html_style_item).forecolor = System.Drawing.ColorTranslator.ToOle(dlgColor.Color)
        Else
            output_html_style_options(html_style_item).backcolor = System.Drawing.ColorTranslator.ToOle(dlgColor.Color)
        End If
        show_html_example()
        Exit Sub
L:
    End Sub

    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
        Try
            menhelp_Click(menhelp, New System.EventArgs())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When optstyle(1) is checked a save dialog is shown, so a new style file can be named;
    ''' otherwise an existing file is opened.
    ''' </summary>
    Private Sub comhstyle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhstyle.Click
        On Error GoTo L
		Dim s1 As String
		If (optstyle(1).Checked) Then
			s1 = get_save_file_name(txthstyle.Text, "Style Files (*.css)|*.css", 2, "", "", True)
		Else
			s1 = get_open_file_name(txthstyle.Text, "Style Files (*.css)|*.css", 2, "", Nothing, "")
		End If
        If (s1 = "") Then
            Exit Sub
        End If
		
		txthstyle.Text = s1
		output_html_options.stylefile = s1
		
        Exit Sub
L:
    End Sub
	
	''' <summary>
	''' Validates the options, records remembered settings and starts or hands off the export.
	''' </summary>
	Private Sub comrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrun.Click
		On Error GoTo L
		Dim s As String

        s = check_info()

        ' check_info's message is shown; a non-empty check_file result only stops the run.
        If s <> "" Then
            MsgBox(s)
            Exit Sub
        End If

        s = check_file(export_options, True)
        If s <> "" Then
            Exit Sub
        End If

        flag1 = True
        If export_options.delim = "X" Then
            ' With native Excel export checked, rerunning the cmbxl handler applies the current
            ' version selection before the filename is read.
            If chkxlnative.Checked = True Then
                cmbxl_SelectedIndexChanged(Nothing, Nothing)
            End If

            export_options.filename_excel = file_fname(export_options.filename)
            Dim filetype As String = file_ext(export_options.filename_excel)
            ' The Excel extension is written to settings only when it differs from the remembered
            ' one.
            If LastExcelFileType <> filetype Then
                LastExcelFileType = filetype
                Save_Setting("Settings", "ExcelFileType", LastExcelFileType, False, False, False)
            End If
        End If
        If export_options.delim = "I" Then
            ' The insert table name is recorded in the saved list for INSERT exports.
            set_list_value((txttname.Text), saveinsert_fname, 10)
        End If

        export_options.fastmode = False
        export_options.batchonly = False
        outseq = 0  'set the row counter to zero - it can get incremented in get_xxx_data
        export_save_recent_filenames(export_options.delim, export_options.filename)
        ' For all-tables exports the form stays open and Reset becomes available; a single export
        ' just closes the form.
        If (export_all_tables_in_schema) Then
            RunMultipleExports(export_options)
            Me.btnreset.Enabled = True
        Else
            Me.Close()
        End If
        Exit Sub
L:
        err_msg_simple("comrun_Click", Err.Description, "")
    End Sub
	
	''' <summary>
	''' Shows the font dialog seeded with the current style item's font and stores the chosen font.
	''' </summary>
	Private Sub comsyntf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsyntf.Click
		On Error GoTo L
		Dim ft As FontStyle = FontStyle.Regular
		If output_html_style_options(html_style_item).fontbold = True Then
			ft = FontStyle.Bold
		End If
		If output_html_style_options(html_style_item).fontitalic = True Then
			' FontStyle flags add up: Bold (1) plus Italic (2) gives 3, bold italic.
			ft = ft + FontStyle.Italic
		End If
        dlgFont.Font = New System.Drawing.Font(output_html_style_options(html_style_item).fontname, CSng(output_html_style_options(html_style_item).fontsize), ft)
        If dlgFont.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
		txthfont.Text = dlgFont.Font.Name
		txthsize.Text = CStr(dlgFont.Font.Size)
		output_html_style_options(html_style_item).fontname = dlgFont.Font.Name
		' Size is kept as a Short, so CShort rounds to even: 10.5 becomes 10 and 11.5 becomes 12.
		output_html_style_options(html_style_item).fontsize = CShort(dlgFont.Font.Size)
        chkhbold.CheckState = CInt(IIf(dlgFont.Font.Bold, 1, 0))
        chkhital.CheckState = CInt(IIf(dlgFont.Font.Italic, 1, 0))
		output_html_style_options(html_style_item).fontbold = dlgFont.Font.Bold
		output_html_style_options(html_style_item).fontitalic = dlgFont.Font.Italic
		' Item 2's font is also copied to item 3 so the two styles keep the same font.
		If html_style_item = 2 Then
			output_html_style_options(3).fontname = dlgFont.Font.Name
			output_html_style_options(3).fontsize = CShort(dlgFont.Font.Size)
            output_html_style_options(3).fontbold = dlgFont.Font.Bold
			output_html_style_options(3).fontitalic = dlgFont.Font.Italic
		End If
		
		show_html_example()
		Exit Sub
L: 
	End Sub
	
	''' <summary>
	''' Fills the lists, reconciles export_options with the current table and query, sets the
	''' default file and sheet names and configures the buttons.
	''' </summary>
	Private Sub dbaoutput_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L
        Const routine_name As String = "dbaoutput_load"
		initialise_form(Me, False)
        window_setpos_simple(Me, 3, 42, "DataExport", True, False, 0, 0, 0, 0, False, True)
        lsthstyle.Items.Clear()
        lsthstyle.Items.Add("Background")
        lsthstyle.Items.Add("Heading")
        lsthstyle.Items.Add("Odd rows")
        lsthstyle.Items.Add("Even rows")

        cmbxmlf.Items.Clear()
        cmbxmlf.Items.Add("FlatXMLDataset")
        cmbxmlf.Items.Add("XMLDataset")

        cmbhalign.Items.Clear()
        cmbhalign.Items.Add("Left")
        cmbhalign.Items.Add("Right")
        cmbhalign.Items.Add("Center")
		
		build_filemode(False)   'build in default export mode
		
		' These three tabs are removed at the start of every load.
		ss.TabPages.Remove(tp1)
		ss.TabPages.Remove(tp2)
		ss.TabPages.Remove(tphtml)

        If (Not export_options Is Nothing) Then
            LoadEncoding(cmbencoding, export_options.file_encoding)
        End If

        set_backcolor(Me, db)
		ss.BackColor = Me.BackColor
		
		' The remembered Excel type is read from settings only once, defaulting to xls.
		If LastExcelFileType = "" Then
            LastExcelFileType = GetSetting("Zalvitra", "Settings", "ExcelFileType", "xls")
        End If
        export_get_recent_filenames()

        Dim tabname As String
        If CalledFromAddJob Then
            tabname = "for Batch Job"
        Else
            tabname = "- " & queryname
        End If
        Me.Text = "Export Options " & tabname

        build_tv()
        If export_all_tables_in_schema Then
            Me.ss.SelectedTab = Me.tab_tables
        Else
            Me.ss.SelectedTab = ss.TabPages.Item(0) 'open the first tab
        End If
		
		output_html_options.title = queryname
		
		' Column names are joined with Chr(0), so ID and NAME give "ID" Chr(0) "NAME" Chr(0); a
		' missing column or name becomes "Nothing".
		Dim qcols As String = ""
        If (IsNothing(querycols)) Then
            If dbug Then mod_trace(ROUTINE_NAME, "querycols is nothing", "", "", "", "", "", "", "")
        Else
            For Each col As aqtDBinterface.aqtcolinfo In querycols
                Dim cname As String = "Nothing"
                If Not IsNothing(col) Then
                    If Not IsNothing(col.colname) Then
                        cname = col.colname
                    End If
                End If
                qcols = qcols & cname & Chr(0)
            Next
        End If
		
        Dim setdesc As Boolean = False
        If Not export_all_tables_in_schema Then 'only need sql and filename for single export
            ' A new non-empty table or query name clears the description and the start and end
            ' text. It also sets setdesc, which allows the default sheet and file names below to
            ' be applied.
            If (Tname <> "" And export_options.save_tname <> Tname) Or _
                (queryname <> "" And export_options.save_queryname <> queryname) Then
                export_options.desc = ""
                export_options.start_text = ""
                export_options.end_text = ""
                setdesc = True
            End If
            export_options.save_tname = Tname
            export_options.save_queryname = queryname
        End If
		
		' Changed SQL or columns invalidate the saved headers and insert columns, and the insert
		' table is reset to Tname.
		If (sql <> export_options.query_sql Or qcols <> export_options.querycols) Then
			export_options.colheaders = ""
			export_options.insert_colname = ""
			export_options.insert_tabname = Tname
		End If
		export_options.query_sql = sql
		export_options.querycols = qcols
		
		' Takes the part after the last dot, lowercased, so SALES.ORDERS gives "orders"; a
		' subselect or an all-tables export uses a fixed name instead.
		Dim default_sheetname As String = LCase(text_after_last(Tname, "."))
		Dim s As String = file_ext(export_options.filename)
        default_sheetname = Trim(unformat_col_name(db, default_sheetname))
		If Tname.StartsWith("(") Then
			default_sheetname = "subselect"
		End If
		
		If (export_all_tables_in_schema) Then
			default_sheetname = "<table>"
		End If
		
        Dim new_filename As String
        If Not export_options.batchonly And Not CalledFromAddJob Then
            If setdesc Then
                export_options.sheetname = default_sheetname
            End If ' change the sheetname default to the table name
            ' Extensions starting with xls (xls and xlsx) keep the Excel file name with the
            ' remembered type. Other types rename the file after the sheet with spaces as
            ' underscores, so "my orders" with csv gives my_orders.csv in the same directory.
            If Not s.StartsWith("xls", StringComparison.OrdinalIgnoreCase) Then
                default_sheetname = Replace(default_sheetname, " ", "_")
                new_filename = file_dir(export_options.filename) & default_sheetname & "." & s
                If setdesc Then
                    export_options.filename = new_filename
                End If
            Else
                If setdesc Then
                    export_options.filename = file_dir(export_options.filename) & ModString.file_name(export_options.filename_excel) & "." & LastExcelFileType
                End If
            End If
        End If

        default_filename = default_sheetname
        export_options.lob_prefix = default_sheetname
        cmbinsertdelim.Items.Clear()
        cmbinsertdelim.Items.Add(";")
        cmbinsertdelim.Items.Add("go")
        cmbinsertdelim.Items.Add("/")
        cmbinsertdelim.Text = export_options.insert_stmt_delim

        Databases.LoadComboBoxB(Me.cmbexportfor, db)

        ' The worksheet password is cleared on every load.
        export_options.worksheet_password = ""
        export_options.open_with_worksheet_password = False

        ' The version list is filled only when it has fewer than three items.
        If cmbxl.Items.Count < 3 Then
            cmbxl.Items.Clear()
            cmbxl.Items.Add("2016 (xlsx)")
            cmbxl.Items.Add("2013 (xlsx)")
            cmbxl.Items.Add("2010 (xlsx)")
            cmbxl.Items.Add("2007 (xlsx)")
            cmbxl.Items.Add("1997 to 2003 (xls)")
            If (chkxlnative.Checked) Then
                cmbxl.SelectedItem = "2007 (xlsx)"
            Else
                If (cmbxl.SelectedItem Is Nothing) Then
                    setExcelTypeOnLoad = True
                    cmbxl.SelectedItem = "2007 (xlsx)"
                    setExcelTypeOnLoad = False
                End If
            End If
        End If
        ' The checkbox follows the saved option, and the version list is enabled only for native
        ' export.
        chkxlnative.Checked = export_options.xl_native_export
        If Me.chkxlnative.Checked Then
            Me.cmbxl.Enabled = True
        Else
            Me.cmbxl.Enabled = False
        End If

        If export_all_tables_in_schema Then 'if exporting all tables in schema
            Me.txtschema1.Text = Me.schema
            Me.txtfilter.Text = Me.filt
            ' If the DBMS has owners and no schema was given, the user is prompted for one;
            ' otherwise the tables grid is loaded.
            If db.dbms_owner <> "" And Me.schema = "" Then
                prompt_for_target_database()
            Else
                LoadTablesGrid(schema, filt)
                SetCaption()
            End If
        Else 'normal single table export
            ss.TabPages.RemoveByKey("tab_tables")
        End If

        export_options.write_history = opt.write_export_history(db)

        set_options(False)

        ' flag1 ends false after loading; comrun sets it true.
        flag1 = False

        btnabort.Enabled = False
        btnabort.Visible = export_all_tables_in_schema
        If Me.txtdesc.Text = "" Then Me.txtdesc.Text = DESC_TEXT

        ModMenuToolBar.SetButtonImage(btnabort, "cancel", Nothing, True)

        ModMenuToolBar.SetButtonImage(comhelp, "help", Nothing, True)

        ' A batch-job call shows OK instead of Export.
        If CalledFromAddJob Then
            comrun.Text = " OK  "
            ModMenuToolBar.SetButtonImage(comrun, "ok", Nothing, True)
        Else
            comrun.Text = " Export  "
            ModMenuToolBar.SetButtonImage(comrun, "run", Nothing, True)
        End If
        comhelp.Text = " Help  "
		Exit Sub
L: 
		err_msg_simple(ROUTINE_NAME, Err.Description, "")
	End Sub
	
	Private Sub Set_filename(ByVal fext As String)
        Try

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Selects the child of the first root node whose Name equals tvkey (the last one if several
    ''' match), then focuses the tree. With no match the selection is unchanged, and errors are
    ''' ignored.
    ''' </summary>
    Public Sub set_tv_selected(ByRef tvkey As String)
        Try
            For j As Short = 0 To Me.tvopt.Nodes(0).Nodes.Count - 1
                If Me.tvopt.Nodes(0).Nodes(j).Name = tvkey Then
                    Me.tvopt.SelectedNode = Me.tvopt.Nodes(0).Nodes(j)
                End If
            Next j
            Me.tvopt.Select()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Redraws the style pane for the chosen style item.
    ''' </summary>
    Private Sub lsthstyle_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsthstyle.SelectedIndexChanged
        Try
            load_style_info(lsthstyle.SelectedIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fast-export script and shows it in a message box for the user to copy.
    ''' </summary>
    Public Sub menfast_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfast.Click
        Try
            Dim s2 As String
            Dim delimstring As String = ""
            ' Uses a tab, or the typed delimiter, and falls back to a comma when either is empty.
            If optdelim1.Checked Then
                delimstring = Chr(9)
            ElseIf optdelim2.Checked Then
                delimstring = txtdelim.Text
            End If
            If delimstring = "" Then
                delimstring = ","
            End If

            Dim stringdelim As String
            ' The string delimiter applies only when chkdelim is checked.
            If chkdelim.Checked Then
                stringdelim = txtstring.Text
            Else : stringdelim = ""
            End If

            ' The header line carries the target file and the Unicode choice as y or n;
            ' fast_export appends the statements for Tname.
            s2 = "--Copy this script to the Run SQL window, and run it" & Chr(13) & Chr(10) & "--aqt export,file=" & cmbfile.Text & ",type=fixed,filemode=replace,maxrows=0,fastmode=y,uniwrite=" & IIf(chktunicode.Checked = True, "y", "n") & Chr(13) & Chr(10)
            s2 = s2 & fast_export(Tname, delimstring, stringdelim)

            msg_box(s2, Me, "Fast Export script", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)

        Catch ex As Exception
        End Try
    End Sub

End Class
