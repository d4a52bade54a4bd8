' Handles the data-compare form's side-by-side controls. It keeps the two column-mapping grids
' (xgcols0/xgcols1) on the same row by index, guarded by syncing_xgcols. It resets each side's key
' list when its query or table changes. It enables the separate-file controls from the generation
' option, which it records in gen_sql_flag for resync_msg and the detail view. It routes every
' file-picker button through one index-driven routine. It filters the two result grids (xg0/xg1)
' to the differing rows, keeping them aligned by row position and honouring the shared abort flag.
Partial Friend Class dbadatacomp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised while one column grid's CurrentRowChanged handler moves the other grid's current row.
    ''' The other grid's handler then returns at once instead of moving the first grid back and
    ''' recursing. Both handlers clear it in Finally.
    ''' </summary>
    Private syncing_xgcols As Boolean = False

    ''' <summary>
    ''' Acts only when the text differs from the copy stored in datacomp_options.query for that
    ''' side, so leaving the box unedited keeps the column grid and key list intact. Index 0 or 1
    ''' picks the side.
    ''' </summary>
    Private Sub txtquery_Leave(ByVal index As Integer)
        Try
            If txtquery(index).Text <> datacomp_options.query(index) Then
                ' The column grid is rebuilt from the new query before the stored copy is updated.
                ' The key box is emptied so set_pk_list can rebuild the key choices for the new
                ' query.
                load_xgcols(index)
                txtpk(index).Text = ""
                datacomp_options.query(index) = txtquery(index).Text
                changed_query(index, True)
                set_pk_list(index)
            End If
        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > txtquery_Leave: ", ex.Message, "")
        End Try
    End Sub

    Private Sub chksep_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call set_sep_enab()
    End Sub
    ''' <summary>
    ''' Enables in two tiers. When _optgen_0 is checked, the resync panel, GroupBox1, fpsec and
    ''' chksep are all disabled. The separate-file boxes, pickers, viewers and chkseponly are
    ''' enabled only when chksep is checked and _optgen_0 is not. Example: _optgen_1 checked and
    ''' chksep cleared leaves the panel usable but the three file rows disabled.
    ''' </summary>
    Private Sub set_sep_enab()
        Dim tem As Boolean
        tem = Not _optgen_0.Checked
        pnlresync.Enabled = tem
        GroupBox1.Enabled = tem
        fpsec.Enabled = tem
        chksep.Enabled = tem

        tem = chksep.Checked And Not _optgen_0.Checked
        _comfsel_2.Enabled = tem
        _comfsel_3.Enabled = tem
        _comfsel_4.Enabled = tem
        txtgensep_0.Enabled = tem
        txtgensep_1.Enabled = tem
        txtgensep_2.Enabled = tem
        comsepview_0.Enabled = tem
        comsepview_1.Enabled = tem
        comsepview_2.Enabled = tem
        chkseponly.Enabled = tem
    End Sub
    Private Sub _comref_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comref_0.Click
        Try
            Dim index As Short = 0
            ' The typed key is read first and passed to set_pks_in_column_grid only after
            ' changed_table(index, False) has run. This re-applies the user's key columns to that
            ' side's column grid.
            Dim pk As String = txtpk(index).Text
            changed_table(index, False)
            set_pks_in_column_grid(index, pk)
        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > _comref_0_Click: ", ex.Message, "")
        End Try
    End Sub
    Private Sub _comref_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comref_1.Click
        Try
            Dim index As Short = 1
            Dim pk As String = txtpk(index).Text
            changed_table(index, False)
            set_pks_in_column_grid(index, pk)
        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > _comref_1_Click: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a blank mapping row above the current row of the right column grid. AddNew appends
    ''' at the end, so the loop copies the four cells of each row one place down from the end to
    ''' ind+1, then blanks row ind. Example: 5 rows with current index 2 gives 6 rows; i runs 5,4,3
    ''' copying 4→5, 3→4, 2→3, and row 2 becomes the blank row.
    ''' </summary>
    Private Sub _cominsert_0_Click(sender As Object, e As EventArgs) Handles _cominsert_0.Click
        On Error GoTo err_
        Dim i, j As Integer
        Dim ind As Short
        Dim tdrow As Xceed.Grid.DataRow
        ' With no current row, or a current row that is not a data row, the blank row goes to the
        ' top (ind 0).
        If Me.xgcols(1).CurrentRow Is Nothing Then
            ind = 0
        Else
            If TypeOf Me.xgcols1.CurrentRow Is Xceed.Grid.DataRow Then
                ind = CType(xgcols(1).DataRows(xgcols(1).DataRows.IndexOf(CType(xgcols(1).CurrentRow, Xceed.Grid.DataRow))), Xceed.Grid.DataRow).Index
            Else
                ind = 0
            End If
        End If
        tdrow = Me.xgcols(1).DataRows.AddNew
        ' The new row is filled with two False flags and two empty strings so EndEdit commits a
        ' complete row before the shifting starts.
        CType(tdrow, Xceed.Grid.CellRow).Cells(0).Value = False
        CType(tdrow, Xceed.Grid.CellRow).Cells(1).Value = False
        CType(tdrow, Xceed.Grid.CellRow).Cells(2).Value = ""
        CType(tdrow, Xceed.Grid.CellRow).Cells(3).Value = ""
        CType(tdrow, Xceed.Grid.CellRow).EndEdit()
        tdrow = Nothing
        If Me.xgcols(1).DataRows.Count > 0 Then
            j = Me.xgcols(1).DataRows.Count - 1
            For i = j To ind + 1 Step -1
                CType(Me.xgcols(1).DataRows(i), Xceed.Grid.CellRow).Cells(0).Value = CType(Me.xgcols(1).DataRows(i - 1), Xceed.Grid.CellRow).Cells(0).Value
                CType(Me.xgcols(1).DataRows(i), Xceed.Grid.CellRow).Cells(1).Value = CType(Me.xgcols(1).DataRows(i - 1), Xceed.Grid.CellRow).Cells(1).Value
                CType(Me.xgcols(1).DataRows(i), Xceed.Grid.CellRow).Cells(2).Value = CType(Me.xgcols(1).DataRows(i - 1), Xceed.Grid.CellRow).Cells(2).Value
                CType(Me.xgcols(1).DataRows(i), Xceed.Grid.CellRow).Cells(3).Value = CType(Me.xgcols(1).DataRows(i - 1), Xceed.Grid.CellRow).Cells(3).Value
            Next
        Else
            ind = 0
        End If
        With Me.xgcols(1).DataRows(ind)
            .Cells(0).Value = False
            .Cells(1).Value = False
            .Cells(2).Value = ""
            .Cells(3).Value = ""
        End With
        ' The blank row becomes current, and set_xgcols_style then re-applies the grid styling to
        ' the shifted rows.
        Me.xgcols(1).CurrentRow = CType(Me.xgcols(1).DataRows(ind), Xceed.Grid.CellRow)
        Call set_xgcols_style()
        Exit Sub
