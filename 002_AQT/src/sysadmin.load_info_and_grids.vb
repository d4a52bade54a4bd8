' Loads the sysadmin configuration of actions, queries and DDL statements into a database group's
' action settings, and builds and fills Xceed grids from an admin object's parameter list.
' load_admin_info reads semicolon-delimited lines from a file or from the built-in default_ini
' lines and turns "action", "query" and "ddl" lines into objects. Lines of any other kind add
' parameters to the most recent action. adm_setup_grid_mult_xg makes one typed column per
' parameter, with visibility chosen by a mode index like the one adm_get_modeindex returns. The
' populate routines then append rows for names not yet in the grid and blank out parameters whose
' special type is "a".
Imports AQT
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Edit

Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Xceed.Editors
Imports Xceed.Chart
Imports System.Management
Imports AQTModDoc

Partial Module sysadmin


    'main setup routine for loading objects for advanced editing - sets flags to work with advedit.dll class objects

    Public Sub load_admin_info(ByRef dbg As AQTDBGroup, ByRef fname As String, _
                                    ByRef db As AQTDatabase, ByRef userfile As Boolean) ' a holdover from sysadmin file format

        Dim fline As String = ""
        Dim getnextline As Boolean = False
        Dim i, parmloc As Short
        Dim entries As Short
        Dim gotit As Boolean
        Dim procline As String
        Dim addddl As admddlobj
        Dim addquery As admqueryobj
        Dim addaction As admactionobj
        Dim queryn, ddln As Short
        Dim newold As Short
        Dim aqtcfg As AQTCfgActions
        Dim s, en, pba, lin, par1, valu, siz, desc As String
        ' Any runtime error jumps to Err_Renamed, which closes the file, reports every error
        ' except number 53 (file not found) and still marks the config as loaded.
        On Error GoTo Err_Renamed
        If dbug Then
            s = "adm_load_info" : en = get_dbname(db) : pba = "" : lin = "" : par1 = "" : valu = "" : siz = "" : desc = ""
            mod_trace(s, en, fname, pba, lin, par1, valu, siz, desc)
        End If
        gotit = False
        addaction = Nothing
        aqtcfg = dbg.actions
        ' A non-user load rebuilds the collections from scratch. A user file is appended, so
        ' entries starts at the existing action count and new action numbers continue after the
        ' loaded ones.
        If userfile = False Then
            load_admin_init(dbg)
            entries = 0 : queryn = 0
            aqtcfg.admddls.Clear() : aqtcfg.admqueries.Clear()
            newold = 0
        Else
            entries = dbg.actions.admactions.Count
            newold = 1
        End If
        getnextline = False
        Dim file As String
        ' An empty fname means no file is opened and lines come from default_ini instead.
        If fname <> "" Then
            If IsDLFile(fname) Then
                file = DLGetFileFromRepository(fname, errmsg, False)
                ' A repository fetch failure exits before loaded_cfg is set, so a later call can
                ' try again.
                If errmsg <> "" Then
                    err_msg(errmsg)
                    Exit Sub
                End If
            Else
                file = fname
            End If
            x = FreeFile()
            FileOpen(x, file, OpenMode.Input)
            ' The flag starts at EOF so an empty file skips the loop. Inside the loop it is set
            ' after each read, so the last line is still processed.
            getnextline = EOF(x)
        End If
        Dim lineno As Short = 0
        While getnextline = False 'eof of file
            lineno = lineno + 1

            If fname <> "" Then
                fline = LineInput(x)
                getnextline = EOF(x)
            Else
                fline = default_ini(lineno)
                ' default_ini is read from index 1 upward, and the loop ends once lineno reaches
                ' its Count.
                getnextline = (lineno >= default_ini.Count)
            End If
            If lineno > 760 Then
                lineno = lineno
            End If
            procline = fline
            ' Only a quote in the very first column marks a comment, because this test runs before
            ' the tab and spaces are removed. A line that starts with a tab and then a quote is
            ' parsed.
            If Left(fline, 1) = "'" Then 'skip comments
                Continue While
            End If
            If Left(fline, 1) = vbTab Then
                fline = Mid(fline, 2)
            End If
            ' Trim removes spaces only, so a second leading tab would stay in the line.
            fline = Trim(fline)
            If Trim(fline) = "" Then 'skip blank lines
                Continue While
            End If


            'strip out word array
            Dim Delim As String = ";"
            Dim maxwords As Short = 50 ' dynamic in splitup calls
            ' words is filled from index 1 with at most 50 fields, and words_count holds how many
            ' were found.
            words_count = splitup_line_simple(fline, Delim, maxwords, words, True, False, False, False, "", False, False, False)
            ' entry types: action, query
            If words(1) = "action" Then
                addaction = New admactionobj
                aqtcfg.admactions.Add(addaction)
                entries = aqtcfg.admactions.Count
                set_admin_action_objtype(aqtcfg, addaction, words(2)) 'set objtype and objno from property names
                ' actionno is the 1-based position in admactions just after the add.
                addaction.actionno = entries
                addaction.title = words(3)
                addaction.actiontype = words(4)
                addaction.menu_group = words(5)
                addaction.user_entry = userfile
                addaction.system_entry = Nothing 'now handled at title level
                parmloc = 6
                If InStr(words(6), "=") = 0 Then
                    addaction.ShowIf = words(6)
                    parmloc = 7
                End If
                Dim imagename As String = words(7)
                If Left(imagename, 6) = "image=" Then
                    imagename = Mid(imagename, 7)
                End If
                addaction.image = imagename
                parmloc = 8 ' was 11 before image was introduced
                addaction.ActionParms.Clear()
                For i = parmloc To words_count
                    ' Empty fields are skipped so blank columns never become parameters.
                    If words(i) <> "" Then addaction.ActionParms.Add(words(i))
                Next i
                addaction.line_number = lineno
            ElseIf words(1) = "query" Then
                ' Val gives 0 for a non-numeric number, so such query lines are ignored. A number
                ' too large for Short raises an error and ends the load through the handler.
                queryn = Val(words(2))
                If queryn > 0 Then
                    addquery = New admqueryobj
                    addquery.queryno = queryn
                    addquery.sql = words(3)
                    ' numparms comes from count_char applied to the SQL text with "=".
                    addquery.numparms = count_char(words(3), "=")
                    addquery.userentry = userfile
                    ' For a database named TEST390 with aqt_type "3", every SYSIBM in the SQL is
                    ' replaced with DB2390V6, matching case-insensitively because of
                    ' CompareMethod.Text.
                    If db.name = "TEST390" And db.aqt_type = "3" Then 'special case to handle old-style sql which has SYSIBM references
                        addquery.sql = Replace(addquery.sql, "SYSIBM", "DB2390V6", , , CompareMethod.Text)
                    End If

                    aqtcfg.admqueries.Add(addquery) ' in collection
                End If
            ElseIf words(1) = "define" Then
            ElseIf words(1) = "ddl" Then
                ddln = Val(words(2))
                If ddln > 0 Then
                    addddl = New admddlobj
                    addddl.ddlno = ddln
                    addddl.sql = words(3)
                    aqtcfg.admddls.Add(addddl) 'add to stored ddl statement
                End If
            Else 'other lines add parameters to the last action
                ' Every non-empty word, including the first, goes to the last action created.
                ' Before any action line these words are dropped, and "define" lines are ignored
                ' above.
                For i = 1 To words_count
                    If words(i) <> "" Then
                        If Not addaction Is Nothing Then addaction.ActionParms.Add(words(i))
                    End If
                Next i
            End If

        End While
        If fname <> "" Then FileClose(x)
        ' The config counts as loaded even when no actions were found.
        aqtcfg.loaded_cfg = True
        If dbug Then
            procline = "adm_load_info"
            s = "lines=" & lineno.ToString
            par1 = "entries=" & entries.ToString
            pba = "queries=" & aqtcfg.admqueries.Count.ToString
            lin = "mon=" & aqtcfg.has_monitor.ToString
            en = "" : valu = "" : siz = "" : desc = ""
            mod_trace(procline, s, par1, pba, lin, en, valu, siz, desc)
        End If
        Exit Sub

