Option Explicit On 

Friend Class dbawheresub
    Inherits System.Windows.Forms.Form
	
	Friend db As AQTDatabase
	Friend qb As aqtQB
	Public pass_sql As String
	Public pass_rc As Short ' 1=ok
    Public IsWhereClause As Boolean

    Private Sub comstab_Click(sender As Object, e As EventArgs) Handles comstab.Click
        dbanewtab_tabonly = False
        dbanewtab_schemaonly = False
        dbanewtab_comfrom = "C"
        dbanewtab.showdblist = False
        dbanewtab.allow_diffdb = False
        dbanewtab.showcopy = False
        dbanewtab.db = db
        dbanewtab.dbg = db.db_group
        dbanewtab.QB = qb
        dbanewtab.title = "Select Table"
        dbanewtab_type = ""
        dbanewtab.ShowDialog()

        Dim schema As String
        Dim tabname As String
        Dim tab As String

        ' seltabs is read from index 1 and only the first selected table is used.
        If seltabsnum > 0 Then
            txtstab.Text = seltabs(1).tabname_quoted
            'field list 
            schema = seltabs(1).Schema
            tabname = seltabs(1).tabname
            tab = ""
            Call load_collist(schema, tabname, tab)
        End If

        Dim tj As QTabJoin
        Dim jc As QJoinCol
        Dim wc As String
        If seljoins.Count > 0 Then
            tj = seljoins.Item(1)
            wc = ""
            For Each jc In tj.JoinCols
                If wc <> "" Then wc = wc & " AND "
                wc = wc & "a." & jc.TabCol1.Colname & " = " & jc.TabCol2.Colname
            Next jc
            txtsw.Text = wc
        End If
    End Sub

    Private Sub comself_Click(sender As Object, e As EventArgs) Handles comself.Click
        ' txtdetail carries the text into dbatxtdetail and back, and is always written back after
        ' the dialog closes.
        txtdetail = cmbsfunc.Text
        dbatxtdetail.ShowDialog()
        cmbsfunc.Text = txtdetail
    End Sub

    Private Sub comdetsw_Click(sender As Object, e As EventArgs) Handles comdetsw.Click
        txtdetail = txtsw.Text
        dbatxtdetail.ShowDialog()
        txtsw.Text = txtdetail
    End Sub

    Private Sub comquery_Click(sender As Object, e As EventArgs) Handles comquery.Click
        txtdetail = txtquery.Text
        dbatxtdetail.ShowDialog()
        txtquery.Text = txtdetail
    End Sub

    Private Sub cmbscol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbscol.SelectedIndexChanged
        Dim colname As String
        Dim o As ListItemObj

        On Error GoTo errorh
        ' SelectedItem is Nothing after the list is cleared or when text is typed instead of
        ' picked.
        If cmbscol.SelectedItem Is Nothing Then Exit Sub
        o = cmbscol.SelectedItem
        colname = o.Data
        Call build_func_combobox(db, cmbsfunc, colname, True, "")
        Exit Sub
