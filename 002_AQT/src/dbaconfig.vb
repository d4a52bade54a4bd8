' Shows a database group's loaded configuration in three linked grids and writes it back out as a
' semicolon-separated config file. load_data fills the top-level menu grid and the menu-set combo,
' then selects the first row. A row change in that grid fills the second grid from the matching
' list set and selects the matching combo entry, and that combo change fills the third grid.
' Picking a row in any grid puts its query number into txtqueryno, and that text change loads the
' system query's type, title, SQL, parameter type and up to twelve column titles and lengths. The
' Loading flags mute the grids' row-change handlers while rows are being added, and saving walks
' dbgroup section by section in a fixed order.
Option Strict Off
Option Explicit On


Imports System
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Xceed.Grid

Friend Class dbaconfig
	Inherits System.Windows.Forms.Form
    Private querynum As Short
    Dim objtree As AQTCfgObjTree
    Public dbgroup As AQTDBGroup
    Public db As AQTDatabase
    ''' <summary>
    ''' Raised while handlers fill controls from the config. xgMenu1_CurrentRowChanged sets it back
    ''' to False when done, and txtqueryno_TextChanged restores the value it found on entry.
    ''' </summary>
    Dim dataload As Boolean
    Dim f As dbasql

    ''' <summary>
    ''' While one of these is True, the matching grid's CurrentRowChanged handler returns at once,
    ''' so rows added during a fill do not each push a query number into txtqueryno.
    ''' </summary>
    Dim LoadingxgMenu1, LoadingxgMenu2, LoadingxgMenu3 As Boolean

    ''' <summary>
    ''' Filled by SetupCollections with the twelve length and title text boxes. Collection is
    ''' 1-based, so _txtcollen_0 is Item(1) and _txtcollen_11 is Item(12).
    ''' </summary>
    Private txtcollen As Collection
    Private txtcoltitle As Collection

    Private Sub load_menu3_xg(ByRef objdetail As AQTCfjObjDetail)
        Try
            Dim n As Short
            Dim typ As String

            xgMenu3.DataRows.Clear()

            LoadingxgMenu3 = True

            ' obj_type is read from index 1 up to 5 and stops at the first empty slot. With types
            ' T and V and an empty third slot, the box shows "T,V", and any type after the gap is
            ' not shown.
            typ = ""
            n = 1
            Do
                If objdetail.obj_type(n) = "" Then
                    Exit Do
                End If
                If n > 1 Then typ = typ & ","
                typ = typ & objdetail.obj_type(n)
                n = n + 1
            Loop Until n > 5

            txt3type.Text = typ
            txt3flag.Text = objdetail.flag

            For Each dtl As AQTCfgObjDetailEntry In objdetail.ObjDetailEntry
                Dim datarow As DataRow = xgMenu3.DataRows.AddNew
                CType(datarow, CellRow).Cells(0).Value = dtl.title
                ' A zero query or popmenu is shown as a blank cell. Choosing that row later puts
                ' "" into txtqueryno, which IsNumeric rejects, so no query is loaded.
                CType(datarow, CellRow).Cells(1).Value = IIf(dtl.query = 0.0, "", dtl.query.ToString)
                CType(datarow, CellRow).Cells(2).Value = IIf(dtl.popmenu = 0, "", dtl.popmenu.ToString)
                CType(datarow, CellRow).Cells(3).Value = dtl.entry_obj_type.ToString
                CType(datarow, CellRow).Cells(4).Value = dtl.ShowIf
                CType(datarow, CellRow).Cells(5).Value = dtl.chartname
                CType(datarow, CellRow).EndEdit()
                datarow = Nothing
            Next

            frmmenu3.Text = "Menu3 entries for menu set " & objdetail.header
            ' Cleared only after every row is added, so the row-change handler stays muted for the
            ' whole fill.
            LoadingxgMenu3 = False
        Catch ex As Exception
            err_msg_simple("dbaconfig > load_menu3_xg: ", ex.Message, "")
        End Try
    End Sub

    Private Sub cmbmenu3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbmenu3.SelectedIndexChanged
        ' Only items built by load_data, a ListItemObj whose Data is an AQTCfjObjDetail, load the
        ' grid; any other selection is ignored.
        If TypeOf cmbmenu3.SelectedItem Is ListItemObj Then
            Dim l As ListItemObj = cmbmenu3.SelectedItem
            If TypeOf l.Data Is AQTCfjObjDetail Then
                Dim o As AQTCfjObjDetail = CType(l.Data, AQTCfjObjDetail)
                load_menu3_xg(o)
            End If
        End If
    End Sub


    Private Sub comcopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcopy.Click
        Try
            ' Gets a SQL window from dbamdi and hands it the SQL now shown in txtsql together with
            ' this form's db. A True result from check_file_save stops the copy before setvars
            ' runs.
            f = dbamdi.getsqlform(False, True)
            If f.check_file_save() Then
                Exit Sub
            End If
            f.setvars(txtsql.Text, db, "", "", "", "", "", False, True, True, 0, False, True)
            f.Show()
            f.Activate()
        Catch ex As Exception
            err_msg_simple("dbaconfig > comcopy_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub comcopyfrom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcopyfrom.Click
        Try
            Dim fromq As String
            Dim i As Short
            ' Cancel or an empty answer returns an empty string, which IsNumeric rejects, so
            ' nothing is copied.
            fromq = InputBox("Enter the query to wish to copy from", "")
            If IsNumeric(fromq) = False Then
                Exit Sub
            End If
            ' The chosen query's fields replace the displayed ones, while querynum and txtqueryno
            ' are left unchanged here.
            Dim q As ExSysQuery = Get_System_Query(db, CShort(fromq))
            txtqtype.Text = q.type
            txttitle.Text = q.label
            ' For a database whose aqt_type is "O", the stored text goes through
            ' amend_oracle_system_query before display, as it does in txtqueryno_TextChanged.
            If db.aqt_type = "O" Then
                txtsql.Text = amend_oracle_system_query(db, q.text)
            Else
                txtsql.Text = q.text
            End If
            txtptype.Text = q.parm_type
            Dim col As ExSysQueryCol
            For Each col In q.cols
                ' i starts from 1 because the column text-box collections are 1-based.
                i = i + 1
                txtcoltitle.Item(i).Visible = True
                txtcollen.Item(i).Visible = True
                txtcoltitle.Item(i).Text = col.title
                txtcollen.Item(i).Text = IIf(col.length = 0, "", col.length)
            Next col
            ' Blanks the slots past the last copied column: with num_cols 3, i runs from 3 to 11
            ' and Items 4 to 12 are cleared.
            For i = q.num_cols To 11
                txtcoltitle.Item(i + 1).Text = ""
                txtcollen.Item(i + 1).Text = ""
            Next i
        Catch ex As Exception
            err_msg_simple("dbaconfig > comcopyfrom_Click: ", ex.Message, "")
        End Try
    End Sub


    Private Sub comunused_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comunused.Click
        Try
        Catch ex As Exception
            err_msg_simple("dbaconfig > comunused_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub dbaconfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        Call initialise_form(Me, False)
        Call set_backcolor(Me, db)

        ' Captions are listed in the same order in which the fill code writes Cells(0), Cells(1)
        ' and so on. A caption change must keep these positions in step with load_data,
        ' xgMenu1_CurrentRowChanged and load_menu3_xg.
        Call grid_setup_xg(xgMenu1, True, True, "simple")
        Call grid_setcols_xg(xgMenu1, "Caption,Query,Menu Set,Type,Schema,Showif", "130", False, "", "", "", True, "", False, "")
        Call grid_setup_xg(xgMenu2, True, True, "simple")
        Call grid_setcols_xg(xgMenu2, "Caption,Query,ObjType,Showif,Chart", "180", False, "", "", "", True, "", False, "")
        Call grid_setup_xg(xgMenu3, True, True, "simple")
        Call grid_setcols_xg(xgMenu3, "Caption,Query,PopMenu,ObjType,ShowIf,Chart", "160", False, "", "", "", True, "", False, "")

        ' Sorting is turned off on all three grids, so rows keep the order in which they were
        ' added from the config collections.
        ColumnManagerRow1.AllowSort = False
        ColumnManagerRow2.AllowSort = False
        ColumnManagerRow3.AllowSort = False

        ' SetupCollections must come before load_data. Selecting the first row there reaches
        ' txtqueryno_TextChanged, which writes into the column text-box collections.
        SetupCollections()
        load_data()

        Exit Sub
L0:
        ' Any error during setup is reported under the name Form_Load, and the remaining setup
        ' steps are skipped.
        Call err_msg_simple("Form_Load", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Adds the text boxes in suffix order, so Item(n) is the control with suffix n-1. The empty
    ''' Catch leaves any failure unreported.
    ''' </summary>
    Private Sub SetupCollections()
        'set up arrays from controls
        Try
            txtcollen = New Collection
            txtcoltitle = New Collection

            txtcollen.Add(_txtcollen_0)
            txtcollen.Add(_txtcollen_1)
            txtcollen.Add(_txtcollen_2)
            txtcollen.Add(_txtcollen_3)
            txtcollen.Add(_txtcollen_4)
            txtcollen.Add(_txtcollen_5)
            txtcollen.Add(_txtcollen_6)
            txtcollen.Add(_txtcollen_7)
            txtcollen.Add(_txtcollen_8)
            txtcollen.Add(_txtcollen_9)
            txtcollen.Add(_txtcollen_10)
            txtcollen.Add(_txtcollen_11)
            txtcoltitle.Add(_txtcoltitle_0)
            txtcoltitle.Add(_txtcoltitle_1)
            txtcoltitle.Add(_txtcoltitle_2)
            txtcoltitle.Add(_txtcoltitle_3)
            txtcoltitle.Add(_txtcoltitle_4)
            txtcoltitle.Add(_txtcoltitle_5)
            txtcoltitle.Add(_txtcoltitle_6)
            txtcoltitle.Add(_txtcoltitle_7)
            txtcoltitle.Add(_txtcoltitle_8)
            txtcoltitle.Add(_txtcoltitle_9)
            txtcoltitle.Add(_txtcoltitle_10)
            txtcoltitle.Add(_txtcoltitle_11)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub

    Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
        Call show_help(55, Me)
    End Sub

    ''' <summary>
    ''' Writes the configuration held in dbgroup to a file the user picks. Each record is one line
    ''' with fields ended by semicolons, and sections come in a fixed order separated by blank
    ''' lines.
    ''' </summary>
    Private Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
        On Error GoTo L0

        If Not IsLicensed() Then
            MsgBox(unreg)
            Exit Sub
        End If

        Dim filename As String
        Dim rtn As String
        Dim rec_type As String
        Dim ft As String
        Dim query, menuset, i As Short

        dlgSave.Filter = "All Files (*.*)|*.*|Config Files (*.cfg)|*.cfg"
        ' The dialog opens on the group's current config file with the *.cfg filter selected,
        ' since FilterIndex counts from 1.
        dlgSave.FileName = dbgroup.inifile
        dlgSave.FilterIndex = 2
        dlgSave.ShowDialog()

        filename = dlgSave.FileName
        ' Errors before this point jump to L0 and end the save quietly. From L1 on, errors go to
        ' L2, which closes the file and shows the message.
        GoTo L1
L0:
        Exit Sub
L1:
        On Error GoTo L2

        If fileexists(filename, True) Then
            If MsgBox("Overwrite contents of " & filename & "?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        x = CShort(FreeFile())
        FileOpen(x, filename, OpenMode.Output)

        ' Each option is written as its own line starting with a quote mark, and only when it
        ' applies.
        If Not dbgroup.useparms Then
            rtn = "'noparms"
            PrintLine(x, rtn)
        End If
        If dbgroup.aqtprocparms Then
            rtn = "'aqtprocparms"
            PrintLine(x, rtn)
        End If

        rtn = "menu1;Show;"
        PrintLine(x, rtn)
        ' Only menu1 rows with a query above zero are written; rows without a query are left out
        ' of the saved file.
        For Each obj As AQTCfgObjTree In dbgroup.ObjTree
            query = obj.query
            If query > 0 Then
                rtn = obj.title & ";" & obj.query & ";" & obj.showmenu & ";" & obj.type & ";" & obj.Schema & ";"
                PrintLine(x, rtn)
            End If
        Next obj
        rtn = " "
        PrintLine(x, rtn)
        For Each lis As AQTCfgObjList In dbgroup.ObjList
            ' The set number read from the file is kept, because menu1 rows find their set by it.
            rtn = "menu2;" & lis.menunum & ";" & lis.header & ";"
            PrintLine(x, rtn)
            For Each objlst As AQTCfgObjListEntry In lis.ObjListEntry
                query = objlst.query
                If query > 0 Then
                    rtn = objlst.title & ";" & objlst.query & ";"
                    If objlst.objtype <> "" Then
                        rtn = rtn & objlst.objtype & ";"
                    End If
                    PrintLine(x, rtn)
                End If
            Next objlst
            rtn = " "
            PrintLine(x, rtn)
        Next lis
        ' menu3 sets are numbered by their position in ObjDetails. The second set is written as
        ' "menu3;2;header;" followed by its non-empty object types and its flag.
        For Each objdtl As AQTCfjObjDetail In dbgroup.ObjDetails
            menuset = menuset + 1
            rtn = "menu3;" & menuset & ";" & objdtl.header & ";"
            For i = 1 To 5
                If Len(objdtl.obj_type(i)) > 0 Then
                    rtn = rtn & objdtl.obj_type(i) & ";"
                End If
            Next i
            If objdtl.flag <> "" Then rtn = rtn & objdtl.flag & ";"
            PrintLine(x, rtn)
            For Each objdtl1 As AQTCfgObjDetailEntry In objdtl.ObjDetailEntry
                ' Entries without a query are skipped. popmenu and entry_obj_type are added only
                ' when set, so a line has two to four fields.
                If objdtl1.query > 0 Then
                    rtn = objdtl1.title & ";" & objdtl1.query & ";"
                    If objdtl1.popmenu > 0 Then
                        rtn = rtn & objdtl1.popmenu & ";"
                    End If
                    If objdtl1.entry_obj_type <> "" Then
                        rtn = rtn & objdtl1.entry_obj_type & ";"
                    End If
                    PrintLine(x, rtn)
                End If
            Next objdtl1
            rtn = " "
            PrintLine(x, rtn)
        Next objdtl
        rtn = "queries;"
        PrintLine(x, rtn)
        For Each q As ExSysQuery In dbgroup.sysqueries
            ft = q.type
            ' The group's primary-key query is marked by replacing its type letter with K. Query 7
            ' with type T and parm_type " C " is written as "7;TC;…" normally, or as "7;KC;…" when
            ' it is pk_query.
            If q.querynum = dbgroup.pk_query Then
                ft = "K"
            End If
            rtn = q.querynum & ";" & ft & Trim(q.parm_type) & ";" & q.label & ";" & q.text & ";"
            For Each col As ExSysQueryCol In q.cols
                rtn = rtn & col.title & ";" & col.length & IIf(col.func <> "", ":" & col.func, "") & ";"
            Next col
            PrintLine(x, rtn)
        Next q

        Dim lastcol As String
        lastcol = ""
        rtn = ""
        PrintLine(x, rtn)
        ' Adjacent entries with the same coltype share one line, and each new coltype flushes the
        ' previous line. CHAR/UPPER, CHAR/LOWER, INT/ABS give "func;CHAR;UPPER;to;LOWER;to;" and
        ' then "func;INT;ABS;to;". A coltype that recurs later starts a new line.
        For Each fn As AQTCfgFunc In dbgroup.funcs
            If fn.coltype <> lastcol Then
                If lastcol <> "" Then
                    PrintLine(x, rtn)
                End If
                lastcol = fn.coltype
                rtn = "func;" & fn.coltype & IIf(fn.exactmatch, "*", "") & ";" & fn.text & ";" & fn.to_type & ";"
            Else
                rtn = rtn & fn.text & ";" & fn.to_type & ";"
            End If
        Next fn
        ' Flushes the last group; with no funcs, this writes a second empty line.
        PrintLine(x, rtn)


        lastcol = ""
        rtn = ""
        PrintLine(x, rtn)
        ' Grouped the same way as the func lines, but each entry adds only its text.
        For Each cst As AQTCfgConst In dbgroup.consts
            If cst.coltype <> lastcol Then
                If lastcol <> "" Then
                    PrintLine(x, rtn)
                End If
                lastcol = cst.coltype
                rtn = "const;" & cst.coltype & IIf(cst.exactmatch, "*", "") & ";" & cst.text & ";"
            Else
                rtn = rtn & cst.text & ";"
            End If
        Next cst
        PrintLine(x, rtn)

        lastcol = ""
        rtn = ""
        PrintLine(x, rtn)
        ' Only column types that came from the config are written back. Length and scale support
        ' are written as y or n, and the record has no trailing semicolon.
        For Each ct As ODBC_ColType In dbgroup.ODBC_ColTypes
            If ct.from_cfg Then
                rtn = "type;" & ct.Name & ";" & IIf(ct.has_length, "y", "n") & ";" & IIf(ct.has_scale, "y", "n") & ";" & ct.dtype
                PrintLine(x, rtn)
            End If
        Next ct

        lastcol = ""
        rtn = ""
        PrintLine(x, rtn)
        Dim tmp As AQTCfgListQuery
        ' menuset is reused here as the counter, and tlist is read from index 1 to tlist_count.
        For menuset = 1 To dbgroup.tlist_count
            tmp = dbgroup.tlist(menuset)
            rtn = "tablist;" & tmp.title & ";" & tmp.sql & ";"
            PrintLine(x, rtn)
        Next menuset

        rtn = ""
        PrintLine(x, rtn)

        For Each objtyp As AQTCfgObjectTypes In dbgroup.object_types
            If objtyp.Desc <> "" Then
                rtn = "obj;" & objtyp.Desc & ";" & objtyp.type & ";"
                PrintLine(x, rtn)
            End If
        Next objtyp
        rtn = ""
        PrintLine(x, rtn)

        For Each objxref As AQTCfgObjectXref In dbgroup.object_xref
            If objxref.colno > 0 Then
                rtn = "objxref;" & menuset & ";" & objxref.colno & ";"
                ' Each non-empty test value is written as testval=objtype, checking slots 1 to 12.
                For i = 1 To 12
                    If objxref.testval(i) <> "" Then
                        rtn = rtn & objxref.testval(i) & "=" & objxref.objtype(i) & ";"
                    End If
                Next i
                PrintLine(x, rtn)
            End If
        Next objxref

        ' The DB2 tool settings are written only for a database whose aqt_type is "D", and each
        ' only when it is non-empty.
        If db.aqt_type = "D" Then
            rtn = ""
            PrintLine(x, rtn)
            If dbgroup.db2advis <> "" Then
                rtn = "db2advis;" & dbgroup.db2advis & ";"
                PrintLine(x, rtn)
            End If
            If dbgroup.db2exfmt <> "" Then
                rtn = "db2exfmt;" & dbgroup.db2exfmt & ";"
                PrintLine(x, rtn)
            End If
        End If

        rec_type = "sysquery;"
        ' A sysquery line is written only when the setting converts to True, so a zero value
        ' writes nothing.
        If dbgroup.fktab_query Then
            rtn = rec_type & "fk;" & dbgroup.fktab_query & ";"
            PrintLine(x, rtn)
        End If
        If dbgroup.deptab_query Then
            rtn = rec_type & "dep;" & dbgroup.deptab_query & ";"
            PrintLine(x, rtn)
        End If

        FileClose(x)
        MsgBox("Config file save to file " & filename)
        ' changeconfig is cleared only after the file has closed without error; the L2 path leaves
        ' it unchanged.
        changeconfig = False
        Exit Sub
L2:
        FileClose(x)
        MsgBox("Error writing file " & filename & vbNewLine & Err.Description)
    End Sub

    Private Sub xgMenu1_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgMenu1.CurrentRowChanged
        On Error GoTo L0
        Dim existed As Boolean

        If LoadingxgMenu1 Then
            Exit Sub
        End If

        ' Returns when the first row has no caption value.
        If CType(xgMenu1.DataRows(0), CellRow).Cells(0).Value Is Nothing Then
            Exit Sub
        End If

        If xgMenu1.CurrentRow Is Nothing Then
            Exit Sub
        End If

        ' Putting the query number into txtqueryno fires txtqueryno_TextChanged, which loads that
        ' query's details.
        txtqueryno.Text = CType(xgMenu1.DataRows(xgMenu1.DataRows.IndexOf(xgMenu1.CurrentRow)), CellRow).Cells(1).Value.ToString
        ' changeconfig is saved here and restored at the end, so the loading done by this handler
        ' leaves the unsaved-changes flag as it was.
        existed = changeconfig
        dataload = True
        ' The Tag is the AQTCfgObjTree attached to the row by load_data.
        objtree = CType(xgMenu1.CurrentRow.Tag, AQTCfgObjTree)

        ' Menu2 rows come from the list set whose number equals this row's showmenu. When none
        ' exists, the handler returns and the menu2 grid keeps the previous set's rows.
        Dim q As AQTCfgObjList = dbgroup.FindObjList(objtree.showmenu)
        If q Is Nothing Then
            dataload = False
            Exit Sub
        End If
        frmmenu2.Text = "Menu2 entries for menu set " & CStr(objtree.showmenu)
        txt2title.Text = q.header

        LoadingxgMenu2 = True
        xgMenu2.DataRows.Clear()
        For Each lst As AQTCfgObjListEntry In q.ObjListEntry
            Dim datarow As DataRow = xgMenu2.DataRows.AddNew
            CType(datarow, CellRow).Cells(0).Value = lst.title
            CType(datarow, CellRow).Cells(1).Value = IIf(lst.query = 0, "", lst.query.ToString)
            CType(datarow, CellRow).Cells(2).Value = lst.objtype
            CType(datarow, CellRow).Cells(3).Value = lst.ShowIf
            CType(datarow, CellRow).Cells(4).Value = lst.chartname
            CType(datarow, CellRow).EndEdit()
            datarow = Nothing
        Next
        LoadingxgMenu2 = False

        ' The menu3 set is found by this row's type. Assigning SelectedItem fires
        ' cmbmenu3_SelectedIndexChanged, which fills the menu3 grid. If no combo item matches, the
        ' selection stays as it was.
        Dim dtl As AQTCfjObjDetail = dbgroup.FindObjDetail(objtree.type)

        For Each li As Object In cmbmenu3.Items
            Dim x As ListItemObj = CType(li, ListItemObj)
            If Object.Equals(x.Data, dtl) Then
                cmbmenu3.SelectedItem = li
            End If
        Next

        dataload = False
        changeconfig = existed
        Exit Sub
L0:
        Call err_msg_simple("sgmenu1_RowColChange", Err.Description, "")
    End Sub

    Private Sub xgMenu2_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgMenu2.CurrentRowChanged
        Try
            If LoadingxgMenu2 Then
                Exit Sub
            End If
            ' With no rows there is no current row to read, so the handler returns.
            If xgMenu2.DataRows.Count < 1 Then
                Exit Sub
            End If
            ' A blank query cell gives "", which txtqueryno_TextChanged rejects as non-numeric.
            txtqueryno.Text = CType(xgMenu2.DataRows(xgMenu2.DataRows.IndexOf(xgMenu2.CurrentRow)), CellRow).Cells(1).Value.ToString
        Catch ex As Exception
            err_msg_simple("dbaconfig > xgMenu2_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub xgMenu3_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgMenu3.CurrentRowChanged
        Try
            If LoadingxgMenu3 Then
                Exit Sub
            End If
            If xgMenu3.DataRows.Count < 1 Then
                Exit Sub
            End If

            txtqueryno.Text = CType(xgMenu3.DataRows(xgMenu3.DataRows.IndexOf(xgMenu3.CurrentRow)), CellRow).Cells(1).Value.ToString
        Catch ex As Exception
            err_msg_simple("dbaconfig > xgMenu3_CurrentRowChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub txtqueryno_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtqueryno.TextChanged
        Dim q As ExSysQuery
        Dim qc As ExSysQueryCol

        Try
            Dim dataload1 As Boolean = dataload
            dataload = True

            If Not IsNumeric(txtqueryno.Text) Then Exit Sub
            ' Numbers below 1 are replaced with "1". The assignment fires this handler again,
            ' which then loads query 1; for example, "0" becomes "1".
            If CDbl(txtqueryno.Text) < 1 Then
                txtqueryno.Text = CStr(1)
                Exit Sub
            End If

            ' CShort fails for values above 32767, and the Catch reports the error.
            querynum = CShort(txtqueryno.Text)
            q = Get_System_Query(db, querynum)
            ' When no query is found, all detail fields keep their previous contents.
            If q IsNot Nothing Then
                txtqtype.Text = q.type
                txttitle.Text = q.label
                If db.aqt_type = "O" Then
                    txtsql.Text = amend_oracle_system_query(db, q.text)
                Else
                    txtsql.Text = q.text
                End If
                txtptype.Text = q.parm_type

                Dim i As Short
                ' At most twelve columns are shown. With num_cols 15, Items 1 to 12 are filled and
                ' the clearing loop from 16 to 12 runs zero times.
                For i = 1 To minI(q.num_cols, 12)
                    qc = q.cols.Item(i)
                    txtcoltitle.Item(i).Text = qc.title
                    txtcollen.Item(i).Text = IIf(qc.length = 0, "", qc.length)
                Next i
                ' With num_cols 4, slots 5 to 12 are blanked.
                For i = q.num_cols + 1 To 12
                    txtcoltitle.Item(i).Text = ""
                    txtcollen.Item(i).Text = ""
                Next i
            End If
            dataload = dataload1
        Catch ex As Exception
            err_msg_simple("dbaconfig > TextChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub menreload_Click(sender As Object, e As EventArgs) Handles menreload.Click
        Try
            ' Reinitialises the group, reads it again from db.inifile, redraws this form and
            ' refreshes db.f. Any error is ignored without a message.
            db.db_group.init()
            load_system_info(db.db_group, db.inifile)
            load_data()
            db.f.do_refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub menedit_Click(sender As Object, e As EventArgs) Handles menedit.Click
        Try
            ' Passes the database's config file path to edit_file; any error is ignored.
            edit_file(db.inifile, Nothing)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Redraws the menu1 grid and the menu3 combo from dbgroup, then selects the first row so the
    ''' linked grids and query fields follow.
    ''' </summary>
    Public Sub load_data()
        Me.Text = "View Config file (" & db.db_group.inifile & ")"

        LoadingxgMenu1 = True
        xgMenu1.DataRows.Clear()
        For Each tree As AQTCfgObjTree In dbgroup.ObjTree
            Dim datarow As DataRow = xgMenu1.DataRows.AddNew
            CType(datarow, CellRow).Cells(0).Value = tree.title
            ' Zero query and showmenu values are shown as blank cells.
            CType(datarow, CellRow).Cells(1).Value = IIf(tree.query = 0, "", tree.query).ToString
            CType(datarow, CellRow).Cells(2).Value = IIf(tree.showmenu = 0, "", tree.showmenu).ToString
            CType(datarow, CellRow).Cells(3).Value = tree.type.ToString
            CType(datarow, CellRow).Cells(4).Value = tree.Schema.ToString
            CType(datarow, CellRow).Cells(5).Value = tree.ShowIf.ToString
            ' The Tag carries the tree object that xgMenu1_CurrentRowChanged reads back.
            datarow.Tag = tree
            CType(datarow, CellRow).EndEdit()
            datarow = Nothing
        Next
        LoadingxgMenu1 = False

        cmbmenu3.Items.Clear()
        For Each dtl As AQTCfjObjDetail In dbgroup.ObjDetails
            ' Sets with an empty header are not added to the combo, so a menu1 row whose type maps
            ' to one leaves the combo selection unchanged.
            If dtl.header <> "" Then
                Dim li As New ListItemObj(dtl.header, dtl)
                cmbmenu3.Items.Add(li)
            End If
        Next
        ' The current row is cleared first, so selecting row 0 counts as a change even when row 0
        ' was already current, and the whole cascade runs again.
        xgMenu1.CurrentRow = Nothing
        txtqueryno.Text = ""
        If xgMenu1.DataRows.Count > 0 Then xgMenu1.CurrentRow = xgMenu1.DataRows(0)
    End Sub

End Class
