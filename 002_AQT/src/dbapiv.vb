' Configures a pivot of the grid held by f: the user picks group columns, a pivot column, an
' optional analysis column and, for numeric or date pivots, slot upper bounds, all kept in the
' global pivot_options. set_options validates the controls and writes pivot_options. OK, Preview,
' Save and Generate SQL each call it first and stop when it returns False. load_options does the
' reverse, filling the controls from pivot_options on Load and after a spec file is read. The
' form's own grid xg is used in two modes: slot entry while showing_slots is True, otherwise the
' preview result.
Option Strict Off
Option Explicit On
Imports aqtdbinterface

Friend Class dbapiv
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Source form whose grid (f.GetXG) supplies the column titles, types and data used by every
	''' list, check and pivot here.
	''' </summary>
	Public f As dbadata
    ''' <summary>
    ''' Table name placed in the FROM clause of the generated SQL.
    ''' </summary>
    Public Tname As String
    ''' <summary>
    ''' True only while xg holds slot-entry rows; set_options reads slot bounds from xg only in this
    ''' state, and preview and check_pivot_type reset it.
    ''' </summary>
    Dim showing_slots As Boolean
    ''' <summary>
    ''' Database handed to do_pivot_xg for the preview; SQL generation uses f.db instead.
    ''' </summary>
    Public db As AQTDatabase

    ''' <summary>
    ''' Shows the slot controls only when the pivot column's col_type2 is N, D, S or T; any other
    ''' type hides the slot panel, empties xg and leaves slot mode. An empty name, an unknown column
    ''' or a Tag that is not aqtcolinfo exits with the controls unchanged.
    ''' </summary>
    Private Sub check_pivot_type(ByRef colname As String)
        If colname = "" Then Exit Sub
        Dim colno As Integer = -1
        colno = grid_get_colno_from_name_xg(f.GetXG(), colname, True)
        If colno = -1 Then Exit Sub
        If TypeOf f.GetXG.Columns(colno).Tag Is aqtcolinfo Then
            Dim c As aqtcolinfo = CType(f.GetXG.Columns(colno).Tag, aqtcolinfo)
            Select Case col_type2(c.coltype)
                Case "N", "D", "S", "T"
                    chkslots.Visible = True
                    comslots.Visible = True
                Case Else
                    chkslots.Visible = False
                    comslots.Visible = False
                    fpslot.Visible = False
                    showing_slots = False
                    ' With the slot panel hidden, xg takes the full width of fp1 again.
                    xg.Width = fp1.Width
                    xg.DataRows.Clear()
                    xg.Columns.Clear()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Builds a two-level query: the inner SELECT turns each pivot value (or slot) into its own
    ''' column through CASE WHEN, or IIF when the database type is "A". The outer SELECT then
    ''' aggregates those columns per group. The text is shown to the user, never run, and the
    ''' function's return value stays the empty string on every path. It exits silently if the pivot
    ''' column is missing or do_pivot_slots_xg returns True.
    ''' </summary>
    Private Function gen_pivot_sql_xg(ByRef from_xg As Xceed.Grid.GridControl, ByRef Tname As String, ByRef db As AQTDatabase, ByRef isnumeric_Renamed As Boolean) As String

        On Error GoTo Err

        ' This function generates SQL for a pivot - it can do so from slots or
        ' defined subsets or columns

        Dim sql_str, str4 As String
        Dim analysis_short_col As Short
        Dim num_buckets_used As Short
        Dim short_col As Integer
        Dim condition_str, less_than, greater_than, use_str As String
        Dim use_strs(1) As String
        Dim bucket_vals(1) As String
        Dim wholecol_str As String
        Dim analysis_str As String
        Dim Fieldnames_str As String
        Dim pivot_col_str As String

        greater_than = "" : num_buckets_used = 0 : wholecol_str = "total" : less_than = ""

        gen_pivot_sql_xg = ""

        Dim db_type As String = get_aqt_type(db)


        ' Tabulation aggregates with max, so each cell keeps a single value rather than a total.
        ' Otherwise sum adds up the analysis values.
        Dim tab As Boolean = pivot_options.tabulation
        Dim agg As String
        If tab Then agg = "max" Else agg = "sum"
        Dim null_str As String
        If tab Then null_str = "null" Else null_str = "0"


        ' Find position of the pivot column
        analysis_short_col = CType(grid_get_colno_from_name_xg(from_xg, pivot_options.pivot_col, True), Short)
        If analysis_short_col = -1 Then Exit Function

        ' After this call, bucket_vals (1-based) is read as the list of pivot values to become
        ' columns and num_buckets_used as their count. A True return abandons generation.
        If do_pivot_slots_xg(db, from_xg, from_xg.DataRows.Count - 1, analysis_short_col, num_buckets_used, bucket_vals, False) Then
            Exit Function
        End If

        Dim use_buckets As Boolean = False      'whether any buckets are used

        ' Slots apply only to N or D pivots with slots switched on. set_options has already folded
        ' S into D. When slots apply, no "other" column is produced.
        use_buckets = (pivot_options.pivot_col_type = "N" Or pivot_options.pivot_col_type = "D") And pivot_options.use_buckets

        ' Sort the bucket vals passed back from do_pivot_slots
        If pivot_options.sort_cols Then
            ' Slot bounds were already sorted in set_options, so only plain distinct values are
            ' sorted here.
            If Not use_buckets Then
                do_sort_array(num_buckets_used, bucket_vals, False)
            End If
        End If

        ' Construct the names of the cols
        Fieldnames_str = ""
        pivot_col_str = format_col_name(db, pivot_options.pivot_col, False, False)

        ' Group columns are 1-based. For group columns A and B the list reads "A, B", and it is
        ' reused in both SELECTs, GROUP BY and ORDER BY.
        For short_col = 1 To CType(pivot_options.group_cols_num, Short)
            Fieldnames_str = Fieldnames_str & format_col_name(db, pivot_options.group_cols(CType(short_col, Short)), False, False)
            If short_col < pivot_options.group_cols_num Then Fieldnames_str = Fieldnames_str & ", "
        Next

        ' With no analysis column the expression is the constant 1, so under sum each column
        ' counts the matching rows.
        If pivot_options.analysis_col <> "" Then
            analysis_str = format_col_name(db, pivot_options.analysis_col, False, False)
        Else : analysis_str = "1"
        End If


        ' Generate the SQL

        sql_str = "--Note: this SQL may not work against all databases" & vbNewLine
        sql_str = sql_str & "select " & Fieldnames_str & ", " & vbNewLine
        ' Sized to num_buckets_used so the 1-based index fits. Element 0 is never used.
        If num_buckets_used > 0 Then ReDim use_strs(num_buckets_used)
        For short_col = 1 To num_buckets_used

            use_strs(short_col) = bucket_vals(short_col)
            ' An empty value gets the label "Col<n>", and a label longer than 30 characters keeps
            ' only its first 30. For example, a 35-character value is cut by 5.
            If use_strs(short_col) = "" Then use_strs(short_col) = "Col" & short_col
            If Len(use_strs(short_col)) > 30 Then use_strs(short_col) = Microsoft.VisualBasic.Left(use_strs(short_col), 30)
            ' For type "A" databases, dots in the label are turned into spaces.
            If db_type = "A" Then
                use_strs(short_col) = Replace(use_strs(short_col), ".", " ")
            End If
            ' Labels are wrapped in double quotes so they act as quoted column aliases. A null
            ' value is labelled NULL.
            If isnullstring(use_strs(short_col)) Then
                use_strs(short_col) = """NULL"""
            Else
                use_strs(short_col) = """" & use_strs(short_col) & """"
            End If

            ' For type "A", the inner columns are named col1..colN and the outer query aliases
            ' them to the labels. Elsewhere, the inner column already carries the quoted label, so
            ' the outer query aggregates that name.
            If db_type = "A" Then
                sql_str = sql_str & agg & "(col" & short_col & ") as " & use_strs(short_col)
            Else
                sql_str = sql_str & agg & "(" & use_strs(short_col) & ") as " & use_strs(short_col)
            End If


            ' With slots, the last column gets no comma. Without slots, the "other" column
            ' follows, so every bucket column needs one.
            If short_col < num_buckets_used Or use_buckets = False Then
                sql_str = sql_str & ", "
            End If
            sql_str = sql_str & vbNewLine
        Next

        ' Without slots, an extra "other" column collects rows whose pivot value is none of the
        ' listed values. For type "A" with 3 values it is col4.
        If use_buckets = False Then
            If db_type = "A" Then
                sql_str = sql_str & agg & "(col" & num_buckets_used + 1 & ") as other" & vbNewLine
            Else
                sql_str = sql_str & agg & "(other) as other" & vbNewLine
            End If
        End If
        ' The inner query repeats the group columns so the outer query can group on them.
        sql_str = sql_str & "from (" & vbNewLine

        sql_str = sql_str & "select " & Fieldnames_str & ", " & vbNewLine

        For short_col = 1 To num_buckets_used

            ' A null pivot value must be matched with IS NULL, because "=" never matches null.
            If isnullstring(bucket_vals(short_col)) Then
                use_str = """NULL"""
                condition_str = pivot_col_str & " is null "
            Else
                use_str = """" & bucket_vals(short_col) & """"
                ' When the pivot type is N, values go in unquoted. Otherwise they are quoted, with
                ' embedded single quotes doubled, so O'Neil becomes 'O''Neil'.
                If isnumeric_Renamed Then
                    condition_str = pivot_col_str & "=" & bucket_vals(short_col)
                Else
                    condition_str = pivot_col_str & "=" & "'" & Replace(bucket_vals(short_col), "'", "''") & "'"
                End If

                ' With slots, the equality test is replaced by a range from
                ' pivot_options.bucket_vals. For bounds 10 and 20: slot 1 is col<=10, slot 2 is
                ' col>10 and col<=20, and slot 3 is col>20 when buckets_inc_last is set.
                If use_buckets Then

                    ' Numeric bounds are inserted as they are, while date bounds go through
                    ' format_literal for this database. less_than and greater_than keep their
                    ' values from the previous slot until they are overwritten.
                    If pivot_options.pivot_col_type = "N" Then
                        If short_col <= pivot_options.num_buckets Then
                            less_than = pivot_options.bucket_vals(short_col)
                        End If
                        If short_col > 1 Then greater_than = pivot_options.bucket_vals(short_col - 1)
                    Else
                        If short_col <= pivot_options.num_buckets Then
                            less_than = format_literal(db, pivot_options.bucket_vals(short_col), 9, 0, True, False, False, "", False)
                        End If
                        If short_col > 1 Then
                            greater_than = format_literal(db, pivot_options.bucket_vals(short_col - 1), 9, 0, True, False, False, "", False)
                        End If
                    End If
                    If short_col = 1 Then
                        condition_str = pivot_col_str & "<=" & less_than
                    ElseIf short_col = pivot_options.num_buckets + 1 And pivot_options.buckets_inc_last Then
                        condition_str = pivot_col_str & ">" & greater_than
                    ElseIf short_col <= pivot_options.num_buckets Then
                        condition_str = pivot_col_str & ">" & greater_than & " and " & pivot_col_str & "<=" & less_than
                    End If

                End If

            End If

            use_str = """" & bucket_vals(short_col) & """"

            ' Rows that fail the condition contribute 0 to that column, so they do not affect the
            ' sum.
            If db_type = "A" Then
                sql_str = sql_str & "iif(" & condition_str & "," & analysis_str & ",0) as col" & short_col
            Else
                sql_str = sql_str & "case when " & condition_str & " then " & analysis_str & " else 0 end as " & use_strs(short_col)
            End If


            If short_col < num_buckets_used Or use_buckets = False Then
                sql_str = sql_str & ", "
            End If
            sql_str = sql_str & vbNewLine

        Next

        ' Builds the NOT IN list from the non-null values, then trims the trailing comma with
        ' Left. For values 1 and 2 the text goes from "1,2," to "1,2".
        If use_buckets = False Then

            str4 = ""
            For short_col = 1 To num_buckets_used
                If isnullstring(bucket_vals(short_col)) = False Then
                    If isnumeric_Renamed Then
                        str4 = str4 & bucket_vals(short_col) & ","
                    Else
                        str4 = str4 & "'" & Replace(bucket_vals(short_col), "'", "''") & "',"
                    End If
                End If
            Next
            str4 = Microsoft.VisualBasic.Left(str4, Len(str4) - 1)

            If db_type = "A" Then
                sql_str = sql_str & "iif(" & pivot_col_str & " not in (" & str4 & ")," & analysis_str & ",0) as col" & num_buckets_used + 1 & vbNewLine
            Else
                sql_str = sql_str & "case when " & pivot_col_str & " not in (" & str4 & ") then " & analysis_str & " else 0 end as other" & vbNewLine
            End If


        End If


        ' The inner query is aliased A. The outer query groups and orders by the same group
        ' columns.
        sql_str = sql_str & "from " & Tname & ") A " & vbNewLine
        sql_str = sql_str & "group by " & Fieldnames_str & vbNewLine
        sql_str = sql_str & "order by " & Fieldnames_str

        msg_box(sql_str, Me, "Pivot SQL", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)

        Exit Function


