' Saves a window's position and size, loads the program options from stored settings, and fills
' Xceed grids with ODBC catalog details: table privileges, primary key, foreign keys, indexes,
' index columns and procedure parameters. Each grid filler follows the same steps. It shows the
' wait cursor, calls a loader that fills a shared module-level result (f_keys, ix_list,
' indnum/indname or procparmnum/query_results), clears the grid, adds one row per result entry,
' and then sizes the columns and restores the cursor. get_options reads its settings in a fixed
' order and records a progress marker so that an error message shows which step failed.
Option Strict Off
Option Explicit On

Imports Xceed.Chart.Utilities
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Grid



Imports System.Threading.Thread

Partial Module Module1



    ''' <summary>
    ''' These flags are set by get_options from characters 3, 4 and 5 of the stored "Main" position
    ''' string.
    ''' </summary>
    Public optmwrap, optmdishrink As Boolean,
    opt_display_windowlist_icon As Boolean



    ''' <summary>
    ''' Copies the form's current bounds into window_info(num), marks the entry changed, and writes
    ''' it under SCREENPOS when it has a tabkey. A num with no window_info entry is ignored.
    ''' </summary>
    Sub window_savepos_simple(ByRef f As System.Windows.Forms.Form, ByRef fType As Short, ByRef num As Short, Optional ByRef onlysavepos As Boolean = False, Optional ByVal Dividor1 As Integer = 0, Optional ByVal Dividor2 As Integer = 0)
        On Error GoTo win_savepos

        Dim mdiform As System.Windows.Forms.Form = dbamdi
        Dim wi As AQTWindowInfo = window_info(num)
        If wi Is Nothing Then
            Exit Sub
        End If
        wi.changed = True
        wi.Width = f.Width
        wi.LeftPos = f.Left
        wi.Top = f.Top
        wi.Height = f.Height
        ' Outside type 2 and window 12, the position is stored relative to the MDI parent, but
        ' only while the parent's Top is above -100. For example, a form at Left 500 inside a
        ' parent at Left 100 is stored as 400.
        If fType <> 2 And num <> 12 And mdiform.Top > -100 Then
            wi.LeftPos = f.Left - mdiform.Left
            wi.Top = f.Top - mdiform.Top
        End If
        wi.Maximised = (f.WindowState = System.Windows.Forms.FormWindowState.Maximized)

        ' For a type 2 window, the shared mdimax flag follows the maximised state, but only when
        ' this form is the active MDI child.
        If fType = 2 Then
            If Not mdiform.ActiveMdiChild Is Nothing Then
                If mdiform.ActiveMdiChild Is f Then
                    mdimax = wi.Maximised
                End If
            End If
        End If
        ' A zero divider means "unchanged", so the previously stored divider is kept.
        If Dividor1 <> 0 Then wi.Dividor1 = Dividor1
        If Dividor2 <> 0 Then wi.Dividor2 = Dividor2
        If wi.tabkey <> "" Then
            Save_Setting(SCREENPOS, wi.tabkey, wi.ToString)
        End If
        If philc Then
            mod_trace("window_savepos_simple", "Window=" & f.Text, "Num=" & num, wi.ToString)
            If wi.LeftPos > 30000 Or wi.Top > 30000 Then
                wi.LeftPos = wi.LeftPos
            End If
        End If
        If dbug And wi.tabkey = "DatabaseExplorer" Then
            mod_trace("window_savepos_simple", wi.ToString)
        End If
        Exit Sub
