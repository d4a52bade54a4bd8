' Event handlers for an SQL editor form. Clicks on the keyword, value and table lists either paste
' text into the editor through do_paste_Net or load a table's columns into lstcol. Menu items
' build analysis queries (value frequencies, distinct counts, duplicates) against the selected
' table dbasql_tab and pass them to do_sql. Other menu items run transactions, open related
' dialogs, copy text or grid selections, and toggle form options. The query builders depend on an
' order of calls: check_database and check_dbasql_tab must pass first, then get_tlist fills the
' shared tlist with the selected columns. State shared between handlers includes db, dbasql_tab,
' tlist, lastinsert, cols_sorted and showdata.
Option Strict Off
#Disable Warning BC42016
#Disable Warning BC42016
#Disable Warning BC42016
#Disable Warning BC42016
#Disable Warning BC42016
#Disable Warning BC42016
#Disable Warning BC42016
Imports VB = Microsoft.VisualBasic

Imports System.Windows.Forms
Imports System
Imports Xceed.Grid

Partial Friend Class dbasql
	Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "
#End Region 


    ''' <summary>
    ''' Fires on Click, not on selection change. The entry's text is pasted, and lastinsert records
    ''' whether it ends in an open parenthesis. For example, "count(" sets lastinsert to "(" while
    ''' "SELECT" leaves it empty.
    ''' </summary>
    Private Sub lstsql_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstsql.Click
        Dim sqltext As String = lstsql.Text
        do_paste_Net(sqltext, True)
        lastinsert = ""
        ' The length test keeps Substring(Length - 1) in range for empty text, and it also skips
        ' one-character entries, so an entry that is just "(" leaves lastinsert empty.
        If lstsql.Text.Length > 1 Then
            If lstsql.Text.Substring(lstsql.Text.Length - 1) = "(" Then
                lastinsert = "("
            End If
        End If
        listbox_message()
    End Sub
	Private Sub lstsql_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)

        ' Integer division turns WinForms flag values into small numbers: MouseButtons.Left
        ' (&H100000) gives 1, Right (&H200000) gives 2 and Middle (&H400000) gives 4. Likewise
        ' Shift, Control and Alt in ModifierKeys give 1, 2 and 4.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If Button = 2 Then
           
        End If

	End Sub
	Private Sub lstsql_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
		
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		' The hint is written only while dbtrans is False, so the label is left unchanged in
		' transaction mode.
		If Not dbtrans Then
			Label2.Text = "Click to add to your SQL. You can edit the Keywords with File>Edit Keywords"
		End If
	End Sub
	
	Private Sub lstsynt_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
		
	End Sub
	Private Sub lstsynt_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
		
	End Sub
	
    Private Sub lsttab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsttab.SelectedIndexChanged

        ' Null selections and items that are not QTab objects are ignored before the cast. If no
        ' columns come back, lstcol is cleared so the previous table's columns do not stay listed.
        If lsttab.SelectedItem Is Nothing Then Exit Sub
        If TypeOf lsttab.SelectedItem Is QTab = False Then Exit Sub

        Dim tab As QTab
        tab = CType(lsttab.SelectedItem, QTab)
        change_table(tab, tab.Correl)
        If get_cols_for_table(tab) = False Then
            lstcol.Items.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the table has at least one column, which is then loaded into lstcol.
    ''' always_get forces RedoCols to rebuild the column list first. The table toolbar buttons are
    ''' enabled even when no columns are found.
    ''' </summary>
    Private Function get_cols_for_table(ByRef tab As QTab, Optional ByRef always_get As Boolean = False) As Boolean
        get_cols_for_table = False
        If tab Is Nothing Then Exit Function
        If always_get = True Then tab.RedoCols()
        butt_setenabled(Me.ts, "table", True)
        If tab.Cols.Count = 0 Then
            ' The table's own ColinfoErr text is preferred over the generic message, so a lookup
            ' failure shows its real cause in the status bar.
            If VB.Len(tab.ColinfoErr) > 0 Then
                Me.statsql.Text = tab.ColinfoErr

            Else
                Me.statsql.Text = "Could not find the columns for table " & tab.tabname_quoted
            End If
        Else
            statsql.Text = "Column list for " & tab.tabname_quoted & " loaded"
            loadcollist(tab, "")
            get_cols_for_table = True
        End If
    End Function
    Private Sub lstval_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstval.Click

        ' Resume Next lets a failure in any formatting call continue to the paste with whatever
        ' val_val holds at that point.
        On Error Resume Next

        Dim val_val As String


        Dim val_type As Short
        ' When lstvaltype is "C", the list text is pasted unchanged. Otherwise the column type of
        ' the value list is mapped with col_type_rev and the text is formatted as a literal for
        ' this database.
        If lstvaltype = "C" Then
            val_val = lstval.Text
            val_type = 1
        Else
            val_type = col_type_rev(db.db_group, getvals_column_type)
            val_val = format_literal(db, lstval.Text, val_type, 0)
        End If
        ' A formatted value of "Null" becomes "IS NULL" so it fits a WHERE condition. The date
        ' checkbox applies only to values that are not null, and it reformats the raw list text
        ' rather than the literal.
        If val_val = "Null" Then
            val_val = "IS NULL"
        Else
            If chktdate.Visible And chktdate.Checked Then
                val_val = format_date_todate(getvals_column_type, db, lstval.Text, True)
            End If
        End If
        do_paste_Net(val_val, True)
        lastinsert = ""
    End Sub
	Private Sub lstval_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
		
		If Not dbtrans Then
			Label2.Text = "Click to add the value to your SQL"
		End If
	End Sub
    ''' <summary>
    ''' Builds a frequency query over the selected columns. For example, tlist "a, b" on table T
    ''' gives: Select a, b, count(*) as &lt;quoted count&gt; from T Group by a, b order by a, b. Any
    ''' exception is swallowed without a message.
    ''' </summary>
    Public Sub menanal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menanal.Click
        Dim s As String

        Dim always_get As Boolean
        Try
            If Not check_database() Then Exit Sub
            If Not check_dbasql_tab() Then Exit Sub
            always_get = False
            get_tlist(always_get)
            If tlist = "" Then
                MsgBox("Select a column first")
                Exit Sub
            End If
            s = "Select " & tlist & ", count(*) as " & db.dbms_char_left & "count" & db.dbms_char_right & " from " & dbasql_tab.tabname_quoted & " Group by " & tlist & " order by " & tlist

            ' Appends DB2's " with UR" clause when both db2type and the uncommitted-read option
            ' hold for this connection.
            If (db.db2type And opt.uncommitted_read.Item(db)) Then
                s = s & " with UR"
            End If
            do_sql(s, "S", "", "", True)
        Catch ex As Exception


        End Try
    End Sub
	
	''' <summary>
	''' Opens a new SQL form from dbamdi. With the sqlclear option it starts empty; otherwise it
	''' receives this editor's text and, if a table is selected, that table's quoted name, schema
	''' and name. This window's position is saved before the new form appears.
	''' </summary>
	Public Sub menanother_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menanother.Click
		
        Dim dbsql As dbasql
        Try
            If Not IsLicensed Then
                MsgBox(unreg)
                Exit Sub
            End If
            save_toolbar_position()

            window_savepos_simple(Me, 2, 6, , , )

            dbsql = dbamdi.getsqlform(True, True)

            If (opt.sqlclear(db)) Then
                dbsql.setvars("", db, "", "", "", "", "", False, , True)
            Else
                If dbasql_tab IsNot Nothing Then
                    dbsql.setvars(ec.Text, db, dbasql_tab.tabname_quoted, dbasql_tab.Schema, dbasql_tab.tname, "", "")
                Else
                    dbsql.setvars(ec.Text, db, "", "", "", "", "")
                End If
            End If

            dbsql.Show()
            dbsql.Activate()
        Catch ex As Exception
            err_msg_simple("dbasql_new > menanother: ", ex.Message)
        End Try

    End Sub
    Public Sub save_toolbar_position()
    End Sub
	''' <summary>
	''' A non-empty return from db_trans means the transaction could not start, and the shared
	''' errmsg is shown. On success only Commit and Rollback stay enabled, so Begin cannot be chosen
	''' twice before the transaction ends.
	''' </summary>
	Private Sub menbegin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menbegin.Click
		On Error GoTo err_begin
		If Not check_database() Then Exit Sub
        If Len(db_trans(db, True, True)) > 0 Then

			MsgBox(errmsg)
			Exit Sub
		End If
		
		mencom.Enabled = True
		menroll.Enabled = True
		menbegin.Enabled = False
		
        MsgBox("System put into Transaction mode." & Chr(13) & "Changes will not be committed until Commit or Rollback is selected.")

		setmode()
		
		Exit Sub
err_begin: 
		
        err_msg_simple("BeginTran", Err.Description)
	End Sub
	
	Private Sub menbook_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menbook.Click
		
        Me.ec.BookmarkToggle()

	End Sub
	
	Private Sub mencellsum_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

	End Sub
	
    Private Sub menclear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' check_file_save returning True cancels the clear. Otherwise the editor text and the
        ' query name and time are both reset.
        If check_file_save() Then Exit Sub
        set_edit_control_text("")
        set_query("", "")



    End Sub
	''' <summary>
	''' Resolves a table name into creator c and table t, then loads its columns into a tabinfo slot
	''' whose index is left in slotno. split_tabname runs only when neither c nor t is given. A
	''' missing creator defaults to dbms_user when dbms_owner is set: upper-cased when casenames is
	''' 1, lower-cased when it is 2, unchanged otherwise.
	''' </summary>
	Private Sub unused_getcols(ByRef Tname As String, Optional ByRef c As String = "", Optional ByRef t As String = "", Optional ByRef always_get As Boolean = False)
		
		Dim need_cname As Boolean
		Dim errormsg As String

		On Error GoTo err_getcols
		Dim bad_slot As Boolean
		Dim is_num As Boolean
		
		slotno = 0
		errormsg = ""

		If db Is Nothing Then
			Exit Sub
		End If
		' A name starting with "(" skips both the name splitting and the creator defaulting and
		' goes straight to get_colinfo.
		is_num = (VB.Left(Tname, 1) = "(")

        If is_num Then
            
        Else
            If c = "" And t = "" Then
                If Tname = "" Then
                    Exit Sub
                End If


                split_tabname(db, Tname, c, t, True, errormsg, "")
            End If


            need_cname = (VB.Len(c) = 0)
            If need_cname Then
                If VB.Len(db.dbms_owner) > 0 Then
                    Select Case db.casenames
                        Case 1
                            c = UCase(db.dbms_user)
                        Case 2
                            c = LCase(db.dbms_user)
                        Case Else
                            c = db.dbms_user
                    End Select
                End If
            End If
        End If

        slotno = get_colinfo(db, Tname, c, t, errormsg, "", "", statsql, comabort, always_get, False, cols_sorted, "", Nothing, False, "T", True, "", False)

        ' slotno 0 or a slot with no columns counts as a failed lookup.
        If slotno = 0 Then
            bad_slot = True
        Else
            bad_slot = (tabinfo(slotno).cols.Count = 0)
        End If
	
        ' The retries happen only when the creator was defaulted rather than given. aqt_type "O"
        ' retries with PUBLIC, and "M" or "E" retries with dbo. slotno is then overwritten by the
        ' retry.
        If need_cname And bad_slot And Not is_num Then

            If db.aqt_type = "O" Then
                c = "PUBLIC"

                slotno = get_colinfo(db, "", c, t, "", "", "", statsql, comabort, always_get, False, False, "", Nothing, False, "T", True, "", False)
            End If

            If db.aqt_type = "M" Or db.aqt_type = "E" Then
                c = "dbo"

                slotno = get_colinfo(db, "", c, t, errormsg, "", "", statsql, comabort, always_get, False, False, "", Nothing, False, "T", True, "", False)
            End If
        End If

        If slotno = 0 Then
            bad_slot = True
        Else
            bad_slot = (tabinfo(slotno).cols.Count = 0)
        End If
        If bad_slot Then
        Else
            Exit Sub
        End If

        Exit Sub
err_getcols: 
		
        err_msg_simple("getcols", Err.Description)

    End Sub
    Private Sub mencolsort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencolsort.Click

        On Error Resume Next
        ' Cycles cols_sorted through 0, 1, 2 and back to 0. The menu item is checked for both 1
        ' and 2. The column list is reloaded with always_get True so the new order takes effect.
        cols_sorted = cols_sorted + 1
        If cols_sorted > 2 Then
            cols_sorted = 0
        End If
        mencolsort.Checked = cols_sorted > 0
        optsql_cols_sorted = cols_sorted
        Call get_cols_for_table(dbasql_tab, True)
    End Sub
	
	Private Sub mencom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencom.Click
		On Error GoTo err_com
		If Not check_database() Then Exit Sub
		
        ' Failure is signalled by a non-empty return, and the shared errmsg is shown. When
        ' autocommit is on, db_trans(db, False, True) is called after the commit, and setmode runs
        ' only if both steps succeed.
        If Len(db_commit(db, True, True)) > 0 Then
            MsgBox(errmsg)
            Exit Sub
        End If
		If opt.autocommit(db) Then

            If Len(db_trans(db, False, True)) > 0 Then
                MsgBox(errmsg)
                Exit Sub
            End If
			
		End If
		setmode()

		Exit Sub
err_com: 
        err_msg_simple("Commit", Err.Description)
	End Sub
	Private Sub mencopysel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		On Error GoTo err_copy

        ' When a grid has focus, its selection is copied. If export is disabled,
        ' SetSelectionCurrent is called on the grid selection first. Otherwise the editor's
        ' selected text is copied, and an empty selection only reports "Nothing copied".
        If TypeOf object_with_focus Is GridControl Then
            If opt.DisableExport(db) Then current_grdSel.SetSelectionCurrent()
            do_copy_new_xg(current_xg, Me.statsql, dbamdi, False, current_grdSel)
        Else
            If ec.SelectedText = "" Then
                statsql.Text = "Nothing copied"
            Else
                ec.Copy()
                do_copy_msg(statsql)
            End If
        End If

		Exit Sub
err_copy: 
        err_msg_simple("copy text", Err.Description)
	End Sub
	
	Private Sub mencr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencr.Click
		
        Dim s As String
        s = ec.Text
        ' CRLF pairs are parked as Chr(1) so that bare LFs can be widened without doubling
        ' existing pairs. For example, "a" CRLF "b" LF "c" becomes "a" Chr(1) "b" CRLF "c", which
        ' ends as CRLF after both a and b.
        s = VB.Replace(s, vbCrLf, Chr(1))
        s = VB.Replace(s, vbLf, vbCrLf)
        s = VB.Replace(s, Chr(1), vbCrLf)
        set_edit_control_text(s)
	End Sub
	
	Private Sub mencre_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
	End Sub
	''' <summary>
	''' Looks up the numbered action in actions_dbg and exits if none exists. The action's "mode"
	''' parameter is read, defaulting to "prop". The current table's schema and the editor text are
	''' passed as parameters to admin_show_object. Exceptions are swallowed.
	''' </summary>
	Private Sub adm_do_action(ByRef action_number As Short)
		
        Dim mode As String, msg_str As String
		Dim parms(10) As String
        Dim admin_chk As admobj


        Try
            Dim action_dbo As admactionobj = sysadmin.adm_get_action(actions_dbg, action_number)
            If action_dbo Is Nothing Then Exit Sub
            If Not check_database() Then Exit Sub
            mode = ""

            init_array(parms)

            mode = sysadmin.adm_get_one_parm_obj(action_dbo, "mode")
            If mode = "" Then
                mode = "prop"
            End If


            If dbasql_tab IsNot Nothing Then
                With dbasql_tab
                    sysadmin.adm_set_passparms(parms, .Schema, "", ec.Text, "", "", ec.Text, "", "")

                End With
            Else
                sysadmin.adm_set_passparms(parms, "", "", ec.Text, "", "", ec.Text, "", "")
            End If
            sysadmin.admin_show_object(Me.actions_dbg, Me.db, parms, action_number, mode, "", Nothing)


            admin_chk = Nothing

        Catch ex As System.Exception


        End Try
	End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''MENU BAR ''''''''''''''''''
    Private Sub mendata_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendata.Click

        ' optsql_changed is set only when the new state differs from the saved option. Grid
        ' refresh is enabled only while data is shown, and setup_window redoes the layout.
        showdata = Not showdata
        If optsql_showdata = showdata Then Else optsql_changed = True
        optsql_showdata = showdata
        mendata.Checked = showdata
        menrefg.Enabled = showdata
        setup_window()
        butt_setchecked(ts, "viewg", showdata)
    End Sub

    Private Sub mendb2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendb2.Click


        On Error Resume Next

        Dim sql_in As String


        ' Uses the whole editor text or only part of it, depending on get_sql_text_partial. Blank
        ' text is rejected before anything runs.
        sql_in = GetSQLText_Net(Me.ec, get_sql_text_partial)

        If Len(Trim(sql_in)) = 0 Then
            statsql.Text = "Query is blank"
            Exit Sub
        End If
        undo_history()
        sql_in = parms_replace(sql_in)
        run_db2_command(db, sql_in, statsql)

        'now see if there is history structure or just text
        With SQLHistory
            ' Skips writing history when the same trimmed text was last run on the same database
            ' and that entry was not saved under a name, so repeated runs add no duplicate
            ' entries.
            If .sqltext = Trim(sql_in) And .dbs = db.name And .Savedas = "" Then
                Exit Sub
            End If
            .Init(db, sql_in)
            .runfrom = "SQL"
            .result = "DB2 command run"
            history_write_one(history_filename_new, SQLHistory.To_String(opt.hist_sql_length.value))
        End With


    End Sub

    Private Sub mendbs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendbs.Click
        Try
            ' The dialog receives this form's connection before it is shown modally.
            dbadbs.db = db
            dbadbs.ShowDialog()
        Catch ex As Exception
            err_msg_simple("dbasql_new > mendbs_Click: ", ex.Message)
        End Try

    End Sub

    Private Sub menddl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menddl.Click


        Dim s_in As String
        Dim s_out As String


        s_in = GetSQLText_Net(Me.ec, get_sql_text_partial)

        ' Generates CREATE TABLE DDL from the editor's SQL with "<table>" as the table name. An
        ' empty result shows nothing.
        s_out = gen_table_create(s_in, "<table>", "", db, db, statsql, comabort)
        If s_out = "" Then Exit Sub
        msg_box(s_out, Me, "Create table DDL", True)
    End Sub

    Private Sub mendistinct_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendistinct.Click


        Dim s As String

        Dim colcount As Short
        Dim col_text As String


        Dim always_get As Boolean
        Try
            If Not check_database() Then Exit Sub
            If Not check_dbasql_tab() Then Exit Sub

            colcount = CShort(lstcol.SelectedItems.Count)
            always_get = False

            get_tlist(always_get)
            If tlist = "" Then
                MsgBox("Select a column first")
                Exit Sub
            End If
            ' Database type "I" gets an unquoted alias, Distinct_values. The others get the
            ' double-quoted alias "Distinct values".
            If db.aqt_type = "I" Then
                col_text = "Distinct_values"
            Else
                col_text = Chr(34) & "Distinct values" & Chr(34)
            End If
            ' One selected column on a type other than "A" uses count(distinct col). Several
            ' columns, or type "A", count the rows of a select distinct wrapped as derived table
            ' a. For example, columns x and y on table T give: select count(*) ... from (select
            ' distinct x, y from T ) a.
            If colcount = 1 And db.aqt_type <> "A" Then
                s = "Select count(distinct " & tlist & ") as " & col_text & " from " & dbasql_tab.tabname_quoted

            Else
                s = "select count(*) as " & col_text & " from (select distinct " & tlist & " from " & dbasql_tab.tabname_quoted & " ) a"

            End If

            If (db.db2type And opt.uncommitted_read.Item(db)) Then
                s = s & " with UR"
            End If
            do_sql(s, "S", "", "", True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mendup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendup.Click


        Dim s, col_text As String
        Dim colcount As Short

        Dim always_get As Boolean
        Try
            If Not check_database() Then Exit Sub
            If Not check_dbasql_tab() Then Exit Sub

            col_text = lstcol.Text
            colcount = CShort(lstcol.SelectedItems.Count)
            always_get = False

            get_tlist(always_get)
            If tlist = "" Then
                MsgBox("Select a column first")
                Exit Sub
            End If
            ' Lists only value combinations that occur more than once, ordered by position
            ' colcount + 1, which is the count column when tlist holds one entry per selected
            ' column. For example, two selected columns give order by 3 desc.
            s = "Select " & tlist & ", count(*) as " & db.dbms_char_left & "count" & db.dbms_char_right & " from " & dbasql_tab.tabname_quoted & " Group by " & tlist & " Having count(*) > 1 order by " & colcount + 1 & " desc"

            If (db.db2type And opt.uncommitted_read.Item(db)) Then
                s = s & " with UR"
            End If
            do_sql(s, "S", "", "", True)
        Catch ex As Exception


        End Try
    End Sub

    Private Sub menedkey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menedkey.Click


        edit_file(sql_keywords_file)

    End Sub

    Private Sub menexpl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexpl.Click


        Dim s As String

        s = GetSQLText_Net(Me.ec, get_sql_text_partial)
        ' Sends the editor SQL to do_sql in mode "X".
        do_sql(s, "X", "", "", False)

    End Sub

    Private Sub menexpl2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexpl3.Click


        Dim sa As String = ""


        Try
            If Not check_database() Then Exit Sub

            ' On type "D", the current schema is saved and cleared while the explain form opens,
            ' and restored afterwards only if it was not empty.
            If db.aqt_type = "D" Then
                sa = get_schema(db)
                If sa <> "" Then
                    set_schema(db, "")
                End If
            End If


            ' And binds tighter than Or, so the visual-explain option is checked only for type
            ' "3". Types "D" and "O" go to dbavisexplain regardless, and every other type opens
            ' dbaexpl modally.
            If db.aqt_type = "D" Or db.aqt_type = "O" Or db.aqt_type = "3" And opt.db2explain_use_visual_explain(db) Then
                Dim frmEE As New dbavisexplain
                With frmEE
                    .db = db
                    .Show()

                End With
            Else
                dbaexpl.db = db

                dbaexpl.ShowDialog()

            End If

            If db.aqt_type = "D" And sa <> "" Then
                set_schema(db, sa)
            End If
        Catch ex As System.Exception


        End Try
	End Sub
	
	Private Sub menfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfile.Click


        ' Nothing happens when export is disabled for this database. Otherwise the SQL runs in
        ' mode "FP" with the current query name and time, and the query history list is rebuilt.
        If opt.DisableExport(db) Then Exit Sub


        Dim s As String
        s = GetSQLText_Net(Me.ec, get_sql_text_partial)
        do_sql(s, "FP", queryname, querytime)
        build_query_hist()
    End Sub

    Private Sub unused_menformat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
	
	Private Sub mengcopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Copies the current grid's selection with the default options of do_copy_new_xg, unlike
        ' the focus-aware copy in mencopysel_Click.
        do_copy_new_xg(current_xg, Me.statsql, dbamdi)
	End Sub

End Class
