' Export options form for a database browser, covering the export-type tree, the text boxes and
' radio buttons that feed the shared export_options and output_html_options objects, and the
' saving and loading of those settings. Nearly every handler first checks that its options object
' exists, then copies one control's value into one option field. Some handlers also set
' changedsomething, and some skip work while setting_up is true. fast_export separately builds one
' SELECT that joins all of a table's columns into one delimited string per row, using the
' concatenation operator and conversion functions of the connected database type.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Xceed.Grid.Reporting
imports syncfusion.shared
imports System.IO
imports Microsoft.Win32
Partial Friend Class dbaoutput
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True by the delimiter, LOB-directory, LOB-prefix and LOB-filetype handlers whenever
    ''' they copy a new value into export_options.
    ''' </summary>
    Dim changedsomething As Boolean
    ''' <summary>
    ''' While True, txtdelim_TextChanged does not copy the box into export_options, and
    ''' optdelim_CheckedChanged does not move focus to txtdelim.
    ''' </summary>
    Dim setting_up As Boolean

    ''' <summary>
    ''' Passed to Set_tv_node_colors on every selection, and cleared by build_tv whenever the tree
    ''' is rebuilt.
    ''' </summary>
    Dim prevnode As TreeNode

    
    ''' <summary>
    ''' Returns "select &lt;expr&gt; from &lt;table&gt;", where &lt;expr&gt; joins every column as
    ''' text with the coldel separator between columns and stringdel around each column that is not
    ''' type class "N". Example with char column A and "N" column B, coldel ",", stringdel a double
    ''' quote, using || and no trimming or nulls: select '"' || A || '",' || B from the quoted
    ''' table. Any runtime error goes to L5, and the function then returns the "" set below.
    ''' </summary>
    Public Function fast_export(ByRef Tname As String, ByRef coldel As String, ByRef stringdel As String) As String
        On Error GoTo L5
        Dim val_expr As String
        Dim tabinfo_num As Short
        Dim schema As String
        Dim tab As String
        Dim colnum As Short
        Dim newcom, newcom2 As String
        Dim tabnum As Short
        Dim key As String

        Dim oraright_trim As Boolean
        Dim fst_con As String
        Dim db2mask As Boolean
        Dim pushstr As String

        fast_export = ""
        schema = ""
        tab = ""
        pushstr = ""

        If coldel = "" Then coldel = ","
        ' Right-trimming applies only to the O, A, DB2 and SQL Server-style types, and only when
        ' the right_trim option is on for this connection.
        oraright_trim = ((db.aqt_type = "O" Or db.aqt_type = "A" Or db.db2type Or db.sqltype) And opt.right_trim(db))
        db2mask = db.db2type
        ' Concatenation operator spliced between every piece: || by default, & for type A and +
        ' for sqltype.
        fst_con = " || "
        If db.aqt_type = "A" Then fst_con = " & "
        If db.sqltype Then fst_con = " + "
        split_tabname(db, Tname, schema, tab) 'Sets schema and tab using Tname

        ' Returns the tabinfo slot that holds this table's column list, and the loop below walks
        ' that list.
        tabinfo_num = get_colinfo(db, "", schema, tab, "", "", "", statmsg, Nothing)
        If stringdel = "" Then
            key = ""
            newcom2 = coldel
        Else
            key = "'" & stringdel & "'"
            newcom2 = "'" & stringdel & coldel & "'"
        End If

        newcom = "select "
        tabnum = 0
        For Each tabcol As column_type In tabinfo(tabinfo_num).cols
            tabnum = tabnum + 1
            colnum = col_type_rev(db.db_group, tabcol.type, False)
            If tabnum < tabinfo(tabinfo_num).cols.Count() Then
                newcom2 = newcom2
            Else
                newcom2 = key
            End If
            ' From the second column on, the operator goes in first, ahead of any pending literal
            ' text carried over from the previous column.
            If tabnum > 1 Then newcom = newcom & fst_con
            ' Works out an expression for the column's value. "C" columns use the name, trimmed if
            ' needed. Other columns are converted to char for sqltype and DB2, and "S" columns get
            ' an explicit date-time format on O and sqltype.
            Select Case col_type2(colnum)
                Case "C"
                    val_expr = format_col_name(db, tabcol.Name)
                    If oraright_trim Then val_expr = "rtrim(" & val_expr & ")"
                Case Else
                    val_expr = format_col_name(db, tabcol.Name)
                    If db.sqltype Then
                        val_expr = "convert(char," & format_col_name(db, tabcol.Name) & ")"
                        If oraright_trim Then val_expr = "rtrim(" & val_expr & ")"
                    End If
                    If db2mask Then
                        val_expr = "char(" & format_col_name(db, tabcol.Name) & ")"
                        If oraright_trim Then val_expr = "rtrim(" & val_expr & ")"
                    End If
                    Select Case col_type2(colnum)
                        Case "S"
                            If db.aqt_type = "O" Then val_expr = "to_char(" & format_col_name(db, tabcol.Name) & ",'yyyy-mm-dd hh24:mi:ss')"
                            If db.sqltype Then val_expr = "rtrim(convert(char," & format_col_name(db, tabcol.Name) & ",20))"
                    End Select
            End Select
            ' Nullable columns are wrapped so a NULL gives an empty string on types 3, 4, I, E, M
            ' and D. Other types are left unwrapped.
            If tabcol.nulls = "Y" Then
                Select Case db.aqt_type
                    Case "3", "4" : val_expr = "case when " & format_col_name(db, tabcol.Name) & " is null then '' else " & val_expr & " end"
                    Case "I" : val_expr = "nvl(" & val_expr & ",'')"
                    Case "E", "M", "D" : val_expr = "coalesce(" & val_expr & ",'')"
                End Select
            End If
            ' pushstr holds literal text that has not been written yet: the closing delimiter of
            ' the previous column, then its coldel. Each column flushes it as a quoted literal,
            ' with embedded apostrophes doubled, before its own value expression.
            Select Case col_type2(colnum)
                ' "N" columns get no surrounding delimiter, so only the pending text is flushed
                ' and nothing is carried forward.
                Case "N"
                    If pushstr <> "" Then pushstr = "'" & Replace(pushstr, "'", "''") & "'" & fst_con
                    newcom = newcom & pushstr & val_expr
                    pushstr = ""
                Case Else
                    ' Type A "S" columns are enclosed in # characters instead of stringdel. The #
                    ' is added to the pending text so it opens the value, then left pending so it
                    ' closes it.
                    If col_type2(colnum) = "S" And db.aqt_type = "A" Then
                        pushstr = pushstr & "#"
                        If pushstr <> "" Then pushstr = "'" & Replace(pushstr, "'", "''") & "'" & fst_con
                        newcom = newcom & pushstr & val_expr
                        pushstr = "#"
                    Else
                        ' Opening stringdel joins the pending text. Closing stringdel becomes the
                        ' new pending text. With an empty stringdel and nothing pending, no
                        ' literal is written.
                        pushstr = pushstr & stringdel
                        If pushstr <> "" Then pushstr = "'" & Replace(pushstr, "'", "''") & "'" & fst_con
                        newcom = newcom & pushstr & val_expr
                        pushstr = stringdel
                    End If
            End Select
            ' The separator goes after every column but the last, so the output never ends with
            ' coldel.
            If tabnum < tabinfo(tabinfo_num).cols.Count() Then
                pushstr = pushstr & coldel
            End If
        Next tabcol
        ' Flushes a closing delimiter left by the last column. With no columns at all, the result
        ' is "select  from <table>".
        If pushstr <> "" Then
            newcom = newcom & fst_con & "'" & Replace(pushstr, "'", "''") & "'"
        End If

        Return newcom & " from " & tabinfo(tabinfo_num).tname_quoted
        Exit Function
L5:
        err_msg_simple("fast_export", Err.Description, "")
    End Function


    ''' <summary>
    ''' Serialises the current options, including the per-table settings stored by
    ''' SaveOptions_AllTables, and shows the resulting text in a message box. A blank insert table
    ''' name is first filled with this form's Tname.
    ''' </summary>
    Public Sub meng_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles meng.Click
        Try
            Dim s As String

            If export_options Is Nothing Then Exit Sub
            If export_options.insert_tabname = "" Then
                export_options.insert_tabname = Tname
            End If
            SaveOptions_AllTables()                     '5.1

            s = export_save_settings(export_options, db)

            msg_box(s, Me, "Export Options")
        Catch ex As Exception
        End Try
    End Sub

    Public Sub menhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menhelp.Click
        Try
            show_help(51, Me)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Loads options from a text file chosen by the user. Errors raised before a file is chosen
    ''' jump straight to L1 and end silently. After that, they go to L0, which reports an invalid
    ''' format.
    ''' </summary>
    Public Sub menopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menopen.Click
        On Error GoTo L1
        Dim s As String
        Dim err_msg As String
        Dim filename As String

        err_msg = ""

        filename = get_open_file_name(export_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv")
        If filename <> "" Then
            On Error GoTo L0
            export_filename = filename
            s = get_file_text(filename, err_msg)
            If err_msg <> "" Then
                MsgBox(err_msg)
                Exit Sub
            End If
            ' Parses the file text into export_options. A non-empty return value is an error
            ' message, and the form is not refreshed.
            err_msg = export_set_options(export_options, s, export_all_tables_in_schema, False) 'Re-read in options
            If err_msg <> "" Then
                MsgBox(err_msg)
                Exit Sub
            End If
            ' Pushes the reloaded options back into the form's controls.
            set_options(True)
        End If
        Exit Sub
' Falls through into L1, so the message is the only action before the sub ends.
L0:
        MsgBox("Note: file in invalid format. Will not be loaded.")
L1:
    End Sub
    ''' <summary>
    ''' Writes the same serialised settings that meng_Click displays to a file chosen by the user.
    ''' Nothing happens if the dialog returns an empty name.
    ''' </summary>
    Public Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
        Try
            Dim s, filename As String
            filename = get_save_file_name(export_filename, "All Files (*.*)|*.*|Text Files (*.txt)|*.txt|csv Files (*.csv)|*.csv")
            If filename <> "" Then
                SaveOptions_AllTables()                     '5.1
                s = export_save_settings(export_options, db)    '5.1
                Call save_to_file(filename, s, True, True)
            End If
        Catch ex As Exception
            err_msg_simple("dbaoutput > mensave: ", ex.Message, "")
        End Try
    End Sub

    Private Sub opt_nul_CheckedChanged_unused(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Each of the three radio buttons stores its index in Tag. CheckedChanged also fires on the
    ''' button being cleared, so only the newly checked one does the work.
    ''' </summary>
    Private Sub optdelim_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optdelim0.CheckedChanged, optdelim1.CheckedChanged, optdelim2.CheckedChanged
        Try
            If export_options Is Nothing Then Exit Sub


            If eventSender.Checked Then
                Dim Index As Short = CShort(Val(eventSender.tag))
                ' Only index 2 lets the user type a delimiter of their own.
                txtdelim.Enabled = (Index = 2)
                ' get_csv_delim supplies the delimiter for the chosen button, and it is copied
                ' into both delimiter fields.
                export_options.delim = get_csv_delim()  '5.2
                export_options.csv_delim = export_options.delim
                If Index = 2 And Not setting_up Then
                    txtdelim.Focus()
                End If
                changedsomething = True
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the export-type tree from scratch. Each child node's key (del, fixed, html, insert,
    ''' excel, grid, xml, json) is the Name that tvopt_NodeClick passes to nodeclick. Image keys
    ''' come from dbamdi.imglAQT.
    ''' </summary>
    Overloads Sub build_tv()
        Try
            tvopt.Nodes.Clear()
            tvopt.ImageList = dbamdi.imglAQT
            tvopt.ItemHeight = 25
            Dim root As TreeNode = tvopt.Nodes.Add("opt", "Export to...", "export", "export")

            Dim node As TreeNode = root.Nodes.Add("del", "Delimited File", "csv2", "csv2")
            node = root.Nodes.Add("fixed", "Fixed Format", "nonprop", "nonprop")
            node = root.Nodes.Add("html", "HTML", "html", "html")
            node = root.Nodes.Add("insert", "Insert Statements", "sql", "sql")
            node = root.Nodes.Add("excel", "Excel", "excel", "excel")
            node = root.Nodes.Add("grid", "Grid File", "table", "table")
            node = root.Nodes.Add("xml", "xml".ToUpper, "xml", "xml")
            node = root.Nodes.Add("json", "json".ToUpper, "json", "json")

            ' The old nodes were cleared, so the old previous node must not be recoloured.
            prevnode = Nothing

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Tag gives the style index, which is stored as styletype. Index 0 disables the style text and
    ''' combo, and index 2 disables the style frame.
    ''' </summary>
    Private Sub optstyle_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optstyle_0.CheckedChanged, _optstyle_1.CheckedChanged, _optstyle_2.CheckedChanged
        Try
            If output_html_options Is Nothing Then Exit Sub

            If eventSender.Checked Then
                Dim Index As Short = CShort(Val(eventSender.tag))
                Dim flg As Boolean = (Index > 0)
                txthstyle.Enabled = flg
                comhstyle.Enabled = flg
                frmhstyle.Enabled = (Index <> 2)

                output_html_options.styletype = Index
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fires on mouse clicks only, so selecting a node with the keyboard recolours it via
    ''' AfterSelect but does not call nodeclick.
    ''' </summary>
    Private Sub tvopt_NodeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvopt.NodeMouseClick
        Try
            nodeclick(eventArgs.Node.Name)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub tvopt_AfterSelect(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles tvopt.AfterSelect
        Try
            Set_tv_node_colors(eventArgs.Node, prevnode)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtafter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtafter.TextChanged
        Try
            export_options.end_text = txtafter.Text     '5.2
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Edits the text in the shared txtdetail variable through the dbatxtdetail modal dialog.
    ''' Writing it back raises TextChanged, which stores it as end_text.
    ''' </summary>
    Private Sub txtafter_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtafter.DoubleClick
        Try
            txtdetail = txtafter.Text
            dbatxtdetail.ShowDialog()
            txtafter.Text = txtdetail
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtbefore_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtbefore.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.start_text = txtbefore.Text     '5.2
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same round trip as txtafter_DoubleClick. The returned text reaches start_text through
    ''' txtbefore_TextChanged.
    ''' </summary>
    Private Sub txtbefore_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtbefore.DoubleClick
        Try
            txtdetail = txtbefore.Text
            dbatxtdetail.ShowDialog()
            txtbefore.Text = txtdetail
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtblob_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtblob.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.lob_filetype = txtblob.Text    '5.2
            changedsomething = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtctl_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtctl.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.ctlfile_name = txtctl.Text   '5.2
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtdelim_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdelim.TextChanged
        Try
            ' Skipped during setup, so filling the box does not overwrite the delimiter fields.
            ' Otherwise the typed text becomes delim and both csv delimiter fields.
            If export_options Is Nothing Or setting_up Then Exit Sub
            export_options.delim = txtdelim.Text    '5.2
            export_options.csv_delim = export_options.delim
            export_options.csv_delim2 = export_options.delim
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtdelim_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdelim.Leave
        Try


        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtfile_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    Private Sub txthborder_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txthborder.TextChanged
        Try
            If output_html_options Is Nothing Then Exit Sub
            ' Val turns non-numeric text into 0, for example "abc" gives a border of 0, and "3px"
            ' gives 3.
            output_html_options.cellborder = Val(txthborder.Text)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txthpadding_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txthpadding.TextChanged
        Try
            If output_html_options Is Nothing Then Exit Sub
            output_html_options.cellpadding = Val(txthpadding.Text)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txthspacing_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txthspacing.TextChanged
        Try
            If output_html_options Is Nothing Then Exit Sub
            output_html_options.cellspacing = Val(txthspacing.Text)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on leaving the box rather than on each keystroke. The box is rewritten with the parsed
    ''' value, so "12abc" becomes 12 and "abc" becomes 0.
    ''' </summary>
    Private Sub txtlimit_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtlimit.Leave
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.maxrows = Val(txtlimit.Text)  '5.2
            txtlimit.Text = CStr(export_options.maxrows)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtlobdir_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtlobdir.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.lob_subdir = txtlobdir.Text    '5.2
            changedsomething = True
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtlobprefix_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtlobprefix.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.lob_prefix = txtlobprefix.Text     '5.2
            changedsomething = True
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtmaxlen_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtmaxlen.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub

            ' Replacing Text raises TextChanged again. The second pass sees already-numeric text
            ' and sets the same value, so the recursion ends after one step.
            txtmaxlen.Text = Val(txtmaxlen.Text)
            export_options.insert_maxlen = Val(txtmaxlen.Text)  '5.2
            ' Values below 10 are raised to 10 in the options but not in the box, so typing 5
            ' shows 5 and stores 10.
            If export_options.insert_maxlen < 10 Then export_options.insert_maxlen = 10


        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtsheet_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtsheet.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.sheetname = txtsheet.Text     '5.2
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtstartcol_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtstartcol.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            ' Val keeps decimals, and CInt rounds them, so "1.6" stores 2. Text too large for an
            ' Integer throws, and the Try swallows it, leaving the old value.
            export_options.startcol = CInt(Val(txtstartcol.Text))         '5.2
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtstartrow_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtstartrow.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.startrow = Val(txtstartrow.Text)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtstring_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtstring.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.stringdelimval = txtstring.Text   '5.2
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtstring_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtstring.Leave
        Try
            ' A blank or all-space box is reset to a comma. Setting Text raises TextChanged, which
            ' stores the comma as stringdelimval.
            If Len(Trim(txtstring.Text)) = 0 Then txtstring.Text = ","
        Catch ex As Exception
        End Try

    End Sub
    Private Sub txttitle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txttitle.TextChanged
        Try
            If output_html_options Is Nothing Then Exit Sub
            If output_html_options Is Nothing Then Exit Sub
            output_html_options.title = txttitle.Text
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Typed text goes through the same path as a pick from the list, so both update
    ''' insert_tabname.
    ''' </summary>
    Private Sub txttname_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txttname.TextChanged

        Try
            txttname_SelectedIndexChanged(txttname, New System.EventArgs())
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txttname_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txttname.SelectedIndexChanged

        Try
            export_options.insert_tabname = txttname.Text   '5.2
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtxdtd_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtxdtd.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.xml_dtd_filename = txtxdtd.Text    '5.2
        Catch ex As Exception
        End Try
    End Sub
    Private Sub chktunicode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chktunicode.CheckedChanged
        Try
            If export_options Is Nothing Then Exit Sub
            If chktunicode.Checked Then
                export_options.write_as_unicode = True
            Else
                export_options.write_as_unicode = False
            End If
            ' The encoding choice is locked while Unicode output is on.
            cmbencoding.Enabled = Not chktunicode.Checked
        Catch ex As Exception

        End Try
    End Sub


    Private Sub chknew_CheckedChanged_unused(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub txtxlpwd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtxlpwd.TextChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.worksheet_password = txtxlpwd.Text   '5.2
            ' The second worksheet-password checkbox can only be used once a password has been
            ' entered.
            chkxlpwdo.Enabled = (txtxlpwd.Text <> "")
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Native Excel export enables the Excel combo and the save-at-end checkbox, and disables fast
    ''' mode and the macro box. setbulkdate_enabled then updates its own control for the new state.
    ''' </summary>
    Private Sub chkxlnative_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkxlnative.CheckedChanged
        Try
            If export_options Is Nothing Then Exit Sub
            export_options.xl_native_export = chkxlnative.Checked   '5.2
            chkfastmode.Enabled = Not chkxlnative.Checked
            cmbxl.Enabled = chkxlnative.Checked
            txtmacro.Enabled = Not chkxlnative.Checked
            chksaveatend.Visible = chkxlnative.Checked
            setbulkdate_enabled()
        Catch ex As Exception

        End Try
    End Sub
End Class
