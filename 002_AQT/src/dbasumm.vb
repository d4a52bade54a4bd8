''' <summary>
''' Builds a GROUP BY summary query from another query's SQL. aqtQB parses that SQL, and its table
''' columns fill two grids: xgsumm for grouping columns and xgstat for statistics. Rows picked from
''' the grids become list items holding AQTSummCol objects. Each list change calls gensql, which
''' rebuilds the parser's column collections from the two lists and writes the result into txtsql;
''' that text then drives button enabling, running, charting, copying and handing the SQL back to
''' the SQL window. setvars must run after construction because it stores the database, the source
''' SQL and the owning forms that every later step reads, while the rb1/rb2 choice decides whether
''' the source SQL is summarized directly or wrapped as a derived table.
''' </summary>
Friend Class dbasumm
    Private db As AQTDatabase
    ''' <summary>
    ''' Replaced on every query-type change; gensql empties and refills its QCols and GroupCols
    ''' before calling GenSQL.
    ''' </summary>
    Private qb As aqtQB
    ''' <summary>
    ''' Kept unchanged; ChangeQueryType parses it afresh each time, either as is or wrapped in a
    ''' derived table.
    ''' </summary>
    Private querysql As String
    Private tabname As String
    Private summtype As String
    ''' <summary>
    ''' One combo editor shared by every xgsumm row; build_func_xg refills it for whichever row
    ''' becomes current, so its item list always matches the current row's column type.
    ''' </summary>
    Private combsumm As Xceed.Editors.WinComboBox
    Private combstat As Xceed.Editors.WinComboBox
    ''' <summary>
    ''' When set, run output and status go to this SQL window and btnreturn reuses it; ftab is used
    ''' only when this is Nothing.
    ''' </summary>
    Private fsql As dbasql
    Private ftab As dbatab
    Public button_id As String
    ''' <summary>
    ''' True while grids are being filled so the CurrentRowChanged handlers return at once instead
    ''' of rebuilding editors for half-loaded rows.
    ''' </summary>
    Private GridLoading As Boolean = False
    Private abortbutton As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Chart form kept across clicks so btnchart can reuse it while it is still open.
    ''' </summary>
    Private ch As dbachart
    ''' <summary>
    ''' Written by gensql each time the SQL is regenerated and read only by btnchart; True means at
    ''' least one statistic is numeric or a count.
    ''' </summary>
    Dim ok_to_chart As Boolean

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Charting stays refused until gensql has produced SQL with a numeric or count statistic.
        ok_to_chart = False
    End Sub

    Sub setvars(ByVal indb As AQTDatabase, ByVal query_sql As String,
        ByVal sqlform As dbasql, ByVal dbatabform As dbatab, abort_button As ToolStripButton)


        Try
            db = indb
            querysql = query_sql
            fsql = sqlform
            ftab = dbatabform

            abortbutton = abort_button

            ' This first parse is only read by build_cmbsumm, for GroupBy and IsSimpleQuery;
            ' ChangeQueryType then replaces qb with a fresh parse.
            qb = New aqtQB
            qb.InterpretSQL(db, querysql, False)

            ' The grids must exist before build_cmbsumm, because it leads to ChangeQueryType,
            ' which adds rows to them.
            setup_grids()
            build_cmbsumm()

            ' Applies the numeric-only filter to the rows just loaded, using the check box's
            ' current state.
            chknum_CheckedChanged(Nothing, Nothing)
            Set_Buttons()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnhelp.Click
        show_help(1413, Me)
    End Sub

    Private Sub dbasumm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Set_Buttons()
        Try
            ' An empty text means gensql found a list empty, so nothing runnable, chartable or
            ' copyable exists yet.
            If txtsql.Text = "" Then
                btnrun.Enabled = False
                btnchart.Enabled = False
                btnreturn.Enabled = False
                btncopy.Enabled = False
            Else
                btnrun.Enabled = True
                btnchart.Enabled = True
                btnreturn.Enabled = True
                btncopy.Enabled = True
            End If
            btnclose.Enabled = True
        Catch ex As Exception
        End Try

    End Sub

    Private Sub build_cmbsumm()
        Try
            ' The labels depend on whether the source SQL already groups: if so, rb1 edits that
            ' summary and rb2 summarizes its output.
            If qb.GroupBy Then
                rb1.Text = "Modify your Summary Query"
                rb2.Text = "Summarize the results of your Summary Query"
            Else
                rb1.Text = "Build Summary Query"
                rb2.Text = "Summarize the results of your Query"
                ' The wrapping choice is shown only in the non-grouped case, and only when the
                ' parser does not class the query as simple.
                rb2.Visible = Not qb.IsSimpleQuery
            End If

            ' Setting Checked to True on an already checked button raises no CheckedChanged, so
            ' the reload is called directly; otherwise checking rb1 raises rb1_CheckedChanged,
            ' which does the reload.
            If rb1.Checked Then
                ChangeQueryType()
            Else
                rb1.Checked = True
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub setup_grids()
        Try
            ' Set before the grids change so the row-change handlers do nothing until the editors
            ' are in place.
            GridLoading = True
            combsumm = New Xceed.Editors.WinComboBox
            combstat = New Xceed.Editors.WinComboBox

            grid_setup_xg(xgsumm, True, True, "simple")
            grid_setup_xg(xgstat, True, True, "simple")
            ' Column 0 holds the column name (read-only), column 1 the hidden column type that
            ' drives the function list and numeric filter, column 2 the function combo and column
            ' 3 the alias Name.
            grid_setcols_xg(xgsumm, "Column,Coltype,Function,Name", "", False, "", "", "", True, "", False, "")
            grid_setcols_xg(xgstat, "Column,Coltype,Function,Name", "", False, "", "", "", True, "", False, "")

            With xgsumm
                .ReadOnly = False
                .Columns(0).ReadOnly = True
                .SingleClickEdit = True
                .Columns(1).Visible = False
            End With

            With xgsumm.DataRowTemplate
                ' Editor put on the row template, so every row later added with AddNew gets a
                ' combo in its Function cell.
                .Cells(2).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(combsumm)
            End With

            With xgstat
                .ReadOnly = False
                .Columns(0).ReadOnly = True
                .SingleClickEdit = True
                .Columns(1).Visible = False
            End With

            With xgstat.DataRowTemplate
                .Cells(2).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(combstat)
            End With
            GridLoading = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)

        Try
            If TypeOf e.Control Is Xceed.Editors.WinComboBox Then
                Dim comboBox As Xceed.Editors.WinComboBox = DirectCast(e.Control, Xceed.Editors.WinComboBox)
                ' Drops the list open only when no function has been chosen yet, so an existing
                ' choice is not disturbed.
                If comboBox.TextBoxArea.Text = "" Then comboBox.OpenDropDown()
                ' Attached on each activation and detached on deactivation, so editor_TextChanged
                ' only reacts to the editor currently in use.
                AddHandler comboBox.SelectedValueChanged,
                    AddressOf editor_TextChanged
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)

        Try
            If TypeOf e.Control Is Xceed.Editors.WinComboBox Then
                Dim comboBox As Xceed.Editors.WinComboBox = DirectCast(e.Control, Xceed.Editors.WinComboBox)

                RemoveHandler comboBox.SelectedValueChanged,
                    AddressOf editor_TextChanged
            End If
            ' Returns the cell to the template editor; xgstat_CurrentRowChanged installs a freshly
            ' built combo editor when the row becomes current again.
            e.Cell.ResetCellEditorManager()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Sets the default alias of the current statistic row when its function changes: the function
    ''' text before the first "(", cased by docase, then "_Of_", then the column name, so the user
    ''' gets a name they can overwrite before adding.
    ''' </summary>
    Private Sub editor_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim txtstat As String
        Dim statrow As Xceed.Grid.DataRow
        Dim editor As Xceed.Editors.WinComboBox

        Try
            ' Always works on xgstat's current row, the only grid whose editors get this handler.
            statrow = CType(xgstat.CurrentRow, Xceed.Grid.DataRow)
            If statrow Is Nothing Then Exit Sub

            editor = DirectCast(sender, Xceed.Editors.WinComboBox)
            txtstat = editor.TextBoxArea.Text
            txtstat = text_before(txtstat, "(")
            statrow.Cells(3).Value = docase(txtstat, 3, False) & "_Of_" & statrow.Cells(0).Value
            ' Stretches Name to fill the width left after the Column and Function columns, less a
            ' 5-pixel margin.
            xgstat.Columns("Name").Width = xgstat.Width - xgstat.Columns(0).Width - xgstat.Columns(2).Width - 5
        Catch ex As Exception
            err_msg_simple("dbasumm > editor_TextChanged: ", ex.Message, "")
        End Try

    End Sub

    Private Sub ChangeQueryType()
        Dim sql As String
        Dim col, colname, colexpr As String
        Dim dr, dr1 As Xceed.Grid.DataRow
        Dim obj As Object
        Dim qc As QCol
        Dim tc As QTabCol
        Dim scol As AQTSummCol
        Dim olbi As ListItemObj
        Dim collist As String
        Dim gbcol As QCol

        Try

            ' Both grids and both lists are emptied, so switching between rb1 and rb2 discards any
            ' columns already chosen.
            xgsumm.DataRows.Clear()
            xgstat.DataRows.Clear()
            lstsumm.Items.Clear()
            lststat.Items.Clear()

            If rb1.Checked Then
                sql = querysql
            ElseIf rb2.Checked Then
                ' Wrapping makes the query's result the only source, e.g. "select x, count(*) from
                ' t group by x" becomes "select * from (select x, count(*) from t group by x) as
                ' a", so its output columns become summarizable.
                sql = "select * from (" + querysql + ") as a"
            Else
                ' With neither button checked the grids stay empty and qb keeps its previous
                ' parse.
                Exit Sub
            End If

            qb = New aqtQB
            qb.InterpretSQL(db, sql, False)

            GridLoading = True

            ' Row 0 of xgstat is always this fixed count(*) row; chknum_CheckedChanged and
            ' xgstat_CurrentRowChanged both rely on that index.
            dr = xgstat.DataRows.AddNew
            dr.Cells(0).Value = ("Number of Rows")
            dr.Cells(2).Value = ("count(*)")
            dr.Cells(3).Value = ("Row_Count")
            dr.Cells(2).ReadOnly = True
            dr.FitHeightToEditors = True
            dr.EndEdit()
            dr = Nothing
            '
            ' send list of columns to grids for ordering and summarizing on
            '
            For Each qt As QTab In qb.QTabs

                ' With several tables each name is prefixed with the table's formatted correlation
                ' and a dot, e.g. correlation b and column id give "b.id", so same-named columns
                ' stay distinct.
                If qb.QTabs.Count > 1 Then
                    collist = qt.Correl_formatted & "."
                Else
                    collist = ""
                End If

                For Each tc In qt.Cols
                    col = collist & tc.Colname

                    dr = xgsumm.DataRows.AddNew
                    dr.Cells(0).Value = (col)
                    dr.Cells(1).Value = (tc.coltype)
                    ' The QTabCol in Tag is passed to AQTSummCol by the add buttons and tested by
                    ' get_colexpression_from_grid.
                    dr.Tag = tc

                    dr.FitHeightToEditors = True
                    dr.EndEdit()
                    dr = Nothing

                    dr1 = xgstat.DataRows.AddNew
                    dr1.Cells(0).Value = (col)
                    dr1.Cells(1).Value = (tc.coltype)
                    dr1.Tag = tc

                    dr1.FitHeightToEditors = True
                    dr1.EndEdit()
                    dr1 = Nothing

                Next

            Next

            GridSetColWidth(xgsumm, 500, False, -1, False, Nothing)

            GridSetColWidth(xgstat, 500, False, -1, False, Nothing)


            '
            ' Use an existing Summary Query:
            ' load its group-by columns and its summary stats columns into the lists

            If qb.GroupBy Then
                ' Get summary columns
                For Each qc In qb.GroupCols
                    ' Loads the existing query's grouping columns into lstsumm, so editing starts
                    ' from the current summary rather than from empty lists.
                    scol = New AQTSummCol(db, qc.TabCol)
                    scol.func = IIf(qc.TabCol Is Nothing, qc.Expression, qc.Func)
                    scol.aliasname = qc.asname
                    olbi = New ListItemObj(qc.Expression, scol)
                    lstsumm.Items.Add(olbi)
                Next

                ' Select items with GroupOrder 0 are not grouping columns, so they are loaded as
                ' statistics.
                For Each qc In qb.QCols
                    ' Get summary stats cols
                    If qc.GroupOrder = 0 Then
                        scol = New AQTSummCol(db, qc.TabCol)
                        ' The parser keeps an expression on no table column, such as count(*),
                        ' whole in Expression and leaves Func empty.
                        scol.func = IIf(qc.TabCol Is Nothing, qc.Expression, qc.Func)
                        scol.aliasname = qc.asname
                        olbi = New ListItemObj(qc.Expression, scol)
                        lststat.Items.Add(olbi)
                    End If
                Next
            End If

            GridLoading = False

            '
            ' generate sql
            ' highlight first row in columns and summary stats grids 
            gensql()

            If xgstat.DataRows.Count > 0 Then
                xgstat.CurrentRow = xgstat.DataRows(0)
                ' Called explicitly so the function list is set up even if setting CurrentRow
                ' raised no change; for row 0, the count row, the handler returns without building
                ' one.
                xgstat_CurrentRowChanged(Nothing, Nothing)
            End If

            If xgsumm.DataRows.Count > 0 Then
                xgsumm.CurrentRow = xgsumm.DataRows(0)
                xgsumm_CurrentRowChanged(Nothing, Nothing)
            End If
        Catch ex As Exception
            Exit Try
        End Try
    End Sub

    Private Sub btncopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncopy.Click
        Try
            ' Clears the clipboard first so only the SQL text is left on it.
            Clipboard.Clear()
            With txtsql
                clipboard_copy(.Text)
            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds txtsql from the two lists: grouping columns go into QCols with GroupOrder 1, 2, 3
    ''' in list order, then each statistic goes into both QCols and GroupCols, and GenSQL renders
    ''' the result with grouping switched on.
    ''' </summary>
    Private Sub gensql()
        Dim tab, expr As String
        Dim gbcol As QCol
        Dim groupno As Short
        Dim add_group_col As Boolean
        Dim scol As AQTSummCol
        Dim olbi As ListItemObj
        Dim qc As QCol
        Dim lbi As Object
        Dim tabcol As QTabCol
        Dim coltype As String

        Try
            ok_to_chart = False
            ' One grouping column and one statistic are both needed; otherwise the SQL is cleared,
            ' which disables the action buttons through txtsql_TextChanged.
            If lstsumm.Items.Count = 0 Or lststat.Items.Count = 0 Then
                txtsql.Text = ""
                Exit Sub
            End If
            '
            ' load summary query columns
            '
            qb.QCols.Clear()
            qb.GroupCols.Clear()
            ' The QCols and GroupCols are rebuilt from the two lists every time, so the list order
            ' becomes the SELECT order: group columns first, then statistics.
            qb.Qopt.qual = True ' set flag to qualify column names so there is no ambiguity

            groupno = 0
            '
            ' first pick up the columns we are summarizing by
            '
            For Each lbi In lstsumm.Items

                ' A nonzero GroupOrder marks a grouping column; ChangeQueryType reads GroupOrder 0
                ' as a statistic when loading an existing summary.
                groupno += 1
                scol = CType(CType(lbi, ListItemObj).Data, AQTSummCol)
                qc = New QCol(qb)
                qc.TabCol = scol.tabcol
                qc.Func = scol.func
                qc.asname = scol.aliasname
                qc.GroupOrder = groupno

                qb.QCols.Add(qc)

            Next
            '
            ' for each column we are summarizing on, add a row
            '
            For Each lbi In lststat.Items
                ' qc = the QCol of the summary stats column
                qc = New QCol(qb)

                ' Items added from the grids or loaded from an existing query hold an AQTSummCol;
                ' any other Data is taken as bare function text with no table column.
                If TypeOf CType(lbi, ListItemObj).Data Is AQTSummCol Then
                    scol = CType(CType(lbi, ListItemObj).Data, AQTSummCol)
                    qc.TabCol = scol.tabcol
                    qc.Func = scol.func
                    qc.asname = scol.aliasname
                    If Not scol.tabcol Is Nothing Then
                        ' col_type2 maps the column's type to a class for the database group, and
                        ' only class "N" (numeric) makes the result chartable.
                        coltype = col_type2(db.db_group, scol.tabcol.coltype)
                        If coltype = "N" Then
                            ok_to_chart = True
                        End If
                    Else
                        ' A statistic with no table column counts as chartable when its function
                        ' text starts with "count", e.g. count(*).
                        If scol.func.StartsWith("count") Then
                            ok_to_chart = True
                        End If
                    End If
                Else
                    qc.TabCol = Nothing
                    qc.Func = CType(lbi, ListItemObj).Data.ToString
                    ok_to_chart = True
                End If

                qb.QCols.Add(qc)
                qb.GroupCols.Add(qc)

            Next

            ' Set after the lists are loaded so GenSQL emits the grouping form even when the
            ' parsed source had none.
            qb.GroupBy = True
            txtsql.Text = qb.GenSQL(db, "")
            Exit Sub
        Catch ex As Exception
            err_msg_simple("gensql", ex.Message, "")
        End Try

    End Sub

    Private Sub btnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclose.Click
        'closes the form
        Me.Close()
        Exit Sub
    End Sub

    Private Sub btnreturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreturn.Click
        ' With no SQL window linked, one is obtained from the MDI parent to receive the SQL.
        If fsql Is Nothing Then fsql = dbamdi.getsqlform(False, True)

        fsql.setvars(txtsql.Text, db, "", "", "", "", "", False, False, True, 0, False, True)
        fsql.build_table_list(True, False, False, False, False)
        fsql.Focus()
        ' Closes after handing over, so the SQL window becomes the place to edit further.
        Me.Close()
    End Sub

    Private Sub btnadd1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnadd1.Click
        Dim coleval, colexpr, coalias As String
        Dim colrow As Xceed.Grid.DataRow
        Dim clb As ListItemObj
        Dim scol As AQTSummCol

        colexpr = ""
        Try
            colrow = CType(xgsumm.CurrentRow, Xceed.Grid.DataRow)
            If colrow Is Nothing Then Exit Sub
            '
            ' this function transforms a data row from the grid into a valid SQL
            ' statement and collects the fields into a column object
            ' and places an 'alias name' around the sql for the reports object.
            '
            coleval = get_colexpression_from_grid(colrow, colexpr)
            ' Tag is the QTabCol stored when ChangeQueryType filled the grid; function and alias
            ' are copied from the row as they are now.
            scol = New AQTSummCol(db, colrow.Tag)
            scol.func = colrow.Cells(2).Value
            scol.aliasname = colrow.Cells(3).Value
            ' The list shows the full expression with its alias, while Data keeps the separate
            ' parts that gensql needs; adding the same row again adds a second item.
            clb = New ListItemObj(coleval, scol)
            lstsumm.Items.Add(clb)
            gensql()

        Catch ex As Exception
            err_msg_simple("btnadd1", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Turns a grid row into a select expression with its alias for the list text, and returns the
    ''' same expression without the alias through colexpr.
    ''' </summary>
    Private Function get_colexpression_from_grid(ByVal dr As Xceed.Grid.DataRow, ByRef colexpr As String) As String
        Dim tab, sqlc, expr, coleval, strsql As String
        Dim func As String
        '
        ' extract function from the combo box
        '
        func = dr.Cells(2).Value
        ' An untouched Function cell holds Nothing, treated as no function so the bare column is
        ' used.
        If func Is Nothing Then func = ""
        '
        ' build expr from the column name on the data row
        ' and apply the function to it
        If TypeOf dr.Tag Is QCol Then
            expr = dr.Cells(0).Value
            If func <> "" Then
                ' replace_colon combines the chosen function text with the column expression.
                expr = replace_colon(func, expr)
            End If
        Else
            tab = dr.Cells(0).Value.ToString
            expr = format_col_name(db, tab, False, False)
            If func <> "" Then
                expr = replace_colon(func, expr)
            End If
        End If
        colexpr = expr
        '
        ' if an alias name is specified, add it to the expression
        '
        If dr.Cells.Count > 3 Then
            If dr.Cells(3).Value <> "" Then
                expr = expr + " as " & format_col_name(db, dr.Cells(3).Value, True, False)
            End If
        End If

        Return expr

    End Function

    Private Sub btnadd2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnadd2.Click
        Dim coleval, colexpr, coalias As String
        Dim colrow As Xceed.Grid.DataRow
        Dim clb As ListItemObj
        Dim scol As AQTSummCol

        colexpr = ""
        Try
            colrow = CType(xgstat.CurrentRow, Xceed.Grid.DataRow)
            If colrow Is Nothing Then Exit Sub
            '
            ' check a function was specified
            '
            If colrow.Cells(2).Value = "" Then
                MsgBox("You need to specify a Function for the column", MsgBoxStyle.Information)
                Exit Sub
            End If
            '
            ' this function transforms a data row from the grid into a valid SQL
            ' statement and collects the fields into a column object and
            ' assigns an 'alias name' around the sql for the reports object.
            '
            coleval = get_colexpression_from_grid(colrow, colexpr)
            scol = New AQTSummCol(db, colrow.Tag)
            scol.func = colrow.Cells(2).Value
            scol.aliasname = colrow.Cells(3).Value
            clb = New ListItemObj(coleval, scol)
            lststat.Items.Add(clb)

            gensql()

        Catch ex As Exception
            err_msg_simple("btnadd2", ex.Message, "")
        End Try

    End Sub

    Private Sub btndel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndel1.Click
        'removes the selected item from the list and regenerates the sql
        Try
            ' The SQL is regenerated straight away so txtsql never shows a column that is no
            ' longer listed.
            lstsumm.Items.Remove(lstsumm.SelectedItem)
            gensql()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btndel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndel2.Click
        'removes the selected item from the list and regenerates the sql
        Try
            lststat.Items.Remove(lststat.SelectedItem)
            gensql()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub xgsumm_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgsumm.MouseDoubleClick
        ' A double-click on the grid adds its current row as a grouping column, as btnadd1 does.
        btnadd1_Click(Nothing, Nothing)
    End Sub

    Private Sub xgstat_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgstat.GotFocus
        If Not xgstat.CurrentRow Is Nothing Then
            ' Attaches the combo handlers to the current row's Function editor each time the grid
            ' gets focus, so choosing a function updates that row's Name.
            AddHandler xgstat.DataRows(xgstat.DataRows.IndexOf(xgstat.CurrentRow)).Cells("Function").CellEditorManager.ActivatingControl,
                AddressOf CellEditorManager_ActivatingControl
            AddHandler xgstat.DataRows(xgstat.DataRows.IndexOf(xgstat.CurrentRow)).Cells("Function").CellEditorManager.DeactivatingControl,
                AddressOf CellEditorManager_DeactivatingControl
        End If
    End Sub

    Private Sub xgstat_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgstat.MouseDoubleClick
        btnadd2_Click(Nothing, Nothing)
    End Sub

    Private Sub chknum_CheckedChanged(sender As Object, e As EventArgs) Handles chknum.CheckedChanged
        ' Index of the hidden Coltype column.
        Const coltype As Short = 1
        Dim dr As Xceed.Grid.DataRow
        Dim shownum As Boolean
        Dim [ctype] As String

        Try

            shownum = chknum.Checked

            For Each dr In xgstat.DataRows
                If dr.Index <> 0 Then     ' do not hide the count(*) row at index 0
                    If shownum Then
                        [ctype] = col_type2(db.db_group, dr.Cells(coltype).Value)
                        ' With the box checked only rows whose type maps to class "N" stay
                        ' visible; unchecking shows every row again.
                        dr.Visible = ([ctype] = "N")
                    Else
                        dr.Visible = True
                    End If
                End If
            Next

            ' Row 0, the count(*) row, is made visible so the row count can always be chosen.
            If xgstat.DataRows.Count > 0 Then
                xgstat.DataRows(0).Visible = True
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Derives a Name for xgsumm's current row from the text before the first "(" in its Function
    ''' cell, joined with "Of" to the value in its Coltype cell.
    ''' </summary>
    Private Sub combstat_SelectedItemChanged()
        'sets the name of the current row from its function and column
        Dim col As String
        Dim txtstat As String
        Dim statrow As Xceed.Grid.DataRow

        Try
            statrow = CType(xgsumm.CurrentRow, Xceed.Grid.DataRow)
            If statrow Is Nothing Then Exit Sub
            txtstat = statrow.Cells(2).Value
            txtstat = text_before(txtstat, "(")
            statrow.Cells(3).Value = docase(txtstat, 3, False) & "Of" & statrow.Cells(1).Value
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnrun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrun.Click
        'runs the sql
        Const caller As String = "summ>btnrun"
        Dim donaming As Boolean = False
        Dim status As String = ""
        Dim stat1 As Integer = 0

        Try
            ' Output and status go to the SQL window when one is linked, otherwise to the table
            ' form; with neither, nothing runs and the status label is set to empty.
            If fsql IsNot Nothing Then
                ' The request carries the SQL window so the run can report back to it.
                Dim req = New AQTQueryReq With {
                    .sql_window = fsql
                }

                do_sql_new(db, txtsql.Text, caller, opt.maxrows(db), opt.maxcol(db), Nothing, "S",
                    donaming, status, stat1, False, fsql.statsql, fsql.comabort, Nothing,
                    False, False, True, False, True, fsql, Nothing, False, False, 1,
                    False, 1, False, False, False, False, True, False, False, False,
                    Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, Nothing, req,
                    "", Nothing, True
                )
                fsql.statsql.Text = status

            ElseIf ftab IsNot Nothing Then
                do_sql_new(db, txtsql.Text, caller, opt.maxrows(db), opt.maxcol(db), Nothing, "S",
                    donaming, status, stat1, False, ftab.ToolStripStatusLabel1, Nothing, Nothing,
                    False, False, True, False, True, fsql, Nothing, False, False, 1,
                    False, 1, False, False, False, False, True, False, False, False,
                    Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, Nothing, Nothing,
                    "", Nothing, True
                )
                ftab.ToolStripStatusLabel1.Text = status
            End If

            stat.Text = status

        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnup1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnup1.Click
        Try
            ListItemMoveUp(lstsumm)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnd1.Click
        Try
            ListItemMoveDown(lstsumm)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnup2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnup2.Click
        Try
            ListItemMoveUp(lststat)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnd2.Click
        Try
            ListItemMoveDown(lststat)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ListItemMoveUp(ByVal lst As ListBox)
        Try
            ' An index above 0 also rules out -1, no selection; e.g. items A,B,C with B selected:
            ' A is inserted at index 2 giving A,B,A,C, then index 0 is removed leaving B,A,C.
            If lst.SelectedIndex > 0 Then
                Dim oldselect As Integer = lst.SelectedIndex
                Dim newselect As Integer = oldselect - 1
                lst.Items.Insert(oldselect + 1, lst.Items(newselect))
                lst.Items.RemoveAt(newselect)
            End If
        Catch ex As Exception
            err_msg_simple("dbasumm > ListItemMoveUp: ", ex.Message, "")
        End Try

    End Sub

    Private Sub ListItemMoveDown(ByVal lst As ListBox)
        Try
            If lst.SelectedIndex = -1 Then Exit Sub

            ' The last item cannot move down; e.g. A,B,C with A selected: B is inserted at 0
            ' giving B,A,B,C, then index 2 is removed leaving B,A,C.
            If lst.SelectedIndex <> lst.Items.Count - 1 Then
                Dim oldselect As Integer = lst.SelectedIndex
                Dim newselect As Integer = oldselect + 1
                lst.Items.Insert(oldselect, lst.Items(newselect))
                lst.Items.RemoveAt(newselect + 1)
            End If

        Catch ex As Exception
            err_msg_simple("dbasumm > ListItemMoveDown: ", ex.Message, "")
        End Try


    End Sub

    Private Sub dbasumm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' resize form

        Try
            Dim grheight, grwidth, grwidth2, gridwidth As Integer

            ' A floor of 450 keeps the computed heights positive.
            If Me.Height < 450 Then Me.Height = 450

            ' The two group boxes split the height left after 240 pixels of fixed controls, e.g. a
            ' height of 650 gives (650 - 240) / 2 - 10 = 195 each.
            grheight = (Me.Height - 240) / 2 - 10
            gbyGroupCols.Height = grheight
            gpbStats.Top = gbyGroupCols.Top + gbyGroupCols.Height + 10
            gpbStats.Height = grheight
            xgstat.Height = grheight - 50
            chknum.Top = grheight - 25

            grwidth = gpbStats.Width - 160

            ' Widths are only redone when more than 200 pixels remain; e.g. a 560-wide box gives
            ' 400, with 240 for the grids and 160 for the lists.
            If grwidth > 200 Then
                grwidth2 = grwidth * 0.6
                xgsumm.Width = grwidth2
                xgstat.Width = grwidth2

                gridwidth = xgsumm.Left + grwidth2 + 10

                btnadd1.Left = gridwidth
                btnadd2.Left = gridwidth

                gridwidth = gridwidth + btnadd1.Width + 10
                lstsumm.Left = gridwidth
                lststat.Left = gridwidth
                lstsumm.Width = grwidth * 0.4
                lststat.Width = grwidth * 0.4
            End If

            lststat.Height = xgstat.Height
            lstsumm.Height = xgsumm.Height
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub btnchart_Click(sender As Object, e As EventArgs) Handles btnchart.Click
        Dim sql As String
        Dim tab As String
        Dim qi As query_info = Nothing
        Dim newchart As Boolean

        Try
            ' Set by gensql, so it reflects the statistics in the last generated SQL.
            If ok_to_chart = False Then
                MsgBox("Your Summary Query cannot be charted as it does not contain a numeric column")
                Exit Sub
            End If

            sql = txtsql.Text
            init_query_info_type(qi)
            ' Splits the SQL to find its first table, which the chart form takes as its table
            ' name.
            splitsql_queryinfo(db, sql, qi, False, False)

            tab = qi.tab1

            ' A chart form that was closed is disposed, so a new one is made; an open one is
            ' reused and just given the new SQL.
            If ch Is Nothing Then
                newchart = True
            ElseIf ch.IsDisposed Then
                newchart = True
            Else
                newchart = False
            End If

            If newchart Then
                ch = New dbachart
                ch.db = db
                ch.xg = Nothing
                ch.setvars(tab, "", sql, True, db, "", button_id, "", "", False)
            End If

            ch.Show()
            ' Passes the number of grouping columns, which gensql puts first in the SELECT list.
            ch.setcols(sql, lstsumm.Items.Count)
            ' Keeps this form in front so the user can keep editing while the chart shows.
            Me.BringToFront()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub xgstat_CurrentRowChanged(sender As Object, e As EventArgs) Handles xgstat.CurrentRowChanged
        ' rebuild drop down etc.
        ' call from set summary criteria for query with summary columns/stats

        Dim col As String
        Dim dr As Xceed.Grid.DataRow
        Dim [ctype] As String

        Try
            ' Load list of functions which depend on the column type

            If GridLoading Then Exit Sub

            If xgstat.CurrentRow Is Nothing Then Exit Sub

            ' The count(*) row has a fixed, read-only function, so no function list is built for
            ' it.
            If xgstat.DataRows.IndexOf(xgstat.CurrentRow) = 0 Then Exit Sub

            dr = CType(xgstat.CurrentRow, Xceed.Grid.DataRow)

            If dr Is Nothing Then Exit Sub

            col = dr.Cells(1).Value
            ' Refills the shared combstat with the functions that suit this row's column type.
            build_func_xg(db, combstat, col, True, "", False)
            ' A new editor wrapping combstat is put on this row only, so other rows keep the
            ' template editor.
            dr.Cells(2).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(combstat)

            ' Hooks the new editor so choosing a function writes the row's default Name through
            ' editor_TextChanged.
            AddHandler xgstat.DataRows(xgstat.DataRows.IndexOf(xgstat.CurrentRow)).Cells("Function").CellEditorManager.ActivatingControl,
                AddressOf CellEditorManager_ActivatingControl
            AddHandler xgstat.DataRows(xgstat.DataRows.IndexOf(xgstat.CurrentRow)).Cells("Function").CellEditorManager.DeactivatingControl,
                AddressOf CellEditorManager_DeactivatingControl

        Catch ex As Exception
            err_msg_simple("dbasumm > xgstat_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgsumm_CurrentRowChanged(sender As Object, e As EventArgs) Handles xgsumm.CurrentRowChanged
        ' rebuild drop down etc for xgsumm
        ' call from set summary criteria for query with summary columns/stats

        Dim col As String
        Dim dr As Xceed.Grid.DataRow

        Try
            If GridLoading Then Exit Sub

            dr = CType(xgsumm.CurrentRow, Xceed.Grid.DataRow)
            If dr Is Nothing Then Exit Sub

            col = dr.Cells(1).Value
            ' Refills the shared combsumm with the functions suited to this row's column type for
            ' a grouping column.
            build_func_xg(db, combsumm, col, False, "", True)
            dr.Cells(2).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(combsumm)

            ' Opens the function list as soon as the cell is edited, if no function is set yet.
            AddHandler xgsumm.DataRows(xgsumm.DataRows.IndexOf(xgsumm.CurrentRow)).Cells("Function").CellEditorManager.ActivatingControl,
                AddressOf OpenDropDown
            AddHandler xgsumm.DataRows(xgsumm.DataRows.IndexOf(xgsumm.CurrentRow)).Cells("Function").CellEditorManager.ActivatingControl,
                AddressOf xgsumm_CellEditorManager_DeactivatingControl

        Catch ex As Exception
            err_msg_simple("dbasumm > xgsumm_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub OpenDropDown(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        Try
            If TypeOf e.Control Is Xceed.Editors.WinComboBox Then
                Dim comboBox As Xceed.Editors.WinComboBox = DirectCast(e.Control, Xceed.Editors.WinComboBox)
                ' Only an empty combo is opened, so an existing choice is left as it is.
                If comboBox.TextBoxArea.Text = "" Then comboBox.OpenDropDown()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub xgsumm_CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)

        Try
            ' Gives the cell back its template editor after editing.
            e.Cell.ResetCellEditorManager()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtsql_TextChanged(sender As Object, e As EventArgs) Handles txtsql.TextChanged
        Try
            ' Every change to the SQL text, including gensql clearing it, re-evaluates which
            ' buttons are enabled.
            Set_Buttons()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rb1_CheckedChanged(sender As Object, e As EventArgs) Handles rb1.CheckedChanged
        ' A switch raises CheckedChanged on both buttons, so the reload can run twice; each run
        ' rebuilds everything from the current radio state.
        ChangeQueryType()
    End Sub

    Private Sub rb2_CheckedChanged(sender As Object, e As EventArgs) Handles rb2.CheckedChanged
        ChangeQueryType()
    End Sub

 
End Class
