' Pairs two grids by row index: xgTab holds target columns (cell 0 a load flag, cell 1 the column
' name) and xgSource holds the matching source mapping (cell 2 the loadspec). Selecting a row in
' either grid selects the same index in the other, and set_source_msg then explains in txtmsg how
' the current column will be loaded. Scan and auto-match fill both grids from shared source
' arrays, and delimiter radio buttons are kept in step with load_options.delim. Edits set the
' form-level something_changed and redo_source_data flags, and the small indexed functions return
' one of each set of numbered controls.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports Xceed

Partial Friend Class dbaload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ticks the load flag in cell 0 of every xgTab row; the handler below clears them all, and any
    ''' error in either goes to err_msg_simple.
    ''' </summary>
    Private Sub _comssel_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comssel_0.Click
        Try
            Dim dr As Grid.DataRow
            For Each dr In Me.xgTab.DataRows
                DirectCast(dr, Grid.CellRow).Cells(0).Value = True
            Next dr
        Catch ex As Exception
            err_msg_simple("dabload > _comssel_0_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub _comssel_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comssel_1.Click
        Try
            Dim dr As Grid.DataRow
            For Each dr In Me.xgTab.DataRows
                DirectCast(dr, Grid.CellRow).Cells(0).Value = False
            Next dr
        Catch ex As Exception
            err_msg_simple("dabload > _comssel_1_Click: ", ex.Message, "")
        End Try
    End Sub



    ''' <summary>
    ''' Keeps the two grids aligned: all xgTab rows lose their highlight, the current one turns
    ''' light blue, and the xgSource row at the same index becomes current and is scrolled into view
    ''' before the message is rebuilt.
    ''' </summary>
    Private Sub xgTab_CurrentRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgTab.CurrentRowChanged
        Try
            If xgTab.CurrentRow Is Nothing Then Exit Sub
            ' CurrentRow can be a non-data row such as a header row, which has no position in
            ' DataRows.
            If TypeOf xgTab.CurrentRow Is Grid.DataRow = False Then Exit Sub 'stupid gridsoft.

            Dim rownum As Integer = xgTab.DataRows.IndexOf(xgTab.CurrentRow)
            Dim dr_row As Grid.DataRow
            For Each dr_row In xgTab.DataRows
                dr_row.ResetBackColor()
            Next
            xgTab.CurrentRow.BackColor = Color.LightBlue

            ' IndexOf gives -1 for a row not in DataRows, and xgSource may have fewer rows than
            ' xgTab, so an out-of-range index leaves xgSource untouched.
            If rownum >= 0 And rownum < xgSource.DataRows.Count Then
                xgSource.CurrentRow = xgSource.DataRows.Item(rownum)
                xgSource.CurrentRow.BringIntoView()
            End If
            set_source_msg()

        Catch ex As Exception
            err_msg_simple("dabload > xgTab_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the txtmsg text for the current xgTab row from the loadspec in cell 2 of the xgSource
    ''' row at the same index. For example, with source_type "T", num_source_cols 5 and spec
    ''' "&lt;3&gt;", the text ends "from column " plus source_headings(3) plus " of the source
    ''' table". Spec "&lt;9&gt;" gives "from column 9 of the source table" plus a warning in red.
    ''' Spec "&lt;n&gt;" gives "the line number", and any other spec stays as "using loadspec: "
    ''' plus the spec.
    ''' </summary>
    Private Sub set_source_msg()
        Try
            Dim tab_row As Grid.DataRow
            Dim source_row As Grid.DataRow = Nothing
            Dim rownum As Integer
            Dim strload As String
            Dim strloadhold As String
            Dim lngcol As Integer
            Dim boolok As Boolean
            Dim loadspec_curhold As String
            Dim msg_backcolor_red As Boolean = False

            ' Skips the message while loading_grid is set, so it is not rebuilt part way through
            ' filling the grids.
            If loading_grid Then Exit Sub
            If xgTab.CurrentRow Is Nothing Then
                txtmsg.Text = ""
                Exit Sub
            End If
            If TypeOf xgTab.CurrentRow Is Grid.DataRow = False Then Exit Sub

            tab_row = CType(xgTab.CurrentRow, Grid.DataRow)
            ' A row with no cells has nothing to read in cell 0 or 1.
            If tab_row.Cells.Count = 0 Then Exit Sub

            rownum = xgTab.DataRows.IndexOf(tab_row)
            If rownum >= 0 And rownum < xgSource.DataRows.Count Then
                source_row = xgSource.DataRows.Item(rownum)
            End If
            ' Only rows whose load flag in cell 0 is set get a source description; unticked rows
            ' just say the column will not be loaded.
            If CBool(tab_row.Cells(0).Value) = True Then
                If source_row Is Nothing Then
                    txtmsg.Text = "Warning: no entry in the source table for column " & tab_row.Cells(1).Value
                Else
                    loadspec_curhold = CStr(source_row.Cells(2).Value)
                    strload = "using loadspec: " & loadspec_curhold


                    'see if loadspec is a column number
                    boolok = True
                    ' Both checks must pass for the spec to be treated as a column reference: it
                    ' must start with "<" and end with ">".
                    Select Case Strings.Left(loadspec_curhold, 1)
                        Case "<" 'column number - we hope
                        Case Else : boolok = False
                    End Select
                    Select Case Strings.Right(loadspec_curhold, 1)
                        Case ">" 'column number - we hope
                        Case Else : boolok = False
                    End Select
                    If boolok Then
                        ' Strips the two angle brackets: "<12>" has length 4, so Mid from position
                        ' 2 for 2 characters gives "12". "<>" gives an empty string, which is
                        ' neither numeric nor "n", so the message keeps "using loadspec: <>".
                        strloadhold = Mid(loadspec_curhold, 2, Len(loadspec_curhold) - 2)
                        If IsNumeric(strloadhold) Then
                            'it is a number
                            lngcol = Val(strloadhold)

                            ' For "T" and "Q" an in-range number is shown as its heading from the
                            ' 1-based source_headings array, and an out-of-range one as the bare
                            ' number. "F" and "X" show the text between the brackets, and any
                            ' other type keeps the "using loadspec" wording.
                            Select Case load_options.source_type
                                Case "T", "Q" 'dbtable, dbquery
                                    If lngcol > 0 And lngcol <= num_source_cols Then
                                        strload = source_headings(lngcol)
                                    Else
                                        strload = lngcol.ToString
                                    End If
                                    strload = "from column " & strload & " of the source " & IIf(load_options.source_type = "T", "table", "query")
                                Case "F"
                                    strload = "from field " & strloadhold & " in the source file"
                                Case "X"
                                    strload = "from column " & strloadhold & " in the Excel worksheet"
                                Case Else
                            End Select

                            ' This range check runs for every source type, so zero, negative
                            ' numbers and numbers above num_source_cols always add the warning and
                            ' turn the text red, even for file and Excel specs.
                            If lngcol < 1 Or lngcol > num_source_cols Then
                                strload = strload & ". Warning: column " & lngcol & " does not exist in the source!!"
                                msg_backcolor_red = True
                            End If

                        Else
                            'not a number
                            If strloadhold = "n" Then strload = "the line number"
                        End If
                    End If
                    txtmsg.Text = "Column " & tab_row.Cells(1).Value & " will be loaded " & strload
                End If
            Else
                txtmsg.Text = "Column " & tab_row.Cells(1).Value & " will not be loaded"
            End If
            ' The colour is set on every pass, so a red warning from an earlier row does not carry
            ' over to a row without one.
            If msg_backcolor_red Then
                txtmsg.ForeColor = System.Drawing.Color.Red
            Else
                txtmsg.ForeColor = System.Drawing.Color.Black
            End If

        Catch ex As Exception
            err_msg_simple("dbaload > set_source_msg: ", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' Recolours the tree nodes using the newly selected node and prevnode, then acts on the
    ''' selected node's Name.
    ''' </summary>
    Private Sub tvsource_AfterSelect(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles tvsource.AfterSelect
        Dim Node As TreeNode = eventArgs.Node
        Set_tv_node_colors(Node, prevnode)
        nodeclick(Node.Name)
    End Sub

    ''' <summary>
    ''' After the current xgSource row moves, a different mapping sits at the current index, so the
    ''' message is rebuilt and the scan note shown.
    ''' </summary>
    Private Sub comup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comup.Click
        xg_moveupdown(xgSource, True)
        set_source_msg()
        SetScanNote()
    End Sub


    Private Sub comdown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdown.Click
        xg_moveupdown(xgSource, False)
        set_source_msg()
        SetScanNote()
    End Sub

    ''' <summary>
    ''' Only sets the note when chkcreate is ticked and never clears it, so the note stays until
    ''' other code changes the status text.
    ''' </summary>
    Private Sub SetScanNote()
        If chkcreate.Checked Then ToolStripStatusLabel1.Text = "Note: if you have changed the Load Spec should click on Scan to reload the column info"
    End Sub

    Private Sub drtS_CellValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drtS.CellValueChanged
        set_source_msg()
    End Sub

    ''' <summary>
    ''' Every change to the status text recolours the label and relays out the form.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.TextChanged
        set_toolstrip_color(ToolStripStatusLabel1)
        doresize()
    End Sub
    ''' <summary>
    ''' Gives ss all the form height left below its top after the button frame, the status message
    ''' and a 40-pixel margin, and puts framebut 2 pixels under it. For example, Height 600, ss.Top
    ''' 100, framebut 50 and statmsg 22 give ss.Height 388 and framebut.Top 490.
    ''' </summary>
    Private Sub doresize()
        ss.Height = Me.Height - ss.Top - framebut.Height - statmsg.Height - 40
        framebut.Top = ss.Top + ss.Height + 2
    End Sub
    ''' <summary>
    ''' Passes the current xgSource row's loadspec to dbatxtdetail through the shared txtdetail
    ''' field, shows that form modally, and writes txtdetail back into cell 2 once it closes.
    ''' editor_TextChanged is then called with Nothing arguments, and any error is ignored without a
    ''' message.
    ''' </summary>
    Private Sub comedit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comedit.Click
        Try
            If xgSource.CurrentRow Is Nothing Then Exit Sub
            If TypeOf xgSource.CurrentRow Is Grid.DataRow = False Then Exit Sub 'stupid gridsoft.
            Dim curCellRow As Grid.DataRow = CType(xgSource.CurrentRow, Grid.DataRow)

            txtdetail = CStr(curCellRow.Cells(2).Value)

            dbatxtdetail.ShowDialog()
            curCellRow.Cells(2).Value = txtdetail
            editor_TextChanged(Nothing, Nothing)
            SetScanNote()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Inserts the new text row at position 0, above any existing fixed header rows, then reads
    ''' position 0 back to style it, so the style and settings apply to the row just added. The row
    ''' is right-aligned and cannot become current.
    ''' </summary>
    Function add_header_row(ByVal xg As Grid.GridControl, ByVal text As String) As Grid.TextRow
        Dim headerRow As New Grid.TextRow

        With headerRow
            .BackColor = Color.FromKnownColor(KnownColor.Control)
            .HorizontalAlignment = HorizontalAlignment.Right
            .Text = text
        End With

        xg.FixedHeaderRows.Insert(0, headerRow)

        Dim tsd_holder As Grid.Row = xg.FixedHeaderRows.Item(0)
        grid_set_textrow_style(tsd_holder, True)

        With tsd_holder
            .HorizontalAlignment = HorizontalAlignment.Right
            .CanBeCurrent = False
        End With

        Return headerRow
    End Function

    ''' <summary>
    ''' Switches the Excel source between the native engine and Office interop. Native mode opens
    ''' _cmbfile_1 through excelEngine, while interop mode closes the native engine, reuses xa if it
    ''' exists, adds a workbook and opens the file, with CultureSet and CultureReset around those
    ''' calls. chkro picks read-only in both modes, and comact is enabled only in interop mode.
    ''' </summary>
    Private Sub chkxlnative_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkxlnative.CheckStateChanged
        Try
            Dim errstring As String = ""
            If chkxlnative.Checked Then
                'native
                OpenNativeExcel()
                Me.excelFile = excel_open_workbook(_cmbfile_1.Text, excelEngine.Excel, Me.excelFile, errstring, xa, ToolStripStatusLabel1, chkro.Checked)
            Else
                CloseNativeExcel()
                CultureSet()
                If xa Is Nothing Then xa = New Microsoft.Office.Interop.Excel.Application
                xw = xa.Workbooks.Add
                xs = excel_open_file(_cmbfile_1.Text, "", xa, xw, errstring, False, False, chkro.Checked)
                CultureReset()
            End If
            ' A non-empty error string clears the sheet list so no sheet from a failed open stays
            ' selectable.
            If errstring <> "" Then
                Me.cmbsheet.Items.Clear()
                ToolStripStatusLabel1.Text = errstring
            End If
            comact.Enabled = Not chkxlnative.Checked
        Catch ex As Exception
            err_msg_simple("chkxlnative", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' While a load runs only the abort button is enabled; exit and both load buttons are enabled
    ''' again when running is False.
    ''' </summary>
    Sub SetRunButtons(ByVal running As Boolean)
        Try
            Me.comabort.Enabled = running
            Me.comexit.Enabled = Not running
            Me.comload(0).Enabled = Not running
            Me.comload(1).Enabled = Not running
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the xgTab handler that highlights this row and selects the same index in xgTab. It
    ''' does not call set_source_msg itself.
    ''' </summary>
    Private Sub xgSource_CurrentRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgSource.CurrentRowChanged
        Try
            If xgSource.CurrentRow Is Nothing Then Exit Sub
            If TypeOf xgSource.CurrentRow Is Grid.DataRow = False Then Exit Sub 'stupid gridsoft.

            Dim rownum As Integer = xgSource.DataRows.IndexOf(xgSource.CurrentRow)
            Dim dr_row As Grid.DataRow
            For Each dr_row In xgSource.DataRows
                dr_row.ResetBackColor()
            Next
            xgSource.CurrentRow.BackColor = Color.LightBlue

            If rownum >= 0 And rownum < xgTab.DataRows.Count Then
                xgTab.CurrentRow = xgTab.DataRows.Item(rownum)
                xgTab.CurrentRow.BringIntoView()
            End If
        Catch ex As Exception
            err_msg_simple("dabload > xgSource_crc: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns at once on every call.
    ''' </summary>
    Private Sub xgSource_FirstVisibleRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgSource.FirstVisibleRowChanged
        Try
            'do nothing
            Exit Sub
        Catch ex As Exception
            err_msg_ixsafen("xgSource_fvrc: ", ex.Message, "")
        End Try
        disable_scrolling = False
    End Sub
    Private Sub xgTab_FirstVisibleRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgTab.FirstVisibleRowChanged
        Try
            'do nothing
            Exit Sub
        Catch ex As Exception
            err_msg_ixsafen("xgTab_fvrc: ", ex.Message, "")
        End Try
        disable_scrolling = False
    End Sub

    ''' <summary>
    ''' For each xgTab row, looks for its column name (cell 1) in source_headings from index 1 up,
    ''' ignoring case, and stops at the first match. For a match it writes that source column's
    ''' heading, type and mapping_info into the xgSource row at the same index, with the column
    ''' number in Tag and cell 4. For example, a name "price" matching source_headings(4) "Price"
    ''' stores 4. A row with no match, or with no xgSource row at its index, counts as not matched.
    ''' </summary>
    Private Sub btnauto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnauto.Click
        Try
            Dim xc As Grid.GridControl = xgTab
            If source_headings Is Nothing Then Exit Sub
            Dim cmptabname As String
            Dim rowsource As Short
            Dim colsource As Short
            Dim colmax As Short
            Dim rowt As Grid.DataRow
            Dim countmatch As Short
            Dim countnomatch As Short

            ' Index 0 of source_headings is never compared, because the search loop starts at 1.
            colmax = UBound(source_headings)
            countmatch = 0
            countnomatch = 0

            For Each rowt In xc.DataRows
                cmptabname = CStr(DirectCast(rowt, Grid.CellRow).Cells(1).Value)
                rowsource = CShort(rowt.Index)
                colsource = 0
                For i As Short = 1 To colmax
                    If StrComp(source_headings(i), cmptabname, CompareMethod.Text) = 0 Then
                        colsource = i
                        Exit For
                    End If
                Next
                If rowsource >= 0 And rowsource < xgSource.DataRows.Count And colsource > 0 Then
                    With CType(xgSource.DataRows.Item(rowsource), Grid.CellRow)
                        .Cells(0).Value = (source_headings(colsource))
                        .Cells(1).Value = (source_coltype(colsource))
                        .Cells(2).Value = (mapping_info(colsource))
                        .Tag = colsource.ToString

                        .Cells(4).Value = CInt(colsource)

                    End With
                    countmatch = countmatch + 1
                Else
                    countnomatch = countnomatch + 1
                End If
                ' source_setvalue_all is called once per xgTab row, not once after the loop.
                source_setvalue_all()
            Next
            txtmsg.Text = CStr(countmatch) & " columns matched, " & CStr(countnomatch) & " columns not matched"
            txtmsg.ForeColor = Color.Black
            SetScanNote()
        Catch ex As Exception
            err_msg_simple("btnauto", ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Fills cmbencoding through LoadEncoding.
    ''' </summary>
    Sub load_encoding()
        LoadEncoding(Me.cmbencoding, "")
    End Sub

    ''' <summary>
    ''' Shared by all the column type and function boxes. Changes made while setting_up are ignored;
    ''' otherwise the warning is refreshed, both change flags are set and the column functions are
    ''' saved.
    ''' </summary>
    Private Sub txtcoltype1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtcolfunc4.TextChanged, _
    txtcolfunc3.TextChanged, txtcolfunc2.TextChanged, txtcolfunc1.TextChanged, txtcoltype4.TextChanged, txtcoltype3.TextChanged, txtcoltype2.TextChanged, txtcoltype1.TextChanged, txtcolfunc5.TextChanged
        If setting_up Then Exit Sub
        set_warning()
        something_changed = True
        redo_source_data = True
        SaveColumnFunctions()
    End Sub

    ''' <summary>
    ''' Runs get_load_column_types on the current options, passing the JSON collections when
    ''' source_type is "J" and the XML ones otherwise. On success, the i-th ticked xgTab row gets
    ''' numsamplerows(i), santypes(i) and "Y" or "N" from sansaveset(i) in cells 1 to 3. Unticked
    ''' rows have those cells cleared, and ticked rows past sancount are left as they were.
    ''' </summary>
    Private Sub btnscan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnscan.Click
        Try
            Dim santypes(10) As String
            Dim sansaveset(10) As Boolean
            Dim sancount As Integer
            Dim sanrow As Grid.DataRow
            Dim i As Short
            Dim numsamplerows(1) As String
            Dim tempcolinfo As Collection
            Dim coll_names As Collection

            Dim temp As Boolean = False
            ' set_options runs first so load_options reflects the form before the scan reads it.
            set_options(temp)

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            If load_options.source_type = "J" Then
                tempcolinfo = jsonelements
                coll_names = jsoncolinfo
            Else
                tempcolinfo = xmlelements
                coll_names = xmlcolinfo
            End If

            If get_load_column_types(source_db, db, santypes, sansaveset, numsamplerows, xa, xw, excelFile, sancount, ToolStripStatusLabel1, comabort, tempcolinfo, coll_names) Then

                i = 0
                ' i counts ticked rows only, from 1: with rows ticked, unticked, ticked, the first
                ' row takes index 1 and the third takes index 2.
                For Each sanrow In xgTab.DataRows
                    If CBool(sanrow.Cells(0).Value) Then
                        i = i + 1
                        If i <= sancount Then
                            sanrow.Cells(1).Value = numsamplerows(i)
                            sanrow.Cells(2).Value = santypes(i)
                            sanrow.Cells(3).Value = IIf(sansaveset(i), "Y", "N")
                        End If
                    Else
                        sanrow.Cells(1).Value = ""
                        sanrow.Cells(2).Value = ""
                        sanrow.Cells(3).Value = ""
                    End If
                Next
            End If

            GridSetColWidth(xgTab, 200, False, -1, False, Nothing)

        Catch ex As Exception
            err_msg_simple("dbaload > btnscan_Click: ", ex.Message, "")
        End Try
        ' The cursor is reset after the Try block, so it returns to default even when the scan
        ' throws.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Each numbered view and select button passes its own index to a shared handler.
    ''' </summary>
    Private Sub _comviewoutfile_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comviewoutfile_0.Click
        comviewoutfile_Click(0)
    End Sub
    Private Sub _comviewoutfile_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comviewoutfile_1.Click
        comviewoutfile_Click(1)
    End Sub
    Private Sub _comviewoutfile_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comviewoutfile_2.Click
        comviewoutfile_Click(2)
    End Sub
    Private Sub _comseloutfile_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comseloutfile_0.Click
        comseloutfile_Click(0)
    End Sub
    Private Sub _comseloutfile_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comseloutfile_1.Click
        comseloutfile_Click(1)
    End Sub
    Private Sub _comseloutfile_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comseloutfile_2.Click
        comseloutfile_Click(2)
    End Sub

    ''' <summary>
    ''' Index 0 returns _comload_0; any other index returns _comload_1. The other indexed accessors
    ''' below follow the same pattern, with any index not listed falling through to the last
    ''' control.
    ''' </summary>
    Private Function comload(ByVal index As Short) As System.Windows.Forms.Button
        Select Case index
            Case 0
                Return _comload_0
        End Select
        Return _comload_1
    End Function

    ''' <summary>
    ''' Each commit option passes itself and its index to the shared handler.
    ''' </summary>
    Private Sub _optcommit_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optcommit_0.CheckedChanged
        optcommit_CheckedChanged(_optcommit_0, 0)
    End Sub
    Private Sub _optcommit_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optcommit_1.CheckedChanged
        optcommit_CheckedChanged(_optcommit_1, 1)
    End Sub
    Private Sub _optcommit_2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optcommit_2.CheckedChanged
        optcommit_CheckedChanged(_optcommit_2, 2)
    End Sub

    Private Function optcommit(ByVal index As Short) As System.Windows.Forms.RadioButton
        Select Case index
            Case 0
                Return _optcommit_0
            Case 1
                Return _optcommit_1
        End Select
        Return _optcommit_2
    End Function

    Private Function optdup(ByVal index As Short) As System.Windows.Forms.RadioButton
        Select Case index
            Case 0
                Return _optdup_0
        End Select
        Return _optdup_1
    End Function

    Private Function optdupstop(ByVal index As Short) As System.Windows.Forms.RadioButton
        Select Case index
            Case 0
                Return _optdupstop_0
        End Select
        Return _optdupstop_1
    End Function

    Private Function optotherstop(ByVal index As Short) As System.Windows.Forms.RadioButton
        Select Case index
            Case 0
                Return _optotherstop_0
        End Select
        Return _optotherstop_1
    End Function

    Private Function optother(ByVal index As Short) As System.Windows.Forms.RadioButton
        Select Case index
            Case 0
                Return _optother_0
        End Select
        Return _optother_1
    End Function

    Private Sub _optdupstop_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optdupstop_0.CheckedChanged
        optdupstop_CheckedChanged(_optdupstop_0, 0)
    End Sub
    Private Sub _optdupstop_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optdupstop_1.CheckedChanged
        optdupstop_CheckedChanged(_optdupstop_1, 1)
    End Sub

    Private Function chkmode(ByVal index As Short) As System.Windows.Forms.CheckBox
        Select Case index
            Case 0
                Return _chkmode_0
        End Select
        Return _chkmode_1
    End Function

    Private Function txtoutfile(ByVal index As Short) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                Return _txtoutfile_0
            Case 1
                Return _txtoutfile_1
        End Select
        Return _txtoutfile_2
    End Function

    Private Function cmbdbs(ByVal index As Short) As System.Windows.Forms.ComboBox
        Select Case index
            Case 0
                Return _cmbdbs_0
            Case 1
                Return _cmbdbs_1
        End Select
        Return _cmbdbs_2
    End Function

    Private Sub _cmbdbs_0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmbdbs_0.TextChanged
        cmbdbs_TextChanged(0)
    End Sub
    Private Sub _cmbdbs_1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmbdbs_1.TextChanged
        cmbdbs_TextChanged(1)
    End Sub
    Private Sub _cmbdbs_2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmbdbs_2.TextChanged
        cmbdbs_TextChanged(2)
    End Sub

    Private Sub chkidentity_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkidentity.CheckedChanged
    End Sub

    ''' <summary>
    ''' The second truncate option can be used only while chktrunc is ticked.
    ''' </summary>
    Private Sub chktrunc_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chktrunc.CheckedChanged
        chktruncR.Enabled = chktrunc.Checked
    End Sub

    ''' <summary>
    ''' Ticking drop also ticks and enables its warning. Unticking drop disables the warning but
    ''' leaves it ticked, and chkdel below works the same way.
    ''' </summary>
    Private Sub chkdrop_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdrop.CheckedChanged
        Try
            If chkdrop.Checked Then chkdropwarn.Checked = True
            chkdropwarn.Enabled = chkdrop.Checked
        Catch ex As Exception

        End Try
    End Sub

    Private Sub chkdel_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdel.CheckedChanged
        Try
            If chkdel.Checked Then chkdelwarn.Checked = True
            chkdelwarn.Enabled = chkdel.Checked
        Catch ex As Exception

        End Try
    End Sub
    Private Sub rbdelim0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbdelim0.CheckedChanged, rbdelim1.CheckedChanged
        Set_Delim()
    End Sub

    ''' <summary>
    ''' Puts default hex text in txthex if it is blank, before Set_Delim reads it.
    ''' </summary>
    Private Sub rbdelim2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbdelim2.CheckedChanged
        If txthex.Text = "" Then txthex.Text = "2C"
        Set_Delim()
    End Sub
    ''' <summary>
    ''' Gives the custom delimiter box a default of "," if it is blank, before Set_Delim reads it.
    ''' </summary>
    Private Sub rbdelim3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbdelim3.CheckedChanged
        If txtdelim.Text = "" Then txtdelim.Text = ","
        Set_Delim()
    End Sub
    ''' <summary>
    ''' The hex box is enabled only for rbdelim2 and the custom box only for rbdelim3, and this
    ''' happens even during setup. Outside setup the current delimiter string is rebuilt, and only
    ''' an actual change updates load_options.delim and sets both change flags.
    ''' </summary>
    Sub Set_Delim()
        Try
            Dim enhex As Boolean = False
            Dim endelim As Boolean = False
            If rbdelim2.Checked Then enhex = True
            If rbdelim3.Checked Then endelim = True
            txthex.Enabled = enhex
            txtdelim.Enabled = endelim
            If setting_up Then Exit Sub
            Dim tempdelim As String = get_delim()
            If load_options.delim <> tempdelim Then
                load_options.delim = tempdelim
                redo_source_data = True
                something_changed = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns the radio buttons into the stored delimiter string: ",", "tab", "0x" followed by the
    ''' hex box text (for example "AB" gives "0xAB"), or the custom box text as typed.
    ''' </summary>
    Private Function get_delim() As String
        Try
            If rbdelim0.Checked Then
                get_delim = ","
            ElseIf rbdelim1.Checked Then
                get_delim = "tab"
            ElseIf rbdelim2.Checked Then
                get_delim = "0x" & txthex.Text
            Else
                get_delim = txtdelim.Text
            End If
        Catch ex As Exception
            get_delim = txtdelim.Text
        End Try
    End Function
    ''' <summary>
    ''' Reverse of get_delim. Setting Checked raises the CheckedChanged handlers, which call
    ''' Set_Delim() again. For a hex spec that first call reads the old txthex, and setting
    ''' txthex.Text afterwards triggers another Set_Delim(), which stores the final value. Both
    ''' "tab" and a real tab character select rbdelim1, so they are stored back as "tab".
    ''' </summary>
    Private Sub Set_Delim(ByVal delim As String)
        Try
            If delim = "," Then
                rbdelim0.Checked = True
            ElseIf delim = "tab" Or delim = vbTab Then
                rbdelim1.Checked = True
            ElseIf delim.ToLower.StartsWith("0x") Then
                rbdelim2.Checked = True
                ' Keeps everything after the first two characters, so "0xAB" puts "AB" in txthex;
                ' the "0x" prefix is matched without regard to case.
                txthex.Text = Mid(delim, 3)
            Else
                rbdelim3.Checked = True
                txtdelim.Text = delim
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Editing either delimiter box rebuilds and, if it changed, stores the delimiter.
    ''' </summary>
    Private Sub txthex_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txthex.TextChanged, txtdelim.TextChanged
        Set_Delim()
    End Sub


End Class
