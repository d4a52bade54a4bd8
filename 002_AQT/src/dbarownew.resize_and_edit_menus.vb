Option Strict Off
Option Explicit On
Imports aqtdbinterface
Imports Xceed.Grid
Partial Friend Class dbarownew
	Inherits System.Windows.Forms.Form
  '
  'FILE: dbarow2.frm
  '
  'DESCRIPTION: Displays and allows update/insert/delete of a row
  ' of data.
  ' This form is also used for displaying output of SQL SELECTs.
  '
  Private Sub dbarownew_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
    'Handles resizing of window.
    resize_form()
  End Sub
  Private Sub resize_form()
    Dim w As Short
    Dim hline As Short
    Dim i As Integer
    Dim j As Integer
    Dim wline As Integer
    ' Any failing assignment is skipped, so a resize before the controls or the "Value" column
    ' exist leaves the layout partly applied instead of raising.
    On Error Resume Next
    xg.Top = ts.Top + ts.Height + 5
    picted.Top = xg.Top 'picted.top is always ts.top + ts.height+5
    w = Me.Width - 40
    ' In modes "*" and "D" the grid takes the full width; otherwise room is kept on the right for
    ' picted plus a 5 pixel gap.
    If upmode <> "*" And upmode <> "D" Then
      w = w - picted.Width - 5
    End If
    If w > 20 Then
      xg.Width = w
    End If
    If upmode <> "*" Then
      picted.Left = xg.Left + xg.Width + 5
    End If
    ' Example: form height 600, grid top 40, status strip 22, status label 18 gives
    ' 600-40-40-22-18-10 = 470 for the grid.
    hline = Me.Height - xg.Top - 40 - StatusStrip1.Height - statupd.Height - 10
    If upmode <> "*" Then
      hline = hline - pictbut.Height - 5
    Else
    End If
    If hline > 50 Then
      If lblmsg.Visible Then
        xg.Height = hline - 15
        lblmsg.Top = xg.Top + xg.Height + 5
        If upmode <> "*" Then
          pictbut.Top = lblmsg.Top + lblmsg.Height + 5
        End If
      Else
        xg.Height = hline
        If upmode <> "*" Then
          pictbut.Top = xg.Top + xg.Height + 5
        End If
      End If
    End If
    i = 0
    j = 0
    ' Columns 0 to 4 are addressed by index elsewhere, so the "Value" column is sized only when at
    ' least five columns exist.
    If xg.Columns.Count >= 5 Then
      For i = 0 To xg.Columns.Count - 1
        If xg.Columns.Item(i).Visible Then
          'continue for "Value", since the size is updated.
          If xg.Columns.Item(i).Title = "Value" Then
            Continue For
          End If
          'We will add the others and for "Value" we will update the size.
          j = j + xg.Columns(i).width
        End If
      Next
      ' Example: grid width 600 with other visible columns totalling 300 gives wline 265, so
      ' "Value" becomes 250 wide. Results from 10 to 15 leave its width unchanged.
      wline = xg.Width - j - 35
      If wline < 10 Then wline = 10
      If wline > 15 Then
        xg.Columns("Value").Width = wline - 15
      End If
    End If
  End Sub
  Private Sub dbarownew_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    'Window closed - clear global counters
    Try
      ' Clears the owner's back reference to this window for whichever owner type opened it, so
      ' the owner opens a new one next time.
      If TypeOf Me.dbarow_f Is dbadata Then
        CType(Me.dbarow_f, dbadata).dbarow_window_open = False
        CType(Me.dbarow_f, dbadata).dbarow_window = Nothing
      End If
      If TypeOf Me.dbarow_f Is dbasql Then
        CType(Me.dbarow_f, dbasql).dbarow_Window_SQL = Nothing
      End If
      If TypeOf Me.dbarow_f Is dbagui Then
        CType(Me.dbarow_f, dbagui).dbarow_Window_GUI = Nothing
      End If
      If TypeOf Me.dbarow_f Is dbafind Then
        CType(Me.dbarow_f, dbafind).dbarow_Window = Nothing
      End If
      ' The position is saved before focus goes back to the owner; a window with no owner skips
      ' the activation.
      window_savepos_simple(Me, 3, 8, False, 0, 0)
      If dbarow_f IsNot Nothing Then
        dbarow_f.Activate()
      End If
    Catch excep As Exception
      err_msg_simple("dbarow2 > dbarownew_FormClosed: ", excep.Message, "")
    End Try
  End Sub
  Private Sub menbegin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menbegin.Click
    'Start a transaction
    Try
      ' db_trans returns a non-empty string on failure, and the text to show is in errmsg. The
      ' menus are switched only after success.
      If Len(db_trans(db, True, True)) > 0 Then
        MsgBox(errmsg)
        Exit Sub
      End If
      mencom.Enabled = True
      menroll.Enabled = True
      menbegin.Enabled = False
      MsgBox("System put into Transaction mode." & vbCrLf & "Changes will not be committed until Commit or Rollback is selected.")
      set_trans_mode()
    Catch excep As Exception
      err_msg_simple("dbarow2 > menbegin_Click: ", excep.Message, "")
    End Try
  End Sub
  Private Sub mencom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencom.Click
    'Commit a transaction and begin another
    Try
      If Len(db_commit(db, True, True)) > 0 Then
        MsgBox(errmsg)
        Exit Sub
      End If
      'restart the transactions
      If opt.autocommit(db) = True Then
        If Len(db_trans(db, False, True)) > 0 Then
          MsgBox(errmsg)
          Exit Sub
        End If
      End If
      set_trans_mode()
    Catch excep As Exception
      err_msg_simple("dbarow2 > mencom_Click: ", excep.Message, "")
    End Try
  End Sub
  Private Sub mencopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencopy.Click, cm_mencopy.Click
    Dim et As Xceed.Editors.WinTextBox
    Dim t As String = ""
    Try
      ' A selection over several rows copies whole rows; otherwise only the current cell is used.
      If gridsel.GetEndRow > gridsel.GetStartRow Then
        'we have a group select active in the grid - so act upon it
        'assume all we want is the whole selected rows - cut None.
        do_copy_new_xg(xg, statupd, Me, False, gridsel, False, False, False, False, "", Nothing)
      Else
        et = Nothing
        If xg.CurrentCell Is Nothing Then Exit Sub
        ' A non-null editor control means the cell is being edited, and only the selected text in
        ' it is copied.
        If xg.CurrentCell.CellEditorControl IsNot Nothing Then 'not null means we are in editing mode
          et = CType(xg.CurrentCell.CellEditorControl, Xceed.Editors.WinTextBox)
        End If
        'if new grid is in edit mode
        If et IsNot Nothing Then
          t = CType(et, Xceed.Editors.WinTextBoxBase).TextBoxArea.SelectedText
        Else '-------if in non-edit mode
          If (xg.CurrentCell IsNot Nothing) Then
            ' A cell with no value yields a string that compares equal to "", so it reports
            ' "Nothing copied".
            t = xg.CurrentCell.Value
          End If
        End If
        If t = "" Then
          statupd.Text = "Nothing copied"
          Exit Sub
        End If
        My.Computer.Clipboard.SetText(t)
        ' The figure shown is t.Length, the number of characters.
        statupd.Text = t.Length.ToString & " bytes copied to clipboard"
      End If
    Catch excep As Exception
      err_msg_simple("dbarow2 > mencopy_Click: ", excep.Message, "")
    End Try
  End Sub
  Private Sub mencut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mencut.Click, cm_mencut.Click
    Dim startp As Integer
    Dim t As String
    Dim etext As String
    Try
      'Cut selected text in the current individual cell.
      Dim et As Xceed.Editors.WinTextBox = CType(xg.CurrentCell.CellEditorControl, Xceed.Editors.WinTextBox)
      If et IsNot Nothing Then
        t = CType(et, Xceed.Editors.WinTextBoxBase).TextBoxArea.SelectedText
        If t = "" Then Exit Sub
        My.Computer.Clipboard.SetText(t)
        startp = CType(et, Xceed.Editors.WinTextBoxBase).TextBoxArea.SelectionStart
        ' Example: text "abcdef" with selection start 2 and length 3 becomes "abf", and the caret
        ' returns to position 2.
        etext = CType(et, Xceed.Editors.WinTextBoxBase).TextBoxArea.Text.Remove(startp, CType(et, Xceed.Editors.WinTextBoxBase).TextBoxArea.SelectionLength)
        CType(et, Xceed.Editors.WinTextBoxBase).TextBoxArea.Text = etext
        CType(et, Xceed.Editors.WinTextBoxBase).TextBoxArea.SelectionStart = startp
      End If
    Catch excep As Exception
      err_msg_simple("dbarow2 > mencut_Click: ", excep.Message, "")
    End Try
  End Sub
  Private Sub mendate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mendate.Click, cm_mendate.Click
    Dim [ctype] As aqtcolinfo
    Dim drow As Xceed.Grid.DataRow
    'Display a date dialog box which will get a date, and return it. Do not
    'put a date into the window. We need to go back to the row dialog so that
    'the row does not get and update message, yet
    'the user can view it - giving consistent viewing feedback as well.
    On Error GoTo err1
    If xg.CurrentRow Is Nothing Then Exit Sub
    drow = xg.CurrentRow
    ' Only rows whose Tag is an aqtcolinfo describe a column. Cell 4 holds the value and cell 2
    ' the changed flag.
    If TypeOf drow.Tag Is aqtcolinfo Then
      [ctype] = drow.Tag
      dbadate.db = db

      dbadate.indate = drow.Cells(4).GetDisplayText()

      dbadate.colprecision = [ctype].colprec
      dbadate.datatype = col_type2([ctype].coltype)

      'DATABASE (same as db) is used in dbadate for the dbinfo parameters
      'COLPRECISION is the maximum size of the char column
      'RESULT is the external and is checked by this form on unload to see
      'if a date has been returned from the dialog.
      'the value to update is in result$
      dbadate.ShowDialog()
      ' An empty dbadate_result means no date was chosen, and the row is left unmarked.
      If dbadate_result <> "" Then
        drow.Cells(4).Value = dbadate_result
        drow.Cells(2).Value = True
      End If
    End If
    Exit Sub
