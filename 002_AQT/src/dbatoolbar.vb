' Lets the user customize one toolbar's button list and caption mode, plus the toolbar drawing
' style shared by all open forms. On load the comma-separated toollist is parsed into grid rows,
' each with a zero-based index column that records its position. Adding separators and moving rows
' only rewrite that column. On OK the grid is read in index order to rebuild toollist, which is
' saved under toolbar_id, or the stored entry is deleted when list and caption mode both equal
' their defaults. The chosen style letter is then saved and applied to the tool strips of open
' forms.
Imports VB = Microsoft.VisualBasic

Friend Class dbatoolbar
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Comma-separated toolbar entries, read by populate_grid_xg and rebuilt by comok_Click in
    ''' index order.
    ''' </summary>
    Public toollist As String
    ''' <summary>
    ''' comok_Click compares toollist and ShowCaptions with these two defaults to choose between
    ''' deleting and saving the stored setting.
    ''' </summary>
    Public default_toollist As String
    Public default_showcaption As Short
    ''' <summary>
    ''' Caption mode, taken from the Tag of whichever caption option button becomes checked.
    ''' </summary>
    Public ShowCaptions As Short

    ''' <summary>
    ''' Key under the Toolbars settings section, also passed to toolbar_info to look up captions and
    ''' descriptions.
    ''' </summary>
    Public toolbar_id As String
    Public changed_style_option As Boolean
    Dim gridsel As GridSelection
    ''' <summary>
    ''' True while Load fills the grid, so xg_CurrentCellChanged does not reach gridsel before it is
    ''' created.
    ''' </summary>
    Dim gridLoading As Boolean

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        Me.Close()
    End Sub
    Private Sub comdef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdef.Click
        ' Only the list returns to its default; the caption and style buttons keep their current
        ' choice. Rows are cleared first because populate_grid_xg appends rows.
        toollist = default_toollist
        xg.DataRows.Clear()
        Call populate_grid_xg()
    End Sub
    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
        Dim hlpno As Integer
        hlpno = 96
        show_help(hlpno, Me)
    End Sub
    Private Sub dbatoolbar_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try
            ' Set before populate_grid_xg moves the current cell, which raises the cell-change
            ' handler.
            gridLoading = True
            initialise_form(Me, False)
            grid_setup_xg(xg, True, True, "simple")
            grid_setcols_xg(xg, "Show?,Icon,Type,Caption,Description,Key,Vis,Right Align?,index", "40,40,10,10,190,10,10,40", False, "b,p,s,s,s,s,b,b,i", "t,t,f,f,t,f,f,t,f", "f,t,f,f,t,f,f,f,f ", True, "", False, "")
            xg.SingleClickEdit = True
            xg.RowSelectorPane.Visible = True
            ColumnManagerRow1.AllowSort = False
            ' The Show? column is edited as a checkbox, and SingleClickEdit lets one click toggle
            ' it.
            Dim e As New Xceed.Grid.Editors.CheckBoxEditor
            xg.Columns("Show?").CellEditorManager = e

            ' Style letters: o checks Office, c checks Classic, x checks XP; any other value
            ' leaves all three unchecked.
            Select Case opt_use_xp_toolbar
                Case "o"
                    Me.rbOffice.Checked = True
                Case "c"
                    Me.rbClassic.Checked = True
                Case "x"
                    Me.rbXP.Checked = True
            End Select

            '       Initialize the options with the current captions setting

            Select Case ShowCaptions
                Case 0
                    Me._optcap_0.Checked = True
                Case 1
                    Me._optcap_1.Checked = True
                Case 2
                    Me._optcap_3.Checked = True
                Case 3
                    Me._optcap_2.Checked = True
            End Select
            Call populate_grid_xg()

            gridLoading = False
            ' Selection tracking is created only after the grid is filled and gridLoading is
            ' cleared.
            gridsel = New GridSelection(False)
            gridsel.SetGrid(xg)
            gridsel.StartSel()
        Catch ex As Exception
            err_msg_simple("dbatoolbar > load: ", ex.Message, "")

        End Try
    End Sub

    Private Sub populate_grid_xg()
        Dim canmod As Boolean
        Dim align As Boolean
        Dim show As Boolean
        Dim rightalign As Boolean
        On Error GoTo err_hand
        Dim mnuitem As String = ""
        Dim icon As String = ""
        Dim desc As String = ""
        Dim caption As String = ""
        Dim mnuarr(100) As String

        ' mnuarr is filled from index 1, which matches the 1-based loops below.
        words_count = splitup_line_simple(toollist, ",", 50, mnuarr, True, False, False, False, "", False, False, False)

        For i = 1 To words_count
            If words(i) = "" Then
                words(i) = "s"
            End If
        Next

        For i = 1 To words_count
            Dim r As Xceed.Grid.DataRow = xg.DataRows.AddNew()

            ' split info up 

            Call toolbar_split_line(mnuarr(i), mnuitem, icon, canmod, show, align, rightalign)
            r.Cells(0).Value = canmod      '   shown?
            ' An align flag forces the row to be shown and locks its checkbox, which comok_Click
            ' later writes as canmod 2.
            If align Then
                r.Cells(0).Value = True
                r.Cells(0).ReadOnly = True
            End If

            '   icon

            If icon = "" Or icon = "s" Then
                r.Cells(1).Value = Nothing
                desc = "(separator)"
                caption = ""
            ElseIf Microsoft.VisualBasic.Left(icon, 3) = "mon" Then
                r.Cells(1).Value = New System.Drawing.Bitmap(dbamdi.imglAQT.Images("sysmon"))
                desc = "Monitor"
                caption = ""
                r.Cells(0).ReadOnly = True
            Else

                '       display icon

                If Not dbamdi.imglAQT.Images(icon) Is Nothing Then
                    r.Cells(1).Value = New System.Drawing.Bitmap(dbamdi.imglAQT.Images(icon))
                End If
                toolbar_info(toolbar_id, icon, desc, caption)
            End If

            r.Cells(2).Value = mnuitem ' menu item
            r.Cells(3).Value = caption  ' caption
            r.Cells(4).Value = desc     ' description
            r.Cells(5).Value = icon     ' key
            r.Cells(6).Value = show     '   shown?
            r.Cells(7).Value = rightalign
            ' Zero-based original position, e.g. the third entry gets 2. comok_Click writes
            ' entries in ascending order of this value.
            r.Cells("index").Value = i - 1
            r.EndEdit()
            r = Nothing
        Next

        ' Selecting the first cell gives comadd_Click and the move buttons a current row to work
        ' from.
        If Not xg Is Nothing And xg.DataRows.Count > 0 Then
            xg.CurrentCell = xg.DataRows(0).Cells(0)
        End If
        Exit Sub
err_hand:
        err_msg_simple("populate_grid_xg", Err.Description, "")
    End Sub

    Private Sub optcap_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optcap_3.CheckedChanged, _optcap_2.CheckedChanged, _optcap_1.CheckedChanged, _optcap_0.CheckedChanged
        '   Get the option number and set the caption setting

        Try
            ' Both the button being unchecked and the one being checked raise this event; only the
            ' checked one updates ShowCaptions.
            If eventSender.Checked Then

                Dim Index As Short = CShort(Val(eventSender.tag))
                ShowCaptions = Index
            End If
        Catch ex As Exception
            err_msg_simple("dbatoolbar > optcap_CheckedChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub comok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comok.Click

        '   Go thru the grid, putting info into the toollist string

        Dim row As Integer
        On Error GoTo err_handler
        toollist = ""

        ' The loop below does not depend on display order, because it finds each row by searching
        ' for index value i, so entries come out 0, 1, 2 ... whatever the sort.
        xg.Columns("index").SortDirection = Xceed.Grid.SortDirection.Ascending
        For i As Short = 0 To xg.DataRows.Count - 1
            Dim r As Integer
            For r = 0 To xg.DataRows.Count - 1
                If xg.DataRows(r).Cells("index").Value = i Then
                    row = xg.DataRows.IndexOf(xg.DataRows(r))
                    Exit For
                End If
            Next

            Dim newentry As String
            ' An unchecked separator is dropped along with its comma. A shown, right-aligned
            ' separator is written as ":s:1:1:1". Any other shown separator is written as an empty
            ' entry, which populate_grid_xg reads back as a separator.
            If xg.DataRows(row).Cells(2).Value = "s" Then
                newentry = ""
                If xg.DataRows(row).Cells(0).Value = 0 Then
                    GoTo nextone
                End If
                If xg.DataRows(row).Cells(7).Value Then
                    newentry = ":s:1:1:1"
                End If
            Else

                '   Go thru each entry and create a string for it

                Dim lettersymbol As String
                Dim menuname As String
                Dim canmod As Short  '   0 = unchecked, 1=checked, 2=readonly
                Dim visible As Short
                Dim leftprecede As Short
                Dim line As String
                lettersymbol = CStr(xg.DataRows(row).Cells(5).Value)
                menuname = CStr(xg.DataRows(row).Cells(2).Value)

                If CBool(xg.DataRows(row).Cells(0).Value) Then
                    canmod = 1
                Else
                    canmod = 0
                End If
                If xg.DataRows(row).Cells(0).ReadOnly Then
                    canmod = 2
                End If

                If CBool(xg.DataRows(row).Cells(6).Value) Then
                    visible = 1
                Else
                    visible = 0
                End If

                If CBool(xg.DataRows(row).Cells(7).Value) Then
                    leftprecede = 1
                Else
                    leftprecede = 0
                End If

                ' Fields are added right to left, and a default is dropped until some non-default
                ' field follows it (leftprecede 0, visible 1, canmod 1, menuname "d"). E.g. key x,
                ' menu d, locked (2), visible, not right-aligned gives "x:d:2". The same row
                ' unlocked but right-aligned gives "x:d:1:1:1", and all defaults give just "x".
                line = ""
                If leftprecede <> 0 Then line = ":" & leftprecede
                If visible <> 1 Or line <> "" Then line = ":" & visible & line
                If canmod <> 1 Or line <> "" Then line = ":" & canmod & line
                If menuname <> "d" Or line <> "" Then line = ":" & menuname & line

                newentry = lettersymbol & line
            End If

            ' A comma follows each written entry except the one with the last index.
            toollist = toollist & newentry & (IIf(i < xg.DataRows.Count - 1, ",", ""))
nextone:

        Next i


        ' On a match with both defaults the stored entry is removed. Resume Next lets the delete
        ' pass when no entry exists, and it stays in force for the rest of this method, so later
        ' errors no longer reach err_handler.
        If toollist = default_toollist And ShowCaptions = default_showcaption Then
            On Error Resume Next
            DeleteSetting("Zalvitra", "Toolbars", toolbar_id)
        Else
            ' Stored as three semicolon-separated parts: the list, the caption mode and aqtver.
            Save_Setting("Toolbars", toolbar_id, toollist & ";" & ShowCaptions & ";" & aqtver, False, False, False)

        End If

        If rbClassic.Checked Then
            opt_use_xp_toolbar = "c"
        ElseIf rbOffice.Checked Then
            opt_use_xp_toolbar = "o"
        ElseIf rbXP.Checked Then
            opt_use_xp_toolbar = "x"
        End If

        ' The style letter is saved on its own and applies to all toolbars, not only to
        ' toolbar_id.
        Call Save_Setting("Toolbars", "XPStyle", opt_use_xp_toolbar, False, False, False)

        Dim frm As Form
        ' Only direct child controls of each form are checked, and a MenuStrip is itself a
        ' ToolStrip. Deeper strips on dbatab and admsing are restyled by name below.
        For Each frm In My.Application.OpenForms
            Dim c As Control
            For Each c In frm.Controls
                If TypeOf c Is ToolStrip Or TypeOf c Is MenuStrip Then
                    SetToolStipStyle(c)
                End If


            Next c

            If frm.Name = "dbatab" Then
                With CType(frm, dbatab)
                    If Not .tsadmin Is Nothing Then
                        SetToolStipStyle(.tsadmin)
                        init_context_menu(CType(frm, dbatab).menObjTree)
                        init_context_menu(CType(frm, dbatab).menObjList)
                        init_context_menu(CType(frm, dbatab).menobjdet)
                        init_context_menu(CType(frm, dbatab).mentoolcustt)
                    End If
                    If Not .tsexp Is Nothing Then SetToolStipStyle(.tsexp)
                End With
            End If
            If frm.Name = "admsing" Then
                With CType(frm, admsing)
                    If Not .tsed Is Nothing Then SetToolStipStyle(.tsed)
                End With
            End If


        Next

        Me.Close()
        Exit Sub
err_handler:
        err_msg_simple("comok", Err.Description, "")

    End Sub

    Private Sub SetToolStipStyle(ByRef ts As ToolStrip)
        ' Setting RenderMode to System or Professional installs the matching standard renderer.
        ' For x, a professional renderer built on the Toolstrip_Colors color table is assigned.
        ' Any other letter leaves the strip unchanged.
        Select Case opt_use_xp_toolbar
            Case "c"

                ts.RenderMode = ToolStripRenderMode.System

            Case "o"
                ts.RenderMode = ToolStripRenderMode.Professional

            Case "x"
                ts.RenderMode = ToolStripRenderMode.ManagerRenderMode
                ts.Renderer = New ToolStripProfessionalRenderer(New Toolstrip_Colors())
        End Select
    End Sub
    Private Sub comadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comadd.Click
        Try
            '  grab the index of the current line
            Dim i As Integer
            Dim currentrow As Integer
            ' With no current row, IndexOf gives -1, the DataRows lookup throws, and the Catch
            ' reports it.
            currentrow = xg.DataRows.IndexOf(xg.CurrentRow)
            '   put whatever I insert in next
            Dim index As Integer = xg.DataRows(currentrow).Cells("index").Value

            ' increase index of things that will be after new separator
            ' then insert new line with index one less and set this as
            ' sort order

            For i = 0 To xg.DataRows.Count - 1
                ' E.g. when inserting at index 3, rows 3, 4 and 5 become 4, 5 and 6, and the new
                ' separator takes 3, which places it just above the current row.
                If xg.DataRows(i).Cells("index").Value >= index Then
                    xg.DataRows(i).Cells("index").Value = xg.DataRows(i).Cells("index").Value + 1
                End If
            Next

            Dim r As Xceed.Grid.DataRow = xg.DataRows.AddNew()
            ' New separators start shown, and the "s" in column 2 is what makes comok_Click treat
            ' the row as a separator.
            r.Cells(0).Value = True
            r.Cells(1).Value = Nothing
            r.Cells(2).Value = "s"
            r.Cells(3).Value = "(separator)"
            r.Cells(4).Value = "(separator)"
            r.Cells("index").Value = index
            Dim testpos As Integer = xg.DataRows.IndexOf(xg.DataRows(xg.DataRows.Count - 1))

            ' After sorting, the row's position is looked up again so the new separator becomes
            ' the current row.
            xg.Columns("index").SortDirection = Xceed.Grid.SortDirection.Ascending
            r.EndEdit()
            testpos = xg.DataRows.IndexOf(r)
            xg.CurrentRow = xg.DataRows(testpos)
            r = Nothing
        Catch ex As Exception
            err_msg_simple("dbatoolbar > comadd_Click: ", ex.Message, "")
        End Try
    End Sub

    Private Sub comup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comup.Click
        ' comok_Click writes entries by the index column, so that column is the one named for the
        ' reorder.
        xg_MoveRow(xg, True, "index", Nothing)
    End Sub

    Private Sub comdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdown.Click
        xg_MoveRow(xg, False, "index", Nothing)
    End Sub

   

    Private Sub xg_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xg.CurrentCellChanged

        On Error Resume Next

        ' Skipped during Load and on an empty grid, since gridsel exists only after Load fills the
        ' grid.
        If gridLoading = True Then Exit Sub

        If xg.DataRows.Count < 1 Then Exit Sub

        gridsel.StartSel()
    End Sub

End Class
