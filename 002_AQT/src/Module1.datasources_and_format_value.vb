' Builds the SQL that empties a table and reads column, table and data source lists into grids,
' list views and combo boxes. It also turns raw column values into display text according to their
' ODBC type code. Column details pass through the shared tabinfo slots, which disp_column_info_xg
' reads; get_colinfo_mysql expects tabinfo(slotno).cols to be filled already, in the same order as
' the rows that SHOW COLUMNS returns. GetDataSources also derives regstartkey, regstartkeyU and
' regstartkeyV from the registration globals, so other code reading those values needs it to have
' run first.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports System.Math
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Syncfusion.XlsIO
Imports Xceed.Utils
Imports Xceed.Editors
Imports System.Drawing.Printing
Imports System.Convert
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram
Imports System.Collections.Generic
Imports Microsoft.Win32.TaskScheduler
Imports System.Security.Permissions

Partial Module Module1

    ''' <summary>
    ''' Returns "" when the table was emptied, or the text SQLExecD returned when it was not. A
    ''' statement template from the database group, with &lt;tabname&gt; replaced by the name, takes
    ''' priority over the built-in TRUNCATE or DELETE for each aqt_type.
    ''' </summary>
    Public Function delete_table_contents(ByRef db As AQTDatabase, ByRef tabname As String, ByRef sb As System.Windows.Forms.ToolStripStatusLabel, ByVal ca As System.Windows.Forms.Button, ByVal abortbutton As System.Windows.Forms.ToolStripButton) As String
        Dim s As String
        Dim del_tab_stmt As String
        Dim sqlcode As String

        del_tab_stmt = db.db_group.deltab

        If del_tab_stmt IsNot Nothing And del_tab_stmt <> "" Then
            s = Replace(del_tab_stmt, "<tabname>", tabname)
        Else
            Select Case db.aqt_type
                Case "O"
                    s = "truncate table " + tabname          'oracle 
                Case "E"
                    s = "truncate table " + tabname          'redbrick
                Case "M"
                    s = "truncate table " + tabname          'Sybase Ase
                Case "P"
                    s = "truncate table " + tabname          'postgres
                Case Else
                    s = "delete from " + tabname
            End Select
        End If
        If Not sb Is Nothing Then sb.Text = "Deleting contents of " + tabname
        sqlcode = ""
        ' sqlcode is cleared first so that a stale code from an earlier call cannot hide or fake
        ' the result of this statement.
        s = SQLExecD(db, s, True, sqlcode, True, True, ca, 0, abortbutton)
        ' These two SQLSTATE codes are counted as success, so deleting from a table that is
        ' already empty reports no error; 02000 is the standard "no data" state.
        If sqlcode = "02000" Or sqlcode = "01504" Then s = ""
        Return s
    End Function

    ''' <summary>
    ''' Marks auto-increment columns for MySQL, which the ODBC column list alone does not report.
    ''' </summary>
    Public Sub get_colinfo_mysql(ByRef db As AQTDatabase, ByRef tabname As String, ByRef slotno As Short, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef ca As System.Windows.Forms.Button, ByVal abortbutton As System.Windows.Forms.ToolStripButton)
        Dim cmd As String
        Dim i As Integer
        cmd = "show columns from " & tabname
        ' disp_colinfo_array_new runs the statement and leaves its rows in query_results, which
        ' the loop below reads starting from row 1.
        disp_colinfo_array_new(db, cmd, stat, ca, True, "", "", "", Nothing, abortbutton, -1, "", False, False, Nothing, False)
        'show columns from restaurants type - maps to the o/db column type  (null/ default/ extra - auto_incr?)
        For i = 1 To query_results_rows
            ' Result rows are matched to tabinfo columns by position; this guard skips extra
            ' result rows when the slot holds fewer columns.
            If i <= tabinfo(slotno).cols.Count Then
                Dim col As column_type = tabinfo(slotno).cols(i)
                ' Field 6 of SHOW COLUMNS is Extra, which holds text such as "auto_increment" for
                ' identity columns.
                If InStr(query_results(i, 6), "auto_") > 0 Then col.autoval = True
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Loads the object list into the grid through GetODBCTables_xg, tracing the call when dbug is
    ''' set. The basenode and showpref parameters are not read here.
    ''' </summary>
    Public Sub get_tab_odbc_xg(ByRef db As AQTDatabase, ByRef creator As String, ByRef tabtype As String, ByRef xg As Xceed.Grid.GridControl, ByRef basenode As TreeNode, ByRef objtype As String, ByRef filter_Renamed As String, ByRef showpref As Boolean)
        On Error GoTo err_handler

        Dim routine_name As String
        Dim add_nodelist As String
        Dim dbname As String
        Dim colname As String
        Dim sel_col1 As String
        Dim sel_col2 As String
        Dim sel_col3 As String

        If dbug Then
            routine_name = "get_tab_odbc"
            dbname = get_dbname(db)
            add_nodelist = ""
            colname = ""
            sel_col1 = ""
            sel_col2 = ""
            sel_col3 = ""
            mod_trace(routine_name, tabtype, dbname, creator, add_nodelist, colname, sel_col1, sel_col2, sel_col3)
        End If

        Cursor.Current = Cursors.WaitCursor
        GetODBCTables_xg(db, xg, creator, tabtype, objtype, filter_Renamed)
        Cursor.Current = Cursors.Default
        Exit Sub

