' Maintains a SQL editor form's recent-query and recent-table lists, inserts picked list text into
' the editor, and runs the form's load, resize and close steps. The two list builders rebuild the
' menus and toolbar dropdowns from savequerys and savetabs and attach click handlers that pass the
' item's Name, and for tables its Tag, on to item_clicked. Load configures the menus and toolbars,
' then builds both lists before setting the splitter position, the session number and the autosave
' timer. Closing asks about unsaved changes, or aborts the running query at shutdown. After the
' form closes, its grids, session, window links and splitter percentage are dealt with. Clicks in
' the column and operator lists update the status text, build context menus and paste text through
' do_paste_Net.
Option Strict Off
Option Explicit On
Imports Syncfusion.Windows.Forms.Edit.Enums
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Drawing
Imports Xceed.Editors
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Configuration
Imports System.Management
Imports System.Security.Principal
Imports Microsoft.Win32
Partial Friend Class dbasql
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the query history. Item names use idx, which counts every entry in savequerys,
    ''' while the visible number uses qcount, which counts only non-empty ones. So {"a", "", "b"}
    ''' gives menu items q1 "1. a" and q3 "2. b", and toolbar items open1 and open2. Any error jumps
    ''' to qhist_err and is reported through err_msg_simple.
    ''' </summary>
    Private Sub build_query_hist()
        Dim idx, qcount As Short
        Dim caption, qname, menutext As String
        Dim has_open As Boolean
        Dim openbtn As ToolStripSplitButton = Nothing
        On Error GoTo qhist_err
        ' The toolbar may not contain an "open" button; when it is absent, only the menu is
        ' rebuilt.
        has_open = ts.Items("open") IsNot Nothing
        If has_open Then
            openbtn = CType(ts.Items("open"), ToolStripSplitButton)
            openbtn.DropDownItems.Clear()
        End If
        qcount = 0
        Dim closeitem, dditem As ToolStripMenuItem
        Dim fitem As ToolStripItem
        'remove the previous query entries, keeping the fixed items up to "xc"
        For idx = menfilt.DropDownItems.Count To 1 Step -1
            fitem = menfilt.DropDownItems(idx - 1)
            If fitem.Name = "xc" Then
                Exit For
            End If
            menfilt.DropDownItems.Remove(fitem)
        Next idx
        idx = 0
        Dim qfile As String
        Dim qitem As ToolStripMenuItem
        For Each qfile In savequerys
            idx = idx + 1
            If Len(qfile) > 0 Then
                qcount = qcount + 1
                ' The match ignores case, and the directory plus the following separator are cut
                ' off. With querydir "C:\q", the file "C:\q\sub\x.sql" becomes "sub\x.sql", then
                ' "..\sub\x.sql", and after the extension is dropped, "..\sub\x".
                If InStr(1, qfile, opt.querydir.value, CompareMethod.Text) <> 0 Then
                    qname = Mid(qfile, Len(opt.querydir.value) + 2)
                    If InStr(qname, "\") > 0 Then
                        qname = "..\" & qname
                    End If
                    If StrComp(Strings.Right(qname, 4), ".sql", CompareMethod.Text) = 0 Then
                        qname = Strings.Left(qname, Len(qname) - 4)
                    End If
                Else
                    qname = qfile
                End If
                caption = qcount & ". " & qname
                ' The leading "&" makes the first digit of the number the menu access key. The
                ' toolbar entry below uses the plain caption without it.
                menutext = "&" & caption
                qitem = New ToolStripMenuItem
                qitem.Name = "q" & idx
                qitem.Text = menutext
                menfilt.DropDownItems.Add(qitem)
                If has_open Then
                    Call add_toolbar_dropdownitem(openbtn, caption, "", "open" & qcount, False, "", True)
                End If
            End If
        Next
        Dim sep As ToolStripSeparator
        ' Count includes empty strings, so the separator appears whenever the list has any entries
        ' at all, even if none of them produced a menu item.
        If savequerys.Count > 0 Then
            sep = New ToolStripSeparator
            menfilt.DropDownItems.Add(sep)
        End If
        closeitem = New ToolStripMenuItem
        closeitem.Name = "close"
        closeitem.Text = "Close"
        closeitem.Visible = True
        menfilt.DropDownItems.Add(closeitem)
        ' Handlers are attached only after every dropdown item exists. query_clicked then forwards
        ' the clicked item's Name ("openN").
        If has_open Then
            For Each dditem In openbtn.DropDownItems
                AddHandler dditem.Click, AddressOf query_clicked
            Next
        End If
        Exit Sub
qhist_err:
        Call err_msg_simple("qhist", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Forwards the clicked item's Name with an empty tag argument.
    ''' </summary>
    Private Sub dropdownitem_clicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        item_clicked(e.ClickedItem.Name, "")
    End Sub

    ''' <summary>
    ''' Fills the fixed numbered menu slots ment(1)..ment(10) and the "table" toolbar dropdown from
    ''' savetabs. Slots with no table name are hidden. Errors go to thist_err.
    ''' </summary>
    Private Sub build_table_hist()
        On Error GoTo thist_err
        Dim idx, tcount As Short
        Dim has_table As Boolean
        Dim caption, menutext As String
        Dim tablebtn As ToolStripSplitButton = Nothing
        has_table = ts.Items("table") IsNot Nothing
        If has_table Then
            tablebtn = CType(ts.Items("table"), ToolStripSplitButton)
            tablebtn.DropDownItems.Clear()
        End If
        tcount = 0
        Dim dditem As ToolStripMenuItem
        Dim tabname As String
        Dim newitem As ToolStripMenuItem
        For Each tabname In savetabs
            tcount = tcount + 1
            caption = tcount & ". " & tabname
            menutext = "&" & caption
            ' "&10." would make "1" the access key, so the tenth entry puts the mark before the
            ' "0" instead.
            If tcount = 10 Then
                menutext = "1&0. " & tabname
            End If
            ment(tcount).Text = menutext
            ment(tcount).Visible = True
            ' The table name goes in Tag, because table_clicked passes Tag on to item_clicked
            ' along with the item Name ("tableN").
            ment(tcount).Tag = tabname
            If has_table Then
                newitem = add_toolbar_dropdownitem(tablebtn, caption, "", "table" & tcount, False, "", True)
                newitem.Tag = tabname
                newitem = Nothing
            End If
        Next
        ' Hides the slots left over, so with three saved tables ment(4) to ment(10) become
        ' invisible.
        For idx = tcount + 1 To 10
            ment(idx).Visible = False
        Next idx
        If has_table Then
            For Each dditem In tablebtn.DropDownItems
                AddHandler dditem.Click, AddressOf table_clicked
            Next
        End If
        Exit Sub
thist_err:
        Call err_msg_simple("thist", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Passes both the item Name and its Tag, which build_table_hist set to the table name.
    ''' </summary>
    Private Sub table_clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mitem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        item_clicked(mitem.Name, CStr(mitem.Tag))
    End Sub

    Private Sub query_clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mitem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        item_clicked(mitem.Name, "")
    End Sub

    ''' <summary>
    ''' Lets callers rebuild the table list with any escaping exception reported instead of raised.
    ''' </summary>
    Private Sub build_table_hist_sm()
        Try
            build_table_hist()
        Catch ex As Exception
            Call err_msg_simple("dbasql > build_table_hist_sm: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts pstring at the caret and decides on a leading space by looking at the character at
    ''' colpos, which Mid reads as 1-based. If the caret is past the end of the line, spaces pad the
    ''' text out to it. For example, with "ab" and colpos 5 the padding is three spaces, curchar
    ''' becomes " ", and no spacer is added. Unlike do_paste_Net, any selection is cleared only
    ''' after the position has been read.
    ''' </summary>
    Private Sub do_paste(ByRef pstring As String, Optional ByRef alwaysspace As Boolean = False)
        Dim curchar As String = ""
        Dim spacer As String = ""
        Dim linetext As String
        Dim padding As String = ""
        Dim newtext As String = ""
        Dim colpos As Integer
        Dim lineno As Integer = 0
        Dim lineoffset As Integer = 0
        colpos = 0
        Dim charpos As Integer = 0

        Call ec_get_line_col_pos(ec, lineno, lineoffset, colpos, charpos)
        linetext = ec.GetLine(lineno).ToString()
        padding = ""
        If colpos > 0 Then
            If colpos > Len(linetext) Then
                padding = Space(colpos - Len(linetext))
                linetext = linetext & padding
            End If
            curchar = Mid(linetext, colpos, 1)
        Else
            curchar = " "
        End If
        spacer = ""
        If Not alwaysspace Then
            ' No space is added after a space, newline, quote, %, ".", "(" or "=", so "t."
            ' followed by "col" gives "t.col". With alwaysspace, only a space or newline
            ' suppresses it.
            If curchar <> " " And curchar <> vbLf And curchar <> "'" And curchar <> "%" And curchar <> "." And curchar <> "(" And curchar <> "=" Then spacer = " "
        Else
            If curchar <> " " And curchar <> vbLf Then spacer = " "
        End If
        ' Text starting with a comma, or a lone ")", is attached directly with no space.
        If Strings.Left(pstring, 1) = "," Then spacer = ""
        If pstring = ")" Then spacer = ""
        newtext = padding & spacer & pstring
        If ec.SelectedText <> "" Then ec.SelectedText = ""
        ec.InsertText(lineno, colpos, newtext)
        ec.Focus()
    End Sub

    ''' <summary>
    ''' Works like do_paste, but it tests the character before the caret, and text that already
    ''' begins with a space never gets an extra one.
    ''' </summary>
    Private Sub do_paste_Net(ByRef pstring As String, Optional ByRef alwaysspace As Boolean = False)
        Dim prevchar As String = ""
        Dim spacer As String = ""
        Dim linetext As String
        Dim padding As String = ""
        Dim newtext As String = ""
        Dim colpos As Integer
        Dim lineno As Integer = 0
        Dim lineoffset As Integer = 0
        colpos = 0
        Dim charpos As Integer = 0

        ' The selection is deleted before the line and column are read, so the text goes in where
        ' the selection was.
        If ec.SelectedText <> "" Then ec.SelectedText = ""
        Call ec_get_line_col_pos(ec, lineno, lineoffset, colpos, charpos)
        linetext = ec.GetLineText(lineno)
        padding = ""
        If colpos > 1 Then
            ' A cursor past the end of the line gets spaces in front of the text so it lands at
            ' the cursor column. A line "ab" with colpos 5 gives two spaces.
            If colpos > Len(linetext) + 1 Then
                padding = Space(colpos - Len(linetext) - 1)
                linetext = linetext & padding
            End If
            ' colpos 1 is the line start, so colpos-1 is the character to the left of the caret.
            ' For "select" with colpos 7 this is "t", so a spacer is added.
            prevchar = Mid(linetext, colpos - 1, 1)
        Else
            prevchar = " "
        End If
        spacer = ""
        If Not pstring.StartsWith(" ") Then
            If Not alwaysspace Then
                If prevchar <> " " And prevchar <> vbLf And prevchar <> "'" And prevchar <> "%" And prevchar <> "." And prevchar <> "(" And prevchar <> "=" Then spacer = " "
            Else
                If prevchar <> " " And prevchar <> vbLf Then spacer = " "
            End If
        End If
        ' The empty-string check guards Substring(0, 1), which would throw on "".
        If pstring <> "" Then
            If pstring.Substring(0, 1) = "," Then spacer = ""
            If pstring = ")" Then spacer = ""
        End If
        newtext = padding & spacer & pstring
        ec.InsertText(lineno, colpos, newtext)
        ec.Focus()
    End Sub

    ''' <summary>
    ''' Saves the window position every time the form loses activation, passing 0 where FormClosed
    ''' passes the splitter percentage.
    ''' </summary>
    Private Sub dbasql_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate

        Call window_savepos_simple(Me, 2, 6, False, 0, 0)


    End Sub

    ''' <summary>
    ''' Sets the form's state fields back to their starting values: change counters, history flags,
    ''' view options, query-run flags and toolbar strings. IsInitialised is left False.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()

        curr_change_no = 0
        max_change_no = 0

        bypass_hist = False
        changed_tablist = False
        histno = 0

        ctype_Renamed = "" 'check to see which type changed

        lstvaltype = "" 'this holds the type of the column selected VS the column selected in lstval.
        ' NOTE that lstval is lstvalu when in edit mode
        comvalsclicked = False
        tlist = ""   'list of table names - now no longer used - see db.tablist
        slotno = 0    'slot number for table
        sql_syntax = False
        cols_sorted = 0
        dbasql_tab = Nothing
        debug_pos = 0

        wrapmode = False
        linenumbers = False
        listboxesatbot = False
        listboxpos = 0
        showdata = False
        is_modified = False
        get_sql_text_partial = False

        dbtrans = False
        display_table_mode = False
        runningquery = False

        dbasql_return_parms = ""

        lastactivate = 0.0#

        'toolbar settings
        toollist = ""
        default_toollist = ""
        toolbar_id = ""
        showcaption = 0

        toollist_edit = ""
        default_toollist_edit = ""
        toolbar_id_edit = ""
        showcaption_edit = 0

        elap = ""
        retrieved_text = ""
        retrieve_status = False   'don't need retrieve incase disaster restore was done


        opt_enable_rlmode_on_Ctrl_Shift = False

        IsInitialised = False


    End Sub

    ''' <summary>
    ''' The order matters here. Menus and toolbars are created before show_toolbar, and the history
    ''' lists are built before setmode. form_resize runs only after loading_form is cleared.
    ''' </summary>
    Private Sub dbasql_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'If form is not loading a saved query (from session or query), set initial toolbar setting
        showcaption = 0
        showcaption_edit = 0

        get_sql_text_partial = False
        bypass_hist = False


        Dim i As Integer
        Dim dcaption As String
        Dim wpos As Integer

        Call initialise_form(Me, False)


        Call init_menu()
        ' Every undo_hist slot gets its own Hist object, so no slot is Nothing when the undo code
        ' uses it.
        For i = LBound(undo_hist) To UBound(undo_hist)
            undo_hist(i) = New Hist
        Next i

        Call init_ts(ts)
        Call init_context_menu(mentc)

        default_toollist = "conn:d:0,reconn:d:0,sql:d:0,open:r,save,saveas:d:0,,table:r,,reset,history,viewl,viewg,,run,explain:d:0,selcurrent:d:0,db2:d:0,pause,abort,search,export,query,summary,chart,,anal:r,sum:d:0,distinct:d:0,analcol:d:0,dupcol:d:0,,dbslist:c:2,,mrowsl:l,mrows:c:2"
        toolbar_id = "sql"
        ' get_toolbar_info receives the default list and the toolbar id and returns the list to
        ' use. showcaption is passed ByRef-style as the caption setting, and form_resize reads it
        ' later.
        toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)

        Call init_ts(tsed)
        default_toollist_edit = "rownum:d:0,cut,copy,paste,find,findnext,replace,goto:d:0,editfile,,brak:d:0,braksel,undo,redo,,cancel,,comment,uncomment,commb:d:0,uncommb:d:0,,format,unformat,book:d:0,booknext:d:0,bookprev:d:0,up,down,intelli,blocksel"
        toolbar_id_edit = "sqls"
        toollist_edit = get_toolbar_info(toolbar_id_edit, default_toollist_edit, showcaption_edit, 1)
        Call show_toolbar()

        If ts.Items("dbslist") IsNot Nothing Then
            ' Widens the database list box on the toolbar to 160 pixels, keeping its height.
            ts.Items("dbslist").Size = New Drawing.Size(CInt("160"), ts.Items("dbslist").Height)
        End If


        Call init_ts(tsCol)
        tsCol.ImageList = dbamdi.imglAQT
        Call show_toolbar_col()

        tcgrid.DrawMode = TabDrawMode.OwnerDrawFixed

        Call set_menu_image(menshowrow, "rowdisp")
        Call set_menu_image(ToolStripMenuItem4, "rowupd")
        Call set_menu_image(ToolStripMenuItem5, "rowdel")
        Call set_menu_image(ToolStripMenuItem6, "rowdup")
        Call set_menu_image(mennewrow, "rownew")
        Call set_menu_image(PrintToolStripMenuItem, "print")
        Call set_menu_image(conXgCell, "copy")
        Call set_menu_image(ToolStripMenuItem8, "copy")
        Call set_menu_image(ToolStripMenuItem9, "sum")

        SetButtonImage(comrunnew, "run", Nothing, True)
        SetButtonImage(comabort, "cancel", Nothing, True)
        comrunnew.Text = "   Run  "
        comabort.Text = " Abort  "

        showMultipleGrids = CBool(Get_Setting("Options", "RunSQLMultGrids", "Y", False, False) = "Y")
        DisplayMultipeGridsToolStripMenuItem.Checked = showMultipleGrids
        menSplit.Checked = False

        If keywords1_exists = False And msgflag(7) = True Then
            msgflag(7) = False
            MsgBox("Note: unable to find keywords file " & keywords1_file & vbNewLine & "Syntax highlighting will not function correctly")
        End If

        ' window_setpos_simple returns the saved splitter percentage in wpos. A value of 0 becomes
        ' 40 here, and the range check further down turns anything outside 20–90 into 70.
        Call window_setpos_simple(Me, 2, 6, windowname, False, False, wpos, 0, 0, 0, False, False)
        If wpos = 0 Then wpos = 40

        dcaption = "SQL"
        ' A second SQL window is captioned "SQL (2)". dbasql_seq increases on every load and is
        ' handed to the MDI button.
        If dbasql_num > 1 Then
            dcaption = dcaption & " (" & dbasql_num & ")"
        End If
        dbasql_seq = dbasql_seq + 1
        button_id = dbamdi.add_button(Me, "sql", dcaption, "B", dbasql_seq, sbutt, "")
        Call load_keywords()
        Call load_dbs_list()

        menwrap60.Text = "Wrap to " & CStr(opt.WrapLimit.value) & " chars"
        If Not batchapp = "" Then
            comret.Visible = True
            comret.Text = "Return SQL to " & batchapp
        End If
        histno = 0
        Call build_query_hist()
        Call build_table_hist()

        cols_sorted = optsql_cols_sorted

        curr_change_no = 0

        DisplayFunction = False
        EnquoteName = False


        ' From here on, a failing statement is skipped rather than ending the load.
        On Error Resume Next

        ' loading_form must be False before form_resize, because form_resize returns at once while
        ' it is True.
        loading_form = False
        form_resize()


        If wpos <> 0 Then
            If wpos < 20 Or wpos > 90 Then
                wpos = 70
            End If
            ' With a height of 500 and wpos 40, the splitter is placed 200 pixels down.
            sc1.SplitterDistance = sc1.Height * wpos / 100
        End If
        SetButtonPositions(New Button() {comvals, comex, comconsts}, 5)

        Call setmode()
        sess.Session_sqlnum = sess.Session_sqlnum + 1
        sqlsessnum = sess.Session_sqlnum
        If session_autosave Then
            Timer1.Enabled = True
            ' The option is in seconds and Interval is in milliseconds, so 60 becomes 60000.
            Timer1.Interval = opt.AutoSaveSessionPeriod.value * 1000
        Else
            Timer1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' At Windows shutdown, the running query is aborted and no save prompt appears. Otherwise, a
    ''' True result from check_file_save cancels the close. Exceptions are ignored so closing is
    ''' never blocked by an error.
    ''' </summary>
    Private Sub dbasql_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        Try

            If UnloadMode = CloseReason.WindowsShutDown Then
                If dbug Then
                    Call mod_trace("dbasql detected machine shut down. Issuing abort", "", "", "", "", "", "", "", "")
                End If
                Call AbortQuery(db, comabort.Tag)
            Else
                'User clicked X or requested Me.Close().  Check if ok to save changes
                If (check_file_save()) Then
                    eventArgs.Cancel = True
                    Exit Sub
                End If
            End If

        Catch ex As Exception
        End Try


    End Sub


    ''' <summary>
    ''' Layout is recalculated only while this form is the active MDI child.
    ''' </summary>
    Private Sub dbasql_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        If dbamdi.ActiveMdiChild Is Me Then
            Call form_resize()
        End If
    End Sub

    ''' <summary>
    ''' Each toolbar takes 39 pixels when it shows captions and 26 when it does not. With
    ''' showcaption 1, showcaption_edit 0 and ts.Top 0, sc1.Top = 0 + 39 + 26 + 10 = 75. The height
    ''' then takes off the two status bars and a 40-pixel margin.
    ''' </summary>
    Sub form_resize()
        Dim topoff As Integer
        Dim topoffcol As Integer
        If loading_form Then
            Exit Sub
        End If

        sc1.Width = Me.Width - 25
        If showcaption = 1 Then
            topoff = 39
        Else
            topoff = 26
        End If
        If showcaption_edit = 1 Then
            topoffcol = 39
        Else
            topoffcol = 26
        End If
        sc1.Top = ts.Top + (topoff) + (topoffcol) + 10
        sc1.Height = Me.Height - sc1.Top - statsql.Height - statcol.Height - 40

    End Sub

    ''' <summary>
    ''' Saves the toolbar layout and clears rows from any grid stored in a tab's Tag. It removes the
    ''' session record unless a session save is in progress, unlinks the data and GUI windows, and
    ''' stores the splitter as a percentage. Errors are swallowed.
    ''' </summary>
    Private Sub dbasql_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim mypos As Short

        Try
            Call save_toolbar_position()

            Dim mpage As TabPage
            For Each mpage In tcgrid.TabPages
                If Not mpage.Tag Is Nothing Then
                    If TypeOf mpage.Tag Is Xceed.Grid.GridControl Then
                        CType(mpage.Tag, Xceed.Grid.GridControl).DataRows.Clear()
                    End If
                End If
            Next

            edit_clear_text(ec)

            ' The session entry is removed only when neither a normal session save nor a save on
            ' exit is under way.
            If Not sqlsess Is Nothing And SavingSession = False And SavingSessionOnExit = False Then
                sqlsess.Remove()
                sqlsess = Nothing
            End If

            If Not dbasql_dbadata Is Nothing Then
                dbasql_dbadata.dbadata_dbasql = Nothing

            End If
            dbamdi.CloseSQLLinkToGuiWindow(Me)
            dbamdi.CloseSQLLinkToDataWindow(Me)
            Call close_replace_window()

            If sc1.Height > 0 Then
                ' A splitter at 300 in a 500-pixel panel gives 60. Values outside 20–90, including
                ' 0 when the height is 0, are stored as 70.
                mypos = sc1.SplitterDistance * 100 / sc1.Height
            Else
                mypos = 0
            End If
            If mypos < 20 Or mypos > 90 Then
                mypos = 70
            End If
            Call window_savepos_simple(Me, 2, 6, False, mypos, 0)

            Call dbamdi.do_unload(Me)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Wired to both SelectedIndexChanged and Click. Choosing the same column again exits early, so
    ''' lstval is not cleared. ctype_Renamed is set here and is later read by the right-click menu.
    ''' </summary>
    Private Sub lstcol_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstcol.SelectedIndexChanged, lstcol.Click

        'Click is not called on selected index change for treeview
        Dim qcol As QTabCol
        Dim bchk As Boolean

        Try
            If lstcol.SelectedItem Is Nothing Then
                Exit Sub
            End If

            If Not TypeOf lstcol.SelectedItem Is QTabCol Then Exit Sub
            qcol = lstcol.SelectedItem
            If selected_col Is qcol Then
                Exit Sub
            End If
            lstval.Items.Clear()

            selected_col = qcol
            ctype_Renamed = qcol.coltype
            statcol1.Text = qcol.Colname
            statcol2.Text = qcol.coltypefull
            statcol3.Text = Replace(qcol.coldesc, Chr(13) & Chr(10), " ")

            Call set_col_buttons()


            If Not db Is Nothing Then
                ' bchk stays False when there is no connection, which hides chktdate.
                bchk = set_chktdate_visible(ctype_Renamed)
            End If

            ' Layout is redone only when the visibility of the date checkbox actually changes.
            If bchk <> chktdate.Visible Then
                chktdate.Visible = bchk
                Call resize_picture1()
            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' When the checkbox is set and a table id is given, the column is qualified with it: id "A"
    ''' and column "NAME" give "A.NAME".
    ''' </summary>
    Private Sub lstcol_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstcol.DoubleClick
        Dim colname As String

        colname = format_col_name(db, lstcol.Text, False, False)

        If txttabid.Text <> "" And chktabid.CheckState = CheckState.Checked Then
            colname = txttabid.Text & "." & colname
        End If
        If colname <> "" Then

            addcolname_new(colname)
        End If


    End Sub

    Private Sub lstcol_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)

    End Sub
    ''' <summary>
    ''' The context menu is rebuilt on every right-click. A multi-selection gets only LSTMENU, and a
    ''' single selection gets column functions for its type.
    ''' </summary>
    Private Sub lstcol_MouseDown1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstcol.MouseDown

        'Letting the list box change alter the collection while it is being used
        'is a real mess. Fortunately we can get round it by creating the context menu
        'each time it is required.
        Dim y As Integer
        y = e.Y + 65
        If e.Button = Windows.Forms.MouseButtons.Right Then

            If lstcol.SelectedItems.Count > 1 Then
                cmlstcol.Items.Clear()
                cmlstcol.Items.Add(LSTMENU)
                lstcol.ContextMenuStrip = cmlstcol

            Else
                ' ctype_Renamed stays empty until a column has been selected, so no menu is shown
                ' and the status bar asks for a selection.
                If ctype_Renamed = "" Then
                    statsql.Text = "You must click on a column to select it"
                    lstcol.ContextMenuStrip = Nothing
                Else
                    Call build_func_menu(db, cmlstcol, ctype_Renamed, False)
                    lstcol.ContextMenuStrip = cmlstcol

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Shows a hint that matches how many columns are selected, unless dbtrans is set.
    ''' </summary>
    Private Sub lstcol_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000

        If lstcol.SelectedItems.Count > 1 Then
            If dbtrans = False Then
                Label2.Text = "Right-click to add the columns to your SQL."
            End If
        Else
            If dbtrans = False Then
                Label2.Text = "Double-click to add the column to your SQL. Right-click for sample column functions."
            End If
        End If

    End Sub

    Private Sub lstcolu_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
    End Sub

    Private Sub lstcolu_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)

    End Sub

    Private Sub lstcolu_MouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)

    End Sub
    Private Sub lstcolu_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' The list entries "&lt;newline&gt;" and "&lt;tab&gt;" are turned into CRLF and a tab.
    ''' alwaysspace is True, so a space goes before the text unless the previous character is a
    ''' space or newline.
    ''' </summary>
    Private Sub lstop_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstop.Click
        Dim tstr As String

        If lstop.Text = "<newline>" Then
            tstr = vbCrLf
        ElseIf lstop.Text = "<tab>" Then
            tstr = Chr(9)
        Else
            tstr = lstop.Text
        End If
        Call do_paste_Net(tstr, True)
        lastinsert = ""
        Call listbox_message()
    End Sub
    ''' <summary>
    ''' Writes the hint only when the status bar is empty, so an existing message is not
    ''' overwritten.
    ''' </summary>
    Sub listbox_message()
        If Len(statsql.Text) = 0 Then
            statsql.Text = "Note: use File>Edit Keywords to edit the listbox entries"
        End If
    End Sub

    Private Sub lstop_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000


        If Button = 2 Then

        End If

    End Sub

    ''' <summary>
    ''' Shows the operator hint unless dbtrans is set. Button and Shift are computed but not read.
    ''' </summary>
    Private Sub lstop_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If dbtrans = False Then
            Label2.Text = "Click to add the operator to your SQL. You can edit the Operators with File>Edit Keywords"
        End If
    End Sub


End Class
