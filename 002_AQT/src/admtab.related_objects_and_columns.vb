Imports Xceed.Grid.Editors
Partial Friend Class admtab
    Inherits System.Windows.Forms.Form

    '  current database

    Private gridLoading As Boolean
    ''' <summary>
    ''' Maps field name to the last value typed in an insertion cell. EditCanceled does nothing
    ''' while it is empty.
    ''' </summary>
    Private values As Dictionary(Of String, Object)
    ''' <summary>
    ''' When True, the next EditBegun restores each cell's IdleValue instead of seeding a new row.
    ''' It is set by a failed mandatory check and by the first cancel that has typed values.
    ''' </summary>
    Private IsCancellingRowInsert As Boolean
    ''' <summary>
    ''' True while EditCanceled pushes typed values back into the insertion row, so
    ''' CurrentColumnChanged adds no dropdown handler meanwhile.
    ''' </summary>
    Private insertionEdit As Boolean

    Private NewDatarow As Xceed.Grid.DataRow

#Region "Related Objects"

    Private Sub xglist1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xglist1.MouseDoubleClick
        Call xglist_dblclick(xglist1)
    End Sub

    Private Sub xglist2_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xglist2.MouseDoubleClick
        Call xglist_dblclick(xglist2)
    End Sub

    Private Sub xglist3_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xglist3.MouseDoubleClick
        Call xglist_dblclick(xglist3)
    End Sub
    Private Sub xglist4_GridLineBackColorChanged(sender As Object, e As EventArgs) Handles xglist4.GridLineBackColorChanged

    End Sub

    Private Sub xglist4_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xglist4.MouseDoubleClick
        Call xglist_dblclick(xglist4)
    End Sub

    Private Sub xglist5_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xglist5.MouseDoubleClick
        Call xglist_dblclick(xglist5)
    End Sub

    Private Sub xglist6_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles xglist6.MouseDoubleClick
        Call xglist_dblclick(xglist6)
    End Sub

    Private Sub commod0_Click(sender As Object, e As EventArgs) Handles commod0.Click
        ' Modificaton of related object - load in main form
        '   the current object
        Call modify_related_object(xglist0)
    End Sub

    Private Sub commod1_Click(sender As Object, e As EventArgs) Handles commod1.Click
        ' Modificaton of related object - load in main form
        '   the current object
        Call modify_related_object(xglist1)
    End Sub

    Private Sub commod2_Click(sender As Object, e As EventArgs) Handles commod2.Click
        ' Modificaton of related object - load in main form
        '   the current object
        Call modify_related_object(xglist2)
    End Sub

    Private Sub commod3_Click(sender As Object, e As EventArgs) Handles commod3.Click
        ' Modificaton of related object - load in main form
        '   the current object
        Call modify_related_object(xglist3)
    End Sub

    Private Sub commod4_Click(sender As Object, e As EventArgs) Handles commod4.Click
        ' Modificaton of related object - load in main form
        '   the current object
        Call modify_related_object(xglist4)
    End Sub

    Private Sub commod5_Click(sender As Object, e As EventArgs) Handles commod5.Click
        ' Modificaton of related object - load in main form
        '   the current object
        Call modify_related_object(xglist5)
    End Sub

    Private Sub commod6_Click(sender As Object, e As EventArgs) Handles commod6.Click
        ' Modificaton of related object - load in main form
        '   the current object
        Call modify_related_object(xglist6)
    End Sub

    Private Sub comdel0_Click(sender As Object, e As EventArgs) Handles comdel0.Click
        Call delete_relobj(0)
    End Sub

    Private Sub comdel1_Click(sender As Object, e As EventArgs) Handles comdel1.Click
        Call delete_relobj(1)
    End Sub

    Private Sub comdel2_Click(sender As Object, e As EventArgs) Handles comdel2.Click
        Call delete_relobj(2)
    End Sub

    Private Sub comdel3_Click(sender As Object, e As EventArgs) Handles comdel3.Click
        Call delete_relobj(3)
    End Sub

    Private Sub comdel4_Click(sender As Object, e As EventArgs) Handles comdel4.Click
        Call delete_relobj(4)
    End Sub

    Private Sub comdel5_Click(sender As Object, e As EventArgs) Handles comdel5.Click
        Call delete_relobj(5)
    End Sub

    Private Sub comdel6_Click(sender As Object, e As EventArgs) Handles comdel6.Click
        Call delete_relobj(6)
    End Sub

    Private Sub comnew0_Click(sender As Object, e As EventArgs) Handles comnew0.Click
        Call new_relobj(0)
    End Sub

    Private Sub comnew1_Click(sender As Object, e As EventArgs) Handles comnew1.Click
        Call new_relobj(1)
    End Sub

    Private Sub comnew2_Click(sender As Object, e As EventArgs) Handles comnew2.Click
        Call new_relobj(2)
    End Sub

    Private Sub comnew3_Click(sender As Object, e As EventArgs) Handles comnew3.Click
        Call new_relobj(3)
    End Sub

    Private Sub comnew4_Click(sender As Object, e As EventArgs) Handles comnew4.Click
        Call new_relobj(4)
    End Sub

    Private Sub comnew5_Click(sender As Object, e As EventArgs) Handles comnew5.Click
        Call new_relobj(5)
    End Sub

    Private Sub comnew6_Click(sender As Object, e As EventArgs) Handles comnew6.Click
        Call new_relobj(6)
    End Sub