' Reports the failure and writes the description back into Err, so any caller that checks Err
' after this call still sees the message.
err_handler:
        routine_name = "get_tab_odbc"
        add_nodelist = Err.Description
        sel_col3 = ""
        err_msg_simple(routine_name, add_nodelist, sel_col3)
        Err.Description = add_nodelist
    End Sub

    ''' <summary>
    ''' Any of the three targets may be Nothing and is then skipped. The type combo always starts
    ''' with "(all)" and gets each distinct data source description once, even when the DriverList
    ''' setting leaves that source out of the list view.
    ''' </summary>
    Public Sub GetDataSources(ByRef lvw As System.Windows.Forms.ListView, ByRef cmbtype As System.Windows.Forms.ComboBox, Optional ByVal wincombo As Xceed.Editors.WinComboBox = Nothing)
        On Error GoTo err_handler
        Dim dsname As String
        Dim dsdesc As String
        Dim i As Short
        Dim j As Short
        Dim driver As String
        Dim regatom As String
        Dim lvi As System.Windows.Forms.ListViewItem

        dsname = ""
        dsdesc = ""
        i = 0
        j = 0
        regatom = ""

        If Not cmbtype Is Nothing Then
            cmbtype.Items.Clear()
            cmbtype.Items.Add("(all)")
        End If

        driver = Get_Setting(SETTINGS, "DriverList", "", True, True)

        If Not lvw Is Nothing Then lvw.Items.Clear()
        If Not wincombo Is Nothing Then wincombo.Items.Clear()

        Dim dssources As Collection = dbenv.GetDataSources

        ' Sorting here fixes the order of the list and the 1-based index i kept in each item's
        ' Tag.
        dssources = collection_sort2(dssources, True)
        For Each dataobj As aqtdbinterface.aqtdb_DataSource In dssources
            i = i + 1
            dsname = dataobj.DataSourceName
            dsdesc = dataobj.DataSourceDesc
            If Not cmbtype Is Nothing Then
                ' Linear search for a description already in the combo. The jump skips the Add but
                ' still goes on to the filter and list steps below.
                For j = 0 To cmbtype.Items.Count - 1
                    If VB6GetItemString(cmbtype, j) = dsdesc Then
                        GoTo cont_sourceX
                    End If
                Next j
                cmbtype.Items.Add(dsdesc)
            End If
cont_sourceX:
            If driver <> "" Then
                ' DriverList holds descriptions each followed by ";". The match ignores case, and
                ' a source whose "desc;" does not appear in it is left out of the list and the
                ' WinComboBox.
                If InStr(1, driver, dsdesc & ";", CompareMethod.Text) = 0 Then
                    GoTo cont_sourceY
                End If
            End If
            If Not lvw Is Nothing Then
                lvi = lvw.Items.Add(dsname)
                ' Str puts a leading space before a positive number, so the Tag for item 3 is "
                ' 3", not "3".
                lvi.Tag = Str(i)
                lvi.ImageKey = get_image_for_driver(dsdesc)  '"dsn"
                lvi.SubItems.Add(dsdesc)
                lvi = Nothing
            End If
            If Not wincombo Is Nothing Then
                wincombo.Items.Add(New Object() {dsname})
            End If
cont_sourceY:
        Next
        If Not lvw Is Nothing Then If lvw.Items.Count > 0 Then lvw.Items.Item(0).Selected = True

        ' The key is built from the registration name with spaces removed and upper-cased. When
        ' that name is shorter than 5 characters or the key has expired, the name of the last data
        ' source in the loop is used instead.
        regatom = Trim(UCase(Replace(regname, " ", "")))
        If Len(regatom) < 5 Or regkey_expired Then regatom = dsname
        regatom = regatom + UCase(reghash)
        ' The text is cut to its rightmost SQL_ACCESSIBLE_PROCEDURES characters, or repeated four
        ' times when it is not longer than that. If it is still too short, the sub exits, leaving
        ' regstartkey at 0 and the U and V keys not recomputed.
        If Len(regatom) > SQL_ACCESSIBLE_PROCEDURES Then regatom = Right$(regatom, SQL_ACCESSIBLE_PROCEDURES) Else regatom = regatom + regatom + regatom + regatom
        regstartkey = 0
        If Len(regatom) < SQL_ACCESSIBLE_PROCEDURES Then Exit Sub
        For i = 1 To SQL_ACCESSIBLE_PROCEDURES
            ' Each character code is weighted by its position; for text starting "AB" the first
            ' two terms are 65*1 + 66*2 = 197.
            regstartkey = regstartkey + (Asc(Mid$(regatom, i, 1)) * i)
        Next i


        ' The same derivation is repeated for the second set of registration globals.
        regatom = Trim(UCase(Replace(regnameU, " ", "")))
        If Len(regatom) < 5 Or regkeyU_expired Then regatom = dsname
        regatom = regatom + UCase(reghashU)
        If Len(regatom) > SQL_ACCESSIBLE_PROCEDURES Then regatom = Right$(regatom, SQL_ACCESSIBLE_PROCEDURES) Else regatom = regatom + regatom + regatom + regatom
        regstartkeyU = 0
        If Len(regatom) < SQL_ACCESSIBLE_PROCEDURES Then Exit Sub
        For i = 1 To SQL_ACCESSIBLE_PROCEDURES
            regstartkeyU = regstartkeyU + (Asc(Mid$(regatom, i, 1)) * i)
        Next i

        ' The same derivation again for the third set.
        regatom = Trim(UCase(Replace(regnameV, " ", "")))
        If Len(regatom) < 5 Or regkeyV_expired Then regatom = dsname
        regatom = regatom + UCase(reghashV)
        If Len(regatom) > SQL_ACCESSIBLE_PROCEDURES Then regatom = Right$(regatom, SQL_ACCESSIBLE_PROCEDURES) Else regatom = regatom + regatom + regatom + regatom
        regstartkeyV = 0
        If Len(regatom) < SQL_ACCESSIBLE_PROCEDURES Then Exit Sub
        For i = 1 To SQL_ACCESSIBLE_PROCEDURES
            regstartkeyV = regstartkeyV + (Asc(Mid$(regatom, i, 1)) * i)
        Next i

        Exit Sub
err_handler:
        dsname = "GetDataSources"
        dsdesc = Err.Description
        driver = ""
        err_msg_simple(dsname, dsdesc, driver)
        Err.Description = dsdesc
    End Sub

    ''' <summary>
    ''' Returns the first driver whose name contains file_ext, using a case-sensitive match, or ""
    ''' when none does. It loads the driver list itself when none is passed, and any error also
    ''' leaves "".
    ''' </summary>
    Public Function Get_Driver_Name_for_File(ByRef file_ext As String, ByVal drivers As Collection) As String
        On Error GoTo err_handler
        Get_Driver_Name_for_File = ""
        If drivers Is Nothing Then drivers = Database.GetDrivers()
        For Each driverobj As aqtdbinterface.aqtdb_Driver In drivers
            If InStr(driverobj.DriverName, file_ext) > 0 Then
                Return driverobj.DriverName
            End If
        Next
        Exit Function