' Any runtime error is reported through err_msg_simple under the tag "comsql", and generation is
' abandoned.
Err:
        Dim emsg As String = "comsql"
        err_msg_simple(emsg, Err.Description, "")
        Exit Function

    End Function


    ''' <summary>
    ''' The group and pivot lists show every visible column. The analysis list starts with numeric
    ''' columns only; on Load, chktab_CheckedChanged then rebuilds it to match the tabulation
    ''' setting.
    ''' </summary>
    Private Sub load_options()

        ' Loads the values from global pivot_options into the form

        setlist(lstgroup, True)

        setlist(lstpiv, True, pivot_options.pivot_col)
        setlist(lstanal, False, pivot_options.analysis_col)

        Dim temp As String
        temp = lstpiv.Text
        ' Applies the slot-control rules to the preselected pivot column, because setlist
        ' suppresses the pivot list's change handler while it selects.
        check_pivot_type(temp)

        ' From here on, errors are skipped, so a stored value that a control rejects leaves that
        ' control as it was.
        On Error Resume Next

        chkanal.CheckState = set_check(pivot_options.no_anal_col)

        chksort.Checked = pivot_options.sort_cols
        chkslots.Checked = pivot_options.use_buckets

        chktab.CheckState = set_check(pivot_options.tabulation)


        Dim short_col As Short
        Dim short_col2 As Short
        ' Reselects each stored group column by matching its title. Titles no longer in the list
        ' are simply not selected.
        For short_col = 1 To pivot_options.group_cols_num
            For short_col2 = 0 To lstgroup.Items.Count - 1
                If pivot_options.group_cols(CType(short_col, Short)) = lstgroup.Items.Item(short_col2) Then lstgroup.SetSelected(short_col2, True)
            Next
        Next


        chknull.CheckState = set_check(pivot_options.buckets_inc_null)
        chklast.CheckState = set_check(pivot_options.buckets_inc_last)
        ' Cleared so the form signals no pivot unless comok later sets it.
        pivot_options.do_pivot = 0


    End Sub

    ''' <summary>
    ''' Returns True only after every check passes. Each failure shows a message and returns False.
    ''' pivot_options is written step by step, so a failure part way through leaves the fields set
    ''' before it updated.
    ''' </summary>
    Private Function set_options() As Boolean

        On Error GoTo Err

        ' Checks and, if valid, sets global variables pivot_options

        Dim short_col, num_grps As Short
        Dim temp_short, colno As Short
        Dim c As aqtcolinfo

        set_options = 0

        ' Get the Group Columns and check them
        num_grps = 0
        ' At most 10 group columns are allowed. The selected ones are stored 1-based in list
        ' order.
        If Me.lstgroup.SelectedItems.Count > 10 Then
            MsgBox("You can not specify more than 10 Group columns")
            Exit Function
        End If
        For short_col = 1 To lstgroup.Items.Count
            If lstgroup.GetSelected(short_col - 1) Then
                num_grps = num_grps + 1
                pivot_options.group_cols(num_grps) = lstgroup.Items.Item(short_col - 1).ToString()
            End If
        Next short_col
        pivot_options.group_cols_num = num_grps

        If num_grps = 0 Then
            MsgBox("You must specify at least one Group column")
            Exit Function
        End If
        If lstpiv.SelectedIndex < 0 Then
            MsgBox("Select a Pivot column")
            Exit Function
        End If
        ' Check Pivot differs from Group cols
        For short_col = 1 To pivot_options.group_cols_num
            If pivot_options.group_cols(short_col) = lstpiv.Text Then
                MsgBox("Pivot column cannot be the same as a Group column")
                Exit Function
            End If
        Next short_col

        pivot_options.pivot_col = lstpiv.Text

        pivot_options.tabulation = chktab.Checked

        ' The pivot type comes from the grid column's aqtcolinfo Tag. If the column is missing or
        ' the Tag is another type, the function returns False with no message.
        colno = CType(grid_get_colno_from_name_xg(f.GetXG, pivot_options.pivot_col, True), Short)
        If colno = -1 Then Exit Function
        If Not TypeOf f.GetXG.Columns(colno).Tag Is aqtcolinfo Then
            Exit Function
        End If
        c = CType(f.GetXG.Columns(colno).Tag, aqtcolinfo)
        pivot_options.pivot_col_type = col_type2(c.coltype)

        ' S is folded into D so later code treats it as a date for slots (IsDate check,
        ' format_literal).
        If pivot_options.pivot_col_type = "S" Then pivot_options.pivot_col_type = "D"


        ' In slot mode, the bounds are re-read from xg: blank rows are skipped, the remaining ones
        ' are packed into 1..n and sorted. Rows "20", "", "10" give num_buckets 2. Outside slot
        ' mode, the bounds from before are kept.
        If showing_slots Then
            pivot_options.num_buckets = CType(Me.xg.DataRows.Count, Short)
            If pivot_options.num_buckets > 0 Then
                ReDim pivot_options.bucket_vals(pivot_options.num_buckets)
            End If
            temp_short = 0
            For short_col = 1 To pivot_options.num_buckets
                If xg.DataRows(short_col - 1).Cells(0).Value <> "" Then
                    temp_short = temp_short + 1
                    pivot_options.bucket_vals(temp_short) = CType(xg.DataRows(short_col - 1).Cells(0).Value, String)
                End If
            Next short_col
            pivot_options.num_buckets = temp_short

            do_sort_array(pivot_options.num_buckets, pivot_options.bucket_vals, True)
        End If


        ' Slots count only if the checkbox is also visible, which check_pivot_type allows only for
        ' slottable pivot types.
        pivot_options.use_buckets = chkslots.Checked And chkslots.Visible

        If pivot_options.use_buckets Then
            ' For N pivots every bound must be numeric. Otherwise each bound must parse as a date
            ' and is rewritten in yyyy-MM-dd form, so the SQL gets one fixed format.
            For short_col = 1 To pivot_options.num_buckets

                If pivot_options.pivot_col_type = "N" Then
                    If Not IsNumeric(pivot_options.bucket_vals(short_col)) Then
                        MsgBox("Error - slot value " & pivot_options.bucket_vals(short_col) & " is not numeric")
                        Exit Function
                    End If
                Else
                    If Not IsDate(pivot_options.bucket_vals(short_col)) Then
                        MsgBox("Error - slot value " & pivot_options.bucket_vals(short_col) & " is not a valid date")
                        Exit Function
                    Else
                        pivot_options.bucket_vals(short_col) = Format(CDate(pivot_options.bucket_vals(short_col)), "yyyy-MM-dd")
                    End If
                End If
            Next short_col

        End If


        If pivot_options.use_buckets And pivot_options.num_buckets = 0 And _
                (pivot_options.pivot_col_type = "N" Or pivot_options.pivot_col_type = "D") Then
            MsgBox("You must define some slots")
            Exit Function
        End If

        pivot_options.buckets_inc_null = chknull.CheckState = CheckState.Checked
        pivot_options.buckets_inc_last = chklast.CheckState = CheckState.Checked

        pivot_options.no_anal_col = chkanal.CheckState = CheckState.Checked

        ' The analysis column is blanked when the list is empty or "no analysis column" is ticked,
        ' and the SQL then counts with the constant 1.
        If lstanal.Items.Count = 0 Or pivot_options.no_anal_col Then
            pivot_options.analysis_col = ""
        Else
            If lstanal.SelectedIndex < 0 Then
                MsgBox("Select an Analysis column")
                Exit Function
            End If
            ' Check Analysis differs from Group cols
            For short_col = 1 To pivot_options.group_cols_num
                If pivot_options.group_cols(short_col) = lstanal.Text Then
                    MsgBox("Analysis column cannot be the same as a Group column")
                    Exit Function
                End If
            Next short_col
            pivot_options.analysis_col = lstanal.Text
        End If

        ' Analysis and pivot may be the same column only when slots are used.
        If pivot_options.analysis_col = pivot_options.pivot_col And pivot_options.use_buckets = False Then
            MsgBox("Analysis column cannot be the same as Pivot column")
            Exit Function
        End If

        pivot_options.sort_cols = chksort.CheckState = CheckState.Checked


        Return True

        Exit Function

