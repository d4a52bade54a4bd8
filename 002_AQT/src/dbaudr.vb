' Lets a user view and edit the user-defined relationships of an AQTDatabase, kept in the file
' named by db.udr_filename. Each relationship joins a from table to a to table on paired column
' lists. Load builds the grid and fills it from that file with the change handler detached. After
' that, cell edits, sorting and the Add, Edit and Delete buttons all set comok.Enabled, which
' doubles as the unsaved-changes flag. The "..." button in the table and column cells opens either
' the table picker (get_table) or the join editor (get_joins), which sends a row through an aqtQB
' and the dbajoin dialog. Saving rewrites the whole file from the grid and clears the flag only
' when the write succeeds.
Option Strict Off
Option Explicit On
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Friend Class dbaudr
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Database whose relationship file is loaded and saved; it must be set before the form loads,
    ''' because Load reads db.name and db.udr_filename.
    ''' </summary>
    Public db As AQTDatabase
    ''' <summary>
    ''' Copied to comadd.Enabled at the end of Load, so it decides whether new rows can be added.
    ''' </summary>
    Public addmode As Boolean
    ''' <summary>
    ''' Preset into From Table of each added row; when not empty, Add skips the From picker and
    ''' names this table in the To picker caption.
    ''' </summary>
    Public Tname As String

    ''' <summary>
    ''' When True, get_table returns at once, so the pickers never open, and Load sets columns 1, 2
    ''' and 11 to ReadOnly False.
    ''' </summary>
    Public called_from_dbagui As Boolean
	
	Private Sub get_joins(ByRef rowno As Integer)
        On Error GoTo get_joins_err
        Dim j As Short
        Dim fboxw(20), tboxw(20) As String
        Dim G As DataRow
        ' Cells used below: 1/2 from/to table, 3/4 comma lists of column names, 5 pair count, 6
        ' join type, 12/13 column functions, 14 join operator.
        G = xgJoins.DataRows(rowno)

        Dim fromTab, toTab As String
        fromTab = G.Cells(1).Value
        toTab = G.Cells(2).Value
        If fromTab = "" Or toTab = "" Then
            MsgBox("Select the table names first")
            Exit Sub
        End If

        Dim QB As New aqtQB
        Dim QJ As New QJoin

        Dim t1 As QTab
        ' Both tables go into a fresh aqtQB, so the dialog edits a throwaway query holding only
        ' this one join; a table not found in db stops here with a message.
        t1 = QB.AddTable(db, fromTab, True)
        If t1 Is Nothing Then
            MsgBox("Cannot find table " & fromTab)
            Exit Sub
        Else
            t1.Correl = ""
            QJ.Table1 = t1
        End If

        Dim t2 As QTab
        t2 = QB.AddTable(db, toTab, True)
        If t2 Is Nothing Then
            MsgBox("Cannot find table " & toTab)
            Exit Sub
        Else
            t2.Correl = ""
            QJ.Table2 = t2
        End If

        Dim outval As String

        ' Both lists are split into arrays sized 20, and the loop runs to the count returned by
        ' the To split. For example, From "a,b,c" with To "x,y" gives two pairs, (a,x) and (b,y).
        j = splitup_line_simple(G.Cells(3).Value, ",", 20, fboxw, True, False, True, True, "", True, False, False)
        j = splitup_line_simple(G.Cells(4).Value, ",", 20, tboxw, True, False, True, True, "", True, False, False)
        For n As Short = 1 To j
            Dim c1, c2 As String
            c1 = removechar(fboxw(n), """", False)
            c2 = removechar(tboxw(n), """", False)
            ' Surrounding double quotes are stripped first, and a pair where either side ends up
            ' empty is skipped.
            If c1 <> "" And c2 <> "" Then
                Dim jc As QJoinCol = QJ.AddJoinCol
                jc.TabCol1 = t1.FindCol(c1)
                jc.TabCol2 = t2.FindCol(c2)
                jc.Func1 = G.Cells(12).Value
                jc.Func2 = G.Cells(13).Value
                ' A name that does not match a real column of its table is kept as function text,
                ' so an expression in the list survives the round trip through the dialog.
                If jc.TabCol1 Is Nothing AndAlso jc.Func1 = "" Then jc.Func1 = c1 'fixes previous error
                If jc.TabCol2 Is Nothing AndAlso jc.Func2 = "" Then jc.Func2 = c2
                jc.JoinOp = G.Cells(14).Value
            End If
        Next
        ' The join is only registered with the builder when at least one pair was built, and the
        ' dialog mode differs between the two cases.
        If QJ.JoinCols.Count > 0 Then
            QB.AddJoin(QJ)
            dbajoin.joinmode = "m"
        Else
            dbajoin.joinmode = "a"
        End If

        QJ.jointype = G.Cells(6).Value
        dbajoin.fgui = Nothing
        dbajoin.passjoin = QJ
        dbajoin.QB = QB
        dbajoin.db = db
        dbajoin.passtabfrom = t1
        dbajoin.passtabto = t2
        dbajoin.ShowDialog()

        ' A cancelled dialog leaves the row untouched.
        If dbajoin_return = False Then Exit Sub

        If QB.QJoins.Count < 1 Then Exit Sub
        ' The builder's join collection is 1-based; only its first join is read back.
        QJ = QB.QJoins(1)
        If QJ Is Nothing Then Exit Sub

        Dim cnt As Short = QJ.JoinCols.Count
        For n As Short = 1 To cnt
            Dim JC As QJoinCol = QJ.JoinCols(n)
            ' Each side is written back as the matched column name, or as the function text when
            ' no column matched, so the lists keep the same order as the join columns.
            If Not JC.TabCol1 Is Nothing Then fboxw(n) = JC.TabCol1.Colname Else fboxw(n) = JC.Func1
            If Not JC.TabCol2 Is Nothing Then tboxw(n) = JC.TabCol2.Colname Else tboxw(n) = JC.Func2
        Next

        outval = delimited_list(fboxw, ",", cnt, True)
        ' While the cell is in edit mode the editor's text box (Controls(0)) is what gets
        ' committed, so the new value is written there rather than to the cell.
        If G.Cells(3).IsBeingEdited Then
            CType(G.Cells(3).CellEditorControl.Controls(0), Xceed.Editors.TextBoxArea).Text = outval
        Else
            G.Cells(3).Value = outval
        End If

        outval = delimited_list(tboxw, ",", cnt, True)
        If G.Cells(4).IsBeingEdited Then
            CType(G.Cells(4).CellEditorControl.Controls(0), Xceed.Editors.TextBoxArea).Text = outval
        Else
            G.Cells(4).Value = outval
        End If

        ' Num Cols is set to the number of join columns returned, since both lists were rebuilt to
        ' that same length.
        G.Cells(5).Value = cnt.ToString
        G.Cells(6).Value = QJ.jointype
        comok.Enabled = True
        resize_grid_xg(xgJoins, 2)
        Exit Sub
get_joins_err:
        Dim msg As String
        msg = "get_joins"
        err_msg_simple(msg, Err.Description, "")
    End Sub
    Private Sub get_table(ByVal c As Xceed.Grid.Cell, Optional ByRef tabname As String = "")
        If called_from_dbagui Then Exit Sub
        ' Picker options are passed through module-level dbanewtab_ variables before the modal
        ' dialog opens, and its result comes back the same way.
        dbanewtab_tabonly = True
        dbanewtab_schemaonly = False
        dbanewtab_comfrom = "S"
        dbanewtab.db = db
        dbanewtab.dbg = db.db_group
        dbanewtab.title = "Select Table"
        If Len(tabname) > 0 Then dbanewtab.title += " to join to " & tabname
        dbanewtab.showdblist = False
        dbanewtab.allow_diffdb = False
        dbanewtab.showcopy = False

        dbanewtab_type = ""
        dbanewtab.ShowDialog()

        ' An empty dbanewtab_tabname means nothing was picked, and the cell is left as it was;
        ' otherwise the quoted form of the name is stored.
        If Len(dbanewtab_tabname) > 0 Then
            If c.IsBeingEdited Then
                CType(c.CellEditorControl.Controls(0), Xceed.Editors.TextBoxArea).Text = dbanewtab_tabname_quoted
            Else
                c.Value = dbanewtab_tabname_quoted
            End If
        End If
    End Sub
    Private Function get_tablist(ByRef rowno As Integer) As String
        get_tablist = xgJoins.DataRows(rowno).Cells(1).Value & Chr(1) & "" & Chr(1) & 1 & Chr(1) & xgJoins.DataRows(rowno).Cells(2).Value & Chr(1) & "" & Chr(1) & 2
    End Function
    Private Sub load_udrs(ByRef do_resize As Boolean)
        Dim U As udr_type
        U = New udr_type
        Dim j As Short
        Dim udrlist_files As Short
        On Error GoTo load_udrs_err

        ' j numbers the loaded rows from 0 and is stored in each row's Tag, whereas rows added by
        ' the user get the Tag "*".
        j = 0

        udrlist_files = udr_code.udr_open(db)
        Grid_Add_Numbers(xgJoins)
        ' The change handler is detached while rows are filled, so loading neither marks the form
        ' dirty nor recomputes Num Cols; both the normal and the error path attach it again.
        RemoveHandler dataRowTemplate1.CellValueChanged, AddressOf dataRowTemplate1_CellValueChanged
        ' udr_read_one fills U with the next relationship and returns True to end the loop.
        Do Until udr_code.udr_read_one(db, udrlist_files, U)
            Dim tempcs, tempct As String
            Dim n As Short
            Dim New_Row As DataRow
            tempcs = "" : tempct = ""
            For n = 1 To U.numcols
                If n > 1 Then
                    tempcs = tempcs & ","
                    tempct = tempct & ","
                End If
                ' Each column name passes through add_delim before the names are joined with
                ' commas, giving the text that get_joins and udr_write_from_grid split again.
                tempcs = tempcs & add_delim(U.colsfrom(n), ",")
                tempct = tempct & add_delim(U.colsto(n), ",")
            Next n
            'Fill.Grid with UDR Stuff
            New_Row = xgJoins.DataRows.AddNew()
            New_Row.Cells(0).Value = U.udralias
            New_Row.Cells(1).Value = U.tabfrom
            New_Row.Cells(2).Value = U.tabto
            New_Row.Cells(3).Value = tempcs
            New_Row.Cells(4).Value = tempct
            New_Row.Cells(5).Value = U.numcols.ToString
            New_Row.Cells(6).Value = U.jtype
            New_Row.Cells(7).Value = U.database
            New_Row.Cells(8).Value = U.isfkjoin
            New_Row.Cells(9).Value = U.Desc
            New_Row.Cells(10).Value = U.ignore_schema
            New_Row.Cells(11).Value = U.joinwhere
            ' The per-column functions and operators are flattened into single strings for cells
            ' 12 to 14; on save, setvalues turns them back into arrays.
            New_Row.Cells(12).Value = U.flatten_array(U.colsfromfunc)
            New_Row.Cells(13).Value = U.flatten_array(U.colstofunc)
            New_Row.Cells(14).Value = U.flatten_array(U.joinoperator)
            New_Row.Tag = j
            New_Row.EndEdit()
            New_Row = Nothing
            j += 1

        Loop
        If do_resize Then resize_grid_xg(xgJoins, 2)
        xgJoins.RowSelectorPane.Visible = True
        AddHandler dataRowTemplate1.CellValueChanged, AddressOf dataRowTemplate1_CellValueChanged
        Exit Sub
load_udrs_err:
        Dim msg As String
        msg = "load_udrs"
        err_msg_simple(msg, Err.Description, "")
        ' The relationship file is closed here only if udr_open returned a nonzero handle.
        If udrlist_files <> 0 Then FileClose(udrlist_files)
        AddHandler dataRowTemplate1.CellValueChanged, AddressOf dataRowTemplate1_CellValueChanged
    End Sub
    ''' <summary>
    ''' Rewrites the whole relationship file in Output mode from the grid, in grid order. Deleted
    ''' rows and rows missing a table or a column list disappear from the file. Returns False when
    ''' the file could not be written.
    ''' </summary>
    Private Function udr_write_from_grid() As Boolean
        Dim hfile As Short
        Dim j As Short
        Dim U As udr_type
        Dim s As String
        ' A single udr_type is reused for every row, and each field below is reassigned per row
        ' before ToString serialises it.
        U = New udr_type
        Dim i As Short
        On Error GoTo udr_write_err

        hfile = FreeFile()
        FileOpen(hfile, db.udr_filename, OpenMode.Output)
        For j = 0 To xgJoins.DataRows.Count - 1
            Dim G As DataRow = Me.xgJoins.DataRows(j)
            'only save if we have table_to, table_from, list of join columns , list of join from columns

            If G.Cells(1).Value <> "" And G.Cells(2).Value <> "" And G.Cells(3).Value <> "" And G.Cells(4).Value <> "" Then
                U.udralias = G.Cells(0).Value
                U.tabfrom = G.Cells(1).Value
                U.tabto = G.Cells(2).Value
                U.jtype = G.Cells(6).Value

                ' A blank join type is saved as "Inner", matching the default given to added rows.
                If U.jtype = "" Then U.jtype = "Inner"

                splitup_line(G.Cells(3).Value, ",", True, True)
                Dim cnt1 As Short
                cnt1 = words_count
                For i = 1 To cnt1
                    U.colsfrom(i) = words(i)
                Next i
                ' splitup_line leaves its result in the shared words and words_count, so each
                ' count must be read before the next split. numcols ends as the smaller count; for
                ' example, 3 from-columns and 2 to-columns give numcols 2.
                U.numcols = words_count
                splitup_line(G.Cells(4).Value, ",", True, True)
                Dim cnt2 As Short
                cnt2 = words_count
                For i = 1 To cnt2
                    U.colsto(i) = words(i)
                Next i
                U.numcols = minI(words_count, U.numcols)
                ' The database cell is only kept when db.dbsysowner is non-empty; otherwise an
                ' empty string is written.
                If Len(db.dbsysowner) > 0 Then
                    U.database = G.Cells(7).Value
                Else
                    U.database = ""
                End If
                U.isfkjoin = G.Cells(8).Value <> "0"
                ' Semicolons in the description are turned into commas, so the saved description
                ' never contains one.
                U.Desc = Replace(G.Cells(9).Value, ";", ",")
                U.ignore_schema = G.Cells(10).Value <> "0"
                U.joinwhere = clean_text2(G.Cells(11).Value, 0)
                U.setvalues(G.Cells(12).Value, U.colsfromfunc)
                U.setvalues(G.Cells(13).Value, U.colstofunc)
                U.setvalues(G.Cells(14).Value, U.joinoperator)
                s = U.ToString()
                PrintLine(hfile, s)
            End If
        Next j
        FileClose(hfile)
        Return True
