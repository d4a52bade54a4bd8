Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms

Partial Friend Class dbagui
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Creates the floating table form for a query table and places it on the pictgui canvas.
	''' Positions cycle every 13 tables: X = querytabnum Mod 13, where X of 1–3 and 7–9 go in the
	''' top row and the rest in the second row. Example: querytabnum 15 gives X 2, top row, column
	''' 1, shift 1, so Left = (optsql_gui_width + 40) + 30 and Top = 30. A saved position line or
	''' the mouse-cascade option can override this layout.
	''' </summary>
	Private Sub newtab(ByRef tab As QTab, ByRef db As AQTDatabase, Optional ByVal tabnum As Integer = 0, Optional ByVal newtab_setpos As Boolean = False)

		On Error GoTo err_

		Dim work As dbaguitab
		Dim X As Short
		Dim y, w, wid, hgt As Integer
		Dim oldgss As Boolean
		Dim info_array(4) As String
		work = New dbaguitab
		' The setting-up flag is raised while the form is built and restored on both the normal
		' and the error exit, so the caller's value survives.
		oldgss = gui_setting_up
		gui_setting_up = True
		querytabnum = querytabnum + 1
		' Any non-zero tabnum wins over the table count.
		If tabnum Then
			querytabnum = tabnum
		Else
			querytabnum = QB.QTabs.Count
		End If
		X = querytabnum Mod 13
		' X of 0 (every thirteenth table) falls to the second row, and the Select leaves column at
		' 0.
		If (X >= 1 And X <= 3) Or (X >= 7 And X <= 9) Then
			y = 10
		Else
			y = optsql_gui_height + 20
		End If
		Dim column As Short
		Select Case X
			Case 1, 4
				column = 0
			Case 2, 5
				column = 1
			Case 3, 6
				column = 2
			Case 7, 10
				column = 3
			Case 8, 11
				column = 4
			Case 9, 12
				column = 5
		End Select
		Dim shift As Integer = Int(querytabnum / 13)
		w = column * (optsql_gui_width + 40) + 10 + shift * 20
		y = y + shift * 20
		hgt = optsql_gui_height
		wid = optsql_gui_width
		Dim col_line As String
		Dim recs_ret As Short
		' Stored layout lines are colon separated, as top:left:width:height, and each value is
		' divided by 15. For example, "1500:3000" gives Top 100 and Left 200, while width and
		' height keep the defaults.
		If Not queryinfo_line_coll Is Nothing Then
			If tabnum > 0 And tabnum <= queryinfo_line_coll.Count Then
				col_line = queryinfo_line_coll.Item(tabnum)
				recs_ret = splitup_line_simple(col_line, ":", 4, info_array)
				If recs_ret >= 1 Then y = Val(info_array(1)) / 15
				If recs_ret >= 2 Then w = Val(info_array(2)) / 15
				If recs_ret >= 3 Then wid = Val(info_array(3)) / 15
				If recs_ret >= 4 Then hgt = Val(info_array(4)) / 15
				' Top or left values below -100 are reset to 0.
				If y < -100 Then y = 0
				If w < -100 Then w = 0
			End If
		End If
		' Cascades new forms from the mouse point, 20 down and 12 across for each table past
		' newtab_querytabnum.
		If newtab_setpos Then
			y = mousey + (querytabnum - newtab_querytabnum) * 20
			w = mousex + (querytabnum - newtab_querytabnum) * 12
		End If
		work.Top = y
		work.Left = w
		work.Width = wid
		work.Height = hgt
		tab.guitab = work
		' WinForms refuses to add a top-level form to another control's Controls, so TopLevel must
		' be cleared before the Add.
		work.TopLevel = False
		pictgui.Controls.Add(work)
		work.set_tabname(tab.formatted_name, tab.tabname_quoted, tab.Correl, Qopt.show_correl_first)
		With work
			.set_info(Me, tab)
			' db and QB must be assigned before loadform, which runs last in this block.
			.db = db
			.QB = QB
			.loadform()
			.Visible = True
			.BringToFront()
		End With
		dbagui_seltab = tab
		gui_setting_up = oldgss
		' The canvas is resized after the new form is placed so that its bounds take the form in.
		SetCanvasSize()
		resize_gui()
		Exit Sub
err_: 
		gui_setting_up = oldgss
		err_msg_simple("gui_newtab", Err.Description)
	End Sub

	''' <summary>
	''' Adds the column to the query's expressions, marks the tables as changed and regenerates the
	''' SQL.
	''' </summary>
	Public Sub set_col_include(ByVal tabcol As QTabCol)
		addto_colexpressions(db, tabcol)
		opt_chgtabs = True
		gensql(db)
	End Sub

	''' <summary>
	''' Clears the column's insql flag, even when no query column refers to it.
	''' </summary>
	Public Sub set_col_exclude(ByVal tabcol As QTabCol)
		'remove column from current query
		Dim qcol As QCol
		Dim qcol2 As QCol
		On Error GoTo sce
		tabcol.insql = False
		' Walks backwards so that Remove by index does not shift entries still to be visited. Only
		' the first match is removed, because of Exit For.
		For w As Short = QB.QCols.Count To 1 Step -1
			qcol = QB.QCols.Item(w)
			If qcol.TabCol Is tabcol Then
				QB.QCols.Remove(w)
				' Closes the gap in sort numbering. For example, removing sort 2 turns later
				' columns 3 and 4 into 2 and 3. The group numbering is handled the same way below.
				If qcol.SortOrder > 0 Then
					For Each qcol2 In QB.QCols
						If qcol2.SortOrder > qcol.SortOrder Then qcol2.SortOrder = qcol2.SortOrder - 1
					Next 
				End If

				If qcol.GroupOrder > 0 Then
					For Each qcol2 In QB.QCols
						If qcol2.GroupOrder > qcol.GroupOrder Then qcol2.GroupOrder = qcol2.GroupOrder - 1
					Next 
				End If
				build_colgrid()
				opt_chgtabs = True
				gensql(db)
				Exit For
			End If
		Next 
		Exit Sub
