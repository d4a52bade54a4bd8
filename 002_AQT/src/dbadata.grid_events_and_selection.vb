' Handles the dbadata form's data grid: row edits and deletes, grouping, keys and mouse, the
' optional filter row, and the selection status and context menus. EditBegun saves each cell's
' value in its Tag and the row's where clause in the row Tag. xgdata_UpdateRow and
' xgdata_BeforeDelete then build SQL with gen_changes_xg and send it through apply_changes, where
' a result of 0 means success. A row Tag of "*" makes these handlers step aside. Form-level flags
' such as upd_mode, fetching_data, colClick and m_fillingGrid decide which handlers act, and
' selection changes go through gridsel into ShowSelectionInfo and SetContextMenu.
Imports Xceed.Grid
Imports Xceed.Grid.Reporting

Partial Class dbadata
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills up to ten entries from sendto. Each entry with a non-empty descr makes entry k of s
    ''' visible, with that text, the default as its Checked state and the slot number in its Tag.
    ''' Entries with an empty descr are hidden, so both arrays must accept indexes 1 to 10.
    ''' </summary>
    Sub build_sendto()
        Dim k As Short
        For k = 1 To 10
            If Len(sendto(k).descr) > 0 Then
                s(k).Text = sendto(k).descr
                ' Converts the index to plain number text, so k = 3 gives the Tag "3".
                s(k).Tag = CStr(Val(CStr(k)))
                s(k).Visible = True
                s(k).Checked = sendto(k).default_Renamed
            Else
                s(k).Visible = False
            End If
        Next k
    End Sub
    Private Sub sgrel_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Does nothing outside update mode or while the row Tag is "*". Otherwise it clears the status
    ''' text and turns mencopy back on after EditBegun turned it off. Errors are reported under
    ''' "after_edit".
    ''' </summary>
    Private Sub unused_AfterCellEdit()
        On Error GoTo L0
        If upd_mode = False Then Exit Sub
        If get_obj_value(xgData.CurrentRow.Tag) = "*" Then Exit Sub   'we're just adding - the last row will run the update
        If is_modified_row() Then  'row has been modified
        Else
        End If
        ToolStripStatusLabel1.Text = ""
        mencopy.Enabled = True
        Exit Sub
