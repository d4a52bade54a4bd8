' Sets up and runs a comparison of two object definitions. The list of compare items is built from
' the first definition's subobjects and related objects, each matched by name to the second
' definition. The items are shown in a checked list, and parameters are cross-referenced by id.
' cmbdbs_TextChanged sets db(1), dbg(1) and action_number(1), and old_load_compare_options
' rebuilds adm(1) whenever dbg(1) differs from the one it last built for. comcomp_Click saves the
' on-screen options, copies the checked items into compare_obj, builds the results columns and
' runs either the multi-object compare or adm_compare_xg. compare_objects_list, the adm pair, the
' grids and the abort flags are form-level state shared by these routines.
Imports System.Collections.ObjectModel
Imports Microsoft.Win32
Imports Xceed.Grid
Imports Xceed.Editors
Imports Xceed.Grid.Collections
Imports System.IO
Imports Syncfusion.Edit
Imports Xceed.Utils

Partial Friend Class admcompare
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds compare_objects_list and lstcomp: first the main object, then each matched
    ''' subobject, then each matched related object, in that order. An entry's position in the
    ''' collection is its position in lstcomp plus one, and setup_results later tags columns with
    ''' that collection index.
    ''' </summary>
    Private Sub old_load_compare_options()

        'Populates "What to Compare" data module

        Dim i As Short
        Dim j As Integer
        Dim name1 As String
        Dim sub1 As admsubobj
        Dim relobj1 As admrelobj
        Dim obj As admobj
        Dim objtemp As admobj
        Dim col As compare_obj_type

        Try


            'Object loading
            If adm(0) Is Nothing Then Exit Sub
            ' A fresh Collection is made on every call, so entries from an earlier second
            ' definition never linger.
            compare_objects_list = New Collection

            ' old_dbg remembers the dbg(1) that adm(1) was last built for, so adm(1) is only
            ' rebuilt when the selection actually changes. Object.Equals tolerates Nothing on
            ' either side.
            If (dbg(1) IsNot Nothing) And Object.Equals(dbg(1), old_dbg) = False Then
                'User changed to database 2
                'Destroy database 1 object & recreate  
                If Not old_dbg Is Nothing Then adm(1) = Nothing
                old_dbg = dbg(1)
                adm(1) = New admobj
                With adm(1)

                    ' If the definition can't be loaded, old_dbg is cleared so that the next call
                    ' sees a change and tries again instead of keeping a half-built adm(1).
                    If Not .get_parms(dbg(1), db(1), action_number(1), True, False, True, True, 0, True, "") Then
                        old_dbg = Nothing
                        MsgBox("AQT admin component cannot find the definition of object " & objname & """ in " & db(1).name)
                        Exit Sub
                    End If

                End With
            End If

            ' Nothing can be matched without a second definition, so the list stays empty.
            If adm(1) Is Nothing Then Exit Sub

            'Add main object

            col = New compare_obj_type
            compare_objects_list.Add(col)
            ' The main object is always first in the list and is checked by default.
            col.title = docase(disp_objname, 3, False)
            col.type = "obj"
            col.obj = adm(0)
            col.Do_Compare = True

            'Add subobjects  
            For Each sub1 In adm(0).SubObjects
                ' Subobjects marked "n" are left out entirely and keep whatever
                ' compare_to_subobjno they had.
                If sub1.compare_this = "n" Then GoTo NextSub 'They said no: no compare
                obj = sub1.subobj
                ' Reset before searching so that a subobject with no match ends with 0, which
                ' set_compare_xref treats as "no counterpart".
                sub1.compare_to_subobjno = 0
                If obj IsNot Nothing Then
                    name1 = sub1.obj_name

                    'Find same subobj in 2nd object
                    With adm(1)
                        ' The match is case-insensitive and 1-based: if the first definition's
                        ' subobject "Columns" is the 3rd entry named "COLUMNS" in adm(1),
                        ' compare_to_subobjno becomes 3. Subobjects with no match are skipped and
                        ' not listed.
                        For j = 1 To .SubObjects.Count
                            If StrComp(name1, .SubObjects(j).obj_name, vbTextCompare) = 0 Then
                                sub1.compare_to_subobjno = j
                                GoTo FoundSub
                            End If
                        Next
                    End With
                    GoTo NextSub
FoundSub:

                    col = New compare_obj_type
                    compare_objects_list.Add(col)
                    col.title = obj.title
                    col.type = "sub"
                    col.obj = obj
                    col.Do_Compare = obj.compare_this
                End If
NextSub:

            Next

            'Add relobj as well
            For Each relobj1 In adm(0).RelObjects
                ' Related objects switched off by compare_this are skipped before their
                ' cross-reference is reset.
                If relobj1.compare_this = False Then GoTo NextRelobj

                relobj1.compare_to_relno = 0

                ' A related object without a name can't be matched, so it is skipped with
                ' compare_to_relno left at 0.
                If relobj1.obj_name = "" Then GoTo NextRelobj

                'Find same relobj in 2nd object
                With adm(1)
                    For j = 1 To .RelObjects.Count
                        If StrComp(relobj1.obj_name, .RelObjects(j).obj_name, vbTextCompare) = 0 Then
                            relobj1.compare_to_relno = j
                            GoTo FoundRelobj
                        End If
                    Next
                End With
                GoTo NextRelobj
FoundRelobj:

                ' Under the default configuration, "fk" and "index" related objects are dropped
                ' when the first side's supports_SQLForeignKeys or supports_SQLStatistics flag is
                ' False, even if a match was found.
                If dbg(0).actions.default_cfg Then
                    If relobj1.obj_name = "fk" And db(0).supports_SQLForeignKeys = False Then GoTo NextRelobj
                    If relobj1.obj_name = "index" And db(0).supports_SQLStatistics = False Then GoTo NextRelobj
                End If

                objtemp = relobj1.relobj

                If objtemp IsNot Nothing Then
                    col = New compare_obj_type
                    compare_objects_list.Add(col)
                    col.title = objtemp.objname
                    col.type = "rel"
                    col.obj = objtemp
                    col.Do_Compare = objtemp.compare_this
                End If
NextRelobj:
            Next

            ' The list is refilled from compare_objects_list, whose indexing is 1-based, so list
            ' item n-1 mirrors collection item n and is checked according to Do_Compare.
            lstcomp.Items.Clear()
            If adm(0) Is Nothing Then Exit Sub


            For i = 1 To compare_objects_list.Count
                col = compare_objects_list.Item(i)
                lstcomp.Items.Add(col.title)
                lstcomp.SetItemChecked(lstcomp.Items.Count - 1, col.Do_Compare)
            Next i

            ' Must run after the loops above, because it reads the compare_to_subobjno and
            ' compare_to_relno values they just set.
            set_compare_xref(adm(0), adm(1))


            If (lstcomp.Items.Count > 0) Then lstcomp.SelectedIndex = 0

        Catch ex As Exception
            err_msg_simple("admcompare > load_compare_options: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Copies a saved option set onto the screen controls, and set_options later reads them back
    ''' through SaveScreenVarsToObjcomp.
    ''' </summary>
    Private Sub load_options(objcomp_options As aqtobjcomp)
        'Ova je nakon windows forms promjene

        'Load screen with options
        Try

            chkcols.Checked = objcomp_options.compcols_by_name
            chkcase.Checked = objcomp_options.ignorecase
            txtfname.Text = objcomp_options.report_filename
            fprpt.Checked = objcomp_options.do_report
            chkrptd.Checked = objcomp_options.detailed_report
            chkrptdiffs.Checked = objcomp_options.report_only_diffs

            chkrpts.Checked = objcomp_options.show_report

            ' Two flags map onto three radio buttons: gen_resync off selects optresync1, on with
            ' resync_schema1 selects optresync2, and on without it selects optresync3.
            If objcomp_options.gen_resync = True Then
                If objcomp_options.resync_schema1 Then
                    optresync2.Checked = True
                Else
                    optresync3.Checked = True
                End If
            Else
                optresync1.Checked = True
            End If
            txtresync.Text = objcomp_options.resync_file
            chkresyncC.Checked = objcomp_options.resync_create
            chkresyncD.Checked = objcomp_options.resync_drop

            ' resync_show_file is used directly as the combo index. A value outside the item range
            ' raises an exception, which the Catch reports.
            cmbresync.SelectedIndex = objcomp_options.resync_show_file
            chkredef.Checked = objcomp_options.allow_redefine
            chkredefname.Checked = objcomp_options.redefine_retain_name


        Catch ex As Exception
            err_msg_simple("admcompare > load_options: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Pulls the current screen values into objcomp, then persists its serialized form under
    ''' Options/Objcomp, so the next load_options call reproduces these choices.
    ''' </summary>
    Private Sub set_options(objcomp As AQT.aqtobjcomp)


        Try
            SaveScreenVarsToObjcomp(objcomp)

            Dim parms As String = objcomp.SaveSettings(False)

            'save objcomp to ini
            Save_Setting("Options", "Objcomp", parms, False, False, False)

        Catch ex As Exception
            err_msg_simple("admcompare > set_options: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Parameter cross-referencing is done for the main pair, then for each subobject and related
    ''' object, using the slot numbers found by old_load_compare_options.
    ''' </summary>
    Private Sub set_compare_xref(ByRef admob As admobj, ByRef admob_to As admobj)

        Dim xrefno As Short
        Dim xref_obj As admobj
        Dim sub1 As admsubobj
        Dim relobj1 As admrelobj

        Try
            If admob Is Nothing Or admob_to Is Nothing Then Exit Sub

            'First do main actions
            set_compare_xref_one(admob, admob_to)

            'Reference to other object and do main actions compare   .compare_to_subobj & .compare_to_relno
            For Each sub1 In admob.SubObjects
                xrefno = sub1.compare_to_subobjno
                ' A slot of 0, or one beyond the second side's count, pairs the item with Nothing.
                ' set_compare_xref_one then sets all of its parameters to 0.
                If xrefno >= 1 And xrefno <= admob_to.SubObjects.Count Then
                    xref_obj = admob_to.SubObjects(xrefno).subobj
                Else
                    xref_obj = Nothing
                End If
                set_compare_xref_one(sub1.subobj, xref_obj)
            Next

            For Each relobj1 In admob.RelObjects
                xrefno = relobj1.compare_to_relno
                If xrefno >= 1 And xrefno <= admob_to.RelObjects.Count Then
                    xref_obj = admob_to.RelObjects(xrefno).relobj
                Else
                    xref_obj = Nothing
                End If
                set_compare_xref_one(relobj1.relobj, xref_obj)
            Next

        Catch ex As Exception
            err_msg_simple("admcompare > set_compare_xref: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Sets compare_to_parmno on each parameter of admob, giving its matching position in
    ''' admob_xref.
    ''' </summary>
    Private Sub set_compare_xref_one(ByRef admob As admobj, ByRef admob_xref As admobj)

        'For regular admob parameters, cross reference 2nd object based on parameter name
        '.compare_to_parmno

        Dim count As Short
        Dim parm As admparm

        Try
            If admob Is Nothing Then Exit Sub

            'Regular parameters 
            count = 0
            For Each parm In admob.Parameters
                ' count is the parameter's 1-based position in admob. It is passed to
                ' adm_get_parm_from_name_obj together with the id.
                count += 1
                If admob_xref Is Nothing Then
                    parm.compare_to_parmno = 0
                Else
                    parm.compare_to_parmno = adm_get_parm_from_name_obj(admob_xref, parm.id, count)
                End If


            Next


        Catch ex As Exception
            err_msg_simple("admcompare > set_compare_xref_one: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Appends one results row holding the two names, then puts a status on each compared column's
    ''' cell Tag.
    ''' </summary>
    Private Sub set_result_unused(ByRef name1 As String, ByRef name2 As String)

        Dim count As Integer
        Dim resrest As String
        Dim resstat As String

        Dim index1 As Integer = 0
        Dim adm As admobj
        Dim col As compare_obj_type

        Try
            resrest = ""
            resstat = ""

            ' xgresultsLoading is raised while the row is filled and lowered afterwards.
            xgresultsLoading = True
            index1 = xgresults.DataRows.Count
            xgresults.DataRows.AddNew.EndEdit()
            xgresults.DataRows(index1).Cells(0).Value = name1
            xgresults.DataRows(index1).Cells(1).Value = name2

            ' The first two cells hold the names, so count starts at 2 and cell count-1 is
            ' written: with three checked items, their tags go to cells 2, 3 and 4.
            count = 2
            For Each col In compare_objects_list
                If col.Do_Compare = True Then
                    count += 1

                    adm = col.obj
                    Select Case adm.Compare_OK
                        Case 0 : resrest = "ok"
                        Case 1 : resrest = "notok"
                        Case 2 : resrest = "zero"
                    End Select
                    ' Compare_Result is split at ChrW(1) into resstat and resrest, and resrest is
                    ' what ends up in the cell Tag.
                    ModString.split_two(adm.Compare_Result, ChrW(1), resstat, resrest, True)
                    xgresults.DataRows(index1).Cells(count - 1).Tag = resrest
                End If
            Next
            xgresultsLoading = False

            ' Cell 2 is the first compare column after the two name columns.
            xgresults.CurrentCell = xgresults.DataRows(0).Cells(2)

        Catch ex As Exception
            err_msg_simple("admcompare > set_result: ", ex.Message, "")
        End Try

    End Sub

    Private Sub setup_grid()

        'Set up column characteristics of parms grid

        Try
            grid_setup_xg(xgdetail, True, True, "simple")
            ' The detail grid has four columns: parameter, the value on each side and a status
            ' picture, matching what show_parm_values writes.
            grid_setcols_xg(xgdetail, "Parameter,Value1,Value2,OK?", "100,100,100,30", False, "s,s,s,p", "", "", True, "", False, "")

        Catch ex As Exception
            err_msg_simple("admcompare > setup_grid: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the results grid from scratch: two 200-wide name columns, then one 60-wide column
    ''' per checked compare item.
    ''' </summary>
    Private Sub setup_results()
        'Setup headings for object/subobject columns user wants to see
        'within results grid 

        Dim tabname As String
        Dim col As compare_obj_type
        Dim i As Short

        Try

            xgresults.DataRows.Clear()
            xgresults.Columns.Clear()
            grid_setup_xg(xgresults, True, True, "simple")

            'One column per database
            For i = 0 To 1
                ' In schema mode a heading reads like "<schema> in <name>" or "All <plural> in
                ' <name>". Otherwise it is the display name followed by 1 or 2.
                If schemamode Then
                    If has_schema Then
                        tabname = txtschema(i).Text
                    Else
                        tabname = "All " & objname_plural
                    End If

                    tabname = tabname & " in " & db(i).name
                Else
                    tabname = docase(disp_objname, 3, False) & (i + 1)
                End If

                tabname = tabname

                grid_setcols_xg(xgresults, tabname, "200", False, "", "", "", True, "", True, "")

            Next

            For i = 1 To compare_objects_list.Count
                col = compare_objects_list.Item(i)
                ' Unchecked items get no column, so column positions can skip list positions. The
                ' Tag keeps the collection index: with items 1 and 3 checked, columns 2 and 3
                ' carry tags 1 and 3.
                If col.Do_Compare = True Then
                    grid_setcols_xg(xgresults, col.title, "60", False, "p", "", "", True, "", True, "")
                    xgresults.Columns(col.title).Tag = i
                End If
            Next i


        Catch ex As Exception
            err_msg_simple("admcompare > setup_results: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the subobject grid with columns for the two sides, a status and the differences,
    ''' and headings derived from subobjname.
    ''' </summary>
    Private Sub setup_xgsub(ByRef subobjname As String)
        'Set up column characteristics for subobject lists

        Try
            ' Does nothing while gridLoading is True, which show_parm_values sets during its fill.
            If gridLoading Then Exit Sub
            xgsub.DataRows.Clear()
            xgsub.Columns.Clear()
            grid_setup_xg(xgsub, True, True, "simple")
            grid_setcols_xg(xgsub, subobjname & "1," & subobjname & "2,OK?,Differences", "160,160,40,100", False, "s,s,p", "t,t,t,t", "f,t,t,t", True, "", False, "")

        Catch ex As Exception
            err_msg_simple("admcompare > setup_xgsub: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' s holds rows separated by ChrW(3), and each row holds fields separated by ChrW(4). Fields 1
    ''' to 3 become the first three cells and field 5 becomes the status picture. Field 4 is not
    ''' shown.
    ''' </summary>
    Private Sub show_parm_values(ByRef s As String)
        'Extract a line of parm values & put into xg

        Dim i As Short
        Dim parmwords(5) As String

        Try
            ' parmwords is indexed from 1, so element 0 is unused. It is cleared first so that a
            ' row with fewer fields doesn't inherit values from the row before it.
            init_array(parmwords)
            ' words and words_count are shared outside this routine, and 1000 is passed as the row
            ' limit.
            words_count = splitup_line_simple(s, ChrW(3), 1000, words, True, False, False, False, "", False, False, False)
            xgdetail.DataRows.Clear()
            ' The grid is hidden during the fill and shown again at the end.
            xgdetail.Visible = False
            For i = 1 To words_count
                splitup_line_simple(words(i), ChrW(4), 5, parmwords, True, True, False, False, "", False, False, False)
                Dim newrow As Xceed.Grid.DataRow = xgdetail.DataRows.AddNew
                gridLoading = True
                newrow.Cells(0).Value = parmwords(1)
                newrow.Cells(1).Value = parmwords(2)
                newrow.Cells(2).Value = parmwords(3)
                ' For example, a row whose fifth field is "notok" gets BMnotok, and a missing
                ' fifth field gets BMnormal.
                newrow.Cells(3).Value = get_image_for_status(parmwords(5))
                newrow.EndEdit()
            Next i
            xgdetail.Visible = True
            gridLoading = False


        Catch ex As Exception
            err_msg_simple("admcompare > show_parm_values: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Maps the status text "ok", "notok" or "notcomp" to its bitmap. Any other text, including an
    ''' empty string, falls back to BMnormal.
    ''' </summary>
    Private Function get_image_for_status(status As String) As Bitmap
        Select Case status
            Case "ok"
                Return bmok
            Case "notok"
                Return BMnotok
            Case "notcomp"
                Return BMnotcomp
            Case Else
                Return BMnormal
        End Select
    End Function

    ''' <summary>
    ''' Makes the combo's current entry the second side and reloads the compare options for it.
    ''' </summary>
    Private Sub cmbdbs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdbs.TextChanged

        'New seltected database
        Try

            db(1) = Databases.GetComboItem(cmbdbs)
            ' With no matching entry, dbg(1) is cleared and nothing is reloaded.
            If db(1) Is Nothing Then
                dbg(1) = Nothing
                Exit Sub
            End If
            dbg(1) = db(1).db_group

            action_number(1) = adm_get_action_for_obj(db(1), dbg(1), objname)
            ' An action number of 0 means no definition was found for objname, so the options are
            ' not reloaded.
            If action_number(1) = 0 Then

                MsgBox("AQT admin component cannot find definition of object " & objname & " in database " & cmbdbs.Text)
                Exit Sub
            End If

            SetResyncDesc()

            load_compare_options() 'Deserialize cog-stuff & compare options into memory


        Catch ex As Exception
            err_msg_simple("admcompare > show_parm_values: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Forwards to the TextChanged handler so that choosing from the list and typing both take the
    ''' same path.
    ''' </summary>
    Private Sub cmbdbs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbdbs.SelectedIndexChanged
        'Used to be 'combo item' clicked in tables version (shadowed control)

        cmbdbs_TextChanged(cmbdbs, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Sets both abort flags. comcomp_Click enables this button only while a compare is running.
    ''' </summary>
    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        abort = True
        abort2 = True
    End Sub

    Private Sub comclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comclose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the comparison. The order matters: the options are saved, the input is checked, the
    ''' compare array is built, the results grid is rebuilt, and only then does the compare run.
    ''' </summary>
    Private Sub comcomp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcomp.Click
        'Do compare

        Dim ind As Short
        Dim j As Short
        Dim tabnames(1) As String
        Dim i_compare As Short
        Dim col As compare_obj_type
        Dim old_report_only_diffs As Boolean

        Try

            ' Done first so that objcomp holds the current screen settings before any validation
            ' exit or compare.
            Me.set_options(objcomp)
            ' In schema mode without schemas nothing is validated. Otherwise both sides need a
            ' schema or object name.
            If schemamode Then
                If has_schema Then

                    If txtschema(0).Text = "" Then
                        MsgBox("Enter schema to be compared")
                        Exit Sub
                    End If
                    If txtschema(1).Text = "" Then
                        MsgBox("Enter schema to be compared to")
                        Exit Sub
                    End If
                End If
            Else
                If Tname(0) = "" Then
                    MsgBox("Enter object to be compared")
                    Exit Sub
                End If
                If Tname(1) = "" Then
                    MsgBox("Enter object to be compared to")
                    Exit Sub
                End If

            End If

            'Load up compare array
            ind = 0
            ' compare_obj is filled from index 1 with checked items only. With two checked items,
            ' slots 1 and 2 are filled and slot 3 is set to Nothing as the end marker.
            For Each col In compare_objects_list
                If col.Do_Compare Then
                    ind += 1
                    compare_obj(ind) = col.obj
                End If
            Next

            compare_obj(ind + 1) = Nothing 'Terminate compare array

            ' If nothing is checked, only the end marker has been written and the compare is not
            ' started.
            If ind = 0 Then
                MsgBox("Select some items in 'What to Compare'", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            xgresults.DataRows.Clear()

            'Set up columns header for column grid
            setup_results()

            xgdetail.DataRows.Clear()

            ' Each side's table name is resolved and its object parameters are set before any
            ' compare code reads adm(j).
            For j = 0 To 1

                'Get table name
                tabnames(j) = get_tabname(db(j), creator(j), Tname(j), True, "", False, False, "")

                'Get or assign id
                adm_set_object_parms_obj(adm(j), creator(j), Tname(j), tabnames(j), creator_id(j), tname_id(j), "", "", "")
            Next

            xgsub.DataRows.Clear()
            xgdetail.DataRows.Clear()

            ' Close is disabled and Abort enabled until the compare finishes. Both are restored
            ' further down, or in the Catch if an exception occurs.
            Cursor.Current = Cursors.WaitCursor
            abort = False
            comabort.Enabled = True
            doing_compare = True
            comclose.Enabled = False

            'Must define report filename since not stored in objcomp




            objcomp.do_report = fprpt.Checked
            objcomp.report_filename = txtfname.Text



            'Was doing this in do_compare but need to do this first because do_compare also does auto-save in replication conflict mode
            objcomp.Init_Compare(creator(0), Tname(0))

            DoAutoSave()


            ' The show-differences-only filter is switched off for the run so that every result
            ' row is added, and the previous check state is kept for the restore below.
            old_report_only_diffs = mendiff.Checked
            mendiff.Checked = False

            If schemamode Then
                ' Pause is available only during the multi-object compare.
                btnpause.Enabled = True
                do_compare_mult(objcomp)
                btnpause.Enabled = False

            Else

                adm_compare_xg(db, action_number, adm, ToolStripStatusLabel1, comabort, objname, xgresults, compare_obj, True, True, objcomp, True, objcomp.report_filename_actual)

                'Autogen script should be created now.

                If objcomp.gen_resync = True Then
                    save_file(objcomp.report_filename_actual, objcomp.Resync_Stats(), True, True, False, False, False, False)
                End If



            End If
            ' Restored through the menu's own handler, so the rows are filtered to match the check mark.
            If old_report_only_diffs Then chkdiff_Click(mendiff, EventArgs.Empty)

            i_compare = 2
            ' Switches to the last tab page.
            ss.SelectedIndex = ss.TabPages.Count - 1
            If objcomp.gen_resync = True Then
                ' Both script buttons depend on whether resync_file exists after the run.
                Dim fnexists As Boolean = fileexists(objcomp.resync_file, True)
                btnvscript.Enabled = fnexists
                btnrscript.Enabled = fnexists
            End If
            If Not schemamode Then
                ToolStripStatusLabel1.Text = "Compare complete"
            End If
            ' The report opens automatically only in single-object mode, with reporting on, a file
            ' name that is set and contains no "<", and Show report checked.
            If objcomp.do_report And objcomp.report_filename <> "" And Not schemamode And Not objcomp.report_filename.Contains("<") Then
                If chkrpts.CheckState = CheckState.Checked Then comview_Click(comview, New System.EventArgs())
            End If
            comabort.Enabled = False
            btnpause.Enabled = False
            doing_compare = False
            comclose.Enabled = True
            Cursor.Current = Cursors.Default

            ' Focuses the first compare column, but only when there are rows and at least one
            ' column beyond the two name columns.
            If xgresults.DataRows.Count > 0 And xgresults.Columns.Count > 2 Then xgresults.CurrentCell = xgresults.DataRows(0).Cells(2)

        Catch ex As Exception
            ' Restores the same button, flag and cursor state as the normal path, so a failed
            ' compare doesn't leave Close disabled.
            comabort.Enabled = False
            btnpause.Enabled = False
            doing_compare = False
            comclose.Enabled = True
            Cursor.Current = Cursors.Default
            err_msg_simple("admcompare > comcomp_Click: ", ex.Message, "")
        End Try


    End Sub

    Private Sub comfsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comfsel.Click
        'Get name of report file

        Dim r As String

        Try
            r = get_save_file_name(txtfname.Text, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt", 2, "", "", True)
            ' An empty result means the dialog was cancelled, and the existing file name is kept.
            If r = "" Then Exit Sub
            txtfname.Text = r


        Catch ex As Exception
            err_msg_simple("admcompare > comfsel_Click: ", ex.Message, "")
        End Try

    End Sub

End Class
