' Drives the compare form's resync options, object list selection, folder shortcuts and the saving
' and loading of compare options. Selecting the first resync option hides the view and run script
' buttons and repacks the toolbar. Every resync option change refreshes the description label from
' the current objects, schemas and databases. SaveOptions writes the options to a file and
' OpenOptions reads them back, then reapplies each compare object's do_compare flag to the checked
' list. Auto-save writes to DefaultFilename only while chkauto is checked, and the checkbox state
' is stored as a Y or N setting.
Partial Class admcompare
	Inherits System.Windows.Forms.Form

    Private Sub optresync1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optresync1.CheckedChanged
        ' Any exception from relaying the buttons or rebuilding the description is swallowed, so
        ' toggling the option never raises.
        Try
            SetResyncButtons(optresync1.Checked)
            SetResyncDesc()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' b is true when the first resync option is selected, which hides both script buttons; in
    ''' either case both buttons are disabled here.
    ''' </summary>
    Private Sub SetResyncButtons(ByVal b As Boolean)
        btnvscript.Visible = Not b
        btnrscript.Visible = Not b
        btnvscript.Enabled = False
        btnrscript.Enabled = False
        If b Then
            ' The buttons are repositioned in the order listed, so the hidden script buttons are
            ' left out of this list to keep them from taking a slot.
            ModMenuToolBar.SetButtonPositions(New Button() {comcomp, comabort, btnpause, comclose}, 20)
        Else
            ModMenuToolBar.SetButtonPositions(New Button() {comcomp, comabort, btnpause, btnvscript, btnrscript, comclose}, 20)
        End If
    End Sub

    Private Sub btnvscript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnvscript.Click
        ModFile.edit_file(txtresync.Text, Nothing)
    End Sub

    Private Sub btnrscript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrscript.Click
        Try
            ' Nothing happens unless the compare generated a resync script and an actual output
            ' file name is set.
            If Not objcomp.gen_resync Then Exit Sub
            Dim db1 As AQTDatabase
            ' resync_schema1 chooses which side's connection receives the script: db(0) when true,
            ' otherwise db(1).
            If objcomp.resync_schema1 Then
                db1 = db(0)
            Else
                db1 = db(1)
            End If
            If objcomp.resync_file_actual = "" Then Exit Sub
            Dim da As New dbalog
            da.setvars(db1, "S", Nothing, "", "", "", False, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' The script file is loaded into a dbalog grid split by resync_delim, then shown
            ' modally over dbamdi.
            da.loadgrid_xg(objcomp.resync_delim, False, False, objcomp.resync_file_actual, 1, Nothing, False)
            da.ShowDialog(dbamdi)
        Catch ex As Exception
            err_msg_simple("admcomnpare > btnrscript_Click", ex.Message, "")
        End Try

    End Sub

    Private Sub btnall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnall.Click
        SelectList(True)
    End Sub

    Private Sub SelectList(ByVal selectall As Boolean)
        Try
            Dim i As Short
            ' Every item gets the same check state; an empty list skips the loop.
            For i = 0 To lstcomp.Items.Count - 1
                lstcomp.SetItemCheckState(i, IIf(selectall, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnnone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnnone.Click
        SelectList(False)
    End Sub

    Private Sub SetResyncDesc()
        Dim ii As Short
        ' ii is 0 or 1 for the first two options and 2 otherwise, which covers the third option
        ' and the case of none being checked.
        If optresync1.Checked Then
            ii = 0
        ElseIf optresync2.Checked Then
            ii = 1
        Else
            ii = 2
        End If
        lblchg.Text = adm_CompareResyncDesc(optcomp(0).Checked, ii, txtobj(0).Text, txtobj(1).Text, txtschema(0).Text, txtschema(1).Text, txtdbs0.Text, cmbdbs.Text)
    End Sub

    ''' <summary>
    ''' Options 2 and 3 only need the description refreshed; option 1 has its own handler because it
    ''' also changes the buttons.
    ''' </summary>
    Private Sub optresync2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optresync3.CheckedChanged, optresync2.CheckedChanged
        SetResyncDesc()
    End Sub

    Private Sub btnpause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnpause.Click
        pause = True
    End Sub

    Private Sub btngoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngoto.Click
        OpenDirectory(file_dir(txtfname.Text))
    End Sub

    Private Sub btngotoR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngotoR.Click
        OpenDirectory(file_dir(txtresync.Text))
    End Sub

    Private Function txtschema(ByVal index As Short) As TextBox
        ' Index 0 maps to the first control and any other value to the second; txtobj, optcomp and
        ' comsel follow the same pattern.
        Select Case index
            Case 0
                Return _txtschema_0
            Case Else
                Return _txtschema_1
        End Select
    End Function

    Private Function txtobj(ByVal index As Short) As TextBox
        Select Case index
            Case 0
                Return _txtobj_0
            Case Else
                Return _txtobj_1
        End Select
    End Function
    Private Function optcomp(ByVal index As Short) As RadioButton
        Select Case index
            Case 0
                Return _optcomp_0
            Case Else
                Return _optcomp_1
        End Select
    End Function
    Private Function comsel(ByVal index As Short) As Button
        Select Case index
            Case 0
                Return _comsel_0
            Case Else
                Return _comsel_1
        End Select
    End Function

    Private Sub txtfilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        SetFilterColour(txtfilter, "Filter")
    End Sub

    Private Function GetDefaultFilename() As String
        Try
            ' With type name T and object name Tables, the result is compare_T_tables.txt under
            ' db(0)'s query directory, joined with PATH_SEP. Any exception yields an empty string.
            Dim t As String = opt.querydir.Item(db(0))
            t &= PATH_SEP & "compare_" & db(0).DBTypeName & "_" &
                adm(0).objname.ToLower & ".txt"
            GetDefaultFilename = t
        Catch ex As Exception
            GetDefaultFilename = ""
        End Try
    End Function

    Private Sub DoAutoSave()
        ' Saves without the saved-file message.
        If chkauto.Checked Then SaveOptions(DefaultFilename, False)
    End Sub


    Private Sub OpenOptions(ByVal fname As String, ByVal domsg As Boolean)
        Dim s As String
        Dim lstcomp0 As String = ""
        s = read_file(fname, 0, False, True, False, True, True, "")
        Dim tt As String = adm_load_compoptions(s, adm(0), compare_objects_list, vbCrLf, ";", True, lstcomp0)
        ' A non-empty message means the load failed, so the form is left unchanged; the message is
        ' shown only when domsg is true.
        If tt <> "" Then
            If domsg Then MsgBox(tt)
            Exit Sub
        End If
        LoadCompOptions(lstcomp0)
        Dim i As Integer
        Dim co As compare_obj_type
        ' compare_objects_list is indexed from 1 while lstcomp is indexed from 0, hence i - 1.
        ' Each list item's position must match its object's place in the collection.
        For i = 1 To compare_objects_list.Count
            co = compare_objects_list.Item(i)
            lstcomp.SetItemChecked(i - 1, co.do_compare)
        Next
        ' The selection handler is called directly so the display for the current item reflects
        ' the newly loaded flags.
        If lstcomp.Items.Count > 0 Then lstcomp_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub SaveOptions(ByVal fname As String, ByVal show_saved_msg As Boolean)
        Dim ttt As String = ""
        ' The file starts with the first adm title, then the compare options, then the details.
        ' These use the same ";" and vbCrLf separators that OpenOptions passes when loading.
        ttt = adm(0).title & vbCrLf & SaveCompOptions() & vbCrLf
        ttt &= SaveCompareDetails(";", vbCrLf)
        ' objcomp_filename is updated to the file just written.
        objcomp_filename = fname
        save_to_file(fname, ttt, False, show_saved_msg, False)
    End Sub

    Private Sub chkauto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkauto.CheckedChanged
        Try
            Save_Setting("Settings", COMPAUTOSAVE, IIf(chkauto.Checked, "Y", "N"), False, False, False)
            ' The note is suppressed while setting_up is true, so it only appears when the user
            ' changes the box.
            If chkauto.Checked And Not setting_up Then
                ToolStripStatusLabel1.Text = "Note: the Options will be saved when you next run a compare or close the window"
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripStatusLabel1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.TextChanged
        set_toolstrip_color(ToolStripStatusLabel1)
    End Sub

    Private Sub chkredef_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkredef.CheckedChanged
        chkredefname.Enabled = chkredef.Checked
    End Sub
End Class
