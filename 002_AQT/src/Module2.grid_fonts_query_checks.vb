' Helpers for a query tool: quoting of literal values, user messages about transactions, saving
' font settings, choosing folders, detecting when saved query files change, and the type codes
' that tell tables, procedures and join kinds apart. The largest group builds and tunes Xceed
' grids. grid_set_coltype_all_xg creates one typed column per query column from the per-database
' options in opt. The font, row-height, column-width, line-colour and two-colour helpers then
' change the grid's look in place. Row-height state is kept on the grid's DataRowTemplate, where a
' MaxHeight of -1 set by grid_set_rowheights_xg is later read by grid_increase_rowheights as "no
' maximum".
Imports Syncfusion.Windows.Forms.Edit
Imports Xceed.Grid
Imports System.Management
Imports Xceed.Grid.Reporting
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Web.Services
Imports aqtdbinterface
Imports aqtdbinterface.aqtdbinterface

Partial Module Module2

    ''' <summary>
    ''' Strips the literal delimiter from s: "#" when coltype is 9 to 11 and the database's aqt_type
    ''' is "A", otherwise "'". have_remove_char is passed by reference to removechar.
    ''' </summary>
    Function unformat_literal(ByRef db As AQTDatabase, ByRef coltype As Short, ByRef s As String, Optional ByRef have_remove_char As Boolean = False) As String
        If coltype >= 9 And coltype <= 11 And db.aqt_type = "A" Then
            Return removechar(s, "#", have_remove_char)
        Else
            Return removechar(s, "'", have_remove_char)
        End If
    End Function
    ''' <summary>
    ''' Same rule as the Short overload, but the type is chosen by name: any coltype containing
    ''' "date", in any case, counts when aqt_type is "A".
    ''' </summary>
    Function unformat_literal(ByRef db As AQTDatabase, ByRef coltype As String, ByRef s As String, Optional ByRef have_remove_char As Boolean = False) As String
        If coltype.ToLower.Contains("date") And db.aqt_type = "A" Then
            Return removechar(s, "#", have_remove_char)
        Else
            Return removechar(s, "'", have_remove_char)
        End If
    End Function
    Sub unused_set_history_old(ByRef db As AQTDatabase, ByRef sqlline As String, Optional ByRef queryname As String = "", Optional ByRef querytime As String = "", Optional ByRef alwayswrite As Boolean = False)
    End Sub
    ''' <summary>
    ''' Fills the shared SQLHistory record for one statement, clearing result, timing and save
    ''' fields. The key is the current tick count. With no database it leaves SQLHistory as it was.
    ''' </summary>
    Sub set_history_unused(ByRef db As AQTDatabase, ByRef sqlline As String, Optional ByRef queryname As String = "", Optional ByRef querytime As String = "")
        If db Is Nothing Then Exit Sub
        SQLHistory.sqltext = Trim(sqlline)
        SQLHistory.time = Now
        SQLHistory.result = ""
        SQLHistory.elapsed = ""
        SQLHistory.savedas = ""
        SQLHistory.expl = ""
        SQLHistory.dbs = db.name
        SQLHistory.query = queryname
        SQLHistory.querytime = querytime
        SQLHistory.key = Now.Ticks
    End Sub
    Sub unused_check_ocx_reg(ByRef classname As String, ByRef ocxname As String, ByRef dlg As Object, Optional ByRef pathname As String = "", Optional ByRef domsg As Boolean = False)
    End Sub
    Sub unused_get_ocx_info(ByRef classname As String, ByRef pathname As String, ByRef classid As String, ByRef classdesc As String, ByRef regtype As Integer, ByRef typelib As String, ByRef version As String)
    End Sub
    Sub unused_RegisterComponent(ByVal filename As String, Optional ByRef RegFunction As Integer = 0, Optional ByRef showmsg As Boolean = False)
    End Sub
    Sub unused_register_xpmenu()
    End Sub
    Function unused_do_filter_one(ByRef sstring As String, ByRef fstring As String, ByRef firstonly As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Builds the text for a numbered message; the caller shows it. The update count text is built
    ''' only when db is given, so cases 2 to 6 return "" without a database. Case 7 shows its own
    ''' message box and returns "", as does any unknown number.
    ''' </summary>
    Function do_msg(ByRef msgnum As Short, Optional ByRef db As AQTDatabase = Nothing) As String
        do_msg = ""
        Dim nums As String = ""
        If db IsNot Nothing Then
            nums = format_word("database update", db.dbobj.NumUpdates, False) & " (involving " & format_word("row", db.dbobj.NumRowsUpdated, True) & ")"
        End If

        Select Case msgnum
            Case 1 'transaction mode exit
                do_msg = "You are in Transaction mode." & vbNewLine & "You cannot exit until you select Commit or Rollback"
            Case 2 'commit
                If db IsNot Nothing Then do_msg = nums & " Committed"
            Case 3 ' Rollback
                If db IsNot Nothing Then do_msg = nums & " Rolled Back"
            Case 4 'rollback or commit after select
                If db IsNot Nothing Then do_msg = "You have " & nums & "." & vbNewLine & "Select Transaction->Commit or Rollback."
            Case 5 'disconnect transaction mode
                If db IsNot Nothing Then do_msg = "You are in Transaction mode." & _
          vbNewLine & "You cannot disconnnect from database " & db.name & " until you select Commit or Rollback (do this from the Run SQL window)"
            Case 6 'disconnect rollback/commit
                If db IsNot Nothing Then do_msg = "Database " + db.name + " has " + format_word("uncommitted change", db.dbobj.NumUpdates, False) + ". Do you want to Commit before disconnecting from the database?" & vbNewLine & vbNewLine & _
                    "Yes=Commit and Disconnect" & vbNewLine & _
                    "No=Disconnect without Comitting" & vbNewLine & _
                    "Cancel=do not Disconnect" & vbNewLine & vbNewLine & _
                    "Use No with caution as it can leave your transaction pending on the database, and/or your database in an uncertain state."
            Case 7 'two colour scheme and alternate selection color
                MsgBox("Cannot have a two color display when you are using Alternate Selection Color (set in Options > General Options)", MsgBoxStyle.Information)
        End Select
    End Function

    ''' <summary>
    ''' On Error Resume Next lets the remaining settings still be saved if one Save_Setting call
    ''' fails. Bold is stored as "1" or "0".
    ''' </summary>
    Sub ed_save_font()
        On Error Resume Next
        Save_Setting("Fonts", "sqlname", sql_fontname, False, False, False)
        Save_Setting("Fonts", "sqlsize", sql_fontsize, False, False, False)
        Save_Setting("Fonts", "sqlbold", IIf(sql_fontbold, "1", "0"), False, False, False)
    End Sub
    ''' <summary>
    ''' DoEvents before the Sleep lets "Done!" paint. The button then keeps that text for half a
    ''' second while the UI thread is blocked, before the old caption is restored.
    ''' </summary>
    Sub flash_caption(ByRef c As Windows.Forms.Button)
        Dim temp As String
        temp = c.Text
        c.Text = "Done!"
        Application.DoEvents()
        Sleep(500)
        c.Text = temp
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Returns the chosen folder path, or "" when the standard dialog is cancelled. The DL folder
    ''' picker is used only when the option is on and the caller allows it.
    ''' </summary>
    Function get_directory(ByRef tit As String, ByRef start_directory As String, Optional ShowDLDirectory As Boolean = True) As String
        If opt.DLEnableInterface.value And ShowDLDirectory Then
            get_directory = DLSelectFolder()
        Else
            dbamdi.FolderBrowserDialog1.Description = tit
            dbamdi.FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
            dbamdi.FolderBrowserDialog1.SelectedPath = start_directory
            If dbamdi.FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Return ""
            get_directory = dbamdi.FolderBrowserDialog1.SelectedPath
        End If
    End Function
    Function GetAppDir() As String
        ' Per-user roaming application data folder with the tool's subfolder appended. It is not
        ' created here.
        Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Advanced Query Tool"
    End Function

    ''' <summary>
    ''' Rebuilds the grid's columns from querycols (aqtcolinfo items, 1-based). Unless appendmode is
    ''' set it first clears all rows and columns. In append mode only query columns beyond the
    ''' grid's current column count are added, always as strings. Existing columns keep their type.
    ''' </summary>
    Sub grid_set_coltype_all_xg(db As AQTDatabase, ByRef xg As GridControl, ByVal querycols As Collection, Optional ByRef do_custom As Boolean = False, Optional ByVal numcols As Short = 0, Optional ByRef ColTypes As String(,) = Nothing, Optional appendmode As Boolean = False)
        Try
            ' Grouping is removed before the column count is read, so ncol_grid reflects the plain
            ' column set.
            RemoveGrouping(xg, querycols)
            If Not appendmode Then
                xg.DataRows.Clear()
                xg.Columns.Clear()
            End If
            Dim i As Short, c As aqtcolinfo, cname As String, [ctype] As Short, newtype As String
            Dim col As Column, ncol_grid As Short = CShort(xg.Columns.Count)

            For i = 1 To querycols.Count
                c = querycols.Item(i)
                cname = c.colname
                [ctype] = c.coltype
                ' With grid formatting on, col_type2 maps the database type to a letter code; date
                ' columns fall back to text when grid_format_date is set. With formatting off
                ' every column is text.
                If opt.grid_format.item(db) Then
                    newtype = col_type2([ctype])
                    If newtype = "D" Then
                        If opt.grid_format_date.item(db) Then newtype = "C"
                    End If
                Else
                    newtype = "C"
                End If
                If appendmode Then
                    If i > ncol_grid Then
                        newtype = "C"
                    Else
                        Continue For
                    End If
                End If

                Dim prevcname As String = cname

                ' Duplicate names get digits appended cumulatively, not replaced. If "ID" and
                ' "ID1" both exist, the next try is "ID12", then "ID123". The Title keeps the
                ' original name so the header still reads "ID".
                If Not xg.Columns(cname) Is Nothing Then
                    For j As Int16 = 1 To 100
                        cname = cname & j.ToString
                        If xg.Columns(cname) Is Nothing Then Exit For
                    Next
                End If

                Select Case newtype
                    Case "C"
                        col = New Column(cname, GetType(String))
                    Case "N"
                        ' Numbers are typed Double or Decimal per option. numjust decides right or
                        ' left alignment.
                        If opt.DisplayNumericAsDouble.item(db) Then
                            col = New Column(cname, GetType(Double))
                        Else
                            col = New Column(cname, GetType(Decimal))
                        End If
                        If opt.numjust.item(db) Then col.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right Else col.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
                    Case "D"
                        col = New Column(cname, GetType(Date))
                        col.FormatSpecifier = opt.date_format.item(db)
                    Case "T"
                        col = New Column(cname, GetType(String))
                    Case "Y"
                        ' BitDisplayOption 0 gives a Boolean column. Any other value shows the bit
                        ' as text.
                        Select Case opt.BitDisplayOption.item(db)
                            Case 0
                                col = New Column(cname, GetType(Boolean))
                            Case Else
                                col = New Column(cname, GetType(String))
                        End Select
                    Case Else
                        col = New Column(cname, GetType(String))
                End Select
                ' When an array is passed, ColTypes is written for every added column, so it needs
                ' first bound at least querycols.Count and second bound at least 3. Otherwise
                ' the loop stops at the first column and the error goes to err_msg_simple.
                If ColTypes IsNot Nothing Then ColTypes(i, 3) = col.DataType.ToString
                ' The source aqtcolinfo is kept in Tag so later code can get back to the query
                ' column from the grid column.
                col.Tag = c
                col.NullText = opt.null_display.item(db)
                col.WordWrap = True
                col.Title = prevcname

                xg.Columns.Add(col)
            Next

        Catch ex As Exception
            ' Any failure ends the loop; columns added before it stay in the grid.
            err_msg_simple("grid_set_coltype", ex.ToString, "")
        End Try
    End Sub
    ''' <summary>
    ''' Maps a numeric type code, given as text, to a .NET type through col_type2. Unlike the grid
    ''' builder it ignores options: numbers are always Decimal, and "T" maps to Date here while
    ''' grid_set_coltype_all_xg gives "T" columns String. A non-numeric coltype makes the conversion
    ''' throw.
    ''' </summary>
    Function GetSystemTypeFromColtype(coltype As String) As Type
        Dim [ctype] As Short = CType(coltype, Short)
        Dim newtype As String = col_type2([ctype])
        coltype = CType([ctype], String)
        Select Case newtype
            Case "C"
                Return GetType(String)
            Case "N"
                Return GetType(Decimal)
            Case "D"
                Return GetType(Date)
            Case "T"
                Return GetType(Date)
            Case "Y"
                Return GetType(Boolean)
            Case Else
                Return GetType(String)
        End Select
    End Function
    ''' <summary>
    ''' Sets the row-height mode on both the template, for new rows, and every existing row, since
    ''' template changes don't reach rows already created. In fixed mode, MaxHeight -1 on the
    ''' template marks "no maximum" for grid_increase_rowheights.
    ''' </summary>
    Sub grid_set_rowheights_xg(ByRef xg As GridControl, ByRef varh As Boolean, ByRef minh As Integer, ByRef maxH As Integer)
        With xg
            If varh Then
                .WordWrap = True
                .DataRowTemplate.MinHeight = minh
                .DataRowTemplate.MaxHeight = maxH
                'they need to be set again, or reset in a seperate loop or something
                For Each r As Xceed.Grid.DataRow In xg.DataRows
                    r.MinHeight = minh
                    r.MaxHeight = maxH
                    ' FullText lets each row grow to fit its wrapped text within minh..maxH.
                    ' ResetHeight makes the row recompute now.
                    r.AutoHeightMode = Xceed.Grid.AutoHeightMode.FullText
                    r.ResetHeight()
                Next

            Else
                For Each r As Xceed.Grid.DataRow In xg.DataRows
                    r.AutoHeightMode = Xceed.Grid.AutoHeightMode.None
                    r.MinHeight = minh
                    r.MaxHeight = maxH
                    r.ResetHeight()
                Next
                .WordWrap = False
                .DataRowTemplate.MaxHeight = -1
            End If
        End With
    End Sub
    ''' <summary>
    ''' Zooms the grid: font size changes by amount_to_inc points and row heights by three times
    ''' that. Widths grow by 1.1 or shrink by 0.91, close to 1/1.1, so 100 becomes 110 and then
    ''' about 100 again. Any exception, such as New Font rejecting a size of zero or less, is
    ''' swallowed.
    ''' </summary>
    Friend Sub grid_increase_fontsize(ByRef xg As GridControl, ByVal amount_to_inc As Integer, inc_rowheight As Boolean, inc_colwidth As Boolean)
        Try
            set_font_xg(xg, New Font(xg.Font.FontFamily, xg.Font.Size + amount_to_inc))
            If inc_rowheight Then grid_increase_rowheights(xg, amount_to_inc * 3)
            If inc_colwidth Then
                If amount_to_inc > 0 Then
                    grid_increase_colwidths(xg, 1.1)
                Else
                    grid_increase_colwidths(xg, 0.91)
                End If
            End If

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Adds inc_amount to both template bounds and copies them to every row. When max is -1 it
    ''' starts from min: min 20, max -1, inc 6 gives min 26 and max 26, fixing rows at one height. A
    ''' negative inc_amount can bring the bounds below zero.
    ''' </summary>
    Friend Sub grid_increase_rowheights(ByRef xg As GridControl, ByVal inc_amount As Integer)

        Dim minh As Integer
        Dim maxh As Integer

        With xg
            .WordWrap = True

            minh = xg.DataRowTemplate.MinHeight
            maxh = xg.DataRowTemplate.MaxHeight

            If maxh = -1 Then maxh = minh 'may temporarily get to negative rows

            minh += inc_amount
            maxh += inc_amount


            xg.DataRowTemplate.MinHeight = minh
            xg.DataRowTemplate.MaxHeight = maxh

            For Each r As Xceed.Grid.DataRow In xg.DataRows
                r.MinHeight = minh
                r.MaxHeight = maxh
                r.ResetHeight()
            Next


        End With

    End Sub

    ''' <summary>
    ''' Multiplies every column width by inc_amount; errors are ignored.
    ''' </summary>
    Friend Sub grid_increase_colwidths(ByRef xg As GridControl, ByVal inc_amount As Single)
        Try
            For Each c As Xceed.Grid.Column In xg.Columns
                c.Width *= inc_amount
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Toggles between one style and two row styles and reports the new state through
    ''' twoColourGrid. When it was on, rows become all white and the flag is set False. When it was
    ''' off, rows alternate white and light yellow and the flag is set True.
    ''' </summary>
    Public Sub grid_two_color_net(ByRef xg As GridControl, ByRef twoColourGrid As Boolean)
        Dim sheet As Xceed.Grid.StyleSheet = New Xceed.Grid.StyleSheet

        If twoColourGrid Then
            sheet.DataRows.Add(New VisualGridElementStyle())
            sheet.DataRows.Item(0).BackColor = Color.White
            xg.ApplyStyleSheet(sheet)
            twoColourGrid = False
        Else
            sheet.DataRows.Add(New VisualGridElementStyle())
            sheet.DataRows.Add(New VisualGridElementStyle())
            sheet.DataRows.Item(0).BackColor = Color.White
            sheet.DataRows.Item(1).BackColor = Color.LightYellow
            xg.ApplyStyleSheet(sheet)
            twoColourGrid = True
        End If
    End Sub

    ''' <summary>
    ''' True only for these 15 object type codes, matched exactly and case-sensitively.
    ''' </summary>
    Function is_tabletype(ByRef t As String) As Boolean
        If t = "T" Or t = "Z" Or t = "V" Or _
          t = "S" Or t = "J" Or t = "K" Or t = "C" Or _
          t = "SN" Or t = "ST" Or t = "NN" Or _
          t = "XT" Or t = "FILE" Or t = "SV" Or _
          t = "XV" Or t = "SVW" Then
            is_tabletype = True
        Else
            is_tabletype = False
        End If
    End Function
    ''' <summary>
    ''' And binds tighter than Or, so there are three cases: a type starting with "B" when aqt_type
    ''' is not "B"; "P" on Oracle; a type starting with "F" when the group has a runfunc. VB's Or
    ''' and And evaluate every part, so db and db.db_group must be set even for unrelated types.
    ''' </summary>
    Function is_proctype(ByVal db As AQTDatabase, ByRef objtype As String) As Boolean
        is_proctype = False
        If (Left(objtype, 1) = "B" And db.aqt_type <> "B") Or objtype = "P" And db.is_oracle Or (Left(objtype, 1) = "F" And db.db_group.runfunc <> "") Then is_proctype = True
    End Function
    ''' <summary>
    ''' Treats text as XML when "&lt;?xml" appears in its first 10 characters after trimming, or
    ''' when it starts with "&lt;" and ends with "&gt;". So "&lt;a&gt;" and "&lt;&gt;" both count.
    ''' </summary>
    Function is_xml_value(s As String) As Boolean
        s = s.Trim
        If Mid(s, 1, 10).Contains("<?xml") Then Return True
        If Left(s, 1) = "<" And Right(s, 1) = ">" Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Needs more than two characters after trimming, so "{}" is false and "{ }" is true. Only
    ''' objects count; "[1]" is false.
    ''' </summary>
    Function is_json_value(s As String) As Boolean
        s = s.Trim
        If Len(s) > 2 Then
            Return s.StartsWith("{") And s.EndsWith("}")
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns True only when the query file's timestamp differs from qtime and the user chooses to
    ''' reload. A missing file only warns. An unparsable qtime, or any error, which is shown in a
    ''' box, returns False.
    ''' </summary>
    Function query_check_changed(ByRef qname As String, ByRef qtime As String) As Boolean
        query_check_changed = False
        On Error GoTo endme
        If Len(qname) > 0 And Len(qtime) > 0 Then
            If Not IsDate(qtime) Then Exit Function
            Dim newlooptime As String
            newlooptime = FileDateTimeS(qname)
            If newlooptime = "" Then
                MsgBox("Note: query '" & qname & "' can not be found", MsgBoxStyle.Exclamation)
                query_check_changed = False
                Exit Function
            End If
            ' The file time is compared as text with qtime re-formatted through CDate. Both
            ' therefore go through the current culture's date format.
            If newlooptime <> CDate(qtime).ToString Then
                If MsgBox("Query '" & qname & "' has changed." & vbNewLine & "Do you wish to load the latest version?", vbQuestion Or vbCritical Or vbYesNo) = vbYes Then
                    query_check_changed = True
                End If
            End If
        End If
        Exit Function
endme:  MsgBox(Err.Description)
    End Function
    ''' <summary>
    ''' Silent form of query_check_changed: True whenever the file time differs from qtime. Any
    ''' error, such as an unreadable file, also counts as changed.
    ''' </summary>
    Function query_changed(ByRef qname As String, ByRef qtime As String) As Boolean
        query_changed = False
        On Error GoTo endme
        If Len(qname) > 0 And Len(qtime) > 0 Then
            If Not IsDate(qtime) Then Exit Function
            If FileDateTimeS(qname) <> CDate(qtime).ToString Then
                query_changed = True
            End If
        End If
        Exit Function
endme:  query_changed = True
    End Function
    ''' <summary>
    ''' Keeps l, from index 1, as a most-recent-first list with t moved or inserted at the top.
    ''' Items above t's old place move down one. If t is absent, the last slot is the one dropped.
    ''' Example: a,b,c,d with t=c gives c,a,b,d; with t=e gives e,a,b,c.
    ''' </summary>
    Sub save_wordlist(ByRef l As String(), ByRef t As String)
        Dim j As Int16
        If t = l(1) Then Exit Sub 'already latest version

        If Len(t) = 0 Then Exit Sub

        'Move it up to ttop

        j = UBound(l)
        ' If t occurs more than once, j ends at the last match.
        For i As Int16 = 1 To UBound(l)
            If l(i) = t Then
                j = i 'remember where it was found
            End If
        Next i
        For i As Int16 = j To 2 Step -1
            l(i) = l(i - 1)
        Next i
        l(1) = t


    End Sub
    ''' <summary>
    ''' Reads the whole file and strips null characters. Query-format files are then converted by
    ''' read_qry_file. Failures come back as "" with errmsg filled.
    ''' </summary>
    Function get_file_text(ByRef f As String, ByRef errmsg As String) As String
        Try
            get_file_text = read_file(f, 0, False, True, False, True, True, errmsg)
            get_file_text = Replace(get_file_text, vbNullChar, "")
            If IsQryFile(f) Then
                get_file_text = read_qry_file(get_file_text)
            End If
        Catch ex As Exception
            errmsg = "Error reading file " & f & vbNewLine & ex.Message
            get_file_text = ""
        End Try
    End Function
    ''' <summary>
    ''' Loads the linked batch file into a SQL form only when its timestamp differs from the last
    ''' one seen.
    ''' </summary>
    Function get_linked_sql() As Boolean
        On Error GoTo err2
        'Returns false if there is not a linked batch file.
        Dim s As String, f As dbasql, s2 As String, error_msg As String
        If batchfilein = "" Then get_linked_sql = False : Exit Function
        s = FileDateTimeS(batchfilein)
        If s = batchfileintime Then get_linked_sql = False : Exit Function
        ' The new time is stored before reading. A failed read is therefore not retried until the
        ' file changes again.
        batchfileintime = s
        error_msg = ""
        s2 = get_file_text(batchfilein, error_msg)
        ' An unreadable file puts the error text into the form instead, so the user sees why.
        If s2 = "" Then s2 = error_msg
        f = dbamdi.getsqlform(False, True)
        Dim db As AQTDatabase

        If Databases.Databases.Count > 0 Then db = Databases.Databases(1) Else db = Nothing 'will be nothing on start of program


        f.setvars(s2, db, "", "", "", "", "", False, True, True, 0, False, True)
        f.Show()
        f.Activate()
        ' Return True stops execution from falling through into the error label.
        Return True
err2:   get_linked_sql = False
    End Function
    ''' <summary>
    ''' A transparent line colour hides the lines without changing the layout.
    ''' </summary>
    Sub grid_lines_xg(ByRef xg As GridControl, ByVal show_gridlines As Boolean)
        If show_gridlines Then
            xg.GridLineColor = Color.LightGray
        Else
            xg.GridLineColor = Color.Transparent
        End If
    End Sub

    Function get_db(ByRef dbname As String) As AQTDatabase
        get_db = Databases.GetDBWithName(dbname)
    End Function
    ''' <summary>
    ''' Inverse of jtype_tochar. An unknown string gives 0, the same as "Inner", so it round-trips
    ''' as "Inner".
    ''' </summary>
    Function jtype_toint(ByRef j As String) As Short
        jtype_toint = 0
        Select Case j
            Case "Inner"
                jtype_toint = 0
            Case "Left"
                jtype_toint = 1
            Case "Right"
                jtype_toint = 2
            Case "Full"
                jtype_toint = 3
        End Select
    End Function
    ''' <summary>
    ''' Values outside 0 to 3 give "".
    ''' </summary>
    Function jtype_tochar(ByRef i As Short) As String
        jtype_tochar = ""
        Select Case i
            Case 0
                jtype_tochar = "Inner"
            Case 1
                jtype_tochar = "Left"
            Case 2
                jtype_tochar = "Right"
            Case 3
                jtype_tochar = "Full"
        End Select
    End Function
    Sub load_cmbdbs(ByRef cmbdbs As Windows.Forms.ComboBox, ByRef db As AQTDatabase)
        Databases.LoadComboBox(cmbdbs, db, False)
    End Sub
    ''' <summary>
    ''' Empty strings are skipped. An item that is not a String raises an error that is caught,
    ''' leaving the combo filled only up to that item.
    ''' </summary>
    Sub load_combo_from_coll(cmb As Windows.Forms.ComboBox, coll As Collection)
        Try
            cmb.Items.Clear()
            For Each s As String In coll
                If s <> "" Then cmb.Items.Add(s)
            Next
        Catch ex As Exception
        End Try
    End Sub
End Module
