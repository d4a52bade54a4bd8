' Holds the button and form-event handlers of the table administration window, which works on the
' shared object description adm and its parameters and related-object grids xglist0 to xglist6.
' Copying from another object, refreshing, previewing and running all pass through
' clear_window_data, populate_window_data, check_data and gen_sql, with adm_sql_entries carrying
' the generated statements from gen_sql to the preview or execution step. The settingup flag is
' raised around each reload, and getting_data blocks copying and closing while data is being
' loaded. The Activated, Load, FormClosing and Resize handlers keep the transaction menu, the
' visible tab pages, the exit prompt and the layout in step with the connection in db.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports Xceed.Utils.Collections

Partial Friend Class admtab
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Database group handed to the object picker in comsel_Click; com_Click uses db.db_group
    ''' instead.
    ''' </summary>
    Dim dbg As AQTDBGroup
    Dim extended_combo_count As Short
    Dim titlepos As Integer
    Dim objtype As String
    Dim comm_col As Short
    Dim null_col As Short
    Dim name_col As Short
    Dim default_col As Short
    Dim ed_selected As Short
    ''' <summary>
    ''' While True, com_Click returns at once and FormClosing cancels the close, so a load in
    ''' progress is not interrupted.
    ''' </summary>
    Dim got_auth_data As Boolean
    Dim getting_data As Boolean
    ''' <summary>
    ''' Schema that com_Click restores in new mode after a copy, taking precedence over any schema
    ''' the user had typed.
    ''' </summary>
    Dim init_schema As String
    Dim loading_cols As Boolean


    ''' <summary>
    ''' Lets the user pick an existing table or view, possibly from another database, and reloads
    ''' the whole window from its definition, then re-applies the schema and name the user had
    ''' entered so the copy is created under the new name.
    ''' </summary>
    Private Sub com_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles com.Click
        'UPGRADE_WARNING: On Error GoTo statement has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        On Error GoTo eventErrorHandler
        Dim answer As String
        Dim tabname As String
        Dim objname As String

        ' Reloading the window while another load is running would mix two data sets, so the click
        ' is ignored.
        If getting_data Then
            Exit Sub
        End If

        tabname = ""
        dbanewtab_tabonly = True
        dbanewtab_schemaonly = False
        dbanewtab_comfrom = "T" 'get table/view object
        dbanewtab.db = db
        dbanewtab.dbg = db.db_group
        dbanewtab.title = "Select object"
        dbanewtab.set_table_list("")
        dbanewtab.showdblist = False
        dbanewtab.allow_diffdb = True
        dbanewtab.showcopy = False

        ' Passes the copy-source type to the picker, which reports back through seltabs,
        ' seltabsnum and dbanewtab_db.
        dbanewtab_type = adm.CopyFrom
        dbanewtab.ShowDialog()

        ' A count of zero means nothing was chosen, and the window is left as it was.
        If seltabsnum = 0 Then
            Exit Sub
        End If

        ' Only the first selected object is used; its schema and name become entries 1 and 2 of
        ' adm before the reload reads them.
        adm(1) = seltabs(1).Schema
        adm(2) = seltabs(1).tabname

        Dim copy_refs As Boolean = True
        'check if we should copy related objects
        If Mode = "new" Then
            ' These values are captured before clear_window_data wipes them, so they can be
            ' written back after populate_window_data fills in the source object's values. Despite
            ' its name, tabname holds the schema here.
            If adm.Schema_Parm IsNot Nothing Then
                tabname = adm.Schema_Parm.Value
            End If
            If adm.Name_Parm IsNot Nothing Then
                objname = adm.Name_Parm.Value
            End If
            ' Answering No makes copy_refs False, which populate_window_data receives so it can
            ' leave out indexes, keys and other related objects.
            If MsgBox("Do you want to copy Indexes, Keys and other related objects?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                copy_refs = False
            End If
        End If

        settingup = True
        clear_window_data()
        copy_from_db = dbanewtab_db
        ' copy_from_diff_entry records whether the source connection belongs to a different
        ' database group than the window's own connection.
        If Equals(db.db_group, copy_from_db.db_group) Then
            copy_from_diff_entry = False
        Else
            copy_from_diff_entry = True
        End If
        populate_window_data(Mode = "new", True, copy_refs)
        settingup = False

        If Mode = "new" Then
            If init_schema <> "" Then
                tabname = init_schema
            Else
                ' Precedence for the schema is init_schema, then the value typed before the copy,
                ' then whatever the copied definition put in the schema parameter.
                If tabname = "" AndAlso adm.ParmOK(adm.Schema_Parmno) Then
                    tabname = CType(adm.Parameters(adm.Schema_Parmno), admparm).Value
                End If
            End If
            If adm.ParmOK(adm.Schema_Parmno) Then
                set_grid_value(adm.Parameters(adm.Schema_Parmno), tabname, modeindex, adm)
                change_value(adm.Schema_Parm, tabname)
            End If
            If adm.ParmOK(adm.Name_Parmno) Then
                ' If the name parameter was absent, objname was never assigned; VB compares that
                ' unset string as equal to "", so the copied name is kept in that case.
                If objname = "" Then
                    objname = CType(adm.Parameters(adm.Name_Parmno), admparm).Value
                End If
                set_grid_value(adm.Parameters(adm.Name_Parmno), objname, modeindex, adm)
                change_value(adm.Name_Parm, objname)
            End If
        End If
        do_resize()

        'IDR1890 warn user that indexes, keys and other related objects have been copied across for new tables
        If db.aqt_type <> "A" And db.aqt_type <> "S" And db.aqt_type <> "Y" And db.aqt_type <> "SL" Then  'all except iSeries, SYSIBM, Deadlock databases
            answer = ""
            ' Builds a list like "Index, Trigger, " from the related-object grids that received
            ' rows; Strings.Left then drops the last two characters, so the message reads "Index,
            ' Trigger".
            If xglist0.DataRows.Count > 0 Then answer = "Primary Key, "
            If xglist1.DataRows.Count > 0 Then answer = answer & "Index, "
            If xglist2.DataRows.Count > 0 Then answer = answer & "Foreign Key, "
            If xglist3.DataRows.Count > 0 Then answer = answer & "Check Constraint, "
            If xglist4.DataRows.Count > 0 Then answer = answer & "View, "
            If xglist5.DataRows.Count > 0 Then answer = answer & "Alias, "
            If xglist6.DataRows.Count > 0 Then answer = answer & "Trigger, "
            ' The warning is shown only for a new object copied from the same connection, where
            ' creating the copied related objects would clash with those already there.
            If answer <> "" And Mode = "new" And Equals(db, copy_from_db) Then
                MsgBox("Warning: AQT has copied a number of " & Strings.Left(answer, Len(answer) - 2) & " definitions" & vbNewLine & "You should review/amend these to prevent AQT trying to create duplicate objects")
            End If
        End If

        Exit Sub

eventErrorHandler:
        err_msg_simple("admtab_com_click", Err.Description)
    End Sub

    ''' <summary>
    ''' Deletes the current row of the column grid through delete_col, refusing when no row is
    ''' current or when the current row is the grid's insertion row, which is not a data row.
    ''' </summary>
    Private Sub comdelcol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdelcol.Click
        Try

            If xgcol_0.CurrentRow Is Nothing Then
                Exit Sub
            End If
            If TypeOf xgcol_0.CurrentRow Is InsertionRow Then
                MsgBox("Cannot delete the Insertion Row")
                Exit Sub
            End If

            delete_col(xgcol_0, 0)

            'Turn off/on the 'Delete column' button
            If xgcol_0.DataRows.Count > 0 Then
                comdelcol.Visible = True
            Else
                comdelcol.Visible = False
            End If

        Catch ex As Exception
            err_msg_simple("admtab > comdelcol_Click: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the current row of the related-object grid chosen by index, handing the grid, row,
    ''' matching delete button and index to the longer delete_relobj overload.
    ''' </summary>
    Private Sub delete_relobj(ByVal index As Integer)
        Try

            Dim xg As GridControl = get_xglist(index)

            ' get_xglist can return Nothing for an index with no grid, and then there is nothing
            ' to delete.
            If xg Is Nothing Then
                Exit Sub
            End If

            Dim indrow As Xceed.Grid.DataRow = xg.CurrentRow
            delete_relobj(xg, indrow, True, get_comdel(index), index)  'move to via generic routine

        Catch ex As Exception
            err_msg_simple("admtab > comdelind_Click: ", ex.Message)
        End Try
    End Sub

    Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
        Close()
    End Sub

    ''' <summary>
    ''' Opens the editor for the selected related object in "redef" mode, but only when
    ''' check_has_tabname confirms that the table has a name.
    ''' </summary>
    Private Sub modify_related_object(ByVal xg As GridControl)
        Try

            Dim action As String

            If check_has_tabname() = False Then Exit Sub
            action = "redef"
            show_relobject(xg, action)

        Catch ex As Exception
            err_msg_simple("admtab > modrelobj: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the editor in "new" mode for the grid chosen by index. The check_has_tabname test
    ''' comes first, so a related object is not started for an unnamed table.
    ''' </summary>
    Private Sub new_relobj(ByVal index As Integer)
        Try

            Dim xg As GridControl
            Dim action As String

            If check_has_tabname() = False Then Exit Sub
            xg = get_xglist(index)
            action = "new"
            show_relobject(xg, action)

        Catch ex As Exception
            err_msg_simple("admtab > comnewind_Click: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Generates the SQL with gen_sql(True) and shows it in a message window without executing it;
    ''' the options argument depends on IsLicensedExtended.
    ''' </summary>
    Private Sub comprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comprev.Click
        Try

            Dim stemp As String

            'Validate data and 'end' edit cell
            grid_end_edit(xgcol_0)
            If check_data() = False Then
                Exit Sub
            End If
            gen_sql(True)
            ' An empty adm_sql_entries means no statements were generated, and nothing is shown.
            If adm_sql_entries.Count = 0 Then
                Exit Sub
            End If
            stemp = adm_sql_from_array(db, False)
            msg_box(stemp, Me, "Generated SQL", False, True, False, False, Nothing, True, db, True, 0, Not IsLicensedExtended(), False, "", False, False, Nothing)

        Catch ex As Exception
            err_msg_simple("admtab > comprev_Click: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Discards the window contents and reloads them from the current object, with copy_refs True,
    ''' using the same settingup bracket as com_Click.
    ''' </summary>
    Private Sub comref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comref.Click
        Try

            settingup = True
            clear_window_data()
            populate_window_data(False, False, True)
            settingup = False

        Catch ex As Exception
            err_msg_simple("admtab > comref_Click: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Generates the SQL with gen_sql(False) and runs it. A single statement is executed directly
    ''' and its outcome is stored in its entry; several statements are handed to a dbalog window,
    ''' which lists them.
    ''' </summary>
    Private Sub comrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrun.Click
        'comrun_click
        'calls the sql to create the table

        Try

            Dim errorstring As String
            Dim errortype As Integer
            Dim submitted As Boolean

            submitted = False
            errorstring = ""

            ' In property mode nothing is generated, and the button only closes the window.
            If Mode = "prop" Then
                Me.Close()
                Exit Sub
            End If

            'Validate data and 'end' edit cell
            grid_end_edit(xgcol_0)
            If check_data() = False Then
                Exit Sub
            End If

            gen_sql(False)
            If adm_sql_entries.Count = 0 Then
                Exit Sub
            End If

            ' For one statement, do_sql_new sets submitted and errorstring. The entry's result
            ' becomes "OK" or the error text, and process_results is called afterwards in either
            ' case.
            If adm_sql_entries.Count = 1 Then
                do_sql_new(db, adm_sql_entries(1).sql, "admtab>comrun", opt.maxrows(db), opt.maxcol(db), Nothing, "N", submitted, errorstring,
                           errortype, False, tsstatmsg, comabort, Nothing, False, False, True, False, False, Nothing, Nothing, False, False,
                           1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing,
                           Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
                If submitted Then
                    tsstatmsg.Text = errorstring
                    adm_sql_entries(1).result = "OK"
                Else
                    tsstatmsg.Text = errorstring
                    adm_sql_entries(1).result = errorstring
                    MsgBox(errorstring)
                End If
                process_results()
            Else
                ' The dbalog window receives the whole adm_sql_entries collection with ";" as its
                ' separator.
                Dim dbl As New dbalog
                dbl.setvars(db, "S", Nothing, "", "", "", False, Nothing, Me, Nothing, Nothing, Nothing)
                'display the results
                dbl.loadgrid_xg(";", False, False, "", 1, adm_sql_entries, True)
                dbl.Show()
            End If

        Catch ex As Exception
            err_msg_simple("admtab > comrun_Click: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick an object for a parameter whose control has a browse button, then writes
    ''' the quoted name into that control.
    ''' </summary>
    Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comsel_0.Click
        Try

            'Call the tab/proc/synonym screen and set comtext to the value selected
            Dim objtype As String
            ' Each browse button carries its admparm in Tag. A button without one is ignored.
            Dim parm As admparm = eventSender.Tag
            If parm Is Nothing Then Exit Sub
            ' The object type passed to the picker is ParmType from its fourth character onward; a
            ' ParmType shorter than four characters gives an empty type.
            objtype = Mid(parm.ParmType, 4)
            dbanewtab_tabonly = True
            dbanewtab_schemaonly = False
            dbanewtab_comfrom = "S" 'select the specific table
            dbanewtab.db = db
            dbanewtab.dbg = dbg
            dbanewtab.title = "Select object"
            dbanewtab.set_table_list("")
            dbanewtab.showdblist = False
            ' Unlike com_Click, the user here may not switch to another database.
            dbanewtab.allow_diffdb = False
            dbanewtab.showcopy = False
            dbanewtab_type = objtype
            dbanewtab.ShowDialog()
            ' An empty dbanewtab_tabname means the picker was cancelled, and the control keeps its
            ' text.
            If Len(dbanewtab_tabname) = 0 Then Exit Sub
            parm.control.Text = dbanewtab_tabname_quoted

        Catch ex As Exception
            err_msg_simple("admtab > comsel_Click: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs setmode each time the window is activated, so the transaction menu reflects commits or
    ''' rollbacks made in other windows; errors are ignored.
    ''' </summary>
    Private Sub admtab_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        'UPGRADE_WARNING: On Error GoTo statement has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        On Error Resume Next
        setmode()
    End Sub

    ''' <summary>
    ''' Enables _mentrans_0 only outside a transaction, and _mentrans_1 and _mentrans_2 only inside
    ''' one, based on db.dbobj.InTransaction.
    ''' </summary>
    Private Sub setmode()
        Try
            If db Is Nothing Then Exit Sub
            If db.dbobj Is Nothing Then Exit Sub

            If db.dbobj.InTransaction() Then
                _mentrans_0.Enabled = False
                _mentrans_1.Enabled = True
                _mentrans_2.Enabled = True
            Else
                _mentrans_0.Enabled = True
                _mentrans_1.Enabled = False
                _mentrans_2.Enabled = False
            End If

        Catch ex As Exception
            err_msg_simple("admtab > setmode: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Evaluates each parameter's Enabled expression, and in alter mode its Alt_Enabled expression,
    ''' turning them into SQL text with adm_gen_sql_obj and into a Boolean with adm_check_condition.
    ''' The result then enables or disables the matching controls and sub-object grid columns.
    ''' </summary>
    Private Sub set_items_enabled()
        'UPGRADE_WARNING: On Error GoTo statement has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        On Error GoTo eventErrorHandler
        Dim stemp As String
        Dim parm As admparm
        Dim need_tab_name As Boolean
        Dim need_schema As Boolean
        Dim column_num As Short
        Dim condition_result As Boolean
        Dim got_condition As Boolean

        need_tab_name = False
        need_schema = False
        column_num = 0
        got_condition = False
        condition_result = False
        For Each parm In adm.Parameters
            ' Parameters without any condition keep their current enabled state, because
            ' got_condition stays False for them.
            got_condition = False
            If parm.Enabled <> "" Then
                stemp = adm_gen_sql_obj(db, parm.Enabled, adm, need_tab_name, need_schema)
                condition_result = adm_check_condition(stemp, True)
                got_condition = True
            End If
            ' Alt_Enabled is evaluated after Enabled, so in alter mode its result overrides the
            ' general one.
            If Mode = "alt" Then
                If parm.Alt_Enabled <> "" Then
                    stemp = adm_gen_sql_obj(db, parm.Alt_Enabled, adm, need_tab_name, need_schema, 0)
                    condition_result = adm_check_condition(stemp, 1)
                    got_condition = True
                End If
            End If
            With parm
                If got_condition Then
                    Dim cc As System.Windows.Forms.Control 'UPGRADE_WARNING: Couldn't resolve default property of object cc. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object cc. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    cc = .control
                    If column_num >= 0 Then
                        Select Case .ParmType
                            ' Controls of type "c" are only enabled or disabled. The "l" and "lx"
                            ' types and all other types also get the colour from
                            ' adm_control_colour, and other types switch their browse button as
                            ' well.
                            Case "c"
                                cc.Enabled = condition_result
                            Case "l", "lx"
                                cc.Enabled = condition_result
                                cc.BackColor = adm_control_colour(condition_result)
                            Case Else
                                cc.Enabled = condition_result
                                If Not .combutton Is Nothing Then
                                    .combutton.Enabled = condition_result
                                End If
                                cc.BackColor = adm_control_colour(condition_result)
                        End Select
                    End If
                    ' Is_Enabled keeps the evaluated state on the parameter itself, separate from
                    ' the control.
                    .Is_Enabled = condition_result
                End If
            End With
        Next

        Dim objsub As admsubobj
        Dim objsubobj As admobj
        Dim parno As Short
        ' For a sub-object shown in a grid, parameter n drives grid column n-1, so the order of
        ' the parameters must match the order of the columns.
        For Each objsub In adm.SubObjects
            objsubobj = objsub.subobj
            If Not objsub.xg Is Nothing And Not objsubobj Is Nothing Then
                parno = 0
                For Each parm In objsubobj.Parameters
                    parno = parno + 1
                    ' Here the default is True, so a sub-object parameter without a condition
                    ' makes its column visible.
                    condition_result = True
                    If parm.Enabled <> "" Then
                        stemp = adm_gen_sql_obj(db, parm.Enabled, objsubobj, need_tab_name, need_schema)
                        condition_result = adm_check_condition(stemp, True)
                    End If
                    If Mode = "alt" Then
                        If parm.Alt_Enabled <> "" Then
                            stemp = adm_gen_sql_obj(db, parm.Alt_Enabled, objsubobj, need_tab_name, need_schema, 0)
                            condition_result = adm_check_condition(stemp, 1)
                        End If
                    End If
                    'UPGRADE_WARNING: Couldn't resolve default property of object objsub.xg.Columns(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    objsub.xg.Columns(parno - 1).Visible = condition_result
                Next
            End If
        Next
        Exit Sub
eventErrorHandler:
        err_msg_simple(ADM_TAB & "set_enabled", Err.Description)
    End Sub

    ''' <summary>
    ''' Resets the window's state fields to their starting values before the form is used.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()
        Try

            Mode = ""
            extended_combo_count = 0
            titlepos = 0
            maxtxtwidth = 0
            objtype = ""
            type_col = 0
            len_col = 0
            scale_col = 0
            null_col = 0
            name_col = 0
            comm_col = 0
            default_col = 0
            ed_selected = 0
            modeindex = 0
            name_textbox = Nothing
            somethingchanged = False
            got_auth_data = False
            ADM_TAB = ""
            getting_data = False
            copy_from_db = Nothing
            copy_from_diff_entry = False
            init_schema = ""
            loading_cols = False
            ' Sizes tabvisible to ss.TabCount+1 Boolean entries, all False, with indices 0 to
            ' TabCount. Entries not set to True later cause those tab pages to be removed in
            ' admtab_Load.
            ReDim tabvisible(ss.TabCount)

        Catch ex As Exception
            err_msg_simple("admtab > Form_Initialize_Renamed: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Positions and colours the window, enables running only when IsLicensedExtended is True, sets
    ''' the menu images, and removes the tab pages not marked visible.
    ''' </summary>
    Private Sub admtab_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

            window_setpos_simple(Me, 3, 17, "AdministerTable")
            initialise_form(Me)

            Dim col As System.Drawing.Color = get_background_color(db)
            Me.BackColor = col
            frame1.BackColor = col
            txtdesc.BackColor = col
            ss.BackColor = col


            comrun.Enabled = IsLicensedExtended()
            menrun.Enabled = IsLicensedExtended()

            init_menubar(Me.MainMenu1)
            set_menu_image(Me.menh, "help")
            set_menu_image(Me.mencopy, "copy")
            set_menu_image(Me.menrun, "run")

            set_menu_image(Me._mencase_0, "lcase")
            set_menu_image(Me._mencase_1, "ucase")

            Dim x As Short
            'To avoid needing to a lot code to hide tabs (that were showing in V10)
            'We will show all tabs and then remove the unwanted ones
            'Store the tab index in the pagenumber item
            For x = 0 To ss.TabPages.Count - 1
                ' The Tag keeps each page's original index, so a page can still be identified
                ' after earlier pages have been removed.
                ss.TabPages.Item(x).Tag = x.ToString
            Next

            'Now, Remove the non-visible tab pages ,starting from the end (We are removing them from the collection)
            For x = ss.TabPages.Count - 1 To 1 Step -1
                If tabvisible(x) = False Then
                    ss.TabPages.RemoveAt(x)
                End If
            Next
            ss.SelectedIndex = 0


        Catch ex As Exception
            err_msg_simple("admtab > admtab_Load: ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Blocks closing while data is loading, and asks before closing when the connection has an
    ''' open transaction with updated rows.
    ''' </summary>
    Private Sub admtab_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel is worked on as a local copy and written back at the end; the early exits for a
        ' missing connection leave eventArgs unchanged, so the close goes ahead.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Try

            Dim prompt As String
            If getting_data Then
                Cancel = True
                MsgBox("Cannot close window while data is being loaded")
            Else
                If db Is Nothing Then Exit Sub
                If db.dbobj Is Nothing Then Exit Sub
                ' Both conditions are required: an open transaction with no updated rows closes
                ' without asking.
                If db.dbobj.InTransaction() And db.dbobj.NumRowsUpdated > 0 Then
                    prompt = do_msg(4, db)
                    If (MsgBox(prompt & vbNewLine & "Do you still want to exit?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) = MsgBoxResult.No) Then
                        Cancel = True
                        ' If the user answers No, the close is cancelled and the window is shown
                        ' again.
                        Me.Show()
                    End If
                End If
            End If
            eventArgs.Cancel = Cancel

        Catch ex As Exception
            err_msg_simple("admtab > admtab_FormClosing: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-lays out the controls on every size change through do_resize; errors during the layout
    ''' are ignored.
    ''' </summary>
    Private Sub admtab_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        'UPGRADE_WARNING: On Error GoTo statement has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        On Error Resume Next
        do_resize()
    End Sub
End Class
