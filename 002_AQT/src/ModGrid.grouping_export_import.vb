' Grid helpers that save and restore a grid's state: they remove the text header row, rebuild
' grouping from a comma list, drop groups whose columns left the query, read group-calculation
' settings, and turn grid rows into a delimited string and back. Export and import share a format.
' The optional header holds tab-separated titles, then an empty field, then "<coltypes>" with the
' type codes. Each data row is its cell values, each followed by the column delimiter, then the
' row Tag. Delimiters inside values are swapped for "<aqtcoldelim>" and "<aqtrowdelim>" and
' restored on import.
Option Strict Off
Option Explicit On
Imports aqtdbinterface

Partial Module ModGrid

    ''' <summary>
    ''' Scans every fixed header row and keeps the last TextRow found, so only that one is removed.
    ''' With SaveRef the caller gets the same row object back in trRef and can re-add it later.
    ''' foundTextRow is reset first, so it reports only this call's result.
    ''' </summary>
    Public Sub GridRemoveTextRow(ByRef xg As Xceed.Grid.GridControl, Optional ByVal SaveRef As Boolean = False, Optional ByRef trRef As Global.Xceed.Grid.TextRow = Nothing, Optional ByRef foundTextRow As Boolean = False)

        'removes the <text> fixedheader from the grid
        'so grid is consistent when allow restoring, exporting to db etc.. 
        'as it would catch the new <text> inserted in vDBBookmarked and overwrite the expand time
        Dim hr As Xceed.Grid.TextRow
        Dim row As Xceed.Grid.Row
        Try
            hr = New Xceed.Grid.TextRow
            foundTextRow = False
            For Each row In xg.FixedHeaderRows
                If TypeOf row Is Xceed.Grid.TextRow Then
                    foundTextRow = True
                    If SaveRef Then
                        trRef = New Xceed.Grid.TextRow
                        trRef = row
                    End If
                    hr = row
                End If
            Next 
            If foundTextRow Then xg.FixedHeaderRows.Remove(hr)
        Catch ex As Exception
            err_msg_simple("ModGrid > GridRemoveTextRow: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns at once when gbrow is Nothing, leaving the group templates untouched.
    ''' </summary>
    Private Sub SetGrouping(ByRef xg As Xceed.Grid.GridControl, ByVal s As String, ByRef gbrow As Xceed.Grid.GroupByRow)
        Dim g As Xceed.Grid.Group
        Dim i As Integer
        Dim k As String
        Dim v(50) As String
        Try
            If gbrow Is Nothing Then Exit Sub
            ' Splits the list into v, read from index 1, up to 50 entries; e.g. "Region","Year"
            ' groups by Region and then Year, in list order.
            splitup_line_simple(s, ",", 50, v, True, True, True, False, "", False, False, False)
            ' Templates are cleared before the names are checked, so if no name matches the grid
            ' has no groups, UpdateGrouping is not called and the group-by row keeps its
            ' visibility.
            xg.GroupTemplates.Clear()
            For i = 1 To v.GetUpperBound(0)
                k = removechar(v(i), """", False)
                ' The first empty entry ends the list; names that are not grid columns are skipped
                ' without error.
                If k = "" Then
                    Exit For
                ElseIf xg.Columns(k) Is Nothing Then
                Else
                    g = New Xceed.Grid.Group(k)
                    xg.GroupTemplates.Add(g)
                End If
            Next i
            If xg.GroupTemplates.Count > 0 Then
                gbrow.Visible = True
                xg.UpdateGrouping()
            End If
        Catch ex As Exception
            err_msg_simple("SetGrouping", ex.Message, "")
        End Try
    End Sub

    'remove grouping from  not in selection query columns
    Public Sub RemoveGrouping(ByRef xg As Xceed.Grid.GridControl, querycols As Collection)
        Dim i As Integer, found As Boolean
        Dim gs As Collection
        Dim g1 As Xceed.Grid.Group, item As Xceed.Grid.Group
        Try
            i = 0
            found = False
            gs = New Collection
            gs.Clear()
            ' Removal is done in a second pass because removing templates inside this For Each
            ' would change the collection being enumerated.
            For Each g1 In xg.GroupTemplates    'get all grouped cols into gs
                found = False
                ' A group is kept if any aqtcolinfo item's colname equals its GroupBy; items of
                ' other types in querycols are ignored.
                For i = 1 To querycols.Count 'dont gather cols if still in selection cols
                    If TypeOf querycols.Item(i) Is aqtcolinfo Then
                        If g1.GroupBy = CType(querycols.Item(i), aqtcolinfo).colname Then found = True
                    End If
                Next i
                If found = False Then gs.Add(g1)
            Next g1
            For Each item In gs
                xg.GroupTemplates.Remove(item)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetCalc(ByVal vals As String(), ByRef groupcals As Collection, ByRef groupcalsText As String, ByRef groupcalsTxtRow As Boolean)
        Dim value() As String
        Dim refrow As String
        Dim sz As Long
        Dim gc As GroupCalc

        Try

            ' Fields are read from fixed slots: 2 is the "True" text-row flag, 3 the text, 4 a
            ' comma list of column name and statistic code pairs.
            If vals(2) = "True" Then groupcalsTxtRow = True Else groupcalsTxtRow = False
            groupcalsText = vals(3)
            refrow = vals(4)
            ' The comma count sizes the split; with no comma the existing groupcals entries are
            ' kept unchanged.
            sz = CharCount(refrow, ",", False)
            ReDim value(sz)
            splitup_line_simple(refrow, ",", sz, value, True, True, True, False, "", False, False, False)
            If sz > 0 Then
                groupcals.Clear()  'only remove selected cols
                ' Walks the list two fields at a time, a quoted column name followed by its
                ' integer statistic code; a non-numeric code makes Integer.Parse throw, leaving
                ' groupcals cleared and only partly refilled.
                For i As Short = 1 To sz Step 2
                    gc = New GroupCalc
                    gc.colname = removechar(value(i), """", False)
                    gc.statistic = Integer.Parse(value(i + 1))
                    groupcals.Add(gc)
                Next i
            End If

        Catch ex As Exception
            err_msg_simple("SetCalc", ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' Builds the whole grid as one string for storage and for grid_import. Example with coldelim
    ''' "," and a row holding "a,b" and 5 with Tag k1: "a&lt;aqtcoldelim&gt;b,5,k1" followed by
    ''' rowdelim.
    ''' </summary>
    Public Function dbexplorer_grid_export(xg As Xceed.Grid.GridControl, coldelim As String, rowdelim As String, Optional write_header As Boolean = False) As String

        Dim m As String = "grid_export"
        On Error GoTo ErrHandler

        Dim s As String
        Dim r As Xceed.Grid.DataRow
        Dim e As Xceed.Grid.Cell

        Dim t As Single, tm As Single
        Dim cells_cnt As Integer
        Dim heading As String
        Dim v As String
        Dim msg As String

        s = ""
        t = DateAndTime.Timer
        cells_cnt = 0
        heading = ""
        Dim dataStr As New System.Text.StringBuilder
        Dim rowStr As System.Text.StringBuilder

        ' The header puts each title before a tab and adds an extra tab before "<coltypes>". Two
        ' columns give four tab fields, which is why import subtracts 2 from the field count.
        If write_header Then
            Dim coltypes As String
            coltypes = "<coltypes>"
            For i As Short = 0 To xg.Columns.Count - 1
                heading = heading & xg.Columns(i).Title & vbTab
                coltypes = coltypes & grid_get_coltype(xg.Columns(i))
            Next
            heading = heading & vbTab & coltypes & vbNewLine
            dataStr.Append(heading)
        End If

        For Each r In xg.DataRows
            rowStr = New System.Text.StringBuilder
            For Each e In r.Cells
                v = CStr(e.Value)
                ' Only the first column's value is trimmed.
                If e.ParentColumn.Index = 0 Then v = v.Trim
                v = Replace(v, coldelim, "<aqtcoldelim>")
                v = Replace(v, rowdelim, "<aqtrowdelim>")
                rowStr.Append(v + coldelim)
                cells_cnt += 1
            Next e
            ' The row Tag is appended after the last column delimiter, so import finds it in the
            ' field after the cells.
            If (Not r.Tag Is Nothing) Then rowStr.Append(r.Tag.ToString())
            dataStr.Append(rowStr.ToString & rowdelim)
        Next r

        s = dataStr.ToString
        tm = DateAndTime.Timer - t
        ' Timing uses seconds since midnight; the trace is written only when the export took over
        ' 5 seconds and debugging is on.
        If tm > 5 Then
            msg = "Elapsed " & tm.ToString("F2") & " secs. Cells=" & cells_cnt & " size=" & dataStr.Length
            If dbug Then mod_trace(m, msg, "", "", "", "", "", "", "")
        End If
        dbexplorer_grid_export = s
        Exit Function

' s is only filled once all rows are built, so an error raised during the loop returns an empty
' string.
ErrHandler:                                     '  error has occured.
        err_msg_simple(m, Err.Description, "")
        dbexplorer_grid_export = s
    End Function


    ''' <summary>
    ''' Loads rows produced by dbexplorer_grid_export into xg, replacing all existing data rows. It
    ''' optionally rebuilds the columns from the header row and sets the row icons from dbg.
    ''' </summary>
    Public Sub grid_import(ByRef xg As Xceed.Grid.GridControl, dbg As AQTDBGroup, ByRef inData As String, ByRef coldelim As String, ByRef rowdelim As String, Optional ByVal read_header As Boolean = False)


        Dim m As String = "grid_import"
        On Error GoTo ErrHandler

        Dim t As Single, tm As Single
        Dim inColdelim As String
        Dim s As String
        Dim rows_cnt As Integer
        Dim rowvals() As String
        Dim inRowdelim As String
        Dim newrow As Xceed.Grid.DataRow

        Dim rows(1000) As String
        Dim hdrs As String
        Dim ncols As Short    'no of cols
        Dim nxtcol As Short
        Dim rowkey As String
        Dim cellvalue As String
        Dim collist As String
        Dim dbcoltypes As String
        Dim dbxtype As String
        Dim dbxcoltype() As String = Nothing
        Dim col As Xceed.Grid.Column
        Dim cinfo As aqtcolinfo
        Dim cell As Xceed.Grid.Cell
        Dim mask_char As String
        Dim c As Short
        Dim iconName As String
        Dim imgicon As System.Drawing.Bitmap, prevkey As String
        Dim limitWidths As Boolean

        t = DateAndTime.Timer
        rows_cnt = 0
        prevkey = ""
        imgicon = Nothing
        iconName = ""

        xg.DataRows.Clear()
        ncols = xg.Columns.Count
        nxtcol = ncols + 1
        limitWidths = False
        ' Without a header the existing columns define the layout, so a grid with no columns
        ' cannot take data and the method returns.
        If ncols = 0 And read_header = False Then Exit Sub
        If inData = "" Then Exit Sub  'no nothing to do
        ' The grid is hidden while rows are added and shown again after the column widths are set.
        xg.Visible = False

        ' Without a header one slot more than the column count is needed, because the row key
        ' follows the last cell value.
        ReDim rowvals(nxtcol)
        init_array(rowvals)

        For Each s In splitup_line_coll(inData, rowdelim, False, False, False, "", False, False, False, False, False, False, False, False)
            rows_cnt += 1

            ' Only the first row is treated as the header, and only when read_header is set; the
            ' columns are rebuilt from it.
            If read_header And rows_cnt = 1 Then    'first row is the header row with column titles and col types
                xg.Columns.Clear()

                ncols = splitup_line_simple(s, vbTab, 1000, rows, False, False, False, False, "", False, False, False)
                ' Fields are read from index 1, so with two titles the type codes sit in field 4
                ' (ncols + 2).
                ncols = ncols - 2
                nxtcol = ncols
                ReDim rowvals(ncols)
                init_array(rowvals)
                hdrs = rows(ncols + 2)
                If Left(hdrs, 10) = "<coltypes>" Then dbcoltypes = Mid(hdrs, 11) Else dbcoltypes = ""
                For c = 1 To ncols 'just add the titles for now. Total columns can get very large for big tables
                    ' One character of the type string is taken per column; when "<coltypes>" is
                    ' absent the string is empty and every column gets the type grid_set_coltype
                    ' gives for an empty code.
                    dbxtype = Mid(dbcoltypes, c, 1)
                    ' Titles stop at the first empty field; the aqtcolinfo tag keeps the name and
                    ' type for later lookups such as RemoveGrouping.
                    If rows(c) Is Nothing Or rows(c) = "" Then
                        Exit For
                    Else
                        xg.Columns.Add(New Xceed.Grid.Column(rows(c), grid_set_coltype(dbxtype)))
                        xg.Columns(c - 1).Title = rows(c)
                        cinfo = New aqtcolinfo
                        cinfo.colname = rows(c)
                        cinfo.colptype = grid_set_coltype(dbxtype).ToString
                        xg.Columns(c - 1).Tag = cinfo
                    End If
                Next
            Else
                ' The column type info is read once, on the first data row, so each cell value is
                ' converted for its column.
                If rows_cnt = 1 Then    'get the col type info so correct link value array is selected
                    ReDim dbxcoltype(1)
                    grid_coltype_info(xg, dbxcoltype)
                End If
                If s <> "" Then
                    splitup_line_simple(s, coldelim, nxtcol, rowvals, False, True, False, False, "", False, False, False)
                    ' The extra field carries the key export wrote from the row Tag; it is written
                    ' back to the new row's Tag below.
                    rowkey = rowvals(nxtcol)

                    newrow = xg.DataRows.AddNew
                    newrow.FitHeightToEditors = True
                    For c = 1 To ncols
                        cellvalue = rowvals(c)
                        ' Markers are turned back into delimiters only after the row is split, so
                        ' delimiters that were inside values do not break the fields.
                        cellvalue = Replace(cellvalue, "<aqtcoldelim>", coldelim)
                        cellvalue = Replace(cellvalue, "<aqtrowdelim>", rowdelim)
                        grid_set_cell_value(newrow.Cells(c - 1), cellvalue, dbxcoltype(c))
                    Next
                    newrow.Tag = rowkey

                    If Not (dbg Is Nothing) Then
                        'retrieve the parent grouping icon so we dont need to search for it the whole time
                        If rowkey <> prevkey Or prevkey = "" Then
                            iconName = grid_get_cell_icon_xg(dbg, rowkey).ToLower
                            prevkey = rowkey
                            imgicon = Nothing
                        End If
                        grid_set_image(newrow.Cells(0), iconName, imgicon)
                    End If

                    newrow.EndEdit()
                    newrow = Nothing
                    ' Column widths are fitted once, after 100 rows. For example, 40 rows get one
                    ' GridSetColWidth at the end; 250 rows get GridSetColWidth at row 100, then
                    ' GridSetColWidthH at the end.
                    If rows_cnt = 100 Then
                        limitWidths = True
                        GridSetColWidth(xg, opt.maxwidth.value, False, -1, False, Nothing)
                    End If
                End If
            End If

        Next

        If Not limitWidths Then GridSetColWidth(xg, opt.maxwidth.value, False, -1, False, Nothing) Else GridSetColWidthH(xg, opt.maxwidth.value)
        xg.Visible = True

        tm = DateAndTime.Timer - t
        If tm > 5 Then

            s = "Elapsed " & tm.ToString("F2") & " secs. Rows=" & rows_cnt.ToString & ". Cols=" & ncols.ToString
            If dbug Then mod_trace(m, s, "", "", "", "", "", "", "")
        End If

        Exit Sub

' Each error is reported and execution resumes at the next statement, so one bad row does not stop
' the load and the grid is still made visible again.
ErrHandler:                                     '  error has occured.
        err_msg_simple(m, Err.Description, "")
        Resume Next
    End Sub


    ''' <summary>
    ''' Moves the current row to the last data row; on an empty grid nothing changes.
    ''' </summary>
    Public Sub xg_set_last_row(xg As Xceed.Grid.GridControl)

        If xg.DataRows.Count > 0 Then
            xg.CurrentRow = xg.DataRows(xg.DataRows.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Only scheme 1 colours cells; any other value leaves both cells unchanged. PreviousCell is
    ''' updated through ByRef, so the next call restores the cell highlighted by this one.
    ''' </summary>
    Public Sub SelectCellColour(ByRef CurrentCell As Xceed.Grid.Cell, ByRef PreviousCell As Xceed.Grid.Cell, CellColourScheme As Integer)

        If CurrentCell Is Nothing Then Exit Sub

        Select Case CellColourScheme
            Case 1
                ' With system colours the previous cell goes back to its default colours;
                ' otherwise it is set to white, and only the back colour of the current cell is
                ' changed.
                If opt.UseSystemColors.value Then

                    If Not PreviousCell Is Nothing Then
                        PreviousCell.ResetBackColor() : PreviousCell.ResetForeColor()
                    End If
                    CurrentCell.BackColor = SystemColors.Highlight
                    CurrentCell.ForeColor = SystemColors.HighlightText
                Else
                    If Not PreviousCell Is Nothing Then
                        PreviousCell.BackColor = Color.White
                    End If
                    CurrentCell.BackColor = Color.FromArgb(236, 233, 216)
                End If

                'set the current cell to the previous cell
                PreviousCell = CurrentCell

            Case Else
        End Select
    End Sub

    Public Sub load_styles(cmb As ComboBox, Optional xcmb As Xceed.Editors.WinComboBox = Nothing)
        Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim file As String
        Dim combostyles As Collection

        Try
            combostyles = New Collection
            If strLeft(opt.stylesheet_name.value, 1) = "<" Then combostyles.Add(opt.stylesheet_name.value)
            If strLeft(opt.stylesheet_name_dbexplorerM.value, 1) = "<" Then combostyles.Add(opt.stylesheet_name_dbexplorerM.value)
            If strLeft(opt.stylesheet_name_dbexplorerR.value, 1) = "<" Then combostyles.Add(opt.stylesheet_name_dbexplorerR.value)
            ' Failure to list the folder is ignored, so the built-in names are still loaded.
            Try
                ' Retrieve the array of files.
                files = My.Computer.FileSystem.GetFiles(opt.defdir.value, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                For Each file In files
                    combostyles.Add("<file>" & file_fname(file))
                Next file
            Catch ex As Exception
            End Try


            combostyles.Add("Default") : combostyles.Add("Blue") : combostyles.Add("Grey") : combostyles.Add("Green") : combostyles.Add("Plain")
            combostyles.Add("AQT0") : combostyles.Add("AQT1") : combostyles.Add("AQT2") : combostyles.Add("AQT3")
            combostyles.Add("AQT4") : combostyles.Add("AQT5") : combostyles.Add("AQT6") : combostyles.Add("AQT7")
            combostyles.Add("AQT8") : combostyles.Add("AQT9") : combostyles.Add("DB1") : combostyles.Add("DB2")
            combostyles.Add("DB3") : combostyles.Add("DB4")
            combostyles.Add("Army") : combostyles.Add("Default") : combostyles.Add("Document") : combostyles.Add("Office2007Blue")
            combostyles.Add("Office2007Gray") : combostyles.Add("Tan") : combostyles.Add("TheBlues") : combostyles.Add("TheLargeBlues")
            combostyles.Add("WinForm") : combostyles.Add("WindowsSystem")
            If cmb IsNot Nothing Then
                Dim t As String
                cmb.Items.Clear()
                For Each t In combostyles
                    cmb.Items.Add(t)
                Next
            End If
            If xcmb IsNot Nothing Then
                Dim t As String
                xcmb.Items.Clear()
                For Each t In combostyles
                    xcmb.Items.Add(t)
                Next
            End If
        Catch ex As Exception
            err_msg_simple("Load_syles", ex.Message, "")
        End Try
    End Sub


End Module
