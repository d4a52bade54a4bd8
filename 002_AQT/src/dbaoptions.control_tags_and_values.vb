' Connects the options dialog's controls to the application's option objects and moves values
' between them. set_tags stores an option object in the Tag of each control. After that,
' set_control_value, set_control_name and save_control_value walk the form's container controls
' recursively and act on each leaf whose Tag is an AQTOptionBase, so set_tags must run before any
' of the walkers. A locked option disables its control on load, and the save walk skips disabled
' controls, so locked options are left as they are. The rest handles tree-view navigation between
' option panels, saving syntax colours and enabling the audit controls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class dbaoptions
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Ties each control to the option it edits by putting the option in Tag. The walkers read the
	''' option back from Tag to load, label and save it. A control left out of this list has no
	''' option Tag, so all three walkers skip it.
	''' </summary>
	Private Sub set_tags()
		
		' Index suffixes such as _0, _1, _2 mark controls that belong together as a group. Each
		' one still gets its own option.
		_chkblobs_0.Tag = opt.blob_blob
		_chkblobs_1.Tag = opt.blob_clob
		_chkblobs_2.Tag = opt.blob_char
		
        _chkepupd_0.Tag = opt.edit_prompt_update
        _chkepupd_1.Tag = opt.edit_prompt_delete
        _chkepupd_2.Tag = opt.edit_prompt_insert
		
        _chklay_0.Tag = opt.apply_layout_to_query
        _chklay_1.Tag = opt.apply_layout_to_table
		
        _chkmorerows_0.Tag = opt.allow_more_rows
		
        _chkmult_0.Tag = opt.mult_same_window
        _chkmult_1.Tag = opt.mult_same_window2
		
        _chkwin_0.Tag = opt.newdatawindow
        _chkwin_1.Tag = opt.newsqlwindow
        _chkwin_2.Tag = opt.newguiwindow
		
        _chkhistsql_0.Tag = opt.hist_inc_script
        _chkhistsql_1.Tag = opt.hist_inc_gui
        _chkhistsql_2.Tag = opt.hist_inc_edit
        _chkhistsql_3.Tag = opt.hist_inc_upd
        _chkhistsql_5.Tag = opt.hist_inc_search
        _chkhistsql_6.Tag = opt.hist_inc_linked
        chkhistmerge.Tag = opt.hist_inc_merge
		
        txtdateformat(0).Tag = opt.date_format
        txtdateformat(1).Tag = opt.date_format_informix
		
        txtdefdir.Tag = opt.defdir
        txtcfgdir.Tag = opt.inidir
        txtquerydir.Tag = opt.querydir
        txthistdir.Tag = opt.histdir
		
        _txttimeformat_0.Tag = opt.time_format
        _txttimeformat_1.Tag = opt.time_format_informix
		
        chkadmin.Tag = opt.adm_hide_adm
        chkallows.Tag = opt.readonlymode
        chkaudd.Tag = opt.audit_date
        chkaudon.Tag = opt.audit_on
        chkaudq.Tag = opt.audit_results
        chkauds.Tag = opt.audit_sels
        chkautocommit.Tag = opt.autocommit
		
        chkautosave.Tag = opt.autosave
		
        chkclose.Tag = opt.close_when_all_windows_closed
        chkcomm.Tag = opt.remove_comments
        chkdbname.Tag = opt.show_user_in_dbname
        chkdefprep.Tag = opt.deferred_prepare
        chkdialog.Tag = opt.dialog
        chkebcdic.Tag = opt.ebcdic
        chkedcheck.Tag = opt.edit_check_number
        chkedel.Tag = opt.edit_allow_delete
        chkexecdirect.Tag = opt.execdirect
        chkfav.Tag = opt.showfav
        chkferr.Tag = opt.cont_on_fetch_err
        chkfetch.Tag = opt.add_fetch_rows_for_db2
        chkgetall.Tag = opt.use_getdata_all
		
        chkgridformat.Tag = opt.grid_format
        chkgridsel.Tag = opt.grid_sel
        chkgrp.Tag = opt.showgby
        chkhex0.Tag = opt.replace_hex00
        chkhistdiff.Tag = opt.hist_diffname
        chkhistproc.Tag = opt.prochist_diffname
		
        chklen.Tag = opt.showlen
        chklink.Tag = opt.linkdatawindow
        chklobs.Tag = opt.blob_showblob
        chklock.Tag = opt.uncommitted_read
        chkmon.Tag = opt.disable_sysmon
        chkmultb.Tag = opt.mult_blank
        chkmultresult.Tag = opt.mult_result_sets
        chknames4.Tag = opt.as400_show_headers
        chknative.Tag = opt.bind_as_char
        chkodbc.Tag = opt.disable_odbc_admin
        chkoracrlf.Tag = opt.oracle_replace_crlf
        chkoratstamp.Tag = opt.oracle_tochar_tstamp
        chkpostlimit.Tag = opt.postgres_setlimit
        chkprompt.Tag = opt.prompt_to_close
        chkquery.Tag = opt.prompt_query
        chkrowcount.Tag = opt.rowcount
        chkrowid.Tag = opt.showrownum
        chkrtrim.Tag = opt.right_trim
        chksafe.Tag = opt.safemode
        chksafer.Tag = opt.safemode_remembered
        chksavepw.Tag = opt.disable_save_pwd
        chkservername.Tag = opt.use_server_name
        chkshowrowid.Tag = opt.showrowid
        chkshowsaved.Tag = opt.showsaved
        chkshowv.Tag = opt.showrowvar
        chksqlclear.Tag = opt.sqlclear
        chksybaseASA.Tag = opt.unicode_sybaseASA
        ' Tag here gets the option's value, not the option itself. The walkers check for
        ' AQTOptionBase, so they pass over this box, and setup_synt sets its check state instead.
        chksynti.Tag = opt.SQL_AutoIndent.value
        ' These two lines set the control contents directly. Their Tags are given the option
        ' objects further down, so the walkers also load and save them once that has run.
        chksynttab.Checked = opt.SQL_UseTabs.value
        txtsynts.Text = opt.SQL_TabSize.valueS
        chktran.Tag = opt.prompt_tran
        chkunicode.Tag = opt.do_unicode
        chkunicols.Tag = opt.unicode_cols
        chkunioracle.Tag = opt.unicode_oracle
        chkunisql.Tag = opt.unicode_sqlserver
        chkunisybase.Tag = opt.unicode_sybase
        ' ComboBoxes and TextBoxes are loaded from, and saved to, the option's string form valueS.
        cmbstyle.Tag = opt.stylesheet_name
        cmbstyleX.Tag = opt.stylesheet_name_dbexplorerM
        cmbstyleXR.Tag = opt.stylesheet_name_dbexplorerR
        ' List boxes are not among the control types the walkers load or save. Their Tag only
        ' affects locking and the tooltip.
        lstdriver.Tag = opt.driverlist
        lstnull.Tag = opt.null_display
        cmbcols.Tag = opt.maxcol
        txtaduf.Tag = opt.audit_file
        txtaudcols.Tag = opt.audit_Width
        txtauddir.Tag = opt.audit_dir
        txtaudrow.Tag = opt.audit_rows
        txtcache.Tag = opt.num_hist_entries
        txtcaplen.Tag = opt.taskbar_cap_width
        txtdbfont.Tag = opt.db_fontname
        txtdbfsize.Tag = opt.db_fontsize
        txtdbscript.Tag = opt.db_fontscript
        txtdbheight.Tag = opt.db_rowheight
        txtdisc.Tag = opt.discint
        txtfixed.Tag = opt.fixed_options
        txthistname.Tag = opt.hist_fname
        txthistproc.Tag = opt.prochist_fname
        txtidmscode.Tag = opt.idms_access_code_name
        txtidmsplan.Tag = opt.idms_access_plan_name
        txtmaxcolwidth.Tag = opt.maxwidth
        txtmaxrowheight.Tag = opt.maxheight
        txtminrowheight.Tag = opt.minheight
        txtsafe.Tag = opt.safenum
        txtsynts.Tag = opt.SQL_TabSize
        chksynttab.Tag = opt.SQL_UseTabs
        chkzerotime.Tag = opt.showzerotime
		
        chkparms.Tag = opt.useparms
        chkquote.Tag = opt.quotenames
		
        txteditor.Tag = opt.EditorProgram
        txteditorargs.Tag = opt.EditorProgramArgs
		
        chkinttab.Tag = opt.Intellisense_ShowTables
        chkintcol.Tag = opt.Intellisense_ShowColumns
        txtintmax.Tag = opt.Intellisense_MaxItems
        chkintvals.Tag = opt.Intellisense_ShowVals
        chkintkey.Tag = opt.Intellisense_ShowKeywordsOnTab
		
        chkwingroup.Tag = opt.GroupWindowList
        chkqual.Tag = opt.qualify_unqual_tabname
        chksysnaming.Tag = opt.as400_sys_naming_convention
		
        chkxblobs.Tag = opt.exclude_blob
		
        txtexs.Tag = opt.db2explain_schema
        txtexqno.Tag = opt.db2explain_queryno
		
        chkcomquery.Tag = opt.CommitAfterEachQuery
        txttabstop.Tag = opt.SQL_TabStops
        txtcolg.Tag = opt.SQL_ColumnGuides
        txtdbtitle.Tag = opt.DBTitle
        txttimeout.Tag = opt.QueryTimeOut
        chkgridformatD.Tag = opt.grid_format_date
        chkdragsel.Tag = opt.enable_drag_select
        chkfixedsplit.Tag = opt.grid_show_splitter
        chkencrypt.Tag = opt.UseAlternateEncryption
        chkdouble.Tag = opt.DisplayNumericAsDouble
        chkmultenab.Tag = opt.EnableMultResults
        txtcult.Tag = opt.ApplicationCulture
        chkfilter.Tag = opt.DoNotUseFilter
        chkdisplaybutt.Tag = opt.SQLShowDisplayButton
        txtlayoutdir.Tag = opt.LayoutDirectory
        chksqlerr.Tag = opt.MsgOnError
        txthistsql.Tag = opt.hist_sql_length
        chkcomm2.Tag = opt.sql_retain_comments_at_top
        txtstyledir.Tag = opt.report_styles_directory
        chksqlcaption.Tag = opt.dbasql_use_queryname_in_toolbar
        chkuint.Tag = opt.support_unsigned_integers
        chksyntcol.Tag = opt.SQL_HighlightTableCols
        chkcache.Tag = opt.use_disk_cache_schemas
        chkcacheO.Tag = opt.use_disk_cache_objects
        txtcachedir.Tag = opt.disk_cache_dir
        txtcachenum.Tag = opt.disk_cache_num_entries
        chkparsesql.Tag = opt.sql_parse_on_open_query
        chkteradatasample.Tag = opt.teradata_add_sample_clause
        chkteradatatop.Tag = opt.add_top_clause
        chkbindts.Tag = opt.bind_to_char_timestamp
        chknoparms.Tag = opt.use_brak_for_noparm_proc
        chkrel.Tag = opt.only_look_at_UDRs
        chkfks.Tag = opt.UseFKsInTableEdit
        txtnumtabsearches.Tag = opt.NumberTabSearchCols
        txtsqlrecent.Tag = opt.SQLNumRecentEntries
        chkrememberparms.Tag = opt.RememberParms
        txtadjcolwidth.Tag = opt.DisplayAdjustColWidth
        chkalwayssave.Tag = opt.SQLAlwaysPromptForSave
        chksavefilters.Tag = opt.RememberSchemaFilters
        chkenabledl.Tag = opt.DLEnableInterface
        txtdlprof.Tag = opt.DLProfileName
        txtdldir.Tag = opt.DLLocalDir
        txtdlmode.Tag = opt.DLDefaultMode
        chkldlprompt.Tag = opt.DLPromptImportOptions
        chkdlbox.Tag = opt.DLShowImportProgressBox
        chkhighline.Tag = opt.SQL_Highlight_CurrentLine
        txthex00.Tag = opt.replace_hex00_char
        chkunprint.Tag = opt.replace_nonprintable
        txtunprint.Tag = opt.replace_nonprintable_chars
		
        chksqlblocksel.Tag = opt.SQL_UseBlockSelection
        txtshareddir.Tag = opt.SharedQueryDirectory
        chkuseschemas.Tag = opt.UseSchemasInTableNames
        chkshowpwd.Tag = opt.HideShowPassword
		
        chkdefaultsql.Tag = opt.DefaultQueryUseAllCols
        chkoraclefix.Tag = opt.OracleNumberFix
        chkaltcfg.Tag = opt.AltCfgFileSearch
        txtloblength.Tag = opt.LOBSizeLimit
        chkhexblank.Tag = opt.HexDisplayAddSpace
        txthexmax.Tag = opt.HexDisplayMaxSize
        chksyscolors.Tag = opt.UseSystemColors
        chkdisableexport.Tag = opt.DisableExport
        chkdisablesched.Tag = opt.DisableCreateSchedule
        txthistexport.Tag = opt.export_history_fname
        chkhistexport.Tag = opt.exporthist_diffname
        chkexphist.Tag = opt.write_export_history
        txtjobdir.Tag = opt.job_directory
        chkautosess.Tag = opt.AutoSaveSession
        txtautosess.Tag = opt.AutoSaveSessionPeriod
        cmbstartsess32.Tag = opt.StartupSession32
        cmbstartsess64.Tag = opt.StartupSession64
        txtexpdir.Tag = opt.DefExportDirectory
        txtsched.Tag = opt.ScheduleFolder
		
        chkhighmod.Tag = opt.SQL_ShowChangedLineIndicator
        chkdataparms.Tag = opt.Dbadata_ShowParmsPanel
        chksqlshowwin.Tag = opt.RunSQLDirectly
        chkusevisualexplain.Tag = opt.db2explain_use_visual_explain
        txtlinespacing.Tag = opt.SQL_LineSpacing
        chkformatcomma.Tag = opt.SQL_FormatCommaBeforeColname
        chkmysqlqual.Tag = opt.Qualify_MySQL_Tables
        chksavesess.Tag = opt.SaveSessionOnWindowsShutdown
        chkcentredialog.Tag = opt.CentreDialogForms
        chksetsqlid.Tag = opt.db2explain_set_sqlid
		
	End Sub
	''' <summary>
	''' Loads option values into controls, starting at ctl and going down through nested containers.
	''' Call it on the form or a panel once set_tags has filled the Tags.
	''' </summary>
	Private Sub set_control_value(ByVal ctl As System.Windows.Forms.Control)
		
		Dim opt As AQTOptionBase
		' Only Panel, GroupBox, TabControl and TabPage are descended into. Controls inside any
		' other kind of container are never visited.
		If TypeOf ctl Is System.Windows.Forms.Panel Or TypeOf ctl Is System.Windows.Forms.GroupBox Or TypeOf ctl Is System.Windows.Forms.TabControl Or TypeOf ctl Is System.Windows.Forms.TabPage Then
			For Each ctf As System.Windows.Forms.Control In ctl.Controls
				set_control_value(ctf)
			Next ctf
			
		Else
			' Controls with no Tag, or with a Tag that is not an option object, are left
			' untouched. This includes controls whose Tag was set from a plain value.
			If ctl.Tag Is Nothing Then Exit Sub
			If Not TypeOf ctl.Tag Is AQTOptionBase Then Exit Sub
			opt = ctl.Tag
			If TypeOf ctl Is System.Windows.Forms.CheckBox Then
				' A CheckBox must carry a boolean option, because the Tag is cast to
				' AQTOptionBoolean here.
				CType(ctl, System.Windows.Forms.CheckBox).Checked = CType(opt, AQTOptionBoolean).value
			ElseIf TypeOf ctl Is System.Windows.Forms.TextBox Then 
				' TextBoxes and ComboBoxes both show the string form, so integer options appear as
				' text.
				ctl.Text = opt.valueS
			ElseIf TypeOf ctl Is System.Windows.Forms.ComboBox Then 
				ctl.Text = opt.valueS
			End If
			' Locking only ever disables the control. An unlocked option does not re-enable a
			' control that was disabled by other code.
			If opt.locked Then
				ctl.Enabled = False
			End If
		End If
		
		
	End Sub
	''' <summary>
	''' Uses the same walk as set_control_value, but shows each option's name as the control's
	''' tooltip. This lets the user match a control to its stored setting.
	''' </summary>
	Private Sub set_control_name(ByVal ctl As System.Windows.Forms.Control)
		
		Dim opt As AQTOptionBase
		If TypeOf ctl Is System.Windows.Forms.Panel Or TypeOf ctl Is System.Windows.Forms.GroupBox Or TypeOf ctl Is System.Windows.Forms.TabControl Or TypeOf ctl Is System.Windows.Forms.TabPage Then
			For Each ctf As System.Windows.Forms.Control In ctl.Controls
				set_control_name(ctf)
			Next ctf
		Else
			If ctl.Tag Is Nothing Then Exit Sub
			If Not TypeOf ctl.Tag Is AQTOptionBase Then Exit Sub
			opt = ctl.Tag
			ToolTip1.SetToolTip(ctl, opt.name)
		End If
		
	End Sub
	''' <summary>
	''' Writes control contents back into the options, walking the same containers as
	''' set_control_value.
	''' </summary>
	Private Sub save_control_value(ByVal ctl As System.Windows.Forms.Control)
		
		If TypeOf ctl Is System.Windows.Forms.Panel Or TypeOf ctl Is System.Windows.Forms.GroupBox Or TypeOf ctl Is System.Windows.Forms.TabControl Or TypeOf ctl Is System.Windows.Forms.TabPage Then
			For Each ctf As System.Windows.Forms.Control In ctl.Controls
				save_control_value(ctf)
			Next ctf
		Else
			If ctl.Tag Is Nothing Then Exit Sub
			' Disabled controls are skipped before the type check. That covers both locked options
			' and controls disabled by dependency rules such as set_audit_enabled, so a greyed-out
			' field keeps its previous stored value.
			If Not ctl.Enabled Then Exit Sub
			If Not TypeOf ctl.Tag Is AQTOptionBase Then Exit Sub
            If TypeOf ctl Is System.Windows.Forms.CheckBox Then
                CType(ctl.Tag, AQTOptionBoolean).value = CType(ctl, System.Windows.Forms.CheckBox).Checked
            ElseIf TypeOf ctl Is System.Windows.Forms.TextBox Then
                ' The string form is always stored first. When the option is an AQTOptionInteger,
                ' SetValue is then called with the same text as well.
                CType(ctl.Tag, AQTOptionBase).valueS = ctl.Text
                If TypeOf ctl.Tag Is AQTOptionInteger Then
                    CType(ctl.Tag, AQTOptionInteger).SetValue(ctl.Text)
                End If
            ElseIf TypeOf ctl Is System.Windows.Forms.ComboBox Then
                CType(ctl.Tag, AQTOptionBase).valueS = ctl.Text
            End If
		End If
		
	End Sub
	''' <summary>
	''' Overloads are picked at compile time from the option's type. Unlike set_control_value, they
	''' also re-enable the control when the option is not locked.
	''' </summary>
	Private Sub set_textbox_value(ByVal txt As System.Windows.Forms.TextBox, ByVal opt As AQTOptionString)
		
		txt.Text = opt.value
		txt.Enabled = Not opt.locked
		
	End Sub
	
	Private Sub set_textbox_value(ByVal txt As System.Windows.Forms.TextBox, ByVal opt As AQTOptionInteger)
		
		txt.Text = opt.value.ToString
		txt.Enabled = Not opt.locked
		
	End Sub
	
	Private Sub set_checkbox_value(ByVal chk As System.Windows.Forms.CheckBox, ByVal opt As AQTOptionBoolean)
		
		chk.Checked = opt.value
		chk.Enabled = Not opt.locked
		
	End Sub
	Private Sub set_combo_value(ByVal cmb As System.Windows.Forms.ComboBox, ByVal opt As AQTOptionBoolean)
		
		' With Option Strict Off, the Boolean value is turned into its string form to fill the
		' combo text.
		cmb.Text = opt.value
		cmb.Enabled = Not opt.locked
		
	End Sub
	''' <summary>
	''' Shows the options panel for the tree node that was clicked. The node's Name is matched
	''' against each panel's Tag, and the panel is laid out to the right of the tree view.
	''' </summary>
	Private Sub nodeclick(ByRef nodeclicked As System.Windows.Forms.TreeNode)
		On Error GoTo ErrHandler
		
		Dim pan As System.Windows.Forms.Panel = Nothing
		Dim nodename As String

        nodename = nodeclicked.Name
        ' The root node is named "opt" but shares the "gen" panel, so clicking the root shows the
        ' general options.
        If nodename = "opt" Then nodename = "gen"

		
		' The caption label sits level with the top of the tree and 5 pixels to the right of it.
		' The panel is then sized relative to the caption.
		lblcaption.Top = Me.tvopt.Top
		lblcaption.Left = Me.tvopt.Left + Me.tvopt.Width + 5
		
        ' These controls are hidden before a panel is shown, so only the chosen panel stays
        ' visible.
        tc.Visible = False
        pict1393.Visible = False
        pict1429.Visible = False
        picc1429.Visible = False
        pict1517.Visible = False
        pict1611.Visible = False
        chkdisplaybutt.Visible = True

        For Each ct As System.Windows.Forms.Panel In panels
            ' Panels tagged "bot" are shown for every node. pan ends up as the last panel in the
            ' panels order that matches either tag.
            If ct.Tag = nodename Or ct.Tag = "bot" Then
                pan = ct
                ct.Visible = True
            Else
                ct.Visible = False
            End If
        Next ct

        ' The caption gets three leading spaces. For a child node it reads "Parent > Child": a
        ' node "Fonts" under "Display" gives "   Display > Fonts".
        lblcaption.Text = "   " & nodeclicked.Text
        If nodeclicked.Parent IsNot Nothing Then
            lblcaption.Text = "   " & nodeclicked.Parent.Text & " > " & nodeclicked.Text
        End If

        If pan IsNot Nothing Then
            ' The panel fills the area below the caption. It has the caption's width and the
            ' tree's height minus the caption's height, so its bottom lines up with the tree.
            pan.Top = lblcaption.Top + lblcaption.Height
            pan.BorderStyle = BorderStyle.FixedSingle
            pan.Left = lblcaption.Left
            pan.Height = tvopt.Height - lblcaption.Height
            pan.Width = lblcaption.Width
            ' Making the form the panel's parent lets it be placed in form coordinates, whatever
            ' container it sat in before.
            pan.Parent = Me
            pan.Visible = True
            pan.AutoSize = False
            pan.AutoScroll = True
            pan.BackColor = System.Drawing.Color.White
        End If

        ' Stores the panel now on show so other code in the form can refer to it.
        panel_being_displayed = pan

        ' The UseSystemColors option swaps the default white background for the system window
        ' colour.
        If opt.UseSystemColors.value Then
            pan.BackColor = System.Drawing.SystemColors.Window
        Else
            pan.BackColor = System.Drawing.Color.White
        End If

        ' current_opt is taken from the digits after the fourth character of the panel name and
        ' defaults to 30. For example "pict1429" gives Mid(...,5) = "1429", so current_opt is
        ' 1429. A name whose tail is not numeric leaves it at 30.
        current_opt = 30
        Dim op As String
        op = Mid(pan.Name, 5)
        If IsNumeric(op) Then current_opt = CShort(Val(op))
		
		Exit Sub
		
ErrHandler: 
		' Any error in the routine is reported through err_msg_simple under the name "nodeclick"
		' and is not raised again.
		err_msg_simple("nodeclick", Err.Description, "")
	End Sub
	Private Sub reset_colinfo()
		
		' Clears the database name in entries 1 to 4 of tabinfo. Entry 0, if present, is left
		' untouched.
		For i As Short = 1 To 4
			tabinfo(i).dbname = ""
		Next i
		
	End Sub
	
	Private Sub unused_save_file_locations()
		
	End Sub
	Private Sub save_hist_changes()
		
		' Passes the history settings on to get_options_hist.
		Call get_options_hist()
		
	End Sub
	''' <summary>
	''' Saves the colour and style options for one syntax element, based on the item name chosen in
	''' lstsyntc.
	''' </summary>
	Private Sub save_syntax_changes(ByVal syntaxid As String)
		
		' Errors raised in save_colors are ignored, and ed_options_changed is still set at the
		' end.
		On Error Resume Next
		' formload is True while setup_synt fills the controls. This stops the values it puts in
		' from being saved back as user edits.
		If formload Then Exit Sub
		' The case strings must match the item text that setup_synt adds to lstsyntc. An unknown
		' id saves nothing but still marks the options as changed.
		Select Case syntaxid
			Case "Text"
				Call save_colors(opt.SQL_Text_ForeColor, opt.SQL_Text_BackColor, opt.SQL_Text_Bold, opt.SQL_Text_Italic)
			Case "KeyWord"
				Call save_colors(opt.SQL_Keyword_ForeColor, opt.SQL_Keyword_BackColor, opt.SQL_Keyword_Bold, opt.SQL_Keyword_Italic)
			Case "Comment"
				Call save_colors(opt.SQL_Comment_ForeColor, opt.SQL_Comment_BackColor, opt.SQL_Comment_Bold, opt.SQL_Comment_Italic)
			Case "String"
				Call save_colors(opt.SQL_String_ForeColor, opt.SQL_String_BackColor, opt.SQL_String_Bold, opt.SQL_String_Italic)
			Case "Number"
				Call save_colors(opt.SQL_Number_ForeColor, opt.SQL_Number_BackColor, opt.SQL_Number_Bold, opt.SQL_Number_Italic)
			Case "Operator"
				Call save_colors(opt.SQL_Operator_ForeColor, opt.SQL_Operator_BackColor, opt.SQL_Operator_Bold, opt.SQL_Operator_Italic)
			Case "Column"
				Call save_colors(opt.SQL_Col_ForeColor, opt.SQL_Col_BackColor, opt.SQL_Col_Bold, opt.SQL_Col_Italic)
			Case "Table"
				Call save_colors(opt.SQL_Tab_ForeColor, opt.SQL_Tab_BackColor, opt.SQL_Tab_Bold, opt.SQL_Tab_Italic)
		End Select
		ed_options_changed = True
	End Sub
	
	''' <summary>
	''' Applies the chain of dependencies between the audit controls, then lets locks override it.
	''' Result auditing needs selection auditing checked, row count needs result auditing checked,
	''' and the width field follows the row field.
	''' </summary>
	Private Sub set_audit_enabled()
		
		chkaudq.Enabled = (chkauds.CheckState = System.Windows.Forms.CheckState.Checked) And Not opt.audit_results.locked
		' txtaudrow follows chkaudq's check state, not whether chkaudq is enabled. So unchecking
		' chkauds disables chkaudq but does not by itself change txtaudrow.
		txtaudrow.Enabled = (chkaudq.CheckState = System.Windows.Forms.CheckState.Checked) And Not opt.audit_rows.locked
		txtaudcols.Enabled = txtaudrow.Enabled And Not opt.audit_Width.locked
		
	End Sub
	''' <summary>
	''' Fills the syntax element list and loads the editor font and tab settings into the syntax
	''' controls. formload is held True while it does this.
	''' </summary>
	Public Sub setup_synt()
		
        ' The order and text of these items must match the cases in save_syntax_changes.
        lstsyntc.Items.Clear()
        lstsyntc.Items.Add("Text")
        lstsyntc.Items.Add("KeyWord")
        lstsyntc.Items.Add("Comment")
        lstsyntc.Items.Add("String")
        lstsyntc.Items.Add("Number")
        lstsyntc.Items.Add("Operator")
        lstsyntc.Items.Add("Column")
        lstsyntc.Items.Add("Table")
        chksyntcol.Visible = True

        lstsyntc.SelectedIndex = 0
		formload = True
		txtsynfont.Text = Module1.sql_fontname
		txtsynfs.Text = CStr(Module1.sql_fontsize)
		' IIf yields 1 or 0, which the CheckState assignment takes as Checked or Unchecked.
		chksynmbold.CheckState = IIf(Module1.sql_fontbold, 1, 0)
		' The tab check box and tab size set here from Module1 are overwritten a few lines below
		' with the option values.
		chksynttab.CheckState = CInt(Module1.syntax_tabs)
		txtsynts.Text = CStr(Module1.syntax_numtabs)
		' Auto-indent is on only when the option value equals exactly 1. Any other value leaves
		' the box unchecked.
		If opt.SQL_AutoIndent.value = 1 Then
            chksynti.CheckState = System.Windows.Forms.CheckState.Checked
		Else
            chksynti.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        chksynttab.Checked = opt.SQL_UseTabs.value
        txtsynts.Text = opt.SQL_TabSize.valueS
        ' Turns saving back on now that loading is done. Later changes made by the user reach
        ' save_syntax_changes.
        formload = False
		
	End Sub
    Private Sub signon_msg()
        ' Intended for options that only take effect once the user next signs on to a database.
        MsgBox("Note: this option only comes into effect the next time you sign onto a database")
    End Sub
	Private Sub chkadmin_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkadmin.CheckStateChanged
		
		' Returns when chkadmin is disabled, for example by a locked option, so comallowc(2) keeps
		' its current state.
		If Not chkadmin.Enabled Then Exit Sub
		comallowc(2).Enabled = chkadmin.CheckState = System.Windows.Forms.CheckState.Checked
		
	End Sub
	
	Private Sub chkallows_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkallows.CheckStateChanged
		
		' Unlike chkadmin, this handler has no Enabled guard, so comallowc(0) always follows the
		' check state.
		comallowc(0).Enabled = chkallows.CheckState = System.Windows.Forms.CheckState.Checked
		
	End Sub
	
	Private Sub chkaudq_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkaudq.CheckStateChanged
		
		' Changing result auditing changes whether the row and width fields are editable.
		Call set_audit_enabled()
		
	End Sub
End Class
