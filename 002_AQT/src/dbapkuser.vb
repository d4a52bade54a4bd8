' Lets the user keep a list of user-defined unique keys, one per table and database, stored as
' lines in the database's key file. On load, each file line is parsed into a grid row of table,
' database and columns. Add picks a table through the shared table dialog, rejects a repeat for
' the logon database, then asks for the columns through the shared key dialog. The Cols cell's
' editor carries a "..." button that reopens the key dialog for its row. OK rewrites the whole
' file from the grid. The caller must set db before the form loads.
Option Strict Off
Option Explicit On
Imports Xceed.Grid
Imports Xceed.Editors
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Viewers

Friend Class dbapkuser
	Inherits System.Windows.Forms.Form
	
	Public db As AQTDatabase
	Public Tname As String
	
	
	Dim m_previousCurrentCell As Cell
	Dim m_cellvalue As String
	Dim m_colFlag As Boolean
	
	
	''' <summary>
	''' Seeds the shared key dialog with the existing columns, then shows it modally. It returns the
	''' chosen columns only when dbapk_return is True. An empty string means the user cancelled, and
	''' both callers rely on that.
	''' </summary>
	Private Function get_pks(ByRef Tname As String, ByRef cols As String) As String
		pk_splitcols(cols, 3, db, Tname)
		dbapk.db = db
		dbapk.Tname = Tname
		dbapk.called_by_data = False
		dbapk.ask_to_save_pk = False
		dbapk.auto_save_pk = False
		dbapk.ShowDialog()
		If dbapk_return = True Then
			get_pks = pk_setcols(3)
		Else
			get_pks = ""
		End If
	End Function
	
	
	''' <summary>
	''' Sets up the shared table dialog to pick a single table within db's group, with no database
	''' list or copy option. The result is read from the global dbanewtab_tabname after the dialog
	''' closes, and "" means nothing was chosen.
	''' </summary>
	Private Function get_table() As String
		dbanewtab_tabonly = True
		dbanewtab_schemaonly = False
		dbanewtab_comfrom = "S"
		dbanewtab.db = db
		dbanewtab.dbg = db.db_group
		dbanewtab.title = "Select Table"
		dbanewtab.set_table_list("")
		dbanewtab.showdblist = False
		dbanewtab.allow_diffdb = False
		dbanewtab.showcopy = False
		dbanewtab_type = ""
		dbanewtab.ShowDialog()
		If Len(dbanewtab_tabname) > 0 Then
			get_table = dbanewtab_tabname
		Else
			get_table = ""
		End If
	End Function
	
	
	Private Sub load_pks()
		On Error GoTo dbg_error
		
		Dim pk As pk_type
		Dim lin As String
		Dim fil As String
		Dim col As Collection
		Dim errs As String = ""
		
		pk = New pk_type
		
		' Each line is parsed into the same pk object. Lines that leave Tname empty add no row.
		fil = db.pk_filename
		col = read_file_lines(fil, errs, 0)
		Dim xrowpk As DataRow
		If col.Count > 0 Then
			For Each lin In col
				Call pk.FromString(lin)
				If pk.Tname <> "" Then
					xrowpk = xgpk.DataRows.AddNew
					xrowpk.Cells(0).Value = pk.Tname
					xrowpk.Cells(1).Value = pk.dbname
					xrowpk.Cells(2).Value = removebrak(pk.cols)
					xrowpk.EndEdit()
					xrowpk = Nothing
				End If
			Next lin
		End If
		
		xgpk.Columns(0).Width = 200
		Exit Sub
		