win_savepos:
        err_msg_simple("win_savepos", Err.Description)
    End Sub


    ''' <summary>
    ''' Fills four columns per privilege: grantor, grantee, privilege and grantable. With showpref
    ''' False the schema is passed as an empty string, so only the table name narrows the lookup.
    ''' </summary>
    Public Sub get_odbc_tabacc_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef parm_creator As String, ByRef parm_tname As String, ByRef showpref As Boolean)
        ' PURPOSE: This function creates rows for a table's privilege
        ' list box.

        On Error GoTo procerror
        Dim proc As String = "get_odbc_tabacc"
        Dim datarow As Xceed.Grid.CellRow
        Dim X As Collection
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If dbug Then mod_trace(proc, parm_creator, parm_tname, showpref)
        If (showpref = True) Then
            X = db.dbobj.GetTablePrivileges(parm_creator, parm_tname, errmsg)
        Else
            X = db.dbobj.GetTablePrivileges("", parm_tname, errmsg)
        End If

        xg.DataRows.Clear()


        ' If GetTablePrivileges returns Nothing, For Each raises an error. procerror reports it
        ' and resumes at procexit, so the grid is still sized and the cursor is reset.
        For Each ntp As aqtdbinterface.aqtdb_TablePrivilege In X
            datarow = xg.DataRows.AddNew()
            datarow.Cells.Item(0).Value = ntp.Grantor
            datarow.Cells.Item(1).Value = ntp.Grantee
            datarow.Cells.Item(2).Value = ntp.Privilege
            datarow.Cells.Item(3).Value = ntp.Grantable
            datarow.EndEdit()
            datarow = Nothing

        Next


procexit:

        resize_grid_xg(xg, 1.4)

        ModGrid.grid_resize_rows_xg(xg, db)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
