' Builds a pivot table from one Xceed grid into another. Source rows are sorted by the group
' columns, and each row is assigned to a slot, which is either a distinct pivot value or a numeric
' or date bucket. Consecutive rows with equal group values are folded into one output row. Its
' slot cells accumulate counts or sums, or in tabulation mode hold the analysis value. Outside
' tabulation, a per-row Total column is filled and a styled footer row gets per-column sums of the
' visible rows. pivot_options must be filled before do_pivot_xg runs, and the module also holds
' batch delimiter keyword mapping and small UI helpers.
Imports System.IO
Imports System.Data.SqlClient
Imports Xceed.Editors
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Syncfusion.Edit.Windows
Imports Xceed.Grid
Imports System.Reflection
Imports System.Data
Imports Syncfusion.Windows.Forms.Tools

Partial Module Module2

    ''' <summary>
    ''' Rebuilds to_xg from scratch as a pivot of from_xg. It returns early, before touching
    ''' columns, when the pivot, analysis or any group column name is not found. Any runtime error
    ''' jumps to L3, which reports it and still makes to_xg visible again.
    ''' </summary>
    Public Sub do_pivot_xg(db As AQTDatabase, ByRef from_xg As Xceed.Grid.GridControl, ByRef to_xg As Xceed.Grid.GridControl, ByRef stat As ToolStripStatusLabel, ByRef preview As Boolean)
        Dim colno As Short
        Dim newcolno As Integer
        Dim maxnewcolno As Short
        Dim i, j, k As Integer
        Dim colvalue, newval, newval2 As Object
        Dim groupval As String
        Dim vals() As Object
        Dim buckno, newbuckno, pivot_col_num, analysis_col_num As Short
        Dim bucketval, bucketval2, bucketno2 As Double
        Dim num_buckets As Short
        Dim slots(), slots1(), maxslots As Short
        Dim fm As Control
        Dim redraw As Boolean
        Dim ocol() As Short
        Dim pcol(1) As String
        Dim isnumeric, isdate As Boolean
        Dim totxt As String
        Dim total_row As ValueRow
        Dim lastrow, newrow As Xceed.Grid.DataRow
        Dim tgrid, fgrid As Xceed.Grid.GridControl
        Dim total_col As aqtdbinterface.aqtcolinfo
        Dim maxrows, num_total As Integer
        Dim usedec, tabulation As Boolean
        Dim sinfo, dinfo As aqtsqlgridinfo
        Dim format_as_is As Boolean
        Dim f2 As String
        Dim bno As Short
        Dim bucketval_temp As String
        Dim row As Xceed.Grid.DataRow = Nothing
        Dim changed1 As Boolean
        Dim grpcol As Short
        On Error GoTo L3
        to_xg.DataRows.Clear()
        abort = False
        totxt = "total"
        ' The loop exits once its counter exceeds maxrows. So a preview of more than 1000 source
        ' rows scans 1001 rows, while a full run scans every row.
        maxrows = from_xg.DataRows.Count - 1
        If preview And maxrows > 1000 Then
            maxrows = 1000
        End If
        isnumeric = (pivot_options.pivot_col_type = "N")
        isdate = (pivot_options.pivot_col_type = "D" Or pivot_options.pivot_col_type = "S" Or pivot_options.pivot_col_type = "T")
        ' True when the current locale formats 1.2 as "1,2", a comma decimal separator. Val only
        ' parses a dot, so commas in numeric values and bucket bounds are replaced before
        ' comparing.
        format_as_is = (Format(1.2, "") = "1,2")
        tabulation = pivot_options.tabulation

        If dbug = True Then Call mod_trace("do_pivot", pivot_options.Export(), "", "", "", "", "", "", "")

        pivot_col_num = grid_get_colno_from_name_xg(from_xg, pivot_options.pivot_col, True, False)
        If pivot_col_num = -1 Then Exit Sub
        If pivot_options.analysis_col <> "" Then
            analysis_col_num = grid_get_colno_from_name_xg(from_xg, pivot_options.analysis_col, True, False)
            If analysis_col_num = -1 Then Exit Sub
        End If
        ' ocol is 1-based like pivot_options.group_cols, so index 0 is unused.
        ReDim ocol(pivot_options.group_cols_num)

        For i = 1 To pivot_options.group_cols_num
            ocol(i) = grid_get_colno_from_name_xg(from_xg, pivot_options.group_cols(i), True, False)
            If ocol(i) = -1 Then Exit Sub
        Next i
        'get rid of existing columns:
        from_xg.SortedColumns.Clear()
        ' Sorting by the group columns makes equal group values adjacent, which the change
        ' detection in the row loop relies on to emit one output row per group.
        For i = 1 To pivot_options.group_cols_num
            from_xg.SortedColumns.Add(from_xg.Columns(ocol(i)), True)
        Next i
        ' do_pivot_slots_xg fills maxslots and the slot labels in pcol. A True result ends the
        ' pivot with the grid shown and its rows already cleared.
        If do_pivot_slots_xg(db, from_xg, maxrows, pivot_col_num, maxslots, pcol, True) Then GoTo l2

        ' slots maps display position to original slot number. It starts as the identity and is
        ' reordered by do_sort only when column sorting is requested without buckets.
        ReDim slots(maxslots)
        ReDim slots1(maxslots)
        For i = 1 To maxslots
            slots(i) = i
        Next i
        If pivot_options.sort_cols And Not pivot_options.use_buckets Then
            do_sort(maxslots, pcol, slots, isnumeric, True)
        End If
        ' slots1 is the inverse map, from original slot to display position. If sorting gives
        ' slots = (3,1,2), then slots1(3)=1, slots1(1)=2 and slots1(2)=3.
        For i = 1 To maxslots
            slots1(slots(i)) = i
        Next i
        to_xg.Font = GetFont(opt.dbadata_fontname.value, opt.dbadata_fontsize.value, opt.dbadata_fontscript.value, False, False)
        to_xg.Columns.Clear()
        totxt = ""
        total_col = Nothing
        ' Group columns come first in the output, in option order, each keeping the source
        ' column's type, length, scale and precision.
        For i = 0 To pivot_options.group_cols_num - 1
            groupval = pivot_options.group_cols(i + 1)
            totxt = grid_get_coltype(from_xg.Columns(groupval))
            grid_setcols_xg(to_xg, groupval, "", False, totxt, "", "t", True, "", True, "")
            Dim acinfo1 As aqtdbinterface.aqtcolinfo = CType(from_xg.Columns(groupval).Tag, aqtdbinterface.aqtcolinfo)
            Dim acinfo2 As New aqtdbinterface.aqtcolinfo()
            acinfo2.colname = acinfo1.colname
            acinfo2.coltype = acinfo1.coltype
            acinfo2.collen = acinfo1.collen
            acinfo2.colscale = acinfo1.colscale
            acinfo2.colprec = acinfo1.colprec
            groupval = Trim(groupval)
            to_xg.Columns(groupval).Tag = acinfo2
        Next i


        ' One output column per slot, in display order, named after its label. A missing label
        ' becomes "Col" plus its position, commas become dots, and an empty label becomes "NULL".
        For i = 1 To maxslots
            groupval = pcol(slots(i))
            If groupval Is Nothing Then groupval = "Col" & i
            ' In tabulation mode slot columns take the analysis column's type. Otherwise they hold
            ' sums or counts, and are decimal when the analysis column is Decimal and integer
            ' otherwise.
            If tabulation Then
                totxt = grid_get_coltype(from_xg.Columns(analysis_col_num))
                total_col = from_xg.Columns(analysis_col_num).Tag
            Else
                total_col = New aqtdbinterface.aqtcolinfo
                If from_xg.Columns(analysis_col_num).DataType.ToString = "System.Decimal" Then
                    totxt = "n"
                    total_col.coltype = 3
                    total_col.colprec = 10
                Else
                    totxt = "i"
                    total_col.coltype = 4
                    total_col.colprec = 8
                End If
            End If

            If groupval.Contains(",") Then groupval = Replace(groupval, ",", ".")
            groupval = Trim(groupval)

            If groupval = "" Then groupval = "NULL"

            grid_setcols_xg(to_xg, groupval, "", False, totxt, "", "t", True, "", True, "")
            If groupval <> "" Then
                to_xg.Columns(groupval).Tag = analysis_col_num
                Dim acinfo As New aqtdbinterface.aqtcolinfo
                acinfo.colname = groupval
                acinfo.coltype = total_col.coltype
                acinfo.colprec = total_col.colprec
                acinfo.colscale = total_col.colscale
                to_xg.Columns(groupval).Tag = acinfo
            End If
        Next i
        ' maxnewcolno - 1 is the zero-based index of the Total column: with 2 group columns and 3
        ' slots it is 5, the sixth and last column.
        maxnewcolno = pivot_options.group_cols_num + maxslots + 1

        ' The Total column reuses totxt and total_col as left by the last slot column, so it
        ' shares the slot columns' type.
        If Not tabulation Then
            groupval = "Total"
            grid_setcols_xg(to_xg, groupval, "", False, totxt, "", "", True, "", True, "")
            to_xg.Columns(groupval).Tag = analysis_col_num
            Dim ainfo As New aqtdbinterface.aqtcolinfo
            ainfo.colname = groupval
            ainfo.coltype = total_col.coltype
            ainfo.colprec = total_col.colprec
            ainfo.colscale = total_col.colscale
            to_xg.Columns(groupval).Tag = ainfo
        End If
        If to_xg.FixedHeaderRows.Count > 1 Then
            to_xg.FixedHeaderRows(1).WordWrap = True
        End If
        ' xgoldtypes is read with a one-based index (column index + 1) in the row loop.
        Dim xgoldtypes(to_xg.Columns.Count) As String
        grid_coltype_info(to_xg, xgoldtypes)

        ReDim vals(maxslots)
        Dim total_val, total_val1 As Double
        total_val = 0
        total_val1 = 0
        Dim total_col_num As Integer
        total_col_num = 0
        ' Bucket bounds are normalized once here, so Val compares them in the same dot-decimal
        ' form as the row values.
        If format_as_is And isnumeric Then
            For newbuckno = 1 To pivot_options.num_buckets
                pivot_options.bucket_vals(newbuckno) = Replace(pivot_options.bucket_vals(newbuckno), ",", ".")
            Next newbuckno
        End If
        j = 0
        to_xg.Visible = False
        lastrow = Nothing
        ' Rows are visited in the grid's sorted order. j counts every visited row for the status
        ' and abort messages.
        For Each row In from_xg.GetSortedDataRows(False)
            j += 1
            If abort = True Then
                stat.Text = "Pivot display aborted after " & j & " rows"
                GoTo l2
            End If
            If row.Visible = False Then GoTo l1

            newbuckno = 0
            ' A numeric or date value goes to the first bucket whose upper bound is greater than
            ' or equal to it. For example, bounds 10 and 20 put 15 in bucket 2 and 10 in bucket 1.
            If (isnumeric Or isdate) And pivot_options.use_buckets Then
                groupval = row.Cells(pivot_col_num).Value
                'AQT-10653 do nulls separate from buckets
                If pivot_options.buckets_inc_null Then
                    ' Null values take the last slot, maxslots, without being compared to any
                    ' bound.
                    If isnullstring(groupval) Then
                        newbuckno = maxslots
                        GoTo l0
                    End If
                End If
                For buckno = 1 To pivot_options.num_buckets

                    If isnumeric Then

                        If format_as_is Then
                            groupval = Replace(groupval, ",", ".")
                        End If
                        If Val(groupval) <= Val(pivot_options.bucket_vals(buckno)) Then
                            newbuckno = buckno
                            GoTo l0
                        End If
                    Else
                        If CDate(groupval) <= CDate(pivot_options.bucket_vals(buckno)) Then
                            newbuckno = buckno
                            GoTo l0
                        End If
                    End If

                Next buckno
                ' Values above every bound go to the extra bucket num_buckets + 1 when
                ' buckets_inc_last is set. Otherwise bucket 0 means the row is skipped.
                If pivot_options.buckets_inc_last Then
                    newbuckno = pivot_options.num_buckets + 1
                Else
                    newbuckno = 0
                End If

            Else
                ' Without buckets, the row's Tag holds its original slot number. A value of 0
                ' stops the pivot with a message; otherwise slots1 converts the number to the
                ' display position.
                newbuckno = row.Tag
                If newbuckno = 0 Then
                    MsgBox("Entry not found for tag=" & row.Tag & " row=" & j & " index=" & row.Index)
                    GoTo l2
                End If
                newbuckno = slots1(newbuckno)
            End If

l0:
            ' Skipped rows still advance the maxrows counter at l1 but never become lastrow.
            If newbuckno = 0 Then GoTo l1

            changed1 = False
            ' A new output row starts when any group column differs from the previous row used.
            ' Hidden and skipped rows do not count as the previous row, since lastrow is set only
            ' for rows that were used.
            If lastrow IsNot Nothing Then
                For grpcol = 1 To pivot_options.group_cols_num
                    If row.Cells(ocol(grpcol)).Value <> lastrow.Cells(ocol(grpcol)).Value Then
                        changed1 = True
                    End If
                Next grpcol
            End If

            ' The first used row always starts a new output row.
            If newrow Is Nothing Then
                changed1 = True
            End If
            If changed1 Then
                ' Before a new output row starts, the finished row's running total is written to
                ' its Total column and reset. The last group's total is written after the loop.
                If Not tabulation Then
                    If Not newrow Is Nothing Then
                        Dim c As Xceed.Grid.Cell
                        c = newrow.Cells(maxnewcolno - 1)
                        Call grid_set_cell_value(c, total_val.ToString, totxt)
                        total_val = 0.0
                    End If
                End If
                ' EndEdit commits the new row at once, so its cells can be set directly
                ' afterwards.
                newrow = to_xg.DataRows.AddNew()
                newrow.EndEdit()

                For grpcol = 1 To pivot_options.group_cols_num
                    If row.Cells(ocol(grpcol)).Value Is Nothing Then
                        newrow.Cells(grpcol - 1).Value = Nothing
                    Else
                        colvalue = row.Cells(ocol(grpcol)).Value.ToString
                        Call grid_set_cell_value(newrow.Cells(grpcol - 1), colvalue, xgoldtypes(grpcol))
                    End If
                Next

            End If

            ' Slot cells start right after the group columns (zero-based). For example, with 2
            ' group columns, display slot 1 lands in column 2.
            newcolno = newbuckno + pivot_options.group_cols_num - 1
            ' When no analysis column is named, each row counts as 1.
            If pivot_options.analysis_col = "" And Not tabulation Then
                colvalue = 1
            Else
                colvalue = row.Cells(analysis_col_num).Value
            End If

            Dim c1 As Xceed.Grid.Cell
            c1 = newrow.Cells(newcolno)
            ' Outside tabulation, the value goes through Val, so non-numeric text adds 0. It is
            ' added to the row total, the per-slot total in vals and the cell's existing value, so
            ' repeated rows for one group and slot accumulate. In tabulation the cell just takes
            ' the latest value.
            If Not tabulation Then
                colvalue = Val(colvalue)
                total_val += colvalue

                vals(newbuckno) += colvalue
                If c1.Value IsNot Nothing Then
                    colvalue += c1.Value
                End If
            End If
            If colvalue Is Nothing Then
                Call grid_set_cell_value(c1, Nothing, xgoldtypes(newcolno + 1))
            Else
                Call grid_set_cell_value(c1, colvalue.ToString, xgoldtypes(newcolno + 1))
            End If
            ' Every 100 rows the status, column widths and message pump are refreshed. DoEvents is
            ' what lets the UI set abort during a long pivot, and redraw records that widths were
            ' already set.
            If j Mod 100 = 0 Then
                stat.Text = "Calculating Pivot information. Rows processed so far: " & j & "."
                GridSetColWidth(to_xg, opt.maxwidth.value, False, -1, False, Nothing)
                redraw = True
                System.Windows.Forms.Application.DoEvents()  'to let the user see the total counter changing..... 
            End If
            lastrow = row
l1:
            ' Counts every visited row against maxrows, including hidden and skipped ones.
            total_col_num += 1
            If total_col_num > maxrows Then
                Exit For
            End If

        Next
        ' Writes the final group's total, which the loop never flushes. Integer totals go through
        ' CInt; others are rounded to 8 decimal places.
        If Not tabulation AndAlso newrow IsNot Nothing Then
            If totxt = "i" Then
                newrow.Cells(maxnewcolno - 1).Value = CInt(total_val)
            Else
                newrow.Cells(maxnewcolno - 1).Value = Decimal.Parse(Math.Round(total_val, 8))
            End If
        End If

        ' Footer sums and Total column styling apply only outside tabulation. In tabulation any
        ' existing footer row is hidden instead.
        If Not tabulation Then
            Call show_totals(to_xg)
            Call do_pivot_total_column(to_xg)
        Else
            If to_xg.FixedFooterRows.Count > 0 Then
                to_xg.FixedFooterRows(0).Visible = False
            End If
        End If

        If redraw = False Then GridSetColWidth(to_xg, opt.maxwidth.value, False, -1, False, Nothing)

        Call grid_set_rowheights_xg(to_xg, opt.showrowvar(db), opt.minheight(db), opt.maxheight(db))

        ' The destination's Tag gets a fresh grid info that carries only the source's database
        ' name and an empty query info.
        dinfo = New aqtsqlgridinfo
        sinfo = from_xg.Tag
        dinfo.grid_dbname = sinfo.grid_dbname
        dinfo.grid_queryinfo = New AQT.query_info
        to_xg.Tag = dinfo
        stat.Text = "Pivot display completed"
' Normal completion, abort, early slot exit and errors all pass through here, so the grid hidden
' during the build is shown again.
l2:
        to_xg.Visible = True
        Exit Sub
L3:
        Call err_msg_simple("pivot", Err.Description, "")
        stat.Text = errmsg
        GoTo l2
        Resume Next

    End Sub
    ''' <summary>
    ''' Styles the last column, which after a non-tabulation pivot is the Total column.
    ''' </summary>
    Friend Sub do_pivot_total_column(xg As Xceed.Grid.GridControl)
        Dim c As Xceed.Grid.Column = xg.Columns(xg.Columns.Count - 1)
        c.BackColor = Color.LightCyan
        c.ForeColor = Color.DarkBlue
        c.Font = New Font(c.Font, FontStyle.Bold)
        c = Nothing

    End Sub
    ''' <summary>
    ''' Ensures a footer ValueRow exists, creating one with blank null text if there is none. It
    ''' then styles and shows the row and fills it with column sums.
    ''' </summary>
    Private Sub show_totals(ByRef xg As Xceed.Grid.GridControl)

        Dim fr As Row
        Dim c As Cell
        Dim total_row As ValueRow
        On Error GoTo L0
        If xg.FixedFooterRows.Count = 0 Then
            total_row = New ValueRow
            xg.FixedFooterRows.Add(total_row)
            total_row.BackColor = Color.LightCyan
            total_row.ForeColor = Color.DarkBlue
            total_row.Font = New Font(total_row.Font.Name, total_row.Font.Size, FontStyle.Bold)
            For Each c In total_row.Cells
                c.NullText = ""
            Next
        Else
            total_row = xg.FixedFooterRows(0)
            total_row.BackColor = Color.LightCyan
            total_row.ForeColor = Color.DarkBlue
            total_row.Font = New Font(total_row.Font.Name, total_row.Font.Size, FontStyle.Bold)
        End If
        total_row.Visible = True
        CalcColumnTotals(xg)

        Exit Sub