err_handler:
    End Function

    ''' <summary>
    ''' Returns the first driver name that contains dbname, or "". For "oracle" in any case, a
    ''' matching driver whose name mentions Microsoft ends the search with "" instead of moving on
    ''' to the next driver.
    ''' </summary>
    Public Function Get_Driver_Name_for_Dbs(ByRef dbname As String) As String
        On Error GoTo err_handler

        Dim drivers As Collection = Database.GetDrivers

        Get_Driver_Name_for_Dbs = ""

        For Each driverobj As aqtdbinterface.aqtdb_Driver In drivers
            If InStr(driverobj.DriverName, dbname) > 0 Then
                If dbname.ToLower = "oracle" And driverobj.DriverName.ToLower.Contains("microsoft") Then
                    Exit Function
                Else
                    Return driverobj.DriverName
                End If
            End If
        Next
        Exit Function
err_handler:
    End Function

    ''' <summary>
    ''' Returns the caption text and fills the grid with one row per column in tabinfo(slotno).
    ''' Columns 0 to 4 must exist in the grid; description, default and auto-increment are written
    ''' only when the grid has that many columns.
    ''' </summary>
    Public Function disp_column_info_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef slotno As Short, ByRef creator As String, ByRef Tname As String) As String
        On Error GoTo err_handler
        Dim routine_name As String
        Dim err_msg As String
        Dim err_descrip As String
        Dim dbname As String
        Dim called_from(4) As String

        If dbug Then
            routine_name = "disp_column_info"
            dbname = get_dbname(db)
            called_from(0) = ""
            called_from(1) = ""
            called_from(2) = ""
            called_from(4) = ""
            mod_trace(routine_name, dbname, creator, Tname, CStr(slotno), called_from(0), called_from(1), called_from(2), called_from(4))
        End If

        grid_resize_rows_xg(xg, db)

        disp_column_info_xg = "Column list for " & get_tabname(db, creator, Tname, False, "", False, False, "")
        ' With no column details the caption is still returned, and the grid is only resized.
        If tabinfo(slotno).cols.Count = 0 Then resize_grid_xg(xg, 1.4) : Cursor.Current = Cursors.Default : Exit Function
        Cursor.Current = Cursors.WaitCursor

        xg.DataRows.Clear()
        ' Together with the Nothing stored below, a scale of 0 appears as an empty cell in column
        ' 3.
        xg.Columns(3).NullText = ""
        Dim colrow As Xceed.Grid.DataRow
        For Each col As column_type In tabinfo(slotno).cols
            colrow = xg.DataRows.AddNew()
            CType(colrow, Xceed.Grid.CellRow).Cells(0).Value = col.Name
            CType(colrow, Xceed.Grid.CellRow).Cells(1).Value = col.type
            CType(colrow, Xceed.Grid.CellRow).Cells(2).Value = CDec(col.len_Renamed)
            CType(colrow, Xceed.Grid.CellRow).Cells(3).Value = IIf(col.dscale = 0, Nothing, CDec(col.dscale))
            CType(colrow, Xceed.Grid.CellRow).Cells(4).Value = col.nulls
            If xg.Columns.Count > 5 Then CType(colrow, Xceed.Grid.CellRow).Cells(5).Value = col.Desc
            If xg.Columns.Count > 6 Then CType(colrow, Xceed.Grid.CellRow).Cells(6).Value = col.default_Renamed
            If xg.Columns.Count > 7 Then CType(colrow, Xceed.Grid.CellRow).Cells(7).Value = col.autoval
            CType(colrow, Xceed.Grid.CellRow).EndEdit()
            colrow = Nothing
        Next

        resize_grid_xg(xg, 1.2)
        Cursor.Current = Cursors.Default
        Exit Function
