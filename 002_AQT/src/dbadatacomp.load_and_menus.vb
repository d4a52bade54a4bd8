' Load and menu handlers for a form that compares two row sources side by side, with the left
' results grid xg0 and the right results grid xg1. On load it applies the colour and window
' position and builds the grids. It points both sides at db1 in table mode and seeds
' datacomp_options from tname1 before load_options and check_ok fill the controls. It then wires
' scroll handlers that keep the two grids aligned by row index and by a one-column offset. The
' menu handlers serialize datacomp_options to and from files, copy, print and send grid text.
' Closing writes the controls back with set_options before the window position is saved.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports Xceed.Grid
Imports Xceed.Editors
Imports Microsoft.Win32.TaskScheduler
Imports System.IO
Imports System.Data

Partial Friend Class dbadatacomp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Setup order matters: the grids and tab visibility are prepared first, then the connections,
    ''' then datacomp_options, and only then does load_options push the options into the controls.
    ''' The scroll handlers are attached last, once the grids exist.
    ''' </summary>
    Private Sub dbadatacomp_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me, False)
            window_setpos_simple(Me, 3, 25, "DataCompare", False, False, 0, 0, 0, 0, False, False)
            ' Without the extended licence the row-count box is disabled.
            If Not ModLicense.IsLicensedExtended() Then
                Me.txtrows.Enabled = False
            End If
            Dim b As System.Drawing.Color = opt.backcolor(db(0))
            Me.BackColor = b
            Me.Frame1.BackColor = b
            Me.ss.BackColor = b
            running_compare = False
            Call setup_grids()
            LoadXLFileTypes()
            ' Running the tab handler directly makes grid visibility and menu enablement match the
            ' tab selected at start.
            ss_SelectedIndexChanged(Me.ss, New System.EventArgs())
            ' Both sides start on the same connection, db1, and in table mode.
            db(0) = db1
            db(1) = db1
            compare_source_is_table(0) = True
            compare_source_is_table(1) = True

            Call load_cmbdbs(Me.cmbdbs(0), db(0))
            Call load_cmbdbs(Me.cmbdbs(1), db(1))

            Call build_sendto()

            ' Both query boxes share the left box's tooltip, which txtquery_Enter also shows in
            ' the status bar.
            ToolTip1.SetToolTip(Me._txtquery_1, ToolTip1.GetToolTip(Me.txtquery(0)))

            ' When tname1 is empty, the stored options are left as they are.
            If tname1 = "" Then
            Else

                Me.txttable(0).Text = tname1
                ' If the table or database differs from the one stored, the saved key list, column
                ' list, right-side source and order-by masks are cleared so they are not applied
                ' to an unrelated table. For example, a stored table A in database X is reset when
                ' the form opens on table B or on database Y.
                If datacomp_options.table(0) <> tname1 Or datacomp_options.dbname(0) <> db(0).name Then
                    'clear stuff
                    datacomp_options.pklist(0) = ""
                    datacomp_options.cols(0) = ""
                    datacomp_options.table(1) = ""
                    datacomp_options.query(1) = ""
                    datacomp_options.dbname(1) = ""
                    datacomp_options.pklist(1) = ""
                    datacomp_options.comp_table(1) = True
                    datacomp_options.orderby_mask(0) = ""
                    datacomp_options.orderby_mask(1) = ""
                End If
                ' The left side is always recorded as a table source with an empty query.
                datacomp_options.table(0) = tname1
                datacomp_options.dbname(0) = db(0).name
                datacomp_options.query(0) = ""
                datacomp_options.comp_table(0) = True

            End If

            ' check_ok(False) is called after the controls are filled, so it validates the values
            ' just loaded.
            Call load_options(True)
            Call check_ok(False)

            ' The folder named by lobfiledir is created if it does not exist; purgelobs is called
            ' on close.
            Call Create_Dir_If_Doesnt_Exist(lobfiledir, True)

            ' These handlers are attached in code rather than with Handles.
            AddHandler xg0.FirstVisibleRowChanged, AddressOf xg0_FirstVisibleRowChanged
            AddHandler xg0.FirstVisibleColumnChanged, AddressOf xg0_FirstVisibleColumnChanged
            AddHandler xg1.FirstVisibleRowChanged, AddressOf xg1_FirstVisibleRowChanged
            AddHandler xg1.FirstVisibleColumnChanged, AddressOf xg1_FirstVisibleColumnChanged

        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > dbadatacomp_Load: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Scrolling the left grid vertically makes the row at the same index in xg1 the first visible
    ''' row. This relies on the two grids holding rows in matching order. Nothing is done while
    ''' changing_row_visibility is set, and any exception is swallowed.
    ''' </summary>
    Private Sub xg0_FirstVisibleRowChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If xg0.DataRows.Count < 1 Then Exit Sub
            If xg1.DataRows.Count < 0 Then Exit Sub

            If changing_row_visibility Then
            Else

                Dim drow As Xceed.Grid.DataRow = xg1.DataRows(CType(xg0.FirstVisibleRow, Xceed.Grid.DataRow).Index)
                ' A hidden row is not made the first visible row.
                If drow.Visible Then
                    xg1.FirstVisibleRow = drow

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' disable_scroll guards against ping-pong: setting xg1.FirstVisibleColumn fires
    ''' xg1_FirstVisibleColumnChanged, which would otherwise scroll xg0 back. The flag is reset
    ''' after the Try block, so an error does not leave it stuck at True.
    ''' </summary>
    Private Sub xg0_FirstVisibleColumnChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If disable_scroll = True Then Exit Sub
            disable_scroll = True
            If xg0.FirstVisibleColumn Is Nothing = False And xg1.FirstVisibleColumn Is Nothing = False Then
                ' xg0 column n maps to xg1 column n-1. For example, column 3 maps to column 2, and
                ' column 0 gives -1, which the range check rejects.
                Dim ix As Int16 = xg0.FirstVisibleColumn.Index - 1 'Since this this is an added column (not in the original df)
                If ix >= 0 And ix < xg1.Columns.Count Then
                    xg1.FirstVisibleColumn = xg1.Columns(ix)
                End If
            End If
        Catch ex As Exception
            Call err_msg_simple("datacomp_xg0_fvcc", Err, "")
        End Try
        disable_scroll = False


    End Sub

    ''' <summary>
    ''' This mirrors xg0_FirstVisibleRowChanged, scrolling xg0 to the row at the same index as xg1's
    ''' first visible row.
    ''' </summary>
    Private Sub xg1_FirstVisibleRowChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If xg0.DataRows.Count < 1 Then Exit Sub
            If xg1.DataRows.Count < 0 Then Exit Sub

            If changing_row_visibility Then
            Else

                Dim drow As Xceed.Grid.DataRow = xg0.DataRows(CType(xg1.FirstVisibleRow, Xceed.Grid.DataRow).Index)
                If drow.Visible Then
                    xg0.FirstVisibleRow = drow

                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This mirrors xg0_FirstVisibleColumnChanged and uses the same disable_scroll guard.
    ''' </summary>
    Private Sub xg1_FirstVisibleColumnChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If disable_scroll = True Then Exit Sub
            disable_scroll = True

            If xg1.FirstVisibleColumn Is Nothing = False And xg0.FirstVisibleColumn Is Nothing = False Then
                ' xg1 column n maps to xg0 column n+1. For example, column 2 maps to 3; a result
                ' equal to xg0.Columns.Count is rejected.
                Dim ix As Int16 = xg1.FirstVisibleColumn.Index + 1    'Since this this is an added column (not in the original df)
                If ix >= 0 And ix < xg0.Columns.Count Then
                    xg0.FirstVisibleColumn = xg0.Columns(ix)
                End If
            End If
        Catch ex As Exception
            Call err_msg_simple("datacomp_xg1_fvcc", Err, "")
        End Try
        disable_scroll = False


    End Sub

    ''' <summary>
    ''' On close, purgelobs runs and set_options copies the controls into datacomp_options. The rows
    ''' of each grid sitting directly on a tab page are cleared, and the window position is saved
    ''' under the same 3, 25 keys used on load.
    ''' </summary>
    Private Sub dbadatacomp_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            purgelobs()

            Call set_options()
            Dim c As Control

            ' Only direct children of each tab page are checked, so a grid nested inside another
            ' container is not cleared.
            For Each tp As TabPage In ss.TabPages
                For Each c In tp.Controls
                    If TypeOf c Is Xceed.Grid.GridControl Then
                        If Not (c Is Nothing) Then
                            CType(c, Xceed.Grid.GridControl).DataRows.Clear()
                        End If
                    End If
                Next
            Next

            window_savepos_simple(Me, 3, 25, False, 0, 0)
        Catch ex As Exception
            Call err_msg_simple("dbadatacomp > dbadatacomp_FormClosed: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' The copy acts on whichever results grid has focus, each with its own selection object. When
    ''' neither grid has focus, nothing happens.
    ''' </summary>
    Private Sub mencopy_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mencopy.Click, mencopy2.Click
        If Me.xg0.Focused Then
            do_copy_new_xg(Me.xg0, Me.ToolStripStatusLabel1, Me, False, gridsel_xg0, False, False, True, False, "", Nothing)
        ElseIf Me.xg1.Focused Then
            do_copy_new_xg(Me.xg1, Me.ToolStripStatusLabel1, Me, False, gridsel_xg1, False, False, False, False, "", Nothing)
        End If
    End Sub

    Private Sub mencust_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mencust.Click
        ' The send-to dialog is shown owned by dbamdi, and the send-to menu is then rebuilt from
        ' build_sendto.
        dbasendto.Show(dbamdi)
        Call build_sendto()
    End Sub

    Private Sub mengprint_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mengprint.Click
        Call Grid_Print(xg0)
    End Sub

    Private Sub tsmenuPrintRight_Click(sender As Object, e As EventArgs) Handles tsmenuPrintRight.Click
        Call Grid_Print(xg1)
    End Sub

    Private Sub menhelp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menhelp.Click
        ' The help topic depends on the selected tab: tabs 1, 3 and 4 have their own topics and
        ' every other tab shares one.
        Select Case ss.SelectedIndex
            Case 1
                show_help(1580, Me)
            Case 3
                show_help(1582, Me)
            Case 4
                show_help(1581, Me)
            Case Else
                show_help(56, Me)
        End Select
    End Sub

    ''' <summary>
    ''' This searches forward from the row after the current one for the first row whose first cell
    ''' Tag is not "ok". When no data row is current, i starts at 0 and becomes 1, so the search
    ''' begins at the second row. If the current row is the last one, the Sub exits silently.
    ''' </summary>
    Private Sub mennonmatch_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mennonmatch.Click
        'error handling
        On Error GoTo L0

        If xg0.DataRows.Count < 1 Then
            MsgBox("No data in the Results grids")
            Exit Sub
        End If

        Dim i As Integer
        If TypeOf xg0.CurrentRow Is Xceed.Grid.DataRow Then
            i = CType(xg0.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).IndexOf(CType(xg0.CurrentRow, Xceed.Grid.DataRow))
        Else
            i = 0
        End If

        i = i + 1
        Dim i1 As Integer
        If i = xg0.DataRows.Count Then
            Exit Sub
        End If
        ' i is advanced together with i1 for each row passed, so both hold the found index when
        ' the row is selected. For example, with current row 4 and a mismatch at index 7, row 7 is
        ' selected and the status reads "row=8".
        For i1 = i To xg0.DataRows.Count - 1
            If CType(CType(xg0.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Item(i1), Xceed.Grid.CellRow).Cells(0).Tag <> "ok" Then
                xg0.CurrentRow = CType(xg0.DataRows, Xceed.Grid.Collections.ReadOnlyDataRowList).Item(i)
                xg0.CurrentRow.BringIntoView()
                i = i + 1
                ToolStripStatusLabel1.Text = "Non-matching row found at row=" & i1 + 1
                Exit Sub
            Else
                i = i + 1

            End If
        Next

        ' After a full scan i equals the row count, which is the number shown in the message.
        MsgBox("No non-matching rows were found after row " & i)
        Exit Sub
L0:
        Call err_msg_simple("men_no_match", Err.Description, "")

    End Sub

    ''' <summary>
    ''' This loads a saved compare spec. datacomp_set_options returns error text, or an empty string
    ''' on success, and only on success are the controls reloaded and validated. Any runtime error
    ''' is reported as an invalid file format.
    ''' </summary>
    Private Sub menopen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menopen.Click
        'error handling
        On Error GoTo L0

        Dim fname As String
        Dim cmp_str As String
        Dim dbn As String = ""

        fname = get_open_file_name(datacomp_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv", 2, "Open Data Compare options", Nothing, "")
        If fname = "" Then
            Exit Sub
        End If
        If fileexists(fname, True) = False Then
            MsgBox("File " & fname & " does not exist")
            Exit Sub
        End If


        Dim datacomp_str As String = read_file(fname, 0, False, True, False, True, True, "")
        cmp_str = datacomp_set_options(datacomp_str)
        If cmp_str <> "" Then
            MsgBox(cmp_str)
            Exit Sub
        End If


        Call load_options(True)

        Call check_ok(False)

        ToolStripStatusLabel1.Text = "Compare spec retrieved OK"
        ' This collects the stored names of databases that have no live connection. For example,
        ' if both connections are Nothing and both names are X, X is listed once; if the names are
        ' X and Y, concat joins them as "X, Y".
        If db(0) Is Nothing Then
            dbn = datacomp_options.dbname(0)
        End If
        If db(1) Is Nothing Then
            If dbn <> datacomp_options.dbname(1) Then dbn = concat(dbn, datacomp_options.dbname(1), ", ")
        End If

        If dbn <> "" Then

            MsgBox("Note: " & "You are not signed onto database ".ToLower & dbn)
        End If

        Exit Sub
L0:
        MsgBox("Note: file in invalid format. Will not be loaded.")
    End Sub

    Private Sub menoptions_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menoptions.Click
        Try
            ' opt_flag is set to "N" before the modal options dialog opens for the left
            ' connection.
            opt_flag = "N"

            dbaoptions.db = db(0)
            dbaoptions.ShowDialog()
            Exit Sub
        Catch ex As Exception
            err_msg_simple("dbadatacomp > menoptions_Click: ", ex.Message, "")
        End Try

    End Sub

    Private Sub menprint_Click()

    End Sub

    ''' <summary>
    ''' The form is validated with check_ok(True) first. set_options then copies the controls into
    ''' datacomp_options so that datacomp_save_settings serializes the current state. Any error
    ''' jumps to L0 and ends the Sub without a message.
    ''' </summary>
    Private Sub mensave_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mensave.Click
        'error handling
        On Error GoTo L0

        Dim fname As String
        Dim datacomp_str As String
        If check_ok(True) = False Then
            Exit Sub
        End If

        fname = get_save_file_name(datacomp_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv", 2, "Save Data Compare options", "", True)
        If fname <> "" Then

            ' The chosen name becomes the default for the next open or save dialog.
            datacomp_filename = fname

            Call set_options()
            datacomp_str = datacomp_save_settings()
            Call save_to_file(fname, datacomp_str, True, True, False)

        End If
        Exit Sub
L0:
    End Sub

    ''' <summary>
    ''' Select-all applies to whichever query, key or filter box has focus, or through the grid
    ''' selection objects to the focused results grid.
    ''' </summary>
    Private Sub mensellall_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles mensellall.Click
        Try
            If Me._txtquery_0.Focused Then
                Me._txtquery_0.SelectAll()
            End If
            If Me._txtquery_1.Focused Then
                Me._txtquery_1.SelectAll()
            End If
            If Me._txtpk_0.Focused Then
                Me._txtpk_0.SelectAll()
            End If
            If Me._txtpk_1.Focused Then
                Me._txtpk_1.SelectAll()
            End If
            If Me._txtfilter_0.Focused Then
                Me._txtfilter_0.SelectAll()
            End If
            If Me._txtfilter_1.Focused Then
                Me._txtfilter_1.SelectAll()
            End If

            If Me.xg0.Focused Then
                gridsel_xg0.SelectAll()
            ElseIf Me.xg1.Focused Then
                gridsel_xg1.SelectAll()
            End If

        Catch ex As Exception
            err_msg_simple("dbadatacomp > mensellall_Click: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' This serializes the options the same way the save handler does, but shows the text in a
    ''' message box instead of writing a file.
    ''' </summary>
    Private Sub menview_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menview.Click
        Try

            If check_ok(True) Then
                Call set_options()
                Dim cmp_str As String
                cmp_str = datacomp_save_settings()

                msg_box(cmp_str, Me, "Compare Options", True, False, False, False, Nothing, True, db(0), False, 0, False, False, "", False, False, Nothing)
            End If
        Catch ex As Exception
            err_msg_simple("dbadatacomp > menview_Click: ", ex.Message, "")
        End Try

    End Sub

    Private Sub menviewdata_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles menviewdata.Click

        Try
            ' View Data acts only on the focused results grid.
            If Me.xg0.Focused Then
                viewdata(Me.xg0)
            ElseIf Me.xg1.Focused Then
                viewdata(Me.xg1)
            End If
        Catch ex As Exception
            err_msg_simple("dbadatacomp > menviewdata_Click: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Option 0 means the left source is a table. The filter box is enabled only in table mode, and
    ''' the table box and query box swap visibility. The layout is redone and the column grid
    ''' reloaded, and the key list is cleared because the available columns change.
    ''' </summary>
    Private Sub optcompfrom_CheckedChanged()
        Try
            If Me._optcompfrom_0.Checked Then
                compare_source_is_table(0) = True
                txtfilter(0).Enabled = True
                _lblfilter_0.Enabled = True
                Me._txttable_0.Visible = True
                Me._txtquery_0.Visible = False
            Else
                compare_source_is_table(0) = False
                txtfilter(0).Enabled = False
                _lblfilter_0.Enabled = False
                Me._txttable_0.Visible = False
                Me._txtquery_0.Visible = True
            End If

            Call Form_Resized()
            Call load_xgcols(0)

            txtpk(0).Text = ""

            Call check_ok(False)
        Catch ex As Exception
            err_msg_simple("dbadatacomp > optcompfrom_CheckedChanged: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' This is the right-side counterpart of optcompfrom_CheckedChanged; unlike it, check_ok is not
    ''' called here.
    ''' </summary>
    Private Sub optcompto_CheckedChanged()
        Try
            If Me._optcompto_0.Checked Then
                compare_source_is_table(1) = True
                txtfilter(1).Enabled = True
                _lblfilter_1.Enabled = True
                Me._txttable_1.Visible = True
                Me._txtquery_1.Visible = False
            Else
                compare_source_is_table(1) = False
                txtfilter(1).Enabled = False
                _lblfilter_1.Enabled = False
                Me._txttable_1.Visible = False
                Me._txtquery_1.Visible = True
            End If

            Call Form_Resized()
            Call load_xgcols(1)
            txtpk(1).Text = ""

        Catch ex As Exception
            err_msg_simple("dbadatacomp > optcompto_CheckedChanged: ", ex.Message, "")
        End Try

    End Sub

    Private Sub pic_MouseMove(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' The menu item's Tag indexes into sendto, and 0 means no entry. The file type defaults to
    ''' "txt". If get_aqtfile returns a file, a copy with the target extension is made; otherwise
    ''' xgtext is written to a temp file, where a save_to_file result of 2 counts as failure.
    ''' </summary>
    Private Sub s_Click(ByVal index As Integer)
        'error handling
        On Error GoTo L0

        Dim fname As String, fullfname As String
        Dim i As Integer
        Dim ix As Short
        ix = s(index).Tag
        If ix = 0 Then Exit Sub

        If sendto(ix).fType = "" Then sendto(ix).fType = "txt"


        fname = get_aqtfile(xgtext)
        If fname <> "" Then
            Dim jx As Int16
            ' The name is cut at the last dot in the file name and the target's extension
            ' appended. For example, out.csv with type xls becomes out.xls.
            jx = InStrRev(fname, ".")
            ' A dot counts only if it lies after the last backslash. For example, C:\a.b\out has
            ' no such dot, so out.txt is built instead of cutting inside the folder name.
            If jx > 0 And jx > InStrRev(fname, "\") Then
                fullfname = Strings.Left(fname, jx) & sendto(ix).fType
            Else
                fullfname = fname & "." & sendto(ix).fType
            End If

            ' Any existing target is deleted before the copy.
            DeleteFile(fullfname)
            CopyFile(fname, fullfname, False)
        Else
            fullfname = wintempdir & "aqt." & sendto(ix).fType
            Dim x As Int16 = save_to_file(fullfname, xgtext, False, False, False)
            If x = 2 Then
                MsgBox("Saved failed")
                Exit Sub
            End If
        End If

        ' With no program set, ShellExecute opens the file with its associated application.
        ' Otherwise the program is run with the path in quotes so spaces survive.
        If sendto(ix).prog = "" Then
            i = ShellExecute(Me.Handle.ToInt32, "open", fullfname, 1, vbNullString, SW_SHOWNORMAL)
        Else
            i = Shell(sendto(ix).prog & " """ & fullfname & """", 1)
        End If
        Exit Sub

L0:
        Call err_msg_simple("s_Click", Err.Description, "")

    End Sub

    ''' <summary>
    ''' Tab 4 shows the results grids and enables the non-match and copy menus, and tab 3 shows the
    ''' column grids and their frames. While a compare is running on tab 4, the visibility buttons
    ''' show and the grid is hidden by grid_visible. Selecting tab 1 refreshes the resync message.
    ''' </summary>
    Private Sub ss_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ss.SelectedIndexChanged
        Try
            Static lastindex As Int16 = ss.SelectedIndex

            Me.xg0.Visible = (ss.SelectedIndex = 4)
            Me.xg1.Visible = (ss.SelectedIndex = 4)
            Me.xgcols0.Visible = (ss.SelectedIndex = 3)
            Me.xgcols1.Visible = (ss.SelectedIndex = 3)
            frmcol.Visible = (ss.SelectedIndex = 3)
            frmcol2.Visible = (ss.SelectedIndex = 3)
            Me.mennonmatch.Enabled = (ss.SelectedIndex = 4)
            Me.mencopy.Enabled = (ss.SelectedIndex = 4)
            lastindex = ss.SelectedIndex
            show_vis_buttons(running_compare And ss.SelectedIndex = 4)
            grid_visible(Not running_compare Or Not ss.SelectedIndex = 4)

            If Me.ss.SelectedIndex = 1 Then

                resync_msg()
            End If

        Catch ex As Exception
            err_msg_simple("dbadatacomp > ss_SelectedIndexChanged: ", ex.Message, "")
        End Try
    End Sub

    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            ' Only status text longer than 30 characters is opened in a message box, where it can
            ' be read in full.
            If Len(ToolStripStatusLabel1.Text) > 30 Then
                msg_box(ToolStripStatusLabel1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
            End If
        Catch ex As Exception
            err_msg_simple("dbadatacomp > ToolStripStatusLabel1_Click: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' The filter is edited in the modal dbatxtdetail dialog through the shared txtdetail variable.
    ''' Because ShowDialog blocks, the text is copied back only after the dialog closes.
    ''' </summary>
    Private Sub txtfilter_DoubleClick(ByVal index As Integer)
        Try
            txtdetail = txtfilter(index).Text
            dbatxtdetail.ShowDialog()
            txtfilter(index).Text = txtdetail
        Catch ex As Exception
            err_msg_simple("dbadatacomp > txtfilter_DoubleClick: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' This uses the same shared-variable exchange with dbatxtdetail as txtfilter_DoubleClick, this
    ''' time for the query box.
    ''' </summary>
    Private Sub txtquery_DoubleClick(ByVal index As Integer)
        Try
            txtdetail = txtquery(index).Text
            dbatxtdetail.ShowDialog()
            txtquery(index).Text = txtdetail
        Catch ex As Exception
            err_msg_simple("dbadatacomp > txtquery_DoubleClick: ", ex.Message, "")
        End Try

    End Sub


    ''' <summary>
    ''' On entry the whole query text is selected, and the status bar shows the left box's tooltip
    ''' for either side.
    ''' </summary>
    Private Sub txtquery_Enter(ByVal index As Integer)
        Try
            If Len(txtquery(index).Text) > 0 Then
                txtquery(index).SelectionStart = 0
                txtquery(index).SelectionLength = Len(txtquery(index).Text)
            End If
            ToolStripStatusLabel1.Text = ToolTip1.GetToolTip(Me.txtquery(0))
        Catch ex As Exception
            err_msg_simple("dbadatacomp > txtquery_Enter: ", ex.Message, "")
        End Try

    End Sub

End Class