L0:
        err_msg_simple("after_edit", Err.Description, "")
    End Sub
    Private Sub dataRowTemplate1_EditCanceled(sender As System.Object, e As System.EventArgs) Handles dataRowTemplate1.EditCanceled
        ' Only the status text reacts to a cancelled edit; the row keeps its Tags.
        ToolStripStatusLabel1.Text = "Row update cancelled"
        If TypeOf (sender) Is Xceed.Grid.DataRow Then
            Dim dro As Xceed.Grid.DataRow = sender
        End If
    End Sub

    Private Sub dataRowTemplate1_EditEnded(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.EditEnded
        Try
            ' Turns off meneby, which EditBegun turned on while a row is in edit mode. Any
            ' exception is ignored.
            meneby.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub xgData_GroupAdded(sender As Object, e As Xceed.Grid.GroupAddedEventArgs) Handles xgData.GroupAdded
        Try
            ' Only a non-empty group_header_text replaces the title format of each new group's
            ' first header row. The style flag below is set unless that step throws.
            If group_header_text <> "" Then
                Dim HeaderRow As Xceed.Grid.GroupManagerRow = e.Group.HeaderRows(0)
                HeaderRow.TitleFormat = group_header_text
            End If
            grid_style_changed = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub xgData_GroupingUpdated(sender As Object, e As EventArgs) Handles xgData.GroupingUpdated
        ' Ignored while the form loads. After regrouping, the selection is reset and the expand
        ' buttons are refreshed, and ApplyGroupCalc runs only when at least one group exists.
        If loading_form Then Exit Sub
        Try
            If gridsel IsNot Nothing Then gridsel.ResetSelection()
            show_expand_buttons()
            If xgData.Groups.Count > 0 Then
                ApplyGroupCalc()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub unused_xgdata_AfterUpdate(ByVal dr As Xceed.Grid.DataRow)
        On Error GoTo L0
        ' Rows tagged "*" are left untouched. Otherwise the row Tag is cleared and every cell that
        ' already has a Tag gets its current value as the new baseline.
        If get_obj_value(dr.Tag) = "*" Then Exit Sub
        'save updated data
        dr.Tag = ""
        For Each cell As Xceed.Grid.Cell In CType(dr, CellRow).Cells
            If cell.Tag IsNot Nothing Then
                cell.Tag = cell.Value
            End If
        Next
        Exit Sub
L0:
        err_msg_simple("after_update", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Returns True only when the row has been taken off the grid. A missing row or a row that is
    ''' not a DataRow returns False.
    ''' </summary>
    Private Function xgdata_BeforeDelete(ByVal r As Xceed.Grid.Row) As Boolean
        'row is being deleted
        On Error GoTo L0
        Dim b = False
        If r Is Nothing Then Return b
        If TypeOf r Is Xceed.Grid.DataRow = False Then Return b
        Dim dr As Xceed.Grid.DataRow = r
        '12-12-2019
        If is_external_file Then
            xgData.DataRows.Remove(dr)
            Return True
        End If
        Dim msg As String = ""
        ' Exit Function here returns False, the Boolean default, so the row stays on the grid.
        If do_not_delete Then Exit Function     'this is set when a file is being deleted before a new one is written

        '12/31/2016 following never gets executed. A new row is never added after a row is edited
        'get_obj_value(df.SGData.CurrentRow.tag) = "*" indicates we are updating (not adding) a row
        'the SGData.Rows.Count >= beginning_number_of_rows theoretically means a row was added
        If get_obj_value(dr.Tag) = "*" Then     'we're trying to delete a new row
            xgData.DataRows.Remove(dr)
            Return True
        End If
        ' Stores the where clause in the row Tag before the delete SQL is built, the same place
        ' EditBegun keeps it.
        dr.Tag = gen_where(dr)
        update_sql = gen_changes_xg(dr, "delete", msg)
        ' The delete prompt option decides whether the user confirms. Any non-zero result keeps
        ' the row and returns False.
        If apply_changes(update_sql, "delete", opt.edit_prompt_delete.value, True, msg, False, True) = 0 Then
            'update successful; remove this line from the grid
            'df.SGData.DeleteLine blows out the respective edit events plus it screws up the grid control. Deleted rows are left on the grid
            'remove does not affect the order of the other events
            xgData.DataRows.Remove(dr)

            'bring back into view? soon as you click on a cell it goes back to its position
            Return True
        Else

            Return False
        End If
        Exit Function
L0:
        ' On a runtime error the row is kept and False is returned.
        err_msg_simple("before_delete", Err.Description, "")
        Return b
    End Function

    Private Sub dataRowTemplate1_EditBegun(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.EditBegun
        On Error GoTo L0
        Dim j As Short
        Dim msg As String

        ' Nothing is recorded while data is being fetched, outside update mode, during a paste,
        ' for external files, or for rows already tagged "*".
        If fetching_data Then Exit Sub
        If upd_mode = False Then Exit Sub
        If PasteRows = True Then Exit Sub
        If TypeOf (sender) Is Xceed.Grid.DataRow = False Then Exit Sub
        If is_external_file Then Exit Sub
        Dim dr As Xceed.Grid.DataRow = sender
        If get_obj_value(dr.Tag) = "*" Then Exit Sub    'currently updating a row
        'open key error; error until fix is in 2.6.1.8
        'This next code ensures the user doesn't update the row with all the columns present (beginning_col = 1) if the AddNew process is not working
        For j = 1 To ind_num
            ' colno is a form-level field, so later code sees the last key column checked here.
            colno = key_column(j).Index
            If dr.Cells(colno).Value Is Nothing = False Then
                If dr.Cells(colno).Value.ToString = "(auto)" Then
                    If getautoval_xg(colno) = True Then
                        MsgBox("You must Refresh your data (F5) before you can edit this row", MsgBoxStyle.OkOnly)
                        If xgData.CurrentCell.IsBeingEdited Then xgData.CurrentCell.LeaveEdit(False)
                        Exit Sub
                    End If
                End If
            End If
        Next j
        ' Each cell's Tag keeps its value from the start of the edit, the baseline that
        ' unused_xgdata_AfterUpdate later replaces.
        For Each cel As Xceed.Grid.Cell In CType(dr, CellRow).Cells
            cel.Tag = cel.Value
        Next
        dr.Tag = gen_where(dr)   'this is the where clause for the the table in the grid whose columns are updated
        'the update sql will be automatically generated by the editbegun event
        'then when enter is pressed
        msg = "Hit Enter to update the row or F12 to cancel"
        ToolStripStatusLabel1.Text = msg
        ' Copy stays off and end-edit stays on until EditEnded or unused_AfterCellEdit switch them
        ' back.
        mencopy.Enabled = False
        meneby.Enabled = True  'end editmode allowed
        Exit Sub
L0:
        err_msg_simple("before_edit", Err.Description, "")

    End Sub
    ''' <summary>
    ''' Returns True when the row needs no further action. A row tagged "*" returns True at once,
    ''' and empty SQL means nothing changed.
    ''' </summary>
    Private Function xgdata_UpdateRow(ByVal dr As Xceed.Grid.DataRow, ByRef CancelEdit As Boolean) As Boolean
        On Error GoTo L0
        Dim b = False
        Dim i As Short
        Dim msg As String = ""
        Dim do_cancel_edit As Boolean = False
        If get_obj_value(dr.Tag) = "*" Then Return True 'update is already in progress
        do_cancel_edit = opt.edit_prompt_update.value
        update_sql = gen_changes_xg(dr, "update", msg)
        If update_sql = "" Then
            b = True
            ToolStripStatusLabel1.Text = "Row not changed"
        Else
            ' The update prompt option is passed as the flag that lets the user cancel.
            i = apply_changes(update_sql, "update", do_cancel_edit, False, msg, False, True)
            If i = 0 Then
                'data was inserted or updated; checks in the data module cannot find a dup with the dup key
                b = True
                CancelEdit = False
            Else
                b = False
                ' Only a result of 1 asks the grid to cancel the edit. For example, 1 gives False
                ' with CancelEdit True, and 2 gives False with CancelEdit False.
                CancelEdit = i = 1
            End If

        End If
        Return b

        Exit Function
L0:
        err_msg_simple("before_upd", Err.Description, "")
        Return b
    End Function
    Private Sub xgData_GotFocus(sender As Object, e As EventArgs) Handles xgData.GotFocus
        On Error Resume Next
        ' Related buttons are set again on focus only when show_related is on. Errors are ignored.
        If show_related Then  'set relations if they were not set (would occur if there are no related pages
            set_buttons()

        End If
    End Sub

    Private Sub xgData_KeyDown(sender As Object, e As KeyEventArgs) Handles xgData.KeyDown
        ' Keys are ignored while a column header click is active.
        If colClick Then Exit Sub
        On Error Resume Next  'all it takes is one error or warning and the key is lost
        If xgData.CurrentCell Is Nothing Then Exit Sub
        If My.Computer.Keyboard.AltKeyDown = False Then
            If My.Computer.Keyboard.ShiftKeyDown = False Then
                ' Key codes 46 to 90 (Delete, digits and letters) without Alt or Shift show the
                ' edit-mode hint in view mode. For example, "A" (65) shows it.
                If e.KeyCode > 45 And e.KeyCode < 91 And upd_mode = False Then
                    MsgBox("Note: if you want to update the row, hit Edit Data->Edit Mode (or Ctrl-E)", MsgBoxStyle.OkOnly)
                End If
            End If
        End If
        ' Delete outside cell editing runs the row delete menu only in update mode and only when
        ' the options allow deleting.
        If e.KeyCode = Keys.Delete And xgData.CurrentCell.IsBeingEdited = False Then
            If upd_mode = True And opt.edit_allow_delete.value Then menerdel_Click(menerdel, New System.EventArgs)
        End If
        ' Ctrl+Home and Ctrl+End set scrolling, so CurrentCellChanged treats Ctrl as navigation
        ' rather than a Ctrl-click.
        If My.Computer.Keyboard.CtrlKeyDown = True Then
            If e.KeyCode = Keys.End Then
                scrolling = True
            End If
            If e.KeyCode = Keys.Home Then
                scrolling = True
            End If
        End If
    End Sub

    Private Sub xgData_MouseDown(sender As Object, e As MouseEventArgs) Handles xgData.MouseDown
        Dim snm As Boolean   'single cell selected
        Dim k As Short
        On Error GoTo L0
        ' An empty grid still offers the row menu on right-click, shown at the click point.
        If xgData.DataRows.Count = 0 And e.Button = MouseButtons.Right Then
            xgData.ContextMenuStrip = conrowopt
            conrowopt.Show(sender, e.Location)
            Exit Sub
        End If
        If xgData.CurrentCell Is Nothing Then Exit Sub
        If statinfo2.Visible Then statinfo2.Visible = False
        ' Right-click chooses the context menu. A column click gets ConColOpt, a single cell gets
        ' cone in update mode or conrowopt in view mode, and a multi-cell selection gets
        ' conselmult.
        If e.Button = MouseButtons.Right Then
            If colClick Then
                xgData.ContextMenuStrip = ConColOpt
                Exit Sub
            End If

            If gridsel.SingleCellSelected Then snm = True
            'this is the best menu that can be invoked from the grid
            If snm Then
                If upd_mode Then
                    menecopy.Visible = False
                    _mened_2.Visible = True
                    If xgData.CurrentCell IsNot Nothing Then menefr.Checked = xgData.CurrentColumn.Fixed
                    xgData.ContextMenuStrip = cone
                Else
                    ' Without a valid row number, the view-mode single-cell menu is not set up.
                    If rowno < 1 Then Exit Sub
                    'set focus on the current cell for menu paste to work
                    xgData.Focus()
                    'do this every time so it gets reset

                    If xgData.CurrentCell.Value IsNot Nothing Then
                        ' Nine is the length of "<aqtfile>", so the file-copy item shows only for
                        ' values that start with that marker. A null value leaves its visibility
                        ' as it was.
                        mencopyfile.Visible = Strings.Left(xgData.CurrentCell.Value.ToString, 9) = "<aqtfile>"
                    End If
                    _menfr_0.Checked = xgData.CurrentColumn.Fixed
                    xgData.ContextMenuStrip = conrowopt
                End If
            Else
                ' For a selection within one column, the column index and its type are worked out,
                ' and the SQL is split first if that has not been done yet.
                If gridsel.GetStartCol = gridsel.GetEndCol Then
                    datacolno = xgData.Columns.IndexOf(xgData.CurrentColumn)
                    If Not sql_done_split Then splitup_sql()
                    Dim t As Short = datacolno
                    k = getcoltype_xg(t)
                    mencellsum.Visible = True
                End If
                mencellsum.Visible = True   '8-21-2019
                ' Deleting several rows is offered only in update mode.
                mendelm.Visible = upd_mode
                xgData.ContextMenuStrip = conselmult
            End If
        End If
        Exit Sub
L0:
        err_msg_simple("sd_md", Err.Description, "")
    End Sub

    Private Sub statinfo_PanelClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statinfo1.Click, statinfo2.Click, statinfo3.Click, statinfo4.Click, statinfo5.Click, statinfo6.Click, statinfo7.Click
        Dim lbl As ToolStripStatusLabel = eventSender
        Dim s As String
        ' When the clicked label and qinfo.sql agree under clean_text with 40, the full qinfo.sql
        ' is shown instead of the label text.
        If clean_text(lbl.Text, 40) = clean_text(qinfo.sql, 40) Then
            s = qinfo.sql
        Else
            s = lbl.Text
        End If
        msg_box(s, Me, "View Detail", True)
    End Sub
    Private Sub ToolStripStatusLabel1_Click(sender As Object, e As EventArgs) Handles ToolStripStatusLabel1.Click
        ' Only status texts longer than 40 characters open in the detail box.
        If Len(ToolStripStatusLabel1.Text) > 40 Then
            msg_box(ToolStripStatusLabel1.Text, Me, "View Detail", True)
        End If
    End Sub
    Private Sub init_collist_array(ByRef ca As collist_type)
        ' The ByRef argument lets a Nothing caller variable receive the new instance before its
        ' fields are reset.
        If ca Is Nothing Then ca = New collist_type
        ca.colname = ""
        ca.shown_Renamed = False    'init the array
    End Sub

    Private Sub ts_MouseDown(sender As Object, e As MouseEventArgs) Handles ts.MouseDown
        If e.Button = MouseButtons.Right Then
        End If
    End Sub
    Private Sub menfilt_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menfilt.Click, menfilter.Click
        ' Both filter menu items lead to the query dialog.
        menquery_Click(eventSender, eventArgs)
    End Sub
    Private Sub menreport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menreport.Click
        Dim reportStylesDirectoryPath As String
        Dim reportForm As GenerateReportForm

        Try
            ' Unlicensed copies show a message and stop before any report form is built.
            If ModLicense.IsLicensed = False Then
                MsgBox(unreg2)
                Exit Sub
            End If

            ' The report style folder comes from the option when it is set. Otherwise it is
            ' "ReportStyles" beside the executable.
            If opt.report_styles_directory.value <> "" Then
                reportStylesDirectoryPath = opt.report_styles_directory.value
            Else
                reportStylesDirectoryPath = file_dir(Application.ExecutablePath) & "ReportStyles"

            End If

            reportForm = New GenerateReportForm(xgData, reportStylesDirectoryPath)
            reportForm.ShowDialog()
            reportForm.Dispose()

        Catch Ex As Exception
            MsgBox("Cannot run report" & vbCrLf & Ex.Message)

        End Try
    End Sub
    Private Sub menfilterrow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menfilterrow.Click
        ' Flips the filter-row flag, then rebuilds or removes the row to match.
        m_showGridFilter = Not m_showGridFilter
        Me.FilterRow()

    End Sub

    Private Sub FilterRow()
        Dim k As Integer
        Dim fr_exists = False
        Dim fr As New FilterRow
        Dim txt_exists As Boolean
        ' When showing the filter row, the text row is removed first while remembering whether it
        ' existed, then put back after the filter row and style are in place.
        If m_showGridFilter Then
            GridRemoveTextRow(xgData, True, m_textrow, txt_exists)
            If m_filterRow Is Nothing Then
                AddFilterRow(xgData)
            End If
            ' Every FilterRow in the fixed headers is made editable and visible, and the style is
            ' applied again after its filters are filled. A stylesheet name selects "AQT1",
            ' otherwise the default style is used.
            For k = 0 To xgData.FixedHeaderRows.Count - 1
                If TypeOf (xgData.FixedHeaderRows(k)) Is FilterRow Then
                    xgData.FixedHeaderRows(k).ReadOnly = False
                    xgData.FixedHeaderRows(k).Visible = True
                    m_filterRow.FillFilters()
                    If stylesheet <> "" Then
                        GridApplyStyle(xgData, stylesheet, "AQT1")
                    Else
                        GridApplyStyle(xgData)
                    End If
                End If
            Next
            If txt_exists Then SetTextRow(xgData, Nothing, m_textrow, True)
        Else
            'don't work with criteria_done_at(db) - remove it from the right click menu and the
            ' tool menu
            For Each MyRow As Xceed.Grid.Row In xgData.FixedHeaderRows
                If TypeOf (MyRow) Is FilterRow Then
                    fr_exists = True
                    fr = MyRow
                End If
            Next
            If fr_exists Then
                xgData.FixedHeaderRows.Remove(fr)
                m_filterRow = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs between BeginInit and EndInit with m_fillingGrid set, so cell_ValueChanged ignores
    ''' changes made while the row is built.
    ''' </summary>
    Private Sub AddFilterRow(ByRef xg As Xceed.Grid.GridControl)
        Dim FilterRowIsAdded = False
        Dim FilterRowPosition As Integer = 0
        xg.BeginInit()
        m_fillingGrid = True
        m_filterRow = New FilterRow()
        m_filterRow.Height = 32
        ' The filter row goes just above the first InsertionRow. Without one it goes at Count - 1,
        ' so with two fixed header rows it lands at index 1.
        For k As Short = 0 To xgData.FixedHeaderRows.Count - 1
            Dim element As Xceed.Grid.Row = xgData.FixedHeaderRows(k)
            If TypeOf (element) Is Xceed.Grid.InsertionRow Then
                FilterRowIsAdded = True
                FilterRowPosition = k
                Exit For
            End If
        Next
        If FilterRowIsAdded = True Then
            xg.FixedHeaderRows.Insert(FilterRowPosition, m_filterRow)
        Else
            xg.FixedHeaderRows.Insert(xgData.FixedHeaderRows.Count - 1, m_filterRow)
        End If

        m_filterRow.Font = New System.Drawing.Font(m_filterRow.Font, FontStyle.Regular) 'make font not bold
        ' Removing each handler before adding it keeps a single subscription when the filter row
        ' is added again.
        RemoveHandler CType(xg.DataRowTemplate, Xceed.Grid.CellRow).EditEnded, AddressOf DataRowTemplate_EditEnded
        AddHandler CType(xg.DataRowTemplate, Xceed.Grid.CellRow).EditEnded, AddressOf DataRowTemplate_EditEnded
        For Each cell As Xceed.Grid.Cell In CType(xg.DataRowTemplate, Xceed.Grid.CellRow).Cells
            RemoveHandler cell.ValueChanged, AddressOf cell_ValueChanged
            AddHandler cell.ValueChanged, AddressOf cell_ValueChanged
        Next

        xg.EndInit()
        ' Filters are filled only after EndInit, once the grid layout is complete.
        m_filterRow.FillFilters()
        RemoveHandler xg.GroupingUpdated, AddressOf GroupingUpdated
        ' This handler is separate from xgData_GroupingUpdated and reapplies the filters after
        ' each regrouping.
        AddHandler xg.GroupingUpdated, AddressOf GroupingUpdated
        m_fillingGrid = False
    End Sub

    Private Sub GroupingUpdated(sender As Object, e As EventArgs)
        If m_filterRow Is Nothing Then Exit Sub
        m_filterRow.ApplyFilters()

    End Sub


    Private Sub DataRowTemplate_EditEnded(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_filterRow Is Nothing Then Exit Sub
        ' Reapplies the filters after a row edit ends, so edited values are filtered at once. It
        ' does nothing without a filter row.
        m_filterRow.ApplyFilters()
    End Sub
    Private Sub cell_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'update the column filter
        If m_fillingGrid = True Then Exit Sub
        If m_filterRow Is Nothing Then Exit Sub
        Dim cel As Xceed.Grid.Cell = sender
        Dim fc As FilterCell
        ' Only a FilterCell whose field name matches the changed cell gets its list refreshed.
        fc = IIf(TypeOf (m_filterRow.Cells(cel.FieldName)) Is FilterCell, m_filterRow.Cells(cel.FieldName), Nothing)
        If fc IsNot Nothing Then fc.FillFilterList()

    End Sub
    Private Sub xgData_CurrentCellChanged(sender As Object, e As EventArgs) Handles xgData.CurrentCellChanged
        Dim i, maxrow As Integer
        Dim have_sel As Boolean  'we did a sel which messes with shift-click stuff
        ' Does nothing while a layout is applied or data is fetched. Otherwise ReadOnly follows
        ' upd_mode on every cell change.
        If applyingLayout Then Exit Sub
        If fetching_data Then Exit Sub
        If upd_mode Then
            xgData.ReadOnly = False
        Else
            xgData.ReadOnly = True
        End If

        If colClick Then
            gridsel.StartSel()
            Exit Sub
        End If
        If TypeOf (xgData.CurrentRow) Is FilterRow Then Exit Sub
        If xgData.CurrentCell Is Nothing Then Exit Sub
        have_sel = False
        If upd_mode Then
            ' After a row is added, the data row with the highest index is brought into view once
            ' and the flag is cleared. maxrow starts at 0.
            If RowAdded Then
                'For autonumber field
                For Each rowx As Xceed.Grid.DataRow In xgData.DataRows
                    i = rowx.Index
                    If i > maxrow Then maxrow = i
                Next
                xgData.DataRows(maxrow).BringIntoView()
                RowAdded = False
            End If
        End If
        ' In the insertion row only the current cell is shaded light gray and the others are
        ' reset, then a new selection starts.
        If TypeOf (xgData.CurrentRow) Is Xceed.Grid.InsertionRow Then
            For Each cel As Xceed.Grid.Cell In InsertionRow1.Cells
                cel.ResetBackColor()
                If cel.IsCurrent Then cel.BackColor = Color.LightGray
            Next
            gridsel.StartSel()
            Exit Sub
        End If
        If TypeOf (xgData.CurrentRow) Is Xceed.Grid.DataRow Then    'reverse the gridsel.startsel(xgdata.currentdataindex)
            If gridsel IsNot Nothing Then
                ' Shift extends the selection to this cell. Ctrl without Ctrl+Home/End clears the
                ' current row and shows the Shift hint. Any other move starts a new selection.
                If My.Computer.Keyboard.ShiftKeyDown = True Then
                    gridsel.EndSelection()
                Else
                    If My.Computer.Keyboard.CtrlKeyDown And scrolling = False Then
                        have_sel = True
                        xgData.CurrentRow = Nothing
                    Else
                        gridsel.StartSel()

                    End If
                End If
            End If
            If upd_mode Then
                For Each cel As Xceed.Grid.Cell In InsertionRow1.Cells
                    cel.ResetBackColor()
                Next
            End If
            statmsg.Visible = True
            ShowSelectionInfo(xgData, gridsel)
            If have_sel Then ToolStripStatusLabel1.Text = "Note: use Shift to select a range of cells"
            ' Remembers the current column index for other form code.
            currCellIndex = xgData.CurrentColumn.Index
        End If
    End Sub
    Private Sub ShowSelectionInfo(ByVal xg As Xceed.Grid.GridControl, grdSel As GridSelection)
        Dim valflag As Boolean
        Try
            If grdSel Is Nothing Then Exit Sub
            ' A single cell hides the sum panel. When sc.Panel2Collapsed is True and the grid is
            ' in view mode, a hint is shown. For example, a trimmed value of 31 characters gives
            ' the double-click hint instead of the F2 hint.
            If grdSel.SingleCellSelected Then
                statinfo2.Text = ""
                statinfo2.Visible = False
                If sc.Panel2Collapsed = True Then
                    Dim str As String, msg As String
                    If upd_mode = False Then ToolStripStatusLabel1.Text = ""  'we're in view mode, set it. if in upd mode, the update msg
                    Dim cell As Xceed.Grid.Cell = xgData.CurrentCell
                    msg = "To view a row in detail hit F2, or right-click for other options"
                    If cell IsNot Nothing Then
                        If cell.Value IsNot Nothing Then
                            str = cell.Value.ToString
                            If Len(Trim(str)) > 30 Then   '11-21-2003
                                msg = "Double-click to view the value in detail"
                            End If
                        End If
                    End If
                    If upd_mode = False Then ToolStripStatusLabel1.Text = msg
                End If
            Else
                ToolStripStatusLabel1.Text = grdSel.GetSelectionMessage
                ' SumCells sets valflag, so the sum panel appears only when it reports numeric
                ' values.
                statinfo2.Text = "Sum=" & grdSel.SumCells(valflag, xg).ToString
                statinfo2.Visible = valflag
            End If
            SetContextMenu(xg, grdSel)  'context menu set here based on single cell or multiple cells were selected
        Catch ex As Exception
            err_msg_simple("dabdata > ShowSelectionInfo: ", ex.Message, "")
        End Try
    End Sub
    Private Sub SetContextMenu(ByVal xg As Xceed.Grid.GridControl, grdSel As GridSelection)
        Try
            If grdSel Is Nothing Then Exit Sub
            If xg Is Nothing Then Exit Sub
            ' Other grids get the related menus ConRel or conselMultRel instead of this grid's
            ' menus. A column click on this grid always gets ConColOpt.
            Dim IsMyGrid As Boolean = Object.Equals(xg, xgData)
            If IsMyGrid And colClick Then
                xgData.ContextMenuStrip = ConColOpt
                Exit Sub
            End If
            If grdSel.SingleCellSelected Then
                If IsMyGrid = True Then
                    If upd_mode Then
                        xg.ContextMenuStrip = cone
                    Else
                        xg.ContextMenuStrip = conrowopt
                    End If
                Else
                    xg.ContextMenuStrip = ConRel
                End If
            Else
                If IsMyGrid Then
                    xg.ContextMenuStrip = conselmult
                Else
                    xg.ContextMenuStrip = conselMultRel
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SelectRow(ByVal xg As Xceed.Grid.GridControl, grdSel As GridSelection)
        ' Keeps the selected rows and widens the columns from 0 to the last displayable one, so
        ' five displayable columns give 0 to 4.
        gridsel.SetSelection(gridsel.GetStartRow, gridsel.GetEndRow, CType(0, Integer), CType(xgData.Columns.DisplayableColumnCount - 1, Integer))
        ShowSelectionInfo(xg, grdSel)
    End Sub
    Private Sub SelectAll(ByVal xg As Xceed.Grid.GridControl, grdSel As GridSelection)
        grdSel.SelectAll()
        ShowSelectionInfo(xg, grdSel)
        Exit Sub

    End Sub

    Private Sub SelectCol(ByVal xg As Xceed.Grid.GridControl, grdSel As GridSelection)
        Try
            ' Keeps the selected columns and spans every data row. With no rows the end row passed
            ' is -1, and any exception is ignored.
            gridsel.SetSelection(CType(0, Integer), CType(xgData.DataRows.Count - 1, Integer), gridsel.GetStartCol, gridsel.GetEndCol)
            ShowSelectionInfo(xg, grdSel)
        Catch ex As Exception

        End Try
    End Sub
    Private Function SumCells_unused_now_in_gridsel(ByRef hasvals As Boolean, ByVal xg As Xceed.Grid.GridControl) As Double
        ' Always returns 0 and leaves hasvals unchanged.
        SumCells_unused_now_in_gridsel = 0
        Exit Function
    End Function
    Private Sub CopyXG(ByVal xg As Xceed.Grid.GridControl, grdSel As GridSelection)
        ' Does nothing for an empty grid. When export is disabled for db, SetSelectionCurrent
        ' resets the selection before copying.
        If xg.DataRows.Count < 1 Then Exit Sub
        If opt.DisableExport(db) Then grdSel.SetSelectionCurrent()
        do_copy_new_xg(xg, ToolStripStatusLabel1, Me, False, grdSel)
    End Sub
End Class
