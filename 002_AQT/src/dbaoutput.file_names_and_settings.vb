' Settings half of a database export form. Most control handlers copy their current value into the
' shared export_options object, and each one returns early while that object is Nothing. In
' export-all-tables mode, SaveOptions_AllTables turns the grid's check boxes into an include or
' exclude list, ApplyIncludeExclude rebuilds the checks from those lists, and btnreset_Click
' restores them from selected_tablelist. In grid rows, cell 0 is the check state, cell 1 the table
' name, and cells 2 and 3 are per-table results that these routines clear and hide. Filename
' handlers keep cmbfile, the recent-directory list cmbdir and the default export directory in
' step.
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Chart.Core
Imports Microsoft.Win32

Partial Friend Class dbaoutput
    Inherits System.Windows.Forms.Form

    Public dbname As String

    'list of tables that were selected for export when the form was first loaded
    Private selected_tablelist As Collection

    'object that remembers the selected cells
    Private xgsel As GridSelection

    ''' <summary>
    ''' Runs only in export-all-tables mode. It counts the visible rows and the checked visible
    ''' rows. If every visible row is checked, both lists stay Nothing. Otherwise it stores
    ''' whichever list is shorter. For example, with 10 visible rows and 3 checked, 3 &lt;= 5, so
    ''' the 3 checked names become include_tables. With 7 checked, the 3 unchecked names become
    ''' exclude_tables. Rows hidden by the filter go into neither list.
    ''' </summary>
    Private Sub SaveOptions_AllTables()
        Try
            If export_all_tables_in_schema Then
                With export_options
                    .export_all_tables_in_schema = True
                    .dbname = txtdbs.Text
                    .schema = txtschema1.Text
                    ' The filter is stored only when it is not empty and is not the "Filter
                    ' objects" text that the Enter/Leave handlers use, so that text is never saved
                    ' as a real filter.
                    If txtfilter.Text <> "" And txtfilter.Text <> "Filter objects" Then
                        .filter = txtfilter.Text
                    End If

                    'only add excluded tables (excluded are defined as the tables with the
                    'fewest entries (instead of the including)
                    export_options.include_tables = Nothing
                    ' Both lists are cleared first, so a list from an earlier call cannot survive
                    ' when all visible rows end up checked.
                    export_options.exclude_tables = Nothing
                    Dim cntcheck As Integer = 0
                    Dim cntall As Integer = 0
                    Dim xgr As Xceed.Grid.DataRow
                    'calculate the number of selected
                    For Each xgr In Me.xg.DataRows
                        ' Commits a pending edit, so a check box the user has just clicked is
                        ' counted with its new value.
                        If CType(xgr, Xceed.Grid.CellRow).IsBeingEdited Then CType(xgr, Xceed.Grid.CellRow).EndEdit()
                        If CType(xgr, Xceed.Grid.GridElement).Visible Then
                            cntall = cntall + 1
                            If CBool(CType(xgr, Xceed.Grid.CellRow).Cells(0).Value) Then cntcheck = cntcheck + 1
                        End If
                    Next
                    Dim dl As Collection
                    If cntcheck <> cntall Then
                        ' The / operator divides as floating point. With 3 of 7 rows checked, 3 <=
                        ' 3.5, so an include list is built. An exact half (5 of 10) also picks
                        ' include.
                        Dim include_instead As Boolean = (cntcheck <= cntall / 2)
                        dl = New Collection
                        Dim s As String
                        For Each xgr In Me.xg.DataRows
                            If CType(xgr, Xceed.Grid.GridElement).Visible Then
                                ' In include mode this picks checked rows, and in exclude mode it
                                ' picks unchecked rows. The table name comes from cell 1.
                                If (CType(xgr, Xceed.Grid.CellRow).Cells(0).Value And include_instead) Or (Not CType(xgr, Xceed.Grid.CellRow).Cells(0).Value And Not (include_instead)) Then
                                    s = CType(xgr, Xceed.Grid.CellRow).Cells(1).Value
                                    dl.Add(s)
                                End If
                            End If
                        Next
                        If include_instead Then
                            export_options.include_tables = dl
                        Else
                            export_options.exclude_tables = dl
                        End If
                    End If
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Re-checks exactly the rows whose name in cell 1 matches a tname in selected_tablelist and
    ''' unchecks every other row. It then clears and hides the result columns, resizes the columns
    ''' and disables itself. It does nothing if no initial selection was recorded.
    ''' </summary>
    Private Sub btnreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreset.Click
        Try
            If selected_tablelist Is Nothing Then Exit Sub
            Dim xgr As Xceed.Grid.DataRow
            Dim tblname As String
            Dim chk As Boolean
            For Each xgr In Me.xg.DataRows
                tblname = CType(xgr, Xceed.Grid.CellRow).Cells(1).Value
                chk = False
                Dim st As Export_Table_Type
                For Each st In selected_tablelist
                    If st.tname = tblname Then
                        chk = True
                    End If
                Next

                CType(xgr, Xceed.Grid.CellRow).Cells(0).Value = chk
                CType(xgr, Xceed.Grid.CellRow).Cells(2).Value = ""
                CType(xgr, Xceed.Grid.CellRow).Cells(2).ResetBackColor()
                CType(xgr, Xceed.Grid.CellRow).Cells(3).Value = Nothing
            Next
            xg.Columns(2).Visible = False
            xg.Columns(3).Visible = False
            Call GridSetColWidth(xg, 1000, False, -1, False, Nothing)
            btnreset.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtschema1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtschema1.TextChanged
        Try
            ' Changes made while export_options is Nothing are ignored. The other option handlers
            ' below use the same guard.
            If export_options Is Nothing Then Exit Sub
            export_options.schema = txtschema1.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkerr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkerr.CheckedChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.stop_on_error = chkerr.Checked
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Inverse of SaveOptions_AllTables. The default check is False when include_tables is
    ''' non-empty and True when exclude_tables is non-empty; the exclude test runs second, so it
    ''' wins if both are set. Listed names then override the default, and the exclude test again
    ''' comes last. For example, with exclude_tables = {A}, every row is checked except A.
    ''' </summary>
    Private Sub ApplyIncludeExclude()
        Try
            Dim def_value As Boolean
            If export_options.include_tables IsNot Nothing Then
                If export_options.include_tables.Count > 0 Then def_value = 0
            End If
            If export_options.exclude_tables IsNot Nothing Then
                If export_options.exclude_tables.Count > 0 Then def_value = 1
            End If
            Dim xgr As Xceed.Grid.DataRow
            Dim tblname As String
            Dim val As Boolean
            For Each xgr In Me.xg.DataRows
                val = def_value
                tblname = CType(xgr, Xceed.Grid.CellRow).Cells(1).Value
                If collection_contains_value(export_options.include_tables, tblname, False) Then val = 1
                If collection_contains_value(export_options.exclude_tables, tblname, False) Then val = 0
                CType(xgr, Xceed.Grid.CellRow).Cells(0).Value = val
                CType(xgr, Xceed.Grid.CellRow).Cells(2).Value = ""
                CType(xgr, Xceed.Grid.CellRow).Cells(3).Value = Nothing
                CType(xgr, Xceed.Grid.CellRow).Cells(2).ResetBackColor()
            Next
            xg.Columns(2).Visible = False
            xg.Columns(3).Visible = False
            ' Columns 2 and 3 are hidden before resizing, so the width calculation covers only the
            ' visible check and name columns.
            Call GridSetColWidth(xg, 1000, False, -1, False, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub statmsg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statmsg.TextChanged
        set_toolstrip_color(statmsg)
    End Sub

    ''' <summary>
    ''' The caption is changed only in export-all-tables mode. When schema is empty, the schema part
    ''' is left out.
    ''' </summary>
    Private Sub SetCaption()
        If export_all_tables_in_schema Then Me.Text = "Export all tables " & IIf(schema <> "", " in schema " & schema, "")
    End Sub

    ''' <summary>
    ''' Cell values longer than 30 characters are shown in full in a message box, because a grid
    ''' column may cut them off. Shorter values are ignored.
    ''' </summary>
    Private Sub xg_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xg.MouseDoubleClick
        Try
            If Me.xg.CurrentCell Is Nothing Then Exit Sub
            If Me.xg.CurrentCell.Value Is Nothing Then Exit Sub
            Dim s As String = Me.xg.CurrentCell.Value.ToString
            If Len(s) > 30 Then msg_box(s, Me, "", True, False, False, False, Me.xg, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Catch ex As Exception
            err_msg_simple("xg_dblclick", ex.Message, "")
        End Try
    End Sub

    Private Sub chksaveatend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chksaveatend.CheckedChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.xl_only_save_at_end = chksaveatend.Checked
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Option 0 gives a comma and option 1 a tab. Otherwise the custom text is used as typed,
    ''' without trimming, but text that is blank or only spaces falls back to a comma.
    ''' </summary>
    Private Function get_csv_delim() As String
        Dim retval As String
        If Me.optdelim0.Checked Then
            retval = ","
        ElseIf Me.optdelim1.Checked Then
            retval = vbTab
        Else
            retval = txtdelim.Text
            If retval.Trim = "" Then retval = ","
        End If
        Return retval
    End Function

    ''' <summary>
    ''' When the box shows DESC_TEXT, it is drawn grey and an empty description is stored. The
    ''' GotFocus and LostFocus handlers below swap DESC_TEXT and the empty text as focus moves.
    ''' </summary>
    Private Sub txtdesc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdesc.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            If txtdesc.Text = DESC_TEXT Then
                txtdesc.ForeColor = Color.Gray
                export_options.desc = ""
            Else
                txtdesc.ForeColor = Color.Black
                export_options.desc = txtdesc.Text
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function GetFileName_unused() As String
        GetFileName_unused = ""
    End Function

    ''' <summary>
    ''' Puts the full name in cmbfile and adds both the file's directory and the default export
    ''' directory to the recent list. cmbdir_AddOne skips directories already listed. The file's own
    ''' directory is then selected.
    ''' </summary>
    Private Sub SetFileName(ByVal fullfilename As String)
        cmbfile.Text = fullfilename
        cmbdir_AddOne(fullfilename)
        cmbdir_AddOne(opt.DefaultExportDirectory & "\")
        cmbdir.Text = file_dir(fullfilename)
    End Sub

    ''' <summary>
    ''' Reparents cmbdir onto frmgen and toggles its visibility. It is placed 5 pixels below cmbfile
    ''' with the same left edge and width, and BringToFront keeps it above neighbouring controls.
    ''' </summary>
    Private Sub btnrecdir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrecdir.Click
        Try
            With cmbdir
                .Parent = frmgen
                .Visible = Not (.Visible)
                .Left = cmbfile.Left
                .Top = cmbfile.Top + cmbfile.Height + 5
                .Width = cmbfile.Width
                .Height = 150
                .BringToFront()
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbdir_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbdir.SelectedIndexChanged
        Try
            ' Keeps the current file name and replaces only its folder with the chosen directory,
            ' then closes the floating list.
            cmbfile.Text = cmbdir.Text & file_fname(cmbfile.Text)
            cmbdir.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Compares each listed entry with the directory part of fname and adds that directory only if
    ''' no entry matches.
    ''' </summary>
    Private Sub cmbdir_AddOne(ByVal fname As String)
        Dim dname As String = file_dir(fname)
        Dim f As Boolean = False
        Dim s As String
        For Each s In cmbdir.Items
            If s = dname Then f = True
        Next
        If Not (f) Then cmbdir.Items.Add(dname)
    End Sub

    Private Sub chkxlnum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkxlnum.CheckedChanged
        Try
            If Not (export_options Is Nothing) Then export_options.xl_format_numbers_as_numeric = chkxlnum.Checked
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkxlbulkdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkxlbulkdate.CheckedChanged
        Try
            If Not (export_options Is Nothing) Then export_options.xl_bulk_date_formatting = chkxlbulkdate.Checked
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkexportall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkhist_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkhist.CheckedChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.write_history = chkhist.Checked
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menexph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menexph.Click
        Try
            dbaexporthist.Show()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtfilter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.Enter
        ' The placeholder text passed here and in the Leave handler must match the one
        ' SaveOptions_AllTables tests for.
        FilterEnter(txtfilter, "Filter objects")
    End Sub

    Private Sub txtfilter_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfilter.Leave
        FilterReset(txtfilter, "Filter objects")
    End Sub

    Private Sub menclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub

    Private Sub btndefdir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndefdir.Click
        Try
            ' Keeps the file name and moves it into the default export directory.
            cmbfile.Text = opt.DefaultExportDirectory & "\" & file_fname(cmbfile.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbexportfor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbexportfor.SelectedIndexChanged
        Try
            If export_options Is Nothing Then Exit Sub
            ' GenInsertColnames receives the previous InsertExportFor value before the new one is
            ' stored, so this order must stay.
            GenInsertColnames(export_options.InsertExportFor, cmbexportfor.Text)
            export_options.InsertExportFor = cmbexportfor.Text
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills in insert_tabname from Tname if it is empty. It then rebuilds the include/exclude
    ''' lists from the grid before the settings are serialised, so the saved text reflects the
    ''' current checks. The batch entry is the saved settings, a line break, and then the SQL.
    ''' </summary>
    Private Sub menbat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menbat.Click
        Try
            If export_options Is Nothing Then Exit Sub
            If export_options.insert_tabname = "" Then export_options.insert_tabname = Tname
            Call SaveOptions_AllTables()
            Dim save As String = export_save_settings(export_options, db, False) & vbCrLf & sql
            ShowBatchAdd(db, Nothing, save, "")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtdbs_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdbs.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.dbname = txtdbs.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtdesc_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdesc.GotFocus
        Try
            If txtdesc.Text = DESC_TEXT Then txtdesc.Text = ""
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtdesc_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdesc.LostFocus
        Try
            If txtdesc.Text = "" Then txtdesc.Text = DESC_TEXT
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 writes to a new target and leaves all three flags False, with lblmodem warning that
    ''' the export fails if the target exists. Index 1 sets overwrite, 2 sets append and 3 sets
    ''' newfile. The entries come from build_filemode in the same order.
    ''' </summary>
    Private Sub cmbfilemode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbfilemode.SelectedIndexChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.overwrite = (cmbfilemode.SelectedIndex = 1)
            export_options.append = (cmbfilemode.SelectedIndex = 2)
            export_options.newfile = (cmbfilemode.SelectedIndex = 3)
            lblmodem.Visible = (cmbfilemode.SelectedIndex = 0)
            changedsomething = True
            ' Called after the flags are updated, so the check sees the new append setting.
            CheckFileAppend(export_options.delim)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the four mode entries with "worksheet" or "file" wording. The selected index is
    ''' saved before Items.Clear and put back afterwards, so switching between Excel and other
    ''' outputs keeps the chosen mode.
    ''' </summary>
    Private Sub build_filemode(ByVal isexcel As Boolean)
        Try
            Dim i As Short = cmbfilemode.SelectedIndex
            Dim s As String
            If isexcel Then s = "worksheet" Else s = "file"
            cmbfilemode.Items.Clear()
            cmbfilemode.Items.Add("Write to new " & s)
            cmbfilemode.Items.Add("Replace " & s)
            cmbfilemode.Items.Add("Append to " & s)
            cmbfilemode.Items.Add("Always create a new " & s)
            cmbfilemode.SelectedIndex = i
            lblmodem.Text = "(export will fail if " & s & " already exists)"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbnull_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbnull.SelectedIndexChanged
        Try
            If export_options Is Nothing Then Exit Sub
            Dim s As String = ""
            ' Index 0 writes "(null)", 1 an empty string and 2 "NULL". Any other index, such as
            ' -1, also gives an empty string.
            Select Case cmbnull.SelectedIndex
                Case 0 : s = "(null)"
                Case 1 : s = ""
                Case 2 : s = "NULL"
            End Select
            ' changedsomething is set only when the null text actually changes, so reselecting the
            ' same entry is not counted as an edit.
            If s <> export_options.outnull Then
                export_options.outnull = s
                changedsomething = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub pnldir_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Hides the floating directory list; frmgen_Click below does the same when the user clicks
        ' elsewhere on the panel.
        cmbdir.Visible = False
    End Sub

    Private Sub frmgen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frmgen.Click
        Try
            If cmbdir.Visible Then cmbdir.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles both the check box and the format combo, so a change to either re-stores
    ''' append_date. When the box is unchecked, an empty string is stored and the combo is disabled.
    ''' </summary>
    Private Sub chkadddate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbaddate.SelectedIndexChanged, chkadddate.CheckedChanged
        Try
            If export_options Is Nothing Then Exit Sub
            If chkadddate.Checked Then export_options.append_date = cmbaddate.Text Else export_options.append_date = ""
            cmbaddate.Enabled = chkadddate.Checked
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chknorows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chknorows.CheckedChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.DoNotCreateIfEmpty = chknorows.Checked
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menmarksel_Click(sender As System.Object, e As System.EventArgs) Handles menmarksel.Click
        ' Marks the currently selected grid items as checked; the handler below passes False to
        ' uncheck them.
        GridSelectItems(xg, xgsel, True, False)
    End Sub

    Private Sub menmarkunsel_Click(sender As System.Object, e As System.EventArgs) Handles menmarkunsel.Click
        GridSelectItems(xg, xgsel, False, False)
    End Sub

    ''' <summary>
    ''' The mark and unmark items and their separator appear only when more than one cell is
    ''' selected.
    ''' </summary>
    Private Sub cm_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cm.Opening
        Try
            Dim v As Boolean = Not (xgsel.SingleCellSelected())
            menselsep.Visible = v
            menmarksel.Visible = v
            menmarkunsel.Visible = v
        Catch ex As Exception
        End Try
    End Sub

End Class