Err_Renamed:
        Cursor.Current = Cursors.Default
        'print error if not due to no file to be loaded
        If fname <> "" Then FileClose(x)
        ' A missing file is silent. Other errors report the file name and the line count reached.
        If Err.Number <> 53 Then
            procline = "Error while loading admin info in file " & fname & " line number " & lineno & " Desc= " & Err.Description
            err_msg(procline)
        End If
        aqtcfg.loaded_cfg = True 'to avoid extra load attempts
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Each assignment replaces a collection with a new empty one. On Error Resume Next lets each
    ''' remaining step run if one of them fails.
    ''' </summary>
    Public Sub load_admin_init(ByRef dbg As AQTDBGroup)
        On Error Resume Next

        With dbg.actions
            .admddls = New Collection
            .admqueries = New Collection
            .admactions = New Collection
            .has_monitor = False
        End With
    End Sub

    Public Sub adm_setup_grid_mult_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef adm As admobj, ByRef modeindex As Short, _
        ByRef stat As System.Windows.Forms.ToolStripStatusLabel, _
        ByRef ca As System.Windows.Forms.Button, _
        Optional ByRef limit_to_list As Boolean = True, _
        Optional ByRef oneval As Boolean = False, _
        Optional abortbutton As ToolStripButton = Nothing, _
        Optional SetTagToAdmparm As Boolean = False, _
        Optional use_large_numeric_columns As Boolean = False)
        On Error GoTo Err_Renamed
        ' Returns without touching the grid when no database or no admin object is given.
        If db Is Nothing Then
            'sysadmin menu may be inactive
            Exit Sub
        End If
        Dim adbg As AQTDBGroup
        Dim adddl As admparm
        Dim Coltitle As String
        Dim clmn As Xceed.Grid.Column
        Dim show_entry As Boolean
        Dim colpos As Short

        adbg = db.db_group

        'display the parameter info (value) for the selected object

        If adm Is Nothing Then Exit Sub 'no adm object loaded

        ' The grid is set up first and then made editable, with a resizable row selector.
        grid_setup_xg(xg, True, False, "simple")
        With xg
            .ReadOnly = False
            .RowSelectorPane.Visible = True
            .RowSelectorPane.AllowRowResize = True
        End With

        ' In single-value mode with any parameter count other than two, the grid gets a fixed
        ' Parameter/Value layout (widths 150 and 40) and no per-parameter columns.
        If oneval Then
            If adm.Parameters.Count <> 2 Then
                grid_setcols_xg(xg, "Parameter,Value", "150,40", False, "", "", "", True, "", False, "")
                Exit Sub
            End If
        End If

        colpos = 0
        For Each adddl In adm.Parameters
            clmn = New Xceed.Grid.Column
            Coltitle = adddl.parmname
            ' Column type comes from ParmType first. "c" gives a checkbox Boolean column, and
            ' "l"/"lx" give a string dropdown that accepts list entries only. Any other ParmType
            ' falls back to DataType.
            If adddl.ParmType = "c" Then
                clmn = New Xceed.Grid.Column(Coltitle, GetType(System.Boolean)) 'boolean
                clmn.CellEditorManager = New Xceed.Grid.Editors.CheckBoxEditor(New Xceed.Editors.WinCheckBox())


            ElseIf adddl.ParmType = "l" Or adddl.ParmType = "lx" Then
                clmn = New Xceed.Grid.Column(Coltitle, GetType(System.String))
                Dim comb As Xceed.Editors.WinComboBox = Grid_Create_Dropdown(clmn, False) ' don't allow non-list entries

                ' The dropdown is filled only when DataVals is non-empty. Otherwise it stays
                ' empty.
                If adddl.DataVals <> "" Then
                    adm_setup_grid_combo(db, adm, adddl, comb, stat, ca, abortbutton)
                End If

            Else
                Select Case adddl.DataType
                    Case "n"
                        ' "n" columns are Int64 when large numeric columns are requested and Int32
                        ' otherwise. "p" columns use Decimal with the "p" percent format.
                        If use_large_numeric_columns Then clmn = New Xceed.Grid.Column(Coltitle, GetType(System.Int64)) Else clmn = New Xceed.Grid.Column(Coltitle, GetType(System.Int32))
                    Case "p"
                        clmn = New Xceed.Grid.Column(Coltitle, GetType(System.Decimal))
                        clmn.FormatSpecifier = "p"

                    Case Else
                        clmn = New Xceed.Grid.Column(Coltitle, GetType(System.String))

                End Select
            End If
            With clmn
                .Title = adddl.parmname
                .ReadOnly = adddl.ReadOnly_Renamed

            End With

            ' colpos counts every parameter, hidden ones included, so a tag of "3" always means
            ' the third parameter in adm.Parameters.
            colpos = colpos + 1 'makes parmloc match for editing later

            ' The tag holds either the parameter object itself or its 1-based position as text,
            ' and later editing code depends on which one is used.
            If SetTagToAdmparm Then
                clmn.Tag = adddl
            Else
                clmn.Tag = CStr(colpos)
            End If


            show_entry = True
            ' modeindex picks one character of showparm. For example, showparm "yny" with
            ' modeindex 2 reads "n" and hides the column. A modeindex of 0 shows every column
            ' except autonum ones.
            If modeindex > 0 Then
                If Mid(adddl.showparm, modeindex, 1) = "n" Then
                    show_entry = False
                End If
            End If
            If adddl.Special_Type = "an" Then show_entry = False 'autonum

            ' Hidden columns are still added, so column positions stay aligned with parameter
            ' positions.
            clmn.Visible = show_entry
            xg.Columns.Add(clmn)

        Next adddl

        Exit Sub
