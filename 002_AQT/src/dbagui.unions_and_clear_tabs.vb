' Handles the form's checkbox and menu events for the column and where lists, clears result grids
' from tab pages, and manages the union parts kept in QBall. Union edits follow a fixed path: a
' button changes an aqtQB_one or the order of QBall.qblist, ClearTabsFromDisplay closes the shown
' table windows, setgui shows the selected part, and build_uniongrid and build_unioncolsgrid
' refill the two union grids from QBall. QBAll_current is the one-based number of the part being
' edited and is kept within 1..QBall.NumQBs after removals. Most edits end with gensql(db) so the
' generated SQL follows the change, and the flags xgunion_loading and xgwhere_loading make
' handlers ignore events raised while grids are filled.
Option Explicit On
Imports Xceed.Grid
Imports AQT.AQTDB
Imports AQTADO
Imports System.ComponentModel
Imports Xceed.Editors
Imports Xceed.Grid.Editors
Imports Xceed.Utils

Partial Friend Class dbagui
    Inherits System.Windows.Forms.Form

    Private Sub chktypes_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chktypes.CheckedChanged

        ' Column index 2 of xgcols is shown only while chktypes is checked, so this depends on the
        ' column order in xgcols.
        xgcols.Columns(2).Visible = chktypes.Checked
    End Sub
    Private Sub chkdesc_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkdesc.CheckedChanged

        xgcols.Columns(3).Visible = chkdesc.Checked
    End Sub
    Private Sub chksortcols_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chksortcols.CheckedChanged
        lstcols.Sorted = chksortcols.Checked
        ' Setting Sorted back to False does not restore the earlier item order in a WinForms list,
        ' so the column list is reloaded by calling the table combo handler with Nothing
        ' arguments.
        If chksortcols.Checked = False Then cmbtabs_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    'I no longer use this because the wherelist in the dbagui generates the SQL when you press enter with a checkBox
    'this is not a good way to determine if the statement has been edited.
    Private Sub checkBox_activating(sender As Object, e As Xceed.Grid.Editors.CellEditorEventArgs)
        Try
            ' has_checkBox_activating_event lets only one CheckedChanged handler be attached per
            ' activation; checkbox_Deactivating detaches it and clears the flag, so the two calls
            ' must come in pairs.
            If has_checkBox_activating_event = False Then
                Dim activatedCheckBox As Xceed.Editors.WinCheckBox = e.Control
                AddHandler activatedCheckBox.CheckedChanged, AddressOf checkBox_CheckedChanged
                has_checkBox_activating_event = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub checkbox_Deactivating(sender As Object, e As Xceed.Grid.Editors.CellEditorEventArgs)
        Try
            Dim deactivatedCheckBox As Xceed.Editors.WinCheckBox = e.Control
            RemoveHandler deactivatedCheckBox.CheckedChanged, AddressOf checkBox_CheckedChanged
            has_checkBox_activating_event = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub checkBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try


            ' The QWhere behind the current where-list row is kept in the row's Tag, so the
            ' changed checkbox is taken to belong to the current row.
            Dim sqlw As QWhere = CType(xgwhere.CurrentRow, DataRow).Tag
            Debug.Print("checkBox_CheckedChanged " & sqlw.GenWhereClause)
            If TypeOf sender Is Xceed.Editors.WinCheckBox Then
                Dim chk As Xceed.Editors.WinCheckBox = CType(sender, Xceed.Editors.WinCheckBox)
                ' A checked box marks the condition as commented out; the where text, the SQL and
                ' the view are then rebuilt in that order.
                sqlw.CommentedOut = chk.Checked
                txtwhere.Text = QB.GenWhereText(db, chkwnum.Checked)
                gensql(db)
                vwDraw()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub wherelist_cellchangedd(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' While the where grid is being filled, cell changes come from loading rather than
            ' from the user, so nothing is regenerated.
            If xgwhere_loading Then Exit Sub
            Dim sqlw As QWhere = CType(xgwhere.CurrentRow, DataRow).Tag
            If TypeOf sender Is Xceed.Editors.WinCheckBox Then
                Dim chk As Xceed.Editors.WinCheckBox = CType(sender, Xceed.Editors.WinCheckBox)
                sqlw.CommentedOut = chk.Checked
                txtwhere.Text = QB.GenWhereText(db, chkwnum.Checked)
                gensql(db)
                vwDraw()
            End If
        Catch
        End Try
    End Sub

    Private Sub mengby_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mengby.Click
        Try
            ModGrid.grid_set_groupby_Visible(current_xg, False, True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mencleargrids_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mencleargrids.Click
        Try
            ClearAllTabs()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Removes every tab page except the first, walking from the last page down so a removal never
    ''' shifts a page still to be visited. With five pages t runs 5, 4, 3, 2, and pages at indexes 4
    ''' to 1 are cleared and removed while page 0 stays. With one page the loop does not run.
    ''' </summary>
    Private Sub ClearAllTabs()
        Try
            Dim t As Short
            Dim numtabs As Short = tc.TabPages.Count
            For t = numtabs To 2 Step -1

                Dim tp As TabPage = tc.TabPages(t - 1)
                ClearOneTab(tp)
                tc.TabPages.Remove(tp)

            Next
            ' A full garbage collection is forced once, after every grid has been disposed.
            GC.Collect()

        Catch ex1 As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only pages whose Tag holds a GridControl are touched. The grid is cleared, unlinked from the
    ''' page's Tag and controls, passed to SessionDeleteGrid when qbsess exists, and disposed last,
    ''' after the page and the session call no longer need it.
    ''' </summary>
    Private Sub ClearOneTab(ByVal tp As TabPage)
        Try

            Dim xg As GridControl
            If TypeOf tp.Tag Is GridControl Then
                xg = CType(tp.Tag, GridControl)
                xg.Clear()
                tp.Tag = Nothing
                tp.Controls.Remove(xg)

                If qbsess IsNot Nothing Then
                    SessionDeleteGrid(xg)
                End If
                xg.Dispose()

            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Fills stmt_type_chkboxes with the five statement-type checkboxes in a fixed order;
    ''' initialize_window calls it before load_options.
    ''' </summary>
    Private Sub Load_type_collection()
        stmt_type_chkboxes = New Collection
        stmt_type_chkboxes.Add(chk_type_sel)
        stmt_type_chkboxes.Add(chk_type_selinto)
        stmt_type_chkboxes.Add(chk_type_view)
        stmt_type_chkboxes.Add(chk_type_other)
        stmt_type_chkboxes.Add(chk_use_with)

    End Sub
    Private Sub opt_stype_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        opt_stmt_type(CType(sender, CheckBox))

    End Sub

    Private Sub chkwith_collist_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkwith_collist.CheckedChanged
        ' The option is stored in Qopt before gensql runs, so the regenerated statement uses the
        ' new setting.
        Qopt.WithGenCols = chkwith_collist.Checked
        gensql(db)
    End Sub

    Private Sub menunsql_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menunsql.CheckedChanged
        gensql(db)
    End Sub
    ''' <summary>
    ''' Removes the join lines, then closes the window of each QTab in QB. DoNotClearQTab is set on
    ''' each guitab before Close, so closing the window is asked not to clear its QTab.
    ''' </summary>
    Private Sub ClearTabsFromDisplay()
        Try
            QB.RemoveAllJoinLines()
            Dim qt As QTab
            For Each qt In QB.QTabs
                qt.guitab.DoNotClearQTab = True
                qt.guitab.Close()
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SaveTablePositions()
        Try
            ' Records get_tabpos(True) in QBall against part QBAll_current, so callers run it
            ' before the view switches to another part.
            QBall.SetTablePositions(QBAll_current, get_tabpos(True))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' init_window is raised first, and the statement-type collection is built before options load.
    ''' menreopen is enabled only when queryname is non-empty.
    ''' </summary>
    Private Sub initialize_window()
        init_window = True

        Load_type_collection()
        load_options()
        set_caption()
        mensave.Enabled = True


        Module1.gui_setting_up = True
        dbsactive = True
        If queryname = "" Then
            menreopen.Enabled = False
        Else
            menreopen.Enabled = True
        End If
        ' The stored setting defaults to "y", so the view grid is checked unless another value has
        ' been saved.
        set_viewgrid_checked((Get_Setting("Settings", "QBShowGrid", "y", False, False) = "y"))
    End Sub
    Private Sub btnUnLBrakI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnLBrakI.Click

        ChangeUnionInc(0)

    End Sub

    Private Sub btnUnLBrakD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnLBrakD.Click

        ChangeUnionInc(1)

    End Sub

    Private Sub btnUnRBrak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnRBrak.Click

        ChangeUnionInc(2)
    End Sub

    Private Sub btnUnRBrakD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnRBrakD.Click

        ChangeUnionInc(3)

    End Sub

    ''' <summary>
    ''' mode picks the action: 0 adds a left bracket, 1 removes one, 2 adds a right bracket, 3
    ''' removes one. Removals stop at zero, so left_brak 0 with mode 1 stays 0. Cell 1 is refreshed
    ''' from qbu.lb and cell 3 from qbu.rb, matching the layout build_uniongrid writes.
    ''' </summary>
    Private Sub ChangeUnionInc(ByVal mode As Integer)
        Try
            Dim dr As Xceed.Grid.DataRow = CType(xgunion.CurrentRow, Xceed.Grid.DataRow)
            ' With no current row no union part is selected, so nothing changes.
            If dr Is Nothing Then Exit Sub
            Dim qbu As aqtQBall.aqtQB_one = CType(dr.Tag, aqtQBall.aqtQB_one)
            Select Case mode
                Case 0
                    qbu.left_brak = qbu.left_brak + CShort(1)
                    dr.Cells(1).Value = qbu.lb
                Case 1
                    If qbu.left_brak > 0 Then qbu.left_brak = qbu.left_brak - CShort(1)
                    dr.Cells(1).Value = qbu.lb
                Case 2
                    qbu.right_brak = qbu.right_brak + CShort(1)
                    dr.Cells(3).Value = qbu.rb
                Case 3
                    If qbu.right_brak > 0 Then qbu.right_brak = qbu.right_brak - CShort(1)
                    dr.Cells(3).Value = qbu.rb
            End Select


            gensql(db)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnUnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnAdd.Click
        Union_New()
    End Sub
    ''' <summary>
    ''' Adds a union part built from sql, or from an empty statement when no sql is given. Before
    ''' splitting, the first part with no tables is removed, so with parts A, empty, B the part at
    ''' index 2 goes. The new part is taken to be the last one; if it still has no tables it is
    ''' removed again and the previous part is shown. After an error the current number is clamped
    ''' to NumQBs and both grids are rebuilt.
    ''' </summary>
    Private Sub Union_New(Optional ByVal sql As String = "")

        Try
            Dim prev As Short
            Dim qbu As aqtQBall.aqtQB_one
            Dim inx As Integer = 0
            ' The displayed part's table windows are closed before QBall is modified.
            ClearTabsFromDisplay()
            Dim i As Short = 0
            ' i counts parts from 1, the same numbering RemoveQB receives, and the loop stops at
            ' the first part with no tables.
            For Each qbu In QBall.qblist
                i = CShort(i + 1)
                If qbu.qb.QTabs.Count = 0 Then
                    inx = i
                    Exit For
                End If
            Next
            If inx > 0 Then QBall.RemoveQB(CShort(inx))
            splitsql_union(sql, db, QBall, Qopt, "", False, 0, 0)
            ' prev keeps the part number shown before the add, so it can be restored if the new
            ' part turns out empty.
            prev = QBAll_current

            QBAll_current = QBall.NumQBs
            Dim newqb As aqtQB = GetQB(QBAll_current)
            setgui(newqb)
            If newqb.QTabs.Count = 0 Then
                MsgBox("No table selected, Union statement will not be created")
                QBall.RemoveQB(QBAll_current)
                QBAll_current = prev
                UnionMoveLeftRight(QBAll_current)
                Exit Sub
            End If
            build_uniongrid()
            build_unioncolsgrid()
        Catch ex As Exception
            err_msg_simple("Union_New", ex.Message, "")
            Try
                ClearTabsFromDisplay()
                ' Keeps QBAll_current within the part count if the failed step left fewer parts.
                If QBAll_current > QBall.NumQBs Then QBAll_current = QBall.NumQBs
                setgui(GetQB(QBAll_current))
            Catch
            End Try
            build_uniongrid()
            build_unioncolsgrid()
        End Try
    End Sub
    Private Sub btnUnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnDel.Click
        ' The last remaining part cannot be deleted. The part leaves both QBall and the grid, and
        ' if the current number now lies past the end it steps back one: deleting part 3 of 3
        ' while part 3 is current leaves part 2 current. Only the columns grid is rebuilt, because
        ' the union grid row was removed directly.
        Try
            Dim dr As Xceed.Grid.DataRow = CType(Me.xgunion.CurrentRow, Xceed.Grid.DataRow)
            If dr Is Nothing Then Exit Sub
            Dim qbu As aqtQBall.aqtQB_one = CType(dr.Tag, aqtQBall.aqtQB_one)
            If QBall.NumQBs = 1 Then
                MsgBox("Cannot remove last query")
                Exit Sub
            End If
            ClearTabsFromDisplay()
            QBall.RemoveQB(qbu)
            Me.xgunion.DataRows.Remove(dr)

            If QBAll_current > QBall.NumQBs Then
                QBAll_current = CShort(QBAll_current - 1)
            End If
            Dim curqb As aqtQB = GetQB(QBAll_current)
            setgui(curqb)
            build_unioncolsgrid()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnUnAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnAddFile.Click

        Try
            Dim q1 As String = ""
            Dim doreplace As Boolean
            Dim s As String = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            ' The file is chosen in one of three ways: the ModDocLoc dialog when DLEnableInterface
            ' is set, the standard open dialog when opt.dialog(db) is true, and otherwise the
            ' dbasave form in read mode "R", whose outcome is read from dbasave_ok.
            If opt.DLEnableInterface.value = True Then
                dbasave_fname = ModDocLoc.DLShowOpenDialog(s, 1, False, errmsg)
                If errmsg <> "" Then
                    MsgBox(errmsg)
                End If
                ' Any error message is shown first; an empty file name then ends the handler.
                If dbasave_fname = "" Then Exit Sub
            Else
                If opt.dialog(db) = True Then
                    dlgOpen.Filter = s
                    dlgOpen.FileName = dbasave_fname
                    dlgOpen.FilterIndex = 1
                    If dlgOpen.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
                    ' dlgSave gets the same name so a later save dialog opens on this file.
                    dlgSave.FileName = dlgOpen.FileName
                    dbasave_fname = dlgOpen.FileName
                Else
                    dbasave.smode = "R"
                    dbasave.db = db
                    dbasave.ShowDialog()
                    If dbasave_ok = False Then Exit Sub

                End If
            End If
            ' query_read returns the file's text in q1 and sets doreplace; only when doreplace is
            ' True is the text added as a new union part.
            Call query_read(dbasave_fname, True, q1, doreplace, False, Nothing)
            If doreplace = True Then
                Union_New(q1)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refills xgunion with one row per part in QBall.qblist: cell 0 holds the union operator,
    ''' blank for the first part since nothing comes before it, cells 1 and 3 the bracket text, and
    ''' cell 2 the part's SQL passed through clean_text with inx set to 100. Each row's Tag holds
    ''' its aqtQB_one, which ChangeUnionInc, btnUnDel and the cell handler read back.
    ''' xgunion_loading is set while rows are written and is cleared after the Try even when an
    ''' error occurs.
    ''' </summary>
    Public Sub build_uniongrid()
        Dim pass As Short
        Try

            ' With fewer than three columns the grid is not set up yet, and the method returns
            ' before touching xgunion_loading.
            If xgunion.Columns.Count < 3 Then Exit Sub
            xgunion_loading = True
            xgunion.DataRowTemplate.FitHeightToEditors = True

            xgunion.DataRows.Clear()
            Dim sqltext As String
            Dim inx As Short
            Dim qbu As aqtQBall.aqtQB_one
            Dim dr As DataRow
            For Each qbu In QBall.qblist
                pass = CShort(pass + 1)
                dr = xgunion.DataRows.AddNew
                dr.Tag = qbu
                sqltext = qbu.qb.GenSQL(db, "")
                inx = 100
                sqltext = clean_text(sqltext, inx)
                If pass = 1 Then
                    dr.Cells(0).Value = ""
                Else
                    dr.Cells(0).Value = qbu.union_operator
                End If
                dr.Cells(1).Value = qbu.lb
                dr.Cells(2).Value = sqltext
                dr.Cells(3).Value = qbu.rb
                dr.EndEdit()
                dr = Nothing
            Next
            ' QBAll_current is one-based and DataRows is zero-based, so part 2 selects row index
            ' 1; a number outside the row range leaves the selection unchanged.
            If QBAll_current > 0 And QBAll_current <= xgunion.DataRows.Count Then
                dr = CType(xgunion.DataRows(QBAll_current - 1), Xceed.Grid.DataRow)
                xgunion.CurrentRow = dr
                xgunion.CurrentRow.BringIntoView()
            End If
            col_union_updown()

            grid_set_rowheights_xg(xgunioncols, True, 30, 30)
            ModGrid.GridSetColWidth(xgunion, 0, False, -1, False, Nothing)
        Catch ex As Exception
            err_msg_simple("build_uniongrid", ex.Message, "")
        End Try
        xgunion_loading = False
        UnionEnableUpDown()

    End Sub

    ''' <summary>
    ''' Builds a matrix with one row per union part and one column per select-list position. Columns
    ''' are added on demand, so the grid ends up as wide as the longest select list: parts with 3
    ''' and 2 columns give 3 grid columns, and cell 3 of the second row stays empty. Each cell shows
    ''' the column name, or else the expression, or else the function, above its type, and its Tag
    ''' holds col_type2_string of that type, or Nothing when there is no type.
    ''' </summary>
    Private Sub build_unioncolsgrid()
        Dim qbu As aqtQBall.aqtQB_one
        Dim dr As Xceed.Grid.DataRow
        Dim colqb As aqtQB
        Try

            xgunioncols.DataRowTemplate.FitHeightToEditors = True
            xgunioncols.DataRows.Clear()
            xgunioncols.Columns.Clear()
            Dim coltext As String
            Dim colnum As Short
            For Each qbu In QBall.qblist
                dr = xgunioncols.DataRows.AddNew
                dr.Tag = qbu
                colqb = qbu.qb
                colnum = 0
                For Each col As QCol In colqb.QCols
                    coltext = ""
                    Dim coltype As String = ""


                    If col.TabCol IsNot Nothing Then
                        coltype = col.TabCol.coltype
                        coltext = col.TabCol.Colname
                    Else
                        coltext = col.Expression
                        If coltext = "" Then coltext = col.Func
                    End If

                    colnum = CShort(colnum + 1)
                    ' colnum is one-based, so a grid column is added only when this part has more
                    ' columns than every earlier part, for example at a part's third column when
                    ' the grid has two.
                    If colnum > xgunioncols.Columns.Count Then
                        grid_setcols_xg(xgunioncols, "Column" & colnum, "80", False, "s", "", "", True, "", True, "")
                    End If
                    dr.Cells(colnum - 1).Value = coltext & vbNewLine & coltype
                    Dim t2 As String = Nothing
                    If coltype <> "" Then
                        t2 = col_type2_string(coltype)
                    End If
                    dr.Cells(colnum - 1).Tag = t2
                    ' A grid column's Tag is the first non-Nothing type string found in that
                    ' position, and check_union_cols compares each cell against it.
                    If xgunioncols.Columns(colnum - 1).Tag Is Nothing Then
                        xgunioncols.Columns(colnum - 1).Tag = t2
                    End If
                Next
                dr.EndEdit()
                dr = Nothing
            Next
            ModGrid.GridSetColWidth(xgunioncols, 0, False, -1, False, Nothing)
            check_union_cols()
        Catch ex As Exception
            err_msg_simple("build_unioncolgrid", ex.Message, "")
        End Try
        xgunion_loading = False
    End Sub

    Public Sub col_union_updown()
    End Sub

    'checks if all select statements have the same columns
    Private Sub check_union_cols()
        ' inconsistent stays 0 when every cell matches, becomes 1 when any cell is empty because a
        ' part has fewer columns, and 2 when only the type tags differ; once it is 1, a later type
        ' mismatch does not change it to 2.
        Dim inconsistent As Short
        Dim j As Short
        Dim colid As String
        Try

            inconsistent = 0
            For j = 1 To xgunioncols.Columns.Count
                colid = CStr(xgunioncols.Columns(j - 1).Tag)
                For Each dr As DataRow In xgunioncols.DataRows
                    ' An empty cell means this part has no column at this position; it is marked
                    ' yellow along with cells whose type differs from the column's Tag.
                    If dr.Cells(j - 1).Value Is Nothing Then
                        dr.Cells(j - 1).BackColor = Color.Yellow
                        inconsistent = 1
                    ElseIf dr.Cells(j - 1).Tag <> colid Then
                        dr.Cells(j - 1).BackColor = Color.Yellow
                        If inconsistent <> 1 Then inconsistent = 2
                    Else
                        dr.Cells(j - 1).ResetBackColor()

                    End If
                Next
            Next
            Select Case inconsistent
                Case 0

                    lblunioncols.Text = "Columns are consistent"
                    lblunioncols.ForeColor = Color.Black

                Case 1

                    lblunioncols.Text = "Statements have different number of columns"
                    lblunioncols.ForeColor = Color.Red
                Case 2
                    lblunioncols.Text = "Statements have different column types"
                    lblunioncols.ForeColor = Color.Red
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Private Sub xgunion_drt_CellValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgunion_drt.CellValueChanged

        On Error GoTo errs
        ' Ignored while the union grid is being filled or when QB is Nothing.
        If QB Is Nothing Or xgunion_loading = True Then Exit Sub
        Dim dr As Xceed.Grid.DataRow = CType(sender, Xceed.Grid.DataRow)
        Dim qbu As aqtQBall.aqtQB_one = CType(dr.Tag, aqtQBall.aqtQB_one)
        ' Whatever cell changed, the operator in cell 0 is copied back to the row's part; brackets
        ' change only through ChangeUnionInc.
        qbu.union_operator = CStr(dr.Cells(0).Value)
        gensql(db)

        Exit Sub
errs:
        err_msg_simple("xgu_drt_cvc", Err.Description, "")

    End Sub

    Private Sub ts_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ts.Paint
        DrawComboBorder(ts, e)
    End Sub
    Private Sub load_dbs_list()
        On Error GoTo errs

        ' The combo lives in the "runag" item, so without that item there is nothing to fill.
        If ts.Items.Item("runag") Is Nothing Then Exit Sub
        Dim runag As ToolStripComboBox = CType(ts.Items.Item("runag"), ToolStripComboBox)
        Dim cmb As ComboBox = runag.ComboBox
        Databases.LoadComboBox(cmb, rundb, False)
        ' If loading selects no database, db is set to Nothing.
        If cmb.SelectedItem Is Nothing Then
            db = Nothing
        End If
        ' The handler is attached after the combo is filled, so the fill itself does not run
        ' dbs_clicked.
        AddHandler cmb.SelectedIndexChanged, AddressOf dbs_clicked

        Call Set_CMB_Width(cmb)

        Exit Sub
errs:
        err_msg_simple("ld_dbs", Err.Description, "")

    End Sub

    ''' <summary>
    ''' The first time, rundb falls back to db. When the runag item is visible, its text names the
    ''' run database, which is looked up with Databases.GetDBWithName. The status label then shows
    ''' that name, transparent when rundb is the same object as db and light green when it differs.
    ''' </summary>
    Private Sub SetRunDB()
        If rundb Is Nothing Then
            rundb = db
            rundb_dbname = rundb.name
        End If
        If db Is Nothing Then
            Exit Sub
        End If
        Dim nm As String = db.name

        Try
            If butt_isvis(ts, "runag") Then
                nm = ts.Items.Item("runag").Text
                rundb = Databases.GetDBWithName(nm)
                rundb_dbname = rundb.name
            End If
        Catch ex As Exception

        End Try

        Try
            statdb.Text = nm
            If rundb Is db Then
                statdb.BackColor = Color.Transparent
            Else
                statdb.BackColor = Color.LightGreen
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dbs_clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try


            SetRunDB()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnungoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnungoto.Click

        Try
            ' Table positions of the part being left are saved before switching.
            SaveTablePositions()
            Dim dr As Xceed.Grid.DataRow = CType(Me.xgunion.CurrentRow, Xceed.Grid.DataRow)
            If dr Is Nothing Then Exit Sub
            ' Row index is zero-based and part numbers are one-based, so row 0 opens part 1.
            UnionMoveLeftRight(CShort(dr.Index + 1))
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnunup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnunup.Click
        UnionMoveGridItemUpDown(False)

    End Sub

    Private Sub btnundown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnundown.Click
        UnionMoveGridItemUpDown(True)
    End Sub
    ''' <summary>
    ''' btnunup passes False and btnundown passes True. With True it calls QBall.MoveUp(inx) and
    ''' makes inx + 1 current unless inx is the last part; with False it calls MoveDown(inx) and
    ''' makes inx - 1 current unless inx is 1. Selecting row index 1 of 4 and pressing down gives
    ''' inx 2, MoveUp(2) and part 3 current. The table display is then rebuilt for that part.
    ''' </summary>
    Private Sub UnionMoveGridItemUpDown(ByVal moveup As Boolean)
        Try

            Dim dr As Xceed.Grid.DataRow = CType(Me.xgunion.CurrentRow, Xceed.Grid.DataRow)
            If dr Is Nothing Then Exit Sub
            Dim inx As Short = CShort(dr.Index + 1)
            If moveup Then
                QBall.MoveUp(inx)
                If inx < QBall.NumQBs Then QBAll_current = CShort(inx + 1)
            Else

                QBall.MoveDown(inx)
                If inx > 1 Then QBAll_current = CShort(inx - 1)

            End If
            ClearTabsFromDisplay()

            Dim curqb As aqtQB = GetQB(QBAll_current)
            setgui(curqb)
            SSTab_SelectedIndexChanged(Nothing, Nothing) 'to highlight selected tab
            UnionEnableUpDown()


        Catch ex As Exception
            If dbug = True Then
                mod_trace("UnionMoveGridItemUpDown", ex.Message, "", "", "", "", "", "", "")
            End If

        End Try

    End Sub
    ''' <summary>
    ''' Up is enabled unless the first row is current, and down unless the last one is: with 3 rows
    ''' and row index 2 current, only up is enabled. During loading it does nothing, and
    ''' build_uniongrid calls it again once loading ends.
    ''' </summary>
    Private Sub UnionEnableUpDown()
        Try
            If xgunion_loading = True Then Exit Sub
            Dim dr As Xceed.Grid.DataRow = CType(Me.xgunion.CurrentRow, Xceed.Grid.DataRow)
            If dr Is Nothing Then Exit Sub
            btnunup.Enabled = (dr.Index > 0)
            btnundown.Enabled = (dr.Index < xgunion.DataRows.Count - 1)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub chktop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chktop.CheckedChanged
        ' The setting goes straight into QB, and the SQL is regenerated at once.
        QB.UseTopClause = chktop.Checked
        gensql(db)
    End Sub

    Private Sub txttop_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txttop.TextChanged
        ' TextChanged fires on each edit, so the SQL is regenerated on every keystroke.
        QB.TopClauseText = txttop.Text
        gensql(db)

    End Sub

    ''' <summary>
    ''' One handler serves all five statement-type checkboxes, the same ones Load_type_collection
    ''' gathers, and the sender tells opt_stmt_type which box changed.
    ''' </summary>
    Private Sub chk_type_sel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_type_sel.CheckedChanged, chk_type_selinto.CheckedChanged, chk_use_with.CheckedChanged, chk_type_view.CheckedChanged, chk_type_other.CheckedChanged

        opt_stmt_type(CType(sender, CheckBox))

    End Sub

    Private Sub xgunion_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgunion.CurrentRowChanged
        UnionEnableUpDown()
    End Sub

    Private Sub txtcomm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtcomm.TextChanged
        ChangeComments()
    End Sub

    Private Sub chkcomm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkcomm.CheckedChanged
    End Sub
    Private Sub ChangeComments()
        ' The text is passed through get_start_comments before it is stored in QB.Comments, then
        ' the SQL is regenerated and SetComments(False) runs last.
        QB.Comments = get_start_comments(db, txtcomm.Text)
        gensql(db)
        SetComments(False)

    End Sub

End Class
