Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Edit.Interfaces
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports Syncfusion.Windows.Forms

Imports System.IO
Imports Syncfusion.Diagram
Imports Syncfusion.Windows.Forms.Tools

Partial Friend Class dbagui
    Inherits System.Windows.Forms.Form

    Private Sub comlinb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comlinb_0.Click, _
                                                                                                                _comlinb_1.Click
        'Normally not called

        On Error GoTo err_


        Dim ind As Short
        ' The tag must be 0 or 1. It sets all three check boxes directly as a CheckState and also
        ' indexes the optbcol array.
        ind = Val(eventSender.tag)
        chkbkey.CheckState = ind
        chkbwhere.CheckState = ind
        chkbtab.CheckState = ind
        chkbon.CheckState = System.Windows.Forms.CheckState.Unchecked
        optbcol(ind).Checked = True
        Exit Sub

err_:
        err_msg_simple("comlinb", Err.Description, "")

    End Sub
    Private Sub commodcol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles commodcol.Click
        'User has clicked on the modify-column button
        'A column must have been selected before clicking the button, this will have
        'been selected with a left click
        On Error GoTo err_

        Dim curcol As QCol

        If Not xgcols.CurrentRow Is Nothing Then        'A column was selected
            ' Each column grid row carries its QCol in Tag. A row without one gives Nothing to the
            ' dialog.
            curcol = CType(xgcols.CurrentRow, Xceed.Grid.CellRow).Tag
            ' The dialog reads these fields when it opens, so they must all be set before
            ' ShowDialog.
            dbasqlcol_calltype = "m"
            dbasqlcol.QB = QB
            dbasqlcol.groupquery = QB.GroupBy
            dbasqlcol.optsql_sortcols = Qopt.sortcols
            dbasqlcol.fgui = Me
            dbasqlcol.passcol = curcol
            dbasqlcol.db = db
            dbasqlcol.ShowDialog()

            ' After the dialog, the grid, the table column ticks and the SQL are rebuilt from QB,
            ' in that order.
            build_colgrid()             'Rebuild the column list
            'Rebuild the status of the tabcols
            set_tabcols_sel()

            'Update the SQL
            gensql(db)
            ' ec is read-only (set in Load), so the shown SQL changes only through assignments
            ' like this one.
            ec.Text = sql_newsql
        Else
            MsgBox("Select a Column first (click in the first column)")        'User didn't click on anything
        End If

        Exit Sub

err_:
        err_msg_simple("modcol", Err.Description, "")

    End Sub
    Private Sub commodjoin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles commodjoin.Click
        'User has clicked on the modify-join button
        'A join must have been selected before clicking the button, this will have
        'been selected with a left click
        On Error GoTo err_

        If Not xgjoins.CurrentRow Is Nothing Then        'A join was selected
            ' The selected join is kept in a form field, so it outlives this click.
            selectedjoin = CType(xgjoins.CurrentRow, Xceed.Grid.CellRow).Tag

            dbajoin.joinmode = "m"
            dbajoin.passjoin = selectedjoin
            dbajoin.optsql_sortcols = Qopt.sortcols
            dbajoin.fgui = Me
            dbajoin.db = db
            dbajoin.QB = QB
            dbajoin.ShowDialog()
            'Check if there was a delete performed
            If dbajoin_return Then
                build_joinlist()            'Rebuild the join list

                'Update the SQL
                gensql(db)
                ec.Text = sql_newsql
            End If
        End If

        Exit Sub

err_:
        err_msg_simple("gui_mod_join", Err.Description, "")

    End Sub
    Private Sub comnewcol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comnewcol.Click
        On Error GoTo err_

        dbasqlcol_calltype = "a"
        dbasqlcol.QB = QB
        dbasqlcol.db = db
        dbasqlcol.optsql_sortcols = Qopt.sortcols

        dbasqlcol.fgui = Me
        dbasqlcol.groupquery = QB.GroupBy
        dbasqlcol.ShowDialog()

        build_colgrid()             'Rebuild the column list
        'Rebuild the status of the tabcols
        set_tabcols_sel()
        'Update the SQL
        gensql(db)

        Exit Sub

