' Copies the values on the options form into the shared opt settings object and then applies
' whatever changed to the open databases and windows. save_options first checks the four directory
' fields and stops if any check fails. It then copies every control's value into opt, writes the
' configured-database grid to settings, and reacts to each option's changed flag with a refresh
' routine. Flags such as changed_config, ed_options_changed, opthist_changed and profiles_changed
' are set elsewhere on the form and only read here. Each value must be assigned before its changed
' flag is tested, so reordering a pair can drop a refresh.
Option Strict Off
Option Explicit On

Imports Xceed
Imports Xceed.Grid
Imports Xceed.Chart
Imports System.Windows.Forms


Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The form's own database, read only when the date format changes and its aqt_type is "O".
    ''' </summary>
    Public db As AQTDatabase
    ''' <summary>
    ''' Editor options are applied and saved only when this flag is set.
    ''' </summary>
    Dim ed_options_changed As Boolean
    ''' <summary>
    ''' When set, every configured-database grid row is rewritten to or deleted from the Inifiles
    ''' settings.
    ''' </summary>
    Dim changed_config As Boolean
    Dim opthist_changed As Boolean
    ''' <summary>
    ''' Set here when the blob display option changes, after the lob folder is created or purged.
    ''' </summary>
    Dim lobopt_changed As Boolean
    ''' <summary>
    ''' Turns the database type shown in the grid into the code stored in the "type" setting.
    ''' </summary>
    Dim dbxref As aqtxref
    ''' <summary>
    ''' Copied into opt.backcolor unless that option is locked.
    ''' </summary>
    Dim newbackcolor As System.Drawing.Color
    Dim profiles_changed As Boolean

    ''' <summary>
    ''' Its SelectedIndex is stored as UseOracleDBATablesNew.
    ''' </summary>
    Friend WithEvents cmboradba As System.Windows.Forms.ComboBox

