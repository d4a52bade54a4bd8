' Handles the load, default-fill, refresh, reset, script-view and file or table picker buttons of
' the data-load form. A load first pushes each active combo's text into its history list, then
' reads the screen into load_options through set_options, stores non-default scan-row counts,
' clears the old script and report files, waits for any running grid query and passes everything
' to load_data. Preview results open in dbadetail, and real runs report through load_show_msg. The
' table pickers raise do_not_load_tab_cols while they rewrite combo text, then call
' change_table_name themselves.
Imports System.Xml
Imports Microsoft.Win32
Imports Syncfusion.XlsIO

Partial Friend Class dbaload
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Filter index last chosen in the text-file dialog, reused as the starting filter on the next
	''' open.
	''' </summary>
	Dim filetype As Short
	''' <summary>
	''' Raised only while comload_Click refreshes the combo history lists.
	''' </summary>
	Dim reloading_combo As Boolean
	Dim full_typelist() As String
	Dim null_list() As String
	''' <summary>
	''' Path of the generated SQL script; empty until the first load, and comscript_Click reads it.
	''' </summary>
	Dim scriptfile As String

    ''' <summary>
    ''' The JSON pair is handed to load_data when the source type is "J"; every other source type,
    ''' including non-XML ones, gets the XML pair.
    ''' </summary>
    Dim jsonelements As Collection
    Dim jsoncolinfo As Collection
    Dim xmlelements As Collection
    Dim xmlcolinfo As Collection

    ''' <summary>
    ''' PreviewMode selects a preview run: the report file is kept, a successful result opens
    ''' dbadetail, and the final load_show_msg call is skipped.
    ''' </summary>
    Private Sub comload_Click(ByVal PreviewMode As Boolean)
		Dim value As Boolean
		Dim style As Integer
		Dim msg, sError, uselist As String
        Dim elements As Collection
        Dim colinfo As Collection
		Dim tmp As String
		Dim npos As Short


		Try

            value = False
            style = 0

            'first check if xqgtab is currently reloading, in which case we cannot run

            If Me.doing_xgtab Then
                ' A running grid query blocks the load entirely rather than queueing it.
                MsgBox("Cannot run the load now as query in currently in process. Please try again.", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Both flags stay raised while combo text and lists are rewritten, so those changes do
            ' not start a column reload; they are cleared before set_options reads the screen.
            Me.reloading_combo = True
            Me.do_not_load_tab_cols = True
            With Me._cmbtable_0
                ' The text is held in tmp, passed to set_list_value with the history list and a
                ' limit of 10, and written back before load_file_list refills the dropdown, so the
                ' box keeps what the user typed.
                tmp = .Text
                set_list_value(tmp, load_tables, 10)
                .Text = tmp
                load_file_list(Me._cmbtable_0, load_tables, Me._cmbtable_0.Text)
            End With
            ' Only the combo for the active source is refreshed: "F" text file, "T" source table,
            ' "X" Excel file, "J" JSON, "XML" XML; the target table combo is always refreshed.
            If load_options.source_type = "F" Then
                With Me._cmbfile_0
                    tmp = .Text
                    set_list_value(tmp, load_files, 10)
                    .Text = tmp
                    load_file_list(Me._cmbfile_0, load_files, Me._cmbfile_0.Text)
                End With
            ElseIf load_options.source_type = "T" Then
                With Me._cmbtable_1
                    tmp = .Text
                    set_list_value(tmp, load_tables_source, 10)
                    .Text = tmp
                    load_file_list(Me._cmbtable_1, load_tables_source, Me._cmbtable_1.Text)
                End With
            ElseIf load_options.source_type = "X" Then
                With Me._cmbfile_1
                    tmp = .Text
                    set_list_value(tmp, load_files_excel, 10)
                    .Text = tmp
                    load_file_list(Me._cmbfile_1, load_files_excel, Me._cmbfile_1.Text)
                End With
            ElseIf load_options.source_type = "J" Then
                With Me.cmbjson
                    tmp = .Text
                    set_list_value(tmp, load_files_json, 10)
                    .Text = tmp
                    load_file_list(Me.cmbjson, load_files_json, Me.cmbjson.Text)
                End With

            ElseIf load_options.source_type = "XML" Then
                With Me.cmbxml
                    tmp = .Text
                    set_list_value(tmp, load_files_xml, 10)
                    .Text = tmp
                    load_file_list(Me.cmbxml, load_files_xml, Me.cmbxml.Text)
                End With
            End If
            Me.reloading_combo = False
            Me.do_not_load_tab_cols = False
            '*** get data from screen

            If Not set_options(True) Then
                Exit Sub
            End If

            If load_options.source_type = "F" Then
                ' A scan count is stored only when it is neither the default nor -1; otherwise the
                ' stored value is removed. For example 500 is saved, while 1000 or -1 deletes the
                ' setting.
                If Not (load_options.create_scan_rows = 1000) And _
                        Not (load_options.create_scan_rows = -1) Then
                    Save_Setting("Settings", "LoadFileScan", _
                                        load_options.create_scan_rows, False, False, False)
                Else
                    Delete_Setting("Zalvitra", "Settings", "LoadFileScan", False)
                End If
            End If
            If load_options.source_type = "X" Then
                ' Same rule for Excel, whose default scan count is 100 instead of 1000.
                If Not (load_options.create_scan_rows = 100) And _
                        Not (load_options.create_scan_rows = -1) Then
                    Save_Setting("Settings", "LoadXLScan", _
                                        load_options.create_scan_rows, False, False, False)
                Else
                    Delete_Setting("Zalvitra", "Settings", "LoadXLScan", False)
                End If
            End If

            ' Run buttons are switched on here and back off after load_data returns or in the
            ' Catch block.
            SetRunButtons(True) '4.1.5915

            'Latest version only generates one script file
            scriptfile = opt.defdir.value & "\loadscript.sql"
            ' Deleting the previous script matters because the script button below is shown only
            ' when this run wrote a non-empty script.
            DeleteFile(scriptfile)

            'delete report file
            If Not PreviewMode Then
                DeleteFile(load_options.reportfile)
            End If

            'wait here for a query if it running at the moment
            'the query cam run only when xgtab is not reloading
            Do While Me.doing_xgtab
                ' Polls every 100 ms and pumps messages so the grid query can finish before
                ' load_data reads the grid.
                Me.ToolStripStatusLabel1.Text = "Waiting for query to complete"
                Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            Loop
            If load_options.source_type = "J" Then
                elements = jsonelements
                colinfo = jsoncolinfo
            Else
                elements = xmlelements
                colinfo = xmlcolinfo
            End If
            ' value and style start as False and 0 and are read afterwards as the preview success
            ' flag and the message box style. The target row count goes through CShort, so above
            ' 32767 rows it raises an overflow that the Catch reports.
            uselist = load_data(Me.ToolStripStatusLabel1, Me.comabort, _
                                PreviewMode, _
                                Me.full_typelist, Me.null_list, _
                                value, style, _
                                Me.xa, Me.xw, Me.xs, _
                                CShort(Me.xgTab.DataRows.Count), _
                                scriptfile, _
                                excelEngine, excelFile, Nothing, _
                                elements, colinfo)

            SetRunButtons(False) '4.1.5915

            Me.ToolStripStatusLabel1.Text = uselist

            If PreviewMode Then
                If value Then
                    ' The detail form's data sources are cleared so it shows only the preview grid
                    ' without its editor.
                    dbadetail.f = Nothing
                    dbadetail.db = Nothing
                    dbadetail.dbg = Nothing
                    dbadetail.ec.Visible = False
                    dbadetail.xgDetail.BorderStyle = BorderStyle.None
                    dbadetail.xgDetail.Visible = True
                    dbadetail.button_id = ""

                    dbadetail.ToolStripStatusLabel1.Text = uselist
                    dbadetail.Text = "Preview of data that will be loaded into your table"
                    dbadetail.ShowDialog(Me)
                Else
                    '4.0 merge code for data file location errors
                    MsgBox(uselist, CType(style, MsgBoxStyle))
                End If
            End If

            '2.12.0221 if using sqlserver, there is an issue of running
            'lines of sqls to override the default data types with memo
            'instead, generate insert statements to be run by user if they 
            'want to use memo
            Me.comscript.Visible = False
            ' The script is read with a small limit only to test whether it has content; the
            ' button appears only for insert or update runs with script generation on.
            If (load_options.insert_mode Or load_options.update_mode) And _
                     load_options.gen_script Then
                tmp = read_file(scriptfile, 10, False, True, False, True, True, "")
                If tmp <> "" Then
                    Me.comscript.Visible = True
                End If
            End If
            If Not PreviewMode Then
                load_show_msg(uselist, style)
            End If

		Catch ex As Exception
            ' Restores the buttons when any step of the load throws.
            SetRunButtons(False) '4.1.5915
            err_msg_simple("dabload > comload_Click: ", ex.Message, "")

        End Try

	End Sub
	''' <summary>
	''' Appends source rows until the source grid has as many rows as the target grid, then fills
	''' empty value cells in the appended rows with a default for the target column type. Example: 3
	''' source rows and 5 target rows add two rows, indexes 3 and 4, and only those are examined.
	''' </summary>
	Private Sub comdef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Comdef.Click
		Dim i As Short
		Dim default_value As String
		Dim source_rows As Short
		Dim unique_type As String
		Dim tmp As String
		Dim prec As Integer
		Dim scale As Integer
		Dim timestamp_value As Database.timestamp_type
		
		
		Try '4.1.213
			
			source_rows = CShort(Me.xgSource.DataRows.Count)
			mapping_changed = True
			set_row_number()
			If Me.xgSource.DataRows.Count < Me.xgTab.DataRows.Count Then
				For i = Me.xgSource.DataRows.Count + 1 To Me.xgTab.DataRows.Count
                    With Me.xgSource.DataRows.AddNew()
                        ' The new row's cell 4 gets i + 9999, so the fifth row gets 10004.
                        .Cells(4).Value = i + 9999
                        .EndEdit()
                    End With
                Next i
			End If
			' source_rows was taken before rows were added, so rows that already existed keep
			' their values.
			For i = source_rows To Me.xgTab.DataRows.Count - 1
				If Len(Me.xgSource.DataRows(i).Cells(2).Value) = 0 Then
					default_value = ""
					tmp = ""
					unique_type = ""
					unformat_column_type(db, CStr(Me.xgTab.DataRows(i).Cells(2).Value), tmp, unique_type, prec, scale)
					' "N" and "Y" default to "0", "D" and "T" format the current time with the
					' database's date or time format, "S" builds a timestamp from the current
					' clock parts, and any other type leaves the cells empty.
					Select Case unique_type
						Case "N"
							default_value = "0"
						Case "D"
							default_value = VB6Format(Now, db.dformat)
						Case "T"
							default_value = VB6Format(Now, db.tformat)
						Case "S"
							timestamp_value = New Database.timestamp_type()
							timestamp_value.yy = CShort(Year(Now))
							timestamp_value.mm = CShort(Month(Now))
							timestamp_value.dd = CShort(DateAndTime.Day(Now))
							timestamp_value.hh = CShort(Hour(Now))
							timestamp_value.nn = CShort(Minute(Now))
							timestamp_value.ss = CShort(Second(Now))
							default_value = format_timestamp(timestamp_value, True, 0, 0, 0, db, False)
						Case "Y"
							default_value = "0"
					End Select
					Me.xgSource.DataRows(i).Cells(2).Value = default_value
					Me.xgSource.DataRows(i).Cells(3).Value = default_value
				End If
			Next i
            ' Pushes the new defaults through source_setvalue_all and updates the scan note.
            source_setvalue_all()
            SetScanNote()
        Catch ex As Exception
            err_msg_simple("dabload > comdef_Click: ", ex.Message, "")

        End Try

	End Sub
	Private Sub comrefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrefresh.Click
		
		' Reloads the column lists for the target table, slot 0.
		change_table_name(0)
	End Sub
	Private Sub comreset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comreset.Click
		' Zeroing mapping_items before rebuilding the grid discards the current mappings.
		mapping_items = 0
		load_xgsource_grid(num_source_cols, True)
		source_setvalue_all()
		SetScanNote()
	End Sub
	
	
	Private Sub comscript_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comscript.Click
		Dim msg As String
		
		If scriptfile <> "" Then
			' Reads up to 100000 of the script; an empty path gives an empty message.
			msg = read_file(scriptfile, 100000, False, True, False, True, True, "")
		Else
			msg = ""
		End If
		
		' Above 49000 characters the title notes the size, so 60000 characters gives
		' "loadscript.sql (first 60000 bytes)".
		msg_box(msg, Me, scriptfile & IIf(Len(msg) > 49000, " (first " & Len(msg) & " bytes)", ""), False, True, False, False, Nothing, True, db, False, 0, False, False, "", False, False, Nothing)
	End Sub
	''' <summary>
	''' Index 0 chooses the target table from db and index 1 the source table from source_db; the
	''' chosen database replaces db or source_db and the table name fills the matching combo.
	''' </summary>
	Private Sub comselClick(ByVal index As Integer)

        '4.2.5111 new options for changing source db different from target db
        'need to stop creating loaded table cols before changing the table, resume
        'after the table is changed.

		On Error GoTo teh_err
		
		dbanewtab_tabonly = True
		dbanewtab_schemaonly = False
		dbanewtab_comfrom = "T"

        If index = 0 Then
            dbanewtab.db = db
            dbanewtab.dbg = db.db_group
            ' For index 0 the dialog is seeded with the source table combo's text, and for index 1
            ' with the target table combo's.
            dbanewtab.set_table_list(Me._cmbtable_1.Text)

        Else
            dbanewtab.db = source_db
            If source_db Is Nothing Then
                dbanewtab.dbg = Nothing
            Else
                dbanewtab.dbg = source_db.db_group
            End If
            dbanewtab.set_table_list(Me._cmbtable_0.Text)
        End If
        If index = 0 Then
			dbanewtab.title = "Select table to be loaded"
        Else
            dbanewtab.title = "Select table to load into " & Me._cmbtable_0.Text
        End If
		dbanewtab.showdblist = True

        dbanewtab.allow_diffdb = True
        dbanewtab.showcopy = False
		dbanewtab_type = ""
		dbanewtab.ShowDialog()
		' A zero selection count means the dialog was cancelled, so nothing changes.
		If seltabsnum = 0 Then
			Exit Sub
		End If

        ' Suppresses column reloading while both combos are rewritten; change_table_name then
        ' reloads the columns once for the changed slot.
        Me.do_not_load_tab_cols = True

        If index = 0 Then
            Me._cmbtable_0.Text = seltabs(1).tabname_quoted
            Me._cmbdbs_0.Text = dbanewtab_db.name
            db = dbanewtab_db
        Else
            Me._cmbtable_1.Text = seltabs(1).tabname_quoted
            Me._cmbdbs_1.Text = dbanewtab_db.name
            source_db = dbanewtab_db
        End If
        Me.do_not_load_tab_cols = False

        change_table_name(CShort(index))

        '4.2.5111 changing to another table we need to clear the columns on
        'the mapping screen and reload the tab_cols
		


		Exit Sub
teh_err: 
        ' Any error is reported with its description and leaves the selection as it stood.
        err_msg_simple("dbaload > comsel: ", Err.Description, "")

    End Sub
	
	''' <summary>
	''' Index 0 opens a csv or text file, starting on the last used filter; index 1 opens Excel,
	''' starting on the .xls filter only when the last saved type is "xls" and on the 2007 filter
	''' otherwise.
	''' </summary>
	Private Sub comselfile_click(ByVal index As Integer)
		Dim file_name As String
		Dim filter As String
		Dim length As Integer
        Dim default_filename As String
		
		'4.1.5812 allow both excel 1997-2003 and excel 2007-2013
		On Error GoTo teh_err
		
        If LastExcelFileTypeLoad = "" Then
            ' The saved Excel type is read once and cached in LastExcelFileTypeLoad, defaulting to
            ' "xls".
            LastExcelFileTypeLoad = GetSetting("Zalvitra", "Settings", "ExcelFileTypeLoad", "xls")
        End If

		length = 1
        If index = 0 Then
            filter = "csv Files (*.csv)|*.csv|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            length = Me.filetype
            default_filename = Me._cmbfile_0.Text
        Else
			filter = "Excel Files (*.xls)|*.xls|Excel 2007 Files (*.xlsx,*.xlsm,*.xlsb)|*.xlsx;*.xlsm;*.xlsb"
            default_filename = Me._cmbfile_1.Text
			If LastExcelFileTypeLoad <> "xls" Then
				length = 2
			End If
		End If
		
        ' length goes in as the starting filter index and is read afterwards as the filter the
        ' user chose.
        file_name = get_open_file_name(default_filename, filter, length, "", Nothing, "")
		
		' An empty name means the dialog was cancelled.
		If file_name = "" Then
			Exit Sub
		End If


        If index = 0 Then
            Me._cmbfile_0.Text = file_name
            Me.filetype = length
        Else
            Me._cmbfile_1.Text = file_name
            Dim ext As String
            ' Filter 1 maps to "xls" and anything else to "xlsx"; the setting is written only when
            ' the type changes.
            If length = 1 Then
				ext = "xls"
			Else
				ext = "xlsx"
			End If
			If LastExcelFileTypeLoad <> ext Then
				LastExcelFileTypeLoad = ext
                Save_Setting("Settings", "ExcelFileTypeLoad", LastExcelFileTypeLoad, False, False, False)
			End If
		End If
		
		Exit Sub
' Errors end the handler without a message.
teh_err: 
	End Sub

	''' <summary>
	''' Index 2 offers a text filter and other indexes a csv filter; starting on filter 2 preselects
	''' that type.
	''' </summary>
	Private Sub comseloutfile_Click(ByVal index As Integer) 
		Dim file_name As String
		Dim filter As String
		Dim length As Short
		
		On Error GoTo teh_err
		
		If index = 2 Then
			filter = "All Files (*.*)|*.*|Text Files (*.txt)|*.txt"
		Else
			filter = "All Files (*.*)|*.*|CSV Files (*.csv)|*.csv"
		End If
        length = 2

        file_name = get_save_file_name(Me.txtoutfile(CShort(index)).Text, filter, length, "", "", False)
		
		' Only a non-empty name replaces the output path, so cancelling keeps the old one.
		If file_name <> "" Then
			Me.txtoutfile(CShort(index)).Text = file_name
		End If
		Exit Sub
teh_err: 
	End Sub
End Class
