' A dialog that adds or edits one column of a query being built. The user either picks a table, a
' column and a function or types a literal expression, and can also set an alias, a group-by
' position and an order-by position. load_info copies the column into a fresh working QCol, and it
' copies from passcol only when dbasqlcol_calltype is "m". The control handlers set changed and
' rebuild the expression text. save_changes then either adds the working column through QB.AddCol
' or copies it back into passcol and refreshes fgui. The Prev and Next menus save first, then step
' through the sorted rows of fgui's column grid and reload from each row's Tag.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System
Imports System.ComponentModel
Imports Xceed.Grid
Imports Xceed.Utils
Imports Xceed.Grid.Editors

Friend Class dbasqlcol
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' While True, the table and column list handlers ignore selection changes; load_info clears it
	''' once the controls are filled.
	''' </summary>
	Private setting_up As Boolean
	Public QB As aqtQB
    Public db As AQTDatabase
    Public groupquery As Boolean 'T if the summmarizing option and in group by step (4)
    Public passcol As QCol 'when modifying from the column grid
    ''' <summary>
    ''' A working copy that receives every edit; load_info creates a new one each time, so closing
    ''' without saving discards the edits.
    ''' </summary>
    Private col As QCol
    Private selected_tab As QTab
    Private selected_tabcol As QTabCol
    ''' <summary>
    ''' A 1-based position in the column grid; goto_prev_next subtracts 1 to index the sorted data
    ''' rows.
    ''' </summary>
    Public dbasqlcol_colid As Short 'the QCols.item index
    Public fgui As dbagui 'our form
    ''' <summary>
    ''' Set by the control handlers and cleared at the end of load_info; save_changes does nothing
    ''' in edit mode while it is False.
    ''' </summary>
    Private changed As Boolean
    Public optsql_sortcols As Boolean
	
	''' <summary>
	''' Fills the column list with one ListItemObj per column of tab, each carrying its QTabCol as
	''' Data. The entry equal to tabcol is selected; if tabcol is Nothing or not found, the first
	''' entry is selected.
	''' </summary>
	Private Sub load_cols(ByRef tab As QTab, ByRef tabcol As QTabCol)
		
		Dim tabcols_ptr As QTabCol
        Dim selected_ctr As Short
        selected_ctr = 0
        Me.cmbcols.Items.Clear()
        For Each tabcols_ptr In tab.Cols
            Me.cmbcols.Items.Add(New ListItemObj(tabcols_ptr.Colname, tabcols_ptr))
            If Object.Equals(tabcols_ptr, tabcol) Then
                selected_ctr = Me.cmbcols.Items.Count - 1
            End If
        Next tabcols_ptr
        Me.cmbcols.SetSelected((selected_ctr), True)
		
	End Sub
	
	Private Sub build_expr()
		'creates the column expression from the function and the column name
		
		Dim tab As QTab
		
        ' In literal mode the function box text is the whole expression and no alias is added.
        If chkliteral.Checked Then
            txtexpr.Text = cmbfuncs.Text
        Else
            If selected_tabcol Is Nothing Then Exit Sub

            tab = selected_tabcol.Tab
            ' The helper receives the table's correlation name, the chosen function, the table
            ' name and the number of tables in the query; the formatted column expression comes
            ' back from it.
            txtexpr.Text = sql_format_colname_simple(db, selected_tabcol.Colname, tab.Correl, cmbfuncs.Text, tab.TabName, CShort(QB.QTabs.Count), 0)
        End If
        ' For example, alias total turns the expression into the column expression followed by "
        ' as " and the alias formatted by format_col_name.
        If txtcolas.Text <> "" And Not chkliteral.Checked Then
            txtexpr.Text = txtexpr.Text & " as " & format_col_name(db, txtcolas.Text, False, False)
        End If
		
	End Sub
	
	Private Sub checkok()
		
        ' A column-based entry needs a selected column, while a literal needs only non-empty
        ' expression text.
        If Not chkliteral.Checked Then
            comok.Enabled = selected_tabcol IsNot Nothing
        Else
            comok.Enabled = Len(txtexpr.Text) > 0 'll let anything go in
        End If
		
	End Sub
	
	Private Sub checkprevnext()
		
		' Both menus are disabled when adding; with 3 columns, colid 1 disables Prev only and
		' colid 3 disables Next only.
		menprev.Enabled = Not (dbasqlcol_calltype = "a" Or dbasqlcol_colid = 1)
		mennext.Enabled = Not (dbasqlcol_calltype = "a" Or dbasqlcol_colid = QB.QCols.Count)
		
	End Sub
	
	Private Sub save_changes() 'saves data if it has changed
		On Error GoTo save_error
		
		' Add mode always saves, even when nothing changed, so OK on a new column always appends
		' it.
		If Not changed And dbasqlcol_calltype <> "a" Then Exit Sub
		
        changed = False
        ' When editing, the table column the entry used before loses its insql flag before the
        ' selected one gets it, so switching columns moves the flag rather than leaving both set.
        If dbasqlcol_calltype = "m" And passcol IsNot Nothing Then
            If passcol.TabCol IsNot Nothing Then
                passcol.TabCol.insql = False
            End If
        End If
        If Not chkliteral.Checked Then
            col.TabCol = selected_tabcol
            If selected_tabcol IsNot Nothing Then
                selected_tabcol.insql = True
            End If
            col.Func = cmbfuncs.Text
        Else
            col.TabCol = Nothing
            col.Func = txtexpr.Text
        End If
		col.asname = txtcolas.Text
		' Outside a group query the group order keeps whatever load_info copied from the original
		' column.
		If groupquery Then
			col.GroupOrder = CShort(Val(txtgby.Text))
		End If
		' Val reads leading digits, so "2x" gives 2. A zero or blank order resets the direction to
		' ascending and the column to displayed.
		If Val(txtoby.Text) > 0 Then
			col.SortOrder = CShort(Val(txtoby.Text))
			col.SortAsc = Me._optordasc_0.Checked
			col.ShowCol = chkorddisp.Checked
		Else
			col.SortOrder = 0
			col.SortAsc = True
			col.ShowCol = True
		End If
		
        If dbasqlcol_calltype = "a" Then 'add new
            QB.AddCol(col)
        Else 'edit
            ' SetValue copies the working column into the grid's QCol, and fgui then refreshes its
            ' display of the expression.
            passcol.SetValue(col)
            fgui.change_colexpression()
        End If
		Exit Sub
		
save_error: 
		err_msg_simple("save_changes", Err.Description, "")
		
	End Sub
	
	Private Sub chkorddisp_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkorddisp.CheckStateChanged
		changed = True
	End Sub
	
	Private Sub cmbcols_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbcols.SelectedIndexChanged
        If cmbcols.SelectedIndex = -1 Or setting_up Then Exit Sub

        changed = True
        Dim ListItemObj As ListItemObj = Me.cmbcols.SelectedItem
        selected_tabcol = ListItemObj.Data

        checkok()

        'update the statusbar
        stattab.Items(0).Text = selected_tabcol.Colname
        stattab.Items(1).Text = selected_tabcol.coltype
        stattab.Items(2).Text = selected_tabcol.coldesc

        ' The last-but-one flag is True only in a group query for a column that has no group-by
        ' position (GroupOrder 0).
        build_func_combobox(db, cmbfuncs, selected_tabcol.coltype, (groupquery And (col.GroupOrder = 0)), "", False)
        build_expr()
		
	End Sub
	
	Private Sub cmbfuncs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbfuncs.TextChanged
		' Typed text goes through the same path as picking from the list, so the expression and OK
		' button follow each keystroke.
		cmbfuncs_SelectedIndexChanged(cmbfuncs, New System.EventArgs()) 'to status and equivalent pseudocode
		
	End Sub
	
	Private Sub cmbfuncs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbfuncs.SelectedIndexChanged
		
		checkok()
		build_expr()
		changed = True
	End Sub
	
	Private Sub cmbtabs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbtabs.SelectedIndexChanged
		If cmbtabs.SelectedIndex = -1 Or setting_up Then Exit Sub
		
		changed = True
		
		Dim ListItemObj As ListItemObj = Me.cmbtabs.SelectedItem
		selected_tab = CType(ListItemObj.Data, QTab)
		
		If selected_tab IsNot Nothing Then
			' Passing Nothing selects the first column of the newly chosen table.
			load_cols(selected_tab, Nothing)
			checkok()
		End If
		
	End Sub
	
	Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
		Me.Close()
	End Sub
	
	Private Sub comdetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdetail.Click
		' txtdetail carries the text into the detail editor and back out of it.
		txtdetail = cmbfuncs.Text
		dbatxtdetail.ShowDialog()
		cmbfuncs.Text = txtdetail
	End Sub
	
	Private Sub cominc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cominc.Click
		MsgBox("For some databases it is possible to ORDER BY a column but not have it in the SELECT list. This box specifies whether or not the column is to be in the SELECT list.")
	End Sub
	
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
		save_changes()
		Me.Close()
	End Sub
	
	Private Sub comref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comref.Click
		load_info()
	End Sub
	
	Private Sub Form_Initialize_Renamed()
		
	End Sub
	
	Private Sub dbasqlcol_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        initialise_form(Me, False)

        Label7.Enabled = groupquery
        txtgby.Enabled = groupquery

        window_setpos_simple(Me, 1, 2, "", False, False, 0, 0, 0, 0, False, False)

        load_info()

        init_menubar(MainMenu1)

	End Sub
	
	''' <summary>
	''' Rebuilds every control from passcol, or from an empty column when adding. The Refresh button
	''' also calls it to throw away unsaved edits.
	''' </summary>
	Public Sub load_info()
		
		Dim selected_tab As QTab

		On Error GoTo load_error
		
		selected_tab = Nothing
        col = New QCol(QB)
        If dbasqlcol_calltype = "m" Then
            col.SetValue(passcol)
        End If
        If col.TabCol IsNot Nothing Then
            selected_tab = col.TabCol.Tab
        Else
            If QB.QTabs.Count > 0 Then
                selected_tab = QB.QTabs.Item(1)
            End If
        End If
        build_tab_combobox(cmbtabs, QB.QTabs, selected_tab, Nothing)
        If selected_tab IsNot Nothing Then
            load_cols(selected_tab, col.TabCol)
        End If
        txtcolas.Text = col.asname
        If groupquery Then
            txtgby.Text = CStr(col.GroupOrder)
        Else
            txtgby.Text = ""
        End If
        If col.SortOrder > 0 Then
            txtoby.Text = CStr(col.SortOrder)
            _optordasc_0.Checked = col.SortAsc
            chkorddisp.Checked = col.ShowCol
        Else
            txtoby.Text = ""
            _optordasc_0.Checked = True
            cominc.Enabled = False
            chkorddisp.CheckState = CheckState.Checked
        End If
        ' This recomputation overrides the assignment in the Else branch above, so the help button
        ' follows only the display checkbox.
        cominc.Enabled = (chkorddisp.CheckState = CheckState.Unchecked)

        ' An edited column with no table column is treated as a literal. chkliteral is set before
        ' the expression text because its CheckedChanged handler clears txtexpr.
        If col.TabCol Is Nothing And dbasqlcol_calltype = "m" Then

            chkliteral.Checked = True
            cmbfuncs.Text = ""
            txtexpr.Text = RTrim(col.Func)

        Else

            chkliteral.Checked = False
            cmbfuncs.Text = RTrim(col.Func)

        End If

        setting_up = False

        ' When editing, the table and column are locked, so only the function, alias and ordering
        ' can change.
        cmbtabs.Enabled = (dbasqlcol_calltype = "a")
        cmbcols.Enabled = (dbasqlcol_calltype = "a")
        checkok()
        checkprevnext()

        ' The assignments above fire handlers that set changed, so it is reset here to mark the
        ' loaded state as unchanged.
        changed = False
		Exit Sub
		
load_error: 
		err_msg_simple("load_info", Err.Description, "")
		
	End Sub
	
	Private Sub lstconst_Click()
		
		
	End Sub
	
	Private Sub Frame2_DragDrop(ByRef source As System.Windows.Forms.Control, ByRef x As Single, ByRef y As Single)
		
		
	End Sub
	
	Private Sub lstvars_Click()
		
		
	End Sub
	
	Private Sub dbasqlcol_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        window_savepos_simple(Me, 1, 2, False, 0, 0)
	End Sub
	
	Public Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click

        Me.Close()

	End Sub
	
	Public Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click

        Call show_help(240, Me)

	End Sub
	
	Public Sub mennext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mennext.Click
		
		On Error GoTo next_error
		
		' The current column is saved only when OK would be allowed; an invalid entry is left
		' unsaved when moving.
		If Me.dbasqlcol_colid < QB.QCols.Count Then
			If comok.Enabled Then
				save_changes()
			End If
			dbasqlcol_colid = CShort(dbasqlcol_colid + 1)
			goto_prev_next()
		End If
		Exit Sub
		
next_error: 
		err_msg_simple("next", Err.Description, "")
		
	End Sub
	
	Public Sub menprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprev.Click
		
		If dbasqlcol_colid > 1 Then
			If comok.Enabled Then
				save_changes()
			End If
			dbasqlcol_colid = CShort(dbasqlcol_colid - 1)
			goto_prev_next()
		End If
		
	End Sub
	
	Private Sub goto_prev_next()
		
		Dim gridrow As Xceed.Grid.DataRow
		
		' Rows are taken in their displayed sort order, so Prev and Next follow the grid as the
		' user sees it.
		If dbasqlcol_colid >= 1 And dbasqlcol_colid <= fgui.getXGCols().DataRows.Count Then
			gridrow = fgui.getXGCols().GetSortedDataRows(False)(dbasqlcol_colid - 1)
			fgui.getXGCols().CurrentRow = gridrow
			
            ' The row's Tag holds the QCol shown in that row, and it becomes the column being
            ' edited.
            passcol = gridrow.Tag
			load_info()
		End If
		
	End Sub
	
	Private Sub optordasc_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optordasc_1.CheckedChanged, _optordasc_0.CheckedChanged
		
		' Both radio buttons share this handler; only the one that becomes checked marks a change.
		If eventSender.Checked Then
			changed = True
		End If
	End Sub
	
	Private Sub optqtype_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
	End Sub
	
	Private Sub txtcolas_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtcolas.TextChanged
		If Not chkliteral.Checked Then build_expr()
		changed = True
	End Sub
	
	Private Sub txtexpr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtexpr.TextChanged
		
		comok.Enabled = Len(txtexpr.Text) > 0
        If chkliteral.Checked Then changed = True
		
	End Sub
	
	Private Sub txtgby_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtgby.Leave
		' Normalises the box, so "03" becomes "3" and a zero or non-numeric entry becomes blank.
		txtgby.Text = CStr(IIf(Val(txtgby.Text) = 0, "", Val(txtgby.Text)))
		changed = True
	End Sub
	
	Private Sub txtoby_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtoby.TextChanged

        ' The direction frame is enabled for any text, but the display checkbox and its help
        ' button need a positive number.
        frame1.Enabled = Len(txtoby.Text) > 0
        chkorddisp.Enabled = Val(txtoby.Text) > 0
        cominc.Enabled = Val(txtoby.Text) > 0
		' With no sort order the column must stay in the select list, matching the default
		' save_changes stores.
		If Val(txtoby.Text) = 0 Then
			chkorddisp.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		changed = True
	End Sub
	
	Private Sub txtoby_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtoby.Leave
		
		' Val followed by CStr drops anything after the leading digits, so "2a" becomes "2", and
		' "x" becomes "0", which is then blanked.
		txtoby.Text = CStr(Val(txtoby.Text))
		
		If txtoby.Text = "0" Then
			txtoby.Text = ""
		End If
		
	End Sub
	
	Private Sub VScroll1_Change(ByVal newScrollValue As Integer)
		
		' The scroll value is negated, so a NewValue of -3 shows a group order of 3. The order
		' goes straight into the working column, and the function list is rebuilt for it.
		txtgby.Text = CStr(-newScrollValue)
		col.GroupOrder = CShort(Val(txtgby.Text))
        If selected_tabcol IsNot Nothing Then
            build_func_combobox(db, cmbfuncs, selected_tabcol.coltype, groupquery And col.GroupOrder = 0, "", False)
        End If

    End Sub
    Private Sub VScroll2_Change(ByVal newScrollValue As Integer)
        On Error GoTo oby_error
        txtoby.Text = CStr(-newScrollValue)
        Exit Sub

oby_error:
        err_msg_simple("VScroll2_Change", Err.Description, "")

    End Sub

    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll
        Dim NewScrollValue As Integer = eventArgs.NewValue
        ' Only the end of a scroll gesture updates the value, not each intermediate step.
        Select Case eventArgs.Type
            Case ScrollEventType.EndScroll
                VScroll1_Change(NewScrollValue)
        End Select
    End Sub

    Private Sub VScroll2_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll2.Scroll
        Dim NewScrollValue As Integer = eventArgs.NewValue
        Select Case eventArgs.Type
            Case ScrollEventType.EndScroll
                VScroll2_Change(NewScrollValue)
        End Select
    End Sub

    ''' <summary>
    ''' Switching mode always clears the expression and marks a change. In literal mode the table
    ''' and column lists are locked, the expression box becomes editable and the function box is
    ''' refilled by build_constants_combobox.
    ''' </summary>
    Private Sub chkliteral_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkliteral.CheckedChanged
        'when we allow literals, cmbtabs and
        Select Case chkliteral.Checked
            Case False
                cmbfuncs.Items.Clear()
                sstatmsg.Text = ""
                Label1.Text = "Column Function"
            Case True
                'fill the combo with the consts?
                build_constants_combobox(db, cmbfuncs, "all", groupquery)
                sstatmsg.Text = "Select an Expression, or type one into the Column Expression box"
                Label1.Text = "Expression"
        End Select
        cmbtabs.Enabled = Not chkliteral.Checked
        cmbcols.Enabled = Not chkliteral.Checked
        txtexpr.ReadOnly = Not chkliteral.Checked

        txtexpr.Text = ""
        checkok()
        changed = True
    End Sub

    Private Sub btnsuns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsuns.Click
        'build a subselect from user input
        Dim s As String = ""
        Try
            Dim c As String
            If chkliteral.Checked Then
                c = txtexpr.Text
            Else
                c = cmbfuncs.Text.Trim
            End If
            ' Existing text is offered as a starting subselect only if it begins with "(" and
            ' ModString.IsSelect accepts it; otherwise the editor opens empty.
            If c.StartsWith("(") Then
                If ModString.IsSelect(c.Trim, 2) Then
                    s = c
                End If
            End If
            dbawheresub.pass_sql = s
            dbawheresub.pass_rc = 0
            dbawheresub.qb = QB
            dbawheresub.db = db
            dbawheresub.IsWhereClause = False
            dbawheresub.ShowDialog()
            ' A pass_rc of 1 means the editor returned SQL to use; in column mode it becomes the
            ' function text and the expression is rebuilt.
            If dbawheresub.pass_rc = 1 Then
                If chkliteral.Checked Then
                    txtexpr.Text = dbawheresub.pass_sql
                Else
                    cmbfuncs.Text = dbawheresub.pass_sql
                    build_expr()
                End If
                changed = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btncase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncase.Click
        'build a case from user input
        Dim s As String = ""
        Try
            Dim c As String
            If chkliteral.Checked Then
                c = txtexpr.Text
            Else
                c = cmbfuncs.Text.Trim
            End If
            If c.StartsWith("(") Then
                If ModString.IsSelect(c.Trim, 2) Then
                    s = c
                End If
            End If
            ' The current text, after replace_colon is applied with the selected column's name,
            ' goes to the CASE editor along with the column itself.
            If Not (selected_tabcol Is Nothing) Then
                If Not (selected_tabcol Is Nothing) Then
                    c = replace_colon(c, selected_tabcol.Colname)
                End If
            End If

            dbasqlcase.pass_sql = c
            dbasqlcase.pass_rc = 0
            dbasqlcase.pass_tabcol = selected_tabcol
            dbasqlcase.qb = QB
            dbasqlcase.db = db
            dbasqlcase.ShowDialog()
            ' As with the subselect, a pass_rc of 1 means the returned text replaces the
            ' expression or the function. Any exception is shown in a message box.
            If dbasqlcase.pass_rc = 1 Then
                If chkliteral.Checked Then
                    txtexpr.Text = dbasqlcase.pass_sql
                Else
                    cmbfuncs.Text = dbasqlcase.pass_sql
                    build_expr()
                End If
                changed = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