err1:
    err_msg_simple("mendate", Err.Description, "")
  End Sub
  Private Sub menent_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menent.Click, cm_menent.Click
    'Switch the setting of the Accepts return menu choice
    menent.Checked = Not (menent.Checked)
    ' Keeps the main menu and context menu check marks in step.
    cm_menent.Checked = menent.Checked
    acceptsReturn = menent.Checked
  End Sub
  Private Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
    'Cleanup - focus is returned by Windows to the previous form we came from
    Close()
  End Sub
  Private Sub menextend_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menextend.Click, cm_menextend.Click
    Dim [ctype] As aqtcolinfo
    Dim drow As Xceed.Grid.DataRow

    'avoid being called if not the value column.
    On Error GoTo err1
    ' Only acts from the value column, index 4.
    If xg.CurrentColumn.Index <> 4 Then Exit Sub

    'All we need to care about from the mousedownrow is what column was selected. Treat all rows the same way
    If xg.DataRows.Count < 1 Then Exit Sub
    If xg.CurrentRow Is Nothing Then
      MsgBox("Click on a column first")
      Exit Sub
    End If
    If xg.CurrentCell IsNot Nothing Then
      If xg.CurrentCell.IsBeingEdited Then
        ' Ends the edit and keeps its text, so Cells(4).Value read below holds what was typed.
        xg.CurrentCell.LeaveEdit(True)
      End If
    End If
    drow = xg.CurrentRow
    If TypeOf drow.Tag Is aqtcolinfo Then
      [ctype] = drow.Tag
      dbarowcol_val = drow.Cells(4).Value

      'Setup global variables for the dbarowcol.frm form
      dbarowcol.locked = xg.Columns(4).ReadOnly
      dbarowcol.coltype = [ctype].coltype
      dbarowcol.collen = [ctype].colprec
      dbarowcol.db = db
      dbarowcol.tabname = dbarow_tabname_quoted
      dbarowcol.colname = get_actual_colname(db, xgdata, [ctype], "")
      dbarowcol.coltypef = drow.Cells(3).Value

      'dbarowcol.coldesc = description for column name given table name
      'and column name from the array of fields of the table in the table
      'description array.
      dbarowcol.coldesc = get_coldesc(dbarow_tabname_quoted, [ctype].colname)

      dbarowcol.coltypec = col_type2([ctype].coltype)
      'global variabes used for result are dbarowcol_return and dbarowcol_val
      'dbarowcol_return is boolean
      dbarowcol.ShowDialog()
      ' False means the dialog was cancelled.
      If dbarowcol_return = False Then Exit Sub
      ' A null value is handled apart because ToString on it would throw. The row is marked
      ' changed only when the text differs.
      If drow.Cells(4).Value Is Nothing Then
        drow.Cells(4).Value = dbarowcol_val
        drow.Cells(2).Value = True
      Else
        If drow.Cells(4).Value.ToString() <> dbarowcol_val Then
          drow.Cells(4).Value = dbarowcol_val
          drow.Cells(2).Value = True
        End If
      End If
      editor_TextChanged(Nothing, Nothing) 'UI Changed-Set modified and pull information from forms to the object.
    End If
    Exit Sub
