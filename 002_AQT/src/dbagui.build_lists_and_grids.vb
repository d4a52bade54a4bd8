' Fills the query builder form's tables, joins, columns and column-list controls from the QB query
' model, and sets up the columns and editors of all seven grids. build_grids must run first: it
' exits once xgtabs has more than one column, and build_colgrid does nothing until xgcols has at
' least four. Each fill routine raises its own *_loading flag while it clears and re-adds rows,
' and tags every row or list item with the model object it shows. The form event handlers here ask
' about saving on close and tear down the tab windows and session after close. They also relayout
' on resize, and add a checked column to the query or exclude an unchecked one.
Option Strict Off
Option Explicit On

Imports Syncfusion.Diagram.Base
Imports Syncfusion.Windows.Forms.Diagram
Imports Xceed.Chart.Core
Imports Xceed.Editors
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Grid.Reporting
Imports Xceed.Chart
Imports Xceed.Chart.Standard
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Utils.Collections
Imports System.Security.Permissions
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports System.Data.Common


Partial Class dbagui
    Inherits System.Windows.Forms.Form





    ''' <summary>
    ''' Clears and refills the joins grid with one row per QJoin. Cells 0 and 2 hold the two table
    ''' correlations, cell 1 the first-side column of every join column, cell 3 the second side,
    ''' cell 4 the full join type and cell 5 the operator. Column texts are joined with a trailing
    ''' space, so pairs a=x and b=y show "a b " and "x y ".
    ''' </summary>
    Private Sub build_joinlist()
        ' build the join table from scratch
        On Error GoTo err_handler
        Dim j As QJoin
        Dim jc As QJoinCol
        Dim t As QTab
        Dim tabnames As String
        Dim collist As String
        Dim colname As String
        Dim drow As DataRow
        Dim jlen As Object

        ' Clears the selection and refreshes the join buttons before the rows go away; the flag is
        ' reset on both the normal and the error exit.
        xgjoins_loading = True
        selectedjoin = Nothing
        setjbut()
        xgjoins.DataRows.Clear()
        'create the rows
        For Each j In QB.QJoins
            drow = xgjoins.DataRows.AddNew

            drow.Tag = j
            ' A join with no table on a side shows an empty cell rather than failing on a null
            ' reference.
            If j.Table1 Is Nothing Then
                drow.Cells(0).Value = ""
            Else
                drow.Cells(0).Value = j.Table1.Correl
            End If
            If j.Table2 Is Nothing Then
                drow.Cells(2).Value = ""
            Else
                drow.Cells(2).Value = j.Table2.Correl
            End If

            tabnames = ""
            collist = ""
            For Each jc In j.JoinCols
                ' A side with a table column shows its name, merged with the side's function by
                ' replace_colon when a function is set. A side with no table column shows the
                ' function text alone.
                If jc.TabCol1 Is Nothing = False Then
                    colname = jc.TabCol1.Colname
                    If Len(jc.Func1) > 0 Then
                        colname = replace_colon(jc.Func1, colname)
                    End If
                Else
                    colname = jc.Func1
                End If
                tabnames = tabnames & colname & " "
                If jc.TabCol2 Is Nothing = False Then
                    colname = jc.TabCol2.Colname
                    If Len(jc.Func2) > 0 Then
                        colname = replace_colon(jc.Func2, colname)
                    End If
                Else
                    colname = jc.Func2
                End If
                collist = collist & colname & " "
            Next
            drow.Cells(1).Value = tabnames
            drow.Cells(3).Value = collist
            drow.Cells(4).Value = j.jointypefull
            ' Only the operator of the item at index 1 is shown, even when a join has several
            ' column pairs; a join with no columns leaves cell 5 empty.
            If j.JoinCols.Count > 0 Then
                jc = j.JoinCols(1)
                drow.Cells(5).Value = jc.JoinOp
            End If

            drow.EndEdit()
            drow = Nothing
        Next

        ' xgjoins_loading is still True here, so code that checks the flag treats this first-row
        ' selection as part of the load.
        If xgjoins.DataRows.Count > 0 Then
            xgjoins.CurrentRow = xgjoins.DataRows(0)
        End If
        xgjoins_loading = False
        Exit Sub
