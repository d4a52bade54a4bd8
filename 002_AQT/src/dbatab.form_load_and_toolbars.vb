' Builds a database explorer window when it loads and sets up its toolbars, grids and splitters.
' The Load handler runs setup in a fixed order: grid styles and database colours, the tab button,
' the saved window position, the main and admin toolbars, then splitter positions, the editor,
' session restore and menu visibility. show_toolbar and show_toolbar_admin build their strips from
' comma-separated tool lists and attach drop-down click handlers. Those handlers forward the
' clicked item to item_clicked or admin_item_clicked. The admin handler also passes the rows
' selected in the middle grid through xgtab_gridsel, which the Load handler creates.
Option Strict Off
Option Explicit On
Imports System.Object
Imports System.Exception
Imports System.Resources.ResourceManager
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Management
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Edit
Imports System.Collections.ObjectModel
Imports Xceed.Grid
Imports Xceed.Editors
Imports System.ComponentModel


Friend Partial Class dbatab
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region


    Private Sub dbatab_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Any error in the load is reported by err_msg_simple and Resume Next continues at the
        ' following statement, so one failing step does not stop the rest of the window setup.
        On Error GoTo L0
        Dim keyn As String

        initialise_form(Me, False)


        'LICENSE DATE CHECKS
        If (AQT.ModLicense.IsLicensed()) Then
            ' Runs only when IsLicensed is true. Each pair of licence parts is formatted and
            ' joined, and the results go into the Tags of images 3, 4 and 5 of the MDI image list.
            keyn = AQT.ModLicense.part1.ToString("##########") & AQT.ModLicense.part2.ToString("##########")
            AQT.dbamdi.imagetab.Images(3).Tag = keyn
            keyn = AQT.ModLicense.part1U.ToString("##########") & AQT.ModLicense.part2U.ToString("##########")
            AQT.dbamdi.imagetab.Images(4).Tag = keyn
            keyn = AQT.ModLicense.part1V.ToString("##########") & AQT.ModLicense.part2V.ToString("##########")
            AQT.dbamdi.imagetab.Images(5).Tag = keyn
        End If
        '**********************************


        tv.ImageList = AQT.dbamdi.imglAQT

        MainMenu1.ImageList = AQT.dbamdi.imagetab
        ' Links the database object back to this form before any of the setup below uses db.
        db.f = Me

        query_displayed = False

        menchartm.Visible = ralmevel
        menchartR.Visible = ralmevel
        menviewxml.Visible = ralmevel
        menexportall.Visible = True
        menfindtext.Visible = True
        cmbtab_Visible = True


        tsexp_has_items = False

        ' Each GridSelection is bound to its own grid; admin_dropdown_item_clicked reads the
        ' selected middle-grid rows through xgtab_gridsel.
        xgtab_gridsel = New GridSelection(False)
        xgtab_gridsel.SetGrid(xgtab)
        xgdata_gridsel = New GridSelection(False)
        xgdata_gridsel.SetGrid(xgdata)

        set_database_options()


        'tabs windows 
        dbatab_seq = dbatab_seq + 1
        ' The shared sequence is incremented before the call, so each explorer window opened gets
        ' a new number for its tab button on the MDI parent.
        button_id = dbamdi.add_button(Me, "dbs", db.name, "A", dbatab_seq, sbutt, "")

        ' The two divider variables are passed in here and tested after this call, when the
        ' splitter positions are applied.
        window_setpos_simple(Me, 2, 5, windowname, False, False, dbatab_dividorpos1, dbatab_dividorpos2, 0, 0, False, False)

        setfont()
        history_init()

        Dim has_query As Boolean
        Dim any_filters As String
        Dim has_objsearch As Boolean
        ' has_query is set to True just above, so any_filters always starts with "squery,".
        ' "objsearch," is appended only when the database group has at least one ObjSearch, giving
        ' "squery,objsearch," in that case.
        has_query = True
        If has_query Then
            any_filters = "squery,"
        Else
            any_filters = ","
        End If
        menquery.Visible = has_query
        has_objsearch = db.db_group.ObjSearches.Count > 0
        menobjsearch.Visible = has_objsearch
        If has_objsearch Then any_filters = any_filters & "objsearch,"

        init_menu()
        init_ts(ts)
        init_ts(tsadmin)
        init_ts_simple(tstv)
        init_ts_simple(tsobj)
        init_ts_simple(tsdet)
        init_context_menu(menObjTree)
        init_context_menu(menObjList)
        init_context_menu(menobjdet)
        init_context_menu(mentoolcustt)
        toolbar_id = "tab"
        ' any_filters is spliced in after "fav,". With no object searches the list reads
        ' "...fav,squery,favadd:d:0,...", and with some it reads
        ' "...fav,squery,objsearch,favadd:d:0,...".
        default_toollist = "conn,reconn:d:0,,copy:d:0,explorer,fav," & any_filters & "favadd:d:0,favaddm:d:0,alter:d:0,sql,table,search:d:0,query,,export:a,load:a,datacomp:a,merge:d:0,sysmon,run,text:d:0,,job,history:d:0,prop:d:0,pause,abort,help"

        show_toolbar()
        ''Hide RUN Button
        butt_setvis(ts, "run", False)

        ' The run button is hidden only after show_toolbar has built the strip, because before
        ' that the button does not exist yet.
        setup_tsobjdet()

        loading_form = False

        ' Places the status message at the bottom edge of the form.
        statmsg.Top = Me.Height - statmsg.Height
        txtfilter.Text = ""

        set_filter()
        set_filterS()
        form_resize()

        'sets positions of divdrs -- 
        'if dbatab_dividorpos1=0 see if we can calculate a sensible default
        If dbatab_dividorpos1 = 0 And dbatab_dividorpos2 = 0 Then
            ' Defaults are used only when neither divider has a stored value. For example,
            ' sc1.Width 1000 gives 250 and sc2.Width 900 gives 300.
            dbatab_dividorpos1 = sc1.Width / 4
            dbatab_dividorpos2 = sc2.Width / 3
        End If

        'dividor1
        If dbatab_dividorpos1 < 200 Then dbatab_dividorpos1 = 200
        ' A stored position below 200 is first raised to 200. It is used only when it is above
        ' Panel1MinSize and below half of sc1's width. Otherwise sc1 falls back to a quarter of
        ' its width and sc2 to 40% of its width; the stored variable itself is left unchanged.
        If dbatab_dividorpos1 > sc1.Panel1MinSize And dbatab_dividorpos1 < sc1.Width / 2 Then
            sc1.SplitterDistance = dbatab_dividorpos1
        Else
            sc1.SplitterDistance = sc1.Width / 4
            sc2.SplitterDistance = sc2.Width * 0.4
            If dbug And ralmevel Then


                Call mod_trace("dbatnew > load", "Dividor1 position set to default", dbatab_dividorpos1.ToString, sc1.Width.ToString, "", "", "", "", "")
            End If
        End If

        'dividor2
        If dbatab_dividorpos2 < 300 Then dbatab_dividorpos2 = minI(sc2.Width * 0.4, 300)
        ' Values under 300 are replaced by minI of 40% of sc2's width and 300; for a width of 600
        ' the candidates are 240 and 300. The result is applied only if it leaves room for both
        ' panels' minimum sizes.
        If dbatab_dividorpos2 > sc2.Panel1MinSize And dbatab_dividorpos2 < sc2.Width - sc2.Panel2MinSize Then
            sc2.SplitterDistance = dbatab_dividorpos2
        Else

            If dbug And ralmevel Then
                Call mod_trace("dbatnew > load", "Dividor2 position not set", dbatab_dividorpos2.ToString, sc2.Panel1MinSize.ToString, sc2.Width.ToString, "", "", "", "")
            End If

        End If


        'admin toolbar
        toolbar_id_admin = "admin"
        ' The four entries marked ":a" here (newtab, tools, ddl and security) are the items that
        ' show_toolbar_admin later treats as drop-down buttons.
        default_toollist_admin = "newtab:a,prop,alter,editfile,rename,move,tabdrop,filedrop,tools:a,ddl:a,security:a,compare"
        toollist_admin = default_toollist_admin
        showcaption_admin = Nothing

        show_toolbar_admin()

        build_tsexp()
        build_tstv()

        set_showadm(True)

        ' The timer runs only when the discint option for this database is positive.
        timdbs.Enabled = (opt.discint(db) > 0)

        set_control_positions()

        ' Favourites are shown only when the option is on and the favourites file exists; in every
        ' other case the explorer view is shown.
        fav_displayed = opt.showfav(db) And fileexists(db.fav_fname, True)
        explorer_displayed = Not fav_displayed

        init_ec(ec, True, Nothing, False)
        ec.ShowHorizontalSplitters = False
        ec.ContextMenuEnabled = False
        ec.SaveOnClose = False

        mencmwrap.Checked = True
        Dim menitem As ToolStripMenuItem
        ' Each context menu item's Tag is passed through set_menu_image as the image key and
        ' stored back in the Tag afterwards.
        For Each menitem In cm.Items
            With menitem
                keyn = .Tag
                set_menu_image(menitem, keyn)
                .Tag = keyn
            End With
        Next
        set_menu_image(mencmfind, "find")

        mencmline.Checked = False

        setup_grid(xgtab, opt.stylesheet_name_dbexplorerM(db))
        setup_grid(xgdata, opt.stylesheet_name_dbexplorerR(db))

        menexit.Text = "&Close connection to " & db.name
        menreconn.Text = "&Reconnect to " & db.name

        gridclicked = "xgtab"
        cmbdbs.Visible = False

        ' The DBMS menu appears for databases of aqt_type "O", or when adm_showif allows the
        ' group's oradbms setting.
        mendbms.Visible = ((db.aqt_type = "O") Or adm_showif(db, db.db_group.oradbms, Nothing))
        switchdb = ""

        dbatab_init()
        setting_up = "Y"


        ObjTree = Nothing

        tv.Nodes.Clear()
        Dim nnewd As TreeNode
        nnewd = tv.Nodes.Add("db", db.basename, "Database")
        nnewd.EnsureVisible()


        xgtab_display = -1


        blnDbatab_load = True


        ' cmbdbs is hidden just above and is shown again only for non-ODBC connections that have a
        ' dbsysowner. ODBC connections instead disable the config menu.
        If Not db.useodbc Then
            If Len(db.dbsysowner) > 0 Then
                cmbdbs.Visible = True
                cmbdbs_visible = True
            End If
        Else
            menconfig.Enabled = False
            cmbdbs_visible = False
        End If


        creator = ""
        creator_id = ""


        ' Session restore is split into two steps around show_explorer_fav, and blnDbatab_load
        ' stays True for the whole sequence.
        If Not dbsess Is Nothing Then
            SessSetWindowFromSession1(dbsess)
        End If

        show_explorer_fav(False)

        If Not dbsess Is Nothing Then
            SessSetWindowFromSession2(dbsess)
        End If


        ' Incrementing the shared counter gives this window its own dbsessnum.
        sess.Session_dbnum = sess.Session_dbnum + 1
        dbsessnum = sess.Session_dbnum


        blnDbatab_load = False


        show_checkboxes()

        menconfiga.Visible = show_adm
        mend.Visible = False

        ' The create, .NET and DDL actions are set up only when show_adm is on; otherwise the
        ' tsexp strip and the mend menu stay hidden.
        If show_adm Then
            setup_action_create()
            setup_action_databaseNet()
            setup_action_ddl()
        Else
            tsexp.Visible = False
            mend.Visible = False
        End If


        'simple menu option
        mensimpmen.Checked = optexp_simple_menus
        '*****


        set_admintoolbar_position(optexp_admin_toolbar_location)

        'window setup restore
        Dim st1 As String

        'restore toobar shortcut
        st1 = Get_Setting("Menu", windowname, "", False, False)
        ' Saved shortcut keys are stored under this window's name. They are applied to the form's
        ' own menu and to the MDI parent's menu, with a different final flag for each.
        If st1 <> "" Then
            ApplyMenuShortCutKeys(MainMenu1.Items, st1, True)
            ApplyMenuShortCutKeys(DirectCast(Me.MdiParent, dbamdi).MainMenu1.Items, st1, False)
        End If


        ' Case-name setting 1 checks the case box and 2 clears it; any other value leaves the box
        ' as it is.
        Select Case db.casenames
            Case 1
                chkfindcase.Checked = True
            Case 2
                chkfindcase.Checked = False
        End Select


        menxl.Visible = ralmevel

        menacttest.Visible = ralmevel


        ' Each licence-server menu appears only when a server address is set and the matching
        ' option is on. The separator shows when either option is on.
        mendellicuser.Visible = opt.LicenseServerDelUsers.value And opt.LicenseServerAddress.value <> ""
        menshowlicusers.Visible = opt.LicenseServerShowUsers.value And opt.LicenseServerAddress.value <> ""
        menlicsep.Visible = (opt.LicenseServerAddress.value <> "") And (opt.LicenseServerDelUsers.value Or opt.LicenseServerShowUsers.value)


        Cursor.Current = Cursors.Default

        Exit Sub
