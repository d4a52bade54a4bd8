' Fills and maintains the form's object-list grid, xgtab. xgtab_populate hands most of the work to
' xgtab_populate_new. That function either restores a saved grid from the ExplorerHistory
' collection through history_load_xg, or fetches fresh rows and then saves a serialized copy at
' the front of ExplorerHistory. A saved copy holds the rows, a column definition string written by
' get_grid_coldef_xg and read back by load_gridcol_fromhist, the caption and the tree node. The
' form-level flags loading_grid, changing_filter and donotgetdata are raised around grid, filter
' and selection changes and lowered afterwards.
Option Strict Off
Option Explicit On
Imports Syncfusion.Windows.Forms.Tools
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Web
Imports System.Collections.Generic
Imports System.IO
Imports System.Management
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Grid
Imports Xceed.Chart
Imports Xceed.Chart.Utilities
Imports Xceed.Chart.GraphicsCore
Imports Xceed.Grid.Reporting
Imports Xceed
Imports Syncfusion.Collections
Imports Syncfusion.Windows.Forms
Imports System.Math
Partial Friend Class dbatab
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' changing_filter is raised only while FilterDoubleClick runs on the filter box.
	''' </summary>
	Private Sub find_row()
		Try
			changing_filter = True
			FilterDoubleClick(txtfilter, lblobj.Text, "Filter objects")
			changing_filter = False
		Catch ex As Exception
			err_msg_simple("dbatnew > find_row: ", ex.Message, "")
		End Try
	End Sub
	''' <summary>
	''' already_doing_resize stops a second pass from starting while sc1 is being moved and sized.
	''' </summary>
	Private Sub form_resize()
		Try
			If loading_form Or already_doing_resize Then Exit Sub
			already_doing_resize = True
			Dim ht As Integer
			' With showcaption = 1, sc1 starts 50 pixels below the top of the tool strip (45 + 5);
			' otherwise it starts 30 pixels below.
			If showcaption = 1 Then ht = 45 Else ht = 25
			sc1.Top = ts.Top + ht + 5
			' The split container fills the rest of the form height, less the status strip and a
			' 45-pixel margin.
			sc1.Height = Me.Height - sc1.Top - statmsg.Height - 45
			sc1.Left = 8
			sc1.Width = Me.Width - 30

			already_doing_resize = False
		Catch ex As Exception
			err_msg_simple("dbatnew > form_resize: ", ex.Message, "")
		End Try
	End Sub
	''' <summary>
	''' Builds xgtab's columns from the query of the current object-list entry and sets the window
	''' caption for that query.
	''' </summary>
	Private Sub xgtab_setup()
		Dim qno As Short
		Dim temp As String

		On Error GoTo err_renamed

		xgtab.Tag = "" 'unfiltered version of the grid...only queried back once

		qno = ObjListEntry.query
		' A zero query number only produces a warning; setup still goes on with query 0.
		If qno = 0 Then MsgBox("No query defined. Probable error in system setup.")

		xgtab_gridsel.ResetSelection()
		setup_system_grid_xg(xgtab, qno, db, Nothing, False)

		Dim col As Column
		For Each col In xgtab.Columns
			' Sorting any column clears the selection through ResetSelection_xgtab.
			AddHandler col.SortDirectionChanged, AddressOf ResetSelection_xgtab
		Next col

		get_window_caption(db, qno, creator, "", "", "")
		If sbutt IsNot Nothing Then sbutt.ToolTipText = lbltabs.Text
		If Not showpref Then Me.Text = lblobj.Text

		Exit Sub