' Rows added before a failure stay in the grid.
dbg_error: 
		Call err_msg_simple("load_pks", Err.Description, "")
	End Sub
	
    Private Sub comadd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comadd.Click
        On Error GoTo dbg_error

        Dim tab As String
        Dim ret As String
        Dim i As Integer
        Dim xrowpk As DataRow
        Dim colstr As String

        tab = get_table()
        If tab = "" Then Exit Sub
        'Check if table is already present
        For i = 0 To xgpk.DataRows.Count - 1
            ' A repeat needs both the table and the database to match. For example, an existing
            ' row ("orders", "sales") with logon database "hr" still allows adding orders.
            If xgpk.DataRows(i).Cells(0).Value = tab And xgpk.DataRows(i).Cells(1).Value = db.logon_database Then
                MsgBox("An entry for this table already exists", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Next i
        colstr = ""
        ' An empty column string opens the key dialog with no columns preselected.
        ret = get_pks(tab, colstr)
        If ret = "" Then Exit Sub

        xrowpk = xgpk.DataRows.AddNew
        xrowpk.Cells(0).Value = tab
        xrowpk.Cells(1).Value = db.logon_database
        xrowpk.Cells(2).Value = ret
        xrowpk.EndEdit()
        xrowpk = Nothing
        resize_grid_xg(xgpk, 1.4)
        ' OK stays disabled until something changes, so enabling it marks the grid as unsaved.
        comok.Enabled = True

        Exit Sub

dbg_error:
        Call err_msg_simple("comadd", Err.Description, "")
    End Sub

	Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
		Me.Close()
	End Sub
	
	Private Sub comdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdelete.Click
		' Removing the current row is only attempted when at least one row exists.
		If xgpk.DataRows.Count < 1 Then Exit Sub
		xgpk.DataRows.Remove(xgpk.CurrentRow)
		comok.Enabled = True
	End Sub
	
    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
        Call show_help(29, Me)
    End Sub
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		Call pk_write_from_grid()
		comok.Enabled = False
	End Sub
	
	''' <summary>
	''' OpenMode.Output truncates the file, so the file ends up holding exactly the grid rows that
	''' have both a table name and columns, in grid order.
	''' </summary>
	Private Sub pk_write_from_grid()
		On Error GoTo dbg_error
		
		Dim i As Short
		Dim k As Short
		Dim lin As String
		Dim pk As pk_type
		
		pk = New pk_type
		
		' k starts at 0 so the error handler only closes a handle that FreeFile actually supplied.
		' It is reset to 0 after FileClose for the same reason.
		k = 0
		k = FreeFile
		FileOpen(k, db.pk_filename, OpenMode.Output)
		
		For i = 0 To xgpk.DataRows.Count - 1
			pk.Tname = xgpk.DataRows(i).Cells(0).Value
			pk.dbname = xgpk.DataRows(i).Cells(1).Value
			pk.cols = xgpk.DataRows(i).Cells(2).Value
			If pk.Tname <> "" And pk.cols <> "" Then
				lin = pk_to_string(pk)
				PrintLine(k, lin)
			End If
		Next i
		FileClose(k)
		k = 0
		' has_pkfile follows the grid's row count, including rows skipped above for empty fields.
		db.has_pkfile = (xgpk.DataRows.Count > 0)
		
		Exit Sub
dbg_error: 
		If k > 0 Then FileClose(k)
		Call err_msg_simple("pk_write", Err.Description, "")
	End Sub
	
    Private Sub dbapkuser_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo dbg_error

        Dim txtEdt As WinTextBox
        Dim txtEdtButton As Button
        Call initialise_form(Me, False)
        Me.Text = "User-Defined Keys for " & db.name & " (" & db.pk_filename & ")"

        lblmsg.Text = "You can use this window to define Unique Keys for your tables and views. " & _
                      "This is useful in cases when these keys cannot be defined to the database."
        Call grid_setup_xg(xgpk, True, True, "simple")
        GroupByRow1.Visible = False
        Call grid_setcols_xg(xgpk, "Table,Database,Cols", "", False, "", "", "", True, "", False, "")
        ' The database column is hidden, and only Cols is made editable.
        xgpk.Columns(1).Visible = False
        xgpk.Columns(2).Width = 200
        xgpk.Columns(2).ReadOnly = False
        ColumnManagerRow1.Font = New System.Drawing.Font(ColumnManagerRow1.Font.Name, ColumnManagerRow1.Font.Size, FontStyle.Bold)

        Call load_pks()

        ' Builds one text box with a hidden "..." child button. It serves as both the editor and
        ' the viewer for Cols, and the button only shows while a cell is being edited.
        txtEdt = New WinTextBox(Xceed.Editors.EnhancedBorderStyle.None)
        txtEdtButton = New Button()
        txtEdtButton.Visible = False
        txtEdtButton.Text = "..."
        txtEdtButton.Width = 20
        txtEdtButton.BackColor = Color.LightGray
        txtEdt.Controls.Add(txtEdtButton)
        xgpk.Columns(2).CellEditorManager = New Xceed.Grid.Editors.TextEditor(txtEdt)
        AddHandler xgpk.Columns(2).CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
        AddHandler xgpk.Columns(2).CellEditorManager.DeactivatingControl, AddressOf CellEditorManager_DeactivatingControl
        xgpk.Columns(2).CellViewerManager = New Xceed.Grid.Viewers.TextViewer(txtEdt)

        Exit Sub

dbg_error:
        Call err_msg_simple("Form_Load", Err.Description, "")
    End Sub

    Private Sub dbapkuser_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
    End Sub

    ''' <summary>
    ''' Sorting changes the row order that pk_write_from_grid writes to the file, so it counts as an
    ''' unsaved change.
    ''' </summary>
    Private Sub xgpk_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgpk.Sorted
        comok.Enabled = True
    End Sub

    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As CellEditorEventArgs)
        ' Controls(1) is the "..." button added in Load. Controls(0) is the text box's own text
        ' area, which ButtonClick writes to.
        CType(CType(e.Control, Xceed.Editors.WinTextBox).Controls(1), System.Windows.Forms.Button).Visible = True
        AddHandler CType(CType(e.Control, Xceed.Editors.WinTextBox).Controls(1), System.Windows.Forms.Button).Click, AddressOf ButtonClick
    End Sub

    Private Sub CellEditorManager_DeactivatingControl(ByVal sender As Object, ByVal e As CellEditorEventArgs)
        Dim btnEdt As System.Windows.Forms.Button = DirectCast(CType(e.Control, Xceed.Editors.WinTextBox).Controls(1), System.Windows.Forms.Button)
        btnEdt.Visible = False
        ' Activation adds a Click handler each time, so removing it here keeps a single handler
        ' per editing session.
        RemoveHandler btnEdt.Click, AddressOf ButtonClick
    End Sub

    Private Sub ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim ret As String
        Dim rowIndex As Integer
        Dim tbaName As String
        Dim tcols As String

        ' The row comes from the grid's current row, because the button belongs to the shared
        ' editor and not to a particular row.
        rowIndex = xgpk.DataRows.IndexOf((xgpk.CurrentRow))
        tbaName = (xgpk.DataRows(rowIndex).Cells(0).Value).ToString
        tcols = (xgpk.DataRows(rowIndex).Cells(2).Value).ToString

        ret = get_pks(tbaName, tcols)
        If ret <> "" Then
            ' Both the open editor's text and the cell value are set, so the editor shows the
            ' chosen columns while it stays open.
            CType(xgpk.CurrentCell.CellEditorControl.Controls(0), Xceed.Editors.TextBoxArea).Text = ret
            xgpk.DataRows(rowIndex).Cells(2).Value = ret
            comok.Enabled = True
        End If
    End Sub

End Class