Err:
        Dim emsg As String = "set_options"
        err_msg_simple(emsg, Err.Description, "")
        Exit Function

    End Function

    ''' <summary>
    ''' Rebuilds lst from the visible grid columns. When allcols is False, only Int32, Decimal and
    ''' Double columns are kept. The entry whose title equals selectval is selected. The pivot
    ''' list's change handler is detached during the fill, whatever list is being filled, so these
    ''' selections do not trigger check_pivot_type.
    ''' </summary>
    Private Sub setlist(ByRef lst As System.Windows.Forms.ListBox, ByRef allcols As Boolean, Optional ByRef selectval As String = "")

        On Error GoTo Err

        Dim colname, coltype As String
        Dim col As Short

        lst.Items.Clear()
        RemoveHandler lstpiv.SelectedIndexChanged, AddressOf lstpiv_SelectedIndexChanged
        For col = 0 To CType(f.GetXG.Columns.Count - 1, Short)
            If f.GetXG.Columns.Item(col).Visible Then
                coltype = f.GetXG.Columns(col).DataType.ToString
                If allcols Or coltype = "System.Int32" Or coltype = "System.Decimal" Or coltype = "System.Double" Then
                    colname = f.GetXG.Columns(col).Title
                    lst.Items.Add(colname)
                    If colname = selectval Then
                        lst.SetSelected(lst.Items.Count - 1, True)
                    End If
                End If
            End If
        Next col
        AddHandler lstpiv.SelectedIndexChanged, AddressOf lstpiv_SelectedIndexChanged

        Exit Sub

