' Fills the middle data grid of the database tab form and builds the context menus for the object
' it shows. grdtabclick resolves the system query for the selected object detail entry and
' branches on its type. It can show table or query data, a fast row count, or a system report as
' grid rows or editor text, and it can draw a chart. menu3_setup decides whether the object list
' menu may be reused, then hands off to build_context_menu, which adds display, run, view,
' administer, data, favorites and copy items. build_context_menu_view supplies the View entries
' from the same object detail entries and also refills the combo box, so both stay in step.
Imports Xceed.Grid
Imports Xceed.Utils.Data
Imports Xceed.Grid.Editors
Imports Xceed.Chart
Imports Xceed.Chart.Utilities
Imports Syncfusion.Windows.Forms.Edit

Partial Friend Class dbatab
    Inherits System.Windows.Forms.Form

    'in mod export, declare available db

    ' general variables

    ' when grid chosen in middle, tabcont hidden, graph showing starting point 

    'tooltip shows

    'this tells which type of object is displayed in the grid in the middle  1=fav 2=grd 3=query

    'when dbatab form is created for database, keep name of name of system object, table and highest level object 

    'creator and table ids all combined into full name - used to control what to do when you select an item in the explorer tree

    Private Sub grdtabclick()
        'repopulates the grid
        'uses
        '   var click-view                      just showing a view when you click on a view name
        '                                       you get to it from grid on mngr tab, table menu
        '   var click-table                     just showing a table
        '                                       you get to it from  grid on mngr tab, window menu for a table
        'or
        '   var cellclick_table                 displaying summary data for a table you get to it from
        '                                           grid on mngr tab, table window

        'variables prefixed with "wndgrd_" are relevant only for wnd mgr grid type tabs
        On Error GoTo err_exit
        Dim y As ExSysQuery
        Dim sqry As Short
        Dim errmsg As String

        ' The flag stays True for the whole repopulate and is cleared at exitsub, on the
        ' missing-query exit below and on the error path, which also jumps to exitsub.
        doing_click = True
        errmsg = ""

        ' The entry holds a system query number; Get_System_Query resolves it for this database,
        ' and a result of Nothing means the setup has no such query.
        sqry = ObjDetailEntry.query 'get table BAK creator from _views, _tables

        'get name of the system query that will get the report info
        y = Get_System_Query(db, sqry)

        ' Exit Sub here skips the exitsub label, so doing_click has to be cleared by hand before
        ' leaving.
        If y Is Nothing Then
            MsgBox("No query defined for obj=" & ObjDetail.header & " item=" & ObjDetailEntry.title & ". Probable error in system setup.")
            doing_click = False
            Exit Sub
        End If

        ToolStripStatusLabel1.Text = "Processing query - please wait"
        If dbug Then
            If Not ObjDetail Is Nothing And Not ObjDetailEntry Is Nothing Then
                mod_trace("DBExGrid", "---------->", "entry=" & ObjDetail.header, "item=" & ObjDetailEntry.title, "query=" & sqry, "parms=" & creator & "+" & Tname & "+" & creator_id & "+" & tname_id, "", "", "")
            End If
        End If

        ' The old selection and header row are removed before any branch loads new rows, so
        ' nothing from the previous object carries over.
        xgdata_gridsel.ResetSelection()
        grid_remove_headerrow(xgdata)

        ' Loading happens only when a table name or table id is known; otherwise both labels are
        ' blanked and the grid is left as it was.
        If Len(Tname) > 0 Or Len(tname_id) > 0 Then
            ' Type "D" shows the object's data in the grid with the chart panel collapsed; the 30
            ' passed to both loaders is the row limit used by the label check below.
            If y.type = "D" Then
                'this is the normal display table mode 
                ec.Visible = False
                disp_tabcont = True
                scdata.Panel1Collapsed = False
                scdata.Panel2Collapsed = True
                If opt.showrownum.value Then Grid_Add_Numbers(xgdata)
                ' Query objects are loaded by id and name through get_query_cont_xg; every other
                ' object type goes through get_tab_cont_xg with the full name and creator.
                If xgtab_objtype = "query" Then
                    get_query_cont_xg(xgdata, db, "Y", tname_id, Tname, errmsg, 30, button_id, ToolStripStatusLabel1, Nothing, False, abortbutton, opt.semidelim(db), "", True, Nothing)
                Else
                    get_tab_cont_xg(xgdata, db, "Y", 1, fullname, creator, Tname, "", errmsg, 30, button_id, ToolStripStatusLabel1, Nothing, creator_id, tname_id, abortbutton, Nothing, xgtab_objtype)
                End If
                If Len(errmsg) > 0 Then
                    ToolStripStatusLabel1.Text = errmsg
                    lbldata.Text = errmsg
                Else
                    ToolStripStatusLabel1.Text = ""
                    ' A count of exactly 30 is taken to mean the limit was reached, so a table
                    ' holding exactly 30 rows is also reported as "First 30 rows"; any other count
                    ' is formatted through format_word.
                    If xgdata.DataRows.Count = 30 Then
                        lbldata.Text = "First 30 rows displayed"
                    Else
                        lbldata.Text = format_word("row", xgdata.DataRows.Count, False) & " displayed"
                    End If
                End If
            ElseIf y.type = "G" Then
                'this is the get row count mode - used to quickly get row count from big table
                ec.Visible = False
                disp_tabcont = True
                scdata.Panel1Collapsed = False
                scdata.Panel2Collapsed = True
                ' Type "G" asks get_table_count for the count only and does not fetch rows, which
                ' keeps large tables quick.
                get_table_count(xgdata, db, fullname, "", errmsg, ToolStripStatusLabel1, Nothing, abortbutton, Nothing)
                If Len(errmsg) > 0 Then
                    ToolStripStatusLabel1.Text = errmsg
                Else
                    ToolStripStatusLabel1.Text = ""
                    lbldata.Text = "Row count for table " & fullname
                End If
            Else
                ' Every other type runs a system report. The report id is creator_id unless the
                ' query's parm_type is "3", in which case tname_id2 is used instead.
                Dim obj_rpt_id, rpt_entry As String
                obj_rpt_id = creator_id
                If y.parm_type = "3" Then
                    obj_rpt_id = tname_id2
                End If
                rpt_entry = ObjDetailEntry.entry_obj_type
                get_system_info_xg(xgdata, 3, sqry, db, errmsg, creator, Tname, "", showpref, ToolStripStatusLabel1, Nothing, ec, obj_rpt_id, tname_id, rpt_entry, Nothing, "", abortbutton, xcdata, False, xgtab_objtype, False, False, False, tname_id2, False, 0)

                ' A report is not table data, so disp_tabcont is turned off, while both data
                ' branches above turn it on.
                If disp_tabcont Then
                    disp_tabcont = False
                End If
                ' Types X, W and Q return text, which goes to the editor ec instead of the grid;
                ' the XML menu item is shown only when is_xml_value accepts that text.
                If y.type = "X" Or y.type = "W" Or y.type = "Q" Then
                    ec.Visible = True
                    xgdata.Visible = False
                    'XML menu item
                    menxml.Visible = Module2.is_xml_value(ec.Text)
                Else
                    ec.Visible = False
                    xgdata.Visible = True
                End If
                If Len(errmsg) = 0 Then
                    If ec.Visible Then
                        lbldata.Text = "text displayed"
                    Else
                        Dim objword As String
                        ' The label counts "rows" for grd objects and "objects" for everything
                        ' else, for example a report listing tables.
                        If xgtab_objtype = "grd" Then
                            objword = "row"
                        Else
                            objword = "object"
                        End If
                        lbldata.Text = format_word(objword, xgdata.DataRows.Count, False) & " displayed"
                    End If
                    ToolStripStatusLabel1.Text = ""
                Else
                    lbldata.Text = errmsg
                    ToolStripStatusLabel1.Text = errmsg
                End If

                ' For type "CH" the chart panel replaces the grid panel and do_chart_msg draws the
                ' system chart.
                If y.type = "CH" Then 'show a system generated chart in the right panel 
                    xcdata.Visible = True
                    xcchart_showing_system_chart = False
                    scdata.Panel2Collapsed = False
                    scdata.Panel1Collapsed = True
                    do_chart_msg(xcdata, lbldata)
                Else
                    ' A user chart is redrawn only when the entry names one and the chart panel is
                    ' already open; otherwise the chart panel is collapsed and the grid panel
                    ' shown.
                    If ObjDetailEntry.chartname <> "" And Not scdata.Panel2Collapsed Then '   draw a user generated chart
                        do_chart_local(xgdata, xcdata, lbldet.Text, ObjDetailEntry.chartname, lbldata)
                        scdata.Panel1Collapsed = False
                    Else
                        scdata.Panel2Collapsed = True
                        scdata.Panel1Collapsed = False
                    End If
                End If
            End If
        Else
            lbldata.Text = ""
            ToolStripStatusLabel1.Text = ""
        End If
        ' The font is applied on every completed path, including the branch where nothing was
        ' loaded.
        SetFontSize(xgdata)
