' Shows Oracle DBMS_OUTPUT text in a grid window, adding one row per output line with the local
' time it was fetched. setvars prepares the window: it picks the reader function name (a saved
' option, or the user's own AQT_READ_DBMS), checks that function exists, builds the grid, turns
' DBMS_OUTPUT on and does a first fetch. get_data selects that function from dual over and over
' until it reports the end, and runs again from the Refresh command or from Timer1 when auto
' refresh is ticked. The Load handler reads db, so db must be set before the form is shown.
' Closing the window turns DBMS_OUTPUT off and removes the window from the main MDI form.
Option Strict Off
Option Explicit On
imports Xceed.grid
Partial Friend Class dbaoraout
	Inherits System.Windows.Forms.Form
	Public db As AQTDatabase
	''' <summary>
	''' Seconds per Timer1 tick; txtref_TextChanged clamps it to at least 5 and splits values over
	''' 30 across several ticks.
	''' </summary>
	Dim refresh_interval As Integer
	''' <summary>
	''' Number of ticks between fetches; 0 means fetch on every tick, because refresh_count is never
	''' below 0.
	''' </summary>
	Dim refresh_interval2 As Integer
	''' <summary>
	''' Ticks counted since the last timed fetch; Timer1_Tick resets it to 0 after each fetch.
	''' </summary>
	Dim refresh_count As Integer
    Public sbutt As ToolStripButton
    Public button_id As String
	Dim toollist As String
	Dim default_toollist As String
	Dim toolbar_id As String
	Dim showcaption As Short
	''' <summary>
	''' True when grid rows size to their content; menvarh_Click toggles it.
	''' </summary>
	Dim grid_varh As Boolean
	''' <summary>
	''' Tracks the user's cell selection for copy and select all; it is Nothing until init_grid
	''' runs, so handlers test it first.
	''' </summary>
	Dim gridsel As GridSelection
	
	''' <summary>
	''' Checks that the reader function exists in the owner's schema and opens the dbaoraoutq dialog
	''' modally when it does not. A query that returns no rows shows nothing.
	''' </summary>
	Private Sub check_function_exists()
		On Error GoTo ErrHandler
		
		Dim sql As String
		Dim owner_p As String = ""
		Dim function_p As String = ""
		
		
		split_tabname(db, function_name, owner_p, function_p)
		' Single quotes are doubled so that the owner and name stay valid SQL string literals.
		sql = "Select count(*) from SYS.ALL_OBJECTS where object_type='FUNCTION' " & " and owner='" & Replace(owner_p, "'", "''") & "' and object_name='" & Replace(function_p, "'", "''") & "'"
		Call disp_colinfo_array_new(db, sql, ToolStripStatusLabel1, comabort)
		If query_results_rows > 0 And query_results_rows > 0 Then
			' The count is exactly 1 only when the function exists, so any other value opens the
			' dialog.
			If query_results(1, 1) = "1" Then
				Exit Sub
			Else
				dbaoraoutq.db = db
				dbaoraoutq.ShowDialog(dbamdi)
			End If
		End If
		
		Exit Sub
