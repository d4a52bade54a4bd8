Imports Xceed.Grid
Imports Xceed.Grid.Collections
Partial Module ModGrid
    Function grid_get_coltype(ByVal col As Xceed.Grid.Column) As String

        'returns short type - s, n, e, d, i, l, b or p  (unknown types will be s)
        Dim fval As String
        fval = col.DataType.ToString
        ' Types are compared by full type name. Any type not listed, such as Int16 or Single, maps
        ' to "s".
        If fval = GetType(Decimal).ToString Then Return "n"
        If fval = GetType(Double).ToString Then Return "e"
        If fval = GetType(Date).ToString Then Return "d"
        If fval = GetType(Integer).ToString Then Return "i"
        If fval = GetType(Int64).ToString Then Return "l"
        If fval = GetType(Boolean).ToString Then Return "b"
        If fval = GetType(Image).ToString Then Return "p"
        Return "s"

    End Function
    Function grid_set_coltype(ByVal coltype As String) As System.Type

        'sets column datatype

        Select Case coltype
            Case "n"
                Return GetType(Decimal)
            Case "d"
                Return GetType(Date)
            Case "i"
                Return GetType(Integer)
            Case "l"
                Return GetType(Int64)
            Case "b"
                Return GetType(Boolean)
            Case "p"
                Return GetType(Image)
            Case "e"
                Return GetType(Double)
            Case Else
                ' "s" and any unknown code map back to String.
                Return GetType(String)
        End Select

    End Function
    Sub grid_set_cell_value(ByRef c As Cell, ByVal dataval As String, ByVal coltype As String)

        'this sets the cell value, dataval is string
        'dataval is converted to the actual data type stored in coltype
        'validation is done during the conversion

        On Error GoTo err_handler
        If c Is Nothing Then Exit Sub

        Dim coltypeL As String

        ' Nothing clears the cell for every type. An empty string also clears numeric and date
        ' cells, but a "b" column turns "" into False.
        If dataval Is Nothing Then
            c.Value = Nothing
            GoTo end_sub
        End If

        coltypeL = coltype

        Select Case coltypeL
            Case "i"
                If IsNumeric(dataval) Then
                    ' IsNumeric also passes values outside the Integer range. CInt then overflows
                    ' and On Error sends it to err_handler. Fractions are rounded, so "2.5" is
                    ' stored as 2.
                    c.Value = CInt(dataval)
                ElseIf dataval = "" Then
                    c.Value = Nothing
                Else
                    GoTo err_hand_not_numeric
                End If

            Case "l"
                If IsNumeric(dataval) Then
                    c.Value = CLng(dataval)
                ElseIf dataval = "" Then
                    c.Value = Nothing
                Else
                    GoTo err_hand_not_numeric
                End If

            Case "d"
                ' Only these two exact spellings of the year-1 date are refused. Any other text
                ' IsDate accepts is stored.
                If IsDate(dataval) And dataval <> "0001-01-01" And dataval <> "01-01-0001" Then  'fixed 3.0I
                    c.Value = CDate(dataval)
                ElseIf dataval = "" Then
                    c.Value = Nothing
                Else
                    c.ErrorDescription = "Value not a valid date or time: " + clean_text(dataval)
                End If

            Case "n"
                If IsNumeric(dataval) Then
                    c.Value = CDec(dataval)
                ElseIf dataval = "" Then
                    c.Value = Nothing
                Else
                    GoTo err_hand_not_numeric
                End If

            Case "e"
                If IsNumeric(dataval) Then
                    c.Value = CDbl(dataval)
                ElseIf dataval = "" Then
                    c.Value = Nothing
                Else
                    GoTo err_hand_not_numeric
                End If

            Case "b"
                ' Boolean text is True only for "1", "y" in either case, or anything starting with
                ' "T" or "t". Everything else is False, including "", "0" and "yes", since "yes"
                ' neither equals "y" nor starts with T.
                If dataval = "1" Or StrComp(dataval, "y", CompareMethod.Text) = 0 Or Left(dataval, 1) = "T" Or Left(dataval, 1) = "t" Then
                    c.Value = True
                Else
                    c.Value = False
                End If

            Case Else
                c.Value = dataval

        End Select

end_sub:
        Exit Sub