errorh:
        Call err_msg_simple("cmbscol_sic", Err.Description)
    End Sub

    'load the column names
    Private Sub load_collist(ByVal schema As String, ByVal tname As String, ByRef cname As String)

        'field list 
        Dim C As column_type
        Dim cn As String
        Dim ret_rc As Short
        Dim co As ListItemObj
        Dim deflist As Short

        'if multiple tables get the correct column list line by line
        ret_rc = get_colinfo(db, "", schema, tname, "", "", "", statmsg, comabort, False, False, False, "", Nothing, False, "T", True, "", False)
        If colinfo_err <> "" Then statmsg.Text = "Cannot get columns for table: " & colinfo_err
        deflist = 0

        ' Clear first so picking another table does not append to the old list.
        cmbscol.Items.Clear()
        For Each C In tabinfo(ret_rc).cols
            cn = C.Name
            co = New ListItemObj(cn, C.Type)
            cmbscol.Items.Add(co)
            If cn = cname Then deflist = cmbscol.Items.Count - 1
        Next C
        If cname = "" And cmbscol.Items.Count > 0 Then
            ' Selecting here fires SelectedIndexChanged, which fills the function list for that
            ' column.
            cmbscol.SelectedIndex = deflist
        End If
    End Sub

    Private Sub chksq_CheckedChanged(sender As Object, e As EventArgs) Handles chksq.CheckedChanged
        Dim bb As Boolean

        ' Exactly one of the builder panel and the free-text box is enabled at a time.
        bb = Not chksq.Checked
        pnlsubs.Enabled = bb
        txtquery.Enabled = Not bb
        comquery.Enabled = Not bb
    End Sub

    Private Sub comcan_Click(sender As Object, e As EventArgs) Handles comcan.Click
        Me.Close()
    End Sub

    Private Sub comabort_Click(sender As Object, e As EventArgs) Handles comabort.Click
        AbortQuery(db, comabort.Tag)
    End Sub

    Private Sub dbawheresub_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        initialise_form(Me, False)
        set_backcolor(Me, db)
        statmsg.Text = ""
        Call set_subselect_value(pass_sql)
        If IsWhereClause Then
            Label3.Text = "Use a SubSelect to compare to a column in another table"
            Label4.Visible = False
            Me.Text = "Build SubSelect Clause"
        Else
            Label3.Text = "Use a SubSelect to select a column from another table"
            Label4.Visible = True
            Me.Text = "Build Column SubSelect expression"
        End If
    End Sub

    Private Function set_subselect() As String

        Dim t As String
        Dim s As String
        Dim f As String

        set_subselect = ""
        If chksq.Checked Then
            t = txtquery.Text
        Else
            ' Returns an empty string, without brackets, when no table or column is given, so OK
            ' then hands back "" even though pass_rc is set to 1.
            If txtstab.Text = "" Or cmbscol.Text = "" Then Return set_subselect
            t = "select"
            If chksd.Checked Then t = t & " DISTINCT"
            'get any function the user has specified
            s = cmbscol.Text
            s = format_col_name(db, s, False, False)
            f = cmbsfunc.Text
            ' The function text uses ":" as the column placeholder, and every ":" is replaced. For
            ' example "max(:)" with column price gives "max(price)".
            If f <> "" Then s = Replace(f, ":", s)
            t = t & " " & s
            t = t & " from " & txtstab.Text
            If txtscorr.Text.Trim <> "" Then t = t & " " & txtscorr.Text.Trim
            If txtsw.Text.Trim <> "" Then
                t = t & " where " & txtsw.Text
            End If
        End If
        ' Both builder and free-text results are wrapped in brackets so the caller can drop the
        ' clause straight into a comparison or column list.
        set_subselect = "(" & t & ")"
    End Function

    'as before but the Uery is a subselect
    Private Sub set_subselect_value(ByVal inquery As String)

        Dim qc As QCol
        Dim qt As QTab
        Dim tc As QTabCol
        Dim i As ListItemObj
        Dim qbi As aqtQB

        txtstab.Text = ""
        cmbscol.Text = ""
        cmbsfunc.Text = ""
        cmbscol.Items.Clear()
        cmbsfunc.Items.Clear()
        txtsw.Text = ""
        txtquery.Text = ""
        txtscorr.Text = ""
        ' Clearing this runs chksq_CheckedChanged, which re-enables the builder panel before
        ' parsing decides the mode.
        chksq.Checked = False
        'remove any begin and end brackets
        inquery = removebrak(inquery.Trim)
        'if nothing return
        If inquery = "" Then Exit Sub
        ' Only text starting with "select", in any case, is parsed; anything else leaves every
        ' field cleared and the query is dropped.
        If strLeft(inquery.Trim.ToLower, 6) <> "select" Then Exit Sub
        'if we are only handling QB queries then set UI back to subselect and fill in elements
        qbi = New aqtQB
        qbi.InterpretSQL(db, inquery, False)
        'if there is more than one table then go to the builder, can only support 1 table for simple builder
        If qbi.QTabs.Count <> 1 Then
        Else
            'if a couunt or more than 1 column then go to the builder
            If qbi.QCols.Count <> 1 Then
            Else
                ' Reached only with exactly one table and one column; every other shape falls
                ' through to free-text mode holding the original query.
                qc = qbi.QCols.Item(1)
                qt = qbi.QTabs.Item(1)
                txtstab.Text = qt.TabName
                txtscorr.Text = qt.Correl
                cmbsfunc.Text = qc.Func
                txtsw.Text = qbi.GenWhereText(db, False, 0, "", False)
                chksd.Checked = qbi.HasDistinctClause
                'add the table columns to the list
                cmbscol.Items.Clear()
                ' The column list comes from the parsed table, not from a database lookup as in
                ' load_collist.
                For Each tc In qt.Cols
                    i = New ListItemObj(tc.Colname, tc.coltype)
                    cmbscol.Items.Add(i)
                Next tc
                ' A column with no table column behind it, such as an expression, leaves the
                ' column box blank.
                If qc.TabCol Is Nothing Then
                    cmbscol.Text = ""
                Else
                    cmbscol.Text = qc.TabCol.Colname
                End If
                Exit Sub
            End If
        End If
        'if we get here then set the txtquery to the inquery
        chksq.Checked = True
        txtquery.Text = inquery

    End Sub

    Private Sub comsave_Click(sender As Object, e As EventArgs) Handles comsave.Click
        'returning a subselect which can be in a group - needs to be wrapped in brakets
        pass_sql = set_subselect()
        ' Cancel closes without touching pass_rc, so only this path sets it to 1.
        pass_rc = 1
        Me.Close()
    End Sub
	
	Private Sub comjoin_Click(sender As Object, e As EventArgs) Handles comjoin.Click
		
        If txtstab.Text = "" Then Exit Sub

		'ok so this is how this works.
        'we are adding a comparison that returns a value
        'to integrate that comparison into a qb query
        'we need to relate the value of the subselect to a column
        'in the outer query
        'to relate the two results we can use a join
        'so we create a temp table to put the join in datawise
        'however we do not start with the temp table in the QB query since that may alter the behaviour of the overall query
        'only if the user adds the table do we add a join

        Dim tabtop As Short
        Dim newjoin As QJoin
        Dim tabto As QTab

        ' Snapshot the join count so that a join added by the join dialog can be told apart from
        ' existing ones; if the dialog adds none, txtsw is left as it was.
        tabtop = qb.QJoins.Count
        'add in the subselect
        tabto = qb.AddTable(db, txtstab.Text, True)

        tabto.Correl = txtscorr.Text
        dbajoin.joinmode = "a"
		dbajoin.QB = qb 
		' The join always starts from the first table of the outer query.
		dbajoin.passtabfrom = qb.QTabs.Item(1)
		dbajoin.passtabto = tabto
		dbajoin.fgui = Nothing
		dbajoin.db = db
		dbajoin.ShowDialog()

        If qb.QJoins.Count > tabtop Then
            newjoin = qb.QJoins.Item(qb.QJoins.Count)
            txtsw.Text = newjoin.sql
        End If
        'delete the table afterwards
        qb.DeleteTab(tabto)
    End Sub

    Private Sub comhelp_Click(sender As Object, e As EventArgs) Handles comhelp.Click
        Dim h As Integer
        If IsWhereClause Then
            h = 2131
            Call show_help(h, Me)
        Else
            h = 2175
            Call show_help(h, Me)

        End If
    End Sub
End Class