err_handler:
        err_msg = "disp_column_info"
        err_descrip = Err.Description
        dbname = ""
        err_msg_simple(err_msg, err_descrip, dbname)
        Err.Description = err_descrip
        ' The grid is made visible again so a failed load does not leave it hidden.
        xg.Visible = True
        Exit Function
    End Function

    ''' <summary>
    ''' Always returns "", so every blob that is routed to binary display ends up as empty text.
    ''' </summary>
    Public Function format_binary_unused(ByRef val_Renamed As Byte(), ByRef lngth As Integer, ByRef binflag As Short, ByRef chardelim As Boolean) As String
        format_binary_unused = ""
    End Function

    ''' <summary>
    ''' Without load_format, the value is shown as text unless it looks binary. binflag 0 forces
    ''' text and 1 forces binary; any other value scans up to SQL_ACCESSIBLE_PROCEDURES bytes. Two
    ''' zero bytes in a row, or any non-zero byte below 8 or above 126, make the value binary.
    ''' </summary>
    Public Function format_blob_unused(ByRef val_Renamed As Byte(), ByRef lngth As Integer, ByRef binflag As Short, ByRef chardelim As Boolean, Optional ByRef load_format As Boolean = False, Optional ByRef convert_to_ebcdic As Boolean = False, Optional ByRef rtrim_vals As Boolean = False) As String
        On Error Resume Next  '* if error - assume char value is not printable
        Dim i As Integer
        Dim chrx As Short
        Dim chrx_string As String
        Dim numchars As Short
        If load_format Then '************** convert back to stored format - unused - handled in update_record case string
        Else
            If convert_to_ebcdic Then
                ' When EBCDIC conversion is asked for and the bytes look like EBCDIC, the
                ' translated, right-trimmed text is returned without the printable check.
                If is_ebcdic(val_Renamed, lngth) Then
                    chrx_string = UnicodeToString(val_Renamed, lngth)
                    format_blob_unused = Translate_EBCDIC_Ascii(chrx_string, True)
                    format_blob_unused = RTrim(format_blob_unused)
                    Exit Function 'treat as char
                End If
            End If

            If binflag = 0 Then GoTo on_error_go_here
            If binflag = 1 Then GoTo on_error_go_here_binary
            If lngth < SQL_ACCESSIBLE_PROCEDURES Then
                numchars = lngth
            Else
                numchars = SQL_ACCESSIBLE_PROCEDURES
            End If
            For i = 1 To numchars
                chrx = CInt(val_Renamed(i - 1))
                If chrx = 0 And i < numchars Then
                    ' One zero byte on its own is allowed; only a zero followed by another zero
                    ' counts as binary.
                    If val_Renamed(i) = 0 Then
                        GoTo on_error_go_here_binary
                    End If
                End If
                If (chrx < 8 Or chrx > 126) And chrx <> 0 Then GoTo on_error_go_here_binary
            Next i
        End If

