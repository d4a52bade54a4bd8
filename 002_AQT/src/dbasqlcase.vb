' Edits a CASE-style SQL expression in a dialog and keeps the generated text in txtsql in step
' with the controls. On load, set_case_values parses pass_sql into a QBCase object (wc) and fills
' the table and column combos, function text, checkbox, else box and a When/Then grid. After that,
' each control handler pushes its value into wc, and GenSQL writes wc.gensql back to txtsql. The
' loading_grid flag stops regeneration while the controls are being filled. Save copies txtsql
' into pass_sql and sets pass_rc to 1, while cancel only closes.
Imports Xceed.Grid
Imports Xceed.Chart
Imports System.Collections.Generic
Imports Xceed.Editors
Friend Class dbasqlcase
    Inherits System.Windows.Forms.Form
    Public db As AQTDatabase
    Friend qb As aqtQB
    ''' <summary>
    ''' Supplies the table and column to use when the interpreted SQL names no column.
    ''' </summary>
    Public pass_tabcol As QTabCol
    Public pass_sql As String
    ''' <summary>
    ''' Set to 1 only by the save button, so the caller can tell save from cancel.
    ''' </summary>
    Public pass_rc As Short
    ''' <summary>
    ''' The case model that every control feeds. It stays Nothing until set_case_values runs, and
    ''' the handlers return early while it is Nothing.
    ''' </summary>
    Private wc As QBCase

    ''' <summary>
    ''' True while set_case_values fills the controls, so the change events raised by that filling
    ''' do not regenerate SQL or rebuild clauses from a half-filled grid.
    ''' </summary>
    Private loading_grid As Boolean
    ''' <summary>
    ''' Tables must be loaded before set_case_values, so it can find the list item to select. GenSQL
    ''' comes last, after loading_grid has been cleared.
    ''' </summary>
    Private Sub dbasqlcase_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        initialise_form(Me)
        set_backcolor(Me, db)
        statmsg.Text = ""
        Setup_grid()
        LoadTabs()
        set_case_values(pass_sql)
        CaseExpressionChecked()
        GenSQL()

    End Sub

    ''' <summary>
    ''' Each list item carries its QTab as Data. At load time wc is still Nothing, so the selection
    ''' change does nothing, and the columns of the first table are loaded directly here.
    ''' </summary>
    Private Sub LoadTabs()
        Try
            cmbtab.Items.Clear()
            For Each table As QTab In qb.QTabs
                Dim li As New ListItemObj(table.TabName, table)
                cmbtab.Items.Add(li)
            Next
            cmbtab.SelectedIndex = -1

            If cmbtab.Items.Count > 0 Then
                cmbtab.SelectedIndex = 0
                LoadCols(qb.QTabs.Item(1))
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Selecting the first column raises cmbscol_SelectedIndexChanged, which sets wc.col and
    ''' rebuilds the function list once wc exists. Errors are ignored.
    ''' </summary>
    Private Sub LoadCols(ByVal tab As QTab)
        Try
            cmbscol.Items.Clear()
            For Each tabcol As QTabCol In tab.Cols
                Dim li As New ListItemObj(tabcol.Colname, tabcol)
                cmbscol.Items.Add(li)
            Next
            If cmbscol.Items.Count > 0 Then cmbscol.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies table, column, else text, function text and the case flag into wc, then shows the
    ''' generated SQL. When-clauses are not read here, because Load_wc_from_grid keeps them current.
    ''' </summary>
    Private Sub GenSQL()
        If wc Is Nothing Then Exit Sub
        If loading_grid Then Exit Sub

        Dim li As ListItemObj
        If Me.cmbtab.SelectedItem IsNot Nothing Then
            li = Me.cmbtab.SelectedItem
            wc.tab = li.Data
        Else
            wc.tab = Nothing
        End If
        If Me.cmbscol.SelectedItem IsNot Nothing Then
            li = Me.cmbscol.SelectedItem
            wc.col = li.Data
        Else
            wc.col = Nothing
        End If
        wc.elsepart = Me.txtelse.Text
        wc.func = Me.cmbsfunc.Text
        wc.HasCaseExpression = Me.chkcase.Checked

        Me.txtsql.Text = wc.gensql

    End Sub
    Private Sub set_case_values(ByVal insql As String)
        'interpret the SQL and load values into controls

        Try
            loading_grid = True
            ' Sets wc from the parsed input before any control is touched, so the handlers raised
            ' below find wc set but skip GenSQL because loading_grid is True.
            wc = qb.interpret_case_clause(insql)

            ' An interpreted column takes priority, and pass_tabcol only fills the gap.
            If pass_tabcol IsNot Nothing And wc.col Is Nothing Then
                'force the referenced column from the query tables into the criteria grid
                wc.tab = pass_tabcol.Tab
                wc.col = pass_tabcol
            End If
            If wc.tab IsNot Nothing Then
                ' Selecting the table reloads the columns and moves wc.col to the first one,
                ' so the interpreted column is kept here for the column match below.
                Dim keepcol As Object = wc.col
                'select the table in the criteria grid (base)
                For Each li As ListItemObj In Me.cmbtab.Items
                    ' Items are matched with Object.Equals, so the item must hold the same QTab
                    ' object, unless QTab overrides Equals.
                    If Object.Equals(li.Data, wc.tab) Then
                        Me.cmbtab.SelectedItem = li
                    End If
                Next
                For Each li As ListItemObj In Me.cmbscol.Items
                    If Object.Equals(li.Data, keepcol) Then
                        Me.cmbscol.SelectedItem = li
                    End If
                Next
            End If

            ' Setting these raises their change handlers. GenSQL stays suppressed, but
            ' CaseExpressionChecked still updates which controls are enabled.
            Me.cmbsfunc.Text = wc.func
            Me.chkcase.Checked = wc.HasCaseExpression
            Me.xg.DataRows.Clear()
            If wc Is Nothing Then
                Me.txtelse.Text = ""
                Exit Sub
            End If

            Dim dr As DataRow
            For Each whc As QBCase.WhenClause In wc.whenclauses
                dr = Me.xg.DataRows.AddNew
                dr.Cells(0).Value = whc.whenpart
                dr.Cells(1).Value = whc.thenpart
                dr.EndEdit()
                dr = Nothing
            Next
            ' Three empty rows give space to type new clauses. Load_wc_from_grid later keeps at
            ' least three blank rows.
            For X As Short = 1 To 3
                Me.xg.DataRows.AddNew.EndEdit()
            Next
            Me.txtelse.Text = wc.elsepart

            ' More than three rows means at least one clause was interpreted.
            If Me.xg.DataRows.Count > 3 Then
                ModGrid.GridSetColWidth(Me.xg, 500)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        loading_grid = False

    End Sub
    ''' <summary>
    ''' Adds the column-manager header only once, so repeated calls do not stack header rows. For
    ''' example, a 600-wide grid gives each column 600 / 2 - 30 = 270.
    ''' </summary>
    Public Sub Setup_grid()

        If Me.xg.FixedHeaderRows.Count = 0 Then
            Dim colman_Row As ColumnManagerRow
            colman_Row = New ColumnManagerRow
            Me.xg.FixedHeaderRows.Add(colman_Row)
            colman_Row.Visible = True
            colman_Row.AllowColumnResize = True
        End If

        'setup Query grid structure
        grid_setup_xg(Me.xg, True, True, "simple")
        grid_setcols_xg(Me.xg, "When,Then")


        With Me.xg
            .ReadOnly = False
            .RowSelectorPane.Visible = True
            .Columns(0).Width = Me.xg.Width / 2 - 30
            .Columns(1).Width = Me.xg.Width / 2 - 30
            .Columns(0).CanBeSorted = True
            .Columns(1).CanBeSorted = True

        End With

    End Sub
    ''' <summary>
    ''' A cell edit rebuilds the clause list from the grid and then regenerates SQL. Both steps are
    ''' skipped during loading.
    ''' </summary>
    Private Sub dr_CellValueChanged(sender As Object, e As EventArgs) Handles drt.CellValueChanged
        If loading_grid Then Exit Sub

        Load_wc_from_grid()
        GenSQL()


    End Sub

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        Me.Close()
    End Sub
    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
        Dim hcode As Integer
        hcode = 2177
        show_help(hcode, Me)

    End Sub

    Private Sub comsave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsave.Click
        ' Saves the text shown, which may differ from wc.gensql if txtsql was edited by hand.
        Me.pass_sql = Me.txtsql.Text
        Me.pass_rc = 1
        Me.Close()
    End Sub

    Private Sub txtelse_TextChanged(sender As Object, e As EventArgs) Handles txtelse.TextChanged
        Try
            GenSQL()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmbsfunc_TextChanged(sender As Object, e As EventArgs) Handles cmbsfunc.TextChanged
        Try
            GenSQL()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Errors are reported under the tag cmbscol_sic instead of being raised.
    ''' </summary>
    Private Sub cmbscol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbscol.SelectedIndexChanged
        'when column is selected
        'load the functions into the combo box
        On Error GoTo err_handler

        If cmbscol.SelectedItem Is Nothing Then Exit Sub
        If wc Is Nothing Then Exit Sub

        Dim li As ListItemObj

        li = cmbscol.SelectedItem
        wc.col = li.Data

        GenSQL()


        Dim coltype As String
        coltype = wc.col.coltype
        ' The function list depends on the selected column's type, so it is rebuilt on each column
        ' change.
        build_func_combobox(db, cmbsfunc, coltype, False, "", False)

        Exit Sub
err_handler:
        err_msg_simple("cmbscol_sic", Err.Description)


    End Sub
    ''' <summary>
    ''' txtdetail is shared with dbatxtdetail. It is written before the dialog opens and read back
    ''' after it closes, so the function text can be edited in a larger box.
    ''' </summary>
    Private Sub comself_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comself.Click

        txtdetail = cmbsfunc.Text
        dbatxtdetail.ShowDialog()
        cmbsfunc.Text = txtdetail

    End Sub

    ''' <summary>
    ''' The first GenSQL uses the new table with the old column. LoadCols then selects the first
    ''' column, whose handler sets wc.col, and the second GenSQL reflects that column.
    ''' </summary>
    Private Sub cmbtab_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbtab.SelectedIndexChanged
        On Error GoTo err_handler

        If cmbtab.SelectedItem Is Nothing Then Exit Sub
        If wc Is Nothing Then Exit Sub

        Dim li As ListItemObj

        'set the table/col in the grid
        li = cmbtab.SelectedItem
        wc.tab = li.Data
        GenSQL()

        LoadCols(wc.tab)
        GenSQL()

        Exit Sub
err_handler:
        err_msg_simple("cmbtab_sic", Err.Description)

    End Sub

    Private Sub chkcase_CheckedChanged(sender As Object, e As EventArgs) Handles chkcase.CheckedChanged
        CaseExpressionChecked()
        GenSQL()
    End Sub
    ''' <summary>
    ''' Table, column and function controls are usable only when the case box is checked. The else
    ''' box and the grid stay enabled.
    ''' </summary>
    Private Sub CaseExpressionChecked()
        Dim bo As Boolean
        bo = Me.chkcase.Checked
        Me.cmbtab.Enabled = bo
        Me.cmbscol.Enabled = bo
        Me.cmbsfunc.Enabled = bo
        Me.comself.Enabled = bo

    End Sub

    ''' <summary>
    ''' Rebuilds whenclauses in the grid's displayed sort order. Only rows with both cells filled
    ''' become clauses, and any other row counts as blank wherever it sits. For example, two filled
    ''' rows and two blank rows give two clauses and add 3 - 2 = 1 new row.
    ''' </summary>
    Private Sub Load_wc_from_grid()
        'loads the query criteria clauses from the criteria grid into the object

        Dim nbrblank As Short = 0
        With Me.xg
            Dim X As Short
            Try
                wc.whenclauses.Clear()
                For Each dr0 As DataRow In .GetSortedDataRows(True)
                    ' An empty cell compares equal to "", so it counts as blank. A row with only
                    ' one side filled is also counted as blank and dropped.
                    If dr0.Cells(0).Value <> "" And dr0.Cells(1).Value <> "" Then
                        'save only clauses with non-blank value
                        Dim whc As New QBCase.WhenClause
                        whc.whenpart = dr0.Cells(0).Value
                        whc.thenpart = dr0.Cells(1).Value
                        wc.whenclauses.Add(whc)
                    Else
                        nbrblank += 1
                    End If
                Next

                'always ensure a 3 blank rows at end of where clause
                If nbrblank < 3 Then
                    For X = 1 To 3 - nbrblank
                        .DataRows.AddNew.EndEdit()
                    Next

                End If
            Catch ex As Exception

            End Try

        End With

    End Sub

    Private Sub btnup_Click(sender As Object, e As EventArgs) Handles btnup.Click
        MoveUpDown(True)
    End Sub

    Private Sub btndown_Click(sender As Object, e As EventArgs) Handles btndown.Click
        MoveUpDown(False)
    End Sub
    ''' <summary>
    ''' Swaps the cell values with the neighbouring row instead of moving row objects. It then makes
    ''' the neighbour current, so repeated clicks keep moving the same clause. The first row cannot
    ''' move up, and the last row cannot move down.
    ''' </summary>
    Private Sub MoveUpDown(moveup As Boolean)
        Try
            Dim dr1 As DataRow
            Dim dr2 As DataRow
            dr1 = Me.xg.CurrentRow
            dr2 = Nothing
            If dr1 Is Nothing Then Exit Sub

            Dim cr As Short = dr1.Index

            If moveup Then
                If cr > 0 Then
                    dr2 = Me.xg.DataRows(cr - 1)
                End If
            Else
                If cr < Me.xg.DataRows.Count - 1 Then
                    dr2 = Me.xg.DataRows(cr + 1)
                End If
            End If
            If dr2 Is Nothing Then Exit Sub


            'now swap the rows
            Dim s1, s2 As String

            s1 = dr1.Cells(0).Value
            s2 = dr1.Cells(1).Value

            dr1.Cells(0).Value = dr2.Cells(0).Value
            dr1.Cells(1).Value = dr2.Cells(1).Value
            dr2.Cells(0).Value = s1
            dr2.Cells(1).Value = s2

            Me.xg.CurrentRow = dr2
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removing a row rebuilds the clauses, which tops blank rows back up to three, and then
    ''' regenerates SQL.
    ''' </summary>
    Private Sub btndel_Click(sender As Object, e As EventArgs) Handles btndel.Click
        Try
            If Me.xg.CurrentRow Is Nothing Then Exit Sub

            Me.xg.DataRows.Remove(Me.xg.CurrentRow)
            Load_wc_from_grid()

            GenSQL()
        Catch ex As Exception

        End Try
    End Sub
End Class
