' Shows one row of two compared grids side by side, turning each column of the source rows into a
' row here: the column title, the value from xg1, and the value from xg2 at the same row index.
' The caller sets xg1, xg2, msg and db before the form loads. Load picks the starting row, and
' load_grid fills the grid and the status line. The navigation buttons call get_next_row to find
' the next visible xg1 row, optionally skipping rows marked "ok". Row1's Tag carries resync SQL
' with ChrW(1) between statements, which btnsho displays and btnresync runs.
Imports Xceed.Grid

Friend Class dbadatacomprow

    ''' <summary>
    ''' Source grids whose rows at the same index are compared; xg1 alone decides navigation, row
    ''' count and the status tags.
    ''' </summary>
    Public xg1 As Xceed.Grid.GridControl
    Public xg2 As Xceed.Grid.GridControl
    ''' <summary>
    ''' Headings for the two value columns, read in setup_grid, so they must be set before Load.
    ''' </summary>
    Public msg(1) As String
    Public db As AQTDatabase

    ''' <summary>
    ''' Index of the shown row in xg1.DataRows, also used unchanged as the index into xg2.DataRows.
    ''' </summary>
    Private rowno As Integer

    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        Me.Close()
    End Sub
    Private Sub dbadatacomprow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Keep these arguments in step with the window_setpos_simple call in Load.
        window_savepos_simple(Me, 3, 39, False)
    End Sub

    Private Sub dbadatacomprow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initialise_form(Me)
        window_setpos_simple(Me, 3, 39, "CompRow", True)
        setup_grid()
        ' With no current row, or a current row that is a TextRow rather than a data row, the form
        ' starts at row 0.
        If xg1.CurrentRow Is Nothing Or TypeOf (xg1.CurrentRow) Is Xceed.Grid.TextRow Then
            rowno = 0
        Else
            rowno = xg1.DataRows.IndexOf(xg1.CurrentRow)
        End If
        load_grid(rowno)

        GridSetColWidth(xg, 1000)

    End Sub
    Private Sub setup_grid()
        Try
            grid_setup_xg(xg, True, True, "row")
            ' Three text columns: source column name, then the values under the msg(0) and msg(1)
            ' headings, 150, 80 and 100 wide.
            grid_setcols_xg(xg, "Column," & msg(0) & "," & msg(1), "150,80,100", , "s,s,s", "t,t,t", "t,t,t")
            xg.Columns(0).Fixed = True
            If True Then
                xg.Columns(0).BackColor = System.Drawing.Color.FromArgb(214, 219, 231)
            End If
            xg.RowSelectorPane.Visible = True
            xg.RowSelectorPane.Width = 30
            xg.DataRowTemplate.MinHeight = 20
            xg.DataRowTemplate.MaxHeight = 100
            xg.DataRowTemplate.AutoHeightMode = CType(2, Xceed.Grid.AutoHeightMode)
            GridSetHotStyle(xg)

        Catch ex As Exception
            err_msg_simple("dbacellhigh > Setup_grid: ", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the grid for one source row; Row1 or Row2 may be missing, so a row found in only
    ''' one table still shows.
    ''' </summary>
    Private Sub load_grid(ByVal rowno As Integer)

        Try
            Dim noof As Short
            Dim count12 As Integer
            Dim count1, count2 As Short

            Dim Row1, Row2 As Xceed.Grid.DataRow

            ' An index outside either grid gives Nothing for that side rather than an error.
            If rowno >= 0 And rowno < xg1.DataRows.Count Then
                Row1 = xg1.DataRows(rowno)
            Else
                Row1 = Nothing
            End If

            If rowno >= 0 And rowno < xg2.DataRows.Count Then
                Row2 = xg2.DataRows(rowno)
            Else
                Row2 = Nothing
            End If

            If Row1 Is Nothing Then
                If Row2 Is Nothing Then
                    ' Neither grid has this index: the grid, buttons and status keep their
                    ' previous content.
                    Exit Sub
                Else
                    count12 = Row2.Cells.Count
                End If
            Else
                If Row2 Is Nothing Then
                    count12 = Row1.Cells.Count
                Else
                    count1 = CShort(Row1.Cells.Count)
                    count2 = CShort(Row2.Cells.Count)
                    count12 = maxI(count1, count2)
                End If
            End If

            xg.DataRows.Clear()

            noof = 0
            ' Source cell 0 is skipped and only its Tag is used, for the status; e.g. count12 = 5
            ' gives four rows, for source columns 1 to 4.
            For noof = 1 To count12 - 1 Step 1
                Dim Row12 As Xceed.Grid.DataRow = xg.DataRows.AddNew

                ' The title comes from xg1 when Row1 has this column, otherwise from xg2.
                If Row1 IsNot Nothing AndAlso noof < Row1.Cells.Count Then
                    Row12.Cells(0).Value = xg1.Columns(noof).Title
                Else
                    Row12.Cells(0).Value = xg2.Columns(noof).Title
                End If
                If Row1 IsNot Nothing AndAlso noof < Row1.Cells.Count Then
                    Row12.Cells(1).Value = Row1.Cells(noof).Value
                End If
                ' The xg2 value comes from cell noof - 1, so noof = 1 pairs Row1.Cells(1) with
                ' Row2.Cells(0).
                If Row2 IsNot Nothing AndAlso noof <= Row2.Cells.Count Then
                    Row12.Cells(2).Value = Row2.Cells(noof - 1).Value
                End If

                ' Only a "diff" Tag on the xg1 cell turns both value cells yellow.
                If Row1 IsNot Nothing AndAlso noof < Row1.Cells.Count AndAlso Row1.Cells(noof).Tag = "diff" Then
                    Row12.Cells(1).BackColor = System.Drawing.Color.Yellow
                    Row12.Cells(2).BackColor = System.Drawing.Color.Yellow
                Else
                    Row12.Cells(1).ResetBackColor()
                    Row12.Cells(2).ResetBackColor()
                End If
                ' These run after the colouring above, so grey for a side with no value overrides
                ' yellow.
                If Row1 Is Nothing OrElse noof >= Row1.Cells.Count Then
                    Row12.Cells(1).BackColor = System.Drawing.Color.FromArgb(234, 234, 234)
                End If
                If Row2 Is Nothing OrElse noof > Row2.Cells.Count Then
                    Row12.Cells(2).BackColor = System.Drawing.Color.FromArgb(234, 234, 234)
                End If

                Row12.EndEdit()
                Row12 = Nothing
            Next

            ' Both SQL buttons need a Tag on Row1; copying it to btnresync.Tag is what btnsho and
            ' btnresync read.
            Dim found As Boolean = (Row1 IsNot Nothing AndAlso Row1.Tag IsNot Nothing)
            btnresync.Enabled = found
            btnresync.Tag = If(found, Row1.Tag, Nothing)
            btnsho.Enabled = found

            ' E.g. rowno 0 with 10 rows gives "Row 1 of 10. "; an unlisted tag or missing Row1
            ' leaves only the position.
            Dim msg_text As String = "Row " & CStr(rowno + 1) & " of " & CStr(xg1.DataRows.Count) & ". "
            Select Case If(Row1 Is Nothing, "", CStr(Row1.Cells(0).Tag))
                Case "ok"
                    msg_text = msg_text & "Rows are the same"
                Case "notok"
                    msg_text = msg_text & "Rows are different"
                Case "tab1"
                    msg_text = msg_text & "Row is in table1 but not in table2"
                Case "tab2"
                    msg_text = msg_text & "Row is in table2 but not in table1"
            End Select
            statmsg.Text = msg_text

        Catch ex As Exception
            err_msg_simple("load_grid", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Steps one row at a time from rowno, skipping hidden rows, and also rows whose cell 0 Tag is
    ''' "ok" when diffrow is set. Walking past either end returns rowno itself, which callers treat
    ''' as "no move". E.g. rowno 3 forward with row 4 hidden returns 5.
    ''' </summary>
    Private Function get_next_row(ByVal rowno As Integer, ByVal forward As Boolean, ByVal diffrow As Boolean) As Integer
        get_next_row = rowno
        Dim thisrowok As Boolean = False
        Do While thisrowok = False
            If forward Then
                get_next_row = get_next_row + 1
            Else
                get_next_row = get_next_row - 1
            End If
            If get_next_row < 0 Or get_next_row >= xg1.DataRows.Count Then
                Return rowno
            End If
            If xg1.DataRows(get_next_row).Visible Then
                If diffrow Then
                    Dim Row1 As Xceed.Grid.DataRow = xg1.DataRows(get_next_row)
                    If Row1.Cells(0).Tag <> "ok" Then
                        Return get_next_row
                    End If
                Else
                    Return get_next_row
                End If
            End If
        Loop
    End Function
    Private Sub btnprev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnprev.Click
        Dim nextrow As Integer
        nextrow = get_next_row(rowno, False, False)
        ' Going by index alone, the backward buttons stay enabled while nextrow is above 0.
        btnprevD.Enabled = nextrow > 0
        btnprev.Enabled = nextrow > 0
        ' No qualifying row backward; otherwise the move makes the forward buttons usable again.
        If nextrow = rowno Then
            btnprev.Enabled = False
            btnprevD.Enabled = False
        Else
            btnnext.Enabled = True
            btnnextD.Enabled = True
            rowno = nextrow
            load_grid(rowno)
        End If
    End Sub
    Private Sub btnnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnnext.Click
        Dim nextrow As Integer
        nextrow = get_next_row(rowno, True, False)
        ' The forward buttons stay enabled while nextrow is below the last index of xg1.
        btnnextD.Enabled = nextrow < xg1.DataRows.Count - 1
        btnnext.Enabled = nextrow < xg1.DataRows.Count - 1
        If nextrow = rowno Then
            btnnext.Enabled = False
            btnnextD.Enabled = False
        Else
            btnprev.Enabled = True
            btnprevD.Enabled = True
            rowno = nextrow
            load_grid(rowno)
        End If
    End Sub
    Private Sub btnsho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsho.Click
        Try
            If db Is Nothing Then Exit Sub

            ' The Tag holds the SQL that load_grid copied from Row1; ChrW(1) separators become
            ' line breaks for display.
            Dim insql As String = btnresync.Tag
            insql = Replace(insql, ChrW(1), vbNewLine)

            msg_box(insql, Me, "Resyncronisation SQL. Note: this will run against " & db.name, True)

        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnresync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnresync.Click
        Dim sql As String
        Dim sqlcoll As Collection
        Dim success As Boolean
        Dim msg As String
        Dim errloc As String
        Dim errno As Integer

        errloc = "datacomprow>btnresync"

        sql = btnresync.Tag
        ' The Tag is split on ChrW(1); the Collection is 1-based, so sqlcoll(1) is the only
        ' statement in the single case.
        sqlcoll = splitup_line_coll(sql, ChrW(1))
        msg = ""
        If sqlcoll.Count = 0 Then Exit Sub

        If sqlcoll.Count = 1 Then
            sql = sqlcoll(1)

            ' success and msg are read after the call to build the status text.
            do_sql_new(db, sql, errloc, opt.maxrows(db), opt.maxcol(db), Nothing, "N", success, msg, errno, False, Nothing, Nothing, Nothing, False, False, False)

            If success Then
                statmsg.Text = "SQL run OK"
            Else
                statmsg.Text = "SQL failed: " & vbNewLine & msg
            End If

        Else
            ' With several statements, a new dbalog window is given the collection and shown
            ' without blocking this form.
            Dim dba1 As New dbalog
            dba1.setvars(db, "S")
            dba1.loadgrid_xg(";", , , , , sqlcoll)
            dba1.Show()
        End If
    End Sub

    Private Sub xg_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged
        Try
            ' Cleared first, so the hint disappears when moving to a row that does not need it.
            statmsg.Text = ""

            Dim row As Xceed.Grid.DataRow = xg.CurrentRow

            If row IsNot Nothing Then
                Dim val1 As String = row.Cells(1).Value
                Dim val2 As String = row.Cells(2).Value

                ' The hint appears for values over 100 characters or values for which isaqtfile is
                ' true; errors here are ignored.
                If Len(val1) > 100 Or Len(val2) > 100 Or isaqtfile(val1) Or isaqtfile(val2) Then
                    statmsg.Text = "Double-click to see the values in detail"
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub xg_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xg.MouseDoubleClick
        Dim row As Xceed.Grid.DataRow = xg.CurrentRow
        If row Is Nothing Then
            Exit Sub
        End If
        'To minimise updates to dbadatacomp and to questdata, we use the same form, dbadatacompval, for
        'both cases, but the parent context (this form here, or dbadatacomp) sets a variable to
        'indicate what the case is, and dbadatacompval behaves differently accordingly
        dbadatacompval.setvars(row.Cells(1).Value, row.Cells(2).Value)
        ' The matchcase setting from ModComp travels with the values, and ShowDialog makes this
        ' form wait until the compare window closes.
        dbadatacompval.compare_case = ModComp.datacomp_options.matchcase
        dbadatacompval.ShowDialog()
    End Sub

    Private Sub btnprevD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnprevD.Click
        Try
            Dim nextrow As Integer
            ' Like btnprev but skipping rows marked "ok"; when no move is possible, only btnprevD
            ' is disabled.
            nextrow = get_next_row(rowno, False, True)

            btnprevD.Enabled = nextrow > 0
            btnprev.Enabled = nextrow > 0

            If nextrow = rowno Then
                btnprevD.Enabled = False
            Else
                btnnext.Enabled = True
                btnnextD.Enabled = True
                rowno = nextrow
                load_grid(rowno)
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnnextD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnnextD.Click
        Try
            Dim nextrow As Integer
            ' Like btnnext but skipping rows marked "ok"; when no move is possible, only btnnextD
            ' is disabled.
            nextrow = get_next_row(rowno, True, True)

            btnnextD.Enabled = nextrow < xg1.DataRows.Count - 1
            btnnext.Enabled = nextrow < xg1.DataRows.Count - 1

            If nextrow = rowno Then
                btnnextD.Enabled = False
            Else
                btnprev.Enabled = True
                btnprevD.Enabled = True
                rowno = nextrow
                load_grid(rowno)
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
