' Runs SQL scripts from files, switches the form's active database, builds its toolbars, and
' inserts column names into the SQL editor with punctuation that fits the text at the cursor.
' do_sql_runfromfile turns a list of file entries into a single log window and checks the shared
' abort flag between files; set_abort_enabled is what lets that flag be raised during a load.
' set_database swaps the form-wide db and then redoes colours, caption, query-builder table and
' menus, which depend on it. show_toolbar and show_toolbar_col build the main, edit and column
' toolbars from stored lists and then adjust items by name. addcolname_new reads the editor text
' left and right of the cursor to choose a prefix and suffix for the name it pastes.
#Region "Imports"
Imports System.Data.OleDb
Imports Syncfusion.Edit
Imports System.IO
Imports System.ComponentModel
Imports Syncfusion.Edit.Windows
Imports Xceed.Grid
Imports Xceed.Chart.Core
Imports Xceed.Chart
Imports Xceed.Utils.Printing
Imports System.Runtime.InteropServices
Imports System.Web.Security
Imports System.Security.Cryptography
Imports System.Data.Common
Imports System.Drawing.Printing
Imports System.Web
Imports System.Net.Mail
Imports System.Text.RegularExpressions


#End Region '=== Imports ===
Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

    Private WithEvents xgparms As Xceed.Grid.GridControl
    Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Private WithEvents InsertionRow1 As Xceed.Grid.InsertionRow
    Private WithEvents statcol2 As System.Windows.Forms.ToolStripStatusLabel

    Private Sub do_sql_runfromfile(ByRef sql As String, ByVal smode As String)
        Dim equalitems As Integer
        Dim startline As String
        Dim startval As Integer
        Dim semicolondelim As String
        Dim msg As String
        Dim i As Integer
        Dim fname As String
        semicolondelim = opt.semidelim(db)
        ' Only the first file that exists calls setvars and passes False as the second loadgrid_xg
        ' argument. Later files skip setvars and pass True, so they keep the settings from the
        ' first call.
        Dim killfile As Boolean = True
        Dim db_log As dbalog


        ' Mode "X" (EXPLAIN) is rejected before any file is read.
        If smode = "X" Then
            MsgBox("Cannot do EXPLAIN with run-from-file " & smode)
            Exit Sub
        End If
        Dim semiline As Collection
        semiline = splitup_line_coll(sql, "<file>")
        startval = 0
        fname = ""
        db_log = New dbalog
        For Each sql_part As String In semiline
            sql_part = sql_part.Trim
            ' Blank parts still reach the abort check at the label below.
            If sql_part = "" Then
                GoTo next_B1
            End If
            ' The LF is removed before the CR, so a trailing CRLF is fully stripped.
            sql_part = remove_last_char(sql_part, vbLf)
            sql_part = remove_last_char(sql_part, vbCr)
            equalitems = InStr(sql_part, "<startline>")
            If equalitems = 0 Then
                startval = 0
                fname = sql_part
            Else
                fname = Mid(sql_part, 1, equalitems - 1)
                ' "<startline>" is 11 characters long, so equalitems + 11 is the first character
                ' after it. In "a.sql<startline>5", equalitems is 6, so fname is "a.sql" and the
                ' start text is "5".
                startline = Mid(sql_part.Trim, equalitems + 11)
                startval = Val(startline)
                If startval = 0 Then startval = 1
            End If
            If fileexists(fname, True) Then
                ' Abort is enabled only while a file is loading, so the user can stop a long file
                ' and comrunnew stays disabled meanwhile.
                set_abort_enabled(True)
                If killfile = True Then
                    killfile = False
                    db_log.setvars(db, smode, Me, button_id, "", fname, sql_syntax)
                    db_log.loadgrid_xg(semicolondelim, False, False, fname, startval)
                Else
                    db_log.loadgrid_xg(semicolondelim, True, False, fname, startval)
                End If
                set_abort_enabled(False)
            Else
                msg = "Error: file " & fname & " does not exist"
                MsgBox(msg)
            End If
