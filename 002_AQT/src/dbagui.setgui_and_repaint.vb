' Loads a SQL statement into the visual query builder form and keeps the form's tabs, grids and
' join lines in step with the parsed query. The string overload of setgui clears the previous
' tabs, takes an optional "--aqt queryinfo" header line off the front and drops text from the
' first semicolon on. It then parses the rest into QBall with splitsql_union and passes the first
' block to the aqtQB overload. That overload creates one tab per table, fills the grids and option
' controls, generates SQL and may autosave the session. The members share form state such as QB,
' db, QBAll_current, selectedjoin and gui_setting_up; do_repaint draws nothing until setgui(aqtQB)
' has cleared gui_setting_up.
Imports Xceed.Grid.Editors
Imports Xceed.Grid
Imports Syncfusion.Edit
Partial Friend Class dbagui
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point from raw SQL; ti is written to sstab.SelectedIndex, and in_sess, when given,
    ''' supplies the run database, query name, time and session number.
    ''' </summary>
    Public Sub setgui(ByVal indb As AQTDatabase, ByVal sql As String, Optional ByRef ti As Short = 0, Optional ByVal in_sess As qbsession = Nothing, Optional ByVal show_tables_msg As Boolean = False)

        ' Any error up to the final call reports through err_msg_simple and ends the sub, so the
        ' form can be left half rebuilt.
        On Error GoTo err_handler

        Cursor.Current = Cursors.WaitCursor

        db = indb
        passed_sql = sql
        ' initialize_window runs only while init_window is false, so repeated loads reuse the same
        ' controls.
        If Not init_window Then
            initialize_window()
        End If

        Dim qt As QTab
        Dim gt As dbaguitab
        Dim pos As Integer
        Dim tablepos As String = ""
        ' Both are cleared before the rebuild; setgui(aqtQB) later fills queryinfo_line_coll again
        ' only when a queryinfo header is present.
        queryinfo_line_coll = Nothing
        dbagui_dbadata = Nothing
        ' Closes the gui tabs of the previously loaded query; the loop stops at the first table
        ' without a guitab, so tabs after that one are not closed here.
        If Not QB Is Nothing Then
            For Each qt In QB.QTabs
                gt = qt.guitab
                If gt Is Nothing Then
                    Exit For
                End If
                gt.Close()
            Next
        End If
        '*** has a session been passed?
        If Not in_sess Is Nothing Then
            ' If the named database is not found, rundb becomes Nothing while rundb_dbname keeps
            ' its earlier value.
            If in_sess.rundb.parmvalue <> "" Then
                rundb = Databases.GetDBWithName(in_sess.rundb.parmvalue)
                If Not rundb Is Nothing Then
                    rundb_dbname = rundb.name
                End If
            End If
            queryname = in_sess.queryname.parmvalue
            querytime = in_sess.querytime.parmvalue
            opened_sessnum = in_sess.sessnum.parmvalue
        End If

        sql = Trim(sql)
        tablepos = ""
        ' Only the first line can hold the header; pos > 16 needs text after "--aqt queryinfo "
        ' (for "--aqt queryinfo 1,2" + LF + "select ..." pos is 20, and tablepos gets the
        ' 19-character header). With no line feed, pos is 0 and the header stays in sql.
        If strLeft(sql, 15) = "--aqt queryinfo" Then
            '*** I think the queryinfo is only on the first line
            pos = InStr(sql, vbLf)
            If pos > 16 Then
                tablepos = Mid(sql, 1, pos - 1)
                sql = Mid(sql, pos + 1)
            End If
        End If
        '*** don't care about anything after a semi-colon
        pos = findstring(sql, 1, outlen, ";", False, "", False, "", False, False, False, False, True)
        If pos > 0 Then
            sql = strLeft(sql, pos - 1)
        End If

        ' The menu item is enabled only while the SQL form exists.
        mensqlp.Enabled = Not dbasql_form Is Nothing

        '*** this updates the ToolTip Text depending on whether called from framequery.run_sql (= sql source)
        '*** or from the sql screen
        On Error Resume Next
        Select Case query_source
            Case "S"
                If Not ts.Items("sqla") Is Nothing Then
                    ts.Items("sqla").ToolTipText = "Copy SQL to Run SQL"
                End If
                If Not ts.Items("sqla") Is Nothing Then
                    ts.Items("sqla").Enabled = True
                End If
                mensql.Enabled = True
            Case "P"
                If Not ts.Items("sqla") Is Nothing Then
                    ts.Items("sqla").Enabled = False
                End If
                mensql.Enabled = False
        End Select
        On Error GoTo err_handler


        ' A new QBall is built on every load, so blocks from an earlier query never mix with the
        ' new ones; Qopt controls the parsing.
        QBall = New aqtQBall()
        splitsql_union(sql, db, QBall, Qopt, "", False, 0, 0)

        '*** need to now assign the first QB in the collection - not automtically the union
        QBAll_current = 1
        QB = GetQB(QBAll_current)

        ' Warnings appear only on request and for non-empty SQL, because an empty query has no
        ' tables to report.
        If show_tables_msg And Trim(sql) <> "" Then
            If QB.QTabs.Count = 0 Then
                MsgBox("Couldn't find a table in your query")
            Else
                Dim zeroColsCount As Integer = 0
                For Each t As QTab In QB.QTabs
                    If t.Cols.Count = 0 Then
                        zeroColsCount += 1
                    End If
                Next
                Dim colmsg As String = ""
                ' For example, with 3 tables of which 1 has no columns, colmsg is "some of "; when
                ' all 3 have none the text reads "the table/s" with no qualifier.
                If zeroColsCount > 0 Then
                    If zeroColsCount < QB.QTabs.Count Then
                        colmsg = "some of "
                    End If
                    MsgBox("Couldn't find the columns for " + colmsg + "the table/s in your query. The table names may be incorrect or you could be using the wrong database.", MsgBoxStyle.Information)
                End If
            End If
        End If

        ' The header travels on the query block, because setgui(aqtQB) reads it from
        ' QB.table_positions and not from the SQL text.
        QB.table_positions = tablepos
        sstab.SelectedIndex = ti

        ' The overload does the rest of the build, including resetting the cursor that was set to
        ' WaitCursor above.
        setgui(QB)
        Exit Sub
