' Provides a dialog that picks a table and one of its columns and builds a SQL WHERE clause
' limiting which values of that column are fetched. On load, load_collist fills the column list
' and set_col records the column's type, adjusts the option buttons through set_where and calls
' gen_where. Every change of option or value text reruns gen_where, which writes the clause into
' txtwhere and enables OK only once the required values are entered. OK copies the database,
' table, column, clause, values, option and item count into the get_vals_* globals. Cancel, like
' Load, sets get_vals_db to Nothing, so a caller can detect a cancelled dialog that way; db must
' be set before the form is shown.
Option Strict Off
Option Explicit On

Partial Friend Class dbavals
	Inherits System.Windows.Forms.Form
	Public db As AQTDatabase
	Public cname As String
	Public stat1 As StatusStrip
	Public comabort As System.Windows.Forms.Button

	'tablename to get values for
	Public valtname As String
    ''' <summary>
    ''' Slot in tabinfo returned by get_colinfo; set_col treats 0 as no table loaded.
    ''' </summary>
    Private slotno As Short
    Private col_type As String
    Private coltype2 As String 'as above, except two char type (date, num, char)
    Private colname As String

    ''' <summary>
    ''' Placeholder shown in empty value boxes; gen_where counts it as no value and SetControlColor
    ''' greys it.
    ''' </summary>
    Private Const ENTER_VALUE As String = "Enter a value here"

    Public val1 As String
    Public val2 As String
    ''' <summary>
    ''' Selected option 0 to 4, matching the Select Case in gen_where and the opts lookup.
    ''' </summary>
    Public opt As Short

	''' <summary>
	''' Begins-with and contains embed the raw text with single quotes doubled, for example O'Neil
	''' under contains gives WHERE col LIKE '%O''Neil%'. Between and greater-than use the values
	''' formatted for the column type instead.
	''' </summary>
	Public Sub gen_where()
		'generates the where clause for the given type and value
		'to be used both in get_vals and dbafilter
        Dim whr, val_1, val_2, colq As String

		On Error GoTo gen_where_err

		whr = ""

		' With no column chosen yet, txtwhere keeps its previous text.
		If col_type = "" Then
			Exit Sub
		End If

        ' Options 1 to 4 need the first value and option 3 also needs the second; until then OK
        ' stays disabled and txtwhere is not updated.
        If opt > 0 Then
            If txtval1.Text = "" Or txtval1.Text = ENTER_VALUE Then
                comok.Enabled = False
                Exit Sub
            End If
        End If

        If opt = 3 Then
            If txtval2.Text = "" Or txtval2.Text = ENTER_VALUE Then
                comok.Enabled = False
                Exit Sub
            End If
        End If

        comok.Enabled = True

        ' When the date checkbox is shown and ticked and the column's two-char type is S, both
        ' values go through format_date_todate rather than the ordinary literal formatting.
        If (chktdate.Visible = True And chktdate.CheckState = System.Windows.Forms.CheckState.Checked) And (coltype2 = "S") Then
			val_1 = ODBCCode.format_date_todate(db, txtval1.Text, True)
			val_2 = ODBCCode.format_date_todate(db, txtval2.Text, True)
		Else
			val_1 = format_literal_string(db, txtval1.Text, col_type, False, False, False)
			val_2 = format_literal_string(db, txtval2.Text, col_type, False, False, False)
		End If

		colq = format_col_name(db, colname, False, False)

        Select Case opt

            Case 0 'all values
                whr = ""
            Case 1 'begins with
                whr = colq & " LIKE '" & Replace(txtval1.Text, "'", "''") & "%'"
            Case 2 'contains
                whr = colq & " LIKE '%" & Replace(txtval1.Text, "'", "''") & "%'"
            Case 3 'is between
                whr = colq & " BETWEEN " & val_1 & " AND " & val_2
            Case 4 'is greater than
                whr = colq & " > " & val_1

        End Select

        ' The prefix is added only when there is a condition, so All Values leaves txtwhere empty.
        If Len(whr) > 0 Then
            whr = "WHERE " & whr
        End If
        txtwhere.Text = whr

		Exit Sub

gen_where_err:
        ' Err.Description is saved before err_msg_simple and restored after it.
        Dim msg As String : msg = Err.Description
        err_msg_simple("gen_where", msg, "")
        Err.Description = msg
    End Sub

    ''' <summary>
    ''' Returns the colno of the column named cname, 1 when no name is given and the table has
    ''' columns, and otherwise 0, which set_col ignores.
    ''' </summary>
    Function load_collist(ByRef cname As String) As Short
        Dim ret As Short = 0

        slotno = get_colinfo(db, txttab.Text, "", "", "", "", "", ToolStripStatusLabel1, comabort, False, False, False, "", Nothing, False, "T", True, "", False)

        cmbcol.Items.Clear()
        For Each c As column_type In tabinfo(slotno).cols
            cmbcol.Items.Add(c.Name)
        Next


        If cname <> "" Then
            cmbcol.Text = cname
            For Each c As column_type In tabinfo(slotno).cols
                If c.Name = cname Then ret = c.colno
            Next
        Else
            If tabinfo(slotno).cols.Count > 0 Then ret = 1
        End If

        Return ret

    End Function


    ''' <summary>
    ''' cnum is a 1-based position in tabinfo(slotno).cols. col_type and coltype2 must be set before
    ''' set_where, which reads coltype2, and gen_where runs last on the new type.
    ''' </summary>
    Private Sub set_col(ByRef cnum As Short)

        Dim coltype As Short
        Dim c As column_type

        On Error GoTo ptrap
        If slotno = 0 Or cnum = 0 Then Exit Sub

        c = tabinfo(slotno).cols.Item(cnum)
        col_type = c.type
        colname = c.Name
        frame1.Text = "Get Values where " & colname

        coltype = col_type_rev(db.db_group, col_type, False)
        coltype2 = col_type2(coltype)

        statmsg.Text = c.typefull

        set_where(col_type)

        gen_where()

        Exit Sub
ptrap:
        Dim msg As String : msg = Err.Description
        err_msg_simple("dbavals_setcols", msg, "")
        Err.Description = msg
    End Sub

	''' <summary>
	''' The parameter is not used; the option states depend only on coltype2.
	''' </summary>
	Public Sub set_where(ByRef ctype_Renamed As String)

		opts(0).Text = "All Values"

		' LIKE options stay enabled only for C. For N, D, T and S they are disabled, and a checked
		' one falls back to All Values. B and Y leave the buttons unchanged.
		Select Case coltype2
			Case "C"
				opts(1).Enabled = True
				opts(2).Enabled = True
				opts(4).Text = "is greater than"
			Case "N"
				opts(1).Enabled = False
				opts(2).Enabled = False
				opts(4).Text = "is greater than"
				If opts(1).Checked = True Or opts(2).Checked = True Then
					opts(0).Checked = True
				End If
			Case "D", "T", "S"
				opts(1).Enabled = False
				opts(2).Enabled = False
                opts(4).Text = "is more recent than"
                If opts(1).Checked = True Or opts(2).Checked = True Then
                    opts(0).Checked = True
                End If
			Case "B"
			Case "Y"
		End Select
	End Sub

    Private Sub cmbcol_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbcol.SelectedIndexChanged

        Dim cnum As Short
        ' The combo index is 0-based and columns are 1-based; no selection (-1) gives 0, which
        ' set_col skips.
        cnum = cmbcol.SelectedIndex + 1

        set_col(cnum)

    End Sub

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        ' A Nothing get_vals_db tells the caller that the dialog was cancelled.
        get_vals_db = Nothing
        Me.Close()
    End Sub

    Private Sub Command1_Click()

    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click

        get_vals_db = db
        get_vals_tname = txttab.Text
        get_vals_cname = colname
        get_vals_where = txtwhere.Text

        get_vals_val1 = txtval1.Text
        get_vals_val2 = txtval2.Text
        get_vals_opt = opt
        get_vals_coltype = col_type
        ' Val turns non-numeric text into 0.
        get_vals_numitems = Val(txtvals.Text)

        Me.Close()

    End Sub

    Private Sub comtab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comtab.Click

        ' dbanewtab is configured through its shared fields before being shown modally, and its
        ' picks come back through the dbanewtab_* globals.
        dbanewtab_tabonly = True
        dbanewtab_schemaonly = False
        dbanewtab_comfrom = "C"
        dbanewtab.showdblist = True
        dbanewtab.allow_diffdb = True
        dbanewtab.showcopy = False
        dbanewtab.db = db
        dbanewtab.dbg = db.db_group
        dbanewtab.set_table_list(valtname & Chr(1))
        dbanewtab.title = "Select Table"
        dbanewtab_type = ""

        dbanewtab.ShowDialog()

        ' An empty table name means nothing was picked, and the form is left as it was.
        If Len(dbanewtab_tabname) > 0 Then
            txttab.Text = dbanewtab_tabname_quoted
            If Not dbanewtab_db Is Nothing Then
                ' The database is replaced only when a different one was picked, and txtdbs shows
                ' its name.
                If Not Object.Equals(dbanewtab_db, db) Then
                    db = dbanewtab_db
                    txtdbs.Text = db.name
                End If
            End If

            Dim cnum As Short
            ' Reloading with an empty name selects the first column of the new table.
            cnum = load_collist("")
            set_col((cnum))
            cmbcol.Text = colname

            ' The date checkbox is offered only when aqt_type is "O".
            chktdate.Visible = (db.aqt_type = "O")
            gen_where()
        End If


    End Sub

    Private Sub dbavals_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim cnum As Short
        initialise_form(Me, False)

		txttab.Text = valtname
		txtdbs.Text = db.name
		txtvals.Text = 500
		txtvals.Text = get_vals_numitems
		cnum = load_collist(cname)
		cmbcol.Text = cname 'should be set
		set_col((cnum))

		' Any close other than OK leaves get_vals_db as Nothing.
		get_vals_db = Nothing

        chktdate.Visible = (db.aqt_type = "O")

		window_setpos_simple(Me, 1, 15, "getvals", False, False, 0, 0, 0, 0, False, False)
        ' Checking the button runs opts_CheckedChanged, which sets opt and may put the placeholder
        ' in the boxes. The saved values below then overwrite it.
        opts(opt).Checked = True

        If opt > 0 Then
            txtval1.Text = get_vals_val1
            txtval2.Text = get_vals_val2
        End If


	End Sub

    Private Sub dbavals_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        window_savepos_simple(Me, 1, 15, False, 0, 0)
    End Sub

    Private Sub opts_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _opts_0.CheckedChanged, _opts_1.CheckedChanged, _opts_2.CheckedChanged, _opts_3.CheckedChanged, _opts_4.CheckedChanged
        ' CheckedChanged fires for the button being cleared as well; only the newly checked one
        ' acts. Its Tag holds the option number.
        If eventSender.Checked Then
            Dim k As Short = Val(eventSender.tag)

            If k = 3 Then
                Label4.Visible = True
                txtval2.Visible = True

                If Me.txtval2.Text = "" Then
                    Me.txtval2.Text = ENTER_VALUE
                End If

            Else
                Label4.Visible = False
                txtval2.Visible = False

            End If

            opt = k
            ' The value panel is usable for every option except All Values.
            Panel1.Enabled = k > 0

            If k = 0 Then
                ' All Values clears the first value so gen_where needs no input.
                txtval1.Text = ""
            Else
                If txtval1.Text = "" Then txtval1.Text = ENTER_VALUE
            End If

            gen_where()

        End If
    End Sub

    Private Sub ststmsg_PanelClick(ByVal Panel As System.Windows.Forms.ToolStripStatusLabel)

    End Sub


    Private Sub txtval1_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtval1.TextChanged
        SetControlColor(txtval1)
        gen_where()
    End Sub

    Private Sub txtval2_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtval2.TextChanged
        SetControlColor(txtval2)
        gen_where()
    End Sub

    Private Sub SetControlColor(c As Control)
        ' Placeholder text is shown grey, and real input in the normal text colour.
        If c.Text = ENTER_VALUE Then
            c.ForeColor = Color.DarkGray
        Else
            c.ForeColor = SystemColors.ControlText
        End If
    End Sub


    Private Sub txtval1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtval1.Enter
        ' Both boxes pass the same placeholder to the shared enter and leave helpers.
        FilterEnter(txtval1, ENTER_VALUE)
    End Sub

    Private Sub txtval1_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtval1.Leave
        FilterReset(txtval1, ENTER_VALUE)
    End Sub

    Private Sub txtval2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtval2.Enter
        FilterEnter(txtval2, ENTER_VALUE)
    End Sub

    Private Sub txtval2_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtval2.Leave
        FilterReset(txtval2, ENTER_VALUE)
    End Sub

    ''' <summary>
    ''' Maps an option number to its radio button; any value other than 0 to 3 returns _opts_4.
    ''' </summary>
    Private Function opts(ByVal index As Short) As System.Windows.Forms.RadioButton
        Select Case index
            Case 0
                Return _opts_0
            Case 1
                Return _opts_1
            Case 2
                Return _opts_2
            Case 3
                Return _opts_3
            Case Else
                Return _opts_4
        End Select
    End Function


End Class