next_B1:
            ' An abort during one file stops all remaining files, but the log window is still
            ' shown.
            If abort Then Exit For

        Next
        ' The log is shown even when no listed file existed, in which case setvars was never
        ' called.
        db_log.Show(Me)
        msg = "Ran statements from file " & fname
    End Sub
    Private Function unused_get_sql_text(ByRef get_all As Boolean, ByVal db As AQTDatabase, Optional ByRef always_remove_comments As Boolean = False, Optional ByRef delim As String = "") As Boolean
        Exit Function
    End Function

    Private Function unused_get_sql_text_Net(ByRef get_all As Boolean, ByVal delim As String, Optional ByRef always_remove_comments As Boolean = False) As Boolean
        Exit Function
    End Function
    Private Sub unused_save_grid_info(ByVal xg As Xceed.Grid.GridControl, ByRef numcols As Short, ByRef numparms As Short, ByRef qname As String, ByRef qtime As String, ByVal querycols As Collection, ByVal queryparms As Collection, ByVal haslobfiles As Boolean, ByVal sql As String)

    End Sub


    ''' <summary>
    ''' Copies the enabled state of the Find menu onto the edit toolbar's findnext button.
    ''' </summary>
    Private Sub set_refind()
        butt_setenabled(tsed, "findnext", _menfind_1.Enabled)
    End Sub
    ''' <summary>
    ''' The abort menu and button always change together, and comrunnew is set to the opposite
    ''' state.
    ''' </summary>
    Private Sub set_abort_enabled(ByRef enab As Boolean)
        comabort.Enabled = enab
        butt_setenabled(ts, "abort", enab)
        comrunnew.Enabled = Not enab
    End Sub

    ''' <summary>
    ''' Passing Nothing or the current db leaves everything unchanged. Errors jump to a handler that
    ''' reports them under the name "cmbdbs_click".
    ''' </summary>
    Private Sub set_database(ByRef new_db As AQTDatabase)
        Dim schema As String
        Dim tname As String
        Dim dbname As String
        Dim correl As String
        On Error GoTo set_database_err

        If new_db Is Nothing Then Exit Sub
        If new_db.Equals(db) Then Exit Sub

        db = new_db
        set_backcolor(Me, new_db)
        apply_syntax_colors()
        statsql.Text = "Database changed to " & db.name
        ' Tabs are cleared first, so the rebuilt table is the only one left. It keeps its dbname,
        ' schema, name and correlation name but is bound to the new db.
        If dbasql_tab IsNot Nothing Then
            dbname = dbasql_tab.dbname
            schema = dbasql_tab.Schema
            tname = dbasql_tab.tname
            correl = dbasql_tab.Correl
            QB.QTabs.Clear()
            dbasql_tab = QB.AddTable(db, "", dbname, schema, tname, correl)
            ' Columns are reloaded only when the tab at index 2 is selected.
            If ss.SelectedIndex = 2 Then
                get_cols_for_table(dbasql_tab, False)
            End If
        End If

        set_caption(True)
        setmode()
        ' Admin actions are loaded unless the options hide them for this db, in which case mencret
        ' is hidden.
        If opt.adm_hide_adm(db) = False Then
            load_actions()
        Else
            mencret.Visible = False
        End If
        ' menoraout is shown when aqt_type is "O" or when adm_showif allows it for the db group's
        ' oradbms value.
        If db.aqt_type = "O" Or adm_showif(db, db.db_group.oradbms) Then
            menoraout.Visible = True
        Else
            menoraout.Visible = False
        End If
        Exit Sub
set_database_err:
        err_msg_simple("cmbdbs_click", Err.Description, "")

    End Sub
    Private Sub setup_buttons_anal()
        Dim anal_visible As Boolean
        ' The four analysis buttons and the separator after dupcol are visible only when
        ' listboxpos is 0.
        anal_visible = (listboxpos = 0)
        butt_setvis(ts, "sum", anal_visible)
        butt_setvis(ts, "distinct", anal_visible)
        butt_setvis(ts, "analcol", anal_visible)
        butt_setvis(ts, "dupcol", anal_visible)
        butt_setvis_sep(ts, "dupcol", anal_visible)
    End Sub
    Private Sub show_toolbar()
        Dim parent_text As String = ""
        Dim menuitems As ToolStripSplitButton
        Dim menu_item As ToolStripMenuItem
        Dim t6 As String = ""
        ' The main toolbar ts is built from the stored item list, and the edit toolbar tsed is
        ' built from its own list further down.
        toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)
        setup_toolbar_ts(ts, toolbar_id, toollist, showcaption)

        ' From here on, any failing step is skipped and the rest of the toolbar setup still runs.
        On Error Resume Next
        load_dbs_list()


        abortbutton = DirectCast(ts.Items("abort"), ToolStripButton)
        ' A missing abort item gives Nothing, so it is checked before use; abort starts disabled
        ' until set_abort_enabled turns it on.
        If abortbutton IsNot Nothing Then
            abortbutton.Enabled = False
            abortbutton.Visible = True
        End If
        pausebutton = DirectCast(ts.Items("pause"), ToolStripButton)
        If pausebutton IsNot Nothing Then
            pausebutton.Visible = False

        End If

        butt_setchecked(ts, "viewg", showdata)
        butt_setvis(ts, "db2", db2_button_visible())
        setup_buttons_anal()
        ' The anal split button gets sum, distinct, analcol and dupcol as dropdown items, with
        ' display text read through toolbar_info. Only the first call passes True as the last
        ' argument, and all four items are routed to table_clicked.
        If ts.Items("anal") IsNot Nothing Then
            menuitems = DirectCast(ts.Items("anal"), ToolStripSplitButton)
            toolbar_info(toolbar_id, "sum", parent_text, t6)
            add_toolbar_dropdownitem(menuitems, parent_text, "sum", "sum", False, parent_text, True)
            toolbar_info(toolbar_id, "distinct", parent_text, t6)
            add_toolbar_dropdownitem(menuitems, parent_text, "distinct", "distinct", False, parent_text, False)
            toolbar_info(toolbar_id, "analcol", parent_text, t6)
            add_toolbar_dropdownitem(menuitems, parent_text, "analcol", "analcol", False, parent_text, False)
            toolbar_info(toolbar_id, "dupcol", parent_text, t6)
            add_toolbar_dropdownitem(menuitems, parent_text, "dupcol", "dupcol", False, parent_text, False)

            For Each menu_item In menuitems.DropDownItems
                AddHandler menu_item.Click, AddressOf table_clicked
            Next
        End If

        LoadMaxrowsItems(ts)
        toollist_edit = get_toolbar_info(toolbar_id_edit, default_toollist_edit, showcaption_edit, 0)
        setup_toolbar_ts(tsed, toolbar_id_edit, toollist_edit, showcaption_edit)
        set_refind()


        ' The export button and the export menu are both hidden when the options disable export
        ' for the current db.
        butt_setvis(ts, "export", Not opt.DisableExport(db))
        menout.Visible = Not opt.DisableExport(db)


        ' Intellisense is switched on every time the toolbar is built, and its button is checked
        ' to match.
        UseIntellisense = True
        butt_setchecked(tsed, "intelli", UseIntellisense)

        build_query_hist()
        build_table_hist()
        butt_setvis(ts, "explain", ShowExplain(db))
        ' The max-rows button is enabled only when IsLicensed is true.
        butt_setenabled(ts, "mrows", IsLicensed)
        form_resize()
    End Sub
    Private Sub show_toolbar_col()
        Dim t2 As String

        ' The column toolbar uses a fixed item list rather than a stored one; the "first" item is
        ' used below as a text box.
        t2 = "refresh,table,sort,,sum,distinct,analcol,dupcol,first:t:1"
        setup_toolbar_ts(tsCol, "tsCol", t2, 0)

        ' The three column-analysis buttons start disabled.
        If tsCol.Items("distinct") IsNot Nothing Then tsCol.Items("distinct").Enabled = False
        If tsCol.Items("analcol") IsNot Nothing Then tsCol.Items("analcol").Enabled = False
        If tsCol.Items("dupcol") IsNot Nothing Then tsCol.Items("dupcol").Enabled = False

        If tsCol.Items("first") IsNot Nothing Then
            ' The filter box shows the word "Filter" styled by SetFilterColour; its Enter and
            ' Leave handlers manage that placeholder state.
            With DirectCast(tsCol.Items("first"), ToolStripTextBox)
                AddHandler .TextChanged, AddressOf txtcolfilter_TextChanged
                AddHandler .Enter, AddressOf txtcolfilter_Enter
                AddHandler .Leave, AddressOf txtcolfilter_Leave
                .Width = 50
                .Text = "Filter"
                SetFilterColour(DirectCast(tsCol.Items("first"), ToolStripTextBox))
            End With
        End If

    End Sub
    ''' <summary>
    ''' Pastes cname at the editor cursor between a prefix (addcomma) and a suffix (tmpstr). Both
    ''' depend on the last non-blank character before the cursor or, failing that, the last SQL
    ''' keyword before it.
    ''' </summary>
    Sub addcolname_new(ByRef cname As String)
        Dim charleft As String
        Dim charleftb4 As String
        Dim charright As String
        Dim addcomma As String
        Dim lastline As String
        Dim i As Short
        Dim word(6) As String
        Dim type_of_word As Short
        Dim tmpstr As String
        Dim j As Short
        Dim setpos As Boolean
        Dim selecttext As String
        On Error GoTo addcolname_err

        addcomma = ""
        charleft = ""
        charleftb4 = ""
        i = 0
        lastline = ""
        j = 0
        setpos = False
        tmpstr = ""
        init_array(word)
        Dim startpos As Short = 0
        Dim endpos As Short = 0
        Dim new_CurrentOffset As String = ""
        Dim word_at_cursor As String = ""
        Dim word_plus As String = ""
        Dim startpos_int As Integer = 0
        Dim endpos_int As Integer = 0
        startpos_int = 0
        endpos_int = 0
        startpos_int = 0
        Dim tmppos3 As Integer = 0

        selecttext = ec.SelectedText


        ' When the selection is exactly "*", no context is examined and only the bare name
        ' replaces it.
        If selecttext = "*" Then
            GoTo next_skip_word
        End If

        ec_get_line_col_pos(ec, startpos_int, endpos_int, startpos, tmppos3)
        lastline = ec.GetLineText(startpos_int)
        If startpos > 0 Then
            ' Holds the upper-cased text to the left of the cursor on its line, without leading
            ' spaces.
            new_CurrentOffset = UCase(LTrim(Strings.Left(lastline, startpos - 1)))
        Else
            new_CurrentOffset = ""
        End If
        lastline = ec.GetLineText(endpos_int)
        ' charright is the single character just after the cursor end position, or empty at the
        ' end of the line.
        charright = strLeft(Mid(lastline, tmppos3), 1)

        If Len(new_CurrentOffset) = 0 Then
            If startpos_int > 0 Then
                If startpos_int - 1 > UBound(ec.Lines, 1) Then
                    new_CurrentOffset = UCase(ec.GetLineText(startpos_int - 1))
                Else
                    new_CurrentOffset = ""
                End If
            End If
        End If
        ' charleftb4 is the very last character, which may be a space, while charleft is the last
        ' non-blank one. A single-character offset leaves both empty.
        If Len(new_CurrentOffset) > 1 Then
            charleftb4 = strRight(new_CurrentOffset, 1)
            charleft = strRight(RTrim(new_CurrentOffset), 1)
        End If
        Select Case charleft
            ' After "." the name is a qualifier's column, so nothing is added around it.
            Case "."
                setpos = False
                addcomma = ""
            Case "="
                setpos = False
                addcomma = " "
                If charleftb4 = " " Then addcomma = ""
            ' After "(" a closing ")" is appended unless one already follows the cursor.
            Case "("
                setpos = False
                addcomma = ""
                If charright <> ")" Then tmpstr = ")"
            ' After "," the suffix is ", " so the list can continue, shortened to "," if a space
            ' follows and dropped if a comma follows. The prefix space is dropped if one already
            ' precedes.
            Case ","
                addcomma = " "
                If charleftb4 = " " Then addcomma = ""
                tmpstr = ", "
                If charright = " " Then tmpstr = ","
                If charright = "," Then tmpstr = ""
            Case Else
                ' With no punctuation to go on, the current line is joined and padded with spaces
                ' so that whole keywords can be matched.
                If ec.CurrentLine > 0 Then new_CurrentOffset = UCase(ec.GetLineText(ec.CurrentLine)) & " " & new_CurrentOffset
                new_CurrentOffset = " " & new_CurrentOffset & " "
                word(1) = " SELECT "
                word(2) = " ORDER BY "
                word(3) = " GROUP BY "
                word(4) = " SET "
                word(5) = " WHERE "
                word(6) = " FROM "
                type_of_word = 9
                i = 0
                For j = 1 To 6
                    ' InStrRev finds each keyword's last position, and the keyword found furthest
                    ' right wins. type_of_word stays 9 when none is found.
                    startpos = InStrRev(new_CurrentOffset, word(j))
                    If startpos > i Then
                        i = startpos
                        type_of_word = j

                    End If

                Next
                ' SELECT, ORDER BY, GROUP BY and SET (indexes 1 to 4) are list contexts, so a ", "
                ' prefix is used. WHERE, FROM or no keyword add nothing.
                If type_of_word < 5 Then
                    addcomma = ", "
                    If charright <> " " Then tmpstr = " "
                    setpos = False
                    lastline = Trim(word(type_of_word))

                    ' Text ending with the keyword itself needs no comma, so "SELECT" plus "b"
                    ' gives "SELECT b ".
                    If Strings.Right(Trim(new_CurrentOffset), Len(lastline)) = lastline Then addcomma = ""
                    If type_of_word = 1 Then
                        lastline = Strings.Right(RTrim(new_CurrentOffset), 9)
                        ' The last 9 characters are checked so that " DISTINCT" or "(DISTINCT"
                        ' also suppresses the comma.
                        If Strings.Right(lastline, 8) = "DISTINCT" Then
                            If Strings.Left(lastline, 1) = " " Or Strings.Left(lastline, 1) = "(" Then addcomma = ""
                        End If
                    End If
                End If
        End Select
next_skip_word:
        ' Example: after "SELECT A" at line end with cname "B", the result is ", B ".
        tmpstr = addcomma & cname & tmpstr

        do_paste_Net(tmpstr, setpos)
        ' lastinsert records "," for whatever reads it after this paste.
        lastinsert = ","
        Exit Sub

addcolname_err:
        err_msg_simple("add_colname", Err.Description, "")

    End Sub
End Class
