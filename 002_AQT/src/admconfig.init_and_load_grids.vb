' Builds the column layouts and combo-box editors of the configuration form's Xceed grids, and
' fills the object-type list, the actions grid and the parameter grid from the configuration held
' in dbg. init_grids runs the shared grid_setup_xg and grid_setcols_xg helpers once per grid. It
' also creates the aqtxref lookup tables whose texts feed the parameter grid's combo editors.
' load_cols later uses those same tables to turn stored codes into display text, so init_grids has
' to run before load_cols. load_actions_act rebuilds the actions grid through init_xgact_act,
' empties every detail grid and lists the actions for the current objtype, keeping each action
' object in its row's Tag.
Imports System.Management

Imports System.ComponentModel
Imports Xceed.Grid
Imports Xceed.Grid.Editors
Imports Xceed.Editors
Imports System.Runtime.InteropServices
Imports Microsoft.Win32.TaskScheduler

Partial Friend Class admconfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each grid first gets its common setup from grid_setup_xg, then its column names and
    ''' per-column lists from grid_setcols_xg. For xgcols, the type and flag lists each carry 22
    ''' entries, one per column name, so the column indexes used below (3, 8, 9, 14, 18) follow the
    ''' order of the name list.
    ''' </summary>
    Private Sub init_grids()
        ' initialize grids
        On Error GoTo err_h

        Dim cbo As Xceed.Editors.WinComboBox

        grid_setup_xg(xgact, True, True, "simple")
        grid_setup_xg(xgparm, True, True, "simple")
        grid_setcols_xg(xgparm, "Parm", "10000", False, "", "", "", False, "", False, "")

        With xgparm
        End With
        grid_setup_xg(xgcols, True, True, "simple")
        grid_setcols_xg(xgcols, "Name,Id,Source,Type,Datavals,Default,Mand,Readonly,Datatype," & _
                                "Tab,Desc,Format,AltSQL,ShowParm,Special Type,ShowIf,Enabled, Alt-Enabled,Compare,Warn,Crit,Save", _
                        "", False, "s,s,s,s,s,s,b,b,s,s,s,s,s,s,s,s,s,s,s,s,s,b", "", _
                        "f,f,f,f,f,f,f,f,f,f,f,f,f,f,f,f,f,f,f,f,f,f", False, "", False, "")

        With xgcols
            .Columns(0).Fixed = True
            .Columns(1).Fixed = True

            ' Column 3 (Type) gets a combo listing the xref_type texts, and load_cols uses the
            ' same table to turn a parameter's ParmType code into one of these texts. Free text is
            ' allowed, so a value outside the list can still be typed.
            cbo = New Xceed.Editors.WinComboBox
            .Columns(3).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo)
            xref_type = New aqtxref
            xref_type.additem("text", "")
            xref_type.additem("check", "c")
            xref_type.additem("list", "l")
            xref_type.additem("xlist", "xl")
            xref_type.additem("large text", "ed")
            xref_type.additem("objT", "")
            cbo.Items.Clear()
            For Each itm As aqtxref_item In xref_type.items
                cbo.Items.Add(New Object() {itm.text})
            Next
            cbo.AllowFreeText = True

            ' Column 8 (Datatype) only accepts the three xref_datatype texts, because
            ' AllowFreeText is switched off for this combo.
            cbo = New Xceed.Editors.WinComboBox
            .Columns(8).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo)
            xref_datatype = New aqtxref
            xref_datatype.additem("char", "c")
            xref_datatype.additem("num", "n")
            xref_datatype.additem("perc", "p")
            cbo.Items.Clear()
            For Each itm As aqtxref_item In xref_datatype.items
                cbo.Items.Add(New Object() {itm.text})
            Next
            cbo.AllowFreeText = False

            ' Column 9 (Tab) offers the section numbers 1 to 5 as strings, matching the SectionNo
            ' that load_cols writes with ToString.
            cbo = New Xceed.Editors.WinComboBox
            .Columns(9).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo)
            cbo.Items.Clear()
            For ii As Integer = 1 To 5
                cbo.Items.Add(New Object() {ii.ToString})
            Next
            cbo.AllowFreeText = False

            ' Column 14 (Special Type) is closed to free text, and its list starts with a blank
            ' choice ahead of the named types.
            cbo = New Xceed.Editors.WinComboBox
            .Columns(14).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo)
            xref_special = New aqtxref
            xref_special.additem("", "")
            xref_special.additem("schema", "s")
            xref_special.additem("name", "n")
            xref_special.additem("parent", "p")
            xref_special.additem("fk", "f")
            xref_special.additem("enabler", "e")
            xref_special.additem("auth", "a")
            xref_special.additem("auth-name", "an")
            xref_special.additem("auth-user", "u")
            xref_special.additem("auth-usertype", "t")
            cbo.Items.Clear()
            For Each itm As aqtxref_item In xref_special.items
                cbo.Items.Add(New Object() {itm.text})
            Next
            cbo.AllowFreeText = False

            ' Column 18 (Compare) lists y, n, compare and hide from xref_comp. Unlike Datatype and
            ' Special Type, it also allows free text.
            cbo = New Xceed.Editors.WinComboBox
            .Columns(18).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo)
            xref_comp = New aqtxref
            xref_comp.additem("y", "")
            xref_comp.additem("n", "n")
            xref_comp.additem("compare", "c")
            xref_comp.additem("hide", "h")
            cbo.Items.Clear()
            For Each itm As aqtxref_item In xref_comp.items
                cbo.Items.Add(New Object() {itm.text})
            Next
            cbo.AllowFreeText = True

            .RowSelectorPane.Visible = True
            .SingleClickEdit = False
        End With

        ' The SQL grids (xgquery, xgsquery, xgddl) pin their Number column, so it stays in view
        ' when wide SQL text scrolls the grid sideways.
        grid_setup_xg(xgquery, True, True, "simple")
        grid_setcols_xg(xgquery, "Number,User?,SQL", "", False, "s,b,s", "", "f,f,f", False, "", False, "")
        With xgquery
            .RowSelectorPane.Visible = True
            .ReadOnly = False
            .SingleClickEdit = False
            .Columns(0).Fixed = True
        End With

        grid_setup_xg(xgsquery, True, True, "simple")
        grid_setcols_xg(xgsquery, "Number,SQL", "", False, "", "", "", False, "", False, "")
        With xgsquery
            .RowSelectorPane.Visible = True
            .Columns(0).Fixed = True
        End With

        grid_setup_xg(xgddl, True, True, "simple")
        grid_setcols_xg(xgddl, "Number,SQL", "", False, "", "", "f,f", False, "", False, "")
        With xgddl
            .RowSelectorPane.Visible = True
            .ReadOnly = False
            .SingleClickEdit = False
            .Columns(0).Fixed = True
        End With

        ' The flag list for xginfo gives t to Parameter and f to Value. That is the same t the id
        ' column gets in the action-view layout of xgact.
        grid_setup_xg(xginfo, True, True, "simple")
        grid_setcols_xg(xginfo, "Parameter,Value", "", False, "", "", "t,f", False, "", False, "")
        With xginfo
            .ReadOnly = False
        End With

        grid_setup_xg(xgqueries, True, True, "simple")
        grid_setcols_xg(xgqueries, "Query,Parameters,Concat Columns,Concat Delimiter,Flag,Runif", "", False, "", "", "f,f,f,f,f,f", False, "", False, "")
        With xgqueries
            .RowSelectorPane.Visible = True
            .ReadOnly = False
        End With

        grid_setup_xg(xgsql, True, True, "simple")
        grid_setcols_xg(xgsql, "SQL,DDL SQL,Redef SQL,GenIf", "", False, "", "", "f,f,f,f", False, "", False, "")
        With xgsql
            .RowSelectorPane.Visible = True
            .ReadOnly = False
        End With

        grid_setup_xg(xgsub, True, True, "simple")
        grid_setcols_xg(xgsub, "Object Name,Parameters,Show,Mandatory,Compare,Showif", "", False, "", "", "f,f,f,f,f,f", False, "", False, "")
        With xgsub
            .RowSelectorPane.Visible = True
            .ReadOnly = False
        End With

        grid_setup_xg(xgrel, True, True, "simple")
        grid_setcols_xg(xgrel, "Object Name,List Query,Query Parms,Cols,Pass Cols,Compare,Parent,Remove Dups,Inline", _
                        "", False, "s,s,s,s,s,b,b,b,b", "", "f,f,f,f,f,f,f,f,f", False, "", False, "")
        With xgrel
            .RowSelectorPane.Visible = True
            .ReadOnly = False
            .Columns(0).Fixed = True
        End With

        grid_setup_xg(xgsect, True, True, "simple")
        grid_setcols_xg(xgsect, "Name,Style,Show", "100,100,100", False, "", "", "f,f,f", False, "", False, "")
        With xgsect
            .RowSelectorPane.Visible = True
            .ReadOnly = False
        End With

        grid_setup_xg(xgmon, True, True, "simple")
        grid_setcols_xg(xgmon, "Type,Caption,Obj,Query,Parms,Where,Showif,QueryPrompt,RefreshGrid,AtTop", _
                        "", False, "s,s,s,s,s,s,s,s,b,b", "", "f,f,f,f,f,f,f,f,f", False, "", False, "")
        With xgmon
            .RowSelectorPane.Visible = True
            .SingleClickEdit = False
            ' The monitor grid's Type column (0) offers det, item and butt, but it also accepts
            ' typed values.
            cbo = New Xceed.Editors.WinComboBox
            .Columns(0).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo)
            cbo.Items.Clear()
            cbo.Items.Add(New Object() {"det"})
            cbo.Items.Add(New Object() {"item"})
            cbo.Items.Add(New Object() {"butt"})
            cbo.AllowFreeText = True
        End With
        Exit Sub
