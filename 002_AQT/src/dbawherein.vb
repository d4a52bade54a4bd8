' Lets the user build a comma-separated value list for a where clause, using a grid of chosen
' values (xg) and a list box of candidate values (lstvals). On load the candidates are copied from
' the calling form's cmbvalue, and the grid is filled by splitting the calling form's pass_sql.
' Buttons move values between the list box and the grid, and AddOne and RemoveOne keep them from
' being duplicated. Save rebuilds the text through set_clause and format_val and writes it back to
' f.pass_sql with pass_rc 1. The fields f and db must be set before the form loads, because Load
' reads both.
Option Strict Off
Option Explicit On

Friend Class dbawherein
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The calling form: its cmbvalue items seed the candidate list, and its pass_sql and pass_rc
    ''' carry the clause in and the result out.
    ''' </summary>
    Friend f As dbawhere
    Friend do_quotes As Boolean
    ''' <summary>
    ''' do_todate is checked before do_quotes in format_val, so when both are set the date branch
    ''' wins.
    ''' </summary>
    Friend do_todate As Boolean
    Friend db As AQTDatabase
    ''' <summary>
    ''' coltype is passed to format_literal_string and get_vals; a value of "BIT" (any case) gets
    ''' literal formatting even when do_quotes is off.
    ''' </summary>
    Friend coltype As String
    Friend colname As String
    Friend tabname As String

    Private Sub dbawherein_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim aa As Object

        Call initialise_form(CType(Me, Form), False)
        Call init_menubar(MenuStrip1)
        Call set_backcolor(Me, db)

        lstvals.Items.Clear()

        ' The items are copied one by one, so removing entries from lstvals later does not change
        ' the parent's combo list.
        For Each aa In f.cmbvalue.Items
            lstvals.Items.Add(aa)
        Next

        Call grid_setup_xg(xg, True, True, "simple")
        Call grid_setcols_xg(xg, "Value", "", False, "", "", "", True, "", False, "")
        xg.ReadOnly = False
        xg.RowSelectorPane.Visible = True

        ' Sizes the single column to fill the grid, less the row selector and a small margin.
        xg.Columns.Item(0).Width = xg.Width - xg.RowSelectorPane.Width - 5
        xg.Columns.Item(0).CanBeSorted = True

        xg_cmr.Visible = True
        xg_cmr.AllowColumnResize = True

        Dim ir As New Xceed.Grid.InsertionRow
        Call InsertionrowAdd(xg, False, ir, Nothing)

        ' Filling the grid comes last because splitup_inlist clears and adds rows to the column
        ' set up above.
        splitup_inlist(f.pass_sql)
    End Sub

    Private Sub comcan_Click(sender As System.Object, e As System.EventArgs) Handles comcan.Click
        ' pass_rc 0 marks the dialog as cancelled, and pass_sql keeps the text it came in with.
        f.pass_rc = 0
        Me.Close()
    End Sub

    Private Sub comsave_Click(sender As System.Object, e As System.EventArgs) Handles comsave.Click
        f.pass_rc = 1
        f.pass_sql = set_clause()
        Me.Close()
    End Sub

    Private Sub lstvals_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lstvals.DoubleClick
        Call comadd_Click(sender, e)
    End Sub

    Private Sub lstvals_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstvals.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Adds the selected candidates to the grid, removes the ones actually added from the list,
    ''' then reselects near the last selected position so repeated adds can walk down the list.
    ''' </summary>
    Private Sub comadd_Click(sender As System.Object, e As System.EventArgs) Handles comadd.Click
        'add from the list

        On Error GoTo err_comadd
        Dim a As String
        Dim new_index As Short
        Dim c As New Collection

        If lstvals.SelectedItems.Count = 0 Then Exit Sub

        ' Added items are only collected here, because removing them from lstvals while
        ' enumerating its selection would change the collection being looped over.
        For Each a In lstvals.SelectedItems
            If AddOne(a) Then
                c.Add(a)
            End If
        Next

        If lstvals.SelectedIndices.Count > 0 Then
            new_index = lstvals.SelectedIndices.Item(lstvals.SelectedIndices.Count - 1)
        End If

        lstvals.ClearSelected()

        ' AddOne appends at the end, so the last data row is the newest value.
        xg.CurrentRow = xg.DataRows.Item(xg.DataRows.Count - 1)

        For Each a In c
            lstvals.Items.Remove(a)
        Next


        ' Example: selecting indices 2 and 3 of six items gives 3-2+1 = 2, and after removal index
        ' 2 holds the item that followed them. Selecting indices 4 and 5 gives 4, which is not
        ' below the new count of 4, so index 3, the last item, is chosen.
        new_index = new_index - c.Count + 1

        If new_index < lstvals.Items.Count Then
        Else
            new_index = new_index - 1
        End If

        ' When the list is now empty, new_index ends at -1 and nothing is selected.
        If new_index >= 0 Then lstvals.SelectedIndex = new_index

        Exit Sub
