' Keeps a list of recently used export file names for each export format, loads those lists from
' the settings store and writes them back, and fills the file and directory pickers of an export
' dialog from them. export_get_recent_filenames fills the module-level collections (export_csv,
' export_excel and the others), each from a "+"-joined settings string.
' export_save_recent_filenames adds a name to one collection through set_list_value and saves that
' collection back under the same key. Export_Load_dirs then reads the collection for one format.
' If that collection is still Nothing, it returns without touching the controls. The option
' classes below carry the settings and running counters of an export.
Imports Xceed.Grid
Imports System.IO
Imports Xceed.Editors
Imports Xceed.Grid.Printing
Imports Xceed.Editors.Printing
Imports Syncfusion.XlsIO

Partial Module ModExport

   ''' <summary>
   ''' The format can be given as a word or as a numeric code, such as "excel" or "1". These codes
   ''' differ from the single letters used by export_save_recent_filenames.
   ''' </summary>
   Friend Sub Export_Load_dirs(cmbdir As Windows.Forms.ListControl, cmbfile As Windows.Forms.ComboBox, filetype As String)
      ' Any exception ends the routine silently, so the controls can be left partly filled.
      Try
         Dim coll As Collection = Nothing, filename As String, cmbfile_text As String, dircoll As Collection
         Select Case filetype
            Case "html", "5"
               coll = export_html
            Case "excel", "1"
               coll = export_excel
            Case "insert", "3"
               coll = export_insert
            Case "xml", "6"
               coll = export_xml
            Case "json", "7"
               coll = export_json
            Case "del", "0"
               coll = export_csv
            Case "fixed", "4"
               coll = export_fixed
            Case "grid", "2"
               coll = export_grid
         End Select
         ' An unknown format string, or a collection that was never loaded, leaves both controls
         ' untouched.
         If coll Is Nothing Then Exit Sub

         ' The typed file text is saved before Items.Clear and restored afterwards, so
         ' repopulating the list keeps the user's current entry.
         cmbfile_text = cmbfile.Text
         cmbfile.Items.Clear()
         For Each filename In coll
            cmbfile.Items.Add(filename)
         Next
         cmbfile.Text = cmbfile_text

         ' Passing Nothing for the directory control refreshes only the file list.
         If cmbdir Is Nothing Then Exit Sub
         dircoll = New Collection
         ' The default export directory is added first with a trailing backslash, so it heads the
         ' list even when there is no history.
         dircoll.Add(opt.DefaultExportDirectory & "\")
         For Each filename In coll
            Dim dir As String
            dir = file_dir(filename)
            ' Only the directory part of each recent file is kept, added through
            ' collection_add_if_not_present.
            collection_add_if_not_present(dircoll, dir)
         Next
         ' ListControl has no Items property, so the control is cast to its concrete type. Any
         ' ListControl that is neither a ListBox nor a ComboBox fails the ComboBox cast and is
         ' swallowed by the Catch.
         If TypeOf cmbdir Is Windows.Forms.ListBox Then
            Dim lstBox As ListBox
            lstBox = cmbdir
            lstBox.Items.Clear()
            For Each dir As String In dircoll
               lstBox.Items.Add(dir)
            Next
         Else
            Dim cmb As ComboBox
            cmb = cmbdir
            cmb.Items.Clear()
            For Each dir As String In dircoll
               cmb.Items.Add(dir)
            Next
         End If
         ' The directory box is set to the folder of the file text saved before the lists were
         ' rebuilt, not to a folder picked from the list.
         cmbdir.Text = file_dir(cmbfile_text)
      Catch ex As Exception
      End Try
   End Sub
   ''' <summary>
   ''' Simple holder that pairs two name strings with a DataRow. The constructor only copies its
   ''' arguments.
   ''' </summary>
   Class Export_Table_Type
      Public tabname As String
      Public tname As String
      Public dr As DataRow
      Sub New(in_tabname As String, in_tname As String, in_dr As DataRow)
         tabname = in_tabname
         tname = in_tname
         dr = in_dr
      End Sub
   End Class

   'set and save list of most recently used export files
   Friend Sub export_save_recent_filenames(filetype As String, filename As String)
      Try
         ' The codes are single letters. An empty string selects fixed-width, and every other
         ' value, including unlisted letters, falls through to CSV.
         Select Case filetype
            Case "I"
               ' The collection is updated in memory first. It is then written out in full, joined
               ' with "+", so the stored string always mirrors the list that Export_Load_dirs will
               ' show.
               set_list_value(filename, export_insert, 10)
               Save_Setting("Settings", "ExportInsertFiles", collection_tostring(export_insert, "+", False, False, False), False, False, False)
            Case "H"
               set_list_value(filename, export_html, 10)
               Save_Setting("Settings", "ExportHTMLFiles", collection_tostring(export_html, "+", False, False, False), False, False, False)
            Case "X"
               set_list_value(filename, export_excel, 10)
               Save_Setting("Settings", "ExportExcelFiles", collection_tostring(export_excel, "+", False, False, False), False, False, False)
            Case "M"
               set_list_value(filename, export_xml, 10)
               Save_Setting("Settings", "ExportXMLFiles", collection_tostring(export_xml, "+", False, False, False), False, False, False)
            Case "J"
               set_list_value(filename, export_json, 10)
               Save_Setting("Settings", "ExportJSONFiles", collection_tostring(export_json, "+", False, False, False), False, False, False)
            ' An empty filetype is the fixed-width code here. A value such as "D" is not matched
            ' and is saved to the CSV list.
            Case ""
               set_list_value(filename, export_fixed, 10)
               Save_Setting("Settings", "ExportFixedFiles", collection_tostring(export_fixed, "+", False, False, False), False, False, False)
            Case "G"
               set_list_value(filename, export_grid, 10)
               Save_Setting("Settings", "ExportGRIDFiles", collection_tostring(export_grid, "+", False, False, False), False, False, False)
            Case Else
               set_list_value(filename, export_csv, 10)
               Save_Setting("Settings", "ExportCSVFiles", collection_tostring(export_csv, "+", False, False, False), False, False, False)
         End Select
      Catch ex As Exception
      End Try
   End Sub
   ''' <summary>
   ''' Reads all eight lists, splitting on "+" under the same keys the save routine writes. An
   ''' exception part way through stops the remaining lists from loading, while those already
   ''' assigned keep their new values.
   ''' </summary>
   Friend Sub export_get_recent_filenames()
      Try
         export_csv = splitup_line_coll(Get_Setting("Settings", "ExportCSVFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
         export_excel = splitup_line_coll(Get_Setting("Settings", "ExportExcelFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
         export_insert = splitup_line_coll(Get_Setting("Settings", "ExportInsertFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
         export_html = splitup_line_coll(Get_Setting("Settings", "ExportHTMLFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
         export_xml = splitup_line_coll(Get_Setting("Settings", "ExportXMLFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
         export_fixed = splitup_line_coll(Get_Setting("Settings", "ExportFixedFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
         export_json = splitup_line_coll(Get_Setting("Settings", "ExportJSONFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
         export_grid = splitup_line_coll(Get_Setting("Settings", "ExportGRIDFiles", "", False, False), "+", True, False, False, "", False, False, False, False, False, False, False, False)
      Catch ex As Exception
      End Try
   End Sub
   ''' <summary>
   ''' Carries every setting for one export run, plus counters that the export updates as it writes,
   ''' such as outnumrows, numfiles, filenames and numrows_exported.
   ''' </summary>
   Class export_options_type
      Public delim As String 'D - delimited, X - Excel, H - HTML, I - insert stmt
      Public stringdelim As Boolean
      Public stringdelimval As String
      Public maxrows As Integer
      Public filename As String
      Public filename_actual As String 'actual filename (not including worksheet name)
      Public filename_excel As String 'actual excel filename - different from filename if commitrows option used
      Public append As Boolean
      Public overwrite As Boolean
      Public newfile As Boolean
      Public outnull As String
      Public remdel As Boolean
      Public remlf As Boolean
      Public inc_colheaders As Boolean
      Public colheaders As String
      Public prompt As Boolean
      Public start_text As String
      Public end_text As String
      Public user_defined_dates As Boolean
      Public query_sql As String
      Public include_blank As Boolean
      Public gen_ctl_file As Boolean
      Public ctlfile_name As String
      Public insert_tabname As String
      Public insert_inc_cols As Boolean
      Public insert_colname As String
      Public insert_maxlen As Integer
      Public insert_todate As Boolean
      Public InsertExportFor As String 'conversion mode from which export is called
      Public write_as_unicode As Boolean
      Public insert_stmt_delim As String
      Public sheetname As String
      Public startrow As Integer
      Public startcol As Integer
      Public startfrom As Boolean
      Public xl_fastmode As Boolean
      Public worksheet_password As String
      Public open_with_worksheet_password As Boolean
      Public xml_format As String
      Public xml_gen_dtd As Boolean
      Public xml_dtd_filename As String
      Public show_blobs_as_files As Boolean
      Public lob_filetype As String
      Public lob_subdir As String
      Public lob_prefix As String
      Public fastmode As Boolean
      Public querycols As String
      Public batchonly As Boolean
      Public xl_native_export As Boolean
      Public xl_native_filetype As String
      Public xl_only_save_at_end As Boolean
      Public xl_format_numbers_as_numeric As Boolean
      Public xl_bulk_date_formatting As Boolean
      Public replace_x00 As Boolean
      Public lob_use_qualified_filenames As Boolean
      Public run_macro As String
      Public export_nulls_as_space As Boolean
      Public sheetname_actual As String 'actual worksheetname only (not adjusted for commitrows option)
      Public file_encoding As String 'encoding used when .NET writes file
      Public xml_node_name As String 'XML node name for multiple rows
      Public write_to_mult_files As Boolean
      Public max_rows_per_file As Integer
      Public outnumrows As Integer 'number of rows currently being output to int current file
      Public numfiles As Integer 'current number of files generated
      Public filenames As Collection 'list of filenames generated
      Public csv_delim As String
      Public csv_delim2 As String
      Public numrows_exported As Integer
      Public desc As String
      Public write_history As Boolean
      Public Is_DL_Export As Boolean

      Public DLinfo As DLdata
      Public DL_mode As String
      Public DL_profile As String
      Public DL_desc As String
      Public DL_keywords As String
      Public DL_properties As String

      Public export_all_tables_in_schema As Boolean 'Export all tables mode
      Public schema As String 'Schema to export 
      Public filter As String 'Sql filter for tables
      Public include_tables As Collection 'include tables
      Public exclude_tables As Collection 'exclude tables

      Public stop_on_error As Boolean 'Stop on any multiple export error occur

      'Syncfusion excelengine
      Public excelEngine As Syncfusion.XlsIO.ExcelEngine

      'fields from inspector info
      Public dbname As String
      Public save_tname As String
      Public save_queryname As String

      Public append_date As String 'date appended to file/table name

      Public DoNotCreateIfEmpty As Boolean
      Public NoExportFile As Boolean

      ''' <summary>
      ''' A new instance starts from export_set_defaults. The flag selects the all-tables-in-schema
      ''' variant of those defaults.
      ''' </summary>
      Public Sub New(Optional AllTablesInSchemaMode As Boolean = False)
         export_set_defaults(Me, AllTablesInSchemaMode)
      End Sub
      ''' <summary>
      ''' Loads the stored option string into this instance. All-tables mode reads key
      ''' "ExportoptsM", and normal mode reads "Exportopts".
      ''' </summary>
      Public Sub GetSavedOptions(Optional AllTablesInSchemaMode As Boolean = False)
         Dim optstr As String
         optstr = Get_Setting("Settings", "Exportopts" & IIf(AllTablesInSchemaMode, "M", ""), "", False, False)
         ' If nothing has been stored yet, the defaults are applied instead of parsing an empty
         ' string. If a string was stored, export_set_options parses it into the fields.
         If optstr = "" Then
            export_set_defaults(Me, AllTablesInSchemaMode)
         Else
            export_set_options(Me, optstr, AllTablesInSchemaMode, False)
         End If
      End Sub
      Public Function Clone() As export_options_type
         Return Nothing
      End Function
      Public Function FullName() As String
         Return FullName(filename_actual, sheetname_actual)
      End Function
      ''' <summary>
      ''' Only Excel exports (delim "X") add the worksheet in parentheses. For example, "out.xlsx"
      ''' with sheet "Data" gives "out.xlsx (Data)", and any other delim returns fname unchanged.
      ''' </summary>
      Public Function FullName(fname As String, sheetname As String) As String
         Dim ret As String
         ret = fname
         If delim = "X" Then ret = ret & " (" & sheetname & ")"
         Return ret
      End Function
      ''' <summary>
      ''' Builds a short label for messages. When more than one output was produced it reports a
      ''' count instead of a name: numfiles 3 with delim "X" gives "3 worksheets", and with any
      ''' other delim "3 files". A numfiles of 0 or 1 uses FullName.
      ''' </summary>
      Public Function FullNameMsg() As String
         If numfiles > 1 Then
            Return numfiles & IIf(delim = "X", " worksheets", " files")
         Else
            Return FullName()
         End If
      End Function
   End Class
   ''' <summary>
   ''' Holds settings for an HTML export. The table attributes are kept as strings so they can be
   ''' written into the table tag as they stand.
   ''' </summary>
   Public Class output_html_options_type
      Public cellborder As String 'border attribute in html table tag
      Public cellpadding As String 'cellpadding attribute in html table tag
      Public cellspacing As String 'cellspacing attribute in html table tag
      Public styletype As Short 'type of style 1 = external file, 2 = internal
      Public stylefile As String 'style file
      Public title As String 'html title
   End Class
   ''' <summary>
   ''' Font and color settings for HTML output. The colors are held as Integer values.
   ''' </summary>
   Public Class output_html_style_options_type
      Public fontname As String 'font name
      Public fontsize As Short 'font size
      Public fontbold As Boolean 'true if bold
      Public fontitalic As Boolean 'true if italic
      Public alignment As String 'cell alignment
      Public forecolor As Integer 'text color
      Public backcolor As Integer 'cell background color
   End Class
   ''' <summary>
   ''' Maps the append-date setting to a position, ignoring case: "DATETIME" gives 0, "date" gives
   ''' 1, "Time" gives 2, and any other text gives -1. The result comes back boxed as Object. There
   ''' is no Try, so a Nothing argument throws at ToUpper.
   ''' </summary>
   Friend Function export_append_date_index(adate As String) As Object
      Select Case adate.ToUpper
         Case "DATETIME"
            Return 0
         Case "DATE"
            Return 1
         Case "TIME"
            Return 2
      End Select
      Return -1
   End Function
End Module