err_:
        err_msg_simple("newcol", Err.Description, "")

    End Sub
    Private Sub comnewjoin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comnewjoin.Click
        On Error GoTo err_

        dbajoin.joinmode = "n"
        dbajoin.QB = QB
        dbajoin.fgui = Me
        dbajoin.db = db
        dbajoin.optsql_sortcols = Qopt.sortcols
        dbajoin.ShowDialog()

        'Check if there was a delete performed
        If dbajoin_return Then
            build_joinlist()            'Rebuild the join list

            'Update the SQL
            gensql(db)
        End If

        Exit Sub

err_:
        err_msg_simple("newjoin", Err.Description, "")

    End Sub
    Private Sub comnewtab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comnewtab.Click
        add_table("T", False)            'Going to add tables to from clause
    End Sub
    Private Sub comsave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsave.Click
        'User has clicked on the save button to save the options
        'Save the changes and flash the caption to show that all changes have been saved
        save_options()
        Call flash_caption(comsave)
    End Sub
    Private Sub comselall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comselall.Click
        'User has clicked to select all columns in a column

        On Error GoTo err_

        Dim tab As QTab
        Dim litem As ListItemObj
        Dim tcol As QTabCol

        litem = cmbtabs.SelectedItem
        ' Nothing is done until the table combo has a selection.
        If litem Is Nothing Then Exit Sub  'Only happens if you click this button before the tab combo gets loaded
        tab = litem.Data

        ' Sorting or filtering makes the list order differ from the table's column order. Walking
        ' the displayed items adds only the columns that are shown, in their shown order. Columns
        ' already in the SQL are skipped, so none are added twice.
        If chksortcols.Checked = True Or txtcolfilter.Text <> "" Then
            'We are displaying the columns in sorted order, so there might be a break in the sequence which
            'colselall doesn't like, so we have to go through each column and do it here
            'This will place the columns in the where that are not already there, keeping the order as
            'shown in the lstcols list
            For Each litem In lstcols.Items
                tcol = litem.Data
                If tcol.insql = False Then
                    addto_colexpressions(db, tcol)
                End If
            Next
        Else
            ' Without sorting or a filter, the whole table's columns are selected in table order.
            colselall(db, tab)
        End If

        build_colgrid()             'Rebuild the column list
        'Rebuild the status of the tabcols
        set_tabcols_sel()
        gensql(db)

        Exit Sub

err_:
        err_msg_simple("selall", Err.Description, "")

    End Sub
    Private Sub comselnone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comselnone.Click
        'User has clicked to deselect all columns in a column

        On Error GoTo err_

        Dim tab As QTab
        Dim litem As ListItemObj

        litem = cmbtabs.SelectedItem
        If litem Is Nothing Then Exit Sub  'Only happens if you click this button before the tab combo gets loaded
        tab = litem.Data

        sql_colselnone(tab)

        Exit Sub

err_:
        err_msg_simple("selnone", Err.Description, "")

    End Sub
    Private Sub comwdel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comwdel.Click
        'User has clicked on the modify-where button
        'A where must have been selected before clicking the button, this will have
        ' been selected with a left click
        Dim curwhere As QWhere
        Dim row As Xceed.Grid.Row
        Dim col As Collection = New Collection

        On Error GoTo err_

        'First, delete the selected rows from the table and collection
        'I got a system error with the loop below for . . next if I deleted the rows inside the loop, so now, I delete them
        'here from the collection to the rows, and then delete the rows in the next loop
        If Me.xgwhere.SelectedRows.Count() < 2 Then
            If Me.xgwhere.CurrentRow Is Nothing OrElse Me.xgwhere.CurrentRow.Tag Is Nothing Then
                MsgBox("Select a Where clause to delete")
                Exit Sub
            Else
                curwhere = CType(Me.xgwhere.CurrentRow, Xceed.Grid.CellRow).Tag
                Me.QB.DeleteWhere(curwhere)          'Remove the where from the where collection
                col.Add(Me.xgwhere.CurrentRow)
            End If
        Else
            For Each row In Me.xgwhere.SelectedRows
                curwhere = CType(row, Xceed.Grid.CellRow).Tag
                ' In a multi-row delete, a row with no QWhere tag is still removed from the grid.
                ' It is never passed to DeleteWhere.
                If Not curwhere Is Nothing Then Me.QB.DeleteWhere(curwhere)
                col.Add(row)
            Next row
        End If

        Dim r As Xceed.Grid.Row
        For Each r In col
            r.Remove()
        Next
        ' The where text is regenerated from QB after the delete, before the SQL is.
        txtwhere.Text = QB.GenWhereText(db, chkwnum.Checked, 0, "", False)
        gensql(db)                      'Update the sql
        vwDraw()
        set_where_buttons()

        Exit Sub
