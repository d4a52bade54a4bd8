Imports aqtdbinterface
Imports Xceed.Editors


Partial Friend Class dbarownew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each column of xgdata, finds the xg row with the same Tag. If get_autoval reports that
    ''' column as auto-valued, it copies the display text of source row rowno into cells 4 and 7.
    ''' Nothing is done for upmode "I" or "N", or when the form has no auto fields.
    ''' </summary>
    Private Sub set_auto()
        On Error GoTo err_handler
        Dim tmps As String
        Dim c As Short
        Dim tp As Xceed.Grid.DataRow
        Dim scp As aqtcolinfo
        Dim sr As Xceed.Grid.DataRow

        If Not has_auto_fields Then Exit Sub
        If upmode = "I" Or upmode = "N" Then Exit Sub
        If xgdata Is Nothing Then Exit Sub
        ' rowno must index an existing row: with 3 data rows, rowno 3 exits here.
        If xgdata.DataRows.Count <= 0 Or rowno > xgdata.DataRows.Count - 1 Then Exit Sub

        sr = xgdata.DataRows(rowno)
        For c = 0 To xgdata.Columns.Count - 1
            tp = Nothing
            ' Linear search matched with Object.Equals, so a column and its xg row must carry
            ' equal Tags; the first match wins.
            For Each row As Xceed.Grid.DataRow In xg.DataRows
                If Object.Equals(row.Tag, xgdata.Columns(c).Tag) Then
                    tp = row
                    Exit For
                End If
            Next
            If tp Is Nothing Then
                'Column not found - continue
                GoTo nxt_auto
            End If
            ' Only an aqtcolinfo tag supplies the colname that get_autoval needs.
            If Not TypeOf tp.Tag Is aqtcolinfo Then GoTo nxt_auto
            scp = CType(tp.Tag, aqtcolinfo)

            If get_autoval(dbarow_tabname_quoted, scp.colname) Then
                tmps = sr.Cells(c).GetDisplayText()
                ' A Nothing display text shows the null display text in cell 4 and leaves cell 7
                ' empty.
                If tmps IsNot Nothing Then
                    tp.Cells(4).Value = tmps
                    tp.Cells(7).Value = tmps
                Else
                    tp.Cells(4).Value = opt.null_display(db)
                    tp.Cells(7).Value = ""
                End If
            End If
nxt_auto:
        Next

        Exit Sub
' Any error ends the loop early, leaving the remaining auto columns unchanged.
err_handler:
        err_msg_simple("set_auto", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Builds the window title from database name, caption, mode and change marker. For example,
    ''' "SAMPLE", "EMP", upmode "U" and pending changes give "SAMPLE - EMP - Update Row*". An
    ''' unmatched upmode leaves the mode word empty.
    ''' </summary>
    Sub set_caption()

        Dim m_mode As String
        Try

            m_mode = ""
            Select Case upmode
                Case "*"
                    'Replace upmode with description
                    m_mode = "Display"
                Case "I", "N"
                    m_mode = "Insert"
                Case "D"
                    m_mode = "Delete"
                Case "U"
                    m_mode = "Update"
            End Select
            Text = IIf(dbarow_dbname = "", "", dbarow_dbname & " - ") & dbarow_caption & " - " & m_mode & " Row" & IIf(has_made_changes = True, "*", "")
        Catch ex As Exception
            err_msg_simple("dbarow2 > set_caption: ", ex.Message, "")
        End Try

        Exit Sub

    End Sub
    ''' <summary>
    ''' Checks the text against the row's type code in cell 5 and colours cell 4 red when it fails,
    ''' black otherwise. Warnings are appended to statupd, so callers set statupd first. setwhite
    ''' True skips all checks and resets the colour to black.
    ''' </summary>
    Private Sub set_cell_colour(ByRef dr As Xceed.Grid.DataRow, ByRef setwhite As Boolean, Optional ByVal txt As String = "")
        On Error GoTo err_handler

        Dim tlen As Integer
        Dim tmpupper As Integer
        Dim tstr As String
        Dim fcolor As Color = Color.White

        If Not setwhite Then

            tstr = txt
            ' No check is made in display mode "*", nor for empty, null-looking, "?" or "(auto)"
            ' text; these fall through as valid.
            If upmode <> "*" Then
                If tstr <> "" Then
                    If Not isnullstring(tstr) Then
                        If tstr <> "?" Then
                            If tstr <> "(auto)" Then
                                Select Case dr.Cells(5).Value
                                    Case "C"
                                        tlen = Len(tstr)
                                        If quotestrings = True Then
                                            ' With quotestrings on, surrounding quotes are not
                                            ' counted: "'abc'" has tlen 3.
                                            If strLeft(tstr, 1) = "'" And strRight(tstr, 1) = "'" Then
                                                tlen = tlen - 2
                                            End If
                                        End If
                                        tmpupper = Val(dr.Cells(6).Value)
                                        ' A limit of 0 means no limit. With limit 5, "abcdef"
                                        ' (tlen 6) turns red and adds the warning.
                                        If tlen > tmpupper And tmpupper <> 0 Then
                                            fcolor = Color.Red
                                            statupd.Text = statupd.Text & ". Warning: value is too long."
                                        End If
                                    Case "N"
                                        If Not IsNumeric(tstr) Then
                                            fcolor = Color.Red
                                            statupd.Text = statupd.Text & ". Warning: value is not numeric"
                                        End If
                                    Case Else
                                        ' Type codes other than "C" and "N" return here, so the
                                        ' cell keeps whatever colour it had.
                                        Exit Sub
                                End Select

                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' White marks a passing value and is written to the cell as Black.
        If dr.Cells(4).ForeColor <> fcolor Then
            If fcolor = Color.White Then fcolor = Color.Black
            dr.Cells(4).ForeColor = fcolor
        End If
        Exit Sub
err_handler:
        err_msg_simple("set_cell_colour", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Reacts to text typed into the value column (index 4) once loading is over. It sets
    ''' has_made_changes and flags the row: cell 1 in insert modes, cell 2 otherwise. It then
    ''' reports the text length and re-runs the colour check.
    ''' </summary>
    Private Sub editor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If formload Then Exit Sub
            If xg.Columns.IndexOf(xg.CurrentColumn) <> 4 Then Exit Sub
            If xg.DataRows.Count < 1 Then Exit Sub
            If xg.CurrentRow Is Nothing Then Exit Sub   'Grid can be defocused when return key is pressed to close 'Add row' window
            Dim dr As Xceed.Grid.DataRow = CType(xg.CurrentRow, Xceed.Grid.DataRow)
            has_made_changes = True

            If upmode = "N" Or upmode = "I" Then
                dr.Cells(1).Value = True
            Else
                dr.Cells(2).Value = True
            End If
            Dim l As Integer
            Dim t1 As String
            If xg.CurrentCell IsNot Nothing Then
                ' While the editor is open, its textbox is also set multiline, with AcceptsReturn
                ' taken from acceptsReturn on every change.
                If xg.CurrentCell.CellEditorControl IsNot Nothing Then 'If cell is being edited, get length from edit box
                    l = CType(xg.CurrentCell.CellEditorControl, WinTextBox).TextBoxArea.TextLength
                    t1 = l.ToString
                    CType(xg.CurrentCell.CellEditorControl, WinTextBox).TextBoxArea.Multiline = True
                    CType(xg.CurrentCell.CellEditorControl, WinTextBox).TextBoxArea.AcceptsReturn = acceptsReturn
                Else ' If not, get text length from cell value
                    l = xg.CurrentCell.Value.ToString.Length
                    t1 = l.ToString
                End If
                ' statupd is overwritten here, so any warnings set_cell_colour appends follow the
                ' length text.
                statupd.Text = "Text length: " & format_word("character", t1, True)

                ' The colour check uses the same source as the length: the live editor text while
                ' editing, else the committed cell value.
                If xg.CurrentCell.CellEditorControl IsNot Nothing Then
                    set_cell_colour(dr, False, CType(xg.CurrentCell.CellEditorControl, WinTextBox).TextBoxArea.Text)
                Else
                    set_cell_colour(dr, False, xg.CurrentCell.Value.ToString)
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbarow2 > editor_TextChanged: ", ex.Message, "")
        End Try
        Exit Sub

    End Sub

    ''' <summary>
    ''' Fills three status labels: type text from cell 3, the column name from the tag, and the
    ''' description from get_coldesc. Each label is hidden when its text is empty. Rows without an
    ''' aqtcolinfo tag leave the labels untouched.
    ''' </summary>
    Private Sub set_col_names(ByRef statbar As StatusStrip, ByRef dr As Xceed.Grid.DataRow) 'Displays column names in the bottom status bar
        Try
            If Not TypeOf dr.Tag Is aqtcolinfo Then Exit Sub
            Dim cp As aqtcolinfo = CType(dr.Tag, aqtcolinfo)
            tsslType.Text = dr.Cells(3).Value
            tssName.Text = cp.colname
            tssl3.Text = get_coldesc(dbarow_tabname_quoted, cp.colname)
            Call resize_form()
            If tsslType.Text = "" Then tsslType.Visible = False Else tsslType.Visible = True
            If tssName.Text = "" Then tssName.Visible = False Else tssName.Visible = True
            If tssl3.Text = "" Then tssl3.Visible = False Else tssl3.Visible = True
        Catch ex As Exception
            err_msg_simple("dbarow2 > set_col_names: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Converts cell 4 of every tagged row with do_disp_nondisp, using column type and precision.
    ''' Cell 7 is then rebuilt from the new cell 4 with do_nondisp_disp. Finally display_mode is
    ''' cleared.
    ''' </summary>
    Private Sub change_disp_nondisp()
        Try

            Dim tmps As String
            Dim tmpn As String = opt.null_display(db)
            Dim cp As aqtcolinfo
            For Each row As Xceed.Grid.DataRow In xg.DataRows
                If TypeOf row.Tag Is aqtcolinfo Then
                    cp = CType(row.Tag, aqtcolinfo)
                    tmps = row.Cells(4).Value
                    row.Cells(4).Value = do_disp_nondisp(tmps, cp.coltype, cp.colprec, db)
                    row.Cells(7).Value = do_nondisp_disp(row.Cells(4).Value, cp.coltype, cp.colprec, db)
                End If
            Next
            display_mode = False
        Catch ex As Exception
            err_msg_simple("dbarow2 > change_disp_nondisp: ", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Does the same conversion as change_nondisp_disp_xg, except that bit columns receive Boolean
    ''' values rather than the strings "False"/"True".
    ''' </summary>
    Private Sub unused_change_nondisp_disp()
        On Error GoTo err_handler
        Dim tmps As String
        Dim dt As Database.date_type
        Dim tt As Database.time_type
        Dim afterone As Boolean
        Dim cp As aqtcolinfo
        afterone = False


        For Each row As Xceed.Grid.DataRow In xg.DataRows
            tmps = row.Cells(4).Value
            If TypeOf row.Tag Is aqtcolinfo Then
                cp = CType(row.Tag, aqtcolinfo)
                ' Null-looking text becomes the null display text before any type-specific
                ' formatting.
                If isnullstring(tmps) Then
                    row.Cells(4).Value = opt.null_display(db)
                Else
                    Select Case cp.coltype
                        Case Database.COL_TYPE_ENUM.DB_DT_DATE
                            dt = New Database.date_type
                            row.Cells(4).Value = format_date_change(tmps, db.dformat, False, afterone, dt, db)
                        Case Database.COL_TYPE_ENUM.DB_DT_TIME
                            tt = New Database.time_type
                            row.Cells(4).Value = format_time_change(tmps, db.tformat, False, afterone, tt, db)
                        Case Database.COL_TYPE_ENUM.DB_DT_TIMESTAMP
                            'check if column has user defined format
                            row.Cells(4).Value = format_timestamp_change(tmps, db.dformat, db.tformat, opt.date_format(db), opt.time_format(db), False, cp.colprec, db.showts = "A", db)
                        Case Database.COL_TYPE_ENUM.DB_DT_BIT 'Boolean, not AS/400
                            If db.aqt_type <> "Z" Then  'Change to true/false, use 'False'/'True' for AS/400 ranges
                                Select Case UCase(tmps)
                                    Case "FALSE"
                                        row.Cells(4).Value = False
                                    Case "TRUE"
                                        row.Cells(4).Value = True
                                End Select
                            End If
                        Case Else
                    End Select
                End If
            End If
        Next
        display_mode = True
        Exit Sub
err_handler:
        err_msg_simple("change_nondisp_disp", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Turns cell 4 of every tagged row into display form by column type and sets display_mode.
    ''' Untagged rows and types not listed keep their text unchanged.
    ''' </summary>
    Private Sub change_nondisp_disp_xg()
        On Error GoTo err_handler
        Dim tmps As String
        Dim afterone As Boolean = False
        Dim cp As aqtcolinfo

        For Each row As Xceed.Grid.DataRow In xg.DataRows
            tmps = row.Cells(4).Value
            If TypeOf row.Tag Is aqtcolinfo Then
                cp = CType(row.Tag, aqtcolinfo)
                If isnullstring(tmps) Then
                    row.Cells(4).Value = opt.null_display(db)
                Else
                    Select Case cp.coltype
                        Case Database.COL_TYPE_ENUM.DB_DT_DATE
                            Dim dt As New Database.date_type
                            row.Cells(4).Value = format_date_change(tmps, db.dformat, False, afterone, dt, db)
                        Case Database.COL_TYPE_ENUM.DB_DT_TIME
                            Dim tt As New Database.time_type
                            row.Cells(4).Value = format_time_change(tmps, db.tformat, False, afterone, tt, db)
                        Case Database.COL_TYPE_ENUM.DB_DT_TIMESTAMP
                            'check if column has user defined format
                            row.Cells(4).Value = format_timestamp_change(tmps, db.dformat, db.tformat, opt.date_format(db), opt.time_format(db), False, cp.colprec, db.showts = "A", db)
                        Case Database.COL_TYPE_ENUM.DB_DT_BIT 'Boolean, not AS/400
                            If db.aqt_type <> "Z" Then  'Change to true/false, use 'False'/'True' for AS/400 ranges
                                ' The match ignores case: "true" becomes "True". Any other text,
                                ' such as "1", is left as it is.
                                Select Case UCase(tmps)
                                    Case "FALSE"
                                        row.Cells(4).Value = "False"
                                    Case "TRUE"
                                        row.Cells(4).Value = "True"
                                End Select
                            End If
                        Case Else
                    End Select
                End If
            End If
        Next
        display_mode = True
        Exit Sub
err_handler:
        err_msg_simple("change_nondisp_disp", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Adds or removes literal quoting in cell 4 of every tagged row, according to quotestrings.
    ''' formload stays True throughout so editor_TextChanged ignores these writes.
    ''' </summary>
    Private Sub do_quote_strings()
        Dim j As Short
        Dim tquery As String
        Dim cp As aqtcolinfo
        Dim reenter As Boolean
        Dim ep As Xceed.Grid.DataRow
        On Error GoTo err_handler

        formload = True
        For Each row As Xceed.Grid.DataRow In xg.DataRows
            If TypeOf row.Tag Is aqtcolinfo Then
                cp = CType(row.Tag, aqtcolinfo)
                tquery = row.Cells(4).Value
                ' An open editor is closed so the new Value can be written, then reopened further
                ' down.
                If row.Cells(4).IsBeingEdited Then
                    row.Cells(4).LeaveEdit(True)
                    reenter = True
                    ep = row
                End If
                j = cp.coltype
                If quotestrings Then
                    ' With the to_date box shown and checked, type code 11 is rendered by
                    ' format_date_todate from cell 3 and the current text.
                    If chktdate.Visible And chktdate.Checked And j = 11 Then
                        row.Cells(4).Value = format_date_todate(row.Cells(3).Value, db, tquery)
                    ElseIf tquery <> "?" And Not isaqtfile(tquery) Then
                        row.Cells(4).Value = format_literal(db, tquery, j, 0, False, False)
                    End If
                Else
                    ' When unquoting, "NULL" in any case becomes the null display text.
                    If UCase(tquery) = "NULL" Then
                        row.Cells(4).Value = opt.null_display(db)
                    Else
                        Select Case j
                            ' Covers every enum value from date to timestamp. A to_date wrapper is
                            ' unwrapped first; if the text then starts with db.datechar, its first
                            ' and last characters are dropped.
                            Case Database.COL_TYPE_ENUM.DB_DT_DATE To Database.COL_TYPE_ENUM.DB_DT_TIMESTAMP 'Datetime types
                                If StrComp(Strings.Left(tquery, 7), "to_date", CompareMethod.Text) = 0 Then
                                    tquery = unformat_date_todate(db, tquery)
                                    row.Cells(4).Value = tquery
                                End If
                                If Strings.Left(tquery, 1) = db.datechar And Len(tquery) >= 2 Then row.Cells(4).Value = Mid(tquery, 2, Len(tquery) - 2)
                            Case Database.COL_TYPE_ENUM.DB_DT_BIT
                                Select Case tquery
                                    Case "1"
                                        row.Cells(4).Value = "TRUE"
                                    Case "0"
                                        row.Cells(4).Value = "FALSE"
                                    Case Else
                                        row.Cells(4).Value = tquery
                                End Select
                            Case Database.COL_TYPE_ENUM.DB_DT_BINARY 'BINARY
                                ' The match is case-sensitive. "HEXTORAW('ABCD')" gives "ABCD')"
                                ' after Mid, then "0x" plus "ABCD" once the last 2 characters are
                                ' cut.
                                If StrComp(Strings.Left(tquery, 10), "HEXTORAW('") = 0 Then
                                    tquery = Mid(tquery, 11)
                                    row.Cells(4).Value = "0x" & Strings.Left(tquery, Len(tquery) - 2)
                                End If
                            Case Else 'Character
                                ' Removes the outer quotes and undoes doubled quotes: "'it''s'"
                                ' becomes "it's". The length check keeps a lone "'" from reaching
                                ' Mid with a negative length.
                                If Strings.Left(tquery, 1) = "'" And Len(tquery) >= 2 Then
                                    row.Cells(4).Value = Mid(tquery, 2, Len(tquery) - 2)
                                    row.Cells(4).Value = Replace(row.Cells(4).Value, "''", "'")
                                End If
                        End Select
                    End If
                End If
                If reenter Then row.Cells(4).EnterEdit()
                ' The flag is cleared per row so only the row that was being edited is reopened.
                reenter = False
            End If
        Next
        formload = False
        Exit Sub
err_handler:
        ' formload is reset on failure too, otherwise later typing would be ignored.
        formload = False
        err_msg_simple("do_quote_strings", Err.Description, "")

    End Sub
End Class