on_error_go_here: '* if error - assume char value is not printable
        format_blob_unused = UnicodeToString(val_Renamed, lngth)
        Exit Function

on_error_go_here_binary:  '*display as binary

        format_blob_unused = format_binary_unused(val_Renamed, lngth, binflag, chardelim)

    End Function

    ''' <summary>
    ''' A negative vallen means NULL and gives the configured null text. Otherwise valtype is an
    ''' ODBC SQL type code, and character values are cut to maxcollen characters before any
    ''' delimiters are added.
    ''' </summary>
    Public Function format_value(ByVal db As AQTDatabase, ByRef inval As String, ByRef valtype As Short, ByRef vallen As Integer, ByVal showlenflag As Boolean, ByVal binflag As Short, _
         ByVal chardelim As Boolean, ByRef maxcollen As Integer, ByRef right_trim As Boolean, ByVal stringdelimval As String) As String

        If vallen < 0 Then Return opt.null_display(db)

        Select Case valtype
            Case 1
                format_value = Left(inval, maxcollen)
                If chardelim Then
                    If right_trim Then format_value = RTrim(format_value)
                    Return stringdelimval & format_value & stringdelimval
                Else
                    Return format_value
                End If
            ' For long text, when lengths are shown, the length goes in front and delimiters are
            ' not added: vallen 5 with "hello" gives "(5)hello".
            Case SQL_ODBC_SAG_CLI_CONFORMANCE, -1
                If opt.showlen(db) And showlenflag Then
                    Return "(" & vallen & ")" & Left$(inval, maxcollen)
                Else
                    format_value = Left(inval, maxcollen)
                    If chardelim Then
                        If right_trim Then format_value = RTrim(format_value)
                        Return stringdelimval & format_value & stringdelimval
                    Else
                        Return format_value
                    End If
                End If
            ' Numeric ODBC types are normalised through Decimal, so "1.50" becomes "1.5".
            ' Text that Decimal cannot hold is shown as it is.
            Case 2 To 8, -5, -6
                Dim numval As Decimal
                ' NumberStyles.Float accepts a sign, a decimal point and an exponent but not group
                ' separators, so "1E3" gives "1000" while "1,000" fails and comes back unchanged.
                If Decimal.TryParse(inval, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, numval) Then
                    Return numval.ToString("0.############################")
                End If
                Return inval
            Case -4 To -2
                Return inval '*could be binary or something weird
            ' Only the exact strings "0" and "1" become False and True.
            Case -7 'bit
                Select Case inval
                    Case CStr(0)
                        Return "False"
                    Case CStr(1)
                        Return "True"
                    Case Else
                        Return inval
                End Select
            Case Else
                Return Left(inval, maxcollen)
        End Select
    End Function

    ''' <summary>
    ''' Nothing in gives Nothing out. For date ("D"), time ("T") and timestamp ("S") types the value
    ''' must convert to Date and is formatted with the user's date and time options; any other type
    ''' just uses ToString.
    ''' </summary>
    Public Function format_value(ByVal inval As Object, ByVal coltype As String) As String
        Dim temp_date As Date
        If inval Is Nothing Then Return Nothing
        format_value = inval.ToString
        Select Case coltype
            Case "D"
                temp_date = inval
                format_value = temp_date.ToString(opt.date_format.value)
            Case "T"
                temp_date = inval
                format_value = temp_date.ToString(opt.time_format.value)
            Case "S"
                temp_date = inval
                format_value = temp_date.ToString(opt.date_format.value) & " " & temp_date.ToString(opt.time_format.value)
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Lists every tab except exclude_tab, each shown as name and correlation. Returns the 1-based
    ''' position of set_tab when it is found and selects it; otherwise, or on error, it returns 0.
    ''' </summary>
    Public Function build_tab_combobox(ByRef cmb As System.Windows.Forms.ComboBox, ByRef tabs As Collection, Optional ByRef set_tab As QTab = Nothing, Optional ByRef exclude_tab As QTab = Nothing) As Short
        On Error GoTo err_handler
        Dim li As ListItemObj
        Dim tabx As QTab
        Dim list_head As Short
        Dim select_index As Short

        list_head = 0
        select_index = -1
        cmb.Items.Clear()
        For Each tabx In tabs
            ' When exclude_tab is Nothing, no non-null tab equals it, so nothing is excluded.
            If Not Object.Equals(tabx, exclude_tab) Then
                li = New ListItemObj(tabx.TabName & " " & tabx.Correl, tabx)
                cmb.Items.Add(li)
                If Object.Equals(tabx, set_tab) Then
                    select_index = cmb.Items.Count - 1
                End If
            End If
        Next
        If select_index >= 0 And cmb.Items.Count > select_index Then
            cmb.SelectedIndex = select_index
            build_tab_combobox = select_index + 1
        Else
            build_tab_combobox = list_head
        End If
        Exit Function
err_handler:
        MsgBox("Error at build_tab_combo: " & Err.Description)
        build_tab_combobox = list_head
        Exit Function
    End Function

    ''' <summary>
    ''' Gives the display width for a value. Types 9 and 10 get 8, type 11 gets 16, and type -2 gets
    ''' twice its byte length plus 3, so 4 bytes gives 11. Any other type keeps its own length.
    ''' </summary>
    Public Function calc_len(ByRef valen As Integer, ByRef valtype As Short) As Integer
        Select Case valtype
            Case 1
                calc_len = valen
            Case 9, 10
                calc_len = 8
            Case 11
                calc_len = 16
            Case -2
                calc_len = valen * 2 + 3
            Case Else
                calc_len = valen
        End Select
    End Function


End Module