Err_Renamed:
        err_msg_simple("adm_set_gr_mult", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Maps a mode to its character position in showparm (1 to 5). Any unknown mode is treated like
    ''' "new" (2).
    ''' </summary>
    Public Function adm_get_modeindex(ByRef Mode As String) As Short
        Select Case Mode
            Case ADM_MODE_PROP
                adm_get_modeindex = 1
            Case "new"
                adm_get_modeindex = 2
            Case "alt"
                adm_get_modeindex = 3
            Case ADM_MODE_REDEF 'redefine
                adm_get_modeindex = 4
            Case ADM_MODE_OTHER
                adm_get_modeindex = 5
            Case Else
                adm_get_modeindex = 2
        End Select
    End Function

    Public Sub adm_populate_users_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef sql As String, _
                ByRef adm As admobj, _
                ByRef stat As System.Windows.Forms.ToolStripStatusLabel, _
                            ByRef ca As System.Windows.Forms.Button, _
                Optional ByRef set_readonly As Boolean = False, Optional ByRef filter_Renamed As String = "", Optional ByRef colspec As String = "")
        'sets up grid with items
        Dim newrow As Xceed.Grid.DataRow
        Dim cell(2) As Object
        Dim dnum As Integer
        Dim ddlrec As admparm
        Dim item As Integer
        Dim total_rows As Integer = 0
        Dim rowcount As Integer
        Dim procname As String
        Dim dbtype As Integer
        Dim columncount As Short
        Dim coll As Collection
        Dim gotit As Boolean
        Dim collsub As Microsoft.VisualBasic.Collection
        procname = "adm_populate_users"

        On Error GoTo err_renamed

        ' The row count is captured before any rows are added, so the duplicate check compares
        ' only against rows that were already in the grid. Names repeated within coll are each
        ' added.
        rowcount = xg.DataRows.Count
        If sql <> "" Then
            'get info about individual columns

            coll = disp_colinfo_collection(db, sql, stat, ca, dbtype, columncount, gotit, True, Nothing, "", False, Nothing)
            For Each collsub In coll
                For dnum = 1 To rowcount
                    ' A name already present in the first column skips straight to the next
                    ' element without adding a row.
                    If xg.DataRows(dnum - 1).Cells(0).Value = collsub.Item(1) Then
                        GoTo nextitem
                    End If
                Next dnum

                newrow = xg.DataRows.AddNew
                newrow.Cells(0).Value = collsub.Item(1) 'name
                If collsub.Count > 1 Then newrow.Cells(1).Value = collsub.Item(2) 'desc
                If collsub.Count > 2 Then newrow.Cells(2).Value = collsub.Item(3) 'display format setting fromtype translation
                ' Column item-1 is paired with parameter index item-1. Parameters whose
                ' Special_Type is "a" start with a blank value and tag.
                For item = 1 To xg.Columns.Count
                    If adm.ParmOK(item - 1) Then 'shows last max parmloc entries for redefines
                        ddlrec = adm.Parameters.Item(item - 1)
                        If ddlrec.Special_Type = "a" Then
                            newrow.Cells(item - 1).Value = "" 'default to blank
                            newrow.Cells(item - 1).Tag = ""
                        End If
                    End If
                Next item

                total_rows = total_rows + 1
                ' Only newly added rows are counted in total_rows, which the status text reports.
                newrow.EndEdit()
