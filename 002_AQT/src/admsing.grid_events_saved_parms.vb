' Handles grid editing, row moves and saved parameters for the admsing form. The three grids xg0,
' xg1 and xg2 send BeginningEdit to cell_value_before_edit, which stores the row, the column and
' the old text in form fields. They send CellValueChanged to cell_value_changed, which compares
' the new value with that old text to flag edited rows, fills defaults into new rows and refreshes
' read-only cells. Row moves swap cell values and tags between neighbouring rows instead of moving
' the rows themselves. Saved parameters go in a text file with one line per object, in the form
' fullname,id="value",...; SaveParms replaces that object's line and GetSavedParms reads it back
' through SetSavedParms.
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms.Edit
Imports Xceed.Grid

Partial Friend Class admsing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row and column captured by cell_value_before_edit when an edit begins.
    ''' </summary>
    Private before_rowno As Xceed.Grid.DataRow
    Private before_colno As Xceed.Grid.Column

    ''' <summary>
    ''' Cell text from before the current edit; cell_value_changed compares against it to decide
    ''' whether an existing row really changed.
    ''' </summary>
    Private before_val As String

    ''' <summary>
    ''' Swaps the current row with the row above or below by exchanging every cell value and the
    ''' Tag, then makes the other row current so the selection follows the data. For example, with 3
    ''' rows, moving down from index 2 exits because 2 &gt;= 3-1, and moving up from index 0 exits
    ''' because 0 &lt; 1.
    ''' </summary>
    Private Sub moveupdown(ByVal xg As Xceed.Grid.GridControl, ByVal moveup As Boolean)
        Dim ii As Short
        Dim d1, d2 As Xceed.Grid.DataRow
        Dim data_cnt, dat As Short
        data_cnt = xg.Columns.Count
        d1 = xg.CurrentRow
        If d1 Is Nothing Or data_cnt = 0 Then Exit Sub
        ii = d1.Index
        If moveup Then
            If ii < 1 Then Exit Sub
            d2 = xg.DataRows(ii - 1)
        Else
            If ii >= xg.DataRows.Count - 1 Then Exit Sub
            d2 = xg.DataRows(ii + 1)
        End If
        ' The array has data_cnt+1 slots and slot 0 is unused, so temp(dat) holds column dat-1.
        Dim temp(data_cnt) As String
        Dim temptag As String
        temptag = d1.Tag
        For dat = 1 To data_cnt
            temp(dat) = d1.Cells(dat - 1).Value
        Next
        d1.Tag = d2.Tag
        d2.Tag = temptag
        For dat = 1 To data_cnt
            d1.Cells(dat - 1).Value = d2.Cells(dat - 1).Value
            d2.Cells(dat - 1).Value = temp(dat)
        Next
        xg.CurrentRow = d2
        ' When the first section has style "fk", the fk grid is rebuilt after the swap so it shows
        ' the new order.
        If adm.sections.Count = 0 Then Exit Sub
        If CType(adm.sections(1), admsection).style = "fk" Then fk_redo_grid()
    End Sub

    Private Sub comdown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdown.Click
        moveupdown(xgindcol, False)

    End Sub

    ''' <summary>
    ''' Enables up only off the first row and down only off the last row, so a single-row grid
    ''' disables both.
    ''' </summary>
    Private Sub xgindcol_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgindcol.CurrentRowChanged
        Dim rowno As Short
        If xgindcol.CurrentRow Is Nothing Then Exit Sub
        rowno = CType(xgindcol.CurrentRow, Xceed.Grid.DataRow).Index
        comup.Enabled = rowno > 0
        comdown.Enabled = rowno < xgindcol.DataRows.Count - 1
    End Sub



    Private Sub xgcols_MouseDoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles xgcols.MouseDoubleClick
        ' A double-click on the column list acts as the Add button, but only while the index view
        ' is shown and the button is visible.
        If indexdisplay And comindadd.Visible Then comindadd_Click(comindadd, New System.EventArgs())
    End Sub

    Private Sub xgindcol_MouseDoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles xgindcol.MouseDoubleClick
        If comindrem.Visible Then comindrem_Click(comindrem, New System.EventArgs())
    End Sub

    Private Sub xgcols_drt_EditEnded(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles xgcols_drt.EditEnded
        ' Make sure parameter is marked as changed if values updated in the details view
        On Error GoTo err_
        Dim ip As Short
        If adm Is Nothing Then Exit Sub
        If view_display Then
            ' ec.Tag holds the parameter number as text; the parameter is marked as changed only
            ' when ParmOK accepts that number.
            ip = Val(ec.Tag)
            If adm.ParmOK(ip) Then
                CType(adm.Parameters(ip), admparm).changed = True
            End If
        End If
        Exit Sub
err_:
        err_msg_simple("sgcols_ae", Err.Description, "")
    End Sub


    Private Sub statm_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles statm.TextChanged
        set_toolstrip_color(statm)
        ' statmsgheight caches the last status height, so a text change that keeps the same height
        ' skips the relayout.
        If statmsgheight = statm.Height Then Exit Sub
        statmsgheight = statm.Height
        do_resize()
    End Sub

    Private Sub xg0_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg0.Enter

    End Sub

    Private Sub xg1_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg1.CurrentRowChanged
        If xg1 Is Nothing Then Exit Sub
        If xg1.CurrentRow Is Nothing Then Exit Sub    ' May occur after populate grid if xg1 was empty
        ' The delete button caption is maintained only in "new" mode.
        If Mode <> "new" Then Exit Sub
        Dim s As String
        s = ""


        ' Rows tagged "existing" or "alt" offer "Del Row", and rows tagged "deleted" offer
        ' "UnDel"; any other tag leaves the caption as it was.
        If xg1.CurrentRow.Tag = "existing" Or xg1.CurrentRow.Tag = "alt" Then
            s = "Del Row"
        Else
            If xg1.CurrentRow.Tag = "deleted" Then
                s = "UnDel"
            End If
        End If
        If s <> "" Then comdelcol.Text = s
        If xg1.DataRows.Count > 0 Then comdelcol.Visible = True Else comdelcol.Visible = False
    End Sub

    Private Sub xg1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg1.Enter

    End Sub

    Private Sub xg2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg2.Enter

    End Sub

    ''' <summary>
    ''' Each grid's BeginningEdit and CellValueChanged handlers pass that grid, its current row and
    ''' its current cell to the shared routines below.
    ''' </summary>
    Private Sub xg0_drt_BeginningEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles xg0_drt.BeginningEdit
        cell_value_before_edit(xg0, xg0.CurrentRow, xg0.CurrentCell)

    End Sub

    Private Sub xg0_drt_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg0_drt.CellValueChanged
        cell_value_changed(xg0, xg0.CurrentRow, xg0.CurrentCell)
    End Sub


    ''' <summary>
    ''' The grid Tag carries the admobj whose parameters match the columns by position. Changes are
    ''' ignored while xg_loading is set, so programmatic fills such as comaddcol do not mark rows as
    ''' edited.
    ''' </summary>
    Sub cell_value_changed(ByVal xg As Xceed.Grid.GridControl, ByVal dr As Xceed.Grid.DataRow, ByVal c As Xceed.Grid.Cell)
        On Error GoTo err_
        Dim ip As Short
        Dim parmid As String

        If dr Is Nothing Then Exit Sub
        If xg_loading Then Exit Sub
        Dim s As admobj
        s = CType(xg.Tag, admobj)
        If s Is Nothing Then Exit Sub

        somethingchanged = True
        parmid = CType(dr.Tag, String)
        Dim p As admparm
        Dim cell As Xceed.Grid.Cell

        ' In "alt" mode, an existing row turns yellow and is retagged "alt" only when its text
        ' differs from before_val. A blank row has every cell coloured instead.
        If Mode = "alt" Then
            If parmid = "existing" Or parmid = "alt" Then
                If before_val <> c.Value Then
                    dr.Tag = Mode
                    dr.BackColor = System.Drawing.Color.Yellow
                    dr.Tag = Mode
                End If
            Else
                If parmid = "" Then
                    For Each cell In CType(dr, CellRow).Cells
                        cell.BackColor = System.Drawing.Color.Yellow
                    Next
                End If
            End If
        End If


        Dim i As Short
        Dim gencode As Boolean
        Dim svo As Boolean
        If parmid = "" Then
            'row being edited is a new blank row - Set default values if there are any defaults
            i = 0

            For Each p In s.Parameters
                ' Column i maps to the i-th parameter, counting from 0; the column just edited
                ' keeps the user's value.
                If i = c.ParentColumn.Index Then
                    ' don't expand the parameter we just altered
                Else
                    If p.DefaultVal <> "" Then
                        dr.Cells(i).Value = adm_gen_sql_obj(db, p.DefaultVal, s, gencode, svo, 0, Nothing, Nothing, False, False, 1, Nothing, Nothing, 0, False)
                    End If
                End If
                i += 1
            Next
        End If
        If parmid = "" Then dr.Tag = "new"

        ' Parameters are numbered from 1, so column 0 is parameter 1. A parameter with
        ' Special_Type "e" triggers a recalculation of which cells in the row are read-only.
        ip = c.ParentColumn.Index + 1
        ' adjust read only fields based on the new value
        If s.ParmOK(ip) Then
            If s.parameters(ip).Special_Type = "e" Then
                adm_set_readonly_onerow_xg(db, Mode, dr, s)
            End If
        End If
        Exit Sub
