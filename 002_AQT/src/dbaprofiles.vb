' Shows MySQL query profiling for the connection in db. The upper grid lists the rows from SHOW
' PROFILES, and the lower grid is filled with SHOW PROFILE (with CPU columns if chkcpu is checked)
' for whichever query row is current. Load reads the server's profiling variables and builds both
' grids before LoadProfiles runs, because rows are written into cells by position. Buttons and
' menu items switch profiling on or off, resize the history buffer or clear it, then reread state
' from the server. The shared loadinggrid flag keeps row changes in the upper grid from querying
' detail while it is being refilled.
Imports System.Drawing.Drawing2D
Friend Class dbaprofiles
    Public db As AQTDatabase
    ''' <summary>
    ''' True only while LoadProfiles rebuilds xgprof, so that CurrentRowChanged does not run a
    ''' detail query for every row cleared or added.
    ''' </summary>
    Private loadinggrid As Boolean
    Private Sub dbaprofiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
        set_backcolor(Me, db)
        window_setpos_simple(Me, 3, 48, "Profiles", True, False, 0, 0, 0, 0, False, False)
        ' Runs before SetProfilingStatus so that the label shows the server's own profiling
        ' setting rather than the previously cached flag in db.
        GetProfileInfo()
        SetProfilingStatus()
        InitGrids()
        SetupGrid_Det()
        LoadProfiles()
    End Sub
    Private Sub InitGrids()
        grid_setup_xg(xgprof, True, True, "simple")
        grid_add_column_manager_row(xgprof)
        xgprof.RowSelectorPane.Visible = True
        ' The three columns are in the order of cell indexes 0, 1 and 2 that LoadProfiles writes.
        grid_setcols_xg(xgprof, "QueryId,Durarion,Query", "", False, "i,n,s", "", "", True, "", False, "")
        SetStyles(xgprof)
        grid_setup_xg(xgdet, True, True, "simple")
        grid_add_column_manager_row(xgdet)
    End Sub
    Private Sub SetupGrid_Det()
        ' Status and Duration are always present, and the CPU pair is added only when chkcpu is
        ' checked, to give the grid a layout before any detail exists.
        Dim cols As String = "Status,Duration"
        Dim colt As String = "s,s"
        If chkcpu.Checked Then
            cols &= ",CPU User, CPU System"
            colt &= ",n,n"
        End If
        grid_setcols_xg(xgdet, cols, "", False, colt, "", "", True, "", False, "")
        xgdet.RowSelectorPane.Visible = True
        SetStyles(xgdet)
    End Sub
    Private Sub LoadProfiles()
        Dim funcname As String = "LoadProfiles"
        Dim sql, pad As String
        Dim cols As aqtdbinterface.aqtquery
        Dim nr As Boolean
        Dim rowc As Integer, ret As Short, svals As String()
        Try
            sql = "show profiles"
            cols = Nothing : pad = ""
            loadinggrid = True
            xgprof.DataRows.Clear()
            xgdet.DataRows.Clear()
            ' do_sql_new sets nr when a result set came back, leaves any message in pad, and
            ' returns the open query in cols.
            do_sql_new(db, sql, funcname, DLIM, 100000, Nothing, "P", nr, pad, rowc, False, statmsg, Nothing, cols, True, False, False, False, False, Nothing, Nothing, True, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
            ' Both statements after Then belong to the If, so with no result the message is shown
            ' and the upper grid stays empty.
            If Not nr Then statmsg.Text = pad : Return
            ' Slots 1 to 3 receive the three SHOW PROFILES columns, and slot 0 is not read here.
            ReDim svals(3)
            With cols
                ret = .FetchOne(svals, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False)
                ' FetchOne returns 0 for each fetched row, and any other value ends the loop
                ' before the query is closed.
                While ret = 0
                    With xgprof.DataRows.AddNew()
                        grid_set_cell_value(.Cells(0), svals(1), "i")
                        grid_set_cell_value(.Cells(1), svals(2), "n")
                        grid_set_cell_value(.Cells(2), svals(3), "s")
                        .EndEdit()
                    End With
                    ret = .FetchOne(svals, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False)
                End While
                .CloseQuery(funcname, True)
            End With
            SetStyles(xgprof)
        Catch ex As Exception
            statmsg.Text = ex.Message
            ' cols is still Nothing if do_sql_new failed before opening a query, so it is closed
            ' only when it was assigned.
            If Not cols Is Nothing Then cols.CloseQuery(funcname, True)
        Finally
            ' Reset in Finally so that an early Return or an error cannot leave detail loading
            ' switched off for good.
            loadinggrid = False
        End Try
    End Sub
    Private Sub LoadProfileDetail(ByVal dr As Xceed.Grid.DataRow)
        Dim funcname As String = "LoadProfileDetail"
        Dim sql, pad As String
        Dim cols As aqtdbinterface.aqtquery
        Dim nr As Boolean
        Dim rowc As Integer, ret As Short, svals As String()
        Try
            cols = Nothing : pad = ""
            Dim qid As Integer, showcpu As Boolean = chkcpu.Checked, vals(,) As String, cis As String()
            Dim coll As Collection = Nothing
            xgdet.DataRows.Clear()
            ' The detail grid is emptied first, so a missing current row, which
            ' chkcpu_CheckedChanged can pass, leaves it blank.
            If dr Is Nothing Then Return
            qid = dr.Cells(0).Value
            ' For example, query 5 with CPU checked gives "show profile cpu for query 5".
            sql = "show profile " & IIf(showcpu, "cpu ", "") & "for query " & qid
            do_sql_new(db, sql, funcname, DLIM, 100000, Nothing, "P", nr, pad, rowc, False, statmsg, Nothing, cols, True, False, False, False, False, Nothing, Nothing, True, False, 1, False, 1, False, False, False, False, True, False, False, False, Nothing, False, False, Nothing, coll, Nothing, Nothing, Nothing, Nothing, "", Nothing, True)
            ' From here on, rowc is used as the number of result columns: it sizes vals and bounds
            ' the loops over cols.Columns and the cells.
            If Not nr Or rowc = 0 Then statmsg.Text = pad : Return

            ' Rows 1 to rowc of vals hold each column's name and type, which
            ' grid_set_coltype_all_xg uses to retype xgdet. cis then receives the per-column type
            ' codes that grid_set_cell_value needs.
            ReDim vals(rowc, 3) : Dim ic As aqtdbinterface.aqtcolinfo
            For i As Short = 1 To rowc
                ic = cols.Columns(i)
                vals(i, 1) = ic.colname : vals(i, 2) = ic.coltype : vals(i, 3) = ""
            Next i
            grid_set_coltype_all_xg(db, xgdet, coll, True, rowc, vals, False)
            ReDim cis(rowc)
            grid_coltype_info(xgdet, cis)

            ReDim svals(rowc)
            With cols
                ret = .FetchOne(svals, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False)
                While ret = 0
                    With xgdet.DataRows.AddNew()
                        For i As Short = 1 To rowc
                            ' Grid cells are 0-based while svals and cis are used from 1, hence i
                            ' - 1.
                            grid_set_cell_value(.Cells(i - 1), svals(i), cis(i))
                        Next i
                        .EndEdit()
                    End With
                    ret = .FetchOne(svals, opt.maxcol(db), Nothing, False, False, True, False, False, True, "", "", "", False, False)
                End While
                .CloseQuery(funcname, True)
            End With
            SetStyles(xgdet)
        Catch ex As Exception
            statmsg.Text = ex.Message
            If Not cols Is Nothing Then cols.CloseQuery(funcname, True)
        End Try
    End Sub
    ''' <summary>
    ''' Styling failures are swallowed so that a cosmetic problem never interrupts loading a grid.
    ''' </summary>
    Private Sub SetStyles(ByVal xg As Object)
        Try
            GridApplyStyle(CType(xg, Xceed.Grid.GridControl), "", "AQT1")
            GridSetColWidth(CType(xg, Xceed.Grid.GridControl), 500, False, -1, False, Nothing)
            SetRowSelectorWidth(CType(xg, Xceed.Grid.GridControl))
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnref_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnref.Click
        LoadProfiles()
    End Sub

    Private Sub btnclose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnclose.Click
        Me.Close()
    End Sub

    Private Sub SetProfiling(ByVal seton As Boolean)
        Try
            If db Is Nothing Then Return
            Dim ss As String = "", res As String, sql As String = "SET profiling=" & IIf(seton, 1, 0)
            res = SQLExecD(db, sql, False, ss, True, True, Nothing, 0, Nothing)
            ' An empty result from SQLExecD counts as success. Only then are the cached flag and
            ' the label changed, so a failed SET leaves both as they were.
            If res = "" Then
                db.ProfilingIsActive = seton  'in case it was already set to off or on, set it here to be sure
                SetProfilingStatus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function SetProfilingHistorySize(ByVal histsize As Integer) As String
        Try
            If db Is Nothing Then Return ""
            ' Returns the error text, or "" on success, so callers can join several results and
            ' test the joined string for emptiness.
            Dim ss As String = "", res As String, sql As String = "SET @@profiling_history_size = " & histsize
            res = SQLExecD(db, sql, False, ss, True, True, Nothing, 0, Nothing)
            If res <> "" Then
                statmsg.Text = res
            End If
            Return res
        Catch ex As Exception
            statmsg.Text = ex.Message
            Return ex.Message
        End Try
    End Function
    Private Sub SetProfilingStatus()
        Try
            If Not db Is Nothing Then
                lblstat.Text = "Profiling is " & IIf(db.ProfilingIsActive, "On", "Off")
                lblstat.Visible = True
            Else
                lblstat.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub xgprof_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgprof.CurrentRowChanged
        Try
            Dim dr As Xceed.Grid.DataRow = xgprof.CurrentRow
            If Not dr Is Nothing And Not loadinggrid Then LoadProfileDetail(dr)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnon.Click
        SetProfiling(True)
    End Sub

    Private Sub btnoff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnoff.Click
        SetProfiling(False)
    End Sub

    Private Sub btnclear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclear.Click
        'Clearing profiles is done by setting history size off and back on again
        Dim s1 As String
        Try
            s1 = ""
            If db Is Nothing Then Return
            ' The previous state is kept so profiling can be switched back on after the buffer is
            ' emptied.
            Dim wason As Boolean = db.ProfilingIsActive
            SetProfiling(False)
            ' errs joins both results, so the success message appears only if both SETs returned
            ' "". The size always ends at 100, whatever txtsize showed before.
            Dim errs As String = SetProfilingHistorySize(0)
            errs &= SetProfilingHistorySize(100)
            If wason Then
                SetProfiling(True)
                s1 = "SET @@profiling_history_size = 1"
            End If
            If errs = "" Then statmsg.Text = "Profiles have been cleared"
            ' Rereads the variables so that txtsize and the profiling flag reflect what the server
            ' accepted, then reloads the now-empty list.
            GetProfileInfo()
            LoadProfiles()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub GetProfileInfo()
        'see if profiling is active
        Try
            ' Each element is a row Collection whose item 1 is the variable name and item 2 its
            ' value.
            Dim cl As Collection = disp_colinfo_collection(db, "show variables like 'prof%'", statmsg, Nothing, 10, 2, True, True, Nothing, "", False, Nothing), s1 As String, s2 As String
            For Each r As Collection In cl
                s1 = r(1) : s2 = r(2)
                Select Case s1.ToLower
                    Case "profiling"
                        ' Compared in lower case so that a value reported as "ON" or "on" both set
                        ' the flag.
                        db.ProfilingIsActive = s2.ToLower = "on"
                    Case "profiling_history_size"
                        txtsize.Text = s2
                End Select
            Next
        Catch ex As Exception
        End Try

    End Sub

    Private Sub dbaprofiles_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetButtonPositionMiddle(Me, btnclear)
    End Sub

    Private Sub btnsize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsize.Click
        Try
            ' The reply is converted to Integer. Cancel returns "" and non-numeric text fails the
            ' conversion, so the Catch leaves everything unchanged.
            Dim i As Integer = InputBox("New size of Profile buffer?", , txtsize.Text)
            ' Entering the size already shown, for example 100 when txtsize shows 100, sends no
            ' SET.
            If i <> txtsize.Text Then
                SetProfilingHistorySize(i)
                ' Rereads the variables so txtsize shows the size the server actually holds after
                ' the SET.
                GetProfileInfo()
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Menclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menclose.Click
        Me.Close()
    End Sub

    Private Sub menref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menref.Click
        LoadProfiles()
    End Sub

    Private Sub chkcpu_CheckedChanged(sender As Object, e As EventArgs) Handles chkcpu.CheckedChanged
        ' The columns are rebuilt before reloading so the CPU columns appear or vanish. The
        ' current row may be Nothing, which LoadProfileDetail treats as an empty detail grid.
        SetupGrid_Det()
        LoadProfileDetail(xgprof.CurrentRow)
    End Sub
End Class
