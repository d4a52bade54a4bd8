' Lets the user define or edit a join between two query tables by pairing columns row by row in
' the xgjoin grid, whose five cells hold from column, to column, operator, left function and right
' function. Load prepares the form for one of three joinmode values ("n", "a", "m") and fills the
' table combos and grid. Picking a table fills a column list; picking a list entry writes the
' column name and its QTabCol tag into the current grid row and records its type in fromtype or
' totype. When a "same" option is checked, that type filters the opposite list. OK copies the grid
' into passjoin through set_join_details, sets dbajoin_return and closes.
Imports Xceed.Grid

Friend Class dbajoin
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Grid row most recently loaded into the operator and function combos by setcol; cleared when
    ''' the from table changes.
    ''' </summary>
    Private selcol As DataRow
    ''' <summary>
    ''' Column types of the last from and to columns chosen. Each one filters the opposite column
    ''' list when that list's "same" option is checked, so an empty value leaves that list empty.
    ''' </summary>
    Private fromtype, totype As String
    Public fgui As dbagui

    ''' <summary>
    ''' passjoin is created in Load for modes "n" and "a" but must already be set by the caller for
    ''' "m"; passtabfrom and passtabto are read only in mode "a".
    ''' </summary>
    Public passjoin As QJoin, passtabfrom, passtabto As QTab
    ''' <summary>
    ''' "n", "a" or "m"; selects the Load path, whether OK adds the join to QB, and whether
    ''' joinsource is forced to "def".
    ''' </summary>
    Public joinmode As String

    Public QB As aqtQB
    ''' <summary>
    ''' Tables currently chosen in the from and to combos; set_join_details writes them into
    ''' passjoin as Table1 and Table2.
    ''' </summary>
    Private table1_selected, table2_selected As QTab
    Public db As AQTDatabase
    Public optsql_sortcols As Boolean

    ''' <summary>
    ''' Rebuilds the to-column list from table2_selected. With optshowto_all every column is listed;
    ''' otherwise only columns whose coltype equals fromtype, so a from column of type X limits the
    ''' list to type X columns.
    ''' </summary>
    Sub build_tocols()
        Dim showit As Boolean
        Dim tc As QTabCol

        On Error GoTo err_trap

        lsttabto.Items.Clear()
        If table2_selected Is Nothing Then Exit Sub

        For Each tc In table2_selected.Cols
            showit = False
            If optshowto_all.Checked Then
                showit = True
            Else
                ' The length test stops an unset fromtype from matching columns whose coltype is
                ' also empty.
                If Len(fromtype) > 0 And tc.coltype = fromtype Then
                    showit = True
                End If
            End If

            If showit Then lsttabto.Items.Add(New ListItemObj(tc.Colname, tc))
        Next tc
        Exit Sub
err_trap:
        err_msg_simple("build_tocols", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Mirror of build_tocols for the from list, filtering table1_selected's columns by totype
    ''' unless optshowfrom_all is checked.
    ''' </summary>
    Sub build_fromcols()
        Dim showit As Boolean
        Dim tc As QTabCol
        On Error GoTo err_trap
        lsttabfrom.Items.Clear()
        If table1_selected Is Nothing Then Exit Sub

        For Each tc In table1_selected.Cols
            showit = False
            If optshowfrom_all.Checked Then
                showit = True
            Else
                If Len(totype) > 0 And tc.coltype = totype Then
                    showit = True
                End If
            End If

            If showit Then lsttabfrom.Items.Add(New ListItemObj(tc.Colname, tc))
        Next tc
        Exit Sub
err_trap:
        err_msg_simple("build_fromcols", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Enables OK as soon as any grid row has both a from and a to column; rows with only functions
    ''' or an operator do not count.
    ''' </summary>
    Sub check_joinok()
        Dim r As DataRow
        On Error GoTo err_trap

        For Each r In xgjoin.DataRows
            If r.Cells(0).Value <> "" And r.Cells(1).Value <> "" Then
                ' Leaves the loop at the first complete row, skipping the disabling code below.
                GoTo go_on
            End If
        Next r
        ' Reached only when no row has both columns, so neither OK nor Remember Join can be used.
        comok.Enabled = False
        comudj.Enabled = False
        Exit Sub
go_on:
        comok.Enabled = True
        ' Remember Join stays off when there is no fgui, or for a modified join whose source is
        ' not "def".
        comudj.Enabled = Not fgui Is Nothing And (joinmode <> "m" OrElse passjoin.joinsource = "def")
        Exit Sub
err_trap:
        err_msg_simple("check_joinok", Err.Description, "")
    End Sub


    ''' <summary>
    ''' Reads the QTabCol tags of a grid row, taking totype from cell 1 and then fromtype from cell
    ''' 0. The status line then shows the last tag read, which is the from column when cell 0 has
    ''' one.
    ''' </summary>
    Private Sub set_type1(ByVal r As Row)
        Dim tc As QTabCol
        Dim row As DataRow

        On Error GoTo err_trap
        If r Is Nothing Then Exit Sub
        If TypeOf r Is DataRow Then
            row = CType(r, DataRow)
            If TypeOf (row.Cells(1).Tag) Is QTabCol Then
                tc = CType(row.Cells(1).Tag, QTabCol)
                If tc Is Nothing Then
                    seterr("st1")
                    Exit Sub
                End If
                totype = tc.coltype
            End If
            If TypeOf (row.Cells(0).Tag) Is QTabCol Then
                tc = CType(row.Cells(0).Tag, QTabCol)
                If tc Is Nothing Then
                    seterr("st2")
                    Exit Sub
                End If
                fromtype = tc.coltype
            End If
            show_col_info(statcol, 0, 0, tc)
        End If
        Exit Sub
