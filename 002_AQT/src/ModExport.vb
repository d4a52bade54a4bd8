' Prepares and validates file exports. It fills export option objects with defaults, expands
' placeholders in file names and header text, and checks whether the target file or Excel
' worksheet may be written. It also emits the HTML header, CSS and XML DTD text that come before
' exported data. export_set_defaults resets the passed options object and, through
' export_set_defaults_html, the module-wide HTML style state that get_data_file_gen_htmlstyle and
' get_data_file_htmlheader later read. check_file returns an empty string when the export may go
' ahead and a message otherwise, so it is meant to run before any output is written.
Imports System.IO

Partial Module ModExport
    Public export_filename As String
    Public export_result As String
    Public export_csv As Collection
    Public export_excel As Collection
    Public export_insert As Collection
    Public export_html As Collection
    Public export_xml As Collection
    Public export_fixed As Collection
    Public export_json As Collection
    Public export_grid As Collection

    Private Const ENDDELIM As String = "<cr>"


    ''' <summary>
    ''' Expands the text placeholders used in start and end text. For example, t = "Rows:
    ''' &lt;numrows&gt;" with nr = 25 gives "Rows: 25", and "&lt;blank&gt;" is removed entirely.
    ''' &lt;sql&gt; inserts the query text as is, while &lt;sqlc&gt; inserts it after passing it
    ''' through clean_text3.
    ''' </summary>
    Public Function export_replace_text(ByRef export_options As export_options_type, ByRef t As String, ByRef nr As Integer) As String
        Dim td As String
        td = t
        td = Replace(td, "<blank>", "")
        td = Replace(td, "<numrows>", CStr(nr))
        td = Replace(td, "<sql>", export_options.query_sql)
        ' The InStr test means clean_text3 runs only when the <sqlc> placeholder is actually
        ' present.
        If InStr(td, "<sqlc>") > 0 Then td = Replace(td, "<sqlc>", modstring.clean_text3(export_options.query_sql, 0, False))
        ' The Visual Basic Replace function can return Nothing for a zero-length input, so the
        ' result is normalised to an empty string before it is returned.
        If td Is Nothing Then td = ""
        export_replace_text = td

    End Function

    ''' <summary>
    ''' Returns an empty string when the export described by export_options may go ahead, or an
    ''' error message otherwise. In online mode the message is also shown in a message box. Every
    ''' failing branch sets errmsg and leaves through Exit Try, so the Insert-table check at the end
    ''' runs only when the earlier checks passed. An exception anywhere becomes the returned
    ''' message.
    ''' </summary>
    Public Function check_file(ByRef export_options As export_options_type, ByRef onlinemode As Boolean) As String
        Dim errmsg2 As String
        Dim errmsg As String
        Const example As String = " or specify a FILEMODE of APPEND, REPLACE or NEW"
        Const example_grid As String = " or specify Replace, Append or Create New"
        Dim filename As String = ""
        Dim filearooo As Boolean

        Try

            errmsg = ""
            filename = export_options.filename

            ' A repository file (as recognised by modDocLoc.IsDLFile) cannot be combined with
            ' Create New. The exception is an Excel export, where Create New applies to the
            ' worksheet rather than the file.
            If modDocLoc.IsDLFile(filename) And export_options.newfile And export_options.delim <> "X" Then
                errmsg = "Cannot specify Create New with a Document Locator file"
                If onlinemode Then MsgBox(errmsg)

            ElseIf export_options.append = False And export_options.overwrite = False And export_options.newfile = False Then
                ' A templated name expands to a different file per table, so the existence check
                ' below cannot be run against it. Such names therefore demand an explicit Replace
                ' or Append.
                If (InStr(1, filename, "<table>", CompareMethod.Text) > 0 Or InStr(1, filename, "<schema>", CompareMethod.Text) > 0) Then
                    errmsg = "When your file name contains <schema> or <table>, you must specify either Replace or Append"
                    If onlinemode Then MsgBox(errmsg)
                    Exit Try
                Else

                    ' check if this file exists
                    errmsg2 = ""

                    If (modDocLoc.IsDLFile(filename)) Then
                        ' Repository files are checked through modDocLoc. Failure is reported
                        ' through the shared Module1.errmsg rather than the return value.
                        filearooo = modDocLoc.DLFileExists(filename, Module1.errmsg)
                        If Module1.errmsg <> "" Then
                            errmsg = "Unable to access Document Locator repository"
                            If onlinemode Then MsgBox(errmsg)
                            Exit Try
                        End If
                    Else
                        filearooo = fileexists(filename, True)
                    End If

                    ' For Excel exports (delim "X"), an existing workbook is not an error in
                    ' itself. Only an existing sheet with the same name is. filearooo is reused
                    ' from this point on to mean that the sheet exists.
                    If export_options.delim = "X" Then
                        If filearooo Then
                            If (modDocLoc.IsDLFile(filename)) Then
                                ' The repository copy is fetched to a local file so that the
                                ' workbook can be opened by path. filename is replaced with that
                                ' local path.
                                filename = modDocLoc.DLGetFileFromRepository(filename, Module1.errmsg, False)
                                If Module1.errmsg <> "" Then
                                    errmsg = "Unable to get file from Document Locator repository"
                                    If onlinemode Then MsgBox(errmsg)
                                    Exit Try
                                End If
                            End If

                            ' Two ways to inspect the workbook: the XlsIO engine when the native
                            ' export is selected, otherwise the Excel interop application. Both
                            ' open the file, test for the sheet and close the workbook again.
                            If export_options.xl_native_export Then
                                Dim wb As Syncfusion.XlsIO.IWorkbook = Nothing

                                Dim xlapp3 As New Syncfusion.XlsIO.ExcelEngine
                                Dim xlapp2 As Syncfusion.XlsIO.IApplication = xlapp3.Excel
                                excel_open_workbook(filename, xlapp2, wb, errmsg2, Nothing, Nothing, False)
                                If errmsg2 = "" Then
                                    filearooo = xl_sheet_exists(wb, export_options.sheetname)
                                    ' The workbook is closed only if it opened. The engine is
                                    ' disposed in either case.
                                    wb.Close()
                                End If
                                xlapp3.Dispose()
                            Else
                                Dim wb2 As Microsoft.Office.Interop.Excel.Workbook = Nothing

                                Dim errmsg3 As String = ""
                                Dim exp As Boolean = False
                                Dim xlappx As Microsoft.Office.Interop.Excel.Application = get_excel_application(errmsg3, exp)

                                If errmsg3 = "" Then
                                    exp = False
                                    errmsg2 = modLoad.excel_open_workbook(filename, xlappx, wb2, exp, False)


                                    If errmsg2 = "" Then
                                        filearooo = xl_sheet_exists(wb2, export_options.sheetname)
                                        ' A workbook the running Excel already had open stays open.
                                        If Not exp Then wb2.Close(False)
                                    End If
                                Else
                                    errmsg2 = errmsg3
                                End If
                            End If

                            ' cannot open workbook
                            If errmsg2 <> "" Then
                                If onlinemode Then MsgBox(errmsg2)
                                errmsg = errmsg2
                                Exit Try
                            End If

                            If filearooo Then
                                ' The worksheet name is wrapped in literal quotes. The message
                                ' then adds a hint that uses the grid's option names in online
                                ' mode, or the FILEMODE keywords otherwise.
                                errmsg = "Worksheet """ & export_options.sheetname & """ already exists." & vbNewLine & "Specify a different sheet name,"

                                If onlinemode Then
                                    errmsg = errmsg & example_grid
                                Else
                                    errmsg = errmsg & example
                                End If

                                If onlinemode Then MsgBox(errmsg)

                            End If
                        End If

                    Else
                        ' For every non-Excel format, an existing file with no file mode chosen is
                        ' rejected.
                        If filearooo Then
                            errmsg = "File " & filename & " already exists." & vbNewLine & "Export to a different file"
                            If onlinemode Then
                                errmsg = errmsg & example_grid
                            Else
                                errmsg = errmsg & example
                            End If
                            If onlinemode Then MsgBox(errmsg)
                            Exit Try


                        ElseIf errmsg2 <> "" Then
                            If onlinemode Then MsgBox(errmsg2)
                            errmsg = errmsg2
                            Exit Try
                        End If

                    End If

                End If
            End If

            ' Insert exports (delim "I") need a target table name to put in the generated
            ' statements. This check runs even when the file checks above passed without finding a
            ' problem.
            If export_options.delim = "I" Then
                If export_options.insert_tabname = "" Then
                    errmsg = "Must specify an Insert table name"
                    Exit Try
                End If
            End If
        Catch ex As Exception
            errmsg = ex.Message

        End Try

        check_file = errmsg
    End Function


    ''' <summary>
    ''' Expands placeholders in a file or sheet name. For example,
    ''' "C:\out\&lt;schema&gt;_&lt;table&gt;.txt" with Schema "HR" and Tname "EMP" gives
    ''' "C:\out\HR_EMP.txt". s is passed ByVal, so the caller's string is unchanged. An empty s
    ''' returns "" without any substitution.
    ''' </summary>
    Public Function export_replace_parms(s As String, ByRef Schema As String, ByRef Tname As String, Optional append_date As String = "", Optional schemaonly As Boolean = False) As String
        If s = "" Then
            export_replace_parms = ""
        Else
            s = Replace(s, "<schema>", schema)
            ' With schemaonly set, <table> is left in place so it can be substituted later.
            If Not schemaonly Then s = Replace(s, "<table>", Tname)

            If append_date <> "" Then
                ' Only an append_date code recognised by export_append_date_index changes the
                ' name. The name is rebuilt from file_name(s), then "_<" plus the lower-cased code
                ' plus ">.", then file_ext(s). That token is added before ReplaceDateTime is
                ' applied to the whole name.
                If export_append_date_index(append_date) >= 0 Then
                    s = file_name(s) & "_<" & append_date.ToLower() & ">." & modstring.file_ext(s)
                End If
            End If

            s = ReplaceDateTime(s)

            Dim job As String = "unknown"
            ' <jobname> becomes the base name of the running batch file, or "unknown" when no
            ' batch run is active.
            If Not (Batch_Run Is Nothing) Then job = file_basename(Batch_Run.batch_filename)
            s = Replace(s, "<jobname>", job)

            export_replace_parms = s
        End If
    End Function

    ''' <summary>
    ''' Resets every export option to its default on the passed object. It also resets the shared
    ''' HTML style state through export_set_defaults_html. Because export_options is a reference
    ''' type passed ByVal, the field assignments are seen by the caller.
    ''' </summary>
    Public Sub export_set_defaults(ByVal export_options As export_options_type, ByVal AllTablesInSchemaMode As Boolean)

        If export_options Is Nothing Then export_options = New export_options_type(False)

        export_options.delim = ","
        export_options.stringdelim = True
        export_options.stringdelimval = """"

        ' Unlicensed use caps the export at 50 rows.
        If Not IsLicensed() Then
            export_options.maxrows = 50
        Else
            export_options.maxrows = 0
        End If

        ' All-tables mode uses a <schema>_<table> template with overwrite on. check_file rejects
        ' such a name unless Replace or Append is set, so the two settings here go together.
        If AllTablesInSchemaMode Then
            export_options.filename = opt.DefaultExportDirectory & "\<schema>_<table>.txt"
            export_options.sheetname = "<table>"
            export_options.prompt = False
            export_options.overwrite = True
        Else
            export_options.filename = opt.DefaultExportDirectory & "\output.txt"
            export_options.sheetname = ""
            export_options.prompt = True
            export_options.overwrite = False
        End If
        export_options.filename_excel = "output.xls"
        export_options.append = False
        export_options.newfile = False
        export_options.outnull = "(null)"
        export_options.remdel = True
        export_options.remlf = True

        export_options.inc_colheaders = True
        export_options.colheaders = ""
        export_options.start_text = ""
        export_options.end_text = ""
        export_options.user_defined_dates = False
        export_options.include_blank = False

        export_options.gen_ctl_file = False
        export_options.ctlfile_name = opt.querydir.value & "\output_ctl.txt"

        export_options.insert_tabname = ""
        export_options.insert_inc_cols = False
        export_options.insert_colname = ""
        export_options.insert_maxlen = 1000
        export_options.insert_todate = True
        export_options.write_as_unicode = False
        export_options.insert_stmt_delim = ";"
        export_options.startfrom = False


        export_options.xl_fastmode = True
        export_options.startrow = 1
        export_options.startcol = 1

        export_options.xml_format = "FlatXMLDataset"
        export_options.xml_gen_dtd = False
        export_options.xml_dtd_filename = "output.dtd"

        export_options.show_blobs_as_files = False
        export_options.lob_filetype = ""
        export_options.lob_subdir = ""
        export_options.lob_prefix = "aqt"

        export_options.fastmode = False

        export_options.querycols = ""

        export_options.csv_delim = ","

        export_options.batchonly = False
        export_options.worksheet_password = ""
        export_options.run_macro = ""

        export_options.xl_native_export = True
        export_options.xl_native_filetype = "2007"

        export_options.xl_only_save_at_end = False
        export_options.xl_format_numbers_as_numeric = False
        export_options.xl_bulk_date_formatting = False

        export_options.replace_x00 = False

        export_options.lob_use_qualified_filenames = True
        export_options.open_with_worksheet_password = False

        export_options.export_nulls_as_space = False

        export_options.sheetname_actual = ""

        ' Called here so that resetting export options also resets the module-wide HTML table and
        ' style settings.
        export_set_defaults_html()

        export_options.DLinfo = Nothing
        export_options.DL_mode = "createversion"
        export_options.DL_profile = opt.DLProfileName.value
        export_options.DL_desc = ""
        export_options.DL_keywords = ""
        export_options.DL_properties = ""

        export_options.file_encoding = ""

        export_options.xml_node_name = ""

        export_options.write_to_mult_files = False
        export_options.max_rows_per_file = 0
        export_options.outnumrows = 0
        export_options.numfiles = 0
        ' A fresh collection for the names of the files written.
        export_options.filenames = New Collection

        If opt Is Nothing Then
            export_options.write_history = True
        Else
            export_options.write_history = opt.write_export_history.value
        End If

        export_options.export_all_tables_in_schema = AllTablesInSchemaMode

        export_options.dbname = ""
        export_options.schema = ""
        export_options.filter = ""

        export_options.include_tables = Nothing
        export_options.exclude_tables = Nothing

        export_options.stop_on_error = True

        export_options.excelEngine = Nothing
        export_options.InsertExportFor = ""
        export_options.append_date = ""

        export_options.DoNotCreateIfEmpty = False
        export_options.NoExportFile = False

    End Sub
    ''' <summary>
    ''' Shared HTML settings, read by get_data_file_htmlheader when the header is written.
    ''' </summary>
    Public output_html_options As output_html_options_type
    ''' <summary>
    ''' Four style slots, indexed 0 to 3. get_data_file_gen_htmlstyle maps them to BODY, TH,
    ''' .oddrows and .evenrows in that order.
    ''' </summary>
    Public output_html_style_options(3) As output_html_style_options_type

    ''' <summary>
    ''' Creates the shared HTML option objects on first use and gives every slot the same font, left
    ''' alignment and colours. It then customises the header (slot 1) and even rows (slot 3).
    ''' </summary>
    Public Sub export_set_defaults_html()
        Dim i As Short

        If output_html_options Is Nothing Then output_html_options = New output_html_options_type

        output_html_options.cellborder = 2
        output_html_options.cellpadding = 2
        output_html_options.cellspacing = 1

        output_html_options.styletype = 0
        output_html_options.title = ""
        output_html_options.stylefile = opt.querydir.value & "\aqt.css"

        For i = 0 To 3
            If output_html_style_options(i) Is Nothing Then output_html_style_options(i) = New output_html_style_options_type

            output_html_style_options(i).fontname = opt.dbadata_fontname.value
            output_html_style_options(i).fontsize = opt.dbadata_fontsize.value
            output_html_style_options(i).alignment = "Left"
            output_html_style_options(i).fontbold = False
            output_html_style_options(i).fontitalic = False
            output_html_style_options(i).backcolor = &HFFFFFF
            output_html_style_options(i).forecolor = &H0
        Next i
        ' The header font is two points larger than the data font, and the header text is centred.
        output_html_style_options(1).fontsize = CShort(opt.dbadata_fontsize.value + 2)
        output_html_style_options(1).alignment = "Center"
        output_html_style_options(1).backcolor = &HFF8282
        output_html_style_options(1).forecolor = &HFFFFFF ' white

        output_html_style_options(3).backcolor = &HBFFFFF ' light yellow
    End Sub

    Public Function format_html_filename(ByRef fname As String) As String
        Dim qrypath As String

        qrypath = Replace(fname, ":/", "://")
        qrypath = "file://localhost/" & Replace(fname, "\", "/")
        format_html_filename = qrypath
    End Function
    ''' <summary>
    ''' Builds a CSS block with one rule per style slot. A rule looks like "BODY {", then indented
    ''' lines for font-family, font-size in pt, text-align, background-color and color, then " }".
    ''' Bold and italic lines appear only when those flags are set. Colours are written as "#" plus
    ''' the output of format_html_color.
    ''' </summary>
    Public Function get_data_file_gen_htmlstyle() As String
        Dim s As String
        Dim i As Short
        Dim ol As String
        Const tab As String = "     "
        s = ""
        ol = ""
        For i = 0 To 3
            Select Case i
                Case 0 : ol = "BODY"
                Case 1 : ol = "TH"
                Case 2 : ol = ".oddrows"
                Case 3 : ol = ".evenrows"
            End Select
            s = s + ol & " {" & vbNewLine

            s = s + tab & "font-family: " & output_html_style_options(i).fontname & ";" & vbNewLine
            s = s + tab & "font-size: " & CStr(output_html_style_options(i).fontsize) & "pt ;" & vbNewLine

            If output_html_style_options(i).fontbold Then s = s + tab & "font-weight: bold; " & vbNewLine
            If output_html_style_options(i).fontitalic Then s = s + tab & "font-style: italic; " & vbNewLine

            s = s + tab & "text-align: " & output_html_style_options(i).alignment & ";" & vbNewLine
            s = s + tab & "background-color: #" & format_html_color(output_html_style_options(i).backcolor) & ";" & vbNewLine
            s = s + tab & "color: #" & format_html_color(output_html_style_options(i).forecolor) & ";" & vbNewLine

            s = s + " }" & vbNewLine
        Next
        get_data_file_gen_htmlstyle = s
    End Function

    ''' <summary>
    ''' Writes an XML DTD named fname into the folder given by file_dir of the export file name.
    ''' Type 1 describes one empty element named after query_caption, with one CDATA attribute per
    ''' column. Type 2 writes a fixed generic dataset/table/column/row grammar. Any other type
    ''' leaves an empty file and still returns True. On failure, errmsg carries the exception text.
    ''' </summary>
    Friend Function get_data_file_gendtd(ByRef export_options As export_options_type, ByVal fname As String, ByVal colnames As Collection, ByRef xml_export_type As Short, ByRef numcols As Short, ByRef query_caption As String, querycols As Collection, ByRef errmsg As String) As Boolean
        Dim fnum As Short
        Dim s As String
        Dim nullstat As String
        Dim dtdcols As aqtdbinterface.aqtcolinfo
        Dim c As Short


        errmsg = ""
        Try
            fnum = FreeFile()

            FileOpen(fnum, file_dir(export_options.filename) & fname, OpenMode.Output)
            Select Case xml_export_type
                Case 1
                    s = "<!ELEMENT dataset (" & query_caption & "*)>"
                    PrintLine(fnum, s)

                    s = "<!ELEMENT " & query_caption & " EMPTY>"
                    PrintLine(fnum, s)
                    s = "<!ATTLIST " & query_caption
                    PrintLine(fnum, s)

                    ' Columns are read by 1-based position from both collections, so querycols and
                    ' colnames must each hold at least numcols items in the same order. A nullable
                    ' column becomes #IMPLIED, otherwise #REQUIRED. For example, a non-nullable
                    ' ENAME gives "ENAME CDATA #REQUIRED".
                    For c = 1 To numcols
                        dtdcols = CType(querycols.Item(c), aqtdbinterface.aqtcolinfo)
                        If dtdcols.colnulls Then
                            nullstat = "IMPLIED"
                        Else
                            nullstat = "REQUIRED"
                        End If
                        s = colnames.Item(c) & " CDATA #" & nullstat
                        PrintLine(fnum, s)
                    Next

                    s = ">"
                    PrintLine(fnum, s)


                Case 2
                    s = "<?xml version='1.0' encoding='UTF-8' ?>"
                    PrintLine(fnum, s)
                    s = "<!ELEMENT dataset (table+)>"
                    PrintLine(fnum, s)
                    s = "<!ELEMENT table (column* , row*)>"
                    PrintLine(fnum, s)
                    s = "<!ATTLIST table  name CDATA  #REQUIRED >"
                    PrintLine(fnum, s)
                    s = "<!ELEMENT column (#PCDATA)>"
                    PrintLine(fnum, s)
                    s = "<!ELEMENT row (value | null)*>"
                    PrintLine(fnum, s)
                    s = "<!ELEMENT value (#PCDATA)>"
                    PrintLine(fnum, s)
                    s = "<!ELEMENT null EMPTY>"
                    PrintLine(fnum, s)
            End Select

            get_data_file_gendtd = True

        Catch e As Exception
            errmsg = e.Message
            get_data_file_gendtd = False
        End Try
        ' Closing sits in its own Try so that the handle is released after a write failure too.
        ' Any error from the close itself is ignored.
        Try
            FileClose(fnum)
        Catch e As Exception

        End Try
    End Function

    ''' <summary>
    ''' Writes the HTML preamble up to and including the opening &lt;tr&gt; of the data table,
    ''' leaving the header cells to the caller. Returns 12, the number of WriteLine calls made, on
    ''' success. If any exception occurs, it returns 0 (Nothing as a Short) and the exception is
    ''' swallowed.
    ''' </summary>
    Public Function get_data_file_htmlheader(ByRef export_options As export_options_type, ByRef export_file As StreamWriter, ByVal title As String) As Short
        Dim s As String
        Dim delim As String
        Dim sn As String
        Dim td As String

        get_data_file_htmlheader = Nothing
        delim = ""
        Try

            s = "<!doctype html public ""-//w3c//dtd html 4.0 transitional//en"">"
            export_file.WriteLine(s)
            s = "<html>"
            export_file.WriteLine(s)
            s = "<head>"
            export_file.WriteLine(s)
            s = "<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">"
            export_file.WriteLine(s)
            s = "<meta name=""Author"" content=""" & regname & """>"
            export_file.WriteLine(s)
            s = "<meta name=""GENERATOR"" content=""Advanced Query Tool (www.vendor.example)"">"

            ' Style types 0 and 1 both generate the CSS text. Type 0 embeds it in a <style> block,
            ' while every other type links to output_html_options.stylefile.
            If output_html_options.styletype < 2 Then delim = get_data_file_gen_htmlstyle()
            If output_html_options.styletype = 0 Then
                s = "<style type=""text/css"">" & vbNewLine & delim & vbNewLine & "</style>"
            Else
                td = output_html_options.stylefile
                If file_dir(td) = file_dir(export_options.filename) Then
                    sn = file_fname(td) ' just filename & ext if in same folder
                Else
                    sn = format_html_filename(td)
                End If

                s = "<link type=""text/css"" rel=stylesheet href=""" & sn & """>"
            End If

            ' Only style type 1 writes the generated CSS out to the stylesheet file. A non-empty
            ' return from save_file means the save failed, and that is reported without stopping
            ' the header.
            If output_html_options.styletype = 1 Then

                td = modfile.save_file(output_html_options.stylefile, delim, False, True, False, False, False, False)
                If td <> "" Then
                    err_msg_simple("Unable to create style file " & output_html_options.stylefile, Err.Description, "")
                End If

            End If
            export_file.WriteLine(s)
            s = "<title>" & title & "</title>"
            export_file.WriteLine(s)
            s = "</head>"
            export_file.WriteLine(s)
            s = "<body>"
            export_file.WriteLine(s)
            s = "<p><b><font size=+2>" & title & "</font></b></p>"
            export_file.WriteLine(s)

            ' The table's border, padding and spacing come from the shared options set in
            ' export_set_defaults_html. With those defaults this gives border=2 cellpadding=2
            ' cellspacing=1.
            s = "<table border=" & output_html_options.cellborder & " cellpadding=" & output_html_options.cellpadding & " cellspacing=" & output_html_options.cellspacing & ">"
            export_file.WriteLine(s)
            s = "<tr>"
            export_file.WriteLine(s)
            get_data_file_htmlheader = 12 ' line written

        Catch ex As Exception

        End Try
    End Function

End Module