err_:
        err_msg_simple("sg_ae", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Shows the parameter description in the status bar before the null-row check, then records
    ''' the row, column and text that cell_value_changed will compare against.
    ''' </summary>
    Sub cell_value_before_edit(ByVal xg As Xceed.Grid.GridControl, ByVal dr As Xceed.Grid.DataRow, ByVal c As Xceed.Grid.Cell)
        On Error GoTo err_
        Dim s As admobj
        Dim p As admparm
        s = CType(xg.Tag, admobj)
        If s Is Nothing Then Exit Sub
        If s.ParmOK(c.ParentColumn.Index + 1) Then
            p = s.parameters(c.ParentColumn.Index + 1)
            If Len(p.Desc) > 0 Then statm.Text = p.Desc
        End If
        If dr Is Nothing Then Exit Sub
        before_rowno = dr
        before_colno = c.ParentColumn
        before_val = CType(c.Value, String)
        Exit Sub
err_:
        err_msg_simple("sg_be", Err.Description, "")
    End Sub

    Private Sub xg1_drt_BeginningEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles xg1_drt.BeginningEdit
        cell_value_before_edit(xg1, xg1.CurrentRow, xg1.CurrentCell)
    End Sub

    Private Sub xg1_drt_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg1_drt.CellValueChanged
        cell_value_changed(xg1, xg1.CurrentRow, xg1.CurrentCell)
    End Sub

    Private Sub xg2_drt_BeginningEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles xg2_drt.BeginningEdit
        cell_value_before_edit(xg2, xg2.CurrentRow, xg2.CurrentCell)

    End Sub

    Private Sub xg2_drt_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg2_drt.CellValueChanged
        cell_value_changed(xg2, xg2.CurrentRow, xg2.CurrentCell)
    End Sub

    Private Sub xg0_drt_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg0_drt.EditEnded
    End Sub

    ''' <summary>
    ''' Appends a row to the current grid. Each column gets the parameter default; when there is no
    ''' default, it copies the previous last row's value, and with no earlier row it is set to
    ''' Nothing.
    ''' </summary>
    Private Sub comaddcol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comaddcol.Click
        On Error GoTo err_
        Dim rowcnt As Integer
        Dim last_row As Xceed.Grid.DataRow
        Dim parmvalue As String
        Dim s As admobj
        Dim c As Integer
        Dim p As admparm
        Dim nr As Xceed.Grid.DataRow

        Dim xg As GridControl
        xg = getcurrentxg()

        xg.SingleClickEdit = True
        rowcnt = xg.DataRows.Count
        If rowcnt > 0 Then
            last_row = xg.DataRows(rowcnt - 1)
        Else
            last_row = Nothing
        End If
        s = CType(xg.Tag, admobj)
        If s Is Nothing Then Exit Sub

        ' The flag stops cell_value_changed from treating the fill as a user edit; the error path
        ' clears it again.
        xg_loading = True
        nr = xg.DataRows.AddNew
        c = 0
        For Each p In s.Parameters
            parmvalue = p.DefaultVal
            If parmvalue = "" And last_row IsNot Nothing Then
                nr.Cells(c).Value = last_row.Cells(c).Value
            Else
                If parmvalue = "" Then parmvalue = Nothing
                grid_set_cell_value(nr.Cells(c), parmvalue, grid_get_coltype(xg.Columns(c)))
            End If
            c += 1
        Next
        ' EndEdit commits the new row to the grid.
        DirectCast(nr, CellRow).EndEdit()
        nr = Nothing
        xg_set_last_row(xg)
        comdelcol.Visible = True
        xg_loading = False
        Exit Sub
err_:
        xg_loading = False
        err_msg_simple("comaddcol", Err.Description, "")
    End Sub

    Private Sub comgup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comgup.Click
        moveupdown(getcurrentxg(), True)
    End Sub

    Private Sub comgdown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comgdown.Click
        moveupdown(getcurrentxg(), False)
    End Sub

    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        abort = True
        ' Sets the abort flag and passes the comabort Tag to AbortQuery as text.
        AbortQuery(db, CStr(comabort.Tag))

    End Sub

    Private Sub ec_ContextChoiceBeforeOpen(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Always cancels, so the editor's context choice list never opens.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Grid i-1 belongs to the i-th sub-object, and visible grids get any pending edit committed.
    ''' An exception silently ends the loop, so later grids are skipped.
    ''' </summary>
    Sub end_editing()
        Dim i As Short
        Dim object1 As admsubobj
        Dim xg As GridControl
        Try
            For Each object1 In adm.SubObjects
                i += 1
                xg = getxg(i - 1)
                If xg.Visible Then
                    grid_end_edit(xg)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a line such as dbo.x,p1="5",p2="a" from the parameters flagged SaveParm. It then
    ''' rewrites the file, keeping every line for other objects and putting this object's line last,
    ''' so each object keeps one entry.
    ''' </summary>
    Sub SaveParms()
        Dim Line As String
        Dim l As Collection
        Dim fn As String
        Dim pi As admparm
        Try
            Dim oname As String
            oname = adm.fullname
            fn = GetSaveFileName()
            Line = oname & ","
            For Each pi In adm.Parameters
                If pi.SaveParm Then Line = Line & pi.id & "=""" & pi.Value & ""","
            Next
            Line = remove_last_char(Line, ",")
            l = read_file_lines(fn, "", 0)
            Dim outl, fna As String
            Dim li As String
            outl = ""
            For Each li In l
                ' A line's object name is the text before its first comma.
                fna = text_before(li, ",")
                If fna <> oname Then outl = outl & li & vbCrLf
            Next
            outl = outl & Line
            save_file(fn, outl, False, False, False, True, False, False)
        Catch ex As Exception
            err_msg_debug("admsing>SaveParms", ex.Message, "")

        End Try

    End Sub

    ''' <summary>
    ''' Fills the adm.SaveParms template with the database base name and the object name, turns
    ''' spaces into underscores and puts the result in the database's default folder. For example, a
    ''' template "&lt;name&gt;_p" with the name "my proc" gives my_proc_p.txt.
    ''' </summary>
    Private Function GetSaveFileName() As String
        Dim fn As String
        fn = adm.SaveParms
        fn = Replace(fn, "<db>", db.basename)
        fn = Replace(fn, "<name>", adm.fullname)
        fn = Replace(fn, " ", "_")
        fn = opt.defdir.Item(db) & "\" & fn & ".txt"
        Return fn
    End Function
    ''' <summary>
    ''' Only the first line whose name matches the object is applied. If no line matches and showmsg
    ''' is True, the user is told the entry was not found.
    ''' </summary>
    Private Sub GetSavedParms(ByVal filename As String, ByVal showmsg As Boolean)
        Dim l As Collection
        Dim line, first As String
        Try
            Dim oname As String
            oname = adm.fullname
            l = read_file_lines(filename, "", 0)
            For Each line In l
                first = text_before(line, ",")
                If first = oname Then
                    SetSavedParms(line)
                    If showmsg Then MsgBox("Parameters for " & oname & " loaded OK")
                    Exit Sub
                End If
            Next
            If showmsg Then MsgBox("Parameters for " & oname & " could not be found in " & filename)
        Catch ex As Exception
            err_msg_debug("admsing>GetSavedParms", ex.Message, "")
        End Try
    End Sub

    Private Sub SetSavedParms(ByVal inline As String)
        Dim Values As Collection
        Dim lhs, rhs, Line As String

        Try
            lhs = ""
            rhs = ""
            ' Item 1 is the object name. Each later item is an id=value pair, and every parameter
            ' with that id gets the value; ids with no matching parameter are ignored.
            Values = splitup_line_coll(inline, ",", True, True, False, "", False, False, False, False, False, False, False, False)
            Values.Remove(1) ' first item is the name of the object being edited
            For Each Line In Values
                split_two(Line, "=", lhs, rhs, True)
                For Each p As admparm In adm.Parameters
                    If p.id = lhs Then
                        p.Value = rhs
                    End If
                Next
            Next
        Catch ex As Exception
            err_msg_debug("admsing>SetSaved_Parms", ex.Message, inline)
        End Try
    End Sub

    Private Sub mensaveparm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensaveparm.Click
        ' SaveParms reports its own errors, so this message shows the file name even when the save
        ' did not succeed.
        SaveParms()
        MsgBox("Parameters saved to " & GetSaveFileName())
    End Sub

    Private Sub menopenparm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopenparm.Click
        Dim fn As String
        Dim opf As String
        opf = GetSaveFileName()
        ' The dialog starts from the computed save file name. After loading, populate_grid redraws
        ' the grid so the loaded values appear.
        fn = get_open_file_name(opf, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt", 2, "Open Saved Parameters", Nothing, "")
        If fn <> "" Then
            GetSavedParms(fn, True)
            populate_grid(adm, Mode, True)
        End If

    End Sub



    ''' <summary>
    ''' These three helpers map an index to one of three controls; any index other than 0 or 1
    ''' returns the third.
    ''' </summary>
    Private Function pictsg(ByVal index As Short) As System.Windows.Forms.Panel
        Select Case index
            Case 0
                Return _pictsg_0
            Case 1
                Return _pictsg_1
            Case Else
                Return _pictsg_2
        End Select
    End Function

    Private Function pict(ByVal index As Short) As System.Windows.Forms.Panel
        Select Case index
            Case 0
                Return _pict_0
            Case 1
                Return _pict_1
            Case Else
                Return _pict_2
        End Select
    End Function

    Private Function lblsg(ByVal index As Short) As System.Windows.Forms.Label
        Select Case index
            Case 0
                Return _lblsg_0
            Case 1
                Return _lblsg_1
            Case Else
                Return _lblsg_2
        End Select
    End Function


    ''' <summary>
    ''' Acts only in "new" or "redef" mode. In link mode the names come from adm_link_cols split on
    ''' Chr(2); otherwise they come from the tabinfo slot that get_colinfo returns, where a slot of
    ''' 0 or less adds none. The grid is then reset to five blank rows, and any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub load_colname_dropdown(ByVal tname As String, ByVal xg As Xceed.Grid.GridControl, ByVal cmb As Xceed.Editors.WinComboBox)
        Dim l As Collection
        Try
            If Mode = "new" Or Mode = "redef" Then
                If link_mode Then
                    l = splitup_line_coll(adm_link_cols, Chr(2), True, False, False, "", False, False, False, False, False, False, False, False)
                    For Each ln As String In l
                        cmb.Items.Add(ln)
                    Next
                Else
                    slotno = get_colinfo(db, tname, "", "", "", "", "", statm, comabort, True, False, False, "", Nothing, False, "T", True, "", False)
                    If slotno > 0 Then
                        For Each ln As column_type In tabinfo(slotno).cols
                            cmb.Items.Add(ln.Name)
                        Next
                    End If
                End If
                If xg IsNot Nothing Then
                    DirectCast(xg.DataRowTemplate, Row).Height = 20
                    If xg.Columns.Count > 0 Then xg.Columns(0).Width = 250
                    xg.DataRows.Clear()
                    For i As Short = 1 To 5
                        Dim a As Xceed.Grid.DataRow = xg.DataRows.AddNew
                        DirectCast(a, CellRow).FitHeightToEditors = True
                        DirectCast(a, CellRow).EndEdit()
                        a = Nothing

                    Next
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub xgcol_widthchanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ec_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ec.KeyDown
        ' Ctrl+V is suppressed only while the editor is read-only, so paste cannot change locked
        ' text.
        If e.Control And e.KeyCode = Keys.V Then
            If ec.ReadOnly Then e.SuppressKeyPress = True
        End If
    End Sub
End Class
