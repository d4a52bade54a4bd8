' Menu handlers for the SQL editor form: opening and saving query files, guarding unsaved edits
' before the editor text is replaced, toggling editor display options, switching the current
' table, and sending the editor SQL to do_sql in several modes. Files are chosen through one of
' three pickers, tried in this order: the DL interface, the standard file dialogs when
' opt.dialog(db) is set, or the dbasave form, which reports back through the dbasave_* values.
' retrieved_text holds the text as last read, and check_file_save compares it with the editor to
' decide whether to prompt. mensave falls through to mensaveas whenever a plain save is not
' possible. The option toggles copy their new value into optsql_* fields and raise optsql_changed.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Xceed.Grid
Imports Xceed.Grid.Data
Imports Xceed.Grid.Models
Imports Xceed.Grid.DataCards
Imports Xceed.Grid.GroupBy
Imports Xceed.Grid.Core.Implementation
Imports Syncfusion.Windows.Forms.Edit

Imports AQTControls
Imports Xceed.Chart
Imports Xceed.Chart.Core

Partial Friend Class dbasql
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads a query into the editor. A True result from check_file_save means the user cancelled
    ''' or a save failed, so the open stops and the current text is kept. More than one selected
    ''' file goes through query_read_mult and then open_query with an empty name. A single file is
    ''' loaded in one of two ways: run-from-file text is taken straight from dbasave.retrieved_text,
    ''' and anything else is read with query_read.
    ''' </summary>
    Private Sub menget_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menget.Click
        Dim temp_status_text, result, file_spec, msg As String
        Dim ro As Boolean
        Dim status_label_text As String = ""
        On Error GoTo err_get
        ' ro is never set to True in this method, so every single-file open resets query_read_only
        ' to False.
        ro = False
        If check_file_save() Then Exit Sub
        file_spec = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|DDL Files (*.ddl)|*.ddl|Query Files (*.qry)|*.qry|All Files (*.*)|*.*"
        If opt.DLEnableInterface.value Then
            ' Any status message from the picker is shown before the empty-name check, so it
            ' appears even when the user cancelled.
            dbasave_fname = DLShowOpenDialog(file_spec, 1, False, status_label_text)
            If status_label_text <> "" Then MsgBox(status_label_text)
            If dbasave_fname = "" Then Exit Sub
        ElseIf opt.dialog(db) Then
            dlgOpen.Filter = file_spec
            dlgOpen.FileName = queryname
            dlgOpen.FilterIndex = 1
            If dlgOpen.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            ' The chosen name is copied into the save dialog so a later save-as starts from the
            ' opened file, and run-from-file is cleared because this dialog only reads files from
            ' disk.
            dlgSave.FileName = dlgOpen.FileName
            dbasave_fname = dlgOpen.FileName
            dbasave_runfromfile = False

        Else
            dbasave_fname = queryname
            ' Read mode with multiselect; this form reports success through dbasave_ok and can
            ' fill dbasave_multfiles, dbasave_runfromfile and dbasave.retrieved_text.
            dbasave.smode = "R"
            dbasave.allow_multiselect = True
            dbasave.db = db
            dbasave.ShowDialog()
            If Not dbasave_ok Then Exit Sub
        End If
        ' This check runs after every picker, including the two that do not set dbasave_multfiles
        ' in this method; a count of 0 or 1 continues to the single-file path.
        If dbasave_multfiles.Count > 1 Then
            query_read_mult(dbasave_multfiles, dbasave_runfromfile, db, retrieved_text, retrieve_status)
            If retrieve_status Then
                temp_status_text = ""
                result = ""
                ' Both the name and time arguments are empty strings, so the combined text from
                ' several files is opened without a query name.
                set_query(temp_status_text, result)
                result = ""
                open_query(result, retrieved_text, True)
            End If
            Exit Sub
        End If
        query_read_only = ro

        ' Run-from-file text has already been returned by the dbasave form, so nothing is read
        ' from disk. The name and time are set to empty values.
        If dbasave_runfromfile Then
            set_edit_control_text(dbasave.retrieved_text)
            result = ""
            temp_status_text = ""
            set_query(result, temp_status_text)
        Else
            temp_status_text = statsql.Text
            ' A placeholder is shown during the read and the previous status text is put back
            ' afterwards; the error handler restores it only if the placeholder is still showing.
            statsql.Text = "Retrieving query...."
            query_read(dbasave_fname, False, retrieved_text, retrieve_status, True, Nothing)

            statsql.Text = temp_status_text
            If retrieve_status Then
                ' 2020-08-04 if there are any SQL run-from-file comments in the query, then do not update querytime becuase
                '           this will mean that the query will not be saved without prompting to save-as
                If IsRunFromFile(retrieved_text) Then
                    temp_status_text = ""
                    open_query(temp_status_text, retrieved_text, True)
                Else
                    open_query(dbasave_fname, retrieved_text, True)
                End If
                ' Parsing on open refreshes the table list. When tables are found, the first one
                ' is selected and focus goes back to the editor.
                If opt.sql_parse_on_open_query(db) Then
                    build_table_list(True, False, False, False, False)
                End If
                If lsttab.Items.Count > 0 Then
                    lsttab.SelectedIndex = 0
                    ec.Focus()
                End If
            End If
        End If
        Exit Sub
err_get:
        ' Comparing with the placeholder keeps any status message set by a failed read from being
        ' overwritten.
        If statsql.Text = "Retrieving query...." Then statsql.Text = temp_status_text
        err_msg_simple("menget", Err().Description, "")
    End Sub
    ''' <summary>
    ''' Returns True when the caller must abort, because the user cancelled or a requested save did
    ''' not happen, and False when the caller may go on. Unnamed text prompts only when
    ''' SQLAlwaysPromptForSave is set and the editor is modified. A named query prompts only when
    ''' its text differs from retrieved_text. Any runtime error returns False, and the error is
    ''' shown only when dbug is set.
    ''' </summary>
    Function check_file_save() As Boolean
        On Error GoTo err_set_save
        check_file_save = False
        If queryname = "" Then
            If opt.SQLAlwaysPromptForSave.value And ec.IsModified = True Then
                Dim sql_text_disp As String = ec.Text
                ' The cleaned text is used only as a preview in the prompt. It is cut to 77
                ' characters plus "..." when longer than 80, so a 120-character statement shows
                ' its first 77 characters and then three dots.
                Dim sql_ff As String = clean_text(sql_text_disp, 100)
                ec.Text = sql_text_disp
                If Len(sql_ff) > 80 Then
                    sql_ff = Strings.Left(sql_ff, 77) & "..."
                End If
                ' OkCancel (1) plus AbortRetryIgnore (2) add up to 3, the YesNoCancel button set,
                ' so the answers are Yes, No or Cancel. No matches neither branch and returns
                ' False, so the caller proceeds without saving.
                Dim Msg As Integer = MsgBox("Save changes to your SQL?" & vbCrLf & vbCrLf & sql_ff, MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question) ' Define message.
                If Msg = MsgBoxResult.Cancel Then ' Evaluate response.
                    check_file_save = True
                    Exit Function
                ElseIf Msg = MsgBoxResult.Yes Then ' Evaluate response.
                    mensaveas_Click(Nothing, Nothing)
                    ' If the query name is still empty after save-as, nothing was saved, so the
                    ' caller aborts.
                    If queryname = "" Then
                        check_file_save = True
                        Exit Function

                    End If
                Else
                End If

            End If
            ' Unnamed text always leaves here, so the comparison below applies only to named
            ' queries.
            Exit Function
        End If
        ' When CanChangeQuery refuses the change, the function returns False without prompting,
        ' unless AllowChangeSharedQueries is 1.
        If Not CanChangeQuery(queryname, "change", False) Then
            If Not opt.AllowChangeSharedQueries.value = 1 Then Exit Function
        End If
        Dim q_text As String
        Dim modif As Boolean
        q_text = ec.Text
        If q_text Is Nothing Then q_text = ""
        ' Both texts are converted to CRLF line endings when they contain no CRLF, so text that
        ' differs only in LF versus CRLF endings counts as unchanged.
        If InStr(retrieved_text, vbCrLf) = 0 Then
            retrieved_text = Replace(retrieved_text, vbLf, vbCrLf)
        End If
        If InStr(q_text, vbCrLf) = 0 And q_text <> "" Then
            q_text = Replace(q_text, vbLf, vbCrLf)
        End If
        If retrieved_text Is Nothing Then retrieved_text = ""
        ' Leading and trailing whitespace is ignored, so a trailing blank line added in the editor
        ' does not count as a modification.
        If retrieved_text.Trim() = q_text.Trim() Then
            modif = False
        Else
            modif = True
        End If
        ' .qry files never trigger this prompt, which matches mensaveas refusing to save them.
        If opt.prompt_query.value And modif And queryname <> "" And Not IsQryFile(queryname) Then
            ' 3 is the YesNoCancel button set; No falls through and returns False.
            Dim Msg As Integer = MsgBox("Save changes to query '" & get_short_queryname(Me.queryname) & "'?", 3 + MsgBoxStyle.Question) ' Define message.
            If Msg = MsgBoxResult.Cancel Then ' Evaluate response.
                check_file_save = True
                Exit Function
            ElseIf Msg = MsgBoxResult.Yes Then ' Evaluate response.
                Dim t As String = ec.Text
                ' A successful save returns False so the caller continues, and a failed save
                ' returns True so the caller stops.
                If sql_query_save(queryname, t, True, True, True) Then
                    Exit Function
                Else
                    check_file_save = True
                    Exit Function
                End If
            Else
            End If
        End If


        Exit Function