' Conversion failures never raise to the caller. They set ErrorDescription and leave the cell's
' previous value in place.
err_hand_not_numeric:
        c.ErrorDescription = "Value not numeric: " + clean_text(dataval)
        Exit Sub
err_handler:
        c.ErrorDescription = Err.Description + " Error setting data value.  Type=" + coltype + " Value=" + dataval
    End Sub
    Sub GridSetColWidth(ByRef xg As Xceed.Grid.GridControl, ByVal maxcolwidth As Integer, Optional ByVal CheckForLargeCols As Boolean = False, Optional ByVal extrawidth As Short = -1, Optional ByVal DoNotMakeColsNarrower As Boolean = False, Optional ByVal colwidths() As Integer = Nothing)


        Dim newcolwidth As Integer
        Dim newwidthcells As Integer
        Dim col As Column
        Dim i As Short
        Dim FixedWidth As Boolean
        Dim cr As ColumnManagerRow

        If xg Is Nothing Then Exit Sub

        ' -1 means take the padding from the display option.
        If extrawidth = -1 Then extrawidth = opt.DisplayAdjustColWidth.value

        'all this is in a try structure because during import this was sometimes causing an
        'error, seemingly related to cancelling the import while it is running.
        Try

            cr = Nothing
            If xg.Columns.Count < 1 Then Exit Sub
            cr = grid_get_column_manager_row(xg)

            For i = 0 To xg.Columns.Count - 1
                col = xg.Columns(i)
                FixedWidth = False
                If CheckForLargeCols Then
                    If TypeOf col.Tag Is aqtdbinterface.aqtcolinfo Then
                        Dim newprec As Integer = CType(col.Tag, aqtdbinterface.aqtcolinfo).colprec
                        If colwidths IsNot Nothing Then
                            ' Entry 0 of colwidths is never read. Entry i+1 overrides colprec for
                            ' column i, and only if the array is long enough.
                            If i + 1 < colwidths.Length Then newprec = colwidths(i + 1)
                        End If
                        ' Columns wider than 1000 skip measuring and get maxcolwidth directly.
                        ' This only applies when CheckForLargeCols is set.
                        If newprec > 1000 Then FixedWidth = True
                    End If
                End If
                If FixedWidth Then
                    newcolwidth = maxcolwidth
                Else
                    newcolwidth = col.GetFittedWidth + extrawidth
                End If
                ' The header cell wins when it is wider than the data. For example, data 80 +
                ' extra 10 = 90, header 120, max 100 gives a width of 100.
                If Not (cr Is Nothing) Then
                    newwidthcells = cr.Cells(i).GetFittedWidth + extrawidth
                    If newwidthcells > newcolwidth Then newcolwidth = newwidthcells
                End If
                ' A maxcolwidth of zero or less means no cap.
                If maxcolwidth > 0 Then
                    If newcolwidth > maxcolwidth Then newcolwidth = maxcolwidth
                End If
                If DoNotMakeColsNarrower Then
                    If newcolwidth > col.Width Then col.Width = newcolwidth
                Else
                    col.Width = newcolwidth
                End If
            Next i
        Catch
        End Try

    End Sub
    Sub GridSetColWidthH(ByRef xg As Xceed.Grid.GridControl, ByVal maxcolwidth As Integer)

        'set columns based on data in headers and footers only

        'obsolete?

        Dim newcolwidth As Integer
        Dim i As Short
        Dim cr As ColumnManagerRow

        cr = Nothing

        If xg.Columns.Count < 1 Then Exit Sub
        cr = grid_get_column_manager_row(xg)

        If cr Is Nothing Then Exit Sub

        For i = 0 To xg.Columns.Count - 1
            newcolwidth = cr.Cells(i).GetFittedWidth + 5

            ' Columns are only widened, with a fixed pad of 5. The cap is applied only when
            ' widening.
            If newcolwidth > xg.Columns(i).Width Then
                If maxcolwidth > 0 Then
                    If newcolwidth > maxcolwidth Then newcolwidth = maxcolwidth
                End If
                xg.Columns(i).Width = newcolwidth
            End If
        Next i

    End Sub
    Sub GridSetColWidthOne(ByRef col As Column, ByVal maxcolwidth As Integer)

        Dim newcolwidth As Integer
        Try
            newcolwidth = col.GetFittedWidth + opt.DisplayAdjustColWidth.value

            If maxcolwidth > 0 And newcolwidth > maxcolwidth Then
                newcolwidth = maxcolwidth
            End If
            col.Width = newcolwidth
        Catch
        End Try

    End Sub
    Sub GridSetCurrentCellColor(ByRef xg As Xceed.Grid.GridControl, ByRef xg_cell As Xceed.Grid.Cell)

        'formerly set to default colors
        If Not xg_cell Is Nothing Then
            xg_cell.ResetBackColor()
        End If

        'Set current cell to LightGray
        If Not xg.CurrentCell Is Nothing Then
            ' xg_cell is ByRef, so the caller keeps the last highlighted cell. Resetting it first
            ' keeps only one cell gray.
            xg_cell = xg.CurrentCell
            xg_cell.BackColor = Color.LightGray
        End If

    End Sub
    Sub xg_set_rowselector_width(ByVal xg As GridControl)
        If xg Is Nothing Then Exit Sub
        If xg.RowSelectorPane Is Nothing Then Exit Sub
        ' The width grows with the digit count of the row count. For example, 1500 rows gives 4 *
        ' 10 + 5 = 45.
        xg.RowSelectorPane.Width = xg.DataRows.Count.ToString.Length * 10 + 5
    End Sub
    Sub xg_moveupdown(ByVal xg As GridControl, ByVal moveup As Boolean)

        Dim ncol As Short
        Dim rowtemp As DataRow
        Dim r2 As DataRow

        Try
            ncol = xg.Columns.Count
            ' A current row that is not a DataRow fails the cast and ends up in the error message.
            rowtemp = CType(xg.CurrentRow, DataRow)
            If rowtemp Is Nothing Or ncol = 0 Then Exit Sub

            ' The neighbour is found in sorted, visible order, so a sorted grid moves the row on
            ' screen rather than by data index.
            r2 = GetPrevNextRow(xg, rowtemp, Not moveup)   'modded 8.0G

            If r2 Is Nothing Then Exit Sub

            ' Index 0 of tempval is unused. Values are copied out before the swap overwrites them.
            Dim tempval(ncol), tagtemp As Object
            Dim c As Short

            tagtemp = rowtemp.Tag
            For c = 1 To ncol
                tempval(c) = rowtemp.Cells(c - 1).Value
            Next c

            ' Values and Tags are swapped, not the row objects, so each DataRow stays at its own
            ' index.
            rowtemp.Tag = r2.Tag
            r2.Tag = tagtemp

            'exchange the data
            For c = 1 To ncol
                rowtemp.Cells(c - 1).Value = r2.Cells(c - 1).Value
                r2.Cells(c - 1).Value = tempval(c)
            Next c

            If r2.Visible Then
                xg.CurrentRow = r2
                r2.BringIntoView()
            End If

        Catch ex As Exception
            err_msg_simple("xg_moveupdown", ex.Message, "")
        End Try

    End Sub
    Public Function GetPrevNextRow(ByVal xg As GridControl, ByVal dr As DataRow, ByVal GetNext As Boolean) As DataRow

        'get the previous or next row
        'added 8.0G for sorting
        'added take into account visibility 8.0H

        Dim i As Integer
        Dim r2 As DataRow
        Dim founddr As Boolean

        Try
            If xg Is Nothing Or dr Is Nothing Then Return Nothing

            'If the grid is sorted, we cannot use the Index!! "Index" is the datarow index.
            'so it will give you the next datarow regardless if it is sorted or not.
            'so we cannot use index() with sorted grid

            i = dr.Index
            r2 = Nothing

            'inactive rows are skipped
            For Each rowitem As DataRow In xg.GetSortedDataRows(False)   'sorted datarow order instead of index based on original data order
                ' Hidden rows are skipped and never become the previous row.
                If rowitem.Visible Then

                    'found current datarow, the next visible datarow will be the one we want
                    If founddr Then Return rowitem

                    If Object.Equals(rowitem, dr) Then

                        If Not GetNext Then Return r2        'getnext false, return our previous

                        founddr = True                       'we found dr, look for the next one

                    End If

                    r2 = rowitem

                End If
            Next

        Catch ex As Exception
        End Try

        ' Nothing is returned when dr is the first visible row (previous), the last visible row
        ' (next), not visible, or when an error occurred.
        Return Nothing      'not found

    End Function
    Sub SetRowSelectorWidth(ByRef xg As GridControl)

        ' 25 plus 5 per digit, so 1500 rows gives 25 + 4 * 5 = 45.
        xg.RowSelectorPane.Width = (25 + xg.DataRows.Count.ToString.Length * 5)

    End Sub
    Sub grid_set_totals_row_style(ByVal xg As GridControl)

        'v3.0H - used to keep totals a different color

        If xg.FixedFooterRows.Count = 0 Then Exit Sub

        ' Only the first footer row is restyled.
        If TypeOf xg.FixedFooterRows(0) Is ValueRow Then
            Dim vr As ValueRow = CType(xg.FixedFooterRows(0), ValueRow)
            grid_set_totals_row_style(vr)
        End If
    End Sub
    Sub grid_show_totals(ByVal xg As GridControl, ByVal showtot As Boolean, Optional ByVal showmsg As Boolean = True)

        'Show grid data summable column totals.
        'creates or hides the total row
        'calculates sums and averages
        'shows totals

        'get TOTALS
        On Error GoTo err_handler
        Dim vr As ValueRow, r As Row, cellitem As Cell

        vr = Nothing
        ' If several ValueRows exist, the last one found is used.
        For Each r In xg.FixedFooterRows
            If TypeOf r Is ValueRow Then
                vr = CType(r, ValueRow)
            End If
        Next

        If showtot Then

            ' The totals row is created once and reused. Hiding it keeps it in FixedFooterRows.
            If vr Is Nothing Then

                vr = New ValueRow
                vr.AccessibleName = GridHeaderFooterRows.GridTotal.ToString
                vr.CanBeCurrent = False
                xg.FixedFooterRows.Add(vr)

            End If

            grid_set_totals_row_style(vr)
            vr.Visible = True
            CalcColumnTotals(xg, vr)
            For Each cellitem In vr.Cells
                ' Columns without a total show blank instead of a null marker.
                cellitem.NullText = ""
            Next
            If Not opt.grid_format.value And showmsg Then MessageBox.Show("Options > Display Options > ""Use Correct Data Types for Grid Columns"" - needs to be unchecked to display totals.")    'modded 3.0J
        Else
            If Not vr Is Nothing Then
                vr.Visible = False
            End If
        End If

        Exit Sub
