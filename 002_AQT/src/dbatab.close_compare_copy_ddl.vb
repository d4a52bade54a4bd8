' Holds the close handler and menu handlers of the per-database tab window. On close it writes
' remembered directories, tabs, queries, find lists and option strings through Save_Setting. It
' then disconnects the database interface, closes the caches and flags other open windows that
' depend on this database. Finally it removes the database, and its group if no other database
' uses it, before handing the form to the MDI parent to unload. The compare, copy, DDL and display
' handlers set up shared globals (db_comp, dbanewtab_*, comp, complist) before showing their
' dialogs, and they read the dialog's choices back from those globals.
Partial Friend Class dbatab
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With On Error Resume Next, a failing save or disconnect step is skipped and the close still
    ''' runs to the end. Saving comes first and teardown second, because the settings depend on
    ''' state that the teardown clears.
    ''' </summary>
    Private Sub dbatab_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Dim ms2 As String
        Dim i As Short
        Dim savefunc As String
        Dim sret As Short
        Dim dba As aqtdbinterface.aqtdb = db.dbobj
        Dim msg As String
        Dim d As dbadata
        Dim g As dbagui
        Dim saveinacc As Boolean
        Dim ds As dbasql
        Dim am As admmon
        Dim f As dbafind
        Dim save_tree_count As Short
        Dim save_query_count As Short
        Dim savesect As String
        Dim saveval As String
        Dim savehide As Boolean
        Dim saveprompt As Boolean
        Dim savemax As Short
        Dim savemin As Short
        Dim ms6 As String
        Dim saveadmin As Boolean
        ' DateAndTime.Timer counts seconds since midnight. For example, last_save_time 100.4 and
        ' Timer 100.9 give 0.5, so all saving is skipped and only teardown runs. Just after
        ' midnight the difference is negative, which also skips saving.
        If DateAndTime.Timer - last_save_time < 1 Then
            GoTo closeit
        End If
        last_save_time = DateAndTime.Timer

        If dbsess IsNot Nothing And Not SavingSession And Not SavingSessionOnExit Then
            'close the session without saving it. This requires that tabs within this session used session-only windows
            'ie they should not save windows as these will be deleted. Possibly could delete the granchildren windows
            'from here to be more safe.
            dbsess.Remove()
            dbsess = Nothing
        End If

        ' savedirs is a 1-based collection. Empty entries are skipped without renumbering, so the
        ' keys written can have gaps, for example dir1 and dir3.
        save_tree_count = savedirs.Count
        For i = 1 To save_tree_count
            If Len(savedirs(i)) > 0 Then
                savefunc = "Save"
                savesect = "dir" & CStr(i)
                saveval = CStr(savedirs(i))
                saveinacc = False
                savehide = False
                saveprompt = False
                sret = Save_Setting(savefunc, savesect, saveval, saveinacc, savehide, saveprompt)
            End If
        Next i

        'save open tabs
        save_tree_count = savetabs.Count
        ' Open tabs use the same "Save" section with keys tab1, tab2 and so on. Empty entries are
        ' skipped here too.
        For i = 1 To save_tree_count
            If Len(savetabs(i)) > 0 Then
                saveval = "Save"
                savesect = "tab" & CStr(i)
                savefunc = CStr(savetabs(i))
                savemax = False
                savemin = False
                savehide = False
                sret = Save_Setting(saveval, savesect, savefunc, savemax, savemin, savehide)
            End If
        Next i

        save_query_count = savequerys.Count
        ' Only the first opt.SQLNumRecentEntries queries are written. With 25 queries and a limit
        ' of 20, keys query1 to query20 are saved and the loop walks past the rest without
        ' writing.
        For i = 1 To save_query_count
            If i <= opt.SQLNumRecentEntries.value Then
                savefunc = "Save"
                savesect = "query" & CStr(i)
                saveval = CStr(savequerys(i))
                saveinacc = False
                savehide = False
                saveprompt = False
                sret = Save_Setting(savefunc, savesect, saveval, saveinacc, savehide, saveprompt)
            End If
        Next i

        ' An empty author name writes nothing for AuthName.
        If optauthname <> "" Then
            saveval = "Options"
            savesect = "AuthName"
            savefunc = optauthname
            saveadmin = False
            savehide = False
            saveprompt = False
            sret = Save_Setting(saveval, savesect, savefunc, saveadmin, savehide, saveprompt)
        End If

        ms2 = collection_tostring(savefind1, ",", False, False, False)
        saveval = "Save"
        savesect = "Find1"
        ' The Find1 and Find2 lists are stored as tab-separated strings from collection_tostring.
        savefunc = collection_tostring(savefind1, vbTab, False, False, False)
        saveinacc = False
        savehide = False
        saveprompt = False
        sret = Save_Setting(saveval, savesect, savefunc, saveinacc, savehide, saveprompt)
        savefunc = "Save"
        savesect = "Find2"
        saveval = collection_tostring(savefind2, vbTab, False, False, False)
        saveadmin = False
        savehide = False
        saveprompt = False
        sret = Save_Setting(savefunc, savesect, saveval, saveadmin, savehide, saveprompt)

        If optsql_changed Then
            ' The SQL options are packed into one string in a fixed order. For example, showdata
            ' True, listboxpos 2, linenumbers False, wrapmode True and tab "4" give "Y2NY4".
            ' Whatever reads this string must use the same order.
            ms6 = IIf(optsql_showdata, "Y", "N") & CStr(optsql_listboxpos) & IIf(optsql_linenumbers, "Y", "N") & IIf(optsql_wrapmode, "Y", "N") & optsql_tab
            saveval = "Settings"
            savesect = "sqlopt"
            savefunc = ms6
            saveadmin = False
            savehide = False
            saveprompt = False
            sret = Save_Setting(saveval, savesect, savefunc, saveadmin, savehide, saveprompt)
            ' The flag is cleared so that a later close does not write sqlopt again unless the
            ' options change.
            optsql_changed = False
        End If
        ms2 = load_options.ToString
        savefunc = "Settings"
        savesect = "Loadopts"
        saveadmin = False
        savehide = False
        saveprompt = False
        sret = Save_Setting(savefunc, savesect, ms2, saveadmin, savehide, saveprompt)

        ' The toolbar state is "1" or "0" followed by the width. For example, onerow True with
        ' width 350 gives "1350".
        ms2 = IIf(sql_toolbar_onerow, "1", "0") & sql_toolbar_width
        savesect = "Toolbars"
        savefunc = "sqlpos"
        saveinacc = False
        savehide = False
        saveprompt = False
        sret = Save_Setting(savesect, savefunc, ms2, saveinacc, savehide, saveprompt)

        savefunc = "Settings"
        savesect = "AlwaysPrompt"
        saveval = CStr(opt_always_prompt)
        saveadmin = False
        savehide = False
        saveprompt = False
        sret = Save_Setting(savefunc, savesect, saveval, saveadmin, savehide, saveprompt)

        If copyoptions_changed Then
            ' The three copy settings are concatenated as text. For example, copyhead 1, copytype
            ' 2 and copyquote 0 give "120".
            ms2 = CStr(copyhead) & CStr(copytype) & CStr(copyquote)
            savesect = "Options"
            savefunc = "CopyOptions"
            saveinacc = False
            savehide = False
            saveprompt = False
            ms2 = CStr(Save_Setting(savesect, savefunc, ms2, saveinacc, savehide, saveprompt))

            savefunc = "Options"
            savesect = "CopyCol"
            saveval = copycoldelim
            saveadmin = False
            savehide = False
            saveprompt = False
            sret = Save_Setting(savefunc, savesect, saveval, saveadmin, savehide, saveprompt)

            savesect = "Options"
            savefunc = "CopyRow"
            saveval = copyrowdelim
            saveinacc = False
            savehide = False
            saveprompt = False
            sret = Save_Setting(savesect, savefunc, saveval, saveinacc, savehide, saveprompt)

            savefunc = "Options"
            savesect = "CopyReplacex00"
            saveval = set_yn(copyoptions_replacex00, False)
            saveadmin = False
            savehide = False
            saveprompt = False
            sret = Save_Setting(savefunc, savesect, saveval, saveadmin, savehide, saveprompt)

            savesect = "Options"
            savefunc = "CopyTranspose"
            saveval = set_yn(copyoptions_transpose, False)
            saveinacc = False
            savehide = False
            saveprompt = False
            sret = Save_Setting(savesect, savefunc, saveval, saveinacc, savehide, saveprompt)
            copyoptions_changed = False
        End If


        ' Schema filters are saved only when the option to remember them is on for this database.
        If opt.RememberSchemaFilters(db) Then
            db.SaveSchemaFilters()
        End If

' Both the normal path and the one-second skip arrive here, so the teardown below always runs.
closeit:
        ' When the database has already been disconnected elsewhere, Disconnect is not called a
        ' second time.
        If db.have_disconnected Then
            'do nothing
        ElseIf Not dba Is Nothing Then
            sret = dba.Disconnect
            If dbug Then
                mod_trace("Disconnected", db.name, CStr(sret), "", "", "", "", "", "")
            End If
            ' Return codes 0 and 1 count as success. Any other code shows a warning with the
            ' interface's error text, but the close carries on.
            If sret <> 0 And sret <> 1 Then
                msg = dba.GetError()
                MsgBox("Warning: unable to disconnect from database." & vbCrLf & msg, MsgBoxStyle.Exclamation)
            End If
        End If

        ' DoEvents lets pending window messages run before the interface object is released.
        System.Windows.Forms.Application.DoEvents()
        'Before unloading the database, need to find if there are any 'child' windows that use this database.
        'If so, set the 'dbs...active' flag to false. 
        'Also use this loop to disconnect the 'other' child windows use the dba interface, and for sql, set
        'a flag (dba_interface_active) so that the sql window will not use a database that has been disconnected.
        db.dbobj = Nothing

        ' Each cache is closed only if it exists, after the interface reference has been dropped.
        If Not db.CacheA Is Nothing Then
            db.CacheA.CloseCache()
        End If
        If Not db.CacheB Is Nothing Then
            db.CacheB.CloseCache()
        End If

        ' OpenForms is indexed from 0 and forms are matched by Name. dbadata, dbagui and dbafind
        ' windows are flagged only when they share this db. dbasql and admmon windows are always
        ' flagged so they refresh their database lists.
        For i = 0 To My.Application.OpenForms.Count - 1
            If My.Application.OpenForms.Item(i).Name = "dbadata" Then
                d = My.Application.OpenForms.Item(i)
                If d.db Is db Then
                    d.dbadata_dbsactive = False
                End If
            ElseIf My.Application.OpenForms.Item(i).Name = "dbagui" Then
                g = My.Application.OpenForms.Item(i)
                ' dbagui and dbafind windows, like dbadata windows, are flagged only when they
                ' share this database.
                If g.db Is db Then
                    g.dbsactive = False
                End If
            ElseIf My.Application.OpenForms.Item(i).Name = "dbafind" Then
                f = My.Application.OpenForms.Item(i)
                If f.db Is db Then
                    f.dbsactive = False
                End If
            ElseIf My.Application.OpenForms.Item(i).Name = "dbasql" Then
                ds = My.Application.OpenForms.Item(i)
                ds.dbasql_cmbdbs_changed = True
            ElseIf My.Application.OpenForms.Item(i).Name = "admmon" Then
                am = My.Application.OpenForms.Item(i)
                am.dbs_closed = True
                am.admmon_dbs_changed = True
            End If
        Next i

        ' The name is blanked before removal. The group count below skips databases with an empty
        ' name, so this one is not counted even if it is still listed.
        db.name = ""
        db.basename = ""

        ' After removal, the remaining databases in the same group are counted. For example, with
        ' two open databases in group A, closing one gives a count of 1 and the group stays;
        ' closing the last gives 0 and the group is removed.
        Databases.Remove(db)
        'Check if the database was part of a db_group - if no other open database uses it, remove the group
        Dim num_db_in_group As Short = 0
        For Each dbtmp As AQTDatabase In Databases.Databases
            If Not dbtmp.db_group Is Nothing And dbtmp.name <> "" Then
                If dbtmp.db_group Is db_group Then
                    num_db_in_group = num_db_in_group + 1
                End If
            End If
        Next
        If num_db_in_group = 0 And Not db_group Is Nothing Then
            DB_Groups.Remove(db_group)
        End If
        If db Is Nothing Then
            db_comp = Nothing
        End If

        ' Unloading through the MDI parent is the last step, after every reference to the database
        ' has been cleared.
        dbamdi.do_unload(Me)

    End Sub
    Private Sub menabout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ShowAbout()
    End Sub

    Private Sub menadmin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menadmin.Click
        ' Passing the opposite of the admin toolstrip's current visibility makes the menu item a
        ' toggle.
        show_admin(Not tsadmin.Visible)
    End Sub

    Private Sub menb64_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menb64.Click
        dbabase64.Show()
    End Sub

    Private Sub mencompare_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencompare.Click
        Dim tab_title_comp As String
        Dim ms2, ms3 As String
        Dim dum_str As String
        Try

            ' A table must be selected before a table compare can start.
            If Len(Tname) = 0 Then
                MsgBox("Select a table first")
                Exit Sub
            End If
            ' db_comp keeps the database chosen in the last compare. It falls back to this tab's
            ' db only when no compare database has been set yet.
            If db_comp Is Nothing Then
                db_comp = db
            End If
            ' dbanewtab reads these globals when it opens and reports the choice back through
            ' dbanewtab_tabname, dbanewtab_db and dbanewtab_dbname. The name is cleared first, so
            ' an empty name after the dialog closes means it was cancelled.
            dbanewtab_tabonly = True
            dbanewtab_schemaonly = False
            dbanewtab_comfrom = "C" 'comparing
            dbanewtab.db = db_comp
            dbanewtab.showdblist = True
            dbanewtab.allow_diffdb = True
            dbanewtab.showcopy = False
            dbanewtab.dbg = db_comp.db_group

            tab_title_comp = get_tabname(db_comp, creator, Tname, False, "", False, False, "")
            ' The table list is seeded with the current qualified table name followed by a Chr(1)
            ' separator.
            dbanewtab.set_table_list(tab_title_comp & Chr(1))
            dbanewtab.title = "Select table to compare to " & tab_title_comp
            dbanewtab_type = ""
            dbanewtab_tabname = ""
            dbanewtab.ShowDialog()
            If Len(dbanewtab_tabname) = 0 Then
                Exit Sub
            End If
            db_comp = dbanewtab_db
            ' schema_comp and tabname_comp are passed in to be filled from the chosen qualified
            ' name. They are then used as the second side of the compare.
            split_tabname(db_comp, dbanewtab_tabname, schema_comp, tabname_comp, False, "", "")
            comp = New AQTComp
            comp.mode = 1 'table level compare
            comp.db1 = db
            comp.db2 = db_comp
            comp.schema1 = creator
            comp.schema2 = schema_comp
            comp.tabname1 = Tname
            comp.tabname2 = tabname_comp
            comp.dbname2 = dbanewtab_dbname
            comp.compareby = optcomp_compareby
            comp.xg = Nothing
            ' dbacomp is modal and reads its settings from the comp object built above.
            dbacomp.ShowDialog()
        Catch ex As Exception
            dum_str = "dbatnew > mencompare_Click: "
            ms2 = ex.Message
            ms3 = ""
            err_msg_simple(dum_str, ms2, ms3)
        End Try
    End Sub
    Private Sub mencompoptions_Click()
    End Sub

    Private Sub mencomps_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencomps.Click
        Try
            'Load the dialog box DBANewTab to pick the target database and schema
            If Len(db.dbms_owner) > 0 And Len(creator) = 0 Then
                MsgBox("Select a Schema first")
                Exit Sub
            End If
            ' Unlike the table compare, a schema compare always starts the picker on this tab's
            ' database.
            db_comp = db
            dbanewtab_tabonly = False
            dbanewtab_schemaonly = True
            dbanewtab_comfrom = "C" 'comparing
            dbanewtab_type = ""
            dbanewtab_tabname = ""
            dbanewtab.db = db_comp
            dbanewtab.showdblist = True
            dbanewtab.allow_diffdb = True
            dbanewtab.showcopy = False 'don't give option to copy objects
            dbanewtab.dbg = db_comp.db_group
            dbanewtab.title = "Select Schema for compare"
            dbanewtab.ShowDialog()
            If Len(dbanewtab_tabname) = 0 Then
                Exit Sub
            End If
            db_comp = dbanewtab_db
            ' In schema-only mode the chosen schema comes back in dbanewtab_tabname, and an
            ' optional title comes back in dbanewtab_query.
            schema_comp = dbanewtab_tabname
            title_comp = dbanewtab_query
            Dim rem_tree As Boolean
            complist = New AQTCompList
            complist.db1 = db
            complist.db2 = db_comp
            complist.schema1 = creator
            complist.schema2 = schema_comp
            complist.dbname2 = dbanewtab_dbname
            ' When favorites are displayed and no object tree is set, the group's first tree is
            ' borrowed just to read its title. It is cleared again afterwards, so the favorites
            ' display keeps ObjTree as Nothing.
            If fav_displayed And ObjTree Is Nothing Then
                If db_group.ObjTree.Count > 0 Then
                    ObjTree = db_group.ObjTree.Item(1)
                End If
                rem_tree = True
            End If
            ' Ampersands are removed from the tree title before it is used as the first side's
            ' label.
            complist.query1 = Replace(ObjTree.title, "&", "")
            If rem_tree Then
                ObjTree = Nothing
                rem_tree = False
            End If

            ' With no title returned from the dialog, the second side uses the same label as the
            ' first.
            If title_comp = "" Then
                title_comp = complist.query1
            End If
            complist.query2 = title_comp
            Dim str_filt As String
            str_filt = txtfilter.Text
            ' The filter box's placeholder text counts as no filter.
            If str_filt = "Filter objects" Then
                str_filt = ""
            End If
            complist.filter_Renamed = str_filt
            complist.compcols = False
            complist.compbycol = True
            ' The compare list opens non-modally, unlike the modal table compare dialog.
            dbacomplist.Show()
        Catch ex As Exception
            Dim dum_str As String = "dbatnew > mencomps_Click: "
            Dim ms2 As String = ex.Message
            Dim ms3 As String = ""
            err_msg_simple(dum_str, ms2, ms3)
        End Try
    End Sub
    Private Sub menconfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menconfig.Click
        Try
            'Load the configuration window DBAConfig to setup custom settings.
            dbaconfig.dbgroup = db_group
            dbaconfig.db = db
            dbaconfig.Show()
            dbaconfig.WindowState = FormWindowState.Normal
        Catch ex As Exception
            Dim dum_str As String = "dbatnew > menconfig_Click: "
            Dim ms2 As String = ex.Message
            Dim ms3 As String = ""
            err_msg_simple(dum_str, ms2, ms3)
        End Try
    End Sub
    Private Sub menconfiga_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menconfiga.Click
        Try
            ' The warning names the admin cfg file before it is loaded, and the admin
            ' configuration window opens only after load_admcfg_file has run.
            MsgBox("Warning: do not make any changes to the Administration Configuration unless instructed to by Northgate Software!!!" & vbCrLf & "You should backup the cfg file (" & db.adm_inifile & ") before making any changes to it." & vbCrLf & "Northgate Software accepts no responsibility for any issues that may arise from unauthorised changes to the Administration Configuration.", MsgBoxStyle.Exclamation)
            load_admcfg_file()
            admconfig.db = db
            admconfig.Show()
            admconfig.WindowState = FormWindowState.Normal
        Catch ex As Exception
            Dim dum_str As String = "dbatnew > menconfiga_Click: "
            Dim ms2 As String = ex.Message
            Dim ms3 As String = ""
            err_msg_simple(dum_str, ms2, ms3)
        End Try
    End Sub

    Private Sub menconn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menconn.Click
        Try
            ' Window positions are saved before the busy check, so they are saved even when the
            ' connect is refused.
            save_positions()
            ' While another click is still being handled, the status bar shows a message and no
            ' connect is started.
            If doing_click Then
                ToolStripStatusLabel1.Text = "Note: the system is busy - please wait"
                Exit Sub
            End If
            dbamdi.database_connect(Nothing, False, False)
        Catch ex As Exception
            Dim dum_str As String = "dbatnew > menconn_Click: "
            Dim ms2 As String = ex.Message
            Dim ms3 As String = ""
            err_msg_simple(dum_str, ms2, ms3)
        End Try
    End Sub

    Private Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy.Click
        Dim txt As String
        Try
            ' The copy source is chosen in order: selected text in the filter box when it has
            ' focus, then the "ec" grid if it was clicked and is visible, and otherwise one of the
            ' two data grids.
            If txtfilter_hasfocus Then
                txt = txtfilter.SelectedText
                do_copy(txt, ToolStripStatusLabel1)
            ElseIf gridclicked = "ec" And ec.Visible Then
                ec_copy()
            Else
                CopyCell(gridclicked = "xgtab")
            End If
            Exit Sub
        Catch ex As Exception
            Dim dum_str As String = "dbatnew > mencopy_Click: "
            Dim ms2 As String = ex.Message
            Dim ms3 As String = ""
            err_msg_simple(dum_str, ms2, ms3)
        End Try

    End Sub

    ''' <summary>
    ''' The middle grid (xgtab) or the data grid (xgdata) is copied together with its own selection
    ''' object.
    ''' </summary>
    Private Sub CopyCell(ByVal MiddleGrid As Boolean)
        If MiddleGrid Then
            do_copy_new_xg(xgtab, ToolStripStatusLabel1, dbamdi, False, xgtab_gridsel, False, True, False, False, "", Nothing)
        Else
            do_copy_new_xg(xgdata, ToolStripStatusLabel1, dbamdi, False, xgdata_gridsel, False, True, False, False, "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' This is the same as copying the middle grid, except that creator and db are passed instead
    ''' of an empty string and Nothing.
    ''' </summary>
    Private Sub CopyCellWithSchema()
        do_copy_new_xg(xgtab, ToolStripStatusLabel1, dbamdi, False, xgtab_gridsel, False, True, False, False, creator, db)
    End Sub

    Private Sub mendatacomp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendatacomp.Click
        compare_data(creator, Tname)
    End Sub

    Private Sub compare_data(ByVal c As String, ByVal t As String)
        Dim ms3 As String
        Try
            ' The extended evaluation message is shown when the extended licence is missing and
            ' the message flag is set. The data compare window opens either way.
            If Not IsLicensedExtended() And msgflag(msgflag_types.Extended) Then
                ShowExtendedEvalMsg()
            End If
            dbadatacomp.db1 = db
            ' The first side's table name is built by get_tabname from schema c and table t.
            dbadatacomp.tname1 = get_tabname(db, c, t, True, "", False, False, "")
            dbadatacomp.Show()
            ActivateWindow(dbadatacomp)
        Catch ex As Exception
            ms3 = "dbatnew > compare_data: "
            Dim ms4 As String = ex.Message
            Dim ms5 As String = ""
            err_msg_simple(ms3, ms4, ms5)
        End Try

    End Sub

    Private Sub mendbex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendbex.Click
        Try
            ' Turning the explorer on switches off the favorites, query and object search panes.
            ' The explorer/favorites area and its toolstrip are then rebuilt.
            explorer_displayed = Not explorer_displayed
            If explorer_displayed Then
                fav_displayed = False
                query_displayed = False
                objsearch_displayed = False
            End If
            show_explorer_fav(True)
            build_tsexp()
        Catch ex As Exception
            Dim dum_str As String = "dbatnew > mendbex_Click: "
            Dim ms2 As String = ex.Message
            Dim ms3 As String = ""
            err_msg_simple(dum_str, ms2, ms3)
        End Try
    End Sub

    Private Sub mendbms_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendbms.Click
        dbamdi.show_oracle_dbms(db)
    End Sub

    Private Sub mendbshelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendbshelp.Click
        dbadbs.db = db
        dbadbs.ShowDialog()
    End Sub

    Private Sub menddl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menddl.Click
        Try
            dbaddl.f = Me
            dbaddl.db = db
            dbaddl.dbg = db_group
            ' Favorites mode follows the middle grid's display type. Find mode is on when object
            ' search is shown or the middle grid includes schema names.
            dbaddl.displaying_favorites = middle_grid_display_type = DisplayTypes.List_of_Favorites
            dbaddl.display_find = objsearch_displayed Or middle_grid_has_schema_name
            ' tabtype is set only when an object tree exists; otherwise dbaddl keeps whatever
            ' value it already had.
            If Not (ObjTree Is Nothing) Then
                dbaddl.tabtype = ObjTree.type
            End If
            dbaddl.creator = creator
            dbaddl.creator_id = creator_id
            ' dbaddl is shown with the MDI form as its owner and then activated.
            dbaddl.Show(dbamdi)
            ActivateWindow(dbaddl)
        Catch ex As Exception
            Dim dum_str As String = "dbatnew > menddl_Click: "
            Dim ms2 As String = ex.Message
            Dim ms3 As String = ""
            err_msg_simple(dum_str, ms2, ms3)
        End Try
    End Sub

    Private Sub mendisp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendisp.Click
        Try
            ' Displaying requires a selected table, the same check the table compare uses.
            If Len(Tname) = 0 Then
                MsgBox("Select a table first")
                Exit Sub
            End If
            Dim saveopen As Short = 2
            Dim saveclose As Short = 5
            Dim saveno As Boolean = False
            ' This window's position is saved through window_savepos_simple before the table is
            ' displayed.
            window_savepos_simple(Me, saveopen, saveclose, saveno, 0, 0)
            ' sqlfilter is cleared so the table is displayed without a previous filter.
            sqlfilter = ""
            Dim where_str As String = ""
            ' The object type of the middle grid is passed both as the first argument and as the
            ' last one.
            display_table(xgtab_objtype, "", creator, Tname, creator_id, tname_id, xgtab_objtype)
        Catch ex As Exception
            Dim dum_str As String = "dbatnew > mendisp_Click: "
            Dim ms2 As String = ex.Message
            Dim ms3 As String = ""
            err_msg_simple(dum_str, ms2, ms3)
        End Try
    End Sub
End Class
