''' <summary>
''' Edits a single WHERE condition for a query builder. It keeps a working QWhere in wc and renders
''' its text into txtclause as the user changes the table, column, function, operator and values. On
''' opening, pass_where_action sets the mode: "n" starts a fresh QWhere, and "m" copies the caller's
''' passwhere into wc. load_where then pushes wc into the controls while dbawhere_setting_up stops
''' the event handlers from writing back; after that, control events run op_changed and set_clause,
''' which read the controls into wc through getop, get_values and format_val and call
''' wc.GenWhereClause. save_changes passes the result to QB and fgui, to fsql as plain text, or back
''' into passwhere, but only when the changed flag is set, and Previous and Next step dbawhere_num
''' through the rows of fgui's where grid.
''' </summary>
Friend Class dbawhere
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Read once from QB.QWheres.Count when the form loads. mennext stops at this value, and
    ''' set_prev_next disables Next when dbawhere_num equals it.
    ''' </summary>
    Dim sql_where_count As Short 'number of Wheres
    ''' <summary>
    ''' In modify mode, load_where sets this from passwhere's position in QB.QWheresSorted; menprev
    ''' and mennext then step it. menclose saves only when it is above 0.
    ''' </summary>
    Dim dbawhere_num As Short 'current Where object, 1-relative, 0 if none
    Public fgui As dbagui
    Public fsql As dbasql
    ''' <summary>
    ''' True while load_where copies wc into the controls. Most handlers and set_clause exit early
    ''' while it is set, so half-loaded control values are not written back into wc and do not mark
    ''' the clause as changed.
    ''' </summary>
    Dim dbawhere_setting_up As Boolean
    ''' <summary>
    ''' "V" after a value list is fetched from the database, "C" after the constants list is loaded.
    ''' format_val and comin_Click skip the TO_DATE wrapping when it is "C".
    ''' </summary>
    Dim lstvaltype As String
    Public QB As aqtQB

    Public QOpt As QOptions
    Dim selected_tab As QTab 'tab selected
    Dim selected_col As QTabCol 'column selected
    Dim selected_coltype As String 'coltype of selection
    ''' <summary>
    ''' The where object the caller passes in for modify mode; goto_prev_next replaces it with the
    ''' Tag of the chosen grid row. Edits go to the copy in wc, and save_changes copies wc back into
    ''' this object.
    ''' </summary>
    Public passwhere As QWhere
    ''' <summary>
    ''' Working copy that set_clause and get_values fill from the controls and that GenWhereClause
    ''' renders. comok_Click replaces it with a new QWhere after an add in new mode.
    ''' </summary>
    Public wc As QWhere 'Where object
    ''' <summary>
    ''' Placeholder shown in empty value boxes. getval, get_values, set_clause and comin_Click treat
    ''' it as an empty value, and set_clause strips it from the rendered clause text.
    ''' </summary>
    Const ENTER_VALUE_HERE As String = "Enter value here"
    'set_clause will check that this is not set before using combobox values in calculations

    Public db As AQTDatabase
    ''' <summary>
    ''' Shows the HAVING checkbox and is passed on when the constants list is built. In new mode it
    ''' makes the form read fgui.opthaving, so fgui must be set then.
    ''' </summary>
    Public groupquery As Boolean
    ''' <summary>
    ''' save_changes does nothing unless this is True. load_where resets it after its own set_clause
    ''' call, because get_values sets it whenever it runs outside setup.
    ''' </summary>
    Dim changed As Boolean 'have changes been made
    Public optsql_sortcols As Boolean

    ''' <summary>
    ''' Chooses which value box getval, setval and the Get Values dropdown work on. The GotFocus
    ''' handlers of the two value boxes flip it.
    ''' </summary>
    Dim showingval1 As Boolean 'showing value1 rather than value2
    'Used for passing and receiving data in dbawhere_in
    Public pass_sql As String
    ''' <summary>
    ''' pass_sql and pass_rc are filled by dbawherein through its f reference. comin_Click sets
    ''' pass_rc to 0 before showing it and takes pass_sql only when pass_rc comes back as 1.
    ''' </summary>
    Public pass_rc As Integer
    ''' <summary>
    ''' Refills the "other" operator list. "=", "&lt;", "&gt;", BETWEEN, IN and IS NULL are not
    ''' listed because they have their own option buttons; LIKE is added only for the "C" type code.
    ''' </summary>
    Private Sub build_ops(ByRef coltype As String)

        'Build the operator list depending on the datatype
        cmbop.Items.Clear()
        If coltype = "C" Then
            cmbop.Items.Add("LIKE")
        End If
        ' Tag holds the number of type-specific entries ahead of the common ones: "1" for
        ' character columns (LIKE) and "0" otherwise.
        cmbop.Tag = CStr(cmbop.Items.Count)
        cmbop.Items.Add(">=")
        cmbop.Items.Add("<=")
        cmbop.Items.Add("<>")
        cmbop.Items.Add("!=")
        cmbop.Items.Add("EXISTS")

        ' STARTS WITH and CONTAINS are text operators, so their option buttons are enabled only
        ' for the "C" type code.
        With optb
            Dim l As Boolean
            l = coltype = "C"
            optstarts.Enabled = l
            optcontains.Enabled = l
        End With
    End Sub

    ''' <summary>
    ''' Fills cmbcols with ListItemObj entries that carry their QTabCol in Data, so handlers can
    ''' recover the column object. When chkqcols is ticked, only columns with insql set are listed.
    ''' The entry named colname is selected, or the first entry if none matches; with an empty list
    ''' the text is cleared.
    ''' </summary>
    Private Sub load_cols(ByRef tab As QTab, ByVal colname As String)
        On Error GoTo bad
        'passed a tab to use
        'Place the column names in the column combobox
        Dim i As Integer
        Dim tabcol As QTabCol
        Dim s As String
        Dim l As Boolean

        ' -1 means no entry matched colname yet.
        i = -1
        cmbcols.Items.Clear()
        If tab Is Nothing Then Exit Sub
        For Each tabcol In tab.Cols
            l = True
            ' With chkqcols ticked, a table with columns A (insql) and B (not insql) lists only A.
            If chkqcols.Checked Then
                l = tabcol.insql
            End If
            If l Then
                s = tabcol.Colname
                cmbcols.Items.Add(New ListItemObj(s, tabcol))
                If s = colname Then
                    i = cmbcols.Items.Count - 1
                End If
            End If
        Next
        ' No match for colname, for example "" from cmbtabs_SelectedIndexChanged, falls back to
        ' the first column.
        If i = -1 And cmbcols.Items.Count > 0 Then
            i = 0
        End If
        ' Setting SelectedIndex raises cmbcols_SelectedIndexChanged, which resets the function,
        ' operator and values unless setup is in progress.
        If i >= 0 Then
            cmbcols.SelectedIndex = i
        Else
            cmbcols.Text = ""
        End If
        Exit Sub
bad:
        err_msg_simple("lc", Err.Description)
    End Sub
    ''' <summary>
    ''' Central rebuild: reads the controls into wc, renders the clause into txtclause, sets the
    ''' status text and enables OK and Another. Nearly every control event ends here, and it is
    ''' skipped during load_where.
    ''' </summary>
    Private Sub set_clause()
        On Error GoTo bad
        Dim ok As Boolean
        Dim tab As QTab
        Dim s As String

        If dbawhere_setting_up Then Exit Sub
        'build the where clause
        If selected_tab Is Nothing Or selected_col Is Nothing Then Exit Sub
        ok = True
        set_prev_next()
        If Not chknocol.Checked Then
            'We should have everything set. Build the clause
            If selected_tab Is Nothing Or selected_col Is Nothing Then Exit Sub
            tab = selected_tab
            ' getop must run before get_values, because get_values decides how to format the
            ' values from wc.op.
            wc.tabcol = selected_col
            wc.func = cmbfunc.Text
            wc.op = getop()
            get_values()
            wc.opnot = chknot.Checked
            ' IS NULL overrides both the operator from getop ("is null") and whatever value
            ' get_values read.
            If optnull.Checked Then
                wc.op = "is"
                wc.value1 = "NULL"
            End If
            ' NOT on a strict comparison becomes the opposite inclusive operator with opnot
            ' cleared. For example, NOT < 5 is stored as >= 5, and NOT > 5 as <= 5. Other
            ' operators keep opnot.
            If chknot.Checked Then
                If wc.op = "<" Then
                    wc.op = ">="
                    wc.opnot = False
                ElseIf wc.op = ">" Then
                    wc.op = "<="
                    wc.opnot = False
                End If
            End If
            ' is_subselect accepts only a value that starts with "select" after trimming and
            ' removing brackets, so EXISTS with a plain value is flagged here.
            If wc.op.ToUpper = "EXISTS" And Not is_subselect(wc.value1) Then
                statmsg1.Text = "EXISTS can only be used with a SubSelect"
                ok = False
            End If
            txtclause.Text = wc.GenWhereClause()
            ' The placeholder may have been formatted into the clause as a value, so it is removed
            ' from the displayed text.
            txtclause.Text = txtclause.Text.Replace(ENTER_VALUE_HERE, "")
            'ok remains true even if value1 is not filled, so that the Another button works
            s = cmbvalue.Text
            If optnull.Checked Then s = "NULL"
            If s = ENTER_VALUE_HERE Then s = ""
            ' For BETWEEN, once the first value is filled in, completeness depends on the second
            ' box instead.
            If optbt.Checked And s <> "" Then
                'BETWEEN, first value has been entered and second still required
                s = cmbvalue2.Text
                If s = ENTER_VALUE_HERE Then s = ""
            End If
            ' The incomplete-clause warning is not shown while statmsg1 holds a message starting
            ' "Note:".
            If (txtclause.Text = "" Or s = "" Or selected_col Is Nothing) And Not statmsg1.Text.StartsWith("Note:") Then
                statmsg1.Text = "Where Clause not complete. Specify a Table/Column, Operator and Value"
                statmsg1.BackColor = Color.LightGreen
                ok = False
            Else
                If ok Then
                    statmsg.Items(0).Text = ""
                End If
            End If
            ' In column mode, the status text is the only feedback on a missing value; the buttons
            ' stay enabled.
            ok = True
        Else
            ' In expression mode, the typed text is the whole condition and is kept in value1. It
            ' counts as complete when it is not empty.
            wc.value1 = txtclause.Text
            wc.value2 = ""
            ok = Len(txtclause.Text) > 0
            statmsg1.Text = "Type your Where Clause directly into the Where Clause box. This must be an expression which returns TRUE or FALSE."
        End If
        comok.Enabled = ok
        ' Another is for new mode only, so it stays disabled in modify mode ("m").
        comanother.Enabled = ok And pass_where_action <> "m"
        Exit Sub