err_handler:
        Call err_msg_simple("dbagui.setgui", Err.Description, "")

    End Sub
    ''' <summary>
    ''' Builds the whole form from an already parsed query block. It is also reachable without the
    ''' string overload, so it repeats the initialize_window check.
    ''' </summary>
    Public Sub setgui(ByVal inqb As aqtQB)

        Try
            Dim qt As QTab
            QB = inqb
            If Not (init_window) Then initialize_window()
            sql_gui_closing = False
            querytabnum = 0

            selectedjoin = Nothing


            ' Text after character 17 of the header is split on commas into queryinfo_line_coll,
            ' which is only filled while the tabs are created below.
            queryinfo_line_coll = New Collection
            If QB.table_positions <> "" Then
                If strLeft(QB.table_positions, 15) = "--aqt queryinfo" Then
                    queryinfo_line_coll = splitup_line_coll(Mid(QB.table_positions, 17), ",", False, False, False, "", False, False, False, False, False, False, False, False)
                End If
            End If


            ' jj gives each table its 1-based position for newtab, and sql_newtab is set to the
            ' table just before each newtab call.
            numtabs = QB.QTabs.Count
            Dim jj As Short = 0
            For Each qt In QB.QTabs
                jj = jj + 1
                sql_newtab = qt
                newtab(qt, db, jj, False)

            Next

            ' Cleared straight after the loop, so tables added later do not pick up header
            ' entries.
            queryinfo_line_coll = Nothing


            build_grids()

            '*** MUST be AFTER build_grids - otherwise no columns on the tabs!!
            chksumm.Checked = QB.GroupBy
            build_colgrid()
            build_joinlist()
            build_other()

            build_options()


            ' Must be cleared before gensql and vwDraw, because do_repaint returns at once while
            ' gui_setting_up is true and no join lines would be drawn.
            gui_setting_up = False
            gensql(db)
            ' Setting opt_chgtabs makes the next build_tabcmb call rebuild the table combo for the
            ' new query.
            opt_chgtabs = True
            SetRunDB()


            showhelper = False
            ' The generated text is kept as the baseline and sql_modified is reset, so only later
            ' edits count as changes.
            query_sql = ec.Text
            sql_modified = False
            '*** might've got more than one query
            num_tables_message()
            set_backcolor(Me, db)
            sstab.BackColor = Me.BackColor


            Cursor.Current = Cursors.Default


            ' A query with no tables opens the add-table step straight away.
            If QB.QTabs.Count = 0 Then
                Me.Activate()
                add_table("I", False)
            End If
            If QB.Comments <> "" Then
                statmsg.Text = "Note: your query has Comments/Commands. These can be edited on the Other tab"
            End If
            ' When a query has both comments and parameters, this second message replaces the
            ' first.
            If QB.QParms.Count > 0 Then
                statmsg.Text = "Note: your query has Parameters. These can be edited on the Other tab"
            End If
            SetUnionButts(QBAll_current)

            ' Autosave runs only when a session object exists and session_autosave is on; the
            ' session directory is created before the save.
            If Not AQTSession Is Nothing And session_autosave Then
                qbsess = AQTSession.AddQBSession(Me)
                qbsess.CreateSessionDir()
                SessSaveSession(qbsess, False, True)
            End If
            ' gridno is reset before vwDraw redraws the view.
            gridno = 0
            vwDraw()
        Catch ex As Exception
            Call err_msg_simple("dbagui.setgui2", ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Refreshes each table tab's title and check state; tables without a gui tab are skipped.
    ''' </summary>
    Private Sub build_guicols()

        On Error GoTo err_handler
        Dim gt As dbaguitab


        For Each qt As QTab In QB.QTabs
            gt = qt.guitab
            If Not gt Is Nothing Then
                gt.set_tabname(qt.formatted_name, qt.tabname_quoted, qt.Correl, Qopt.show_correl_first)
                gt.setchk()
            End If
        Next
        Exit Sub

err_handler:
        Call err_msg_simple("bgc", Err.Description, "")

    End Sub

    ''' <summary>
    ''' Counts columns that are neither grouped (GroupOrder 0) nor given a summary function; with 4
    ''' columns, 2 grouped, 1 using SUM and 1 plain, num_bad is 1 and the rule message is shown.
    ''' With no columns nothing is shown.
    ''' </summary>
    Private Sub check_summary()
        On Error GoTo err_handler
        Dim num_bad As Short
        Dim msg As String
        num_bad = 0

        If QB.QCols.Count = 0 Then
            Exit Sub
        End If

        For Each qc As QCol In QB.QCols
            If qc.GroupOrder = 0 Then
                '*** check func
                If Len(qc.Func) = 0 Then
                    num_bad = num_bad + 1
                End If

            End If
        Next

        If num_bad > 0 Then
            msg = "For a SUMMARY query, ALL columns must be EITHER:" + vbCrLf _
             + "1) a column you are SUMMARISING BY (select this by clicking in GROUP BY)" + vbCrLf _
             + "2) a column you are SUMMARISING (for these you must specify a summary FUNCTION)" + vbCrLf _
             + "You have " + CStr(num_bad) + " columns which do not follow this rule."
            do_screen_msg(msg, Me, 70, 4, "")
        Else
            do_screen_msg("SUMMARY query syntax is OK", Me, 30, 1, "")
        End If
        Exit Sub
err_handler:
        Call err_msg_simple("cs", Err.Description, "")

    End Sub




    ''' <summary>
    ''' Colours the join line with c1 and both columns' labels with c2 for every join column, then
    ''' records the join in selectedjoin. Errors are ignored, so a partly built join is coloured as
    ''' far as it goes.
    ''' </summary>
    Private Sub hightlight_join(ByRef j As QJoin, ByRef c1 As Color, ByRef c2 As Color)

        On Error Resume Next

        Dim jc As QJoinCol
        Dim t1, t2 As dbaguitab
        Dim txt1, txt2 As Label
        txt1 = Nothing
        txt2 = Nothing


        If j Is Nothing Then
            Exit Sub
        End If
        If Not j.JoinLine Is Nothing Then
            j.JoinLine.Colour = c1
        End If
        t1 = j.Table1.guitab
        t2 = j.Table2.guitab


        For Each jc In j.JoinCols
            If Not jc.TabCol1 Is Nothing Then
                txt1 = jc.TabCol1.txtbox
            End If
            If Not jc.TabCol2 Is Nothing Then
                txt2 = jc.TabCol2.txtbox
            End If
            If Not txt1 Is Nothing Then
                txt1.BackColor = c2
            End If
            If Not txt2 Is Nothing Then
                txt2.BackColor = c2
            End If
        Next
        selectedjoin = j


    End Sub

    ''' <summary>
    ''' Does nothing unless a join is selected; it clears the status text, whitens the start label
    ''' and hands the rest to reset_selected_join, and errors are ignored.
    ''' </summary>
    Public Sub reset_selected_cols()
        On Error GoTo err_handler
        If selectedjoin Is Nothing Then Exit Sub
        statmsg.Text = ""
        If Not sql_startjoin_txtbox Is Nothing Then
            sql_startjoin_txtbox.BackColor = Color.White
        End If
        reset_selected_join()
        Exit Sub
err_handler:

    End Sub

    ''' <summary>
    ''' Loads the Other tab from QB.
    ''' </summary>
    Private Sub build_other()

        On Error GoTo err_handler

        Dim chb As CheckBox


        For Each chb In stmt_type_chkboxes
            ' Each checkbox is checked exactly when its Tag equals QB.StmtType.
            chb.Checked = chb.Tag = QB.StmtType
        Next

        Select Case QB.StmtType
            Case "S"
            Case "I"
                txtselinto.Text = QB.IntoClause
            Case "V"
                txtviewname.Text = QB.viewname
                chkviewcol.CheckState = IIf(QB.sql_gen_viewcols, 1, 0)
            Case "O"
            Case "W"
                chk_use_with.Checked = True
        End Select
        ' The TOP controls are enabled only when the database allows TOP, but their checked state
        ' and text are still loaded from QB.
        chktop.Enabled = db.TOPClauseAllowed
        txttop.Enabled = db.TOPClauseAllowed
        chktop.Checked = QB.UseTopClause
        txttop.Text = QB.TopClauseText
        txtwrapper.Text = QB.SQLWrapper


        Exit Sub
err_handler:
        Call err_msg_simple("build_other", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Runs only when opt_chgtabs is set and clears it at once, so the combo is rebuilt once per
    ''' setgui and not on every call.
    ''' </summary>
    Private Sub build_tabcmb()

        On Error GoTo err_handler

        If Not opt_chgtabs Then
            Exit Sub
        End If

        opt_chgtabs = False

        cmbtabs.Items.Clear()
        Dim pp As Short = 0
        For Each qt As QTab In QB.QTabs
            Dim oitem As ListItemObj = New ListItemObj(qt.TabName + " " + qt.Correl_formatted(), qt)
            cmbtabs.Items.Add(oitem)
            pp = pp + 1
            If pp = 1 Then
                cmbtabs.Text = qt.TabName
            End If
        Next
        ' The change handler is called directly after selecting the first table, so lstcols shows
        ' that table's columns; with no tables lstcols is emptied.
        If QB.QTabs.Count > 0 Then
            cmbtabs.SelectedIndex = 0
            cmbtabs_SelectedIndexChanged(cmbtabs, New System.EventArgs())
        Else
            lstcols.Items.Clear()
        End If


        Exit Sub

err_handler:
        Call err_msg_simple("btab", Err.Description, "")

    End Sub

    ''' <summary>
    ''' Rebuilds the WHERE/HAVING grid from QB. xgwhere_loading is true while rows are added and is
    ''' reset on both the normal and the error path.
    ''' </summary>
    Private Sub build_wherelist()

        On Error GoTo err_handler

        Dim qw, qwp As QWhere
        Dim new_sel_index As Short = 0
        Dim last_sel_index, curr_sel_index As Short
        Dim prev_new_sel_ind As Boolean = False
        Dim last_qw As QWhere
        Dim having_where As Boolean
        Dim rec As Xceed.Grid.DataRow
        Dim c As Xceed.Grid.Editors.CellEditorManager

        xgwhere_loading = True

        curr_sel_index = 0
        last_sel_index = 0
        last_qw = Nothing
        ' The current row's QWhere is kept so that the same condition can be made current again
        ' after the rebuild.
        If xgwhere.DataRows.Count > 0 And Not xgwhere.CurrentRow Is Nothing Then
            last_qw = xgwhere.CurrentRow.Tag
        End If
        ' Column 4 marks HAVING rows and is shown only for GroupBy queries.
        xgwhere.Columns(4).Visible = QB.GroupBy

        xgwhere.DataRows.Clear()


        ' Plain WHERE conditions come from QWheresSorted; the first row gets no leading operator.
        For Each qw In QB.QWheresSorted

            If Not qw.having Then
                new_sel_index = new_sel_index + 1
                rec = xgwhere.DataRows.AddNew()


                ' Bracket counts become repeated characters, for example leftbrak 2 gives "((".
                rec.Cells(0).Value = IIf(new_sel_index > 1, qw.prevop, "")
                rec.Cells(1).Value = New String(Chr(40), qw.leftbrak)
                rec.Cells(2).Value = qw.GenWhereClause()
                rec.Cells(3).Value = New String(Chr(41), qw.rightbrak)
                rec.Cells(4).Value = False
                rec.Cells(5).Value = qw.whereorder
                rec.Cells(6).Value = qw.CommentedOut
                rec.Tag = qw

                AddHandler rec.Cells(0).MouseDown, AddressOf xgwhere_cell_mousedown
                AddHandler rec.Cells(1).MouseDown, AddressOf xgwhere_cell_mousedown

                AddHandler rec.Cells(3).MouseDown, AddressOf xgwhere_cell_mousedown
                For jjj As Short = 0 To 4
                    AddHandler rec.Cells(jjj).MouseEnter, AddressOf xgwhere_cell_mouseenter
                    AddHandler rec.Cells(jjj).MouseLeave, AddressOf xgwhere_cell_mouseleave

                Next

                ' The check-box editor of column 6 (CommentedOut) gets handlers for its editing
                ' control.
                c = rec.Cells(6).CellEditorManager

                AddHandler c.ActivatingControl, AddressOf checkBox_activating
                AddHandler c.DeactivatingControl, AddressOf checkbox_Deactivating

                rec.EndEdit()
                rec = Nothing

            End If
        Next

        new_sel_index = 0
        ' HAVING rows are added only for GroupBy queries, taken from QWheres, and each keeps its
        ' prevop, even the first.
        If QB.GroupBy Then
            For Each qw In QB.QWheres


                If qw.having Then
                    new_sel_index = new_sel_index + 1
                    rec = xgwhere.DataRows.AddNew()

                    rec.Cells(0).Value = qw.prevop
                    rec.Cells(1).Value = New String(Chr(40), qw.leftbrak)
                    rec.Cells(2).Value = qw.GenWhereClause()
                    rec.Cells(3).Value = New String(Chr(41), qw.rightbrak)
                    rec.Cells(4).Value = True
                    rec.Cells(5).Value = qw.whereorder
                    rec.Cells(6).Value = qw.CommentedOut
                    rec.Tag = qw
                    having_where = True
                    AddHandler rec.Cells(0).MouseDown, AddressOf xgwhere_cell_mousedown
                    AddHandler rec.Cells(1).MouseDown, AddressOf xgwhere_cell_mousedown

                    AddHandler rec.Cells(3).MouseDown, AddressOf xgwhere_cell_mousedown
                    For jjj As Short = 0 To 4
                        AddHandler rec.Cells(jjj).MouseEnter, AddressOf xgwhere_cell_mouseenter
                        AddHandler rec.Cells(jjj).MouseLeave, AddressOf xgwhere_cell_mouseleave

                    Next

                    c = rec.Cells(6).CellEditorManager

                    AddHandler c.ActivatingControl, AddressOf checkBox_activating
                    AddHandler c.DeactivatingControl, AddressOf checkbox_Deactivating

                    rec.EndEdit()
                    rec = Nothing

                End If
            Next
        End If
        ' Sorting by Having and then Seq puts all WHERE rows before HAVING rows, each group in
        ' whereorder.
        xgwhere.SortedColumns.Clear()

        xgwhere.SortedColumns.Add(xgwhere.Columns("Having"))
        xgwhere.SortedColumns.Add(xgwhere.Columns("Seq"))

        '*** old sort column tracking
        '*** - trying to track the last selected item, and to keep it in view
        '    if possible after the rebuild
        If Not last_qw Is Nothing Then
            ' Rows are matched by reference to the kept QWhere, and the match is scrolled into
            ' view.
            For Each rec In xgwhere.DataRows
                If Not rec.Tag Is Nothing Then
                    If Object.Equals(rec.Tag, last_qw) Then
                        xgwhere.CurrentRow = rec
                        xgwhere.CurrentRow.BringIntoView()
                        Exit For
                    End If
                End If
            Next
        End If


        GridSetColWidth(xgwhere, opt.maxwidth.value, False, -1, False, Nothing)

        xgwhere_loading = False

        ' The condition column is given at least 200 pixels after the auto width.
        If xgwhere.Columns(2).Width < 200 Then
            xgwhere.Columns(2).Width = 200
        End If
        Me.frmhaving.Visible = QB.GroupBy
        If QB.GroupBy Then
            opthaving(0).Checked = True
        End If

        xgwhere_set_updown()
        ' The footer text comes from get_where_msg.
        xgwhere_footer.Text = get_where_msg(5, "")


        Exit Sub

err_handler:
        xgwhere_loading = False
        Call err_msg_simple("build_wherelist", Err.Description, "")


    End Sub

    ''' <summary>
    ''' Draws or moves one line per join, between the labels of the join's first column pair in the
    ''' two table tabs. Joins without both tables, both gui tabs, any join column or both labels are
    ''' skipped.
    ''' </summary>
    Public Sub do_repaint()

        On Error GoTo err_handler

        Dim t1, t2 As QTab
        Dim tb1, tb2 As dbaguitab
        Dim col1, col2 As QJoinCol
        Dim f1, f2 As Label
        Dim p1, p2 As Point
        Dim scr1, scr2 As Integer
        Dim menuheight As Integer = 0
        Dim scrollhoriz As Integer = 0
        Dim t, b As Integer
        Dim nowap As Boolean

        If gui_setting_up Then
            Exit Sub
        End If
        For Each jj As QJoin In QB.QJoins


            t1 = jj.Table1
            t2 = jj.Table2

            ' A join missing either table is skipped, and later joins are still drawn.
            If t1 Is Nothing Or t2 Is Nothing Then
                Continue For
            End If


            tb1 = t1.guitab
            tb2 = t2.guitab


            If tb1 Is Nothing Or tb2 Is Nothing Then
                Continue For
            End If

            If jj.JoinCols.Count = 0 Then
                Continue For
            End If
            col1 = jj.JoinCols(1)

            If col1.TabCol1 Is Nothing Or col1.TabCol2 Is Nothing Then
                Continue For
            End If

            f1 = col1.TabCol1.txtbox
            f2 = col1.TabCol2.txtbox

            ' Y is the label's vertical middle, clamped between the tab's top plus 25 and that
            ' plus the panel height; with Top 100, Panel1.Height 200, label Top 300, Panel2.Top 10
            ' and label Height 20, t is 125, scr1 would be 445, and it is clamped to b = 325.
            t = tb1.Top + menuheight + 25
            b = t + tb1.Panel1.Height
            scr1 = t + f1.Top + tb1.Panel2.Top + (f1.Height \ 2)
            If scr1 < t Then scr1 = t
            If scr1 > b Then
                scr1 = b
            End If
            t = tb2.Top + menuheight + 25
            b = t + tb2.Panel1.Height
            scr2 = t + f2.Top + tb2.Panel2.Top + (f2.Height \ 2)
            If scr2 < t Then scr2 = t
            If scr2 > b Then
                scr2 = b
            End If

            ' When one tab lies wholly to the left of the other, the line runs from its right edge
            ' to the other's left edge; when the tabs overlap across, both ends sit on the left
            ' edges. menuheight and scrollhoriz are 0 here, so they add no offset.
            If (tb1.Left + tb1.Width) < tb2.Left Then
                p1 = New Point(tb1.Left + tb1.Width - scrollhoriz, scr1)
                p2 = New Point(tb2.Left - scrollhoriz, scr2)
                nowap = False
            ElseIf (tb2.Left + tb2.Width) < tb1.Left Then
                p1 = New Point(tb1.Left - scrollhoriz, scr1)
                p2 = New Point(tb2.Left + tb2.Width - scrollhoriz, scr2)
                nowap = False
            Else
                p1 = New Point(tb1.Left - scrollhoriz, scr1)
                p2 = New Point(tb2.Left - scrollhoriz, scr2)
                nowap = False

            End If

            ' The line object is made on pictgui on the first draw and moved on later draws, so
            ' each join keeps one line.
            If jj.JoinLine Is Nothing Then
                jj.JoinLine = New aqtline(Me.pictgui, p1, p2, nowap)
            Else
                jj.JoinLine.MoveLine(p1, p2, nowap)
            End If
        Next
        Exit Sub
' Drawing errors end the repaint silently; joins not yet reached are not drawn.
err_handler:
        Exit Sub
        Resume Next

    End Sub


End Class