err_:
        ' Any failure in the insert jumps here and is reported under the caption "comabove".
        Call err_msg_simple("comabove", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Removes the current data row from the right column grid only. It does nothing when there is
    ''' no current row or the current row is not a data row, so left rows stay where they are and
    ''' the right rows below close up by one.
    ''' </summary>
    Private Sub _cominsert_1_Click(sender As Object, e As EventArgs) Handles _cominsert_1.Click
        Try
            If Me.xgcols(1).CurrentRow Is Nothing Then Exit Sub
            If TypeOf Me.xgcols(1).CurrentRow Is Xceed.Grid.DataRow Then
                Me.xgcols(1).DataRows.Remove(CType(Me.xgcols(1).CurrentRow, Xceed.Grid.DataRow))
            End If
        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > _cominsert_1_Click: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the left grid's current row onto the right grid by index, clamped to the right
    ''' grid's last row. Example: left row 7 with only 5 right rows selects right row 4. It runs
    ''' only when both grids hold at least one row.
    ''' </summary>
    Private Sub xgcols0_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcols0.CurrentRowChanged
        If syncing_xgcols Then Exit Sub
        Try
            If Me.xgcols(1).DataRows.Count >= 1 And Me.xgcols(0).DataRows.Count >= 1 Then
                Dim ind As Integer = CType(Me.xgcols(0).DataRows(Me.xgcols(0).DataRows.IndexOf(CType(Me.xgcols(0).CurrentRow, Xceed.Grid.DataRow))), Xceed.Grid.DataRow).Index
                If ind > Me.xgcols(1).DataRows.Count - 1 Then ind = Me.xgcols(1).DataRows.Count - 1
                ' Raised just before the right grid's selection and current row change, so
                ' xgcols1_CurrentRowChanged ignores the move this causes.
                syncing_xgcols = True
                Me.xgcols(1).SelectedRows.Clear()
                CType(Me.xgcols(1).DataRows(ind), Xceed.Grid.CellRow).IsSelected = True
                Me.xgcols(1).CurrentRow = CType(Me.xgcols(1).DataRows(ind), Xceed.Grid.CellRow)
            End If
        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > xgcols0_CurrentRowChanged: ", ex.Message, "")
        Finally
            ' Cleared in Finally so an exception cannot leave both grids permanently
            ' unsynchronised.
            syncing_xgcols = False
        End Try
    End Sub
    ''' <summary>
    ''' Same mirroring in the other direction: the right grid's current row index, clamped to the
    ''' left grid's last row, becomes the left grid's selected and current row.
    ''' </summary>
    Private Sub xgcols1_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcols1.CurrentRowChanged
        If syncing_xgcols Then Exit Sub
        Try
            If Me.xgcols(0).DataRows.Count >= 1 And Me.xgcols(1).DataRows.Count >= 1 Then
                Dim ind As Integer = CType(Me.xgcols(1).DataRows(Me.xgcols(1).DataRows.IndexOf(CType(Me.xgcols(1).CurrentRow, Xceed.Grid.DataRow))), Xceed.Grid.DataRow).Index
                If ind > Me.xgcols(0).DataRows.Count - 1 Then ind = Me.xgcols(0).DataRows.Count - 1
                syncing_xgcols = True
                Me.xgcols(0).SelectedRows.Clear()
                CType(Me.xgcols(0).DataRows(ind), Xceed.Grid.CellRow).IsSelected = True
                Me.xgcols(0).CurrentRow = CType(Me.xgcols(0).DataRows(ind), Xceed.Grid.CellRow)
            End If
        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > xgcols1_CurrentRowChanged: ", ex.Message, "")
        Finally
            syncing_xgcols = False
        End Try
    End Sub

    Private Sub comsepview_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call edit_file(txtgensep_0.Text.Trim, Nothing)
    End Sub
    Private Sub comsepview_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call edit_file(txtgensep_1.Text.Trim, Nothing)
    End Sub
    Private Sub comsepview_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call edit_file(txtgensep_2.Text.Trim, Nothing)
    End Sub
    Private Sub _comfsel_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call comfset_Click(2)
    End Sub
    Private Sub _comfsel_3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call comfset_Click(3)
    End Sub
    Private Sub _comfsel_4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call comfset_Click(4)
    End Sub
    ''' <summary>
    ''' One picker for every output file. Index 0–1 map to txtgenfile(index), 2–4 to the
    ''' update/insert/delete separate files, 5 to the diff file, 6 to the Excel file and 7 to the
    ''' resync log. Example: index 3 starts from txtgensep_1, titles the dialog "Select Insert file"
    ''' and uses the txt filter.
    ''' </summary>
    Private Sub comfset_Click(ByVal index As Integer)
        On Error GoTo err_
        Dim ffilter As String
        Dim ftitle As String
        Dim fname As String = ""
        ftitle = ""
        If index < 2 Then
            fname = txtgenfile(index).Text
        Else
            Select Case index
                Case 2
                    fname = txtgensep_0.Text
                Case 3
                    fname = txtgensep_1.Text
                Case 4
                    fname = txtgensep_2.Text
                Case 5
                    fname = txtdifffile.Text
                Case 6
                    fname = txtxlfile.Text
                Case 7
                    fname = txtresynclogfile.Text
            End Select
        End If
        Select Case index
            Case 0
                ftitle = "Script"
            Case 1
                ftitle = "Report"
            Case 2
                ftitle = "Update"
            Case 3
                ftitle = "Insert"
            Case 4
                ftitle = "Delete"
            Case 5
                ftitle = "Diff"
            Case 6
                ftitle = "Excel "
            Case 7
                ftitle = "Error"
        End Select
        ' Only index 0 offers .sql and only index 6 offers Excel formats; every other index uses
        ' .txt with an all-files fallback.
        If index = 0 Then
            ffilter = "sql Files (*.sql)|*.sql|All Files (*.*)|*.*"
        ElseIf index = 6 Then
            ffilter = "xlsx Files (*.xlsx)|*.xlsx|xls Files (*.xls)|*.xls"
        Else
            ffilter = "txt Files (*.txt)|*.txt|All Files (*.*)|*.*"
        End If
        ' The box's current path seeds the dialog. The box is overwritten only when a non-empty
        ' name comes back, so cancelling keeps the existing path.
        fname = get_save_file_name(fname, ffilter, 1, "Select " & ftitle & " file", "", False)
        If fname <> "" Then
            If index < 2 Then
                txtgenfile(index).Text = fname
            Else
                Select Case index
                    Case 2
                        txtgensep_0.Text = fname
                    Case 3
                        txtgensep_1.Text = fname
                    Case 4
                        txtgensep_2.Text = fname
                    Case 5
                        txtdifffile.Text = fname
                    Case 6
                        txtxlfile.Text = fname
                    Case 7
                        txtresynclogfile.Text = fname
                End Select
            End If
        End If
        Exit Sub
err_:
    End Sub
    Private Sub _comfsel_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comfsel_0.Click
        Call comfset_Click(0)
    End Sub
    Private Sub _comfsel_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comfsel_1.Click
        Call comfset_Click(1)
    End Sub
    ''' <summary>
    ''' Runs for both the radio being cleared and the one being set. gen_sql_flag takes 0, 1 or 2
    ''' from whichever option is checked and is left unchanged if none is. Enablement and the resync
    ''' description are then refreshed from it.
    ''' </summary>
    Private Sub optgen_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optgen_0.CheckedChanged, _optgen_1.CheckedChanged, _optgen_2.CheckedChanged
        Try
            If CType(eventSender, System.Windows.Forms.RadioButton).Name <> "" Then
                If _optgen_0.Checked Then
                    gen_sql_flag = 0
                ElseIf _optgen_1.Checked Then
                    gen_sql_flag = 1
                ElseIf _optgen_2.Checked Then
                    gen_sql_flag = 2
                End If
                Call set_sep_enab()
                Call resync_msg()
            End If

        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > optgen_CheckedChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub comviews_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comviews.Click
        Call edit_file(txtgenfile(0).Text, Nothing)
    End Sub

    ''' <summary>
    ''' Validates the left source before looking up its key. Table mode needs a table name and opens
    ''' the table selector if it is empty; query mode needs query text. The calls then run in order:
    ''' query_pk_for_table fetches the key, set_pk_list shows it, and check_ok(False) re-evaluates
    ''' the form.
    ''' </summary>
    Private Sub _compksel_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _compksel_0.Click
        Dim index As Short = 0
        Try
            Call check_databases()
            If compare_source_is_table(index) Then
                If txttable(index).Text = "" Then
                    MsgBox("Specify a table first")
                    comsel_Click(index)
                    Exit Sub
                End If
            Else
                If txtquery(index).Text = "" Then
                    MsgBox("Enter a query first")
                    Exit Sub
                End If
            End If
            Call query_pk_for_table(index)
            Call set_pk_list(index)
            Call check_ok(False)
        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > _compksel_0_Click: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence for the right side: table mode needs a name, query mode needs query text, then
    ''' key lookup, key list and check_ok(False) in that order.
    ''' </summary>
    Private Sub _compksel_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _compksel_1.Click
        Dim index As Short = 1
        Try
            If compare_source_is_table(index) Then
                If txttable(index).Text = "" Then
                    MsgBox("Specify a table first")
                    Exit Sub
                End If
            Else
                If txtquery(index).Text = "" Then
                    MsgBox("Enter a query first")
                    Exit Sub
                End If
            End If
            Call query_pk_for_table(index)
            Call set_pk_list(index)
            Call check_ok(False)
        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > _compksel_1_Click: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' A cell move with Shift held ends a range selection through gridsel_xg0, and any other move
    ''' starts a new one. Errors are swallowed so moving the cursor never raises a message.
    ''' </summary>
    Private Sub xg0_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg0.CurrentCellChanged
        Try
            If gridsel_xg0 IsNot Nothing Then
                If My.Computer.Keyboard.ShiftKeyDown Then
                    gridsel_xg0.EndSelection()
                Else
                    gridsel_xg0.StartSel()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub xg0_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xg0.MouseDoubleClick
        If xg0.CurrentCell Is Nothing Then Exit Sub
        Call viewdata(xg0)
    End Sub
    Private Sub xg1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg1.CurrentCellChanged
        Try
            If gridsel_xg1 IsNot Nothing Then
                If My.Computer.Keyboard.ShiftKeyDown Then
                    gridsel_xg1.EndSelection()
                Else
                    gridsel_xg1.StartSel()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub xg1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xg1.MouseDoubleClick
        If xg1.CurrentCell Is Nothing Then Exit Sub
        Call viewdata(xg1)
    End Sub

    ''' <summary>
    ''' Button1 and Button2 both call xg_moveupdown on the right column grid, passing False and True
    ''' respectively.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Call xg_moveupdown(xgcols1, False)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Call xg_moveupdown(xgcols1, True)
    End Sub

    ''' <summary>
    ''' Turning two-pass on or off sets chkgendiff to the same state and enables pnl2pass only while
    ''' two-pass is on.
    ''' </summary>
    Private Sub chktwopass_CheckedChanged(sender As Object, e As EventArgs) Handles chktwopass.CheckedChanged
        chkgendiff.Checked = chktwopass.Checked
        pnl2pass.Enabled = chktwopass.Checked
    End Sub

    Private Sub comdiffsel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdiffsel.Click
        Call comfset_Click(5)
    End Sub
    Private Sub comdiffview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdiffview.Click
        Call edit_file(txtdifffile.Text, Nothing)
    End Sub

    Private Sub comshowg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comshowg.Click
        grid_visible(True)
    End Sub
    Private Sub menhideg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhideg.Click
        grid_visible(False)
    End Sub
    Private Sub grid_visible(ByVal vis As Boolean)
        xg0.Visible = vis
        xg1.Visible = vis
    End Sub

    ''' <summary>
    ''' Lays out the bottom buttons with SetButtonPositions. The show/hide grid buttons are part of
    ''' the row only when visible, so the remaining buttons close the gap when they are hidden.
    ''' </summary>
    Private Sub show_vis_buttons(vis As Boolean)
        comshowg.Visible = vis
        comhideg.Visible = vis
        If vis Then
            Call SetButtonPositions(New Button() {comcomp, comabort, comview, comrunscript, comshowg, comhideg, comexit}, 10)
        Else
            Call SetButtonPositions(New Button() {comcomp, comabort, comview, comrunscript, comexit}, 10)
        End If
    End Sub

    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Stretches ss to fill the height left above statmsg and frame1, less 40, then places frame1
    ''' directly below ss. Example: a form height of 800, ss.Top of 100, statmsg of 30 and frame1 of
    ''' 150 give ss.Height 480 and frame1.Top 580.
    ''' </summary>
    Sub form_resize()
        ss.Height = Me.Height - ss.Top - statmsg.Height - frame1.Height - 40
        frame1.Top = ss.Top + ss.Height
    End Sub

    Private Sub dbadatacomp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        form_resize()
    End Sub

    Private Sub ToolStripStatusLabel1_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.Click
        ' Only status texts longer than 50 characters open a message box on click; shorter ones do
        ' nothing.
        If Len(ToolStripStatusLabel1.Text) > 50 Then
            Call msg_box(ToolStripStatusLabel1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If
    End Sub
    Private Sub ToolStripStatusLabel1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.TextChanged
        ' The label's height is captured before set_toolstrip_color runs. A change against
        ' oldpanelheight triggers form_resize, and the captured height is then stored for the next
        ' comparison.
        Dim oldht As Integer = Me.ToolStripStatusLabel1.Height
        Call set_toolstrip_color(ToolStripStatusLabel1)
        If oldht <> oldpanelheight Then
            Call form_resize()
            oldpanelheight = oldht
        End If
    End Sub

    Private Sub xgcols0_CurrentCellChanged(sender As Object, e As EventArgs) Handles xgcols0.CurrentCellChanged
        If gridsel_xgcols0 IsNot Nothing Then
            If My.Computer.Keyboard.ShiftKeyDown Then
                gridsel_xgcols0.EndSelection()
            Else
                gridsel_xgcols0.StartSel()
            End If
        End If
    End Sub
    Private Sub xgcols1_CurrentCellChanged(sender As Object, e As EventArgs) Handles xgcols1.CurrentCellChanged
        If gridsel_xgcols1 IsNot Nothing Then
            If My.Computer.Keyboard.ShiftKeyDown Then
                gridsel_xgcols1.EndSelection()
            Else
                gridsel_xgcols1.StartSel()
            End If
        End If
    End Sub
    Private Sub View_Click(sender As Object, e As EventArgs) Handles ViewToolStripMenuItem.Click
        If xg0.Focused Then
            Call viewdata(xg0)
        ElseIf xg1.Focused Then
            Call viewdata(xg1)
        End If
    End Sub

    ''' <summary>
    ''' get_colinfo looks up the typed table for this side's database. The status label and abort
    ''' button are passed in variables and assigned back afterwards. A zero result stops after
    ''' clearing the status and key boxes. Any other result indexes tabinfo, whose quoted name
    ''' replaces the typed text before changed_table and check_ok run.
    ''' </summary>
    Private Sub txttable_Leave(ByVal index As Integer)
        Dim sql, str2, msg2, temb As String
        Try
            With db(index)
                Dim temw As ToolStripStatusLabel = ToolStripStatusLabel1
                Dim tembutt As Button = comabort
                Dim abort As Boolean = False
                temb = ""
                str2 = ""
                msg2 = ""
                Dim cnt As Short = get_colinfo(db(index), txttable(index).Text.Trim, "", "", str2, msg2, temb, temw, tembutt, abort, False, False, "", Nothing, False, "T", True, "", False)
                comabort = tembutt
                ToolStripStatusLabel1 = temw
                sql = cnt
                ToolStripStatusLabel1.Text = ""
                txtpk(index).Text = ""
                If sql = 0 Then Exit Sub
                txttable(index).Text = tabinfo(sql).tname_quoted
                Call changed_table(index, True)
                Call check_ok(False)
            End With
        Catch ex As Exception
            Call err_msg_simple("txttable_Leave: ", ex.Message, "")
        End Try
    End Sub
    Sub resync_msg()
        ' Rebuilt from the current gen_sql_flag plus both tables and databases, so it must be
        ' called after any of those change, as optgen_CheckedChanged does.
        lblresync.Text = CompareResyncDesc(gen_sql_flag, txttable(0).Text, txttable(1).Text, cmbdbs(0).Text, cmbdbs(1).Text)
    End Sub

    ''' <summary>
    ''' Chooses the database for the detail view from gen_sql_flag: 1 uses db(0), 2 uses db(1), and
    ''' 0 leaves it Nothing. Both side captions are filled first. The detail form is shown with both
    ''' result grids only when xg0 has rows.
    ''' </summary>
    Private Sub ShowDetailToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mendet.Click, mendet2.Click
        Dim db0 As AQTDatabase = Nothing
        Try
            Select Case gen_sql_flag
                Case 1
                    db0 = db(0)
                Case 2
                    db0 = db(1)
            End Select
            Dim f As Short = 0
            Do
                dbadatacomprow.msg(f) = txttable(f).Text & " in " & cmbdbs(f).Text
                f = f + 1
            Loop While f <= 1
            If xg0.DataRows.Count = 0 Then Exit Sub
            dbadatacomprow.xg1 = xg0
            dbadatacomprow.xg2 = xg1
            dbadatacomprow.db = db0
            dbadatacomprow.Show()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Makes every row in both result grids visible again and clears the status text left by the
    ''' differences filter.
    ''' </summary>
    Private Sub menshowA_Click(sender As Object, e As EventArgs) Handles menshowA.Click
        grid_set_allrows_visible(xg0)
        grid_set_allrows_visible(xg1)
        ToolStripStatusLabel1.Text = ""
    End Sub
    ''' <summary>
    ''' Keeps visible only the rows whose first cell's Tag is not "ok", and applies the same
    ''' visibility to the row at the same index in xg1 so both sides stay aligned. Above 1000 rows
    ''' on either grid, both grids are hidden during the loop and Abort is enabled.
    ''' </summary>
    Private Sub menshowD_Click(sender As Object, e As EventArgs) Handles menshowD.Click
        Dim temv As Boolean
        Dim index As Integer
        Dim cnt As Integer = 0
        Try
            Cursor.Current = Cursors.WaitCursor
            changing_row_visibility = True
            abort = False
            If xg0.DataRows.Count > 1000 Or xg1.DataRows.Count > 1000 Then
                xg0.Visible = False
                xg1.Visible = False
                comabort.Enabled = True
            End If
            For Each dr As Xceed.Grid.DataRow In xg0.DataRows
                If abort Then Exit For
                temv = dr.Cells(0).Tag <> "ok"
                dr.Visible = temv
                index = xg0.DataRows.IndexOf(dr)
                ' The bounds check skips the xg1 step when xg1 has fewer rows than xg0.
                If index >= 0 And index < xg1.DataRows.Count Then
                    xg1.DataRows(index).Visible = temv
                End If
                If temv Then cnt += 1
                ' Every 100th row (indexes 0, 100, 200 and so on), DoEvents lets an Abort click
                ' set the abort flag and the progress text is refreshed.
                If index Mod 100 = 0 Then
                    DoEvents()
                    ToolStripStatusLabel1.Text = "Finding rows. Processed " & CStr(index) & " of " & CStr(xg0.DataRows.Count) & " so far. Click Abort to halt"
                End If
            Next
        Catch ex As Exception
        Finally
            ' Always restores both grids, disables Abort and resets the abort flag. The count
            ' reports the rows shown so far, e.g. "Showing 12 of 5000 rows", even when the loop
            ' was aborted.
            changing_row_visibility = False
            xg0.Visible = True
            xg1.Visible = True
            comabort.Enabled = False

            abort = False
            ToolStripStatusLabel1.Text = "Showing " & CStr(cnt) & " of " & CStr(xg0.DataRows.Count) & " rows"
        End Try
        Cursor.Current = Cursors.Default
    End Sub
End Class