udr_write_err:
        Dim msg As String
        msg = "udr_write"
        err_msg_simple(msg, Err.Description, "")
        ' On error the function returns its default False, so comok_Click leaves the unsaved flag
        ' set.
        If hfile <> 0 Then FileClose(hfile)
    End Function
    Private Sub comadd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comadd.Click
        On Error GoTo comadd_err
        Dim my_row As Xceed.Grid.DataRow
        Dim row_index As Integer

        my_row = xgJoins.DataRows.AddNew()
        ' The "*" Tag marks a row added in this session, whereas loaded rows carry their load
        ' index.
        my_row.Tag = "*"
        my_row.Cells(0).Value = ""
        my_row.Cells(1).Value = Tname
        my_row.Cells(6).Value = "Inner"
        ' The database defaults to the logon database only when db.dbsysowner is set, the same
        ' condition udr_write_from_grid uses to save the column.
        If Len(db.dbsysowner) > 0 Then
            my_row.Cells(7).Value = db.logon_database
        End If
        my_row.Cells(8).Value = False
        my_row.Cells(10).Value = False 'ignore schema
        my_row.EndEdit()
        my_row = Nothing
        With xgJoins.DataRows(xgJoins.DataRows.Count - 1)
            'fast add by letting user choose the table first
            If Tname = "" Then
                get_table(.Cells(1))
            End If
            If xgJoins.DataRows(xgJoins.DataRows.Count - 1).Cells(1).Value <> "" Then
                get_table(.Cells(2), Tname)
                If xgJoins.DataRows(xgJoins.DataRows.Count - 1).Cells(2).Value <> "" Then
                    row_index = xgJoins.DataRows.Count - 1
                    get_joins(row_index)
                    comok.Enabled = True
                End If
            End If
        End With
        Exit Sub
