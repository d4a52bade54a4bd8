' Lets the user view and edit keyboard shortcuts for the menu items in tsCol, then saves and
' applies them. On load, populate_grid_xg walks each top-level heading and AddShortCut recurses
' into submenus, adding one grid row per leaf item with its path, modifier flags, key and item
' Name. On OK, every row is validated and its Tag is set to an encoded key, to AQTERR, or left
' blank. CheckForMatch then highlights duplicate codes. Only when no row is flagged are the
' Name:code pairs joined, saved under the Menu setting named by menuname, and applied back to
' tsCol. Revert deletes that saved setting.
Option Explicit On
Imports Xceed.Grid.Editors
Imports Xceed.Grid
Imports Xceed.Editors
Imports System.ComponentModel
Imports System.Text

Friend Class dbaShortcutKeys

    Inherits Form
    ''' <summary>
    ''' Top-level menu headings whose items fill the grid; OK writes the edited shortcuts back into
    ''' this same collection.
    ''' </summary>
    Public tsCol As ToolStripItemCollection
    ''' <summary>
    ''' Setting name under the Menu section for saving and reverting; the value "SQL" also turns on
    ''' the heading filter in populate_grid_xg.
    ''' </summary>
    Public menuname As String
    Dim gridsel As GridSelection
    ''' <summary>
    ''' True while the grid is being set up, so xg_CurrentCellChanged does nothing until loading
    ''' ends.
    ''' </summary>
    Dim GridLoading As Boolean = False
    ''' <summary>
    ''' Index of the first flagged row in an OK pass, or -1; both validation and CheckForMatch set
    ''' it only if it is still -1, so the first problem found wins.
    ''' </summary>
    Dim rowToView As Integer
    ''' <summary>
    ''' Tag marker for a row that failed validation, kept apart from "" (no shortcut) and from a
    ''' real key code.
    ''' </summary>
    Const AQTERR As String = "AQTerror"

    Private Sub ShortcutKeys_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            initialise_form(Me, False)
            Me.Text = "Customize Shortcuts Keys"
            GridLoading = True
            grid_setup_xg(xg, True, True, "simple")
            ' Description shows the menu path, Ctrl/Alt/Shift are the modifier flags, Key is the
            ' key text, and Name holds the menu item's Name that ends up in the saved string.
            grid_setcols_xg(xg, "Description,Ctrl,Alt,Shift,Key,Name", "320,60,60,60,60,60",
                False, "s,b,b,b,s,s", "t,t,t,t,t,f", "t,f,f,f,f,t", True, "", False, "")
            xg.SingleClickEdit = True
            xg.RowSelectorPane.Visible = True
            Grid_Add_Numbers(xg)
            ' Must run before the row selector is sized and before GridSelection attaches, so both
            ' see the full set of rows.
            populate_grid_xg()
            SetRowSelectorWidth(xg)

            ColumnManagerRow1.AllowSort = False
            GridLoading = False
            gridsel = New GridSelection(False)
            gridsel.SetGrid(xg)
            gridsel.StartSel()
        Catch ex As Exception
            Dim operation As String = "dbaShortcutKeys > ShortcutKeys_Load: "
            Dim errmsg As String = ex.Message
            Dim extra_msg As String = ""
            err_msg_simple(operation, errmsg, extra_msg)
        End Try

    End Sub


    ''' <summary>
    ''' Opens the Key combo's list as soon as its editor activates, so with SingleClickEdit one
    ''' click shows the choices; any error here is ignored.
    ''' </summary>
    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As CellEditorEventArgs)
        Try
            If TypeOf e.Control Is WinComboBox Then
                Dim managedControl As WinComboBox = e.Control

                If Not managedControl.DroppedDown Then
                    managedControl.OpenDropDown()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub populate_grid_xg()
        Dim i As Integer
        Dim scItem As ToolStripMenuItem
        Dim ComboEditor As ComboBoxEditor
        Dim MainMenuPath As String = ""
        Try
            ComboEditor = LoadKeyboardKeys()
            xg.Columns("Key").CellEditorManager = ComboEditor
            CType(ComboEditor.TemplateControl, WinComboBox).DropDownSize = New Size(100, 150)
            xg.Columns("Key").ReadOnly = False
            ' The combo editor is built once and shared by every row of the Key column.
            AddHandler xg.Columns("Key").CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
            For Each tsmItem As ToolStripMenuItem In tsCol
                'Shortcut keys are only saved for the items of these Main Menu Headings
                MainMenuPath = (tsmItem.Text & "").Replace("&", "")
                For i = 0 To tsmItem.DropDownItems.Count - 1
                    If (TypeOf tsmItem.DropDownItems(i) Is ToolStripMenuItem) Then
                        scItem = DirectCast(tsmItem.DropDownItems(i), ToolStripMenuItem)
                        If scItem.Text.Length > 0 Then
                            If menuname = "SQL" Then
                                ' And binds tighter than Or, so for the SQL menu this stops a
                                ' heading at the first item under Window, Grid or a blank heading
                                ' (skipping it entirely), and under Table or File at the first
                                ' item whose text starts with a digit.
                                If (MainMenuPath = "Table" Or MainMenuPath = "File") And IsNumeric(scItem.Text.Replace("&", "").Substring(0, 1)) Or MainMenuPath = "Window" Or MainMenuPath = "Grid" Or MainMenuPath = "" Then
                                    Exit For
                                End If
                            End If
                        Else
                            ' An item with empty text ends the scan of the rest of that heading.
                            Exit For
                        End If
                        AddShortCut(scItem, MainMenuPath)
                    End If
                Next
            Next
        Catch ex As Exception
            Dim operation As String = "dbaShortcutKeys > populate_grid_xg: "
            Dim errmsg As String = ex.Message
            Dim extra_msg As String = ""
            err_msg_simple(operation, errmsg, extra_msg)
        End Try
    End Sub

    ''' <summary>
    ''' Only leaf items get a row; an item with sub-items instead recurses with its own text added
    ''' to the path, so "&amp;File" &gt; "&amp;Open" gives the Description "File &gt; Open".
    ''' </summary>
    Private Sub AddShortCut(tsmItemRef As ToolStripMenuItem, menuPath As String)
        ' Add Menu Item to Data Grid
        Dim scKey As New KeysConverter()
        Dim tsmItemPath As String = ""
        Dim dpCol As String = ""
        Dim tsmSubItem As ToolStripMenuItem
        Dim nameCol As String = ""
        Dim ctrl As Boolean, alt As Boolean, shift As Boolean
        Dim i As Short
        Try
            menuPath += " > "
            If TypeOf tsmItemRef Is ToolStripMenuItem Then
                tsmItemPath = menuPath & tsmItemRef.Text.Replace("&", "")
                dpCol = ""  ' Column Value to be displayed in column "Description"
                If tsmItemRef.DropDownItems.Count > 0 Then
                    For i = 0 To tsmItemRef.DropDownItems.Count - 1
                        If Not TypeOf tsmItemRef.DropDownItems(i) Is ToolStripMenuItem Then Continue For
                        tsmSubItem = tsmItemRef.DropDownItems(i)
                        nameCol = tsmSubItem.Name
                        dpCol = tsmItemPath
                        ' The recursive call adds " > " again, so nested items read like "File >
                        ' Recent > Item".
                        AddShortCut(tsmSubItem, dpCol)
                    Next
                Else
                    dpCol = ""
                    If dpCol = "" Then
                        ' dpCol was just cleared, so Description is always the full path of this
                        ' leaf item.
                        dpCol = tsmItemPath
                        nameCol = tsmItemRef.Name
                    Else
                        dpCol = dpCol
                    End If
                    Dim Key As String = ""
                    ' Splits the item's current ShortcutKeys into the three modifier flags and the
                    ' key text that fill the new row.
                    interpret_keycode(scKey, tsmItemRef.ShortcutKeys, ctrl, alt, shift, Key)
                    With xg.DataRows.AddNew()
                        .Cells("Ctrl").Value = ctrl
                        .Cells("Alt").Value = alt
                        .Cells("Shift").Value = shift
                        .Cells("Key").Value = Key
                        .Cells("Description").Value = dpCol.Replace("&", "")
                        .Cells("Name").Value = nameCol
                        ' Commits the new row so the grid keeps it.
                        .EndEdit()
                    End With
                End If
            End If
        Catch ex As Exception
            Dim operation As String = "dbaShortcutKeys > AddShortCut: "
            Dim errmsg As String = ex.Message
            Dim extra_msg As String = ""
            err_msg_simple(operation, errmsg, extra_msg)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the Key choices in order: a blank entry, A–Z, F1–F12, then 0–9, which is 49 items. It
    ''' returns Nothing if building fails.
    ''' </summary>
    Private Function LoadKeyboardKeys() As ComboBoxEditor
        Try
            Dim combobox As ComboBoxEditor = New ComboBoxEditor()
            ' The blank entry lets a row have no key, which means no shortcut.
            combobox.Items.Add("")
            Dim loop1 As Integer
            For loop1 = Asc("A") To Asc("Z")
                combobox.Items.Add(Chr(loop1))
            Next
            For loop1 = 1 To 12
                combobox.Items.Add("F" & loop1.ToString)
            Next
            For loop1 = 0 To 9
                combobox.Items.Add(loop1.ToString)
            Next

            Return combobox
        Catch
            Return Nothing
        End Try
    End Function


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates every row, stops with a message if any row is flagged or duplicated, and otherwise
    ''' saves, applies and closes. ErrCode records the stage reached for the error message.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim ErrCode As Integer = 0
        Try
            Dim sb As New StringBuilder
            Dim scKey As New KeysConverter()
            Dim duplicate As Boolean = False
            Dim blankKey As Boolean = False
            Dim myCollect As New Collection
            Dim msg As String
            Dim shortcutDef As String
            gridsel.ResetSelection()


            ' Cleared so this pass records its own first problem row.
            rowToView = -1
            ErrCode = 1
            If tsCol Is Nothing Then
                msg = "Menu Collection is Nothing"
                err_msg(msg)
                Exit Sub
            End If

            For Each dRow As DataRow In xg.DataRows
                ErrCode = 2
                'initialise row 
                dRow.Tag = ""
                ' Colours and tags are reset on each press, so highlights from an earlier failed
                ' attempt do not linger.
                dRow.BackColor = Color.White
                Dim shortCut As String = dRow.Cells("Key").Value
                If shortCut Is Nothing Then shortCut = ""

                Dim ctrl As Boolean = dRow.Cells("Ctrl").Value
                Dim alt As Boolean = dRow.Cells("Alt").Value
                Dim shift As Boolean = dRow.Cells("Shift").Value
                ' Any modifier needs a key; for example, Ctrl ticked with a blank Key is flagged
                ' in yellow.
                If ctrl = True Or alt = True Or shift = True Then
                    If shortCut <> "" Then
                        ErrCode = 3
                        dRow.Tag = get_keycode(scKey, ctrl, alt, shift, shortCut)
                    Else 'shortcut key required  if either control, alt or shift pressed
                        ErrCode = 4
                        dRow.BackColor = Color.Yellow
                        dRow.Tag = AQTERR
                        blankKey = True
                        If rowToView = -1 Then rowToView = dRow.Index
                    End If
                Else
                    ' at this point it is assumed that only F keys can be single shortcuts 
                    If shortCut <> "" Then
                        'Is this a single letter shortcut without Ctrl, Alt or Shift
                        If shortCut.Length <= 1 Then
                            ErrCode = 5
                            dRow.BackColor = Color.Yellow
                            dRow.Tag = AQTERR
                            blankKey = True
                            If rowToView = -1 Then rowToView = dRow.Index
                        Else
                            ErrCode = 6
                            dRow.Tag = get_keycode(scKey, ctrl, alt, shift, shortCut)
                        End If
                    End If
                End If

            Next

            ErrCode = 7
            ' Runs after all Tags are set, since it compares the finished Tags.
            duplicate = CheckForMatch()
            ErrCode = 8
            If duplicate = True Or blankKey = True Then
                ErrCode = 9
                msg = "Either you have matching shortcuts or have not added a Shortcut Key correctly ie. Ctrl and/or Alt and/or Shift and Shortcut key. " &
                    "(Note: F keys do not need Ctrl, Alt or Shift)" &
                    vbCrLf & "Please revise yellow rows."
                err_msg(msg)
                ' Scrolls to the first flagged row so the user can see it.
                If rowToView >= 0 And rowToView < Me.xg.DataRows.Count Then
                    Me.xg.DataRows(rowToView).BringIntoView()
                End If
                Exit Sub
            End If

            ErrCode = 10
            For Each dRow As DataRow In xg.DataRows
                ' No row can hold AQTERR here because any such row already exited above, so only
                ' encoded shortcuts are written.
                If dRow.Tag <> "" Then
                    ' Builds "NameA:codeA,NameB:codeB," with a trailing comma after each entry.
                    sb.Append(dRow.Cells("Name").Value & ":" & dRow.Tag.ToString & ",")
                End If
            Next

            ErrCode = 11

            shortcutDef = sb.ToString

            ErrCode = 12
            ' Saved first, then applied to the live menus with the same string.
            Save_Setting("Menu", menuname, shortcutDef, False, False, False)

            ErrCode = 13
            ApplyMenuShortCutKeys(tsCol, shortcutDef, True)

            ErrCode = 14
            Me.Close()
        Catch ex As Exception
            Dim operation As String = "dbaShortcutKeys > btnOK_Click: " & "ErrCode = " & ErrCode.ToString & " - "
            Dim errmsg As String = ex.Message
            Dim extra_msg As String = ""
            err_msg_simple(operation, errmsg, extra_msg)
        End Try

    End Sub

    Private Sub xg_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentCellChanged
        ' Skips selection handling while rows are still being added.
        If GridLoading Then Exit Sub
        gridsel.StartSel()
    End Sub
    ''' <summary>
    ''' Compares every tagged row with every other row, which is quadratic in the row count. Rows
    ''' with equal codes are both coloured yellow, each pair is found from both sides, and a row is
    ''' never matched with itself because indexes are compared.
    ''' </summary>
    Private Function CheckForMatch() As Boolean
        Dim findKey As String, nextKey As String
        Dim match As Boolean = False
        Dim fRow As DataRow, nRow As DataRow
        Try
            For Each fRow In xg.DataRows
                If Not fRow.Tag Is Nothing Then
                    If fRow.Tag.ToString <> AQTERR And fRow.Tag.ToString <> "" Then
                        findKey = fRow.Tag
                        For Each nRow In xg.DataRows
                            If Not nRow.Tag Is Nothing Then
                                If nRow.Tag <> AQTERR And fRow.Tag.ToString <> "" Then
                                    nextKey = nRow.Tag

                                    If findKey = nextKey And Not (fRow.Index = nRow.Index) Then
                                        If rowToView = -1 Then rowToView = fRow.Index
                                        fRow.BackColor = Color.Yellow
                                        nRow.BackColor = Color.Yellow
                                        match = True

                                    End If
                                End If
                            End If

                        Next
                    End If

                End If
            Next
            ' Returns False on error, so a failed check does not block saving.
            CheckForMatch = match
        Catch ex As Exception
            Dim operation As String = "dbaShortcutKeys > CheckShortcuts: "
            Dim errmsg As String = ex.Message
            Dim extra_msg As String = ""
            err_msg_simple(operation, errmsg, extra_msg)
            CheckForMatch = False
        End Try
    End Function

    Private Sub btnRevert_Click(sender As Object, e As EventArgs) Handles btnRevert.Click
        Dim key As String = ""
        Dim sect As String = ""
        Try
            key = "Zalvitra"
            sect = "Menu"
            ' Removes the saved shortcut setting for this menu; the menus keep their current keys
            ' until the window is opened again, as the message says.
            Delete_Setting(key, sect, menuname, False)
            MessageBox.Show("Changes will come into effect the next time the window is opened")
            Me.Close()
        Catch ex As Exception
            Dim operation As String = "dbaShortcutKeys > btnRevert_Click: "
            Dim errmsg As String = ex.Message
            Dim extra_msg As String = ""
            err_msg_simple(operation, errmsg, extra_msg)
        End Try
    End Sub
End Class