err_:
        err_msg_simple("wdel", Err.Description, "")

    End Sub
    Private Sub comwmod_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comwmod.Click
        'User has clicked on the modify-where button
        'A where must have been selected before clicking the button, this will have
        ' been selected with a left click
        On Error GoTo err_

        Dim curwhere As QWhere


        ' Header or empty rows have no Tag and are treated as no selection.
        If Not xgwhere.CurrentRow Is Nothing AndAlso Not xgwhere.CurrentRow.Tag Is Nothing Then
            curwhere = CType(xgwhere.CurrentRow, Xceed.Grid.CellRow).Tag
            'We have to decide whether the join screen should be displayed as modal or not.  It normally will be modal for adding items
            'to the grid, but we need to see the joins in the grid to pick tables for modifications, so in this case it should be non-modal
            'and we need to remmeber that we have this call active in case the user selects some joins, then we can accept those joins
            'and drop this display.  See the Sub XG_Joins_AfterSelectRows for this.
            pass_where_action = "m"

            dbawhere.QB = QB
            dbawhere.QOpt = Qopt
            dbawhere.passwhere = curwhere
            dbawhere.optsql_sortcols = Qopt.sortcols
            dbawhere.fgui = Me
            dbawhere.fsql = Nothing
            dbawhere.groupquery = QB.GroupBy
            dbawhere.db = db
            dbawhere.ShowDialog()

            'Check if there was a delete performed
            If pass_where_return = True Then
                build_wherelist()                        'Rebuild the where list
                txtwhere.Text = QB.GenWhereText(db, chkwnum.CheckState = System.Windows.Forms.CheckState.Checked, 0, "", opthaving(1).Checked)
                gensql(db)                       'Update the sql
                vwDraw()
            End If

        Else
            MsgBox("Select a Where Clause to modify")        'User didn't click on anything
        End If

        Exit Sub

err_:
        err_msg_simple("comwmod_Click", Err.Description, "")

    End Sub
    Private Sub comwnew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comwnew.Click
        'User has clicked on the new button in the where pane, so we must add a new where to the collection

        On Error GoTo err_

        pass_where_action = "n"

        dbawhere.db = db
        dbawhere.optsql_sortcols = Qopt.sortcols
        dbawhere.fgui = Me
        dbawhere.fsql = Nothing
        dbawhere.groupquery = QB.GroupBy
        dbawhere.QB = QB
        dbawhere.QOpt = Qopt
        dbawhere.ShowDialog()

        ' A new where row may have been added, so the row selector is resized to fit.
        SetRowSelectorWidth(Me.xgwhere)
        Exit Sub
