' Opens or creates the Excel workbook and worksheet that an export writes into, and writes the
' preamble of text-based export files. export_open_file_excel works in two stages: it first
' settles on a workbook, reusing one already open under the same path, then picks the worksheet by
' reusing, clearing, appending to or creating a numbered sibling, and finally works out the start
' row and column. All results go back through ByRef parameters, with openedOK and errmsg reporting
' the outcome. It can use either the XlsIO engine or Excel interop, chosen by
' xl_use_native_export, so callers must pass the same engine, workbook and application references
' on every call for the reuse checks to find them. export_write_header writes the header lines for
' each format, picked by export_options.delim, to a StreamWriter.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports AQTDBX
Imports AQTNode
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports Syncfusion

Imports Xceed.Grid
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Grid.Reporting


Partial Module ModExport


#Region "Private  WRITE Routines used to export data to external files"

    ''' <summary>
    ''' Every result, including the workbook, the sheet, the row and column pointers, the actual
    ''' sheet name and any error text, is returned through ByRef parameters. openedOK becomes True
    ''' only at the very end. Every early Exit Sub leaves it False with errmsg set, except when the
    ''' interop branch finds no workbook and fails later inside the Try.
    ''' </summary>
    Public Sub export_open_file_excel(ByRef export_options As export_options_type,
                                                    ByVal filename As String,
                                                    ByVal sheetname As String,
                                                    ByVal fileappend As Boolean,
                                                    ByVal xl_use_native_export As Boolean,
                                                    ByRef xlrowno As Integer,
                                                    ByRef xlstartcol As Integer,
                                                    ByRef excelEngine As XlsIO.ExcelEngine,
                                                    ByRef xwI As XlsIO.IWorkbook,
                                                    ByRef xsI As XlsIO.IWorksheet,
                                                    ByRef xsmI As XlsIO.IWorksheet, ' used to rename old sheets when replacing
                                                    ByRef xw As Excel.Workbook,
                                                    ByRef xa As Excel.Application,
                                                    ByRef xs As Excel.Worksheet,
                                                    ByRef xlopensheet As Boolean,
                                                    ByRef xlstartrow As Integer, ByRef openedOK As Boolean, ByRef errmsg As String,
                                                    ByRef xlsheetname As String,
                                                    ByVal Workbook_already_open As Boolean,
                                                    ByVal do_not_overwrite_existing_sheet As Boolean,
                                                    stat As ToolStripStatusLabel)

        Dim sname As String = "export_open_file_excel"
        Dim TOP As Short = 0
        Dim sheetname2 As String
        Dim obj As Object
        Dim exworkbook As Excel.Workbook

        Dim newxwI As XlsIO.IWorkbook
        ' The default start is row 1, because xlstartrow is computed as xlrowno + 1 at the end.
        xlrowno = 0
        ' TOP records how far execution got, so err_msg_debug can report the stage where a failure
        ' happened.
        TOP = 90

        openedOK = False
        Try
            errmsg = ""
            ' Sheet references are cleared so that later steps decide to create a new sheet purely
            ' from whether these are still Nothing.
            xsI = Nothing : xs = Nothing

            If Not xl_use_native_export Then

                ' close previous file
                If Not xw Is Nothing Then
                    ' The full path is compared without regard to case. A workbook held for a
                    ' different file is closed, and one for the same file is kept.
                    If Not StrComp(xw.FullName, filename, CompareMethod.Text) = 0 Then
                        If dbug Then mod_trace(sname, "Closing Excel file", xw.FullName)
                        xw.Close()
                        xw = Nothing
                    End If
                End If

                ' if Workbook already opens, set it to be the same as that Workbook
                ' this covers the case where the user opens an Excel spreadsheet then 
                ' decides to run a diagram against a database connection.
                TOP = 92
                ' This scans the running Excel application's workbooks for one with the same path,
                ' so a file the user already has open is written into rather than opened a second
                ' time.
                If xw Is Nothing And Not xa Is Nothing Then
                    For Each exworkbook In xa.Workbooks
                        If StrComp(exworkbook.FullName, filename, CompareMethod.Text) = 0 Then
                            If dbug Then mod_trace(sname, "Linking to open excel workbook", filename)
                            xw = exworkbook
                            Exit For
                        End If
                    Next
                Else
                    If dbug Then mod_trace(sname, "Excel workbook already open")
                End If
            End If

            TOP = 93

        Catch ex As Exception
            ' A failure in the close-or-link step is only logged. xw is reset so the next stage
            ' opens or creates the file itself.
            err_msg_debug(sname, ex.Message, TOP.ToString)
            xw = Nothing
        End Try
        Try
            Dim newwb As Boolean = False
            If xl_use_native_export Then

                ' The engine is created lazily and handed back by reference, so workbooks opened
                ' in earlier calls can be found in its Workbooks collection.
                If excelEngine Is Nothing Then excelEngine = New XlsIO.ExcelEngine
                xl_set_application_type(excelEngine.Excel, export_options.xl_native_filetype)

                ' if the file is already open in the engine then use it

                For Each newxwI In excelEngine.Excel.Workbooks
                    If text_before(newxwI.Author, "++") = filename Then
                        xwI = newxwI
                        Exit For
                    End If
                Next
                ' A workbook is opened or created when the caller says none is open yet, or when
                ' no engine workbook carries this path.
                If Not Workbook_already_open Or xwI Is Nothing Then
                    If fileexists(filename, True) Then
                        ' Dont overwrite the command line parameter which contains database connection details etc else if you save the model it overwrites with the filename.xls
                        If Not stat Is Nothing Then stat.Text = "Opening Excel file " & filename
                        DoEvents()
                        xwI = excelEngine.Excel.Workbooks.Open(filename)
                    Else
                        If Not stat Is Nothing Then stat.Text = "Creating Excel file " & filename
                        DoEvents()
                        ' New workbooks start with one sheet. When a sheet name is given, that
                        ' sheet is named and newwb is set, so the existing-sheet check below does
                        ' not treat it as a sheet that was already there.
                        xwI = excelEngine.Excel.Workbooks.Create(1)
                        If Not sheetname = "" Then
                            xwI.TabSheets(0).Name = sheetname
                            xsI = xwI.TabSheets(0)
                            newwb = True
                        End If
                        ' The workbook is saved straight away so the file exists on disk before
                        ' any rows are written.
                        xwI.SaveAs(filename)
                    End If
                    xwI.Author = filename & "++" & xwI.Author
                End If
            Else

                ' already open for this filename?
                If xw Is Nothing Then
                    If fileexists(filename, True) Then
                        If dbug Then mod_trace(sname, "Opening excel file", filename)
                        ' Dont overwrite the command line parameter which contains database connection details etc else if you save the model it overwrites with the filename.xls
                        If Not stat Is Nothing Then stat.Text = "Opening Excel file " & filename
                        DoEvents()
                        xw = xa.Workbooks.Open(filename)
                    Else
                        If dbug Then mod_trace(sname, "Creating new excel file", filename)
                        If Not stat Is Nothing Then stat.Text = "Creating Excel file " & filename
                        DoEvents()
                        xw = xa.Workbooks.Add()
                        ' An .xml extension is saved in XML Spreadsheet format; any other
                        ' extension uses Excel's default format for SaveAs.
                        If LCase(file_ext(filename)) = "xml" Then
                            xw.SaveAs(filename, Excel.XlFileFormat.xlXMLSpreadsheet)
                        Else
                            xw.SaveAs(filename)
                        End If
                        ' The new workbook's active sheet becomes the target. If the requested
                        ' name does not exist yet, this sheet is renamed below instead of a
                        ' further sheet being added.
                        xs = xa.ActiveSheet
                    End If
                End If
            End If
            TOP = 94
            ' now set the sheet
            Dim xsm As Excel.Worksheet = Nothing

            If xl_use_native_export Then
                If xwI Is Nothing Then errmsg = "Wookbook is nothing" : Exit Sub

                ' The freshly created sheet of a new workbook is excluded here, so it is not
                ' cleared or rejected as a duplicate.
                If xl_sheet_exists(xwI, sheetname) And Not newwb Then
                    xsI = xwI.Worksheets(sheetname)
                    If dbug Then mod_trace(sname, "Excel worksheet already present", sheetname)
                    If do_not_overwrite_existing_sheet Then openedOK = False : errmsg = Replace("Worksheet "":"" already exists. Specify a different sheet name, or use the REPLACE or APPEND options", ":", sheetname) : Exit Sub

                    ' Protection only matters when writing into this sheet. In newfile mode a new
                    ' sheet is created instead, so the check is skipped.
                    If Not export_options.newfile And xsI.ProtectContents Then
                        If Not export_options.worksheet_password = "" And export_options.open_with_worksheet_password Then
                            xsI.Unprotect(export_options.worksheet_password)
                        Else
                            errmsg = Replace("Worksheet "":"" is password protected. To write to this you will need to specify the password and check Overwrite Worksheet", ":", sheetname) : Exit Sub
                        End If
                    End If
                    ' In newfile mode the first unused suffixed name is found. If "Data" and
                    ' "Data_0001" exist but "Data_0002" does not, sheetname becomes "Data_0002"
                    ' and xsmI is set to "Data_0001".
                    If export_options.newfile Then
                        ' create a different logical filename 
                        sheetname2 = sheetname
                        Dim oldsheetname = sheetname2
                        Dim TOP2 As Short
                        For TOP2 = 1 To 10000
                            sheetname = sheetname2 & "_" & Format(TOP2, "0000")
                            If xl_sheet_exists(xwI, sheetname) Then
                                oldsheetname = sheetname
                            Else
                                Exit For
                            End If
                        Next
                        xsmI = xwI.Worksheets(oldsheetname)
                        ' Clearing xsI makes the next stage create the sheet under the new
                        ' suffixed name.
                        xsI = Nothing
                    Else
                        'set the row & column pointers
                        If fileappend Then
                            ' Append continues after the last used row of the sheet.
                            If xsI.Rows.Length > 0 Then xlrowno = excel_get_lastrow(xsI)
                        Else
                            ' Replace mode empties the whole sheet. Without either APPEND or
                            ' REPLACE, writing into an existing sheet is refused.
                            If export_options.overwrite Then
                                xsI.Clear()
                            Else
                                errmsg = Replace("Worksheet "":"" already exists. Specify a different sheet name, or use the REPLACE or APPEND options", ":", sheetname) : Exit Sub
                            End If
                        End If
                    End If
                End If

            Else
                ' The interop branch mirrors the native rules above, using Excel's own sheet and
                ' cell objects.
                If xl_sheet_exists(xw, sheetname) Then
                    xs = xw.Sheets(sheetname)
                    If dbug Then mod_trace(sname, "Excel worksheet already present", sheetname)
                    If do_not_overwrite_existing_sheet Then openedOK = False : errmsg = Replace("Worksheet "":"" already exists. Specify a different sheet name, or use the REPLACE or APPEND options", ":", sheetname) : Exit Sub
                    If Not export_options.newfile And xs.ProtectContents Then
                        If Not export_options.worksheet_password = "" And export_options.open_with_worksheet_password Then
                            xs.Unprotect(export_options.worksheet_password)
                        Else
                            errmsg = Replace("Worksheet "":"" is password protected. To write to this you will need to specify the password and check Overwrite Worksheet", ":", sheetname) : Exit Sub
                        End If
                    End If
                    If export_options.newfile Then
                        ' create a different logical filename 
                        sheetname2 = sheetname
                        Dim oldsheetname = sheetname2
                        Dim TOP2 As Short
                        For TOP2 = 1 To 10000
                            sheetname = sheetname2 & "_" & Format(TOP2, "0000")
                            If xl_sheet_exists(xw, sheetname) Then
                                oldsheetname = sheetname
                            Else
                                Exit For
                            End If
                        Next
                        ' xsm is the highest numbered existing sibling, and the new sheet is later
                        ' moved after it so the series stays together.
                        xsm = xw.Sheets(oldsheetname)
                        xs = Nothing
                    Else
                        'set the row & column pointers
                        If fileappend Then
                            ' Appending starts after the row of Excel's last used cell, because
                            ' xlstartrow becomes this row + 1.
                            xlrowno = xs.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Row
                        Else
                            If export_options.overwrite Then
                                ' The range from A1 to the last used cell is cleared, which wipes
                                ' contents and formatting of everything that was in use.
                                obj = xs.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell)
                                xs.Range(xs.Cells(1, 1), xs.Cells(obj.row, obj.column)).Clear()
                            Else
                                errmsg = "Excel Worksheet " & sheetname & " already exists. Specify APPEND or REPLACE"
                                ' In batch mode the message is also raised through err_msg,
                                ' because no dialog shows errmsg.
                                If batchmode Then err_msg(errmsg)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

            TOP = 95

            If xl_use_native_export Then
                If xsI Is Nothing Then
                    If dbug Then mod_trace(sname, "Creating new Excel worksheet", sheetname)
                    ' With no sheet name given, the engine picks its default name.
                    If sheetname = "" Then
                        xsI = xwI.Worksheets.Create()
                    Else
                        xsI = xwI.Worksheets.Create(sheetname)
                    End If

                End If
                If Not sheetname = "" And sheetname.ToLower <> xsI.Name.ToLower Then xsI.Name = sheetname

                xlsheetname = xsI.Name
                xlopensheet = True
                TOP = 96

                ' A sheet created in newfile mode is moved to index Count - 1, which places it at
                ' the end of the workbook.
                If export_options.newfile And Not xsI Is Nothing Then
                    xsI.Move(xwI.Worksheets.Count - 1)
                End If
            Else
                If xs Is Nothing Then
                    xs = xw.Sheets.Add
                    If dbug Then mod_trace(sname, "Creating new Excel worksheet", xs.Name)
                End If
                If Not sheetname = "" And sheetname <> xs.Name Then
                    xs.Name = sheetname
                End If
                xlsheetname = xs.Name
                xlopensheet = True
                TOP = 96

                If export_options.newfile And Not xs Is Nothing And Not xsm Is Nothing Then
                    ' The new sheet is placed directly after the last existing numbered sibling.
                    xs.Move(, xsm)
                End If
            End If

            ' The real sheet name is stored because it may differ from the one requested, for
            ' example after suffixing or defaulting.
            export_options.sheetname_actual = xlsheetname

            ' An explicit start position overrides append mode. For example, startrow 5 gives
            ' xlrowno 4 and therefore xlstartrow 5. Values of zero or less keep the computed row
            ' and the caller's column.
            If export_options.startfrom Then
                If export_options.startrow > 0 Then
                    xlrowno = export_options.startrow - 1
                End If
                If export_options.startcol > 0 Then
                    xlstartcol = export_options.startcol
                End If
            End If
            xlstartrow = xlrowno + 1
            If dbug Then mod_trace(sname, "Start row,col=" & xlrowno & "," & xlstartcol)
            openedOK = True

        Catch ex As Exception
            openedOK = False
            errmsg = "Error opening Excel file " & filename & " " & ex.Message
            If ex.InnerException IsNot Nothing Then errmsg &= vbCrLf & ex.InnerException.Message
            ' When the message carries this error code, a hint about invalid paths is appended.
            If errmsg.Contains("0x800A03EC") Then errmsg &= ": One cause of this is that the file path is invalid"
            flag1 = False
        End Try

    End Sub


    ''' <summary>
    ''' Writes the opening lines of an export: the HTML header for "H", an opening brace and array
    ''' key for "J", optional start text, the column-name line for fixed-width or CSV output, and
    ''' the XML header for "M". It writes nothing once an exception occurs, because errors are only
    ''' logged.
    ''' </summary>
    Public Sub export_write_header(ByRef export_options As export_options_type,
                                            ByVal export_file As StreamWriter,
                                            ByVal schema As String,
                                            ByVal tname As String,
                                            ByVal tablename As String,
                                            ByVal smode As String,
                                            ByRef rowno As Integer,
                                            ByVal numcols As Integer,
                                            ByVal colnames As Collection,
                                            ByVal writetofile As Boolean,
                                            ByVal col_delim As String,
                                            ByVal csv_export As Boolean,
                                            ByVal xml_export_type As Short,
                                            query_caption As String,
                                            ByVal fixedpos() As Integer)

        Dim line As String = ""
        Dim j As Integer
        Dim cname As String
        Dim sr As String
        Dim commaseparatedlist As Collection
        Dim s As String
        Dim gen_dtd As Boolean

        Try

            If export_options.delim = "H" Then
                ' The HTML title comes from the output_html_options title after schema and table
                ' placeholders are substituted.
                get_data_file_htmlheader(export_options, export_file, export_replace_parms(output_html_options.title, schema, tname, "", False))
            End If
            If export_options.delim = "J" Then
                line = "{ "
                export_file.WriteLine(line)
                ' Double quotes are stripped from the table name so the key stays a valid string;
                ' for example, my"tab is written as "mytab" :[.
                line = "    " & Chr(34) & Replace(tablename, Chr(34), "") & Chr(34) & " :["
                export_file.WriteLine(line)
            End If

            ' Start text is written for every format except "I", "M" and "J", and never when smode
            ' is "W".
            If Not export_options.start_text = "" And
             Not export_options.delim = "I" And
             Not export_options.delim = "M" And
             Not export_options.delim = "J" And
             Not smode = "W" Then
                sr = export_options.start_text
                ' ENDDELIM separates lines of the start text. HTML turns the breaks into <br>,
                ' leaving a single line. Appending ENDDELIM terminates the last segment, and each
                ' resulting line goes through export_replace_text.
                If export_options.delim = "H" Then sr = Replace(sr, ENDDELIM, "<br>")
                sr = sr & ENDDELIM
                commaseparatedlist = splitup_line_coll(sr, ENDDELIM, True, False, False, "", False, False, False, False, False, False, False, False)
                For Each s In commaseparatedlist
                    export_file.WriteLine(export_replace_text(export_options, s, 0))
                Next
            End If

            ' Delimited output joins the right-trimmed names with col_delim. Fixed-width output
            ' pads the line and overlays each name at its 1-based fixedpos. For example, with
            ' positions 1 and 10, "ID" and "NAME" give "ID", then padding to 14 characters, then
            ' "NAME" written at column 10.
            For j = 1 To numcols
                cname = colnames(j)
                If Not export_options.delim = " " Then
                    If j > 1 Then line = line & col_delim
                    line = line & RTrim(cname)
                Else
                    If fixedpos(j) + Len(cname) > Len(line) Then line = line + Space(fixedpos(j) + Len(cname) - Len(line))

                    Mid(line, fixedpos(j)) = cname
                End If
                ' For HTML, each column also emits its own <th> line. This reuses the line
                ' variable, so no combined header line is produced for HTML.
                If export_options.delim = "H" And writetofile And export_options.inc_colheaders Then
                    line = "<th>" & Trim(cname) & "</th>"
                    export_file.WriteLine(line)
                End If
            Next
            If export_options.delim = "H" And writetofile And export_options.inc_colheaders Then
                line = "</tr>"
                export_file.WriteLine(line)
            End If

            ' The combined header line is only written for fixed-width or CSV output. TrimEnd
            ' removes the padding left after the last column.
            If export_options.inc_colheaders And (export_options.delim = " " Or csv_export) Then
                If export_file IsNot Nothing Then export_file.WriteLine(line.TrimEnd)
            End If
            ' XML names are cleaned into a new collection, so the collection the caller passed in
            ' is left unchanged.
            If export_options.delim = "M" Then
                ' make sure the xml attributes are acceptable
                Dim colnames2 As New Collection
                For Each sr In colnames
                    sr = replace_xml_attribute(sr)
                    colnames2.Add(sr)
                Next
                colnames = colnames2

                ' A DTD is generated only when it is requested and a DTD filename is given.
                gen_dtd = export_options.xml_gen_dtd And Not export_options.xml_dtd_filename = ""

                query_caption = replace_xml_attribute(query_caption)
                get_data_file_xmlheader(export_options, export_file, colnames, query_caption,
                        gen_dtd, xml_export_type, numcols)
            End If

        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller continues with whatever lines were
            ' already written.
            err_msg_debug("export_write_header", ex.Message, "")
        End Try

    End Sub

#End Region

End Module
