' Drives the detail and options side of an object comparison form. Picking a cell in the results
' grid unpacks that cell's Tag string into either parameter values or rows of a sub-grid, and
' picking a sub-grid row shows the parameter string stored in that row's Tag.
' compare_objects_list, indexed by each result column's Tag, tells which layout to use. Other
' handlers filter result rows to differences, enable the report controls, route context-menu
' commands, and turn the screen options into a ";"-delimited string, an aqtobjcomp object or a
' batch script.
Option Explicit On

Imports AQTAdmin
Imports System.Runtime.InteropServices
Imports System.IO
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Imports Xceed.Grid.Columns
Imports Syncfusion.Edit.Windows
Imports aqdbinterface
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Chart.Utilities
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Chart.Resources
Partial Friend Class admcompare
  Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Columns 0 and 1 hold the two object names, and every later column holds one compared object
    ''' type whose detail string sits in the cell Tag. c.type picks the layout: "obj" shows the
    ''' string as parameter values and collapses the sub-grid panel, while "sub" and "rel" split it
    ''' on Chr(1) into rows and on Chr(2) into fields for xgsub.
    ''' </summary>
    Private Sub xgresults_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgresults.CurrentCellChanged
    Dim col As Short
        Dim compobj As Short
    Dim detailtext As String
    Dim titparm(5) As String
    Dim val As String
    ' Skips work while the results grid is being filled, so loading does not trigger detail
    ' display.
    If xgresultsLoading Then Exit Sub
    ' Holding Shift extends the current selection; any other cell change starts a new one.
    If My.Computer.Keyboard.ShiftKeyDown Then
      gridselResults.EndSelection()
    Else
      gridselResults.StartSel()
    End If
    Try
      init_array(titparm)
      detailtext = ""
      col = CShort(xgresults.CurrentColumn.Index)
      ' The first two columns are the object names and have no detail.
      If col < 2 Then
        Exit Sub
      End If

      ' The column Tag is a 1-based index into compare_objects_list, so values below 1 or past
      ' Count exit before the lookup.
      compobj = CShort(xgresults.Columns(col).Tag)
      Dim drow As Xceed.Grid.DataRow = CType(xgresults.CurrentRow, Xceed.Grid.DataRow)
      If drow Is Nothing Then Exit Sub
      If compobj < 1 Or compobj > compare_objects_list.Count Then
        Exit Sub
      End If
      Dim c As sysadmin.compare_obj_type = compare_objects_list(compobj)

      ' The cell Tag carries the serialized detail for this object and this comparison type.
      val = CStr(drow.Cells(col).Tag)

      'make up the title
      Dim obj As String
      obj = xgresults.Columns(col).Title
      ' The column title after remove_last_char with "s" is the name handed to setup_xgsub below.
      obj = remove_last_char(obj, "s")

      lbltit.Text = "Comparing " & drow.Cells(0).Value & " in " & db(0).name & " to " & drow.Cells(1).Value & " in " & db(1).name & ": detail of " & xgresults.Columns(col).Title

      Select Case c.type
        Case "obj"

          ' Runs even for an empty string, in which case the title is then replaced by the
          ' not-available message.
          show_parm_values(val)

          xgsub.DataRows.Clear()
          xgsub.Visible = False
          SplitContainer2.Panel1Collapsed = True
          If val = "" Then
            detailtext = "Data is not available for this object"
            lbltit.Text = detailtext
          End If

        Case "sub"
          Dim s As Collection
          ' Entries are split on Chr(1), and the first entry is a heading row, which is why the
          ' loop skips i = 1 and the count below uses s.Count - 1.
          s = splitup_line_coll(val, Chr(1), True, False, False, "", False, False, False, False, False, False, False, False)
          SplitContainer2.Panel1Collapsed = False
          xgsub.Visible = True

          Call setup_xgsub(obj)

          xgdetail.DataRows.Clear()

          If s.Count > 0 Then
            ' The grid stays hidden while rows are added and is shown again once the loop ends.
            xgsub.Visible = False
            Dim i As Short = 0
            For Each v In s
              val = CStr(v)
              i += 1S
              'ignore first row which is the column headings
              If i > 1 Then
                ' Fields within an entry are split on Chr(2) into a 1-based Collection.
                Dim l As Collection = splitup_line_coll(val, Chr(2), True, False, False, "", False, False, False, False, False, False, False, False)

                ' Items 1 to 5 are read, so entries with four or fewer fields are skipped rather
                ' than raising.
                If l.Count > 4 Then
                  Dim r As Xceed.Grid.DataRow = xgsub.DataRows.AddNew
                  ' Fields 3 and 4 go into the first two cells, field 1 becomes a status image,
                  ' and field 5 goes into the row Tag that xgsub_CurrentCellChanged later passes
                  ' to show_parm_values.
                  r.Cells(0).Value = l.Item(3)
                  r.Cells(1).Value = l.Item(4)
                  r.Cells(2).Value = get_image_for_status(CStr(l.Item(1)))
                  r.Cells(3).Value = l.Item(2)
                  r.Tag = l.Item(5)
                  r.EndEdit()
                  r = Nothing
                End If

              End If
            Next
            xgsub.Visible = True

            ' Counts exclude the heading entry: 4 entries give 3 reported columns.
            detailtext = "There " & isare(s.Count - 1) & " " & format_word("column", s.Count - 1, True)

          Else
            detailtext = "Data is not available for this object"
            lbltit.Text = detailtext

            xgsub.DataRows.Clear()
          End If
          gridLoading = False

        Case "rel"
          Dim s As Collection

          ' Unlike "sub", "rel" data has no heading entry, so every Chr(1) entry becomes a row.
          s = splitup_line_coll(val, Chr(1), True, False, False, "", False, False, False, False, False, False, False, False)
          SplitContainer2.Panel1Collapsed = False
          xgsub.Visible = True


          Call setup_xgsub(obj)

          xgdetail.DataRows.Clear()
          For Each v In s
            val = CStr(v)
            Dim r As Xceed.Grid.DataRow = xgsub.DataRows.AddNew


            ' Fills titparm(1) to titparm(5), which was sized 0 to 5 and reset by init_array at
            ' the start.
            splitup_line_simple(val, Chr(2), 5S, titparm, True, True, False, False, "", False, False, False)

            ' Maps idx 3 to cell 0 and idx 4 to cell 1.
            For idx As Integer = 3 To 4
              r.Cells(idx - 3).Value = titparm(idx)
            Next
            r.Cells(2).Value = get_image_for_status(titparm(1))
            r.Cells(3).Value = titparm(2)
            r.Tag = titparm(5)

            r.EndEdit()
            r = Nothing
          Next
          ' The full s.Count is used here because there is no heading row, and the noun comes from
          ' the lowercased title of the previous column.
          Select Case s.Count
            Case 0
              detailtext = "Data is not available for this object"
              lbltit.Text = detailtext


            Case Else
              detailtext = "There " & isare(s.Count) & " " & format_word(LCase(xgresults.Columns(col - 1).Title), s.Count, True)
          End Select


      End Select

    Catch ex As Exception
      err_msg_simple("admcompare > xgresults_DataRowsChanged: ", ex.Message, "")
    Finally
    End Try
  End Sub

    ''' <summary>
    ''' Remembers this grid as the target of the context menu, whose print entry prints
    ''' selected_grid.
    ''' </summary>
    Private Sub xgsub_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgsub.Enter
        selected_grid = xgsub
        selected_gridsel = gridselSub
    End Sub

    Private Sub xgsub_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgsub.CurrentCellChanged
        Dim parms As String
        Try
            If My.Computer.Keyboard.ShiftKeyDown Then
                gridselSub.EndSelection()
            Else
                gridselSub.StartSel()
            End If
            ' The row Tag is field 5 of the entry that built the row.
            If xgsub.CurrentRow IsNot Nothing Then
                parms = CStr(xgsub.CurrentRow.Tag)
                show_parm_values(parms)
            End If
        Catch ex As Exception
            err_msg_simple("admcompare > xgsub_CurrentCellChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub ss_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ss.SelectedIndexChanged
        Static lasttab As Short = CShort(ss.SelectedIndex)
        Try
            ' The edit menu is available only while the tab at index 1 is selected.
            mened.Enabled = (ss.SelectedIndex = 1)
            lasttab = CShort(ss.SelectedIndex)
        Catch ex As Exception
            err_msg_simple("admcompare > ss_SelectedIndexChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub txtfilter_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.DoubleClick
        Try
            ' The dialog reads and returns the filter through the shared dbatabfilt_value, and the
            ' text box is rewritten only when that value changed.
            dbatabfilt_value = txtfilter.Text
            My.Forms.dbatabfilt.dbatabfilt_title = "Specify filter"
            My.Forms.dbatabfilt.ShowDialog()
            If dbatabfilt_value <> txtfilter.Text Then txtfilter.Text = dbatabfilt_value
        Catch ex As Exception
            err_msg_simple("admcompare > txtfilter_DoubleClick: ", ex.Message, "")
        End Try
    End Sub

    Private Sub chkdiff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mendiff.Click
    Const p As String = "mendiff"
        Dim allrows As Boolean

        'shows only those rows with a difference
        'or shows all rows
        On Error GoTo chkdifferror
        ' allrows is true when the menu ends up checked, and in that state rows whose first cell
        ' Tag is "ok" or "zero" are hidden, leaving only differences. Unchecking makes every row
        ' visible again.
        mendiff.Checked = Not mendiff.Checked

        allrows = mendiff.Checked
        Dim bln As Boolean
        Dim Rel As String = ""

        For Each row As Xceed.Grid.DataRow In xgresults.DataRows
            bln = CBool(row.Cells(0).Tag = "ok" Or row.Cells(0).Tag = "zero")
            If allrows Then
                row.Visible = Not bln
            Else
                row.Visible = True
            End If

        Next
        Exit Sub

chkdifferror:
        ' p names the menu item in the error report raised by the On Error jump.
        err_msg_simple(p, Err.Description, "")

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fprpt.CheckedChanged
    'control activation for report options
    If fprpt.Checked Then
      txtfname.Enabled = True
      comfsel.Enabled = True
      comview.Enabled = True
      chkrptdiffs.Enabled = True
      chkrptd.Enabled = True
      chkrpts.Enabled = True
    Else
      txtfname.Enabled = False
      comfsel.Enabled = False
      comview.Enabled = False
      chkrptdiffs.Enabled = False
      chkrptd.Enabled = False
      chkrpts.Enabled = False
    End If

  End Sub

    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        ' Items are matched on their first three characters, so "&Pr" includes the mnemonic
        ' ampersand of the Print text. Items with any other prefix do nothing.
        Select Case Microsoft.VisualBasic.Left(e.ClickedItem.Text, 3)
            Case "Sel"
                SelectAll()
            Case "Cop"
                DoCopy()
            Case "&Pr"
                Grid_Print(selected_grid)
        End Select

    End Sub
    Private Sub mensave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mensave.Click
        Dim optfile As String
        Try

            ' The current options file name supplies both the default name and the starting
            ' directory.
            optfile = objcomp_filename
            optfile = get_save_file_name(optfile, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt", 2S, "Save Object Compare options", file_dir(optfile), True)
            ' An empty name from the dialog means it was cancelled, so nothing is written.
            If optfile <> "" Then
                SaveOptions(optfile, True)
            End If
        Catch ex As Exception
            err_msg_simple("SaveOptions", ex, "")
        Finally
        End Try
    End Sub
    Private Sub menopen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menopen.Click
        Dim optfile As String
        Dim c As String
        Dim sqlc As String

        Try

            c = ""
            sqlc = ""

            optfile = objcomp_filename

            optfile = get_open_file_name(optfile, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt", 2S, "Open Object Compare options", Nothing, file_dir(optfile))
            If optfile = "" Then
                Exit Sub
            End If

            OpenOptions(optfile, True)

        Catch ex As Exception
            err_msg_simple("LoadOptions", ex, "")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds fourteen fields, each followed by ";", in the fixed order that LoadCompOptions reads
    ''' back as items 1 to 14. Flags go through set_yn and are read back with is_yes.
    ''' </summary>
    Function SaveCompOptions() As String
        Try
            Return set_yn(chkcols.Checked, False) & ";" _
            & set_yn(chkcase.Checked, False) & ";" _
            & set_yn(fprpt.Checked, False) & ";" _
            & txtfname.Text & ";" _
            & set_yn(chkrptdiffs.Checked, False) & ";" _
            & set_yn(chkrptd.Checked, False) & ";" _
            & set_yn(chkrpts.Checked, False) & ";" _
            & set_yn(chkschema.Checked, False) & ";" _
            & set_yn(optresync1.Checked, False) & ";" _
            & set_yn(optresync2.Checked, False) & ";" _
            & txtresync.Text & ";" _
            & set_yn(chkresyncC.Checked, False) & ";" _
            & set_yn(chkresyncD.Checked, False) & ";" _
            & cmbresync.SelectedIndex & ";"


        Catch ex As Exception
            ' Any failure yields an empty string rather than a partial one.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Copies the screen state into objcomp. In schema mode the two schema boxes are used and the
    ''' object names are cleared; otherwise each side gets its table name and id and an empty
    ''' schema.
    ''' </summary>
    Private Sub SaveScreenVarsToObjcomp(ByVal objcomp As aqtobjcomp)
        Try
            objcomp.dbname(0) = db(0).name
            objcomp.dbname(1) = db(1).name
            ' A switched database name overrides the object's database only when one is set.
            If db(0).switchdbs <> "" Then
                objcomp.database(0) = db(0).switchdbs
            End If
            If db(1).switchdbs <> "" Then
                objcomp.database(1) = db(1).switchdbs
            End If
            ' The placeholder text "Filter objects" counts as no filter.
            If txtfilter.Text <> "" And txtfilter.Text <> "Filter objects" Then
                objcomp.filt = txtfilter.Text
            End If
            If schemamode Then
                objcomp.schema(0) = _txtschema_0.Text
                objcomp.schema(1) = _txtschema_1.Text
                For tabno As Short = 0 To 1S
                    objcomp.obj(tabno) = ""
                    objcomp.objid(tabno) = ""
                Next
            Else
                For tabno As Short = 0 To 1S
                    objcomp.obj(tabno) = get_tabname(db(tabno), creator(tabno), Tname(tabno), True, "", False, False, "")
                    objcomp.objid(tabno) = tname_id(tabno)
                    objcomp.schema(tabno) = ""
                Next
            End If
            objcomp.objname = objname
            objcomp.compcols_by_name = chkcols.Checked
            objcomp.ignorecase = chkcase.Checked
            objcomp.do_report = fprpt.Checked
            objcomp.report_filename = txtfname.Text
            objcomp.report_only_diffs = chkrptdiffs.Checked
            objcomp.detailed_report = chkrptd.Checked
            objcomp.show_report = chkrpts.Checked
            objcomp.ignore_schema_names = chkschema.Checked
            ' Resync generation is on whenever the first resync option is not selected.
            objcomp.gen_resync = Not optresync1.Checked
            objcomp.resync_file = txtresync.Text
            objcomp.resync_schema1 = optresync2.Checked
            objcomp.resync_create = chkresyncC.Checked
            objcomp.resync_drop = chkresyncD.Checked
            objcomp.resync_show_file = CShort(cmbresync.SelectedIndex)
            objcomp.allow_redefine = chkredef.Checked
            objcomp.redefine_retain_name = chkredefname.Checked

        Catch ex As Exception
            ' Errors are reported only when ralmevel is set and are otherwise dropped.
            If ralmevel Then
                MsgBox("SaveCompOptions " & ex.Message)
            End If
        End Try
    End Sub
    Private Sub LoadCompOptions(ByVal opt As String)
        Try
            ' Fewer than 8 fields leaves every control unchanged.
            Dim p As Collection = splitup_line_coll(opt, ";", True, False, False, "", False, False, False, False, False, False, False, False)
            If p.Count < 8 Then Exit Sub
            chkcols.Checked = is_yes(CStr(p.Item(1)))
            chkcase.Checked = is_yes(CStr(p.Item(2)))
            fprpt.Checked = is_yes(CStr(p.Item(3)))
            txtfname.Text = CStr(p.Item(4))
            chkrptdiffs.Checked = is_yes(CStr(p.Item(5)))
            chkrptd.Checked = is_yes(CStr(p.Item(6)))
            chkrpts.Checked = is_yes(CStr(p.Item(7)))
            chkschema.Checked = is_yes(CStr(p.Item(8)))
            ' With 8 to 12 fields only the first eight are applied. With exactly 13, reading item
            ' 14 raises, so the catch leaves cmbresync as it was after the other settings have
            ' been applied.
            If p.Count < 13 Then Exit Sub
            optresync1.Checked = is_yes(CStr(p.Item(9)))
            optresync2.Checked = is_yes(CStr(p.Item(10)))
            txtresync.Text = CStr(p.Item(11))
            ' Called once both resync options and the file box are restored, before the create and
            ' drop check boxes.
            SetResyncButtons(optresync1.Checked)
            chkresyncC.Checked = is_yes(CStr(p.Item(12)))
            chkresyncD.Checked = is_yes(CStr(p.Item(13)))
            cmbresync.SelectedIndex = CInt(p.Item(14))

        Catch ex As Exception

        End Try
    End Sub

    Private Sub menbatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menbatch.Click
        Dim s As String

        Try
            Dim objcomp As New aqtobjcomp
            SaveScreenVarsToObjcomp(objcomp)
            ' The script is the saved settings followed by ",compare=(", the title of adm(0), ";",
            ' the per-object details and ")", and it is shown in a message box.
            s = objcomp.SaveSettings(True) & ",compare=(" & adm(0).title & ";" & SaveCompareDetails(",", ";") & ")"
            msg_box(s, Me, "Object Compare Script", True, False, False, False, Nothing, False, Nothing, False, 0S, False, False, "", False, False, Nothing)

        Catch ex As Exception
            err_msg_simple("SaveOptions", ex, "")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Entry k of compare_objects_list (1-based) is paired with list item k - 1 (0-based), so
    ''' lstcomp must list the compare objects in the same order. Each entry writes title=y or n,
    ''' then name=Do_Compare for every parameter that is not "h" and has a compare_to_parmno above
    ''' zero, then entrydelim. For example, with "," and ";", a checked "Tables" with one such
    ''' parameter "size" set to "y" gives "Tables=y,size=y,;".
    ''' </summary>
    Private Function SaveCompareDetails(ByVal parmdelim As String, ByVal entrydelim As String) As String
        Dim session As sysadmin.compare_obj_type
        Dim r As String = ""
        For item As Short = 1 To CShort(lstcomp.Items.Count)
            session = CType(compare_objects_list.Item(item), sysadmin.compare_obj_type)
            Dim admobj As admobj = session.obj
            r = r & session.title & "=" & IIf(lstcomp.GetItemChecked(item - 1), "y", "n") & parmdelim
            For Each parm As admparm In admobj.Parameters
                If Not parm.Do_Compare = "h" And parm.compare_to_parmno > 0 Then
                    r &= parm.parmname & "=" & parm.Do_Compare & parmdelim
                End If
            Next
            r &= entrydelim
        Next
        Return r
    End Function
    Private Sub menfile_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles menfile.DropDownOpening
        Dim ok As Boolean

        ok = (Get_Setting("Options", "AllowObjcompBatch", "", False, False) = "Y")
        ok = (ralmevel Or ok) And schemamode
        menbatch.Visible = True

    End Sub
    Private Sub btnselresync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselresync.Click
        Dim file As String
        Try
            ' The save dialog opens on the SQL filter (index 1), and a failure leaves the file box
            ' unchanged.
            file = get_save_file_name(txtresync.Text, "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|All Files (*.*)|*.*", 1S, "Select Resync Script File", "", True)
            If file <> "" Then
                txtresync.Text = file
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnviewresync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnviewresync.Click
        ' Opens whatever path is currently in the resync file box.
        edit_file(txtresync.Text, Nothing)

    End Sub
End Class