L0:
        err_msg_simple("dbatab_load", Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs the common grid setup with the given stylesheet name and then removes the grid border.
    ''' </summary>
    Private Sub setup_grid(ByVal xg As Xceed.Grid.GridControl, ByVal stylesheet As String)
        grid_setup_xg(xg, True, True, stylesheet)


        With xg
            .BorderStyle = BorderStyle.None
        End With
    End Sub

    ''' <summary>
    ''' True styles the middle grid (xgtab) with the "M" stylesheet option, and False styles the
    ''' data grid (xgdata) with the "R" one. Fonts are applied after the style is set.
    ''' </summary>
    Friend Sub set_style(ByVal middlegrid As Boolean)
        Dim xg As GridControl


        If middlegrid Then
            xg = xgtab
            GridApplyStyle(xg, opt.stylesheet_name_dbexplorerM(db), "DB1")

        Else
            xg = xgdata
            GridApplyStyle(xg, opt.stylesheet_name_dbexplorerR(db), "DB1")

        End If


        xg.Trimming = Drawing.StringTrimming.Character
        xg.BorderStyle = BorderStyle.None


        'finally set fonts using style
        set_font_xg(xg, opt.db_fontname(db), opt.db_fontsize(db), False, True, opt.db_fontscript(db))
    End Sub

    ''' <summary>
    ''' Both grids are styled first. Then the form background and the colours of the three header
    ''' panels and labels are taken from this database's options, and set_db_options finishes the
    ''' setup.
    ''' </summary>
    Private Sub set_database_options()
        Dim p_hdrbackcolor As Color
        Dim p_hdrforecolor As Color


        set_style(True)
        set_style(False)


        set_backcolor(Me, db)


        p_hdrbackcolor = opt.dbexplorer_header_backcolor(db)
        p_hdrforecolor = opt.dbexplorer_header_forecolor(db)

        pnltv.BackColor = p_hdrbackcolor
        pnlobjlist.BackColor = p_hdrbackcolor
        pnlobjdet.BackColor = p_hdrbackcolor
        lbltv.ForeColor = p_hdrforecolor
        lblobj.ForeColor = p_hdrforecolor
        lbldet.ForeColor = p_hdrforecolor

        set_db_options(db)
    End Sub

    Private Sub admin_dropdown_item_clicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Try
            Dim xgcoll As Collection
            ' Passes the selected middle-grid rows along with the current xgtab_objtype, so admin
            ' actions work on the selected objects.
            xgcoll = xgtab_gridsel.GetSelectedItems(0)

            admin_item_clicked(e.ClickedItem.Name, e.ClickedItem.Tag, xgtab_objtype, xgcoll, False)
        Catch ex As Exception
            err_msg_simple("dbatnew > admin_dropdown_item_clicked: ", ex.Message, "")
        End Try
    End Sub

    Private Sub ts_dropdown_item_clicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Try
            ' Forwards the clicked item's Name and Tag to item_clicked, the same route used by the
            ' main toolbar's drop-down entries.
            item_clicked(e.ClickedItem.Name, e.ClickedItem.Tag, False)
        Catch ex As Exception
            err_msg_simple("dbatnew > ts_dropdown_item_clicked: ", ex.Message, "")
        End Try
    End Sub

    Private Sub show_toolbar()

        Try

            ' The list returned here replaces toollist. Export, load and datacomp are then turned
            ' into drop-down buttons before the strip is built.
            toollist = get_toolbar_info(toolbar_id, default_toollist, showcaption, 1)

            'replace buttons at end of toollist with DropDownButton objects  
            toollist = SetDropDownButton(toollist, "export")
            toollist = SetDropDownButton(toollist, "load")
            toollist = SetDropDownButton(toollist, "datacomp")

            setup_toolbar_ts(ts, toolbar_id, toollist, showcaption)

            ' Looking up an item by name returns Nothing when the list has no such button, so both
            ' are checked before use. Abort starts disabled and pause starts hidden.
            abortbutton = ts.Items("abort")
            pausebutton = ts.Items("pause")
            If Not abortbutton Is Nothing Then abortbutton.Enabled = False
            If Not pausebutton Is Nothing Then pausebutton.Visible = False

            set_menu_buttons(current_objtype, True)


            'add to load button
            Dim o1 As ToolStripItem
            o1 = ts.Items("load")
            If Not o1 Is Nothing Then
                ' Items are added only when the button really is a drop-down, so a list where load
                ' is a plain button keeps working. The same pattern is repeated for datacomp and
                ' export.
                If TypeOf o1 Is ToolStripDropDownButton Then
                    Dim t1 As ToolStripDropDownButton
                    t1 = ts.Items("load")
                    t1.Margin = New Padding(0, 3, 0, 3)
                    AddHandler t1.DropDownItemClicked, AddressOf ts_dropdown_item_clicked
                    add_toolbar_dropdownitem(t1, "Load Single Table", "", "loads", False, "", True, "")
                    add_toolbar_dropdownitem(t1, "Load all Tables in Schema", "", "loadm", False, "", True, "")
                End If
            End If


            'add to compare button
            o1 = ts.Items("datacomp")
            If Not o1 Is Nothing Then
                If TypeOf o1 Is ToolStripDropDownButton Then
                    Dim t1 As ToolStripDropDownButton
                    t1 = ts.Items("datacomp")
                    t1.Margin = New Padding(0, 3, 0, 3)
                    AddHandler t1.DropDownItemClicked, AddressOf ts_dropdown_item_clicked
                    add_toolbar_dropdownitem(t1, "Compare Two Tables", "", "datacomps", False, "", True, "")
                    add_toolbar_dropdownitem(t1, "Compare all Tables in Schema", "", "datacompm", False, "", True, "")
                End If
            End If


            'add to export button
            o1 = ts.Items("export")
            If Not o1 Is Nothing Then
                If TypeOf o1 Is ToolStripDropDownButton Then
                    Dim t1 As ToolStripDropDownButton
                    t1 = ts.Items("export")
                    t1.Margin = New Padding(0, 3, 0, 3)
                    AddHandler t1.DropDownItemClicked, AddressOf ts_dropdown_item_clicked
                    add_toolbar_dropdownitem(t1, "Export Single Table", "", "exports", False, "", True, "")
                    add_toolbar_dropdownitem(t1, "Export all Tables in Schema", "", "exportm", False, "", True, "")
                    add_toolbar_dropdown_separator(t1, "exportx", True, False)
                    add_toolbar_dropdownitem(t1, "Show Export History", "", "exporth", False, "", True, "")
                End If
            End If

        Catch ex As Exception
            err_msg_simple("dbatnew > show_toolbar: ", ex.Message, "")
        End Try

    End Sub

    Private Sub show_toolbar_admin()
        Try
            Dim t1 As ToolStripDropDownButton

            setup_toolbar_ts(tsadmin, toolbar_id_admin, toollist_admin, showcaption_admin)


            ' Each of the four buttons is cast to a drop-down. If one is missing or is not a
            ' drop-down, an exception goes to the Catch, and any handlers after it are not
            ' attached.
            t1 = tsadmin.Items("newtab")
            AddHandler t1.DropDownItemClicked, AddressOf admin_dropdown_item_clicked

            t1 = tsadmin.Items("tools")
            AddHandler t1.DropDownItemClicked, AddressOf admin_dropdown_item_clicked

            t1 = tsadmin.Items("security")
            AddHandler t1.DropDownItemClicked, AddressOf admin_dropdown_item_clicked

            t1 = tsadmin.Items("ddl")
            AddHandler t1.DropDownItemClicked, AddressOf admin_dropdown_item_clicked

        Catch ex As Exception
            err_msg_simple("dbatnew > show_toolbar_admin: ", ex.Message, "")
        End Try
    End Sub

    Private Sub setup_tsobjdet()


        Try
            ' Both small strips are cleared first, so calling this again does not add duplicate
            ' buttons.
            tsobj.Items.Clear()
            tsdet.Items.Clear()

            Dim toollist As String
            Dim showcaption As Short
            Dim a As Short


            toollist = "chart,refresh"
            showcaption = 0
            setup_toolbar_ts(tsobj, "tsobj", toollist, showcaption)

            ' The chart button is created but hidden on both strips. The detail strip also gets an
            ' updown button.
            tsobj.Items.Item("chart").Visible = False

            toollist = "chart,updown,refresh"
            setup_toolbar_ts(tsdet, "tsdet", toollist, showcaption)
            tsdet.Items.Item("chart").Visible = False


            ' Only the first item of tsobj has its margin cleared, while every item of tsdet has
            ' its margin cleared.
            tsobj.Items.Item(0).Margin = New Padding(0, 0, 0, 0)
            For a = 0 To tsdet.Items.Count - 1
                tsdet.Items.Item(a).Margin = New Padding(0, 0, 0, 0)
            Next a

        Catch ex As Exception
            err_msg_simple("dbatnew > setup_tsobjdet: ", ex.Message, "")
        End Try
    End Sub

    Private Sub set_control_positions()


        Try
            ' The outer splitter starts 5 pixels below the main toolbar. The inner splitter is
            ' placed at the origin of sc1's right panel and sized to fill it.
            sc1.Top = ts.Top + ts.Height + 5

            sc2.Top = 0
            sc2.Left = 0
            sc2.Width = sc1.Panel2.Width
            sc2.Height = sc1.Panel2.Height

        Catch ex As Exception
            err_msg_simple("dbatnew > set_control_positions: ", ex.Message, "")
            Exit Sub
        End Try


    End Sub
End Class