err_set_save:
        If dbug Then
            err_msg_simple("check_file_save", Err().Description, "")
        End If
    End Function
    Private Sub mengprint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call Grid_Print(current_xg)
    End Sub
    Private Sub mengselall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Opens a GUI query form for the current SQL, passing it this form's name, time, read-only
    ''' flag and database, plus a reference back to this form. query_source is "P" when
    ''' get_sql_text_partial is set after GetSQLText_Net and "S" otherwise.
    ''' </summary>
    Private Sub mengui_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengui.Click
        Dim dbasqlgui As dbagui
        Dim sql_text As String
        Try
            If Not check_database() Then Exit Sub
            dbasqlgui = dbamdi.getguiform(False, True)
            dbasqlgui.db = db
            dbasqlgui.queryname = queryname
            dbasqlgui.querytime = querytime
            dbasqlgui.query_read_only = query_read_only
            dbasqlgui.dbname = db.name
            dbasqlgui.dbasql_form = Me

            sql_text = GetSQLText_Net(Me.ec, get_sql_text_partial, 5, 0)
            If get_sql_text_partial Then
                dbasqlgui.query_source = "P"
            Else
                dbasqlgui.query_source = "S"
            End If
            dbasqlgui.viewowner = ""
            dbasqlgui.setgui(db, sql_text, 0, Nothing, True)
            dbasqlgui.Show()
            dbasqlgui.Activate()
        Catch ex As Exception
			err_msg_simple("mengui", ex.Message, "")
		End Try
	End Sub

	''' <summary>
	''' Shows the grid's text in msg_box and then assigns s back to the grid, so any change msg_box
	''' makes to s reaches the grid.
	''' </summary>
	Private Sub mengview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

		Dim s As String
        If current_xg Is Nothing Then
            s = "Cannot find grid"
            err_msg(s)
            Exit Sub
		End If
		With current_xg
			s = .Text
			msg_box(s, Me, "", True, True, False, True, current_xg, False, Nothing, False, 0, False, False, "", False, False, Nothing)
			.Text = s
		End With
	End Sub
    Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click

		show_help(6, Me)

    End Sub
    ''' <summary>
    ''' After the history form is shown, the method goes on only when dbahist_return is set. It then
    ''' re-runs this form's activation logic and either shows the saved results named by
    ''' getsavedquery or, when that name is empty, focuses the editor.
    ''' </summary>
    Private Sub menhist_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhist.Click
        Dim newform As New dbahist
        dbahist.setform(Me)
        dbahist.Show(dbamdi)
        If Not dbahist_return Then Exit Sub
        dbasql_Activated(Me, New System.EventArgs())
        If Len(getsavedquery) > 0 Then
            show_saved_results(getsavedquery, statsql, False, False)
        Else
            ec.Focus()
        End If
	End Sub

    ''' <summary>
    ''' optsql_changed is raised only when the new value differs from the stored option and is never
    ''' cleared here. After toggling twice it stays True even though the value is back where it
    ''' started.
    ''' </summary>
    Private Sub menline_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menline.Click
        linenumbers = Not linenumbers
        If Not optsql_linenumbers = linenumbers Then optsql_changed = True
        optsql_linenumbers = linenumbers
        ec.ShowLineNumbers = linenumbers
        menline.Checked = linenumbers
        If ts.Items("rownum") IsNot Nothing Then ts.Items("rownum").Select()
    End Sub

    ''' <summary>
    ''' Cycles the list box position 0, 1, 2, 0 and ignores any exception.
    ''' </summary>
    Private Sub menlistbn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menlistbn.Click
        Try
            listboxpos = listboxpos + 1
            If listboxpos > 2 Then listboxpos = 0
            menlistbox_Click(listboxpos)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies list box position 0 to 2, ticks the matching menu item, records the option and
    ''' re-lays out the window. Returning to position 0 after the table list changed reloads the
    ''' columns from QB's first table. changed_tablist is cleared only when QB holds at least one
    ''' table; if the columns cannot be fetched, the column list is emptied.
    ''' </summary>
    Private Sub menlistbox_Click(ByVal index As Short)
        Dim qt As QTab
        Dim result As String
        Dim expand_all As Boolean

        On Error GoTo err_listbox
        listboxpos = index
		_menlistbox_0.Checked = listboxpos = 0
		_menlistbox_1.Checked = listboxpos = 1
		_menlistbox_2.Checked = listboxpos = 2
		If Not optsql_listboxpos = listboxpos Then optsql_changed = True
		optsql_listboxpos = listboxpos
		Call setup_window()

		If index = 0 And changed_tablist And Not QB Is Nothing Then
			If QB.QTabs.Count > 0 Then
				qt = QB.QTabs(1)
				change_table(qt, qt.Correl)

				expand_all = False
				If Not get_cols_for_table(qt, expand_all) Then
					lstcol.Items.Clear()
				End If
				changed_tablist = False

			End If
		End If
		Exit Sub