err_comadd:
        err_msg_simple("comadd", Err.Description, "")
    End Sub

    Private Sub comaddrow_Click(sender As System.Object, e As System.EventArgs) Handles comaddrow.Click
        'add a value manually

        Dim dr As Xceed.Grid.DataRow
        ' EndEdit commits an empty row, and the user then types the value in edit mode; if the row
        ' is left empty, set_clause skips it.
        dr = xg.DataRows.AddNew
        dr.EndEdit()
        dr = Nothing
        xg.CurrentRow = xg.DataRows.Item(xg.DataRows.Count - 1)
        xg.CurrentCell.EnterEdit()
    End Sub

    Private Sub comdelrow_Click(sender As System.Object, e As System.EventArgs) Handles comdelrow.Click
        'delete the current row from the grid

        On Error Resume Next

        If xg.CurrentRow Is Nothing Then Exit Sub
        ' Unlike comremove, the deleted value is not returned to lstvals.
        xg.CurrentRow.Remove()
    End Sub

    ''' <summary>
    ''' Walks the grid in its displayed sort order and joins each formatted value with commas and no
    ''' spaces. Example: rows A, empty, B give format_val(A) &amp; "," &amp; format_val(B).
    ''' </summary>
    Function set_clause() As String
        Dim txt As String
        Dim dr As Xceed.Grid.DataRow
        Dim val As String
        Dim srows As Xceed.Grid.Collections.ReadOnlyDataRowList

        On Error GoTo err_set_clause

        srows = xg.GetSortedDataRows(False)

        txt = ""
        For Each dr In srows
            val = dr.Cells(0).Value
            ' Rows whose cell holds Nothing add neither a value nor a comma.
            If val Is Nothing Then

            Else
                val = format_val(val)
                If txt = "" Then
                Else
                    txt = txt & ","
                End If
                txt = txt & val
            End If
        Next

        set_clause = txt

        Exit Function
