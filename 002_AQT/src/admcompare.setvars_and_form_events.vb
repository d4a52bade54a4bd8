' Lets the user pick two database objects, or two schemas, and prepares a comparison between them.
' setvars is the entry point: it loads the admin definition for the left-hand side, fills the
' left-side fields, restores saved compare options and sets the mode labels. comsel_Click fills
' either side from the dbanewtab picker. State is shared through form-level arrays indexed by side
' (db, adm, creator, Tname, txtschema, txtobj), the schemamode flag and the setting_up flag. The
' grids' Enter events record the focused grid in selected_grid, which the copy, print and
' select-all menu actions work on. Closing is refused while doing_compare is set.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Partial Friend Class admcompare
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared handler for both selector buttons; the button's Tag ("0" or "1") gives Index, the
    ''' side being filled. The picker is configured through its fields and module-level dbanewtab_*
    ''' variables, and its choice is read back from those variables after ShowDialog returns.
    ''' </summary>
    Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comsel_1.Click, _comsel_0.Click
        Dim Index As Short = CShort(Val(eventSender.tag))
        Dim objname2, objname1, CopyFrom, msg As String
        Dim Schema1 As String = ""
        Dim Schema2 As String = ""
        Dim Tname1 As String = ""
        Dim Tname2 As String = ""
        Try
            ' Clicks raised while setvars is still initialising the form are ignored.
            If setting_up Then Exit Sub
            CopyFrom = adm(0).CopyFrom
            If CopyFrom = "" Then
                MsgBox("Error in system configuration: CopyFrom not set")
                Exit Sub
            End If
            ' A trailing "*" or "@" on the configured CopyFrom is removed before it becomes the
            ' picker type, e.g. "abc*" becomes "abc".
            If CopyFrom.EndsWith("*") Or CopyFrom.EndsWith("@") Then CopyFrom = Microsoft.VisualBasic.Left(CopyFrom, Len(CopyFrom) - 1)
            ' In schema mode the picker offers schemas only; otherwise it offers objects only.
            dbanewtab_tabonly = Not schemamode
            dbanewtab_schemaonly = schemamode
            dbanewtab_comfrom = "S"
            dbanewtab.db = db(Index)
            dbanewtab.dbg = db(Index).db_group
            dbanewtab.title = "Select " + disp_objname
            dbanewtab.objname = objname
            If txtobj(0).Text <> "" Then dbanewtab.title = dbanewtab.title + " to compare to " + txtobj(0).Text + " in " + txtdbs0.Text
            dbanewtab.set_table_list(txtobj(0).Text)
            ' Only the right-hand side (Index 1) may pick from a different database.
            If Index = 0 Then dbanewtab.allow_diffdb = False Else dbanewtab.allow_diffdb = True
            dbanewtab.showdblist = False
            dbanewtab.showcopy = False
            dbanewtab_type = CopyFrom
            dbanewtab.ShowDialog()
            ' The picker leaves dbanewtab_tabname empty when cancelled, so nothing on the form
            ' changes in that case.
            If Len(dbanewtab_tabname) = 0 Then Exit Sub 'user cancelled the select
            If schemamode Then
                ' In schema mode the picked name is the schema itself and is stored as the creator
                ' for that side; the text box ends up showing what get_schemaname returns.
                txtschema(Index).Text = dbanewtab_tabname
                dbname = dbanewtab_dbname
                txtschema(Index).Text = get_schemaname(dbanewtab_db, dbanewtab_tabname, dbanewtab_dbname)
                creator(Index) = dbanewtab_tabname
            Else
                ' In object mode the picked schema, name and their ids are stored per side, and
                ' the schema box is filled from the parts split_tabname takes out of the full
                ' name.
                creator(Index) = dbanewtab_schema
                Tname(Index) = dbanewtab_tname
                creator_id(Index) = dbanewtab_schema_id
                tname_id(Index) = dbanewtab_tabname_id
                txtobj(Index).Text = dbanewtab_tabname_quoted
                split_tabname(dbanewtab_db, dbanewtab_tabname, Schema1, Tname1, True, Schema2, Tname2)
                txtschema(Index).Text = get_schemaname(dbanewtab_db, Schema1, Schema2)
                dbname = dbanewtab_dbname
            End If
            ' A new right-hand choice may be in another database, so the database combo is updated
            ' and the compare options are reloaded for it.
            If Index = 1 Then
                cmbdbs.Text = dbanewtab_db.name
                load_compare_options()
            End If
            SetResyncDesc()
        Catch excep As Exception
            msg = "admcompare > comsel_Click: "
            err_msg_simple(msg, excep.Message, "")
        End Try
    End Sub
	''' <summary>
	''' Prepares the form for the object given by indb and actno. The result is True only when setup
	''' reaches its end; it stays False when the definition cannot be found, when adm(0) or adm(1)
	''' is missing after load_compare_options (the form is then closed), or when an exception is
	''' caught.
	''' </summary>
	Public Function setvars(ByRef indb As AQTDatabase, ByRef actno As Short, ByRef pass_parms() As String, ByRef filter_Renamed As String, ByVal right_grid As String) As Boolean
        Dim msg As String
        setvars = False
        Try
            ' setting_up stays True through the setup below, so handlers it triggers, such as
            ' comsel_Click, return early.
            setting_up = True
            setup_grid()
            old_dbg = Nothing
            db(0) = indb
            dbg(0) = db(0).db_group
            adm(0) = New admobj
            If Not adm(0).get_parms(indb.db_group, indb, actno, True, False, True, True, 0, True, "") Then
                MsgBox("AQT admin component cannot find the definition of object ",, )
                GoTo setvars_err
            End If
            adm_get_passparms(adm(0), pass_parms, right_grid)
            objname = LCase(adm(0).objname)
            disp_objname = LCase(adm(0).title)
            ' After LCase the title's "sql" is restored to capitals; the Text compare method
            ' matches any case, e.g. "sql function" becomes "SQL function".
            disp_objname = Replace(disp_objname, "sql", "SQL", , , CompareMethod.Text)
            If objname = "" Then
                objname = LCase(adm(0).objname)
            End If
            ' Falls back to the word "object" when the definition gives no object name.
            If objname = "" Then
                objname = "object"
            End If
            objname_plural = adm_get_object_title_plural(disp_objname)
            objname_plural = Replace(objname_plural, "sql", "SQL", , , CompareMethod.Text)
            Me.Text = "Compare " & docase(objname_plural, 3, False)
            load_cmbdbs(cmbdbs, indb)
            action_number(0) = actno
            If indb IsNot Nothing Then
                txtdbs0.Text = indb.name
            End If
            load_compare_options()
            ' adm(1) is expected to be filled by load_compare_options; without both definitions no
            ' comparison can be set up.
            If adm(0) Is Nothing Or adm(1) Is Nothing Then
                Me.Close()
                GoTo setvars_err
            End If
            ' Parameters 1, 2 and 3 of the definition, read through its default indexer, supply
            ' the schema, name and full name of the left-hand object.
            adm(0).Schema = adm(0)(1)
            adm(0).Tname = adm(0)(2)
            adm(0).fullname = adm(0)(3)
            txtobj(0).Text = adm(0).fullname
            creator(0) = adm(0).Schema
            Tname(0) = adm(0).Tname
            txtschema(0).Text = adm(0).Schema
            Dim filter As String = filter_Renamed
            ' The placeholder text "Filter objects" is treated as no filter.
            If filter = "Filter objects" Then filter = ""
            txtfilter.Text = filter
            schemamode = False
            objcomp = New aqtobjcomp
            ' Options saved under Options/Objcomp are loaded into objcomp before load_options
            ' shows them; when autosave is on, options in the default file are then opened on top
            ' of them.
            Dim s As String = Get_Setting("Options", "Objcomp", "", False, False)
            If s <> "" Then objcomp.LoadOptions(s)
            load_options(objcomp)
            DefaultFilename = GetDefaultFilename()
            objcomp_filename = DefaultFilename
            chkauto.Checked = is_yes(Get_Setting("Settings", COMPAUTOSAVE, "N", False, False))
            If chkauto.Checked Then
                If fileexists(DefaultFilename, True) Then OpenOptions(DefaultFilename, False)
            End If
            ' The right-hand side starts empty.
            creator(1) = ""
            Tname(1) = ""
            ' Called directly to apply the visibility rules for the current mode; it acts only if
            ' optcomp(0) is checked.
            optcomp_CheckedChanged(optcomp(0), New System.EventArgs())
            comsel_Click(_comsel_1, New System.EventArgs())
            ' has_schema is True when the database has a non-empty dbms_owner; it drives the "in
            ' schema" wording and, in schema mode, whether the schema boxes and selectors are
            ' shown.
            has_schema = CBool(db(0).dbms_owner <> "")
            ' For example, with objname_plural "views" and a schema, label becomes " views in
            ' schema" and optcomp(1) reads "All views in schema".
            Dim label As String = " " & objname_plural
            If has_schema Then label = label & " in schema"
            Label5.Text = "Compare all " + label
            Label6.Text = "to all" + label
            optcomp(1).Text = "All" + label
            optcomp(0).Text = "Single " + disp_objname
            setting_up = False
            setvars = True
        Catch excep As Exception
            msg = "admcompare > setvars: "
            err_msg_simple(msg, excep.Message, "")
        End Try

        ' Also reached after a caught exception, so the flag is cleared even when setup stopped
        ' partway.
        setting_up = False
setvars_err:
	End Function
	Private Sub comview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comview.Click
		' The parentheses pass a copy of the text, so edit_file cannot change the text box through
		' a ByRef parameter.
		Call edit_file((txtfname.Text), Nothing)
	End Sub

    Private Sub admcompare_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim msg As String
        Try
            window_setpos_simple(Me, 3, 24, "CompareObjects", False, False, 0, 0, 0, 0, False, False)
            initialise_form(Me, False)
            set_backcolor(Me, db(0))
            ss.BackColor = Me.BackColor
            ' The all-objects option is enabled only when IsLicensedExtended returns True.
            optcomp(1).Enabled = IsLicensedExtended()
            grid_setup_xg(xglegend, True, True, "simple")
            grid_setcols_xg(xglegend, "Parameter,Value1", "100,100", False, "", "", "", True, "", False, "")
            xglegend.Columns(0).Width = 80
            xglegend.Width = 200
            ' The legend grid ends 200 wide, with column 0 at 40 and column 1 taking the remaining
            ' 160.
            xglegend.Columns(0).Width = 40
            xglegend.Columns(1).Width = xglegend.Width - xglegend.Columns(0).Width
            gridselResults = New GridSelection(False)
            gridselResults.SetGrid(xgresults)
            gridselDetail = New GridSelection(False)
            gridselDetail.SetGrid(xgdetail)
            gridselSub = New GridSelection(False)
            gridselSub.SetGrid(xgsub)
            ' One context menu built from mened is shared by all three grids; its actions work on
            ' whichever grid last had focus.
            FillContextMenuFromMenu(ContextMenuStrip1, mened, False)
            xgresults.ContextMenuStrip = ContextMenuStrip1
            xgdetail.ContextMenuStrip = ContextMenuStrip1
            xgsub.ContextMenuStrip = ContextMenuStrip1
        Catch excep As Exception
            msg = "admcompare > admcompare_Load: "
            err_msg_simple(msg, excep.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Closing is cancelled while a comparison is running; otherwise options are auto-saved before
    ''' the form closes.
    ''' </summary>
    Private Sub admcompare_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim Cancel As Boolean = eventArgs.Cancel
            Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
            If doing_compare Then
                Cancel = True
                eventArgs.Cancel = Cancel
                Exit Sub
            End If
            DoAutoSave()
            eventArgs.Cancel = Cancel
        Catch

        End Try
    End Sub
    Private Sub admcompare_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

    End Sub

    Private Sub admcompare_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Any error while closing is swallowed, so the form still closes.
            Dim s As New aqtobjcomp
            set_options(s)
            window_savepos_simple(Me, 3, 24, False, 0, 0)
            adm(0) = Nothing
            adm(1) = Nothing
            dbamdi.Activate()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The list box is 0-based and compare_objects_list is 1-based; no selection gives
    ''' SelectedIndex -1, so ind is 0 and the handler exits.
    ''' </summary>
    Private Sub lstcomp_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstcomp.SelectedIndexChanged
        Dim ind As Integer = lstcomp.SelectedIndex + 1
        Dim parmct As Short
        Dim s As String
        Try
            If ind < 1 Then Exit Sub
            Dim adm1 As admobj
            Dim item As admparm
            Dim item_str As String
            lstobjparm.Items.Clear()
            Dim obj As compare_obj_type = compare_objects_list.Item(ind)
            adm1 = obj.obj
            item_str = obj.title
            lblparm.Text = "Parameters for " & item_str
            If Not adm1 Is Nothing Then
                parmct = 0
                ' Shows only parameters that take part in comparison: those not marked "h" and
                ' with a compare_to_parmno above 0. Each item keeps its 1-based position parmct so
                ' lstobjparm_SelectedIndexChanged can find the parameter again. A parameter marked
                ' "c" is listed with "*" and unchecked, since only "y" is checked, e.g. "owner"
                ' shows as "owner*".
                For Each item In adm1.Parameters
                    parmct = parmct + 1
                    If item.Do_Compare <> "h" And item.compare_to_parmno > 0 Then
                        s = item.parmname
                        If item.Do_Compare = "c" Then
                            s = s + "*"
                        End If
                        Dim obj1 As New ListItemObj(s, parmct)
                        lstobjparm.Items.Add(obj1)
                        lstobjparm.SetItemChecked(lstobjparm.Items.Count - 1, (item.Do_Compare = "y"))
                    End If
                Next item
            End If
            ' Every selection change also copies each lstcomp checkbox back to its
            ' compare_objects_list entry and to that definition's compare_this flag.
            For parmct = 1 To lstcomp.Items.Count
                obj = compare_objects_list.Item(parmct)
                obj.Do_Compare = lstcomp.GetItemChecked(parmct - 1)
                adm1 = obj.obj
                If adm1 IsNot Nothing Then
                    adm1.compare_this = lstcomp.GetItemChecked(parmct - 1)
                End If
            Next
        Catch excep As Exception
            s = "admcompare > lstcomp_SelectedIndexChanged: "
            err_msg_simple(s, excep.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the selected parameter's checkbox state back to its Do_Compare as "y" or "n".
    ''' Parameters marked "c" keep that mark, so toggling them in the list has no effect on the
    ''' definition.
    ''' </summary>
    Private Sub lstobjparm_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstobjparm.SelectedIndexChanged
        Dim parmno As Short
        Dim s As String
        Try
            If lstcomp.SelectedIndex < 0 Then Exit Sub
            If lstobjparm.SelectedIndex < 0 Then Exit Sub
            If lstcomp.SelectedIndex < 0 Or lstcomp.SelectedIndex >= compare_objects_list.Count Then Exit Sub
            Dim obj As compare_obj_type = compare_objects_list.Item(lstcomp.SelectedIndex + 1)
            Dim o As admobj = obj.obj
            Dim item As ListItemObj = lstobjparm.SelectedItem
            parmno = item.Data
            If o Is Nothing Then Exit Sub
            If o.ParmOK(parmno) Then
                If o.Parameters(parmno).Do_Compare <> "c" Then
                    o.Parameters(parmno).Do_Compare = IIf(lstobjparm.GetItemChecked(lstobjparm.SelectedIndex), "y", "n")
                End If
            End If
        Catch excep As Exception
            s = "admcompare > lstobjparm_SelectedIndexChanged: "
            err_msg_simple(s, excep.Message, "")
        End Try
    End Sub

    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub

    Private Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy.Click
        DoCopy()
    End Sub
    Private Sub DoCopy()
        ' Nothing is copied until one of the grids has been entered.
        If selected_grid Is Nothing Then
            Exit Sub
        End If
        do_copy_new_xg(selected_grid, ToolStripStatusLabel1, Me, True, selected_gridsel, False, False, True, False, "", Nothing)
    End Sub
    Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
        show_help(57, Me)
    End Sub
    Private Sub menprint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprint.Click
        Grid_Print(selected_grid)
    End Sub
    Private Sub menselall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menselall.Click
        SelectAll()
    End Sub
    ''' <summary>
    ''' The focused grid's name picks the matching GridSelection helper; any other name does
    ''' nothing.
    ''' </summary>
    Private Sub SelectAll()
        If selected_grid Is Nothing Then Exit Sub
        Dim s As String = selected_grid.Name
        Select Case s
            Case "xgresults"
                gridselResults.SelectAll()
            Case "xgdetail"
                gridselDetail.SelectAll()
            Case "xgsub"
                gridselSub.SelectAll()
        End Select
    End Sub
    ''' <summary>
    ''' Tag 0 selects single-object mode (frmtab) and Tag 1 schema mode (frmschema). CheckedChanged
    ''' fires for both buttons, so only the newly checked one changes the mode, while SetResyncDesc
    ''' runs on both firings. In schema mode the schema boxes and selectors show only when
    ''' has_schema is set; in single-object mode both selectors are always shown.
    ''' </summary>
    Private Sub optcomp_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optcomp_0.CheckedChanged, _optcomp_1.CheckedChanged
        Dim i As Short
        Dim Index As Short
        Dim msg As String
        Try
            If eventSender.Checked Then
                Index = CShort(Val(eventSender.tag))
                frmtab.Visible = (Index = 0)
                frmschema.Visible = (Index = 1)
                schemamode = (Index = 1)
                If schemamode = True Then
                    For i = 0 To 1
                        txtschema(i).Visible = has_schema
                        comsel(i).Visible = has_schema
                    Next
                Else
                    comsel(0).Visible = True
                    comsel(1).Visible = True
                End If
            End If
            SetResyncDesc()
        Catch excep As Exception
            msg = "admcompare > optcomp_CheckedChanged: "
            err_msg_simple(msg, excep.Message, "")
        End Try
    End Sub

    Private Sub sgdetail_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    Private Sub xgdetail_CurrentCellChanged(sender As Object, e As EventArgs) Handles xgdetail.CurrentCellChanged
        ' Holding Shift while the current cell moves extends the selection; otherwise a new
        ' selection starts at the current cell.
        If My.Computer.Keyboard.ShiftKeyDown Then
            gridselDetail.EndSelection()
        Else
            gridselDetail.StartSel()
        End If
    End Sub
    ''' <summary>
    ''' Opens dbadatacompval with the row's cells 1 and 2 as the two values, matching case according
    ''' to datacomp_options.matchcase.
    ''' </summary>
    Private Sub xgdetail_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles xgdetail.MouseDoubleClick
        Dim dr As Xceed.Grid.DataRow
        Try
            If xgdetail.CurrentRow Is Nothing Then Exit Sub
            dr = xgdetail.CurrentRow
            dbadatacompval.unival(0).Text = dr.Cells(1).Value
            dbadatacompval.unival(1).Text = dr.Cells(2).Value
            dbadatacompval.compare_case = datacomp_options.matchcase
            ToolStripStatusLabel1.Text = ""
            dbadatacompval.ShowDialog()
        Catch excep As Exception
            Dim s As String = "admcompare > xgdetail_MouseDoubleClick: "
            Dim t As String = excep.Message
            Dim u As String = ""
            err_msg_simple(s, t, u)
        End Try
    End Sub

    Private Sub xgdetail_Enter(sender As Object, e As EventArgs) Handles xgdetail.Enter
        ' Records the focused grid and its selection helper for the copy, print and select-all
        ' actions.
        selected_grid = xgdetail
        selected_gridsel = gridselDetail
    End Sub

	Private Sub xgresults_Enter(sender As Object, e As EventArgs) Handles xgresults.Enter
        ' Records the focused grid and its selection helper for the copy, print and select-all
        ' actions.
        selected_grid = xgresults
        selected_gridsel = gridselResults
    End Sub

    Private Sub xgresults_DataRowsChanged(sender As Object, e As EventArgs) Handles xgresults.DataRowsChanged

    End Sub

End Class