err_handler:
        err_msg_simple("build_joinlist", Err.Description, "")
        xgjoins_loading = False
    End Sub
    ''' <summary>
    ''' Rebuilds the tables grid. The table name and the WITH column list are read-only, and only
    ''' the correlation (cell 1) can be edited. It then shows the WITH buttons and column only for a
    ''' WITH query, and enables new joins only when there are at least two tables.
    ''' </summary>
    Private Sub build_tablist()
        Dim tab As QTab
        Dim drow As DataRow

        On Error GoTo err_handler
        xgtabs_loading = True
        xgtabs.DataRows.Clear()
        For Each tab In QB.QTabs
            drow = xgtabs.DataRows.AddNew
            drow.Cells(0).Value = tab.TabName
            drow.Cells(0).ReadOnly = True
            drow.Cells(1).Value = tab.Correl
            drow.Cells(1).ReadOnly = False
            drow.Cells(2).Value = tab.WithColList
            drow.Cells(2).ReadOnly = True
            drow.Tag = tab
            drow.EndEdit()
            drow = Nothing
        Next
        xgtabs_loading = False
        comexpr.Enabled = False
        btneditwith.Visible = QB.IsWith
        btnresetwith.Visible = QB.IsWith
        xgtabs.Columns.Item(2).Visible = QB.IsWith

        comnewjoin.Enabled = QB.QTabs.Count > 1
        ' The current row is reset and set to the first row after xgtabs_loading is cleared,
        ' unlike build_joinlist, so this selection is not masked by the flag.
        xgtabs.CurrentRow = Nothing
        If xgtabs.DataRows.Count > 0 Then
            xgtabs.CurrentRow = xgtabs.DataRows(0)
        End If
        Exit Sub
err_handler:
        err_msg_simple("build_tablist", Err.Description, "")
        xgtabs_loading = False
    End Sub

    ''' <summary>
    ''' Finds the largest right edge and bottom edge over all table windows, skipping tables without
    ''' one, and moves bscroll to that point so it marks the needed extent. Windows at Left 10,
    ''' Width 200 and Left 300, Width 150 give maxright 450; with no windows bscroll goes to 0,0.
    ''' </summary>
    Public Sub SetCanvasSize()
        ' set canvas size to the minimum that contains all tabs
        Dim t As QTab
        Dim tabgui As dbaguitab
        Dim right, bottom As Integer
        Dim maxright, maxbottom As Integer
        On Error GoTo err_handler

        maxright = 0
        maxbottom = 0
        For Each t In QB.QTabs
            tabgui = t.guitab
            If Not tabgui Is Nothing Then
                right = tabgui.Left + tabgui.Width
                bottom = tabgui.Top + tabgui.Height
                If right > maxright Then maxright = right
                If bottom > maxbottom Then maxbottom = bottom
            End If
        Next
        bscroll.Left = maxright
        bscroll.Top = maxbottom
        Exit Sub