nextitem:
            Next collsub
        End If

        stat.Text = format_word("entry", total_rows, False) & " added to the grid"
        Exit Sub

err_renamed:
        ' Shows the failing SQL and the current errmsg before the standard error report.
        MsgBox("Error processing: " & sql & vbCrLf & errmsg)
        err_msg_simple(procname, Err.Description, "")
    End Sub

    Public Sub adm_populate_tables_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef Schema As String, _
                    ByRef tablelist As Collection, ByRef adm As admobj, _
                    ByRef stat As System.Windows.Forms.ToolStripStatusLabel, _
                            ByRef ca As System.Windows.Forms.Button, _
                    Optional ByRef set_readonly As Boolean = False, Optional ByRef filter_Renamed As String = "")
        'sets up grid with items
        Dim newrow As Xceed.Grid.DataRow
        Dim cell(2) As Object
        Dim dnum As Integer
        Dim ddlrec As admparm
        Dim item As Integer
        Dim dtbl As String
        Dim rowcount As Integer
        Dim procname As String
        Dim schemae As Boolean
        Dim dindex As Integer
        Dim count As Integer = 0
        procname = "adm_populate_tables"

        On Error GoTo err_renamed

        ' A Nothing list returns before the status text or grid visibility is changed.
        If tablelist Is Nothing Then Exit Sub
        stat.Text = "Loading objects - please wait"
        abort = False
        rowcount = xg.DataRows.Count
        ' The grid stays hidden and the cursor shows waiting during the load. The L1 block
        ' restores both on normal completion, on abort and on error.
        xg.Visible = False

        Cursor.Current = Cursors.WaitCursor
        ' With a schema, a table counts as a duplicate only when both the schema in column 0 and
        ' the name in column 1 match. Without a schema, only the name in column 0 is compared.
        schemae = Len(Schema) > 0
        dindex = 0
        For Each dtbl In tablelist
            dindex = dindex + 1
            ' abort can be set by UI events that run during DoEvents and is checked before each
            ' table and during the duplicate scan.
            If abort Then Exit For
            For dnum = 1 To rowcount
                If schemae Then
                    If xg.DataRows(dnum - 1).Cells(0).Value = Schema And xg.DataRows(dnum - 1).Cells(1).Value = dtbl Then GoTo nextitem
                Else
                    If xg.DataRows(dnum - 1).Cells(0).Value = dtbl Then GoTo nextitem 'in list already
                End If
                If abort Then Exit For
            Next dnum
            count = count + 1
            newrow = xg.DataRows.AddNew
            newrow.EndEdit()

            If schemae Then
                newrow.Cells(0).Value = Schema
            Else
                newrow.Cells(0).Value = dtbl
            End If

            newrow.Cells(1).Value = dtbl
            For item = 1 To xg.Columns.Count
                ' Here parameter index item is paired with column item-1, so the parameters are
                ' offset by one from the columns.
                If adm.ParmOK(item) Then 'shows last max parmloc entries for redefines
                    ddlrec = adm.Parameters.Item(item)
                    If ddlrec.Special_Type = "a" Then
                        newrow.Cells(item - 1).Value = "" 'default to blank
                        newrow.Cells(item - 1).Tag = ""
                    End If
                End If
            Next item


            ' Every 100 tables, pending UI messages are processed to keep the form responsive and
            ' let an abort request arrive.
            If dindex Mod 100 = 0 Then DoEvents()
nextitem:
        Next dtbl
L1:
        xg.Visible = True

        Cursor.Current = Cursors.Default

        ' count includes only rows added by this call, not duplicates that were skipped.
        stat.Text = format_word("object", count, False) & " loaded"
        Exit Sub

err_renamed:
        err_msg_simple(procname, Err.Description, "")
        ' After reporting, control goes to L1 so the grid becomes visible again and the cursor is
        ' reset.
        GoTo L1

    End Sub

End Module
