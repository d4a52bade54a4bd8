' Loads a CSV file or an Excel worksheet into the shared detail grid on dbadetail and shows it as
' a modal dialog; any other file type is handed to show_file instead. SQL text from an edit
' control's lines or selection, or from a file, is gathered into a line Collection and passed to
' splitup_sql, which pulls statements one at a time through get_next_sql_stmt. splitup_sql either
' adds grid rows through splitup_sql_put_stmt_xg, whose first cell toggles between Y and N on
' click, or returns file_sql_line objects. The loaders share the module-level abort flag, which
' they clear, poll after each row or statement, and let a UI click set during DoEvents. The
' parameter helpers count entries in query-parameter collections and apply set parameters
' according to where they sit relative to query parameters. The remaining members are small
' helpers for form placement, the about box, licence checks, parameter lookups and placeholder
' text in text boxes.
Imports System.IO
Imports Xceed.Grid

Partial Module Module2

    Friend Sub ViewFile(fname As String, sheetname As String, delim As String, sdelim As String, use_excel_native As Boolean, openreadonly As Boolean, ToolStripStatusLabel1 As ToolStripStatusLabel)

        Dim line As String
        Dim lines As Xceed.Grid.GridControl
        Dim row As Integer
        Dim col As Short
        Dim eof As Boolean
        Dim num As Long

        Dim textin As StreamReader = Nothing
        Dim c As Xceed.Grid.Column
        Dim cr As Integer, cc As Integer
        Dim maxcol As Short = 0
        Dim colwidthset As Boolean = False

        ' Any extension beginning with "xls", such as xls, xlsx or xlsm, takes the Excel path
        ' below.
        Dim fext As String = file_ext(fname).ToLower
        Dim isexcel As Boolean = file_ext(fname).ToLower.StartsWith("xls")
        Dim xlws As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim xlen As Syncfusion.XlsIO.ExcelEngine = Nothing
        Dim sfxw As Syncfusion.XlsIO.IWorkbook = Nothing
        Dim sfxlws As Syncfusion.XlsIO.IWorksheet = Nothing
        Dim append_mode As Boolean = False

        On Error GoTo err1

        line = ""
        eof = False
        num = 0

        ' Files that are neither CSV nor Excel return here, before the grid is touched.
        If fext <> "csv" And
            Not isexcel Then
            show_file(fname, Nothing, False)
            Exit Sub
        End If

        ' The grid lives on the shared dbadetail form. It is hidden while rows are added and
        ' emptied of rows left by an earlier view.
        lines = dbadetail.xgDetail
        Dim usetemplate As Boolean = True
        Dim usecelltypes As Boolean = True

        grid_setup_xg(lines, usetemplate, usecelltypes, "simple")
        lines.Visible = False
        lines.DataRows.Clear()

        ' The NumberedRowSelector template makes each row selector show its row number.
        Dim templ As New Xceed.Grid.DataRow(New NumberedRowSelector)

        lines.DataRowTemplate = templ
        lines.RowSelectorPane.Visible = True

        Dim xerrmsg = ""

        If isexcel Then
            ' Two readers: the Syncfusion XlsIO engine when use_excel_native is set, otherwise
            ' Excel interop through excel_open_file with the module's xa and xw objects.
            ' append_mode records that CultureSet ran, so exitpoint knows to call CultureReset.
            If use_excel_native Then
                If xlen Is Nothing Then xlen = New Syncfusion.XlsIO.ExcelEngine
                sfxw = excel_open_workbook(fname, xlen.Excel, sfxw, xerrmsg, xa, ToolStripStatusLabel1,
                                           openreadonly)
                ' An open error jumps to err2, which shows xerrmsg and then runs the exitpoint
                ' cleanup.
                If xerrmsg <> "" Then GoTo err2
                sfxlws = excel_open_sheet(sfxw, sheetname, xerrmsg)
            Else
                append_mode = True
                CultureSet()

                'use special local version which currently allows for a global workbook
                xlws = excel_open_file(fname, sheetname, xa, xw, xerrmsg, openreadonly, False, False)

            End If

            If xerrmsg <> "" Then GoTo err2

        End If

        row = 0

        If Not isexcel Then
            ' When get_file_encoding returns Nothing, StreamReader falls back to its own default
            ' encoding and BOM detection.
            Dim enc As System.Text.Encoding = get_file_encoding(fname, False)
            If enc IsNot Nothing Then
                textin = New StreamReader(fname, enc)
            Else
                textin = New StreamReader(fname)
            End If

            ' Both delimiters are decoded once here and reused for every line.
            Dim batchdelim As String = batch_delim_decode(delim)
            Dim batchsdelim As String = batch_delim_decode(sdelim)

            numparms = 0

            col = 0
            Do While Not eof
                If textin.EndOfStream Then Exit Do

                line = textin.ReadLine

                ' With a space delimiter, leading and trailing spaces would otherwise produce
                ' empty fields at the ends of the line.
                If batchdelim = " " Then line = Trim(line)

                Dim outsplit As Collection = splitup_line_coll(line,
                                                               batchdelim, True, False, False, batchsdelim, False, False,
                                                               False, False, False, False, False, False)

                row += 1

                'add columns to the grid
                If outsplit.Count > maxcol Then
                    For cr = maxcol + 1 To outsplit.Count
                        c = New Xceed.Grid.Column("Column " & cr.ToString)
                        lines.Columns.Add(c)
                    Next
                    maxcol = outsplit.Count
                End If

                Dim rw As Xceed.Grid.DataRow
                rw = lines.DataRows.AddNew

                ' The split Collection is 1-based while grid cells are 0-based, hence col - 1.
                For col = 1 To outsplit.Count
                    Dim outcell = DirectCast(rw, CellRow).Cells(col - 1)
                    Dim cellval As String = outsplit(CInt(col))
                    ' removechar strips the string delimiter from the field before it is stored.
                    outcell.Value = removechar(cellval, batchsdelim, False)
                Next

                DirectCast(rw, CellRow).EndEdit()
                rw = Nothing

                ' Every 10 rows the status text is updated and DoEvents lets an Abort click set
                ' the abort flag.
                If row Mod 10 = 0 Then
                    If ToolStripStatusLabel1 IsNot Nothing Then ToolStripStatusLabel1.Text = "Note: " & row & " rows loaded. Click on Abort to stop loading."

                    Application.DoEvents()

                End If

                ' Column widths are fitted once, after the first 100 rows. Shorter files are
                ' fitted after the loop, because colwidthset is still False.
                If row = 100 Then
                    GridSetColWidth(lines, opt.maxwidth.value, False, -1, False, Nothing)
                    colwidthset = True
                End If

                If abort Then
                    Exit Do
                End If

            Loop

            textin.Close()

        Else
            ' The sheet is read from row 1 and column 1 down to the last used row and column
            ' reported by the chosen reader.
            Dim startrow As Integer = 1, startcol As Integer = 1, endcol As Integer, endrow As Integer

            If use_excel_native Then
                endrow = excel_get_lastrow(sfxlws)
                endcol = excel_get_lastcol(sfxlws)
            Else
                endrow = excel_get_lastrow(xlws)
                endcol = xlws.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Column
            End If

            ' With startcol fixed at 1, this branch runs only when the last-column value is below
            ' 1.
            If startcol > endcol Then
                MsgBox("End cell less than start cell")
                GoTo exitpoint
            End If

            'add columns to the grid
            For cc = 1 To (endcol - startcol) + 1
                c = New Xceed.Grid.Column("Column " & cc.ToString)
                lines.Columns.Add(c)
            Next

            For cr = startrow To endrow
                row = row + 1
                Dim rw As Xceed.Grid.DataRow
                rw = lines.DataRows.AddNew

                For col = 0 To lines.Columns.Count - 1
                    If use_excel_native Then
                        ' DisplayText is the cell's formatted text, so the grid shows values as
                        ' they appear in the sheet.
                        If sfxlws.Range(cr, col + 1 + startcol - 1).DisplayText IsNot Nothing Then
                            DirectCast(rw, CellRow).Cells(col).Value = sfxlws.Range(cr, col + 1 + startcol - 1).DisplayText
                        End If
                    Else
                        Dim xrng As Microsoft.Office.Interop.Excel.Range = xlws.Cells(cr, col + 1 + startcol - 1)
                        ' The test is on Value, but the stored text is xrng.Text, the displayed
                        ' form of the cell.
                        If xrng.Value IsNot Nothing Then

                            DirectCast(rw, CellRow).Cells(col).Value = xrng.Text
                        End If
                    End If
                Next
                DirectCast(rw, CellRow).EndEdit()
                rw = Nothing

                If row Mod 10 = 0 Then

                    If ToolStripStatusLabel1 IsNot Nothing Then ToolStripStatusLabel1.Text = "Note: " & row & " rows loaded. Click on Abort to stop loading."

                    Application.DoEvents()
                End If

                If row = 100 Then
                    GridSetColWidth(lines, opt.maxwidth.value, False, -1, False, Nothing)
                    colwidthset = True
                End If

                ' Abort stops reading, but the rows already loaded are still shown.
                If abort Then Exit For
            Next

        End If
        ' The row selector is widened for the row numbers before the grid becomes visible again.
        xg_set_rowselector_width(lines)
        If Not colwidthset Then
            GridSetColWidth(lines, opt.maxwidth.value, False, -1, False, Nothing)
        End If
        lines.Visible = True
        If ToolStripStatusLabel1 IsNot Nothing Then ToolStripStatusLabel1.Text = ""

        'use new cmd form
        dbadetail.f = Nothing
        dbadetail.db = Nothing
        dbadetail.dbg = Nothing

        dbadetail.ec.Visible = False
        dbadetail.xgDetail.BorderStyle = System.Windows.Forms.BorderStyle.None
        dbadetail.ToolStripStatusLabel1.Text = ""

        dbadetail.Text = "View File " & fname
        dbadetail.button_id = ""

        dbadetail.ShowDialog()