err_renamed:
		temp = "flextab_setup"
		err_msg_simple(temp, Err.Description, "")
	End Sub
	''' <summary>
	''' The query number comes from ObjListEntry when one is set; otherwise the optional qno
	''' argument is used. result receives any error text from the fetch.
	''' </summary>
	Private Sub xgtab_populate(ByRef doing_refresh As Boolean, ByVal nd As System.Windows.Forms.TreeNode, ByRef result As String, Optional ByVal qno As Short = 0)

		Dim caption As String
		Dim temp As String
		Dim countr As Double
		Dim from_cache As Boolean
		Dim qno1 As Short
		Dim ndx As Xceed.Grid.DataRow
		result = ""
		Try
			If Not IsNothing(ObjListEntry) Then
				qno1 = ObjListEntry.query
			Else
				qno1 = qno
			End If
			loading_grid = True
			xgtab_reset(False)

			'first line of tab display is the legend line (most often listing the sort order in the objects tab
			'       except for objects tab in objects, which lists the filter user employed to get the listed objects
			caption = xgtab_populate_new(db, doing_refresh, qno1, xgtab, Nothing, txtfilter.Text, creator, creator_id, menu2_otype, showpref, ToolStripStatusLabel1, _
			   tv, cmbtab, tsexp, nd, "", abortbutton, from_cache, True, countr, result)

			SetFontSize(xgtab)
			If result = "" Then
				If from_cache Then
					' Rows restored from the disk cache are reported with the refresh shortcut key
					' and label colour 1.
					lbltabs.Text = format_word("object", xgtab.DataRows.Count, False) & " displayed from cache. Hit " & ShortCutName(menrefm) & " to Refresh"
					set_lbl_color(lbltabs, 1)
				Else
					lbltabs.Text = format_word("object", xgtab.DataRows.Count, False) & " displayed"
					set_lbl_color(lbltabs, 0)
				End If
			Else
				' A non-empty result replaces the row count in the label and uses the same colour
				' as the cache case.
				lbltabs.Text = result
				set_lbl_color(lbltabs, 1)
			End If
			loading_grid = False

			'Set caption and chart
			If caption <> "" Then
				If Not showpref Then Me.Text = caption
				lblobj.Text = caption
			End If

			' The chart is redrawn only when the chart panel of sctab is showing and an
			' object-list entry exists.
			If Not sctab.Panel2Collapsed And Not IsNothing(ObjListEntry) Then do_chart_local(xgtab, xctab, lblobj.Text, ObjListEntry.chartname, lbltabs)

			'Clear Tname box since we are repopulating the grid and nothing is selected yet
			Tname = ""
			tname_id = ""
			tname_id2 = ""
			ec.Visible = False

			Dim only_one As Boolean = (xgtab.DataRows.Count = 1)
			ObjectListItemChanged(False)
			' The selection and the Tname fields are cleared together, so no object counts as
			' chosen after a repopulate.
			xgtab.CurrentRow = Nothing

			'set mouse down
			grid_set_colmgr_mousedown_event(xgtab, New MouseEventHandler(AddressOf xgtab_colmgr_MouseDown))

			For Each ndx In xgtab.DataRows
				' Every data row's MouseEnter event is wired to xgtab_MouseClick.
				AddHandler ndx.MouseEnter, AddressOf xgtab_MouseClick
			Next ndx

			'FIX oracle time bug
			If db.aqt_type = "O" Then
				' countr is the elapsed time that xgtab_populate_new handed back through its
				' elapsed argument.
				Check_Oracle_Time(countr)
			End If

		Catch ex As Exception
			temp = "flextab_pop"
			err_msg_simple(temp, Err.Description, "")
			' loading_grid is lowered here as well, so a failed fill does not leave it set.
			loading_grid = False
		End Try

	End Sub

    ''' <summary>
    ''' Returns the grid caption. stat receives the final status text, and have_read_from_cache
    ''' tells whether the disk cache supplied the rows.
    ''' </summary>
    Function xgtab_populate_new(ByRef db As AQTDatabase, ByRef doing_refresh As Boolean, ByRef queryno As Short, ByRef xg As GridControl, ByRef ca As Button, ByRef filter_Renamed As String, ByRef creator As String, ByRef creator_id As String, ByRef objtype As String, ByRef show_prefix As Boolean, ByRef stat As ToolStripStatusLabel, ByRef tv As TreeView, ByRef cmb As ComboBox, ByRef tsexp As ToolStrip, ByRef nd As TreeNode, Optional ByRef dbname As String = "", Optional ByVal ab As ToolStripButton = Nothing, Optional ByRef have_read_from_cache As Boolean = False, Optional ByVal use_cache As Boolean = True, Optional ByRef elapsed As Double = 0, Optional ByRef result As String = "") As String
        xgtab_populate_new = ""
        Dim temp As String
        Dim hist As ExplorerHist = Nothing
        Dim buf As String = ""
        have_read_from_cache = False
        On Error GoTo err_renamed

        'THIS IS THE CLOSE CODE FOR CHECKING THE BUF
        If dbname = "" Then
            hist = hist_find_entry(queryno, creator, creator_id, switchdb)
        End If
        'first check if the data is already in the buffer
        If Not doing_refresh And Not hist Is Nothing And Not opt.use_disk_cache_objects(db) Then
            history_load_xg(hist, xg, stat, tv, cmb, filter_Renamed, False)
            Return hist.Caption
        End If

        ' When creator is empty and prefixes are shown, nothing is fetched and buf stays empty, so
        ' the status is cleared at the end; the history step below still runs on the grid as it
        ' stands.
        If Len(creator) > 0 Or Not show_prefix Then 'set the database creator

            stat.Text = "Fetching data..."
            Dim use_disk_cache As Boolean = opt.use_disk_cache_objects(db)
            xgtab_populate_new = get_system_info_xg(xg, 2, queryno, db, result, creator, "", dbname, show_prefix, stat, ca, Nothing, creator_id, "", objtype, nd, filter_Renamed.ToString, ab, Nothing, False, "T", _
                                         (Not doing_refresh) And use_disk_cache And use_cache, have_read_from_cache, False, "", use_cache, elapsed)

            If Len(result) > 0 Then
                stat.Text = result 'if an error, let's leave, don't overwrite the result field
                ' Leaving here skips the history save, so a fetch that reports an error is never
                ' added to ExplorerHistory.
                Exit Function
            End If
            temp = format_word("object", xg.DataRows.Count, False)

            If Len(filter_Renamed) = 0 Or filter_Renamed = "Filter objects" Then
                buf = temp & " displayed"
            Else
                ' When a real filter is set (not the placeholder "Filter objects"), xg.Tag, as
                ' left by the fetch, is shown in parentheses after the row count.
                buf = temp & " (" & xg.Tag & " displayed)"
            End If
            If have_read_from_cache Then
                buf = buf & " from cache. Hit F5 to refresh the data"
            End If
        End If

        'Save the XML in memory so all these tabs can be selected and browsed
        If dbname = "" And Not opt.use_disk_cache_objects(db) And opt.num_hist_entries.value > 0 Then
            stat.Text = "Saving grid to History"
            Dim new_hist As New ExplorerHist
            ' ca and ab are enabled only while the grid is exported, with DoEvents calls before
            ' and after that work.
            If Not ca Is Nothing Then ca.Enabled = True
            If Not ab Is Nothing Then ab.Enabled = True
            Application.DoEvents()

            ' Chr(1) and Chr(2) are the delimiters; history_load_xg imports with the same pair, so
            ' the two places must match.
            new_hist.Data = dbexplorer_grid_export(xg, Chr(1), Chr(2), False)
            If Not ca Is Nothing Then ca.Enabled = False
            If Not ab Is Nothing Then ab.Enabled = False
            Application.DoEvents()

            new_hist.numrows = xg.DataRows.Count
            ' Column layout is stored as "Title=type" entries, with "*" marking hidden columns.
            new_hist.coldef = get_grid_coldef_xg(xg)
            new_hist.Caption = xgtab_populate_new
            new_hist.menu2_item = cmb.SelectedIndex
            new_hist.queryno = queryno
            new_hist.creator = creator
            new_hist.creator_id = creator_id
            new_hist.image = ""
            new_hist.nd = nd
            ' The new entry is inserted at position 1, so the newest entry is always first.
            ExplorerHistory.Add(new_hist, new_hist.itemkey, 1)

            'remove all entries greater than the MAX
            If hist Is Nothing Then 'add to buffer
                ' For a new query the oldest entry is dropped once the limit is passed. For
                ' example, with a limit of 10, an 11th entry removes entry 11. A replaced entry is
                ' removed by its key instead, so the count does not change.
                If ExplorerHistory.Count > opt.num_hist_entries.value Then
                    ExplorerHistory.Remove(ExplorerHistory.Count)
                End If
            Else 'remove from the list cause, we reinserted it at the beginnign
                ExplorerHistory.Remove(hist.itemkey)
            End If

            'get the node image...
            Dim x As aqt_objtree
            ' For a node directly under a root, the image comes from the node's own Tag; deeper
            ' nodes use their parent's Tag. A root node gives no image.
            If Not nd Is Nothing Then
                If Not nd.Parent Is Nothing Then
                    If nd.Parent.Parent Is Nothing Then
                        x = CType(nd.Tag, aqt_objtree)
                    Else
                        x = CType(nd.Parent.Tag, aqt_objtree)
                    End If
                    If Not x Is Nothing Then new_hist.image = x.imagekey
                End If
            End If
        End If

        ' A successful fetch ends with the row-count message built above.
        stat.Text = buf
        Exit Function