sce: 
		err_msg_simple("sce", Err.Description)
	End Sub

	Public Sub resize_gui()

		On Error Resume Next
		' Places the sc panel 5 pixels below the toolbar ts and stretches it to 10 pixels above
		' the status area. Resume Next skips any step that fails.
		sc.Top = ts.Top + ts.Height + 5
		sc.Height = statmsgp.Top - sc.Top - 10

		' Only tab indexes 1 and 3 have their own resize. resize_where has no body, so index 3 has
		' no effect.
		Select Case sstab.SelectedIndex
			Case 1
				resize_tablist()
			Case 3
				resize_where()
		End Select

	End Sub

	''' <summary>
	''' Sets each list entry's check mark from its column's insql flag. The lstcols_loading flag is
	''' raised for the loop and lowered on both exits. Items are 0-based, hence X - 1.
	''' </summary>
	Public Sub set_tabcols_sel()
		On Error GoTo sts
		lstcols_loading = True
		Dim litem As ListItemObj
		Dim X As Short
		Dim tabcol As QTabCol
		For X = 1 To lstcols.Items.Count
			litem = lstcols.Items(X - 1)
			tabcol = litem.Data
			lstcols.SetItemChecked(X - 1, tabcol.insql)
		Next
		lstcols_loading = False
		Exit Sub