err_:
        ' The table count is logged with the error.
        err_msg_simple("comwnew_click", Err.Description, QB.QTabs.Count.ToString())

    End Sub
    Private Sub dbagui_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        Dim qry_saveas As Boolean
        On Error GoTo err_

        ' This local hides the class field of the same name, so the window name from query_read
        ' reaches only setgui.
        Dim windowname As String = ""

        'Tell the parent MDI form that this is the active form
        'This has to be done on the activated event of the child form, not the MDI form, because the MDI forms activate event
        'only fires when there are no child forms open, so it only fires when you first open the MDI, so it only needs to be set
        'once, when the MDI form is loaded
        dbamdi.setactive(Me)

        ' The connect menu shows only while no database is open.
        menconn.Visible = Databases.Databases.Count = 0
        menresults.Visible = opt.linkdatawindow(db)

        'Check if the query file has been changed when we switch windows
        If query_check_changed(queryname, querytime) Then   'Re-read the file into the grid for the new query form, or if it doesn't exist, fill with a new query
            Call query_read(queryname, True, windowname, qry_saveas, False, Nothing)
            If qry_saveas = True Then
                setgui(db, windowname, 0, Nothing, False)
                sql_modified = False
                query_sql = ec.Text
                querytime = FileDateTimeS(queryname)
            End If
        End If
        SetUnionButts(QBAll_current)
        ' The layout is redone on every activation.
        Call dbagui_Resize(Me, New System.EventArgs())
        Exit Sub
err_:
        err_msg_simple("guiact", Err.Description, "")

    End Sub
    Private Sub dbagui_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate
        ' Position is saved on every deactivation, not only on close.
        window_savepos_simple(Me, 2, 7, False, 0, 0)


    End Sub
    Private Sub Form_Initialize_Renamed()
        Dim left As Short
        Dim width_Renamed As Short
        Dim top As Short
        Dim height As Short

        On Error Resume Next

        left = 0
        width_Renamed = 0
        height = 0
        top = 0
        selectedjoin = Nothing

        ' All loading flags start cleared, so the grid and list handlers run normally until a fill
        ' sets them.
        xgtabs_loading = False
        xgjoins_loading = False
        lstcols_loading = False
        xgcols_loading = False
        xgwhere_loading = False

        setup_form()
    End Sub
    Private Sub dbagui_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo err_

        Dim temp_string As String
        Dim width_Renamed As Integer

        initialise_form(Me, False)

        'When loading the dialog, the edit control does not inherit it's size
        'correctly from the form's designer.  It's default size is 150 px.
        '
        'This means that neither the 'maximize' nor the 'Full screen'/'Show all' buttons
        'in the edit control's top right corner work properly.

        'In order to fix this, we need to maximize the dialog box (either programtically
        'or manually) so the edit control can scale properly. We can do this programatically,
        'but it causes the window to flicker, so instead we save the size of the window
        'when it is closed, and then for a short time when the window is loaded, we
        'set it to the saved size so the edit control's size can be set correctly.

        Call Init_Diagram()

        ' The value returned here is used as the editor height. If it is 0, a third of the split
        ' container is used instead: for example, sc.Height 600 gives 200.
        Module1.window_setpos_simple(Me, 2, 7, windowname, False, False, width_Renamed, 0, 0, 0, False, False)

        If width_Renamed = 0 Then
            width_Renamed = CInt(sc.Height / 3)
        End If
        If width_Renamed <> 0 Then
            'Make sure the height is not too small or big
            If width_Renamed > 100 And width_Renamed < 1000 Then
                ec.Height = width_Renamed
            End If
            If ec.Height > (MyBase.Height - 200) Then ec.Height = MyBase.Height - 200       'Make sure the value that we are setting us not larger than we have room to diplay
        End If

        temp_string = "Build Query"
        If Not parent_window Is Nothing Then temp_string = "Build Expression"
        ' The first builder shows "Build Query"; dbagui_num 1 shows "Build Query (2)".
        If dbagui_num > 0 Then temp_string = temp_string & " (" & (dbagui_num + 1) & ")"        'Add number if not first
        sbutt.Text = temp_string

        sql_syntax = False      'This flag is used to suppress SQL checking at times when it mucks things up

        init_menu()
        init_ts(ts)
        ' setup_form already built this toolbar with a shorter default list. This call replaces it
        ' with the list that includes the union and row buttons.
        toolbar_id = "gui"       'First time through, init and load the toolbar list into the collection
        default_toollist = "open,save,saveas:d:0,run,stop,export:d,viewg,sqla,,newtab,newtabs,,key,refresh,,union,right,left,,help,runagl:l:0,runag:c:0,,mrowsl:l,mrows:c:2"
        toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)
        Call show_toolbar()

        set_menu_image(ToolStripMenuItem3, "rowdisp")
        set_menu_image(ToolStripMenuItem4, "rowupd")
        set_menu_image(ToolStripMenuItem5, "rowdel")
        set_menu_image(ToolStripMenuItem6, "rowdup")
        set_menu_image(ToolStripMenuItem7, "rownew")
        set_menu_image(PrintToolStripMenuItem, "print")
        set_menu_image(conXgCell, "copy")

        load_databases()

        init_ec(ec, True, Nothing, False)
        ec.ReadOnly = True
        ec.WordWrap = False

        ' Shortcut keys are applied only when a saved menu setting exists for this window name.
        temp_string = Get_Setting("Menu", windowname, "", False, False)            'Applies the settings for this menu

        If temp_string <> "" Then
            ApplyMenuShortCutKeys(Me.MainMenu1.Items, temp_string, True)
            ' CType to dbamdi only works when this form is an MDI child of dbamdi. Any error here
            ' jumps to err_, so the tab draw mode, session number and autosave timer below are
            ' then never set.
            ApplyMenuShortCutKeys(CType(Me.MdiParent, dbamdi).MainMenu1.Items, temp_string, False)
        End If

        ' With OwnerDrawFixed, WinForms leaves tab header painting to a DrawItem handler.
        tc.DrawMode = TabDrawMode.OwnerDrawFixed
        SetFilterColour(txtcolfilter, "Filter")

        'Number the Sessions
        sess.Session_qbnum = sess.Session_qbnum + 1
        qbsessnum = sess.Session_qbnum

        If session_autosave Then    'Session autosave turned on
            Timer1.Enabled = True
            ' The setting is in seconds, so 300 gives 300000 ms. A WinForms Timer rejects an
            ' interval below 1, so a period of 0 ends Load through err_.
            Timer1.Interval = opt.AutoSaveSessionPeriod.value * 1000          'In milliseconds
        Else
            Timer1.Enabled = False
        End If

        Exit Sub

