' Shows past export runs from a history file in a grid, lets the user narrow them by free text and
' by job, and acts on the chosen entry: opening its folder, previewing it, opening the file or
' grid, or showing its SQL. Loading calls GridSetup, which fills the grid through LoadGrid; the
' job combo and filter box both go through FilterRows. Choosing a row stores its Export_History
' entry in selected_jh, and every action button reads that entry. Purging, deleting and Save As
' rebuild a file from the grid rows' tags through write_history, and purge and delete then reload
' the grid.
Imports Xceed.Grid
Imports Microsoft.VisualBasic.FileIO
Imports AQTUtil
Public Class dbaexporthist

    ''' <summary>
    ''' Path of the history file being shown. GridSetup sets it, menopen can change it, and purge
    ''' and delete write back to it.
    ''' </summary>
    Dim history_file As String
    ''' <summary>
    ''' True while LoadGrid refills the grid, so the row, text and combo change handlers return
    ''' early instead of reacting to half-loaded state.
    ''' </summary>
    Dim gridloading As Boolean
    ''' <summary>
    ''' Entry behind the current row, taken from the row's Tag, or Nothing when no row is current.
    ''' </summary>
    Dim selected_jh As Export_History

    Private Sub comexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comexit.Click
        Me.Close()
    End Sub

    Private Sub dbaexporthist_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            initialise_form(Me)
            ' Restores the saved window position; dbaexporthist_Closing stores it again.
            window_setpos_simple(Me, parentcode.windows_pos, bot_ht_window.exphist, "ExportHist")
            ' GridSetup must run before set_caption, because it assigns history_file, which the
            ' caption shows.
            GridSetup()

            init_menubar(MenuStrip1)
            set_menu_image(menhelp, "help")
            set_caption()
        Catch ex As Exception
            err_msg_simple("dbaexporthist > Load: ", ex.Message)
        End Try
    End Sub
    Private Sub GridSetup()
        Try
            xgHist.DataRows.Clear()
            xgHist.Columns.Clear()
            ModGrid.grid_add_column_manager_row(xgHist)
            grid_setup_xg(xgHist, True, True)
            ' Headers, widths, type codes and flags are comma lists matched by position; Append
            ' has type b and #Rows has type i, the rest s.
            grid_setcols_xg(xgHist, "Date,Job,Database,Descr,File Name,Sheet,Append,#Rows", _
             "150,100,200,100,100", False, "s,s,s,s,s,s,b,i,s,", _
            "y,y,y,y,y,y,y,y")
            history_file = history_filename_export_new
            xgHist.RowSelectorPane.Visible = True
            Grid_Add_Numbers(xgHist)
            ' The first load sizes the columns and builds the job combo from scratch.
            LoadGrid(True, True)
            ' The selection tracker is created only after the first load, and
            ' xgHist_CurrentCellChanged ignores events while it is still Nothing.
            gridsel = New GridSelection(False)
            gridsel.SetGrid(xgHist)

        Catch ex As Exception
            err_msg_simple("dbaexphist > GridSetup: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Combo entry meaning no job restriction; FilterRows and Filter_Jobname compare against it.
    ''' </summary>
    Dim AQTALL As String = "All"
    Dim OBJNAME As String = "entry"
    ''' <summary>
    ''' do_resize is passed on to the reader. reset_filters clears the text filter and rebuilds the
    ''' job combo. Refreshes pass False for both, so the current filters are applied again to the
    ''' reloaded rows.
    ''' </summary>
    Private Sub LoadGrid(ByVal do_resize As Boolean, ByVal reset_filters As Boolean)

        gridloading = True
        Try
            Dim jobnames As Collection = Nothing
            ' jobnames starts as Nothing and is handed to the reader; ResetFilters then walks it
            ' to fill the combo.
            ModHistory.history_read_export(history_file, xgHist, jobnames, "", "", do_resize)
            ' The job list is built when filters are reset or the combo is empty. A refresh keeps
            ' the current job list and the selected job.
            If reset_filters OrElse cmbjob.Items.Count = 0 Then
                ResetFilters(jobnames)
            End If
            statmsg.Text = format_word(OBJNAME, xgHist.DataRows.Count) & " displayed"
            ' Reloaded rows all start visible, so a filter pass is needed only when some text or a
            ' specific job is set.
            If txtfilter.Text <> "" Or cmbjob.Text <> AQTALL Then
                FilterRows()
            End If
        Catch ex As Exception
        End Try
        ' A separate Try ensures gridloading is cleared even when reading or filtering failed,
        ' since those errors are swallowed above.
        Try
            gridloading = False
            xgHist.Visible = True
            ' Clearing the current row first means the first row left visible by the filters
            ' becomes current.
            xgHist.CurrentRow = Nothing
            grid_set_first_visible_row_current(xgHist)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ResetFilters(jobnames As Collection)
        txtfilter.Text = ""

        ' "All" is always item 0, followed by the job names in the order received. Selecting index
        ' 0 raises SelectedIndexChanged, but that handler does nothing while gridloading is True.
        cmbjob.Items.Clear()
        cmbjob.Items.Add(AQTALL)
        For Each s As String In jobnames
            cmbjob.Items.Add(s)
        Next

        cmbjob.SelectedIndex = 0

    End Sub

    Private Sub set_caption()
        Me.Text = "Export History (" & history_file & ")"
    End Sub
    Private Sub Set_ExportHist(ByRef dr As System.Data.DataRow)

    End Sub
    ''' <summary>
    ''' Recomputes which action buttons apply to the current entry. Excel files get no sample. "sql"
    ''' files get the SQL button instead of Open. "grd" files relabel the buttons for a grid. With
    ''' no entry, sample and go-to are disabled and Open is hidden.
    ''' </summary>
    Private Sub xgHist_CurrentRowChanged(ByVal sender As Object, ByVal e As EventArgs) Handles xgHist.CurrentRowChanged
        Dim hassel As Boolean
        Dim hasopen As Boolean
        Dim hassamp As Boolean
        Dim hassql As Boolean
        Dim isgrid As Boolean
        Try
            If gridloading Then Exit Sub
            hassel = (xgHist.CurrentRow IsNot Nothing)
            Dim fname As String = ""
            btngoto.Enabled = hassel
            btnsamp.Enabled = hassel
            If hassel Then
                selected_jh = DirectCast(xgHist.CurrentRow.Tag, Export_History)
            Else
                selected_jh = Nothing
            End If
            Dim btntext As String = "File"
            If selected_jh IsNot Nothing Then
                hasopen = True
                hassamp = True
                If selected_jh.IsExcelFile Then
                    hassamp = False
                Else
                    Select Case selected_jh.FileExt
                        Case "sql"
                            hassql = True
                            hasopen = False

                        Case "grd"
                            hassamp = True
                            isgrid = True
                            btntext = "Grid"
                    End Select
                End If
            End If
            btnsamp.Text = "Show Sample of " & btntext
            If isgrid Then
                btnopen.Text = "Display Grid"
            Else
                btnopen.Text = "Open File"
            End If
            statmsg.Text = ""
            btnsamp.Enabled = hassamp
            btnopen.Visible = hasopen
            btnsql.Visible = hassql
            mensql.Enabled = True
            ' Visible buttons are packed left to right from x=10 with a 10-pixel gap, and hidden
            ' ones are skipped so no holes remain. For example, with 100-pixel buttons btnsamp
            ' sits at 10, the next at 120 and the next at 230.
            Dim pos As Integer = 10

            setpos(btnsamp, pos)
            If hasopen Then setpos(btnopen, pos)
            If hassql Then setpos(btnsql, pos)
            setpos(btngoto, pos)
            setpos(btnshowsql, pos)

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Places btn at pos and advances pos past it by its width plus the border, for the next call.
    ''' </summary>
    Private Sub setpos(btn As Button, ByRef pos As Integer)
        Dim border As Integer = 10
        btn.Left = pos
        pos += btn.Width + border
    End Sub
    Private Sub btngoto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btngoto.Click
        Try
            Dim fname As String = GetFileName()

            If fname <> "" Then
                ' Opens the folder containing the file; the file itself is not checked for
                ' existence here.
                OpenDirectory(file_dir(fname))
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub btnsamp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsamp.Click
        Try
            Dim fname As String = GetFileName()
            ' An existing "grd" file is shown as a grid and any other file as a text sample; a
            ' missing file only sets the status message.
            If fileexists(fname) Then
                If fname <> "" Then
                    If file_ext(fname).ToLower = "grd" Then
                        grid_show_grid(fname)
                    Else
                        show_file(fname)
                    End If
                End If
            Else
                FileNotFound()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns "" when nothing is selected, and callers treat "" as no file.
    ''' </summary>
    Private Function GetFileName() As String
        Try
            If selected_jh IsNot Nothing Then
                Return selected_jh.filename
            Else
                Return ""
            End If
        Catch : Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as GetFileName: "" when no entry is selected.
    ''' </summary>
    Private Function GetSQL() As String
        Try
            If selected_jh IsNot Nothing Then
                Return selected_jh.sql
            Else
                Return ""
            End If
        Catch : Return ""
        End Try
    End Function

    Private Sub btnopen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnopen.Click
        Try
            Dim fname As String = GetFileName()

            If fileexists(fname) Then
                If fname <> "" Then
                    Dim ext As String = file_ext(fname).ToLower
                    If Not fileexists(fname) Then
                        MsgBox("File " & fname & " cannot be found")
                        Exit Sub
                    End If
                    ' The extension decides the action: xls-prefixed files open the workbook at
                    ' the recorded sheet, "grd" loads the saved results, and anything else goes to
                    ' the shell's "open" verb.
                    If ext.StartsWith("xls") Then
                        ActivateExcelFileSheet(fname, selected_jh.sheet)
                    ElseIf ext = "grd" Then
                        show_saved_results(fname, statmsg)
                    Else
                        Dim ret As Long = ShellExecute(dbamdi.Handle.ToInt32, "open", fname, 1, vbNullString, vbNormalFocus)
                    End If
                End If
            Else
                FileNotFound()
            End If

        Catch ex As Exception
            err_msg_debug("ExportHist>prev", ex.Message)
        End Try
    End Sub
    Private Sub FileNotFound()
        statmsg.Text = "File cannot be found"
    End Sub
    Private Sub btnsql_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsql.Click
        Try
            Dim fname As String = GetFileName()
            If fname <> "" Then
                ' Opens the exported SQL file in the SQL window against the database recorded for
                ' the export.
                ShowInSQLWindow(selected_jh.dbname, fname)
            End If
        Catch ex As Exception
            err_msg_debug("ExportHist>sql", ex.Message)
        End Try
    End Sub
    Private Sub txtfilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        If gridloading Then Exit Sub
        FilterRows()
    End Sub
    ''' <summary>
    ''' Used when the text filter is empty. It hides rows whose entry has a different jobname, while
    ''' "All" shows every row. The status shows the total, plus the shown count in brackets when
    ''' some rows are hidden.
    ''' </summary>
    Private Sub Filter_Jobname(jobname As String)
        Try
            Dim shown As Integer
            For Each dr As DataRow In xgHist.DataRows
                Dim jh As Export_History = DirectCast(dr.Tag, Export_History)
                Dim JobFound As Boolean = (jobname = AQTALL OrElse (jh.jobname = jobname))
                dr.Visible = JobFound
                If JobFound Then shown += 1

            Next
            If shown = xgHist.DataRows.Count Then
                statmsg.Text = format_word(OBJNAME, xgHist.DataRows.Count) & " displayed"
            Else
                statmsg.Text = format_word(OBJNAME, xgHist.DataRows.Count) & " (" & shown & " displayed)"
            End If
        Catch
        End Try
    End Sub
    Private Sub FilterRows()
        Try
            SetFilterColour(txtfilter, "Filter")
            If txtfilter.Text = "" Then
                Filter_Jobname(cmbjob.Text)
            Else
                ' With text present, do_filter_xg does the matching; when a job is chosen, the
                ' extra arguments also require column 1 (Job) to equal it.
                Dim sfilt As String = "#" & txtfilter.Text
                If cmbjob.Text = AQTALL Then
                    do_filter_xg(sfilt, xgHist, statmsg, 0, 0, OBJNAME)
                Else
                    do_filter_xg(sfilt, xgHist, statmsg, 0, 0, OBJNAME, , 1, cmbjob.Text)
                End If
            End If
        Catch
        End Try

    End Sub
    Private Sub cmbjob_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbjob.SelectedIndexChanged
        If gridloading Then Exit Sub
        FilterRows()
    End Sub
    Private Sub menclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
    Private Sub menref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadGrid(False, False)
    End Sub


    ''' <summary>
    ''' Picking a different file switches the form to it, updates the caption, and rebuilds the job
    ''' list with filters reset.
    ''' </summary>
    Private Sub menopen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles menopen.Click
        Try
            Dim f As String = get_open_file_name(history_file, _
                                                 "Text Files (*.txt)|*.txt|All Files (*.*)|*.*", _
                                                 1, "Open Export History File", Nothing, "")
            If f <> "" And f <> history_file Then
                history_file = f
                set_caption()
                LoadGrid(True, True)
            End If

        Catch ex As Exception
            err_msg_debug("dbaexphist > menopen_Click: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the last N rows and rewrites the file. A negative number becomes 0, which writes
    ''' an empty file. CInt rounds fractions, so "3.7" keeps 4 entries.
    ''' </summary>
    Private Sub menpurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menpurge.Click
        Try
            Dim st As String = InputBox("Enter the number of entries you wish to retain in the Export History file ")
            If st = "" Then Exit Sub
            If Not IsNumeric(st) Then
                MsgBox("You must enter a numeric value")
                Exit Sub
            End If
            Dim numentries As Integer = CInt(Val(st))
            If numentries < 0 Then numentries = 0
            write_history(history_file, numentries, False)
            LoadGrid(True, True)

        Catch ex As Exception
            err_msg_simple("dbaprochist > menpurge_Click: ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites fname as Unicode text with rows startatrow..Count in grid order, one To_String
    ''' line per entry. Rows hidden by filters are still in DataRows, so they are written too.
    ''' </summary>
    Private Sub write_history(ByRef fname As String, ByRef numentries As Integer, ByVal domsg As Boolean)
        Dim i As Integer
        Dim startatrow As Integer
        Dim linestring As String
        Dim sw As IO.StreamWriter = Nothing
        Dim line As String
        Dim numwritten As Integer

        Try
            ' Keeps the last numentries rows. For example, with 50 rows and numentries 20,
            ' startatrow is 31 and rows 31 to 50 are written; asking for more rows than exist
            ' clamps startatrow to 1.
            startatrow = xgHist.DataRows.Count - numentries + 1
            If startatrow < 1 Then startatrow = 1
            linestring = ""
            sw = My.Computer.FileSystem.OpenTextFileWriter(fname, False, System.Text.Encoding.Unicode)
            For i = startatrow To xgHist.DataRows.Count
                Dim slt As Export_History = DirectCast(xgHist.DataRows(i - 1).Tag, Export_History)

                line = slt.To_String
                sw.WriteLine(line)
                numwritten += 1
            Next i

            sw.Close()
            If domsg Then
                MsgBox(numwritten & " entries written to " & fname, MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            ' Closes the writer on failure so the file is not left open; any error from that close
            ' is ignored.
            Try
                If sw IsNot Nothing Then sw.Close()
            Catch : End Try
            err_msg_simple("write_history", ex)
        End Try
    End Sub
    Private Sub mensaveas_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mensaveas.Click
        Try
            Dim f As String = get_save_file_name(history_file, _
                                                 "Text Files (*.txt)|*.txt|All Files (*.*)|*.*", _
                                                1, "", "", True)
            ' Writes the full history to a different file, while the form keeps showing the
            ' current one.
            If f <> "" And f <> history_file Then
                SaveHistory(f, True)
            End If

        Catch ex As Exception
            err_msg_simple("dbaexphist > mensav", ex)
        End Try

    End Sub

    Private Sub SaveHistory(f As String, domsg As Boolean)
        Try

            Me.write_history(f, xgHist.DataRows.Count, domsg)

        Catch ex As Exception
            err_msg_simple("SaveHistory", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shared by the button and the menu item. Stored SQL passes through unreplace_sql_chars before
    ''' display, and an empty SQL shows nothing.
    ''' </summary>
    Private Sub mensql_Click(sender As Object, e As EventArgs) Handles btnshowsql.Click, mensql.Click
        Try
            If selected_jh IsNot Nothing Then
                Dim sql As String = selected_jh.sql
                If sql <> "" Then
                    sql = unreplace_sql_chars(sql)
                    msg_box(sql, Me, "Export SQL")
                End If
            End If

        Catch ex As Exception
            err_msg_debug("ExportHist>showsql", ex.Message)
        End Try
    End Sub

    Private Sub menref_Click_1(sender As Object, e As EventArgs) Handles menref.Click
        LoadGrid(False, False)
    End Sub
    Dim gridsel As GridSelection

    ''' <summary>
    ''' Deletes only selected rows that are visible, so rows hidden by the filters survive. It then
    ''' rewrites the whole grid to the history file and reloads with the current filters kept.
    ''' </summary>
    Private Sub mendelsel_Click(sender As Object, e As EventArgs) Handles mendelsel.Click
        Try
            Dim rows As New Collection

            For Each dr As DataRow In gridsel.GetRows
                If dr.Visible Then
                    rows.Add(dr)
                End If
            Next
            If rows.Count > 0 Then
                If MsgBox("Do you want to delete " & _
                          format_word("entry", rows.Count), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    For Each dr As DataRow In rows
                        xgHist.DataRows.Remove(dr)
                    Next
                    SaveHistory(history_file, False)
                    LoadGrid(False, False)
                End If

            End If


            gridsel.ResetSelection()


        Catch
        End Try


    End Sub

    Private Sub xgHist_CurrentCellChanged(sender As Object, e As EventArgs) Handles xgHist.CurrentCellChanged
        Try
            If gridsel Is Nothing Then Exit Sub

            ' A plain move starts a new selection anchor, and a shift-move ends the selection
            ' there, giving a range.
            If My.Computer.Keyboard.ShiftKeyDown Then
                gridsel.EndSelection()
            Else
                gridsel.StartSel()
            End If

        Catch

        End Try

    End Sub

    Private Sub menselall_Click(sender As Object, e As EventArgs) Handles menselall.Click
        Try
            gridsel.SelectAll()
        Catch
        End Try

    End Sub

    Private Sub tsref_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tsref.ItemClicked
        LoadGrid(False, False)
    End Sub

    Private Sub dbaexporthist_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Stores the window position that the Load handler restores.
            window_savepos_simple(Me, parentcode.windows_pos, bot_ht_window.exphist)
        Catch
        End Try

    End Sub
    Private Sub menhelp_Click(sender As Object, e As EventArgs) Handles menhelp.Click
        show_help(2584, Me)
    End Sub
End Class
