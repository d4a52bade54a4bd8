' Streams query results into delimited text files, checks whether a worksheet name exists in an
' Excel workbook, turns exported cell values into hyperlinks, escapes text for HTML and XML
' output, and reports the result of an export to the user. get_data_file_fast binds the query to
' one byte buffer, fetches each row already laid out as bytes by the query object, and writes it
' followed by a line terminator. It records the row count in export_options.outnumrows, sets the
' module-level flag1, and sets export_result on failure. get_data_file_msg later reads those
' values to choose between an error box, a file list or a "view your file" prompt. The
' module-level abort flag ties the fetch loop to the UI buttons, and the Excel interop objects xa
' and xw are shut down or shown at the end of get_data_file_msg.
Imports VB = Microsoft.VisualBasic
Imports Xceed.Grid.Reporting
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports Xceed.Grid
Imports Syncfusion.XlsIO

Partial Module ModExport

    ''' <summary>
    ''' Returns a status message and sets procok to False on any error or abort. Every exit path,
    ''' including runtime errors, passes through no_error_exit, which frees the UI buttons, resets
    ''' abort, closes the file and stores the row count in export_options.
    ''' </summary>
    Public Function get_data_file_fast(ByRef export_options As export_options_type, ByRef db As AQTDatabase, q As aqtdbinterface.aqtquery, ByRef procok As Boolean, ByRef numrows As Integer, ByRef numcols As Short, ByRef s As ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, ByRef smode As String, ByRef sqlline As String, ByRef query_caption As String, ByRef tablename As String, ByVal abortbutton As System.Windows.Forms.ToolStripButton) As String
        On Error GoTo err_handler

        Dim utf8 As Boolean
        Dim msg1, msg2 As String
        Dim b(3) As Byte
        Dim msg As String
        Dim rc As Short
        Dim curr_numrows As Integer
        Dim fname As String
        Dim buf As String
        Dim sqlstate As String
        Dim append_file As Boolean
        Dim process_msg As Boolean
        Dim maxrows As Integer
        Dim fetch_timer As Single
        Dim file_timer As Single
        Dim elapsed_time As Single
        Dim fetchtime As Single
        Dim ndotime As Single
        Dim total_time As Single
        Dim num_append As Integer

        buf = "" : msg2 = ""
        append_file = False
        rc = 0
        curr_numrows = 0
        fname = "" : msg1 = ""
        process_msg = False
        maxrows = 0
        file_timer = 0 : fetch_timer = 0 : ndotime = 0
        elapsed_time = 0 : fetchtime = 0
        num_append = 0
        total_time = 0
        Dim t0 As Single
        Dim outbuf() As Byte
        Dim nobind As Integer = 0
        Dim ff As System.IO.FileStream
        Dim header_written As Boolean

        sqlstate = ""
        Cursor.Current = Cursors.WaitCursor

        export_result = ""

        ' An unlicensed copy is capped at 50 rows, and 0 (which means no limit) also becomes 50.
        ' For example, 500 or 0 becomes 50, while 20 stays 20.
        maxrows = export_options.maxrows
        If Not IsLicensed() Then
            If maxrows > 50 Or maxrows = 0 Then
                maxrows = 50
            End If
        End If

        file_timer = 0
        ndotime = 0
        fetch_timer = Microsoft.VisualBasic.Timer
        t0 = Microsoft.VisualBasic.Timer
        msg = ""
        process_msg = (Not (s Is Nothing))
        msg1 = "Fetching data"                'fetch loop

        If dbug Then mod_trace("get_data_file_fast", db.ToString, export_options.delim, export_options.filename, numrows.ToString)

        procok = True

        curr_numrows = 0

        fname = export_options.filename

        append_file = export_options.append

        export_options.filename_actual = fname

        ' In append mode, a missing or empty file is treated as new: it gets the byte order mark
        ' and the encoding chosen in the options. A non-empty file keeps its own encoding,
        ' detected by get_file_encoding, so that appended rows match what is already there.
        If append_file Then
            header_written = (Not File.Exists(fname)) OrElse (FileLen(fname) = 0)
        Else
            DeleteFile(fname)
            header_written = True
        End If

        If header_written Then
            utf8 = export_options.write_as_unicode
        Else
            get_file_encoding(fname, utf8)
        End If

        ' A new file, or one just deleted, is opened with OpenOrCreate. An existing file is opened
        ' with Append, so writing starts after its current content.
        If header_written Then
            ff = New FileStream(fname, FileMode.OpenOrCreate)
        Else
            ff = New FileStream(fname, FileMode.Append)
        End If

        ' FF FE is the UTF-16 little-endian byte order mark, written only at the start of a fresh
        ' file.
        If utf8 And header_written Then
            b(0) = &HFF
            b(1) = &HFE
            ff.Write(b, 0, 2)
        End If

        ' The array b is reused as the row terminator: CR LF takes 4 bytes in UTF-16LE or 2 bytes
        ' in single-byte text. The writes in the loop use the matching length of 4 or 2.
        If utf8 Then
            b(0) = 13
            b(1) = 0
            b(2) = 10
            b(3) = 0
        Else
            b(0) = 13
            b(1) = 10
        End If

        ' The buffer holds indexes 0 to 20000, which covers the 20000-byte limit passed to both
        ' BindColSimple and FetchSimple. Both calls must use the same limit.
        ReDim outbuf(20000)
        init_array_byte(outbuf)

        Const ilimit As Integer = 20000

        rc = q.BindColSimple(ilimit, utf8)
        If rc <> 0 Then
            msg = q.GetError
            GoTo rc_error_exit
        End If
        curr_numrows = 0

        ' The query key is stored in each button's Tag so that their click handlers can find the
        ' running query. Both buttons are disabled and their tags cleared again in no_error_exit.
        If Not ca Is Nothing Then
            ca.Enabled = True
            ca.Tag = q.GetKey()
        End If

        If Not abortbutton Is Nothing Then
            abortbutton.Enabled = True
            abortbutton.Tag = q.GetKey()
        End If

        If process_msg Then s.Text = msg1

        Do                                 'fetch loop

            If dbug Then fetch_timer = Microsoft.VisualBasic.Timer

            ' A return of 0 means a row was fetched, 100 means no more data, and any other value
            ' is an error. SQLState S1010 goes to the abort path rather than being reported as a
            ' failure.
            rc = q.FetchSimple(outbuf, ilimit, outlen)
            If dbug Then
                fetchtime = fetchtime + (Microsoft.VisualBasic.Timer - fetch_timer)
                fetch_timer = Microsoft.VisualBasic.Timer
            End If
            If rc <> 0 And rc <> 100 Then
                msg = q.GetError
                sqlstate = q.GetSQLState
                If sqlstate = "S1010" Then GoTo read_abort
                Exit Do
            Else
                If rc = 100 Then Exit Do                'no more data
                If abort Then GoTo read_abort

                ' An empty row still gets a terminator, so the number of lines in the file matches
                ' curr_numrows.
                If outlen > 0 Then ff.Write(outbuf, 0, outlen)
                If utf8 Then
                    ff.Write(b, 0, 4)
                Else
                    ff.Write(b, 0, 2)
                End If
                curr_numrows = curr_numrows + 1

                'debug section
                If dbug Then file_timer = file_timer + (Microsoft.VisualBasic.Timer - fetch_timer)

                If dbug Then fetch_timer = Microsoft.VisualBasic.Timer
                ' DoEvents runs every 100 rows so that a click on the cancel or abort button can
                ' set abort while the loop is running.
                If curr_numrows Mod 100 = 0 Then Application.DoEvents()

                ' Progress is shown every 1000 rows. For example, 5000 rows after 4 seconds shows
                ' "5000 rows processed so far (4 secs, 1250 rows/sec)". An elapsed time of 0 is
                ' raised to 1 to avoid dividing by zero.
                If curr_numrows Mod 1000 = 0 And process_msg Then
                    'progress message
                    elapsed_time = Microsoft.VisualBasic.Timer - t0
                    If elapsed_time = 0 Then elapsed_time = 1
                    buf = Int(curr_numrows / elapsed_time) & " rows/sec"
                    If process_msg Then
                        s.Text = msg1 & ". " & curr_numrows & " rows processed so far" & " (" & Int(elapsed_time) & " secs, " & buf & "). " & "Limit=" & (IIf(maxrows = 0, "none", maxrows))
                    End If
                End If

                If dbug Then
                    ndotime = ndotime + (Microsoft.VisualBasic.Timer - fetch_timer)
                    fetch_timer = Microsoft.VisualBasic.Timer

                End If
                If abort Then
                    Exit Do
                End If

                ' The check runs after the write, so maxrows = 50 stops right after the 50th row.
                ' A maxrows of 0 never stops the loop here.
                If curr_numrows >= maxrows And maxrows <> 0 Then
                    Exit Do
                End If

            End If

        Loop                               'fetch loop

        ' msg is non-empty only when a fetch returned an error. Reaching the end of the data (rc =
        ' 100) or hitting the row limit leaves msg empty.
        If Len(msg) > 0 Then
            procok = False
        End If
        total_time = Microsoft.VisualBasic.Timer - t0
        If msg = "" Then
            ' When abort was set while the last row was handled, the loop exited without an error
            ' message, so the result is reported as an abort here.
            If abort Then GoTo read_abort
            msg = format_word("row", curr_numrows, False) & " written to " & fname
        End If

        If process_msg Then s.Text = msg

        get_data_file_fast = msg

        ' flag1 tells get_data_file_msg that the export finished, so it may offer its view
        ' prompts. The error handler sets it to False.
        flag1 = True

        If Not procok Then
            GoTo rc_error_exit
        End If


        GoTo no_error_exit


' Runtime errors end up here. The code logs the error, builds a failure message and falls through
' into the shared cleanup.
err_handler:

        err_msg_simple("get_data_file_fast", Err.Description, buf)
        msg = "Error exporting data to file " & fname & " " & errmsg
        flag1 = False
        procok = False

' This shared exit is reached by success, error and abort alike. On Error Resume Next keeps a
' failure during cleanup from jumping back into err_handler. Resetting abort lets the next export
' start without stopping at once.
no_error_exit:

        total_time = Microsoft.VisualBasic.Timer - t0
        If dbug Then
            mod_trace("Export timing info: Elapsed=" & total_time & " Fetch=" & fetchtime & " Write to file=" & file_timer & " DoEvents=" & ndotime)
        End If
        Cursor.Current = Cursors.Default
        On Error Resume Next
        If Not ca Is Nothing Then
            ca.Enabled = False
            ca.Tag = ""
        End If

        If Not abortbutton Is Nothing Then
            abortbutton.Enabled = False
            abortbutton.Tag = ""
        End If

        abort = False

        If Not ff Is Nothing Then ff.Close()

        ' The rows-per-second rate is added to every message that has rows, including failure
        ' messages. A total_time of 0 becomes 0.1, so 300 rows measured at 0 seconds reports 3000
        ' rows/sec.
        If curr_numrows > 0 Then
            If total_time = 0 Then total_time = 0.1
            msg = msg & " (" & Int(curr_numrows / total_time) & " rows/sec" & ")"

        End If

        ' export_result is set only when the export failed. Abort messages contain "abort", so
        ' get_data_file_msg does not show them as errors.
        If Not procok Then export_result = msg

        get_data_file_fast = msg           'function return message
        export_options.outnumrows = curr_numrows
        outseq = 1
        Exit Function
' Both a user abort and SQLState S1010 arrive here. The message records how many rows reached the
' file before the stop.
read_abort:

        abort = False
        msg = "Export aborted after writing " & format_word("row", curr_numrows, False) & " to " & fname
        procok = False
        If process_msg Then s.Text = msg2

        GoTo no_error_exit
' When the driver gave no message, the current Err description is used instead.
rc_error_exit:

        If Len(msg) = 0 Then
            msg = Err.Description
        End If

        procok = False
        GoTo no_error_exit
    End Function

    ''' <summary>
    ''' The name comparison ignores case through CompareMethod.Text. A blank or all-space name
    ''' returns False, and any error while walking the sheets also returns False.
    ''' </summary>
    Public Function xl_sheet_exists(ByVal xw As Microsoft.Office.Interop.Excel.Workbook, ByVal sheetname As String) As Boolean
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet    '.NET ADD ON

        On Error GoTo err_handler

        xl_sheet_exists = True

        If Trim(sheetname) = "" Then Return False

        For Each ws In xw.Sheets
            If StrComp(ws.Name, sheetname, CompareMethod.Text) = 0 Then
                Return True
            End If
        Next

        Return False

err_handler:

        Return False

    End Function

    ''' <summary>
    ''' This version works on a Syncfusion workbook with the same rules: case-insensitive match,
    ''' False for a blank name, and False on any error.
    ''' </summary>
    Public Function xl_sheet_exists(ByVal xwI As Syncfusion.XlsIO.IWorkbook, ByVal sheetname As String) As Boolean
        Dim wsI As Syncfusion.XlsIO.IWorksheet

        On Error GoTo err_handler

        xl_sheet_exists = True

        If Trim(sheetname) = "" Then Return False

        For Each wsI In xwI.Worksheets
            If StrComp(wsI.Name, sheetname, CompareMethod.Text) = 0 Then
                Return True
            End If
        Next

        Return False

err_handler:

        Return False

    End Function

    ''' <summary>
    ''' Rows 0 to array_rows inclusive and columns 0 to numcols-1 are scanned, and each cell maps to
    ''' sheet cell (xlrow+r, xlstartcol+c). For example, with xlrow 5 and xlstartcol 1,
    ''' data_array(2,1) lands on (7,2). The first error stops the scan and is traced only in debug
    ''' mode.
    ''' </summary>
    Public Sub get_data_set_excel_cells(ByRef xs As Microsoft.Office.Interop.Excel.Worksheet, ByRef data_array(,) As String, ByRef array_rows As Short, ByRef numcols As Short, ByRef xlrow As Integer, ByRef xlstartcol As Integer, fname As String)

        Try
            Dim r As Short
            Dim c As Short
            Dim cell As String

            For r = 0 To array_rows
                For c = 0 To numcols - 1
                    cell = data_array(r, c)

                    If IsHttp(cell) = True Then
                        xs.Hyperlinks.Add(xs.Cells(xlrow + r, xlstartcol + c), cell)
                    ElseIf isaqtfile(cell) Then
                        ' Mid from position 10 drops the first 9 characters of the cell. The array
                        ' cell is then overwritten with the formatted name, which is used as the
                        ' hyperlink address. The result of file_fname becomes the text shown in
                        ' the cell, passed as the TextToDisplay argument.
                        fname = Mid(cell, 10)
                        data_array(r, c) = format_html_filename(fname)
                        fname = file_fname(fname)
                        xs.Hyperlinks.Add(xs.Cells(xlrow + r, xlstartcol + c), data_array(r, c), "", "", fname)
                    End If
                Next
            Next
        Catch ex As Exception
            If dbug Then
                mod_trace("get_data_set_excel_cells", ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This version does the same job for a Syncfusion sheet, setting the link type explicitly: Url
    ''' for http values and File for values that isaqtfile recognizes. A failure skips the remaining
    ''' cells.
    ''' </summary>
    Public Sub get_data_set_excel_cellsI(ByRef xsI As Syncfusion.XlsIO.IWorksheet, ByRef data_array(,) As String, ByRef array_rows As Short, ByRef numcols As Short, ByRef xlrow As Integer, ByRef xlstartcol As Integer, fname As String)

        Try
            Dim r As Short
            Dim c As Short
            Dim cell As String
            Dim hlink As Syncfusion.XlsIO.IHyperLink

            For r = 0 To array_rows
                For c = 0 To numcols - 1
                    cell = data_array(r, c)

                    If IsHttp(cell) = True Then
                        hlink = xsI.HyperLinks.Add(xsI.Range(xlrow + r, xlstartcol + c))
                        hlink.Type = Syncfusion.XlsIO.ExcelHyperLinkType.Url
                        hlink.Address = cell
                    ElseIf isaqtfile(cell) Then
                        fname = Mid(cell, 10)
                        data_array(r, c) = format_html_filename(fname)
                        fname = file_fname(fname)
                        hlink = xsI.HyperLinks.Add(xsI.Range(xlrow + r, xlstartcol + c))
                        hlink.Type = Syncfusion.XlsIO.ExcelHyperLinkType.File
                        hlink.Address = data_array(r, c)
                        hlink.TextToDisplay = fname
                    End If
                Next
            Next
        Catch ex As Exception
            If dbug Then
                mod_trace("get_data_set_excel_cells", ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The ampersand is replaced first, so the ampersands in the entities added later are not
    ''' escaped again. For example, "&lt;" becomes "&amp;lt;" and not "&amp;amp;lt;". Because s is
    ''' passed ByRef, the caller's string is changed as well.
    ''' </summary>
    Public Function replace_html_chars(ByRef s As String) As String
        s = Replace(s, "&", "&amp;")
        ' NB: NO other changes can be made after this one
        s = Replace(s, Chr(34), "&quot;")
        s = Replace(s, ">", "&gt;")
        s = Replace(s, "<", "&lt;")
        ' An empty value becomes a non-breaking space, so the HTML output never holds an empty
        ' string.
        If s = "" Then s = "&nbsp;"
        Return s
    End Function

    ''' <summary>
    ''' The caller's string is left unchanged; only the copy sd is edited. For example, "[Order Id],
    ''' x=y" becomes "OrderIdxy".
    ''' </summary>
    Public Function replace_xml_attribute(ByRef s As String) As String
        'xml attribute names cannot have a space therefore remove
        'attribute names are the same as the column name and therefore 
        'could be duplicated. They can't have the same name
        Dim sd As String
        sd = Replace(s, " ", "")
        sd = Replace(sd, ",", "")
        sd = Replace(sd, "=", "")
        sd = Replace(sd, "[", "")
        sd = Replace(sd, "]", "")
        Return sd
    End Function

    Public Function replace_xml_chars(ByVal s As String, Optional ByRef use_cdata As Boolean = True) As String
        'replace chars with an escape code for XML export
        'if use_cdata is set, a string containing a newline is returned inside a CDATA section instead
        '&, quote, apostrophe, > and < are replaced with their named entities
        'all other chars < decimal 30 and > decimal 126 replaced with &#<decimal>; escape code
        'ASCII values less than decimal 32 are non printing control codes (decimal 32 to 126 are printable chars)
        'decimal 9 = TAB, 10 = newline
        Dim s1 As String
        Dim buf As String
        Dim us As String = ""
        Dim i As Integer
        Dim asc As Integer

        ' Only LF triggers CDATA; a lone CR is escaped as "&#13;". Inside CDATA the text is
        ' returned unescaped.
        If use_cdata Then
            If InStr(s, vbLf) > 0 Then Return "<![CDATA[" & s & "]]>"
        End If

        ' Each character is handled on its own, and the escaped pieces are joined into us. For
        ' example, "a<b" becomes "a&lt;b".
        For i = 1 To Len(s)

            buf = Mid(s, i, 1)
            s1 = buf

            If buf = "&" Then
                s1 = "&amp;"
            ElseIf buf = Chr(34) Then
                s1 = "&quot;"
            ElseIf buf = "'" Then
                s1 = "&apos;"
            ElseIf buf = ">" Then
                s1 = "&gt;"
            ElseIf buf = "<" Then
                s1 = "&lt;"
            ElseIf AscW(buf) < 30 Or AscW(buf) > 126 Then

                asc = AscW(buf)

                ' A negative code is shifted by 65536 so that the entity holds the unsigned UTF-16
                ' value.
                If asc < 0 Then asc = asc + 65536

                s1 = "&#" + asc.ToString + ";"

            End If

            us = us & s1

        Next

        Return us

    End Function

    ''' <summary>
    ''' Builds a row-count summary and, for a run that wrote several files, a list of file names
    ''' with their row counts. It then shows one prompt that depends on export_options.delim, and
    ''' finally shows or shuts down any Excel instance still held in xa and xw. It relies on flag1
    ''' and export_result having been set by the export that just ran.
    ''' </summary>
    Public Sub get_data_file_msg(ByRef export_options As export_options_type)
        On Error GoTo err_handler


        Dim msg As String
        Dim procname As String
        Dim mr, mr1 As MsgBoxResult
        Dim ctlfilemsg As String
        Dim rv As Short
        Dim fname As String
        Dim filenameval As twovals
        Dim i As Short
        Dim continue_msg As Boolean
        Dim last_file_no_ext As String
        Dim this_file_no_ext As String
        Dim tab_modal As Form
        Dim reply_written As Boolean

        procname = "get_data_file_msg"

        If export_options Is Nothing Then Exit Sub

        If export_options.Is_DL_Export Then
            fname = export_options.DLinfo.DLFileName
        Else
            fname = export_options.filename_actual
        End If

        msg = format_word("row", export_options.outnumrows, False) & " of data written to " & export_options.FullNameMsg()

        continue_msg = True                'display full single line message?

        ' A file list is built only when several files were written and flag1 shows the export
        ' finished.
        If export_options.numfiles > 1 And flag1 Then

            'add individual filenames to reply
            'figure out if can produce single file message and summary message
            'only continue with single file message if the file names ALL looked the same (sequentially numbered)

            last_file_no_ext = Nothing

            If Not export_options.filenames Is Nothing Then
                For Each filenameval In export_options.filenames
                    ' i starts at 0, so the first 20 files are listed (any number in batchmode).
                    ' The 21st file adds "(more)" and ends the loop, so the same-name check below
                    ' only sees the files already listed.
                    i = i + 1
                    If i <= 20 Or batchmode Then
                        msg = msg & Chr(13) & Chr(10) & filenameval.s1 & "=" & filenameval.s2 & " rows"
                    Else
                        msg = msg & Chr(13) & Chr(10) & "(more)"
                        Exit For
                    End If
                    this_file_no_ext = filenameval.s1

                    ' For delim X the name is cut with text_before_last at "(" before comparing,
                    ' so files that differ only in the appended sequence number count as the same.
                    If export_options.delim = "X" Then              'xml files have a sequence number appended
                        this_file_no_ext = text_before_last(this_file_no_ext, "(")
                    End If

                    If last_file_no_ext Is Nothing Then
                        last_file_no_ext = this_file_no_ext
                    Else
                        If last_file_no_ext <> this_file_no_ext Then
                            continue_msg = False
                        End If
                    End If
                Next
            End If

            'if "xl excel file" and data written to multiple worksheets, then avoid mutliple dialogs
            'see if doing an export to multiple worksheets - if so group the message (do not put info in separate dialogs)
            'ie, do not continue with "item by item display" section (by setting continue_msg to FALSE)

            If Not (export_options.prompt And export_options.delim = "X" And export_options.xl_native_export = True And continue_msg) Then
                err_msg(msg)
            End If
        End If

        If dbug Then
            mod_trace(procname, flag1, export_options.delim, export_options.prompt, xlalreadyopen)
        End If

        ' A prompt appears only after a finished export with prompting switched on, and only for
        ' one file or for an Excel export whose files were grouped.
        If flag1 And export_options.prompt And (export_options.numfiles = 1 Or (export_options.delim = "X" And continue_msg)) Then

            If Not batchmode Then
                ' A stored failure is shown as an error. An abort message contains "abort" and so
                ' falls through to the normal prompts.
                If export_result <> "" And InStr(1, export_result, "abort", vbTextCompare) = 0 Then
                    'show last error message
                    MsgBox(export_result, MsgBoxStyle.OkOnly, Nothing)
                Else
                    ' For every type except Excel, NoExportFile replaces the view prompt with a
                    ' notice that no file was created.
                    If export_options.NoExportFile And export_options.delim <> "X" Then
                        MsgBox("No rows exported; file not created", MsgBoxStyle.Information, Nothing)
                    Else
                        If export_options.Is_DL_Export Then
                            mr = MsgBox(msg & "." & Chr(13) & Chr(10) & "Do you wish to view your file?", MsgBoxStyle.YesNo, Nothing)
                            If mr = MsgBoxResult.Yes Then
                                DLViewFile(export_options.DLinfo.DLFileName)
                                Exit Sub
                            End If
                        ElseIf export_options.delim = "H" Then
                            'export to html file
                            mr = MsgBox(msg & "." & Chr(13) & Chr(10) & "Do you wish to view the file in your web browser?", MsgBoxStyle.YesNo, Nothing)
                            If mr = MsgBoxResult.Yes Then
                                ' ShellExecute with "open" hands the file to the application the
                                ' system associates with its type. The return value is not
                                ' checked.
                                rv = ShellExecute(dbamdi.Handle.ToInt32, "open", export_options.filename_actual, 1, vbNullString, 1)
                            End If
                        ElseIf export_options.delim = "M" Then
                            mr = MsgBox(msg & "." & Chr(13) & Chr(10) & "Do you wish to view the file in your XML viewer?", MsgBoxStyle.YesNo, Nothing)
                            If mr = MsgBoxResult.Yes Then
                                rv = ShellExecute(dbamdi.Handle.ToInt32, "open", export_options.filename_actual, 1, vbNullString, 1)
                            End If
                        ElseIf export_options.delim = "X" Then          'excel file
                            If export_options.xl_native_export Then
                                mr = MsgBox(msg & "." & Chr(13) & Chr(10) & "Do you wish to view your Excel File (this requires Excel to be installed on your PC)?" & Chr(13) & Chr(10) & "Note: you will need to close the file before you can do another Export to it.", MsgBoxStyle.YesNo, Nothing)
                                If mr = MsgBoxResult.Yes Then
                                    rv = ShellExecute(dbamdi.Handle.ToInt32, "open", export_options.filename_actual, 1, vbNullString, 1)
                                    ' reply_written keeps the Excel interop cleanup below from
                                    ' activating or closing a workbook that the user has just
                                    ' opened through the shell.
                                    reply_written = True
                                End If
                            End If
                        ElseIf export_options.delim = "G" Then                        'grid file
                            mr = MsgBox(msg & "." & Chr(13) & Chr(10) & "Do you wish to view your grid?", MsgBoxStyle.YesNo, Nothing)
                            If mr = MsgBoxResult.Yes Then
                                grid_show_grid(export_options.filename_actual)
                            End If
                        Else                   'text file or ctl file
                            'it is up to the user to decide...
                            If export_options.append Then
                                ctlfilemsg = Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Note: as you have specified APPEND, your data may be at the bottom of the file and not visible"
                            Else
                                ctlfilemsg = ""
                            End If
                            mr = MsgBox(msg & "." & Chr(13) & Chr(10) & "Do you wish to view a sample of the file?" & ctlfilemsg, MsgBoxStyle.YesNo, Nothing)
                            If mr = MsgBoxResult.Yes Then
                                tab_modal = Nothing
                                ' The third argument is True only when the delimiter is a space.
                                ' The control file is offered only in that same case, and only
                                ' when gen_ctl_file is set.
                                show_file(export_options.filename_actual, tab_modal, export_options.delim = Chr(32))
                            End If
                            'show ctl file too
                            If export_options.delim = Chr(32) And export_options.gen_ctl_file Then
                                mr1 = MsgBox("Do you wish to view the Control file?", MsgBoxStyle.YesNo)
                                If mr1 = MsgBoxResult.Yes Then
                                    tab_modal = Nothing
                                    show_file(export_options.ctlfile_name, tab_modal, True)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' For delim I, query_history receives the output file name, but only outside batch mode.
        If export_options.delim = "I" And batchmode = False Then
            query_history(export_options.filename_actual)
        End If

        ' When prompting is on or Excel was already open, the workbook is activated and Excel is
        ' made visible. Otherwise the workbook is closed and Excel quits. Both references are then
        ' cleared, so the next export starts with new objects.
        If Not xa Is Nothing And reply_written = False Then
            On Error Resume Next        'another process may have closed Excel
            If (export_options.prompt Or xlalreadyopen Or reply_written) And Not xw Is Nothing Then
                If dbug Then mod_trace("Activating Excel (making visible to user)")
                xw.Activate()
                xa.Visible = True  'make Excel sheet visable to user
            Else
                'not visible; only wrote Excel file; close it up and we're done
                If dbug Then mod_trace("Closing Excel")
                If Not xw Is Nothing Then xw.Close()           'close workbook.. meaning file is completed and written to the file system.  You can now view the file.
                xa.Quit()
            End If
            xa = Nothing
            xw = Nothing
        End If


        xlfirsttime = True              'redim worksheet sizes to 0 if xml export does another file
        Exit Sub

' Errors are only logged; the user sees no message box from this handler.
err_handler:
        err_msg_simple(procname, Err.Description, "")       'Write error message to log file

    End Sub

End Module