L0:
        Call err_msg_simple("show_totals", Err.Description, "")

    End Sub
    ''' <summary>
    ''' Uses the last ValueRow among the footer rows. It does nothing when there is none or that row
    ''' is hidden.
    ''' </summary>
    Public Sub CalcColumnTotals(ByRef xg As Xceed.Grid.GridControl)
        Dim xf As ValueRow = Nothing
        For Each row As Row In xg.FixedFooterRows
            If TypeOf row Is ValueRow Then
                xf = CType(row, ValueRow)
            End If
        Next

        If xf Is Nothing Then
            Exit Sub
        End If
        If xf.Visible = False Then
            Exit Sub
        End If
        Call CalcColumnTotals(xg, xf)

    End Sub
    ''' <summary>
    ''' Only integer, decimal and double columns get sums; other footer cells keep their value. A
    ''' string first column with an empty footer cell is labeled "Totals", and any exception from
    ''' that labeling is ignored.
    ''' </summary>
    Public Sub CalcColumnTotals(ByRef xg As Xceed.Grid.GridControl, ByRef vr As ValueRow)
        Dim xc As Xceed.Grid.Column
        Dim colno As Short
        Dim xr As ValueCell
        Dim xmin, xmax As Decimal
        Dim rc As Short


        If vr Is Nothing Then
            Exit Sub
        End If
        If vr.Visible = False Then
            Exit Sub
        End If
        For Each xc In xg.Columns
            If xc.DataType.ToString = "System.Integer" Or xc.DataType.ToString = "System.Int32" Or xc.DataType.ToString = "System.Decimal" Or xc.DataType.ToString = "System.Double" Then
                colno = xc.Index
                xr = CType(vr.Cells(colno), ValueCell)
                xr.Value = ColumnSum(colno, xg)
            End If
        Next

        Try

            xc = xg.Columns(0)
            If grid_get_coltype(xc) = "s" Then
                If vr.Cells(0).Value Is Nothing Then
                    vr.Cells(0).Value = "Totals"
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Sums only visible rows, so rows filtered out of view are excluded. Null and non-numeric
    ''' cells are skipped, numeric ones are added via Val, and an empty grid gives 0.
    ''' </summary>
    Private Function ColumnSum(colno As Short, ByRef xg As Xceed.Grid.GridControl) As Double
        Dim xr As Xceed.Grid.DataRow

        Dim xv As Object
        Dim csum As Double
        csum = 0
        For Each xr In xg.DataRows                    'changed for issue 10665
            If xr.Visible Then

                xv = xr.Cells(colno).Value
                If xv IsNot Nothing Then
                    If IsNumeric(xv) Then
                        csum = csum + Val(xv)
                    End If
                End If
            End If
        Next

        ColumnSum = csum

    End Function

    ''' <summary>
    ''' Matching is case-insensitive, and "none" gives an empty string. Any other value, including a
    ''' literal delimiter character, is returned unchanged.
    ''' </summary>
    Public Function batch_delim_decode(ByRef v As String) As String

        Select Case LCase(v)
            Case "squote"
                Return "'"
            Case "dquote"
                Return Chr(34)
            Case "comma"
                Return ","
            Case "semi"
                Return ";"
            Case "none"
                Return ""
            Case "lbrak"
                Return "("
            Case "rbrak"
                Return ")"
            Case "colon"
                Return ":"
            Case "dot"
                Return "."
            Case "lf"
                Return vbLf
            Case "crlf"
                Return vbCrLf
            Case "tab"
                Return vbTab
            Case "go"
                Return "go"
            Case Else
                Return v
        End Select

    End Function
    ''' <summary>
    ''' Covers only the two quotes, comma, semicolon and "go", so a delimiter like ":" stays ":"
    ''' here. Decode also passes it through unchanged, so it round-trips. Matching is
    ''' case-insensitive, and "GO" comes back as lowercase "go".
    ''' </summary>
    Public Function batch_delim_encode(ByRef v As String) As String

        Select Case LCase(v)
            Case "'"
                Return "squote"
            Case Chr(34)
                Return "dquote"
            Case ","
                Return "comma"
            Case ";"
                Return "semi"
            Case "go"
                Return "go"
            Case Else
                Return v
        End Select

    End Function

    Public Sub unused_check_ocx(ByRef dlg As Object, Optional ByRef domsg As Boolean = False)

    End Sub
    Public Sub query_save_warning()
        MsgBox("Warning: your query has changed since you opened it." & vbCrLf &
            "You may wish to save it under a different name, or use File>ReOpen Query to get the most recent version of the query", vbInformation)
    End Sub

    ''' <summary>
    ''' Selecting all text makes the next keystroke replace the whole content.
    ''' </summary>
    Public Sub select_textbox(ByRef t As TextBox)

        t.SelectAll()

    End Sub

    Public Sub unused_toolbar_buttons_size(ByRef tb As ToolStrip, ByRef bigbuttons As Boolean)

    End Sub
End Module