err_trap:
        err_msg_simple("set_type1", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Same as set_type1 but reads cell 0 before cell 1, so the status line ends on the to column
    ''' when one is tagged. Callers run set_type1 and then set_type2, leaving both types set from
    ''' the first row.
    ''' </summary>
    Private Sub set_type2(ByRef r As Row)
        Dim t As QTabCol
        Dim d As DataRow
        On Error GoTo err_trap
        If r Is Nothing Then Exit Sub
        If TypeOf r Is DataRow Then
            d = CType(r, DataRow)
            If TypeOf d.Cells(0).Tag Is QTabCol Then
                t = CType(d.Cells(0).Tag, QTabCol)
                If t Is Nothing Then
                    seterr("st3")
                    Exit Sub
                End If
                fromtype = t.coltype
            End If
            If TypeOf d.Cells(1).Tag Is QTabCol Then
                t = CType(d.Cells(1).Tag, QTabCol)
                If t Is Nothing Then
                    seterr("st4")
                    Exit Sub
                End If
                totype = t.coltype
            End If

            show_col_info(statcol, 0, 0, t)
        End If

        Exit Sub
err_trap:
        err_msg_simple("set_type2", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Changing the from table clears selcol. In mode "n" it also rebuilds the to-table combo with
    ''' the new from table as the last argument, selects its first entry and calls that combo's
    ''' handler directly so table2_selected and the to list stay in step.
    ''' </summary>
    Private Sub cmbfromtab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbfromtab.SelectedIndexChanged
        Dim l As ListItemObj
        On Error GoTo err_trap
        selcol = Nothing
        l = CType(cmbfromtab.SelectedItem, ListItemObj)
        table1_selected = CType(l.Data, QTab)

        If joinmode = "n" Then
            build_tab_combobox(cmbtotab, QB.QTabs, Nothing, table1_selected)
            lsttabto.Items.Clear()
            If cmbtotab.Items.Count > 0 Then
                cmbtotab.SelectedIndex = 0
                cmbtotab_SelectedIndexChanged(cmbtotab, New System.EventArgs())
            End If
        End If
        ' Runs in every mode, so the from list always matches the newly selected table.
        build_fromcols()

        Exit Sub
err_trap:
        MsgBox("Error at cmbfromtab_click: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Sends typed text through the selection handler so free-typed functions also reach the grid.
    ''' </summary>
    Private Sub cmblfunc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmblfunc.TextChanged
        cmblfunc_SelectedIndexChanged(cmblfunc, New System.EventArgs())
    End Sub

    Private Sub cmblfunc_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmblfunc.SelectedIndexChanged
        Dim r As DataRow
        On Error Resume Next
        If xgjoin.CurrentRow Is Nothing Then Exit Sub
        If Not TypeOf xgjoin.CurrentRow Is DataRow Then Exit Sub
        r = CType(xgjoin.CurrentRow, DataRow)
        ' Cell 3 is the LFunc column set up in Load.
        r.Cells(3).Value = cmblfunc.Text
    End Sub

    Private Sub cmblfunc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmblfunc.Enter
        ' The left-function list is rebuilt each time the combo gains focus, using the current
        ' fromtype and keeping the text already typed.
        build_func_combobox(db, cmblfunc, fromtype, False, cmblfunc.Text, False)
    End Sub

    ''' <summary>
    ''' Routes typed operators to the grid the same way as the function combos.
    ''' </summary>
    Private Sub cmbop_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbop.TextChanged
        cmbop_SelectedIndexChanged(cmbop, New System.EventArgs())
    End Sub

    Private Sub cmbop_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbop.SelectedIndexChanged
        Dim r As DataRow
        On Error Resume Next
        If xgjoin.CurrentRow Is Nothing Then Exit Sub
        If Not TypeOf xgjoin.CurrentRow Is DataRow Then Exit Sub
        r = CType(xgjoin.CurrentRow, DataRow)
        ' Cell 2 is the Op column; a blank value becomes "=" in set_join_details.
        r.Cells(2).Value = cmbop.Text
    End Sub

    Private Sub cmbrfunc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbrfunc.TextChanged
        cmbrfunc_SelectedIndexChanged(cmbrfunc, New System.EventArgs())
    End Sub
    Private Sub cmbrfunc_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbrfunc.SelectedIndexChanged
        Dim r As DataRow
        On Error Resume Next
        If xgjoin.CurrentRow Is Nothing Then Exit Sub
        If Not TypeOf xgjoin.CurrentRow Is DataRow Then Exit Sub
        r = CType(xgjoin.CurrentRow, DataRow)
        r.Cells(4).Value = cmbrfunc.Text
    End Sub

    Private Sub cmbrfunc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbrfunc.Enter
        ' The right-function list is built for totype, the type of the last to column chosen.
        build_func_combobox(db, cmbrfunc, totype, False, cmbrfunc.Text, False)
    End Sub

    Private Sub cmbtotab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbtotab.SelectedIndexChanged
        Dim l As ListItemObj

        On Error GoTo err_trap
        ' Guards against events raised while the combo is being cleared or refilled.
        If cmbtotab.SelectedIndex < 0 Then Exit Sub

        l = CType(cmbtotab.SelectedItem, ListItemObj)
        table2_selected = CType(l.Data, QTab)

        build_tocols()
        Exit Sub
err_trap:
        MsgBox("Error at cmbtotab_click: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Appends a committed blank row and makes the last row current, which fires
    ''' xgjoin_CurrentRowChanged for it.
    ''' </summary>
    Private Sub comanother_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comanother.Click

        Dim r As DataRow
        r = xgjoin.DataRows.AddNew
        r.EndEdit()
        xgjoin.CurrentRow = CType(lastrow(xgjoin), Row)
    End Sub

    ''' <summary>
    ''' Replaces the grid with one row per from column that has a same-named to column. Exit For
    ''' keeps only the first match, so from columns ID and NAME against to columns ID and CODE give
    ''' a single row pairing ID with ID.
    ''' </summary>
    Private Sub comauto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comauto.Click

        Dim t1, t2 As QTabCol
        Dim r As DataRow
        Dim i As Short

        On Error GoTo err_trap
        If table1_selected Is Nothing Or table2_selected Is Nothing Then Exit Sub

        xgjoin.DataRows.Clear()
        For Each t1 In table1_selected.Cols
            For Each t2 In table2_selected.Cols
                If t1.Colname = t2.Colname Then
                    r = xgjoin.DataRows.AddNew
                    r.Cells(0).Value = t1.Colname
                    r.Cells(1).Value = t2.Colname
                    r.Cells(0).Tag = t1
                    r.Cells(1).Tag = t2
                    ' Leaving the operator blank lets set_join_details default it to "=".
                    r.Cells(2).Value = "" 'default to =
                    r.Cells(3).Value = ""
                    r.Cells(4).Value = ""
                    r.EndEdit()
                    r = Nothing
                    Exit For
                End If
            Next t2
        Next t1

        If xgjoin.DataRows.Count > 0 Then
            set_type1(xgjoin.DataRows(0))
        End If

        If xgjoin.DataRows.Count > 0 Then
            set_type2(xgjoin.DataRows(0))
        End If

        ' When no names match, five blank rows are added so the grid still has rows to fill.
        If xgjoin.DataRows.Count = 0 Then
            For i = 1 To 5
                xgjoin.DataRows.AddNew().EndEdit()
            Next i
        End If

        check_joinok()
        Exit Sub
err_trap:
        err_msg_simple("comauto", Err.Description, "")
    End Sub

    Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
        ' dbajoin_return tells the caller whether the dialog was accepted; Cancel leaves passjoin
        ' out of QB.
        dbajoin_return = False
        Me.Close()

    End Sub

    Private Sub comdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdelete.Click
        Dim i As Short
        Dim dr As DataRow

        If xgjoin.CurrentRow Is Nothing Then Exit Sub
        If Not TypeOf xgjoin.CurrentRow Is DataRow Then Exit Sub
        dr = CType(xgjoin.CurrentRow, DataRow)
        ' The last remaining row is blanked instead of removed so the grid always keeps a row to
        ' select; cells 0 to 4 match the five grid columns.
        If xgjoin.DataRows.Count = 1 Then
            'set them all to blank
            For i = 0 To 4
                dr.Cells(i).Value = ""
            Next i
        Else
            dr.Remove()
        End If
        'set join bu buttons to false (if it isn't in grid, it isn't in join)
        check_joinok()
    End Sub

    Private Sub comhelpjoin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelpjoin.Click
        dbajointype.ShowDialog()
    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click

        ' passjoin must be filled from the grid before it is added or the dialog closes.
        set_join_details()

        ' In modify mode the join is not added to QB again.
        If joinmode <> "m" Then
            QB.AddJoin(passjoin)
        End If
        dbajoin_return = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Copies the tables, join type and grid rows into passjoin. JoinCols is cleared and rebuilt,
    ''' so rows deleted from the grid drop out of the join.
    ''' </summary>
    Private Sub set_join_details()
        Dim jc As QJoinCol
        Dim r As DataRow

        On Error GoTo err_trap
        passjoin.Table1 = table1_selected
        passjoin.Table2 = table2_selected

        ' jtype_tochar turns the checked option's index into the stored join type; Load maps it
        ' back with jtype_toint.
        If optjtype_0.Checked Then passjoin.jointype = jtype_tochar(0)
        If optjtype_1.Checked Then passjoin.jointype = jtype_tochar(1)
        If optjtype_2.Checked Then passjoin.jointype = jtype_tochar(2)
        If optjtype_3.Checked Then passjoin.jointype = jtype_tochar(3)

        passjoin.JoinCols.Clear()
        For Each r In xgjoin.DataRows
            ' A row is kept if any of from column, to column, LFunc or RFunc is filled; a row with
            ' only an operator is skipped.
            If r.Cells(0).Value <> "" Or r.Cells(3).Value <> "" Or r.Cells(1).Value <> "" Or r.Cells(4).Value <> "" Then
                jc = passjoin.AddJoinCol()
                ' The tags hold the QTabCol objects chosen from the lists; a row with only
                ' functions has no tag here.
                jc.TabCol1 = CType(r.Cells(0).Tag, QTabCol)
                jc.TabCol2 = CType(r.Cells(1).Tag, QTabCol)
                jc.Func1 = CStr(r.Cells(3).Value)
                jc.Func2 = CStr(r.Cells(4).Value)
                jc.JoinOp = CStr(r.Cells(2).Value)
                If jc.JoinOp = "" Then jc.JoinOp = "="
            End If
        Next r

        ' New and auto joins are marked "def"; a modified join keeps its existing joinsource,
        ' which also decides whether Remember Join is offered.
        If joinmode <> "m" Then passjoin.joinsource = "def"
        Exit Sub
err_trap:
        err_msg_simple("set_join_details", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Saves the current grid into passjoin and stores it through sql_save_join without closing the
    ''' form.
    ''' </summary>
    Private Sub comudj_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comudj.Click
        set_join_details()
        sql_save_join(db, passjoin)
    End Sub

    Private Sub dbajoin_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave


    End Sub

    Private Sub dbajoin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Short


        On Error GoTo err_trap
        initialise_form(Me, False)

        window_setpos_simple(Me, 1, 3, "", False, False, 0, 0, 0, 0, False, False)

        ' Mode "a" shows frame3, hides frame1 and asks the user to pick the joined table only when
        ' an fgui is attached.
        If joinmode = "a" Then
            frame3.Visible = True
            frame1.Visible = False
            If Not fgui Is Nothing Then
                MsgBox("You must now select which table joins to " & passtabfrom.TabName)
            End If
        End If
        load_ops_list(cmbop, False)
        If db.aqt_type = "I" Then
            'can't do an outer join on Informix
            optjtype_3.Enabled = False
        End If
        Select Case joinmode
            Case "n"
                Text = "Add New Join"
            Case "a"
                Text = "Specify join condition to table " & passtabfrom.TabName
            Case "m"
                Text = "Modify Join"
        End Select
        ' Sets up passjoin and the table combos for each mode. "n" starts from the first table of
        ' QB.QTabs and leaves both combos editable; "a" fixes the to table; "m" locks both tables
        ' of the existing join.
        Select Case joinmode
            Case "n"
                passjoin = New QJoin
                passjoin.joinsource = "def"
                If QB.QTabs.Count > 0 Then
                    ' QB.QTabs is indexed from 1 here.
                    table1_selected = CType(QB.QTabs(1), QTab)
                End If
                build_tab_combobox(cmbfromtab, QB.QTabs, table1_selected, Nothing)
                cmbfromtab.Enabled = True
                cmbtotab.Enabled = True
            Case "a"
                passjoin = New QJoin
                passjoin.joinsource = "def"
                passjoin.Table1 = passtabfrom
                passjoin.Table2 = passtabto

                table1_selected = passtabfrom
                build_tab_combobox(cmbfromtab, QB.QTabs, passtabfrom, passtabto)
                build_tab_combobox(cmbtotab, QB.QTabs, passtabto, Nothing)
                cmbfromtab.Enabled = True
                cmbtotab.Enabled = False

            Case "m"
                table1_selected = passjoin.Table1
                table2_selected = passjoin.Table2
                build_tab_combobox(cmbfromtab, QB.QTabs, table1_selected, Nothing)
                build_tab_combobox(cmbtotab, QB.QTabs, table2_selected, table1_selected)
                cmbfromtab.Enabled = False
                cmbtotab.Enabled = False

        End Select

        grid_setup_xg(xgjoin, False, True, "simple")
        ' Creates the five grid columns whose indexes 0 to 4 are used throughout this form.
        grid_setcols_xg(xgjoin, "Column,Joins to,Op,LFunc,Rfunc", "150,150", False, "", "t,t,f,f,f", "", True, "", False, "")
        With xgjoin
            ' The grid is read-only, so values reach cells only through the column lists and
            ' combos.
            .ReadOnly = True
            .RowSelectorPane.Visible = True
        End With
        Dim jc As QJoinCol
        If joinmode = "m" Then
            ' Preset here, but check_joinok below recalculates it with the same joinsource rule.
            comudj.Enabled = passjoin.joinsource = "def"
            xgjoin.DataRows.Clear()
            ' Each existing join column becomes one grid row. Its QTabCol objects go into the tags
            ' so set_join_details can rebuild the join without looking columns up by name.
            For Each jc In passjoin.JoinCols
                Dim r As DataRow
                r = xgjoin.DataRows.AddNew
                If Not jc.TabCol1 Is Nothing Then
                    r.Cells(0).Value = jc.TabCol1.Colname
                Else
                    r.Cells(0).Value = Nothing
                End If
                If Not jc.TabCol2 Is Nothing Then
                    r.Cells(1).Value = jc.TabCol2.Colname
                Else
                    r.Cells(1).Value = Nothing
                End If

                r.Cells(0).Tag = jc.TabCol1
                r.Cells(1).Tag = jc.TabCol2

                r.Cells(2).Value = jc.JoinOp
                r.Cells(3).Value = jc.Func1
                r.Cells(4).Value = jc.Func2
                r.EndEdit()
                r = Nothing
            Next jc
            If xgjoin.DataRows.Count > 0 Then
                set_type1(xgjoin.DataRows(0))
            End If

            If xgjoin.DataRows.Count > 0 Then
                set_type2(xgjoin.DataRows(0))
            End If

        Else
            'new or auto
            For i = 1 To 5
                xgjoin.DataRows.AddNew().EndEdit()

            Next i
        End If

        check_joinok()

        If joinmode = "m" Then
            ' Restores the join-type option from passjoin.jointype; only modify mode has a stored
            ' type to show.
            Select Case jtype_toint(passjoin.jointype)
                Case 0
                    optjtype_0.Checked = True
                Case 1
                    optjtype_1.Checked = True
                Case 2
                    optjtype_2.Checked = True
                Case 3
                    optjtype_3.Checked = True
            End Select
        End If

        ' Loads the first row's operator and functions into the combos.
        If xgjoin.DataRows.Count > 0 Then
            setcol(xgjoin.DataRows(0))
        End If


        Exit Sub

err_trap:
        MsgBox("Error in dbajoin_load: " & Err.Description)

    End Sub

    Private Sub dbajoin_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the window position with the same 1 and 3 arguments used to restore it in Load.
        window_savepos_simple(Me, 1, 3, False, 0, 0)
    End Sub

    ''' <summary>
    ''' fromtype is reset first, so any early exit leaves the to list unfiltered by a stale type.
    ''' </summary>
    Private Sub lsttabfrom_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsttabfrom.SelectedIndexChanged
        Dim a As ListItemObj
        Dim r As DataRow
        Dim t As QTabCol
        On Error GoTo err_trap
        fromtype = ""
        If xgjoin.CurrentRow Is Nothing Then Exit Sub
        If Not TypeOf xgjoin.CurrentRow Is DataRow Then Exit Sub
        r = CType(xgjoin.CurrentRow, DataRow)
        If lsttabfrom.SelectedIndex < 0 Then Exit Sub
        a = CType(lsttabfrom.SelectedItem, ListItemObj)

        t = CType(a.Data, QTabCol)

        ' Writes the picked column into cell 0 of the current row, keeping the QTabCol in the tag
        ' for set_join_details.
        r.Cells(0).Value = t.Colname
        r.Cells(0).Tag = t
        show_col_info(statcol, 0, 0, t)

        fromtype = t.coltype
        frame1.Enabled = True

        ' In "same" mode the to list is narrowed to columns of the new from type.
        If optshowto_same.Checked Then build_tocols()

        check_joinok()
        Exit Sub
err_trap:
        err_msg_simple("lsttabfrom", Err.Description, "")
    End Sub

    Private Sub lsttabto_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsttabto.SelectedIndexChanged
        Dim a As ListItemObj
        Dim r As DataRow
        Dim t As QTabCol

        On Error GoTo err_trap
        If lsttabto.SelectedIndex < 0 Then Exit Sub
        If xgjoin.CurrentRow Is Nothing Then Exit Sub
        If Not TypeOf xgjoin.CurrentRow Is DataRow Then Exit Sub
        r = CType(xgjoin.CurrentRow, DataRow)

        a = CType(lsttabto.SelectedItem, ListItemObj)

        If a Is Nothing Then
            seterr("lto1")
            Exit Sub
        End If

        t = CType(a.Data, QTabCol)

        r.Cells(1).Value = t.Colname
        r.Cells(1).Tag = t
        ' Rebuilds the right-function list for the picked column's type straight away.
        build_func_combobox(db, cmbrfunc, t.coltype, False, "", False)

        frame3.Enabled = True
        show_col_info(statcol, 0, 0, t)
        check_joinok()

        frame3.Enabled = True

        ' Set after check_joinok, which does not read it; build_fromcols below needs it.
        totype = t.coltype

        If optshowfrom_same.Checked Then
            build_fromcols()
        End If
        Exit Sub
err_trap:
        err_msg_simple("lsttabto", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Both radio buttons raise this event on every switch, and only the newly checked one rebuilds
    ''' the list, so it is built once.
    ''' </summary>
    Private Sub optshowto_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optshowto_all.CheckedChanged, optshowto_same.CheckedChanged
        If eventSender.Checked Then build_tocols()
    End Sub

    ''' <summary>
    ''' Same pattern as optshowto_CheckedChanged, for the from list.
    ''' </summary>
    Private Sub optshowfrom_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If eventSender.Checked Then build_fromcols()
    End Sub

    Private Sub unused_txtfromcol_Click(ByRef index As Short)
    End Sub
    ''' <summary>
    ''' Remembers the row in selcol and shows its operator and functions in the combos. Setting Text
    ''' raises the combos' TextChanged handlers, which write the text back into the current row's
    ''' cells 2 to 4.
    ''' </summary>
    Sub setcol(ByRef r As Row)
        Dim dr As DataRow
        If r Is Nothing Then Exit Sub
        If Not TypeOf r Is DataRow Then Exit Sub
        dr = CType(r, DataRow)
        selcol = dr
        cmbop.Text = CStr(dr.Cells(2).Value)
        cmblfunc.Text = CStr(dr.Cells(3).Value)
        cmbrfunc.Text = CStr(dr.Cells(4).Value)
    End Sub

    Private Sub unused_txttocol_Click(ByRef index As Short)
    End Sub
    ''' <summary>
    ''' Error codes are traced only when dbug is set; otherwise they are dropped.
    ''' </summary>
    Private Sub seterr(ByVal errcode As String)
        If dbug Then
            mod_trace("dbajoin hit exception " & errcode, "", "", "", "", "", "", "", "")
        End If
    End Sub

    Private Sub dbajoin_MdiChildActivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MdiChildActivate

    End Sub

    ''' <summary>
    ''' Moving to another row loads its operator and functions, refreshes fromtype and totype from
    ''' its tags, and rebuilds the to list for its from type.
    ''' </summary>
    Private Sub xgjoin_CurrentRowChanged(sender As Object, e As EventArgs) Handles xgjoin.CurrentRowChanged
        setcol(xgjoin.CurrentRow)
        set_type1(xgjoin.CurrentRow)
        build_tocols()
    End Sub

    Private Sub comup_Click(sender As Object, e As EventArgs) Handles comup.Click
        swap_rows(xgjoin, xgjoin.CurrentRow, True)
    End Sub
    ''' <summary>
    ''' Swaps the values and tags of every column between a row and its neighbour above or below,
    ''' then makes the neighbour current so the selection follows the moved content. With rows A at
    ''' 0 and B at 1, moving row 1 up gives B at 0 and A at 1, with row 0 current.
    ''' </summary>
    Sub swap_rows(ByVal xg As GridControl, ByVal r As Row, ByVal moveup As Boolean)
        Dim row As DataRow, swaprow As DataRow, idx2 As Short, i As Short
        Dim v As String, t As Object
        If r Is Nothing Then Exit Sub
        If Not TypeOf r Is DataRow Then Exit Sub
        row = CType(r, DataRow)
        Dim mx As Short = CShort(xg.Columns.Count - 1)
        If moveup Then
            ' Nothing moves past the first or last row.
            If row.Index = 0 Then Exit Sub
            idx2 = row.Index - 1
        Else
            If row.Index >= xg.DataRows.Count - 1 Then Exit Sub
            idx2 = row.Index + 1
        End If
        swaprow = xg.DataRows(idx2)
        ' Moves involving a blank row are refused, so content is never swapped with an empty row.
        If xg_row_blank(swaprow) Then Exit Sub
        If xg_row_blank(row) Then Exit Sub
        For i = 0 To mx
            v = CStr(swaprow.Cells(i).Value)
            t = swaprow.Cells(i).Tag
            swaprow.Cells(i).Value = row.Cells(i).Value
            swaprow.Cells(i).Tag = row.Cells(i).Tag
            row.Cells(i).Value = v
            row.Cells(i).Tag = t
        Next i

        xg.CurrentRow = CType(swaprow, Row)

    End Sub
    Private Sub comdown_Click(sender As Object, e As EventArgs) Handles comdown.Click
        swap_rows(xgjoin, xgjoin.CurrentRow, False)
    End Sub
    ''' <summary>
    ''' True only when every cell value equals the empty string; the first non-empty cell returns
    ''' False.
    ''' </summary>
    Function xg_row_blank(ByVal dr As DataRow) As Boolean
        Dim c As Cell
        xg_row_blank = False
        For Each c In dr.Cells
            If c.Value <> "" Then Exit Function
        Next
        Return True
    End Function

    Private Sub dbajoin_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus

    End Sub
End Class