err1:
    err_msg_simple("menx", Err.Description, "")
  End Sub
  Private Function get_coldef(tabname As String, ByRef cname As String) As String
    Dim cnum As Short
    Dim ct As column_type
    cnum = get_col_number_in_table(tabname, cname)
    Select Case cnum
      ' Zero means the column was not found or table info could not be loaded.
      Case Is > 0
        Debug.Print("Get_colno=" & cnum)
        ct = tabinfo(slotno).cols(cnum)
        get_coldef = ct.default_Renamed
      Case Else
        get_coldef = ""
    End Select
  End Function
  Private Function get_coldesc(tabname As String, ByRef cname As String) As String
    Dim cnum As Short
    Dim ct As column_type
    cnum = get_col_number_in_table(tabname, cname)
    Select Case cnum
      Case Is > 0
        Debug.Print("Get_colno=" & cnum)
        ct = tabinfo(slotno).cols(cnum)
        get_coldesc = ct.Desc
      Case Else
        get_coldesc = ""
    End Select
  End Function
  Private Function get_autoval(tabname As String, ByRef cname As String) As Boolean
    Dim cnum As Short
    Dim ct As column_type
    Dim utype As String
    get_autoval = False
    cnum = get_col_number_in_table(tabname, cname)
    Select Case cnum
      Case Is > 0
        Debug.Print("Get_colno=" & cnum)
        ct = tabinfo(slotno).cols(cnum)
        If ct.autoval Then
          get_autoval = True
        Else
          utype = UCase(ct.type)
          If utype = "COUNTER" Or utype = "SERIAL" Or InStr(1, utype, "IDENTITY", CompareMethod.Text) > 0 Then
            ct.autoval = True
            get_autoval = True
          End If
        End If
    End Select

  End Function
  Private Function get_col_number_in_table(tabname As String, ByRef cname As String) As Short
    'Return the number of the column in tabname.
    'Also ensure that the Tabinfo is filled up.
    Dim ct As column_type
    get_col_number_in_table = 0
    On Error GoTo err1
    If db Is Nothing Then
      Exit Function
    End If
    If tabinfo Is Nothing Then
      Exit Function
    End If
    get_col_number_in_table = 0
    ' A slotno of zero means table info has not been loaded yet. It is loaded once and kept in
    ' slotno.
    If slotno = 0 Then
      slotno = get_colinfo(db, tabname, "", "", "", "", "", statupd, comabort, False, False, False, "", Nothing, False, "T", True, "", False)
      'ask for static info again
      If slotno > 0 And db.aqt_type = "Y" Then
        get_colinfo_mysql(db, tabname, slotno, statupd, comabort, Nothing)
      End If
      If slotno = 0 Then
        Exit Function
      End If
    End If

    ' Names match without regard to case, and the stored colno is returned rather than the loop
    ' position. No match returns 0.
    For Each ct In tabinfo(slotno).cols
      If StrComp(ct.Name, cname, CompareMethod.Text) = 0 Then
        Return ct.colno
      End If
    Next
    Exit Function