' Every path ends here, whether normal, err2 or err1. abort is cleared so the next load does not
' stop at once, the reader and Syncfusion objects are released, and the culture is restored only
' if CultureSet ran.
exitpoint:
        abort = False
        If textin IsNot Nothing Then
            textin.Close()
            textin = Nothing
        End If
        If sfxw IsNot Nothing Then
            sfxw.Close()
            sfxw = Nothing
        End If
        If xlen IsNot Nothing Then
            xlen.Dispose()
            xlen = Nothing
        End If
        If append_mode Then
            CultureReset()
        End If
        Exit Sub

err2:
        MsgBox(xerrmsg)
        GoTo exitpoint

err1:
        ' Runtime errors trapped by On Error land here. The grid is made visible again, the error
        ' is reported, and cleanup runs.
        lines.Visible = True

        Const myname As String = "ViewFile"
        err_msg_simple(myname, Err.Description, "")
        GoTo exitpoint

    End Sub

    Friend Function splitup_sql_ec(db As AQTDatabase, ec As Syncfusion.Windows.Forms.Edit.EditControl, delim As String, ByRef procok As Boolean, ByRef errmsg As String, Optional xg As Xceed.Grid.GridControl = Nothing, Optional maxstmts As Integer = Nothing, Optional sb As System.Windows.Forms.ToolStripStatusLabel = Nothing, Optional ByRef ca As System.Windows.Forms.Button = Nothing, Optional ByRef appendmode As Boolean = Nothing, Optional remove_comments As Boolean = Nothing, Optional ByRef numrunable As Integer = Nothing) As Collection

        Try

            ' A selection is used only when it has at least 6 characters; otherwise every line in
            ' the editor is taken. The selection is split on vbLf.
            Dim usechars As Boolean = ec.SelectedText <> "" AndAlso ec.SelectedText.Length >= 6
            Dim lines As Collection = Nothing

            If Not usechars Then
                lines = New Collection

                For Each line As String In ec.Lines
                    lines.Add(line)
                Next
            Else
                Dim ec_text = ec.SelectedText
                lines = splitup_line_coll(ec_text, vbLf, False, False, False, "", False, False, False, False, False, True, False, False)
            End If
            Return splitup_sql(db, lines, delim, 1, errmsg, procok, xg, maxstmts, sb, ca, appendmode, numrunable, remove_comments)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Friend Function splitup_sql_file(db As AQTDatabase, fname As String, delim As String, start_line As Integer, ByRef procok As Boolean, ByRef errmsg As String, Optional xg As Xceed.Grid.GridControl = Nothing, Optional maxstmts As Integer = Nothing, Optional sb As System.Windows.Forms.ToolStripStatusLabel = Nothing, Optional ByRef ca As System.Windows.Forms.Button = Nothing, Optional ByRef appendmode As Boolean = Nothing, Optional remove_comments As Boolean = False) As Collection

        ' amax receives the runnable-statement count from splitup_sql, and the count is not used
        ' further.
        Dim amax As Integer
        Try
            Return splitup_sql(db, read_file_lines(fname, "", 0), delim, start_line, errmsg, procok, xg, maxstmts, sb, ca, appendmode, amax, remove_comments)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Friend Function splitup_sql(db As AQTDatabase, ByRef inlines As Collection, delim As String, startline As Integer, ByRef msg As String, ByRef procok As Boolean, xg As Xceed.Grid.GridControl, maxstmts As Integer, ByRef sb As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, Optional ByRef appendmode As Boolean = Nothing, Optional ByRef numrunable As Integer = Nothing, Optional remove_comments_from_sql As Boolean = False) As Collection

        'split up lines in inlines into sql statements,
        ' each terminated with the delimiter, typically, a semicolon
        'the parsed out sql statements are put into the xg control,
        ' or, if xg is Nothing, returned in the outlines Collection

        Const myname = "splitup_sql_file"

        ' outlines exists only when there is no grid. When a grid is given, statements go into its
        ' rows and the function returns Nothing.
        Dim pos As Integer
        Dim instmtlineno As Integer
        Dim outlines As Collection
        If xg Is Nothing Then
            outlines = New Collection
        Else
            outlines = Nothing
        End If

        Try
            msg = ""
            abort = False

            Dim eof As Boolean
            Dim literal As Boolean = False
            Dim lin As String = ""
            Dim s As String = ""
            Dim row As Integer
            Dim i As Integer
            Dim lin2 As String
            Dim numparms As Integer

            numrunable = 0
            procok = False

            If sb IsNot Nothing Then sb.Text = "Reading file...."

            ' inlines is a 1-based Collection, so any start below 1 is raised to 1.
            If startline < 1 Then startline = 1

            'get any parms from the left hand side of the sql
            numparms = get_query_parms_coll(inlines, odbc_parms)
            ' A positive parameter count replaces startline, so scanning begins at the line whose
            ' index equals that count.
            If numparms > 0 Then
                startline = numparms
            End If

            eof = False
            row = 0
            abort = False

            ' In append mode, existing grid rows are kept and new statements are added after them.
            If xg IsNot Nothing And Not appendmode Then
                xg.DataRows.Clear()
            End If

            i = startline
            ' For example, an empty Collection with startline 1 gives "File is empty", while
            ' startline 50 on a 20-line file reports the start as beyond the file.
            If i <= inlines.Count Then
                lin = inlines.Item(i)
            Else
                If i = 1 Then
                    msg = "File is empty"
                Else
                    msg = "Start line (" & startline & ") is beyond the size of the file (" &
                          format_word("line", inlines.Count, False) & ")"
                End If
                If sb IsNot Nothing Then sb.Text = msg
                If xg IsNot Nothing Then xg.DataRows.Clear()
                GoTo dun
            End If

            Dim sqlline As Integer = 0

            ' The loop ends through Exit Do, or once eof is True and the pending text in lin is
            ' empty. Inside the loop, only the get_next_sql_stmt call assigns eof and lin.
            Do While Not (eof And Len(lin) = 0)
                s = get_next_sql_stmt(db, inlines, delim, row, remove_comments_from_sql, eof, pos, lin, i, sqlline, literal, sb)

                s = Trim(s)
                ' lin2 is a comment-free copy used for every test below. s keeps its comments
                ' unless remove_comments_from_sql is set.
                lin2 = remove_comments(s, True)
                If remove_comments_from_sql Then s = lin2

                If lin2 <> "" Then
                    'store sql string
                    Dim newdelim As String = isaqtcomm_sdelim(lin2)
                    If newdelim <> "" Then
                        If batchmode Then batch_message("Note: delimiter changed to """ & newdelim & """", "")
                        delim = newdelim
                    End If

                    ' Statement numbers count only non-empty statements. A statement made only of
                    ' comments gives an empty lin2 and is skipped entirely.
                    instmtlineno = instmtlineno + 1
                    If xg IsNot Nothing Then
                        splitup_sql_put_stmt_xg(xg, s, sqlline)
                    Else
                        Dim ll As New file_sql_line
                        With ll
                            .sql = s
                            .smtmno = instmtlineno
                            .lineno = i
                        End With
                        outlines.Add(ll)
                    End If

                    Dim aqtcomm As Boolean = False

                    ' Commands count as runnable only when isaqtcomm_runable accepts them, and
                    ' other statements count unless iscomment says so. A maxstmts of 0 means no
                    ' limit; a maxstmts of 1 stops after the first runnable statement.
                    If isaqtcomm(lin2) Then
                        If isaqtcomm_runable(lin2) Then numrunable += 1
                    Else
                        If Not iscomment(db, lin2, False) Then numrunable = numrunable + 1
                    End If
                    If maxstmts > 0 And numrunable >= maxstmts Then Exit Do
                End If

                ' When text remains in lin, the next statement starts on line i. That line number
                ' is what the grid's line column receives; otherwise sqlline is reset to 0.
                If lin <> "" Then
                    sqlline = i
                Else
                    sqlline = 0
                End If

                ' Progress is reported and DoEvents runs only when i lands on a multiple of 100,
                ' which also enables the Abort button.
                If i Mod 100 = 0 Then
                    If ca IsNot Nothing Then
                        If Not ca.Enabled Then ca.Enabled = True
                    End If
                    If sb IsNot Nothing Then sb.Text = "Reading SQL statements. " & i & " lines read so far. Click On Abort To Stop."
                    DoEvents()
                End If

                If abort Then Exit Do

            Loop

            If xg IsNot Nothing Then SetRowSelectorWidth(xg)

            ' An aborted load sets procok to False while keeping the statements already loaded.
            If abort Then
                msg = "Aborted after loading " & format_word("statements", instmtlineno, False)
                procok = False
            Else
                msg = format_word("statement", instmtlineno, False) & " loaded"
                procok = True
            End If
            If sb IsNot Nothing Then sb.Text = msg
            If ca IsNot Nothing Then ca.Enabled = False

        Catch ex As Exception
            err_msg_simple(myname, ex.Message, "")
        End Try

dun:
        Return outlines

    End Function
    Public Sub splitup_sql_put_stmt_xg(xg As Xceed.Grid.GridControl, ByRef s As String, ByRef l As Integer)

        Try

            Dim rw As Xceed.Grid.DataRow
            ' The grid must have at least five columns: 0 holds the run flag (Y), 1 the line
            ' number, 2 the statement text, and 3 and 4 start empty.
            rw = xg.DataRows.AddNew
            DirectCast(rw, CellRow).Cells(0).Value = "Y"
            DirectCast(rw, CellRow).Cells(1).Value = CStr(l)
            DirectCast(rw, CellRow).Cells(2).Value = s.TrimStart
            DirectCast(rw, CellRow).Cells(3).Value = ""
            DirectCast(rw, CellRow).Cells(4).Value = ""
            ' The click handler lets the user switch the flag cell between Y and N.
            AddHandler DirectCast(rw, CellRow).Cells(0).Click, AddressOf dbalog_cell_SingleClick

            DirectCast(rw, CellRow).EndEdit()
            rw = Nothing

            Exit Try

        Catch ex As Exception
            Const myname = "put_stmt"
            ' Errors are only logged in debug form, and a row may be left partly filled.
            err_msg_debug(myname, ex.Message, "")
        End Try
    End Sub

    Private Sub dbalog_cell_SingleClick(sender As Object, e As EventArgs)

        Try

            Dim clickedCell As Cell = CType(sender, Cell)

            ' Only the first column toggles. Any value other than Y becomes Y.
            If clickedCell.ParentColumn.Index = 0 Then
                If clickedCell.Value = "Y" Then
                    clickedCell.Value = "N"
                Else
                    clickedCell.Value = "Y"
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
    Friend Sub SetPositionCentreParent(f As System.Windows.Forms.Form, p As System.Windows.Forms.Form)

        Try

            ' Each axis is centred only when the parent is larger on that axis. For example, p.Top
            ' 100, p.Height 600 and f.Height 200 give f.Top 300. The Double result of / is
            ' converted to Integer on assignment.
            If p.Height > f.Height Then _
                f.Top = p.Top + ((p.Height - f.Height) / 2)
            If p.Width > f.Width Then _
                f.Left = p.Left + ((p.Width - f.Width) / 2)
            Exit Try
        Catch ex As Exception

        End Try

    End Sub

    Friend Function get_architecture(Optional add_brackets As Boolean = True) As String
        ' The result is " (64-bit)" or " (32-bit)" with brackets, or "64-bit" or "32-bit" without
        ' them.
        Dim s As String = IIf(is_64bit_mode(), "64", "32") & "-bit"
        If add_brackets Then
            Return " (" & s & ")"
        Else
            Return s
        End If

    End Function
    Friend Sub ShowAbout()

        Try

            ' mode and showingabout are set before the modal dialog opens, so the form can use
            ' them while it loads.
            dbaabout2.mode = regmode
            dbaabout2.showingabout = True
            dbaabout2.ShowDialog()

        Catch ex As Exception

        End Try

    End Sub
    Friend Function is_eval_license(rname As String, kval As String) As Boolean

        ' The name test is case-sensitive after trimming, while the TEMP- prefix test ignores
        ' case.
        Return Trim(rname) = "Evaluation" Or kval.StartsWith("TEMP-", StringComparison.OrdinalIgnoreCase)

    End Function

    Friend Function NumQueryParms(qp As Collection) As Integer

        Dim n As Integer = 0

        Try

            ' A Nothing collection counts as 0. An exception during the loop returns the count
            ' reached so far.
            If qp Is Nothing Then
                n = 0
                GoTo dun
            End If

            For Each p As aqt_query_parm In qp
                If p.IsQueryParm Then n += 1
            Next

            Exit Try

        Catch ex As Exception

        End Try

dun:
        Return n

    End Function
    Friend Function NumSetParms(qp As Collection) As Integer

        Dim n As Integer = 0

        Try

            ' Same pattern as NumQueryParms, counting entries whose IsSetParm is set.
            If qp Is Nothing Then
                n = 0
                GoTo dun
            End If

            For Each p As aqt_query_parm In qp
                If p.IsSetParm Then n += 1
            Next

            Exit Try

        Catch ex As Exception

        End Try

dun:
        Return n

    End Function
    Friend Function ProcessSetParms(qp As Collection, db As AQTDatabase, BeforeParms As Boolean, process_all_setparms As Boolean) As String

        Dim procok As Boolean
        Dim b = ""
        Dim seen_query_parm As Boolean = False
        Dim msg = ""

        Try

            If qp Is Nothing Then
                msg = ""
                GoTo dun
            End If

            ' Every entry that is not a query parameter is treated as a set parameter. For the
            ' order [set A, query Q, set B], BeforeParms True processes A, False processes B, and
            ' process_all_setparms processes both. The first error message stops processing and is
            ' returned; an empty string means none failed.
            For Each p As aqt_query_parm In qp
                If p.IsQueryParm Then
                    seen_query_parm = True
                Else
                    If BeforeParms And Not seen_query_parm Or
                        Not BeforeParms And seen_query_parm Or
                        process_all_setparms Then

                        ProcessSetParmsOne(p, db, procok, b)
                        If b <> "" Then
                            msg = b
                            GoTo dun
                        End If

                    End If
                End If

            Next

            Exit Try

        Catch ex As Exception
            msg = ex.Message
        End Try

dun:
        Return msg

    End Function
    Friend Sub ProcessSetParmsOne(bp As aqt_query_parm, db As AQTDatabase, ByRef procok As String, ByRef errmsg As String)

        ' The evaluated value is stored on the query parameter and then copied into the global
        ' parameter returned by GetGlobalParm for the same name.
        bp.Value = interpret_aqtcomm_parmvalue(db, bp.queryparms_value, procok, errmsg)
        Dim parm As aqt_global_parm = GetGlobalParm(bp.Name, True)
        parm.Value = bp.Value
        parm.ParmMessage()

    End Sub
    Friend Function GetGlobalParmValue(parmname As String) As String

        GetGlobalParmValue = ""

        Try

            ' Names match case-insensitively and the first match wins. An unknown name or an error
            ' returns an empty string.
            For Each p As aqt_global_parm In batch_parms
                If StrComp(parmname, p.Name, CompareMethod.Text) = 0 Then
                    Return p.Value
                End If

            Next

            Exit Try

        Catch ex As Exception

        End Try

    End Function
    Friend Function GetODBCParmValue(parmname As String) As String

        GetODBCParmValue = ""

        Try

            ' Same lookup as GetGlobalParmValue, but over odbc_parms.
            For Each p As aqt_query_parm In odbc_parms
                If StrComp(parmname, p.Name, CompareMethod.Text) = 0 Then
                    Return p.Value
                End If

            Next

            Exit Try

        Catch ex As Exception

        End Try

    End Function
    Friend Sub TextEnter(txt As System.Windows.Forms.TextBox, emptymsg As String)

        Try

            ' This is a placeholder pattern: emptymsg is shown in gray while the box is empty and
            ' removed on entry. Text typed to equal emptymsg is cleared the same way.
            If txt.Text = emptymsg Then
                txt.Text = ""
                txt.ForeColor = System.Drawing.SystemColors.ControlText
            End If
            Exit Try

        Catch ex As Exception

        End Try

    End Sub
    Friend Sub TextLeave(txt As System.Windows.Forms.TextBox, emptymsg As String)

        Try
            ' An empty box on leave gets the gray placeholder text back.
            If txt.Text = "" Then
                txt.Text = emptymsg
                txt.ForeColor = System.Drawing.Color.Gray
            End If
            Exit Try

        Catch ex As Exception

        End Try

    End Sub
End Module