#End Region

    ''' <summary>
    ''' Returns True only when a directory check fails, which leaves the options unchanged.
    ''' Otherwise the result is False, including when the error handler at the end runs.
    ''' </summary>
    Private Function save_options() As Boolean
        save_options = True
        Dim logdir As String
        Dim datadir As String
        Dim schdir As String
        Dim tempdir As String
        Dim errored As Boolean
        Dim fileadded As Integer

        '-----------------------------------------------------
        'save entered values to temp and make sure they are ok
        '-----------------------------------------------------
        datadir = check_dir(CType(0, Short), errored, "")
        If errored Then Exit Function
        ' Directory fields 0 to 3 are checked in order, and the first failure stops the save. The
        ' temp directory check also receives the new data directory.
        logdir = check_dir(CType(1, Short), errored, "")
        If errored Then Exit Function
        schdir = check_dir(CType(2, Short), errored, "")
        If errored Then Exit Function
        tempdir = check_dir(CType(3, Short), errored, datadir)
        If errored Then Exit Function

        '-----------------------------------------------------
        'save options changed
        '-----------------------------------------------------
        save_options = False
        ' defdir and numentries are read before the controls are copied into opt, so they hold the
        ' old values that the default directory move and recent-query trimming compare against.
        Dim defdir As String = opt.defdir.value
        Dim uncommitted_read As Boolean = opt.uncommitted_read.value
        Dim numentries As Integer = opt.SQLNumRecentEntries.value
        Dim optchange As String = ""
        Dim ctl As Control

        'loop through all controls on this form & put changes into opt
        For Each ctl In Me.Controls
            ' Controls nested inside containers are reached only if save_control_value handles
            ' them, because this loop covers only the form's direct children.
            Call save_control_value(ctl)
        Next

        ' A history directory equal to the default directory is cleared.
        If opt.defdir.value = opt.histdir.value Then
            opt.histdir.value = ""
        End If

        ' "No Limit" is stored as 0. Other text goes through Val, which reads the leading number,
        ' so "500 rows" gives 500 and text with no leading digits gives 0.
        If cmbrows.Text = "No Limit" Then
            opt.maxrows.value = 0
        Else
            opt.maxrows.value = Val(cmbrows.Text)
        End If
        ' Column width is clamped to 50..100000. For example, 20 becomes 50 and 250000 becomes
        ' 100000.
        If opt.maxcol.value < 50 Then opt.maxcol.value = 50
        If opt.maxcol.value > 100000 Then opt.maxcol.value = 100000
        opt.numjust.value = opt_num(1).Checked
        opt.use_odbc_functions.value = optcat(1).Checked
        opt.edit_newline_top.value = optenline(0).Checked
        opt.enforce_safemode.value = optsafeo(1).Checked
        opt.mdicap.value = optbuttcap(1).Checked
        ' Three radio buttons map to 0, 1 and 2, and the last value is used whenever neither of
        ' the first two is checked.
        If opt_bin(0).Checked Then
            opt.binary_display.value = 0
        ElseIf opt_bin(1).Checked Then
            opt.binary_display.value = 1
        Else
            opt.binary_display.value = 2
        End If
        If optcan(0).Checked Then
            opt.asyncmode.value = 0
        ElseIf optcan(1).Checked Then
            opt.asyncmode.value = 1
        Else
            opt.asyncmode.value = 2
        End If
        If Not opt.backcolor.locked Then opt.backcolor.value = newbackcolor
        opt.dbexplorer_header_backcolor.value = txtheader.BackColor

        opt.dbexplorer_header_forecolor.value = txtheader.ForeColor

        ' The selection colours are saved, and the grids recoloured, only when either colour
        ' differs from the stored option.
        If txtsel.BackColor <> opt.grid_selection_back.value Or txtsel.ForeColor <> opt.grid_selection_fore.value Then
            opt.grid_selection_fore.value = txtsel.ForeColor
            opt.grid_selection_back.value = txtsel.BackColor
            Call change_selection_color()
        End If

        opt.grid_highlighted_row_color.value = txtcolorh.BackColor
        opt.grid_fixedcols_back.value = txtcolorf.BackColor
        ' The sample text boxes are compared with the stored font settings, and the data windows
        ' are refreshed only on a difference.
        If txtfont.Text <> opt.dbadata_fontname.value Or txtfontS.Text <> opt.dbadata_fontsize.value Or txtfontscript.Text <> opt.dbadata_fontscript.value Then
            opt.dbadata_fontname.value = txtfont.Text
            opt.dbadata_fontsize.value = CInt(txtfontS.Text)
            opt.dbadata_fontscript.value = CInt(txtfontscript.Text)
            dbamdi.set_dbadata_font()
        End If

        ' Any of the seven caption settings differing causes all seven to be rewritten before the
        ' caption font refresh.
        If txtcapfont.Text <> opt.caption_fontname.value Or txtcapfonts.Text <> opt.caption_fontsize.value Or chkcapB.Checked <> opt.caption_fontbold.value Or chkcapI.Checked <> opt.caption_fontitalic.value Or txtcapsamp.ForeColor <> opt.caption_forecolor.value Or txtcapsamp.BackColor <> opt.caption_backcolor.value Or cmbcapalign.SelectedIndex <> opt.caption_fontalign.value Then
            opt.caption_fontname.value = txtcapfont.Text
            opt.caption_fontsize.value = CInt(txtcapfonts.Text)
            opt.caption_fontbold.value = chkcapB.Checked
            opt.caption_fontitalic.value = chkcapI.Checked
            opt.caption_forecolor.value = txtcapsamp.ForeColor
            opt.caption_backcolor.value = txtcapsamp.BackColor
            opt.caption_fontalign.value = cmbcapalign.SelectedIndex
            dbamdi.set_dbadata_captionfont()
        End If

        ' Index -1 (nothing selected) matches no case and leaves null_display as it was.
        Select Case lstnull.SelectedIndex
            Case 0 : opt.null_display.value = "(null)"
            Case 1 : opt.null_display.value = ""
            Case 2 : opt.null_display.value = "NULL"
        End Select

        ' Matching ignores case. "none" is stored as a single space, and any other text is stored
        ' as typed, so "$" becomes "$".
        Select Case LCase(cmbdelim.Text)
            Case "semicolon" : opt.semidelim.value = ";"
            Case "go" : opt.semidelim.value = "go"
            Case "none" : opt.semidelim.value = " "
            Case Else : opt.semidelim.value = cmbdelim.Text
        End Select

        ' A disabled checkbox leaves the stored driver list untouched.
        If chkdrivers.Enabled Then
            If chkdrivers.Checked Then
                opt.driverlist.value = get_driverlist()
            Else
                opt.driverlist.value = ""
            End If
        End If

        ' GetChanges is read here only to trace the changed options in debug mode.
        optchange = opt.GetChanges()
        If optchange <> "" Then
            If dbug Then
                Call mod_trace("Options changed:", optchange, "", "", "", "", "", "", "")
            End If
        End If

        '---------------------------------
        'save info about configured dbms's
        '---------------------------------
        Dim i As Integer = 0
        If changed_config Then
            Dim xrow As Xceed.Grid.DataRow
            ' Rows are taken in display order, and i-1 gives a zero-based key suffix. If the third
            ' row has a blank name, dbs2, type2, ini2 and adm2 are deleted instead of written.
            For Each xrow In xgconfig.GetSortedDataRows(False)
                i = i + 1
                If Trim(xrow.Cells(0).Value) <> "" Then
                    Call Save_Setting("Inifiles", "dbs" & (i - 1), xrow.Cells(0).Value, False, False, False)
                    Call Save_Setting("Inifiles", "type" & (i - 1), dbxref.GetCode(xrow.Cells(1).Value), False, False, False)
                    Call Save_Setting("Inifiles", "ini" & (i - 1), xrow.Cells(2).Value, False, False, False)
                    Call Save_Setting("Inifiles", "adm" & (i - 1), xrow.Cells(3).Value, False, False, False)
                Else
                    ' Errors are ignored while deleting so that missing keys do not abort the
                    ' save, and the shared handler is restored afterward.
                    On Error Resume Next
                    Delete_Setting("Zalvitra", "Inifiles", "dbs" & (i - 1), False)
                    Delete_Setting("Zalvitra", "Inifiles", "type" & (i - 1), False)
                    Delete_Setting("Zalvitra", "Inifiles", "ini" & (i - 1), False)
                    Delete_Setting("Zalvitra", "Inifiles", "adm" & (i - 1), False)
                    On Error GoTo err_dbaoptions
                End If
            Next
        End If

        '----------------------------------------------------------------------------
        'check if already some history entries, if so need to get rid of some of them
        '----------------------------------------------------------------------------
        If opt.num_hist_entries.value < 0 Or opt.num_hist_entries.value > 100 Then opt.num_hist_entries.value = opt.num_hist_entries.defaultval

        ' The new data directory is compared with the old default. On a change the user may copy
        ' files across, fileadded reports how many were copied, and the lob folder is rebuilt
        ' under the new default before a restart is requested.
        If datadir <> defdir Then
            If MsgBox("You are changing your Default Directory. You must copy your existing files to the new directory, otherwise a number of functions in AQT may not work. Do you want AQT to do this for you?", MsgBoxStyle.YesNo + MsgBoxStyle.Information + MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Yes Then
                If move_files("*.*", defdir, datadir, fileadded, False) Then
                    MsgBox(fileadded & " files copied OK", MsgBoxStyle.Information)
                Else
                    MsgBox("Copy failed after copying " & fileadded & " files. Files of the same names may already exist in the directory.", MsgBoxStyle.Exclamation)
                End If
            End If
            lobfiledir = opt.defdir.value & "\" & "lobs"
            copylobdir = lobfiledir
            Call Create_Dir_If_Doesnt_Exist(lobfiledir, True)
            MsgBox("As you have changed your Default Directory, you must now restart AQT.", MsgBoxStyle.Information)
        End If

        ' Column info is reset when any of these three column-display options changed.
        If opt.as400_show_headers.changed Or opt.oracle_tochar_tstamp.changed Or opt.showrowid.changed Then Call reset_colinfo()

        ' When the blob option changes, a missing lob folder is created and an existing one is
        ' purged.
        If opt.blob_showblob.changed Then
            Dim tempfile As String
            lobopt_changed = True
            tempfile = lobfiledir
            If Not direxists(tempfile) Then
                On Error Resume Next
                MkDir(tempfile)
                On Error GoTo err_dbaoptions
            Else
                Call purgedir(tempfile, 0)
            End If
        End If

        Dim dbdb As AQTDatabase
        ' Every open database receives the updated options.
        For Each dbdb In Databases.Databases
            Call set_db_options(dbdb)
        Next

        If opt.uncommitted_read.changed Or profiles_changed Then
            Dim curdb As AQTDatabase
            Dim newmode As Boolean
            Dim oldmode As Boolean
            For Each curdb In Databases.Databases
                ' Isolation mode 1 is treated as uncommitted read. A database is switched only
                ' when its current mode differs from its option, and any non-empty text returned
                ' by db_isolation is reported together with errmsg.
                oldmode = (curdb.dbobj.GetIsolationMode() = 1)
                newmode = opt.uncommitted_read(curdb)
                If oldmode <> newmode Then
                    If Len(Database.db_isolation(curdb, newmode)) > 0 Then MsgBox("Note: error changing Isolation level. Setting will not be changed" & vbNewLine & errmsg)
                End If
            Next
        End If

        ' Debug tracing is re-initialised only when it is turned on, and the environment is told
        ' about either change.
        If dbug <> chkdebug.Checked Then
            dbug = chkdebug.Checked
            If dbug Then Call init_dbug()
            dbenv.SetDebug(dbug, dbugfile)
        End If
        If opt.date_format.changed Then
            If Not db Is Nothing Then
                If db.aqt_type = "O" Then
                    set_oracle_nls(opt.date_format.value, db)
                End If
            End If
        End If

        If opt.date_format_informix.changed Then
            Dim dbase As AQTDatabase
            For Each dbase In Databases.Databases
                ' The Informix date format is pushed to every database whose type is "I".
                If dbase.aqt_type = "I" Then
                    dbase.dformat = opt.date_format_informix.value
                End If
            Next
        End If

        If opt.time_format_informix.changed Then
            Dim dbase As AQTDatabase
            For Each dbase In Databases.Databases
                ' The time format is pushed the same way to each "I" database.
                If dbase.aqt_type = "I" Then
                    dbase.tformat = opt.time_format_informix.value
                End If
            Next
        End If

        If opthist_changed Then Call save_hist_changes()

        If opt.maxwidth.changed Then dbamdi.reset_dbadata_colwidths()

        If ed_options_changed Then
            Call apply_colors()
            ' A checked box stores -1 in syntax_autoindent but 1 in the option, and an unchecked
            ' box stores 0 in both.
            If chksynti.CheckState = CheckState.Checked Then
                syntax_autoindent = -1
                opt.SQL_AutoIndent.value = 1
            Else
                syntax_autoindent = 0
                opt.SQL_AutoIndent.value = 0
            End If
            opt.SQL_UseTabs.value = chksynttab.Checked
            ' A non-numeric tab size keeps the previous value.
            If IsNumeric(txtsynts.Text) Then
                opt.SQL_TabSize.value = Integer.Parse(txtsynts.Text)
            End If
        End If

        If opt.SQL_HighlightTableCols.changed Then
            Dim sqlfm As dbasql, sqlfms As Collection
            sqlfms = dbamdi.GetSQLForms
            ' Each open SQL window is switched to match the new highlight setting.
            For Each sqlfm In sqlfms
                If opt.SQL_HighlightTableCols.value Then
                    sqlfm.HighlightTableCols(True)
                Else
                    sqlfm.UnHighlightTableCols()
                End If
            Next
        End If

        If opt.rowcount.changed Then
            Dim db As AQTDatabase
            For Each db In Databases.Databases
                ' Row counts are reset only for databases that have a name.
                If db.name <> "" Then Call set_rowcount(db, 0)
            Next
        End If

        If opt.db_fontname.changed Or opt.db_fontsize.changed Or opt.db_fontscript.changed Then dbamdi.set_dbexplorer_font()

        If opt.stylesheet_name.changed Then change_dbadata_style(opt.stylesheet_name.value)
        If opt.stylesheet_name_dbexplorerM.changed Then change_dbatab_style(opt.stylesheet_name_dbexplorerM.value, True)
        If opt.stylesheet_name_dbexplorerR.changed Then change_dbatab_style(opt.stylesheet_name_dbexplorerR.value, False)
        If opt.dbexplorer_header_backcolor.changed Or opt.dbexplorer_header_forecolor.changed Then change_dbatab_headercolor(opt.dbexplorer_header_backcolor.value, opt.dbexplorer_header_forecolor.value)

        If opt.readonlymode.changed Then change_readonly()
        If opt.adm_hide_adm.changed Then change_showadm()

        ' The colour is assigned first so that its changed flag reflects the form value before the
        ' refresh test.
        opt.SQL_BackColor.value = txtbcolor.BackColor
        If opt.SQL_BackColor.changed Then change_sql_backcolor()

        opt.SQL_ChangedLineIndicatorColor.value = txthimod.BackColor
        If opt.SQL_ChangedLineIndicatorColor.changed Or opt.SQL_ShowChangedLineIndicator.changed Then Call change_sql_changedlinecolor()

        opt.SQL_Highlight_CurrentLine_Colour.value = txthicolor.BackColor
        If opt.SQL_Highlight_CurrentLine_Colour.changed Or opt.SQL_Highlight_CurrentLine.changed Then Call change_sql_currentlinecolor()

        ' Block selection follows the same assign-then-test order.
        opt.SQL_UseBlockSelection.value = chksqlblocksel.Checked
        If opt.SQL_UseBlockSelection.changed Then Call change_sql_selectionmode()


        opt.dbasql_use_queryname_in_toolbar.value = chksqlcaption.Checked
        If opt.dbasql_use_queryname_in_toolbar.changed Then
            Dim sqlfm As dbasql, sqlfms As Collection
            sqlfms = dbamdi.GetSQLForms
            ' Each SQL window rebuilds its caption when the toolbar naming option changes.
            For Each sqlfm In sqlfms
                sqlfm.set_caption(False)
            Next
        End If

        'get rid of extra entries if necessary
        Dim new_entries, extra_entries As Integer
        If opt.SQLNumRecentEntries.changed Then
            new_entries = opt.SQLNumRecentEntries.value
            ' Nothing happens when the list only grows. For example, shrinking from 10 to 6
            ' deletes saved keys query7 to query10, and a savequerys holding 9 items then loses 3
            ' from the end.
            If numentries > new_entries Then
                For i = (new_entries + 1) To numentries
                    Call Delete_Setting("Zalvitra", "Save", "query" & i, False)
                Next
                extra_entries = savequerys.Count - new_entries
                For i = 1 To extra_entries
                    Call savequerys.Remove(savequerys.Count)
                Next
            End If
        End If

        ' Combo indexes are stored directly as the option values.
        opt.AutoReconnect.value = cmbrecon.SelectedIndex
        opt.AllowChangeSharedQueries.value = cmbsharedqueries.SelectedIndex
        opt.BitDisplayOption.value = cmbbitoption.SelectedIndex

        ' The derived settings and each database's option copy are rebuilt only after all opt
        ' values are final.
        set_options_fixed_new()

        Dim dbv As AQTDatabase
        For Each dbv In Databases.Databases
            Call setup_aqtoptions(dbv.aqtopt, dbv)
        Next

        If opt.use_disk_cache_objects.changed Or opt.use_disk_cache_schemas.changed Then
            ' Caches are recreated only when a cache option changed and at least one cache remains
            ' enabled.
            If opt.use_disk_cache_schemas.value Or opt.use_disk_cache_objects.value Then
                For Each dbv In Databases.Databases
                    dbv.NewCache()
                Next
            End If
        End If

        ' Four radio buttons map to 1, 2, 3 and 0, with 0 used when none of the first three is
        ' checked.
        If rbsess1.Checked Then
            opt.SaveSessionOnClose.value = 1
        ElseIf rbsess2.Checked Then
            opt.SaveSessionOnClose.value = 2
        ElseIf rbsess3.Checked Then
            opt.SaveSessionOnClose.value = 3
        Else
            opt.SaveSessionOnClose.value = 0
        End If

        ' Startup session radio buttons map to 1, 2, or 0 otherwise.
        If rbsessO1.Checked Then
            opt.OpenSessionOnStart.value = 1
        ElseIf rbsessO2.Checked Then
            opt.OpenSessionOnStart.value = 2
        Else
            opt.OpenSessionOnStart.value = 0
        End If

        opt.UseOracleDBATablesNew.value = cmboradba.SelectedIndex
        ' A change to the Oracle DBA tables option is applied to all connections at once.
        If opt.UseOracleDBATablesNew.changed Then
            Database.Set_Oracle_DBA_Option_All()
        End If

        ' Line spacing is refreshed only when it changed.
        If opt.SQL_LineSpacing.changed Then change_sql_linespacing()

        If dbug Then Call mod_trace("SaveOptions", "", "", "", "", "", "", "", "")
        Exit Function

' Any error caught by the handler is shown, and the function exits with whatever result was
' already set.
err_dbaoptions:
        Call err_msg_simple("SaveOptions", Err.Description, "")
        Exit Function

    End Function

End Class
