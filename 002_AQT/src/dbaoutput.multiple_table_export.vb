' Lets the user pick a schema and export several of its tables in one run. Most handlers copy one
' option control into the shared export_options object and do nothing until that object exists.
' prompt_for_target_database sets the schema and database and then calls LoadTablesGrid, which
' fills xg with one checked row per table. The filter and show-selected handlers then hide rows.
' RunMultipleExports passes the rows that are both checked and visible to Export_multiple_Tables,
' while running_export and abort coordinate with the Abort button and with FormClosing, which also
' saves the settings.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Xceed.Grid
Imports Xceed.Chart
Imports Xceed.Utils
Imports Syncfusion.Edit
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports System.Linq
Imports System.Drawing
Partial Class dbaoutput
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The first four characters of the selected item choose xl_native_filetype, so "1997..." maps
    ''' to "2003" and any unmatched prefix maps to "2007". An item shorter than four characters
    ''' makes Substring throw, and the Catch reports that through err_msg_simple. In "X" mode the
    ''' filename extension is then brought into line with the type. For example, "out.txt" with 2016
    ''' becomes "out.txt.xls" and then "out.txt.xlsx".
    ''' </summary>
    Private Sub cmbxl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbxl.SelectedIndexChanged
        Dim s As String
        Dim ext As Object

        Try
            If export_options Is Nothing Then Return
            ' While setExcelTypeOnLoad is set, changes to the combo neither overwrite the stored
            ' type nor rename the file.
            If setExcelTypeOnLoad Then Return
            s = ""
            ' With no selection, s stays empty and falls to Case Else, giving "2007".
            If cmbxl.SelectedItem <> "" Then s = cmbxl.SelectedItem.ToString.Substring(0, 4)
            Select Case s
                Case "2016"
                    export_options.xl_native_filetype = "2016"
                Case "2013"
                    export_options.xl_native_filetype = "2013"
                Case "2010"
                    export_options.xl_native_filetype = "2010"
                Case "1997"
                    export_options.xl_native_filetype = "2003"
                Case Else
                    export_options.xl_native_filetype = "2007"
            End Select
            ' The filename is adjusted only in "X" mode, which is the same mode in which
            ' cmbfile_TextChanged stores the name in filename_excel.
            If export_options.delim = "X" Then
                If cmbfile.Text <> "" Then
                    ext = file_ext(cmbfile.Text).ToLower
                    ' ext is set to match the appended extension, so the checks below test the
                    ' current name.
                    If Not IsExcelFile(ext) Then
                        cmbfile.Text = cmbfile.Text.Trim + ".xls"
                        ext = "xls"
                    End If
                    If export_options.xl_native_filetype = "2003" And ext = "xlsx" Then
                        cmbfile.Text = cmbfile.Text.Remove(cmbfile.Text.Trim.Length - 1, 1)
                    ElseIf export_options.xl_native_filetype <> "2003" And ext = "xls" Then
                        cmbfile.Text = cmbfile.Text.Trim + "x"
                    End If
                End If
            End If
        Catch ex As Exception
            err_msg_simple("cmbxl_SelectedIndexChanged", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Like most handlers here, it is skipped until export_options exists, and any error is
    ''' swallowed so the value that was stored before is kept.
    ''' </summary>
    Private Sub chkhex00_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkhex00.CheckedChanged

        Try
            If export_options Is Nothing Then Exit Sub
            export_options.replace_x00 = chkhex00.Checked
        Catch ex As Exception
        End Try

    End Sub

    Private Sub comgoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comgoto.Click

        Try
            ' Reads only the combo text, so it needs no export_options check; it opens the folder
            ' part of the current filename.
            OpenDirectory(file_dir(cmbfile.Text))
        Catch ex As Exception
        End Try

    End Sub

    Private Sub chkprompt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkprompt.CheckedChanged

        Try
            If export_options Is Nothing Then Exit Sub
            export_options.prompt = chkprompt.Checked
        Catch ex As Exception
        End Try

    End Sub

    Private Sub chklobqual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chklobqual.CheckedChanged

        Try
            If export_options Is Nothing Then Exit Sub
            export_options.lob_use_qualified_filenames = chklobqual.Checked
        Catch ex As Exception
        End Try

    End Sub

    Private Sub chkxlpwdo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkxlpwdo.CheckedChanged

        Try
            If export_options Is Nothing Then Exit Sub
            export_options.open_with_worksheet_password = chkxlpwdo.Checked
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtmacro_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmacro.TextChanged

        Try
            If export_options Is Nothing Then Exit Sub
            export_options.run_macro = txtmacro.Text
        Catch ex As Exception
        End Try

    End Sub

    Private Sub chkspace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkspace.CheckedChanged

        Try
            If export_options Is Nothing Then Exit Sub
            export_options.export_nulls_as_space = chkspace.Checked
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtDLdesc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDLdesc.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.DL_desc = txtDLdesc.Text()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtDLprof_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDLprof.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.DL_profile = txtDLprof.Text()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtDLkey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDLkey.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.DL_keywords = txtDLkey.Text()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtDLprop_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDLprop.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.DL_properties = txtDLprop.Text()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbDLmode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDLmode.SelectedIndexChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.DL_mode = cmbDLmode.Text()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the typed name and derives two companion names from it. The control file gets "_ctl"
    ''' inserted before the last dot, so "C:\out\data.csv" gives "C:\out\data_ctl.csv"; this happens
    ''' only when a dot follows the first character. The DTD name is the bare name plus ".dtd".
    ''' Unless doing_nodeclick is set, the short name is remembered separately for Excel ("X") mode
    ''' and for other modes.
    ''' </summary>
    Private Sub cmbfile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbfile.TextChanged
        Dim fn As String
        Dim inx As Short

        Try
            If export_options Is Nothing Then Exit Sub
            export_options.filename = cmbfile.Text
            inx = InStrRev(export_options.filename, ".")
            If inx > 1 Then txtctl.Text = Strings.Left(export_options.filename, inx - 1) + "_ctl" + Mid(export_options.filename, inx)
            txtxdtd.Text = file_name(file_fname(cmbfile.Text)) + ".dtd"
            If Not doing_nodeclick Then
                fn = file_fname(cmbfile.Text)
                If export_options.delim = "X" Then
                    export_options.filename_excel = fn
                Else
                    default_filename = fn
                End If
            End If
            ' Runs on every text change, so the tpdl tab page stays removed whenever
            ' opt.DLEnableInterface is off.
            If Not opt.DLEnableInterface.value Then ss.TabPages.Remove(tpdl)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Clearing Items would lose the typed text, so cmbfile.Text is saved first and restored after
    ''' the list from inlist is added. cmbdir is then refilled entry by entry through cmbdir_AddOne.
    ''' </summary>
    Private Sub unused_load_cmbfile(ByVal inlist As Collection)
        Dim cmbtext As String
        Dim i As String

        Try
            cmbtext = cmbfile.Text
            cmbfile.Items.Clear()
            For Each i In inlist
                cmbfile.Items.Add(i)
            Next
            cmbfile.Text = cmbtext
            cmbdir.Items.Clear()
            For Each i In inlist
                cmbdir_AddOne((i))
            Next
            cmbdir.Text = file_ext(cmbtext)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbencoding_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbencoding.TextChanged

        Try
            If export_options Is Nothing Then Exit Sub
            export_options.file_encoding = cmbencoding.Text
        Catch ex As Exception
        End Try

    End Sub

    Private Function opt_nul_unused(ByVal index As Short) As Windows.Forms.RadioButton
        Return Nothing

    End Function

    ''' <summary>
    ''' Gives index-based access to separately named group boxes: 0 to 4 map to _frmopt_0 to
    ''' _frmopt_4 and 5 maps to gphtml. Any other index returns Nothing, so callers must allow for
    ''' it.
    ''' </summary>
    Private Function frmopt(ByVal index As Short) As System.Windows.Forms.GroupBox
        Try
            Select Case index
                Case 0
                    frmopt = _frmopt_0
                Case 1
                    frmopt = _frmopt_1
                Case 2
                    frmopt = _frmopt_2
                Case 3
                    frmopt = _frmopt_3
                Case 4
                    frmopt = _frmopt_4
                Case 5
                    frmopt = gphtml
                Case Else
                    frmopt = Nothing ' shouldnt come here
            End Select
        Catch ex As Exception
            frmopt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Index 0 gives _txthcolor_0; every other index, including negatives, gives _txthcolor_1.
    ''' </summary>
    Private Function txthcolor(ByVal index As Short) As System.Windows.Forms.TextBox
        Try
            Select Case index
                Case 0
                    txthcolor = _txthcolor_0
                Case Else
                    txthcolor = _txthcolor_1
            End Select
        Catch ex As Exception
            txthcolor = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Index 0 and 1 select their own button; every other index falls through to _optstyle_2.
    ''' </summary>
    Private Function optstyle(ByVal index As Short) As Windows.Forms.RadioButton
        Try
            Select Case index
                Case 0
                    optstyle = _optstyle_0
                Case 1
                    optstyle = _optstyle_1
                Case Else
                    optstyle = _optstyle_2
            End Select
        Catch ex As Exception
            optstyle = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Index 0 gives _chkrem_0; any other value gives _chkrem_1.
    ''' </summary>
    Private Function chkrem(ByVal index As Short) As Windows.Forms.CheckBox
        Try
            Select Case index
                Case 0
                    chkrem = _chkrem_0
                Case Else
                    chkrem = _chkrem_1
            End Select
        Catch ex As Exception
            chkrem = Nothing
        End Try
    End Function

    Private Sub chkmultfiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkmultfiles.CheckedChanged

        Try
            If export_options Is Nothing Then Exit Sub
            export_options.write_to_mult_files = chkmultfiles.Checked
            ' pnlsep is usable only while output is split across multiple files.
            pnlsep.Enabled = chkmultfiles.Checked 'need to use "Table[*]" filename syntax for this
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtmaxrows_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmaxrows.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            ' CInt throws on empty or non-numeric text, and the Catch then leaves
            ' max_rows_per_file at its previous value. CInt also rounds halves to even, so "2.5"
            ' stores 2.
            export_options.max_rows_per_file = CInt(txtmaxrows.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnsel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsel1.Click
        prompt_for_target_database()
    End Sub

    ''' <summary>
    ''' Sets the shared dbanewtab fields before ShowDialog so the dialog offers a database list,
    ''' allows another database and asks for a schema only. A non-empty dbanewtab_tabname afterwards
    ''' is taken as the chosen schema. In that case the form switches to dbanewtab_db and reloads
    ''' the grid.
    ''' </summary>
    Sub prompt_for_target_database()
        Try
            'Changed dbanewtab to prompt for schema 1/18/12
            dbanewtab_tabonly = False
            dbanewtab_schemaonly = True
            dbanewtab_comfrom = "C"
            dbanewtab.db = db
            dbanewtab.showdblist = True
            dbanewtab.allow_diffdb = True
            If db IsNot Nothing Then dbanewtab.dbg = db.db_group
            dbanewtab.title = "Select Schema for Tables to Export"
            dbanewtab_type = ""
            dbanewtab.ShowDialog(Me)
            If Len(dbanewtab_tabname) > 0 Then
                schema = dbanewtab_tabname.Trim
                txtschema1.Text = schema
                ' Clearing the filter first means the new table list loads unfiltered. The
                ' TextChanged handler also stores the empty filter into export_options.
                txtfilter.Text = ""
                db = dbanewtab_db
                If db IsNot Nothing Then txtdbs.Text = db.name
                LoadTablesGrid(schema, txtfilter.Text)
                SetCaption()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid columns on first use, then fills one row per table from GetTableCollection2.
    ''' Each row starts checked, and its Tag holds the name from get_tabname, which
    ''' RunMultipleExports later passes to the export. The comments and rows-exported columns stay
    ''' hidden until an export runs.
    ''' </summary>
    Private Sub LoadTablesGrid(schemaname As String, filt As String)
        Dim t1 As New aqttimer(1)
        Dim clist As Collection = Nothing
        Dim cc As String
        Dim row As DataRow
        Dim filt2 As String

        Try
            statmsg.Text = "Loading grid - please wait"
            If xg.Columns.Count = 0 Then setup_grid()
            clist = GetTableCollection2(db, schemaname, False, False)
            filt2 = filt
            Cursor.Current = Cursors.WaitCursor
            DoEvents()
            ' Rows are cleared before the Nothing check, so a failed table lookup leaves an empty
            ' grid.
            xg.DataRows.Clear()
            row = Nothing
            If clist Is Nothing Then
                MsgBox("Unable to find any tables")
                Exit Sub
            End If
            ' Hiding the grid avoids repainting for each added row. loading_grid makes
            ' txtfilter_TextChanged ignore events during the fill.
            xg.Visible = False
            xg.Columns(2).Visible = False
            xg.Columns(3).Visible = False
            loading_grid = True
            For Each cc In clist
                row = xg.DataRows.AddNew
                row.Cells(0).Value = True
                row.Cells(1).Value = cc
                row.Cells(2).Value = ""
                row.Cells(3).Value = Nothing
                row.Tag = get_tabname(db, schema, cc, True, "", False, False, "")
                row.EndEdit()
                row = Nothing
            Next
            loading_grid = False
            ModGrid.SetRowSelectorWidth(xg)
            ' "Filter objects" is the placeholder text of the filter box, so it is never applied
            ' as a filter.
            If Len(filt2) > 0 And filt2 <> "Filter objects" Then
                do_filter_xg(filt2, xg, statmsg, 1, 0, "object", -1, -1, "")
            End If
            GridSetColWidth(xg, 1000, False, -1, False, Nothing)
            statmsg.Text = ""
            Cursor.Current = Cursors.Default
            DoEvents()
        Catch ex As Exception
            xg.Visible = True
            err_msg_simple("LoadTablesGrid", ex, "")
        End Try
        ' Kept outside the first Try so the grid is made visible again after an error. When dbug
        ' is set, the elapsed time and the table count are traced.
        Try
            xg.Visible = True
            If clist IsNot Nothing Then
                If dbug Then mod_trace("dbaoutput>LoadTablesGrid", "Total " + t1.GetElapsed, clist.Count, "", "", "", "", "", "")
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Defines four columns: a Select checkbox, the table name, comments and rows exported, at
    ''' widths 50, 250, 350 and 50. SingleClickEdit lets a checkbox toggle with one click. A column
    ''' manager row is added when missing so that columns can be resized. xgsel is attached for
    ''' mouse-over selection.
    ''' </summary>
    Private Sub setup_grid()

        Try
            Dim columnmanagerrow As ColumnManagerRow

            grid_setup_xg(xg, True, True, "simple")
            grid_setcols_xg(xg, "Select,Table,Comments (double-click to see in full),Rows Exported", "50,250,350,50", False, "b,s,s,i", "t,t,f,f", "f,t,t,t", True, "", False, "")
            With xg
                .Columns(2).Trimming = StringTrimming.EllipsisCharacter
                .SingleClickEdit = True
            End With
            columnmanagerrow = grid_get_column_manager_row(xg)
            If columnmanagerrow Is Nothing Then
                grid_add_column_manager_row(xg)
                columnmanagerrow = grid_get_column_manager_row(xg)
            End If
            If columnmanagerrow IsNot Nothing Then columnmanagerrow.AllowColumnResize = True
            ModGrid.GridApplyStyle(xg, "simple", "AQT1")
            xgsel = New GridSelection(False)
            xgsel.SetGrid(xg)
            ModGrid.GridEnableMouseOverSelect(xg, xgsel)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while LoadTablesGrid is filling rows. The placeholder text is stored as an empty
    ''' filter, so it is never saved as a real filter.
    ''' </summary>
    Private Sub txtfilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged

        Try
            If loading_grid Then Exit Sub
            If export_options IsNot Nothing Then
                If txtfilter.Text = "Filter objects" Then
                    export_options.filter = ""
                Else
                    export_options.filter = txtfilter.Text
                End If
            End If
            SetFilterColour(txtfilter, "Filter")
            do_filter_xg(txtfilter.Text, xg, statmsg, 1, 0, "object", -1, -1, "")
            ' Re-applied after filtering so that unchecked rows stay hidden while chkshowsel is
            ' on.
            If chkshowsel.Checked Then ShowSelected(True)
            GridSelectedMsg()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnselall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselall.Click, mengselall.Click
        SelectItems(True)
    End Sub

    Private Sub btnselnone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselnone.Click, mengselnone.Click
        SelectItems(False)
    End Sub

    ''' <summary>
    ''' Checks or unchecks the rows through GridSelectItems, then refreshes the count shown in
    ''' statmsg.
    ''' </summary>
    Private Sub SelectItems(ByVal selected As Boolean)

        Try
            GridSelectItems(xg, selected, False)
            GridSelectedMsg()
        Catch ex As Exception
        End Try

    End Sub

    Sub GridSelectedMsg()
        Try
            ' The message is built from the count of checked rows in xg.
            statmsg.Text = format_word("table", GridNumSelected(xg), False) + " will be exported"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes each row's visibility from the filter text matched against the table name. With
    ''' showsel, the row must also be checked. Because RunMultipleExports takes only visible rows, a
    ''' hidden row is not exported even when it is checked.
    ''' </summary>
    Private Sub ShowSelected(ByVal showsel As Boolean)
        Dim matched As Boolean
        Dim row As DataRow

        Try
            For Each row In xg.DataRows
                matched = matches_filter(txtfilter.Text, row.Cells(1).Value)
                If showsel Then
                    row.Visible = row.Cells(0).Value And matched
                Else
                    row.Visible = matched
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkshowsel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkshowsel.CheckedChanged

        ShowSelected(chkshowsel.Checked)

    End Sub

    ''' <summary>
    ''' The parameter shadows the form's export_options field. running_export is set for the whole
    ''' run so that FormClosing can refuse to close the form. Close is disabled and Abort is enabled
    ''' until the second Try restores them, even after an error.
    ''' </summary>
    Private Sub RunMultipleExports(ByVal export_options As export_options_type)
        Dim aborted As Boolean
        Dim tabname As String
        Dim export_table As Export_Table_Type
        Dim row As DataRow

        Try
            outseq = 0
            comclose.Enabled = False
            btnabort.Enabled = True
            running_export = True
            DoEvents()
            xg.Columns(2).Visible = True
            xg.Columns(3).Visible = True
            xg.Columns(2).Width = 350
            xg.Columns(3).Width = 50
            ' abort, which btnabort_Click sets, is cleared first so that an earlier click is not
            ' carried into this run.
            abort = False
            selected_tablelist = New Collection
            ' Rows are taken in their current sort order. Any pending edit is ended first so that
            ' a checkbox the user has just clicked is counted.
            For Each row In xg.GetSortedDataRows(True)
                If row.IsBeingEdited Then row.EndEdit()
                If row.Cells(0).Value And row.Visible Then
                    tabname = row.Tag
                    export_table = New Export_Table_Type(tabname, row.Cells(1).Value, row)
                    selected_tablelist.Add(export_table)
                End If
            Next
            ' With nothing checked and visible, Export_multiple_Tables is never called.
            If selected_tablelist.Count = 0 Then
                statmsg.Text = "Warning: no tables to export"
            Else
                Export_multiple_Tables(db, export_options, selected_tablelist, statmsg, aborted, btnabort, Nothing)
                GridSetColWidth(xg, 1000, False, -1, False, Nothing)
            End If
        Catch ex As Exception
        End Try

        Try
            comclose.Enabled = True
            running_export = False
            btnabort.Enabled = False
        Catch ex As Exception
        End Try

    End Sub

    Private Sub dbaoutput_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim s As String

        Try
            ' Cancels the close while an export runs, but the position and settings below are
            ' still saved.
            If running_export Then
                MsgBox("Cannot close form while an export is running")
                e.Cancel = True
            End If
            window_savepos_simple(Me, 3, 42, False, 0, 0)
            s = export_save_settings(export_options, db, True)
            ' Settings are saved under "ExportoptsM" when export_all_tables_in_schema is set, and
            ' under "Exportopts" otherwise.
            Save_Setting("Settings", "Exportopts" & IIf(export_all_tables_in_schema, "M", ""), s, False, False, False)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnabort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnabort.Click
        ' Only sets the shared flag; the button is enabled only while RunMultipleExports runs.
        abort = True
    End Sub

End Class