procerror:

        err_msg_simple(proc, Err, "")
        Resume procexit
    End Sub


    ''' <summary>
    ''' Loads directories, the packed "Main" layout string, licensing keys, config options and admin
    ''' locks. Every step runs in order even after an error, because the handler uses Resume Next.
    ''' </summary>
    Public Sub get_options()
        'PUPOSE: This procedure gets information from the options file.
        Dim auth, pos As String
        Dim temp As String
        Dim i As Integer
        Dim tmp As Short
        On Error GoTo OptionsReadError


        ' opt must already exist, because every later step writes into its members.
        If opt Is Nothing Then
            err_msg("Error: AQT options not initialized")
            Exit Sub
        End If

        ' Each directory falls back to get_default_directory with a one-letter code when its
        ' stored value is empty.
        opt.inidir.value = get_Setting(OPTIONS, "CfgDir", "")
        If opt.inidir.value = "" Then opt.inidir.value = get_default_directory("c")

        tmp = 1
        opt.defdir.value = get_Setting(OPTIONS, "DefDir", "")
        If opt.defdir.value = "" Then opt.defdir.value = get_default_directory("d")
        tmp = 2
        opt.querydir.value = get_Setting(OPTIONS, "QueryDir", "")
        If opt.querydir.value = "" Then opt.querydir.value = get_default_directory("q")
        tmp = 3
        ' Each character of pos is a separate setting. Tracing the default "11YNY0151": the old
        ' alignment is 1, the size is 1, wrap is True, the icon is False, shrink is True, the
        ' caption is 0, the taskbar caption width is "15", and the alignment is 1.
        pos = get_Setting(OPTIONS, "Main", "11YNY0151")

        oldoptmdialign = Val(Left(pos, 1))
        optmdisize = Val(Mid(pos, 2, 1))
        optmwrap = (Mid(pos, 3, 1) = "Y")
        opt_display_windowlist_icon = (Mid(pos, 4, 1) = "Y")
        ' Any character except "N" turns shrink on, including a missing character in a short
        ' string.
        optmdishrink = Mid(pos, 5, 1) <> "N"
        optmdicap = Val(Mid(pos, 6, 1))
        opt.taskbar_cap_width.value = CInt(Val(Mid(pos, 7, 2)))
        ' A width outside 8 to 30 is reset to 15. For example, "05" gives 5, which becomes 15. A
        ' string shorter than 7 characters gives Val("") = 0, which also becomes 15.
        If opt.taskbar_cap_width.value < 8 Or opt.taskbar_cap_width.value > 30 Then
            opt.taskbar_cap_width.value = 15
        End If
        tmp = 4
        ' A stored string of only 8 characters has no ninth character, so the alignment defaults
        ' to "1".
        If Mid(pos, 9, 1) = "" Then
            temp = "1"
        Else
            temp = Mid(pos, 9, 1)
        End If
        optmdialign = Val(temp)

        auth = GetWinDir()
        ' GetTempPath writes into a 255-space buffer and returns the length it wrote, so Left
        ' trims away the unused padding.
        wintempdir = Space(255)
        i = GetTempPath(255, wintempdir)
        wintempdir = Left(wintempdir, i)
        tmp = 5


        ' Licensing
        regkey = Get_Registration_Key("Key4")
        ' Each key is read raw and passed through descramble before any comparison is made.
        regkeyU = Get_Registration_Key("KeyU")
        regkeyV = Get_Registration_Key("KeyV")
        regdate = 0

        optauthname = get_Setting(OPTIONS, "AuthName", "")
        tmp = 6

        ' obfuscator.
        regkey = descramble(regkey)
        regkeyU = descramble(regkeyU)
        regkeyV = descramble(regkeyV)

        ' When reghash is empty and the descrambled key equals one of the listed values, the key
        ' is blanked and the stored key, the name and all "k" activation codes are removed.
        If reghash = "" And (regkey = "66100156540121485980" Or
            regkey = "69342397355350758606" Or
            regkey = "68212591143368328492" Or
            regkey = "64005488892454056499" Or
            regkey = "69855859366679023735") Then
            ' user keycode can easily be found online as there are multiple examples users can fill in to evaluate the product
            regkey = ""
            Delete_Registration_Key("Key4")
            Delete_Registration_Key("Name4")
            reg_del_activation_code_all("k")
        End If

        ' many people just try this license.
        tmp = 7
        ' These two reghash values also cause the stored key, the name and the activation codes to
        ' be deleted.
        If reghash = "lrmxtrdwnt" Or reghash = "ucvsbrcsnt" Then
            Delete_Registration_Key("Key4")
            Delete_Registration_Key("Name4")
            reg_del_activation_code_all("k")
        End If

        ' A key whose hash surrlic accepts is blanked in memory only. Nothing is deleted from the
        ' registry here.
        If surrlic(reghash, True) Then regkey = ""
        If surrlic(reghashU, True) Then regkeyU = ""
        If surrlic(reghashV, True) Then regkeyV = ""

        opt_backimage = ""

        tmp = 8
        ' Config-file options load before the fixed options, so set_options runs after them and
        ' config_get_options cannot overwrite what it sets.
        config_get_options(False)

        tmp = 9
        opt_fixed_options = Get_Setting(SETTINGS, "FixedOptions", "", True, True)
        set_options(opt_fixed_options)

        ' From here tmp takes named constants only as progress markers. Its value appears only in
        ' the error message.
        tmp = SQL_ODBC_VER
        temp = Get_Setting(SETTINGS, "Mode2", "", True, True)
        ' Only the exact value "Y" forces the option on and locks it. The same rule applies to
        ' Admin2 and Sysmon below.
        If temp = "Y" Then
            opt.disable_save_pwd.value = True
            opt.disable_save_pwd.locked = True
        End If

        tmp = SQL_ROW_UPDATES
        ' Character 1 of sqlpos selects a one-row toolbar and the rest is the width. For example,
        ' "1240" gives one row with width 240, and the default "00" gives neither, with width 0.
        Dim sql As String = Get_Setting("Toolbars", "sqlpos", "00")
        sql_toolbar_onerow = (Microsoft.VisualBasic.Left(sql, 1) = "1")
        sql_toolbar_width = Val(Mid(sql, 2))

        temp = Get_Setting(SETTINGS, "Admin2", "", True, True)
        If temp = "Y" Then
            opt.disable_odbc_admin.value = True
            opt.disable_odbc_admin.locked = True
        End If

        tmp = SQL_ODBC_SAG_CLI_CONFORMANCE
        temp = Get_Setting(SETTINGS, "Sysmon", "", True, True)
        If temp = "Y" Then
            opt.disable_sysmon.value = True
            opt.disable_sysmon.locked = True
        End If

        Exit Sub