ErrHandler: 
		Call err_msg_simple("check_function_exists", Err.Description)
	End Sub
	''' <summary>
	''' Runs DBMS_OUTPUT.ENABLE or DISABLE on this session. A failure is shown only when enabling,
	''' so errors while closing the window stay silent.
	''' </summary>
	Private Sub enable_output(ByRef [enable] As Boolean)
		Dim sql As String
		Dim ret_code As String
		
		Try
			If [enable] = True Then
				sql = "call dbms_output.enable()"
			Else
				sql = "call dbms_output.disable()"
			End If
            ret_code = SQLExecD(db, sql, True, "", True, True)
			If ret_code <> "" And [enable] Then
				MsgBox("Error enabling DBMS_OUTPUT " & ret_code)
			End If
		Catch ex As Exception
            Call err_msg_simple("dbaoraout > enable_output: ", ex.Message)
        End Try
	End Sub
	''' <summary>
	''' Calls the reader function repeatedly and appends its text to the grid. Each call returns one
	''' value that may hold several lines joined by "&lt;aqt&gt;"; each non-empty piece becomes a
	''' row stamped with the current time. The loop stops on a query error, an empty result, the
	''' marker "&lt;eol&gt;", or the configured null display text, which is what a NULL return shows
	''' as.
	''' </summary>
	Private Sub get_data()
		On Error GoTo ErrHandler
		Dim sql As String
		Dim output_line As String
		Dim coll As Collection
		Dim err_msg As String
		Dim coll_line As Collection
		Dim coll_words As Collection
		Dim word As Object
		Dim row As DataRow
		
		Dim null_display As String
		
		null_display = opt.null_display(db)
		sql = "select " & function_name & " from dual"
		' The jump to the last row after the loop only happens when words_count is above 1.
		words_count = 1 'to satisfy logic of exiting on error
		
		Do While True
			ToolStripStatusLabel1.Text = "Getting data...."
			' The form's abort button is passed along so that a long-running fetch can be
			' cancelled from the toolbar.
			coll = disp_colinfo_collection(db, sql, ToolStripStatusLabel1, comabort, 10, 10, False, True,, err_msg)
			ToolStripStatusLabel1.Text = ""
			If Not CollectionGood(coll) Then
				ToolStripStatusLabel1.Text = err_msg
				Exit Do
			End If
			If coll.Count > 0 Then
				'ok lets put the returned value into the first column
				coll_line = coll.Item(1)
				output_line = coll_line.Item(1)
				'If output_line = "<eol>" or null_display then don't add a row
				If output_line = "<eol>" Then
					Exit Do
				ElseIf output_line = null_display Then 
					Exit Do
				End If
				coll_words = splitup_line_coll(output_line, "<aqt>")
				For Each word In coll_words
					If word <> "" Then
						With xg
							row = .DataRows.AddNew
                            row.Cells(0).Value = VB6Format(Now, "HH:mm:ss")
                            row.Cells(1).Value = word
                            row.EndEdit()
							row = Nothing
						End With
					End If
				Next 
				
			Else
				Exit Do
			End If
		Loop 
		If Not xg.DataRows Is Nothing Then
			If xg.DataRows.Count > 0 And words_count > 1 Then
					' Moves to the newest row so the latest output stays in view.
					xg.CurrentCell = xg.DataRows(xg.DataRows.Count - 1).Cells(0)
			End If
		End If
        If gridsel IsNot Nothing Then
            gridsel.ResetSelection()
        End If
        SetRowSelectorWidth(xg)
		Exit Sub
ErrHandler: 
		Call err_msg_simple("get_data", Err.Description)
	End Sub
    Private Sub init_grid()
        Try
            With xg
                grid_setup_xg(xg, True, True, "simple")
                ' Two columns: the fetch time (80 wide) and the output text (500 wide).
                grid_setcols_xg(xg, "Approx Time,Text", "80,500", False)
                Dim rowTemplate As New DataRow(New NumberedRowSelector())
                xg.DataRowTemplate = rowTemplate
                xg.RowSelectorPane.Visible = True
                xg.BorderStyle = BorderStyle.None
                GridSetHotStyle(xg)
				' Rows start with variable height, bounded by the min and max heights in the
				' connection options.
				grid_varh = True
				grid_set_rowheights_xg(xg, grid_varh, opt.minheight(db), opt.maxheight(db))
			End With
            gridsel = New GridSelection(False)
            gridsel.SetGrid(xg)
			With xg
				For Each col As Xceed.grid.Column in .Columns 'Define handle for column visible index changed
					' Any column reorder clears the selection through ColVisibleIndexChanged.
					AddHandler col.VisibleIndexChanged, AddressOf ColVisibleIndexChanged
				Next col
			End With

        Catch ex As Exception
            Call err_msg_simple("dbaoraout > init_grid: ", ex.Message)
        End Try
    End Sub
	
	''' <summary>
	''' The order matters: the function name must be known before the existence check and the first
	''' fetch, and the grid must exist before get_data adds rows.
	''' </summary>
	Public Sub setvars(ByRef indb As AQTDatabase)
		On Error GoTo ErrHandler
		Dim refresh_intervals As Integer
		db = indb
		function_name = Get_Setting("Options", "dbmsfunc", "")
		If function_name = "" Then
			' With no saved name, the default is uid.AQT_READ_DBMS in upper case, e.g. user scott
			' gives SCOTT.AQT_READ_DBMS.
			function_name = UCase(db.uid & ".aqt_read_dbms")
		End If
		check_function_exists()
		init_grid()
		Call enable_output(True)
		refresh_intervals = Val(Get_Setting("Options", "dbmsint", "5"))
		' Ticking chkauto here fires chkauto_CheckStateChanged, which starts Timer1.
		If Get_Setting("Options", "dbmsauto", "N") = "Y" Then
			chkauto.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		refresh_interval = CInt(Val(CStr(refresh_intervals)))
		' Setting this text fires txtref_TextChanged, which clamps the value and sets Timer1's
		' real interval.
		txtref.Text = CStr(refresh_intervals)
		Call get_data()
		Exit Sub
ErrHandler: 
		Call err_msg_simple("setvars", Err.Description)
	End Sub

	Private Sub chkauto_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkauto.CheckStateChanged
		Try
			' The interval box and the timer are enabled only while auto refresh is ticked, and
			' the choice is saved for the next window.
			txtref.Enabled = chkauto.CheckState = System.Windows.Forms.CheckState.Checked
			Timer1.Enabled = chkauto.CheckState = System.Windows.Forms.CheckState.Checked
			Call Save_Setting("Options", "dbmsauto", CStr(IIf(chkauto.CheckState = System.Windows.Forms.CheckState.Checked, "Y", "N")))
        Catch ex As Exception
			Call err_msg_simple("dbaoraout > chkauto_CheckStateChanged: ", ex.Message)
		End Try
	End Sub
	
	Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
		' Sets the shared abort flag, which is how a running fetch is told to stop.
		abort = True
	End Sub
	
	Private Sub dbaoraout_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		Try
			dbamdi.setactive(Me)
			dbamdi.set_caption(db)
        Catch ex As Exception
            Call err_msg_simple("dbaoraout > dbaoraout_Activated: ", ex.Message)

        End Try
	End Sub
	
	Private Sub dbaoraout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo ErrHandler
		Dim wintitle As String
		
		Call initialise_form(Me)
		
		'get toolbars
		ts.Items.Clear()
		ts.ImageList = dbamdi.imglAQT
		default_toollist = "refresh,,varwidth,cancel"
		toolbar_id = "ora"
		showcaption = 2
		toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption)

        Call show_toolbar()
        FillContextMenuFromMenu(cms, mened)
        Call set_backcolor(Me, db)
	
		wintitle = "DBMS Output"
		' Each new window takes the next sequence number, which is passed to add_button for its
		' MDI button.
		dbaoraout_seq = dbaoraout_seq + 1
		button_id = dbamdi.add_button(Me, "oradbms", wintitle, "C", dbaoraout_seq, sbutt)
		wintitle = wintitle & " - " & db.name
		sbutt.ToolTipText = wintitle
		Me.Text = wintitle
		Call do_resize()
		Exit Sub
ErrHandler: 
		Call err_msg_simple("Form_Load", Err.Description)
	End Sub
    ''' <summary>
    ''' Places Panel1 below the toolbar, leaving more room when showcaption is 1, and fills the rest
    ''' of the form with margins.
    ''' </summary>
    Private Sub do_resize()
        Dim ctop As Integer
        If showcaption = 1 Then
            ctop = 45
        Else
            ctop = 25
        End If
        Panel1.Top = ts.Top + ctop + 5
        Panel1.Height = Me.Height - Panel1.Top - 70
        Panel1.Width = Me.Width - Panel1.Left - 20

    End Sub
	
	Private Sub show_toolbar()
		On Error Resume Next
		
		toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption)
		Call setup_toolbar_ts(ts, toolbar_id, toollist, showcaption)
		
		' The auto-refresh checkbox, interval box, seconds label and abort button are placed on
		' the toolbar after the configured buttons.
		ts.Items.Add(New ToolStripSeparator())
		ts.Items.Add(New ToolStripControlHost(chkauto))
		ts.Items.Add(New ToolStripControlHost(txtref))
		ts.Items.Add(New ToolStripControlHost(lblsecs))
        ts.Items.Add(New ToolStripControlHost(comabort))
    End Sub
	
	Private Sub dbaoraout_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Try
            ' Output is turned off before the window is unregistered from the MDI form.
            Call enable_output(False)
            dbamdi.do_unload(Me)
        Catch ex As Exception
            Call err_msg_simple("dbaoraout > dbaoraout_FormClosed: ", ex.Message)
        End Try
	End Sub
	
	Private Sub menclear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclear.Click
		If MsgBox("Do you want to clear the contents of the grid?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			xg.DataRows.Clear()
		End If
	End Sub
	
	Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
		Call show_help((65), Me)
	End Sub
	
	Private Sub menprint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprint.Click
		Call Grid_Print(xg)
	End Sub
	
	Private Sub menref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menref.Click
		Call get_data()
	End Sub
	
	Private Sub mensel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensel.Click
		'select all
		gridsel.SelectAll()
	End Sub
	
	Private Sub mentwo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub
	
	Private Sub menvarh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menvarh.Click
		On Error GoTo ErrHandler
		
		grid_varh = Not grid_varh
        grid_set_rowheights_xg(xg, grid_varh, opt.minheight(db), opt.maxheight(db))
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
		menvarh.Checked = grid_varh
		
		Exit Sub
ErrHandler: 
		Call err_msg_simple("dbaoraout > menvarh_Click: ", Err.Description)
	End Sub
	
	''' <summary>
	''' Routes toolbar buttons by their Tag, reusing the menu handlers.
	''' </summary>
	Private Sub tb_ButtonClick(ByVal Button As ToolStripButton)
		Try
			Select Case Button.Tag
				Case "refresh" : menref_Click(menref, New System.EventArgs())
				Case "text" : menclear_Click(menclear, New System.EventArgs())
				Case "varw" : menvarh_Click(menvarh, New System.EventArgs())
			End Select
        Catch ex As Exception
			Call err_msg_simple("dbaoraout > tb_ButtonClick: ", ex.Message)
		End Try
	End Sub
	
	''' <summary>
	''' Fetches once every refresh_interval2 ticks, so long intervals work as several shorter ticks.
	''' </summary>
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		Try
			refresh_count = refresh_count + 1
			If refresh_count >= refresh_interval2 Then
                Call get_data()
                'Reset the refresh counter
                refresh_count = 0
            End If
        Catch ex As Exception
			Call err_msg_simple("dbaoraout > Timer1_Tick: ", ex.Message)
		End Try
	End Sub
	
	Private Sub txtref_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtref.TextChanged
		On Error GoTo ErrHandler
		
		' Non-numeric text gives 0 through Val, which is then raised to the 5 second minimum.
		refresh_interval = Val(txtref.Text)
		If refresh_interval < 5 Then
			refresh_interval = 5
		End If
		Call Save_Setting("Options", "dbmsint", CStr(refresh_interval))
		' Intervals over 30 seconds are split into equal ticks of at most 30 seconds. For example,
		' 100 gives refresh_interval2 = Int(3.33)+1 = 4 and ticks of 25 seconds, so a fetch every
		' 100 seconds; 70 gives 3 ticks of CInt(23.3) = 23 seconds, so 69 seconds.
		If refresh_interval > 30 Then
			refresh_interval2 = Int((refresh_interval / 30)) + 1
            refresh_interval = CInt(refresh_interval / refresh_interval2)
        Else
            refresh_interval2 = 0
            refresh_interval = refresh_interval
        End If
        ' Timer1.Interval is in milliseconds.
        Timer1.Interval = refresh_interval * 1000
		Exit Sub
ErrHandler: 
        Call err_msg_simple("txtref_Change", Err.Description)
	End Sub
    ''' <summary>
    ''' Toolbar items are matched by their lower-cased Name. Both "cancel" and "clear" go to the
    ''' clear handler, which asks for confirmation first.
    ''' </summary>
    Private Sub ts_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        Dim item As String

        item = e.ClickedItem.Name.ToLower
        Select Case item
            Case "refresh" : menref_Click(menref, New System.EventArgs())
            Case "cancel" : menclear_Click(menclear, New System.EventArgs())
            Case "varwidth" : menvarh_Click(menvarh, New System.EventArgs())
            Case "clear" : menclear_Click(menclear, New System.EventArgs())

            Case Else
                If philc Then
                    MsgBox("Unknown item: " & e.ClickedItem.ToString)
                End If

        End Select
    End Sub
    Private Sub xg_CurrentCellChanged(sender As Object, e As EventArgs) Handles xg.CurrentCellChanged
        Try
            ' Holding Shift extends the selection to the new cell; otherwise a new selection
            ' starts there. Any errors are ignored.
            If My.Computer.Keyboard.ShiftKeyDown Then
                gridsel.EndSelection()
            Else
                gridsel.StartSel()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub xg_DoubleClick(sender As Object, e As EventArgs) Handles xg.DoubleClick
        mencell_Click(mencell, New System.EventArgs())

    End Sub
    Private Sub cms_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cms.ItemClicked
        Dim s As String

        s = e.ClickedItem.Text.ToLower
        Select Case s
            Case "select all" : Call mensel_Click(mensel, New System.EventArgs())
            Case "copy cells" : Call mencopy_Click(mencopy, New System.EventArgs())
            Case "display cell" : Call mencell_Click(mencell, New System.EventArgs())
        End Select

    End Sub

    Private Sub mencopy_Click(sender As Object, e As EventArgs) Handles mencopy.Click
        Call do_copy_new_xg(xg, ToolStripStatusLabel1, dbamdi, False, gridsel)
    End Sub

    Private Sub mencell_Click(sender As Object, e As EventArgs) Handles mencell.Click
        ' Nothing is shown when there is no current cell or it holds no value.
        If xg.CurrentCell Is Nothing OrElse xg.CurrentCell.Value Is Nothing Then Exit Sub
        Call msg_box(xg.CurrentCell.Value.ToString, Me, "", True, True, False, True, xg)
    End Sub
    Private Sub ColVisibleIndexChanged(sender As Object, e As EventArgs)
        If gridsel IsNot Nothing Then
            gridsel.ResetSelection()
        End If
    End Sub
    Private Sub dbaoraout_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        do_resize()

    End Sub

    Private Sub dbaoraout_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        do_resize()
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub
End Class
