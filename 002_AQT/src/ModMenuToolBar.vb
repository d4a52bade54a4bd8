''' <summary>
''' Builds and manages the application's toolbars, context menus, tab headers and image buttons on
''' Windows Forms. A toolbar is described by a comma-separated list whose entries have the form
''' key:type:show:visible:align. get_toolbar_info reads the saved list and merges it with the
''' default through toolbar_check; setup_toolbar_ts then parses each entry with toolbar_split_line
''' and hands it to button_setup_ts, which creates the item through one of the add_toolbar_* helpers
''' and takes its tooltip and caption from toolbar_info. The SM_ constants are the keys all of these
''' share: they become item Names, image keys and list entries, which is how the butt_* and cm_*
''' helpers find items later. Images come from the image lists on dbamdi, and the TabControl_*
''' routines keep a per-tab mouse state in each grid's aqtsqlgridinfo to draw and hit-test the close
''' and display icons.
''' </summary>
Module ModMenuToolBar
	''' <summary>
	''' The values, not the identifiers, are what toolbar lists, item Names and the Select Case in
	''' toolbar_info compare against. Two constants may share a value (SM_Table and SM_Mon_Tab are
	''' both "table"), and such constants cannot be told apart anywhere.
	''' </summary>
	Public Const SM_Alter As String = "alter"
	Public Const SM_Analyse As String = "anal"
	Public Const SM_Assistant As String = "assistant"
	Public Const SM_AnalCol As String = "analcol"
	Public Const SM_Back As String = "back"
	Public Const SM_Blank As String = "blank"
	Public Const SM_Bracket As String = "brak"
	Public Const SM_BracketSelect As String = "braksel"
	Public Const SM_Cancel As String = "cancel"
	Public Const SM_Close As String = "close"
	Public Const SM_Cascade As String = "cascade"
	Public Const SM_CCase As String = "ccase"
	Public Const SM_ChangeFont As String = "changefont"
	Public Const SM_CloseQuery As String = "closequery"
	Public Const SM_Closed As String = "closed"
	Public Const SM_Collapse As String = "collapse"
	Public Const SM_Comment As String = "comment"
	Public Const SM_Compare As String = "compare"
    Public Const sm_convertLF As String = "convertlf"
    Public Const SM_New_Conn As String = "conn"
	Public Const SM_Copy As String = "copy"
	Public Const SM_Copy2 As String = "copy2"
	Public Const SM_Copy_RTF As String = "copyrtf"
	Public Const SM_Cut As String = "cut"
	Public Const SM_DB2 As String = "db2"
	Public Const SM_Distinct As String = "distinct"
	Public Const SM_DirUp As String = "dirup"
	Public Const SM_DirNew As String = "dirnew"
	Public Const SM_DataComp As String = "datacomp"
	Public Const SM_Dbs As String = "dbs"
	Public Const SM_DbsList As String = "dbslist"
	Public Const SM_DDL As String = "ddl"
	Public Const SM_Display As String = "display"
	Public Const SM_Down As String = "down"
	Public Const SM_DupCol As String = "dupcol"
	Public Const SM_Edit As String = "edit"
	Public Const SM_EditFile As String = "editfile"
	Public Const SM_Expand As String = "expand"
	Public Const SM_Explorer As String = "explorer"
	Public Const SM_Export As String = "export"
	Public Const SM_FavAdd As String = "favadd"
	Public Const SM_FavAddMult As String = "favaddm"
	Public Const SM_FavOrg As String = "favorg"
	Public Const SM_FavDel As String = "favdel"
	Public Const SM_Favorites As String = "fav"
	Public Const SM_Find As String = "find"
	Public Const SM_FindTxt As String = "findtxt"
	Public Const SM_FindNext As String = "findnext"
	Public Const SM_ReFind As String = "refind"
	Public Const SM_FontBigger As String = "fontbig"
	Public Const SM_FontSmaller As String = "fontsmall"
	Public Const SM_Format As String = "format"
	Public Const SM_FormatGrid As String = "formgrid"
	Public Const SM_Forward As String = "forward"
	Public Const SM_First As String = "first"
	Public Const SM_GetVals As String = "getvals"
	Public Const SM_GotoLine As String = "goto"
	Public Const SM_GotoStart As String = "gotostart"
	Public Const SM_GotoEnd As String = "gotoend"
	Public Const SM_Grant As String = "grant"
	Public Const SM_Group As String = "group"
	Public Const SM_GroupBy As String = "groupbar"
	Public Const SM_Help As String = "help"
	Public Const SM_Home As String = "home"
	Public Const SM_HomeS As String = "homeS"
	Public Const SM_OneDrive As String = "oned"
	Public Const SM_GoogleDrive As String = "googled"
	Public Const SM_MyDocuments As String = "mydocs"
	Public Const SM_HomeSet As String = "homeset"
	Public Const SM_Hex As String = "hex"
	Public Const SM_History As String = "history"
    Public Const SM_Schedule As String = "sched"
    Public Const SM_IconView As String = "iconview"
	Public Const SM_Info As String = "info"
	Public Const SM_Info2 As String = "info2"
	Public Const SM_DOC As String = "doc"
	Public Const SM_DOLLAR As String = "dollar"
	Public Const SM_Key As String = "key"
	Public Const SM_Last As String = "last"
	Public Const SM_Layout As String = "layout"
	Public Const SM_LCase As String = "lcase"
	Public Const SM_Left As String = "left"
	Public Const SM_ListView As String = "listview"
	Public Const SM_Link As String = "link"
	Public Const SM_Load As String = "load"
	Public Const SM_More As String = "more"
	Public Const SM_MoreA As String = "moreA"
	Public Const SM_MoreR As String = "moreR"
	Public Const SM_NewTab As String = "newtab"
	Public Const SM_NewTabs As String = "newtabs"
	Public Const SM_TabDrop As String = "tabdrop"
	Public Const SM_FileDrop As String = "filedrop"
	Public Const SM_Next As String = "next"
	Public Const SM_NonProp As String = "nonprop"
	Public Const SM_NoWrap As String = "nowrap"
	Public Const SM_OK As String = "OK"
	Public Const SM_Open As String = "open"
	Public Const SM_Paste As String = "paste"
	Public Const SM_PasteAll As String = "pasteall"
	Public Const SM_Pivot As String = "pivot"
	Public Const SM_PlaceHolder As String = "place"
	Public Const SM_Print As String = "print"
	Public Const SM_Properties As String = "prop"
	Public Const SM_Query As String = "query"
	Public Const SM_Quote As String = "quote"
	Public Const SM_ReConn As String = "reconn"
	Public Const SM_Redo As String = "redo"
	Public Const SM_Refresh As String = "refresh"
	Public Const SM_Rename As String = "rename"
    Public Const SM_Move As String = "move"
    Public Const SM_Replace As String = "replace"
	Public Const SM_Reset As String = "reset"
	Public Const SM_Right As String = "right"
	Public Const SM_RowDel As String = "rowdel"
	Public Const SM_RowDisp As String = "rowdisp"
	Public Const SM_RowDup As String = "rowdup"
	Public Const SM_RowNew As String = "rownew"
	Public Const SM_RowNum As String = "rownum"
	Public Const SM_RowUpd As String = "rowupd"
	Public Const SM_Run As String = "run"
	Public Const SM_SelCurrent As String = "selcurrent"
	Public Const SM_Save As String = "save"
	Public Const SM_SaveAs As String = "saveas"
	Public Const SM_Sort As String = "sort"
	Public Const SM_Search As String = "search"
	Public Const SM_Security As String = "security"
	''' <summary>
	''' Besides being a key, this value is stored in the Tag of every separator made by
	''' add_toolbar_separator and add_toolbar_dropdown_separator, and butt_setvis_sep uses that Tag
	''' to recognise a separator.
	''' </summary>
	Public Const SM_Separator As String = "sep"
	Public Const SM_SQL As String = "sql"
	Public Const SM_SQLA As String = "sqla"
	Public Const SM_Stop As String = "stop"
	Public Const SM_Sum As String = "sum"
	Public Const SM_SubTotals As String = "subtotals"
	Public Const SM_Table As String = "table"
	Public Const SM_Text As String = "text"
	Public Const SM_TileHoriz As String = "tileh"
	Public Const SM_TileVert As String = "tilev"
	Public Const SM_Tools As String = "tools"
	Public Const SM_TwoColor As String = "twocolor"
	Public Const SM_UCase As String = "ucase"
    Public Const SM_UnComment As String = "uncomment"
    Public Const SM_RemComment As String = "remcomment"
    Public Const SM_UnFind As String = "unfind"
	Public Const SM_Undo As String = "undo"
	Public Const SM_UnFormat As String = "unformat"
	Public Const SM_Wrap60 As String = "wrap60"
	Public Const SM_Up As String = "up"
	Public Const SM_VarHeight As String = "varwidth"
	Public Const SM_ViewGrid As String = "viewg"
	Public Const SM_ViewList As String = "viewl"
	Public Const SM_Wrap As String = "wrap"
	Public Const SM_Book As String = "book"
	Public Const SM_BookPrev As String = "bookprev"
	Public Const SM_BookNext As String = "booknext"
	Public Const SM_CommentBlock As String = "commb"
	Public Const SM_UnCommentBlock As String = "uncommb"

	Public Const SM_OraDBMS As String = "oradbms"
	Public Const SM_SysMon As String = "sysmon"
	Public Const SM_SelAll As String = "selall"
	Public Const SM_CopyAll As String = "copyall"
    Public Const SM_Repl_Invalid As String = "invchars"

    Public Const SM_Mon_Appl As String = "appl"
	Public Const SM_Mon_Lock As String = "lock"
	''' <summary>
	''' Has the same value as SM_Table, so toolbar_info handles it in the SM_Table branch, whose
	''' "mon" toolbar case supplies the monitor wording.
	''' </summary>
	Public Const SM_Mon_Tab As String = "table"
	Public Const SM_Mon_Tspace As String = "tablespace"
	Public Const SM_Mon_Bpool As String = "bufferpool"
	Public Const SM_Mon_Config As String = "config"
	Public Const SM_Mon_Other As String = "other"

	Public Const SM_Saved_Query As String = "squery"
    Public Const SM_Totals As String = "totals"
    Public Const SM_Abort As String = "abort"
    Public Const SM_UpDown As String = "updown"
    Public Const SM_Download As String = "download"
    Public Const SM_Pause As String = "pause"
    Public Const SM_Chart As String = "chart"
    Public Const SM_CellHigh As String = "cellhigh"
    Public Const SM_ChartType As String = "charttype"
    Public Const SM_chart3d As String = "chart3d"
    Public Const SM_chartHorizontal As String = "charthor"
    Public Const SM_chartBar As String = "chartbar"
    Public Const SM_chartLine As String = "chartline"
    Public Const SM_chartPie As String = "chartpie"
    Public Const SM_chartArea As String = "chartarea"
    Public Const SM_chartPoint As String = "chartpoint"
    Public Const SM_chartBubble As String = "chartbubble"
    Public Const SM_chartDataZoom As String = "chartdzoom"
    Public Const SM_Summary As String = "summary"
    Public Const SM_Merge As String = "merge"
    Public Const SM_chartRefresh As String = "ChartRefresh"
    Public Const SM_chartLocked As String = "ChartLock"
    Public Const SM_ObjSearch As String = "objsearch"
    Public Const SM_XML As String = "xml"
    Public Const SM_XMLF As String = "xmlformat"
    Public Const SM_XMLG As String = "xmlgrid"
    Public Const SM_ColSplit As String = "colsplit"
    Public Const SM_CollapseAll As String = "collapseA"
    Public Const SM_ExpandAll As String = "expandA"
    Public Const SM_ReWrite As String = "rewrite"
    Public Const SM_Union As String = "union"
    ''' <summary>
    ''' Name of the combo box that LoadMaxrowsItems looks up and fills; SM_MaxrowsL is the key of
    ''' the label that goes with it.
    ''' </summary>
    Public Const SM_Maxrows As String = "mrows"
    Public Const SM_MaxrowsL As String = "mrowsl"
    Public Const SM_RunAgainst As String = "runag"
    Public Const SM_RunAgainstL As String = "runagl"
    Public Const SM_JSON As String = "json"
    Public Const SM_Explain As String = "explain"
    Public Const SM_JOB As String = "job"
    Public Const SM_OV_NEW As String = "ovadd"
    Public Const SM_OV_ED As String = "oved"
    Public Const SM_OV_DEL As String = "ovdel"
    Public Const SM_UPDATE As String = "update"
    Public Const SM_INTELLI As String = "intelli"
    Public Const SM_BLOCKSEL As String = "blocksel"

    ''' <summary>
    ''' Returns the toolbar list for toolbar_id and sets showcaption through ByRef. A stored setting
    ''' has the form list;caption;version. An empty setting yields the defaults and writes nothing.
    ''' Otherwise the list is merged with default_toollist by toolbar_check and written back with
    ''' the current aqtver. The licence check that follows only changes registration state, because
    ''' the return value is already fixed by then.
    ''' </summary>
    Public Function get_toolbar_info(ByRef toolbar_id As String, ByRef default_toollist As String, ByRef showcaption As Short, Optional ByRef default_showcaption As Short = 1) As String
        Dim buttons(3) As String
        Dim toollist As String
        Dim i As Short
        Dim new_toollist As String
        Dim keydir As String
        Dim keyval As Short
        Dim lic As String
        keydir = "Toolbars"
        new_toollist = Get_Setting(keydir, toolbar_id, "", False, False)
        If new_toollist = "" Then
            get_toolbar_info = default_toollist
            showcaption = default_showcaption
        Else
            ' Splits the setting at ';' into at most three parts: buttons(1) is the list and
            ' buttons(2) the caption mode. buttons(3) holds the version that wrote the setting; it
            ' is not read here and is replaced on save.
            splitup_line_simple(new_toollist, ";", 3, buttons, True, False, False, False, "", False, False, False)
            toollist = buttons(1)
            ' Only the first character counts, and Val turns a non-digit into 0. So "1x" gives 1,
            ' and an empty part gives 0, which means no captions.
            showcaption = Val(Mid$(buttons(2), 1, 1))
            ' On the tab toolbar, plain load and datacomp entries are rewritten to type a, which
            ' button_setup_ts builds as a drop-down button. The match needs a comma on each side,
            ' so ",load," becomes ",load:a,", but an entry at the very start of the list is left
            ' as it is.
            If toolbar_id = "tab" Then
                If InStr(toollist, ",load,") > 0 Then
                    toollist = Replace(toollist, ",load,", ",load:a,")
                End If
                If InStr(toollist, ",datacomp,") > 0 Then
                    toollist = Replace(toollist, ",datacomp,", ",datacomp:a,")
                End If
            End If
            ' The merged list is saved back even when toolbar_check changed nothing, which at
            ' least refreshes the version part of the setting.
            toollist = toolbar_check(default_toollist, toollist)
            Save_Setting(keydir, toolbar_id, toollist & ";" & showcaption & ";" & aqtver, False, False, False)
            get_toolbar_info = toollist
        End If
        ' From here on errors are ignored, so a missing image or tag just moves execution on to
        ' the next statement.
        On Error Resume Next
        If Not IsLicensed() Then Exit Function

        ' The licence value is the Tag text of an image in dbamdi.imagetab. A numeric value is
        ' checked by a weighted digit sum, in which each digit is multiplied by its 1-based
        ' position: "123" gives 1*1 + 2*2 + 3*3 = 14. A non-numeric value skips the whole block
        ' and falls into invalid_key.
        lic = dbamdi.imagetab.Images(3).Tag
        ' An empty tag ends the check with nothing changed.
        If Len(lic) = 0 Then Exit Function
        If IsNumeric(lic) Then
            keyval = 0
            For i = 1 To Len(lic)
                keyval = keyval + (Val(Mid(lic, i, 1)) * i)
            Next i
            ' Only these two sums are accepted for the first value. Any other sum resets the
            ' registration through invalid_key.
            If keyval <> 746 And keyval <> 599 Then GoTo invalid_key
            ' The second value is checked only when regtype is "X" and regkeyU is not empty. An
            ' empty tag ends the check. A non-numeric tag, or a sum other than the expected one,
            ' goes to invalid_lic.
            If regtype = "X" And Len(regkeyU) <> 0 Then
                lic = dbamdi.imagetab.Images(4).Tag
                If Len(lic) = 0 Then Exit Function
                If Not IsNumeric(lic) Then GoTo invalid_lic
                keyval = 0
                For i = 1 To Len(lic)
                    keyval = keyval + (Val(Mid(lic, i, 1)) * i)
                Next i
                If keyval <> 502 Then GoTo invalid_lic
            End If
            ' The third value is checked only when regkey is "R" and regkeyV is set. A wrong sum
            ' downgrades regkey to "E", and turns into the full reset only when get_upgrade_days
            ' reports more than 30.
            If regkey <> "R" Or regkeyV = "" Then Exit Function
            lic = dbamdi.imagetab.Images(5).Tag
            If Len(lic) = 0 Then Exit Function
            If Not IsNumeric(lic) Then GoTo invalid_lic
            keyval = 0
            For i = 1 To Len(lic)
                keyval = keyval + (Val(Mid(lic, i, 1)) * i)
            Next i
            If keyval <> 746 Then
                regkey = "E"
                If get_upgrade_days() > 30 Then GoTo invalid_key
            End If
            Exit Function
        End If
' invalid_key sets regtype to "F" and opt.maxrows to 50, then deletes the stored Key4 and Name4
' entries and all "k" activation codes.
invalid_key:
        regtype = "F"
        opt.maxrows.value = 50
        Delete_Registration_Key("Key4")
        Delete_Registration_Key("Name4")
        reg_del_activation_code_all("k")
        Exit Function
' invalid_lic only changes regtype; nothing stored is deleted.
invalid_lic:
        regtype = "R"
        Exit Function
    End Function
    ''' <summary>
    ''' Prepares a toolstrip for setup_toolbar_ts. It attaches the shared dbamdi.imglAQT image list,
    ''' picks a renderer from opt_use_xp_toolbar, hides the grip and removes all items. "c" gives
    ''' the system look, "o" the professional one, and "x" a professional renderer with the
    ''' Toolstrip_Colors colour table; any other value keeps the current render mode. Errors are
    ''' reported, not raised.
    ''' </summary>
    Public Sub init_ts(ByRef ts As System.Windows.Forms.ToolStrip)
        Dim r As String
        Try
            ts.ImageList = dbamdi.imglAQT
            r = opt_use_xp_toolbar
            Select Case r
                Case "c"
                    ts.RenderMode = ToolStripRenderMode.System
                Case "o"
                    ts.RenderMode = ToolStripRenderMode.Professional
                Case "x"
                    ts.RenderMode = ToolStripRenderMode.ManagerRenderMode
                    ts.Renderer = New System.Windows.Forms.ToolStripProfessionalRenderer(New Toolstrip_Colors())
            End Select
            ts.GripStyle = ToolStripGripStyle.Hidden
            ts.Items.Clear()
        Catch ex As Exception
            err_msg_simple("ModMenuToolBar > init_ts: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Does the same preparation as init_ts, but always with TB_Renderer_Simple and without error
    ''' handling, so a failure here reaches the caller.
    ''' </summary>
    Public Sub init_ts_simple(ByRef ts As System.Windows.Forms.ToolStrip)
        ts.ImageList = dbamdi.imglAQT
        ts.RenderMode = ToolStripRenderMode.ManagerRenderMode
        ts.Renderer = New TB_Renderer_Simple()
        ts.GripStyle = ToolStripGripStyle.Hidden
        ts.Items.Clear()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Applies the same opt_use_xp_toolbar choice as init_ts to a context menu, so menus match the
    ''' toolbars. Unlike init_ts, it does not touch the items.
    ''' </summary>
    Public Sub init_context_menu(mn As ContextMenuStrip)
        Dim r As String
        r = opt_use_xp_toolbar
        Select Case r
            Case "c"
                mn.RenderMode = ToolStripRenderMode.System
            Case "o"
                mn.RenderMode = ToolStripRenderMode.Professional
            Case "x"
                mn.RenderMode = ToolStripRenderMode.ManagerRenderMode
                mn.Renderer = New System.Windows.Forms.ToolStripProfessionalRenderer(New Toolstrip_Colors())
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds ts from toollist: every existing item is removed, the list is split at commas, and
    ''' each entry is parsed by toolbar_split_line and passed to button_setup_ts. ts must already
    ''' have its image list (from init_ts or init_ts_simple), because buttons refer to images by
    ''' key. Items are added in list order, and right-aligned ones are placed at the right end by
    ''' the toolstrip layout.
    ''' </summary>
    Public Sub setup_toolbar_ts(ByRef ts As System.Windows.Forms.ToolStrip, ByRef toolbar_id As String, ByRef toollist As String, ByRef showcaption As Short)
        Dim button_image_changed As String
        Dim button_text_changed As String
        Dim buttons As Collection
        Dim buttontype As String
        Dim buttonindex As Short
        Dim buttontext As String
        Dim separator_before As Boolean
        Dim vis As Boolean
        Dim right_align As Boolean
        Try
            button_image_changed = False
            button_text_changed = False
            ts.Items.Clear()
            ' If an entry in the collection is empty, toolbar_split_line treats it as a visible
            ' separator.
            buttons = splitup_line_coll(toollist, ",", True, False, False, "", False, False, False, True, False, False, False, False)
            For Each button As String In buttons
                toolbar_split_line(button, buttontype, buttontext, separator_before, vis, False, right_align)
                ' separator_before receives the entry's show flag. An entry whose third field is
                ' "0" gets no item at all. An entry whose fourth field is "0" is created but
                ' hidden, so butt_setvis can show it later.
                If separator_before Then
                    button_setup_ts(ts, toolbar_id, buttonindex, buttontext, buttontype, showcaption, vis, right_align)
                End If
            Next
        Catch ex As Exception
            err_msg_simple("ModMenuToolbar > setup_toolbar_ts: (Index= " & buttonindex.ToString & ") ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Creates one toolstrip item for key. The key becomes the item's Name, so the butt_* helpers
    ''' can find it, and through n it is also the ImageKey in the strip's image list. showcap 0
    ''' drops the caption text, and 2 drops the image key so only text remains. With 1 and 3 both
    ''' are kept, and the add_ helpers place the image above the text (1) or before it (3).
    ''' </summary>
    Public Sub button_setup_ts(ByRef ts As System.Windows.Forms.ToolStrip, ByRef toolbar_id As String, ByRef ind As Short, ByRef [key] As String, ByRef buttontype As String, ByRef showcap As Short, ByRef vis As Boolean, ByRef right_align As Boolean)
        On Error GoTo button_setup_err
        Dim tooltip As String
        Dim buttontext As String
        Dim n As String
        tooltip = ""
        buttontext = ""
        toolbar_info(toolbar_id, [key], tooltip, buttontext)
        n = [key]
        Select Case showcap
            Case 1
            Case 0
                buttontext = ""
            Case 2
                n = ""
        End Select
        ' Type codes from the list: s separator, r split button, d plain button, c combo box, m
        ' menu item, a drop-down button, l label, t text box. Any other code adds nothing and
        ' raises no error. With showcap 2, a separator gets an empty Name, because n has been
        ' blanked.
        Select Case buttontype
            Case "s"
                add_toolbar_separator(ts, n, vis, right_align)
            Case "r"
                add_toolbar_splitbutton(ts, buttontext, n, tooltip, vis, showcap, [key], right_align)
            Case "d"
                add_toolbar_button(ts, buttontext, n, tooltip, vis, showcap, [key], right_align)
            Case "c"
                add_toolbar_combo(ts, [key], tooltip, vis, showcap, right_align)
            Case "m"
                add_toolbar_menu(ts, buttontext, n, tooltip, vis, showcap, [key], right_align)
            Case "a"
                add_toolbar_dropdown(ts, buttontext, n, tooltip, vis, showcap, [key], right_align)
            Case "l"
                add_toolbar_label(ts, [key], buttontext, vis, showcap, right_align)
            Case "t"
                add_toolbar_textbox(ts, [key], buttontext, vis, showcap, right_align)
        End Select
        Exit Sub
' Errors are reported only when ralmevel or dbug is set, and are never raised to the caller.
button_setup_err:
        If ralmevel Then Call err_msg_simple("button_setup_ts", Err.Description, [key])
        If dbug Then Call mod_trace("button_setup_ts", [key], buttontext, Err.Description, "", "", "", "", "")
        Exit Sub
    End Sub
    ''' <summary>
    ''' Shows or hides the item named butt and, if the very next item is a separator, that separator
    ''' too, so hiding a button does not leave a stray divider. A missing name does nothing.
    ''' butt_setvis_sep differs: it toggles only the separator and recognises it by Tag instead of
    ''' type.
    ''' </summary>
    Public Sub butt_setvis(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butt As String, ByVal vis As Boolean)
        Dim ind As Short
        ind = ts.Items.IndexOfKey(butt)
        If ind >= 0 Then
            ts.Items(ind).Visible = vis
            ind = ind + 1
            If ind < ts.Items.Count Then
                If TypeOf (ts.Items(ind)) Is System.Windows.Forms.ToolStripSeparator Then
                    ts.Items(ind).Visible = vis
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Changes the tooltip of the named item; a missing name is ignored.
    ''' </summary>
    Public Sub butt_settooltip(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butt As String, ByVal tooltip As String)
        Dim ind As Short
        ind = ts.Items.IndexOfKey(butt)
        If ind >= 0 Then
            ts.Items(ind).ToolTipText = tooltip
        End If
    End Sub
    ''' <summary>
    ''' Returns False for a missing item. ToolStripItem.Visible reads back whether the item is
    ''' actually displayed, so this is also False while the toolstrip itself is hidden, whatever was
    ''' set on the item.
    ''' </summary>
    Public Function butt_isvis(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butt As String) As Boolean
        If Not ts.Items(butt) Is Nothing Then
            butt_isvis = ts.Items(butt).Visible
        Else
            butt_isvis = False
        End If
    End Function
    ''' <summary>
    ''' cm_setvis, cm_setenab and cm_setchecked look up an item by Name in the context menu and do
    ''' nothing when it is absent.
    ''' </summary>
    Public Sub cm_setvis(ByVal cm As System.Windows.Forms.ContextMenuStrip, ByVal butt As String, ByVal vis As Boolean)
        If Not cm.Items(butt) Is Nothing Then
            cm.Items(butt).Visible = vis
        End If
    End Sub
    Public Sub cm_setenab(ByVal cm As System.Windows.Forms.ContextMenuStrip, ByVal butt As String, ByVal enab As Boolean)
        If Not cm.Items(butt) Is Nothing Then
            cm.Items(butt).Enabled = enab
        End If
    End Sub
    ''' <summary>
    ''' The named item must be a ToolStripMenuItem. A separator or other item with that name makes
    ''' the CType throw, and nothing here catches it.
    ''' </summary>
    Public Sub cm_setchecked(ByVal cm As System.Windows.Forms.ContextMenuStrip, ByVal butt As String, ByVal chk As Boolean)
        If Not cm.Items(butt) Is Nothing Then
            CType(cm.Items(butt), System.Windows.Forms.ToolStripMenuItem).Checked = chk
        End If
    End Sub
    ''' <summary>
    ''' The named item must be a ToolStripButton. The assignment converts it and throws for split
    ''' buttons, drop-down buttons and menu items, none of which derive from ToolStripButton.
    ''' </summary>
    Public Sub butt_setchecked(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butt As String, ByVal chk As Boolean)
        If Not ts.Items(butt) Is Nothing Then
            Dim tsb As System.Windows.Forms.ToolStripButton = ts.Items(butt)
            tsb.Checked = chk
        End If
    End Sub
    ''' <summary>
    ''' Replaces the named button's image with a PNG file, unscaled. The file path is the executable
    ''' path followed directly by img and ".png". The image scaling size of the whole strip is set
    ''' to 48x48, which affects every item on it. A missing file, a missing item or an item that is
    ''' not a ToolStripButton fails before anything is changed, and the exception is swallowed.
    ''' </summary>
    Public Sub butt_setimage(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butt As String, ByVal img As String)
        Dim tsb As ToolStripButton
        Try
            If ts.Items(butt) Is Nothing Then Exit Sub
            tsb = ts.Items(butt)
            tsb.Image = Image.FromFile(Application.ExecutablePath & img & ".png")
            tsb.ImageScaling = ToolStripItemImageScaling.None
            ts.ImageScalingSize = New Size(48, 48)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sets the text of the named item; a missing name is ignored.
    ''' </summary>
    Public Sub butt_settext(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butt As String, ByVal txt As String)
        If Not ts.Items(butt) Is Nothing Then
            ts.Items(butt).Text = txt
        End If
    End Sub
    ''' <summary>
    ''' The named item must be a ToolStripMenuItem, such as one made by add_toolbar_menu; any other
    ''' type throws on the assignment.
    ''' </summary>
    Public Sub butt_ToolStripMenuItem_setchecked(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butt As String, ByVal chk As Boolean)
        If Not ts.Items(butt) Is Nothing Then
            Dim m As System.Windows.Forms.ToolStripMenuItem
            m = ts.Items(butt)
            m.Checked = chk
        End If
    End Sub
    ''' <summary>
    ''' Shows or hides only the separator that directly follows the item named butt, and leaves the
    ''' item itself alone. The scan stops at Count - 2, so i + 1 is always a valid index. The
    ''' follower counts as a separator only if its Tag is SM_Separator. vis is a String converted to
    ''' Boolean, so it must read "True", "False" or a number.
    ''' </summary>
    Public Sub butt_setvis_sep(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butt As String, ByVal vis As String)
        Dim i As Integer
        For i = 0 To ts.Items.Count - 2
            If ts.Items(i).Name = butt Then
                If ts.Items(i + 1).Tag = SM_Separator Then
                    ts.Items(i + 1).Visible = vis
                    Exit For
                End If
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Enables or disables the named item; a missing name is ignored.
    ''' </summary>
    Public Sub butt_setenabled(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butt As String, ByVal enab As Boolean)
        If Not ts.Items(butt) Is Nothing Then
            ts.Items(butt).Enabled = enab
        End If
    End Sub
	''' <summary>
	''' Appends a menu item to the context menu, with buttag in its Tag and its image taken by key
	''' from dbamdi.imglAQT. An unknown key gives no image, because the image list returns Nothing
	''' for it.
	''' </summary>
	Function add_contextmenustrip_item(ByVal cm As System.Windows.Forms.ContextMenuStrip, ByVal buttext As String, ByVal buticon As String, ByVal tooltip As String, ByVal buttag As String) As System.Windows.Forms.ToolStripMenuItem
		Dim ma As System.Windows.Forms.ToolStripMenuItem
		ma = New System.Windows.Forms.ToolStripMenuItem
		ma.Text = buttext
		ma.Image = dbamdi.imglAQT.Images(buticon)
		ma.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
		ma.TextImageRelation = TextImageRelation.ImageBeforeText
		ma.Tag = buttag
		cm.Items.Add(ma)
		add_contextmenustrip_item = ma
    End Function
    ''' <summary>
    ''' ts.Items.Add with a string creates a ToolStripButton, which is why the result can be held in
    ''' tsb. showcap sets the display: 0 image only, 1 image above text, 2 text only, 3 image before
    ''' text; any other value keeps the default style. Returns the button, or Nothing after an error
    ''' has been reported.
    ''' </summary>
    Function add_toolbar_button(ByVal ts As System.Windows.Forms.ToolStrip, ByVal buttext As String, ByVal buticon As String, ByVal tooltip As String, ByVal vis As Boolean, ByVal showcap As Short, ByVal butname As String, ByVal right_align As Boolean) As System.Windows.Forms.ToolStripButton
        Dim tsb As System.Windows.Forms.ToolStripButton
        Try
            tsb = ts.Items.Add(buttext)
            tsb.AutoSize = True
            tsb.ImageKey = buticon
            tsb.Name = butname
            If tooltip <> "" Then
                tsb.ToolTipText = tooltip
            Else
                tsb.ToolTipText = Nothing
            End If
            tsb.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
            Select Case showcap
                Case 0
                    tsb.DisplayStyle = ToolStripItemDisplayStyle.Image
                Case 1
                    tsb.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    tsb.TextImageRelation = TextImageRelation.ImageAboveText
                Case 2
                    tsb.DisplayStyle = ToolStripItemDisplayStyle.Text
                Case 3
                    tsb.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    tsb.TextImageRelation = TextImageRelation.ImageBeforeText
            End Select
            tsb.Visible = vis
            If right_align Then
                tsb.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            End If
            add_toolbar_button = tsb
            ' With the system-colours option, the button uses Control and ControlText instead of
            ' the renderer's colours. Only plain buttons get this treatment, not the other item
            ' types built in this module.
            If opt.UseSystemColors.value Then
                tsb.BackColor = System.Drawing.SystemColors.Control
                tsb.ForeColor = System.Drawing.SystemColors.ControlText
            End If
        Catch ex As Exception
            err_msg_simple("ModMenuToolBar > add_toolbar_button: ", ex.Message, "")
            add_toolbar_button = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a drop-down button with an arrow, using the same showcap display rules as
    ''' add_toolbar_button. It is added to ts before Visible and Alignment are set. The returned
    ''' item is where drop-down entries are attached, for example with add_toolbar_dropdownitem.
    ''' Errors are reported and give Nothing.
    ''' </summary>
    Function add_toolbar_dropdown(ByVal ts As System.Windows.Forms.ToolStrip, ByVal buttext As String, ByVal buticon As String, ByVal tooltip As String, ByVal vis As Boolean, ByVal showcap As Short, ByVal butname As String, ByVal right_align As Boolean) As System.Windows.Forms.ToolStripDropDownButton
		Dim tsd As System.Windows.Forms.ToolStripDropDownButton
		tsd = New System.Windows.Forms.ToolStripDropDownButton
        Try
            tsd.ShowDropDownArrow = True
            tsd.Text = buttext
            tsd.AutoSize = True
            tsd.ImageKey = buticon
            tsd.Name = butname
            tsd.ToolTipText = tooltip
            Select Case showcap
                Case 0
                    tsd.DisplayStyle = ToolStripItemDisplayStyle.Image
                Case 1
                    tsd.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    tsd.TextImageRelation = TextImageRelation.ImageAboveText
                Case 2
                    tsd.DisplayStyle = ToolStripItemDisplayStyle.Text
                Case 3
                    tsd.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    tsd.TextImageRelation = TextImageRelation.ImageBeforeText
            End Select
            ts.Items.Add(tsd)
            add_toolbar_dropdown = tsd
            tsd.Visible = vis
            If right_align Then
                tsd.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            End If
        Catch ex As Exception
            err_msg_simple("ModMenuToolBar > add_toolbar_dropdown: ", ex.Message, "")
            add_toolbar_dropdown = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pattern for a split button, whose main part and arrow part respond
    ''' separately. Its drop-down entries go in through the ToolStripSplitButton overload of
    ''' add_toolbar_dropdownitem.
    ''' </summary>
    Function add_toolbar_splitbutton(ByVal ts As System.Windows.Forms.ToolStrip, ByVal buttext As String, ByVal buticon As String, ByVal tooltip As String, ByVal vis As Boolean, ByVal showcap As Short, ByVal butname As String, ByVal right_align As Boolean) As System.Windows.Forms.ToolStripSplitButton
        Dim tsre As System.Windows.Forms.ToolStripSplitButton
        Try
            tsre = New System.Windows.Forms.ToolStripSplitButton
            tsre.Text = buttext
            tsre.AutoSize = True
            tsre.ImageKey = buticon
            tsre.Name = butname
            tsre.ToolTipText = tooltip
            Select Case showcap
                Case 0
                    tsre.DisplayStyle = ToolStripItemDisplayStyle.Image
                Case 1
                    tsre.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    tsre.TextImageRelation = TextImageRelation.ImageAboveText
                Case 2
                    tsre.DisplayStyle = ToolStripItemDisplayStyle.Text
                Case 3
                    tsre.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    tsre.TextImageRelation = TextImageRelation.ImageBeforeText
            End Select
            ts.Items.Add(tsre)
            add_toolbar_splitbutton = tsre
            tsre.Visible = vis
            If right_align Then
                tsre.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            End If
        Catch ex As Exception
            err_msg_simple("ModMenutoolbar > add_toolbar_splitbutton: ", ex.Message, "")
            add_toolbar_splitbutton = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Adds a child entry to a menu item's drop-down. Its image comes from menu_set_image, with an
    ''' optional overlay drawn on top, and it always shows the image before the text.
    ''' </summary>
    Function add_menuitem_item(ByVal ti As System.Windows.Forms.ToolStripMenuItem, ByVal buttext As String, ByVal buticon As String, ByVal tooltip As String, ByVal butname As String, ByVal buttag As String, Optional ByVal ImageOverLay As String = "") As System.Windows.Forms.ToolStripMenuItem
        Dim tsm As System.Windows.Forms.ToolStripMenuItem
        tsm = New System.Windows.Forms.ToolStripMenuItem
        tsm.Text = buttext
        tsm.AutoSize = True
        Call menu_set_image(tsm, buticon, ImageOverLay)
        tsm.Name = butname
        tsm.ToolTipText = tooltip
        tsm.Tag = buttag
        tsm.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
		tsm.TextImageRelation = TextImageRelation.ImageBeforeText
		ti.DropDownItems.Add(tsm)
		add_menuitem_item = tsm
    End Function
    ''' <summary>
    ''' Places a menu item directly on the toolstrip, with the same showcap rules as the buttons.
    ''' Its children are added with add_menuitem_item or add_toolbar_dropdownitem.
    ''' </summary>
    Function add_toolbar_menu(ByVal ts As System.Windows.Forms.ToolStrip, ByVal buttext As String, ByVal buticon As String, ByVal tooltip As String, ByVal vis As Boolean, ByVal showcap As Short, ByVal butname As String, ByVal right_align As Boolean) As System.Windows.Forms.ToolStripMenuItem
        Dim tsm As System.Windows.Forms.ToolStripMenuItem
        tsm = New System.Windows.Forms.ToolStripMenuItem
        Try
            tsm.Text = buttext
            tsm.AutoSize = True
            tsm.ImageKey = buticon
            tsm.Name = butname
            tsm.ToolTipText = tooltip
            Select Case showcap
                Case 0
                    tsm.DisplayStyle = ToolStripItemDisplayStyle.Image
                Case 1
                    tsm.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    tsm.TextImageRelation = TextImageRelation.ImageAboveText
                Case 2
                    tsm.DisplayStyle = ToolStripItemDisplayStyle.Text
                Case 3
                    tsm.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    tsm.TextImageRelation = TextImageRelation.ImageBeforeText
            End Select
            ts.Items.Add(tsm)
            If right_align Then
                tsm.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            End If
            add_toolbar_menu = tsm
            tsm.Visible = vis
        Catch ex As Exception
            err_msg_simple("ModMenuToolBar > add_toolbar_menu: ", ex.Message, "")
            add_toolbar_menu = Nothing
        End Try
    End Function
    Function add_toolbar_dropdownitem_unused(ByVal td As System.Windows.Forms.ToolStripDropDownButton, ByVal buttext As String, ByVal buticon As String, ByVal butname As String, ByVal setchecked As Boolean, Optional ByVal ttip As String = "") As System.Windows.Forms.ToolStripMenuItem
		Dim tsm As System.Windows.Forms.ToolStripMenuItem
		tsm = New System.Windows.Forms.ToolStripMenuItem
		tsm.AutoSize = True
		Call menu_set_image(tsm, buticon)
		tsm.Text = buttext
		tsm.Name = butname
		tsm.ToolTipText = ttip
		tsm.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
		tsm.TextImageRelation = TextImageRelation.ImageBeforeText
		tsm.Checked = setchecked
		td.DropDown.Items.Add(tsm)
		add_toolbar_dropdownitem_unused = tsm
	End Function
    ''' <summary>
    ''' Adds a checked or unchecked entry to any drop-down item: a drop-down button, split button or
    ''' menu item. For a ToolStripSplitButton argument without an overlay, VB picks the more
    ''' specific overload below. The enabled argument can only disable the new entry.
    ''' </summary>
    Function add_toolbar_dropdownitem(ByVal td As System.Windows.Forms.ToolStripDropDownItem, ByVal buttext As String, ByVal buticon As String, ByVal butname As String, ByVal setchecked As Boolean, Optional ByVal ttip As String = "", Optional enabled As Boolean = True, Optional ByVal ImageOverLay As String = "") As System.Windows.Forms.ToolStripMenuItem
        Dim tsm As System.Windows.Forms.ToolStripMenuItem
        tsm = New System.Windows.Forms.ToolStripMenuItem
        tsm.AutoSize = True
        Call menu_set_image(tsm, buticon, ImageOverLay)
        tsm.Text = buttext
        tsm.Name = butname
        tsm.ToolTipText = ttip
        tsm.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        tsm.TextImageRelation = TextImageRelation.ImageBeforeText
        If enabled = False Then
            tsm.Enabled = False
        End If
        tsm.Checked = setchecked
        td.DropDown.Items.Add(tsm)
        add_toolbar_dropdownitem = tsm
    End Function
    ''' <summary>
    ''' Split-button overload: the same steps, but with no overlay image.
    ''' </summary>
    Function add_toolbar_dropdownitem(ByVal td As System.Windows.Forms.ToolStripSplitButton, ByVal buttext As String, ByVal buticon As String, ByVal butname As String, ByVal setchecked As Boolean, Optional ByVal ttip As String = "", Optional enabled As Boolean = True) As System.Windows.Forms.ToolStripMenuItem
        Dim tsm As System.Windows.Forms.ToolStripMenuItem
        tsm = New System.Windows.Forms.ToolStripMenuItem
        tsm.AutoSize = True
        Call menu_set_image(tsm, buticon)
        tsm.Text = buttext
        tsm.Name = butname
        tsm.ToolTipText = ttip
        tsm.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
        tsm.TextImageRelation = TextImageRelation.ImageBeforeText
        If enabled = False Then
            tsm.Enabled = False
        End If
        tsm.Checked = setchecked
        td.DropDown.Items.Add(tsm)
        add_toolbar_dropdownitem = tsm
    End Function
    ''' <summary>
    ''' Sets mn.Image from dbamdi.imglAQT by key. An unknown key uses default_image when one is
    ''' given, and then no overlay is applied; without a default, mn.Image becomes Nothing. A named
    ''' overlay is drawn at 0,0 on the base image. The overlay key must exist, because DrawImage
    ''' throws for Nothing and nothing here catches it.
    ''' </summary>
    Public Sub menu_set_image(ByVal mn As System.Windows.Forms.ToolStripItem, ByVal imagekey As String, Optional ByVal ImageOverLay As String = "", Optional default_image As String = "")
        Dim imageorig As Image
        Dim overlay_img As Image
        Dim miae2_gr As Graphics
        imageorig = dbamdi.imglAQT.Images(imagekey)
        If imageorig Is Nothing And default_image <> "" Then
            mn.Image = dbamdi.imglAQT.Images(default_image)
            Exit Sub
        End If
        If ImageOverLay <> "" And Not imageorig Is Nothing Then
            overlay_img = dbamdi.imglAQT.Images(ImageOverLay)
            miae2_gr = Graphics.FromImage(imageorig)
            miae2_gr.DrawImage(overlay_img, 0, 0)
        End If
        mn.Image = imageorig
    End Sub
    ''' <summary>
    ''' Overload chosen for ToolStripDropDownButton arguments. The base image comes from
    ''' dbamdi.imagetab instead of imglAQT, while the default and overlay images still come from
    ''' imglAQT.
    ''' </summary>
    Public Sub menu_set_image(ByRef mn As System.Windows.Forms.ToolStripDropDownButton, ByVal imagekey As String, Optional ByVal ImageOverLay As String = "", Optional default_image As String = "")
        Dim imageorig As Image
        Dim overlay_img As Image
        Dim miae2_gr As Graphics
        imageorig = dbamdi.imagetab.Images(imagekey)
        If imageorig Is Nothing And default_image <> "" Then
            mn.Image = dbamdi.imglAQT.Images(default_image)
            Exit Sub
        End If
        If ImageOverLay <> "" And Not imageorig Is Nothing Then
            overlay_img = dbamdi.imglAQT.Images(ImageOverLay)
            miae2_gr = Graphics.FromImage(imageorig)
            miae2_gr.DrawImage(overlay_img, 0, 0)
        End If
        mn.Image = imageorig
    End Sub

    ''' <summary>
    ''' Adds an empty, auto-sized combo box named butname. Its entries are filled elsewhere, as
    ''' LoadMaxrowsItems does for SM_Maxrows.
    ''' </summary>
    Public Sub add_toolbar_combo(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butname As String, ByVal tooltip As String, ByVal vis As Boolean, ByVal showcap As Short, ByVal right_align As Boolean)
        Dim tscm As ToolStripComboBox
        Try
            tscm = New ToolStripComboBox
            tscm.AutoSize = True
            tscm.Name = butname
            tscm.ToolTipText = tooltip
            ts.Items.Add(tscm)
            tscm.Visible = vis
            If right_align Then
                tscm.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            End If
        Catch ex As Exception
            err_msg_simple("ModMenuToolBar > add_toolbar_combo: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Adds a transparent text label. button_setup_ts passes the caption from toolbar_info as its
    ''' text, so with showcap 0 the label is blank.
    ''' </summary>
    Public Sub add_toolbar_label(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butname As String, ByVal buttext As String, ByVal vis As Boolean, ByVal showcap As Short, ByVal right_align As Boolean)
        Dim tsl As System.Windows.Forms.ToolStripLabel
        Try
            tsl = New System.Windows.Forms.ToolStripLabel
            tsl.AutoSize = True
            tsl.Name = butname
            tsl.BackColor = Color.Transparent
            tsl.Text = buttext
            ts.Items.Add(tsl)
            tsl.Visible = vis
            If right_align Then
                tsl.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            End If
        Catch ex As Exception
            err_msg_simple("ModMenuToolBar > add_toolbar_label: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Adds a single-line text box 18 pixels high with a fixed border. AutoSize ends up off, so the
    ''' size stays as set. Like a label, it is blank when showcap is 0.
    ''' </summary>
    Public Sub add_toolbar_textbox(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butname As String, ByVal buttext As String, ByVal vis As Boolean, ByVal showcap As Short, ByVal right_align As Boolean)
        Dim tst As System.Windows.Forms.ToolStripTextBox
        Try
            tst = New System.Windows.Forms.ToolStripTextBox
            tst.AutoSize = True
            tst.Name = butname
            tst.Text = buttext
            tst.Height = 18
            tst.TextBoxTextAlign = HorizontalAlignment.Left
            tst.AutoSize = False
            tst.BorderStyle = BorderStyle.FixedSingle
            ts.Items.Add(tst)
            tst.Visible = vis
        Catch ex As Exception
            err_msg_simple("ModMenuToolBar > add_toolbar_textbox: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Adds a separator and tags it with SM_Separator so butt_setvis_sep can find it. Its Name is
    ''' whatever key button_setup_ts passes in.
    ''' </summary>
    Public Sub add_toolbar_separator(ByVal ts As System.Windows.Forms.ToolStrip, ByVal butname As String, ByVal vis As Boolean, right_align As Boolean)
        Dim tss As ToolStripSeparator
        Try
            tss = New ToolStripSeparator
            ts.Items.Add(tss)
            tss.Name = butname
            tss.Tag = SM_Separator
            tss.Visible = vis
            If right_align Then
                tss.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
            End If
            tss.BackColor = Color.Black
        Catch ex As Exception
            err_msg_simple("ModMenuToolBar > add_toolbar_separator: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Adds the same kind of separator, but inside a drop-down button's list.
    ''' </summary>
    Public Sub add_toolbar_dropdown_separator(ByVal tdd As System.Windows.Forms.ToolStripDropDownButton, ByVal butname As String, ByVal vis As Boolean, right_align As Boolean)
        Dim tss As ToolStripSeparator
        tss = New ToolStripSeparator
        tss.Name = butname
        tss.Tag = SM_Separator
        tss.Visible = vis
        tss.BackColor = Color.Black
        If right_align Then
            tss.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        End If
        tdd.DropDown.Items.Add(tss)
    End Sub
    ''' <summary>
    ''' Adds a text-only button whose icon key also serves as its Name, so the butt_* helpers must
    ''' use the icon key to find it.
    ''' </summary>
    Public Sub add_toolbar_commandbutton(ByVal ts As System.Windows.Forms.ToolStrip, ByVal buttext As String, ByVal buticon As String, ByVal tooltip As String, ByVal vis As Boolean, ByVal showcap As Short, ByVal right_align As Boolean)
        Dim tsm As System.Windows.Forms.ToolStripButton
        tsm = New System.Windows.Forms.ToolStripButton
        tsm.Text = buttext
        tsm.AutoSize = True
        tsm.ImageKey = buticon
        tsm.Name = buticon
        tsm.DisplayStyle = ToolStripItemDisplayStyle.Text
        If right_align Then
            tsm.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        End If
        ts.Items.Add(tsm)
        tsm.Visible = vis
    End Sub
    ''' <summary>
    ''' Opens the dbatoolbar dialog modally, seeded with the current and default lists, and writes
    ''' the edited list and caption mode back through the ByRef arguments. Returns True when the
    ''' list, the caption mode or the dialog's style option changed, and False otherwise. Nothing is
    ''' saved to settings here.
    ''' </summary>
    Public Function show_toolbar_customise(ByRef toollist As String, ByRef showcaption As Short, ByRef default_toollist As String, ByRef toolbar_id As String, Optional ByRef default_showcaption As Short = 1) As Boolean
        dbatoolbar.toollist = toollist
        dbatoolbar.ShowCaptions = showcaption
        dbatoolbar.default_toollist = default_toollist
        dbatoolbar.default_showcaption = default_showcaption
        dbatoolbar.toolbar_id = toolbar_id
        dbatoolbar.ShowDialog()
        If toollist <> dbatoolbar.toollist Or dbatoolbar.ShowCaptions <> showcaption Or dbatoolbar.changed_style_option Then
            toollist = dbatoolbar.toollist
            showcaption = dbatoolbar.ShowCaptions
            show_toolbar_customise = True
        Else
            show_toolbar_customise = False
        End If
    End Function
    ''' <summary>
    ''' Merges a saved toolbar list with the default list. Default entries missing from the saved
    ''' list are inserted, and saved entries whose key is not in the default are removed. Entries
    ''' are compared case-insensitively by their key, the text before ':', so a saved "run:r:1:0"
    ''' matches a default "run". The work is done in the shared words and words_count variables.
    ''' </summary>
    Public Function toolbar_check(ByRef toolbar_default As String, ByRef toolbar_list As String) As String
        Dim item_orig(50) As String
        Dim num_item As Short
        Dim b1 As String
        Dim i As Short
        Dim j As Short
        Dim c1 As String
        Dim b2 As String
        Dim c2 As String
        Dim i2 As Short
        Dim insert_pos As Short
        Dim item_changed As Boolean
        toolbar_check = ""
        ' An empty saved list gives an empty result, not the default list.
        If toolbar_list = "" Then Exit Function
        ' Both lists are split into 1-based arrays, with 50 as the limit passed to the splitter.
        num_item = splitup_line_simple(toolbar_default, ",", 50, item_orig, True, False, False, False, "", False, False, True)
        words_count = splitup_line_simple(toolbar_list, ",", 50, words, True, False, False, False, "", False, False, True)
        For i = 1 To num_item
            c1 = text_before(item_orig(i), ":")
            ' Empty default entries (separators) are never inserted.
            If c1 = "" Then GoTo next_item_i
            For j = 1 To words_count
                c2 = text_before(words(j), ":")
                If StrComp(c1, c2, CompareMethod.Text) = 0 Then GoTo next_item_i
            Next j
            ' A missing entry is placed right after the saved position of the nearest non-empty
            ' default entry before it. Only that one predecessor is looked up; if it is absent
            ' too, insert_pos stays 0. Example: default "run,save,help" with saved "run,help":
            ' save's predecessor run is at 1, so save goes to position 2.
            insert_pos = 0
            For j = i - 1 To 1 Step -1
                If item_orig(j) <> "" Then
                    b2 = text_before(item_orig(j), ":")
                    For i2 = 1 To words_count
                        c2 = text_before(words(i2), ":")
                        If StrComp(b2, c2, CompareMethod.Text) = 0 Then
                            insert_pos = i2
                            Exit For
                        End If
                    Next i2
                    Exit For
                End If
            Next j
            ' insert_pos 0 means append at the end, except for the first default entry, which goes
            ' to the front. Otherwise the entries after insert_pos move one place down to open a
            ' slot. Example: default "run,save,help" with saved "save,help" puts run first, giving
            ' "run,save,help,".
            If insert_pos = 0 And i > 1 Then
                insert_pos = words_count
            Else
                For j = words_count To insert_pos + 1 Step -1
                    words(j + 1) = words(j)
                Next j
            End If
            words_count = words_count + 1
            words(insert_pos + 1) = item_orig(i)
            item_changed = True
next_item_i:
        Next i
        ' Second pass: saved entries whose key is not in the default list are marked "*" and left
        ' out of the rebuilt list, while empty entries are kept. Example: saved "save,old" against
        ' default "save" gives "save,".
        For i = 1 To words_count
            c1 = text_before(words(i), ":")
            If c1 = "" Then GoTo next_item
            For j = 1 To num_item
                c2 = text_before(item_orig(j), ":")
                If StrComp(c1, c2, CompareMethod.Text) = 0 Then GoTo next_item
            Next j
            words(i) = "*"
            item_changed = True
next_item:
        Next i
        ' A rebuilt list always ends with a trailing comma. An unchanged list is returned exactly
        ' as saved.
        If item_changed Then
            b1 = ""
            For j = 1 To words_count
                If words(j) <> "*" Then
                    b1 = b1 & words(j) & ","
                End If
            Next j
            toolbar_check = b1
        Else
            toolbar_check = toolbar_list
        End If
        Exit Function
    End Function
    ''' <summary>
    ''' Parses one list entry of the form key:type:show:visible:align. show and visible are True
    ''' unless their field is exactly "0", and right_align is set only when the fifth field is "1".
    ''' Example: "run:r:1:0:1" gives key run as a split button that is created, hidden and
    ''' right-aligned. A bare "save" with empty remaining fields gives a plain button that is shown,
    ''' visible and left-aligned.
    ''' </summary>
    Public Sub toolbar_split_line(ByRef inline As String, ByRef tooltype As String, ByRef toolkey As String, ByRef toolshow As Boolean, ByRef toolvis As Boolean, ByRef tool_always_show As Boolean, ByRef right_align As Boolean)
        Dim button(5) As String
        ' An empty entry is a visible separator.
        If inline = "" Then
            toolkey = ""
            tooltype = "s"
            toolshow = True
            toolvis = True
            right_align = False
            Exit Sub
        End If
        Call splitup_line_simple(inline, ":", 5, button, True, True, False, False, "", False, False, True)
        toolkey = button(1)
        tooltype = button(2)
        toolshow = button(3) <> "0"
        toolvis = button(4) <> "0"
        ' A show field of "2" also sets tool_always_show, and it still counts as shown.
        tool_always_show = button(3) = "2"
        ' A key without a type is a plain button (d). The key "s" is always a separator, whatever
        ' type follows it.
        If toolkey <> "" And tooltype = "" Then tooltype = "d"
        If toolkey = "s" Then tooltype = "s"
        right_align = button(5) = "1"
    End Sub
    ''' <summary>
    ''' Returns the tooltip and caption for a key. toolbar_id picks the wording where one key means
    ''' different things on different toolbars: SM_Cancel, for example, is "Delete file" on the save
    ''' toolbar. Unknown keys leave both values empty. After the Select, an empty caption becomes
    ''' the tooltip's first word, and "*" is the way to force an empty caption.
    ''' </summary>
    Public Sub toolbar_info(ByRef toolbar_id As String, ByRef tag As String, ByRef tooltip As String, ByRef Caption As String)
        Dim i As Short

        On Error GoTo err_toolbar_info
        tooltip = ""
        Caption = ""

        ' Keys beginning with "mon" return at once with both values empty, which also skips the
        ' caption fallback below.
        If Left$(tag, 3) = "mon" Then
            Exit Sub
        End If
        ' Select Case runs only the first matching case, so when two constants share a value, only
        ' the earlier case applies.
        Select Case tag

            Case SM_Abort
                tooltip = "Abort query"
                Caption = "Abort"

            Case SM_AnalCol
                tooltip = "Analyse column"
                Caption = "Analyse"

            Case SM_Analyse
                tooltip = "Analyse table"
                Caption = "Analyse"

            Case SM_Alter
                Select Case toolbar_id
                    Case "admin"
                        tooltip = "Alter object"
                    Case "exp"
                        tooltip = "Alter Database"
                    Case "tsobj"
                        tooltip = "Administer object"
                        Caption = "Admin"
                    Case Else
                        tooltip = "Show Admin toolbar"
                        Caption = "Admin"
                End Select

            Case SM_Assistant
                tooltip = "Query Assistant on/off"
                Caption = "Assistant"

            Case SM_Back
                tooltip = "Back"

            Case SM_Book
                tooltip = "Toogle Bookmark"
                Caption = "Mark"

            Case SM_BookPrev
                tooltip = "Prev Bookmark"
                Caption = "Prev"

            Case SM_BookNext
                tooltip = "Next Bookmark"
                Caption = "Next"

            Case SM_Bracket
                tooltip = "Find matching bracket"
                Caption = "Bracket"

            Case SM_BracketSelect
                tooltip = "Select within brackets"

            Case SM_Cancel
                Select Case toolbar_id
                    Case SM_Save
                        tooltip = "Delete file"
                    Case "admin"
                        tooltip = "Drop object"
                    Case "sqls", "adm"
                        tooltip = "Clear text"
                    Case "ora"
                        tooltip = "Clear entries"
                    Case Else
                        tooltip = "Cancel"
                End Select

            Case SM_Close
                tooltip = "Close"

            Case SM_CloseQuery
                tooltip = "Close query"

            Case SM_Collapse
                Select Case toolbar_id
                    Case "smexp"
                        tooltip = "Collapse groups"
                    Case Else
                        tooltip = "Collapse"
                End Select

            Case SM_CollapseAll
                tooltip = "Collapse All"

            Case SM_Comment
                tooltip = "Comment line"
                Caption = "Comm"

            Case SM_Compare
                tooltip = "Compare object"

            Case SM_Copy
                Select Case toolbar_id
                    Case "data9"
                        tooltip = "Copy cells"
                    Case Else
                        tooltip = "Copy selected text"
                End Select

            Case SM_Cut
                tooltip = "Cut selected text"

            Case SM_DataComp
                Caption = "Compare"
                tooltip = "Compare data"

            Case SM_DB2
                tooltip = "Run as DB2 Command"
                Caption = "DB2"

            ' The "*" caption survives the fallback below and is then cleared, so this key never
            ' shows a caption.
            Case SM_DbsList
                Caption = "*"
                Select Case toolbar_id
                    Case SM_SQL
                        tooltip = "Database list"
                    Case Else
                        tooltip = "Select database"
                End Select

            Case SM_DDL
                tooltip = "Generate DDL"
                Caption = "DDL"

            Case SM_Distinct
                tooltip = "Number of distinct values of column"
                Caption = "#Distinct"

            Case SM_DirNew
                tooltip = "Create new directory"
                Caption = "New"

            Case SM_DirUp
                tooltip = "Up one level"
                Caption = "Up"

            Case SM_DupCol
                tooltip = "Duplicate values of column"
                Caption = "Dups"

            Case SM_Down
                Caption = "Down"
                Select Case toolbar_id
                    Case "sqls"
                        tooltip = "Move line down"
                    Case Else
                        tooltip = "Next row"
                End Select

            Case SM_Edit
                tooltip = "Edit Mode"
                Caption = "Edit"

            Case SM_EditFile
                Select Case toolbar_id
                    Case "sqls", "adm"
                        tooltip = "Edit SQL in External Editor"
                    Case Else
                        tooltip = "Edit File"
                End Select

            Case SM_Expand
                tooltip = "Expand groups"

            Case SM_ExpandAll
                tooltip = "Expand All"

            Case SM_Explorer
                Select Case toolbar_id
                    Case Else
                        tooltip = "Show object tree"
                End Select
                Caption = "Objects"

            Case SM_Export
                Select Case toolbar_id
                    Case "tab"
                        tooltip = "Export table"
                    Case Else
                        tooltip = "Export data"
                End Select

            Case SM_FavOrg
                tooltip = "Organize Favorites"

            Case SM_FavAdd
                tooltip = "Add to Favorites"
                Select Case toolbar_id
                    Case "tab"
                        Caption = "Add Fav"
                    Case Else
                        Caption = "Add"
                End Select

            Case SM_FavDel
                tooltip = "Delete from Favorites"

            Case SM_FavAddMult
                tooltip = "Add Multiple objects to Favorites"
                Caption = "Mult Fav"

            Case SM_Favorites
                Select Case toolbar_id
                    Case Else
                        tooltip = "Show Favorites"
                End Select
                Caption = "Favorites"

            Case SM_Find
                Caption = "Find"
                Select Case toolbar_id
                    Case "data9"
                        tooltip = "Find rows"
                    Case "tab"
                        tooltip = "Filter entries"
                        Caption = "Filter"
                    Case Else
                        tooltip = "Find"
                End Select

            Case SM_FindNext
                tooltip = "Find next"
                Caption = "Next"

            Case SM_First
                tooltip = "First row"

            Case SM_FontBigger
                tooltip = "Bigger font"

            Case SM_FontSmaller
                tooltip = "Smaller font"

            Case SM_Format
                tooltip = "Format SQL"

            Case SM_FormatGrid
                Caption = "Layout"
                tooltip = "Customize layout"

            Case SM_Forward
                tooltip = "Forward"

            Case SM_GetVals
                tooltip = "Get values"
                Caption = "Values"

            Case SM_GotoLine
                tooltip = "Goto Line"

            Case SM_GroupBy
                tooltip = "Show Group-by Box"
                Caption = "Group"

            Case SM_History
                tooltip = "History"
                Select Case toolbar_id
                    Case "tab"
                        Caption = "Export History"
                End Select

            Case SM_Schedule
                Select Case toolbar_id
                    Case "tab"
                        Caption = "Jobs"
                        tooltip = "Manage Jobs"
                    Case Else
                        tooltip = "Scheduler"
                End Select

            Case SM_Help
                tooltip = "Help"

            Case SM_Hex
                tooltip = "View data in Hex"
                Caption = "Hex"

            Case SM_Home
                tooltip = "Go to Home directory"
                Caption = "Home"

            Case SM_HomeS
                tooltip = "Go to Shared Home directory"
                Caption = "Shared"

            Case SM_OneDrive
                tooltip = "Go to OneDrive-Personal directory"
                Caption = "OneDrive"

            Case SM_GoogleDrive
                tooltip = "Go to Google Drive"
                Caption = "Google"

            Case SM_MyDocuments
                tooltip = "Go to Documents directory"
                Caption = "Docs"

            Case SM_HomeSet
                tooltip = "Set this as Home directory"
                Caption = "Set Home"

            Case SM_IconView
                tooltip = "List View"
                Caption = tooltip

            Case SM_Info
                tooltip = "AQT Properties"

            Case SM_Key
                tooltip = "Show Primary Keys"
                Caption = "Keys"

            Case SM_Last
                tooltip = "Last row"

            Case SM_Layout
                tooltip = "Apply Layout"
                Caption = "Apply"

            Case SM_Left
                Select Case toolbar_id
                    Case "msg"
                        tooltip = "Previous column"
                        Caption = "Down"
                    Case "gui"
                        tooltip = "Previous statement"
                        Caption = "Prev"
                    Case "tsfind"
                        tooltip = "Previous"
                    Case Else
                        tooltip = "Previous row"
                        Caption = "Prev"
                End Select

            Case SM_Link
                tooltip = "Link to Related Tables"

            Case SM_ListView
                tooltip = "Detail View"
                Caption = tooltip

            Case SM_Load
                Caption = "Load"
                tooltip = "Load data"

            Case SM_NewTab
                Select Case toolbar_id
                    Case "admin"
                        tooltip = "Create"
                    Case "exp"
                        tooltip = "New Database"
                    Case Else
                        tooltip = "Add another table"
                        Caption = "Add Table"
                End Select

            Case SM_NewTabs
                tooltip = "Add all related tables"
                Caption = "Related Tables"

            Case SM_New_Conn
                tooltip = "New database connection"
                Caption = "Connect"

            Case SM_ReConn
                tooltip = "Reconnect to database"

            Case SM_NonProp
                tooltip = "Non-proportional font"
                Caption = "Non prop"

            Case SM_NoWrap
                tooltip = "Do not wrap text"
                Caption = "No Wrap"

            Case SM_More
                tooltip = "Get more rows"
                Caption = "More"

            Case SM_TabDrop
                tooltip = "Drop object"

            Case SM_FileDrop
                tooltip = "Delete file"

            Case SM_Open
                Select Case toolbar_id
                    Case "adm"
                        tooltip = "Open Text"
                    Case Else
                        tooltip = "Open Query"
                End Select

            Case SM_Paste
                tooltip = "Paste"

            Case SM_Pivot
                tooltip = "Pivot data"

            Case SM_PlaceHolder

            Case SM_Print
                Select Case toolbar_id
                    Case "data9"
                        tooltip = "Print grid"
                    Case "msg"
                        tooltip = "Print screen"
                    Case SM_Chart
                        tooltip = "Print chart"
                    Case Else
                        tooltip = "Print"
                End Select

            Case SM_Properties
                Caption = "Properties"
                Select Case toolbar_id
                    Case "row"
                        tooltip = "Show data types"
                        Caption = "Types"
                    Case "tab"
                        tooltip = "Database properties"
                    Case "admin"
                        tooltip = "Properties of object"
                    Case "exp"
                        tooltip = "Properites of Database"
                    Case Else
                        tooltip = "AQT Properties"
                End Select

            Case SM_Query
                Caption = "Query Builder"
                Select Case toolbar_id
                    Case "tab"
                        tooltip = "Open a Query Builder window"
                    Case Else
                        tooltip = "Edit SQL in Query Builder"
                End Select

            Case SM_Quote
                tooltip = "Show values with quotes"
                Caption = "Quotes"

            Case SM_Redo
                tooltip = "Redo"

            Case SM_Refresh
                Caption = "Refresh"
                Select Case toolbar_id
                    Case "data9"
                        tooltip = "Refresh Data"
                    Case "row"
                        tooltip = "Reload row from grid"
                        Caption = "Reload"
                    Case "data"
                        tooltip = "Refresh Query"
                    Case "sqlcol"
                        tooltip = "Build list-of-tables from SQL"
                    Case Else
                        tooltip = "Refresh"

                End Select

            Case SM_Rename
                tooltip = "Rename file"
                ' The caption is the constant's value itself, so it shows in lower case.
                Caption = SM_Rename

            Case SM_Move
                tooltip = "Move/Copy file"
                Caption = "Move"

            Case SM_Replace
                tooltip = "Replace"

            Case SM_Reset
                tooltip = "Reset SQL"

            Case SM_Right
                Select Case toolbar_id
                    Case "msg"
                        tooltip = "Next column"
                        Caption = "Down"
                    Case "gui"
                        tooltip = "Next statement"
                        Caption = "Next"
                    Case "tsfind"
                        tooltip = "Next"
                    Case Else
                        tooltip = "Next row"
                        Caption = "Next"
                End Select

            Case SM_RowDisp
                tooltip = "Row details"
                Caption = "Detail"

            Case SM_RowDel
                tooltip = "Delete row"
                Caption = "Del"

            Case SM_RowUpd
                tooltip = "Update row"
                Caption = "Upd"

            Case SM_RowNew
                tooltip = "Insert new row"
                Caption = "New"

            Case SM_RowDup
                tooltip = "Insert duplicate row"
                Caption = "Dup"

            Case SM_RowNum
                tooltip = "Show Row Numbers"
                Caption = "Numbers"

            Case SM_Run
                Select Case toolbar_id

                    Case SM_SQL
                        tooltip = "Run SQL"
                    Case "tab"
                        tooltip = "Run Procedure"
                    ' On the job toolbar only a caption is set. The tooltip stays empty, and the
                    ' caption is kept as set because it is not empty.
                    Case SM_JOB
                        Caption = "Run Job"
                    Case Else
                        tooltip = "Run Query"
                End Select

            Case SM_SelCurrent
                tooltip = "Select Current Statement"

            Case SM_Security
                Select Case toolbar_id
                    Case "admin"
                        tooltip = "Administer authorities"
                        Caption = "Auth"
                    Case Else
                        tooltip = "Lock Window"
                End Select

            Case SM_Save
                Select Case toolbar_id
                    Case "adm"
                        tooltip = "Save Text"
                    Case "msg"
                        tooltip = "Save"
                    Case SM_Chart
                        tooltip = "Save Chart"
                    Case Else
                        tooltip = "Save Query"
                End Select

            Case SM_SaveAs
                tooltip = "Save Query As"
                Caption = "Save As"

            Case SM_Search
                tooltip = "Search table"

            Case SM_Separator

            Case SM_Sort
                tooltip = "Sort cols"

            Case SM_Stop
                Select Case toolbar_id
                    Case SM_SQL
                        tooltip = "Abort SQL"
                    Case Else
                        tooltip = "Abort Query"
                End Select

            Case SM_Sum
                Select Case toolbar_id
                    Case Else
                        tooltip = "Number of rows in table"
                End Select
                Caption = "#Rows"""

            Case SM_SubTotals
                tooltip = "Group calculations"
                Caption = "SubTotals"

            Case SM_SQL
                Select Case toolbar_id
                    Case SM_SQL
                        tooltip = "Open another SQL window"
                        Caption = "New"
                    Case Else
                        tooltip = "Open an SQL window"
                        Caption = "SQL"
                End Select

            Case SM_SQLA
                tooltip = "Edit SQL in SQL Window"
                Caption = "SQL"

            ' This branch also serves SM_Mon_Tab, which shares the value "table". Its "mon" case
            ' gives the monitor wording.
            Case SM_Table
                tooltip = "Switch to another table"
                Caption = "table"
                Select Case toolbar_id
                    Case SM_SQL
                        tooltip = "Switch to another table"
                        Caption = "Table"
                    Case "mon"
                        tooltip = "Monitor Tables"
                        Caption = "Tables"
                    Case Else
                        tooltip = "Display table"
                        Caption = "Display"
                End Select

            Case SM_Text
                Select Case toolbar_id
                    Case "tab"
                        tooltip = "Generate text"
                        Caption = "Generate"
                    Case Else
                        tooltip = "Extended edit"
                        Caption = "Edit"
                End Select

            Case SM_Tools
                tooltip = "Tools"

            Case SM_TwoColor
                tooltip = "Two-color display"
                Caption = "2-color"

            Case SM_Undo
                tooltip = "Undo"

            Case SM_UnFind
                tooltip = "UnHide all rows"

            Case SM_UnComment
                tooltip = "UnComment line"
                Caption = "UnComm"

            Case SM_UnFormat
                tooltip = "UnFormat SQL"

            Case SM_Up
                Caption = "Up"
                Select Case toolbar_id
                    Case "sqls"
                        tooltip = "Move line up"
                    Case Else
                        tooltip = "Previous row"
                End Select

            Case SM_VarHeight
                tooltip = "Variable row height"
                Caption = "Height"

            Case SM_ViewGrid
                Select Case toolbar_id
                    Case "mon"
                        tooltip = "Items Grid"
                        Caption = "Items"
                    Case "gui"
                        tooltip = "Display query results in grid at bottom of window"
                        Caption = "Results"
                    Case Else
                        tooltip = "Show Data Grid"
                        Caption = "Grid"
                End Select

            Case SM_ViewList
                Select Case toolbar_id
                    Case "mon"
                        tooltip = "Details grid"
                        Caption = "Details"
                    Case Else
                        tooltip = "Listbox position"
                End Select

            Case SM_Wrap
                tooltip = "Wrap text"
                Caption = "Wrap"

            Case SM_CommentBlock
                tooltip = "Comment Selected Text"
                Caption = "Comm"

            Case SM_UnCommentBlock
                tooltip = "UnComment Text"
                Caption = "UnComm"

            Case SM_SysMon
                tooltip = "System Monitor"
                Caption = "Monitor"

            Case SM_Mon_Appl
                tooltip = "Show Activity"
                Caption = "Activity"

            Case SM_Mon_Config
                tooltip = "Show Configuration"
                Caption = "Config"

            Case SM_Mon_Other
                tooltip = "Other"

            Case SM_Mon_Tspace
                tooltip = "Monitor Tablespaces"
                Caption = "Tablespaces"

            Case SM_Mon_Bpool
                tooltip = "Monitor Bufferpools"
                Caption = "Bufferpools"
            Case SM_Saved_Query
                tooltip = "Display Queries"
                Caption = "Queries"
            Case SM_Mon_Lock
                tooltip = "Display Locks"
                Caption = "Locks"

            Case SM_Totals
                tooltip = "Calculate Column Totals"
                Caption = "Totals"

            Case SM_UpDown
                tooltip = "Location of panel"

            Case SM_Pause
                tooltip = "Pause Query"

            Case SM_Chart
                tooltip = "Chart data"
            Case SM_ChartType
                tooltip = "Chart type"
                Caption = tooltip
            Case SM_chart3d
                tooltip = "Chart 3D"
                Caption = "3D"
            Case SM_chartHorizontal
                tooltip = "Rotate Chart"
                Caption = "Horizontal"

            Case SM_chartBar
                tooltip = "Bar Series"
            Case SM_chartLine
                tooltip = "Line Series"
            Case SM_chartPie
                tooltip = "Pie Series"
            Case SM_chartArea
                tooltip = "Area Series"
            Case SM_chartPoint
                tooltip = "Point Series"

            Case SM_chartDataZoom
                tooltip = "Data Zoom and Pan"
                Caption = "Data Zoom"

            Case SM_Summary
                tooltip = "Summarize Data"
            Case SM_Merge
                tooltip = "Merge table"
            Case SM_chartRefresh
                tooltip = "Refresh Chart"
            Case SM_chartLocked
                tooltip = "Lock Chart"
            Case SM_ObjSearch
                tooltip = "Find Objects"
            Case SM_XML
                tooltip = "XML Viewer"
            Case SM_XMLF
                tooltip = "Format XML"
            Case SM_XMLG
                tooltip = "Display single-level XML in Grid"
            Case SM_ColSplit
                tooltip = "Fixed-column splitter"
                Caption = "Splitter"
            Case SM_Union
                tooltip = "Show Full SQL"
                Caption = "Full SQL"
            Case SM_Maxrows
                tooltip = "Max rows"
            Case SM_MaxrowsL
                tooltip = "Max rows label"
                Caption = "Max rows"
            Case SM_RunAgainst
                tooltip = "Run against"
            Case SM_RunAgainstL
                tooltip = "Run against label"
                Caption = "Run against"
            Case SM_JSON
                tooltip = "JSON Viewer"
            Case SM_Explain
                tooltip = "Explain"
            Case SM_JOB
                tooltip = "Jobs"
            Case SM_INTELLI
                tooltip = "Use Intellisense"
            Case SM_BLOCKSEL
                tooltip = "Use Block Selection"
            Case "s"
                tooltip = ""
                Caption = ""

            ' An unknown key leaves both values empty. The message appears only when ralmevel is
            ' set.
            Case Else
                If ralmevel And tag <> "" Then MsgBox("Toolbar info not found for: " & tag)

        End Select
        ' The fallback caption is the tooltip up to its first space, so "Cut selected text" gives
        ' "Cut". A one-word tooltip such as "Help" is used whole, and an empty tooltip leaves the
        ' caption empty.
        If Caption = "" Then
            i = InStr(tooltip, " ")
            If i = 0 Then
                Caption = tooltip
            Else
                Caption = Left$(tooltip, i - 1)
            End If
        End If
        If Caption = "*" Then Caption = ""
        Exit Sub
' Errors are reported, and the outputs keep whatever was assigned before the failure.
err_toolbar_info:
        Call err_msg_simple("toolbar_info", Err.Description, "")
        Exit Sub
    End Sub

    Public Function GetComboEditHandle_unused(ByRef ctl As System.Windows.Forms.ComboBox) As Integer
		GetComboEditHandle_unused = 0
	End Function
    ''' <summary>
    ''' Rebuilds a context menu as a copy of a menu's drop-down. Separators are recreated with the
    ''' same Name, and entries with empty text are skipped. Every other entry must be a
    ''' ToolStripMenuItem, or the DirectCast throws with nothing here to catch it. The copies get
    ''' Name, Text, Tag, Image and Checked but none of the originals' event handlers, so only Name
    ''' and Tag identify them.
    ''' </summary>
    Public Sub FillContextMenuFromMenu(cm As ContextMenuStrip, mn As ToolStripMenuItem, Optional honour_visible As Boolean = False)
        Dim sp As ToolStripSeparator
        Dim tmi As ToolStripMenuItem
        Dim tmi2 As ToolStripMenuItem
        Dim tmi2_sub As ToolStripMenuItem
        Dim i As Int16
        cm.Items.Clear()
        For i = 0 To mn.DropDownItems.Count - 1
            If TypeOf mn.DropDownItems(i) Is ToolStripSeparator Then
                sp = New ToolStripSeparator
                sp.Name = mn.DropDownItems(i).Name
                cm.Items.Add(sp)
                Continue For
            End If
            If mn.DropDownItems(i).Text = "" Then Continue For
            tmi2 = DirectCast(mn.DropDownItems(i), ToolStripMenuItem)
            tmi = New ToolStripMenuItem
            tmi.Name = tmi2.Name
            tmi.Text = tmi2.Text
            tmi.Tag = tmi2.Tag
            tmi.Image = tmi2.Image
            tmi.Checked = tmi2.Checked
            ' Enabled and Visible are copied only on request; otherwise the copies start enabled
            ' and visible.
            If honour_visible Then
                tmi.Enabled = tmi2.Enabled
                tmi.Visible = tmi2.Visible
            End If
            cm.Items.Add(tmi)
            ' Sub-items are copied one level deep, with only Text, Tag and Image: no Name, check
            ' state or further nesting. The loop variable is typed, so a separator among the
            ' sub-items throws.
            For Each tmi3 As ToolStripMenuItem In tmi2.DropDownItems
                tmi2_sub = New ToolStripMenuItem
                tmi2_sub.Text = tmi3.Text
                tmi2_sub.Tag = tmi3.Tag
                tmi2_sub.Image = tmi3.Image
                tmi.DropDownItems.Add(tmi2_sub)

            Next
        Next
    End Sub

	''' <summary>
	''' Paints a vertical gradient over the whole form, from opt.backcolor at the top to white at
	''' the bottom. It draws through CreateGraphics, so the result is not kept, and the next repaint
	''' of the form erases it.
	''' </summary>
	Sub FormBackground(ByVal f As System.Windows.Forms.Form)
		Dim mColor As Color = opt.backcolor.value
		Dim LGBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New RectangleF(0, 0, f.Width, f.Height), mColor, Color.White, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
		Dim gr As System.Drawing.Graphics = f.CreateGraphics
		gr.FillRectangle(LGBrush, New RectangleF(0, 0, f.Width, f.Height))
		gr.Dispose()
	End Sub

    ''' <summary>
    ''' Colours a status label by its message, and a Color stored in Tag overrides everything.
    ''' Otherwise the checks run in order, case-insensitively, and the first match wins: a
    ''' "processing error" prefix gives light blue, "note:" anywhere yellow, "warning:" anywhere
    ''' orange, an "error" prefix pink; anything else gets ButtonFace. Because of this order,
    ''' "Processing error in step 2" is light blue, and "Error: see note: 3" is yellow.
    ''' </summary>
    Public Sub set_toolstrip_color(ts As ToolStripStatusLabel)
        If ts Is Nothing Then Exit Sub
        If ts.Text Is Nothing Then Exit Sub
        If ts.Tag IsNot Nothing Then
            If TypeOf ts.Tag Is Color Then
                ts.BackColor = ts.Tag
                Exit Sub
            End If
        End If
        If ts.Text.StartsWith("processing error",
            System.StringComparison.CurrentCultureIgnoreCase) Then
            ts.BackColor = Color.LightBlue
        ElseIf InStr(1, ts.Text, "note:", vbTextCompare) <> 0 Then
            ts.BackColor = Color.Yellow
        ElseIf InStr(1, ts.Text, "warning:", vbTextCompare) <> 0 Then
            ts.BackColor = Color.Orange
        ElseIf ts.Text.StartsWith("error",
            System.StringComparison.CurrentCultureIgnoreCase) Then
            ts.BackColor = Color.Pink
        Else
            ts.BackColor = System.Drawing.SystemColors.ButtonFace
        End If
    End Sub
    ''' <summary>
    ''' Counts the visible entries of a menu item's drop-down. The loop variable is typed as
    ''' ToolStripMenuItem, so a separator or other item type throws. The exception is swallowed, and
    ''' the count reached so far is returned.
    ''' </summary>
    Public Function get_dropdown_items_vis(ByVal tb As System.Windows.Forms.ToolStripMenuItem) As Short
        get_dropdown_items_vis = 0
        Try
            For Each tmi As System.Windows.Forms.ToolStripMenuItem In tb.DropDownItems
                If tmi.Visible Then get_dropdown_items_vis = get_dropdown_items_vis + 1
            Next
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Looks up an image by key in dbamdi.imagetab; returns Nothing for an unknown key or on any
    ''' error.
    ''' </summary>
    Public Function get_image(ByVal imagename As String) As Image
        get_image = Nothing
        Try
            get_image = dbamdi.imagetab.Images(imagename)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Assigns shortcut keys to the entries under each top-level item of menuCol. keys is a comma
    ''' list of name:keycode pairs, where keycode is the numeric value of a Keys combination.
    ''' Example: "mnuSave:131155" gives Ctrl+S, because Keys.Control is 131072 and Keys.S is 83.
    ''' </summary>
    Public Sub ApplyMenuShortCutKeys(ByRef menuCol As System.Windows.Forms.ToolStripItemCollection, keys As String, Optional ClearExistingEntries As Boolean = True)
        Dim tmp_keys As String
        Dim tmp_menuname As String
        Dim tmsRef As ToolStripMenuItem
        Dim ShortcutCol As Microsoft.VisualBasic.Collection
        Dim i As Integer
        Try
            ShortcutCol = New Microsoft.VisualBasic.Collection
            tmp_keys = ""
            tmp_menuname = ""
            ShortcutCol = splitup_line_coll(keys, ",", True, False, False, "", False, False, False, False, False, False, False, False)
            ' The top-level loop variable is typed, so a top-level item that is not a
            ' ToolStripMenuItem throws. The Catch reports it, and the remaining top-level items
            ' are skipped.
            For Each menucol_item As System.Windows.Forms.ToolStripMenuItem In menuCol
                For i = 0 To menucol_item.DropDownItems.Count - 1
                    If TypeOf menucol_item.DropDownItems(i) Is ToolStripMenuItem Then
                        tmsRef = DirectCast(menucol_item.DropDownItems(i), ToolStripMenuItem)
                        ' Clearing reaches only the direct children of each top-level item. Deeper
                        ' entries keep their shortcuts unless a pair names them.
                        If ClearExistingEntries Then
                            tmsRef.ShortcutKeys = System.Windows.Forms.Keys.None
                        End If
                        ' Unnamed entries get no shortcut, and their sub-entries are not visited.
                        If tmsRef.Name <> "" Then
                            AddShortCut(tmsRef, ShortcutCol)
                        End If
                    End If
                Next i
            Next menucol_item
        Catch ex As Exception
            Call err_msg_simple("ModMenuToolBar > ApplyMenuShortCutKeys: ", ex.Message, "")
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' An entry with children gets no shortcut itself; each child menu item is handled recursively
    ''' instead, so only leaf entries receive keys. A leaf scans every pair, and each pair with a
    ''' matching name and a numeric code sets the shortcut, so with duplicate names the last pair
    ''' wins. Non-numeric codes are ignored.
    ''' </summary>
    Private Sub AddShortCut(ByVal tsmItemRef As ToolStripMenuItem, ByVal ShortcutCol As Microsoft.VisualBasic.Collection)
        Dim tmp_keys As String
        Dim tmp_menuname As String
        Dim tmiRef As ToolStripMenuItem
        Dim i As Short
        Try
            tmp_keys = ""
            tmp_menuname = ""
            If tsmItemRef.DropDownItems.Count > 0 Then
                For i = 0 To tsmItemRef.DropDownItems.Count - 1
                    If TypeOf tsmItemRef.DropDownItems(i) Is ToolStripMenuItem Then
                        ' The Name test is on the parent, not the child, so unnamed children are
                        ' still visited.
                        If tsmItemRef.Name <> "" Then
                            tmiRef = DirectCast(tsmItemRef.DropDownItems(i), ToolStripMenuItem)
                            AddShortCut(tmiRef, ShortcutCol)
                        End If
                    End If
                Next
                Exit Sub
            End If
            For Each item As String In ShortcutCol
                Call split_two(item, ":", tmp_menuname, tmp_keys, True)
                If tsmItemRef.Name = tmp_menuname Then
                    If IsNumeric(tmp_keys) Then
                        tsmItemRef.ShortcutKeys = CType(tmp_keys, Keys)
                    End If
                Else
                    Continue For
                End If
            Next
        Catch ex As Exception
            ' An error ends processing of this entry only; the calling loop goes on with the next
            ' sibling.
            Call err_msg_simple("ModMenuToolBar > AddShortCut: ", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Turns the entry's shortcut into display text with KeysConverter, so Keys.Control Or Keys.S
    ''' reads "Ctrl+S".
    ''' </summary>
    Public Function ShortCutName(ByVal mi As System.Windows.Forms.ToolStripMenuItem) As String
        Dim k As New System.Windows.Forms.KeysConverter
        ShortCutName = k.ConvertToString(mi.ShortcutKeys)
    End Function
    ''' <summary>
    ''' Pads a tab caption with spaces and a trailing "x" to leave room for the icons that
    ''' TabControl_DrawButton draws at the right edge. The padding is wider when the display button
    ''' is enabled, because a second icon is drawn. TabControl_DrawButton strips the "x" and trims
    ''' the text before drawing it.
    ''' </summary>
    Public Function set_tabcontrol_button_name(ByVal caption As String) As String
        If opt.SQLShowDisplayButton.value Then
            Return caption & "         x"
        Else
            Return caption & "    x"
        End If
    End Function
    Private Class EDITBALLOONTIP
        Public cbStruct As Integer
        Public pszTitle As String
        Public pszText As String
        Public ttiIcon As Integer
    End Class
    Private Class RECT
        Public Left_Renamed As Integer
        Public Top As Integer
        Public Right_Renamed As Integer
        Public Bottom As Integer
    End Class
    Private Class COMBOBOXINFO
        Public cbSize As Integer
        Public rcItem As RECT
        Public rcButton As RECT
        Public stateButton As Integer
        Public hwndCombo As Integer
        Public hwndEdit As Integer
        Public hwndList As Integer
        Public Sub New()
            cbSize = 0
            rcItem = New RECT
            rcButton = New RECT
            stateButton = 0
            hwndCombo = 0
            hwndEdit = 0
            hwndList = 0
        End Sub
    End Class
    'Tools to draw in tabcontrol
    Public Sub TabControl_DrawButton(tcgrid As TabControl,
                                            e As System.Windows.Forms.DrawItemEventArgs, ByRef tcfont As Font)
        ' Owner-draw handler for one tab header of tcgrid. The selected tab and tabs that do not
        ' hold a grid get a white background and black text; other grid tabs get dark grey text on
        ' the existing background. Grid tabs (whose Tag is an Xceed GridControl with an
        ' aqtsqlgridinfo as its Tag) also get a close icon. With opt.SQLShowDisplayButton set, a
        ' display icon is drawn to its left.
        Dim img As Image
        Dim tabrectangle As Rectangle
        Dim tab_page As TabPage
        Dim vs_grid As Xceed.Grid.GridControl
        Dim vs_info As aqtsqlgridinfo
        Dim btrect As Point
        Dim txtBrush As Brush
        Dim no_display_button As Boolean
        Dim txt As String
        Dim endtag As String
        Try
            tabrectangle = e.Bounds
            tab_page = tcgrid.TabPages.Item(e.Index)
            ' The drawing rectangle comes from GetTabRect, not from e.Bounds.
            tabrectangle = tcgrid.GetTabRect(e.Index)

            ' A missing font is created once and stored back through the ByRef argument, so later
            ' calls reuse it.
            If (tcfont Is Nothing) Then
                tcfont = New Font("Segoe UI", 9)
            End If
            no_display_button = Not (TypeOf tab_page.Tag Is Xceed.Grid.GridControl)
            txt = tcgrid.TabPages.Item(e.Index).Text
            endtag = "x"
            txt = remove_last_char(txt, endtag).Trim

            If (e.Index = tcgrid.SelectedIndex) Or no_display_button Then
                txtBrush = New SolidBrush(Color.Black)
                e.Graphics.FillRectangle(New SolidBrush(Color.White), tabrectangle)
            Else
                txtBrush = New SolidBrush(Color.DarkGray)
            End If
            e.Graphics.DrawString(txt, tcfont, txtBrush, New PointF(tabrectangle.X + 2, tabrectangle.Y + 2))
            If no_display_button Then Exit Sub
            vs_grid = tab_page.Tag
            vs_info = vs_grid.Tag
            'draw close button
            If vs_info.MousePosition = 1 Then
                img = My.Resources.close2
            Else
                img = My.Resources.close1
            End If
            ' The close icon sits 18 pixels in from the tab's right edge, centred vertically for a
            ' 16-pixel image using the tab height only. Example: a tab at X 200, width 120 and
            ' height 24 puts it at (302, 6), and the display icon 16 pixels further left at (286,
            ' 6). The hover images are used when MousePosition, set by TabControl_MouseMove, is 1
            ' or 2.
            btrect = New Point(tabrectangle.X + tabrectangle.Width - 18, (tabrectangle.Height - 16) / 2 + 2)
            e.Graphics.DrawImage(img, btrect)
            If opt.SQLShowDisplayButton.value Then
                If vs_info.MousePosition = 2 Then
                    img = My.Resources.table
                Else
                    img = My.Resources.tableG
                End If
                btrect.Offset(-16, 0)
                e.Graphics.DrawImage(img, btrect)
            End If
        Catch ex As Exception
            Call err_msg_simple("DrawTabControlButton", ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Tracks which icon of a grid tab is under the mouse. It first clears the hover state of any
    ''' other grid tab. xpos, the distance from the tab's right edge to the cursor, selects a zone:
    ''' under 20 is the close icon (1), 20 to 39 the display icon (2, only when that button is
    ''' enabled), anything else 0. Only a change of zone updates the tooltip and repaints. Example:
    ''' with the right edge at 320, a cursor at 310 gives 10, the close zone.
    ''' </summary>
    Public Sub TabControl_MouseMove(tcgrid As TabControl, tooltip As ToolTip)
        Dim vs_tab As TabPage
        Dim vs_grid As Xceed.Grid.GridControl
        Dim vs_info As aqtsqlgridinfo
        Dim newPos As Short
        Dim xpos As Short
        Dim tip As String
        Try
            vs_tab = TabControl_GetTabUnderCursor(tcgrid, xpos)
            If vs_tab Is Nothing Then Exit Sub
            If Not TypeOf vs_tab.Tag Is Xceed.Grid.GridControl Then Exit Sub
            Call TabControl_ResetImages(tcgrid, vs_tab)

            vs_grid = vs_tab.Tag
            vs_info = vs_grid.Tag
            newPos = 0
            If xpos < 20 Then
                newPos = 1
            ElseIf xpos < 40 Then
                If opt.SQLShowDisplayButton.value Then newPos = 2
            End If

            If newPos <> vs_info.MousePosition Then
                Dim title As String
                title = vs_tab.Text
                tip = ""
                Select Case newPos
                    Case 1
                        tip = "Close"
                    Case 2
                        tip = "Copy to Data Display window"
                End Select
                vs_tab.ToolTipText = tip
                vs_info.MousePosition = newPos
                vs_tab.Refresh()
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears the hover state of the first other grid tab that has one, repaints the whole control,
    ''' then stops. TabControl_MouseMove resets the others before setting a state, so at most one
    ''' other tab can hold one.
    ''' </summary>
    Public Sub TabControl_ResetImages(tc As TabControl, current_tp As TabPage)
        Dim vs_info As aqtsqlgridinfo
        Dim vs_grid As Xceed.Grid.GridControl
        Try
            For Each tp As TabPage In tc.TabPages
                If TypeOf tp.Tag Is Xceed.Grid.GridControl Then
                    If Not Object.Equals(tp, current_tp) Then
                        vs_grid = tp.Tag
                        vs_info = vs_grid.Tag
                        If vs_info.MousePosition <> 0 Then
                            vs_info.MousePosition = 0
                            tc.Refresh()
                            Exit Sub
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Finds the tab whose header contains the cursor, after converting the cursor position from
    ''' screen to control coordinates. It returns, through xpos, the cursor's distance from that
    ''' header's right edge. Returns Nothing, with xpos unchanged, when the cursor is over no
    ''' header.
    ''' </summary>
    Public Function TabControl_GetTabUnderCursor(tc As TabControl, Optional ByRef xpos As Short = 0) As TabPage
        Dim mp As Point
        mp = tc.PointToClient(Cursor.Position)
        For i As Integer = 0 To tc.TabCount - 1
            If tc.GetTabRect(i).Contains(mp) Then
                xpos = tc.GetTabRect(i).Left + tc.GetTabRect(i).Width - mp.X
                Return tc.TabPages(i)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Draws a one-pixel light grey rectangle just outside every visible combo box on ts, using the
    ''' combo's position within the strip. It draws with the toolstrip's PaintEventArgs, so it runs
    ''' as part of that strip's painting. Errors are ignored.
    ''' </summary>
    Friend Sub DrawComboBorder(ts As ToolStrip, e As System.Windows.Forms.PaintEventArgs)
        Dim tscb As ToolStripComboBox
        Dim rect As Rectangle
        'Get the combobox toolstrip item
        Try
            For Each itm As ToolStripItem In ts.Items
                If TypeOf itm Is ToolStripComboBox Then
                    tscb = CType(itm, ToolStripComboBox)
                    rect = New Rectangle(tscb.ComboBox.Location.X - 1, tscb.ComboBox.Location.Y - 1, tscb.ComboBox.Size.Width + 1, tscb.ComboBox.Size.Height + 1)
                    If tscb.Visible Then e.Graphics.DrawRectangle(New Pen(Brushes.LightGray, 1), rect)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the SM_Maxrows combo with fixed row limits and shows the current opt.maxrows, with 0
    ''' shown as "No limit". The shown text may be a value that is not in the list, such as 250. A
    ''' missing combo, or an item of another type under that name, ends the routine quietly.
    ''' </summary>
    Friend Sub LoadMaxrowsItems(ts As ToolStrip)
        Dim tscb As ToolStripComboBox
        Try
            tscb = ts.Items(SM_Maxrows)
            If tscb Is Nothing Then Exit Sub
            tscb.Items.Clear()
            tscb.Items.Add("50")
            tscb.Items.Add("100")
            tscb.Items.Add("200")
            tscb.Items.Add("500")
            tscb.Items.Add("1000")
            tscb.Items.Add("10000")
            tscb.Items.Add("100000")
            tscb.Items.Add("No limit")
            If opt.maxrows.value = 0 Then
                tscb.Text = "No limit"
            Else
                tscb.Text = opt.maxrows.value
            End If
            Call Set_CMB_Width2(tscb.ComboBox)
            ' Select(1, 0) puts the caret after the first character with nothing selected, so the
            ' text is not left highlighted.
            tscb.Select(1, 0)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Puts an image on a button, taken from dbamdi.imglAQT, or from dbamdi.image24 when image24 is
    ''' set. The image goes before the text, both are centred, and the button may grow but not
    ''' shrink. A named overlay is drawn at 0,0 first. With opt_plain_menus nothing changes.
    ''' Failures are swallowed, and an unknown key without an overlay clears the image.
    ''' </summary>
    Public Sub SetButtonImage(ByRef butt As Button, ByRef image As String, Optional ByVal overlayimage As String = Nothing, Optional ByVal image24 As Boolean = False)
        Dim tooimage, tooloverlayimage As System.Drawing.Image
        Dim tooloverlaygr As Graphics
        Try
            If opt_plain_menus Then
                Exit Sub
            End If
            If image24 Then
                tooimage = dbamdi.image24.Images(image)
            Else
                tooimage = dbamdi.imglAQT.Images(image)
            End If
            If Not overlayimage Is Nothing Then
                tooloverlayimage = dbamdi.imglAQT.Images(overlayimage)
                tooloverlaygr = System.Drawing.Graphics.FromImage(tooimage)
                tooloverlaygr.DrawImage(tooloverlayimage, 0, 0)
            End If
            With butt
                .Image = tooimage
                .TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
                .ImageAlign = ContentAlignment.MiddleCenter
                .TextAlign = ContentAlignment.MiddleCenter
                .AutoSize = True
                .AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Menu-item overload: it works on the item's existing Image rather than a list lookup and
    ''' draws the overlay onto it. The item must already have an image; otherwise Graphics.FromImage
    ''' fails, the exception is swallowed and nothing changes.
    ''' </summary>
    Public Sub SetButtonImage(ByRef ti As System.Windows.Forms.ToolStripMenuItem, ByRef image1 As Image, Optional ByVal overlayimage As String = Nothing)
        Dim tooImage As Image
        Dim toOverlayImage As Image
        Dim toolOverlayGr As Graphics
        Try
            If opt_plain_menus Then
                Exit Sub
            End If
            tooImage = ti.Image
            If Not overlayimage Is Nothing Then
                toOverlayImage = dbamdi.imglAQT.Images(overlayimage)
                toolOverlayGr = System.Drawing.Graphics.FromImage(tooImage)
                toolOverlayGr.DrawImage(toOverlayImage, 0, 0)
            End If
            With ti
                .Image = tooImage
                .TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
                .ImageAlign = ContentAlignment.MiddleCenter
                .TextAlign = ContentAlignment.MiddleCenter
                .AutoSize = True
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Performs the same steps for a drop-down button, and likewise needs an existing Image for an
    ''' overlay.
    ''' </summary>
    Public Sub SetButtonImage(ByRef ti As System.Windows.Forms.ToolStripDropDownButton, ByRef image1 As Image, Optional ByVal overlayimage As String = Nothing)
        Dim tooImage As Image
        Dim toOverlayImage As Image
        Dim toolOverlayGr As Graphics
        Try
            If opt_plain_menus Then
                Exit Sub
            End If
            tooImage = ti.Image
            If Not overlayimage Is Nothing Then
                toOverlayImage = dbamdi.imglAQT.Images(overlayimage)
                toolOverlayGr = System.Drawing.Graphics.FromImage(tooImage)
                toolOverlayGr.DrawImage(toOverlayImage, 0, 0)
            End If
            With ti
                .Image = tooImage
                .TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
                .ImageAlign = ContentAlignment.MiddleCenter
                .TextAlign = ContentAlignment.MiddleCenter
                .AutoSize = True
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Switches a button to custom text drawing. The text moves into Tag and Text is cleared, so
    ''' the button's own painting shows only the left-aligned image while Button_Paint draws the
    ''' stored text. Call it once per button, because a second call attaches Button_Paint again and
    ''' stores the now empty Text in Tag. With ralmevel set, a button that already has a Tag is
    ''' reported before that Tag is overwritten.
    ''' </summary>
    Friend Sub SetButtonImageUserDraw(ByVal btn As Button, ByVal img As String)
        Try
            AddHandler btn.Paint, AddressOf Button_Paint
            If btn.Tag IsNot Nothing And btn.Tag <> "" And ralmevel Then MsgBox("Button tag not nothing: name=" & btn.Name & " tag=" & btn.Tag)
            btn.Tag = btn.Text       'Store Original Text in Tag Property
            btn.Text = ""            'No Text
            btn.Image = dbamdi.imglAQT.Images(img)
            btn.AutoSize = False
            btn.ImageAlign = ContentAlignment.MiddleLeft
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Swaps a button's image for another from imglAQT, optionally with an overlay drawn on top,
    ''' and leaves text and layout alone. Errors are ignored.
    ''' </summary>
    Friend Sub ChangeButtonImage(btn As Button, img As String, Optional overlayimage As String = Nothing)
        Dim theimage As System.Drawing.Image
        Dim toolOverlayImage As System.Drawing.Image
        Dim toolOverlayGr As Graphics
        Try
            theimage = dbamdi.imglAQT.Images(img)
            If Not overlayimage Is Nothing Then
                toolOverlayImage = dbamdi.imglAQT.Images(overlayimage)
                toolOverlayGr = System.Drawing.Graphics.FromImage(theimage)
                toolOverlayGr.DrawImage(toolOverlayImage, 0, 0)
            End If
            btn.Image = theimage
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Paint handler attached by SetButtonImageUserDraw. It draws the text kept in Tag after the
    ''' 16-pixel icon, 40% of the way into the remaining free space, centred vertically but one
    ''' pixel higher, and grey when the button is disabled. Example: a clip width of 116 and a text
    ''' width of 60 give x = 16 + (100 - 60) * 0.4 = 32. Positions come from e.ClipRectangle, which
    ''' covers the whole button on a full repaint.
    ''' </summary>
    Friend Sub Button_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim btn As Button = DirectCast(sender, Button)
            Dim ClipRec As Rectangle = e.ClipRectangle
            Dim text As String = CStr(btn.Tag)
            Dim textSize As Size = TextRenderer.MeasureText(text, btn.Font)
            '16 is where the ICON finishes
            Dim textPos_X = 16 + (((ClipRec.Width - 16) - textSize.Width) * 0.4)
            Dim textPos_Y = ((ClipRec.Height - textSize.Height) / 2) - 1
            Dim br As System.Drawing.Brush
            If btn.Enabled Then
                br = SystemBrushes.ControlText
            Else
                br = SystemBrushes.GrayText
            End If
            e.Graphics.DrawString(text, btn.Font, br, New Point(textPos_X, textPos_Y))
            ' Widens the button when the text plus a 10-pixel margin needs more than one extra
            ' pixel. With x at 32 and text 60 wide, the button must be at least 102 wide. It never
            ' narrows.
            Dim requestedwidth As Integer = textPos_X + textSize.Width + 10
            If (requestedwidth - btn.Width) > 1 Then
                btn.Width = requestedwidth
            End If
        Catch ex As Exception
        End Try
    End Sub
    'Use with images above text - to change the button positions/sizes
    Friend Sub SetButtonPositions(ByVal buttons As System.Windows.Forms.Button(), Optional GapBetweenItems As Integer = 10)
        Try
            ' Lays buttons out left to right. The first stays where it is, and each following one
            ' starts GapBetweenItems after the previous one's right edge. Example: a first button
            ' at Left 10, width 80, with a gap of 10, puts the next at 100; if that one is 60
            ' wide, the third starts at 170. Only Left changes.
            Dim LeftBound As Integer = 0
            For Each btn As Button In buttons
                If LeftBound = 0 Then
                    LeftBound = btn.Left + btn.Width + GapBetweenItems
                Else
                    btn.Left = LeftBound
                    LeftBound = LeftBound + btn.Width + GapBetweenItems
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Mirrors SetButtonPositions: the first button is the right-hand anchor, and each following
    ''' one is placed a gap to the left of the previous one. Example: anchor at Left 400, next
    ''' button width 80, gap 10 gives Left 310, so its right edge at 390 is 10 short of the anchor.
    ''' </summary>
    Friend Sub SetButtonPositionsRight(ByVal buttons As System.Windows.Forms.Button(), Optional GapBetweenItems As Integer = 10)
        Try
            Dim LeftBound As Integer = 0
            For Each btn As Button In buttons
                If LeftBound = 0 Then
                    LeftBound = btn.Left
                Else
                    LeftBound = LeftBound - (btn.Width + GapBetweenItems)
                    btn.Left = LeftBound
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub SetButtonPositionMiddle(ByVal f As System.Windows.Forms.Form, ByVal b As Button)
        Try
            ' Centres the button across the form's outer Width, which includes the borders.
            ' Example: a form 500 wide and a button 100 wide give Left 200.
            b.Left = (f.Width - b.Width) / 2
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Makes an entry a drop-down (type a) when itemname followed by a comma occurs in the list, by
    ''' appending ":a" to every occurrence of the text itemname. Example: "run,load,save," with
    ''' "load" becomes "run,load:a,save,". The test is case-sensitive, and a last entry with no
    ''' trailing comma is not found.
    ''' </summary>
    Friend Function SetDropDownButton(toollist As String, ByVal itemname As String) As String
        If toollist.Contains(itemname & ",") Then
            Return Replace(toollist, itemname, itemname & ":a")
        Else
            Return toollist
        End If
    End Function

    ''' <summary>
    ''' Restyles a standard button as a flat, borderless button 30 pixels high. Any background image
    ''' is removed, and an optional image from imglAQT sits on the left before the text. The button
    ''' turns light blue on hover and press, uses grow-only autosize and is not a tab stop.
    ''' </summary>
    Friend Sub setup_flat_button(ByVal btn As System.Windows.Forms.Button, imagename As String)
        With btn
            .BackgroundImage = Nothing
            If imagename <> "" Then .Image = dbamdi.imglAQT.Images(imagename)
            .Height = 30
            .ImageAlign = ContentAlignment.MiddleLeft
            .TextAlign = ContentAlignment.MiddleLeft
            .AutoSize = True
            .AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
            .TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
            .FlatStyle = System.Windows.Forms.FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .FlatAppearance.MouseOverBackColor = Color.LightBlue
            .FlatAppearance.MouseDownBackColor = Color.LightBlue
            .TabStop = False
        End With
    End Sub

    ''' <summary>
    ''' UserButton overload: sets only the hover and press colours, the 30-pixel height and, when a
    ''' name is given, the image.
    ''' </summary>
    Friend Sub setup_flat_button(ByVal btn As UserButton, imagename As String)
        With btn
            .FlatAppearance.MouseOverBackColor = Color.LightBlue
            .FlatAppearance.MouseDownBackColor = Color.LightBlue
            .Height = 30
            If imagename <> "" Then .Image = dbamdi.imglAQT.Images(imagename)
        End With
    End Sub
End Module
