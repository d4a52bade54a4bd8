' Writes the option form's controls and opt values to settings storage through Save_Setting, and
' removes database-configuration entries through Delete_Setting. Most option flags are packed in a
' fixed order into one string under Options/List1. The database grid, audit, editor, font, LOB,
' cache, caption, safe-mode, IDMS and grid-style settings each go to their own keys. Several
' groups are written only when a change flag or a differing value shows they were edited, and some
' also update opt or call dbamdi. An error stops the remaining writes, but writes already made
' stay stored.
Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form


    Private Function save_options_v8() As Boolean
        ' Any error not covered by the deletes below skips every later save and goes to L1.
        On Error GoTo L1

        Dim c As Integer
        Dim i As Integer
        Dim j, k As String
        Dim l As Integer
        Dim g As String
        Dim sqlmax As Short
        Dim d As Short
        Dim e As String

        ' i is a coded column limit: 0 becomes 10000000, the sizes 10000, 100000 and 10000000
        ' become 9999, 9998 and 9997, and any other value such as 500 passes through and is
        ' written as "0500".
        Select Case opt.maxcol.value
            Case 0 : i = 10000000
            Case 10000 : i = 9999
            Case 100000 : i = 9998
            Case 10000000 : i = 9997
            Case Else : i = opt.maxcol.value
        End Select
        ' c is a second copy of the limit, with 100000 stored as 0 and 10000 as 9999. For example,
        ' a maxcol of 100000 gives i = 9998 and c = "0000".
        If opt.maxcol.value = 100000 Then
            c = 0
        Else
            c = opt.maxcol.value
        End If
        If opt.maxcol.value = 10000 Then c = 9999

        ' Each option holds a position set only by concatenation order, so adding, removing or
        ' reordering a term moves every later flag in the stored List1 string. The literal "Y",
        ' "N", set_yn(True) and set_yn(False) terms keep fixed positions filled.
        g = "0" & set_yn(opt.uncommitted_read.value) & set_yn(opt.use_odbc_functions.value) &
         set_yn(opt.useparms.value) & i.ToString("0000") & set_yn(opt.stoponerror.value) &
         opt.timeout.value.ToString("000") & IIf(opt.asyncmode.value = 1, "Y", "N") & c.ToString("0000") & sqlmax &
         IIf(opt.quotenames.value, "1", "0") & set_yn(opt.runsql.value) & set_yn(opt.chartstamps.value) &
         set_yn(opt.newdatawindow.value) & IIf(opt.numjust.value, "1", "0") & set_yn(opt.newsqlwindow.value) &
         set_yn(opt.newguiwindow.value) & set_yn(opt.showrownum.value) & set_yn(opt.semidelim.value = "/") &
         set_yn(opt.semidelim.value = "go") & set_yn(opt.close_when_all_windows_closed.value) &
         set_yn(opt.prompt_to_close.value) & set_yn(opt.showgby.value) & "Y" & set_yn(opt.showrowvar.value) &
         set_yn(opt.dialog.value) & set_yn(opt.readonlymode.value) & set_yn(opt.prompt_query.value)
        g = g & "N" & set_yn(opt.enforce_safemode.value) & "N" & set_yn(opt.autocommit.value) &
         set_yn(True) & set_yn(opt.grid_sel.value) & set_yn(Not opt.adm_hide_adm.value) &
         set_yn(opt.mult_same_window.value) & set_yn(opt.mult_same_window2.value) & set_yn(opt.mult_blank.value) &
         set_yn(opt.allow_more_rows.value) & set_yn(opt.cont_on_fetch_err.value)
        g = g & IIf(opt.safenum.value = 0, "0", "1") & set_yn(opt.do_unicode.value) &
         set_yn(opt.add_fetch_rows_for_db2.value) & set_yn(opt.sqlclear.value) & set_yn(opt.bind_as_char.value) &
         set_yn(opt.use_getdata_all.value) & set_yn(False) & set_yn(opt.unicode_oracle.value) &
         set_yn(opt.unicode_sqlserver.value) & set_yn(opt.rowcount.value) & set_yn(opt.execdirect.value)
        g = g & "N" & set_yn(opt.unicode_sybase.value) & set_yn(opt.linkdatawindow.value) &
        set_yn(opt.unicode_sybaseASA.value) & set_yn(opt.replace_hex00.value) & set_yn(opt.prompt_tran.value) &
        set_yn(opt.grid_format.value) & set_yn(opt.deferred_prepare.value) & set_yn(opt.unicode_cols.value) &
        set_yn(opt.disable_save_pwd.value) & "N" & set_yn(opt.right_trim.value) & "N" & set_yn(opt.showfav.value) &
        set_yn(opt.autosave.value) & set_yn(opt.showsaved.value) & set_yn(opt.ebcdic.value) &
        set_yn(opt.show_user_in_dbname.value) & set_yn(opt.apply_layout_to_query.value) &
        set_yn(opt.apply_layout_to_table.value) & set_yn(opt.as400_show_headers.value) &
        set_yn(opt.oracle_tochar_tstamp.value) & set_yn(opt.more_rows_append.value) &
        set_yn(opt.postgres_setlimit.value)
        g = g & set_yn(opt.remove_comments.value) & set_yn(opt.disable_odbc_admin.value) &
        set_yn(opt.use_server_name.value) & set_yn(opt.oracle_replace_crlf.value) &
        set_yn(opt.disable_sysmon.value)


        ' binary_display is appended last, as plain text with no padding.
        g = g & opt.binary_display.value.ToString
        Save_Setting("Options", "List1", g)

        Save_Setting("Options", "BackImage", opt_backimage)

        d = 0
        ' Grid rows are saved only when the configuration grid was edited. d counts rows, so key
        ' suffixes start at 0 in sorted row order.
        If changed_config Then
            For Each dtr As Xceed.Grid.DataRow In xgconfig.GetSortedDataRows(False)
                d += 1
                ' A row with a blank name has its four keys removed instead. For example, a blank
                ' third row deletes dbs2, type2, ini2 and adm2.
                If Trim(dtr.Cells(0).Value) <> "" Then
                    Save_Setting("Inifiles", "dbs" & CStr(d - 1), dtr.Cells(0).Value)
                    ' The type column is stored as the code that dbxref.GetCode returns for the
                    ' displayed value.
                    Save_Setting("Inifiles", "type" & CStr(d - 1), dbxref.GetCode(dtr.Cells(1).Value))
                    Save_Setting("Inifiles", "ini" & CStr(d - 1), dtr.Cells(2).Value)
                    Save_Setting("Inifiles", "adm" & CStr(d - 1), dtr.Cells(3).Value)
                Else
                    ' Deleting a key that is not stored may raise an error, so errors are
                    ' ignored for these deletes only.
                    On Error Resume Next
                    Delete_Setting("Zalvitra", "Inifiles", "dbs" & CStr(d - 1))
                    Delete_Setting("Zalvitra", "Inifiles", "type" & CStr(d - 1))
                    Delete_Setting("Zalvitra", "Inifiles", "ini" & CStr(d - 1))
                    Delete_Setting("Zalvitra", "Inifiles", "adm" & CStr(d - 1))
                    On Error GoTo L1
                End If
            Next dtr
        End If
        Save_Setting("Audit", "dir", txtauddir.Text)
        Save_Setting("Audit", "file", txtaduf.Text)
        Save_Setting("Audit", "rows", txtaudrow.Text)
        Save_Setting("Audit", "width", txtaudcols.Text)
        ' The four CheckState values are concatenated as digits, then a "0" is added. For example,
        ' checked, unchecked, checked and indeterminate give "10120".
        Save_Setting("Audit", "opts", chkaudon.CheckState & chkaudd.CheckState & chkaudq.CheckState & chkauds.CheckState &
                                    "0")
        ' get_options runs after List1 and the audit keys are written, and before the conditional
        ' saves below.
        get_options()

        If ed_options_changed Then
            syntax_tabs = chksynttab.CheckState
            syntax_numtabs = Val(txtsynts.Text)
            ' A blank, zero or negative tab count is raised to 1. For example, tabs on, "4" and
            ' auto-indent off store "1040".
            If syntax_numtabs < 1 Then syntax_numtabs = 1
            syntax_autoindent = chksynti.CheckState
            Save_Setting("SQL", "tabs", syntax_tabs & VB6Format(syntax_numtabs, "00") & syntax_autoindent)
        End If
        If opthist_changed Then save_hist_changes()

        If opt.db_fontname.changed Or opt.db_fontsize.changed Then
            j = txtdbfont.Text
            k = Val(txtdbfsize.Text)
            l = Val(txtdbheight.Text)
            Save_Setting("Fonts", "dbname", j)
            Save_Setting("Fonts", "dbsize", k)
            Save_Setting("Fonts", "dbrowheight", CStr(l))
            ' The explorer font is refreshed only after the new font name, size and row height are
            ' stored.
            dbamdi.set_dbexplorer_font()
        End If

        If lobopt_changed Then
            e = opt.blob_showblob.value & set_yn(opt.blob_blob.value) &
                set_yn(opt.blob_clob.value) & set_yn(opt.blob_char.value)
            Save_Setting("Settings", "lobs", e)
        End If

        ' d is a Short, so text whose value is outside that range raises an error that goes to L1.
        ' Values from 0 to 100 that differ from the current count are applied. The raw text is
        ' stored rather than d, so "150" is ignored.
        d = Val(txtcache.Text)
        If d <> opt.num_hist_entries.value And d >= 0 And d <= 100 Then
            opt.num_hist_entries.value = d
            Save_Setting("Settings", "CacheSize", txtcache.Text)
        End If
        ' d now holds the caption mode: 0 when the first caption button is checked, otherwise 1.
        If optbuttcap(0).Checked Then
            d = 0
        Else
            d = 1
        End If
        ' dbamdi saves these values only when the width or the mode has changed.
        If Val(txtcaplen.Text) <> opt.taskbar_cap_width.value Or optmdicap <> d Then
            opt.taskbar_cap_width.value = Val(txtcaplen.Text)
            optmdicap = d
            dbamdi.save_dbamdi_options()
        End If
        ' When safe mode is not remembered, an empty value is stored in place of Y or N.
        If opt.safemode_remembered.value Then
            Save_Setting("Options", "SafeMode", IIf(opt.safemode.value, "Y", "N"))
        Else
            Save_Setting("Options", "SafeMode", "")
        End If
        If opt.idms_access_plan_name.value <> txtidmsplan.Text Then
            opt.idms_access_plan_name.value = txtidmsplan.Text
            Save_Setting("Options", "IDMS_Plan", opt.idms_access_plan_name.value)
        End If
        If opt.idms_access_code_name.value <> txtidmscode.Text Then
            opt.idms_access_code_name.value = txtidmscode.Text
            Save_Setting("Options", "IDMS_Code", opt.idms_access_code_name.value)
        End If
        ' A new style name is stored and then applied through change_dbadata_style.
        If cmbstyle.Text <> opt.stylesheet_name.value Then
            opt.stylesheet_name.value = cmbstyle.Text
            Save_Setting("Options", "GridStyle", opt.stylesheet_name.value)
            change_dbadata_style(opt.stylesheet_name.value)
        End If
        ' This keeps the normal path from falling through into the error report at L1.
        Exit Function
L1:
        ' Errors raised outside the deletes above end up here. The function then returns its
        ' default value.
        err_msg_simple("comsave", Err.Description, "")
    End Function
End Class
