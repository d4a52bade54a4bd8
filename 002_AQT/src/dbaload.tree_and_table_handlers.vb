' Drives the load form's source side and target table controls. build_tv fills a tree of source
' kinds once. setup_xgsource builds the source-column grid and hooks its Load Spec editor, so each
' keystroke recomputes that row's sample value, heading and type from source_data and
' source_headings. Check boxes and combos copy their state into load_options, db, source_db and
' the fields below, then call set_warning, change_table_name or reset_source to refresh the rest
' of the form. Option Strict Off is what lets assignments such as e.Control to a WinTextBox or a
' cell Value to a String compile without explicit casts.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Editors
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports AQTDatabase

Partial Friend Class dbaload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True by typing in the table combo while create mode is off, and cleared again when
    ''' either table combo loses focus.
    ''' </summary>
    Private table_name_changed As Boolean
    ''' <summary>
    ''' Mirrors chkcreate.Checked and is assigned only in chkcreate_CheckStateChanged.
    ''' </summary>
    Private create_table_mode As Boolean 'TRUE=CREATE, FALSE=APPEND (in amend mode)
    ''' <summary>
    ''' Cleared to Nothing whenever build_tv actually builds the tree.
    ''' </summary>
    Private prevnode As System.Windows.Forms.TreeNode 'previous source node selected in treeview

    ''' <summary>
    ''' Looks up the colour stored for this database in opt.backcolor and applies the same colour to
    ''' the form, ss and framebut.
    ''' </summary>
    Private Sub set_dbs_color(ByVal db As AQTDatabase)
        Dim col As System.Drawing.Color
        col = opt.backcolor.Item(db)
        Me.BackColor = col
        ss.BackColor = col
        framebut.BackColor = col
    End Sub

    ''' <summary>
    ''' Can be called repeatedly. Columns are created only while the grid has none, each handler is
    ''' removed before it is added so it never fires twice, and the header row is added only once.
    ''' </summary>
    Private Sub setup_xgsource()
        Dim headeralreadyset As Boolean

        Try
            If xgSource.Columns.Count = 0 Then
                grid_setup_xg(xgSource, True, True, "simple")
                ' Gives indexes 0 Field Name, 1 Type, 2 Load Spec and 3 Sample of Data, which
                ' editor_TextChanged and source_setvalue_all address by number, so reordering
                ' these names breaks them.
                grid_setcols_xg(xgSource, "Field Name,Type,Load Spec,Sample of Data,Sort, Nulls", , False, "s,s,s,s,i,b", "t,t,t,t,f,f", "t,t,f,t,t", True)
                xgSource.RowSelectorPane.Visible = True
                xgSource.SelectionMode = System.Windows.Forms.SelectionMode.None 'Excel does not set row mode
            End If
            With ColumnManagerRow2
                .Font = New System.Drawing.Font(.Font, System.Drawing.FontStyle.Regular)
            End With

            ' Removing first is harmless when no handler is attached, and it keeps repeated setup
            ' calls at a single subscription.
            RemoveHandler drtS.CellValueChanged, AddressOf drtS_CellValueChanged
            AddHandler drtS.CellValueChanged, AddressOf drtS_CellValueChanged

            ' Column 2 is Load Spec. Its editor's activation and deactivation attach and detach
            ' the per-keystroke handler.
            RemoveHandler xgSource.Columns(2).CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
            RemoveHandler xgSource.Columns(2).CellEditorManager.DeactivatingControl, AddressOf CellEditorManager_DeactivatingControl
            AddHandler xgSource.Columns(2).CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
            AddHandler xgSource.Columns(2).CellEditorManager.DeactivatingControl, AddressOf CellEditorManager_DeactivatingControl

            Dim i As Xceed.Grid.Row
            ' A TextRow among the fixed headers means an earlier call already added the "Columns
            ' in Source" header, so no second one is added.
            For Each i In xgSource.FixedHeaderRows
                If TypeOf i Is Xceed.Grid.TextRow Then
                    headeralreadyset = True
                End If
            Next
            If headeralreadyset = False Then
                trSource = add_header_row(xgSource, "Columns in Source")
            Else
                headeralreadyset = False
            End If
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > setup_xgsource: ", excep.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Only a WinTextBox editor gets the handler. Any other editor control leaves typing without
    ''' live recalculation.
    ''' </summary>
    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Try
            If TypeOf e.Control Is Xceed.Editors.WinTextBox Then
                Dim editor As Xceed.Editors.WinTextBox = e.Control
                AddHandler editor.TextBoxArea.TextChanged, AddressOf editor_TextChanged
            End If
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > CellEditorManager_ActivatingControl: ", excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches what the activating handler attached, so editor_TextChanged runs only while a Load
    ''' Spec cell is open for editing.
    ''' </summary>
    Private Sub CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Try
            Dim editor As Xceed.Editors.WinTextBox = e.Control
            RemoveHandler editor.TextBoxArea.TextChanged, AddressOf editor_TextChanged
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > CellEditorManager_DeactivatingControl: ", excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the current row as the spec is typed. The spec gets default mappings using the
    ''' Type cell, load_setvalue reads the value for this row's position from source_data, and
    ''' load_setvalue2 formats it into Sample of Data. When headings exist, the column number inside
    ''' the spec then picks the Field Name and Type shown.
    ''' </summary>
    Private Sub editor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim dr As Xceed.Grid.DataRow = xgSource.CurrentRow
            Dim spec As String
            ' While the editor is open, the text is taken from the editor itself, so the sample
            ' follows what is being typed rather than the last committed cell value.
            If xgSource.CurrentCell.IsBeingEdited Then
                Dim edit As Xceed.Editors.WinTextBox = xgSource.CurrentCell.CellEditorControl
                spec = edit.TextBoxArea.Text
            Else
                spec = dr.Cells.Item(2).Value
            End If
            spec = load_set_default_mappings_one(load_options, spec, dr.Cells(1).Value)
            ' Grid rows are zero-based but the position passed is one-based, so the first data row
            ' asks for position 1.
            Dim mdata As String = load_setvalue(spec, source_data, source_data_size, dr.Index + 1)

            mdata = load_setvalue2(mdata, load_options, IsNumeric(mdata), False, False, "", 0)

            dr.Cells.Item(3).Value = mdata
            ' Without headings only the sample is refreshed, and the name and type cells keep
            ' their old values.
            If source_headings Is Nothing Then Exit Sub
            Dim sheading As String = ""
            Dim stype As String = ""

            ' The bounds start at 1, so index 0 of the heading arrays is never read. With UBound
            ' 5, a spec giving column 3 shows source_headings(3), while column 0 or 7 writes empty
            ' strings and clears both cells.
            Dim Colno As Integer = load_Colno(spec)
            If Colno > 0 And Colno <= UBound(source_headings) Then
                sheading = source_headings(Colno)
                stype = source_coltype(Colno)
            End If

            dr.Cells.Item(0).Value = sheading
            dr.Cells.Item(1).Value = stype
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > editor_TextChanged: ", excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tree only when it is empty. The child keys F, X, T, Q and, for testuser only, J
    ''' and XML are the keys set_tv_selected matches. The local opt shadows the opt whose backcolor
    ''' set_dbs_color reads.
    ''' </summary>
    Private Sub build_tv()
        Dim stemp As String
        Dim opt As System.Windows.Forms.TreeNode

        Try
            If tvsource.Nodes.Count > 0 Then Exit Sub

            prevnode = Nothing

            stemp = "opt"
            tvsource.ImageList = dbamdi.imglAQT
            tvsource.ItemHeight = 25

            ' Each child is added by finding the root again through its key "opt", searching the
            ' whole tree.
            opt = tvsource.Nodes.Add(stemp, "Load data from", "load", "load")
            opt = tvsource.Nodes.Find(stemp, True)(0).Nodes.Add("F", "File", "csv2", "csv2")
            ' Making the File node visible expands the root, so the source choices show without a
            ' click.
            opt.EnsureVisible()
            opt = tvsource.Nodes.Find(stemp, True)(0).Nodes.Add("X", "Excel Worksheet", "excel", "excel")
            opt = tvsource.Nodes.Find(stemp, True)(0).Nodes.Add("T", "Table", "table", "table")
            opt = tvsource.Nodes.Find(stemp, True)(0).Nodes.Add("Q", "Query", "sql", "sql")
            If testuser Then
                opt = tvsource.Nodes.Find(stemp, True)(0).Nodes.Add("J", "JSON", "json", "json")
                opt = tvsource.Nodes.Find(stemp, True)(0).Nodes.Add("XML", "XML", "xml", "xml")
            End If
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > build_tv: ", excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Searches only the children of the first root node by Name. An unknown key leaves the current
    ''' selection unchanged, and tvkey is read but never modified.
    ''' </summary>
    Private Sub set_tv_selected(ByRef tvkey As String)
        Dim i As Short
        Try
            For i = 0 To tvsource.Nodes(0).Nodes.Count - 1
                If tvsource.Nodes(0).Nodes.Item(i).Name = tvkey Then
                    tvsource.SelectedNode = tvsource.Nodes(0).Nodes.Item(i)
                End If
            Next
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > set_tv_selected: ", excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats editor_TextChanged's sample calculation for every row from the committed Load Spec
    ''' cells, without touching the name or type cells.
    ''' </summary>
    Private Sub source_setvalue_all()
        Dim rowindex As Short
        Dim Mes As String
        Dim Mdata As String
        Dim loading_a_file As Boolean
        Try
            ' For an Excel source read without the native option, culture is switched for the
            ' duration of the loop.
            If load_options.source_type = "X" And chkxlnative.Checked = False Then
                CultureSet()
                loading_a_file = True
            End If
            For rowindex = 0 To xgSource.DataRows.Count - 1
                Mes = load_set_default_mappings_one(load_options, xgSource.DataRows(rowindex).Cells(2).Value, xgSource.DataRows(rowindex).Cells(1).Value)
                Mdata = load_setvalue(Mes, source_data, source_data_size, rowindex + 1)
                Mdata = load_setvalue2(Mdata, load_options, IsNumeric(Mdata), False, False, "", 0)
                xgSource.DataRows(rowindex).Cells.Item(3).Value = Mdata
            Next
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > source_setvalue_all: ", excep.Message)
        End Try
        ' Sits outside the Try, so the culture is restored even when a row throws and the error is
        ' only reported.
        If loading_a_file Then CultureReset()
    End Sub

    ''' <summary>
    ''' Enables the create-table controls to match the check box. Turning it on reloads the target
    ''' grid and focuses the first table combo, while turning it off re-applies the current table
    ''' name through change_table_name(0).
    ''' </summary>
    Private Sub chkcreate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkcreate.CheckStateChanged
        Dim newstate As Boolean = chkcreate.Checked
        frmtab.Enabled = newstate
        create_table_mode = newstate
        txtmapping.Enabled = newstate
        xgtab_set_cols_visible(newstate)
        btnscan.Visible = newstate

        If chkcreate.Checked Then
            load_xgtarget_grid()
            ' From here on, errors are ignored for the rest of this handler, which also covers the
            ' status text and set_warning.
            On Error Resume Next '22/6 to avoid problems with _cmbtable_0.Focus()
            _cmbtable_0.Focus()
            ToolStripStatusLabel1.Text = "See the Options tab for Create Table Options"
        Else
            change_table_name(0)
        End If
        set_warning()
    End Sub

    ''' <summary>
    ''' Create mode makes columns 1 and 2 editable and shows column 3. Append mode makes both
    ''' read-only and hides column 3.
    ''' </summary>
    Private Sub xgtab_set_cols_visible(ByVal createmode As Boolean)
        xgTab.Columns.Item(1).ReadOnly = Not createmode
        xgTab.Columns.Item(2).ReadOnly = Not createmode
        xgTab.Columns.Item(3).Visible = createmode
    End Sub

    Private Sub chkdel_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdel.CheckStateChanged
        set_warning()

    End Sub

    Private Sub chkdrop_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdrop.CheckStateChanged
        set_warning()
    End Sub

    Private Sub chkmode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkmode_1.CheckedChanged, _chkmode_0.CheckedChanged

        Try

            ' Script output is possible with either mode option, but the bulk controls apply only
            ' to mode 0.
            chkscript.Enabled = (chkmode(0).Checked Or chkmode(1).Checked)
            txtbulk.Enabled = chkmode(0).Checked
            chkbulk.Enabled = chkmode(0).Checked
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > chkmode_CheckStateChanged: ", excep.Message)
        End Try

    End Sub

    Private Sub chksametab1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chksametab1.CheckStateChanged
        Try
            ' Unchecking only clears the flag. set_source_same_schema_name runs only when the
            ' option is switched on.
            load_options.same_schema_name = (chksametab1.CheckState = CheckState.Checked)
            If load_options.same_schema_name = True Then set_source_same_schema_name()
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > chksametab1_CheckStateChanged: ", excep.Message)
        End Try

    End Sub

    Private Sub chksametab2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chksametab2.CheckStateChanged
        Try
            ' As with the schema option, the source names are re-applied only when the option is
            ' turned on.
            load_options.same_name = (chksametab2.CheckState = CheckState.Checked)

            If load_options.same_name = True Then set_source_same_name()
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > chksametab1_CheckStateChanged: ", excep.Message)
        End Try


    End Sub

    ''' <summary>
    ''' The index says which database combo changed. Index 0 sets the target db, recolours the form
    ''' and reloads the target grid for the current table text. Index 1 and 2 set source_db and
    ''' reset the source, and index 2 also hides the source Type column.
    ''' </summary>
    Private Sub cmbdbs_TextChanged(ByVal index As Short)


        Dim temp As String
        Try

            Dim newdb As AQTDatabase
            newdb = Databases.GetComboItem(cmbdbs(index))

            Select Case index
                Case 0
                    db = newdb
                    set_dbs_color(db)
                Case 1
                    source_db = newdb
                Case 2
                    source_db = newdb
                    xgSource.Columns.Item(1).Visible = False
            End Select
            Select Case index
                Case 0
                    load_xgtab(db, _cmbtable_0.Text)
                Case 1, 2
                    reset_source()
            End Select

            ' db stays Nothing until a target database is resolved, so the check avoids reading
            ' aqt_type too early.
            If db IsNot Nothing Then
                chktodate.Visible = (db.aqt_type = "O")
            End If

        Catch excep As System.Exception
            temp = "dbaload > cmbdbs_TextChanged: "
            Call err_msg_simple(temp, excep.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Only source combo 1 is routed here, through the shared index-based handler.
    ''' </summary>
    Private Sub cmbdbs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmbdbs_1.SelectedIndexChanged
        Try

            cmbdbs_TextChanged(1)
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > cmbdbs_SelectedIndexChanged: ", excep.Message)
        End Try

    End Sub

    Private Sub cmbmode_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbmode.TextChanged
        set_warning()
    End Sub

    Private Sub cmbmode_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbmode.SelectedIndexChanged
        Try
            set_warning()
            change_load_mode()
            ' Only non-first load modes fetch a key, and only when none is entered yet.
            ' SelectedIndex 0, or a filled key box, skips the lookup.
            If cmbmode.SelectedIndex > 0 And txtkey.Text = "" Then get_pk_for_table()
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > cmbmode_SelectedIndexChanged: ", excep.Message)
        End Try
    End Sub

    Private Sub cmbsheet_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        _comview_1.Enabled = cmbsheet.Text <> ""
    End Sub

    Private Sub cmbtable_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Only edits made in append mode are flagged, and the Leave handlers then apply the new
        ' name and reset the flag.
        If chkcreate.CheckState = CheckState.Unchecked Then table_name_changed = True
    End Sub

    Private Sub _cmbtable_0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cmbtable_0.SelectedIndexChanged
        Try
            change_table_name(0)
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > _cmbtable_0_SelectedIndexChanged: ", excep.Message)
        End Try

    End Sub

    Private Sub _cmbtable_1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cmbtable_1.SelectedIndexChanged
        Try
            change_table_name(1)
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > _cmbtable_1_SelectedIndexChanged: ", excep.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Re-applies the table name on every focus loss, whether or not it was edited.
    ''' </summary>
    Private Sub _cmbtable_0_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cmbtable_0.Leave
        Try
            change_table_name(0)
            table_name_changed = False
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > _cmbtable_0_Leave: ", excep.Message)
        End Try

    End Sub

    Private Sub _cmbtable_1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cmbtable_1.Leave
        Try
            change_table_name(1)
            table_name_changed = False
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > _cmbtable_1_Leave: ", excep.Message)
        End Try

    End Sub

    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        ' The flag is set before the abort call so that code checking abort sees it even if
        ' AbortQuery fails. The running query is identified by comabort.Tag.
        abort = True
        AbortQuery(db, comabort.Tag)
    End Sub

    Private Sub comact_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comact.Click
        Dim temp As String
        Dim mespass As String
        Try
            temp = ""
            ' temp receives any error text from opening. Only an empty result activates the
            ' workbook and shows Excel, honouring the read-only box.
            xs = excel_open_file(load_options.local_filename, "", xa, xw, temp, False, False, chkro.Checked)
            If temp = "" Then
                xw.Activate()
                xa.Visible = True
            End If
        Catch excep As System.Exception
            mespass = "dbaload > comact_Click: "
            Call err_msg_simple(mespass, excep.Message)
        End Try
    End Sub


    Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Requires a target table name. The list is then refreshed here as well as inside
    ''' query_pk_for_table when a key was chosen, so set_pk_list can run twice.
    ''' </summary>
    Private Sub comkey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comkey.Click
        If _cmbtable_0.Text = "" Then
            MsgBox("Specify a target table first")
            On Error Resume Next '22/6 to avoid problems with _cmbtable_0.Focus()
            _cmbtable_0.Focus()
            Exit Sub
        Else
            query_pk_for_table()
            set_pk_list()
        End If


    End Sub

    Private Sub query_pk_for_table()
        Dim Tname As String
        Try
            Tname = _cmbtable_0.Text
            If dbug Then mod_trace("dbaloadPK", Tname)
            ' The key is looked up for the typed table before the dialog opens, with progress
            ' reported through the status label and comabort.
            get_primary_key(db, 3, , , , ToolStripStatusLabel1, comabort, True, Tname)

            ' dbapk's properties must be set before ShowDialog, since the modal dialog reads them
            ' while open. It is asked to offer saving the key rather than saving it automatically.
            dbapk.db = db
            dbapk.Tname = Tname
            dbapk.called_by_data = False
            dbapk.ask_to_save_pk = True
            dbapk.auto_save_pk = False
            dbapk.ShowDialog()
            ' A zero in indnum(3) after the dialog closes skips the key list refresh.
            If indnum(3) = 0 Then Exit Sub
            set_pk_list()
        Catch excep As System.Exception
            Call err_msg_simple("dbaload > query_pk_for_table: ", excep.Message)
        End Try
    End Sub

End Class