OptionsReadError:

        ' Resume Next continues with the statement after the one that failed, so one bad setting
        ' produces a message without stopping the remaining reads.
        err_msg("Error in get_options: pos=" & tmp & " desc=" & Err.Description)
        Resume Next

    End Sub


    ''' <summary>
    ''' getODBCprimaryindex fills slot 3 of indnum/indname. The grid gets one row per key column, in
    ''' the order of slot 3. When indnum(3) is 0 the grid stays empty.
    ''' </summary>
    Public Sub get_odbc_pk_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef parm1 As String, ByRef parm2 As String, ByRef D As String)
        ' PURPOSE:  To get a table's primary key


        '  SQLPrimaryKeys 
        'Column name  						Data type  Precision  Length  Scale  Radix  Nullable  
        'S Table Qualifier char (?) null  sql_char         255                   NULL  no  
        'S Table Owner char (?) null  sql_char         255                   NULL  yes  
        'S Table Name char (?) not null  sql_char         255                   NULL  no  
        'S Column Name char (?) not null  sql_char         255                   NULL  no  
        'I Key Seq smallint not null  sql_small_int           5                    2  10  no  
        'S Pk_Name char (?) null  sql_char         255                   NULL  yes


        On Error GoTo procerror

        Dim datarow As Xceed.Grid.CellRow
        Dim row As Short
        Dim pknum As Short

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If dbug Then
            mod_trace("get_odbc_pk", parm1, parm2, D)
        End If
        pknum = db.db_group.pk_query

        getODBCprimaryindex(db, 3, parm1, parm2, D, False)

        xg.DataRows.Clear()
        For row = 1 To indnum(3)
            datarow = xg.DataRows.AddNew()
            datarow.Cells.Item(0).Value = indname(3, row)
            datarow.EndEdit()
            datarow = Nothing
        Next

        resize_grid_xg(xg, 1.4)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
procerror:

        err_msg_simple("get_tab_pk", Err.Description)
    End Sub


    ''' <summary>
    ''' keytype "D" shows the referencing table with its columns as pklist then fklist. Any other
    ''' value shows the referenced table as fklist then pklist.
    ''' </summary>
    Public Sub get_odbc_fk_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef parm1 As String, ByRef parm2 As String, ByRef keytype As String, Optional ByRef icon_no As Short = 0)
        ' PURPOSE: This module gets a table's foreign keys.
        Dim fk As fkobj
        Dim g_ico As Bitmap = Nothing
        Dim last_icon As String = ""
        Dim col As String = "T"
        On Error GoTo procerror

        Dim datarow As Xceed.Grid.CellRow

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If dbug Then mod_trace("get_odbc_fk", parm1, parm2)

        getODBCForeignKeys(db, Nothing, 3, parm1, parm2, keytype, False)

        xg.DataRows.Clear()
        For Each fk In f_keys
            datarow = xg.DataRows.AddNew()
            If keytype = "D" Then
                'Destination
                datarow.Cells.Item(0).Value = fk.fk_schema
                datarow.Cells.Item(1).Value = fk.fk_tabname
                datarow.Cells.Item(2).Value = fk.pklist
                datarow.Cells.Item(3).Value = fk.fklist
            Else

                datarow.Cells.Item(0).Value = fk.pk_schema
                datarow.Cells.Item(1).Value = fk.pk_tabname
                datarow.Cells.Item(2).Value = fk.fklist
                datarow.Cells.Item(3).Value = fk.pklist

            End If

            ' Name, delete rule and update rule are filled only when the grid has those extra
            ' columns, so the same routine serves 4-, 5-, 6- and 7-column grids.
            If xg.Columns.Count > 4 Then datarow.Cells.Item(4).Value = fk.f_kname
            If xg.Columns.Count > 5 Then
                datarow.Cells.Item(5).Value = fk.del_rule

            End If
            If xg.Columns.Count > 6 Then datarow.Cells.Item(6).Value = fk.upd_rule
            ' Every row gets the tag "T". The icon for that tag is looked up once, on the first
            ' row, and reused for every later row.
            datarow.Tag = col
            datarow.EndEdit()
            If last_icon = "" Then
                last_icon = grid_get_cell_icon_xg(db.db_group, col).ToLower
                g_ico = Nothing
            End If
            ' g_ico is passed by reference on every row and reset to Nothing only when the icon
            ' name is first looked up.
            ModGrid.grid_set_image(datarow.Cells.Item(0), last_icon, g_ico)
            datarow = Nothing
        Next

        ' Column widths here come from the per-database maxwidthSys option rather than from
        ' resize_grid_xg.
        GridSetColWidth(xg, opt.maxwidthSys.Item(db), False)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