err1:
    err_msg_simple("dbarow2 > get_col_number_in_table", Err.Description, "")
  End Function
  Private Sub menfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfile.Click, cm_menfile.Click
    Dim fname As String
    Dim thesel As Boolean
    Dim drow As Xceed.Grid.DataRow
    'Browse for a file using a common open dialog box
    On Error GoTo err1

    If xg.CurrentRow Is Nothing Then Exit Sub
    drow = xg.CurrentRow

    dlgOpen.Filter = "All Files (*.*)|*.*"
    'ensure we have a filename in the path.
    fname = drow.Cells(4).Value

    thesel = isaqtfile(fname)
    drow.Cells(4).Value = fname
    If thesel Then
      'if this is a file type that we know about
      fname = Mid(drow.Cells(4).Value, 10)
      'If the filename is a general thingo, say that there is no file to read in.
      If Strings.Left(fname, 5) = "click" Then fname = ""
      dlgOpen.FileName = fname
    Else
      'we don't have a filename yet.
      dlgOpen.FileName = ""
    End If
    dlgOpen.FilterIndex = 2
    If dlgOpen.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
    'put the result in the row - and set the row_update flag (assumed)
    drow.Cells(4).Value = "<aqtfile>" & dlgOpen.FileName
    ' In update mode the changed flag in cell 2 is set; in other modes the include flag in cell 1
    ' is set.
    If upmode = "U" Then
      drow.Cells(2).Value = True
    Else
      drow.Cells(1).Value = True
    End If
    Exit Sub