comadd_err:
        Dim msg As String
        msg = "comadd"
        err_msg_simple(msg, Err.Description, "")
    End Sub
    Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
        If comok.Enabled = True Then
            If MsgBox("You have unsaved changes. Do you want to save these before exiting?", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Choosing Yes saves through comok_Click, but the form closes afterwards whether
                ' or not the write succeeded.
                comok_Click(comok, New System.EventArgs())
            End If
        End If
        Me.Close()
    End Sub
    Private Sub comdelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdelete.Click
        On Error Resume Next

        If xgJoins.CurrentRow Is Nothing Then Exit Sub
        If Not TypeOf xgJoins.CurrentRow Is DataRow Then Exit Sub
        ' Only data rows can be removed; the file changes only when the grid is saved with OK.
        xgJoins.DataRows.Remove(xgJoins.CurrentRow)
        comok.Enabled = True
    End Sub

    Private Sub comedit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comedit.Click
        On Error GoTo comedit_click_err
        Dim rowno As Integer
        If xgJoins.DataRows.Count = 0 Then Exit Sub
        If xgJoins.CurrentRow Is Nothing Then Exit Sub
        ' The grid row's index is what get_joins uses to find the row again through DataRows.
        rowno = xgJoins.DataRows.IndexOf(xgJoins.CurrentRow)
        get_joins(rowno)
        comok.Enabled = True
        Exit Sub
comedit_click_err:
        Dim msg As String
        msg = "comedit"
        err_msg_simple(msg, Err.Description, "")
    End Sub

    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
        show_help((209), Me)
    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        ' Writing the file is the only way the unsaved flag gets cleared.
        If Not udr_write_from_grid() Then Exit Sub
        Me.comok.Enabled = False
    End Sub

    Private Sub dbaudr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo userjoin_load_err

        initialise_form(Me, False)

        Me.Text = "User Defined Relationships for database " & db.name & " (" & db.udr_filename & ")"
        lblmsg.Text = "You can use this window to define relationships between your tables and views. This is used by:" & vbCrLf & "a) the GUI Query Builder. These become Known Relationships and can be added to your query with the Add all Related Tables button" & vbCrLf & "b) the Link to Related Tables function of the Data Display window"
        xgJoins.DataRows.Clear()
        xgJoins.Columns.Clear()
        grid_setup_xg(xgJoins, True, True, "simple")
        ' Column order here fixes the cell indices used throughout the form, for example 3/4 for
        ' the column lists and 11 for Where.
        grid_setcols_xg(xgJoins, "Alias,From Table,To Table,From Cols,To Cols,Num Cols,Join Type,Database,FK Join?,Description,Generic?,Where,From Cols Func,To Cols Func, Join Op", "", False, "s,s,s,s,s,s,s,s,b,s,b,s,s,s,s", "t,t,t,t,t,f,t,f,t,t,t,t,t,t,t", "f,f,f,f,f,f,f,f,f,f,f,f,f,f,f", True, "", False, "")
        Dim bt As New Button()
        With bt
            .Visible = False
            .Text = "..."
            .Width = 20
            .BackColor = Color.LightGray
        End With
        ' One text box with a hidden "..." button is the template for the editors and viewers of
        ' columns 1 to 4. The button is its second child control, which ActivatingControl depends
        ' on.
        Dim tb As New Xceed.Editors.WinTextBox(Xceed.Editors.EnhancedBorderStyle.[Default])
        tb.Controls.Add(bt)
        xgJoins.Columns(1).CellEditorManager = New Xceed.Grid.Editors.TextEditor(tb)
        xgJoins.Columns(2).CellEditorManager = New Xceed.Grid.Editors.TextEditor(tb)
        xgJoins.Columns(3).CellEditorManager = New Xceed.Grid.Editors.TextEditor(tb)
        xgJoins.Columns(4).CellEditorManager = New Xceed.Grid.Editors.TextEditor(tb)
        AddHandler xgJoins.Columns(1).CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
        AddHandler xgJoins.Columns(2).CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
        AddHandler xgJoins.Columns(3).CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
        AddHandler xgJoins.Columns(4).CellEditorManager.ActivatingControl, AddressOf CellEditorManager_ActivatingControl
        xgJoins.Columns(1).CellViewerManager = New Xceed.Grid.Viewers.TextViewer(tb)
        xgJoins.Columns(2).CellViewerManager = New Xceed.Grid.Viewers.TextViewer(tb)
        xgJoins.Columns(3).CellViewerManager = New Xceed.Grid.Viewers.TextViewer(tb)
        xgJoins.Columns(4).CellViewerManager = New Xceed.Grid.Viewers.TextViewer(tb)
        Dim comboboxeditor As New Xceed.Grid.Editors.ComboBoxEditor()
        comboboxeditor.Items.Add("Inner")
        comboboxeditor.Items.Add("Left")
        comboboxeditor.Items.Add("Right")
        comboboxeditor.Items.Add("Full")
        xgJoins.Columns("Join Type").CellEditorManager = comboboxeditor
        CType(comboboxeditor.TemplateControl, Xceed.Editors.WinTextBox).DropDownSize = New System.Drawing.Size(100, 150)
        If called_from_dbagui Then
            xgJoins.Columns(1).ReadOnly = False
            xgJoins.Columns(2).ReadOnly = False
            xgJoins.Columns(11).ReadOnly = False
        End If
        ' Rows are loaded only after the editors are in place, and comok is cleared afterwards, so
        ' a freshly opened form counts as unchanged.
        load_udrs(True)

        comadd.Enabled = addmode ' only enabled in db admin mode
        comok.Enabled = False

        Exit Sub
userjoin_load_err:
        Dim msg As String
        msg = "Form_Load"
        err_msg_simple(msg, Err.Description, "")
    End Sub

    Private Sub CellEditorManager_ActivatingControl(ByVal sender As Object, ByVal e As Xceed.Grid.Editors.CellEditorEventArgs)
        CType(CType(e.Control, Xceed.Editors.WinTextBox).Controls(1), System.Windows.Forms.Button).Visible = True
        ' The click handler is removed before being added, so activating the editor again never
        ' attaches it twice and one click runs the picker only once.
        RemoveHandler CType(CType(e.Control, Xceed.Editors.WinTextBox).Controls(1), System.Windows.Forms.Button).Click, AddressOf xgjoins_ButtonClick
        AddHandler CType(CType(e.Control, Xceed.Editors.WinTextBox).Controls(1), System.Windows.Forms.Button).Click, AddressOf xgjoins_ButtonClick
    End Sub

    Private Sub dbaudr_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
    End Sub

    Private Sub xgJoins_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgJoins.Sorted
        ' Sorting marks the form changed because the file is rewritten in grid order.
        Me.comok.Enabled = True
    End Sub
    Private Sub dataRowTemplate1_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.CellValueChanged
        'this routine is called whenever any row is changed. If the columns on which we care have been edited
        'then we need to update the row length field ourselves as there is no way of picking it up when the user leaves the row
        On Error GoTo err_handler
        Me.comok.Enabled = True
        If xgJoins.CurrentColumn Is Nothing Then Exit Sub
        If xgJoins.CurrentRow Is Nothing Then Exit Sub
        Dim col_index As Integer = xgJoins.Columns.IndexOf(xgJoins.CurrentColumn)
        Dim row_index As Integer = xgJoins.DataRows.IndexOf(xgJoins.CurrentRow)
        ' Only edits to the From or To column lists recompute Num Cols, as the smaller of the two
        ' word counts; for example, "a,b,c" and "x,y" give 2.
        If col_index = 3 Or col_index = 4 Then
            Dim strlist As String
            Dim cnt1 As Short
            strlist = xgJoins.DataRows(row_index).Cells(3).Value
            splitup_line(strlist, ",", True, True)
            cnt1 = words_count
            strlist = xgJoins.DataRows(row_index).Cells(4).Value
            splitup_line(strlist, ",", True, True)
            xgJoins.DataRows(row_index).Cells(5).Value = minI(cnt1, words_count).ToString
        End If
        Exit Sub
err_handler:
        Dim msg As String
        msg = "sgae"
        err_msg_simple(msg, Err.Description, "")
    End Sub

    Private Sub xgjoins_ButtonClick(ByVal sender As System.Object, ByVal e As EventArgs)
        On Error GoTo tgjoins_ButtonClick_err
        If xgJoins.CurrentCell Is Nothing Then Exit Sub
        Dim row_index As Integer
        Dim c As Cell = xgJoins.CurrentCell
        row_index = xgJoins.DataRows.IndexOf(xgJoins.CurrentRow)
        ' The button's action depends on the current cell's column: 1 and 2 pick a table, the To
        ' picker naming the From table in its caption; 3 and 4 open the join editor for the row.
        Select Case c.ParentColumn.Index
            Case 1
                get_table(c)
            Case 2
                get_table(c, xgJoins.DataRows(row_index).Cells(1).Value)
            Case 3, 4
                get_joins(row_index)
            Case 11
                ' The Where text goes to the detail dialog through the shared txtdetail variable,
                ' and whatever it holds after the dialog closes is written back.
                txtdetail = c.Value
                dbatxtdetail.ShowDialog()
                c.Value = txtdetail
            Case Else
                ' ignore
        End Select
        Exit Sub
tgjoins_ButtonClick_err:
        Dim msg As String
        msg = "sgbc"
        err_msg_simple(msg, Err.Description, "")
    End Sub

    Private Sub xgJoins_CurrentRowChanged(sender As Object, e As EventArgs) Handles xgJoins.CurrentRowChanged
        ' Edit only becomes available once a row has been made current.
        comedit.Enabled = True
    End Sub

End Class