sts: 
		lstcols_loading = False
		err_msg_simple("sts", Err.Description)
	End Sub

	Public Sub set_where_buttons()
		On Error Resume Next
		Dim valu As Boolean
		' Modify and delete are enabled only while the filter grid has rows.
		valu = xgwhere.DataRows.Count > 0
		comwmod.Enabled = valu
		comwdel.Enabled = valu
	End Sub

	Public Sub setjbut()
		On Error Resume Next
		' Join edit and delete depend only on whether a join is selected.
		commodjoin.Enabled = Not selectedjoin Is Nothing
		comjdel.Enabled = Not selectedjoin Is Nothing
	End Sub

	''' <summary>
	''' Builds the hover text for a column and passes it, with a line count, to do_screen_msg.
	''' Nothing is shown unless showhelper is set. Only the first filter on this column is reported.
	''' </summary>
	Public Sub do_showhelper(ByRef tab As QTab, ByRef tabcol As QTabCol)
		Dim X As Short
		Dim qwhere As QWhere
		Dim acol As QCol
		Dim wclause As String
		Dim msg As String
		Dim numlines As Short
		Dim sh_str As String

		On Error GoTo err_
		If showhelper = False Then Exit Sub
		wclause = ""
		For Each qwhere In QB.QWheres
			If qwhere.tabcol Is tabcol Then
				wclause = qwhere.GenWhereClause()
				Exit For
			End If
		Next 
		msg = tab.tabname_quoted & vbCrLf
		If Len(tab.Correl) > 0 Then
			msg = msg & tab.Correl & vbCrLf
			' The count covers the name line, the optional correlation line and the dash line: 3
			' with a correlation, 2 without.
			numlines = 3
		Else
			numlines = 2
		End If
		msg = msg & New String("-"c, 35) & vbCrLf
		msg = msg & tabcol.Colname & vbCrLf & tabcol.coltype
		numlines = numlines + 2
		If Len(Trim(tabcol.coldesc)) > 0 Then
			' Line breaks are stripped so the description stays on one line, and it is cut to 50
			' characters.
			sh_str = Replace(tabcol.coldesc, vbCr, "")
			sh_str = Replace(sh_str, vbLf, "")
			msg = msg & vbCrLf & strLeft(sh_str, 50)
			numlines = numlines + 1
		End If
		If tabcol.insql Then
			msg = msg & vbCrLf & New String("-"c, 35)
			numlines = numlines + 2
			X = 0
			For Each acol In QB.QCols
				' X is the 1-based position of the column among QB.QCols.
				X = X + 1
				If acol.TabCol Is tabcol Then
					msg = msg & vbCrLf & "The column is included in the query at position " & CStr(X)
					If Len(acol.asname) > 0 Then
						msg = msg & vbCrLf & "Display name: " & acol.asname
						numlines = numlines + 1
					End If
					If Len(acol.Func) > 0 Then
						msg = msg & vbCrLf & "Column function: " & acol.Func
						numlines = numlines + 1
					End If
					If acol.SortOrder > 0 Then
						msg = msg & vbCrLf & "Order Position: " & CStr(acol.SortOrder) & IIf(acol.SortAsc, "+", "-")
						numlines = numlines + 1
					End If
					If acol.GroupOrder > 0 Then
						msg = msg & vbCrLf & "Group Position: " & CStr(acol.GroupOrder)
						numlines = numlines + 1
					End If
					Exit For
				End If
			Next 
		Else
			msg = msg & vbCrLf & "The column is not included in the query"
			numlines = numlines + 1
		End If

		If Len(wclause) > 0 Then
			msg = msg & vbCrLf & "-----------------------------------"
			msg = msg & vbCrLf & "Filter: " & wclause
			numlines = numlines + 2
		End If
		do_screen_msg(msg, Me, 50, numlines)

		On Error Resume Next
		Exit Sub
err_: 
		err_msg_simple("txtcol_mousemove", Err.Description)
	End Sub

	Public Sub show_toolbar()
		On Error Resume Next
		' Rebuilds the toolbar from the saved layout for toolbar_id, falling back to
		' default_toollist.
		toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption)
		setup_toolbar_ts(ts, toolbar_id, toollist, showcaption)

		'abortbutton, which the ability to disable it when not required
		ts.Items.Item("stop").Enabled = False

		'Display Window
		butt_setchecked(ts, "viewg", DisplayQueryResultsOnThisWindow)
		' When export is disabled for this database, it is hidden in both the toolbar and the
		' menu.
		butt_setvis(ts, "export", Not opt.DisableExport(db))
		menexport.Visible = Not opt.DisableExport(db)
		' The maximum-rows button is enabled only when IsLicensed returns true.
		butt_setenabled(ts, "mrows", IsLicensed())
		LoadMaxrowsItems(ts)


		SetUnionButts(QBAll_current)

		load_dbs_list()

		Call SetRunDB()

		' The stop button, left disabled above, is kept in abortbutton.
		abortbutton = ts.Items.Item("stop")

		resize_gui()

	End Sub

    ''' <summary>
    ''' Saves the query under queryname, with get_tabpos(False) put before the SQL text.
    ''' CanSaveQuery can veto the save. On success, the modified flag is cleared, the saved SQL
    ''' becomes the baseline, and querytime is read back from the file. The saved message needs both
    ''' opt.showsaved and showmsg.
    ''' </summary>
    Sub sql_query_save(ByRef queryname As String, ByRef s As String, Optional ByRef showmsg As Boolean = True)
        Dim queryok As Boolean
        On Error GoTo sqs
        dbasave_fname = queryname
        If Not CanSaveQuery(dbasave_fname, showmsg) Then Exit Sub
        Dim wstr As String = get_tabpos(False) & s
        If query_save(dbasave_fname, querytime, wstr, True, False, opt.showsaved(db) And showmsg, queryok) Then
            sql_modified = False
            query_sql = savesql
            querytime = FileDateTimeS(dbasave_fname)
            set_caption()
            save_msg(dbasave_fname, queryok)
        End If
        Exit Sub
