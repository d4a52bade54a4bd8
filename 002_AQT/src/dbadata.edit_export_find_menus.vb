' Menu, toolbar and find-panel handlers for a result form built around the Xceed grid xgData, with
' xgRel used only by the copy command. Most handlers act on xgData's current cell, row or column,
' or hand work to a helper dialog form. Those dialogs are set up by assigning their fields before
' ShowDialog, and their results come back through shared values such as dbarowcol_return,
' dbapk_return, flag1 and datasearch_return, which are read after the dialog closes. Edit mode
' (upd_mode) depends on key columns cached in slot 3 of indnum, indname and indunique. The find
' panel and the find dialog share datasearch_string and datasearch_style.
Imports Microsoft.Win32
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Imports Xceed.Grid.Reporting
Imports Xceed.Chart
Imports Xceed.Chart.Data.Heap
Imports Xceed.Chart.Core
Imports Xceed.Chart.GraphicsCore.Shapes
Imports vb = Microsoft.VisualBasic

Partial Friend Class dbadata
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Group-by row of the grid; mengby_Click flips its visibility.
    ''' </summary>
    Private WithEvents GroupByRow1 As Xceed.Grid.GroupByRow

#Region "Database Menu"

    ''' <summary>
    ''' Compares this grid with a saved grid file chosen by the user, starting in the default export
    ''' directory. Grouped data is refused before any dialog opens. An empty file name means the
    ''' dialog was cancelled, and nothing happens.
    ''' </summary>
    Private Sub mencompare_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencompare.Click

        ' Any runtime error jumps to the empty label at the end, so a failed compare leaves the
        ' handler silently.
        On Error GoTo err_mencompare_click

        If xgData.Groups.Count > 0 Then
            MsgBox("Cannot do the compare when your data is grouped", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim f As String

        f = opt.DefaultExportDirectory & "\aqt.grd"
        Dim y As String = ModFile.get_open_file_name(f, "All Files (*.*)|*.*|Result Grids (*.grd)|*.grd", 2, "", Nothing, "")
        If y <> "" Then
            ' The compare form is configured through its fields, and the comparison runs before
            ' the window is shown, owned by dbamdi.
            dbacompr.f = y
            dbacompr.xg2 = Nothing
            dbacompr.xg = xgData
            dbacompr.showmsg = True
            dbacompr.setup_window()
            dbacompr.do_compare_xg()
            dbacompr.Show(dbamdi)
        End If

err_mencompare_click:

    End Sub
#End Region

#Region "Data Menu"

    Private Sub mencop2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencop2.Click
        CopyXG(xgData, gridsel)
    End Sub

    ''' <summary>
    ''' Copies from whichever grid has focus, using that grid's own selection object (gridselRel for
    ''' xgRel, gridsel for xgData).
    ''' </summary>
    Private Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy.Click

        If xgRel.Focused Then
            CopyXG(xgRel, gridselRel)
        Else
            CopyXG(xgData, gridsel)
        End If
    End Sub

    Private Sub mencopy3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy3.Click
        CopyXG(xgData, gridsel)
    End Sub


    ''' <summary>
    ''' Writes the current cell's text to a file through the MDI save dialog, starting in
    ''' copylobdir.
    ''' </summary>
    Private Sub mencopyfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopyfile.Click
        Dim ftowrite As String

        If xgData.CurrentCell Is Nothing Then
            Exit Sub
        End If

        ' TypeOf is False for Nothing, so empty cells and non-string values, such as numbers or
        ' binary data, do nothing.
        If TypeOf xgData.CurrentCell.Value Is System.String Then
            If xgData.CurrentCell.Value Is Nothing Then
                Exit Sub
            End If


            ftowrite = CStr(xgData.CurrentCell.Value)
            copy_gridtext_tofile(dbamdi.dlgSave, xgData.CurrentCell.Value, copylobdir)
        End If


    End Sub


    ''' <summary>
    ''' The format dialog gets this form, its connection and its layout file. After the dialog
    ''' closes, key-column marking is redone in edit mode and ColVisibleChanged runs, whatever the
    ''' dialog changed.
    ''' </summary>
    Private Sub mendataformat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendataformat.Click

        dbadataformat.db = db
        dbadataformat.f = Me
        dbadataformat.layout_file = layout_file

        dbadataformat.ShowDialog()


        If upd_mode Then
            set_pk_cols_xg()
        End If

        ColVisibleChanged()

    End Sub


    ''' <summary>
    ''' Deletes through the same path as the row-delete menu item.
    ''' </summary>
    Private Sub mendelm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendelm.Click

        menerdel_Click(menerdel, New System.EventArgs())

    End Sub

    Private Sub mendiag_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)


    End Sub

    ''' <summary>
    ''' Cancels the edit in progress on the current row. Any exception, for example a current row
    ''' that is neither a DataRow nor an InsertionRow, is swallowed and the command does nothing.
    ''' </summary>
    Private Sub meneby_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles meneby.Click

        Try
            If TypeOf xgData.CurrentRow Is DataRow Then
                Dim dr As DataRow = CType(xgData.CurrentRow, DataRow)
                ' A data row is cancelled only while it is being edited; the form-level CancelEdit
                ' flag is raised before the row's own CancelEdit runs.
                If dr.IsBeingEdited Then
                    CancelEdit = True
                    dr.CancelEdit()
                End If
            Else
                Dim insert_row As InsertionRow = CType(xgData.CurrentRow, InsertionRow)
                insert_row.CancelEdit()
            End If

        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub menecopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Index-driven edit commands: 0 enters edit on the current cell, 1 edits it through the value
    ''' dialog, and 2 deletes the current data row. On Error Resume Next means a missing current
    ''' cell makes the affected statements do nothing instead of raising.
    ''' </summary>
    Private Sub mened_Click(ByVal index As Integer)

        On Error Resume Next

        Select Case index
            Case 0
                If Not xgData.CurrentCell Is Nothing Then
                    xgData.CurrentCell.EnterEdit()
                End If
            Case 1
                ' The cell's value before the dialog is kept in its Tag.
                xgData.CurrentCell.Tag = xgData.CurrentCell.Value
                menex_Click(menex, New System.EventArgs())
                If Not xgData.CurrentCell.IsBeingEdited Then
                    xgData.CurrentCell.EnterEdit()
                End If
            Case 2
                If Not xgData.CurrentRow Is Nothing Then
                    If TypeOf xgData.CurrentRow Is DataRow Then
                        xgdata_BeforeDelete(xgData.CurrentRow)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Toggles whether the current column is fixed (frozen) at the left of the grid.
    ''' </summary>
    Private Sub menefr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menefr.Click
        If Not xgData.CurrentColumn Is Nothing Then
            xgData.CurrentColumn.Fixed = Not xgData.CurrentColumn.Fixed
        End If
    End Sub

    ''' <summary>
    ''' Toggles edit mode. Leaving is refused while new rows are pending or a row change is in
    ''' progress. Entering against a database needs a usable unique key: a row-id column if the grid
    ''' has one, otherwise the table's primary key, checked against the grid and chosen by the user
    ''' if needed. Every path that completes ends at ex_menemode_click, which refreshes the menus,
    ''' buttons and grid mode from upd_mode.
    ''' </summary>
    Private Sub menemode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menemode.Click

        On Error GoTo err_handler_menemode

        Dim ver As Short = 0
        Dim curcell_col As Short = 0
        Dim dr As DataRow

        Dim msg1, sql1, dbtype As String
        sql1 = ""
        msg1 = ""
        dbtype = ""

        If Not upd_mode Then

            ' Add editing handlers ONCE only
            If Not AddedEditHandlers Then
                ' Handlers go on the grid's DataRowTemplate. AddedEditHandlers stops repeated
                ' toggling from attaching them again, which would run each handler several times
                ' per event.
                dr = xgData.DataRowTemplate
                AddHandler dr.EditBegun, AddressOf dataRowTemplate1_EditBegun
                AddHandler dr.EditEnded, AddressOf dataRowTemplate1_EditEnded
                AddHandler dr.EndingEdit, AddressOf dataRowTemplate1_EndingEdit
                AddHandler dr.EditCanceled, AddressOf dataRowTemplate1_EditCanceled
                AddHandler dr.ValidationError, AddressOf dataRowTemplate1_ValidationError
                AddedEditHandlers = True
            End If
        End If


        If upd_mode Then
            ' leaving "edit" mode
            If Not xgData.CurrentCell Is Nothing Then
                ' A cell still in edit is committed first, so its change counts in the checks
                ' below.
                If xgData.CurrentCell.IsBeingEdited Then
                    xgData.CurrentCell.LeaveEdit(True)
                End If
            End If

            If has_pending_changes Then
                MsgBox("Cannot exit Edit Mode while you have new rows pending. Apply or Remove these (see Edit Data)", MsgBoxStyle.OkOnly)
                ' set_checked puts the menu check mark back in line with the unchanged upd_mode
                ' before leaving.
                set_checked()
                Exit Sub
            End If

            ' 26 mar 2007
            If is_modified_row() Then
                MsgBox("Cannot exit Edit Mode while a row change is in process", MsgBoxStyle.OkOnly)
                set_checked()
                Exit Sub
            End If

            ' err_menemode_click is the normal way out here: it sets upd_mode to False and
            ' continues into the common exit.
            GoTo err_menemode_click

        Else
            ' into "edit" mode (update)
            If is_external_file Then
            Else

                ' Files opened from outside a database skip all key discovery and go straight to
                ' edit mode.
                If db Is Nothing Then
                    MsgBox("Function not available.There is no connection to the database", MsgBoxStyle.OkOnly)
                    Exit Sub
                End If

                If db.dbobj Is Nothing Then
                    MsgBox("No database connection", MsgBoxStyle.OkOnly)
                    Exit Sub
                End If
                ' A grid column recognised as the database's row-id becomes a one-column unique
                ' key in slot 3. For example, a matching title in column 4 gives indnum(3)=1 and
                ' indname(3,1)= that title, and the primary key lookup is skipped.
                If db.rowid_name <> "" Then
                    For curcell_col = 0 To xgData.Columns.Count - 1
                        If is_rowid_column(db, xgData.Columns(curcell_col).Title) Then
                            indnum(3) = 1
                            indname(3, 1) = xgData.Columns(curcell_col).Title
                            indunique(3) = True
                            key_is_unique = indunique(3)
                            GoTo check_pk_loop
                        End If

                    Next
                End If


                ' check primary key

                If StrComp(qinfo.tab1_quoted, index_tabname(3), CompareMethod.Text) <> 0 Or StrComp(db.name, index_dbname(3), CompareMethod.Text) <> 0 Or indnum(3) = 0 Then

                    ' The key is fetched only when slot 3 is empty or was filled for another table
                    ' or database. split_tabname produces the sql1, msg1 and dbtype that
                    ' get_primary_key uses to fill slot 3.
                    split_tabname(db, qinfo.tab1_quoted, sql1, msg1, False, dbtype, "")

                    If dbug Then ' * debug *
                        mod_trace("dbarowPK", qinfo.tab1, sql1, msg1, dbtype, "", "", "", "")
                    End If ' * debug *

                    get_primary_key(db, 3, sql1, msg1, dbtype, ToolStripStatusLabel1, Nothing, False, "", abortbutton)


                    ' When the table has no primary key, the key dialog lets the user pick
                    ' columns; its choice is read back from indnum(3).
                    If indnum(3) = 0 Then
                        menepk_Click(menepk, New System.EventArgs())
                    End If
                End If
                key_is_unique = indunique(3)

check_pk_loop:
                ' Repeats until the key columns pass check_pk_cols, the user cancels the key
                ' dialog, or no key columns remain, in which case edit mode stays off.
                Do While True
                    If indnum(3) = 0 Then
                        GoTo err_menemode_click
                    End If

                    ind_num = indnum(3)

                    Dim pk_col_number As Integer = 1
                    ' Key columns are copied into ind_name in reverse. For example, indnum(3)=2
                    ' with indname(3,1)=A and indname(3,2)=B gives ind_name(1)=B and
                    ' ind_name(2)=A.
                    For ver = indnum(3) To 1 Step -1

                        ind_name(pk_col_number) = indname(3, ver)
                        pk_col_number += 1
                    Next

                    If check_pk_cols() Then
                        Exit Do
                    End If

                    ' A key that fails the check reopens the key dialog; dbapk_return False means
                    ' the user gave up.
                    menepk_Click(menepk, New System.EventArgs())
                    If Not dbapk_return Then
                        ' 18 feb 2007
                        GoTo err_menemode_click
                    End If
                Loop


            End If
        End If


        ' Edit mode shows the row selector pane, turning it on through the row-numbers menu
        ' handler when it is hidden.
        If Not xgData.RowSelectorPane.Visible Then
            menrownumbers_Click(menrownumbers, New System.EventArgs())
        End If


        upd_mode = True


ex_menemode_click:

        ' The key can't be changed while editing, so the key menu item is available only outside
        ' edit mode.
        menepk.Enabled = Not upd_mode   '18 feb 2007

        set_edit_mode_xg()
        'Set Caption on Menu
        set_caption()

        'Set Check on Menu
        set_checked()

        set_buttons()

        setmode()
        Exit Sub


err_menemode_click:
        upd_mode = False
        GoTo ex_menemode_click


' A runtime error is reported and the handler exits without reaching the common exit, so upd_mode
' and the menus stay as they were.
err_handler_menemode:
        Dim module_name As String = "menemode"
        err_msg_simple(module_name, Err.Description, "")

    End Sub

    ''' <summary>
    ''' Opens the options dialog on its edit tab for this connection.
    ''' </summary>
    Private Sub meneo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles meneo.Click
        opt_flag = "N"
        dbaoptions.start_tab = "edit"
        dbaoptions.db = db
        dbaoptions.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the primary key dialog for the result's main table. It may ask to save the key but
    ''' won't save it automatically; menemode_Click reads the outcome through dbapk_return and slot
    ''' 3.
    ''' </summary>
    Private Sub menepk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menepk.Click


        If db Is Nothing Then
            MsgBox("Function not available.There is no connection to the database", MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        dbapk.db = db
        dbapk.Tname = qinfo.tab1_quoted
        dbapk.ask_to_save_pk = True
        dbapk.called_by_data = True
        dbapk.auto_save_pk = False
        dbapk.ShowDialog()

    End Sub


    ''' <summary>
    ''' Deletes the selected rows, or just the current row when the selection covers at most one
    ''' row. More than one row needs a Yes in the confirmation box.
    ''' </summary>
    Private Sub menerdel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menerdel.Click


        On Error GoTo err_menerdel_click

        Dim curopt, count_row, del_count As Short
        Dim rowp() As Integer
        Dim dcount, drow As Integer
        Dim didit As Boolean


        If gridsel.GetEndRow > gridsel.GetStartRow Then
            dcount = gridsel.GetEndRow : drow = gridsel.GetStartRow
            del_count = dcount - drow + 1
            If del_count > 1 Then
                If MsgBox("You are about to delete " & CStr(del_count) & " rows - do you want this to proceed?", vbYesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If


            If del_count > 0 Then
                ReDim rowp(del_count)
                count_row = 0
                ' Walks positions in sorted (displayed) order. A successful delete lets the next
                ' row slide into the same position, so drow stays and the end shrinks; a failed
                ' delete moves drow on. For rows 3 to 5 where the second delete fails: delete at 3
                ' (end 4), fail at 3 (drow 4), delete at 4 (end 3).
                For curopt = 1 To del_count

                    If drow <= dcount Then


                        ' The sorted position is mapped back to the row itself, which is made
                        ' current before it is passed to xgdata_BeforeDelete.
                        xgData.CurrentRow = xgData.DataRows.Item(xgData.GetSortedDataRows(False)(drow).Index)
                        didit = xgdata_BeforeDelete(xgData.CurrentRow)

                        If didit Then
                            dcount = dcount - 1
                        Else
                            drow = drow + 1
                        End If
                    End If
                Next

            End If
        Else
            didit = xgdata_BeforeDelete(xgData.CurrentRow)

        End If

        Exit Sub

err_menerdel_click:
        Dim module_name As String = "rowdel"
        err_msg_simple(module_name, Err.Description, "")

    End Sub


    ''' <summary>
    ''' Edits the current cell through the value dialog, which receives the column's type, name,
    ''' format type and description for the current table. dbarowcol_val carries the value in and
    ''' the edited value out. dbarowcol_return False means the dialog was cancelled.
    ''' </summary>
    Private Sub menex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menex.Click

        On Error GoTo err_menex_click

        Dim column_number As Short

        If xgData.CurrentRow Is Nothing Then
            MsgBox("Select a cell first")
            Exit Sub
        End If

        column_number = Val(CStr(xgData.Columns.IndexOf(xgData.CurrentColumn)))

        dbarowcol.lstvals.Items.Clear()
        dbarowcol_val = CStr(xgData.CurrentCell.Value)

        dbarowcol.locked = False
        dbarowcol.coltype = getcoltype_xg(column_number)
        dbarowcol.db = db
        dbarowcol.tabname = qinfo.tab1_quoted
        dbarowcol.colname = getcolname_xg(column_number)
        dbarowcol.coltypef = getcoltypef_xg(column_number)
        dbarowcol.coldesc = getcoldesc_xg(column_number)
        dbarowcol.ShowDialog()

        If Not dbarowcol_return Then
            Exit Sub
        End If


        ' Only a changed value is written. The cell goes through an edit cycle before the new
        ' value is assigned, and set_style then restyles the grid.
        If xgData.CurrentCell.Value <> dbarowcol_val Then

            If Not xgData.CurrentCell.IsBeingEdited Then
                xgData.CurrentCell.EnterEdit()
            End If

            xgData.CurrentCell.LeaveEdit(True)
            xgData.CurrentCell.Value = CObj(dbarowcol_val)

            set_style()
        End If

        Exit Sub

