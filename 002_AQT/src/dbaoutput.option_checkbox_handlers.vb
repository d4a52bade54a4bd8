' Partial class code for the dbaoutput form that copies the export_options object into the form's
' controls and keeps that object in step as the user changes check boxes and combo boxes.
' set_options loads every control from export_options and the HTML option objects, raising
' setting_up while it runs so handlers that test the flag (chkrem, chkdelim) neither write back
' nor fill defaults, and clearing changedsomething at the end. Most handlers leave at once when
' export_options is Nothing, then copy their control's state into one export_options field, enable
' dependent controls and often set changedsomething. The HTML style handlers write into
' output_html_style_options(html_style_item) and redraw the sample box through show_html_example.
' Errors in handlers are swallowed by empty Catch blocks.
Imports System.ComponentModel
Imports aqtdbinterface
Imports Microsoft.Win32
Imports Syncfusion

Partial Friend Class dbaoutput
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Enables or disables all LOB-related controls together, and is called both by set_options and
    ''' by the chklobs handler. Turning them off leaves their text as it is. Any exception is
    ''' swallowed.
    ''' </summary>
    Public Sub set_blob_enabled(ByRef Checked As Boolean)
        Try
            Dim chk As Boolean = Checked
            Label19.Enabled = chk
            Label20.Enabled = chk
            txtblob.Enabled = chk
            txtlobdir.Enabled = chk
            Label21.Enabled = chk
            txtlobprefix.Enabled = chk
            chklobqual.Enabled = chk

            ' Defaults are filled in only when enabling and only into empty boxes, so a stored
            ' file type or directory loaded earlier by set_options is never replaced.
            If chk Then
                If txtblob.Text = "" Then txtblob.Text = "jpg"
                If txtlobdir.Text = "" Then txtlobdir.Text = "files"
            End If
        Catch e As Exception
        End Try
    End Sub
    Public Sub set_filemode_enabled_unused(ByRef fType As String)
    End Sub
    ''' <summary>
    ''' Replaces whatever follows the last dot of the file name with fType, or appends a new
    ''' extension when there is no dot. For example, "out.csv" with fType "xml" gives ipos 4, so
    ''' Left keeps "out." and the result is "out.xml". "report" has no dot and becomes "report.xml".
    ''' </summary>
    Public Sub set_filetype(ByRef fType As String)
        Try
            Dim ipos As Short
            ipos = InStrRev(cmbfile.Text, ".")
            If ipos > 0 Then
                cmbfile.Text = Strings.Left(cmbfile.Text, ipos) & fType
            Else
                cmbfile.Text = cmbfile.Text & "." & fType
            End If
            ' Marks the form as edited so that callers testing changedsomething know the options
            ' differ from what was loaded.
            changedsomething = True
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads every export control from export_options, output_html_options and the global opt
    ''' settings. setfilter decides whether the stored filter replaces filt when the table grid is
    ''' reloaded. On any error, control jumps to err1, which reports the error and clears
    ''' setting_up. Controls after the failing line then stay unloaded, and changedsomething is not
    ''' reset.
    ''' </summary>
    Public Sub set_options(Optional ByVal setfilter As Boolean = True) ' 9/22/2005 vfp 465
        'Sets form according to export_options block

        On Error GoTo err1

        Dim export_tableor_tablelist As String
        ' Handlers that check setting_up skip their write-back and default-filling while the
        ' controls below are being assigned.
        setting_up = True

        chkheader.CheckState = IIf(export_options.inc_colheaders, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkdelim.CheckState = IIf(export_options.stringdelim, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        txtstring.Text = export_options.stringdelimval
        txtsheet.Text = export_options.sheetname
        chkfastmode.CheckState = IIf(export_options.xl_fastmode, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

        ' The flags are tested in order, so overwrite wins if several are set. overwrite gives
        ' index 1, append 2, newfile 3, and none of them gives 0.
        If export_options.overwrite Then
            cmbfilemode.SelectedIndex = 1
        ElseIf export_options.append Then
            cmbfilemode.SelectedIndex = 2
        ElseIf export_options.newfile Then
            cmbfilemode.SelectedIndex = 3
        Else
            cmbfilemode.SelectedIndex = 0
        End If
        ' txtdelim may be overwritten again by the custom-delimiter case of the delimiter Select
        ' below.
        txtdelim.Text = export_options.csv_delim2
        SetFileName(export_options.filename)
        txtctl.Text = export_options.ctlfile_name
        chkcontrol.CheckState = IIf(export_options.gen_ctl_file, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        txtctl.Enabled = export_options.gen_ctl_file

        ' Maps the null text to a combo index: an empty string gives 1 and "NULL" gives 2. Any
        ' other text, such as "N/A", gives 0.
        Dim onull As Integer
        Select Case export_options.outnull
            Case ""
                onull = 1
            Case "NULL"
                onull = 2
            Case Else
                onull = 0
        End Select
        cmbnull.SelectedIndex = onull

        chkfdelim.CheckState = IIf(export_options.include_blank, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        ' For an unlicensed copy, the row limit is forced to 50 in export_options itself, not only
        ' in the box, and the box is locked.
        If Not ModLicense.IsLicensed Then
            export_options.maxrows = 50
            txtlimit.Enabled = False
        End If
        txtlimit.Text = CStr(export_options.maxrows)

        chkrem(0).CheckState = IIf(export_options.remdel, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkrem(1).CheckState = IIf(export_options.remlf, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        txtbefore.Text = export_options.start_text
        txtafter.Text = export_options.end_text

        ' A start column or start row of zero or less is shown as a blank box.
        If export_options.startcol > 0 Then
            txtstartcol.Text = CStr(export_options.startcol)
        Else
            txtstartcol.Text = ""
        End If
        If export_options.startrow > 0 Then
            txtstartrow.Text = CStr(export_options.startrow)
        Else
            txtstartrow.Text = ""
        End If
        chkxstart.Checked = export_options.startfrom
        chkdate.Checked = export_options.user_defined_dates

        ' dtype defaults to "del". A comma or a tab picks a delimiter radio button and keeps
        ' "del". A space or one of the letter codes picks another output type. Any other value
        ' counts as a custom delimiter and is shown in txtdelim.
        Dim dtype As String = "del"
        Select Case export_options.delim
            Case ","
                optdelim0.Checked = True
            Case vbTab
                optdelim1.Checked = True
            Case " "
                dtype = "fixed"
            Case "H"
                dtype = "html"
            Case "I"
                dtype = "insert"
                ' INSERT output forces the null combo to index 2, overriding the index set from
                ' outnull above.
                cmbnull.SelectedIndex = 2
            Case "X"
                dtype = "excel"
            Case "M"
                dtype = "xml"
            Case "J"
                dtype = "json"
            Case "G"
                dtype = "grid"
            Case Else
                txtdelim.Text = export_options.delim
                optdelim2.Checked = True
                txtdelim.Enabled = True
        End Select
        ' Wrapping dtype in parentheses passes it by value, so nodeclick cannot change the string
        ' that set_tv_selected then receives.
        nodeclick((dtype))
        set_tv_selected(dtype)

        ' The list starts with the stored insert table name, followed by each non-empty saved name
        ' from saveinsert_fname, indexed from 1. A name that is both stored and saved appears
        ' twice.
        export_tableor_tablelist = export_options.insert_tabname
        txttname.Items.Clear()
        txttname.Items.Add(export_tableor_tablelist)
        Dim i As Integer
        For i = 1 To saveinsert_fname.Count
            If saveinsert_fname(i) <> "" Then
                txttname.Items.Add(saveinsert_fname(i))
            End If
        Next
        txttname.Text = export_tableor_tablelist

        txtmaxlen.Text = CStr(export_options.insert_maxlen)

        ' The two date controls are shown only when db.aqt_type is "O". With no db, their
        ' visibility is left unchanged.
        If Not db Is Nothing Then
            chktdate.Visible = db.aqt_type = "O"
            lbltodate.Visible = db.aqt_type = "O"
        End If
        ' The Unicode box is checked only when both the export option and the global do_unicode
        ' setting are on. It is also disabled whenever the global setting is off.
        chktunicode.CheckState = IIf(export_options.write_as_unicode And opt.do_unicode.value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chktunicode.Enabled = opt.do_unicode.value

        txthborder.Text = output_html_options.cellborder
        txthpadding.Text = output_html_options.cellpadding
        txthspacing.Text = output_html_options.cellspacing
        txttitle.Text = output_html_options.title

        ' An out-of-range style type is reset to 0 in the options object itself, so the optstyle
        ' index used next stays between 0 and 2.
        If output_html_options.styletype < 0 Or output_html_options.styletype > 2 Then output_html_options.styletype = 0
        optstyle(output_html_options.styletype).Checked = True
        txthstyle.Text = output_html_options.stylefile

        If lsthstyle.Items.Count > 0 Then 'vfp 483 7/29/2009
            lsthstyle.SelectedIndex = 0
        End If
        ' This only ever checks the box; a false value leaves its earlier state. Checking it fires
        ' chkcol_CheckStateChanged, which does not test setting_up and may fill insert_colname.
        If export_options.insert_inc_cols Then '2/11/2008 7.0.2.28345
            chkcol.CheckState = CheckState.Checked
        End If
        cmbxmlf.Text = export_options.xml_format
        chkxgendtd.CheckState = IIf(export_options.xml_gen_dtd, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        txtxdtd.Text = export_options.xml_dtd_filename

        ' The LOB text is loaded before set_blob_enabled runs, so its "jpg" and "files" defaults
        ' apply only when these stored values are empty.
        txtblob.Text = export_options.lob_filetype
        txtlobdir.Text = export_options.lob_subdir
        txtlobprefix.Text = export_options.lob_prefix

        chklobs.CheckState = IIf(export_options.show_blobs_as_files, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        set_blob_enabled(export_options.show_blobs_as_files)
        chklobqual.Checked = export_options.lob_use_qualified_filenames

        txtxlpwd.Text = export_options.worksheet_password
        chkxlpwdo.Checked = export_options.open_with_worksheet_password
        chkxlnative.Checked = export_options.xl_native_export
        cmbxl.Text = export_options.xl_native_filetype
        chksaveatend.Checked = export_options.xl_only_save_at_end
        chkxlnum.Checked = export_options.xl_format_numbers_as_numeric
        chkxlbulkdate.Checked = export_options.xl_bulk_date_formatting
        
        ' This runs after both the native-export and fast-mode boxes are loaded, because the
        ' bulk-date box's enabled state depends on both.
        setbulkdate_enabled()

        chkhex00.Checked = export_options.replace_x00
        chkprompt.Checked = export_options.prompt
        txtmacro.Text = export_options.run_macro
        chkspace.Checked = export_options.export_nulls_as_space

        ' The document-library fields are loaded only when that interface is enabled. The mode
        ' list is cleared before being refilled, so repeated calls do not duplicate its items.
        If opt.DLEnableInterface.value Then
            txtDLprof.Text = export_options.DL_profile
            txtDLdesc.Text = export_options.DL_desc
            txtDLkey.Text = export_options.DL_keywords
            txtDLprop.Text = export_options.DL_properties

            With cmbDLmode
                .Items.Clear()
                .Items.Add("replace")
                .Items.Add("createversion")
                .Items.Add("createcopy")
                .Items.Add("autoinc")
                .Items.Add("default")
                .Items.Add("prompt")
                .Items.Add("skip")
                .Items.Add("cancel")
            End With
            cmbDLmode.Text = export_options.DL_mode
        End If

        cmbencoding.Text = export_options.file_encoding
        chkmultfiles.Checked = export_options.write_to_mult_files
        txtmaxrows.Text = CStr(export_options.max_rows_per_file)
        txtdesc.Text = export_options.desc
        chkhist.Checked = export_options.write_history
        cmbexportfor.Text = export_options.InsertExportFor
        ' Applies only while the form is in all-tables mode. If the stored options are also
        ' all-tables and name a different schema or database, the form switches to them, reloads
        ' the table grid and reapplies include/exclude. With the same schema and database, the
        ' grid and filter are left untouched. SetCaption runs in either case.
        If export_all_tables_in_schema Then
            If export_options.export_all_tables_in_schema Then
                If schema <> export_options.schema Or dbname <> export_options.dbname Then
                    dbname = export_options.dbname
                    schema = export_options.schema
                    ' When setfilter is False, the current filt is kept and reused for the reload.
                    If setfilter Then filt = export_options.filter
                    txtschema1.Text = schema
                    txtdbs.Text = dbname
                    ' GetDB falls back to the current db when the stored database name is empty or
                    ' not found.
                    db = GetDB(export_options.dbname)
                    txtfilter.Text = filt
                    LoadTablesGrid(schema, filt)
                    ApplyIncludeExclude()
                End If
            Else
                export_options.export_all_tables_in_schema = False
            End If
            SetCaption()
        End If
        Dim adddateindex As Integer

        ' A returned index of -1 leaves the add-date box unchecked and is shown as combo index 0,
        ' so the combo always has a valid selection.
        adddateindex = export_append_date_index(export_options.append_date)
        chkadddate.Checked = adddateindex >= 0
        If adddateindex = -1 Then adddateindex = 0
        cmbaddate.SelectedIndex = adddateindex
        chknorows.Checked = export_options.DoNotCreateIfEmpty
        ' Cleared last, because handlers fired while the controls were being loaded may have set
        ' it.
        changedsomething = False
        setting_up = False

        Exit Sub
' This error path only reports the error and releases setting_up; the remaining controls are not
' loaded.
err1:
        err_msg_simple("set_options", Err.Description, "")
        setting_up = False
    End Sub
    ''' <summary>
    ''' Paints the sample box with the current HTML style entry's colours, font and alignment. It is
    ''' called after each style handler changes that entry.
    ''' </summary>
    Public Sub show_html_example()
        Dim alignment As Short
        Try

            txthexample.ForeColor = ColorTranslator.FromOle(output_html_style_options(html_style_item).forecolor)
            txthexample.BackColor = ColorTranslator.FromOle(output_html_style_options(html_style_item).backcolor)
            ' With an empty font name, the sample keeps its current font, so bold and italic
            ' changes are not shown.
            If output_html_style_options(html_style_item).fontname <> "" Then
                Dim fstyle As FontStyle
                fstyle = FontStyle.Regular
                If output_html_style_options(html_style_item).fontbold Then fstyle = FontStyle.Bold
                ' Regular is 0, so bold alone gives Bold. Bold plus Italic adds the two flag
                ' values to give a combined bold-italic style.
                If output_html_style_options(html_style_item).fontitalic Then fstyle = fstyle + FontStyle.Italic
                txthexample.Font = New Font(output_html_style_options(html_style_item).fontname, output_html_style_options(html_style_item).fontsize, fstyle)
            End If
            ' Alignment text other than the three names leaves alignment at 0, the value of
            ' HorizontalAlignment.Left, so the sample is left-aligned.
            Select Case output_html_style_options(html_style_item).alignment
                Case "Left"
                    alignment = HorizontalAlignment.Left
                Case "Right"
                    alignment = HorizontalAlignment.Right
                Case "Center"
                    alignment = HorizontalAlignment.Center
            End Select
            txthexample.TextAlign = alignment
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Stores the include-columns flag. The column button is enabled only when the flag is set and
    ''' the form is not exporting all tables in a schema. When the box is checked and no column list
    ''' exists yet, one is built from querycols 1 to numcols, each name formatted for db and joined
    ''' with commas. For example, two columns A and B give "A,B". An existing list is never rebuilt.
    ''' </summary>
    Private Sub chkcol_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkcol.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.insert_inc_cols = chkcol.CheckState = System.Windows.Forms.CheckState.Checked
            comcol.Enabled = export_options.insert_inc_cols And Not export_all_tables_in_schema
            If chkcol.Checked Then
                If export_options.insert_colname = "" Then
                    Dim icol As Short
                    Dim col As aqtcolinfo
                    For icol = 1 To numcols
                        col = querycols(icol)
                        export_options.insert_colname = export_options.insert_colname & IIf(icol = 1, "", ",") & format_col_name(db, col.colname, False, False)
                    Next
                End If
            End If
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Re-expresses the stored INSERT column list for another database. The list is split using the
    ''' old database's rules and joined again using the new one's. Each name goes through GetDB, so
    ''' a blank or unknown name uses the form's current db.
    ''' </summary>
    Private Sub GenInsertColnames(ByVal old_dbname As String, ByVal new_dbname As String)
        Try
            Dim old_db, new_db As AQTDatabase
            old_db = GetDB(old_dbname)
            new_db = GetDB(new_dbname)

            Dim colcol1 As Collection
            Dim sColName As String
            colcol1 = splitup_collist(export_options.insert_colname, old_db)
            sColName = collection_tostring_collist(colcol1, new_db)

            export_options.insert_colname = sColName
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Looks the name up with get_db. An empty name, or a lookup that returns Nothing, falls back
    ''' to the form's db field, which may itself be Nothing.
    ''' </summary>
    Private Function GetDB(ByVal dbname As String) As AQTDatabase
        GetDB = Nothing
        If dbname <> "" Then GetDB = get_db(dbname)
        If GetDB Is Nothing Then GetDB = db

    End Function
    ''' <summary>
    ''' The control-file name box is usable only while control-file generation is on.
    ''' </summary>
    Private Sub chkcontrol_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkcontrol.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            txtctl.Enabled = chkcontrol.CheckState = System.Windows.Forms.CheckState.Checked
            export_options.gen_ctl_file = chkcontrol.CheckState = System.Windows.Forms.CheckState.Checked
        Catch e As Exception
        End Try
    End Sub
    Private Sub chkdate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdate.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.user_defined_dates = chkdate.CheckState = System.Windows.Forms.CheckState.Checked
            changedsomething = True
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Turning on the string delimiter enables its text box and the first remove-characters box
    ''' (chkrem(0)). On a user change in either direction, an empty box is filled with a single
    ''' double-quote character.
    ''' </summary>
    Private Sub chkdelim_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkdelim.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.stringdelim = chkdelim.CheckState = System.Windows.Forms.CheckState.Checked
            txtstring.Enabled = export_options.stringdelim
            chkrem(0).Enabled = export_options.stringdelim

            If Not setting_up And Len(Trim(txtstring.Text)) = 0 Then txtstring.Text = """"
            changedsomething = True
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fast mode does not set changedsomething. It only recomputes whether bulk date formatting is
    ''' available.
    ''' </summary>
    Private Sub chkfastmode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkfastmode.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.xl_fastmode = (chkfastmode.CheckState = System.Windows.Forms.CheckState.Checked)
            setbulkdate_enabled()
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Bulk date formatting is offered only when native Excel export is off and fast mode is on.
    ''' </summary>
    Private Sub setbulkdate_enabled()
        chkxlbulkdate.Enabled = Not chkxlnative.Checked And chkfastmode.Checked

    End Sub


    Private Sub chkfdelim_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkfdelim.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.include_blank = chkfdelim.CheckState = System.Windows.Forms.CheckState.Checked
            changedsomething = True
        Catch e As Exception
        End Try
    End Sub
    Private Sub chkfilemode_CheckStateChanged_unused(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Unlike most handlers, this does not check export_options; it writes the bold setting into
    ''' the current style entry and redraws the sample.
    ''' </summary>
    Private Sub chkhbold_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkhbold.CheckStateChanged
        Try
            output_html_style_options(html_style_item).fontbold = chkhbold.CheckState = System.Windows.Forms.CheckState.Checked
            show_html_example()
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Column headers also control whether the header-column button is usable.
    ''' </summary>
    Private Sub chkheader_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkheader.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.inc_colheaders = chkheader.Checked
            comhcol.Enabled = export_options.inc_colheaders
            changedsomething = True
        Catch e As Exception
        End Try
    End Sub
    Private Sub chkhital_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkhital.CheckStateChanged
        Try
            output_html_style_options(html_style_item).fontitalic = chkhital.CheckState = System.Windows.Forms.CheckState.Checked
            show_html_example()
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The LOB controls are enabled or disabled before the flag is stored, and set_blob_enabled may
    ''' fill in default text at that point.
    ''' </summary>
    Private Sub chklobs_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chklobs.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            set_blob_enabled(chklobs.CheckState = System.Windows.Forms.CheckState.Checked)
            export_options.show_blobs_as_files = chklobs.CheckState = System.Windows.Forms.CheckState.Checked
            changedsomething = True
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves both remove-characters boxes. While set_options is loading, it returns
    ''' without writing, so loading remdel and remlf does not write back into the options. Otherwise
    ''' both flags are copied from both boxes on every change.
    ''' </summary>
    Private Sub chkrem_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkrem_1.CheckStateChanged, _chkrem_0.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            Dim Index As Short = CShort(Val(eventSender.tag))

            If setting_up Then Exit Sub
            export_options.remdel = chkrem(0).CheckState = System.Windows.Forms.CheckState.Checked
            export_options.remlf = chkrem(1).CheckState = System.Windows.Forms.CheckState.Checked
        Catch e As Exception
        End Try
    End Sub
    Private Sub chkreplace_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Stores the insert date option. This box is only visible for a db whose aqt_type is "O".
    ''' </summary>
    Private Sub chktdate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chktdate.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.insert_todate = chktdate.CheckState = System.Windows.Forms.CheckState.Checked
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Stores the Unicode choice. set_options disables this box when the global Unicode setting is
    ''' off.
    ''' </summary>
    Private Sub chktunicode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chktunicode.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.write_as_unicode = chktunicode.CheckState = System.Windows.Forms.CheckState.Checked
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The DTD file name box is usable only while DTD generation is on.
    ''' </summary>
    Private Sub chkxgendtd_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkxgendtd.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            txtxdtd.Enabled = chkxgendtd.CheckState = System.Windows.Forms.CheckState.Checked
            export_options.xml_gen_dtd = chkxgendtd.CheckState = System.Windows.Forms.CheckState.Checked
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The start row and start column boxes are usable only while the start-from option is on.
    ''' </summary>
    Private Sub chkxstart_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkxstart.CheckStateChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.startfrom = chkxstart.CheckState = System.Windows.Forms.CheckState.Checked
            txtstartrow.Enabled = export_options.startfrom
            txtstartcol.Enabled = export_options.startfrom
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Any typed alignment text is stored as is. show_html_example treats unknown text as left
    ''' alignment.
    ''' </summary>
    Private Sub cmbhalign_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbhalign.TextChanged
        Try
            output_html_style_options(html_style_item).alignment = cmbhalign.Text
            show_html_example()
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Forwards list selections to the text handler, so picking an item and typing both update the
    ''' style.
    ''' </summary>
    Private Sub cmbhalign_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbhalign.SelectedIndexChanged
        Try
            cmbhalign_TextChanged(cmbhalign, New System.EventArgs())
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Typed delimiter text is stored directly in export_options. Selections from the list arrive
    ''' through the forwarding handler below.
    ''' </summary>
    Private Sub cmbinsertdelim_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbinsertdelim.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.insert_stmt_delim = cmbinsertdelim.Text
        Catch e As Exception
        End Try
    End Sub
    Private Sub cmbinsertdelim_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbinsertdelim.SelectedIndexChanged
        Try
            cmbinsertdelim_TextChanged(cmbinsertdelim, New System.EventArgs())
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only list selections are stored here; typed text in this combo does not update xml_format.
    ''' </summary>
    Private Sub cmbxmlf_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbxmlf.SelectedIndexChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.xml_format = cmbxmlf.Text
        Catch e As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears flag1 and the batch-only flag before closing. The batch-only flag is cleared only
    ''' when options exist.
    ''' </summary>
    Private Sub comclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comclose.Click
        Try
            flag1 = False
            If export_options IsNot Nothing Then export_options.batchonly = False
            Me.Close()
        Catch e As Exception
        End Try
    End Sub
End Class