Err:
        Dim emsg As String = "setlist"
        err_msg_simple(emsg, Err.Description, "")
        Exit Sub

    End Sub

    ''' <summary>
    ''' The slot button is enabled only while the box is ticked. Unticking also hides the slot panel
    ''' and empties xg.
    ''' </summary>
    Private Sub chkslots_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkslots.CheckStateChanged

        If chkslots.CheckState = CheckState.Checked Then
            comslots.Enabled = True
        Else : comslots.Enabled = False
        End If
        If Not chkslots.Checked Then
            fpslot.Visible = False
            xg.DataRows.Clear()
            xg.Columns.Clear()
            xg.Width = fp1.Width
        End If

    End Sub

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click

        Me.Close()
  
    End Sub

    ''' <summary>
    ''' Empties the slot grid and leaves one blank row ready for entry.
    ''' </summary>
    Private Sub comclear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comclear.Click

        xg.DataRows.Clear()
        xg.FixedFooterRows.Clear()
        xg.DataRows.AddNew.EndEdit()

    End Sub

    Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click

        Dim helpindex As Integer
        helpindex = 75

        show_help(helpindex, Me)

    End Sub

	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click

        ' do_pivot is set only once validation passes.
        If Not set_options() Then Exit Sub
        pivot_options.do_pivot = True

        Me.Close()

    End Sub

    ''' <summary>
    ''' Validates, leaves slot mode and runs the pivot into this form's xg as a preview. The row
    ''' selector is widened by 5 pixels per digit of the row count, so 150 rows give 25 + 3*5 = 40.
    ''' </summary>
    Private Sub comprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comprev.Click

        If Not set_options() Then Exit Sub

        showing_slots = False
        fpslot.Visible = False

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim pivot_coll As Collection = Nothing
        do_pivot_xg(db, f.GetXG, Me.xg, Me.ToolStripStatusLabel1, True)
        Me.xg.Visible = True
        Me.xg.Width = fp1.Width
        xg.Location = New Drawing.Point(fp1.Location.X, xg.Location.Y)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        xg.RowSelectorPane.Width = 25 + xg.DataRows.Count.ToString.Length * 5

    End Sub

	''' <summary>
	''' Turns xg into the slot-entry grid: a single column, numbered row selectors, the stored
	''' bounds preloaded in order and 5 blank rows added. xg is narrowed to make room for fpslot.
	''' </summary>
	Private Sub comslots_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comslots.Click


        On Error GoTo Err

        Dim numbuck As Integer

        xg.DataRows.Clear()
        xg.Columns.Clear()
		xg.FixedFooterRows.Clear()

        grid_setcols_xg(xg, "n", "400", False, "", "", "f", True, "Specify the upper bound of each slot", False, "")

		Dim cr As New Xceed.Grid.DataRow(CType(New NumberedRowSelector(), Xceed.Grid.RowSelector))
		xg.DataRowTemplate = cr
		xg.RowSelectorPane.Visible = True

        ' bucket_vals is Nothing until slots have been defined or loaded, so nothing is preloaded.
        If Not pivot_options.bucket_vals Is Nothing Then
            For numbuck = 1 To pivot_options.num_buckets
			    xg.DataRows.AddNew.EndEdit()
                xg.DataRows(numbuck - 1).Cells(0).Value = pivot_options.bucket_vals(numbuck)
            Next numbuck
        End If


        For numbuck = 1 To 5
            xg.DataRows.AddNew.EndEdit()
        Next numbuck

        showing_slots = True
        ' Leaves 40 pixels plus the slot panel's width beside the grid.
        xg.Width = Me.Width - 40 - fpslot.Width
        fpslot.Visible = True

        Exit Sub


Err:
        Dim emsg As String = "comslots_Click"
        err_msg_simple(emsg, Err.Description, "")
        Exit Sub

    End Sub

    ''' <summary>
    ''' Order matters here: the grid is set up and slots unticked before load_options restores the
    ''' saved state. chktab_CheckedChanged then rebuilds the analysis list and the state of the
    ''' no-analysis box for the restored tabulation setting.
    ''' </summary>
    Private Sub dbapiv_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        initialise_form(Me, False)
        init_menubar(Me.MainMenu1)

        xg.DataRows.Clear()
        xg.Columns.Clear()

        grid_setup_xg(xg, True, True, "simple")

        chkslots.CheckState = CheckState.Unchecked

        load_options()
        chktab_CheckedChanged(Nothing, Nothing)

    End Sub


    ''' <summary>
    ''' Re-evaluates which slot controls apply whenever the user picks another pivot column.
    ''' </summary>
    Private Sub lstpiv_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstpiv.SelectedIndexChanged


        Dim t1 As String = lstpiv.Text
        check_pivot_type(t1)

    End Sub


	Public Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click


        Me.Close()


    End Sub

	''' <summary>
	''' Prompts for a spec file and remembers it in pivot_file. It then reads the file and parses it
	''' into pivot_options. A non-empty Result is an error message, which is shown with the form
	''' left unchanged. On success, load_options refreshes the controls. A cancelled dialog returns
	''' an empty name and nothing happens.
	''' </summary>
	Public Sub menload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menload.Click


        On Error GoTo Err

        Dim data, now_file, Result As String

        now_file = get_open_file_name(pivot_file, _
                "Pivot File (pivot*.txt)|pivot*.txt|" & _
                            "Text Files (*.txt)|*.txt|" & _
                            "All Files (*.*)|*.*", _
                    1, "Load Pivot Options", Nothing, "")

        If now_file = "" Then Exit Sub

        pivot_file = now_file

        data = read_file(pivot_file, 0, False, True, False, True, True, "")

        Result = do_pivot_load_options(data)

        If Result <> "" Then
            MsgBox(Result)
            Exit Sub
        End If


        load_options()

        Me.ToolStripStatusLabel1.Text = "Pivot spec retrieved OK"

        Exit Sub


Err:
        Dim emsg As String = "menload"
        err_msg_simple(emsg, Err.Description, "")
        Exit Sub


    End Sub


	''' <summary>
	''' Validates first so the saved spec matches the controls, then writes do_pivot_save_options
	''' output to the chosen file. An empty result from save_file means success.
	''' </summary>
	Public Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click


        On Error GoTo Err

        Dim data, now_file, Result As String

        If Not set_options() Then
            Exit Sub
        End If

        now_file = get_save_file_name(pivot_file, _
                "Pivot File (pivot*.txt)|pivot*.txt|" & _
                            "Text Files (*.txt)|*.txt|" & _
                            "All Files (*.*)|*.*", _
                    1, "Save Pivot Options", "", True)

        If now_file = "" Then Exit Sub

        pivot_file = now_file

        data = do_pivot_save_options()

        Result = save_file(pivot_file, data, False, True, False, False, False, True)

        If Result = "" Then Result = "Pivot spec saved OK"

        Me.ToolStripStatusLabel1.Text = Result

        Exit Sub

Err:
        Dim emsg As String = "mensave"
        err_msg_simple(emsg, Err.Description, "")
        Exit Sub

    End Sub


    ''' <summary>
    ''' Adds 5 more blank rows to the slot grid.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim i As Short

        For i = 1 To 5
            xg.DataRows.AddNew.EndEdit()
        Next

    End Sub
    Private Sub dataRowTemplate1_BeginningEdit(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dataRowTemplate1.BeginningEdit

    End Sub

    ''' <summary>
    ''' In slot mode, editing the last row appends a fresh blank row, so there is always an empty
    ''' row at the bottom for the next bound.
    ''' </summary>
    Private Sub dataRowTemplate1_CellValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.CellValueChanged


        If TypeOf xg.CurrentRow Is Xceed.Grid.DataRow Then
            If showing_slots Then
                If xg.DataRows.IndexOf(CType(xg.CurrentRow, Xceed.Grid.DataRow)) = xg.DataRows(xg.DataRows.Count - 1).Index Then
                    xg.DataRows.AddNew.EndEdit()
                End If
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' With tabulation on, the analysis list offers every visible column, and "no analysis column"
    ''' is cleared and disabled. With it off, only numeric columns are listed, matching the sum
    ''' aggregate.
    ''' </summary>
    Private Sub chktab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chktab.CheckedChanged

        setlist(lstanal, chktab.Checked, pivot_options.analysis_col)

        If chktab.Checked Then chkanal.Checked = False
        chkanal.Enabled = Not chktab.Checked


    End Sub


    ''' <summary>
    ''' isnumeric is True only for an N pivot, which makes the SQL insert values unquoted.
    ''' </summary>
    Private Sub btnGenSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenSQL.Click

        If Not set_options() Then Exit Sub
        gen_pivot_sql_xg(f.GetXG(), Tname, f.db, pivot_options.pivot_col_type = "N")

    End Sub
    ''' <summary>
    ''' Sets the shared abort flag.
    ''' </summary>
    Private Sub comabort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        abort = True
    End Sub
End Class