sqs:
        err_msg_simple("sqs", Err.Description)
    End Sub

    Public Sub resize_where()
    End Sub

    ''' <summary>
    ''' Stores the check state in Qopt.keyb, regenerates the SQL and copies sql_newsql into ec. It
    ''' exits while Qopt is Nothing.
    ''' </summary>
    Private Sub chkbkey_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkbkey.CheckStateChanged
        On Error GoTo 1
        If Qopt Is Nothing Then
            Exit Sub
        End If
        Qopt.keyb = chkbkey.CheckState
        gensql(db)
        ec.Text = sql_newsql
        Exit Sub
1:
        err_msg_simple("chkbkey", Err.Description)
    End Sub

    ''' <summary>
    ''' Unlike its neighbours, this one regenerates the SQL but does not refresh ec.
    ''' </summary>
    Private Sub chkbon_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkbon.CheckStateChanged
        On Error GoTo 1
        If Qopt Is Nothing Then
            Exit Sub
        End If
        Qopt.onb = chkbon.CheckState
        gensql(db)
        Exit Sub
1:
        err_msg_simple("chkbon", Err.Description)
    End Sub

    Private Sub chkbtab_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkbtab.CheckStateChanged
        On Error GoTo 1
        If Qopt Is Nothing Then
            Exit Sub
        End If
        Qopt.tabb = chkbtab.CheckState
        gensql(db)
        ec.Text = sql_newsql
        Exit Sub
1:
        err_msg_simple("chktab", Err.Description)
    End Sub

    Private Sub chkbwhere_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkbwhere.CheckStateChanged
        On Error GoTo 1
        If Qopt Is Nothing Then
            Exit Sub
        End If
        Qopt.whereb = chkbwhere.CheckState
        gensql(db)
        ec.Text = sql_newsql
        Exit Sub
1:
        err_msg_simple("chkbwhere", Err.Description)
    End Sub

    Private Sub chknewcols_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chknewcols.CheckStateChanged
        On Error GoTo 1
        ' Has no Qopt guard, so a Nothing Qopt reaches the error handler. The SQL is not
        ' regenerated.
        Qopt.newcols = (chknewcols.CheckState = System.Windows.Forms.CheckState.Checked)
        Exit Sub
1:
        err_msg_simple("chkncols", Err.Description)
    End Sub

    Private Sub chkqual_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkqual.CheckStateChanged
        On Error GoTo 1
        If Qopt Is Nothing Then
            Exit Sub
        End If
        Qopt.qual = (chkqual.CheckState = System.Windows.Forms.CheckState.Checked)
        gensql(db)
        Exit Sub
1:
        err_msg_simple("chkqual", Err.Description)
    End Sub

    Private Sub chkqualcase_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkqualcase.CheckStateChanged
        On Error GoTo 1
        If Qopt Is Nothing Then
            Exit Sub
        End If
        Qopt.qualcase = (chkqualcase.CheckState = System.Windows.Forms.CheckState.Checked)
        gensql(db)
        Exit Sub
1:
        err_msg_simple("chkqualc", Err.Description)
    End Sub

    Private Sub chksavepos_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chksavepos.CheckStateChanged
        On Error GoTo 1

        ' Also unguarded, and it only records the option.
        Qopt.savepos = chksavepos.CheckState = System.Windows.Forms.CheckState.Checked
        Exit Sub
1:
        err_msg_simple("chksavep", Err.Description)
    End Sub

    Private Sub chkselast_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkselast.CheckStateChanged
        On Error GoTo 1
        If Qopt Is Nothing Then
            Exit Sub
        End If
        Qopt.selast = chkselast.CheckState = System.Windows.Forms.CheckState.Checked
        gensql(db)
        Exit Sub
1:
        err_msg_simple("chkselast", Err.Description)
    End Sub

    Private Sub chksortcol_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chksortcol.CheckStateChanged
        On Error GoTo 1
        Qopt.sortcols = (chksortcol.CheckState = System.Windows.Forms.CheckState.Checked)
        ' Warns only when tables already exist and the form is not loading. The SQL is not
        ' regenerated here.
        If QB.QTabs.Count > 0 And formload = False Then
            MsgBox("You can get unpredictable results if you change this setting while you are building a query. It is recommended that you close and reopen the Query Builder window." & vbCrLf & "Before doing so, click on ""Save as Default Options"" to save your change to this setting.", MsgBoxStyle.Information)
        End If
        Exit Sub
1:
        err_msg_simple("chksortcol", Err.Description)
    End Sub

    Private Sub chkviewcol_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkviewcol.CheckStateChanged
        ' Has no error handler, so a failure in gensql propagates to the caller.
        QB.sql_gen_viewcols = chkviewcol.CheckState = System.Windows.Forms.CheckState.Checked
        gensql(db)
    End Sub

    Private Sub chkwnum_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkwnum.CheckStateChanged
        ' Rebuilds the filter text with numbering switched by chkwnum, then redraws.
        txtwhere.Text = QB.GenWhereText(db, chkwnum.Checked, 0)
        vwDraw()
    End Sub

    Private Sub cmbtabs_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmbtabs.SelectedIndexChanged
        On Error GoTo 1
        ' A SelectedIndex of -1 means nothing is selected.
        If cmbtabs.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim liobj As ListItemObj
        Dim tab As QTab
        liobj = cmbtabs.SelectedItem
        tab = liobj.Data
        ' The filter is cleared before the column list for the chosen table is rebuilt.
        txtcolfilter.Text = ""
        build_tabcols_list(tab)
        Exit Sub
1:
        err_msg_simple("cmbtabs", Err.Description)
    End Sub

    Private Sub comabort_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comabort.Click
        ' Only raises the shared abort flag.
        abort = True
    End Sub

    Private Sub comdef_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comdef.Click
        load_options()
        flash_caption(comdef)
    End Sub

    ''' <summary>
    ''' With no multi-selection, the current row is deleted. Otherwise, each selected row tagged
    ''' with a QCol is deleted.
    ''' </summary>
    Private Sub comdelcol_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comdelcol.Click
        On Error GoTo 1
        If xgcols.CurrentRow Is Nothing Then
            Exit Sub
        End If
        Dim qcol As QCol
        Dim dr As Xceed.Grid.DataRow
        Dim removerows As Collection = New Collection
        If xgcols.SelectedRows.Count = 0 Then
            qcol = xgcols.CurrentRow.Tag
            QB.DeleteCol(qcol)
            removerows.Add(xgcols.CurrentRow)
        Else
            For Each dr In xgcols.SelectedRows
                If TypeOf dr.Tag Is QCol Then
                    qcol = dr.Tag
                    QB.DeleteCol(qcol)
                    removerows.Add(dr)
                End If
            Next
        End If
        ' Rows are removed after the loop so that SelectedRows is not changed while it is being
        ' enumerated.
        For Each dr In removerows
            dr.Remove()
        Next
        ' Re-syncs the column check marks, since deleted columns are no longer in the query.
        set_tabcols_sel()
        gensql(db)
        ec.Text = sql_newsql
        Exit Sub
1:
        err_msg_simple("delcol", Err.Description)
    End Sub

    Private Sub comdeltab_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comdeltab.Click
        Dim work As dbaguitab
        On Error GoTo 1
        If xgtabs.CurrentRow Is Nothing Then
            Exit Sub
        End If
        If Not TypeOf xgtabs.CurrentRow.Tag Is QTab Then
            Exit Sub
        End If
        Dim tab As QTab = xgtabs.CurrentRow.Tag
        ' Removes the table from the query model, then closes its canvas form and any
        ' query-builder window attached to it.
        QB.DeleteTab(tab)
        work = tab.guitab
        If Not work Is Nothing Then
            work.Close()
        End If
        If Not tab.QBWindow Is Nothing Then
            'this is not working, and seems generally shaky. MS help confused
            tab.QBWindow.Close()
        End If
        ' The table, join and column grids are rebuilt from the model before the SQL is
        ' regenerated.
        opt_chgtabs = True
        build_tablist()
        build_joinlist()
        build_colgrid()
        gensql(db)
        ec.Text = sql_newsql
        num_tables_message()
        Exit Sub
1:
        err_msg_simple("comdelt", Err.Description)
    End Sub

    Private Sub comexpnew_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comexpnew.Click
        Dim comstr As String
        On Error GoTo 1
        Dim promptstr As String = "You use a table expression (also called an ""inline view"") when your data is to come from an SQL statement, rather than from a Table." & vbCrLf & "Enter a valid SQL Select statement in this textbox, or hit Cancel."
        txtdetail = promptstr
        dbatxtdetail.Text = "New Table Expression"

        dbatxtdetail.ShowDialog()
        ' The text is accepted only when it is non-empty and differs from the prompt placed in the
        ' box.
        If txtdetail <> "" And txtdetail <> promptstr Then
            comstr = "(" & txtdetail & ")"
            ' Test-loads the columns of the parenthesised SELECT. A result of 0, or a tabinfo
            ' entry with no columns, rejects the expression.
            Dim recs_ret As Short = get_colinfo(db, comstr, "", "", "", "", "", statmsg, comabort, False, False, False, "", Nothing, False, "T", True, "", False)
            If recs_ret = 0 OrElse tabinfo(recs_ret).cols.Count = 0 Then
                MsgBox("Your SQL is not valid. Table Expression will not be added" & vbCrLf & last_result)
                Exit Sub
            End If
            ' The new table gets a canvas form with the default layout.
            sql_newtab = QB.AddTable(db, comstr, True)
            newtab(sql_newtab, db)
            opt_chgtabs = True
            build_tablist()
            gensql(db)
        End If
        Exit Sub
1:
        err_msg_simple("comexpn", Err.Description)
    End Sub

    Private Sub comexpr_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comexpr.Click
        Dim tstr As String
        Dim qtab As QTab
        Dim work As dbaguitab
        On Error GoTo 1
        If xgtabs.CurrentRow Is Nothing Then
            Exit Sub
        End If
        qtab = xgtabs.CurrentRow.Tag
        If qtab Is Nothing Then Exit Sub
        If Not qtab.IsExpression Then Exit Sub
        tstr = qtab.Expression
        txtdetail = tstr
        dbatxtdetail.Text = "Edit Table Expression"
        dbatxtdetail.ShowDialog()
        ' Acts only when the text changed. It re-derives the columns and applies WITH aliases if
        ' the query uses them.
        If tstr <> txtdetail Then
            qtab.Expression = txtdetail
            qtab.RedoCols()
            If QB.IsWith Then qtab.ApplyWithAliases()
            ' An expression with no columns is reverted: the old text is stored in parentheses and
            ' the columns are derived again.
            If qtab.Cols.Count = 0 Then
                MsgBox("Warning: Expression not changed as is not valid" & vbCrLf & last_result)
                qtab.Expression = "(" & tstr & ")"
                qtab.RedoCols()
                Exit Sub
            End If
            ' A table with a query-builder window is refreshed through setgui. Otherwise, the grid
            ' name and the canvas form are refreshed, and then the SQL.
            If Not qtab.QBWindow Is Nothing Then
                qtab.QBWindow.setgui(db, txtdetail, 0, Nothing, False)
            Else
                Dim wxgtabs As Xceed.Grid.DataRow = xgtabs.CurrentRow
                wxgtabs.Cells(0).Value = qtab.TabName
                work = qtab.guitab
                If work Is Nothing Then
                    Exit Sub
                End If
                work.set_info(Me, qtab)
                work.loadform()
                gensql(db)
            End If

        End If
        Exit Sub
1:
        err_msg_simple("comexpr", Err.Description)
    End Sub

    Private Sub comgroupexp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _comgroupexp_1.Click
        show_help(230, Me)
    End Sub

    ''' <summary>
    ''' Takes the join from the current row, deletes it and clears the selection. The setjbut call
    ''' at the end then disables the join buttons.
    ''' </summary>
    Private Sub comjdel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comjdel.Click
        On Error GoTo 1
        If xgjoins.CurrentRow Is Nothing Then Exit Sub
        selectedjoin = xgjoins.CurrentRow.Tag
        QB.DeleteJoin(selectedjoin)
        selectedjoin = Nothing
        build_joinlist()
        gensql(db)
        ec.Text = sql_newsql
        setjbut()
        Exit Sub
1:
        err_msg_simple("comjdet", Err.Description)
    End Sub

End Class