procerror:

        err_msg_simple("get_tab_fk", Err.Description)
    End Sub

    Public Sub get_odbc_index_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef parm1 As String, ByRef parm2 As String, Optional ByRef icon_no As Short = 0)

        Dim proc As String = "get_odbc_index"
        On Error GoTo procerror

        Dim datarow As Xceed.Grid.CellRow

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If dbug Then
            mod_trace(proc, parm1, parm2)
        End If

        ' getODBCIndexes fills the shared ix_list that the loop below reads.
        getODBCIndexes(db, parm1, parm2, False)

        xg.DataRows.Clear()
        Dim ix As IndexType
        For Each ix In ix_list
            datarow = xg.DataRows.AddNew()
            datarow.Cells.Item(0).Value = ix.Schema
            datarow.Cells.Item(1).Value = ix.Name
            ' The Boolean Unique flag is shown as "Y" or "N".
            datarow.Cells.Item(2).Value = IIf(ix.Unique, "Y", "N")
            datarow.Cells.Item(3).Value = ix.Collist
            datarow.EndEdit()
            datarow = Nothing
        Next


        resize_grid_xg(xg, 1.4)

        ModGrid.grid_resize_rows_xg(xg, db)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
procerror:

        err_msg_simple(proc, Err.Description)
    End Sub

    Public Sub get_odbc_indexcols_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef IXName As String, ByRef TabName As String, Optional ByRef icon_no As Short = 0)

        Dim proc As String = "get_odbc_index"
        On Error GoTo procerror

        Dim datarow As Xceed.Grid.CellRow

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If dbug Then
            mod_trace(proc, TabName, IXName)
        End If

        ' All indexes of the table are loaded with an empty schema. The loop then keeps only those
        ' whose Name equals IXName, so same-named indexes add their columns one after another.
        getODBCIndexes(db, "", TabName, False)

        xg.DataRows.Clear()
        Dim ix As IndexType
        For Each ix In ix_list
            If ix.Name = IXName Then
                Dim ixc As IndexCol
                For Each ixc In ix.Columns
                    datarow = xg.DataRows.AddNew()
                    datarow.Cells.Item(0).Value = ixc.ColName
                    ' The sort direction of each column is shown as "Asc" or "Desc".
                    datarow.Cells.Item(1).Value = IIf(ixc.Asc, "Asc", "Desc")
                    datarow.EndEdit()
                    datarow = Nothing
                Next
            End If
        Next


        resize_grid_xg(xg, 1.4)

        ModGrid.grid_resize_rows_xg(xg, db)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
procerror:

        err_msg_simple(proc, Err.Description)
    End Sub

    Public Sub get_odbc_procparm_xg(ByRef db As AQTDatabase, ByRef xg As Xceed.Grid.GridControl, ByRef parm1 As String, ByRef parm2 As String, ByRef dbname As String)
        ' PURPOSE: This function creates rows for a procedure's parameter list.
        ' OUTPUT:  procparmnum and query_results.

        On Error GoTo procerror
        Dim datarow As Xceed.Grid.CellRow
        Dim row As Short
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If dbug Then
            mod_trace("get_odbc_procparm", parm1, parm2)
        End If
        ' getODBCProcCols fills procparmnum and query_results. The loop shows columns 1, 2, 5 and
        ' 7 of each result row.
        getODBCProcCols(db, parm1, parm2, dbname)

        xg.DataRows.Clear()

        For row = 1 To procparmnum
            datarow = xg.DataRows.AddNew()
            datarow.Cells.Item(0).Value = query_results(row, 1)
            ' The parameter type code is converted with Val, so non-numeric text gives 0. It is
            ' then passed through CShort, so a value over 32767 raises an error that procerror
            ' reports.
            datarow.Cells.Item(1).Value = format_parm_type(CShort(Val(query_results(row, 2))))
            datarow.Cells.Item(2).Value = query_results(row, 5)
            datarow.Cells.Item(3).Value = query_results(row, 7)
            datarow.EndEdit()
            datarow = Nothing
        Next
        resize_grid_xg(xg, 1.4)

        ModGrid.grid_resize_rows_xg(xg, db)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
procerror:

        err_msg_simple("get_tab_procparm", Err.Description)
    End Sub

End Module
