' Helpers for Xceed grids: they wire mouse-down handlers onto column-manager cells, give text rows
' a header-like look, add typed columns from a one-letter code, list sorted visible rows, export
' grid contents to a tab-delimited Unicode file, and set up combo-box dropdown editors. The export
' writes a header record, a line of column widths and a line of titles with type and precision
' codes, then one line per data row. Export also shares the module-level abort flag: it clears the
' flag before writing rows and checks it after each row. Grid_Create_Dropdown installs a combo
' editor, and GridSetDropDownColWidthHeight can later resize each combo's dropdown to its item
' count.
Imports Xceed.Editors
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Collections
Imports Xceed.Utils.Collections
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Microsoft.Win32
Imports System.Text
Imports System.IO

Partial Module ModGrid

    ''' <summary>
    ''' Adds the handler to the MouseDown event of every cell in the column manager row. AddHandler
    ''' appends, so calling this twice attaches the handler twice. If the grid has no such row, or
    ''' any error occurs, it returns silently.
    ''' </summary>
    Sub grid_set_colmgr_mousedown_event(ByVal xg As GridControl, ByVal MouseDownEvent As System.Windows.Forms.MouseEventHandler)
        Dim mgrrow As ColumnManagerRow
        Dim c As Xceed.Grid.Cell
        Try
            mgrrow = grid_get_column_manager_row(xg)
            If mgrrow Is Nothing Then Exit Sub

            For Each c In mgrrow.Cells
                AddHandler CType(c, VisualGridElement).MouseDown, MouseDownEvent
            Next c
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Colours come from the system palette or fixed black-on-grey, depending on the
    ''' UseSystemColors option.
    ''' </summary>
    Sub grid_set_textrow_style(ByVal r As TextRow, Optional ByVal bold As Boolean = True)
        Try
            If bold Then
                r.Font = New Font(r.Font, FontStyle.Bold)
            End If

            If opt.UseSystemColors.value Then
                r.ForeColor = System.Drawing.SystemColors.ControlText
                r.BackColor = System.Drawing.SystemColors.Control
            Else
                r.ForeColor = Color.Black
                r.BackColor = Color.LightGray
            End If
            ' The hot style gets the same colours as the row, so hovering over it does not change
            ' how it looks.
            r.OverrideUIStyle = True
            CType(CType(r, VisualGridElement).HotVisualStyle, GridElementStyle).BackColor = r.BackColor
            CType(CType(r, VisualGridElement).HotVisualStyle, GridElementStyle).ForeColor = r.ForeColor
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The type code maps as follows: "Y" is Boolean, "N" is Double or Decimal depending on the
    ''' option, with alignment set by numjust, and "D" is Date with the configured format. Any other
    ''' code gives String. Exceptions are swallowed, so a failed column is simply not added.
    ''' </summary>
    Sub grid_addcol(ByVal xg As GridControl, ByVal colname As String, Optional ByVal coltype As String = "C")
        Try
            Dim xgcol As Column
            Select Case coltype
                Case "Y"
                        xgcol = New Column(colname, GetType(Boolean))

                Case "N"
                    If opt.DisplayNumericAsDouble.value Then
                        xgcol = New Column(colname, GetType(Double))
                    Else
                        xgcol = New Column(colname, GetType(Decimal))
                    End If
                    If opt.numjust.value Then
                        xgcol.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Far
                    Else
                        xgcol.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Near
                    End If

                Case "D"
                    xgcol = New Column(colname, GetType(Date))
                    xgcol.FormatSpecifier = opt.date_format.value
                Case Else
                    xgcol = New Column(colname, GetType(String))
            End Select
            xg.Columns.Add(xgcol)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a 1-based VB Collection of data rows in the grid's sorted order, skipping rows that
    ''' are not visible. If an error occurs, the rows gathered so far are returned.
    ''' </summary>
    Friend Function GetSortedVisibleDataRows(ByVal xg As Xceed.Grid.GridControl) As Collection

        GetSortedVisibleDataRows = New Collection

        Try

            Dim DataRows As ReadOnlyDataRowList = xg.GetSortedDataRows(True)

            For Each FilteredDataRow As Xceed.Grid.DataRow In DataRows
                If FilteredDataRow.Visible = True Then
                    GetSortedVisibleDataRows.Add(FilteredDataRow)
                End If
            Next FilteredDataRow

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns a status message. procok and num_rows_written report the outcome through ByRef.
    ''' </summary>
    Function grid_export_to_file(ByRef dbname As String,
                                    ByRef xg As GridControl,
                                    ByVal maxrows As Integer,
                                    ByRef f As String,
                                    ByRef layout_filename As String,
                                    ByVal stylesheet As String,
                                    ByVal ts As System.Windows.Forms.ToolStripStatusLabel,
                                    ByVal abortbutton As Button,
                                    ByVal do_msg As Boolean,
                                    ByVal qinfo As query_info,
                                    ByVal rtime As String,
                                    ByRef num_rows_written As Integer,
                                    ByRef procok As Boolean,
                                    ByVal button_caption As String,
                                    ByVal search_string1 As String,
                                    ByVal search_string2 As String,
                                    ByVal keep_abort_button_active As Boolean,
                                    Optional ByVal dbadata_elap As String = "0.00",
                                    Optional ByVal write_layout_file As Boolean = True,
                                    Optional ByVal tsabort As System.Windows.Forms.ToolStripButton = Nothing
                                    ) As String

        Dim fs As StreamWriter = Nothing
        Dim str2 As String
        Dim s, datarec, procname As String
        Dim col As Short
        Dim row, ctr As Integer
        Dim coltype, collist, qtabs, q As String
        Dim namelist, cname As String
        Dim qp As aqt_query_parm
        Dim param_list As String
        Dim colinfo As aqtdbinterface.aqtcolinfo

        ' Writing defaults to f itself. For a DL file, it goes to a local path and is uploaded
        ' once the rows are written.
        Dim layout_local_copy As String = f
        Dim downloaded_from_dl As Boolean

        str2 = ""
        procname = "GridExport"
        Try
            downloaded_from_dl = False
            If IsDLFile(f) Then
                downloaded_from_dl = True
                layout_local_copy = DLGetLocalFile(f)
            End If

            ' The overwrite prompt appears only when do_msg is set. Otherwise an existing file is
            ' replaced without asking.
            If fileexists(layout_local_copy, False) And do_msg Then
                Select Case MsgBox("Overwrite contents of " + layout_local_copy + "?", MsgBoxStyle.YesNo)
                    Case MsgBoxResult.No
                        procok = False
                        Return "File already exists"
                End Select
            End If

            fs = My.Computer.FileSystem.OpenTextFileWriter(layout_local_copy, False, System.Text.Encoding.Unicode)

            ' Without query info, the first fourteen header fields keep the same positions as the
            ' query form. The table name, SQL and quoted table fields are left empty, and both
            ' flags are 0.
            If qinfo Is Nothing Then
                s = CStr(xg.DataRows.Count) + vbTab + CStr(xg.Columns.Count) + vbTab _
                 + vbTab + dbname + vbTab + rtime + vbTab + button_caption + vbTab + CStr(0) + vbTab + CStr(0) + vbTab + vbTab + dbadata_elap + vbTab + vbTab + layout_filename + vbTab + search_string1 + vbTab + search_string2

            Else


                ' Each parameter is wrapped in parentheses and the results are joined by commas,
                ' for example "(p1),(p2)".
                param_list = ""
                If qinfo.qc.queryparms IsNot Nothing Then
                    For Each qp In qinfo.qc.queryparms
                        If param_list <> "" Then
                            param_list = param_list + ","
                        End If
                        param_list = param_list + "(" + qp.To_String(True, False) + ")"
                    Next
                Else
                End If
                ' The header records the grid's full row count, even when maxrows later limits how
                ' many rows are written.
                s = CStr(xg.DataRows.Count) + vbTab + CStr(xg.Columns.Count) + vbTab + qinfo.tab1 _
                 + vbTab + dbname + vbTab + rtime + vbTab + button_caption + vbTab & IIf(qinfo.groupquery, 1, 0) & vbTab & IIf(qinfo.ReadOnly_Renamed, 1, 0) & vbTab & qinfo.tab1_quoted & vbTab & dbadata_elap & vbTab & clean_text(qinfo.sql, 10000) & vbTab & layout_filename & vbTab & search_string1 & vbTab & search_string2 & vbTab & clean_text(qinfo.sql_original, 10000) & vbTab & param_list & vbTab & qinfo.qc.GridCaption & vbTab & qinfo.qc.WindowCaption & vbTab & grid_get_caption(xg)
            End If

            datarec = s

            ' The abort controls are enabled and the flag cleared before the row loop, so a stale
            ' abort from an earlier run cannot stop this export.
            If abortbutton IsNot Nothing Then abortbutton.Enabled = True
            If tsabort IsNot Nothing Then tsabort.Enabled = True
            abort = False

            s = ""
            Cursor.Current = Cursors.WaitCursor

            ' columns are in the same order as the database, which is also the order of the underlying datarows
            For col = 0 To xg.Columns.Count - 1
                ' Each width is followed by a tab, so the widths line ends with a trailing tab.
                s = s + CStr(xg.Columns(col).Width) + vbTab
            Next

            datarec = datarec + vbCrLf + s
            s = ""
            coltype = "<coltypes>"
            For col = 0 To xg.Columns.Count - 1
                s = s + xg.Columns(col).Title + vbTab
                coltype = coltype + grid_get_coltype(xg.Columns(col))
            Next

            ' Titles end with a tab, and one more tab is added here, so an empty field separates
            ' the last title from "<coltypes>" and its concatenated type codes.
            s = s + vbTab + coltype
            collist = ""
            collist = "<colinfo>"
            For Each xgcol As Column In xg.Columns
                ' Each column's Tag supplies a type code and a precision, written as "type.prec,"
                ' (for example "3.10,").
                colinfo = xgcol.Tag
                collist = collist + CStr(CInt(colinfo.coltype)) + "." + CStr(colinfo.colprec) + ","
            Next

            s = s + vbTab + collist

            datarec = datarec + vbCrLf + s

            fs.WriteLine(datarec)

            ' A maxrows of zero or less means all rows. For example, maxrows 500 on a 1200-row
            ' grid writes 500 rows.
            If maxrows > 0 And maxrows < xg.DataRows.Count Then
                row = maxrows
            Else
                row = xg.DataRows.Count
            End If

            For ctr = 0 To row - 1
                s = ""
                For col = 0 To xg.Columns.Count - 1
                    ' note: columns are in the same order as the database, which is also the order of the underlying datarows
                    If xg.DataRows.Item(ctr).Cells.Item(col).Value Is Nothing Then
                        str2 = "(null)"
                    Else
                        str2 = xg.DataRows.Item(ctr).Cells.Item(col).Value.ToString
                    End If

                    ' Tabs and line breaks are escaped so each row stays on one line and its
                    ' fields stay tab-separated. The value is then cut to 10000 characters, and
                    ' every field, including the last, is followed by a tab.
                    str2 = Replace(str2, vbTab, "<aqttab>")
                    str2 = Replace(str2, vbCr, "<aqtcr>")
                    str2 = Replace(str2, vbLf, "<aqtlf>")
                    str2 = Left(str2, 10000) + vbTab
                    s = s + str2
                Next

                s = s + ""

                fs.WriteLine(s)

                ' On rows 0, 100, 200 and so on, the status text is refreshed and pending UI
                ' events are processed. That is when an Abort click can set the flag.
                If ctr Mod 100 = 0 Then
                    If ts IsNot Nothing Then ts.Text = "Saving results - " + CStr(ctr) + " rows processed so far. Click on Abort to cancel."
                    Application.DoEvents()
                End If

                ' The flag is checked after the current row has been written, so ctr + 1 rows are
                ' already on disk.
                If abort = True Then
                    str2 = "Save results aborted"
                    Exit For
                End If
            Next

            fs.Close()
            fs = Nothing

            ' For example, an abort seen at ctr 249 reports 250 rows. A completed run reports the
            ' row limit.
            num_rows_written = If(abort, ctr + 1, row)

            If abort Then
                str2 = "Export aborted"
                procok = False
            Else
                str2 = CStr(num_rows_written) + " rows exported to " + f

                procok = True

                ' If the upload returns a non-empty outcome, that failure text replaces the
                ' success message, but procok stays True.
                If downloaded_from_dl Then
                    Dim outcome As String = ""
                    DLSaveFileToRepository(layout_local_copy, "default", opt.DLProfileName.value, f, "", "", "", outcome, Nothing, Nothing)
                    If outcome <> "" Then
                        str2 = "Unable to save file to repository " + outcome
                    End If
                End If
            End If

            If fs IsNot Nothing Then fs.Close()
            fs = Nothing
            ' The layout file is saved after an abort as well as after success, but not when an
            ' exception reaches the Catch.
            If layout_filename <> "" And write_layout_file Then
                grid_save_layout(xg, layout_filename, stylesheet)
            End If

        Catch ex2 As Exception
            str2 = "Error exporting to file " + layout_local_copy + vbCrLf + ex2.Message
            procok = False
        Finally
            ' The Finally block runs on every exit, including the early "File already exists"
            ' return. It shows or traces the message, puts it in the status label, and disables
            ' the abort controls. keep_abort_button_active only spares the form button; the
            ' toolstrip button is always disabled.
            If do_msg Then MsgBox(str2)
            If dbug Then
                Call mod_trace(procname, str2, "", "", "", "", "", "", "")
            End If

            If ts IsNot Nothing Then ts.Text = str2
            If abortbutton IsNot Nothing And keep_abort_button_active = False Then abortbutton.Enabled = False
            If tsabort IsNot Nothing Then tsabort.Enabled = False
            Cursor.Current = Cursors.Default

            Try
                ' This close is in its own Try, so an error while closing cannot replace the
                ' outcome already in str2.
                If fs IsNot Nothing Then fs.Close()
            Catch ex4 As Exception
            End Try

        End Try


        Return str2

    End Function

    ''' <summary>
    ''' Highlighting sets white text on red. Clearing it resets both colours so the cell inherits
    ''' them again.
    ''' </summary>
    Friend Sub Grid_Set_Cell_Highlight(ByVal c As Xceed.Grid.Cell, ByVal highlight As Boolean)

        If c Is Nothing Then Exit Sub

        With c
            If highlight Then
                .ForeColor = Color.White
                .BackColor = Color.Red
            Else
                .ResetBackColor()
                .ResetForeColor()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Installs a combo editor on the whole column, with an initial dropdown of column width minus
    ''' 30 by 50. The combo is returned so the caller can fill its items.
    ''' </summary>
    Friend Function Grid_Create_Dropdown(ByVal col As Column, Optional ByVal allowfreetext As Boolean = False) As WinComboBox

        Dim wc As New WinComboBox

        col.CellEditorManager = New ComboBoxEditor(wc)
        wc.AllowFreeText = allowfreetext
        wc.DropDownSize = New Size(col.Width - 30, 50)

        Return wc

    End Function
    ''' <summary>
    ''' Same as above for a single cell, but the dropdown size is left unchanged.
    ''' </summary>
    Friend Function Grid_Create_Dropdown(ByVal cell As Xceed.Grid.Cell, Optional ByVal allowfreetext As Boolean = False) As WinComboBox

        Dim wc As New WinComboBox

        cell.CellEditorManager = New ComboBoxEditor(wc)
        wc.AllowFreeText = allowfreetext

        Return wc

    End Function

    ''' <summary>
    ''' Resizes the dropdown of every column that has a cell editor. Errors are swallowed, so a
    ''' failure partway leaves the remaining columns as they were.
    ''' </summary>
    Friend Sub GridSetDropDownColWidthHeight(ByVal xg As GridControl)

        Try
            If xg Is Nothing Then Exit Sub
            For Each xgcol As Column In xg.Columns
                If xgcol.CellEditorManager IsNot Nothing Then
                    GridSetColCellManagerWidth(xgcol)
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Only combo-box editors are resized. The height is 17 per item, clamped to 50–300, and the
    ''' width matches the column. For example, 5 items give 85, 2 items give 50 and 20 items give
    ''' 300.
    ''' </summary>
    Private Sub GridSetColCellManagerWidth(ByVal xgcol As Column)
        ' NOTE: we can only do this if the editor is a dropdown
        ' and we have to invoke different methods depending upon
        ' whether the tyoe of editor is a listbox or combobox
        Try
            If xgcol.CellEditorManager Is Nothing Then Exit Sub

            If TypeOf xgcol.CellEditorManager Is Xceed.Grid.Editors.ComboBoxEditor Then
                Dim wc As New WinComboBox
                Dim col_recount As Integer
                ' The template control is the combo shared by the column's editor, so resizing it
                ' affects every cell in that column.
                wc = CType(xgcol.CellEditorManager.TemplateControl, WinComboBox)
                col_recount = wc.Items.Count * 17

                If col_recount < 50 Then col_recount = 50
                If col_recount > 300 Then col_recount = 300
                wc.DropDownSize = New Size(xgcol.Width, col_recount)
            End If

        Catch ex As Exception

        End Try

    End Sub

End Module