err_listbox:
		err_msg_simple("menlistbox_click", Err().Description, "")
	End Sub

	''' <summary>
	''' Runs the editor SQL in "FT" mode under the current query name and time, then rebuilds the
	''' query history.
	''' </summary>
	Private Sub menload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menload.Click
		Dim sqltext As String
        sqltext = GetSQLText_Net(Me.ec, get_sql_text_partial, 5, 0)

        Call do_sql(sqltext, "FT", queryname, querytime, False, True, "", Nothing, Nothing, False, Nothing)
        Call build_query_hist()
	End Sub
	Private Sub menloadkey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menloadkey.Click
		load_keywords()
	End Sub
    ''' <summary>
    ''' Switches the editor to a table chosen in dbanewtab, with tables only and other databases
    ''' allowed. An empty dbanewtab_tabname means the dialog was cancelled. When a different
    ''' database was picked, db and the toolbar label are switched first. QB is then emptied and
    ''' given the single chosen table before the SQL is reset.
    ''' </summary>
    Private Sub mennewtab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mennewtab.Click
        If Not check_database() Then Exit Sub
        dbanewtab_tabonly = True
        dbanewtab_schemaonly = False
        dbanewtab_comfrom = "S"
        dbanewtab.db = Me.db
        dbanewtab.dbg = Me.db.db_group
        dbanewtab.title = "Switch to another Table"
        dbanewtab.set_table_list("")
        dbanewtab.showdblist = True
        dbanewtab.allow_diffdb = True
        dbanewtab.showcopy = True
        dbanewtab_type = ""
        dbanewtab.ShowDialog()
        If Len(dbanewtab_tabname) = 0 Then Exit Sub
        If Not Object.Equals(db, dbanewtab_db) Then
            db = dbanewtab_db
            If Not ts.Items("dbslist") Is Nothing Then ts.Items("dbslist").Text = db.name
        End If

        set_query("", "")
        QB.QTabs.Clear()
        dbasql_tab = QB.AddTable(db, "", "", dbanewtab_schema, dbanewtab_tname, "", False, True)
        set_table_list_one(dbasql_tab)

        new_table(dbasql_tab, "")
        reset_sql()
        If Not dbasql_tab Is Nothing Then statsql.Text = "SQL switched to table " & dbasql_tab.tabname_quoted
    End Sub
    Private Sub unused_change_tabname(ByRef slotno As Short, Optional ByRef correl As String = "")

    End Sub

    Private Sub menopts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopts.Click

		opt_flag = "N"
		dbaoptions.start_tab = "sql"
        dbaoptions.db = db
        dbaoptions.ShowDialog()

    End Sub
    Private Sub menora_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menoraout.Click
        dbamdi.show_oracle_dbms(db)

    End Sub
    ''' <summary>
    ''' Works only when parameters are enabled. It shows the editor SQL with parameters substituted
    ''' by parms_replace and leaves the editor text unchanged.
    ''' </summary>
    Private Sub menparmr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menparmr.Click
        If Not opt_enable_parms Then
            MsgBox("Parameters have not been enabled. Click on Parameters > View/Edit Parameters (in the Run SQL window) to do this", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim sql_text As String = GetSQLText_Net(ec, get_sql_text_partial, 5, 0)
        Dim sql_parms As String = parms_replace(sql_text)
        msg_box(sql_parms, Me, "SQL Text", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub
    ''' <summary>
    ''' Also bound to btnpnlmore; CheckRedoParms runs once the modal parameter dialog closes.
    ''' </summary>
    Private Sub menparms_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menparms.Click, btnpnlmore.Click
        Dim dbaparms As New dbaparameters
        dbaparms.ShowDialog(Me)
        CheckRedoParms()

    End Sub
    ''' <summary>
    ''' Replaces the whole editor text with the clipboard and puts the caret at the start. set_query
    ''' is called with empty values on both branches, including when there was nothing to paste.
    ''' </summary>
    Private Sub menpasteall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Len(My.Computer.Clipboard.GetText) > 0 Then
            edit_clear_text(ec)
            ec.Paste()
            ec.MoveToBeginning()
            ec.ShowLineNumbers = linenumbers
        Else
            MsgBox("Nothing to paste")
        End If
        set_query("", "")

    End Sub
    Private Sub menproc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menproc2.Click
        msg_box(dbasql_return_parms, Me, "Procedure Parameters", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub
    ''' <summary>
    ''' Index 1 lists hidden columns as well; index 0 with list box position 1 also selects the
    ''' second entry in ss.
    ''' </summary>
    Private Sub menrcols_Click(ByVal index As Short)
        Dim show_hidden As Boolean
        If index = 1 Then
            show_hidden = True
        Else
            show_hidden = False
        End If
        build_table_list(False, index = 1, show_hidden, True, False)
        If index = 0 And listboxpos = 1 Then ss.SelectedIndex = 1
    End Sub
    Private Sub menreconnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreconnect.Click
        do_reconnect(db, statsql)
    End Sub
    Private Sub menpastepos_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ec.Paste()
    End Sub
    Private Sub mencut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ec.Cut()
    End Sub
    ''' <summary>
    ''' Reads the current query again without calling check_file_save, so editor changes are
    ''' replaced. Run-from-file text clears queryname even when the read failed.
    ''' </summary>
    Private Sub menreopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreopen.Click
        query_read(queryname, False, retrieved_text, retrieve_status, True, Nothing)
        If IsRunFromFile(retrieved_text) Then queryname = ""
        If retrieve_status Then
            open_query(queryname, retrieved_text, False)
        End If
    End Sub
    ''' <summary>
    ''' Errors are ignored; the results form is brought forward only when one exists.
    ''' </summary>
    Private Sub menresults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menresult.Click
        On Error Resume Next
        If Me.dbasql_dbadata IsNot Nothing Then
            dbasql_dbadata.Activate()
        End If
    End Sub
    ''' <summary>
    ''' A non-empty return from db_rollback or db_trans signals an error whose text is in errmsg. A
    ''' rollback error is shown but does not stop the db_trans call; a db_trans error skips setmode.
    ''' </summary>
    Private Sub menroll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menroll.Click
        On Error GoTo err_rollback
        If Not check_database() Then Exit Sub
		If Len(db_rollback(db, True, True)) > 0 Then
			MsgBox(errmsg)
		End If
		If opt.autocommit(db) Then
            If Len(db_trans(db, False, True)) > 0 Then
                MsgBox(errmsg)
                Exit Sub
            End If
        End If
        setmode()
        Exit Sub
err_rollback:
        err_msg_simple("Rollback", Err().Description, "")
        Exit Sub

    End Sub
    ''' <summary>
    ''' Counts the rows of the current table. With no current table, build_table_list is asked to
    ''' find one, and the method stops if there is still none. For DB2 with uncommitted read on, a
    ''' table quoted as EMP gives "Select count(*) as Number_of_rows from EMP with UR".
    ''' </summary>
    Private Sub menrows_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrows.Click
        Dim sql_text As String
        Try
			If Not check_database() Then Exit Sub
			If dbasql_tab Is Nothing Then
                build_table_list(True, False, False, True, False)
                If dbasql_tab Is Nothing Then Exit Sub
            End If
            sql_text = "Select count(*) as Number_of_rows from " & dbasql_tab.tabname_quoted
            If db.db2type And opt.uncommitted_read(db) Then
                sql_text = sql_text & " with UR"
            End If

			Call do_sql(sql_text, "S", "", "", True, True, "", Nothing, Nothing, False, Nothing)
		Catch ex As Exception
            err_msg_simple("menrows", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Selects the statement around the caret using the database's statement delimiter. The four
    ''' positions after the call go to SetSelection in the order zsl, zl, zsr, zr; the method
    ''' selects the text but does not run it.
    ''' </summary>
    Private Sub menrunc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrunc.Click
        Dim sqlx As String
        Dim sqly As String
        Dim sql_text As String
        Dim x As Integer
        Dim sql_semidelim As String
        sql_text = ""
        sqlx = ""
        sqly = ""
        sql_semidelim = opt.semidelim(db)
        Dim zl, zr, zsl, zsr As Integer
        zl = 0
        zr = 0
        zsl = 0
        zsr = 0
        ec_select_current_stmt(ec, db, sql_semidelim, statsql, zl, zr, zsl, zsr)
        ec.SetSelection(zsl, zl, zsr, zr)

	End Sub
	''' <summary>
	''' Runs the query exactly as the run button does.
	''' </summary>
	Private Sub menrunquery_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrunquery.Click
		Call comrunnew_Click(comrunnew, New System.EventArgs())
	End Sub
    ''' <summary>
    ''' Saves under the current name. It turns into a save-as when there is no name, when the query
    ''' is read-only, or when SameTime fails (after query_save_warning). Focus errors at the end are
    ''' ignored.
    ''' </summary>
    Private Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click

        On Error GoTo err_save

        If (Len(queryname) = 0) Or query_read_only Then
			' Treat this as a save_as
			GoTo err_save_as
		End If
		If Not SameTime(queryname, querytime) Then
			query_save_warning()
			GoTo err_save_as
		End If
        Call sql_query_save(queryname, (ec.Text), True, True, False)
        Call ResetChanges()
        On Error Resume Next
        ec.Focus()
        Exit Sub
err_save_as: '' Next two lines change to a save-as.
        mensaveas_Click(mensaveas, New System.EventArgs())
        Exit Sub
err_save: '' Report the error
        err_msg_simple("mensave", Err().Description, "")
    End Sub

    ''' <summary>
    ''' Normalises savesql to CRLF line endings and then picks a target through the DL interface,
    ''' the standard save dialog or the dbasave form in "S" mode. .qry targets are refused and
    ''' existing local files need confirmation. The target's directory goes into the save history,
    ''' and only a successful save updates the query name and time and rebuilds the history.
    ''' </summary>
    Private Sub mensaveas_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensaveas.Click
        Dim msg, file_spec, ds, status_label_text As String
        On Error GoTo err_save
        savesql = ec.Text
        If InStr(savesql, vbCrLf) = 0 Then
            savesql = Replace(savesql, vbLf, vbCrLf)
        End If
        dbasave_fname = queryname
        file_spec = "SQL Files (*.sql)|*.sql|Text Files (*.txt)|*.txt|DDL Files (*.ddl)|*.ddl|All Files (*.*)|*.*"

        If opt.DLEnableInterface.value Then
            status_label_text = ""
            ' The last argument gets the local file name; a failure is reported in errmsg, which
            ' is cleared first so an earlier message is not shown again.
            errmsg = ""
            dbasave_fname = DLShowSaveDialog(file_spec, 1, False, status_label_text)
            If errmsg <> "" Then
                MsgBox(errmsg)
            End If
            If dbasave_fname = "" Then
                Exit Sub
            End If

        Else
            If opt.dialog(db) Then
                dlgSave.Filter = file_spec
                dlgSave.FileName = dbasave_fname
                dlgSave.FilterIndex = 1
                ' Overwriting is asked below for every non-DL target, so the dialog's own prompt
                ' is turned off to avoid asking twice.
                dlgSave.OverwritePrompt = False

                If dlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    dlgOpen.FileName = dlgSave.FileName
                    dbasave_fname = dlgOpen.FileName
                Else
                    Exit Sub
                End If
            Else
                dbasave.smode = "S"
                dbasave.db = db
                dbasave.ShowDialog()
                If Not dbasave_ok Then
                    statsql.Text = ""
                    Exit Sub
                End If
            End If
        End If
        If IsQryFile(dbasave_fname) Then
            MsgBox("Cannot save a *.qry file")
            Exit Sub
        End If
        ' DL targets skip the existence check; a local file prompts only if it already exists.
        If Not IsDLFile(dbasave_fname) Then
            If fileexists(dbasave_fname, True) Then
                ds = file_fname(dbasave_fname)
                If MsgBox("Overwrite contents of " & ds & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
        End If
        Dim dir As String
        dir = file_dir(dbasave_fname)
        set_save_history(dir, dbasave_fname)


        If sql_query_save(dbasave_fname, savesql, True, True, False) Then
            set_query(dbasave_fname, querytime)
            build_query_hist()
        End If
        On Error Resume Next
        ec.Focus()
        Exit Sub
err_save:
        err_msg_simple("mensaveas", Err().Description, "")
    End Sub
    ''' <summary>
    ''' Sets sql_syntax before running the SQL in "S" mode and refreshes the mode display
    ''' afterwards.
    ''' </summary>
    Private Sub mensynt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensynt.Click
        Dim sql_text As String
        sql_syntax = True
        sql_text = GetSQLText_Net(ec, get_sql_text_partial, 5, 0)
        Call do_sql(sql_text, "S", "", "", False, True, "", Nothing, Nothing, False, Nothing)
        setmode()

    End Sub
    ''' <summary>
    ''' Each table menu item carries its table name in Tag; senders that are not ToolStripMenuItem
    ''' are ignored.
    ''' </summary>
    Private Sub ment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ment_1.Click, _ment_2.Click,
            _ment_3.Click, _ment_4.Click, _ment_5.Click, _ment_6.Click, _ment_7.Click, _ment_8.Click, _ment_9.Click, _ment_10.Click
        If TypeOf eventSender Is System.Windows.Forms.ToolStripMenuItem Then
            Dim tname As String
            tname = CStr(CType(eventSender, System.Windows.Forms.ToolStripMenuItem).Tag)
            change_table(tname)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds QB around the single named table. The status text comes from tabinfo(slotno), not
    ''' from dbasql_tab, and is set only when slotno is above 0.
    ''' </summary>
    Private Sub change_table(ByVal tname As String)
        If Not check_database() Then Exit Sub
        QB.QTabs.Clear()
        dbasql_tab = QB.AddTable(db, tname, True)
        set_table_list_one(dbasql_tab)

        new_table(dbasql_tab, "")
        reset_sql()
        If slotno > 0 Then statsql.Text = "SQL switched to table " & tabinfo(slotno).tname_quoted


    End Sub
    Private Sub mentiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        dbawin.f = Me
        dbawin.Mode = "tile"
        dbawin.ShowDialog()
    End Sub
    Private Sub unused_menunformat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Blocked with nonreg_msg when regtype is "E"; otherwise the SQL runs in "W" mode.
    ''' </summary>
    Private Sub menwin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menwin.Click
        Dim sql_text As String
        If regtype = "E" Then
            MsgBox(nonreg_msg)
            Exit Sub
        End If
        sql_text = GetSQLText_Net(ec, get_sql_text_partial, 5, 0)
        Call do_sql(sql_text, "W", "", "", False, True, "", Nothing, Nothing, False, Nothing)
    End Sub
    Private Sub menwind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Same pattern as the line-number toggle: optsql_changed is raised only on a difference from
    ''' the stored option.
    ''' </summary>
    Private Sub menwrap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menwrap.Click
        wrapmode = Not wrapmode

        If Not optsql_wrapmode = wrapmode Then optsql_changed = True
        optsql_wrapmode = wrapmode
        menwrap.Checked = wrapmode
        ec.WordWrap = wrapmode
    End Sub
    Private Sub Picture1_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        resize_picture1()
    End Sub
End Class
