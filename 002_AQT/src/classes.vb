''' <summary>
''' class and methods for handling grid selections
''' </summary>
Friend Class GridSelection
    Dim startrow, endrow As Integer
    Dim startcol, endcol As Short
    Dim has_selection As Boolean

    Dim single_cell_selected As Boolean
    Dim cell_selected As Xceed.Grid.Cell
    Dim xg As Xceed.Grid.GridControl
    Dim SelectionColorFore, SelectionColorBack As Color

    ''' <summary>
    ''' reset the selection and begin a new one, with a single cell
    ''' </summary>
    Public Sub StartSel()
        ' The old range must be restored while startrow..endcol still describe it, so
        ' ResetSelection has to run before any index is overwritten. The same order is kept in
        ' every method that changes the selection.
        If has_selection Then
            ResetSelection()
        End If

        If xg Is Nothing Then
        Else
            ' set start selected cell
            If xg.CurrentRow Is Nothing Then GoTo init
            If xg.CurrentColumn Is Nothing Then GoTo init
            ' Insertion and group manager rows are not in the sorted data rows, so they clear the
            ' selection instead.
            If TypeOf (xg.CurrentRow) Is Xceed.Grid.InsertionRow Then GoTo init
            If TypeOf (xg.CurrentRow) Is Xceed.Grid.GroupManagerRow Then GoTo init
            ' Row positions are indexes into GetSortedDataRows(True), so they follow the displayed
            ' sort order rather than DataRow.Index.
            startrow = xg.GetSortedDataRows(True).IndexOf(xg.CurrentRow)
            startcol = xg.CurrentColumn.DisplayableIndex

            ' set end selected cell
            endrow = startrow
            endcol = startcol
            single_cell_selected = True
            cell_selected = xg.CurrentCell
            SetSelectionColour()
            Exit Sub
        End If
