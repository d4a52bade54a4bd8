' Lets the user copy objects listed on the calling dbatab form into a favourites folder in one go.
' The caller must set f, db, dbname, creator, creator_id and DisplayingObjSearch before showing
' the form, because Load reads them. Load fills the folder list, builds the grid, copies the
' source rows into it and carries over the source filter text. OK appends each ticked row that the
' filter shows to the favourites file. The subfolder button writes a node line and sets
' changed_folders, which makes OK refresh the folder data.
Option Strict Off
Option Explicit On
Imports Xceed.Grid

Friend Class dbafavmult
	Inherits System.Windows.Forms.Form
	
	'Form containing tables found
	
	Public f As dbatab
	''' <summary>
	''' Owner name passed to get_tabname for every row, except when DisplayingObjSearch is set.
	''' </summary>
	Public creator As String
	''' <summary>
	''' Stored with each favourite that comok_Click adds.
	''' </summary>
	Public creator_id As String
	Public db As AQTDatabase
	Public dbname As String
	''' <summary>
	''' When True, each source row supplies its own owner in cell 0 and the name in cell 1;
	''' otherwise cell 0 is the name and creator is the owner.
	''' </summary>
	Public DisplayingObjSearch As Boolean
    ''' <summary>
    ''' Set only after a subfolder is created, and cleared again on Load.
    ''' </summary>
    Private changed_folders As Boolean
	''' <summary>
	''' While True, text changes to txtfilter do not re-filter the grid, so text can be set from
	''' code without running a filter.
	''' </summary>
	Dim DoNotFilter As Boolean

    Private Sub setup_grid()
        Try
            ModGrid.grid_setup_xg(xg, True, True, "simple")
            ' Column order fixes the cell indexes used elsewhere: 0 is the tick box, 1 the name, 2
            ' the type text, 3 the user's description, and 4 to 6 are narrow hidden-width columns
            ' for the id, the trimmed id and the type code.
            ModGrid.grid_setcols_xg(xg, "Select,Name,Type,Add a Description,TnameId,TnameId2,objtype", _
                                    "80,200,100,200,10,10,10", False, _
                                    "b,s,s,s,s,s,s", _
                                    "t,t,t,t,f,f", "f,t,t,f,t,t", True, "", False, "")
            xg.SingleClickEdit = True
        Catch ex As Exception
            err_msg_simple("dbafavmult > setup_grid(): ", ex.Message, "")
        End Try
    End Sub
	
	Private Sub load_grid()
		Dim a As Integer
		Dim s As String
		Dim ColumnCount As Short
		Dim aqtt As New aqttimer(1)
        Dim thres As Boolean
        Try
            ' With this option on, rows the source filter hides are skipped and the filter box is
            ' disabled. For example, if 3 of 10 source rows are visible, only those 3 are copied.
            thres = opt.DoNotUseFilter.value
            Dim enabled As Boolean = True
            s = f.txtfilter.Text
            ColumnCount = f.getxgtab.Columns.Count
            a = 0
            For Each dr As DataRow In f.getxgtab.DataRows
                If thres And (Not dr.Visible) Then
                    enabled = False
                Else
                    Dim newx As DataRow = xg.DataRows.AddNew()
                    newx.Cells(0).Value = True
                    If DisplayingObjSearch Then
                        newx.Cells(1).Value = get_tabname(db, Trim(dr.Cells(0).Value), Trim(dr.Cells(1).Value), False, "", False, False, "")
                    Else
                        newx.Cells(1).Value = get_tabname(db, creator, Trim(dr.Cells(0).Value), False, "", False, False, "")
                    End If
                    ' The source row's Tag holds the object type code; it is turned into readable
                    ' text here and also kept raw in cell 6.
                    newx.Cells(2).Value = get_objdesc_from_type(db.db_group, CStr(dr.Tag))
                    newx.Cells(3).Value = ""
                    ' The id comes from the source grid's last column. Cell 5 gets a trimmed copy
                    ' only when the source has more than one column.
                    Dim tname As String = dr.Cells(ColumnCount - 1).Value
                    newx.Cells(4).Value = tname
                    If ColumnCount > 1 Then newx.Cells(5).Value = Trim(tname)
                    newx.Cells(6).Value = dr.Tag
                    newx.EndEdit()
                    newx = Nothing
                End If
            Next
            ' Copies the source filter text without filtering yet; the explicit call below then
            ' applies it once.
            If Len(s) > 0 Then
                DoNotFilter = True
                txtfilter.Text = s
                DoNotFilter = False
            End If
            txtfilter.Enabled = enabled

            txtfilter_TextChanged(Nothing, Nothing)
            If dbug Then mod_trace("dbafavmult>load_grid", aqtt.GetElapsed, "", "", "", "", "", "", "")
        Catch ex As Exception
            err_msg_simple("dbafavmult > load_grid: ", ex.Message, "")
        End Try
    End Sub

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds every ticked row that the filter shows to the favourites folder chosen in cmbfolder,
    ''' with its description. An object already in that folder is not added twice. Wired by
    ''' AddHandler in the designer piece.
    ''' </summary>
    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim fn As String, folder As String, objname As String, objtype As String
        Try
            fn = db.fav_fname
            folder = cmbfolder.Text
            For Each dr As DataRow In xg.DataRows
                ' A ticked row that the filter hides is not added.
                If dr.Visible AndAlso CBool(dr.Cells(0).Value) Then
                    objname = CStr(dr.Cells(1).Value)
                    objtype = CStr(dr.Cells(6).Value)
                    ' A duplicate is matched on file, database, folder, name and type together.
                    If Not favourites_object_exists(fn, dbname, FAV_OBJ, folder, objname, objtype) Then
                        ' Semicolons are stripped from the description because the favourites file
                        ' uses semicolon-separated fields, as in the node line built in
                        ' comrun_Click.
                        favourites_add(fn, folder, dbname, objname, objtype, Replace(CStr(dr.Cells(3).Value), ";", ""), creator_id, CStr(dr.Cells(4).Value), CStr(dr.Cells(5).Value))
                    End If
                End If
            Next
            If changed_folders Then favourites_changed_folders(fn)
            Me.Close()
        Catch ex As Exception
            err_msg_simple("dbafavmult > comok_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub comrun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrun.Click
        Dim st As String, fn As String
        Dim folder_path As String
        Try
            fn = db.fav_fname
            st = InputBox("Enter folder name. This will be a subfolder of folder """ & cmbfolder.Text & """")
            If st = "" Then Return
            ' For example, folder "Sales" and input "Q1;old" give the path "Sales\Q1 old".
            st = Replace(st, ";", " ")
            folder_path = cmbfolder.Text & "\" & st
            If favourites_object_exists(fn, dbname, "node", folder_path, "", "") Then MsgBox("A folder with this name already exists") : Exit Sub
            st = "node" & ";" & dbname & ";" & folder_path & ";"
            ' Appends the node line, reloads the folder list and selects the new folder so that OK
            ' files objects into it.
            save_file(fn, st, True, False, False, False, False, False)
            favourites_show_nodes(db, cmbfolder, dbname)
            cmbfolder.Text = folder_path
            changed_folders = True
        Catch ex As Exception
            err_msg_simple("dbafavmult > comrun_click: ", ex.Message, "")
        End Try
    End Sub

	Private Sub dbafavmult_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me, False)
            lblcaption.Text = f.Text
            favourites_show_nodes(db, cmbfolder, dbname)
            setup_grid()
            load_grid()
            ' The placeholder is set while filtering is suppressed, so it is never applied as a
            ' filter string.
            DoNotFilter = True
            If txtfilter.Text = "" Then txtfilter.Text = "Filter objects"
            DoNotFilter = False
            changed_folders = False

        Catch ex As Exception
            err_msg_simple("dbafavmult > dbafavmult_Load: ", ex.Message, "")
        End Try
	End Sub

    Public Sub menclose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menclose.Click
        Me.Close()
    End Sub

    Private Sub mensel0_click(ByVal sender As Object, ByVal e As EventArgs) Handles _mensel_0.Click
        mensel_Click(0)
    End Sub
    Private Sub mensel1_click(ByVal sender As Object, ByVal e As EventArgs) Handles _mensel_1.Click
        mensel_Click(1)
    End Sub
    ''' <summary>
    ''' Index 0 ticks every row and any other index unticks them. This includes rows hidden by the
    ''' filter, which comok_Click still skips.
    ''' </summary>
    Public Sub mensel_Click(ByVal index As Integer)
        Dim a As Integer
        Try
            For a = 0 To xg.DataRows.Count - 1

                If index = 0 Then
                    xg.DataRows(a).Cells(0).Value = True
                Else
                    xg.DataRows(a).Cells(0).Value = False
                End If
            Next
        Catch ex As Exception
            err_msg_simple("dbafavmult > mensel_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub txtfilter_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtfilter.DoubleClick
        FilterDoubleClick(txtfilter, "", "Filter objects")
    End Sub
    Private Sub txtfilter_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtfilter.Enter
        FilterEnter(txtfilter, "Filter objects")
    End Sub
    Private Sub txtfilter_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtfilter.Leave
        FilterReset(txtfilter, "Filter objects")
    End Sub
    Private Sub txtfilter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtfilter.TextChanged
        Try
            ' The colour is updated before the DoNotFilter check, so it also changes while
            ' filtering is suppressed.
            SetFilterColour(txtfilter, "Filter")
            If DoNotFilter Then Exit Sub
            do_filter_xg(txtfilter.Text, xg, ToolStripStatusLabel1, 1, 0, "object", -1, -1, "")
        Catch ex As Exception
            err_msg_simple("dbafavmult > txtfilter_TextChanged: ", ex.Message, "")
        End Try
    End Sub

End Class