bad:
        err_msg_simple("set_clause", Err.Description)
    End Sub

    Private Sub set_subselect()
    End Sub
    Private Sub set_subselect_value(ByVal inquery As String)
    End Sub

    Public Sub set_value()
    End Sub
    ''' <summary>
    ''' Maps the checked option button to operator text. "Other" takes whatever cmbop shows, and no
    ''' checked button gives "". set_clause later stores "is null" as op "is" with value "NULL".
    ''' </summary>
    Function getop() As String
        If opts.Checked Then
            getop = "="
        ElseIf optgt.Checked Then
            getop = ">"
        ElseIf optlt.Checked Then
            getop = "<"
        ElseIf optstarts.Checked Then
            getop = "STARTS WITH"
        ElseIf optcontains.Checked Then
            getop = "CONTAINS"
        ElseIf optbt.Checked Then
            getop = "BETWEEN"
        ElseIf optin.Checked Then
            getop = "IN"
        ElseIf optother.Checked Then
            getop = cmbop.Text
        ElseIf optnull.Checked Then
            getop = "is null"
        Else
            getop = ""
        End If
    End Function
    Sub splitup_inlist(ByVal inval As String)
    End Sub
    ''' <summary>
    ''' Refreshes everything that depends on the column type: the status-bar details, TO_DATE
    ''' visibility, the quotes default, the function list and the operator list.
    ''' </summary>
    Private Sub set_col_info()
        'the details of the current column are loaded into the status bar
        'set the allowed functions
        On Error GoTo bad

        If selected_col Is Nothing Then Exit Sub

        show_col_info(stattab, 0, 0, selected_col)

        ' The TO_DATE checkbox is offered only when the database's aqt_type is "O" and the first
        ' four characters of the column type are "DATE".
        If db.aqt_type = "O" And strLeft(selected_coltype, 4) = "DATE" Then
            chktdate.Visible = True
        Else
            chktdate.Visible = False
        End If

        'determine if text column should have quotes
        set_chkquotes_("", selected_coltype)

        ' wc.having is passed so that the function list matches a WHERE or a HAVING clause.
        build_func_combobox(db, cmbfunc, selected_coltype, wc.having, "", False)

        Dim s As String
        ' The native column type is mapped through db.db_group to the short type code that
        ' build_ops compares with "C".
        s = col_type2(col_type_rev(db.db_group, selected_coltype, False))
        build_ops(s)
        Exit Sub