err1:
    ' Only this error clears the cell. Any other error is reported to the user.
    If Err.Description = "Invalid filename" Then
      drow.Cells(4).Value = ""
    Else
      err_msg_simple("dbarow2 > menfile_Click", Err.Description, "")
    End If
  End Sub
  Private Sub menfirst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menfirst.Click
    'Go to the first row and change the row we are current seeing
    goto_firstrow()
  End Sub
  Private Sub mengoto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mengoto.Click
    'POPUP the row and loop through looking for this row no,
    'when found, set the rowno and use get_row_new() to retrieve
    'variables into the grid and onto the screen.
    Dim i As Integer
    Dim resx As String
    Dim drow As Xceed.Grid.DataRow


    Dim xrl As Xceed.Grid.Collections.ReadOnlyDataRowList
    Try
      ' Row numbers entered by the user count positions in sorted order.
      xrl = xgdata.GetSortedDataRows(True)
      If (check_dbadata_active() = False) Then
        Exit Sub
      End If
      resx = InputBox("Enter row number (1 to " & xrl.Count & ")")
      If resx = "" Then
        Exit Sub
      End If

      'Just a check on key one row number - integer value
      If IsNumeric(resx) = False Then
        MsgBox("Invalid value", MsgBoxStyle.Critical)
        Exit Sub
      End If

      ' Val of "2.7" is 2.7, which becomes 3 when assigned to the Integer.
      i = Val(resx)
      If i < 1 Or i > xrl.Count Then
        MsgBox("Invalid row number", MsgBoxStyle.Critical)
        Exit Sub
      End If
      'Goto this found row.
      For rowno = i - 1 To xrl.Count - 1
        drow = CType(xrl.Item(rowno), Xceed.Grid.DataRow)
        If drow.Visible Then
          get_row_new(False, False)
          Exit Sub
        End If
      Next
      goto_lastrow()
    Catch excep As Exception
      err_msg_simple("dbarow2 > mengoto_Click: ", excep.Message, "")
    End Try
  End Sub
  Private Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
    'get the help file
    show_help(20, Me)
  End Sub
  Private Sub meninc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _meninc_0.Click, _meninc_1.Click
    ' The menu item's Tag holds its index.
    Dim Index As Short = Val(eventSender.tag)
    include(Index)
  End Sub
  Private Sub include(ByVal index As Integer)
    Dim i As Short
    Dim drow As Xceed.Grid.DataRow
    Dim newval As Boolean

    Try
      ' Index 0 ticks the include box on every row; any other index clears it.
      If index = 0 Then
        newval = True
      Else
        newval = False
      End If
      For i = 0 To xg.DataRows.Count - 1
        drow = CType(xg.DataRows.Item(i), Xceed.Grid.DataRow)
        drow.Cells(1).Value = newval
      Next
    Catch excep As Exception
      err_msg_simple("dbarow2 > include: ", Err.Description, "")
      Exit Sub
    End Try
  End Sub
  Private Sub menlast_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menlast.Click
    'Go to the last row and change the row we are current seeing
    goto_lastrow()
  End Sub
End Class
