' Handles grid events on the data form and builds per-group footer calculations. Row, sort and
' column events share the applyingLayout, sorting and dbadata_refresh flags, and each handler
' returns early while one of them is set. Showing or hiding columns rebuilds qinfo.sql from the
' current column layout. Row insertion runs in this order: EditBegun restores earlier input, each
' cell's LeavingEdit records its value in the values dictionary, and EndingEdit generates and
' applies the insert, or cancels the edit so EditCanceled keeps the typed values. ApplyGroupCalc
' and its two recursive helpers replace every group's footer rows with either visible summary rows
' or text rows filled from hidden summary rows, and then restyle the grid.
Imports System.Text.RegularExpressions
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Implementation
Imports Syncfusion.Windows.Forms.Tools
Imports Xceed.Grid
Partial Friend Class dbadata
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reloads the related table for the new current row, but only when the related view is shown
    ''' and the combo holds a QTabJoin. Row moves caused by layout work, scrolling, refreshing or
    ''' sorting are ignored.
    ''' </summary>
    Private Sub xgData_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgData.CurrentRowChanged
        On Error GoTo ex
        If applyingLayout Then Exit Sub
        If scrolling Then Exit Sub
        If dbadata_refresh = True Or sorting Then Exit Sub
        If show_related Then
            If cmbrel.SelectedItem Is Nothing Then Exit Sub
            If TypeOf cmbrel.SelectedItem Is QTabJoin Then
                Dim jn As QTabJoin = cmbrel.SelectedItem
                show_related_table(jn)
            End If
        End If
        Exit Sub
ex:
        err_msg_simple("xg_currentrowchanged", Err.Description, "")
    End Sub
    ''' <summary>
    ''' A new sort order moves rows, so any selection is dropped. The sorting flag makes
    ''' CurrentRowChanged ignore the row moves the sort causes until xgData_Sorted clears it.
    ''' </summary>
    Private Sub xgData_SortedColumnsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgData.SortedColumnsChanged
        If applyingLayout Then Exit Sub
        If Not gridsel Is Nothing Then
            gridsel.ResetSelection()
        End If
        sorting = True
        grid_style_changed = True
    End Sub
    Private Sub xgData_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgData.Sorted
        ' The sort is over, so a move to another row reloads the related table again.
        sorting = False
    End Sub
    ''' <summary>
    ''' Drops the grid selection. It has no Handles clause, so it runs only where it is attached or
    ''' called elsewhere.
    ''' </summary>
    Private Sub ResetSelection(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not gridsel Is Nothing Then
            gridsel.ResetSelection()
        End If
    End Sub

    ''' <summary>
    ''' Runs when columns are reordered or shown or hidden. The selection is reset even during
    ''' layout work, because that check comes after the reset.
    ''' </summary>
    Private Sub ColVisibleIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Not gridsel Is Nothing Then
                gridsel.ResetSelection()
            End If
            If applyingLayout Then Exit Sub
            ' A pivot display or an external file has no generated SQL to rebuild.
            If pivot_display Or is_external_file Then Exit Sub

            sql_changed_columns = True
            ' splitup_sql runs only while sql_done_split is false, so the query is split into
            ' parts before sql_gen_simple rebuilds it from the visible columns.
            If Not sql_done_split Then splitup_sql()
            qinfo.sql = sql_gen_simple()
            set_buttons()
        Catch ex As Exception
            err_msg_simple("ColVisibleIndexChanged", ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Parameterless entry point so column show and hide code can trigger the SQL rebuild.
    ''' </summary>
    Private Sub ColVisibleChanged()
        ColVisibleIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The Freeze item's check mark mirrors whether the current column is fixed.
    ''' </summary>
    Private Sub cone_Opening(sender As Object, e As ComponentModel.CancelEventArgs) Handles cone.Opening
        menecopy.Visible = False
        _mened_2.Visible = True
        If Not xgData.CurrentColumn Is Nothing Then
            menefr.Checked = xgData.CurrentColumn.Fixed
        End If
    End Sub
    ''' <summary>
    ''' The copy-file item appears only when the current cell holds a string that isaqtfile accepts.
    ''' The value is written back unchanged. The menu is not prepared when the click came from a
    ''' column header.
    ''' </summary>
    Private Sub conrowopt_Opening(sender As Object, e As ComponentModel.CancelEventArgs) Handles conrowopt.Opening
        If colClick Then Exit Sub
        Dim is_aqtfile As Boolean = False
        If Not xgData.CurrentCell Is Nothing Then
            If TypeOf xgData.CurrentCell.Value Is String Then
                With xgData.CurrentCell
                    Dim s As String = CType(.Value, String)
                    is_aqtfile = isaqtfile(s)
                    .Value = s
                End With
            End If
        End If
        mencopyfile.Visible = is_aqtfile
        If Not xgData.CurrentColumn Is Nothing Then
            _menfr_0.Checked = xgData.CurrentColumn.Fixed
        End If
    End Sub
    Private Sub conselmult_Opening(sender As Object, e As ComponentModel.CancelEventArgs) Handles conselmult.Opening
        If colClick Then Exit Sub
        ' Deleting several rows is offered only in update mode.
        mendelm.Visible = upd_mode
        mencellsum.Visible = True
    End Sub


    ''' <summary>
    ''' Shows every column and empties hidden_cols, so ColumnShowLast has nothing left to undo.
    ''' ColVisibleChanged then rebuilds the SQL for the new column set.
    ''' </summary>
    Private Sub ColumnShowAll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConColHUndoAll.Click, _
                            menunhideall.Click, menundoha2.Click
        On Error GoTo ex
        Dim col As Xceed.Grid.Column

        For Each col In xgData.Columns
            col.Visible = True
        Next col
        hidden_cols.Clear()
        ToolStripStatusLabel1.Text = "All hidden columns have been re-displayed"
        ColVisibleChanged()
        Exit Sub