exitsub:
        Cursor.Current = Cursors.Default
        doing_click = False
        Exit Sub

' Errors are reported under this method's name, then control falls through exitsub so the cursor
' and doing_click are restored.
err_exit:
        err_msg_simple("grdtabclick", Err.Description, "")
        GoTo exitsub
    End Sub
    Private Sub menu3_setup(ByRef objtype As String, Optional ByVal do_rebuild As Boolean = False)
        'tag menu to prevent rebuild - check if tag is the same object type - if it is don't rebuild
        On Error GoTo err_exit

        ' Clearing the Tag defeats the same-type check in build_context_menu, so the menu is
        ' rebuilt even when the object type has not changed.
        If do_rebuild Then
            menObjList.Tag = ""
        End If

        'use the run details tab to build the object menu - since it has the same object on the menu.
        build_context_menu(menObjList, objtype, cmbdata, True, ObjDetail, True)
exitsub:
        Exit Sub
err_exit:
        err_msg_simple("menu3_setup: ", Err.Description, "")
    End Sub
    Private Sub build_context_menu(ByVal cm As ContextMenuStrip, ByVal objtype As String, ByVal cmb As ComboBox, ByVal xgtabgrid As Boolean, ByVal objdet As AQTCfjObjDetail, ByVal AddCopySchemaButton As Boolean)

        Dim s As String
        Dim maxval As Short
        Try
            ' The menu is cached by object type: the same type with existing items returns at
            ' once. The Tag is set before Clear, so a later failure still leaves it marked.
            If cm.Tag = objtype And cm.Items.Count > 0 Then Exit Sub
            cm.Tag = objtype
            cm.Items.Clear()
            Dim bCopyWithSchema As Boolean = False
            ' Copy with schema is offered only when an explorer tree exists and is displayed, its
            ' Schema is "Y", and the caller allows it.
            If ObjTree IsNot Nothing Then bCopyWithSchema = explorer_displayed And ObjTree.Schema = "Y" And AddCopySchemaButton
            ' With no object type or no detail, the menu holds only the copy item or items.
            If objtype = "" Or objdet Is Nothing Then
                AddCopyButton(cm, bCopyWithSchema)
                Exit Sub
            End If

            ' In simple-menu mode the view entries go directly on the top level, with no View
            ' submenu and no other items.
            If optexp_simple_menus Then
                build_context_menu_view(cm, Nothing, cmb, objdet)
                AddCopyButton(cm, bCopyWithSchema)
                Exit Sub
            End If
            'for tables only - add variable display items for tables
            If Module2.is_tabletype(objtype) Or objtype = "query" Or objtype = "grd" Then
                s = get_objname(db.db_group, objtype)

                add_contextmenustrip_item(cm, "Display", "table", "Display data", "table")
                add_contextmenustrip_item(cm, "Build Query using SQL window", "sql", "", "sql")
                add_contextmenustrip_item(cm, "Build Query using Query Builder", "query", "", "query")

                Dim tsssome As New ToolStripSeparator()
                cm.Items.Add(tsssome)
            End If

            Dim is_updatable As Boolean = db.allow_update = 2 Or opt.readonlymode(db)

            'for procedures only - add the run action
            If Module2.is_proctype(db, objtype) Then
                add_contextmenustrip_item(cm, "Run " & proc_objname(db, objtype), "run", "", "run")

                Dim tsssome As New ToolStripSeparator()
                cm.Items.Add(tsssome)
            End If

            Dim myMenuitem_view As New ToolStripMenuItem
            Dim myMenuitem_admn As New ToolStripMenuItem
            ' View entries sit in a submenu. Clicks on it go to menObjList_ItemClicked when the
            ' menu is for the middle grid, and to menObjDet_ItemClicked otherwise.
            myMenuitem_view = add_contextmenustrip_item(cm, "View...", "", "", "")
            myMenuitem_view.Name = "view"
            If xgtabgrid Then
                AddHandler myMenuitem_view.DropDownItemClicked, AddressOf menObjList_ItemClicked
            Else
                AddHandler myMenuitem_view.DropDownItemClicked, AddressOf menObjDet_ItemClicked
            End If
            build_context_menu_view(Nothing, myMenuitem_view, cmb, objdet)

            If show_adm Then
                myMenuitem_admn = add_contextmenustrip_item(cm, "Administer...", "", "", "")
                myMenuitem_admn.Name = "administer"
                If xgtabgrid Then
                    AddHandler myMenuitem_admn.DropDownItemClicked, AddressOf menObjList_ItemClicked
                Else
                    AddHandler myMenuitem_admn.DropDownItemClicked, AddressOf menObjDet_ItemClicked
                End If
                ' The main-window admin menu is cleared first. For the middle grid it is rebuilt a
                ' second time through build_context_menu_admin, unless maxval is 1, in which case
                ' it stays empty.
                menadmn.DropDownItems.Clear()
                build_context_menu_admin(myMenuitem_admn, objtype, xgtabgrid, maxval)
                If xgtabgrid Then
                    If maxval = 1 Then
                        menadmn.DropDownItems.Clear()
                    Else
                        build_context_menu_admin(menadmn, objtype, True, maxval)
                    End If

                End If
            Else
                ' With administration hidden, maxval is forced to 1 so the visibility step below
                ' hides the admin menus.
                maxval = 1
            End If
            ' A maxval of 2 shows the admin menus, any other positive value hides them, and 0
            ' leaves their visibility unchanged.
            If maxval > 0 Then
                If myMenuitem_admn IsNot Nothing Then
                    myMenuitem_admn.Visible = (maxval = 2)
                End If
                If xgtabgrid Then
                    menadmn.Visible = (maxval = 2)
                End If

            End If
            ' Tables also get the data actions. Export is left out when disabled for this
            ' database, and Load Data and Add New Row are left out in read-only mode.
            If Module2.is_tabletype(objtype) Then
                'for tables only - add variable display items for tables - and default items
                Dim tssome As New ToolStripSeparator()
                cm.Items.Add(tssome)


                If opt.DisableExport(db) = False Then add_contextmenustrip_item(cm, "Export Data", "export", "Export your data to a file", "export")
                If opt.readonlymode(db) = False Then add_contextmenustrip_item(cm, "Load Data", "load", "Load your data from a file or another table", "load")

                add_contextmenustrip_item(cm, "Data Compare", "datacomp", "Compare your data to another table", "datacomp")

                add_contextmenustrip_item(cm, "Summarize Table", "summary", "Summarize your table", "summary")
                add_contextmenustrip_item(cm, "Chart Table", "chart", "Chart your table", "chart")
                add_contextmenustrip_item(cm, "Merge Table", "merge", "Merge your table from another source", "merge")
                add_contextmenustrip_item(cm, "Find/Replace Text", "summary", "Find/Replace Text in table(s)", "find")
                If opt.readonlymode(db) = False Then add_contextmenustrip_item(cm, "Add New Row", "rownew", "Add a new row to your table", "rownew")

            End If

            Dim tss As New ToolStripSeparator()
            cm.Items.Add(tss)

            ' Display type 1 is the favorites list, so only removal is offered there; every other
            ' view offers adding.
            If middle_grid_display_type = 1 Then
                s = "Remove from Favorites"
                add_contextmenustrip_item(cm, s, "favdel", s, "favdel")
            Else
                s = "Add to Favorites"
                add_contextmenustrip_item(cm, s, "favadd", s, "favadd")
            End If

            ' Copy always ends the menu, after a separator.
            AddCopyButton(cm, bCopyWithSchema)

        Catch ex As Exception
            err_msg_simple("dbatnew > build_context_menu: ", ex.Message, "")
        End Try
    End Sub
    Private Sub AddCopyButton(ByVal cm As ContextMenuStrip, ByVal CopyWithSchema As Boolean)
        ' The separator is added only when items already exist, so a copy-only menu does not begin
        ' with a separator.
        If cm.Items.Count > 0 Then cm.Items.Add(New ToolStripSeparator)
        add_contextmenustrip_item(cm, "Copy", "copy", "", "copy")
        If CopyWithSchema Then
            ' This item is added with an empty second argument, so its Name is set to "copy2"
            ' afterward.
            Dim mitm As ToolStripItem = add_contextmenustrip_item(cm, "Copy (with schema)", "", "", "copy2")
            mitm.Name = "copy2"
        End If
    End Sub
    ''' <summary>
    ''' Entries go to cm when it is given and to the tsi submenu otherwise. cmb is optional and
    ''' collects one selectable item for each non-separator entry.
    ''' </summary>
    Private Sub build_context_menu_view(ByVal cm As ContextMenuStrip, ByVal tsi As ToolStripMenuItem, ByVal cmb As ComboBox, ByVal objdet As AQTCfjObjDetail)

        Dim objtype, msg4, entry, entrytitle As String
        Try
            ' All targets are cleared first, so a refill replaces the previous object's entries
            ' instead of adding to them.
            If cmb IsNot Nothing Then cmb.Items.Clear()
            If cm IsNot Nothing Then cm.Items.Clear()
            If tsi IsNot Nothing Then tsi.DropDownItems.Clear()

            For Each o As AQTCfgObjDetailEntry In objdet.ObjDetailEntry


                ' An entry with a ShowIf condition is skipped unless sysadmin.adm_showif approves
                ' it for this database.
                If o.ShowIf <> "" AndAlso Not sysadmin.adm_showif(db, o.ShowIf, Nothing) Then GoTo nextrec

                entry = CStr(o.query)
                ' The entry's query number is converted to Short to look up the system query;
                ' entries whose query cannot be found or is empty only produce the setup messages
                ' below.
                Dim y As ExSysQuery = Get_System_Query(db, CShort(entry))
                If Not y Is Nothing Then
                    ' A query with no columns or no text counts as a setup error. The message box
                    ' appears only when ralmevel is set.
                    If y.cols.Count > 0 And y.text <> "" Then
                        entrytitle = o.title
                        ' A title of exactly "-" becomes a separator in the menu and adds nothing
                        ' to the combo box.
                        If entrytitle = "-" Then
                            Dim tsssome As New ToolStripSeparator()
                            If cm Is Nothing Then
                                tsi.DropDownItems.Add(tsssome)
                            Else
                                cm.Items.Add(tsssome)
                            End If
                        Else
                            Dim myMenuitem As New ToolStripMenuItem
                            myMenuitem.Text = entrytitle
                            ' The entry object is kept in the item's Tag.
                            myMenuitem.Tag = o
                            If cm Is Nothing Then tsi.DropDownItems.Add(myMenuitem) Else cm.Items.Add(myMenuitem)
                            objtype = o.entry_obj_type
                            ' Only non-numeric entry object types are mapped to a description by
                            ' get_objdesc_from_type and given an image; numeric or empty types get
                            ' no image.
                            If objtype <> "" And Not IsNumeric(objtype) Then
                                objtype = Module2.get_objdesc_from_type(db.db_group, objtype)
                                menu_set_image(myMenuitem, objtype, "", "")
                            End If

                            If cmb IsNot Nothing Then
                                ' Titles beginning with "-" are kept out of the combo box, and
                                ' ampersands are removed from the text, so "&Columns" is listed as
                                ' "Columns".
                                If Mid(o.title, 1, 1) <> "-" Then

                                    Dim tempobj As New ListItemObj(Replace(entrytitle, "&", ""), o)
                                    cmb.Items.Add(tempobj)
                                End If
                            End If
                        End If

                    Else
                        msg4 = "Error in system setup: query " & entry & " not defined or invalid."
                        If dbug Then mod_trace(msg4, "", "", "", "", "", "", "", "")
                        If ralmevel Then MsgBox(msg4)
                    End If
                Else
                    ' The message names the form's ObjDetail header, not the objdet passed in, and
                    ' like the one above it shows a box only when ralmevel is set.
                    msg4 = "No query defined for """ & ObjDetail.header & """ menu. Probable error in system setup."
                    If dbug Then mod_trace(msg4, "", "", "", "", "", "", "", "")
                    If ralmevel Then MsgBox(msg4)
                End If
nextrec:
            Next
        Catch ex As Exception
            err_msg_simple("dbatnew > build_context_menu_view: ", ex.Message, "")
        End Try

    End Sub
End Class