err_handler:
        err_msg_simple("grid_show_totals", Err.Description)

    End Sub
    Sub grid_set_totals_row_style(ByVal vr As ValueRow)

        vr.BackColor = Color.LightCyan
        vr.ForeColor = Color.DarkBlue
        vr.Font = New Font(vr.Font.Name, vr.Font.Size, FontStyle.Bold)

    End Sub

    'return the last valid datarow
    Function lastrow(ByVal xg As GridControl) As DataRow

        lastrow = Nothing
        If xg Is Nothing Then Exit Function
        If xg.DataRows.Count = 0 Then Exit Function
        ' This is the last row in data order, not sorted order. It is Nothing when the grid is
        ' empty.
        lastrow = xg.DataRows(xg.DataRows.Count - 1)

    End Function
    'search for specified data in grid
    Function do_row_search(ByVal dr As DataRow, ByVal datasearch_style As Short, ByVal datasearch_string As String, ByVal datasearch2_string As String, ByRef numcellsfound As Integer) As Boolean

        Dim c As Cell
        Dim srchin As String, s As Integer
        Dim success As Boolean = False
        For Each c In dr.Cells

            ' Cell values are converted to text. A Nothing value gives InStr 0, so it never
            ' matches.
            srchin = CType(c.Value, String)
            s = InStr(1, srchin, datasearch_string, CompareMethod.Text)
            If s > 0 Then 'string found
                c.BackColor = Color.Yellow
                success = True
                ' numcellsfound is ByRef and never reset here, so it accumulates across rows.
                numcellsfound += 1
            End If
        Next

        'highlight second match
        If Not datasearch2_string = "" And success = True Then
            success = False
            For Each c In dr.Cells
                srchin = CType(c.Value, String)
                s = InStr(1, srchin, datasearch2_string, CompareMethod.Text)
                If s > 0 Then 'string found
                    c.BackColor = Color.LightCyan
                    success = True
                    numcellsfound += 1
                End If
            Next

        End If
        Return success

    End Function
    Sub InsertionrowAdd(ByRef xg As GridControl, ByVal lineTop As Boolean, Optional ByRef insertionRowRef As InsertionRow = Nothing, Optional ByRef spacerrowRef As SpacerRow = Nothing)
        'sub to add header and footer insertion rows, lineTop = true adds header insertion
        Dim Hinsert As Boolean, Finsert As Boolean, Hspacer As Boolean, Fspacer As Boolean 'Bool designating existence of either insertion or spacer rows
        Dim insertionRowtemp As InsertionRow = Nothing, insertionrowF As InsertionRow = Nothing
        Dim spacerrowTemp As SpacerRow = Nothing, spacerrowFtemp As SpacerRow = Nothing
        Dim row As Xceed.Grid.Row

        Try

            For Each row In xg.FixedHeaderRows
                If TypeOf row Is InsertionRow Then
                    insertionRowtemp = CType(row, InsertionRow)
                    Hinsert = True
                End If
                If TypeOf row Is Xceed.Grid.SpacerRow Then
                    spacerrowTemp = CType(row, Xceed.Grid.SpacerRow)
                    Hspacer = True
                End If
            Next
            For Each row In xg.FixedFooterRows
                If TypeOf row Is InsertionRow Then
                    insertionrowF = CType(row, InsertionRow)
                    Finsert = True
                End If
                If TypeOf row Is Xceed.Grid.SpacerRow Then
                    spacerrowFtemp = CType(row, Xceed.Grid.SpacerRow)
                    Fspacer = True
                End If
            Next

            ' Only the last insertion and spacer row found in each collection is removed before
            ' the new pair is added.
            If Hinsert = True Then
                If Not insertionRowtemp Is Nothing Then xg.FixedHeaderRows.Remove(insertionRowtemp)
            End If
            If Finsert = True Then xg.FixedFooterRows.Remove(insertionrowF)
            If Hspacer = True Then
                If Not spacerrowTemp Is Nothing Then xg.FixedHeaderRows.Remove(spacerrowTemp)
            End If
            If Fspacer = True Then
                If Not spacerrowFtemp Is Nothing Then xg.FixedFooterRows.Remove(spacerrowFtemp)
            End If

            ' The caller's rows are reused when passed, otherwise new ones are created and handed
            ' back through the ByRef arguments.
            If insertionRowRef Is Nothing Then insertionRowRef = New InsertionRow
            insertionRowRef.FitHeightToEditors = True
            If spacerrowRef Is Nothing Then spacerrowRef = New SpacerRow

            If lineTop Then
                xg.FixedHeaderRows.Insert(xg.FixedHeaderRows.Count, insertionRowRef)
                xg.FixedHeaderRows.Insert(xg.FixedHeaderRows.Count, spacerrowRef)     ' Makes the spacer row at the top
            Else
                ' Spacer at 0, then insertion at 1, so both sit above any existing footer rows
                ' such as the totals row.
                xg.FixedFooterRows.Insert(0, spacerrowRef)      ' Makes the spacer row at the bottom
                xg.FixedFooterRows.Insert(1, insertionRowRef)
            End If

        Catch ex As Exception
            err_msg_simple("modGrid > SpacerRowAdd: ", ex.Message, "")
        End Try
    End Sub
    Sub ColSumCells(ByVal xg As GridControl, ByVal gridsel As GridSelection)

        'C7.0 this sub replaced the sumcolumn sub.

        'shows a summary of every column with selected cells
        'calculates,count, sum, average and shows message

        Dim numnulls As Integer
        Dim numvalues As Integer

        Try
            'get the cells selected
            Dim gridsum As Double

            If xg.DataRows.Count < 1 Then Exit Sub

            gridsum = gridsel.SumCells(False, xg, numvalues, numnulls)

            'CONSTRUCT the data
            Dim firstcol As Long, lastcol As Long
            Dim c As Double
            Dim coldata As Double
            Dim colmsg As String
            Dim col As Column
            'number of values entered + number null
            firstcol = gridsel.GetStartCol()
            lastcol = gridsel.GetEndCol()         'get first and last column selected

            If numnulls = numvalues Then
                coldata = 0
            Else
                ' numnulls is subtracted from numvalues. For example, 5 values with 1 null and a
                ' sum of 20 give an average of 20 / 4 = 5. When they are equal, 0 is used so there
                ' is no division by zero.
                coldata = gridsum / (numvalues - numnulls)

            End If
            'get column titles and count
            If lastcol > firstcol Then
                colmsg = "Columns: " & vbCrLf
            Else
                colmsg = "Column: "
            End If
            For c = firstcol To lastcol
                col = xg.Columns.GetColumnAtDisplayableIndex(CInt(c))

                ' Hidden columns inside the selected range are left out of the title list.
                If col.Visible Then
                    colmsg += col.Title & Chr(9) + Chr(9) & vbCrLf
                End If
            Next

            'DISPLAY
            Dim mymsg As String
            mymsg = colmsg + vbCrLf & "Number of Values:" & Chr(9) & numvalues & vbCrLf & "Number of Nulls:" & Chr(9) & numnulls & vbCrLf & "Sum of Values:" & Chr(9) & gridsum & vbCrLf & "Average Value:" & Chr(9) & coldata
            MsgBox(mymsg)

            Exit Sub
        Catch ex As Exception
            err_msg_simple("DbaData > ConColsum_Click: ", ex.Message, "")
        End Try

    End Sub
    Sub Grid_Print(ByVal xg As Xceed.Grid.GridControl)

        'C7.0 added to prevent case of xg is empty and lines set to no print
        'C7.0A added unreg2 check
        Try
            If xg Is Nothing Then Exit Sub
            ' Unlicensed use stops before the print form is shown.
            If Not IsLicensed() Then
                MsgBox(unreg2)
                Exit Sub
            End If
            ' The grid must be assigned before ShowDialog so the print form works on it.
            dbaxgprint.xg = xg
            dbaxgprint.ShowDialog()
        Catch ex As Exception
            err_msg_simple("ModGrid > Grid_Print: ", ex.Message, "")
            Exit Sub
        End Try

    End Sub
    Sub Grid_Add_Numbers(ByRef xg As GridControl)

        'C7.0 function added for new numbered row display.
        Try
            Dim dr As New DataRow(New NumberedRowSelector)
            ' Only rows created from the template after this call get the numbered selector.
            xg.DataRowTemplate = dr
        Catch ex As Exception
            err_msg_simple("ModGrid > Grid_Add_Numbers: ", ex.Message, "")
        End Try

    End Sub
    Sub Grid_Cell_Paste(ByRef c As Cell, ByVal pasteTxt As String)
        'handles the event of pasting into a grid cell. Kept hitting a roadblock so ended up handling it manually
        Try
            Dim insertionPoint As Integer
            Dim tb As Xceed.Editors.WinTextBox
            ' If the editor is not a WinTextBox, tb is Nothing and the next line fails into the
            ' general error message.
            tb = TryCast(c.CellEditorControl, Xceed.Editors.WinTextBox)
            insertionPoint = tb.TextBoxArea.SelectionStart
            Dim Value As String
            'Split the text box's text value by two, depending on the insertion point
            Value = tb.TextBoxArea.Text
            Dim val1 As String
            ' The selected text is replaced by the pasted text and the caret goes after it. For
            ' example, "abcdef" with start 2, length 2, paste "XY" gives "abXYef" with the caret
            ' at 4.
            val1 = Value.Remove(insertionPoint, tb.TextBoxArea.SelectionLength)
            'Manually insert the text based in the insertion point
            tb.TextBoxArea.Text = val1.Insert(insertionPoint, pasteTxt)

            'set the selection to the end point calculated by adding the selection start pos + paste text length
            tb.TextBoxArea.Select(insertionPoint + pasteTxt.Length, 0)
        Catch ex As Exception
            ' The editor's rejection is recognised only by this message prefix.
            If ex.Message.StartsWith("The Text is invalid") Then
                MsgBox("Cannot paste value as not compatible with the Data Type of the column", MsgBoxStyle.Exclamation)
            Else
                err_msg_simple("ModGrid > Grid_Cell_Paste: ", ex, "")
            End If
        End Try
    End Sub
End Module