ex:
        err_msg_simple("hide_undo", Err.Description, "")
    End Sub
    Private Sub ColumnShowLast(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConColHUndoLast.Click, menunhideL.Click, menundoh2.Click
        On Error GoTo ex
        If hidden_cols.Count < 1 Then Exit Sub
        Dim col As Xceed.Grid.Column
        ' Count is used as the index of the newest entry, so the column restored is the one most
        ' recently added to hidden_cols.
        col = xgData.Columns.Item(hidden_cols.Item(hidden_cols.Count))

        If col Is Nothing Then Exit Sub
        col.Visible = True
        ToolStripStatusLabel1.Text = "Column " & col.Title & " has been re-displayed"
        ' Removes that same last entry, so repeated calls walk back through hidden columns in
        ' reverse order.
        hidden_cols.Remove(hidden_cols.Count)
        ColVisibleChanged()
        Exit Sub
ex:
        err_msg_simple("hide_undo", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Hides the current column and then rebuilds the SQL so the query matches the visible columns.
    ''' </summary>
    Private Sub ColumnHide(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConColH.Click, menhidecol.Click
        HideColumn(xgData.CurrentColumn, True)
        ColVisibleChanged()
    End Sub

    ''' <summary>
    ''' Unless a row was just inserted, values kept in IdleValue by an earlier cancel are put back
    ''' into the cells. Columns for which getautoval_xg returns True show "(auto)" while empty.
    ''' </summary>
    Private Sub InsertionRow1_EditBegun(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertionRow1.EditBegun
        Dim uRow As InsertionRow = TryCast(sender, InsertionRow)
        If rowinsert = False Then
            For Each cell As InsertionCell In uRow.Cells
                If Not cell.IdleValue Is Nothing Then cell.Value = cell.IdleValue
                If getautoval_xg(CShort(cell.ParentColumn.Index)) Then
                    cell.NullText = "(auto)"
                End If
            Next cell
        End If
        ToolStripStatusLabel1.Text = "Hit Enter to insert the row or F12 to cancel"
        meneby.Enabled = True
    End Sub
    ''' <summary>
    ''' Keeps what the user typed when an insert is cancelled, so the next EditBegun can restore it.
    ''' </summary>
    Private Sub InsertionRow1_EditCanceled(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertionRow1.EditCanceled
        Try
            Dim row As InsertionRow = TryCast(sender, InsertionRow)
            Dim val As Object = Nothing
            ' rowinsert is True right after a successful insert. In that case nothing is kept: the
            ' flag resets and the recorded values are discarded.
            If rowinsert Then
                rowinsert = False
                values.Clear()
                Exit Sub
            End If
            If values.Count = 0 Then Exit Sub
            If Not row Is Nothing Then
                ' Copies each recorded value into the IdleValue of the matching cell, found by
                ' field name.
                For Each key As String In values.Keys
                    If values.TryGetValue(key, val) Then
                        CType(row.Cells.Item(key), InsertionCell).IdleValue = val
                    End If
                Next
            End If
            Me.InsertionRow1 = row
            InsertionRow1.EndEdit()
            values.Clear()
            ToolStripStatusLabel1.Text = "Row insertion cancelled"

        Catch ex As Exception
            err_msg_simple("dbadata > InsertionRow1_EditCanceled: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Commits the insertion row as an INSERT when editing ends. It is skipped while the form is
    ''' closing.
    ''' </summary>
    Private Sub InsertionRow1_EndingEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles InsertionRow1.EndingEdit
        On Error GoTo ex
        If CloseForm = True Then Exit Sub

        Dim uRow As InsertionRow = TryCast(sender, InsertionRow)
        Dim errflag As Short = 0, sql As String = "", msg As String = ""
        Dim ret As Short

        Dim row As Xceed.Grid.DataRow = Nothing
        ' No existing data row is passed for an insert. gen_changes_xg builds the SQL from the
        ' insertion row and fills msg for apply_changes.
        sql = gen_changes_xg(row, "insert", msg)
        ' A return of 0 means the insert succeeded. Any other value cancels the row edit and
        ' leaves the form state as it was.
        ret = apply_changes(sql, "insert", opt.edit_prompt_insert.value, False, msg, False, True)
        If ret = 0 Then
            RowAdded = True
            rowinsert = True

            ' After success, the recorded values and IdleValues are cleared so the next new row
            ' starts empty.
            values.Clear()
            If Not uRow Is Nothing Then
                For Each cell As InsertionCell In uRow.Cells
                    cell.IdleValue = Nothing
                Next
            End If
            ToolStripStatusLabel1.Text = "Row inserted OK"
        Else
            RowAdded = False
            rowinsert = False
            ' On failure the edit is cancelled and the method exits before the grid is restyled.
            If Not uRow Is Nothing Then
                uRow.CancelEdit()
            End If
            Exit Sub
        End If
        has_pending_changes = False
        set_buttons()

        Dim had_texttrow As Boolean


        ' applyingLayout stays True while the grid is restyled so that row, sort and column
        ' handlers return early. The text row is taken out before the style is applied and put
        ' back afterwards only if one was present. Key columns are marked again.
        applyingLayout = True
        GridRemoveTextRow(xgData, True, m_textrow, had_texttrow)
        GridApplyStyle(xgData, "", "AQT1")
        If had_texttrow Then SetTextRow(xgData, Nothing, m_textrow, True)
        set_pk_cols_xg()
        applyingLayout = False

        Exit Sub
ex:
        err_msg_simple("menapply_Click", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Mirrors a cell's new value into InsertionRow1 and into the values dictionary. The indexer
    ''' adds the field the first time and overwrites it after that. Nothing is recorded during a
    ''' refresh.
    ''' </summary>
    Private Sub insertionCell_LeavingEdit(ByVal sender As Object, ByVal e As Xceed.Grid.LeavingEditEventArgs)
        Try
            If dbadata_refresh Then Exit Sub
            Dim cell As InsertionCell = TryCast(sender, InsertionCell)
            If Not cell Is Nothing Then
                Me.InsertionRow1.Cells.Item(cell.FieldName).Value = e.NewValue
                values.Item(cell.FieldName) = e.NewValue
            End If
        Catch ex As Exception
            err_msg_simple("dbadata > insertionCell_LeavingEdit: ", ex.Message, "")
        End Try
    End Sub

#Region "GroupCalcs"
    ''' <summary>
    ''' Rebuilds every group's footer from groupcals, a 1-based list of GroupCalc entries that each
    ''' pair a column name with a statistic. Nothing happens when groupcals is Nothing.
    ''' </summary>
    Public Sub ApplyGroupCalc()
        Try
            If groupcals Is Nothing Then Exit Sub
            Dim i As Integer
            Dim stylesheet_name As String
            ' Summary mode: each top-level group gets one grey SummaryRow. For each GroupCalc, the
            ' row's cell in the named column gets that GroupCalc's statistic. Subgroups are
            ' handled first by GroupRecursiveSummary.
            If groupcalsTxtRow = False Then
                If xgData.Groups.Count > 0 Then
                    For Each gr As Xceed.Grid.Group In xgData.Groups
                        GroupRecursiveSummary(gr)

                        'remove existing footerrows
                        gr.FooterRows.Clear()
                        Dim rw As New SummaryRow
                        'populate footer row with calculations
                        rw.CanBeCurrent = False
                        gr.FooterRows.Add(rw)
                        rw.BackColor = Color.LightGray
                        rw.ForeColor = Color.Black
                        For i = 1 To groupcals.Count
                            Dim sc As New SummaryCell
                            sc = rw.Cells(DirectCast(groupcals.Item(i), GroupCalc).colname)
                            sc.StatFunction = DirectCast(groupcals.Item(i), GroupCalc).statistic
                            rw.Visible = True
                            rw.VisibleWhenCollapsed = groupcalsShowWhenCollapsed
                        Next i
                    Next gr
                End If


            Else ' replace summary cells with text
                ' Text mode: a hidden SummaryRow computes the statistics, and a visible TextRow
                ' shows groupcalsText with those results filled in.
                Dim tr As TextRow = Nothing
                If xgData.Groups.Count > 0 Then
                    For Each gr As Xceed.Grid.Group In xgData.Groups

                        GroupRecursiveTextrow(gr)
                        'remove existing footerrows
                        gr.FooterRows.Clear()
                        Dim rw As New SummaryRow
                        gr.FooterRows.Add(rw)
                        Dim itr As New TextRow
                        'populate footer row with calculations
                        itr.CanBeCurrent = False
                        gr.FooterRows.Add(itr)
                        Dim itr_ind As Short
                        ' Walks the two footer rows just added. The text row is made visible and
                        ' its reference kept in tr, and the summary row is hidden.
                        For itr_ind = 0 To gr.FooterRows.Count - 1
                            If TypeOf gr.FooterRows(itr_ind) Is TextRow Then
                                tr = CType(gr.FooterRows(itr_ind), TextRow)
                                tr.Visible = True
                                tr.VisibleWhenCollapsed = groupcalsShowWhenCollapsed
                            End If
                            If TypeOf gr.FooterRows(itr_ind) Is SummaryRow Then
                                Dim s_row As SummaryRow = CType(gr.FooterRows(itr_ind), SummaryRow)
                                s_row.Visible = False
                                s_row.VisibleWhenCollapsed = groupcalsShowWhenCollapsed
                            End If
                        Next

                        ' Each placeholder "GroupCalc(i)" in the template is replaced by the
                        ' result of the i-th calculation. "GroupCalc(1)" is not a substring of
                        ' "GroupCalc(10)", so the placeholders do not overlap.
                        Dim txt As String = groupcalsText
                        Dim txtlook As String
                        Dim val As String
                        For i = 1 To groupcals.Count
                            Dim sc As New SummaryCell
                            sc.BackColor = Color.LightGray
                            sc.ForeColor = Color.Black
                            sc = rw.Cells(DirectCast(groupcals.Item(i), GroupCalc).colname)
                            sc.StatFunction = DirectCast(groupcals.Item(i), GroupCalc).statistic
                            ' Currency format: 1234.567 is rounded to 1234.57 and shown as
                            ' "$1234.57". Percent results are not computed and show "NA %".
                            If sc.FormatSpecifier = "c" Then
                                val = "$" + Math.Round(CDec(sc.Value), 2).ToString
                            ElseIf sc.FormatSpecifier = "p" Then
                                val = "NA %"
                            Else
                                If Not sc.Value Is Nothing Then
                                    val = sc.Value.ToString
                                    ' Format strings containing "##" are applied to numeric
                                    ' values, so "1234.5" with "#,##0.00" becomes "1,234.50" under
                                    ' a culture that uses comma grouping. An empty result becomes
                                    ' "".
                                    If sc.FormatSpecifier.Contains("##") Then
                                        If IsNumeric(val) Then
                                            val = CDec(val).ToString(sc.FormatSpecifier)
                                        End If
                                    End If
                                Else
                                    val = ""
                                End If
                            End If
                            txtlook = "GroupCalc(" + i.ToString + ")"
                            txt = txt.Replace(txtlook, val)
                        Next

                        If Not tr Is Nothing Then
                            tr.WordWrap = True
                            tr.Text = txt
                        End If
                    Next gr

                End If
            End If

            ' The grid's header text row is taken out before the stylesheet is applied and
            ' reinserted at the top of the fixed header rows afterwards.
            Dim tr1 As TextRow
            tr1 = grid_get_textrow(xgData)
            If Not tr1 Is Nothing Then grid_remove_headerrow(xgData)

            ' When no stylesheet is set on the form, the name configured for the current database
            ' is used.
            If stylesheet Is Nothing Or stylesheet = "" Then
                stylesheet_name = opt.stylesheet_name(db)
            Else
                stylesheet_name = stylesheet
            End If
            GridApplyStyle(xgData, stylesheet_name, "AQT1")

            If Not tr1 Is Nothing Then xgData.FixedHeaderRows.Insert(0, tr1)

            grid_style_changed = True
        Catch ex As Exception
            MsgBox("Dbadata > ApplyGroupCalc - Error applying totals: " + Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Works depth first: subgroups get their footers before this group does. Each grey SummaryRow
    ''' gets the statistics from groupcals. Below the top level, footers always stay visible when
    ''' collapsed.
    ''' </summary>
    Private Sub GroupRecursiveSummary(ByVal g As Xceed.Grid.Group)
        Try
            ' For each child, this group's footer rows are cleared and one SummaryRow is added
            ' again, so after the loop the group keeps a single summary footer.
            If g.Groups.Count > 0 Then
                For Each gr As Xceed.Grid.Group In g.Groups
                    GroupRecursiveSummary(gr)
                    'remove existing footerrows
                    g.FooterRows.Clear()
                    Dim rw As New SummaryRow
                    'populate footer row with calculations
                    rw.CanBeCurrent = False
                    g.FooterRows.Add(rw)
                    rw.BackColor = Color.LightGray
                    rw.ForeColor = Color.Black
                    For i As Integer = 1 To groupcals.Count
                        Dim sc As New SummaryCell
                        sc = rw.Cells(DirectCast(groupcals.Item(i), GroupCalc).colname)
                        sc.StatFunction = DirectCast(groupcals.Item(i), GroupCalc).statistic
                        rw.Visible = True
                        rw.VisibleWhenCollapsed = True
                    Next 'i
                Next gr
            Else
                'remove existing footerrows
                g.FooterRows.Clear()
                Dim rw As New SummaryRow
                'populate footer row with calculations
                rw.CanBeCurrent = False
                g.FooterRows.Add(rw)
                rw.BackColor = Color.LightGray
                rw.ForeColor = Color.Black
                For i As Integer = 1 To groupcals.Count
                    Dim sc As New SummaryCell
                    sc = rw.Cells(DirectCast(groupcals.Item(i), GroupCalc).colname)
                    sc.StatFunction = DirectCast(groupcals.Item(i), GroupCalc).statistic
                    rw.Visible = True
                    rw.VisibleWhenCollapsed = True
                Next 'i
            End If
        Catch ex As Exception
            MsgBox("Dbadata > GroupRecursiveSummary - Error applying totals: " + Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Text-mode counterpart of GroupRecursiveSummary. Subgroups are handled first. Then this
    ''' group's footer becomes a hidden SummaryRow that computes the statistics plus a visible
    ''' TextRow showing the filled-in groupcalsText. Nested footers always stay visible when
    ''' collapsed.
    ''' </summary>
    Private Sub GroupRecursiveTextrow(ByVal g As Xceed.Grid.Group)
        Dim itr_ind As Integer
        Try
            Dim tr As TextRow = Nothing
            Dim sr As SummaryRow
            If g.Groups.Count > 0 Then
                For Each gr As Xceed.Grid.Group In g.Groups
                    GroupRecursiveTextrow(gr)
                    g.FooterRows.Clear()
                    Dim rw As New SummaryRow
                    g.FooterRows.Add(rw)
                    Dim itr As New TextRow
                    itr.CanBeCurrent = False
                    g.FooterRows.Add(itr)

                    ' Finds the new TextRow and keeps it in tr, and hides the SummaryRow, in the
                    ' same way as in ApplyGroupCalc.
                    For itr_ind = 0 To g.FooterRows.Count - 1

                        If TypeOf g.FooterRows(itr_ind) Is TextRow Then
                            tr = CType(g.FooterRows(itr_ind), TextRow)
                            tr.Visible = True
                        End If

                        If TypeOf g.FooterRows(itr_ind) Is SummaryRow Then
                            sr = CType(g.FooterRows(itr_ind), SummaryRow)
                            sr.Visible = False
                        End If
                    Next

                    ' Fills the template with the same placeholder rules as ApplyGroupCalc, except
                    ' that "##" format strings are not applied here.
                    Dim txt As String = Me.groupcalsText
                    Dim txtlook As String
                    Dim val As String
                    For i As Integer = 1 To groupcals.Count
                        Dim sc As New SummaryCell
                        sc.BackColor = Color.LightGray
                        sc.ForeColor = Color.Black
                        sc = rw.Cells(DirectCast(groupcals.Item(i), GroupCalc).colname)
                        sc.StatFunction = DirectCast(groupcals.Item(i), GroupCalc).statistic
                        If sc.FormatSpecifier = "c" Then
                            val = "$" & Math.Round(CDec(sc.Value), 2).ToString
                        ElseIf sc.FormatSpecifier = "p" Then
                            val = "NA %"
                        Else
                            If Not sc.Value Is Nothing Then
                                val = sc.Value.ToString
                            Else
                                val = ""
                            End If
                        End If
                        txtlook = "GroupCalc(" + i.ToString + ")"
                        txt = txt.Replace(txtlook, val)
                    Next 'i
                    ' tr stays Nothing only if no TextRow was found, and then the text is not set.
                    If Not tr Is Nothing Then
                        tr.WordWrap = True
                        tr.Text = txt
                        tr.VisibleWhenCollapsed = True
                    End If
                Next gr
            Else
                'remove existing footerrows
                g.FooterRows.Clear()
                ' Leaf group: it gets the same hidden summary row and visible text row without
                ' recursing.
                Dim rw As New SummaryRow
                g.FooterRows.Add(rw)
                Dim itr As New TextRow
                'populate footer row with calculations
                itr.CanBeCurrent = False
                g.FooterRows.Add(itr)
                For itr_ind = 0 To g.FooterRows.Count - 1
                    If TypeOf g.FooterRows(itr_ind) Is TextRow Then
                        tr = CType(g.FooterRows(itr_ind), TextRow)
                        tr.Visible = True
                        tr.VisibleWhenCollapsed = True
                    End If
                    If TypeOf g.FooterRows(itr_ind) Is SummaryRow Then
                        sr = CType(g.FooterRows(itr_ind), SummaryRow)
                        sr.Visible = False

                    End If
                Next

                Dim txt As String = Me.groupcalsText
                Dim txtlook As String
                Dim val As String
                For i As Integer = 1 To groupcals.Count
                    Dim sc As New SummaryCell
                    sc.BackColor = Color.LightGray
                    sc.ForeColor = Color.Black
                    sc = rw.Cells(DirectCast(groupcals.Item(i), GroupCalc).colname)
                    sc.StatFunction = DirectCast(groupcals.Item(i), GroupCalc).statistic
                    If sc.FormatSpecifier = "c" Then
                        val = "$" + Math.Round(CDec(sc.Value), 2).ToString
                    ElseIf sc.FormatSpecifier = "p" Then
                        val = "NA %"
                    Else
                        If Not sc.Value Is Nothing Then
                            val = sc.Value.ToString
                        Else
                            val = ""
                        End If
                    End If
                    txtlook = "GroupCalc(" + i.ToString + ")"
                    txt = txt.Replace(txtlook, val)
                Next 'i
                If Not tr Is Nothing Then
                    tr.WordWrap = True
                    tr.Text = txt
                    tr.VisibleWhenCollapsed = True
                End If

            End If
        Catch ex As Exception
            MsgBox("Dbadata > GroupRecursiveSummary - Error applying totals: " + Err.Description)
        End Try
    End Sub
#End Region


End Class
