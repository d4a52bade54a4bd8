' Finds, adds, removes and toggles the fixed header and footer rows of an Xceed grid, saves and
' restores column widths as text, applies style sheets, and runs a checkbox selection model in
' which cell 0 of each data row holds the selected flag. Most lookups scan FixedHeaderRows or
' FixedFooterRows for the first row of a given type. The text-row and total-row lookups treat a
' hidden row as absent, and the caption and header-row routines build on that lookup. Selection
' counting, selecting and collecting all skip hidden rows, so rows hidden by GridHighlightCells
' drop out of the selection. Almost every routine swallows exceptions and returns Nothing, "" or
' whatever it built so far.
Partial Module ModGrid
    ''' <summary>
    ''' Returns the first ColumnManagerRow among the fixed header rows, or Nothing when there is
    ''' none or xg is Nothing, because the resulting exception is swallowed.
    ''' </summary>
    Public Function grid_get_column_manager_row(ByVal xg As Xceed.Grid.GridControl) As Xceed.Grid.ColumnManagerRow

        Try
            Dim i As Short
            For i = 0 To xg.FixedHeaderRows.Count - 1
                If TypeOf xg.FixedHeaderRows(i) Is Xceed.Grid.ColumnManagerRow Then
                    Return (xg.FixedHeaderRows(i))
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first GroupByRow among the fixed header rows, or Nothing;
    ''' grid_set_groupby_Visible and grid_add_groupby_row rely on this lookup.
    ''' </summary>
    Public Function grid_get_groupby_box(ByVal xg As Xceed.Grid.GridControl) As Xceed.Grid.GroupByRow
        Try
            Dim row As Xceed.Grid.Row
            For Each row In xg.FixedHeaderRows
                If TypeOf row Is Xceed.Grid.GroupByRow Then
                    Return (row)
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' When chgvis is True, the current visibility is flipped and vis is ignored; otherwise vis is
    ''' applied. A missing grid or group-by row makes this a no-op.
    ''' </summary>
    Friend Sub grid_set_groupby_Visible(ByVal xg As Xceed.Grid.GridControl, ByVal vis As Boolean, Optional ByVal chgvis As Boolean = False)

        Try
            If Not xg Is Nothing Then
                Dim groupbox As Xceed.Grid.GroupByRow
                groupbox = grid_get_groupby_box(xg)
                If Not groupbox Is Nothing Then
                    If chgvis Then
                        groupbox.Visible = Not groupbox.Visible
                    Else
                        groupbox.Visible = vis
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Walks DataRows in collection order, not display order; get_first_visible_sorted_row gives
    ''' the first visible row as sorted in the grid.
    ''' </summary>
    Public Function get_first_visible_row(ByVal xg As Xceed.Grid.GridControl) As Xceed.Grid.DataRow
        Try
            Dim row As Xceed.Grid.DataRow
            For Each row In xg.DataRows
                If row.Visible Then
                    Return (row)
                End If
            Next
        Catch ex As Exception
        End Try
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Same search as get_first_visible_row, but over the list returned by GetSortedDataRows, so
    ''' the result follows the grid's sorting.
    ''' </summary>
    Public Function get_first_visible_sorted_row(ByVal xg As Xceed.Grid.GridControl) As Xceed.Grid.DataRow
        Try
            Dim rows As Xceed.Grid.Collections.ReadOnlyDataRowList
            rows = xg.GetSortedDataRows(True)
            Dim row As Xceed.Grid.DataRow
            For Each row In rows
                If row.Visible Then
                    Return (row)
                End If
            Next
        Catch ex As Exception
        End Try
        Return (Nothing)
    End Function
    ''' <summary>
    ''' Only the first ValueRow in the footer is examined: if it is hidden, Nothing is returned and
    ''' no later ValueRow is checked.
    ''' </summary>
    Public Function grid_get_total_row(ByVal xg As Xceed.Grid.GridControl) As Xceed.Grid.ValueRow
        Dim total As Xceed.Grid.ValueRow = Nothing

        Try
            If xg Is Nothing Then Return (Nothing)
            Dim row As Xceed.Grid.Row
            For Each row In xg.FixedFooterRows
                If TypeOf row Is Xceed.Grid.ValueRow Then
                    If row.Visible Then
                        total = row
                    Else
                        total = Nothing
                    End If
                    Return (total)
                End If
            Next
            Return (Nothing)
        Catch ex As Exception
        End Try
        Return (total) 'uses total to avoid compiler warning
    End Function
    ''' <summary>
    ''' Only the first TextRow in the header is examined, and a hidden one yields Nothing, so
    ''' callers cannot tell a hidden text row from a missing one.
    ''' </summary>
    Public Function grid_get_textrow(ByVal xg As Xceed.Grid.GridControl) As Xceed.Grid.TextRow
        Dim text As Xceed.Grid.TextRow = Nothing

        Try
            If xg Is Nothing Then Return (Nothing)
            Dim row As Xceed.Grid.Row
            For Each row In xg.FixedHeaderRows
                If TypeOf row Is Xceed.Grid.TextRow Then
                    If row.Visible Then
                        text = row
                    Else
                        text = Nothing
                    End If
                    Return (text)
                End If
            Next
            Return (Nothing)
        Catch ex As Exception
        End Try
        Return (text) 'uses text to avoid compiler warning
    End Function
    ''' <summary>
    ''' Returns "" both when there is no visible text row and on error, so an empty caption and an
    ''' absent caption look the same.
    ''' </summary>
    Public Function grid_get_caption(ByVal xg As Xceed.Grid.GridControl) As String

        Try
            Dim frow As Xceed.Grid.TextRow
            frow = grid_get_textrow(xg)
            If frow Is Nothing Then Return ("")
            Return (frow.Text)

        Catch ex As Exception
            Return ("")
        End Try

    End Function
    ''' <summary>
    ''' Writes widths in Columns collection order, not visible order, each followed by a comma;
    ''' widths 80, 120 and 45 give "80,120,45,". Any error returns "" rather than a partial string.
    ''' </summary>
    Public Function grid_save_colwidths(ByVal xg As Xceed.Grid.GridControl) As String
        Dim col As Xceed.Grid.Column
        grid_save_colwidths = ""
        Try
            For Each col In xg.Columns
                grid_save_colwidths = grid_save_colwidths & CStr(col.Width) & ","
            Next
        Catch ex As Exception
            err_msg_debug("grid_save_colwidths", ex.Message, "")
            grid_save_colwidths = ""
        End Try
    End Function
    ''' <summary>
    ''' Reverses grid_save_colwidths by matching entries to columns by position; an empty string
    ''' changes nothing.
    ''' </summary>
    Public Sub grid_set_colwidths(ByVal xg As Xceed.Grid.GridControl, ByVal colwidths As String)
        Dim i, w As Integer
        Dim coll As Collection
        Try
            If colwidths <> "" Then
                coll = splitup_line_coll(colwidths, ",", True, False, False, "", False, False, False, False, False, False, False, False)
                ' The split result is a 1-based Collection and Columns is 0-based, hence i - 1.
                ' Surplus entries are ignored, and columns beyond the last entry keep their width.
                For i = 1 To xg.Columns.Count
                    If i <= coll.Count Then
                        If IsNumeric(coll(i)) Then
                            w = coll(i)
                            ' Only numeric widths strictly between 5 and 1000 are applied; for
                            ' "80,3,abc" column 0 becomes 80 while columns 1 and 2 stay as they
                            ' were.
                            If w > 5 And w < 1000 Then
                                xg.Columns.Item(i - 1).Width = w
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            err_msg_debug("grid_set_colwidths", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' A transparent back color and the template's own fore color mean a hovered data row shows no
    ''' color change.
    ''' </summary>
    Public Sub GridSetHotStyle(ByVal xg As Xceed.Grid.GridControl)
        xg.DataRowTemplate.HotVisualStyle.BackColor = Color.Transparent
        xg.DataRowTemplate.HotVisualStyle.ForeColor = xg.DataRowTemplate.ForeColor
        xg.DataRowTemplate.OverrideUIStyle = True
    End Sub
    ''' <summary>
    ''' An empty stylename falls back to the stored option value, and defaultname is passed along to
    ''' GridStyleSheet.
    ''' </summary>
    Public Sub GridApplyStyle(ByVal xg As Xceed.Grid.GridControl, Optional ByVal stylename As String = "", Optional ByVal defaultname As String = "AQT1")
        If stylename = "" Then stylename = opt.stylesheet_name.value
        xg.ApplyStyleSheet(GridStyleSheet(stylename, defaultname))
        ' Runs after ApplyStyleSheet so its hot-row settings are the last ones written.
        GridSetHotStyle(xg)
    End Sub
    ''' <summary>
    ''' Commits any pending edit on the current row; insertion rows and data rows each end their own
    ''' edit, and other row types are left alone.
    ''' </summary>
    Public Sub grid_end_edit(ByVal xg As Xceed.Grid.GridControl)

        Try
            If Not xg.CurrentRow Is Nothing Then
                If TypeOf xg.CurrentRow Is Xceed.Grid.InsertionRow Then
                    CType(xg.CurrentRow, Xceed.Grid.InsertionRow).EndEdit()
                ElseIf TypeOf xg.CurrentRow Is Xceed.Grid.DataRow Then
                    CType(xg.CurrentRow, Xceed.Grid.DataRow).EndEdit()
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds the column list in visible order by finding, for each position 0 to Count - 1, the
    ''' column whose VisibleIndex equals it. Columns with VisibleIndex 2, 0, 1 give the order B, C,
    ''' A. A column whose VisibleIndex is outside that range is not added.
    ''' </summary>
    Public Function grid_get_sorted_column_list(ByVal xg As Xceed.Grid.GridControl) As Collection
        grid_get_sorted_column_list = New Collection
        Try
            Dim i, first, last As Short
            last = xg.Columns.Count - 1
            For i = 0 To last
                first = xg.Columns.Item(i).VisibleIndex
                Dim col As Xceed.Grid.Column
                For Each col In xg.Columns
                    If col.VisibleIndex = i Then
                        grid_get_sorted_column_list.Add(col)
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when more than one column is visible: 2 visible gives True, and 1 visible
    ''' shows the message and returns False.
    ''' </summary>
    Public Function grid_check_number_nohidden_cols(ByVal xg As Xceed.Grid.GridControl) As Boolean
        Dim nvis As Short = 0
        Dim col As Xceed.Grid.Column
        For Each col In xg.Columns
            If col.Visible Then nvis += 1
        Next
        If nvis > 1 Then Return (True)
        MsgBox("Cannot hide all the columns")
        Return (False)
    End Function
    ''' <summary>
    ''' The status text is built from the count that GridNumSelected returns.
    ''' </summary>
    Public Sub GridSelectedMsg(ByVal statmsg As ToolStripStatusLabel, ByVal xg As Xceed.Grid.GridControl)
        statmsg.Text = format_word("table", GridNumSelected(xg), False) + " will be loaded"
    End Sub
    ''' <summary>
    ''' Counts visible data rows whose cell 0 converts to True; hidden rows, for example those
    ''' filtered out by GridHighlightCells, are not counted.
    ''' </summary>
    Public Function GridNumSelected(ByVal xg As Xceed.Grid.GridControl) As Integer
        GridNumSelected = 0
        Try

            Dim row As Xceed.Grid.DataRow
            For Each row In xg.DataRows
                If (row.Visible) Then
                    ' Ending the edit first means a checkbox just clicked but not yet committed is
                    ' counted with its new value.
                    If (row.IsBeingEdited) Then row.EndEdit()
                    ' CBool of an empty value gives False. A value that cannot convert throws, and
                    ' the count reached so far is returned.
                    If (CBool(CType(row, Xceed.Grid.CellRow).Cells(0).Value)) Then

                        GridNumSelected = GridNumSelected + 1

                    End If
                End If

            Next
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Shows a message and returns False when no visible row is checked.
    ''' </summary>
    Public Function GridCheckSelected(ByVal xg As Xceed.Grid.GridControl) As Boolean
        If GridNumSelected(xg) = 0 Then
            MsgBox("No tables have been selected")
            Return (False)
        End If
        Return (True)
    End Function
    ''' <summary>
    ''' Sets cell 0 of every visible row to sel. With CheckTabExists, each row, visible or not,
    ''' whose cell 0 Tag does not convert to True is forced back to unselected, so such rows stay
    ''' unchecked even when sel is True.
    ''' </summary>
    Public Sub GridSelectItems(ByVal xg As Xceed.Grid.GridControl, ByVal sel As Boolean, ByVal CheckTabExists As Boolean)

        Try
            Dim row As Xceed.Grid.DataRow
            For Each row In xg.DataRows
                If row.Visible Then CType(row, Xceed.Grid.CellRow).Cells(0).Value = sel
                If CheckTabExists Then
                    Dim hasTable As Boolean = CBool(CType(row, Xceed.Grid.CellRow).Cells(0).Tag)
                    If Not hasTable Then CType(row, Xceed.Grid.CellRow).Cells(0).Value = False
                End If

            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Range variant: walks DataRows indexes from gsel's start row to its end row inclusive, in
    ''' either direction. Start 7 and end 3 step -1 over 7, 6, 5, 4, 3. An out-of-range index
    ''' throws, which stops the loop, and rows already changed keep their values.
    ''' </summary>
    Public Sub GridSelectItems(ByVal xg As Xceed.Grid.GridControl, ByVal gsel As GridSelection, ByVal sel As Boolean, ByVal CheckTabExists As Boolean)
        Try
            Dim i, begindex, enddex, addval As Integer
            Dim row As Xceed.Grid.DataRow
            begindex = gsel.GetStartRow
            enddex = gsel.GetEndRow
            addval = 1
            If begindex > enddex Then addval = -1
            For i = begindex To enddex Step addval

                row = xg.DataRows(i)
                If row.Visible Then CType(row, Xceed.Grid.CellRow).Cells(0).Value = sel
                If CheckTabExists Then
                    Dim hasTable As Boolean = CBool(CType(row, Xceed.Grid.CellRow).Cells(0).Tag)
                    If Not hasTable Then CType(row, Xceed.Grid.CellRow).Cells(0).Value = False
                End If

            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Appends one option row: name in cell 0, value as text in cell 1, and itemid in the row Tag.
    ''' Itemtype "c" gives cell 1 a checkbox editor and viewer, "d" gives a combo box editor filled
    ''' from items, and any other value leaves a plain text cell.
    ''' </summary>
    Public Sub LoadOptionGridOne(ByVal xg As Xceed.Grid.GridControl, ByVal optname As String,
                                 ByVal optvalue As Object, ByVal itemid As Short, Optional ByVal itemtype As String = "", Optional ByVal items As Collection = Nothing)

        Try
            Dim row As Xceed.Grid.DataRow

            row = xg.DataRows.AddNew
            CType(row, Xceed.Grid.CellRow).Cells(0).Value = optname
            CType(row, Xceed.Grid.CellRow).Cells(1).Value = optvalue.ToString
            CType(row, Xceed.Grid.DataRow).Tag = itemid
            Select Case itemtype
                Case "c"  ' set the editor to be a checkbox
                    Dim cbedit As Xceed.Editors.WinCheckBox
                    cbedit = New Xceed.Editors.WinCheckBox
                    CType(row, Xceed.Grid.CellRow).Cells(1).CellEditorManager = New Xceed.Grid.Editors.CheckBoxEditor(cbedit)
                    Dim cbview As Xceed.Editors.WinCheckBox
                    cbview = New Xceed.Editors.WinCheckBox
                    CType(row, Xceed.Grid.CellRow).Cells(1).CellViewerManager = New Xceed.Grid.Viewers.CheckBoxViewer(cbview)
                Case "d" ' drop down option
                    Dim cbedit As Xceed.Editors.WinComboBox
                    cbedit = New Xceed.Editors.WinComboBox
                    cbedit.Items.Clear()
                    CType(row, Xceed.Grid.CellRow).Cells(1).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbedit)
                    Dim item As String
                    For Each item In items
                        ' Each item is added as a one-element object array, one entry per combo
                        ' box line.
                        cbedit.Items.Add(New Object() {item})
                    Next
            End Select
            ' A row from AddNew is still in edit mode; EndEdit commits it to the grid.
            row.EndEdit()
            row = Nothing
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Collects selected, visible rows in the grid's sorted order, ending any open edit first so
    ''' fresh checkbox clicks count.
    ''' </summary>
    Public Function GridGetSelected(ByVal xg As Xceed.Grid.GridControl,
                                    ByVal do_resume As Boolean) As Collection
        GridGetSelected = New Collection
        Try
            Dim row As Xceed.Grid.DataRow
            Dim include_row As Boolean

            For Each row In xg.GetSortedDataRows(True)
                If row.IsBeingEdited Then row.EndEdit()
                If CBool(CType(row, Xceed.Grid.CellRow).Cells(0).Value And row.Visible) Then
                    include_row = True
                    ' With do_resume, a row whose cell 1 Tag is set is included only when that Tag
                    ' is False; a row with no Tag is always included.
                    If do_resume Then  ' only add the ones we have not loaded or want to resume
                        If Not CType(row, Xceed.Grid.CellRow).Cells(1).Tag Is Nothing Then _
                            include_row = Not CType(row, Xceed.Grid.CellRow).Cells(1).Tag
                    End If
                    If include_row Then
                        GridGetSelected.Add(row)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' First resolves each highlight's colname to a column index by exact title match; colindex
    ''' stays -1 when nothing matches, and the last match wins if titles repeat. Then, for each row,
    ''' all cell colors are reset and every highlight is tried. The return value counts matching row
    ''' and highlight pairs, so one row matching two highlights adds 2.
    ''' </summary>
    Public Function GridHighlightCells(ByVal xg As Xceed.Grid.GridControl, ByVal cellhighlights As Collection, ByVal onlyshowrowsthatmatch As Boolean) As Int64
        GridHighlightCells = 0
        Try
            If cellhighlights Is Nothing Then Exit Function
            Dim cellhigh As aqtcellhigh
            For Each cellhigh In cellhighlights
                cellhigh.colindex = -1
                Dim col As Xceed.Grid.Column
                For Each col In xg.Columns
                    If StrComp(col.Title, cellhigh.colname) = 0 Then
                        cellhigh.colindex = col.Index
                        cellhigh.isnumeric = GridColIsNumeric(col)
                    End If
                Next
            Next
            Dim row As Xceed.Grid.DataRow
            For Each row In xg.DataRows
                Dim rowmatches As Boolean = False
                Dim cell As Xceed.Grid.Cell
                For Each cell In CType(row, Xceed.Grid.CellRow).Cells
                    cell.ResetBackColor()
                    cell.ResetForeColor()
                Next
                For Each cellhigh In cellhighlights
                    If cellhigh.HighlightCell(row) Then
                        rowmatches = True
                        GridHighlightCells = GridHighlightCells + 1
                    End If
                Next
                ' Filtering hides non-matching rows, which also removes them from GridNumSelected
                ' and GridGetSelected; otherwise every row is made visible again.
                If onlyshowrowsthatmatch Then
                    row.Visible = rowmatches
                Else
                    row.Visible = True
                End If
            Next

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Only Int32, Decimal and Double columns count as numeric; Int64 or Single columns return
    ''' False.
    ''' </summary>
    Public Function GridColIsNumeric(ByVal col As Xceed.Grid.Column) As Boolean
        Dim cdatatype As String
        cdatatype = col.DataType.ToString
        Return (cdatatype = "System.Int32" Or cdatatype = "System.Decimal" Or cdatatype = "System.Double")
    End Function
    ''' <summary>
    ''' Applies to a single cell every highlight whose colname equals the title of the cell's
    ''' column; a missing cell, column or list does nothing.
    ''' </summary>
    Public Sub GridHighlightCell(ByVal c As Xceed.Grid.Cell, ByVal cellhighlights As Collection)
        Dim colname As String
        Try
            If cellhighlights Is Nothing Then Exit Sub
            If c Is Nothing Then Exit Sub
            If c.ParentColumn Is Nothing Then Exit Sub
            colname = c.ParentColumn.Title
            Dim cellhigh As aqtcellhigh
            For Each cellhigh In cellhighlights
                If cellhigh.colname = colname Then
                    cellhigh.HighlightOneCell(c)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Uses sorted order so the topmost visible row on screen becomes current and is scrolled into
    ''' view; nothing happens when every row is hidden.
    ''' </summary>
    Public Sub grid_set_first_visible_row_current(ByVal xg As Xceed.Grid.GridControl)
        Try
            Dim row1 As Xceed.Grid.DataRow = get_first_visible_sorted_row(xg)
            If Not row1 Is Nothing Then
                xg.CurrentRow = row1
                row1.BringIntoView()
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Makes every data row visible again, undoing the filtering done by GridHighlightCells.
    ''' </summary>
    Public Sub grid_set_allrows_visible(ByVal xg As Xceed.Grid.GridControl)
        Dim row As Xceed.Grid.DataRow
        For Each row In xg.DataRows
            row.Visible = True
        Next
    End Sub
    ''' <summary>
    ''' Reuses the visible text row if there is one. Because grid_get_textrow ignores a hidden text
    ''' row, a hidden one is not reused and a new row is inserted at the top. Returns Nothing on
    ''' error.
    ''' </summary>
    Public Function grid_add_headerrow(ByVal xg As Xceed.Grid.GridControl,
                                       ByVal headertext As String) As Xceed.Grid.TextRow
        Dim txtrow As Xceed.Grid.TextRow = Nothing
        Try
            txtrow = grid_get_textrow(xg)
            If txtrow Is Nothing Then
                txtrow = New Xceed.Grid.TextRow
                xg.FixedHeaderRows.Insert(0, txtrow)
                txtrow.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center
                ' The new font is two points larger and converted to Short, so 8.25 + 2 rounds to
                ' 10.
                Dim newsize As Short = CShort(txtrow.Font.Size + 2)
                txtrow.Font = New Font(txtrow.Font.Name, newsize, FontStyle.Bold)
                txtrow.BackColor = Color.Yellow
            End If
            txtrow.Visible = True
            txtrow.Text = headertext
            Return (txtrow)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Adds a column manager row only when the header has no rows at all, so if a group-by row is
    ''' added first, this adds nothing.
    ''' </summary>
    Public Sub grid_add_column_manager_row(ByVal xg As Xceed.Grid.GridControl)

        If xg.FixedHeaderRows.Count = 0 Then
            Dim cstrow As Xceed.Grid.ColumnManagerRow
            cstrow = New Xceed.Grid.ColumnManagerRow
            xg.FixedHeaderRows.Add(cstrow)
        End If
    End Sub
    ''' <summary>
    ''' Appends a group-by row below the existing header rows, only when none exists yet.
    ''' </summary>
    Public Sub grid_add_groupby_row(ByVal xg As Xceed.Grid.GridControl)

        Try
            If grid_get_groupby_box(xg) Is Nothing Then
                Dim gbrow As Xceed.Grid.GroupByRow
                gbrow = New Xceed.Grid.GroupByRow
                xg.FixedHeaderRows.Add(gbrow)
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Removes the text row only when it is visible, since grid_get_textrow returns Nothing for a
    ''' hidden one.
    ''' </summary>
    Public Sub grid_remove_headerrow(ByVal xg As Xceed.Grid.GridControl)
        Dim txtrow As Xceed.Grid.TextRow = Nothing

        Try
            txtrow = grid_get_textrow(xg)
            If Not txtrow Is Nothing Then
                xg.FixedHeaderRows.Remove(txtrow)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Module