' Any case with no usable current cell ends here with an empty selection of -1 indexes.
init:
        startrow = -1
        startcol = -1
        endrow = startrow
        endcol = startcol
        has_selection = False
        single_cell_selected = False
    End Sub

    ''' <summary>
    ''' set selection to all cells in grid
    ''' </summary>
    Public Sub SelectAll()
        ' Errors, such as a grid never set by SetGrid, are ignored and leave the selection partly
        ' assigned.
        Try
            If has_selection Then
                ResetSelection()
            End If

            startrow = 0
            ' With no data rows endrow is -1 and startrow is 0, so GetStartRow gives -1 and
            ' nothing is painted.
            endrow = xg.DataRows.Count - 1
            single_cell_selected = False
            startcol = 0
            endcol = xg.Columns.DisplayableColumnCount - 1
            SetSelectionColour()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' select all cells on specific column
    ''' </summary>
    Public Sub SelectColumn(ByVal col As Xceed.Grid.Column)
        If has_selection Then
            ResetSelection()
        End If

        startrow = 0
        endrow = xg.DataRows.Count - 1
        startcol = col.DisplayableIndex
        endcol = col.DisplayableIndex

        single_cell_selected = False
        SetSelectionColour()
    End Sub

    ''' <summary>
    ''' select an individual row
    ''' </summary>
    Public Sub SelectRow(ByVal row As Xceed.Grid.DataRow)
        If has_selection Then
            ResetSelection()
        End If

        startrow = xg.GetSortedDataRows(True).IndexOf(row)
        endrow = startrow
        startcol = 0
        endcol = xg.Columns.DisplayableColumnCount - 1

        ' This is True only when the grid has a single displayable column.
        single_cell_selected = (endcol = startcol)
        If single_cell_selected Then
            cell_selected = CType(row, Xceed.Grid.CellRow).Cells(xg.Columns.GetColumnAtDisplayableIndex(0).Index)
        End If
        SetSelectionColour()
    End Sub

    ''' <summary>
    ''' sets selection to current row/col
    ''' </summary>
    Public Sub EndSelection()
        If xg.CurrentRow Is Nothing Then
            Exit Sub
        End If
        If TypeOf (xg.CurrentRow) Is Xceed.Grid.InsertionRow Then
            Exit Sub
        End If
        If TypeOf (xg.CurrentRow) Is Xceed.Grid.GroupManagerRow Then
            Exit Sub
        End If
        If xg.CurrentColumn Is Nothing Then
            Exit Sub
        End If
        If has_selection Then
            ResetSelection()
        End If

        ' set end selected cell
        endrow = xg.GetSortedDataRows(True).IndexOf(xg.CurrentRow)
        endcol = xg.CurrentColumn.DisplayableIndex

        single_cell_selected = False
        SetSelectionColour()
    End Sub

    ''' <summary>
    ''' sets the selection to the cell 'c'
    ''' </summary>
    ''' <param name="c">Cell to set to end of selection</param>
    Public Sub EndSelection(ByVal c As Xceed.Grid.Cell)
        If c Is Nothing Then Exit Sub
        If TypeOf (c.ParentRow) Is Xceed.Grid.InsertionRow Then
            Exit Sub
        End If
        If has_selection Then
            ResetSelection()
        End If

        ' set end selected cell
        endrow = xg.GetSortedDataRows(True).IndexOf(c.ParentRow)
        endcol = c.ParentColumn.DisplayableIndex

        single_cell_selected = False
        ' Returning to the anchor cell collapses the range, and SetSelectionColour then paints
        ' cell_selected, the cell recorded by StartSel.
        single_cell_selected = (startrow = endrow) And (startcol = endcol)
        SetSelectionColour()
    End Sub

    ''' <summary>
    ''' Most selection methods need this grid to be set first.
    ''' </summary>
    Public Sub SetGrid(ByVal XceedGrid As Xceed.Grid.GridControl)
        xg = XceedGrid
    End Sub

    Public Sub SetCellHigh_old(ByVal cellhighlight As Microsoft.VisualBasic.Collection)
    End Sub

    ''' <summary>
    ''' sets the selection colour
    ''' </summary>
    Private Sub SetSelectionColour()
        Try
            Dim i, j, numr, numc As Integer
            Dim r As Xceed.Grid.DataRow
            Dim drl As Xceed.Grid.Collections.ReadOnlyDataRowList
            If single_cell_selected Then
                SaveCellColour(cell_selected)
                ' With a black fore colour the cell's own fore colour is reset rather than set to
                ' black.
                If SelectionColorFore = Color.Black Then
                    cell_selected.ResetForeColor()
                Else
                    cell_selected.ForeColor = SelectionColorFore
                End If
                cell_selected.BackColor = SelectionColorBack
            Else
                numr = GetStartRow()
                numc = GetEndRow()
                Dim startc As Integer = GetStartCol()
                Dim endc As Integer = GetEndCol()

                drl = xg.GetSortedDataRows(True)

                ' A range starting at -1 leaves before has_selection is set, so a later
                ' ResetSelection restores nothing.
                If numr < 0 Then Exit Sub

                For i = numr To numc
                    r = drl(i)
                    For j = startc To endc
                        ' Columns are stored by displayable index and mapped back here, because
                        ' Cells is indexed by Column.Index.
                        Dim gc As Xceed.Grid.Column = xg.Columns.GetColumnAtDisplayableIndex(j)
                        If Not gc Is Nothing Then
                            ' Range cells are painted only once StartSel has recorded a
                            ' cell_selected.
                            If Not cell_selected Is Nothing Then

                                ' The cell's colours are saved before they are overwritten, so
                                ' ResetCellColour can put them back later.
                                SaveCellColour(CType(r, Xceed.Grid.CellRow).Cells(gc.Index))
                                CType(r, Xceed.Grid.CellRow).Cells(gc.Index).BackColor = SelectionColorBack
                                CType(r, Xceed.Grid.CellRow).Cells(gc.Index).ForeColor = SelectionColorFore
                            End If
                        End If
                    Next
                Next
            End If
            Me.has_selection = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' sets the selection by cell indexes
    ''' </summary>
    Public Sub SetSelection(ByVal Start_Row As Integer, ByVal End_Row As Integer, ByVal Start_Col As Integer, ByVal End_Col As Integer)
        If has_selection Then
            ResetSelection()
        End If

        ' set start selected cell
        startrow = Start_Row
        ' Column indexes are stored as Short, so values outside -32768 to 32767 throw an
        ' OverflowException. Rows and columns may be given in either order.
        startcol = Start_Col

        ' set end selected cell
        endrow = End_Row
        endcol = End_Col
        single_cell_selected = False
        SetSelectionColour()
    End Sub

    ''' <summary>
    ''' set selection to current row
    ''' </summary>
    Public Sub SetSelectionCurrent()
        ' ResetSelectionColour returns at once when nothing is selected, so no has_selection check
        ' is needed here.
        ResetSelection()

        Dim r As Xceed.Grid.DataRow
        r = xg.CurrentRow
        If r Is Nothing Then Exit Sub

        ' set start selected cell
        startrow = xg.GetSortedDataRows(True).IndexOf(r)
        startcol = xg.CurrentColumn.DisplayableIndex

        ' set end selected cell
        endrow = startrow
        endcol = startcol

        single_cell_selected = True
        cell_selected = xg.CurrentCell

        SetSelectionColour()
    End Sub

    ''' <summary>
    ''' reset the selection colour
    ''' </summary>
    Private Sub ResetSelectionColour()
        Try
            If Not has_selection Then Exit Sub
            If xg Is Nothing Then Exit Sub
            If xg.Columns Is Nothing Then Exit Sub
            If xg.Columns.Count = 0 Then Exit Sub

            Dim i, j, numr, numc As Integer
            If single_cell_selected Then
                If Not cell_selected Is Nothing Then
                    cell_selected.ResetBackColor()
                    cell_selected.ResetForeColor()
                    ResetCellColour(cell_selected)
                End If
            Else
                numr = GetStartRow()
                numc = GetEndRow()
                Dim startc As Integer = GetStartCol()
                Dim endc As Integer = GetEndCol()

                ' These early exits leave has_selection True. A range that no longer fits the
                ' grid, for example after rows were removed, is not restored.
                If numr < 0 Then Exit Sub
                If numc >= xg.DataRows.Count Then Exit Sub
                If startc < 0 Then Exit Sub

                If endc >= xg.Columns.Count Then Exit Sub

                Dim drl As Xceed.Grid.Collections.ReadOnlyDataRowList
                drl = xg.GetSortedDataRows(True)

                For i = numr To numc
                    Dim r As Xceed.Grid.DataRow = drl(i)
                    For j = startc To endc
                        ' endc is checked only against Columns.Count above, so indexes past the
                        ' displayable columns are skipped here.
                        If j < xg.Columns.DisplayableColumnCount Then
                            Dim gc As Xceed.Grid.Column = xg.Columns.GetColumnAtDisplayableIndex(j)
                            If Not gc Is Nothing Then
                                CType(r, Xceed.Grid.CellRow).Cells(gc.Index).ResetBackColor()
                                CType(r, Xceed.Grid.CellRow).Cells(gc.Index).ResetForeColor()
                                ResetCellColour(CType(r, Xceed.Grid.CellRow).Cells(gc.Index))
                            End If
                        End If
                    Next
                Next
            End If
            has_selection = False
        Catch ex As NullReferenceException
        Catch ex As Exception
            err_msg_simple("gridsel > ResetSelectionColour: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' reset the selection
    ''' </summary>
    Public Sub ResetSelection()
        ResetSelectionColour()

    End Sub

    ''' <summary>
    ''' class intialiser
    ''' </summary>
    Public Sub New(Optional ByVal UseCustomSelectionColors As Boolean = False)
        startrow = -1
        endrow = -1
        startcol = -1
        endcol = -1
        has_selection = False
        ' Indexes of -1 mean nothing is selected yet.
        single_cell_selected = True
        SetSelectionColors(UseCustomSelectionColors)
    End Sub

    ''' <summary>
    ''' check if the selection is just one cell
    ''' </summary>
    Public Function SingleCellSelected() As Boolean
        If xg Is Nothing Then Return False
        ' A single cell counts only while the grid still has a current cell.
        Return single_cell_selected And (Not xg.CurrentCell Is Nothing)
    End Function

    ''' <summary>
    ''' return the start row
    ''' </summary>
    Public Function GetStartRow() As Long
        ' Rows and columns are kept as anchor and end, so a selection can be dragged in any
        ' direction; the Get functions order them. For example, startrow 7 and endrow 3 give
        ' GetStartRow 3 and GetEndRow 7.
        If startrow < endrow Then GetStartRow = startrow Else GetStartRow = endrow
    End Function

    ''' <summary>
    ''' return the start column
    ''' </summary>
    Public Function GetStartCol() As Long
        If startcol < endcol Then GetStartCol = startcol Else GetStartCol = endcol
    End Function

    ''' <summary>
    ''' return the end row
    ''' </summary>
    Public Function GetEndRow() As Long
        If startrow > endrow Then GetEndRow = startrow Else GetEndRow = endrow
    End Function

    ''' <summary>
    ''' return the end column
    ''' </summary>
    Public Function GetEndCol() As Long
        If startcol < endcol Then GetEndCol = endcol Else GetEndCol = startcol
    End Function

    ''' <summary>
    ''' clear the selection
    ''' </summary>
    Public Sub ClearSelection()
        startrow = -1
        endrow = -1
        startcol = -1
        endcol = -1
        has_selection = False
        single_cell_selected = False
    End Sub

    ''' <summary>
    ''' return a string showing the info on the selection
    ''' </summary>
    ''' <returns>human readable range</returns>
    ''' <remarks>Use this with the toolstripstatuslabel</remarks>
    Public Function GetSelectionMessage() As String
        Try
            Dim start_row As Integer = GetStartRow()
            Dim end_row As Integer = GetEndRow()
            Dim start_col As Integer = GetStartCol()
            Dim end_col As Integer = GetEndCol()
            Dim msg As String = "Selection: "
            If start_row = end_row Then
                ' Indexes are shown 1-based. For example, rows 0 to 4 and column 2 read "Rows 1 to
                ' 5, Col 3".
                msg = msg & "Row " & CStr(start_row + 1)
            Else
                msg = msg & "Rows " & start_row + 1 & " to " & end_row + 1
            End If
            If start_col = end_col Then
                msg = msg & ", Col " & CStr(start_col + 1)
            Else
                msg = msg & ", Cols " & start_col + 1 & " to " & end_col + 1
            End If
            ' The count covers only visible rows and columns, so it can be smaller than the range
            ' area.
            Dim numselected As Long = GetNumSelectedCells(xg)
            Return msg & " (" & format_word("cell", numselected, False) & ")"
        Catch ex As Exception
            ' Any failure gives an empty message rather than an exception.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' sums the values in the selected cells in the grid
    ''' </summary>
    ''' <param name="hasvals">flag if we have implied decimal values</param>
    ''' <param name="xg">grid control to take the values from</param>
    ''' <returns>sum of values</returns>
    ''' <remarks>The implied decimal values will be 100x multipied
    ''' according to the no of decimals the data has</remarks>
    Public Function SumCells(ByRef hasvals As Boolean, ByVal xg As Xceed.Grid.GridControl) As Double
        Try
            ' The zeros pass temporaries by reference, so the counts are discarded.
            Return SumCells(hasvals, xg, 0, 0)
        Catch ex As Exception
            hasvals = False
            Return 0
        End Try
    End Function


    Public Function SumCells(ByRef hasvals As Boolean, ByVal xg As Xceed.Grid.GridControl, ByRef numvals As Integer, ByRef numnull As Integer) As Double
        Dim i, j, numr, numc As Integer
        ' The outputs are reset before the Try, so after a failure they keep whatever values were
        ' reached before it.
        hasvals = False
        numvals = 0
        numnull = 0
        Try
            If xg.DataRows.Count < 1 Then Return 0
            numr = GetStartRow()
            numc = GetEndRow()
            Dim startc As Integer = GetStartCol()
            Dim endc As Integer = GetEndCol()
            Dim tot As Double
            Dim v
            Dim gc As Xceed.Grid.Column
            Dim dr As Xceed.Grid.DataRow
            Dim drl As Xceed.Grid.Collections.ReadOnlyDataRowList
            drl = xg.GetSortedDataRows(True)
            For j = startc To endc
                gc = xg.Columns.GetColumnAtDisplayableIndex(j)
                ' Hidden columns and rows inside the range are skipped, so they add nothing to the
                ' sum or the counts.
                If CType(gc, Xceed.Grid.GridElement).Visible Then
                    For i = numr To numc
                        If TypeOf drl(i) Is Xceed.Grid.DataRow Then
                            dr = drl(i)
                            If CType(dr, Xceed.Grid.GridElement).Visible Then
                                v = CType(dr, Xceed.Grid.CellRow).Cells(gc.Index).Value
                                ' numvals counts every visible cell, including empty and
                                ' non-numeric ones; only Nothing counts as null.
                                numvals += 1
                                If v Is Nothing Then
                                    numnull += 1
                                Else
                                    If IsNumeric(v) Then
                                        ' Only values accepted by IsNumeric are added, and they
                                        ' are converted with CDbl.
                                        tot = tot + CDbl(v)
                                        hasvals = True
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            Return tot
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function GetNumSelectedCells(ByVal xg As Xceed.Grid.GridControl) As Double
        Dim i, j, numr, numc As Integer
        Dim startc, endc As Integer
        Dim dr As Xceed.Grid.DataRow
        Dim selnumc, selnumr As Integer
        Dim drl As Xceed.Grid.Collections.ReadOnlyDataRowList
        Dim gc As Xceed.Grid.Column
        selnumr = 0
        selnumc = 0
        Try
            ' An empty grid or any error gives 0.
            If xg.DataRows.Count < 1 Then Return 0
            numr = GetStartRow()
            numc = GetEndRow()
            startc = GetStartCol()
            endc = GetEndCol()
            drl = xg.GetSortedDataRows(True)
            For i = numr To numc
                If TypeOf drl(i) Is Xceed.Grid.DataRow Then
                    dr = drl(i)
                    If CType(dr, Xceed.Grid.GridElement).Visible Then
                        selnumr = selnumr + 1
                    End If
                End If
            Next
            For j = startc To endc
                gc = xg.Columns.GetColumnAtDisplayableIndex(j)
                If CType(gc, Xceed.Grid.GridElement).Visible Then
                    selnumc = selnumc + 1
                End If
            Next
            ' The result is visible rows times visible columns. For example, 4 of 5 rows visible
            ' across 3 visible columns gives 12.
            Return selnumc * selnumr
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Get all selected cols
    ''' </summary>
    ''' <returns>Collection of columns</returns>
    Public Function GetCols() As Microsoft.VisualBasic.Collection
        Dim c As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Dim i As Short
        Dim startc, endc As Short
        Dim colindex As Short
        Dim gc As Xceed.Grid.Column

        Try
            startc = GetStartCol()
            endc = GetEndCol()
            For i = startc To endc
                ' Columns are returned in displayed order, and hidden ones are left out.
                colindex = xg.Columns.GetColumnAtDisplayableIndex(i).Index
                gc = xg.Columns(colindex)
                If CType(gc, Xceed.Grid.GridElement).Visible Then
                    c.Add(gc)
                End If
            Next
        Catch ex As Exception
        End Try

        Return c
    End Function

    ''' <summary>
    ''' Get all selected rows
    ''' </summary>
    ''' <returns>collection of rows</returns>
    Public Function GetRows() As Microsoft.VisualBasic.Collection
        Dim c As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Dim i, numr, numc As Integer
        Dim drl As Xceed.Grid.Collections.ReadOnlyDataRowList
        Dim dr As Xceed.Grid.DataRow
        Try
            numr = GetStartRow()
            numc = GetEndRow()
            ' The rows are read unless both ends are unset. An exception stops the loop and
            ' returns the rows gathered so far.
            If numr <> -1 Or numc <> -1 Then
                drl = xg.GetSortedDataRows(True)
                For i = numr To numc
                    dr = drl(i)
                    If CType(dr, Xceed.Grid.GridElement).Visible Then
                        c.Add(dr)
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
        Return c
    End Function

    ''' <summary>
    ''' Get all selected items in a col
    ''' </summary>
    Public Function GetSelectedItems(ByVal colno As Short) As Microsoft.VisualBasic.Collection
        Dim c As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Dim v As String
        For Each r As Xceed.Grid.DataRow In GetRows()
            ' colno is used directly as the cell index, not as a displayable index. Nothing
            ' becomes an empty string, and values are trimmed.
            v = CStr(CType(r, Xceed.Grid.CellRow).Cells(colno).Value)
            If v Is Nothing Then v = ""
            c.Add(v.Trim)
        Next
        Return c
    End Function

    ''' <summary>
    ''' Set the selection colour options from the options stored in option.ini
    ''' </summary>
    ''' <remarks>Note this isnt the normal selection colours that are set when 
    ''' the option setting 'SelectionColors To VB Deafults' is used, the string that occurs in the
    ''' options dialog is 'Selection styles'</remarks>
    Public Sub SetSelectionColors(ByVal UseCustomSelectionColors As Boolean)
        If opt.grid_sel.value Then
            SelectionColorFore = Color.White
            SelectionColorBack = Color.Blue
        Else
            If UseCustomSelectionColors Then
                SelectionColorFore = opt.grid_selection_fore.value
                SelectionColorBack = opt.grid_selection_back.value
            Else
                ' A black fore colour makes single-cell painting reset the fore colour instead of
                ' setting it.
                SelectionColorFore = Color.Black
                SelectionColorBack = Color.LightGray
            End If
        End If

        ' System colours override every other setting. grid_sel comes next, then the custom
        ' colours, then the defaults.
        If opt.UseSystemColors.value Then
            SelectionColorFore = SystemColors.HighlightText
            SelectionColorBack = SystemColors.Highlight
        End If
    End Sub

    ''' <summary>
    ''' Get the number of cells selected
    ''' </summary>
    Friend Function GetNumberOfCellsSelected() As Integer
        Dim i, j, numr, numc As Integer
        Dim startc, endc As Integer
        Dim selnumc, selnumr As Integer
        Try
            numr = GetStartRow()
            numc = GetEndRow()
            startc = GetStartCol()
            endc = GetEndCol()
            ' An unset end counts as zero cells instead of indexing the row list at -1.
            If numr = -1 Then Return 0
            If numc = -1 Then Return 0
            If numr = -1 Or numc = -1 Then Return 0
            selnumc = 0
            selnumr = 0
            Dim dr As Xceed.Grid.DataRow
            Dim drl As Xceed.Grid.Collections.ReadOnlyDataRowList
            drl = xg.GetSortedDataRows(True)
            For i = numr To numc
                dr = drl(i)
                If CType(dr, Xceed.Grid.GridElement).Visible Then
                    selnumr = selnumr + 1
                End If
            Next
            For j = startc To endc
                Dim colpos As Integer
                colpos = xg.Columns.GetColumnAtDisplayableIndex(j).Index
                If CType(xg.Columns(colpos), Xceed.Grid.GridElement).Visible Then
                    selnumc = selnumc + 1
                End If
            Next
            GetNumberOfCellsSelected = selnumr * selnumc
        Catch ex As Exception
            GetNumberOfCellsSelected = 0
        End Try
    End Function

    ''' <summary>
    ''' Save the cell colour for later reset
    ''' </summary>
    ''' <remarks>Call this from SetSelectionColour</remarks>
    Public Sub SaveCellColour(ByVal c As Xceed.Grid.Cell)
        GridSaveCellColour(c)
    End Sub

    ''' <summary>
    ''' Reset the cell colour
    ''' </summary>
    ''' <remarks>Call this from ResetSelectionColour</remarks>
    Public Sub ResetCellColour(ByVal c As Xceed.Grid.Cell)
        Try
            ' A CellColour tag holds saved colours. It is cleared after use so a second reset does
            ' not apply them again.
            If Not c.Tag Is Nothing Then
                If TypeOf c.Tag Is CellColour Then 'Previous instance stored cell colour
                    CType(c.Tag, CellColour).resetcolour(c)
                    c.Tag = Nothing
                ElseIf TypeOf c.Tag Is String Then
                    If c.Tag = "diff" Then ' Data diff
                        c.BackColor = Color.Yellow
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