err_handler:
        err_msg_simple("SetCanvasSize", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Rebuilds the columns grid from QB.QColsSorted. It remembers the model column of the current
    ''' row, refills the grid, sorts on Seq and restores that row by matching Tag. It then calls the
    ''' current-row handler directly once the loading flag is off.
    ''' </summary>
    Public Sub build_colgrid()
        Dim c As QCol
        Dim drow As DataRow
        Dim tc As QTabCol
        Dim w As QWhere
        Dim i As Short
        Dim dj As QJoin
        Dim tx As String
        Dim op As ComboBoxEditor
        Dim sortord As Short
        Dim savecol As QCol
        Dim arow As DataRow

        On Error GoTo err_handler

        ' Fewer than four columns means build_grids has not run yet, so the cell indexes used
        ' below would not exist.
        If xgcols.Columns.Count < 4 Then ' the columns have not yet been added
            Exit Sub
        End If

        xgcols_loading = True
        chkdistinct.Checked = QB.HasDistinctClause
        chkallclause.Checked = QB.HasAllClause
        sortord = 0

        ' The current row's QCol is saved before the rows are cleared, because the row objects are
        ' discarded and recreated.
        savecol = Nothing
        If xgcols.DataRows.Count > 0 And xgcols.CurrentRow Is Nothing = False Then
            savecol = xgcols.CurrentRow.Tag
        End If
        xgcols.DataRowTemplate.FitHeightToEditors = True
        xgcols.DataRows.Clear()
        For Each c In QB.QColsSorted
            ' add the column details to the grid
            sortord = sortord + 1
            tc = c.TabCol
            drow = xgcols.DataRows.AddNew
            drow.Tag = c
            If Not tc Is Nothing Then
                drow.Cells(2).Value = tc.coltypefull
                drow.Cells(3).Value = tc.coldesc
            Else
                drow.Cells(2).Value = ""
                drow.Cells(3).Value = ""
            End If
            drow.Cells(5).Value = c.asname
            If tc Is Nothing = False Then
                ' Table Id falls back to the table name only when the correlation is empty and the
                ' query has more than one table. With a single table and no correlation it stays
                ' blank.
                tx = tc.Tab.Correl
                If tx = "" And QB.QTabs.Count > 1 Then
                    tx = tc.Tab.TabName
                End If
                drow.Cells(0).Value = tx
                drow.Cells(1).Value = LCase(tc.Colname)
                ' The display name is blanked when the alias equals the column name ignoring case
                ' and no function is applied. For example, Colname "CUSTNO" with asname "custno"
                ' and no function shows nothing.
                If StrComp(tc.Colname, c.asname, vbTextCompare) = 0 And Len(c.Func) = 0 Then
                    drow.Cells(5).Value = ""
                End If
            Else
                drow.Cells(0).Value = ""
                drow.Cells(1).Value = ""
            End If
            drow.Cells(4).Value = c.Func
            ' A SortOrder above zero fills the Order By position and Asc/Desc; zero or less leaves
            ' both cells empty.
            If c.SortOrder > 0 Then
                drow.Cells(6).Value = CInt(c.SortOrder)
                If c.SortAsc Then
                    drow.Cells(7).Value = "Asc"
                Else
                    drow.Cells(7).Value = "Desc"
                End If
            Else
                drow.Cells(6).Value = Nothing
                drow.Cells(7).Value = Nothing
            End If
            ' Cell 8 is filled only for a GROUP BY query; build_grids hides that column otherwise.
            If QB.GroupBy Then
                If c.GroupOrder > 0 Then
                    drow.Cells(8).Value = CInt(c.GroupOrder)
                Else
                    drow.Cells(8).Value = Nothing
                End If
            End If
            drow.Cells(9).Value = c.ShowCol
            ' Seq takes ColOrder, overwriting the running count from the loop. This is the value
            ' the grid is sorted on after the load.
            sortord = c.ColOrder
            drow.Cells(10).Value = CInt(sortord)
            w = QB.GetWhere(tc)
            ' The where cells are filled only when both a where entry and a table column exist.
            ' Cell 11's Tag keeps the QWhere object, and cell 12 shows w.value1U(db, False).
            If w Is Nothing = False And tc Is Nothing = False Then
                drow.Cells(11).Value = w.op
                drow.Cells(11).Tag = w
                drow.Cells(12).Value = w.value1U(db, False)
            End If
            ' add gui to store the 'order by' info
            AddHandler drow.Cells(6).MouseDown, AddressOf xgcols_cell_mousedown
            AddHandler drow.Cells(7).MouseDown, AddressOf xgcols_cell_mousedown
            AddHandler drow.Cells(8).MouseDown, AddressOf xgcols_cell_mousedown
            For i = 1 To 8
                AddHandler drow.Cells(i).MouseEnter, AddressOf xgcols_cell_mouseenter
                AddHandler drow.Cells(i).MouseLeave, AddressOf xgcols_cell_mouseleave
            Next
            drow.EndEdit()
            drow = Nothing
        Next
        ' sort and refresh the screen
GetOut:
        xgcols.SortedColumns.Clear()
        ' "Seq" is the hidden column 10, so display order follows ColOrder rather than insertion
        ' order.
        xgcols.SortedColumns.Add("Seq")

        If Not savecol Is Nothing Then
            For Each arow In xgcols.DataRows
                If Object.Equals(arow.Tag, savecol) Then
                    xgcols.CurrentRow = arow
                    xgcols.CurrentRow.BringIntoView()
                    Exit For
                End If
            Next
        End If

        coledit = True
        col_set_updown()
        GridSetColWidth(xgcols, 0, False, -1, False, Nothing)
        xgcols_loading = False
        ' Called directly after the flag is cleared, so the dependent controls follow the restored
        ' or empty current row.
        Call xgcols_CurrentRowChanged(Nothing, Nothing)
        Exit Sub
err_handler:
        err_msg_simple("build_collist", Err.Description, "")
        GoTo GetOut

    End Sub
    ''' <summary>
    ''' Fills the checked list with the table's columns whose names pass matches_filter. Each check
    ''' box starts from insql, and each item wraps its QTabCol so lstcols_ItemCheck can get it back.
    ''' The loading flag makes that handler ignore the checks set here.
    ''' </summary>
    Public Sub build_tabcols_list(ByVal tab As QTab, Optional ByVal filter As String = "")

        Dim tc As QTabCol
        Dim li As ListItemObj
        On Error GoTo err_handler

        lstcols_loading = True
        lstcols.Items.Clear()
        For Each tc In tab.Cols
            If matches_filter(filter, tc.Colname) Then
                li = New ListItemObj(tc.Colname, tc)
                lstcols.Items.Add(li, tc.insql)
            End If
        Next
        lstcols_loading = False
        Exit Sub
err_handler:
        err_msg_simple("btl", Err.Description, "")

    End Sub

    ''' <summary>
    ''' One-time setup of the tables, joins, columns, where, union, union-columns and parameter
    ''' grids. The header order given to grid_setcols_xg fixes the cell indexes that the build_
    ''' routines write to.
    ''' </summary>
    Private Sub build_grids()
        Dim op As Xceed.Grid.Editors.ComboBoxEditor
        Dim i As Short
        Dim com1 As Xceed.Editors.WinComboBox

        On Error GoTo err_handler
        ' A second call exits at once because xgtabs already has its columns.
        If xgtabs.Columns.Count > 1 Then Exit Sub ' already been done
        grid_setup_xg(xgtabs, True, True, "simple")
        grid_setcols_xg(xgtabs, "Table Name,Table Id (click to amend),WITH column aliases", _
          "300,50,200", False, "s,s,s", "", "t,f,t", True, "", False, "")
        With xgtabs
            .Columns(0).Trimming = Drawing.StringTrimming.EllipsisCharacter
            .ReadOnly = False
            .RowSelectorPane.Visible = True
            .SingleClickEdit = True
        End With
        ' set some default properties
        With ColumnManagerRow1

            .AllowSort = False
            .AllowColumnReorder() = False
        End With
        ' joins grid
        grid_setup_xg(xgjoins, True, True, "simple")
        grid_setcols_xg(xgjoins, "From Table,From Cols,To Table,To Cols,Join Type,Op", _
          "60,100,60,100,80,40", _
          False, "", "", "t,t,t,t,f", True, "", False, "")
        With xgjoins
            .RowSelectorPane.Visible = True
            .Trimming = Drawing.StringTrimming.EllipsisCharacter
        End With
        ' set node drop downs
        com1 = New WinComboBox
        ' comb2 becomes the join-type editor on cell 4 of the joins row template. With free text
        ' off, only the four listed join types can be chosen, and a change goes to
        ' xgjoins_cmb_click.
        comb2.Width = 100
        comb2.AllowFreeText = False
        With xgjoin_drt
            .Trimming = Drawing.StringTrimming.EllipsisCharacter
            .Cells(4).CellEditorManager = New ComboBoxEditor(comb2)
            comb2.Items.Clear()
            comb2.Items.Add("Inner")
            comb2.Items.Add("Left Outer")
            comb2.Items.Add("Right Outer")
            comb2.Items.Add("Full Outer")
        End With
        ' set some default properties
        With ColumnManagerRow2

            .AllowSort = False
            .AllowColumnReorder() = False
        End With
        AddHandler comb2.SelectedIndexChanged, AddressOf xgjoins_cmb_click
        ' Columns grid
        grid_setup_xg(xgcols, True, True, "simple")
        ' These thirteen headers define indexes 0 to 12 as used by build_colgrid, for example 6
        ' Order By, 10 Seq and 12 Where Value.
        grid_setcols_xg(xgcols, _
          "Table Id,Column,Type,Desc,Function,Display Name,Order By,Asc/Desc,Group By,Show?,Seq,Where Op,Where Value", _
          "80,200,100,150,120,120,80,80,120,80", _
          False, "s,s,s,s,s,s,i,s,i,b,i", "", "", True, "", False, "")
        With xgcols
            If Not QB.GroupBy Then
                .Columns.Item(8).Visible() = False
            End If
            .RowSelectorPane.Visible = True
            .ReadOnly = False
            .SelectionMode = SelectionMode.None
            ' Columns 0 to 3 hold table metadata and stay read-only, and Type and Desc are hidden.
            ' Order By, Asc/Desc and Group By are also read-only here, and build_colgrid attaches
            ' mouse-down handlers to those cells instead.
            For i = 0 To 3
                .Columns.Item(i).ReadOnly = True
            Next
            .Columns.Item(2).Visible = False
            .Columns.Item(3).Visible = False
            .Columns.Item(10).Visible = False ' col seq
            .Columns(11).ReadOnly = False
            .Columns(12).ReadOnly = False
            For i = 6 To 8
                .Columns.Item(i).ReadOnly = True
            Next
            .AllowCellNavigation() = True
            .ScrollBars = ScrollBars.None
            .SingleClickEdit = True
        End With
        ' create the dropdown for asc-desc
        op = New Xceed.Grid.Editors.ComboBoxEditor
        With xgcols_drt
            .Cells(7).CellEditorManager = op
            op.Items.Clear()
            op.Items.Add("Asc")
            op.Items.Add("Desc")
            op.Items.Add("None")
        End With
        With ColumnManagerRow3
            .AllowSort = False
            .AllowColumnReorder() = False
        End With
        ' The where-operator editor allows free text, so operators beyond the nine listed can be
        ' typed.
        com1 = New WinComboBox
        com1.AllowFreeText = True
        With xgcols_drt
            .Cells(11).CellEditorManager = New ComboBoxEditor(com1)
            com1.Items.Clear()
            com1.Items.Add("=")
            com1.Items.Add("<>")
            com1.Items.Add("Contains")
            com1.Items.Add("Starts with")
            com1.Items.Add("Like")
            com1.Items.Add(">")
            com1.Items.Add(">=")
            com1.Items.Add("<")
            com1.Items.Add("<=")
        End With
        ' can add a footer to the columns grid - giving number of columns
        ' appears to blow up on re-run due to object exists?
        If xgcols.FixedFooterRows.Count = 0 Then
            xgcols_footer = New TextRow
            xgcols.FixedFooterRows.Add(xgcols_footer)
            xgcols_footer.BackColor = Color.LightCyan
            xgcols_footer.ForeColor = Color.DarkBlue
            xgcols_footer.CanBeCurrent = False
        Else
            xgcols_footer = CType(xgcols.FixedFooterRows(0), Xceed.Grid.TextRow)
        End If
        xgcols_footer.Visible = True
        ' where grid
        grid_setup_xg(xgwhere, True, True, "simple")
        grid_setcols_xg(xgwhere, _
          "Operator,(,Text,),Having,Seq,Disabled", _
          "80,30,400,30,30,30", False, "s,s,s,s,b,i,b", "", "", True, "", False, "")
        ' In the where grid every column up to Seq is read-only. Only Disabled (column 6) can be
        ' changed by the user, and Seq is hidden.
        Grid_Add_Numbers(xgwhere)
        With xgwhere
            .Columns(5).Visible = False
            .ReadOnly = False
            For i = 0 To 5
                .Columns.Item(i).ReadOnly = True
            Next
            .Columns(6).ReadOnly = False ' disabled - user change
            .SingleClickEdit = True
            .RowSelectorPane.Visible = True
            .AllowCellNavigation = True
            .ScrollBars = ScrollBars.Vertical
            .SelectionMode = SelectionMode.None ' stop highlight is focus an cell
        End With
        With xgw_cmr
            .AllowSort = False
            .AllowColumnReorder = False
        End With
        ' where grid
        If xgwhere.FixedFooterRows.Count = 0 Then
            xgwhere_footer = New Xceed.Grid.TextRow
            xgwhere.FixedFooterRows.Add(xgwhere_footer)
            xgwhere_footer.BackColor = Color.LightCyan
            xgwhere_footer.ForeColor = Color.DarkBlue
            xgwhere_footer.CanBeCurrent = False
        Else
            xgwhere_footer = CType(xgwhere.FixedFooterRows(0), Xceed.Grid.TextRow)
        End If
        xgwhere_footer.Visible = True
        ' union grid
        grid_setup_xg(xgunion, True, True, "simple")
        grid_setcols_xg(xgunion, _
          "Operator,(,Text,)", "80,30,400,30", False, "s,s,s,s", "", "", True, "", False, "")
        Grid_Add_Numbers(xgunion)
        With xgunion
            .ReadOnly = False
            For i = 1 To 3
                .Columns(i).ReadOnly = True
            Next

            .RowSelectorPane.Visible = True
            .AllowCellNavigation = True
            .ScrollBars = ScrollBars.Vertical
            .SelectionMode = SelectionMode.None ' stop highlight is focus an cell
        End With
        With cmrunion
            .AllowSort = False
            .AllowColumnReorder = False
        End With
        Dim combu As WinComboBox
        combu = New WinComboBox
        ' The union operator choices come from db.db_group.unionverbs passed through docase, so
        ' the list follows the connected database group. Value changes on the template go to
        ' xgunion_drt_CellValueChanged.
        With xgunion.DataRowTemplate
            .Cells(0).CellEditorManager = New ComboBoxEditor(combu)
            combu.Items.Clear()
            Dim u As String

            For Each u In db.db_group.unionverbs
                combu.Items.Add(docase(u, 3, False))
            Next
        End With
        AddHandler CType(xgunion.DataRowTemplate, Xceed.Grid.CellRow).CellValueChanged, AddressOf xgunion_drt_CellValueChanged

        ' Union Cols grid
        grid_setup_xg(xgunioncols, True, True, "simple")
        Grid_Add_Numbers(xgunioncols)
        With xgunioncols
            .RowSelectorPane.Visible = True
            .AllowCellNavigation = True
            .SelectionMode = SelectionMode.None ' stop highlight is focus an cell
        End With
        ' parameter grid
        grid_setup_xg(xgparms, True, True, "simple")
        ' The parameter grid is read-only as a whole.
        grid_setcols_xg(xgparms, "Query User?,Parm Name, Parm Desc, Value, Dropdown", _
          "30,80,80,10,10", False, "b,s,s,s,s", "", "", True, "", False, "")
        Grid_Add_Numbers(xgparms)
        With xgparms
            .ReadOnly = True
            .RowSelectorPane.Visible = True
            .AllowCellNavigation = True
            .ScrollBars = ScrollBars.None
            .SelectionMode = SelectionMode.None
        End With
        Exit Sub
err_handler:
        err_msg_simple("build_headers", Err.Description, "")
    End Sub

    ''' <summary>
    ''' The close is cancelled whenever check_file_save returns True.
    ''' </summary>
    Private Sub dbagui_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' Cancel the Close?
        If check_file_save() Then Cancel = True
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Only the active MDI child relays itself out; errors are ignored.
    ''' </summary>
    Private Sub dbagui_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        If dbamdi.ActiveMdiChild Is Me = False Then Exit Sub

        resize_gui()
    End Sub

    ''' <summary>
    ''' Teardown runs in order with errors ignored, so every step is still tried. It sets the
    ''' closing flag, clears the tabs, closes each table window and removes the session unless a
    ''' save is under way. It then unlinks the data form, saves the window position, clears the
    ''' parent table's link, unloads from the MDI parent and calls vwClose.
    ''' </summary>
    Private Sub dbagui_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        sql_gui_closing = True

        ' delete any guicols that reference this tab
        ClearAllTabs()
        ' close any tabs
        Dim t As QTab
        Dim tabgui As dbaguitab


        For Each t In QB.QTabs
            tabgui = t.guitab
            If Not tabgui Is Nothing Then tabgui.Close()
        Next

        If Not qbsess Is Nothing Then
            ' The session is kept while either a session save or a save on exit is in progress.
            If Not SavingSession And Not Module1.SavingSessionOnExit Then
                qbsess.Remove()
                qbsess = Nothing

            End If

        End If

        If Not dbadata_form Is Nothing Then
            dbadata_form.dbadata_dbagui = Nothing
        End If
        ' The window position is saved only when the form is taller than 100.
        If Me.Height > 100 Then
            window_savepos_simple(Me, 2, 7, False, ec.Height, 0)
        End If
        If parent_QTab Is Nothing = False Then
            parent_QTab.QBWindow = Nothing
        End If
        dbamdi.do_unload(Me)

        vwClose()
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so GetItemChecked gives the old state.
    ''' Unchecked and not in the SQL means the column is being checked: it is added, the columns
    ''' grid rebuilt and the SQL regenerated into ec. Checked and in the SQL means it is being
    ''' unchecked, so it is excluded.
    ''' </summary>
    Private Sub lstcols_ItemCheck(ByVal sender As System.Windows.Forms.CheckedListBox, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstcols.ItemCheck
        On Error GoTo err_handler
        Dim cd As ListItemObj
        Dim c As QTabCol
        Dim ix As Integer

        If gui_setting_up Then Exit Sub
        If lstcols_loading Then
            Exit Sub
        End If
        ix = e.Index
        If ix < 0 Then Exit Sub
        cd = sender.Items(ix)
        c = cd.Data
        statmsg.Text = set_col_msg(c, " ")

        ' if NOT in a query - look to see if it will be added
        If lstcols.GetItemChecked(ix) = False And c.insql = False Then
            addto_colexpressions(db, c)
            build_colgrid()
            gensql(db)
            ec.Text = sql_newsql
        End If
        If lstcols.GetItemChecked(ix) = True And c.insql = True Then
            set_col_exclude(c)
        End If
        Exit Sub
err_handler:
        err_msg_simple("lstcols", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Toggles showhelper; switching it on clears the tooltips on pictgui and xgwhere.
    ''' old_screen_msgid is reset either way.
    ''' </summary>
    Public Sub menassist_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menassist.Click
        On Error Resume Next
        showhelper = Not showhelper
        If showhelper Then
            ToolTip1.SetToolTip(pictgui, "")
            ToolTip1.SetToolTip(xgwhere, "")
        End If
        old_screen_msgid = ""

    End Sub
End Class
