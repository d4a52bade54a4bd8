' Shows a history of procedure runs, read from a text file into an Xceed grid, and lets the user
' pick one entry to hand back through the shared ProcHistory record. Set_ProcHist copies a grid
' row's cells into ProcHistory, and DisplayText, write_history and ProcHistReturn each call it
' first and then read the result. GridSetup builds the columns and loads history_file. The open,
' save and purge menus change or rewrite that file, and purge rewrites it through write_history
' before rebuilding the grid. While gridloading is True, the row and cell change handlers do
' nothing, so a rebuild does not fire them.
Imports Xceed.Grid
Friend Class dbaprochist
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the history file being shown. The caption, save dialog default, purge and reload all
    ''' use it.
    ''' </summary>
    Dim history_file As String
    ''' <summary>
    ''' True while GridSetup rebuilds the grid, so DisplayText and the selection handler ignore the
    ''' change events that a rebuild raises.
    ''' </summary>
    Dim gridloading As Boolean
    Dim gridsel As GridSelection
    ''' <summary>
    ''' Overload taking a row index, used by write_history to walk rows by position. Looks up the
    ''' DataRow and hands it to the DataRow overload.
    ''' </summary>
    Private Sub Set_ProcHist(ByRef rowno As Integer) 'sets ProcHistory from grid row
        'rec: the row number
        Dim dr As DataRow = xgHist.DataRows(rowno)
        Set_ProcHist(dr)
    End Sub

    Private Sub Set_ProcHist(ByRef dr As DataRow) 'sets ProcHistory from grid row
        ' With Resume Next, a missing cell or a failed conversion skips only that assignment. That
        ' ProcHistory field then keeps its value from the previous row.
        On Error Resume Next
        If dr Is Nothing Then Exit Sub
        ProcHistory.dbs = CStr(dr.Cells.Item("Database").Value)
        ProcHistory.elapsed = CStr(dr.Cells.Item("Elapsed").Value)
        ' The Result column is read by position, index 6 in the column list, not by name.
        ' Reordering the columns in GridSetup would change which cell this reads.
        ProcHistory.result = CStr(dr.Cells.Item(6).Value)
        ProcHistory.pcreator = CStr(dr.Cells.Item("creator").Value)
        ProcHistory.pname = CStr(dr.Cells.Item("name").Value)
        ProcHistory.Parms = CStr(dr.Cells.Item("parms").Value)
        ProcHistory.pname_id = CStr(dr.Cells.Item("nameid").Value)
        Dim d As String = CStr(dr.Cells.Item("date").Value)
        ' If the hidden date cell does not parse, ProcHistory.time is left as it was rather than
        ' cleared.
        If IsDate(d) Then
            ProcHistory.time = CDate(d)
        End If


        ProcHistory.SectionName = CStr(dr.Cells.Item("sect").Value)
        ProcHistory.Overload = CStr(dr.Cells.Item("ov").Value)
        ProcHistory.pname_id2 = CStr(dr.Cells.Item("nameid2").Value)

    End Sub

    Private Sub comexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comexit.Click
        Me.Close()
    End Sub
    Private Sub comret_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comret.Click
        ProcHistReturn()
    End Sub
    ''' <summary>
    ''' Both the return button and the double-click handlers end up here. A row with empty creator
    ''' and name is treated as no selection, and the form stays open.
    ''' </summary>
    Private Sub ProcHistReturn()
        Dim dr As DataRow = xgHist.CurrentRow
        If dr Is Nothing Then Exit Sub
        Set_ProcHist(dr)
        If ProcHistory.pcreator = "" And ProcHistory.pname = "" Then
            Exit Sub
        Else
            ' Raises the flag on dbarunproc before closing, with ProcHistory already filled from
            ' the chosen row.
            dbarunproc.prochist_return = True
            Me.Close()
        End If

    End Sub

    Private Sub dbaprochist_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me, False)
            set_backcolor(Me, Nothing)
            ' The 3 and 50 passed here match the values used in dbaprochist_Closed when the
            ' position is saved.
            window_setpos_simple(Me, 3, 50, "ProcHist", False, False, 0, 0, 0, 0, False, False)
            ' Each opening starts on the default file; a purge keeps the file opened here.
            history_file = history_filename_proc_new
            GridSetup()
            init_menubar(MenuStrip1)
            set_caption()

        Catch ex As Exception

            err_msg_simple("dbaprochist > dbaprochist_Load: ", ex.Message, "")
        End Try

    End Sub

    Private Sub GridSetup()
        Try
            ' Clearing rows and columns raises grid events. The flag keeps DisplayText from acting
            ' on a half-built grid.
            gridloading = True

            xgHist.DataRows.Clear()
            xgHist.Columns.Clear()
            xgHist.Visible = False
            grid_setup_xg(xgHist, True, True, "simple")
            ' The first seven columns are visible. The hidden ones (creator, name, parms, date,
            ' nameid, sect, ov, nameid2) hold the values Set_ProcHist reads by name.
            grid_setcols_xg(xgHist, "Date,Time,Database,Procedure,Parms,Elapsed,Result (click to expand),creator,name,parms,date,seq,nameid,sect,ov,nameid2", "80,50,80,180,140,60,200,10", False, "", "t,t,t,t,t,t,t,f,f,f,f,f,f,f,f,f", "", True, "", False, "")

            ' history_file is set to the default file only when no file has been chosen yet, so a
            ' purge after opening another file reloads that file.
            If history_file = "" Then history_file = history_filename_proc_new
            xgHist.RowSelectorPane.Visible = True
            ' Row numbers and the row selector pane are set up before the file is read into the
            ' grid.
            Grid_Add_Numbers(xgHist)
            history_read_proc_xg(history_file, xgHist)

            GridApplyStyle(xgHist, "", "AQT1")

            gridsel = New GridSelection(False)
            gridsel.SetGrid(xgHist)

            ' Sorts descending on the Date and Time columns, so the latest runs show first.
            xgHist.Columns(0).SortDirection = SortDirection.Descending
            xgHist.Columns(1).SortDirection = SortDirection.Descending
            xgHist.BorderStyle = BorderStyle.FixedSingle

            SetRowSelectorWidth(xgHist)
            xgHist.Visible = True
            gridloading = False

        Catch ex As Exception

            err_msg_simple("dbaprochist > GridSetup: ", ex.Message, "")
        End Try

    End Sub

    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
    Private Sub menopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopen.Click
        Try
            Dim history_filename As String


            ' The dialog starts at the default history file if it exists. Otherwise it starts in
            ' the configured history directory, or with no initial directory.
            history_filename = history_filename_proc_new
            dlgOpen.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"

            If IO.File.Exists(history_filename) Then
                dlgOpen.FileName = history_filename
            Else
                If IO.Directory.Exists(opt.histdir.value) Then
                    dlgOpen.InitialDirectory = opt.histdir.value

                Else
                    dlgOpen.InitialDirectory = ""

                End If
            End If


            'Set the default filter index to the Text Files entry.
            dlgOpen.FilterIndex = 1
            'Display the OpenFileDialog form
            If dlgOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Copies the chosen name into the save dialog, so a later save defaults to the
                ' opened file.
                dlgSave.FileName = dlgOpen.FileName
                history_file = dlgOpen.FileName

                set_caption()
                xgHist.Visible = False
                ' Only the rows are cleared and reloaded here. The columns set up by GridSetup are
                ' kept.
                xgHist.DataRows.Clear()

                history_read_proc_xg(history_file, xgHist)
                xgHist.Visible = True
            End If

            Exit Sub

        Catch ex As Exception

            err_msg_simple("dbaprochist > menopen_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub set_caption()
        Me.Text = "Run Procedure History (" & history_file & ")"
    End Sub
    Private Sub menoptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menoptions.Click
        opt_flag = "N"
        dbaoptions.start_tab = "hist"
        dbaoptions.db = Nothing
        dbaoptions.Show(dbamdi)

    End Sub
    Private Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
        Try
            Dim history_filename As String


            ' The save dialog starts at the file being shown. If that file is gone and the history
            ' directory does not exist either, the save stops with a message.
            history_filename = history_file
            dlgSave.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"

            If IO.File.Exists(history_filename) Then
                dlgSave.FileName = history_filename
            Else
                If IO.Directory.Exists(opt.histdir.value) Then
                    dlgSave.InitialDirectory = opt.histdir.value

                Else

                    MessageBox.Show("Invalid file Path. See Options > File Locations - Location of History Files")

                    Exit Sub

                End If
            End If


            'Set the default filter index to the Text Files entry.
            dlgSave.FilterIndex = 1
            'Display the SaveFileDialog form
            If dlgSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
                dlgOpen.FileName = dlgSave.FileName
                history_filename = dlgOpen.FileName

                ' Passes the full row count, so every grid row is written. history_file is not
                ' changed, so the caption and purge still refer to the file that was opened.
                write_history(history_filename, xgHist.DataRows.Count, False)

            End If


            Exit Sub

        Catch ex As Exception

            err_msg_simple("dbaprochist > mensave_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub write_history(ByRef fname As String, ByRef numentries As Integer, Optional ByRef remove_failed_SQL As Boolean = False)
        On Error GoTo L0

        'writes the history file from the grid
        Dim stream As System.IO.StreamWriter
        Dim linestr As String

        Dim xcnt As Integer
        Dim n As Integer
        ' numentries is only read here, so a count larger than the grid is handled without
        ' changing the caller's variable.
        n = numentries
        ' n is capped at the row count: with 10 rows and 50 requested, n = 10 and
        ' rows 9 down to 0 are written.
        If numentries > xgHist.DataRows.Count Then
            n = xgHist.DataRows.Count
        End If
        Dim startdate As String = ""
        ' Passing False overwrites the file rather than appending, and the file is written as
        ' Unicode text.
        stream = My.Computer.FileSystem.OpenTextFileWriter(fname, False, System.Text.Encoding.Unicode)


        ' Rows are written from index n-1 down to 0. When remove_failed_SQL is True, rows whose
        ' result is not "OK" are skipped.
        For xcnt = n - 1 To 0 Step -1
            Set_ProcHist(xcnt)
            If remove_failed_SQL AndAlso ProcHistory.result <> "OK" Then
            Else
                linestr = history_proc_record_to_string()
                stream.WriteLine(linestr)


            End If

        Next


        stream.Close()


        MsgBox(n & " entries written to " & fname, MsgBoxStyle.Information)
        Exit Sub


' Any error while opening or writing jumps here. The error is reported, and the entry count
' message is not shown.
L0:
        err_msg_simple("write_history", Err.Description, "")


    End Sub
    Private Sub xgHist_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgHist.CurrentCellChanged
        If gridloading Then Exit Sub
        ' Starts the GridSelection's selection handling whenever the current cell moves, except
        ' during a grid rebuild.
        gridsel.StartSel()

    End Sub


    Private Sub Cell_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgHist.DoubleClick


        ProcHistReturn()



    End Sub


    ''' <summary>
    ''' A double-click on a data row goes through the return button's handler, which calls
    ''' ProcHistReturn.
    ''' </summary>
    Private Sub dataRowTemplate1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.DoubleClick
        comret_Click(comret, New EventArgs)
    End Sub




    Private Sub xgHist_CurrentColumnChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgHist.CurrentColumnChanged
        DisplayText()
    End Sub

    Private Sub xgHist_CurrentRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgHist.CurrentRowChanged
        DisplayText()

    End Sub

    Private Sub DisplayText()
        Try
            If gridloading Then Exit Sub
            Dim dr As DataRow = xgHist.CurrentRow
            If dr Is Nothing Then Exit Sub

            Set_ProcHist(dr)

            ' When the current cell is in the Result column, text1 shows that cell's full text.
            ' Otherwise it shows a summary built from the Date and Time cells and the database.
            If xgHist.CurrentColumn.Index = 6 Then
                text1.Text = xgHist.CurrentCell.Value.ToString
            Else
                text1.Text = "Procedure run on " & dr.Cells(0).Value & " - " & dr.Cells(1).Value & " against database " & ProcHistory.dbs
            End If


        Catch ex As Exception

            err_msg_simple("dbaprochist > xgHist_DataRowsChanged: ", ex.Message, "")
        End Try
    End Sub


    Private Sub menpurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menpurge.Click
        Try
            Dim msg As String
            Dim newnum As Integer

            msg = InputBox("Enter the number of entries you wish to retain in the Procedure History file " & history_file)
            ' An empty answer, including Cancel on the input box, leaves the file untouched.
            If msg = "" Then Exit Sub

            If Not IsNumeric(msg) Then
                MsgBox("You must enter a numeric value")
                Exit Sub
            End If
            ' Val returns a Double, and assigning it to an Integer rounds it. For example, "12.7"
            ' keeps 13 entries. A negative value becomes 0, which leaves the file empty.
            newnum = Val(msg)
            If newnum < 0 Then
                newnum = 0
            End If

            'write out the first newnum entries, then reload grid
            write_history(history_file, newnum, False)
            ' Rebuilds the whole grid from the rewritten file, so the grid shows only the entries
            ' that were kept.
            GridSetup()

            Exit Sub

        Catch ex As Exception

            err_msg_simple("dbaprochist > menpurge_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgHist_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xgHist.MouseDoubleClick

        'Checks that a cell in a data row is double clicked
        Dim gc As Cell = xgHist.CurrentCell
        ' Double-clicks on an empty grid, with no current cell, or on a non-data row such as a
        ' header are ignored.
        If xgHist.DataRows.Count < 1 Then Exit Sub
        If gc Is Nothing Then Exit Sub
        If Not TypeOf xgHist.CurrentRow Is DataRow Then Exit Sub
        ProcHistReturn()

    End Sub

    Private Sub dbaprochist_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Saves the window position under the same 3 and 50 values used to restore it in Load.
        window_savepos_simple(Me, 3, 50, False, 0, 0)
    End Sub
End Class