err_h:
        err_msg_simple("init_grids", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Rebuilds the actions grid columns for the by-group view. The columns are cleared first so
    ''' the layout is rebuilt from nothing on each call, then the same eight columns as in
    ''' init_xgact_obj are recreated with wider choice lists.
    ''' </summary>
    Private Sub init_xgact_act()
        'initialize the actions grid
        Dim objimage As String

        On Error GoTo err_h

        xgact.Columns.Clear()

        Dim cbo As Xceed.Editors.WinComboBox
        Dim cbo2 As Xceed.Editors.WinComboBox
        ' This flag list marks column 5 (id) with t, where init_xgact_obj uses f. Here the id
        ' column stays visible.
        grid_setcols_xg(xgact, "Obj,Menu-Group,Action,Screen-type,ShowIf,id,Image,User Entry?", _
                               "", False, "s,s,s,s,s,i,s,b", "", "f,f,f,f,f,t,f,f", True, "", False, "")
        With xgact
            .ReadOnly = False
        End With

        ' Menu-Group (column 1) offers seventeen group names and accepts free text, whereas
        ' init_xgact_obj limits it to a closed list of six.
        cbo = New Xceed.Editors.WinComboBox
        xgact.Columns(1).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo)
        cbo.Items.Clear()
        cbo.Height = 200
        cbo.Items.Add(New Object() {"new"})
        cbo.Items.Add(New Object() {"prop"})
        cbo.Items.Add(New Object() {"ddl"})
        cbo.Items.Add(New Object() {"ddl_all"})
        cbo.Items.Add(New Object() {"alt"})
        cbo.Items.Add(New Object() {"action"})
        cbo.Items.Add(New Object() {"drop"})
        cbo.Items.Add(New Object() {"auth"})
        cbo.Items.Add(New Object() {"comp"})
        cbo.Items.Add(New Object() {"mon"})
        cbo.Items.Add(New Object() {"other"})
        cbo.Items.Add(New Object() {"appl"})
        cbo.Items.Add(New Object() {"lock"})
        cbo.Items.Add(New Object() {"table"})
        cbo.Items.Add(New Object() {"tablespace"})
        cbo.Items.Add(New Object() {"bufferpool"})
        cbo.Items.Add(New Object() {"config"})
        cbo.AllowFreeText = True

        ' Screen-type (column 3) is a closed list of ten values. init_xgact_obj offers nine of
        ' them in a different order, without comp.
        cbo2 = New Xceed.Editors.WinComboBox
        xgact.Columns(3).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo2)
        cbo2.Items.Clear()
        cbo2.Items.Add(New Object() {"mult"})
        cbo2.Items.Add(New Object() {"sing"})
        cbo2.Items.Add(New Object() {"none"})
        cbo2.Items.Add(New Object() {"index"})
        cbo2.Items.Add(New Object() {"comp"})
        cbo2.Items.Add(New Object() {"pk"})
        cbo2.Items.Add(New Object() {"fk"})
        cbo2.Items.Add(New Object() {"tab"})
        cbo2.Items.Add(New Object() {"auth"})
        cbo2.Items.Add(New Object() {"mon"})
        cbo2.AllowFreeText = False

        ' The Image column (6) lists every key in dbamdi.imglAQT. The Short counter runs from 1 to
        ' Count, so the zero-based key index is ii - 1; for example, with 3 images, keys 0, 1 and
        ' 2 are read.
        Dim cbo3 As New Xceed.Editors.WinComboBox
        xgact.Columns(6).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo3)
        For ii As Short = 1 To dbamdi.imglAQT.Images.Count
            objimage = dbamdi.imglAQT.Images.Keys(ii - 1)
            cbo3.Items.Add(New Object() {objimage})
        Next

        xgact.RowSelectorPane.Visible = True
        Exit Sub
err_h:
        err_msg_simple("init_xgact_act", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Uses the same eight-column layout as init_xgact_act, but with shorter, closed lists for
    ''' Menu-Group and Screen-type, no Image combo, and the id column hidden.
    ''' </summary>
    Private Sub init_xgact_obj()
        'initialize the actions grid for the xgact_obj grid
        On Error GoTo err_h

        xgact.Columns.Clear()

        Dim cbo As Xceed.Editors.WinComboBox
        Dim cbo2 As Xceed.Editors.WinComboBox
        grid_setcols_xg(xgact, "Obj,Menu-Group,Action,Screen-type,ShowIf,id,Image,User Entry?", _
                               "", False, "s,s,s,s,s,i,s,b", "", "f,f,f,f,f,f,f,f", True, "", False, "")
        With xgact
            .ReadOnly = False
        End With

        cbo = New Xceed.Editors.WinComboBox
        xgact.Columns(1).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo)
        cbo.Items.Clear()
        cbo.Items.Add(New Object() {"new"})
        cbo.Items.Add(New Object() {"prop"})
        cbo.Items.Add(New Object() {"ddl"})
        cbo.Items.Add(New Object() {"alt"})
        cbo.Items.Add(New Object() {"action"})
        cbo.Items.Add(New Object() {"other"})
        cbo.AllowFreeText = False

        cbo2 = New Xceed.Editors.WinComboBox
        xgact.Columns(3).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cbo2)
        cbo2.Items.Clear()
        cbo2.Items.Add(New Object() {"tab"})
        cbo2.Items.Add(New Object() {"mult"})
        cbo2.Items.Add(New Object() {"sing"})
        cbo2.Items.Add(New Object() {"none"})
        cbo2.Items.Add(New Object() {"index"})
        cbo2.Items.Add(New Object() {"auth"})
        cbo2.Items.Add(New Object() {"pk"})
        cbo2.Items.Add(New Object() {"fk"})
        cbo2.Items.Add(New Object() {"mon"})
        cbo2.AllowFreeText = False

        ' Column 5 holds the action number. It is hidden rather than removed, so Image and User
        ' Entry? keep indexes 6 and 7 as in init_xgact_act.
        xgact.Columns(5).Visible = False
        Exit Sub
err_h:
        err_msg_simple("init_xgact_obj", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Lists the actions that apply to the current objtype. The grid is hidden and loading_act is
    ''' set while rows are added, and the action layout is rebuilt. Every detail grid is emptied so
    ''' that no rows from an earlier selection remain while the list is replaced.
    ''' </summary>
    Private Sub load_actions_act()
        'actions loaded by group
        Dim oid As String
        Dim myadmact As admactionobj
        Dim r As Xceed.Grid.DataRow
        On Error GoTo err_h

        ' loading_act stays True for the whole fill. If an error jumps to err_h, the flag and the
        ' hidden grid are left as set here.
        loading_act = True
        xgact.Visible = False

        xgact.DataRows.Clear()
        init_xgact_act()

        xginfo.DataRows.Clear()
        xgcols.DataRows.Clear()
        xgsql.DataRows.Clear()
        xgqueries.DataRows.Clear()
        xgsect.DataRows.Clear()
        xgsub.DataRows.Clear()
        xgrel.DataRows.Clear()
        xgparm.DataRows.Clear()
        xgmon.DataRows.Clear()

        ' One row is added for each matching entry in an action's objtypes, so an action that
        ' lists objtype twice appears twice. Actions with an empty title are skipped even when
        ' objtype matches.
        For Each myadmact In dbg.actions.admactions
            For Each oid In myadmact.objtypes
                If (oid = objtype And myadmact.title <> "") Then
                    r = xgact.DataRows.AddNew
                    ' Column 0 shows all of the action's object types joined with commas, not just
                    ' the matching objtype.
                    r.Cells(0).Value = delimited_list_obj(myadmact.objtypes, ",", False)
                    r.Cells(1).Value = myadmact.menu_group
                    r.Cells(2).Value = myadmact.title
                    r.Cells(3).Value = myadmact.actiontype
                    r.Cells(4).Value = myadmact.ShowIf
                    ' CInt turns actionno into an integer to match the i type given to the id
                    ' column in init_xgact_act.
                    r.Cells(5).Value = CInt(myadmact.actionno)
                    r.Cells(6).Value = myadmact.image
                    ' The picture is only looked up when an image key is set, but the key text is
                    ' stored in the cell either way.
                    If myadmact.image <> "" Then
                        grid_set_image_imglAQT(r.Cells(6), myadmact.image, Nothing)
                    End If
                    r.Cells(7).Value = myadmact.user_entry
                    r.FitHeightToEditors = True
                    ' Tag keeps the admactionobj itself, so code working on a selected row can
                    ' reach the action directly.
                    r.Tag = myadmact
                    r.EndEdit()
                    r = Nothing
                End If
            Next
        Next

        GridSetColWidth(xgact, opt.maxwidth.value, False, -1, False, Nothing)
        xgact.Visible = True
        ' loading_act is cleared before the first row is made current, so that selection happens
        ' outside the loading state. When no action matches, no row is selected.
        loading_act = False

        If xgact.DataRows.Count > 0 Then
            xgact.CurrentRow = xgact.DataRows(0)
        End If
        ' The freshly loaded list starts out marked as unchanged.
        somethingchanged = False
        Exit Sub
err_h:
        err_msg_simple("load_actions_act", Err.Description, "")
    End Sub

    Private Sub unused_load_actions_obj()
        'actions loaded by object
        'not used
    End Sub

    ''' <summary>
    ''' Fills the object-type picker with a leading (objects) entry, one entry per configured object
    ''' type carrying its AQTCfgObjectTypes object, and two trailing window entries. The three fixed
    ''' entries carry Nothing, so only their text tells them apart. Errors here are caught with
    ''' Try/Catch rather than On Error.
    ''' </summary>
    Private Sub load_cmb()
        Dim curobj As ListItemObj

        Try
            cmbotype.Items.Clear()
            curobj = New ListItemObj("(objects)", Nothing)
            cmbotype.Items.Add(curobj)

            For Each objecttype As AQTCfgObjectTypes In dbg.object_types
                curobj = New ListItemObj(objecttype.Desc, objecttype)
                cmbotype.Items.Add(curobj)
            Next
            curobj = New ListItemObj("SQL Window", Nothing)
            cmbotype.Items.Add(curobj)
            curobj = New ListItemObj("Monitor Window", Nothing)
            cmbotype.Items.Add(curobj)
        Catch ex As Exception
            err_msg_simple("admconfig > load_cmb: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the parameter grid from adm.Parameters, one row per parameter. The stored type,
    ''' datatype, special-type and compare codes are turned into combo texts through the xref tables
    ''' built in init_grids. A Nothing adm leaves the grid exactly as it was, because the routine
    ''' exits before clearing it.
    ''' </summary>
    Private Sub load_cols(ByRef adm As admobj)
        Dim myparm As admparm

        Dim r As Xceed.Grid.DataRow
        Dim ii As Short

        On Error GoTo err_h

        If adm Is Nothing Then
            Exit Sub
        End If

        xgcols.DataRows.Clear()
        For Each myparm In adm.Parameters
            r = xgcols.DataRows.AddNew
            r.Cells(0).Value = myparm.parmname
            r.Cells(1).Value = myparm.id.ToString
            r.Cells(2).Value = myparm.source
            r.Cells(3).Value = xref_type.GetText(myparm.ParmType)
            r.Cells(4).Value = myparm.DataVals
            r.Cells(5).Value = myparm.DefaultVal
            r.Cells(6).Value = myparm.mand
            r.Cells(7).Value = myparm.ReadOnly_Renamed
            r.Cells(8).Value = xref_datatype.GetText(myparm.DataType)
            ' SectionNo is written as a string so that it matches the 1 to 5 entries of the Tab
            ' combo.
            r.Cells(9).Value = myparm.SectionNo.ToString
            r.Cells(10).Value = myparm.Desc
            r.Cells(11).Value = myparm.Format_Parm
            r.Cells(12).Value = myparm.Alter_SQL
            r.Cells(13).Value = myparm.showparm
            r.Cells(14).Value = xref_special.GetText(myparm.Special_Type)
            r.Cells(15).Value = myparm.showif
            r.Cells(16).Value = myparm.Enabled
            r.Cells(17).Value = myparm.Alt_Enabled
            r.Cells(18).Value = xref_comp.GetText(myparm.Do_Compare)
            r.Cells(19).Value = myparm.warn
            r.Cells(20).Value = myparm.crit
            r.Cells(21).Value = myparm.SaveParm
            r.FitHeightToEditors = True
            r.EndEdit()
            r = Nothing
        Next
        ' numparms counts only the real parameters, taken before the blank rows below are added;
        ' for example, 3 parameters give numparms 3 and an 8-row grid.
        numparms = adm.Parameters.Count
        GridSetColWidth(xgcols, opt.maxwidth(db), False, -1, False, Nothing)

        ' Five empty rows are appended after the parameters, and each is closed with EndEdit
        ' straight away.
        For ii = 1 To 5
            xgcols.DataRows.AddNew.EndEdit()
        Next
        Exit Sub
err_h:
        err_msg_simple("load_cols", Err.Description, "")
    End Sub

End Class
