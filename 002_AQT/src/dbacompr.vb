' Compares the rows of a result grid, value by value, against either a second grid or a results
' file saved to disk, and lists each difference in its own grid. setup_window builds the
' difference grid, fills the header boxes for both sides, trims the row and column counts to the
' smaller side and loads a checklist of column titles. do_caption turns that checklist into
' per-column bypass flags. The compare walks the source rows in step with the other side and skips
' bypassed columns; a stop flag lets the stop button end the loop between rows. xg, and either xg2
' or f, must be set before setup_window runs.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports aqtdbinterface

Friend Class dbacompr
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Path of the saved results file; it is read only when xg2 is Nothing.
	''' </summary>
	Public f As String
	Public showmsg As Boolean
    Public sb As System.Windows.Forms.StatusStrip
    ''' <summary>
    ''' xg is the source grid; xg2 is the grid compared against, or Nothing to compare against the
    ''' file in f.
    ''' </summary>
    Public xg, xg2 As Xceed.Grid.GridControl
	''' <summary>
	''' Columns to compare, the smaller of the two sides' column counts once setup has run.
	''' </summary>
	Dim numcols As Short
	Dim numrows As Integer
	''' <summary>
	''' Set by the stop button and checked once per row; the compare resets it to False before
	''' starting.
	''' </summary>
	Dim compstop As Boolean
	''' <summary>
	''' One flag per source column, True when the column is unchecked in lstcols and must be
	''' skipped; sized from xg's column count, so it has one spare slot.
	''' </summary>
	Dim bypasscol() As Boolean

	Dim filedata As String
	Dim filepos As Short

	''' <summary>
	''' Reports both lengths, then scans positions 1 to minL(l1, l2) and appends the 1-based
	''' position of the first differing character; if no character in that range differs, only the
	''' lengths are shown. Any error ends the method silently through L0.
	''' </summary>
	Private Sub compare_value(ByRef s1 As String, ByRef s2 As String)
		On Error GoTo L0
		Dim i, l1, l2 As Integer
		l1 = Len(s1)
		l2 = Len(s2)
		statmsg.Text = "VALUE1 is " & l1 & " bytes. VALUE2 is " & l2 & " bytes."
		For i = 1 To minL(l1, l2)
			If Not Mid(s1, i, 1) = Mid(s2, i, 1) Then
				statmsg.Text = statmsg.Text & " These values are different at byte " & i
				Exit Sub
			End If
		Next i
		Exit Sub
L0: 
	End Sub


    Private Sub setup_compare_net()
        Try
            Dim dd As dbadata
            Dim f As Short
            Dim fn As String = ""
            Dim n As Integer = 0
            Dim nc As Integer = 0
            Dim cap2 As String = ""
            Dim cap1 As String = ""

            ' Every column starts included; do_caption later sets the flags from the checklist.
            numcols = xg.Columns.Count
            ReDim bypasscol(numcols)
            For i As Short = 0 To numcols
                bypasscol(i) = False
            Next i

            ' The cast needs xg to sit on a dbadata form; if it does not, the Catch below reports
            ' it.
            dd = xg.FindForm()
            _txtsql_0.Text = dd.dbadata_sql
            _txttime_0.Text = dd.dbadata_rtime
            _txtdbs_0.Text = dd.dbadata_dbname
            _txtrows_0.Text = xg.DataRows.Count
            _txtcols_0.Text = xg.Columns.Count

            ' File mode: only the first line is used, as a header whose tab-separated fields give
            ' the row count (1), column count (2), database (4), time (5) and SQL (11).
            If xg2 Is Nothing Then
                Dim s As String = ""
                f = 0
                Dim c As Collection = ModFile.read_file_lines(Me.f, s, 0)
                For Each fn In c
                    splitup_line(fn, vbTab, False, True)
                    n = Val(words(1))
                    nc = Val(words(2))
                    cap1 = "saved file"
                    _txtsql_1.Text = words(11)
                    _txttime_1.Text = words(5)
                    _txtdbs_1.Text = words(4)
                    _txtrows_1.Text = n
                    _txtcols_1.Text = nc
                    Exit For
                Next fn
            Else
                n = xg2.DataRows.Count
                nc = xg2.Columns.Count
                cap1 = "grid you are comparing to"
                dd = xg2.FindForm()
                _txtsql_1.Text = dd.dbadata_sql
                _txttime_1.Text = dd.dbadata_rtime
                _txtdbs_1.Text = dd.dbadata_dbname
                _txtrows_1.Text = n
                _txtcols_1.Text = nc
            End If

            ' numrows and numcols become the smaller of the two sides, so the caption reports only
            ' rows and columns both sides have; for example, 120 source rows against 100 saved
            ' rows gives 100.
            numrows = xg.DataRows.Count
            cap2 = ""
            If n > numrows Then
                cap2 = "less"
            ElseIf n < numrows Then
                numrows = n
                cap2 = "more"
            End If
            numcols = xg.Columns.Count
            cap2 = ""
            If nc > numcols Then
                cap2 = "less"
            ElseIf nc < numcols Then
                cap2 = "more"
                numcols = nc
            End If

            Call do_caption()
            If xg2 Is Nothing Then
                FileClose(CInt(f))
            End If
            lstcols.Items.Clear()
            ' One checked entry per compared column, in column order, so item index i lines up
            ' with bypasscol(i) and column j of the compare loop.
            For i As Short = 0 To numcols - 1
                bypasscol(i) = False
                lstcols.Items.Add(xg.Columns.Item(i).Title)
                lstcols.SetItemChecked(i, True)
            Next i
            lstcols.TopIndex = 0
        Catch ex As System.Exception
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox("Error while reading file " & Me.f & vbNewLine & ex.Message)
        End Try
    End Sub
	''' <summary>
	''' Entry point after the caller has set xg and either xg2 or f; the difference grid gets the
	''' columns Row, Column, Value1, Value2 and a hidden Col holding the column index.
	''' </summary>
	Public Sub setup_window()
		xgComp.Columns.Clear()
		xgComp.DataRows.Clear()

        grid_setup_xg(xgComp, True, True, "simple")
        grid_setcols_xg(xgComp, "Row,Column,Value1,Value2,Col", "40,170,170,170,1", False, "", "", "", True, "", False, "")
        For Each cl As Xceed.Grid.Column In xgComp.Columns
            cl.NullText = opt.null_display.value
        Next

        xgComp.Columns(4).Visible = False
        ' With sorting and reordering off, the difference rows stay in the order the compare found
        ' them.
        ColumnManagerRow1.AllowColumnReorder = False
        ColumnManagerRow1.AllowSort = False
		Call setup_compare_net()
    End Sub
	''' <summary>
	''' Rebuilds bypasscol from the checklist and counts the unchecked columns for the label; before
	''' setup has sized bypasscol it only refreshes the label text.
	''' </summary>
	Private Sub do_caption()
		Dim i As Short
		Dim nc As Short
		nc = 0
		If bypasscol Is Nothing Then
			nc = 0
		Else
			For i = 0 To lstcols.Items.Count - 1
				If lstcols.GetItemCheckState(i) = System.Windows.Forms.CheckState.Checked Then
					bypasscol(i) = False
				Else
					bypasscol(i) = True
					nc = nc + 1
				End If
			Next i
		End If
		lblcomp.Text = "Comparing " & numrows & " rows and " & numcols & " columns" & IIf(nc > 0, " (" & format_word("col", nc, False) & " excluded)", "")
	End Sub
	Private Sub comcols_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcols.Click
        ' The button text doubles as the state: ">>>" means the list is collapsed to one line,
        ' "<<<" means it is stretched to the difference grid's height.
        If comcols.Text = ">>>" Then
            comcols.Text = "<<<"
            lstcols.Height = xgComp.Height + 22
        Else
            comcols.Text = ">>>"
            lstcols.Height = 22
        End If
	End Sub

	Private Sub comcomp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcomp.Click
		Call do_compare_xg()
	End Sub
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		Me.Close()
	End Sub

	Private Sub comstop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comstop.Click
		' Only takes effect because the compare loop calls DoEvents each row, which lets this
		' click run mid-compare.
		compstop = True
	End Sub
	Private Sub dbacompr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		initialise_form(Me, False)
		init_menubar(MainMenu1)
		Me.Show()
		Me.BringToFront()
	End Sub
    ''' <summary>
    ''' Compares rows by their index in DataRows rather than by sorted order, uses all of xg's
    ''' columns and shows progress in statmsg. Here the stop flag is checked only in file mode.
    ''' </summary>
    Public Sub do_compare_xg_old()
        If dbug Then mod_trace("grid_compare", "", "", "", "", "", "", "", "")
        Dim j As Integer
        Dim success As Boolean
        Dim n, r As Integer
        Dim mess As String
        Dim i As Integer
        Dim ind As Short
        numcols = xg.Columns.Count
        Try
            success = False
            n = 0
            r = 0
            compstop = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            comstop.Enabled = True
            comok.Enabled = False
            xgComp.DataRows.Clear()
            Dim s As String = ""
            Dim c As New Collection
            If xg2 Is Nothing Then
                c = ModFile.read_file_lines(f, s, 0)
            End If
            For i = 0 To xg.DataRows.Count - 1
                If xg2 Is Nothing Then
                    If compstop Then
                        MsgBox("Compare halted after " & r & " rows")
                        Exit For
                    End If
                    ' Data lines start at collection item 4, so source row i maps to item i + 4;
                    ' the loop ends when the file runs out of lines.
                    If i + 4 > c.Count Then
                        Exit For
                    End If

                    Dim sTemp As String
                    sTemp = c.Item(i + 4)
                    ind = splitup_line_simple_net(sTemp, vbTab, 1000, words, False, False, False, False, "", False, False)
                Else
                    'xg2-source:
                    If i >= xg2.DataRows.Count Then Exit For
                    For j = 0 To numcols - 1
                        words(j) = xg2.DataRows.Item(i).Cells(j).Value
                        If IsNothing(words(j)) Then words(j) = ""
                    Next
                End If
                For j = 0 To numcols - 1
                    If bypasscol(j) Then GoTo NextCol
                    n = n + 1
                    If xg2 Is Nothing Then
                        words(j) = Replace(words(j), "<aqttab>", vbTab)
                        words(j) = Replace(words(j), "<aqtcr>", vbCr)
                        words(j) = Replace(words(j), "<aqtlf>", vbLf)
                    End If
                    If RTrim(xg.DataRows.Item(i).Cells(j).Value) <> RTrim(words(j)) Then
                        If xg.DataRows.Item(i).Cells(j).Value Is Nothing And RTrim(words(j)) = "(null)" Then GoTo NextCol
                        If Not success Then
                            xgComp.DataRows.AddNew().EndEdit()
                            xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(0).Value = (i + 1).ToString
                            xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(1).Value = xg.Columns.Item(j).Title
                            If xg.DataRows.Item(i).Cells(j).Value Is Nothing Then
                                xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(2).Value = "(null)"
                            Else
                                xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(2).Value = xg.DataRows.Item(i).Cells(j).Value.ToString
                            End If
                            If IsNothing(words(j)) Then
                                xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(3).Value = "(null)"
                            Else
                                xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(3).Value = words(j).ToString
                            End If
                            xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(4).Value = j.ToString
                        End If
                    End If
NextCol:
                Next j
                r = r + 1
                If i Mod 10 = 0 Then
                    statmsg.Text = r & " rows (" & n & " values) compared so far. Number of differences=" & xgComp.DataRows.Count.ToString
                End If
                Application.DoEvents()
            Next i
            mess = "Compared " & r & " rows (" & n & " values). Number of differences=" & xgComp.DataRows.Count.ToString
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            comstop.Enabled = False
            comok.Enabled = True
            ToolStripStatusLabel1.Text = mess.ToString
            MsgBox(mess)
        Catch ex As System.Exception
            mess = "Error while reading file " & f & vbNewLine & ex.Message
            MsgBox(mess)
        End Try
	End Sub
    ''' <summary>
    ''' Walks xg's rows in sorted order and pairs row k with the other side's sorted row k, or with
    ''' file item k + 4. Each value, after trailing spaces are trimmed, is compared as text, and
    ''' each mismatch adds a row to xgComp. Buttons and cursor are restored in Finally, so an error
    ''' still leaves the form usable.
    ''' </summary>
    Public Sub do_compare_xg()
        If dbug Then mod_trace("grid_compare", "", "", "", "", "", "", "", "")
        Dim j As Integer
        Dim success As Boolean
        Dim n, r As Integer
        Dim mess As String = ""
        Dim ind As Short
        ' In grid mode only columns present in both grids are compared; in file mode the source
        ' grid's count is used.
        numcols = If(xg2 Is Nothing, xg.Columns.Count, Math.Min(xg.Columns.Count, xg2.Columns.Count))
        Try
            success = False
            n = 0
            r = 0
            compstop = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            comstop.Enabled = True
            comok.Enabled = False
            comcomp.Enabled = False
            xgComp.DataRows.Clear()
            Me.Show()
            Dim s As String = ""
            Dim c As New Collection
            If xg2 Is Nothing Then
                c = ModFile.read_file_lines(f, s, 0)
            End If
            ' Both sides are taken in their current sorted order, so rows pair by position on
            ' screen, not by any key.
            Dim rowsSource As Xceed.Grid.Collections.ReadOnlyDataRowList = xg.GetSortedDataRows(True)
            Dim rowsSource2 As Xceed.Grid.Collections.ReadOnlyDataRowList
            If xg2 IsNot Nothing Then
                rowsSource2 = xg2.GetSortedDataRows(True)
            Else
                rowsSource2 = Nothing
            End If
            ' Starts at -1 so the first increment gives the 0-based position of the current row.
            Dim sourceRowCount As Integer = -1
            For Each cr As Xceed.Grid.DataRow In rowsSource
                If compstop Then
                    MsgBox("Compare halted after " & r & " rows")
                    Exit For
                End If
                sourceRowCount = sourceRowCount + 1
                If xg2 Is Nothing Then
                    ' file
                    If sourceRowCount + 4 > c.Count Then
                        Exit For
                    End If

                    Dim sTemp As String
                    sTemp = c.Item(sourceRowCount + 4)
                    ' Splits the line on tabs into the shared words array, which the column loop
                    ' reads by index j.
                    ind = splitup_line_simple_net(sTemp, vbTab, 1000, words, False, False, False, False, "", False, False)
                Else
                    'xg2-source:
                    If sourceRowCount >= rowsSource2.Count Then Exit For
                    For j = 0 To numcols - 1
                        words(j) = CStr(rowsSource2.Item(sourceRowCount).Cells(j).Value)
                        ' Null cells become empty text so the trimmed compare below does not meet
                        ' Nothing.
                        If IsNothing(words(j)) Then words(j) = ""
                    Next
                End If
                'only search xg.datarows as I'm not interested in words(i) that do not exist in the target file
                For j = 0 To numcols - 1
                    If bypasscol(j) Then GoTo NextCol
                    n = n + 1
                    ' Because file lines are split on tabs, tabs and line breaks inside a value
                    ' are stored as these markers and restored here before comparing.
                    If xg2 Is Nothing Then
                        words(j) = Replace(words(j), "<aqttab>", vbTab)
                        words(j) = Replace(words(j), "<aqtcr>", vbCr)
                        words(j) = Replace(words(j), "<aqtlf>", vbLf)
                    End If
                    ' The value is turned to text as the saved results file writes it (ToString), so a
                    ' date keeps its time part as in the file.
                    Dim cellValue As Object = cr.Cells(j).Value
                    Dim cellValue_tmp As String = cellValue
                    If cellValue_tmp IsNot Nothing Then
                        cellValue_tmp = cellValue.ToString
                    End If
                    ' RTrim ignores trailing spaces only, so "abc  " matches "abc" but " abc" does
                    ' not; RTrim of Nothing gives "", so a null cell matches an empty value.
                    If RTrim(cellValue_tmp) <> RTrim(words(j)) Then
                        ' A null cell against the file's literal "(null)" counts as equal.
                        If cr.Cells(j).Value Is Nothing And RTrim(words(j)) = "(null)" Then GoTo NextCol
                        ' success is only ever False here, so every mismatch is recorded.
                        If Not success Then
                            xgComp.DataRows.AddNew().EndEdit()
                            ' The Row column holds the 1-based position in the source grid's
                            ' sorted order.
                            xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(0).Value = (sourceRowCount + 1).ToString
                            xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(1).Value = xg.Columns.Item(j).Title
                            If cr.Cells(j).Value Is Nothing Then
                                xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(2).Value = "(null)"
                            Else
                                xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(2).Value = cellValue_tmp
                            End If
                            If IsNothing(words(j)) Then
                                xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(3).Value = "(null)"
                            Else
                                xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(3).Value = words(j).ToString
                            End If
                            ' The hidden Col cell keeps the column index behind the title shown in
                            ' the Column cell.
                            xgComp.DataRows.Item(xgComp.DataRows.Count - 1).Cells(4).Value = j.ToString
                        End If
                    End If
NextCol:
                Next j
                r = r + 1
                ' Progress is shown at rows 0, 10, 20 and so on, when r is 1, 11, 21.
                If sourceRowCount Mod 10 = 0 Then
                    ToolStripStatusLabel1.Text = r & " rows (" & n & " values) compared so far. Number of differences=" & xgComp.DataRows.Count.ToString
                End If
                Application.DoEvents()
                DoEvents()
            Next cr
            mess = "Compared " & r & " rows (" & n & " values). Number of differences=" & xgComp.DataRows.Count.ToString
        Catch ex As System.Exception
            mess = "Error while reading file " & f & vbNewLine & ex.Message
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            comstop.Enabled = False
            comok.Enabled = True
            comcomp.Enabled = True
            ' mess is set on both the normal and the error path, so the result or the error is
            ' shown once here.
            If mess <> "" Then
                ToolStripStatusLabel1.Text = mess.ToString
                MsgBox(mess)
            End If
        End Try

    End Sub
	Public Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
		Me.Close()
	End Sub
	Public Sub mh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mh.Click
		show_help(280, Me)
	End Sub
	Private Sub txtsql_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtsql_0.DoubleClick, _txtsql_1.DoubleClick
		' txtdetail is shared with the detail form, so it must be set before the dialog opens.
		txtdetail = eventSender.Text
		My.Forms.dbatxtdetail.ShowDialog()
	End Sub

	Private Sub menpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menpd.Click
		Grid_Print(xgComp)
	End Sub

    Private Sub lstcols_SelectedValueChanged(sender As Object, e As EventArgs) Handles lstcols.SelectedValueChanged
        Call do_caption()
    End Sub

    Private Sub lstcols_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles lstcols.ItemCheck
        ' The new check state is applied after this event, so the rebuild is queued.
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf do_caption))
        End If
    End Sub
End Class
