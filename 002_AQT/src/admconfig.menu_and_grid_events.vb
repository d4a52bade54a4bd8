' Handles the menu commands and grid events of the admin-configuration form: writing and reloading
' the config files, copying parameters between entries, and keeping the detail grids in step with
' the row picked in the action grid xgact. Edits set the shared flag somethingchanged, mostly
' through something_changed, and handlers that leave or write the current entry (identified by
' actionid) first pass it to save_changes so pending edits reach the in-memory action list. Each
' grid's GotFocus handler calls set_current_grid, and the resulting currentgrid decides which grid
' the add, delete, up and down buttons act on. filechanged is cleared here only after mengen_Click
' has written both config files.
Imports VB = Microsoft.VisualBasic
Imports Xceed.Grid
Imports Xceed.Grid.Printing
Imports System.Threading
#If AQT64 Then
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Oracle.DataAccess.Client
Imports Oracle.DataAccess.Types
#End If
Imports System.ComponentModel

Partial Friend Class admconfig
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Offers to save when either flag is set; answering Yes runs mengen_Click, which stores the
    ''' current entry and rewrites both config files.
    ''' </summary>
    Private Sub admconfig_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' Cancel is copied here and written back unchanged below, so this handler never stops
            ' the form from closing.
            Dim Cancel As Boolean = eventArgs.Cancel
            Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
            If filechanged Or somethingchanged Then
                If MsgBox("Do you want to save your changes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    mengen_Click(mengen, New System.EventArgs())
                End If
            End If
            eventArgs.Cancel = Cancel
        Catch ex As Exception
            err_msg_simple("admconfig > admconfig_FormClosing: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs once closing is final; if the user declined to save, somethingchanged is still set and
    ''' the current entry is still passed to save_changes, though no config file is written here.
    ''' </summary>
    Private Sub admconfig_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim changed As Short

        If somethingchanged Then
            changed = actionid
            save_changes(changed)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the parameter list of the current entry with the parameter strings of another entry
    ''' chosen by id, then reloads the parameter, object and column grids and marks the entry as
    ''' edited.
    ''' </summary>
    Private Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy.Click
        On Error GoTo err_init
        Dim changed, ival As Short
        Dim pstring As String
        Dim admobj As admobj
        Dim admactup, admacm As admactionobj

        If actionid = 0 Then
            MsgBox("Create a new entry first")
            Exit Sub
        End If
        ' A cancelled or non-numeric reply gives Val = 0, for example "abc" -> 0, which the range
        ' check rejects; a number too large for Short raises an error that goes to err_init.
        ival = CShort(Val(InputBox("Enter entry-id to copy from", , , -1, -1)))
        ' Accepted ids run from 1 to the number of actions; an id in range that adm_get_action
        ' cannot find is caught by the Nothing check below.
        If ival < 1 Or ival > dbg.actions.admactions.Count Then
            MsgBox("Invalid entry id")
            Exit Sub
        End If

        admacm = sysadmin.adm_get_action(dbg, actionid)
        admactup = sysadmin.adm_get_action(dbg, ival)
        If admacm Is Nothing Or admactup Is Nothing Then Exit Sub
        ' Cleared first so the copy replaces the current parameters rather than appending to them.
        admacm.ActionParms.Clear()
        For Each pstring In admactup.ActionParms
            admacm.ActionParms.Add(pstring)
        Next

        admobj = New admobj
        ' The object definition is looked up for the current entry, not the source entry; on
        ' failure the form leaves without reloading the grids, although the parameters were
        ' already replaced.
        If Not admobj.get_parms(dbg, db, actionid, False, True, True, True, 0, True, "") Then
            MsgBox("AQT admin component cannot find the definition of object ", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        load_parms(admacm)
        load_parm_grids(admobj, objtype = "obj", "")
        load_cols(admobj)
        ' Marks the entry as edited so the copied parameters are stored by the next save_changes.
        something_changed()
        Exit Sub
err_init:
        err_msg_simple("mencopy", Err.Description, "")
    End Sub

    Private Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters: the current entry is stored first, then the query and DDL grids, so both
    ''' files are written from up-to-date in-memory actions.
    ''' </summary>
    Private Sub mengen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengen.Click
        'Generate a new config file
        On Error GoTo err_init
        Dim changed As Short

        'Any out of sequence tasks are run
        If somethingchanged Then
            changed = actionid
            save_changes(changed)
        End If
        save_query_changes()
        save_ddl_changes()

        ' The same action list is written twice, to db.adm_inifile and to db.adm_inifile_usr; the
        ' calls differ only in the third argument, False for the first file and True for the
        ' second.
        sysadmin.write_admin_info(dbg.actions, db.adm_inifile, False, True, True)
        sysadmin.write_admin_info(dbg.actions, db.adm_inifile_usr, True, True, True)

        ' Reached only when both writes succeed; an error jumps to err_init and leaves filechanged
        ' set, so the close prompt still appears.
        filechanged = False
        do_caption()

        Exit Sub
err_init:
        err_msg_simple("mengen", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Discards the in-memory configuration and rebuilds the form from both config files.
    ''' </summary>
    Private Sub menreload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreload.Click
        Try
            ' Clearing the current row fires xgact_CurrentRowChanged, which passes Nothing to
            ' display_action_details; that stores any pending edit and then exits on the Nothing
            ' row before the files are reloaded.
            xgact.CurrentRow = Nothing
            sysadmin.load_admin_info(db.db_group, db.adm_inifile, db, False)
            sysadmin.load_admin_info(db.db_group, db.adm_inifile_usr, db, True)

            init(True)
        Catch ex As Exception
            err_msg_simple("admconfig > menreload_Click: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the configuration to one chosen file only; the user file is not written and
    ''' filechanged is not cleared, so the caption and close prompt still treat the files as
    ''' unsaved.
    ''' </summary>
    Private Sub mensaveas_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensaveas.Click
        On Error GoTo err_init
        Dim filename As String
        Dim changed As Short
        If somethingchanged Then
            changed = actionid
            save_changes(changed)
        End If

        filename = db.adm_inifile
        dlgSave.Filter = "All Files (*.*)|*.*|Config Files (*.cfg)|*.cfg"
        dlgSave.FileName = filename
        ' FilterIndex is 1-based, so 2 preselects the "Config Files (*.cfg)" filter.
        dlgSave.FilterIndex = 2
        If dlgSave.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        filename = dlgSave.FileName

        If fileexists(filename, True) Then
            If MsgBox("Overwrite contents of " & filename & "?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        End If

        save_query_changes()
        save_ddl_changes()
        sysadmin.write_admin_info(dbg.actions, filename, False, True, True)
        Exit Sub

err_init:
        err_msg_simple("mensaveas", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Fills xgparm with one row per parameter string, each in the first cell; a Nothing entry
    ''' returns before the clear, leaving the grid as it was.
    ''' </summary>
    Private Sub load_parms(ByRef admact As admactionobj)
        Dim pstring As String
        Dim dr As Xceed.Grid.DataRow

        Try
            If admact Is Nothing Then Exit Sub
            xgparm.DataRows.Clear()

            For Each pstring In admact.ActionParms

                dr = xgparm.DataRows.AddNew
                dr.Cells(0).Value = pstring
                dr = Nothing
            Next

        Catch ex As Exception
            err_msg_simple("admconfig > load_parms: ", ex.Message, "")
        End Try


    End Sub
    Private Sub sgcols_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Edits the DDL text in a larger dialog through the shared txtdetail field; ShowDialog blocks,
    ''' so the assignment afterwards reads the edited text, and setting Text then fires
    ''' txtddl_TextChanged. Errors are ignored.
    ''' </summary>
    Private Sub txtddl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtddl.DoubleClick
        Try
            txtdetail = txtddl.Text
            dbatxtdetail.ShowDialog()
            txtddl.Text = txtdetail
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Strips the line breaks that xgddl_CurrentRowChanged inserts before each "[", so "a" CRLF
    ''' "[b]" is stored back as "a[b]"; line breaks the user types are removed too.
    ''' </summary>
    Private Sub txtddl_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtddl.TextChanged
        Try
            Dim dr As Xceed.Grid.DataRow = xgddl.CurrentRow
            If dr IsNot Nothing Then dr.Cells(1).Value = Replace(txtddl.Text, vbCrLf, "")
        Catch ex As Exception
            err_msg_simple("admconfig > txtddl_TextChanged: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Same dialog round trip as for txtddl, through the same txtdetail field.
    ''' </summary>
    Private Sub txtquery_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtquery.DoubleClick
        Try
            txtdetail = txtquery.Text
            dbatxtdetail.ShowDialog()
            txtquery.Text = txtdetail
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Query text is stored in cell 2 exactly as typed, line breaks included.
    ''' </summary>
    Private Sub txtquery_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtquery.TextChanged
        Try
            Dim dr As Xceed.Grid.DataRow = xgquery.CurrentRow
            If dr IsNot Nothing Then dr.Cells(2).Value = txtquery.Text
        Catch ex As Exception
            err_msg_simple("admconfig > txtquery_TextChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgact_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgact.CurrentRowChanged
        Try
            display_action_details(xgact.CurrentRow)
        Catch ex As Exception
            err_msg_simple("admconfig > xgact_CurrentRowChanged: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Shows the entry of the given action row: stores pending edits of the entry being left, then
    ''' loads the new entry's parameters, object grids and columns.
    ''' </summary>
    Private Sub display_action_details(ByVal dr As Xceed.Grid.DataRow)
        On Error GoTo err_init
        Dim admobj As admobj
        Dim changed As Short
        Dim objname As String

        ' Suppressed while loading_act is set, so filling the action grid does not load each row
        ' in turn.
        If loading_act Then Exit Sub
        ' Saving before actionid is reassigned below means the pending edits are stored under the
        ' entry being left, not the one being opened.
        If somethingchanged Then
            changed = actionid
            save_changes(changed)
        End If

        If dr Is Nothing Then Exit Sub
        ' A row without an action object (no Tag) has nothing to show, so the detail grids are
        ' emptied.
        If dr.Tag Is Nothing Then
            clear_grids()
            Exit Sub
        End If

        Dim admact As admactionobj = dr.Tag
        actionid = admact.actionno
        ' Cell 3 is the column that xgact_drt_EditEnded stores as actiontype.
        objname = dr.Cells(3).Value
        statmsg.Items(0).Text = "Entry id: " & admact.actionno
        load_parms(admact)
        admobj = New admobj
        ' A failed lookup only shows a message; the grids are still loaded from this admobj.
        If Not admobj.get_parms(dbg, db, admact.actionno, False, True, True, True, 0, True, "") Then
            MsgBox("AQT admin component cannot find the definition of object ", MsgBoxStyle.OkOnly)
        End If
        load_parm_grids(admobj, objtype = "obj", objname)
        load_cols(admobj)
        ' Reset after loading so that handlers fired while the grids were filled do not mark the
        ' freshly shown entry as edited.
        somethingchanged = False

        do_caption()
        Exit Sub
err_init:
        err_msg_simple("display_action", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Copies an edited action row back into its action object: cells 0 to 4 give object type, menu
    ''' group, title, action type and ShowIf, cell 6 the image name (trimmed) and cell 7 user_entry.
    ''' Cell 5 holds the entry number set by comadd_Click and is not read back.
    ''' </summary>
    Private Sub xgact_drt_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgact_drt.EditEnded
        On Error GoTo err_init
        Dim dr As Xceed.Grid.DataRow = sender
        Dim admact As admactionobj
        If dr Is Nothing Then Exit Sub
        If dr.Tag Is Nothing Then Exit Sub
        admact = dr.Tag
        If admact Is Nothing Then Exit Sub

        sysadmin.set_admin_action_objtype(db.db_group.actions, admact, CStr(dr.Cells(0).Value))
        admact.menu_group = dr.Cells(1).Value
        admact.title = dr.Cells(2).Value
        admact.actiontype = dr.Cells(3).Value
        admact.ShowIf = dr.Cells(4).Value
        admact.image = Trim(dr.Cells(6).Value)
        admact.user_entry = dr.Cells(7).Value

        ' A non-empty image name also shows the matching icon in cell 6.
        If admact.image <> "" Then
            grid_set_image_imglAQT(dr.Cells(6), admact.image, Nothing)
        End If

        something_changed()
        Exit Sub
err_init:
        err_msg_simple("act_edit", Err.Description, "")
    End Sub

    Private Sub xgact_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgact.GotFocus
        Try
            set_current_grid(xgact, "Actions")
        Catch ex As Exception
            err_msg_simple("admconfig > xgact_GotFocus: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the current row of whichever grid last had focus.
    ''' </summary>
    Private Sub comdel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdel.Click
        If currentgrid Is Nothing Then Exit Sub
        Try
            Dim dr As Xceed.Grid.DataRow = currentgrid.CurrentRow
            If dr Is Nothing Then Exit Sub
            Dim admact As admactionobj
            Dim admact1 As admactionobj
            Dim i As Integer
            Select Case currentgrid.Name
                Case "xgact"
                    If dr.Tag Is Nothing Then Exit Sub
                    admact = dr.Tag
                    If admact Is Nothing Then Exit Sub
                    ' The collection is searched from 1 to Count by object identity; Exit For is
                    ' needed because Remove shifts later items down and shortens the collection.
                    For i = 1 To dbg.actions.admactions.Count
                        admact1 = dbg.actions.admactions.Item(i)
                        If Object.Equals(admact, admact1) Then
                            dbg.actions.admactions.Remove(i)
                            Exit For
                        End If
                    Next
                    dr.Remove()
                    ' The deleted entry has nothing left to store, so the flag is cleared rather
                    ' than set.
                    somethingchanged = False

                ' For these grids only the grid row goes; the change reaches the data at the next
                ' save. Rows in grids not listed here are not deleted.
                Case "xgquery", "xgddl", "xgmon", "xgparm", "xgcols"
                    dr.Remove()
                    something_changed()


            End Select


        Catch ex As Exception
            err_msg_simple("admconfig > comdel_Click: ", ex.Message, "")
            Exit Sub
        End Try

    End Sub

    Private Sub xginfo_drt_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xginfo_drt.EditEnded
        something_changed()
    End Sub

    Private Sub xgquery_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgquery.CurrentRowChanged
        Try
            Dim dr As Xceed.Grid.DataRow = xgquery.CurrentRow
            If dr IsNot Nothing Then txtquery.Text = dr.Cells(2).Value
        Catch ex As Exception
            err_msg_simple("admconfig > xgquery_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgquery_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgquery.GotFocus
        set_current_grid(xgquery, "Queries")
    End Sub

    ''' <summary>
    ''' Adds a row to the grid that last had focus and makes it current; errors are skipped by On
    ''' Error Resume Next.
    ''' </summary>
    Private Sub comadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comadd.Click
        On Error Resume Next
        If currentgrid Is Nothing Then Exit Sub

        Dim admact As admactionobj
        Dim dr As Xceed.Grid.DataRow = Nothing
        Dim which As Short
        Dim i, curmax As Integer

        Select Case currentgrid.Name
            Case "xgact"
                ' Pending edits are stored under the old actionid before it is switched to the new
                ' entry.
                If somethingchanged Then
                    Dim changed As Short = actionid
                    save_changes(changed)
                End If
                admact = New admactionobj
                admact.actionno = sysadmin.adm_get_new_action_no(dbg)
                dbg.actions.admactions.Add(admact)
                actionid = admact.actionno
                ' Cell 5 holds the entry number, cell 7 (user_entry) starts as False, and the Tag
                ' links the row to the new action object used by the other handlers.
                With xgact
                    dr = .DataRows.AddNew
                    dr.Cells(5).Value = CInt(admact.actionno)
                    dr.Cells(7).Value = False
                    dr.Tag = admact
                    dr.EndEdit()
                End With
                clear_grids()
            Case "xgquery"
                ' The new query id is one more than the largest numeric id, for example ids "1",
                ' "4", "2" give "5"; non-numeric ids count as 0 and an empty grid gives "1".
                For Each dr In xgquery.DataRows
                    i = Val(dr.Cells(0).Value)
                    If i > curmax Then curmax = i
                Next
                dr = xgquery.DataRows.AddNew
                With dr
                    .Cells(0).Value = (curmax + 1).ToString
                    .Cells(1).Value = False
                    .Cells(2).Value = ""
                    .EndEdit()
                End With
            Case "xgddl"
                ' DDL rows get the next id the same way as query rows.
                For Each dr In xgddl.DataRows
                    i = Val(dr.Cells(0).Value)
                    If i > curmax Then curmax = i
                Next
                dr = xgddl.DataRows.AddNew
                With dr
                    .Cells(0).Value = (curmax + 1).ToString
                    .Cells(1).Value = ""
                    .EndEdit()
                End With
            ' Nothing is added for xgsquery, and dr stays Nothing, so no row is selected.
            Case "xgsquery"

            Case Else
                dr = currentgrid.DataRows.AddNew
                dr.EndEdit()
        End Select

        ' For xgact, making the new row current fires xgact_CurrentRowChanged, which shows the
        ' empty new entry.
        If dr IsNot Nothing Then
            currentgrid.CurrentRow = dr
            dr.BringIntoView()

        End If

    End Sub

    ''' <summary>
    ''' Empties the grids that show one entry's details; the action list and the query, DDL and
    ''' system-query grids are kept.
    ''' </summary>
    Private Sub clear_grids()
        Try
            xginfo.DataRows.Clear()
            xgcols.DataRows.Clear()
            xgsql.DataRows.Clear()
            xgqueries.DataRows.Clear()
            xgsect.DataRows.Clear()
            xgsub.DataRows.Clear()
            xgrel.DataRows.Clear()
            xgparm.DataRows.Clear()
            xgmon.DataRows.Clear()
        Catch ex As Exception
            err_msg_simple("admconfig > clear_grids: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgsquery_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgsquery.CurrentRowChanged
        Try
            Dim dr As Xceed.Grid.DataRow = xgsquery.CurrentRow
            If dr IsNot Nothing Then txtsquery.Text = dr.Cells(1).Value
        Catch ex As Exception
            err_msg_simple("admconfig > xgsquery_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' A line break is inserted before each "[" for display, so "[a]x[b]" shows as CRLF "[a]x" CRLF
    ''' "[b]"; the resulting TextChanged strips them again before storing.
    ''' </summary>
    Private Sub xgddl_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgddl.CurrentRowChanged
        Try
            Dim dr As Xceed.Grid.DataRow = xgddl.CurrentRow
            If dr IsNot Nothing Then txtddl.Text = Replace(dr.Cells(1).Value, "[", vbCrLf & "[")
        Catch ex As Exception
            err_msg_simple("admconfig > xgddl_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgddl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgddl.GotFocus
        set_current_grid(xgddl, "DDL")
    End Sub

    ''' <summary>
    ''' Same as something_changed, written inline.
    ''' </summary>
    Private Sub xgmon_drt_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgmon_drt.EditEnded
        Try
            If Not somethingchanged Then
                somethingchanged = True
                do_caption()
            End If

        Catch ex As Exception
            err_msg_simple("admconfig > xgmon_drt_EditEnded: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xginfo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xginfo.GotFocus
        set_current_grid(xginfo, "Info")
    End Sub

    Private Sub xgparm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgparm.GotFocus
        set_current_grid(xgparm, "Parms")
    End Sub

    Private Sub xgsquery_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgsquery.GotFocus
        set_current_grid(xgsquery, "SysQueries")
    End Sub

    Private Sub xgmon_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgmon.GotFocus
        set_current_grid(xgmon, "Monitor")
    End Sub

    Private Sub xgcols_drt_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcols_drt.EditEnded
        something_changed()
    End Sub

    ''' <summary>
    ''' Moves the current row of the focused grid up and flags the entry as changed without checking
    ''' whether a row moved.
    ''' </summary>
    Private Sub comup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comup.Click
        Try
            If currentgrid Is Nothing Then Exit Sub
            xg_moveupdown(currentgrid, True)
            something_changed()
        Catch ex As Exception
            err_msg_simple("admconfig > comup_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgqueries_drt_EndingEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles xgqueries_drt.EndingEdit
        something_changed()
    End Sub

    ''' <summary>
    ''' Column 5 of xgqueries holds a ShowIf condition, so a hint is shown when it is entered.
    ''' </summary>
    Private Sub xgqueries_CurrentColumnChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgqueries.CurrentColumnChanged
        Try
            If xgqueries.CurrentColumn Is Nothing Then Exit Sub
            If xgqueries.CurrentColumn.Index = 5 Then showif_message()
        Catch ex As Exception
            err_msg_simple("admconfig > xgqueries_CurrentColumnChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgcols_CurrentColumnChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcols.CurrentColumnChanged
        If xgcols.CurrentColumn Is Nothing Then Exit Sub
        ' Column 13 shows the mode hint; any other column clears the status text, including the
        ' "Entry id" text set by display_action_details.
        If xgcols.CurrentColumn.Index = 13 Then showmodes() Else statmsg.Items(0).Text = ""

    End Sub

    Private Sub xgsub_CurrentColumnChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgsub.CurrentColumnChanged
        If xgsub.CurrentColumn Is Nothing Then Exit Sub
        ' In xgsub, column 2 takes modes and column 5 a ShowIf condition.
        If xgsub.CurrentColumn.Index = 2 Then showmodes()
        If xgsub.CurrentColumn.Index = 5 Then showif_message()

    End Sub

    ''' <summary>
    ''' Uses the same "Parms" label as xgparm, though add and delete still act on xgcols through its
    ''' name.
    ''' </summary>
    Private Sub xgcols_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgcols.GotFocus
        set_current_grid(xgcols, "Parms")
    End Sub

    ''' <summary>
    ''' Any change to the relation grid's rows marks the entry as edited.
    ''' </summary>
    Private Sub xgrel_DataRowsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgrel.DataRowsChanged
        something_changed()
    End Sub

    Private Sub xgrel_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgrel.GotFocus
        set_current_grid(xgrel, "Rels")
    End Sub

    Private Sub xgsect_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgsect.GotFocus
        set_current_grid(xgsect, "Sections")
    End Sub

    Private Sub xgsql_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgsql.GotFocus
        set_current_grid(xgsql, "SQL")

    End Sub

    Private Sub xgsub_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgsub.GotFocus
        set_current_grid(xgsub, "SubObjects")
    End Sub

    Private Sub comdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdown.Click
        If currentgrid Is Nothing Then Exit Sub
        xg_moveupdown(currentgrid, False)
        something_changed()
    End Sub

    ''' <summary>
    ''' The caption is refreshed only when the flag first turns on, so further edits do not redraw
    ''' it.
    ''' </summary>
    Private Sub something_changed()
        If Not somethingchanged Then
            somethingchanged = True
            do_caption()
        End If
    End Sub

    Private Sub xgsql_drt_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgsql_drt.EditEnded
        something_changed()
    End Sub

    ''' <summary>
    ''' Sets the flag without do_caption, so the caption is not refreshed by this edit; the same
    ''' holds for the section and relation grids below.
    ''' </summary>
    Private Sub xgsub_drt_EndingEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles xgsub_drt.EndingEdit
        somethingchanged = True
    End Sub

    Private Sub xgsect_drt_EndingEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles xgsect_drt.EndingEdit
        somethingchanged = True
    End Sub

    Private Sub xgrel_drt_EndingEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles xgrel_drt.EndingEdit
        somethingchanged = True
    End Sub
End Class