#End Region

#Region "Columns Grid"

    ''' <summary>
    ''' Only rows the user adds get Tag "new". EditEnded colours those rows yellow in alt mode.
    ''' </summary>
    Private Sub xgcol_0_AddingDataRow(ByVal sender As Object, ByVal e As Xceed.Grid.AddingDataRowEventArgs) Handles xgcol_0.AddingDataRow
        ' Comments : After the seed row is used in the edit, during
        '   initial screen load (not loading)
        If loading_cols Then Exit Sub
        NewDatarow = e.DataRow
        NewDatarow.Tag = "new"
        NewDatarow.FitHeightToEditors = True
    End Sub
    Private Sub xgcol_0_CurrentRowChanged(ByVal sender As Object, ByVal e As EventArgs) Handles xgcol_0.CurrentRowChanged
        Call xgcol_rowchange(xgcol_0, 0)
    End Sub

    Private Sub comup_Click(sender As Object, e As EventArgs) Handles comup.Click
        Call xg_MoveRow(xgcol_0, True, "index", Nothing)
    End Sub
    Private Sub tsstatmsg_TextChanged(sender As Object, e As EventArgs) Handles tsstatmsg.TextChanged
        Call set_toolstrip_color(tsstatmsg)
        Call do_resize()
    End Sub
    Private Sub xgcol_0_CurrentCellChanged(sender As Object, e As EventArgs) Handles xgcol_0.CurrentCellChanged
        If xgcol_0.DataRows.Count < 1 Then Exit Sub
        If gridLoading Then Exit Sub

    End Sub
    Private Sub comdown_Click(sender As Object, e As EventArgs) Handles comdown.Click
        Call xg_MoveRow(xgcol_0, False, "index", Nothing)
    End Sub

#Region "Columns: grid events"

    Private Sub InsertionRow1_CellValueChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles InsertionRow1.CellValueChanged

        ' Comments : triggered after any change in the cell is detected, so
        '   it is safe to call the editor change detection routine, which
        '   in turn calls the business rules, etc.

        ' Parameters: sender, event
        ' 
        ' Return   : N/A
        Call xgcol_cell_changed(xgcol_0.CurrentCell)
    End Sub

    Private Sub InsertionRow1_EditBegun(sender As Object, e As EventArgs) Handles InsertionRow1.EditBegun

        ' Purpose  : load insertion row with some defaults
        '
        ' Inputs   : Sender, args
        '
        ' Outputs  : none
        '
        ' Comments : when the seeded row editing begins, load up the Mode choice
        '   from Tag, and copy some stuff from the previous row
        Dim parmobj As admparm
        Dim irow2 As Xceed.Grid.DataRow ' grid row
        Dim irow As Xceed.Grid.InsertionRow ' grid row
        Dim str1 As String ' string buffer
        Dim ncol As Integer
        Dim undoblk As Boolean, undoallow As Boolean
        Dim cell() As String
        Try
            ' initialize
            irow = TryCast(sender, Xceed.Grid.InsertionRow)
            If Me.IsCancellingRowInsert Then
                ' if the user is canceling an edit on a previously inserted row
                Dim cell2 As Xceed.Grid.InsertionCell

                ' except in the null_allow and type columns, reset all other cells to their
                '   original preinsert values.  We can trust the null_allow column to be correct, since
                '   there is no way (that I am aware of) to automatically generate something
                '   here - it is always set by the user
                For Each cell2 In irow.Cells
                    ' Cells without an IdleValue keep what they hold.
                    If cell2.IdleValue IsNot Nothing Then
                        cell2.Value = cell2.IdleValue
                    End If
                Next cell2

                ' if we are changing an alt file, set the null value
                If Mode = "alt" Then
                    irow.Cells(null_col).Value = "Y"
                End If

                ' After the restore, the null cell is forced to "Y" in alt mode and "N" in new
                ' mode. Any other Mode keeps the restored value.
                If Mode = "new" Then
                    irow.Cells(null_col).Value = "N"
                End If

            Else
                ' otherwise this is a new row insertion
                ' NOTE - we cant get the values of the previous row
                '   because the InsertionRow Index=0 can only accept data after it is
                '   dumped into the datagrid as row 1 or more, so we place all the changes into
                '   the datagrid and then adjust the sorting


                ' get the column types set up
                If Not irow Is Nothing Then

                    ' ReDim gives Count + 1 slots, 0 to Count. Type info is read one-based, so
                    ' grid cell 0 uses cell(1).
                    ReDim cell(xgcol_0.Columns.Count)
                    Call grid_coltype_info(xgcol_0, cell) ' since first row is now empty

                    ' set up a row by default

                    If xgcol_0.DataRows.Count <= 1 Then
                        ' if the column used to seed is empty, then set some defaults up
                        ncol = 0
                        ' store each unique parameter value
                        For Each parmobj In colobj(0).Parameters ' get the next column
                            ' ncol rises before use, so the third parameter fills grid cell 2 with
                            ' type info cell(3).
                            ncol = ncol + 1
                            str1 = adm_gen_sql_obj(db, parmobj.DefaultVal, colobj(0), undoblk, undoallow, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                            ' An empty generated default leaves the cell as it is.
                            If Not str1 = "" Then grid_set_cell_value(irow.Cells(ncol - 1), str1, cell(ncol))

                            ' set the type
                            If ncol - 1 = type_col Then
                                ' This runs after that cell's default is written, so the loop does
                                ' not overwrite what set_type_na puts there.
                                set_type_na(irow, Mode)
                            End If
                        Next parmobj ' scroll through all parmeter values for this attribute
                    Else
                        ' copy last row only if there is already data in the select grid
                        irow2 = xgcol_0.DataRows(xgcol_0.DataRows.Count - 2)

                        ' copy the row
                        irow.Cells(0).Value = "" ' set the index
                        ' The source is DataRows(Count - 2), so with 5 data rows, row 3 is copied.
                        ' Column 0 is blanked rather than copied so the new row does not take the
                        ' source's index.
                        For ncol = 1 To xgcol_0.Columns.Count - 1
                            irow.Cells(ncol).Value = irow2.Cells(ncol).Value
                        Next ncol

                        ' if we are changing an alt file, set the null value
                        If Mode = "alt" Then
                            irow.Cells(null_col).Value = "Y"
                        End If

                    End If
                End If

            End If

            ' Shown after both the restore path and the seeding path.
            tsstatmsg.Text = "Hit ENTER to add the new row"
        Catch ex As Exception
            ' Errors are reported, not rethrown, so editing goes on with whatever cells were
            ' already set.
            Call err_msg_simple("admtab > InsertionRow1_EditBegun: ", ex.Message, "")
        End Try

    End Sub

    Private Sub InsertionRow1_EditCanceled(sender As Object, e As EventArgs) Handles InsertionRow1.EditCanceled
        Try
            ' Nothing was typed, so there is nothing to restore and IsCancellingRowInsert stays as
            ' it is.
            If values.Count = 0 Then
                Return
            End If

            Dim row As Xceed.Grid.InsertionRow = TryCast(sender, Xceed.Grid.InsertionRow)
            ' This is a IsInRowEditing bug
            Me.insertionEdit = True

            Dim value As Object = Nothing
            ' The first cancel with typed values only sets the flag and drops them. The next
            ' EditBegun then restores the IdleValues.
            If Not Me.IsCancellingRowInsert Then
                ' BeginEdit on Delete Row
                Me.IsCancellingRowInsert = True
                values.Clear()
                Me.insertionEdit = False
                Return
            End If

            If row IsNot Nothing Then
                For Each key As String In values.Keys
                    If values.TryGetValue(key, value) Then
                        ' Keys are FieldName values recorded by insertionCell_LeavingEdit, so they
                        ' index the cells by name. Saving them as IdleValue lets a later cancel
                        ' bring them back.
                        CType(row.Cells(key), Xceed.Grid.InsertionCell).IdleValue = value
                    End If
                Next
            End If

            ' Assigning the WithEvents field moves its handlers to this row.
            Me.InsertionRow1 = row
            ' Commits the row with the IdleValues just set. values is then emptied so a following
            ' cancel returns early.
            Me.InsertionRow1.EndEdit()
            values.Clear()
            Me.insertionEdit = False
        Catch ex As Exception
            Call err_msg_simple("admtab > InsertionRow1_EditCanceled: ", ex.Message, "")
        End Try

    End Sub

    Private Sub InsertionRow1_EditEnded(sender As Object, e As EventArgs) Handles InsertionRow1.EditEnded
        ' Marks the new rows of the alt grid yellow after ending edit (new row)
        ' Manually setting black doesn't work
        Dim row As Xceed.Grid.DataRow
        If Mode <> "alt" Then Exit Sub
        For Each row In Me.xgcol_0.DataRows
            If row.Tag = "new" Then
                row.BackColor = System.Drawing.Color.Yellow
            End If
        Next
    End Sub

    Private Sub InsertionRow1_EndingEdit(sender As Object, e As ComponentModel.CancelEventArgs) Handles InsertionRow1.EndingEdit

        ' Purpose  : check for paramter value when inserting the seed row
        '
        ' Inputs   : Sender row, smap, db_connect (for checking)
        '
        ' Outputs  : status message if a mandatory value is missing
        '
        ' Comments : 
        '   1. check to see if the attribute paramter value has been check out
        '       in the database, if so complain about duplicate value on screen
        Dim str1 As String
        Dim irow2 As Xceed.Grid.InsertionRow ' grid row
        Dim irow As Xceed.Grid.DataRow ' grid row
        Dim maxidx As Short
        Dim zobj As admobj
        Dim zcell1 As Xceed.Grid.InsertionCell

        Try

            ' initialize
            irow2 = TryCast(sender, Xceed.Grid.InsertionRow)
            ' The grid's Tag holds its admobj, which the mandatory check uses.
            zobj = xgcol_0.Tag

            ' if mandatory values are not set, redisplay
            str1 = check_mandatory_grid_xg(xgcol_0, irow2, zobj, maxidx)

            ' A non-empty message means a mandatory value is missing. The flag is set before
            ' CancelEdit so the cancel handlers treat this as a cancel-restore.
            If Len(str1) > 0 Then
                ' revert to insertion row
                ' cancel the edit
                Me.IsCancellingRowInsert = True
                Call CType(sender, Xceed.Grid.InsertionRow).CancelEdit()

                ' put an error message in edit
                Me.tsstatmsg.Text = str1
                ' Exit Sub skips the reset at the end, so IsCancellingRowInsert stays True for the
                ' next EditBegun.
                Exit Sub
            Else
                ' update the values, positioning, et
                If irow2.Cells(0).Value Is Nothing Or irow2.Cells(0).Value = "" Then
                Else


                    ' reset the Idle values to null
                    ' NOTE - EndEdit() calls editcanceled if we do not do this
                    Me.IsCancellingRowInsert = False
                    ' With values empty, an EditCanceled raised by EndEdit returns at once.
                    values.Clear()

                    ' Null IdleValues leave these cells untouched by a later restore. The index
                    ' then becomes DataRows.Count - 1, so with 4 data rows the new row gets 3.
                    If Not irow2 Is Nothing Then
                        For Each zcell1 In irow2.Cells

                            zcell1.IdleValue = Nothing

                        Next zcell1
                    End If

                    ' get the new row index
                    irow2.Cells("index").Value = xgcol_0.DataRows.Count - 1

                End If

            End If

            Me.tsstatmsg.Text = ""

        Catch ex As Exception
            Call err_msg_simple("admtab > InsertionRow1_EndingEdit: ", ex.Message, "")
        End Try

        ' Runs after success or a caught error, never after the missing-value exit.
        Me.IsCancellingRowInsert = False

    End Sub
    ''' <summary>
    ''' Writes each left insertion cell's new value to the row at once and records it by field name
    ''' for EditCanceled.
    ''' </summary>
    Private Sub insertionCell_LeavingEdit(ByVal sender As Object, ByVal e As Xceed.Grid.LeavingEditEventArgs)
        Try
            Dim cell As Xceed.Grid.InsertionCell = TryCast(sender, Xceed.Grid.InsertionCell)

            If cell IsNot Nothing Then
                Me.InsertionRow1.Cells(cell.FieldName).Value = e.NewValue

                values(cell.FieldName) = e.NewValue
            End If
        Catch ex As Exception
            Call err_msg_simple("admtab > insertionCell_LeavingEdit: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' One-shot handler: it opens the dropdown, then removes itself so later activations of the
    ''' cell do not open it again.
    ''' </summary>
    Private Sub CellEditorManager_ActivatingControl(ByVal sender As System.Object, ByVal e As CellEditorEventArgs)
        Try
            If TypeOf (e.Control) Is Xceed.Editors.WinComboBox Then
                CType(e.Control, Xceed.Editors.WinComboBox).OpenDropDown()
            End If

            ' remove the event
            ' If you do not remove the event you can have further effects when not wanted
            RemoveHandler e.Cell.CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
        Catch ex As Exception
            Call err_msg_simple("admtab > CellEditorManager_ActivatingControl: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgcol_0_CurrentColumnChanged(sender As Object, e As EventArgs) Handles xgcol_0.CurrentColumnChanged
        Try
            If gridLoading Then Exit Sub
            If Me.insertionEdit Then Return

            ' Added only for insertion-row cells with a combo template. The handler removes itself
            ' on first activation.
            If TypeOf xgcol_0.CurrentCell.ParentRow Is Xceed.Grid.InsertionRow Then
                ' if you were using a ComboBox with a DrowDownList type
                ' display you could have it automatically open the DropDown like this
                If TypeOf xgcol_0.CurrentCell.CellEditorManager.TemplateControl Is Xceed.Editors.WinComboBox Then
                    AddHandler xgcol_0.CurrentCell.CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
                End If
            End If

        Catch ex As Exception
            Call err_msg_simple("admtab > xgcol_0_CurrentColumnChanged: ", ex.Message, "")
        End Try
    End Sub


    Private Sub SetSortingIndex(ByRef xg As Xceed.Grid.GridControl)
        ' Comments : sets the sort index to the current sort order for the
        '   currently active address master record
        Dim nrow As Integer
        Try
            ' Renumbers "index" to display order, so three rows get 0, 1 and 2 whatever they held
            ' before. An empty grid is left alone.
            For nrow = 0 To xg.DataRows.Count - 1
                CType(xg.DataRows(nrow), Xceed.Grid.CellRow).Cells("index").Value = CType(nrow, Object)
            Next nrow
        Catch ex As Exception
            Call err_msg_simple("admtab > SetSortingIndex: ", ex.Message, "")
        End Try
    End Sub

#End Region
#End Region
End Class