err_menex_click:
        Dim module_name As String = "menex"
        err_msg_simple(module_name, Err.Description, "")


    End Sub


    Private Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click

        Me.Close()


    End Sub

    ''' <summary>
    ''' Builds the query text for the grid's current view: the column list, then the FROM part,
    ''' WHERE text and trailing clauses kept in sql_part1, sql_part2, sql_where and sql_part3. On
    ''' any exception the error is reported and the original qinfo.sql is returned.
    ''' </summary>
    Private Function sql_gen_simple() As String

        Dim newsql As String

        Try

            ' A union has no single column list to rebuild, so its SQL is used unchanged.
            If qinfo.is_union Then
                ' no itemized columns available - just return the original sql

                newsql = qinfo.sql
                GoTo ex_sql_gen_simple
            End If


            Dim dochop As Boolean
            Dim col_numc As Short = xgData.Columns.Count
            Dim collist, colname, thisc As String
            Dim colref As aqtdbinterface.aqtcolinfo
            Dim thisCol As Column
            Dim l As Short
            collist = ""

            If sql_changed_columns And col_numc > 0 Then

                ' Visible columns are taken in display order. Each name comes from the column's
                ' aqtcolinfo Tag when it has one, else from its title; a Nothing name is skipped.
                ' Visible A, hidden B, visible C gives "A, C".
                For l = 0 To xgData.Columns.DisplayableColumnCount - 1
                    thisCol = xgData.Columns.GetColumnAtDisplayableIndex(l)
                    If Not thisCol.Visible Then
                    Else
                        If TypeOf thisCol.Tag Is aqtdbinterface.aqtcolinfo Then
                            colref = CType(thisCol.Tag, aqtdbinterface.aqtcolinfo)
                            colname = colref.Tag
                        Else
                            colname = thisCol.Title
                        End If
                        If Not colname Is Nothing Then
                            If Len(collist) > 0 Then
                                collist = collist & ", "
                            End If
                            collist = collist & colname
                        End If
                    End If
                Next l
            Else
                ' we havent changed anything (display columns) so we can just use the original sql (except for the where/group by/order by part)
                collist = qinfo.collist
            End If


            thisc = strRight(sql_part2, 1)
            ' A space goes before the WHERE text only when there is WHERE text and sql_part2
            ' doesn't already end in a space, LF or CR. For example, "FROM t" plus "WHERE a=1"
            ' becomes "FROM t WHERE a=1".
            dochop = Len(sql_where) > 0 And thisc <> " " And thisc <> vbLf And thisc <> vbCr
            newsql = sql_part1 & IIf(qinfo.distinct, "DISTINCT ", "") & IIf(qinfo.has_all_clause, "ALL ", "") & collist & " " & sql_part2 & IIf(dochop, " ", "") & sql_where & IIf(Len(sql_part3) > 0, " ", "") & sql_part3

            ' The built SQL is shown in the status label after passing through clean_text with a
            ' limit of 200.
            statinfo1.Text = clean_text(newsql, 200)

        Catch ex As System.Exception
            Dim module_name As String = "sql_gen_simple"
            err_msg_simple(module_name, ex, "")
            newsql = qinfo.sql
        End Try

ex_sql_gen_simple:
        Return newsql

    End Function

#End Region

#Region "menexp0_Click"
    ''' <summary>
    ''' Passing True collapses the top-level groups.
    ''' </summary>
    Private Sub menexp0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexp0.Click
        GroupExpandCollapse(True)
    End Sub