err_set_clause:
        err_msg_simple("set_clause", Err.Description, "")
    End Function

    ''' <summary>
    ''' Chooses the formatting by type: a date conversion, a literal of the real column type, or,
    ''' when neither applies, a literal treated as INT.
    ''' </summary>
    Function format_val(ByVal v As String) As String
        If do_todate Then
            format_val = ODBCCode.format_date_todate(db, v, do_quotes)
        ElseIf do_quotes Or UCase(coltype) = "BIT" Then
            format_val = format_literal_string(db, v, coltype, False, False, False)
        Else
            format_val = format_literal_string(db, v, "INT", False, False, False)
        End If
    End Function

    ''' <summary>
    ''' Splits the incoming clause on commas into one grid row per value, after passing it through
    ''' removebrak. The shared words array is read from index 1 to words_count.
    ''' </summary>
    Sub splitup_inlist(ByVal inval As String)
        xg.DataRows.Clear()
        inval = removebrak(inval)

        Dim temp As String
        Dim a As Integer
        Dim ss As Xceed.Grid.DataRow

        words_count = splitup_line_simple(inval, ",", 1000, words, False, False, True, False, "", False, False, False)

        For a = 1 To words_count
            ss = xg.DataRows.AddNew
            ' Enclosing single quotes are stripped and doubled quotes reduced so the grid holds raw
            ' values; format_val adds the formatting again when the clause is built.
            temp = Trim(words(a))
            ' Example: 'O''Brien' becomes O'Brien. A value not wrapped in quotes just has any
            ' apostrophes removed.
            If Len(temp) >= 2 AndAlso temp.StartsWith("'") AndAlso temp.EndsWith("'") Then
                temp = Mid(temp, 2, Len(temp) - 2).Replace("''", "'")
            Else
                temp = removechar(words(a), "'", False)
            End If
            ss.Cells(0).Value = temp
            ss.EndEdit()
            ss = Nothing
        Next

    End Sub

    Private Sub _comvals_0_Click(sender As System.Object, e As System.EventArgs) Handles comvals0.Click
        Call get_values(0)
    End Sub


    Private Sub comvals1_Click(sender As System.Object, e As System.EventArgs) Handles comvals1.Click
        Call get_values(1)
    End Sub

    ''' <summary>
    ''' comabort is enabled only while values are being fetched, and it is turned off again on both
    ''' the normal and the error path.
    ''' </summary>
    Sub get_values(ByVal index As Integer)
        On Error GoTo vals_err
        comabort.Enabled = True

        Select Case index
            Case 0  'get list of possible values
                Call get_vals(db, colname, lstvals, statmsg1, comabort, tabname, "", 500, coltype, Nothing, False, "")
            Case 1  'extended facility
                'show screen
                Call get_vals_extended(db, colname, lstvals, statmsg1, comabort, tabname, Me, Nothing, coltype, Nothing)
        End Select
        comabort.Enabled = False
        Exit Sub

vals_err:
        comabort.Enabled = False
        err_msg_simple("vals", Err.Description, "")
    End Sub


    Private Sub comabort_Click(sender As System.Object, e As System.EventArgs) Handles comabort.Click
        Database.AbortQuery(db, comabort.Tag)
    End Sub

    Private Sub comed_Click(sender As System.Object, e As System.EventArgs) Handles comed.Click
        'edit the text

        Dim dr As Xceed.Grid.DataRow
        On Error Resume Next

        If xg.CurrentRow Is Nothing Then Exit Sub

        dr = xg.CurrentRow
        ' txtdetail carries the text to the modal dbatxtdetail dialog and back, and the cell is
        ' updated after the dialog closes.
        txtdetail = dr.Cells(0).Value
        dbatxtdetail.ShowDialog()
        dr.Cells(0).Value = txtdetail


    End Sub

    Private Sub comremove_Click(sender As System.Object, e As System.EventArgs) Handles comremove.Click
        'return a selected line to the list

        Dim c As Xceed.Grid.DataRow
        Dim ss As String

        On Error GoTo err_com_remove

        ' Returns the current grid value to the candidate list and then deletes its row.
        c = xg.CurrentRow
        If c Is Nothing Then Exit Sub

        ss = c.Cells(0).Value
        Call RemoveOne(ss)
        xg.CurrentRow.Remove()
        ss = set_clause()


        Exit Sub

err_com_remove:
        err_msg_simple("comrem", Err.Description, "")
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub mena_Click(sender As System.Object, e As System.EventArgs) Handles mena.Click
        comaddrow_Click(sender, e)
    End Sub

    Private Sub men_Click(sender As System.Object, e As System.EventArgs) Handles men.Click
        comdelrow_Click(sender, e)
    End Sub

    Private Sub mene_Click(sender As System.Object, e As System.EventArgs) Handles mene.Click
        comed_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Does the same as comadd for every candidate. Removal is deferred to the second loop so
    ''' lstvals.Items is not changed while it is being enumerated.
    ''' </summary>
    Private Sub btnadda_Click(sender As System.Object, e As System.EventArgs) Handles btnadda.Click
        'mass add to grid
        On Error GoTo err_btnadda_Click

        Dim c As Collection
        Dim a As Object
        c = New Collection

        For Each a In lstvals.Items
            If AddOne(a.ToString) Then
                c.Add(a)
            End If
        Next

        For Each a In c
            lstvals.Items.Remove(a)
        Next

        Exit Sub