err_:
        err_msg_simple("gui_load", Err.Description, "")

    End Sub
    Public Sub setup_form()
        Dim temp_str As String

        On Error GoTo err_
        temp_str = "Build Query"

        ' Each builder gets a new sequence number for its button on the MDI bar.
        dbaqb_seq = dbaqb_seq + 1
        button_id = dbamdi.add_button(Me, "query", temp_str, "D", dbaqb_seq, sbutt, "")

        build_options_tv()


        init_menu()
        init_ts(ts)
        toolbar_id = "gui"       'First time through, init and load the toolbar list into the collection
        default_toollist = "open,save,saveas:d:0,run,stop,export:d,viewg,sqla,,newtab,newtabs,,key,refresh,,help"
        toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)
        Call show_toolbar()

        ' A QB assigned before setup_form is kept. Qopt always comes from QB, so both share the
        ' same options object.
        If Me.QB Is Nothing Then
            Me.QB = New aqtQB
        End If
        Me.Qopt = Me.QB.Qopt


        Exit Sub

err_:
        err_msg_simple("setup_form", Err.Description, "")

    End Sub
    Public Sub xgjoins_cmb_click(ByVal sender As Object, ByVal e As EventArgs)
        Dim curjoin As QJoin
        Dim row As Xceed.Grid.DataRow

        'This event is a click event handler so we can change the contents of the join type combo's immediately on clicking them
        'which allows us to go directly to the list element when we click, which is faster to use

        On Error GoTo err_

        ' While the join grid is being filled, clicks and value changes must not rewrite joins or
        ' regenerate the SQL.
        If QB Is Nothing Or xgjoins_loading Then Exit Sub

        row = CType(sender, Xceed.Grid.DataRow)
        curjoin = CType(row, Xceed.Grid.GridElement).Tag
        ' The join type is read from cell 4 of the clicked row, so the grid's column order must
        ' keep the join type there.
        curjoin.jointype = CType(row, Xceed.Grid.CellRow).Cells(4).Value

        gensql(db)

        Exit Sub
err_:
        err_msg_simple("xj_drt_cvc", Err.Description, "")

    End Sub
End Class