err_renamed:
        temp = "flextab_popnew"
        err_msg_simple(temp, Err.Description, "")
    End Function

    ''' <summary>
    ''' Copies this form's context into the admddl form, then calls setvars, which must come after
    ''' every field is set, and finally shows and activates that form.
    ''' </summary>
    Private Sub gen_ddl(ByRef actno As Short, ByVal passxg As GridControl, ByVal passfilter As String, ByVal pass_selected_item As Collection, ByVal pass_displaying_favorites As Boolean, ByVal grid_has_schema As Boolean, ByVal obtype As String)
        'here we will code the generation of all the scripts we need to reconstruct
        ' sequences, public and grant synonyms, profiles, roles, users, table spaces, views, tables and grants

        Try
            ' The extended-evaluation message is shown only when the extended licence is missing
            ' and msgflag(4) is set.
            If Not IsLicensedExtended() And msgflag(4) Then ShowExtendedEvalMsg()


            admddl.db = db
            admddl.dbg = db_group
            admddl.actno = actno
            admddl.creator = creator
            admddl.objtype = obtype
            admddl.pass_xg = passxg
            admddl.pass_filter = passfilter
            admddl.pass_selected_item = pass_selected_item
            admddl.pass_displaying_favorites = pass_displaying_favorites
            admddl.grid_has_schema = grid_has_schema

            'save filter...the filter will be refreshed in the form
            'that way the user won't lose the highlight as he changes from ddl
            admddl.setvars()
            admddl.Show()
            ActivateWindow(admddl)
        Catch ex As Exception
            err_msg_simple("dbatnew > gen_ddl: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Returns 0 whatever the arguments are.
    ''' </summary>
    Private Function unused_get_menu3_from_objtype(ByRef otype As String, ByRef defaultval As Short) As Short

        Return 0

    End Function
	''' <summary>
	''' Writes one "Title=type," entry per column, with "*" after the type for hidden columns. With
	''' two columns, one of them hidden, the text becomes "A=t1,B=t2*," before trimming.
	''' </summary>
	Private Function get_grid_coldef_xg(ByRef xg As Xceed.Grid.GridControl) As String
		Dim count As Integer
		Dim starstr As String
		Dim oneent As String

		Dim lcoll As Xceed.Grid.Column
		Dim s As String = ""
		Try
			count = 1
			For Each lcoll In xg.Columns
				If lcoll.Visible Then
					starstr = ""
				Else
					starstr = "*"
				End If
				oneent = lcoll.Title & "=" & grid_get_coltype(lcoll) & starstr & ","
				addstring(s, oneent, count)
			Next lcoll
            ' s is cut to count - 1 characters, which drops the final comma when count is one past
            ' the text that addstring wrote. With no columns the result is "".
            If count > 1 Then
                s = Strings.Left(s, count - 1)
            Else
                s = ""
            End If
        Catch ex As Exception
            err_msg_simple("dbatnew > get_grid_coldef_xg: ", ex.Message, "")
        End Try
        Return s
	End Function
	Private Sub history_init()
		Try

            ' Removes every saved grid, so the next populate has to fetch again.
            ExplorerHistory.Clear()

		Catch ex As Exception
			err_msg_simple("dbatnew > history_init: ", ex.Message, "")
		End Try
	End Sub
	''' <summary>
	''' When setnode is set, the saved tree node and combo position are restored first. The grid is
	''' then rebuilt from the entry and its filter is reapplied.
	''' </summary>
	Private Sub history_load_xg(ByRef hist As ExplorerHist, ByRef xg As Xceed.Grid.GridControl, ByRef stat As System.Windows.Forms.ToolStripStatusLabel, ByRef tv As TreeView, ByRef cmb As System.Windows.Forms.ComboBox, ByRef filter_Renamed As String, ByRef setnode As Boolean)
		Dim sfiltered As String
		Dim estr As String
		Dim filtered As Integer
		Dim temp As String
		On Error GoTo err_renamed
		If hist Is Nothing Then Exit Sub

		temp = "hist_load"

		If setnode Then
			' donotgetdata is held True only while the tree node and combo selection are being
			' restored.
			donotgetdata = True
			If Not tv Is Nothing Then
				If Not hist.nd Is Nothing Then
					tv.SelectedNode = hist.nd
					tvNodeClick(hist.nd, False)
				End If
			End If
			If hist.menu2_item >= 0 Then cmb.SelectedIndex = hist.menu2_item
			donotgetdata = False
		End If

		loading_grid = True
		' The detail reset runs only when xg is xgdata; passing False keeps xgtab's rows.
		If xg Is xgdata Then xgtab_reset(False)

		stat.Text = "Retrieving display from History buffer..."
		DoEvents()

		xg.Visible = False
		xg.DataRows.Clear()
        ' Columns are rebuilt before the import, since the imported rows are placed into these
        ' columns.
        load_gridcol_fromhist(xg, hist.coldef)
        grid_import(xg, db.db_group, hist.Data, Chr(1), Chr(2), False)
        changing_filter = True
		If filter_Renamed <> "" Then
			stat.Text = "Applying filter..."
			DoEvents()
		End If
		' filtered receives the number of rows left visible by the filter.
		do_filter_xg(filter_Renamed, xg, Nothing, Nothing, filtered, "object", -1, -1, "")
		changing_filter = False

        lblobj.Text = hist.Caption
        sfiltered = format_word("object", xg.DataRows.Count, False)

        ' For example, 40 rows loaded with 12 left by the filter add " (12 displayed)"; with no
        ' filter nothing is added.
        If filtered <> xg.DataRows.Count Then
            estr = " (" & CStr(filtered) & " displayed)"
        Else
            estr = ""
        End If
        stat.Text = sfiltered & " loaded from History buffer" & estr & ". Hit F5 if you need to refresh the data "
        lbltabs.Text = sfiltered & " displayed"

        errmsg = ""
        xg.CurrentRow = Nothing

        loading_grid = False
        grid_resize_rows_xg(xg, db)

        Exit Sub
err_renamed:

        ' loading_grid is lowered on failure too.
        loading_grid = False
        err_msg_simple(temp, Err.Description, "")
    End Sub
    Private Sub set_fwd_back_enabled()
    End Sub
	''' <summary>
	''' Reverses get_grid_coldef_xg. An entry such as "Owner=t*" becomes a hidden column named Owner
	''' of type t. An empty string leaves the grid with no columns.
	''' </summary>
	Private Sub load_gridcol_fromhist(ByRef xg As GridControl, ByRef s As String)
		Dim oneent As String
		Dim name_Renamed As String
		Dim val_Renamed As String
		Dim lcoll As Xceed.Grid.Column
		Dim ellipsis As Boolean
		Dim coll As Collection
		Try
			name_Renamed = ""
			val_Renamed = ""
			xg.Columns.Clear()
			If s = "" Then Exit Sub
			coll = splitup_line_coll(s, ",", True, False, False, "", False, False, False, False, False, False, False, False)

			For Each oneent In coll
				split_two(oneent, "=", name_Renamed, val_Renamed, True)
				ellipsis = val_Renamed.EndsWith("*")
				If ellipsis Then val_Renamed = remove_last_char(val_Renamed, "*") 'remove the last entry
                lcoll = New Xceed.Grid.Column(name_Renamed, grid_set_coltype(val_Renamed))
                lcoll.Visible = Not ellipsis
                ' Saved definitions carry no widths, so every column starts 100 wide.
                lcoll.Width = 100
                xg.Columns.Add(lcoll)
			Next 
		Catch ex As Exception
			err_msg_simple("dbatnew > load_gridcol_fromhist: ", ex.Message, "")
		End Try
	End Sub
	'**********************************************************************************************************
	'***************************INITIALIZE************************************************

	Private Sub init_menu()
		' Errors are skipped, so a missing image does not stop the remaining menu items from
		' getting theirs.
		On Error Resume Next

		set_menu_image(menreconn, "reconn")
		'Menu>>File
		set_menu_image(mencopy, "copy")
		'object
		set_menu_image(mendbex, "explorer")

		'EDIT
		set_menu_image(menadmin, "alter")

		''REFRESH
		set_menu_image(menrefm, "refresh")
		set_menu_image(mendisp, "display")

		''UTILITIES
		'search source objects
        set_menu_image(mentabfilt, "search")
        set_menu_image(mendatacomp, "datacomp")
        set_menu_image(menddl, "ddl")
        set_menu_image(mengensource, "text")
		set_menu_image(menrunproc, "run")

		set_menu_image(menexport, "export")
		set_menu_image(menload, "load")
		set_menu_image(mendbshelp, "dbs")
        set_menu_image(menb64, "hex")

		''SECURITY
		'change user passwords
		set_menu_image(menepass, "security")

        set_menu_image(menfav, "fav")
		set_menu_image(menfavadd, "favadd")
        set_menu_image(menfavmult, "favaddm")
        set_menu_image(menfavd, "favdel")
		set_menu_image(mendbms, "oradbms")

		set_menu_image(menopenres, "grd")


		'monitor
		set_menu_image(menmon, "sysmon")
		set_menu_image(menchart, "chart")

		'WINDOW
        set_menu_image(mensumm, "summary")

		'make the insert row image
		set_menu_image(menNewRow, "rownew")

        set_menu_image(menmerge, "merge")
	End Sub
	''' <summary>
	''' clear_xgtab decides only whether xgtab's rows are cleared; xgdata's rows and every label are
	''' always reset.
	''' </summary>
	Private Sub xgtab_reset(ByVal clear_xgtab As Boolean)
		Try
			xgtab_gridsel.ResetSelection() 'reset highlighting in case we are in ddl
			xgdata_gridsel.ResetSelection()

			If clear_xgtab Then xgtab.DataRows.Clear()
			xgdata.DataRows.Clear()
			ec.Text = ""
			lbltabs.Text = ""
			lbldata.Text = ""
			lblobj.Text = "Object List"
			lbldet.Text = "Object Details"
			lbltabs.BackColor = System.Drawing.SystemColors.Control
		Catch ex As Exception
			err_msg_simple("dbatnew > xgtab_reset: ", ex.Message, "")
		End Try
	End Sub
	''' <summary>
	''' Ticks the menu item whose Tag equals ObjDetailEntry, looking under the "view" submenu when
	''' it exists and otherwise among the top-level items. It then selects the matching cmbdata
	''' entry.
	''' </summary>
	Private Sub menu3_set_checked()
		On Error GoTo err_renamed
        Dim i As Short

        ' loaddatagrid stays True while the ticks and the combo selection change.
        loaddatagrid = True
        Dim menu_item As System.Windows.Forms.ToolStripItem
        Dim menu_itemx As System.Windows.Forms.ToolStripMenuItem
		Dim view As System.Windows.Forms.ToolStripMenuItem
		view = CType(menObjList.Items("view"), System.Windows.Forms.ToolStripMenuItem)  'Change the text
		If view Is Nothing Then
			For Each menu_item In menObjList.Items
				If TypeOf menu_item Is System.Windows.Forms.ToolStripMenuItem Then
					menu_itemx = CType(menu_item, System.Windows.Forms.ToolStripMenuItem)
					menu_itemx.Checked = Equals(menu_itemx.Tag, ObjDetailEntry)
				End If
			Next
        Else
            For Each menu_item In view.DropDownItems
				If TypeOf menu_item Is System.Windows.Forms.ToolStripMenuItem Then
					menu_itemx = CType(menu_item, System.Windows.Forms.ToolStripMenuItem)
					menu_itemx.Checked = Equals(menu_itemx.Tag, ObjDetailEntry)
				End If
			Next
		End If

		' If no combo item holds ObjDetailEntry, the current selection is left as it is.
		For i = 0 To cmbdata.Items.Count - 1
			Dim lli As ListItemObj
			lli = CType(cmbdata.Items.Item(i), ListItemObj)
			If Equals(lli.Data, ObjDetailEntry) Then
				cmbdata.SelectedIndex = i
				Exit For
			End If
		Next i
        loaddatagrid = False
        Exit Sub
err_renamed:
        err_msg_simple("menu3_setc", Err.Description, "")
	End Sub
End Class
