' Exports the two comparison result grids to an Excel workbook, and maps the form's numbered
' controls (such as _cmbdbs_0 and _cmbdbs_1) to accessor functions that take an index. Each
' control's own event handler forwards to a shared routine elsewhere in the class, passing the
' control's index, so one routine serves both sides of the comparison. The export reads its
' defaults from saved settings into CompExportOptions, shows dbadatacompexp, and exports only if
' dialogok comes back True; it then saves the chosen values as the next defaults. The code shares
' form state through the db array, datacomp_options, the abort flag, setting_up and dontgetpk.
Imports Xceed.Grid

Partial Friend Class dbadatacomp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The options object is created once and kept, but its fields are re-read from settings on
    ''' every click, so values saved after an earlier export become the new defaults. On first use
    ''' the defaults are DataCompExport.xlsx in opt.defdir, format "2010", sheet "&lt;tname&gt;" and
    ''' new-file mode "n".
    ''' </summary>
    Private Sub menexcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menexcel.Click
        Try
            ' set up initial all compare options if required
            If CompExportOptions Is Nothing Then CompExportOptions = New CompareExportOptions
            With CompExportOptions
                .fname = Get_Setting("Settings", "DatacompExcelFile", opt.defdir.value & "\DataCompExport.xlsx", False, False)
                .format = Get_Setting("Settings", "DatacompExcelType", "2010", False, False)
                .sheet = Get_Setting("Settings", "DatacompExcelSheet", "<tname>", False, False)
                ' New-file mode is stored as a "y"/"n" string; is_yes turns it into a Boolean
                ' here, and the IIf when saving writes it back in the same form.
                .newfilemode = is_yes(Get_Setting("Settings", "DatacompExcelNewMode", "n", False, False))
                ' dialogok is cleared before the dialog opens, so the export runs only if it is
                ' True after the dialog closes.
                .dialogok = False
                ' The target database and table name come from side 0 of the comparison only.
                .db = Databases.GetDBWithName(datacomp_options.dbname(0))
                .tabname = datacomp_options.table(0)
            End With
            dbadatacompexp.ShowDialog()
            If CompExportOptions.dialogok Then
                ToolStripStatusLabel1.Text = "Exporting results...."
                DoEvents()
                ' The abort flag is cleared and the abort button enabled for the export's
                ' duration. Both are reset after the Try block, whether the export succeeds, fails
                ' or the dialog is cancelled.
                abort = False
                comabort.Enabled = True
                Dim t(2) As String, ok As String
                Dim i8 As Short
                ' Builds one caption per side. A table comparison gives, for example, "orders in
                ' database prod". A query comparison gives the query text, cut by clean_text with
                ' a length argument of 200 and wrapped in double quotes (Chr(34)), followed by "
                ' against " and the database name.
                For i8 = 0 To 1
                    If datacomp_options.comp_table(i8) Then
                        t(i8) = datacomp_options.table(i8) & " in database " & db(i8).name
                    Else
                        t(i8) = Chr(34) & clean_text(datacomp_options.query(i8), 200) & Chr(34) & " against " & db(i8).name
                    End If
                Next i8
                ' The result is a string that goes straight into the status bar, so it serves as
                ' the user-visible outcome message.
                ok = ExportDataCompareToExcel(CompExportOptions, xg0, xg1, t(0), t(1))
                ToolStripStatusLabel1.Text = ok
                ' Settings are saved only after the export call returns. If it throws, control
                ' jumps to the Catch and the previous defaults stay in place.
                Save_Setting("Settings", "DatacompExcelFile", CompExportOptions.fname, False, False, False)
                Save_Setting("Settings", "DatacompExcelType", CompExportOptions.format, False, False, False)
                Save_Setting("Settings", "DatacompExcelSheet", CompExportOptions.sheet, False, False, False)
                Save_Setting("Settings", "DatacompExcelNewMode", IIf(CompExportOptions.newfilemode, "y", "n"), False, False, False)
            End If
        Catch ex As Exception
            err_msg_simple("Excel Export", ex.Message, "")
        End Try
        comabort.Enabled = False
        abort = False
    End Sub

    ''' <summary>
    ''' Fills only the db entries that are still Nothing, using the current text of the matching
    ''' combo; entries that are already set are kept. An exception is swallowed, and if it happens
    ''' on side 0, side 1 is not tried.
    ''' </summary>
    Private Sub check_databases()
        Try
            For i As Short = 0 To 1
                If db(i) Is Nothing Then db(i) = get_db(cmbdbs(i).Text)
            Next i
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnxlselfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnxlselfile.Click
        ' comfset_Click takes a number that identifies the target: 6 here for the Excel file, 7
        ' for the error log file, and 2 to 4 for the _comfsel buttons.
        comfset_Click(6)
    End Sub

    ''' <summary>
    ''' The entries are year strings, matching the "2010" default that menexcel_Click reads for the
    ''' export format.
    ''' </summary>
    Private Sub LoadXLFileTypes()
        cmbxlformat.Items.Clear()
        cmbxlformat.Items.Add("2013")
        cmbxlformat.Items.Add("2010")
        cmbxlformat.Items.Add("2007")
        cmbxlformat.Items.Add("1997")
    End Sub

    Private Sub comxlview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles comxlview.Click
        Dim s As String, i As Short
        Try
            s = txtxlfile.Text
            ' A "<" in the file name marks a name template, for example with placeholders like the
            ' "<tname>" sheet default. In that case the already-resolved name in
            ' datacomp_options.xl_rpt_filename_actual is opened instead of the raw text.
            If s.Contains("<") Then s = datacomp_options.xl_rpt_filename_actual
            ' ShellExecute with "open" opens the file in the application associated with its type.
            ' Any exception is ignored, so a failure shows no message.
            i = ShellExecute(dbamdi.Handle.ToInt32, "open", s, CStr(1), Nothing, 1)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chksep_CheckedChanged_1(ByVal sender As Object, ByVal e As EventArgs) Handles chksep.CheckedChanged
        set_sep_enab()
    End Sub

    Private Sub comsepview_0_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles comsepview_0.Click
        edit_file(txtgensep_0.Text, Nothing)
    End Sub

    Private Sub comsepview_1_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles comsepview_1.Click
        edit_file(txtgensep_1.Text, Nothing)
    End Sub

    Private Sub comsepview_2_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles comsepview_2.Click
        edit_file(txtgensep_2.Text, Nothing)
    End Sub

    Private Sub _comfsel_2_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles _comfsel_2.Click
        comfset_Click(2)
    End Sub

    Private Sub _comfsel_3_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles _comfsel_3.Click
        comfset_Click(3)
    End Sub

    Private Sub _comfsel_4_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles _comfsel_4.Click
        comfset_Click(4)
    End Sub

    Private Sub _cmbdbs_0_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _cmbdbs_0.SelectedIndexChanged
        cmbdbs_TextChanged(0)
    End Sub

    Private Sub _cmbdbs_1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _cmbdbs_1.SelectedIndexChanged
        cmbdbs_TextChanged(1)
    End Sub

    ''' <summary>
    ''' Both the SelectedIndexChanged and TextChanged handlers of each combo call this routine, so
    ''' one user change may run it more than once. setting_up suppresses it while the form is being
    ''' filled. db(index) is replaced by whatever GetComboItem returns, which may be Nothing, and
    ''' the primary-key lookup runs only for a found database when dontgetpk is not True.
    ''' </summary>
    Private Sub cmbdbs_TextChanged(ByVal index As Integer)
        Try
            If setting_up Then Exit Sub
            db(index) = Databases.GetComboItem(cmbdbs(index))
            If Not db(index) Is Nothing And Not dontgetpk = True Then
                get_pk_for_table(CShort(index), True)
            End If
        Catch ex As Exception
            err_msg_simple("dbadatacomp > cmbdbs_TextChanged: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Like the other accessors below, index 0 gives the first control and any other value gives
    ''' the last one, so an out-of-range index maps to the last control without an error.
    ''' </summary>
    Private Function cmbdbs(ByVal i As Short) As ComboBox
        If i = 0 Then
            Return _cmbdbs_0
        Else
            Return _cmbdbs_1
        End If
    End Function

    Private Sub _cmbdbs_0_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _cmbdbs_0.TextChanged
        cmbdbs_TextChanged(0)
    End Sub

    Private Sub _cmbdbs_1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _cmbdbs_1.TextChanged
        cmbdbs_TextChanged(1)
    End Sub

    ''' <summary>
    ''' Indexes 0 to 3 map directly, and every other value, including negatives, returns _comfsel_4.
    ''' </summary>
    Private Function comfsel(ByVal i As Short) As Button
        Select Case i
            Case 0
                Return _comfsel_0
            Case 1
                Return _comfsel_1
            Case 2
                Return _comfsel_2
            Case 3
                Return _comfsel_3
            Case Else
                Return _comfsel_4
        End Select
    End Function

    Private Function comsel(ByVal i As Short) As Button
        Select Case i
            Case 0
                Return _comsel_0
            Case Else
                Return _comsel_1
        End Select
    End Function

    Private Sub _comsel_0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _comsel_0.Click
        comsel_Click(0)
    End Sub

    Private Sub _comsel_1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _comsel_1.Click
        comsel_Click(1)
    End Sub

    Private Function optgen(ByVal index As Short) As RadioButton
        Select Case index
            Case 0
                Return _optgen_0
            Case 1
                Return _optgen_1
            Case Else
                Return _optgen_2
        End Select
    End Function

    ''' <summary>
    ''' The menu items are numbered from 1. Indexes 1 to 9 map directly, and anything else,
    ''' including 0, returns _s_10.
    ''' </summary>
    Private Function s(ByVal index As Short) As ToolStripMenuItem
        Select Case index
            Case 1
                Return _s_1
            Case 2
                Return _s_2
            Case 3
                Return _s_3
            Case 4
                Return _s_4
            Case 5
                Return _s_5
            Case 6
                Return _s_6
            Case 7
                Return _s_7
            Case 8
                Return _s_8
            Case 9
                Return _s_9
            Case Else
                Return _s_10
        End Select
    End Function

    ''' <summary>
    ''' One handler serves all ten menu items. It finds the sender by comparing its reference
    ''' against each s(i) and passes the matching 1-based index to s_Click; a sender that matches
    ''' none does nothing.
    ''' </summary>
    Private Sub _s_1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _s_1.Click, _s_10.Click, _s_2.Click, _s_3.Click, _s_4.Click, _s_5.Click, _s_6.Click, _s_7.Click, _s_8.Click, _s_9.Click
        For i As Short = 1 To 10
            If sender Is s(i) Then s_Click(i)
        Next i
    End Sub

    Private Function optcompto(ByVal index As Short) As RadioButton
        Select Case index
            Case 0
                Return _optcompto_0
            Case Else
                Return _optcompto_1
        End Select
    End Function

    ''' <summary>
    ''' CheckedChanged fires both for the radio button being unchecked and for the one being
    ''' checked, so switching options runs optcompto_CheckedChanged twice; the same holds for
    ''' optcompfrom.
    ''' </summary>
    Private Sub _optcompto_0_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _optcompto_0.CheckedChanged, _optcompto_1.CheckedChanged
        optcompto_CheckedChanged()
    End Sub

    Private Function optcompfrom(ByVal index As Short) As RadioButton
        Select Case index
            Case 0
                Return _optcompfrom_0
            Case Else
                Return _optcompfrom_1
        End Select
    End Function

    Private Sub _optcompfrom_0_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _optcompfrom_0.CheckedChanged, _optcompfrom_1.CheckedChanged
        optcompfrom_CheckedChanged()
    End Sub

    Private Function txttable(ByVal index As Short) As TextBox
        Select Case index
            Case 0
                Return _txttable_0
            Case Else
                Return _txttable_1
        End Select
    End Function

    Private Sub _txttable_0_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _txttable_0.Leave
        txttable_Leave(0)
    End Sub

    Private Sub _txttable_1_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _txttable_1.Leave
        txttable_Leave(1)
    End Sub

    Private Function txtquery(ByVal index As Short) As TextBox
        Select Case index
            Case 0
                Return _txtquery_0
            Case Else
                Return _txtquery_1
        End Select
    End Function

    Private Sub _txtquery_0_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _txtquery_0.DoubleClick
        txtquery_DoubleClick(0)
    End Sub

    Private Sub _txtquery_0_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles _txtquery_0.Enter
        txtquery_Enter(0)
    End Sub

    Private Sub _txtquery_0_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _txtquery_0.Leave
        txtquery_Leave(0)
    End Sub

    Private Sub _txtquery_1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _txtquery_1.DoubleClick
        txtquery_DoubleClick(1)
    End Sub

    Private Sub _txtquery_1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles _txtquery_1.Enter
        txtquery_Enter(1)
    End Sub

    Private Sub _txtquery_1_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _txtquery_1.Leave
        txtquery_Leave(1)
    End Sub

    Private Function txtfilter(ByVal index As Short) As TextBox
        Select Case index
            Case 0
                Return _txtfilter_0
            Case Else
                Return _txtfilter_1
        End Select
    End Function

    Private Sub _txtfilter_0_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _txtfilter_0.DoubleClick
        txtfilter_DoubleClick(0)
    End Sub

    Private Sub _txtfilter_1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles _txtfilter_1.DoubleClick
        txtfilter_DoubleClick(1)
    End Sub

    Private Function txtgenfile(ByVal index As Short) As TextBox
        Select Case index
            Case 0
                Return _txtgenfile_0
            Case Else
                Return _txtgenfile_1
        End Select
    End Function

    Private Function txtpk(ByVal index As Short) As TextBox
        Select Case index
            Case 0
                Return _txtpk_0
            Case Else
                Return _txtpk_1
        End Select
    End Function

    ''' <summary>
    ''' These are the same two result grids that menexcel_Click passes to the Excel export.
    ''' </summary>
    Private Function xg(ByVal index As Short) As GridControl
        Select Case index
            Case 0
                Return xg0
            Case Else
                Return xg1
        End Select
    End Function

    Private Sub _ss_TabPage0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _ss_TabPage0.Click

    End Sub

    Private Function xgcols(ByVal index As Short) As GridControl
        Select Case index
            Case 0
                Return xgcols0
            Case Else
                Return xgcols1
        End Select
    End Function

    Private Sub _ss_TabPage0_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles _ss_TabPage0.Resize
        Form_Resized()
    End Sub

    Private Sub btnviewerrfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnviewerrfile.Click
        edit_file(txtresynclogfile.Text, "File is empty")
    End Sub

    Private Sub btnselerrfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnselerrfile.Click
        comfset_Click(7)
    End Sub

    Private Sub cmbrunscript_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbrunscript.SelectedIndexChanged
        Try
            ' The error-file panel is enabled only when an entry after the first one is selected.
            ' SelectedIndex -1 (nothing selected) also disables it.
            pnlerrfile.Enabled = cmbrunscript.SelectedIndex > 0
        Catch ex As Exception
        End Try
    End Sub

    Private Sub menbatch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menbatch.Click
        Try
            Dim options As String
            ' Validation runs first. set_options must come before datacomp_save_settings so that
            ' the options string reflects the form's current state before it is passed, together
            ' with both databases, to the batch entry. Any error is swallowed without a message.
            If check_ok(True) = False Then Exit Sub
            set_options()
            options = datacomp_save_settings()
            ShowBatchAdd(db(0), db(1), options, "")
        Catch
        End Try
    End Sub

    Private Sub chkxlwrite_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkxlwrite.CheckedChanged
        Try
            pnlxl.Enabled = chkxlwrite.Checked
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Divides the tab's height between the two comparison group boxes after reserving space for
    ''' the two lower frames plus 45 for gaps. For example, with FramePlus2 at 100, FramePlus3 at 80
    ''' and a tab of 700, each box gets (700-225)/2 = 237.5, which rounds to 238 on assignment to
    ''' Integer. The boxes then sit at tops 12 and 256, FramePlus2 at 500 and FramePlus3 at 606.
    ''' </summary>
    Private Sub Form_Resized()
        Try
            Dim Ht As Integer
            Dim Tp As Integer
            Ht = FramePlus2.Height + FramePlus3.Height + 45
            Ht = (_ss_TabPage0.Height - Ht) / 2
            ' Below the 135 minimum the boxes stop shrinking, and the lower frames are pushed down
            ' past the tab's height instead.
            If Ht < 135 Then Ht = 135
            Tp = 12
            gbcomp.Top = Tp
            gbcomp.Height = Ht
            If _optcompfrom_1.Checked Then pnlcomp.Top = _txtquery_0.Top + _txtquery_0.Height + 6 _
                Else pnlcomp.Top = _optcompfrom_1.Top + _optcompfrom_1.Height + 6
            Tp = Tp + Ht + 6
            gbcompto.Top = Tp
            gbcompto.Height = Ht
            If _optcompto_1.Checked Then pnlcompto.Top = _txtquery_1.Top + _txtquery_1.Height + 6 _
                Else pnlcompto.Top = _optcompto_1.Top + _optcompto_1.Height + 6
            Tp = Tp + Ht + 6
            FramePlus2.Top = Tp
            Tp = Tp + FramePlus2.Height + 6
            FramePlus3.Top = Tp
        Catch ex As Exception
        End Try
    End Sub
End Class
