' Drives a form for building and running a MERGE statement that moves data from a source table or
' query into a target table. On load the form reads both tables' columns into two collections,
' fills four three-column grids (a tick box, the target column and a source column picked from the
' source columns), and looks up primary keys used as the match columns. Picking a table through
' the selection dialog replaces the form's database connection and reloads the column lists, the
' grids and the keys. The Run button copies the screen into an aqtmerge object, which generates
' the SQL. That SQL is then executed and the affected row count is reported.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms

Imports Microsoft.Win32

Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Tools
Imports Xceed.Grid
Imports Xceed.Grid.Editors

Imports AQT.ModExport
Imports AQT.ModString

Partial Friend Class dbamerge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set from db during load and left False when there is no database, so Oracle-only and SQL
    ''' Server-only controls stay hidden or disabled.
    ''' </summary>
    Dim is_oracle As Boolean = False, is_sqlserver As Boolean = False

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Order matters: grids must exist before changed_table fills them, and the database type flags
    ''' must be known before Setup_Window shows or hides the type-specific panels. Any exception
    ''' leaves the form partly set up without a message.
    ''' </summary>
    Private Sub dbamerge_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim splitter_dist As Integer

        Try
        initialise_form(Me, False)
        set_backcolor(Me, db)
        ' splitter_dist is handed to window_setpos_simple and is applied to the splitter later,
        ' only if it then holds a positive value.
        window_setpos_simple(Me, 3, 47, "", False, False, splitter_dist, 0, 0, 0, False, False)
        sc.BackColor = Me.BackColor

        ' setting_up stays True from here until the form is fully built, and SomethingChanged and
        ' SetGridsEnabled run only after it is cleared.
        DoEvents()
        setting_up = True

        cols1 = New Collection
        cols2 = New Collection

        txtinto.Text = tabname
        load_cmbdbs(cmbdbs, db)
        mrg = New aqtmerge
        mrg.db = db
        ' The id boxes take mrg's defaults only when empty, so values already in the boxes are
        ' kept.
        If txtid1.Text = "" Then txtid1.Text = mrg.tabid
        If txtid2.Text = "" Then txtid2.Text = mrg.fromtabid

        init_ec(ec, True, db, False)
        With ec
            .ReadOnly = True
            .WordWrap = False
            .ShowHorizontalScroller = True
            .ShowVerticalScroller = True
            .BorderStyle = BorderStyle.FixedSingle
        End With

        SetupGrids()
        changed_table(0, True)

        ' The leading spaces leave room for the run image placed on the button next.
        btnok.Text = "   " + btnok.Text.Trim
        SetButtonImage(btnok, "run", Nothing, True)

        If db IsNot Nothing Then
            is_oracle = db.is_oracle
            is_sqlserver = db.aqt_type = "M"
        End If
        Setup_Window()

        If splitter_dist > 0 Then
            sc.SplitterDistance = splitter_dist
        End If

        setting_up = False
        SetGridsEnabled()
        SomethingChanged()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Setup_Window()
        Try
        ' has_colnames keeps its earlier value when there is no database; it controls both the
        ' column-name panel and the height of pnlN (140 with it, 90 without).
        If db IsNot Nothing Then has_colnames = db.aqt_type = "D" Or is_sqlserver
        pnlora.Visible = is_oracle
        gbora.Enabled = is_oracle
        gbsql.Enabled = is_sqlserver

        rbMD.Visible = Not is_oracle

        txtoutput.Text = opt.MergeOutput.value

        'Resize panels - Oracle
        If is_oracle Then
            pnlM.Top = 100
        Else
            pnlM.Top = 75
        End If

        pnlcoln.Visible = has_colnames
        Dim pnlnsize As Integer = If(has_colnames, 140, 90)
        pnlN.Height = pnlnsize

        ' Places the tab control just below the source group box and stretches it to the bottom of
        ' the splitter's first panel with a 5-pixel margin.
        tc.Top = gbfrom.Top + gbfrom.Height + 5
        tc.Height = sc.Panel1.Height - tc.Top - 5

        For Each cmb As ComboBox In New ComboBox() {cmb1, cmb2}
            With cmb
                .Items.Clear()
                .Items.Add("Match")
                .Items.Add("Not Matched")
                ' The third choice exists only on SQL Server, so both combos have two items
                ' elsewhere and always start on "Match".
                If is_sqlserver Then .Items.Add("Not Matched by Source")
                .SelectedIndex = 0
            End With
        Next
        set_menu_image(menhelp, "help")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' All four grids share the same layout: a tick box, the target column name and the column to
    ''' take the value from. Only the first header differs, so xgN reads "Insert?" instead of
    ''' "Upd?".
    ''' </summary>
    Private Sub SetupGrids()
        Try
        For Each xg As GridControl In New GridControl() {xgM, xgN, xg1, xg2}
            grid_setup_xg(xg, True, True, "simple")
        Next

        For Each xg As GridControl In New GridControl() {xgM, xg1, xg2}
            grid_setcols_xg(xg, "Upd?,Column,Update From", "", False, "b,s,s", "", "", True, "", False, "")
        Next
        grid_setcols_xg(xgN, "Insert?,Column,Insert From", "", False, "b,s,s", "", "", True, "", False, "")

        For Each xg As GridControl In New GridControl() {xgM, xgN, xg1, xg2}
            With xg
                .ReadOnly = False
                ' The target column name is read-only so it always matches the row's Tag. Sorting
                ' is switched off so rows keep the order of cols1.
                .Columns(1).ReadOnly = True
                .SingleClickEdit = True
                .RowSelectorPane.Visible = True
                grid_add_column_manager_row(xg)
                For Each col As Column In .Columns
                    col.CanBeSorted = False
                Next
                ' Attached to the row template so rows added later by load_xgcols raise the same
                ' handler.
                AddHandler .DataRowTemplate.CellValueChanged, AddressOf xg_CellValueChanged
            End With
        Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' index 0 selects the target table, 1 the source table and 2 the error table. An empty
    ''' dbanewtab_tabname after the dialog means nothing was chosen, and nothing changes.
    ''' </summary>
    Private Sub comsel_Click(ByVal index As Int16)
        Try
        dbanewtab_tabonly = True
        dbanewtab_schemaonly = False
        dbanewtab_comfrom = "C"
        dbanewtab.db = db
        If db IsNot Nothing Then dbanewtab.dbg = db.db_group
        dbanewtab.title = "Select table"
        dbanewtab.set_table_list(If(index = 0, txtinto.Text, txtfrom.Text))
        dbanewtab.showdblist = True
        ' Only the target may come from a different database.
        dbanewtab.allow_diffdb = index = 0
        dbanewtab.showcopy = False
        dbanewtab_type = ""
        dbanewtab.ShowDialog()

        If Len(dbanewtab_tabname) = 0 Then
            Exit Sub
        End If
        If index = 2 Then
            txterrtab.Text = dbanewtab_tabname
            SomethingChanged()
            Exit Sub
        End If
        ' dontgetpk is True only while the database combo and table text are being set. It is
        ' cleared before changed_table, so that call does fetch the key. The catch clears it too,
        ' so a failure cannot leave it set.
        dontgetpk = True
        ' The chosen table's database replaces the form's connection, so later column and key
        ' lookups go to it.
        db = dbanewtab_db
        cmbdbs.Text = db.name
        GetTable(index).Text = dbanewtab_tabname_quoted
        dontgetpk = False
        If index = 0 Then rb1.Checked = True

        changed_table(index, True)
        SomethingChanged()
        SetGridsEnabled()
        Catch ex As Exception
            err_msg("comsel_Click: ", ex.Message)
            dontgetpk = False
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads only the changed side's columns into cols1 (index 0) or cols2 (otherwise). All four
    ''' grids are then reloaded, because each one lists target columns and offers source columns.
    ''' </summary>
    Private Sub changed_table(ByRef index As Int16, Optional ByRef get_pks As Boolean = True)
        Try
        Dim slot1 As Int16, slot2 As Int16
        If index = 0 Then
            slot1 = get_colinfo(db, GetTableName(0), "", "", "", "", "", statmsg, Nothing, False, False, False, "", Nothing, False, "T", True, "", False)
            PopulateCols(slot1, cols1)
        Else
            slot2 = get_colinfo(db, GetTableName(1), "", "", "", "", "", statmsg, Nothing, False, False, False, "", Nothing, False, "T", True, "", False)
            PopulateCols(slot2, cols2)
        End If

        For Each xg As GridControl In New GridControl() {xgM, xgN, xg1, xg2}
            load_xgcols(xg)
        Next
        SetColumnWidths()
        chkshowM.Checked = False
        chkshowN.Checked = False
        If get_pks And dontgetpk = False Then
            ' The old match columns are cleared before the key lookup, so a table without a key is
            ' left with none.
            GetMatchCols(index).Text = ""
            get_pk_for_table(index, True)
        End If
        Catch ex As Exception
            err_msg("changed_table: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A failing slot lookup is swallowed after the Clear, so the collection ends up empty rather
    ''' than keeping the previous table's columns.
    ''' </summary>
    Private Sub PopulateCols(ByVal slotno As Int16, ByVal cols As Collection)
        cols.Clear()
        Try
            For Each col As column_type In tabinfo(slotno).cols
                cols.Add(col.Name)
            Next
        Catch
        End Try
    End Sub


    Private Sub rb1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb2.CheckedChanged, rb1.CheckedChanged
        Try
        txtfrom.Visible = rb1.Checked
        txtquery.Visible = rb2.Checked
        SomethingChanged()
        Catch ex As Exception
        End Try
    End Sub

    Private Function GetTable(ByVal index As Integer) As TextBox
        Return If(index = 0, txtinto, txtfrom)
    End Function

    Private Function GetMatchCols(ByVal index As Integer) As TextBox
        Return If(index = 0, txtcols1, txtcols2)
    End Function

    Private Function GetGrid(ByVal index As Integer) As GridControl
        Return If(index = 0, xgM, xgN)
    End Function

    Private Function GetTableName(ByVal index As Integer) As String
        ' A query source is wrapped in parentheses so it can be used where a table name is
        ' expected.
        Return If(index = 0, txtinto.Text, If(rb2.Checked, "(" + txtquery.Text + ")", txtfrom.Text))
    End Function

    ''' <summary>
    ''' Key cache slot 3 is reused. The key is fetched again unless slot 3 already holds this table
    ''' name, a matching database name (dbname is always empty here) and at least one key column.
    ''' </summary>
    Private Sub get_pk_for_table(ByRef index As Int16, ByRef prompt_if_not_found As Boolean)
        Try
        Dim tabname As String = "", dbname As String = "", schema As String = "", tcname As String = "", thiskey As String = ""
        tabname = GetTableName(index)
        If tabname = "" Then Exit Sub
        If StrComp(tabname, index_tabname(3), CompareMethod.Text) <> 0 Or StrComp(dbname, index_dbname(3), CompareMethod.Text) <> 0 Or indnum(3) = 0 Then
            split_tabname(db, tabname, schema, tcname, False, thiskey, "")
            If dbug Then
                mod_trace("dbadcomp", tabname, schema, tcname, thiskey, "", "", "", "")
            End If
            get_primary_key(db, 3, schema, tcname, thiskey, statmsg, Nothing, False, "", Nothing)
            ' The form is shown first so the key dialog has a visible owner. If the user cannot
            ' pick a key, set_pk_list is skipped.
            If indnum(3) = 0 And prompt_if_not_found Then
                MyBase.Show()
                If query_pk_for_table(index) = False Then
                    Exit Sub
                End If
            End If
        End If
        set_pk_list(index)
        Catch ex As Exception
            err_msg("get_pk_for_table: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True once the key dialog has been shown, whatever the user chose in it. It returns
    ''' False when the table or query is empty, its columns cannot be found, or an error occurs.
    ''' </summary>
    Private Function query_pk_for_table(ByRef index As Int16) As Boolean
        Dim temp_colinfo_slot As Int16, ans As Boolean
        Dim tname As String, schema As String = "", tc As String = "", key As String = ""
        query_pk_for_table = False

        Try
        If index = 0 Or (index = 1 And rb1.Checked) Then
            tname = GetTable(index).Text
            If tname = "" Then Exit Function
            split_tabname(db, tname, schema, tc, False, key, "")
            If dbug Then
                mod_trace("dbadatacompPK", tname, schema, tc, key, "", "", "", "")
            End If
            get_primary_key(db, 3, schema, tc, key, statmsg, Nothing, True, "", Nothing)
        Else
            tname = "(" + txtquery.Text + ")"
            ' A length of 2 means only the added parentheses, which is an empty query.
            If Len(tname) = 2 Then Exit Function
        End If

        temp_colinfo_slot = get_colinfo(db, tname, "", "", "", "", "", statmsg, Nothing, False, False, False, "", Nothing, False, "T", True, "", False)
        ' Slot 0, or a slot with no columns, means the table or query could not be read.
        If temp_colinfo_slot = 0 Then
            ans = True
        Else
            If tabinfo(temp_colinfo_slot).cols.Count = 0 Then
                ans = True
            End If
        End If
        If ans = True Then
            MsgBox("Cannot find table " & tname & " in database " & db.name, MsgBoxStyle.Information)
            Exit Function
        End If

        'select columns for primary key
        dbapk.db = db
        dbapk.Tname = tname
        dbapk.called_by_data = False
        ' A derived query has no stored key, so saving the chosen key is offered only for real
        ' tables.
        dbapk.ask_to_save_pk = index = 0 Or (index = 1 And rb1.Checked)
        dbapk.auto_save_pk = False
        dbapk.ShowDialog()
        query_pk_for_table = True

        Catch ex As Exception
            err_msg("query_pk_for_table: ", ex.Message)
        End Try
    End Function

    Private Sub selpk(ByVal index As Integer)
        Dim ok As Boolean

        Try
        ok = query_pk_for_table(index)
        If ok Then
            set_pk_list(index)
            SomethingChanged()
        End If
        Catch ex As Exception
            err_msg("selpk ", ex.Message)
        End Try
    End Sub

    Private Sub err_msg(ByVal modname As String, ByVal msg As String)
        err_msg_simple("dbamerge > " + modname, msg, "")
    End Sub

    Private Sub btnsel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsel.Click
        comsel_Click(0)
    End Sub

    Private Sub btnselfrom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselfrom.Click
        If rb2.Checked Then
            EditQuery()
        Else
            comsel_Click(1)
        End If
    End Sub

    Private Sub btnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' GenSQL reports problems through outmsg. Any text there stops the run and is shown in the
    ''' status bar instead.
    ''' </summary>
    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        Dim sql As String, msg As String = "", ok As Boolean, num_rows_affected As Integer
        Try
        msg = ""
        Dim outmsg As String = ""
        Call set_aqtmerge_from_screen()
        sql = mrg.GenSQL(outmsg, True)
        If outmsg <> "" Then
            statmsg.Text = outmsg
            Exit Sub
        End If

        Dim exporting As String = "N"
        ' "S" is passed only when SQL Server has an output target set, so the statement's output
        ' is treated as an export.
        If is_sqlserver And mrg.sqlserver_output <> "" Then exporting = "S"
        SQLHistory.runfrom = "Merge Table"
        do_sql_new(db, sql, Name, opt.maxrows(db), opt.maxcol(db), Nothing, exporting, ok, msg, num_rows_affected, False, statmsg, _
                   Nothing, Nothing, False, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, _
                   opt.hist_inc_merge(db), False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, _
                   Nothing, Nothing, Nothing, Nothing, "", Nothing, True)

        If ok Then
            Dim affected_msg As String
            ' sqlexec_numrows of -1 means the driver gave no count. Otherwise, for example, 3
            ' gives "3 rows affected" through format_word.
            If sqlexec_numrows = -1 Then
                affected_msg = "Unknown number of rows"
            Else
                affected_msg = format_word("row", sqlexec_numrows, False)
            End If
            msg = "Statement run OK. " & affected_msg & " affected"
            MsgBox(msg, MsgBoxStyle.Information)
        Else
            MsgBox(msg, MsgBoxStyle.Exclamation)
        End If
        statmsg.Text = msg
        Catch ex As Exception
            err_msg("Run", ex.Message)
        End Try
    End Sub

    Private Sub btnselpk1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselpk1.Click
        selpk(0)
    End Sub

    Private Sub btnselpk2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselpk2.Click
        selpk(1)
    End Sub

    Private Sub rbMN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMN.CheckedChanged, rbMD.CheckedChanged, rbMU.CheckedChanged
        Try
        ' The update panels and xgM are active only for the update choice. The Oracle panel
        ' additionally requires an Oracle database.
        pnlM.Enabled = rbMU.Checked
        pnlM2.Enabled = rbMU.Checked
        pnlora.Enabled = is_oracle And rbMU.Checked
        SomethingChanged()
        GridSetEnabled(xgM, rbMU.Checked)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetGridsEnabled()
        GridSetEnabled(xgM, rbMU.Checked)
        GridSetEnabled(xgN, rbNI.Checked)
        GridSetEnabled(xg1, rb1I.Checked Or rb1U.Checked)
        GridSetEnabled(xg2, rb2i.Checked Or rb2u.Checked)
    End Sub

    ''' <summary>
    ''' Only the look changes: a disabled grid gets the plain style and grey text, but its ReadOnly
    ''' setting is not touched here.
    ''' </summary>
    Private Sub GridSetEnabled(ByVal xg As GridControl, ByVal enab As Boolean)
        Try
        If enab Then
            GridApplyStyle(xg, "", "AQT1")
        Else
            GridApplyStyle(xg, "Plain", "AQT1")
            grid_get_column_manager_row(xg).ForeColor = Color.LightGray
            xg.DataRowTemplate.ForeColor = Color.LightGray
        End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rbNN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNN.CheckedChanged, rbNI.CheckedChanged
        Try
        ' The insert panels and xgN follow the insert choice, in the same way the update controls
        ' follow rbMU.
        pnlN.Enabled = rbNI.Checked
        pnlN2.Enabled = rbNI.Checked
        SomethingChanged()
        GridSetEnabled(xgN, rbNI.Checked)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds xg with one unticked row per target column and no source chosen. With no target
    ''' columns it returns early and keeps the grid's existing rows.
    ''' </summary>
    Private Sub load_xgcols(ByVal xg As GridControl)

        Try
        loading_grid = True
        statmsg.Text = ""
        If cols1.Count = 0 Then Exit Sub

        xg.DataRows.Clear()
        For Each colname As String In cols1
            With xg.DataRows.AddNew
                .Cells(0).Value = False
                .Cells(1).Value = colname
                .Cells(2).Value = Nothing
                ' The Tag keeps the column name on the row itself.
                .Tag = colname
                ' EndEdit commits each new row before the next one is added.
                .EndEdit()
            End With
        Next
        ' The source column list is offered only when the source has columns, so the third column
        ' stays empty if the source is unknown.
        If cols2.Count > 0 Then
            Load_combo(xg, cols2)
        End If

        GridSetColWidth(xg, 200, False, -1, False, Nothing)
        GridSetColWidthH(xg, 200)
        GridApplyStyle(xg, "", "AQT1")
        Catch ex As Exception
            err_msg("loadcols ", ex.Message)
        End Try

        ' loading_grid is set to True at the start of the fill and cleared here.
        loading_grid = False

    End Sub


End Class