#End Region

#Region "menexp1_Click"
    ''' <summary>
    ''' Passing False expands the top-level groups.
    ''' </summary>
    Private Sub menexp1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexp1.Click
        GroupExpandCollapse(False)
    End Sub
#End Region

#Region "Groups Expand Collapse"
    ''' <summary>
    ''' Collapses or expands each top-level group; subgroups are included through
    ''' GroupExpandCollapseAll only when ApplyToSubGroups is True, which neither caller here asks
    ''' for.
    ''' </summary>
    Private Sub GroupExpandCollapse(ByVal collapse As Boolean, Optional ByVal ApplyToSubGroups As Boolean = False)

        For Each ThisGroup As Group In xgData.Groups
            If collapse Then
                ThisGroup.Collapse()
            Else
                ThisGroup.Expand()
            End If

            If ApplyToSubGroups Then
                GroupExpandCollapseAll(ThisGroup, collapse)
            End If

        Next

    End Sub

#End Region

#Region "menexport_Click"

    ''' <summary>
    ''' Exports the grid's data. An options dialog is shown first, and after OK, get_data_file
    ''' writes from xgData using only the visible columns in display order, with the saved export
    ''' options. Nothing happens when export is disabled for this connection.
    ''' </summary>
    Private Sub menexport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexport.Click

        On Error GoTo err_menexport_click

        If opt.DisableExport(db) Then
            Exit Sub
        End If

        Dim multissh As Boolean = False

        Dim curopt As Short = 0
        Dim colc As Short = 0
        Dim cols As aqtdbinterface.aqtcolinfo
        Dim qcols As New Collection
        Dim colx As Column


        Dim numColumns = xgData.Columns.DisplayableColumnCount

        For colc = 1 To numColumns

            ' changed back from GetVisibleColumnAtVisibleIndex(), 15 Nov 2007,
            ' there was an error being thrown when reordering columns and exporting
            colx = xgData.Columns.GetColumnAtDisplayableIndex(colc - 1)
            ' Each column's Tag is expected to hold its aqtcolinfo, which becomes the export's
            ' column description.
            cols = CType(colx.Tag, aqtdbinterface.aqtcolinfo)
            If colx.Visible Then
                qcols.Add(cols)
            End If
        Next

        ' --------------------------------------------------------------------------------------------------
        ' *** This needs to match the corresponding code in dbaoutput_buttonOK_Click() in dbaoutpu.vb ***

        Dim eopt As New ModExport.export_options_type(False)
        ' Saved export options are loaded before the dialog, which works on the same options
        ' object that get_data_file later uses.
        eopt.GetSavedOptions(False)
        Dim dbaou As New dbaoutput

        dbaou.db = db
        dbaou.sql = dbadata_sql
        dbaou.Tname = qinfo.tab1_quoted
        dbaou.queryname = dbadata_button_caption
        dbaou.numcols = xgData.Columns.DisplayableColumnCount ' - 2 (Now has a hidden column instead of hidden rows)
        dbaou.export_options = eopt
        dbaou.CalledFromAddJob = False
        curopt = 0

        dbaou.sql = qinfo.sql

        ' this is the select numcols columns from tabname bit
        dbaou.querycols = qcols
        ' For a file source, the dialog's table name comes from file_name applied to the table
        ' name.
        If is_external_file Then
            dbaou.Tname = file_name(qinfo.tab1_quoted)

        End If

        dbaou.ShowDialog()
        dbaou.Dispose()

        ' flag1 is set by the output dialog; False means it was cancelled.
        If Not flag1 Then
            'exit if cancel pressed
            Exit Sub
        End If
        abort = False

        ' The XML node name only applies to data that came from an external file.
        If is_external_file Then
            eopt.xml_node_name = xml_node_name
        Else
            eopt.xml_node_name = ""
        End If

        get_data_file(eopt, db, Nothing, qcols, multissh, xgData.DataRows.Count, _
        ToolStripStatusLabel1, Nothing, "F", dbadata_sql, dbadata_button_caption, qinfo.tab1_quoted, xgData, abortbutton, qinfo, False, Nothing)


        get_data_file_msg(eopt)
        ' A non-empty export_result is shown in the status bar.
        If export_result <> "" Then
            ToolStripStatusLabel1.Text = export_result
        End If

        Exit Sub

err_menexport_click:
        Dim module_name As String = "menexport_Click"
        err_msg_simple(module_name, Err.Description, "")


    End Sub
#End Region
    ''' <summary>
    ''' Returns the numeric scale from the column's aqtcolinfo Tag, or 0 when the column carries no
    ''' such Tag.
    ''' </summary>
    Private Function getcolscale(ByRef gridcolnum As Short) As Short

        If TypeOf xgData.Columns(gridcolnum).Tag Is aqtdbinterface.aqtcolinfo Then
            Dim colref As aqtdbinterface.aqtcolinfo = CType(xgData.Columns(gridcolnum).Tag, aqtdbinterface.aqtcolinfo)
            getcolscale = colref.colscale
        Else
            getcolscale = 0
        End If
    End Function
#Region "menfindtext_Click"
    ''' <summary>
    ''' Runs the find dialog on a non-empty grid. datasearch_return tells what to do: 0 cancels, 1
    ''' fills the find panel from the dialog and searches, and 2 shows hidden rows again.
    ''' </summary>
    Private Sub menfindtext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfindtext.Click
        On Error Resume Next


        If xgData.Columns.Count = 0 Or xgData.DataRows.Count = 0 Then Exit Sub

        datasearch_return = 0
        dbadatafind.ShowDialog()
        ' Only return 2 may go ahead with an empty search string. For example, return 1 with an
        ' empty string exits, while return 2 with an empty string unhides rows.
        If (Len(datasearch_string) = 0 Or datasearch_return = 0) And (Not datasearch_return = 2) Then Exit Sub 'Exit If user hit Cancel

        Select Case datasearch_return
            Case 0 : Exit Sub
            Case 1 : SetFindPanel() : FindText()
            Case 2 : UnHideRows()
        End Select

        set_find_buttons()


    End Sub

    ''' <summary>
    ''' Copies the dialog's search text and style into the find panel. A style outside 0 to 2 leaves
    ''' the option buttons as they were.
    ''' </summary>
    Private Sub SetFindPanel()

        ' Stop OnClick events firing FindText if controls are set here
        DoNotSearch = True

        txtfind.Text = datasearch_string

        Select Case datasearch_style
            Case 0 : optfind0.Checked = True
            Case 1 : optfind1.Checked = True
            Case 2 : optfind2.Checked = True
        End Select

        DoNotSearch = False

    End Sub

    ''' <summary>
    ''' Searches the grid for the find panel's text in the style its option buttons choose,
    ''' unless SetFindPanel is filling the panel. The rows and cells an earlier find hid or
    ''' highlighted are shown plainly again first, so an empty text only clears them.
    ''' </summary>
    Private Sub FindFromPanel()
        If DoNotSearch Then Exit Sub
        datasearch_string = Trim(txtfind.Text)
        datasearch2_string = ""
        ' Style 1 or 2 comes from the matching option button; anything else is style 0.
        If optfind1.Checked Then
            datasearch_style = 1
        ElseIf optfind2.Checked Then
            datasearch_style = 2
        Else
            datasearch_style = 0
        End If
        If FindHighlight Then UnHideRows()
        If datasearch_string <> "" Then FindText()
        set_find_buttons()
        ' The find-next toolbar button is enabled only for style 0.
        butt_setenabled(ts, "findnext", datasearch_style = 0)
    End Sub

    Private Sub menfindp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menfindp.Click
        ' CheckOnClick has already turned the check over; the panel follows it.
        pnlfind.Visible = menfindp.Checked
        If pnlfind.Visible Then
            SetFindPanel()
            txtfind.Focus()
        End If
        ' doresize runs whether the panel was shown or hidden, so the layout always accounts for
        ' the panel.
        doresize()
    End Sub

    Private Sub txtfind_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtfind.TextChanged
        FindFromPanel()
    End Sub

    Private Sub txtfind_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtfind.Enter
        ' The text is selected on entry, so typing replaces the previous search.
        select_text(txtfind)
    End Sub

    Private Sub txtfind_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtfind.Leave
        ' The text searched for joins the find dialog's list of recent searches.
        set_list_value(Trim(txtfind.Text), savefind1, 20)
    End Sub

    Private Sub optfind_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optfind0.CheckedChanged, optfind1.CheckedChanged, optfind2.CheckedChanged
        ' The button being unchecked fires too; only the one being checked searches.
        If CType(sender, RadioButton).Checked Then FindFromPanel()
    End Sub

    Private Sub tsfind_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles tsfind.ItemClicked
        ' Toolbar items are matched by Name: "left" goes to the previous match, "right" to the
        ' next, and "find" opens the full find dialog.
        Select Case e.ClickedItem.Name
            Case "left"
                FindNextPrev(False)
            Case "right"
                FindNextPrev(True)
            Case "find"
                menfindtext_Click(menfindtext, New System.EventArgs())
        End Select
    End Sub

    Private Sub tsfindc_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles tsfindc.ItemClicked
        If e.ClickedItem.Name = "close" Then
            ' The menu check is cleared first, then its handler runs, so the panel hides through
            ' the same path as the menu.
            menfindp.Checked = False
            menfindp_Click(menfindp, New System.EventArgs())
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Resets the back colour on every cell of every data row, dropping any colour set on the cells
    ''' themselves.
    ''' </summary>
    Private Sub grid_resetBackcolor()
        Dim DR As DataRow
        Dim C As Cell
        For Each DR In xgData.DataRows
            For Each C In DR.Cells
                C.ResetBackColor()
            Next C
        Next DR
    End Sub
    Private Sub menfont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfont.Click
        ' Opens the data format dialog; that handler doesn't use its arguments, so Nothing is
        ' passed.
        mendataformat_Click(Nothing, Nothing)
    End Sub

    Private Sub menfontd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfontd.Click


    End Sub

    Private Sub menfontp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfontp.Click

    End Sub

    ''' <summary>
    ''' Same fixed-column toggle as menefr_Click, for the _menfr_0 menu item.
    ''' </summary>
    Private Sub menfr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _menfr_0.Click
        If Not xgData.CurrentColumn Is Nothing Then
            xgData.CurrentColumn.Fixed = Not xgData.CurrentColumn.Fixed
        End If
    End Sub
    Private Sub mengby_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengby.Click

        ' After the group-by row is shown or hidden, set_checked updates the menu check marks to
        ' match.
        GroupByRow1.Visible = Not GroupByRow1.Visible

        set_checked()
    End Sub

    Private Sub mengetmore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengetmore.Click
        ' Fetches more rows through GetMoreRows, passing True.
        GetMoreRows(True)
    End Sub
End Class