Friend Class GroupCalc
    Public colname As String = ""
    Public statistic As Integer = 0
End Class

''' <summary>
''' a col in an index
''' </summary>
Friend Class IndexCol
    Public ColName As String = ""           'name of col in index
    Public ColPos As Short = 0              'position
    Public Asc As Boolean = True            'ascending or descending
End Class

''' <summary>
''' class for storing information about an index
''' </summary>
Friend Class IndexType
    Public Schema As String = ""            'schema name for sql server
    Public Name As String = ""              'short name of the index in db
    Public Fullname As String = ""          'long name of the index
    Public Unique As Boolean = False        'is it a unique index?
    Public Columns As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection       'columns in the index
    Public Collist As String = ""           'string with columns concatenated
End Class

''' <summary>
''' This pairs a display string with an arbitrary data object for list and combo controls.
''' </summary>
Friend Class ListItemObj
    Public Value As String
    Public Data As Object
    Public Sub New(ByVal NewValue As String, ByVal NewData As Object)
        Value = NewValue
        Data = NewData
    End Sub
    ' This is what shows in the combo box
    Public Overrides Function ToString() As String
        Return Value
    End Function
End Class

''' <summary>
''' This IComparer sorts a ListView by one subitem column. With the order left at None, every pair
''' compares as equal.
''' </summary>
Friend Class ListViewColumnSorter
    Implements IComparer

    Private ColumnToSort As Integer
    'Indicate the order of sorting (Sort Order).
    Private OrderOfSort As SortOrder
    Private ObjectCompare As CaseInsensitiveComparer

    Public Sub New()
        Try
            ' Initialize the column to be sorted to column zero.
            ColumnToSort = 0

            ' Initialize the sort order to 'none'.
            OrderOfSort = SortOrder.None

            ' Initialize the CaseInsensitiveComparer object.
            ObjectCompare = New CaseInsensitiveComparer()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This method is inherited from the IComparer interface. 
    ''' It compares the two objects passed using a case insensitive comparison.
    ''' </summary>
    ''' <param name="x">First object to be compared</param>
    ''' <param name="y">Second object to be compared</param>
    ''' <returns>The result of the comparison. "0" if equal, negative if 'x' is less than 'y' and positive if 'x' is greater than 'y'</returns>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim compareResult As Integer = 0
        Try
            Dim listviewX As ListViewItem
            Dim listviewY As ListViewItem

            ' Cast the objects to be compared to ListViewItem objects
            listviewX = CType(x, ListViewItem)
            listviewY = CType(y, ListViewItem)

            ' Items lacking the sort column compare as equal, so they keep no fixed place relative
            ' to others.
            If (listviewX.SubItems.Count <= ColumnToSort) Or (listviewY.SubItems.Count <= ColumnToSort) Then
                Return 0
            End If

            ' Compare the two items
            compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)

            ' Calculate correct return value based on object comparison
            If (OrderOfSort = SortOrder.Ascending) Then
                ' Ascending sort is selected, return normal result of compare operation
                Return compareResult
            ElseIf (OrderOfSort = SortOrder.Descending) Then
                ' Descending sort is selected, return negative result of compare operation
                Return (-compareResult)
            Else
                ' Return '0' to indicate that they are equal
                Return 0
            End If
        Catch ex As Exception
            ' Objects that are not ListViewItems, or any other error, compare as equal.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Gets or sets the number of the column to which to apply the sorting operation (Defaults to '0').
    ''' </summary>
    Public Property SortColumn() As Integer
        Set(ByVal value As Integer)
            ColumnToSort = value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the order of sorting to use (defaults to 'None').
    ''' </summary>
    Public Property Order() As SortOrder
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property
End Class
