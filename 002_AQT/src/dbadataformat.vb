' Lets the user edit the display settings of each column of the grid returned by f.GetXG():
' alignment, format, hidden, fixed, width, sort direction and position. It also covers a caption
' row, a stylesheet and the data font. On Load, setup_grid defines xg's columns and editors, then
' load_grid_xg adds one xg row per grid column and keeps that Column in the row's Tag.
' apply_format_xg later follows each Tag back to its Column and writes the edited values onto it,
' taking column positions from the rows' sorted order. OK, Apply and Save layout all go through
' apply_format_xg, while Open layout applies a file to the grid and reloads the rows.
Option Strict Off
Option Explicit On
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Editors
Partial Friend Class dbadataformat
	Inherits System.Windows.Forms.Form
	
    Public f As dbadata
    Public layout_file As String ' holds the layout file for current query
    Dim stylesheet_name As String ' holds the name of the stylesheet selected
    ''' <summary>
    ''' Created and started in Load only after the rows exist, and restarted on each current-cell
    ''' change; it stays Nothing until then.
    ''' </summary>
    Dim gridsel As GridSelection
    Public db As AQTDatabase

    ''' <summary>
    ''' Reads each xg row's cells and writes them onto the Column held in the row's Tag, then
    ''' rebuilds the caption row, the hidden-column list and the data font. Any exception ends the
    ''' whole pass with a message, so columns handled before the failure keep their new settings.
    ''' </summary>
    Private Sub apply_format_xg()
        Dim format_specifier, usercol, coltype As String
        Dim j As Single
        Dim textrow As TextRow
        Dim col As Column
        Dim sort_order_changed As Boolean
        Dim pcol As Short
        Dim d As DataRow
        Dim combed As New CheckBoxEditor

        Try
            ' Each row's position in this list, taken before any column is changed, becomes its
            ' column's VisibleIndex at the end of the loop.
            Dim rows As Xceed.Grid.Collections.ReadOnlyDataRowList = xg.GetSortedDataRows(False) ' this is just to hold the rows in sorted order (sort_col value) before change

            ' stylesheet_name is set only by cmbstyle_SelectedIndexChanged; while it is empty, no
            ' style is applied and f.stylesheet is left as it is.
            If stylesheet_name <> "" Then
                GridApplyStyle(f.GetXG(), stylesheet_name, "AQT1")
                f.stylesheet = stylesheet_name ' apply the chosen stylesheet name to data window
            End If
            grid_set_totals_row_style(f.GetXG())
            For Each d In xg.DataRows
                ' Tag holds the Column that load_grid_xg stored for this row.
                col = d.Tag

                ' set alignment for this column
                Select Case d.Cells("Alignment").Value.ToString.Trim
                    Case "Left" : col.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
                    Case "Center" : col.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center
                    Case "Right" : col.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
                    ' Any other text, including "Default", gives the grid's default alignment.
                    Case Else : col.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Default
                End Select
                ' set format for this column
                format_specifier = d.Cells("Format").Value.ToString
                ' The Format text goes through exactly as shown in the cell, for example
                ' "Currency" or "##0.00", together with the one-letter type code of the column.
                Grid_set_column_format(col, grid_get_coltype(col), format_specifier)
                ' hidden col
                col.Visible = Not (d.Cells("Hidden").Value)
                col.Fixed = CBool(d.Cells("Fixed").Value)
                ' Visible fixed columns are marked light blue. A column whose back colour is
                ' exactly LightBlue is taken to carry that mark and is reset once it is no longer
                ' both fixed and visible.
                If col.Fixed And col.Visible Then
                    col.BackColor = Color.LightBlue
                ElseIf col.BackColor = Color.LightBlue Then
                    col.ResetBackColor()
                End If
                ' Width changes only when the cell holds a number; a blank or text value keeps the
                ' current width.
                If IsNumeric(d.Cells("Width").Value) Then
                    col.Width = Integer.Parse(CStr(d.Cells("Width").Value))
                End If
                ' sort order
                Dim sd As SortDirection
                ' An empty Sort Order cell gives None. "Asc" and "Desc" map to Ascending and
                ' Descending, and anything else maps to None.
                If d.Cells("Sort Order").Value Is Nothing Then
                    sd = SortDirection.None
                Else
                    Select Case d.Cells("Sort Order").Value.ToString.Trim
                        Case "Asc" : sd = SortDirection.Ascending
                        Case "Desc" : sd = SortDirection.Descending
                        Case Else : sd = SortDirection.None
                    End Select
                End If
                ' A non-empty cell applies the parsed direction; an empty one clears any sort on
                ' the column.
                If d.Cells("Sort Order").Value <> "" Then
                    col.SortDirection = sd
                    sort_order_changed = True
                Else
                    col.SortDirection = SortDirection.None
                End If

                ' IndexOf gives the row's 0-based place in the list captured earlier. With rows
                ' ordered B, A, C, column B gets VisibleIndex 0, A gets 1 and C gets 2.
                col.VisibleIndex = rows.IndexOf(d)

            Next d


            ' getting the textrow
            Dim captionFontsize As Single = 12
            ' A non-empty caption gets a header row from grid_add_headerrow and copies the
            ' preview's look onto it; an empty caption removes the header row.
            If txtcaption.Text <> "" Then
                textrow = grid_add_headerrow(f.GetXG(), txtcaption.Text)
                If IsNumeric(txtfont.Text) Then
                    captionFontsize = Single.Parse(txtfont.Text)
                End If
                ' The row takes txtcaption.Font as a whole, so its size, bold and italic come from
                ' the preview box.
                textrow.Font = txtcaption.Font
                textrow.ForeColor = txtcaption.ForeColor
                textrow.BackColor = txtcaption.BackColor
                textrow.Text = txtcaption.Text
                textrow.AccessibleName = GridHeaderFooterRows.GridHeading.ToString
                textrow.CanBeCurrent = False
                Select Case txtcaption.TextAlign
                    Case System.Windows.Forms.HorizontalAlignment.Center : textrow.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center
                    Case System.Windows.Forms.HorizontalAlignment.Left : textrow.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
                    Case System.Windows.Forms.HorizontalAlignment.Right : textrow.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
                    ' An unrecognised alignment falls back to Right.
                    Case Else : textrow.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
                End Select
            Else
                grid_remove_headerrow(f.GetXG)
            End If
            ' hidden_cols is rebuilt only when the list already exists. It receives each hidden
            ' column's Index, not its visible position, in row order.
            If Not f.hidden_cols Is Nothing Then
                f.hidden_cols.Clear() ' reset list of hidden columns 
                For Each d In xg.DataRows
                    If d.Cells("Hidden").Value = True Then
                        pcol = CType(d.Tag, Column).Index
                        f.hidden_cols.Add(pcol)
                    End If
                Next d
            End If
            ' set the font
            f.change_font(txtfontN.Text, Val(txtfontS.Text), CInt(txtfontscript.Text))
            Exit Sub
        Catch ex As Exception
            ' Errors are reported and swallowed here, so comok_Click still closes the form after a
            ' failed apply.
            err_msg_simple("dbadataformat > apply_format_xg: ", 0, ex.Message)
            Exit Sub
        End Try
    End Sub
	
    ''' <summary>
    ''' Maps cmbalign index 0, 1 or 2 onto txtcaption's alignment. apply_format_xg later reads
    ''' txtcaption.TextAlign, not cmbalign. Other indexes, such as -1, leave the alignment
    ''' unchanged.
    ''' </summary>
    Private Sub do_align()
        Select Case cmbalign.SelectedIndex
            Case 0 : txtcaption.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            Case 1 : txtcaption.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            Case 2 : txtcaption.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds xg's rows from the target grid's columns, in the order grid_get_sorted_column_list
    ''' returns, and then sizes the form to xg. It needs setup_grid to have run first, because the
    ''' combo items placed there turn alignment and sort direction into cell text. If the target
    ''' grid has no columns, xg is left as it was.
    ''' </summary>
    Private Sub load_grid_xg()
        Dim k As Short
        Dim usercol As String
        Dim coltype As String
        Dim namercf As String
        Dim format_spec1 As String
        Dim dataIndex As Integer ' index of alignment or sort order
        Dim i As Integer ' col index
        Dim row As DataRow


        Try
            If f.GetXG.Columns.Count < 1 Then Exit Sub
            ' must be read/write for Combo to display
            xg.Columns("Format").ReadOnly = False
            xg.Columns("Width").ReadOnly = False

            ' clear grid
            xg.DataRows.Clear()
            xg.RowSelectorPane.Visible = True
            Dim selEditor As ComboBoxEditor
            ' load in columns of AQT grid
            i = 0
            For Each col As Column In grid_get_sorted_column_list(f.GetXG())
                Dim newrow As DataRow
                ' EndEdit right after AddNew commits the new row before its cells are filled.
                newrow = xg.DataRows.AddNew()
                newrow.EndEdit()
                newrow.Cells("Column").Value = col.Title

                ' need to convert grid alignment type to TextAlign IndexType for combo box
                ' first have to translate the AQT grid alignment to TextAlign enum
                selEditor = CType(newrow.Cells("Alignment").CellEditorManager, ComboBoxEditor)
                ' GridAlignment returns 0 to 3, matching the Left, Center, Right and Default items
                ' added in setup_grid, so Right gives item 2, "Right". Cells(1) is the Alignment
                ' column, second in setup_grid's list.
                dataIndex = GridAlignment(col.HorizontalAlignment) ' translate from data to combo index
                If selEditor.Items.Count() > 0 Then newrow.Cells(1).Value = selEditor.Items(dataIndex).Values(0) ' set the alignment value
                ' set the combo box to the selected alignment type
                Select Case grid_get_coltype(col)
                    Case "s" : coltype = "String"
                    Case "n", "e" : coltype = "Number"
                    Case "d" : coltype = "Date"
                    Case "b" : coltype = "Boolean"
                    Case "p" : coltype = "Image"
                    Case Else : coltype = ""
                End Select
                newrow.Cells("Type").Value = coltype
                SetupComboFormat(coltype, newrow.Cells("Format"), col.FormatSpecifier)
                newrow.Cells("Hidden").Value = Not col.Visible
                newrow.Cells("Fixed").Value = col.Fixed
                ' The width is stored as a whole number because apply_format_xg reads it back with
                ' Integer.Parse.
                newrow.Cells("Width").Value = Int(col.Width)
                selEditor = CType(newrow.Cells("Sort Order").CellEditorManager, ComboBoxEditor)
                ' SortDirectionIndex returns 0, 1 or 2, matching the "", "Asc" and "Desc" items
                ' added in setup_grid.
                dataIndex = SortDirectionIndex(col.SortDirection) ' translate from data to combo index
                If selEditor.Items.Count() > 0 Then newrow.Cells("Sort Order").Value = selEditor.Items(dataIndex).Values(0) ' set the sort order value
                ' Tag links the row back to its Column for apply_format_xg. The "sort" cell holds
                ' the starting order 0, 1, 2 and so on, and comup, comdown and commoveto pass this
                ' column by name to xg_MoveRow and xg_MoveRowTo.
                newrow.Tag = col
                newrow.Cells("sort").Value = i
                i += 1
            Next col
            Dim maxw = 0
            For Each col As Column In xg.Columns
                ' Each xg column is widened to its fitted width plus 5 pixels and never narrowed.
                If col.Width < col.GetFittedWidth + 5 Then ' otherwise autofit when status panel clicked
                    col.Width = col.GetFittedWidth + 5
                End If
                maxw += col.Width
            Next col
            ' The form is sized to xg's width plus a 30-pixel margin.
            Me.Width = xg.Width + 30
            If xg.DataRows.Count() > 0 Then
                For Each row In xg.DataRows
                    ' Each row gets the fitted height of its edited cell plus 2 pixels.
                    row.Height = row.GetFittedHeight(AutoHeightMode.AdjustToHeightOfEditedCell) + 2
                Next row
                ' Making the first cell current raises xg_CurrentCellChanged; during Load gridsel
                ' is still Nothing, so that handler does nothing then.
                xg.CurrentCell = xg.DataRows(0).Cells(0)
                SetRowSelectorWidth(xg)
            End If

            Exit Sub
        Catch ex As Exception
            err_msg_simple("dbadataformat > load_grid_xg: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    Private Sub load_grid_xg_old()
    End Sub
    ''' <summary>
    ''' Gives one Format cell an editor that fits the column type. Number gets a combo of numeric
    ''' patterns that also accepts typed text, Date gets a list of date formats, and any other type
    ''' gets no combo and a read-only "General" value. A stored spec is translated by
    ''' FormatSpecifiers so that it matches a list item. A type of Nothing returns at once and
    ''' leaves the cell untouched.
    ''' </summary>
    Private Sub SetupComboFormat(ByVal type As String, ByRef cell As Xceed.Grid.Cell, Optional ByVal formatspec As String = "")
        Dim formatCombo As Xceed.Editors.WinComboBox = New Xceed.Editors.WinComboBox()

        Try
            If type Is Nothing Then Exit Sub
            If type.ToLower() = "number" Then
                ' AllowFreeText is set only for numbers, so a custom numeric pattern can be typed.
                formatCombo.AllowFreeText = True
                formatCombo.Items.Add("General")
                formatCombo.Items.Add("#,###,###,##0")
                formatCombo.Items.Add("##0.00")
                formatCombo.Items.Add("#,###,###,##0.00")
                formatCombo.Items.Add("Currency")
                formatCombo.Items.Add("Percent")
                formatCombo.Size = New Size(100, 150) ' set the size of the drop down list
            End If
            If type.ToLower() = "date" Then
                formatCombo.Items.Add("General")
                formatCombo.Items.Add("Short Date")
                formatCombo.Items.Add("Long Date")
                formatCombo.Items.Add("Full Date")
                formatCombo.Items.Add("yyyy-MM-dd")
                formatCombo.Items.Add("MM-dd-yyyy")
            End If
            If Not formatCombo Is Nothing Then
                Select Case type.ToLower()
                    Case "number"
                        cell.CellEditorManager = New ComboBoxEditor(formatCombo)
                        ' set the default values of 
                        If formatspec <> "" Then
                            cell.Value = FormatSpecifiers(formatspec, "number")
                        End If

                    Case "date"
                        cell.CellEditorManager = New ComboBoxEditor(formatCombo)
                        cell.Value = FormatSpecifiers(formatspec, "date") ' there is no general value for a date
                    Case Else
                        ' The cell goes back to the column's default editor and is locked, since
                        ' only number and date columns take a format here.
                        cell.ResetCellEditorManager()
                        cell.Value = "General"
                        cell.ReadOnly = True
                End Select
            End If
            ' Any cell still empty at this point shows "General". For example,
            ' FormatSpecifiers("", "date") returns "", so a date column with no spec ends as
            ' "General".
            If cell.Value = "" Then
                cell.Value = "General"
            End If
        Catch ex As Exception
            err_msg_simple("dbadataformat > SetupComboFormat: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Maps single-letter specs to the names shown in the Format combo. Number matching ignores
    ''' case, so "P" and "p" both give "Percent", while date matching does not: "d" gives Short Date
    ''' and "D" gives Long Date. Any other spec passes through, for example "##0.00". A type other
    ''' than "number" or "date" gives "", and so does an exception.
    ''' </summary>
    Private Function FormatSpecifiers(ByVal s As String, ByVal type As String) As String
        ' if s, the AQT format specifier is present, translate to System names for combobox selection 
        Dim result As String = ""
        Dim t As String
        Try
            t = ""
            If type = "number" Then
                Select Case s.ToLower()
                    Case "p" : t = "Percent"
                    Case "c" : t = "Currency"
                    Case Else : t = s
                End Select
            End If
            If type = "date" Then
                Select Case s
                    Case "d" : t = "Short Date"
                    Case "D" : t = "Long Date"
                    Case "f" : t = "Full Date"
                    Case Else : t = s
                End Select
            End If
            result = t
        Catch ex As Exception
            err_msg_simple("dbadataformat > FormatSpecifiers: ", ex.Message, "")
            Exit Try
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns the index of the matching item in the Alignment combo built in setup_grid; Default
    ''' and any other value give 3.
    ''' </summary>
    Private Function GridAlignment(ByVal horAlign As Xceed.Grid.HorizontalAlignment) As Integer
        Select Case horAlign
            Case Xceed.Grid.HorizontalAlignment.Left : Return 0
            Case Xceed.Grid.HorizontalAlignment.Center : Return 1
            Case Xceed.Grid.HorizontalAlignment.Right : Return 2
            Case Xceed.Grid.HorizontalAlignment.Default : Return 3
            Case Else : Return 3
        End Select
    End Function
    ''' <summary>
    ''' Returns the index into the Sort Order combo items "", "Asc" and "Desc"; any unlisted value
    ''' is treated as None.
    ''' </summary>
    Private Function SortDirectionIndex(ByVal SortD As SortDirection) As Integer
        Select Case SortD
            Case SortDirection.None : Return 0
            Case SortDirection.Ascending : Return 1
            Case SortDirection.Descending : Return 2
            Case Else : Return 0
        End Select
    End Function
    ''' <summary>
    ''' Defines xg's nine columns and their editors. It must run before load_grid_xg, which reads
    ''' the combo items set here.
    ''' </summary>
    Private Sub setup_grid()
        Dim newRowTemplate As DataRow
        Dim cbox As ComboBoxEditor
        Dim chkbox As CheckBoxEditor
        Dim combed As ComboBoxEditor


        Try
            ' set up readonly solution columns
            grid_setup_xg(xg, True, True, "simple")
            ' The column order here fixes the cell indexes used elsewhere. Alignment is index 1,
            ' which load_grid_xg writes through Cells(1), and xg_CurrentColumnChanged chooses its
            ' hints by index.
            grid_setcols_xg(xg, "Column,Alignment,Type,Format, Hidden, Fixed, Width, Sort Order,sort", "140,60,60,110,60,60,60,60", False, "s, s,,s s, b,b, i, s, i", "t,t,t,t,t,t,t,t,f ", "t,f,t,f,f,f,f,f,f,t", True, "", False, "")

            xg.SingleClickEdit = True

            ' Some settings that most likely should be accessible via the property grid.
            newRowTemplate = New DataRow(New NumberedRowSelector())
            xg.DataRowTemplate = newRowTemplate
            ' define the combo for the alignment
            cbox = New ComboBoxEditor
            ' The item order must match GridAlignment: Left 0, Center 1, Right 2, Default 3.
            cbox.Items.Add("Left")
            cbox.Items.Add("Center")
            cbox.Items.Add("Right")
            cbox.Items.Add("Default")
            xg.Columns("Alignment").CellEditorManager = cbox
            cbox.TemplateControl.DropDownSize = New Size(100, 150) ' set the size of the drop down list
            xg.Columns("Alignment").ReadOnly = False
            ' set up checkboxes
            chkbox = New CheckBoxEditor
            xg.Columns("Hidden").CellEditorManager = chkbox
            ' Each checkbox column gets its own editor instance.
            chkbox = New CheckBoxEditor
            xg.Columns("Fixed").CellEditorManager = chkbox
            ' set the sort order as combo
            combed = New ComboBoxEditor
            ' The blank first item sits at index 0, so a None direction shows as an empty cell,
            ' which apply_format_xg reads as no sort.
            combed.Items.Add("")
            combed.Items.Add("Asc")
            combed.Items.Add("Desc")
            xg.Columns("Sort Order").CellEditorManager = combed
            combed.TemplateControl.DropDownSize = New Size(60, 100) ' set the size of the drop down list
            Exit Sub
        Catch ex As Exception
            err_msg_simple("dbadataformat > Setup_grid: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Both text changes and index changes refresh the preview alignment.
    ''' </summary>
    Private Sub cmbalign_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbalign.TextChanged
        do_align()
    End Sub

    Private Sub cmbalign_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbalign.SelectedIndexChanged
        do_align()

    End Sub

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click

        Close()

    End Sub
	
    ''' <summary>
    ''' Both colour buttons share this handler, and Val of the sender's Tag picks the caption's back
    ''' colour (0) or fore colour (1). The dialog starts on the current colour, Cancel leaves the
    ''' preview unchanged, and any error just exits.
    ''' </summary>
    Private Sub comcolor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comcolor_0.Click, _comcolor_1.Click
        Dim Index As Short = Val(eventSender.tag)
        On Error GoTo GetColorsErr

        Select Case Index
            Case 0 : dbamdi.dlgColor.Color = txtcaption.BackColor
            Case 1 : dbamdi.dlgColor.Color = txtcaption.ForeColor
        End Select

        If dbamdi.dlgColor.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        Select Case Index
            Case 0 : txtcaption.BackColor = dbamdi.dlgColor.Color
            Case 1 : txtcaption.ForeColor = dbamdi.dlgColor.Color
        End Select

GetColorsExit:
        Exit Sub
GetColorsErr:
        Resume GetColorsExit

    End Sub

    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click

        Dim helptopicid As Integer

        helptopicid = 27
        show_help(helptopicid, Me)

    End Sub

    ''' <summary>
    ''' Applies and then closes. apply_format_xg reports its own errors, so the form closes even
    ''' after a partial apply.
    ''' </summary>
    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        apply_format_xg()
        Me.Close()
    End Sub
	
    ''' <summary>
    ''' The order of steps matters here. The style list is filled before its text is chosen,
    ''' setup_grid runs before load_grid_xg, and gridsel is created only after the rows exist. The
    ''' style shown is f.stylesheet, or the option default for db when that is empty.
    ''' </summary>
    Private Sub dbadataformat_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim usercol As String
        Dim pcol As Short

        Try
            initialise_form(Me, False)
            cmbalign.Items.Clear()
            cmbalign.Items.Add("Left")
            cmbalign.Items.Add("Center")
            cmbalign.Items.Add("Right")

            ' load the stylesheets list
            load_styles(cmbstyle, Nothing)
            If f.stylesheet <> "" Then
                cmbstyle.Text = f.stylesheet.Trim
            Else
                cmbstyle.Text = opt.stylesheet_name(db)
            End If

            setup_grid()
            load_grid_xg()

            SetPageControls()
            ' start off grid selection
            gridsel = New GridSelection(False)
            gridsel.SetGrid(xg)
            gridsel.StartSel()
            ' set the font
            setfont(f.GetXG.Font)

            pcol = -1
            ' set the button positions
            SetButtonPositions({comok, comup, comdown, commoveto, btnapply, comhelp, comcan}, 10)
        Catch ex As Exception
            err_msg_simple("dbadataformat > dbadataformat_Load: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub
	
	
    ''' <summary>
    ''' Sets fixed defaults in the caption controls first. It then overwrites them from the grid's
    ''' text row if grid_get_textrow finds one, otherwise from the caption options for db. With no
    ''' text row the caption text stays blank, so applying without typing a caption removes the
    ''' header row.
    ''' </summary>
    Private Sub SetPageControls()
        Dim textrow As New TextRow
        Dim kcol As Short

        Try
            txtcaption.Text = ""
            txtcaption.BackColor = Color.Yellow
            txtcaption.ForeColor = Color.Black

            txtfont.Text = "13"
            cmbalign.SelectedIndex = 0
            ' fill in controls
            textrow = grid_get_textrow(f.GetXG)

            If Not textrow Is Nothing Then ' there is already a text row
                txtcaption.ForeColor = Color.FromArgb(textrow.ForeColor.ToArgb)
                txtcaption.BackColor = Color.FromArgb(textrow.BackColor.ToArgb)
                ' A Default or other alignment keeps index 0, set above.
                Select Case textrow.HorizontalAlignment
                    Case Xceed.Grid.HorizontalAlignment.Center : cmbalign.SelectedIndex = 1
                    Case Xceed.Grid.HorizontalAlignment.Left : cmbalign.SelectedIndex = 0
                    Case Xceed.Grid.HorizontalAlignment.Right : cmbalign.SelectedIndex = 2
                End Select
                txtcaption.Text = textrow.Text
                Dim fontc As Font = textrow.Font
                txtcaption.Font = fontc
                txtfontc.Text = fontc.FontFamily.Name
                txtfont.Text = fontc.Size.ToString
                chkb.Checked = fontc.Bold
                chkI.Checked = fontc.Italic
                fontc = Nothing
            Else
                txtcaption.ForeColor = opt.caption_forecolor(db)
                txtcaption.BackColor = opt.caption_backcolor(db)
                ' The stored option is used directly as a cmbalign index, where 0 is Left, 1
                ' Center and 2 Right.
                cmbalign.SelectedIndex = opt.caption_fontalign(db)
                txtfontc.Text = opt.caption_fontname(db)
                txtfont.Text = CStr(opt.caption_fontsize(db))
                chkb.Checked = opt.caption_fontbold(db)
                chkI.Checked = opt.caption_fontitalic(db)
            End If

            Exit Sub
        Catch ex As Exception
            err_msg_simple("dbadataformat > SetPageControls: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub

    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Applies the chosen layout file to the target grid and then reloads xg, so any edits not yet
    ''' applied are discarded. An empty file name, as returned on cancel, does nothing.
    ''' </summary>
    Private Sub menopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopen.Click
        Dim file_name As String

        On Error GoTo ErrHandler
        file_name = get_open_file_name(layout_file, "All Files (*.*)|*.*|Layout Files (layout*.txt)|lay*.txt", 2, "Load Grid Layout", Nothing, "")
        If file_name = "" Then Exit Sub
        layout_file = file_name
        f.apply_layout(layout_file, False, False, False, False)
        load_grid_xg()
        Exit Sub
ErrHandler:
        err_msg_simple("menopen", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Current edits are applied to the grid before saving, so the saved layout includes them.
    ''' layout_file keeps the path as the starting point for the next open or save.
    ''' </summary>
    Private Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
        Dim file_name As String

        On Error GoTo ErrHandler
        file_name = get_save_file_name(layout_file, "All Files (*.*)|*.*|Layout Files (layout*.txt)|lay*.txt", 2, "Save Grid Layout", "", True)
        If file_name = "" Then Exit Sub
        layout_file = file_name
        apply_format_xg()
        f.save_layout(file_name, True)
        Exit Sub
ErrHandler:
        err_msg_simple("mensave", Err.Description, "")
    End Sub

    ''' <summary>
    ''' The Nothing check covers changes raised before Load creates gridsel.
    ''' </summary>
    Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentCellChanged
        Try
            If Not gridsel Is Nothing Then gridsel.StartSel()
        Catch ex As Exception
            err_msg_simple("dbadataformat > xg_CurrentCellChanged: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Column indexes 0 to 5 each show a fixed hint; any higher index clears the status text.
    ''' </summary>
    Private Sub xg_CurrentColumnChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentColumnChanged
        Dim helpstat As String
        Try
            helpstat = ""
            If xg.CurrentColumn Is Nothing Then Exit Sub
            If Not IsNumeric(xg.CurrentColumn.Index) Then Exit Sub
            Select Case xg.CurrentColumn.Index
                Case 0 : helpstat = "Click on Move Up/Down/To to change column order. Click on header to sort by column name"
                Case 1 : helpstat = "Set the column alignment"
                Case 2 : helpstat = "You can specify any particular formatting of a column. See Help for more info"
                Case 3 : helpstat = "Whether column is hidden in the display"
                Case 4 : helpstat = "You can customize the columns widths here"
                Case 5 : helpstat = "Specify the sort columns. You can sort by multiple columns."
            End Select
            ToolStripStatusLabel1.Text = helpstat

        Catch ex As Exception
            err_msg_simple("dbadataformat > xg_CurrentColumnChanged: ", ex.Message, "")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Passes True for up and the "sort" column name to xg_MoveRow; apply_format_xg later turns the
    ''' resulting row order into column positions.
    ''' </summary>
    Private Sub comup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comup.Click

        xg_MoveRow(xg, True, "sort", Nothing)
    End Sub

    Private Sub comdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdown.Click
        xg_MoveRow(xg, False, "sort", Nothing)
    End Sub

    Private Sub cmbstyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbstyle.SelectedIndexChanged
        stylesheet_name = CStr(cmbstyle.SelectedItem)
    End Sub


    ''' <summary>
    ''' The user enters a 1-based position, which is made 0-based for xg_MoveRowTo, so 3 becomes 2.
    ''' Non-numeric or empty input does nothing, and errors are ignored.
    ''' </summary>
    Private Sub commoveto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles commoveto.Click
        Try
            Dim pos As String
            pos = InputBox("Enter new column position (1 to " & xg.DataRows.Count.ToString & ")")
            If IsNumeric(pos) Then
                Dim dp As Short = CShort(Val(pos) - 1)
                xg_MoveRowTo(xg, "sort", dp)
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub xg_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged
    End Sub
    Private Sub menselA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselA.Click
        selcol(False)
    End Sub
    
    ''' <summary>
    ''' Sets the Hidden box of every row to the given value: menselA passes False to show all
    ''' columns and menselN passes True to hide all. The grid changes only when apply_format_xg
    ''' runs.
    ''' </summary>
    Public Sub selcol(ByVal hidden As Boolean)
        ' set selection for all columns
        Try
            For Each drow As Xceed.Grid.DataRow In xg.DataRows
                drow.Cells("Hidden").Value = hidden
            Next
        Catch ex As Exception
            Return
        End Try
    End Sub

    Private Sub menselN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menselN.Click
        selcol(True)
    End Sub

    ''' <summary>
    ''' Only fills the data-font text boxes. apply_format_xg passes them to f.change_font, using Val
    ''' for the size and CInt for the script.
    ''' </summary>
    Public Sub setfont(ByVal fontname As String, ByVal fontsize As String, ByVal fontscript As Integer)
        txtfontN.Text = fontname
        txtfontS.Text = fontsize
        txtfontscript.Text = fontscript.ToString
    End Sub
    ''' <summary>
    ''' Copies a font into the caption controls and the preview. Errors are swallowed, which can
    ''' leave the controls partly updated.
    ''' </summary>
    Public Sub setfontC(ByVal f As Font)
        ' set the caption font
        Try
            txtfontc.Text = f.FontFamily.Name
            txtfont.Text = f.Size
            txtfontscriptC.Text = f.GdiCharSet
            txtcaption.Font = f
            chkb.Checked = f.Bold
            chkI.Checked = f.Italic
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Only the name and size are taken from the font, with script 0.
    ''' </summary>
    Public Sub setfont(ByVal f As Font)
        setfont(f.Name, CStr(f.Size), 0)
    End Sub

    Private Sub btnfontN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnfontN.Click
        ' Under Option Strict Off the literal 8 becomes the size text "8".
        setfont("Courier new", 8, 0)
    End Sub

    Private Sub btndeffont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndeffont.Click
        setfont(opt.dbadata_fontname.defaultval, opt.dbadata_fontsize.defaultval, 0)
    End Sub

    ''' <summary>
    ''' Starts the font dialog from the data-font boxes and writes the chosen name, size and
    ''' character set back into them. When the new size is larger than the grid's current font, it
    ''' suggests raising the minimum row height. Errors jump to the exit.
    ''' </summary>
    Private Sub btnselfont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselfont.Click
        Dim fontstyle As Integer
        Dim msg As String
        Dim myfont As Font
        On Error GoTo err_handler
        Dim showbold, showitalic As Boolean
        showbold = False
        showitalic = False
        fd.Font = GetFont(txtfontN.Text, txtfontS.Text, txtfontscript.Text, showbold, showitalic)
        fd.ShowDialog()
        myfont = fd.Font()
        fontstyle = myfont.Style
        setfont(myfont.Name, myfont.Size, myfont.GdiCharSet)
        If myfont.Size > f.GetXG.Font.Size Then
            msg = "If you have changed to a larger font, you may wish to increase the row height." & vbNewLine
            msg = msg & "This is done with Options > Grid Appearance > Minimum Row Height"
            MsgBox(msg, MsgBoxStyle.Information)
        End If
exit_handler:
        Exit Sub
err_handler:
        Resume exit_handler
    End Sub

    Public Sub CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub SortOrderChanged(ByVal c As Xceed.Grid.Cell, ByVal dr As Xceed.Grid.DataRow)

    End Sub

    ''' <summary>
    ''' The preview font starts the dialog, and whatever fd.Font holds afterwards goes to setfontC.
    ''' </summary>
    Private Sub btnfontc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnfontc.Click
        Try
            fd.Font = txtcaption.Font
            fd.ShowDialog()
            setfontC(fd.Font)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Both checkboxes share this handler, which rebuilds the style from nothing: both checked
    ''' gives Bold Or Italic, neither gives Regular. setfontC writes the same checked values back,
    ''' and since they are unchanged CheckedChanged is not raised again.
    ''' </summary>
    Private Sub chkb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkb.CheckedChanged, chkI.CheckedChanged
        Dim style_ As FontStyle
        Dim f_ As Font
        Try
            If chkb.Checked Then
                style_ = FontStyle.Bold
            Else
                style_ = FontStyle.Regular
            End If
            If chkI.Checked Then
                style_ = style_ Or FontStyle.Italic
            End If
            f_ = txtcaption.Font
            ' Building from the existing font keeps its family and size, so only the style
            ' changes.
            f_ = New Font(txtcaption.Font, style_)
            setfontC(f_)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Applies without closing, so the user can keep editing.
    ''' </summary>
    Private Sub menapply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnapply.Click
        apply_format_xg()
    End Sub
End Class
