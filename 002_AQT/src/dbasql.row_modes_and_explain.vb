Partial Class dbasql
    ''' <summary>
    ''' The modes of the row window (dbarownew.upmoden): show, update, delete, insert a copy of the
    ''' row, insert a blank row.
    ''' </summary>
    Private Class DBAROW
        Public Enum UPDATE_MODE As Short
            OPEN = 0
            UPDATE = 1
            DELETE = 2
            ADD = 3
            NEW_BLANK = 4
        End Enum
    End Class

    ''' <summary>
    ''' Shows the contents of a table of the query in a data window.
    ''' </summary>
    Private Sub display_tab(ByVal tabname As String)
        Try
            ' With no connection or an empty table name the method returns without changing the
            ' status line.
            If db Is Nothing Or tabname = "" Then Exit Sub
            Dim c As String = "", t As String = "", d As String = ""
            split_tabname(db, tabname, c, t, False, d, "")
            Dim msg As String = ""
            ' The row limit comes from the options of the current database.
            Dim nrows As Integer = opt.maxrows(db)
            get_tab_cont_xg(Nothing, db, "S", 1, tabname, c, t, d, msg, nrows, button_id, statsql, Nothing, "", "", abortbutton, Nothing, "T")
            ' The status line is replaced only when the load returned a non-empty message.
            If msg <> "" Then statsql.Text = msg
        Catch ex As Exception
            err_msg_simple("dbasql > display_tab", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Explains a statement with the explain statement of the database's configuration
    ''' (explain_sql, with &lt;sql&gt;, &lt;id&gt;, &lt;plantab&gt; and its parameters), then shows the
    ''' explained plans. Returns the message for the status line.
    ''' </summary>
    Private Function do_expl(ByVal sql As String, ByRef savehist As Boolean, ByVal qr As AQTQueryReq, ByVal get_explain_cost As Boolean) As String
        Try
            If db Is Nothing Then Return "No database connection"
            Dim dbg As AQTDBGroup = db.db_group
            If dbg Is Nothing OrElse dbg.explain_sql = "" Then Return "Explain is not configured for this database type"
            Dim explainid As String
            ' Type "3" takes its explain id from the configured query number. Other types build
            ' "aqt" plus the current time as ten digits in the order month, day, hour, minute,
            ' second.
            If db.aqt_type = "3" Then
                explainid = CStr(opt.db2explain_queryno(db))
            Else
                explainid = "aqt" & Format(Now, "MMddHHmmss")
            End If
            Dim explain_tab As String = "plan_table"
            ' The plan table name is fixed, and do_expl_replace puts it into the configured
            ' statement together with the SQL and the id.
            Dim stmt As String = do_expl_replace(dbg.explain_sql, sql, explainid, explain_tab)
            Dim queryparms As New Collection
            ' Parameters are read from slots 1 to 20 and stop at the first empty slot, so any slot
            ' after a gap is never used.
            For i As Integer = 1 To 20
                If dbg.explain_sql_parms(i) = "" Then Exit For
                do_expl_parm(dbg, i, sql, explainid, explain_tab, queryparms)
            Next
            Dim ok As Boolean = False, result As String = "", nc As Integer = 0
            ' When parameters were collected, the statement is run with them and get_expl_rc then
            ' reads the return code and error from the same collection.
            Dim usep As Boolean = queryparms.Count > 0
            do_sql_new(db, stmt, "do_expl", 0, 10000, Nothing, "N", ok, result, nc, False, statsql, comabort, Nothing, False, False, False, True, True,
                       Me, Nothing, True, False, 1, False, 1, False, False, False, False, False, False, usep, False, Nothing, False, False, Nothing, Nothing,
                       queryparms, abortbutton, Nothing, qr)
            ' A failure returns before savehist is changed, so the caller can still write the
            ' history entry.
            If Not ok Then Return "Explain failed: " & result
            If usep Then
                Dim rc As Integer = 0, sqlerr As String = ""
                get_expl_rc(dbg, rc, sqlerr, queryparms)
                If sqlerr <> "" Then Return "Explain failed: " & sqlerr
            End If
            ' After a successful explain, savehist is cleared so the caller does not write a
            ' history entry.
            savehist = False
            ' Types D and O, and type "3" with visual explain turned on, open a separate window.
            ' Other types show dbaexpl as a modal dialog.
            If db.aqt_type = "D" Or db.aqt_type = "O" Or (db.aqt_type = "3" And opt.db2explain_use_visual_explain(db)) Then
                Dim frmEE As New dbavisexplain
                frmEE.db = db
                frmEE.Show()
            Else
                dbaexpl.db = db
                dbaexpl.ShowDialog()
            End If
            Return "Statement explained (id " & explainid & ")"
        Catch ex As Exception
            ' The error is reported and also returned, so the caller shows it on the status line.
            err_msg_simple("dbasql > do_expl", ex.Message, "")
            Return "Explain failed: " & ex.Message
        End Try
    End Function
End Class