err_btnadda_Click:
        err_msg_simple("btnadda", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Returns False only when chkdup is unchecked and the value is already in the grid. The caller
    ''' then leaves that candidate in the list.
    ''' </summary>
    Private Function AddOne(ByVal s As String) As Boolean
        'add one value to the grid
        Dim sdr As Xceed.Grid.DataRow

        'first check if it already exists
        If chkdup.Checked = False Then
            For Each sdr In xg.DataRows
                If sdr.Cells(0).Value = s Then Return False
            Next
        End If

        sdr = xg.DataRows.AddNew
        sdr.Cells(0).Value = s
        sdr.EndEdit()
        sdr = Nothing
        Return True
    End Function

    Private Sub btnremA_Click(sender As System.Object, e As System.EventArgs) Handles btnremA.Click
        'remove all the values from the grid and put them back to the list

        Dim srows As Xceed.Grid.Collections.ReadOnlyDataRowList
        Dim sdr As Xceed.Grid.DataRow

        On Error GoTo err_btnremA_Click

        srows = xg.GetSortedDataRows(False)

        ' RemoveOne skips values that are already listed, so values the grid holds more than once
        ' return to the list only once.
        For Each sdr In srows
            Call RemoveOne(sdr.Cells(0).Value)
        Next


        xg.DataRows.Clear()
        Call set_clause()
        Exit Sub
err_btnremA_Click:
        err_msg_simple("btnremA", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Puts a grid value back into lstvals unless it is Nothing (a blank row) or already present.
    ''' </summary>
    Sub RemoveOne(ByVal s As String)
        'given a value - put it back to the VALUES list
        Dim c As Object

        If s Is Nothing Then Exit Sub

        For Each c In lstvals.Items
            If c.ToString = s Then Exit Sub
        Next
        lstvals.Items.Add(s)
    End Sub

    Private Sub btnpaste_Click(sender As System.Object, e As System.EventArgs) Handles btnpaste.Click
        'get values from the clipboard and add them to the list

        Dim s As String
        Dim c As Collection
        Dim sp As String

        Try
            s = clipboard_get()
            sp = InputBox("Enter Delimiter for your values." & vbNewLine & _
                     "Specify BLANK for blank, TAB for tab, LF for newline")
            ' An empty reply, which includes cancelling the InputBox, aborts the paste.
            If sp = "" Then Exit Sub

            ' The keywords are matched case-insensitively; any other text is used literally as the
            ' delimiter.
            Select Case sp.ToLower
                Case "blank"
                    sp = " "
                Case "tab"
                    sp = vbTab
                Case "lf"
                    sp = vbNewLine
            End Select
            c = splitup_line_coll(s, sp, False, False, False, "", False, False, False, False, False, False, False, False)

            ' Pasted values are added without a duplicate check against the list or the grid.
            For Each s In c
                lstvals.Items.Add(s)
            Next
        Catch ex As Exception
            Call err_msg_simple("paste", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Values already in the grid stay there.
    ''' </summary>
    Private Sub btnclear_Click(sender As System.Object, e As System.EventArgs) Handles btnclear.Click
        'clear down ALL the values - empty the list
        lstvals.Items.Clear()
    End Sub

    ''' <summary>
    ''' Unlike btnremA, the cleared values are not returned to the candidate list.
    ''' </summary>
    Private Sub btnclearG_Click(sender As System.Object, e As System.EventArgs) Handles btnclearG.Click
        'clear the grid
        xg.DataRows.Clear()
    End Sub

    Private Sub HelpToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles HelpToolStripMenuItem1.Click
        Call show_help(2128, Me)
    End Sub
End Class
