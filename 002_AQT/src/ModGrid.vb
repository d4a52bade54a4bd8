' Configures and fills Xceed grid controls: one routine resets a grid to a plain read-only layout,
' another builds its columns from parallel comma-separated lists (titles, types, widths,
' visibility, read-only flags, replacement titles), and small helpers append rows of strings.
' Column widths and heading fonts both work through the column manager row fetched by
' grid_get_column_manager_row. Two routines reorder rows by rewriting an integer position column
' and re-sorting the grid on it. grid_setup_xg clears every row and column, so it has to run
' before columns are built or rows added.
Partial Module ModGrid

    Sub aaNOTES()

    End Sub

    Sub grid_add_row(ByVal xg As Xceed.Grid.GridControl, ByVal val1 As String)

        ' AddNew starts a new row and EndEdit commits it. The grid needs at least one column,
        ' because the value goes into cell 0.
        Dim dr As Xceed.Grid.DataRow = xg.DataRows.AddNew()
        dr.Cells(0).Value = val1
        dr.EndEdit()
        dr = Nothing

    End Sub
    Sub grid_add_row(ByVal xg As Xceed.Grid.GridControl, ByVal val1 As String, ByVal val2 As String)

        ' Same as the one-value overload but fills cells 0 and 1, so the grid needs at least two
        ' columns.
        Dim dr As Xceed.Grid.DataRow = xg.DataRows.AddNew()
        dr.Cells(0).Value = val1
        dr.Cells(1).Value = val2
        dr.EndEdit()
        dr = Nothing

    End Sub

    ' This is not the same as the Grid method GetColumnFromTitle
    Function grid_get_colno_from_name_xg(ByRef xg As Xceed.Grid.GridControl, ByRef colname As String,
        ByRef do_err As Boolean,
        Optional ByVal case_independent As Boolean = False) As Integer


        ' Returns the index of the first column whose Title matches, or -1 if none does. For
        ' example, titles "Name,Type" with colname "type" give -1, but give 1 when
        ' case_independent is True. The match is on Title, not on the column key.
        Dim i As Int16
        Dim ii As Int16 = -1
        Dim got_it As Boolean

        For i = 0 To xg.Columns.Count - 1

            If case_independent Then
                got_it = (xg.Columns(i).Title.ToLower = colname.ToLower)
            Else
                got_it = (xg.Columns(i).Title = colname)
            End If
            If got_it Then
                ii = i
                Exit For
            Else
                ' Reset on every miss so that ii stays -1 when the loop finishes without a match.
                ii = -1
            End If

        Next

        Return ii

    End Function

    ' Sets-up the parameters in the XG control handed in (xg)
    Sub grid_setup_xg(ByRef xg As Xceed.Grid.GridControl,
            Optional ByRef simple_style As Boolean = True, Optional ByRef use_alt_colours As Boolean = True,
            Optional ByVal grid_style As String = "simple")

        ' Any failing property assignment below is skipped silently, so the grid can end up partly
        ' configured without any error being raised.
        On Error Resume Next

        If xg Is Nothing Then
            Exit Sub
        End If

        ' presets for simple Style
        With xg
            ' SingleClickEdit is set again further down, so False is the value that holds when
            ' this block ends.
            .SingleClickEdit = True
            .SelectionMode = SelectionMode.None
            .ReadOnly = True
            ' Removes existing data and columns, so any columns built before this call are lost.
            .DataRows.Clear()
            .Columns.Clear()
            .RowSelectorPane.Visible = False
            .FixedColumnSplitter.Visible = False
            .HideSelection = False
            .GridLineColor = Color.FromArgb(236, 233, 216)
            .WordWrap = False
            .Trimming = StringTrimming.EllipsisCharacter

            .SingleClickEdit = False

        End With

        GridApplyStyle(xg, grid_style, "simple")

        ' Allow rearranging of columns ? I think not
        Dim cm_row As Xceed.Grid.ColumnManagerRow
        ' The column manager row may be absent, so each later use checks for Nothing before
        ' touching it.
        cm_row = grid_get_column_manager_row(xg)
        If cm_row IsNot Nothing Then
            cm_row.AllowColumnReorder = False
        End If

        If (opt.UseSystemColors.value = True) Then
            xg.BorderStyle = BorderStyle.FixedSingle
        End If

    End Sub

    ' Sets-up the columns
    ' Tits contains comma-seperated titles of columns
    Sub grid_setcols_xg(ByRef xg As Xceed.Grid.GridControl, ByRef tits As String, _
        Optional ByRef ColWidth As String = "", _
        Optional ByRef setkey As Boolean = False, _
        Optional ByVal ColType As String = "",
        Optional ByVal ColVis As String = "",
        Optional ByVal ColReadOnly As String = "",
        Optional ByVal cols_sort_on_click As Boolean = True,
        Optional ByVal ColTitle As String = "",
        Optional ByVal AddOne As Boolean = False,
        Optional ByVal ColOverRideFittedWidth As String = "")


        ' Each of the 26-slot arrays holds one split list. Entries beyond index 25 cannot be
        ' stored, so at most 26 columns are configured.
        Dim j As Int16
        Dim jj As Integer
        Dim c(25) As String
        Dim lt(25) As String
        Dim lv(25) As String
        Dim lr(25) As String
        Dim nt(25) As String
        Dim lo(25) As String
        Dim wid As Int32
        Dim colhdr As String
        Dim max_j As Int16


        If AddOne = False Then

            ' The return value of the split is used as the last column index for every loop in
            ' this branch.
            max_j = splitup_line_simple_net(tits, ",", 25, c, True, True, False, False, "", False, False)
            If ColType <> "" Then
                splitup_line_simple_net(ColType, ",", 25, lt, True, True, False, False, "", False, False)
            End If


            With xg

                ' First time 
                .Columns.Clear()
                For j = 0 To max_j

                    ' An empty title becomes "NULL" so that every column has a non-empty key.
                    If c(j).ToString = "" Or c(j).ToString Is Nothing Then
                        c(j) = "NULL"
                    End If
                    colhdr = c(j)
                    ' Column keys must be unique. A repeated title gets its index appended, so
                    ' titles "a,b,a" give the keys a, b and a2, while all three still display
                    ' their plain titles.
                    If .Columns(colhdr) IsNot Nothing Then
                        colhdr = colhdr + j.ToString
                    End If

                    If ColType <> "" Then
                        ' Type codes are s string, b boolean, i integer, p image, n decimal and d
                        ' date. Any other code falls back to string, and with no ColType list at
                        ' all the column is added without a data type.
                        Select Case lt(j).ToLower
                            Case "s"
                                .Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.String)))
                            Case "b"
                                .Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.Boolean)))
                            Case "i"
                                .Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.Int32)))
                            Case "p"
                                .Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.Drawing.Image)))
                            Case "n"
                                .Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.Decimal)))
                            Case "d"
                                .Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.DateTime)))
                            Case Else
                                .Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.String)))
                        End Select
                    Else
                        .Columns.Add(New Xceed.Grid.Column(colhdr))
                    End If

                    .Columns(j).Title = c(j)
                    ' With setkey set, the lower-cased title is stored in Tag so callers can look
                    ' the column up regardless of the header's case.
                    If setkey Then .Columns(j).Tag = LCase$(c(j))

                    ' Default is to allow sorting
                    .Columns(j).CanBeSorted = cols_sort_on_click

                Next

                ' The array c is reused here: from this point it holds widths, not titles.
                splitup_line_simple_net(ColWidth, ",", 25, c, True, True, False, False, "", False, False)
                splitup_line_simple_net(ColOverRideFittedWidth, ",", 25, lo, True, True, False, False, "", False, False)

                ' 25/04/2007  Set a reasonable column width
                ' We automatically compare column width to size of column 
                ' header and use the larger of the 2 plus a margin
                ' BUT if ColOverRideFittedWidth parameter is specified, we jsut use ColWidth   
                j = 0
                Dim cm_row As Xceed.Grid.ColumnManagerRow
                cm_row = grid_get_column_manager_row(xg)
                For j = 0 To max_j
                    ' Override "t" with a width given uses that width exactly. Otherwise the width
                    ' (default 20) is raised to the header's fitted width plus 10 if that is
                    ' wider. For example, width 50 with fitted width 70 gives 80, while width 100
                    ' with fitted width 70 stays 100.
                    If lo(j) = "t" And c(j) <> "" Then
                        xg.Columns(j).Width = Val(c(j))
                    Else
                        If c(j) = "" Then
                            wid = 20
                        Else
                            wid = Val(c(j))
                        End If

                        If cm_row IsNot Nothing Then
                            If cm_row.Cells(j).GetFittedWidth > wid Then
                                wid = cm_row.Cells(j).GetFittedWidth + 10
                            End If
                        End If
                        xg.Columns(j).Width = wid
                    End If

                Next

                j = 0
                If ColVis <> "" Then
                    splitup_line_simple_net(ColVis, ",", 25, lv, True, True, False, False, "", False, False)
                    For j = 0 To max_j
                        ' Only "f" hides a column. Any other value, empty included, makes it
                        ' visible.
                        If lv(j) = "f" Then
                            .Columns(j).Visible = False
                        Else
                            .Columns(j).Visible = True
                        End If
                    Next
                End If

                j = 0
                If ColReadOnly <> "" Then
                    splitup_line_simple_net(ColReadOnly, ",", 25, lr, True, True, False, False, "", False, False)
                    For j = 0 To max_j
                        ' Only "f" makes a column editable. Any other entry, empty included, marks
                        ' it read-only.
                        If lr(j) = "f" Then
                            .Columns(j).ReadOnly = False
                        Else
                            .Columns(j).ReadOnly = True
                        End If
                    Next
                End If

                j = 0
                If ColTitle <> "" Then
                    splitup_line_simple_net(ColTitle, ",", 25, nt, True, True, False, False, "", False, False)
                    For j = 0 To max_j
                        ' Replaces only the displayed Title. Keys and Tags set earlier still come
                        ' from the original titles.
                        xg.Columns(j).Title = nt(j)
                    Next
                End If

            End With

        Else

            ' Just re-add the one column onto the end
            splitup_line_simple_net(tits, ",", 25, c, True, False, False, False, "", False, False)
            If ColType <> "" Then
                splitup_line_simple_net(ColType, ",", 25, lt, True, False, False, False, "", False, False)
            End If

            ' In this branch only the first entry of each list is used, and the new column is the
            ' last one, at index jj.
            j = 0
            If c(j).ToString = "" Or c(j).ToString Is Nothing Then
                c(j) = "NULL"
            End If
            colhdr = c(j)
            If xg.Columns(colhdr) IsNot Nothing Then
                colhdr = colhdr + j.ToString
            End If

            If ColType <> "" Then
                Select Case lt(j).ToLower
                    Case "s"
                        xg.Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.String)))
                    Case "b"
                        xg.Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.Boolean)))
                    Case "i"
                        xg.Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.Int32)))
                    Case "p"
                        xg.Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.Drawing.Image)))
                    Case "n"
                        xg.Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.Decimal)))
                    Case "d"
                        xg.Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.DateTime)))
                    Case Else
                        xg.Columns.Add(New Xceed.Grid.Column(colhdr, GetType(System.String)))
                End Select
            Else
                xg.Columns.Add(New Xceed.Grid.Column(colhdr))
            End If

            ' jj is the index of the column just added, so every setting below targets it.
            jj = xg.Columns.Count - 1

            xg.Columns(jj).Title = c(j)
            If setkey Then xg.Columns(jj).Tag = LCase$(c(j))

            ' Default is to allow sorting
            xg.Columns(jj).CanBeSorted = cols_sort_on_click

            splitup_line_simple_net(ColWidth, ",", 25, c, True, True, False, False, "", False, False)
            splitup_line_simple_net(ColOverRideFittedWidth, ",", 25, lo, True, True, False, False, "", False, False)

            ' 25/04/2007  Set a reasonable column width
            ' We automatically compare column width to size of column 
            ' header and use the larger of the 2 plus a margin
            ' BUT if ColOverRideFittedWidth parameter is specified, we jsut use ColWidth    
            Dim cm_row As Xceed.Grid.ColumnManagerRow
            cm_row = grid_get_column_manager_row(xg)
            ' max_j is never assigned in this branch, so it keeps its default of 0 and each loop
            ' below runs once, for j = 0.
            For j = 0 To max_j
                If lo(j) = "t" And c(j) <> "" Then
                    xg.Columns(jj).Width = Val(c(j))
                Else
                    If c(j) = "" Then
                        wid = 20
                    Else
                        wid = Val(c(j))
                    End If

                    If cm_row IsNot Nothing Then
                        If cm_row.Cells(jj).GetFittedWidth > wid Then
                            wid = cm_row.Cells(jj).GetFittedWidth + 10
                        End If
                    End If
                    xg.Columns(jj).Width = wid
                End If

            Next

            j = 0
            If ColVis <> "" Then
                splitup_line_simple_net(ColVis, ",", 25, lv, True, True, False, False, "", False, False)
                For j = 0 To max_j
                    If lv(j) = "f" Then
                        xg.Columns(jj).Visible = False
                    Else
                        xg.Columns(jj).Visible = True
                    End If
                Next
            End If

            j = 0
            If ColReadOnly <> "" Then
                splitup_line_simple_net(ColReadOnly, ",", 25, lr, True, True, False, False, "", False, False)
                For j = 0 To max_j
                    If lr(j) = "f" Then
                        xg.Columns(jj).ReadOnly = False
                    Else
                        xg.Columns(jj).ReadOnly = True
                    End If
                Next
            End If

            j = 0
            If ColTitle <> "" Then
                splitup_line_simple_net(ColTitle, ",", 25, nt, True, True, False, False, "", False, False)
                For j = 0 To max_j
                    xg.Columns(jj).Title = nt(j)
                Next
            End If

        End If

    End Sub

    ' February 2010
    Sub xg_MoveRow(xg As Xceed.Grid.GridControl, MoveUp As Boolean, ColName As String, Optional ByRef otherRow As Xceed.Grid.DataRow = Nothing)
        ' From
        '  http://www.xceedsoft.com/forums/xgrid/moving-a-datarow-up-and-down/
        'which I have adjusted slightly so teh current row is not moved in the dispaly;
        'it reaches the end and stops 

        Dim curRow As Xceed.Grid.DataRow
        ' Swaps the ColName values of the current row and its neighbour in display order, then
        ' re-sorts on ColName so the two rows trade places. ColName must hold integers because the
        ' swap goes through CInt.
        Dim newRowIndex As Int32
        Dim tmp As Int32
        Dim sortedRows As Xceed.Grid.Collections.ReadOnlyDataRowList
        ' The insertion row cannot be moved, so the routine returns without doing anything.
        If TypeOf xg.CurrentRow Is Xceed.Grid.InsertionRow Then Exit Sub
        curRow = xg.CurrentRow

        ' Neighbours are taken from the sorted view, so "up" means the row shown above the current
        ' one, not the one above it in DataRows.
        sortedRows = xg.GetSortedDataRows(False)
        newRowIndex = sortedRows.IndexOf(curRow)
        If MoveUp Then
            If newRowIndex > 0 Then 'Do we have up row?
                otherRow = sortedRows(newRowIndex - 1)
            Else
                Exit Sub
            End If
        Else 'Move down
            ' At the last row there is nothing below to swap with, so the routine stops there
            ' rather than wrapping around.
            If newRowIndex < xg.DataRows.Count - 1 Then 'Do we have down row?
                otherRow = sortedRows(newRowIndex + 1)
            Else
                Exit Sub
            End If
        End If
        'Temporarly remove sort order
        xg.SortedColumns.Clear()
        'Swap old SectionNumbers
        tmp = CInt(otherRow.Cells(ColName).Value)
        ' For example, if the current row holds 3 and the row above holds 2, the current row ends
        ' up with 2 and the other with 3. The re-sort then shows the current row one place higher.
        otherRow.Cells(ColName).Value = curRow.Cells(ColName).Value
        curRow.Cells(ColName).Value = tmp
        'Return to old sort order and resort
        xg.SortedColumns.Add(ColName)
        'Make sure cuRow is the current row. Current row might have been switched 
        'to the up/down row if editing was enabled
        xg.CurrentRow = curRow
        ' Keeps the moved row visible and as the only selected row after the re-sort.
        curRow.BringIntoView()
        xg.SelectedRows.Clear()
        xg.SelectedRows.Add(curRow)
        xg.Focus()

    End Sub

    ' February 2010
    Sub xg_MoveRowTo(xg As Xceed.Grid.GridControl, ColName As String, NewRowIndex As Int16)
        ' From
        '  http://www.xceedsoft.com/forums/xgrid/moving-a-datarow-up-and-down/
        'Modified so it moves to place with index NewRowIndex

        Dim curRow As Xceed.Grid.DataRow
        ' Renumbers the position column so the current row takes value NewRowIndex and the rows in
        ' between shift by one.
        Dim tmp As Int32
        Dim curVal As Int32
        Dim r As Xceed.Grid.DataRow

        If TypeOf xg.CurrentRow Is Xceed.Grid.InsertionRow Then Exit Sub
        curRow = xg.CurrentRow

        ' When curVal equals NewRowIndex, the else branch below matches no rows, so only the
        ' current row's own value is written back.
        curVal = CInt(curRow.Cells(ColName).Value)
        If curVal < NewRowIndex Then
            ' Moving row later in sort order
            For Each r In xg.DataRows
                tmp = CInt(r.Cells(ColName).Value)
                ' Moving later: with positions 1 to 5, curVal 2 and NewRowIndex 4, the rows
                ' holding 3 and 4 drop to 2 and 3, and the current row becomes 4.
                If tmp > curVal And tmp <= NewRowIndex Then
                    r.Cells(ColName).Value = CInt(Val(r.Cells(ColName).Value) - 1)
                End If
            Next
        Else
            ' Moving row earlier in sort order
            For Each r In xg.DataRows
                tmp = CInt(r.Cells(ColName).Value)
                ' Moving earlier: with curVal 4 and NewRowIndex 2, the rows holding 2 and 3 rise
                ' to 3 and 4, and the current row becomes 2.
                If tmp >= NewRowIndex And tmp < curVal Then
                    r.Cells(ColName).Value = CInt(Val(r.Cells(ColName).Value) + 1)
                End If
            Next
        End If
        curRow.Cells(ColName).Value = CInt(NewRowIndex)


        'Return to old sort order and resort
        xg.SortedColumns.Clear()
        ' Clearing and re-adding the sort forces the grid to reorder using the renumbered values.
        xg.SortedColumns.Add(ColName)
        'Make sure cuRow is the current row. Current row might have been switched 
        'to the up/down row if editing was enabled
        xg.CurrentRow = curRow
        curRow.BringIntoView()
        xg.Focus()

    End Sub

    ' We try again - set last col to fill rest of xg
    Sub grid_resize_lastcol(ByVal xg As Xceed.Grid.GridControl)

        ' Errors are ignored, so a grid that is not ready leaves its widths unchanged.
        On Error Resume Next

        Dim al As Long
        Dim j As Int16
        Dim num_col As Int16

        num_col = xg.Columns.Count
        If num_col = 0 Then
            Exit Sub
        End If

        al = 0
        ' Sums the widths of every column except the last, adding 4 for each. For example, widths
        ' 100 and 80 followed by a last column give (100+4)+(80+4) = 188.
        For j = 1 To xg.Columns.Count - 1
            al = al + xg.Columns(j - 1).Width + 4
        Next

        ' 20 for v scrollbar
        al = xg.Width - al - xg.RowSelectorPane.Width - 20

        ' impression is we only get width if display size on screen contains the ctrl
        If al > 0 Then
            ' Nothing is changed when the other columns already use up the whole width.
            xg.Columns(num_col - 1).Width = CInt(al)
        End If


    End Sub

    Sub grid_clear_filter_xg(ByRef xg As Xceed.Grid.GridControl)

    End Sub

    Sub set_font_xg(ByRef xg As Xceed.Grid.GridControl, ByRef font As String, ByRef size As Int16,
        Optional ByRef default_heading As Boolean = False,
        Optional ByRef set_caption_font As Boolean = True,
        Optional ByVal font_script As Int32 = 0)

        ' Body and heading get the same face and size from GetFont. The only difference is that
        ' the heading call passes True as the fourth argument.
        xg.Font = GetFont(font, size.ToString, font_script, False, False)

        ' This is the one which sets the font for the headings (the first section of
        ' xg grid control
        Dim cm_row As Xceed.Grid.ColumnManagerRow
        cm_row = grid_get_column_manager_row(xg)
        If cm_row IsNot Nothing Then
            cm_row.Font = GetFont(font, size.ToString, font_script, True, False)
        End If

    End Sub

    ''' <summary>
    ''' The heading gets a bold copy of the given font. Any failure is swallowed, so the grid may
    ''' keep its previous fonts.
    ''' </summary>
    Sub set_font_xg(ByRef xg As Xceed.Grid.GridControl, ByRef font As Font)

        Try
            xg.Font = font

            ' This is the one which sets the font for the headings (the first section of
            ' xg grid control
            Dim cm_row As Xceed.Grid.ColumnManagerRow
            cm_row = grid_get_column_manager_row(xg)
            If cm_row IsNot Nothing Then
                cm_row.Font = New Font(font, FontStyle.Bold)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Function grid_get_cell_icon_xg(ByRef dbg As AQTDBGroup, ByRef objtype As String) As String


        On Error GoTo L0

        Dim fldr_icon As String
        fldr_icon = ""

        Dim retrstr As String
        retrstr = ""

        Dim msg As String
        msg = ""

        Dim desc As String
        desc = ""

        Dim description As String
        description = ""

        ' The result is the object description for the type, or "unknown" when there is none. It
        ' is not the icon name built here.
        fldr_icon = "icon" & objtype
        desc = get_objdesc_from_type(dbg, objtype)

        If desc = "" Then
            msg = "No icon for DB Explorer object " & desc & " type=" & objtype
            ' The message is traced only when dbug is on.
            If dbug Then mod_trace(msg, "", "", "", "", "", "", "", "")
            desc = "unknown"
        End If

        Return desc

' Reached only after a runtime error. Once the error is reported the function ends without a
' Return, so the caller gets Nothing.
L0:

        err_msg_simple("grid_get_style", Err.Description, "")

    End Function

    Sub grid_resize_rows_xg(ByRef xg As Xceed.Grid.GridControl, ByVal db As AQTDatabase)

        Try

            Dim r As Xceed.Grid.Row

            ' Rows created from the template after this call get the height stored for this
            ' database.
            r = xg.DataRowTemplate
            Dim rh As Int32

            rh = opt.db_rowheight.Item(db)

            ' Set to database default
            r.MinHeight = rh
            ' MinHeight and MaxHeight are set equal, which fixes the row height. An error, for
            ' example a database with no stored height, is swallowed and leaves the template
            ' unchanged.
            r.MaxHeight = rh

        Catch ex As Exception

        End Try

    End Sub


End Module