bad:
        err_msg_simple("sci", Err.Description)

    End Sub
    ''' <summary>
    ''' In new mode there is no list position to move through. Otherwise, position 0 disables both
    ''' menu items; for example, with 3 wheres, position 1 disables Previous and position 3 disables
    ''' Next.
    ''' </summary>
    Private Sub set_prev_next()
        If pass_where_action = "n" Then
            menprev.Enabled = False
            mennext.Enabled = False
        Else
            menprev.Enabled = Not (dbawhere_num = 0 Or dbawhere_num = 1)
            mennext.Enabled = Not (dbawhere_num = 0 Or dbawhere_num = sql_where_count)
        End If
    End Sub


    ''' <summary>
    ''' Stores NOT at once so that the set_clause call can rewrite NOT &lt; and NOT &gt;. The clause
    ''' is marked as changed only outside setup.
    ''' </summary>
    Private Sub chknot_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chknot.CheckStateChanged

        wc.opnot = chknot.Checked
        set_clause()
        If dbawhere_setting_up Then Exit Sub
        changed = True
    End Sub


    Private Sub chkquotes_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkquotes.CheckStateChanged
        'quotes have changed so just redo the clause
        set_clause()
    End Sub


    Private Sub chktdate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chktdate.CheckStateChanged
        'TO_DATE option has changed
        set_clause()
    End Sub


    ''' <summary>
    ''' Typed function text goes through the same path as a choice from the list.
    ''' </summary>
    Private Sub cmbfunc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbfunc.TextChanged
        cmbfunc_SelectedIndexChanged(cmbfunc, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Finds the function name in cmbfunc and looks it up in db.db_group.funcs. If that function
    ''' declares a to_type, a note is shown and the quotes checkbox is set for that type instead of
    ''' the column's type.
    ''' </summary>
    Private Sub cmbfunc_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbfunc.SelectedIndexChanged
        'chg any clause assembly
        On Error GoTo bad
        If dbawhere_setting_up Then Exit Sub
        If selected_tab Is Nothing Or selected_col Is Nothing Then Exit Sub
        'some functions modify the datatype of the column
        Dim i As Short
        Dim func_name As String
        Dim to_type As String = ""

        changed = True
        statmsg.Items(0).Text = ""
        If Len(cmbfunc.Text) > 0 Then
            ' InStr is 1-based, so "UPPER(x)" gives i = 6, and strLeft(…, 5) gives "UPPER". Text
            ' with no bracket is taken whole.
            i = InStr(cmbfunc.Text, "(")
            If i = 0 Then
                func_name = cmbfunc.Text
            Else
                func_name = strLeft(cmbfunc.Text, i - 1)
            End If
            func_name = UCase(func_name)
            With db.db_group
                ' The first function with a matching name and a non-empty to_type wins; a match
                ' without to_type keeps the search going.
                For Each f As AQTCfgFunc In .funcs
                    If func_name = f.funcname Then
                        If Len(f.to_type) > 0 Then
                            to_type = f.to_type
                            statmsg.Items(0).Text = "Note: function " & f.funcname & " changes the column type to " & to_type
                            Exit For
                        End If
                    End If
                Next
            End With
        End If

        ' With no type-changing function, to_type is "", and set_chkquotes_ decides quoting from
        ' the literal formatting for an empty type.
        set_chkquotes_("", to_type)

        changed = True
        set_clause()
        Exit Sub
bad:
        err_msg_simple("func", Err.Description)
    End Sub

    Private Sub cmbop_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbop.SelectedIndexChanged
        op_changed()
    End Sub
    ''' <summary>
    ''' Reads the new operator and shows the panels, hints, value boxes and quote settings that suit
    ''' it, then rebuilds the clause. Passing setting_up True keeps a loaded IN list from being
    ''' cleared.
    ''' </summary>
    Private Sub op_changed(Optional ByVal setting_up As Boolean = False)
        On Error GoTo bad
        Dim s As String
        'need the op

        If StrComp(wc.op, "IN", vbTextCompare) = 0 And InStr(cmbvalue.Text, ",") > 0 And Not setting_up Then
            cmbvalue.Text = ""
        End If
        wc.op = getop()

        'determine which panels are to be shown
        Dim showboth, showlength, showquotes, showval1, showcombo As Boolean

        ' The defaults suit a plain comparison; the branches below turn off what the chosen
        ' operator does not use.
        showboth = False
        showlength = False
        showquotes = True
        showval1 = True
        showcombo = True
        comin.Visible = False
        Dim showcbo As Boolean = True
        Dim showbox As Boolean = False
        ' IN shows the list-builder button; quoting stays under the checkbox's control.
        If StrComp(wc.op, "IN", vbTextCompare) = 0 Then
            showboth = True
            lblmsg.Text = "Enter your values as a comma separated list, or click on " & comin.Text
            comin.Visible = True
        ElseIf StrComp(wc.op, "LIKE", vbTextCompare) = 0 Then
            showboth = True
            showquotes = False
            showval1 = False
            lblmsg.Text = "Wildcard values can be specified with % (any characters) and _ (any one character)"
            showbox = True
        ElseIf wc.op = "CONTAINS" Or wc.op = "STARTS WITH" Then
            showquotes = False
            lblmsg.Text = "Enter your text in the box at the top"
            showval1 = False
            showbox = True
        ElseIf StrComp(wc.op, "BETWEEN", vbTextCompare) = 0 Then
            showboth = True
            lblmsg.Text = "Enter your two values in the boxes at the top, or click on Get Values and select from the list"
            showlength = True
            showcbo = False
        ElseIf optnull.Checked Then
            showval1 = False
        ElseIf StrComp(wc.op, "EXISTS", vbTextCompare) = 0 Then
            showboth = True
            lblmsg.Text = "EXISTS must be used with a SubSelect. Click on Build SubSelect"
        Else
            showboth = True
            showbox = True
            lblmsg.Text = "Enter your column value, or click on Get Values to populate the dropdown list"
        End If
        ' Operators that take typed text get the greyed placeholder when the box is empty.
        If cmbvalue.Text = "" And showbox Then
            cmbvalue.Text = ENTER_VALUE_HERE
        End If
        lblmsg.Visible = showboth
        comsubs.Enabled = showval1
        cmbop.Enabled = optother.Checked
        ' Hiding the second box also clears wc.value2, so a former BETWEEN bound does not survive.
        If showlength Then
            cmbvalue2.Visible = True
            Label4.Visible = True
            cmbvalue.Focus()
            lbl1.Visible = True
            lbl2.Visible = False
        Else
            cmbvalue2.Visible = False
            Label4.Visible = False
            wc.value2 = ""
            lbl1.Visible = False
            lbl2.Visible = False
        End If

        ' The simple style shows the value list below the text, sized to stop 5 pixels above the
        ' Get Values buttons.
        If showcbo Then
            cmbvalue.DropDownStyle = ComboBoxStyle.Simple
            cmbvalue.Height = _comvals_0.Top - cmbvalue.Top - 5
        Else
            cmbvalue.DropDownStyle = ComboBoxStyle.DropDown
        End If


        ' Forced quoting plus a disabled checkbox means free-text operators always have their text
        ' quoted as a literal.
        If Not showquotes Then chkquotes.Checked = True
        chkquotes.Enabled = showquotes
        If showboth Then
            statmsg.Text = lblmsg.Text
        Else
            statmsg.Text = ""
        End If
        ' Each operator change makes the first value box the target of getval and setval again.
        showingval1 = True
        set_value()
        ' While loading, the panels are arranged, but the clause is neither marked as changed nor
        ' rebuilt.
        If dbawhere_setting_up Then Exit Sub
        changed = True
        set_clause()
        Exit Sub
bad:
        err_msg_simple("op", Err.Description)
    End Sub

    ''' <summary>
    ''' A table change reloads the column list with no preferred column, so its first column gets
    ''' selected.
    ''' </summary>
    Private Sub cmbtabs_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbtabs.SelectedIndexChanged
        'set the selected_tab value
        On Error GoTo bad

        If cmbtabs.SelectedIndex < 0 Then Exit Sub
        If dbawhere_setting_up Then Exit Sub
        Dim li As ListItemObj
        ' Items were added as ListItemObj, so Data holds the QTab.
        li = cmbtabs.SelectedItem
        selected_tab = li.Data
        load_cols(selected_tab, "")
        Exit Sub
bad:
        err_msg_simple("tabs", Err.Description)
    End Sub

    ''' <summary>
    ''' The query id to cancel is kept in the abort button's Tag.
    ''' </summary>
    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        'abort query in mid stream - probably because its taking too long to respond
        AbortQuery(db, CStr(comabort.Tag))

    End Sub


    ''' <summary>
    ''' Saves the current clause through the same path as OK and closes the form.
    ''' </summary>
    Private Sub comanother_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comanother.Click
        On Error GoTo bad
        save_changes()
        Me.Close()
        Exit Sub
bad:
        err_msg_simple("anoth", Err.Description)
    End Sub
    Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
        ' cancel back to the main form without adding the where clause
        pass_where_return = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the function text in the larger editor dialog, exchanged through the shared txtdetail,
    ''' and writes back the result.
    ''' </summary>
    Private Sub comdetailf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdetailf.Click
        txtdetail = cmbfunc.Text
        dbatxtdetail.ShowDialog()
        Me.cmbfunc.Text = txtdetail
    End Sub

    ''' <summary>
    ''' Edits whichever value box is active (showingval1) in the larger editor dialog.
    ''' </summary>
    Private Sub comdetailv_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdetailv.Click
        txtdetail = getval()
        dbatxtdetail.ShowDialog()
        setval(txtdetail)
    End Sub

    ''' <summary>
    ''' After saving, new mode keeps the form open. wc is replaced by a fresh QWhere that inherits
    ''' the values and the HAVING setting, so a similar clause can be added next. When called from
    ''' fsql or in modify mode, the form closes with pass_where_return True.
    ''' </summary>
    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        save_changes()

        ' In new mode, a status message confirms the add before the form is reset for the next
        ' clause.
        If pass_where_action = "n" Then
            statmsg.Items(0).Text = "Where Clause added. Specify another or hit Close."
            Dim v1, v2 As String
            If Not wc Is Nothing Then
                v1 = wc.value1
                v2 = wc.value2
            Else
                v1 = ""
                v2 = ""
            End If
            ' A new object is needed because QB.AddWhere in save_changes took the previous wc
            ' itself.
            wc = New QWhere
            wc.QOpt = QOpt
            If groupquery Then
                wc.having = chkhaving.Checked
            Else
                wc.having = False
            End If
            wc.value1 = v1
            wc.value2 = v2
            If Not fsql Is Nothing Then
                pass_where_return = True
                Me.Close()
            End If
        Else
            pass_where_return = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Applies wc to the caller. It does nothing for an empty clause or when nothing changed since
    ''' the last save, so a repeated click without edits adds nothing.
    ''' </summary>
    Sub save_changes()
        On Error GoTo bad
        '
        ' make the changes in the CF object (saving to disk is done in the dbagui module
        '
        If Len(txtclause.Text) = 0 Then Exit Sub
        ' Resetting changed and disabling the buttons before adding means the same clause is not
        ' added twice.
        If Not changed Then Exit Sub
        changed = False
        comok.Enabled = False
        comanother.Enabled = False

        ' The indent level is reset to 0, and HAVING is taken from the checkbox, whatever was
        ' loaded.
        wc.indentlevel = 0
        wc.having = chkhaving.Checked

        ' An expression-only condition keeps its whole text in value1 and clears the column,
        ' function and operator fields.
        If chknocol.Checked Then
            wc.tabcol = Nothing
            wc.func = ""
            wc.value1 = txtclause.Text
            wc.value2 = ""
            wc.op = ""
            wc.opnot = False
        End If

        ' For a new clause, fgui gets the QWhere object through QB, while fsql gets only the
        ' rendered text in pass_where_sql.
        If pass_where_action = "n" Then
            If Not fgui Is Nothing Then
                QB.AddWhere(wc)
                fgui.add_where()
            ElseIf Not fsql Is Nothing Then
                fsql.pass_where_sql = txtclause.Text
            End If
        End If

        ' In modify mode, the fields are copied into passwhere, the object held by the caller,
        ' instead of replacing it; fgui then refreshes its display.
        If pass_where_action = "m" And Not fgui Is Nothing Then
            copy_where_obj(passwhere, wc)
            fgui.change_where()
        End If
        Exit Sub
bad:
        MsgBox("Error in dbawhere.save_changes: " & Err.Description)

    End Sub
    ''' <summary>
    ''' Revert: passwhere is still untouched, so copying it over wc and reloading discards the
    ''' unsaved edits.
    ''' </summary>
    Private Sub comref_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comref.Click
        copy_where_obj(wc, passwhere)
        load_where()
    End Sub


    Private Sub comvals_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comvals_0.Click
        get_values(0)
    End Sub
    Private Sub Form_Initialize_Renamed()
      selected_coltype = ""
      lstvaltype = ""

    End Sub
    ''' <summary>
    ''' Setup order matters: the table list and wc must exist before load_where reads them, and
    ''' op_changed(True) runs afterwards to lay out the panels for the loaded operator without
    ''' clearing an IN list.
    ''' </summary>
    Private Sub dbawhere_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo bad
        initialise_form(Me, False)
        init_menubar(MainMenu1)
        set_backcolor(Me, db)
        load_ops_list(cmbop, True)
        window_setpos_simple(Me, 3, 1, "", False, False, 0, 0, 0, 0, False, False)
        ' This fills the table list once; load_where later reloads it through load_tables with the
        ' right table selected.
        build_tab_combobox(Me.cmbtabs, QB.QTabs, Nothing, Nothing)
        showingval1 = True

        selected_tab = Nothing
        selected_col = Nothing

        ' Counted once, so wheres added by this form in new mode do not extend Next.
        sql_where_count = QB.QWheres.Count
        wc = New QWhere
        wc.QOpt = QOpt
        Select Case pass_where_action
            Case "n"
                comref.Visible = False
                comanother.Visible = True
                Me.Text = "New Where Clause"
                comok.Text = "Add and New"
                ' HAVING for a new clause is set from the opposite of the main form's first HAVING
                ' option.
                If groupquery Then
                    wc.having = Not fgui.opthaving(0).Checked
                Else
                    wc.having = False
                End If
                If Not fsql Is Nothing Then
                    comanother.Visible = False
                    comok.Text = "OK"
                End If
            Case "m"
                Me.Text = "Modify Where Clause"
                comok.Text = "Save"
                comanother.Visible = False
                comref.Visible = True
                ' wc gets a field copy, so passwhere stays unchanged until save_changes.
                copy_where_obj(wc, passwhere)
        End Select

        load_where()
        op_changed(True)
        ' Without the main query form, only columns already in the query can be chosen.
        If fgui Is Nothing Then
            chkqcols.Enabled = False
            chkqcols.Checked = True
        End If
        ' Placeholders go in after load_where, so they appear only where no value was loaded.
        If cmbvalue.Text = "" Then cmbvalue.Text = ENTER_VALUE_HERE
        If cmbvalue2.Text = "" Then cmbvalue2.Text = ENTER_VALUE_HERE
        cmbvalue.Focus()
        Exit Sub
bad:
        err_msg_simple("dbawhere_load", Err.Description)
    End Sub

    ''' <summary>
    ''' Lists the query's tables, shown by name and correlation, and selects the one equal to tab. y
    ''' starts at 1, so the first table is selected when tab is Nothing or not found. For example, a
    ''' match on the second of three tables gives SelectedIndex 1.
    ''' </summary>
    Private Sub load_tables(ByVal tab As QTab)
        On Error GoTo bad
        Dim i As Integer
        Dim y As Integer
        Dim t As QTab
        Dim li As ListItemObj
        'load the table combobox
        y = 1
        cmbtabs.Items.Clear()
        For Each t In QB.QTabs
            li = New ListItemObj(t.TabName & " " & t.Correl_formatted, t)
            Me.cmbtabs.Items.Add(li)
            ' Object.Equals compares the same QTab object, not the names.
            If Object.Equals(tab, t) Then y = cmbtabs.Items.Count
        Next
        ' y <= Count fails only for an empty table list, which clears the column list.
        If y <= cmbtabs.Items.Count Then
            cmbtabs.SelectedIndex = y - 1
            cmbtabs_SelectedIndexChanged(cmbtabs, New System.EventArgs())
        Else
            Me.cmbcols.Items.Clear()
        End If
        Exit Sub
bad:
        err_msg_simple("ltab", Err.Description)
    End Sub

    ''' <summary>
    ''' Copies wc into the controls. The selected table and column come from QB's first table in new
    ''' mode, or from wc.tabcol in modify mode. The operator is mapped onto an option button, and
    ''' the values are unformatted before display. Setup ends with one set_clause call and changed
    ''' reset to False.
    ''' </summary>
    Private Sub load_where()
        On Error GoTo bad
        'copy the values into the screen
        Dim i As Short
        'wc.Op is to be set as the text of the operator which is selected. Value is passed to agsource as wc.op to build the where clause
        dbawhere_setting_up = True
        txtclause.Text = ""
        cmbvalue.Items.Clear()
        cmbvalue.Text = ""

        'load the where clause into the screen
        Dim tabcolname As String
        Dim v1, v2 As String
        If pass_where_action = "n" Then
            ' New mode picks the table at Item(1) and, below, its first column that passes the
            ' chkqcols filter.
            If QB.QTabs.Count > 0 Then selected_tab = QB.QTabs.Item(1)
            If Not selected_tab Is Nothing Then
                Dim ok As Boolean
                For Each tabcol As QTabCol In selected_tab.Cols
                    If chkqcols.Checked Then
                        ok = tabcol.insql
                    Else
                        ok = True
                    End If
                    If ok Then
                        selected_col = tabcol
                        Exit For
                    End If
                Next
                ' selected_coltype follows the chosen column, with "" when none is found.
                If selected_col Is Nothing Then
                    selected_coltype = ""
                Else
                    selected_coltype = selected_col.coltype
                End If
            End If
        Else
            'Find the current where number
            Dim w As QWhere
            i = 0
            For Each w In QB.QWheresSorted
                i = i + 1
                'Note that the current sort order may not be the same as the one used by the datarows
                'so search on the where object
                If Object.Equals(passwhere, w) Then dbawhere_num = i
            Next
            ' A condition with no column is an expression-only clause, so expression mode is
            ' switched on.
            selected_col = wc.tabcol
            If selected_col Is Nothing Then
                chknocol.Checked = True
                selected_coltype = ""
                selected_tab = Nothing
            Else
                chknocol.Checked = False
                selected_coltype = selected_col.coltype
                selected_tab = selected_col.Tab
            End If
        End If

        load_tables(selected_tab)

        'set the table and columns selected
        If selected_col Is Nothing Then
            tabcolname = ""
        Else
            tabcolname = selected_col.Colname
        End If


        ' load_tables' explicit handler call is skipped during setup, so the column list is loaded
        ' here with the saved column as the preferred entry.
        load_cols(selected_tab, tabcolname)
        set_col()

        'set the operator
        'try and set the op using getop function

        For i = 0 To cmbop.Items.Count - 1
            If StrComp(VB6GetItemString(cmbop, i), wc.op, vbTextCompare) = 0 Then
                cmbop.SelectedIndex = i
            End If
        Next

        ' "IS" is treated as "=" so that a stored "is NULL" reaches the "=" branch, which picks
        ' the IS NULL button.
        Dim v As String = wc.op
        If StrComp(v, "IS", vbTextCompare) = 0 Then v = "="
        Select Case v.ToUpper()
            Case "="
                ' An "=" or "is" with value "null" in any case is IS NULL; value1 is blanked so
                ' "null" is not shown as a typed value.
                If wc.value1.ToLower = "null" Then
                    optnull.Checked = True
                    wc.value1 = ""
                Else
                    opts.Checked = True
                End If
            Case "<"
                optlt.Checked = True
            Case ">"
                optgt.Checked = True
            Case "CONTAINS"
                optcontains.Checked = True
            Case "STARTS WITH"
                optstarts.Checked = True
            Case "BETWEEN"
                optbt.Checked = True
            Case "IN"
                optin.Checked = True
            Case "LIKE"
                ' A LIKE value beginning with "%" selects contains, and any other LIKE value
                ' selects starts with.
                If strLeft(wc.value1, 1) = "%" Then
                    optcontains.Checked = True
                Else
                    optstarts.Checked = True
                End If
            Case Else
                optother.Checked = True
                cmbop.Text = v
        End Select

        If wc.tabcol Is Nothing And pass_where_action = "m" Then
            'The first time this was executed with a where clause which was an 
            'expression only (no column).
            chknocol.Checked = True
            txtclause.Text = wc.value1
            cmbvalue.Text = ""
            cmbvalue2.Text = ""
            cmbfunc.Text = ""
        Else
            chknocol.Checked = False
            v1 = wc.value1
            v2 = wc.value2
            ' For aqt_type "O" date columns, a value beginning with to_date (not an IN list) is
            ' unwrapped for display, and the TO_DATE box is ticked so format_val wraps it again
            ' when rebuilding.
            If db.aqt_type = "O" Then
                If strLeft(selected_coltype, 4) = "DATE" Then
                    chktdate.Visible = True
                    If StrComp(strLeft(v1, 7), "to_date", vbTextCompare) = 0 And StrComp(wc.op, "IN", vbTextCompare) <> 0 Then
                        v1 = unformat_date_todate(db, v1)
                        v2 = unformat_date_todate(db, v2)
                        chktdate.Checked = True
                    Else
                        chktdate.Checked = False
                    End If
                End If
            End If

            ' set_chkquotes_ takes the value ByRef, so v1 and v2 come back as the unquoted values
            ' to display, and the quotes checkbox is set from them. IN lists are left as typed.
            If StrComp(wc.op, "IN", vbTextCompare) <> 0 Then
                set_chkquotes_(v1, selected_coltype)
                set_chkquotes_(v2, selected_coltype)
            End If
            showingval1 = True
            cmbvalue.Text = v1
            cmbvalue2.Text = v2
            cmbfunc.Text = wc.func
        End If
        ' chkhaving's handler rebuilds the function list, so the function text is kept in f1 and
        ' put back afterwards.
        Dim f1 As String
        f1 = cmbfunc.Text
        chknot.Checked = wc.opnot
        chkhaving.Checked = wc.having
        cmbfunc.Text = f1
        'changes only via save_change from here
        dbawhere_setting_up = False
        chkhaving.Visible = groupquery

        ' Runs after the flag is cleared so the clause is actually rendered. changed is reset
        ' after it because get_values sets changed.
        set_clause()
        set_prev_next()
        changed = False
        Exit Sub
bad:
        MsgBox("Error in dbawhere.load_where: " & Err.Description)
        dbawhere_setting_up = False
    End Sub

    ''' <summary>
    ''' Decides quoting for a value and column type and reflects it in chkquotes. With a value,
    ''' unformat_literal reports through q whether it was quoted and strips the value in place,
    ''' through the ByRef v. With an empty value, quoting applies when formatting an empty literal
    ''' of that type yields any text.
    ''' </summary>
    Private Sub set_chkquotes_(ByRef v As String, ByRef coltype As String)
        On Error GoTo bad
        'check if the value requires quotes
        Dim q, dec As Boolean
        If Len(v) = 0 Then
            If Len(FORMAT_LITERAL_STRING(db, "", coltype, False, False, False)) = 0 Then
                q = False
            Else
                q = True
            End If
        Else
            v = unformat_literal(db, coltype, v, q)
        End If

        'set quotes checkbox
        chkquotes.Checked = q
        ' Enabled follows q, so a type that takes no quotes cannot be switched to quoted.
        chkquotes.Enabled = q
        '
        Exit Sub
bad:
        err_msg_simple("setq", Err.Description)
    End Sub

    ''' <summary>
    ''' Stores the window position when the form closes.
    ''' </summary>
    Private Sub dbawhere_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        window_savepos_simple(Me, 1, 1, False, 0, 0)
    End Sub

    ''' <summary>
    ''' Only when moving through existing wheres is the current one saved on close; a new clause is
    ''' dropped unless it was added.
    ''' </summary>
    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click

        If dbawhere_num > 0 Then save_changes()
        Me.Close()
    End Sub



    ''' <summary>
    ''' Moves to the next where; the current one is saved first only when OK is enabled.
    ''' </summary>
    Private Sub mennext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mennext.Click
        On Error GoTo bad
        '
        If dbawhere_num >= sql_where_count Then Exit Sub
        If comok.Enabled Then save_changes()
        dbawhere_num = dbawhere_num + 1
        goto_prev_next()
        Exit Sub
bad:
        err_msg_simple("next", Err.Description)
    End Sub

    ''' <summary>
    ''' Same as Next, but moving back, with the lower bound at 1.
    ''' </summary>
    Private Sub menprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprev.Click
        On Error GoTo bad
        'goto last where
        If dbawhere_num <= 1 Then Exit Sub
        If comok.Enabled Then save_changes()
        dbawhere_num = dbawhere_num - 1
        goto_prev_next()
        Exit Sub
bad:
        err_msg_simple("prev", Err.Description)
    End Sub
    ''' <summary>
    ''' dbawhere_num is 1-based, and the grid's sorted rows are 0-based, so position 2 selects row
    ''' index 1. The row's Tag holds the QWhere, which becomes passwhere and is copied into wc
    ''' before the controls are reloaded. fgui must be set.
    ''' </summary>
    Private Sub goto_prev_next()
        Dim row As Xceed.Grid.DataRow
        ' A position outside the grid's rows does nothing.
        If dbawhere_num < 1 Or dbawhere_num > fgui.getXGWhere().DataRows.Count Then Exit Sub
        row = CType(fgui.getXGWhere().GetSortedDataRows(False)(dbawhere_num - 1), Xceed.Grid.DataRow)
        fgui.getXGWhere().CurrentRow = row
        passwhere = row.Tag
        copy_where_obj(wc, passwhere)
        load_where()
    End Sub

    ''' <summary>
    ''' Tells whether v is a bracketed subselect; for a match it returns the inner text, starting
    ''' with "select", in subselect1. Text must begin with "(" and end with ")" after trimming, and
    ''' "select" is compared without regard to case.
    ''' </summary>
    Function interpret_subselect(ByVal v As String, ByRef subselect1 As String) As Boolean
        'is this Where clause a subselect
        interpret_subselect = False
        subselect1 = ""
        v = Trim(v)

        If strLeft(v, 1) <> "(" Or strRight(v, 1) <> ")" Then
            Exit Function
        End If


        ' After removebrak and a trim, the inner text must begin with "select".
        v = removebrak(v).Trim
        If strLeft(v, 6).ToLower() <> "select" Then
            Exit Function
        Else
            subselect1 = v
            interpret_subselect = True
        End If
    End Function

    ''' <summary>
    ''' Loads the value list for the selected column. Index 0 and 1 fetch values through get_vals
    ''' and get_vals_extended, with the abort button visible meanwhile. Index 2 loads constants with
    ''' quotes off. The list is copied to the second value box, and the dropdown of the active box
    ''' opens when it has a dropdown.
    ''' </summary>
    Sub get_values(ByVal index As Integer)
        On Error GoTo bad
        Dim li As Object

        ' Both combo texts must be set, or the user is asked to select a column first.
        If Len(cmbcols.Text) = 0 Or Len(cmbtabs.Text) = 0 Then
            MsgBox("Select a column first")
            Exit Sub
        End If
        If selected_tab Is Nothing Then Exit Sub
        If selected_col Is Nothing Then Exit Sub

        comabort.Visible = True
        cmbvalue.Items.Clear()
        ' index comes from which Get Values button was clicked: 0, 1 or 2.
        Select Case index
            Case 0
                lstvaltype = "V"
                get_vals(db, selected_col.Colname, cmbvalue, statmsg1, comabort, selected_tab.tabname_quoted, "", 500, selected_coltype, Nothing, 0)
                Dim tmp As String = ""
                set_chkquotes_(tmp, selected_coltype)
            Case 1
                lstvaltype = "V"
                get_vals_extended(db, (cmbcols.Text), cmbvalue, statmsg1, comabort, selected_tab.tabname_quoted, Me, Nothing, selected_coltype, Nothing)
                Dim tmp As String = ""
                set_chkquotes_(tmp, selected_coltype)
            Case 2
                lstvaltype = "C"
                build_constants_combobox(db, cmbvalue, selected_coltype, groupquery)
                ' Constants are inserted unquoted, so quoting is switched off.
                chkquotes.Checked = False
        End Select
        comabort.Visible = False
        'copy to cmbvalue2
        cmbvalue2.Items.Clear()
        ' The second value box gets the same entries so BETWEEN can pick both bounds from one
        ' fetch.
        For Each li In cmbvalue.Items
            cmbvalue2.Items.Add(li)
        Next
        ' Only the dropdown style can open; the simple style already shows its list.
        If cmbvalue.Items.Count > 0 And cmbvalue.DropDownStyle = ComboBoxStyle.DropDown Then
            If cmbvalue2.Visible And Not showingval1 Then
                cmbvalue2.DroppedDown = True
            Else
                cmbvalue.DroppedDown = True
            End If
        End If
        ' Once real values are listed, the placeholder text is cleared.
        If cmbvalue.Text = ENTER_VALUE_HERE And cmbvalue.Items.Count > 0 Then
            cmbvalue.Text = ""
        End If
        Exit Sub
bad:
        comabort.Visible = False
        err_msg_simple("vals", Err.Description)
    End Sub

    ''' <summary>
    ''' Any non-empty clause text enables OK. In expression mode, typing marks the clause as
    ''' changed, so save_changes will apply it.
    ''' </summary>
    Private Sub txtclause_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtclause.TextChanged
        Try
            comok.Enabled = Len(txtclause.Text) > 0
            If chknocol.Checked Then changed = True
            SetControlColor(txtclause)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub comdetailv2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdetailv2.Click
        txtdetail = cmbvalue2.Text
        dbatxtdetail.ShowDialog()
        Me.cmbvalue2.Text = txtdetail
    End Sub

    ' copy object 

    Private Sub copy_where_obj(ByVal towhere As QWhere, ByVal fromwhere As QWhere)
        ' Copies each listed field of fromwhere onto towhere, leaving both objects distinct, so wc
        ' and passwhere can be edited and restored independently.
        towhere.expression = fromwhere.expression
        towhere.func = fromwhere.func
        towhere.having = fromwhere.having
        towhere.indentlevel = fromwhere.indentlevel
        towhere.join_clause = fromwhere.join_clause
        towhere.leftbrak = fromwhere.leftbrak
        towhere.op = fromwhere.op
        towhere.opnot = fromwhere.opnot
        towhere.prevop = fromwhere.prevop
        towhere.rightbrak = fromwhere.rightbrak
        towhere.tabcol = fromwhere.tabcol
        towhere.value1 = fromwhere.value1
        towhere.value2 = fromwhere.value2
        towhere.whereorder = fromwhere.whereorder

    End Sub
    ''' <summary>
    ''' A new column resets the function, the operator text and both values, then reapplies the
    ''' column's type settings, the operator panels and the clause.
    ''' </summary>
    Private Sub cmbcols_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbcols.SelectedIndexChanged
        On Error GoTo bad
        If dbawhere_setting_up Then Exit Sub
        If cmbcols.SelectedIndex < 0 Then Exit Sub
        cmbfunc.Text = ""
        cmbop.Text = "="
        cmbvalue.Items.Clear()
        cmbvalue2.Items.Clear()
        cmbvalue.Text = ""
        cmbvalue2.Text = ""
        ' The local name shadows the field, so the field is set through Me.
        Dim selected_col As QTabCol
        Dim li As ListItemObj
        li = cmbcols.SelectedItem
        selected_col = li.Data
        Me.selected_col = selected_col

        set_col()

        ' The stored values are cleared as well as the boxes, so the old column's values do not
        ' reach the clause.
        If Not selected_col Is Nothing Then
            wc.value1 = ""
            wc.value2 = ""
        End If
        ' op_changed already ends with set_clause, so the next call renders the clause a second
        ' time.
        op_changed()
        set_clause()
        Exit Sub
bad:
        err_msg_simple("lstcols_sic", Err.Description)
    End Sub

    ''' <summary>
    ''' Sets selected_coltype from the current column, "" when none is selected, and refreshes the
    ''' column info. The date/time picker button is shown when the type name contains "date" or
    ''' "time" in any case.
    ''' </summary>
    Private Sub set_col()
        If selected_col Is Nothing Then
            selected_coltype = ""
            stattab.Items(0).Text = ""
            stattab.Items(1).Text = ""
            stattab.Items(2).Text = ""
            Me.cmbfunc.Items.Clear()
        Else
            selected_coltype = selected_col.coltype
            set_col_info()
        End If
        comsdate.Visible = selected_coltype.ToLower.Contains("date") Or selected_coltype.ToLower.Contains("time")

        ' Outside setup, a column change empties the value list and text; during load_where they
        ' are kept for the loaded values.
        If Not dbawhere_setting_up Then
            cmbvalue.Items.Clear()
            cmbvalue.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Reruns the table handler, so the column list is rebuilt under the new filter.
    ''' </summary>
    Private Sub chkqcols_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkqcols.CheckedChanged
        On Error GoTo bad

        Me.cmbtabs_SelectedIndexChanged(cmbtabs, New System.EventArgs())
        Exit Sub
bad:
        err_msg_simple("chkq", Err.Description)

    End Sub

    Private Sub opts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opts.CheckedChanged
        op_changed()
    End Sub

    Private Sub optgt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optgt.CheckedChanged

        op_changed()


    End Sub

    Private Sub optlt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optlt.CheckedChanged

        op_changed()

    End Sub

    Private Sub optstarts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optstarts.CheckedChanged
        op_changed()

    End Sub

    Private Sub optcontains_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optcontains.CheckedChanged
        op_changed()

    End Sub

    Private Sub optl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optin.CheckedChanged
        op_changed()
    End Sub
    ''' <summary>
    ''' Reads the value boxes into wc.value1 and wc.value2 for the current operator, and marks the
    ''' clause as changed. This overload takes no arguments and is called from set_clause;
    ''' get_values(index) fills the lists.
    ''' </summary>
    Private Sub get_values()
        On Error GoTo bad

        If dbawhere_setting_up Then Exit Sub
        changed = True
        ' With the value panel hidden, the stored values are left unchanged.
        If pnlval.Visible Then
            ' IN, CONTAINS and STARTS WITH keep the typed text as is; any quoting for them is
            ' added later.
            If StrComp(wc.op, "IN", vbTextCompare) = 0 Or StrComp(wc.op, "CONTAINS", vbTextCompare) = 0 Or StrComp(wc.op, "STARTS WITH", vbTextCompare) = 0 Then
                If cmbvalue.Text = ENTER_VALUE_HERE Then
                    wc.value1 = ""
                Else
                    wc.value1 = cmbvalue.Text
                End If
            Else
                ' Other operators store the formatted literal, quoted or TO_DATE-wrapped as
                ' format_val decides.
                wc.value1 = format_val(cmbvalue.Text)
            End If
            ' Surrounding brackets are removed, because the IN list is bracketed when the clause
            ' is rendered.
            If StrComp(wc.op, "IN", vbTextCompare) = 0 Then
                wc.value1 = removebrak(wc.value1)
                ' A single IN value with quoting on and no quote at either end is formatted like a
                ' plain value. For example, abc goes through format_val, while 'abc' or a,b stays
                ' as typed.
                If InStr(wc.value1, ",") = 0 And chkquotes.Checked Then
                    If strLeft(wc.value1, 1) <> "'" And strRight(wc.value1, 1) <> "'" Then
                        wc.value1 = format_val(cmbvalue.Text)
                    End If
                End If
            End If

            ' Only BETWEEN, matched in upper case, keeps a second value.
            If wc.op = "BETWEEN" Then
                wc.value2 = format_val(cmbvalue2.Text)
            Else
                wc.value2 = ""
            End If
        End If

        Exit Sub
bad:
        err_msg_simple("valt", Err.Description)
    End Sub
    ''' <summary>
    ''' Turns a typed value into its SQL literal for the selected column, using chkquotes, chktdate
    ''' and the column type.
    ''' </summary>
    Function format_val(ByVal v As String) As String
        'format a value according to the currently selected column
        'for reliability

        Dim q As Boolean
        'In certain conditions, the value needs to be quoted
        q = chkquotes.Checked
        ' A subselect is never quoted.
        If is_subselect(v) Then q = False
        ' TO_DATE wrapping applies when its box is visible and ticked and the value did not come
        ' from the constants list.
        If chktdate.Visible And chktdate.Checked And lstvaltype <> "C" Then
            'load value with to_date()
            format_val = format_date_todate(db, v, q)
        Else
            ' Quoted values, and any BIT column, are formatted as literals of the column's type;
            ' everything else is formatted as type "INT".
            If (q And Not chktdate.Checked) Or UCase(selected_coltype) = "BIT" Then
                format_val = FORMAT_LITERAL_STRING(db, v, selected_coltype, False, False, False)
            Else
                format_val = FORMAT_LITERAL_STRING(db, v, "INT", False, False, False)
            End If
        End If
    End Function


    ''' <summary>
    ''' Acts only when the box is ticked: it sets HAVING and rebuilds the function list. Unticking
    ''' changes nothing here, and save_changes reads the checkbox itself.
    ''' </summary>
    Private Sub chkhaving_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkhaving.CheckStateChanged

        On Error GoTo bad
        If sender.checked Then
            wc.having = chkhaving.Checked
            build_func_combobox(db, cmbfunc, selected_coltype, wc.having, "", False)
            changed = True
        End If
        Exit Sub
bad:
        err_msg_simple("having", Err.Description)
    End Sub


    Private Sub optnull_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optnull.CheckedChanged
        op_changed()
    End Sub

    Private Sub optbt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optbt.CheckedChanged
        op_changed()
    End Sub

    ''' <summary>
    ''' Switches between column mode and expression mode. ok is True in column mode, which makes
    ''' txtclause read-only and enables the table, column, function and value controls.
    ''' </summary>
    Private Sub chknocol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chknocol.CheckedChanged
        optb.Enabled = chknocol.Checked
        On Error GoTo bad

        ' The state comes from the sender, so this handler assumes it is raised by a CheckBox.
        Dim ok As Boolean = Not DirectCast(sender, CheckBox).Checked
        txtclause.ReadOnly = ok
        cmbtabs.Enabled = ok
        cmbcols.Enabled = ok
        cmbfunc.Enabled = ok
        chkqcols.Enabled = ok
        comdetailf.Enabled = ok
        optb.Enabled = ok
        pnlvalue.Enabled = ok
        If Not ok And Not dbawhere_setting_up Then
            statmsg1.Text = "Type your Where Clause directly into the Where Clause box. This must be an expression which returns TRUE or FALSE."
        Else
            statmsg1.Text = ""
        End If
        ' Entering expression mode drops any column values, except while load_where sets up.
        If Not ok And Not dbawhere_setting_up Then
            wc.value1 = ""
            wc.value2 = ""
        End If
        set_clause()
        changed = True
        Exit Sub
bad:
        err_msg_simple("qtype", Err.Description)

    End Sub

    Private Sub comstab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub load_collist(ByVal schema As String, ByVal tname As String, ByRef cname As String)
    End Sub


    ''' <summary>
    ''' Focus on the first value box makes it the target of getval and setval. Its label shows only
    ''' when the second box is visible, which happens for BETWEEN.
    ''' </summary>
    Private Sub cmbvalue_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbvalue.GotFocus
        cmbvalue.SelectAll()
        If cmbvalue2.Visible Then
            lbl1.Visible = True
        Else
            lbl1.Visible = False
        End If
        lbl2.Visible = False
        showingval1 = True
        set_value()
    End Sub

    Private Sub cmbvalue_TabStopChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbvalue.TabStopChanged

    End Sub
    ''' <summary>
    ''' Each keystroke greys or ungreys the placeholder and rebuilds the clause; exceptions are
    ''' ignored.
    ''' </summary>
    Private Sub cmbvalue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbvalue.TextChanged
        Try
            SetControlColor(cmbvalue)
            set_clause()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Focus on the second value box redirects getval and setval, so pickers and Get Values act on
    ''' the second BETWEEN bound.
    ''' </summary>
    Private Sub cmbvalue2_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbvalue2.GotFocus
        cmbvalue2.SelectAll()
        lbl1.Visible = False
        lbl2.Visible = True
        showingval1 = False
        set_value()
    End Sub

    Private Sub cmbvalue2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbvalue2.TextChanged
        Try
            SetControlColor(cmbvalue2)
            set_clause()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Greys the text box while it shows the placeholder.
    ''' </summary>
    Private Sub SetControlColor(ByVal c As TextBox)
        If c.Text = ENTER_VALUE_HERE Then
            c.ForeColor = Color.DarkGray
        Else
            c.ForeColor = SystemColors.ControlText
        End If
    End Sub
    Private Sub SetControlColor(ByVal c As ComboBox)
        Dim so As Boolean = False
        ' A combo box is greyed only when its list is empty, so the placeholder next to fetched
        ' values shows in normal colour.
        If c.Items.Count = 0 And c.Text = ENTER_VALUE_HERE Then so = True
        If so Then
            c.ForeColor = Color.DarkGray
        Else
            c.ForeColor = SystemColors.ControlText
        End If
    End Sub

    ''' <summary>
    ''' Opens the IN-list builder on the current value box text. Quoting and TO_DATE flags are
    ''' computed as in format_val. The dialog reports back through pass_sql and pass_rc on this
    ''' form.
    ''' </summary>
    Private Sub comin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comin.Click

        On Error GoTo bad
        If selected_tab Is Nothing Then Exit Sub
        If selected_col Is Nothing Then Exit Sub
        If db Is Nothing Then Exit Sub

        pass_sql = cmbvalue.Text
        If pass_sql = ENTER_VALUE_HERE Then pass_sql = ""
        pass_rc = 0
        dbawherein.f = Me
        dbawherein.db = db
        dbawherein.tabname = selected_tab.TabName
        dbawherein.colname = selected_col.Colname
        dbawherein.do_quotes = chkquotes.Checked And Not chktdate.Checked
        dbawherein.do_todate = chktdate.Visible And chktdate.Checked And lstvaltype <> "C"
        dbawherein.coltype = selected_coltype
        dbawherein.ShowDialog()
        ' Only an accepted result (pass_rc = 1) replaces the value box text.
        If pass_rc = 1 Then cmbvalue.Text = pass_sql

        Exit Sub
bad:
        err_msg_simple("comin", Err.Description)

    End Sub

    ''' <summary>
    ''' Opens the subselect builder on the active value box's text, and writes back the result only
    ''' when it returns pass_rc 1.
    ''' </summary>
    Private Sub comsubs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comsubs.Click

        On Error GoTo bad
        If db Is Nothing Then Exit Sub
        dbawheresub.pass_sql = getval()
        dbawheresub.pass_rc = 0
        dbawheresub.qb = QB
        dbawheresub.db = db
        dbawheresub.IsWhereClause = True

        dbawheresub.ShowDialog()
        If dbawheresub.pass_rc = 1 Then setval(dbawheresub.pass_sql)
        Exit Sub
bad:
        err_msg_simple("comsubs", Err.Description)
    End Sub
    ''' <summary>
    ''' True when the text, after trimming and removebrak, begins with "select" in any case. Nothing
    ''' or empty text gives False.
    ''' </summary>
    Private Function is_subselect(ByVal sql As String) As Boolean
        is_subselect = False
        If sql Is Nothing Then Exit Function
        sql = removebrak(sql.Trim)
        If sql = "" Then Exit Function
        If strLeft(sql.Trim.ToLower, 6) = "select" Then is_subselect = True
    End Function
    ''' <summary>
    ''' Opens the date picker on the active value box's text; a non-empty result replaces that text.
    ''' selected_col must be set, because its collen is read, and any error goes to the handler.
    ''' </summary>
    Private Sub comsdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comsdate.Click
        On Error GoTo bad
        dbadate.db = db
        dbadate.indate = getval()
        dbadate.colprecision = selected_col.collen
        'datatype is 1 to 6
        dbadate.datatype = col_type2(db.db_group, selected_coltype)    'AQTCol.DATE_ or TIME_
        dbadate.ShowDialog()
        If dbadate_result <> "" Then setval(dbadate_result)
        Exit Sub
bad:
        err_msg_simple("comsdate", Err.Description)
    End Sub
    ''' <summary>
    ''' Returns the active value box's text, with the placeholder read as "".
    ''' </summary>
    Private Function getval() As String
        If showingval1 Then
            getval = cmbvalue.Text
        Else
            getval = cmbvalue2.Text
        End If
        If getval = ENTER_VALUE_HERE Then getval = ""
    End Function
    ''' <summary>
    ''' Writes v into the value box that getval reads from.
    ''' </summary>
    Private Sub setval(ByVal v As String)
        If showingval1 Then
            cmbvalue.Text = v
        Else
            cmbvalue2.Text = v
        End If
    End Sub

    ''' <summary>
    ''' The simple-style value box is stretched down to 10 pixels above the Get Values buttons. Both
    ''' value boxes are widened to end 10 pixels left of pnlval, unless that width would not be
    ''' positive.
    ''' </summary>
    Private Sub pnlvalue_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlvalue.Resize
        If cmbvalue.DropDownStyle = ComboBoxStyle.Simple Then
            cmbvalue.Height = _comvals_0.Top - cmbvalue.Top - 10
        End If
        Dim w As Integer
        w = pnlval.Left - cmbvalue.Left - 10
        If w > 0 Then
            cmbvalue.Width = w
            cmbvalue2.Width = w
        End If
    End Sub

    Private Sub menh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menh.Click
        Dim hid As Integer = 220
        show_help(hid, Me)
    End Sub

    Private Sub _comvals_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comvals_1.Click
        get_values(1)
    End Sub

    Private Sub _comvals_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comvals_2.Click
        get_values(2)
    End Sub

    Private Sub cmbvalue2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbvalue2.SelectedIndexChanged

    End Sub


    Private Sub txtclause_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtclause.Enter
        FilterEnter(txtclause, ENTER_VALUE_HERE)

    End Sub

    Private Sub txtclause_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtclause.Leave
        FilterReset(txtclause, ENTER_VALUE_HERE)

    End Sub

    Private Sub cmbvalue_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbvalue.Enter
        FilterEnter(cmbvalue, ENTER_VALUE_HERE)

    End Sub

    Private Sub cmbvalue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbvalue.Leave
        FilterReset(cmbvalue, ENTER_VALUE_HERE)
    End Sub

    Private Sub cmbvalue2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbvalue2.Enter
        FilterEnter(cmbvalue2, ENTER_VALUE_HERE)
    End Sub

    Private Sub cmbvalue2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbvalue2.Leave
        FilterReset(cmbvalue2, ENTER_VALUE_HERE)
    End Sub

    ''' <summary>
    ''' Recolours the status message whenever its text changes.
    ''' </summary>
    Private Sub statmsg1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statmsg1.TextChanged
        set_toolstrip_color(statmsg1)
    End Sub

End Class
