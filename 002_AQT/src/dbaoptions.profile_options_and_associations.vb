' Drives part of the options dialog: the profile-options grid, syntax colour resets, small helper
' buttons, and Windows file associations stored under HKEY_CLASSES_ROOT. In the grid, typing an
' option name into column 0 rebinds the row to that option and fills in its type and value.
' set_profopt_celleditormanager then picks an editor for column 2, or shows the font or colour
' button instead. For file associations, each checkbox handler first writes or removes the
' registry keys and then calls show_file_associations to reload every checkbox from the registry.
' The load_file_assoc and formload flags stop those reloads from writing to the registry again.
Imports Microsoft.Win32
Imports Xceed.Grid
Imports Xceed.Editors
Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form
    '''''' public "dlg" objects used throughout this form
    Public dlgFont As System.Windows.Forms.FontDialog
    ''' <summary>
    ''' Last cell highlighted in each grid, kept between events and handed to
    ''' ModGrid.SelectCellColour together with the newly current cell.
    ''' </summary>
    Private prevcell_xgprof As Cell
    Private prevcell_xgprofopt As Cell

    ''' <summary>
    ''' Set only while set_default_colors rewrites the syntax colour options.
    ''' </summary>
    Private loading_syntax_colors As Boolean
    ''' <summary>
    ''' True while show_file_associations copies registry state into the checkboxes;
    ''' set_file_association and remove_file_association return at once while it is set.
    ''' </summary>
    Private load_file_assoc As Boolean

    ''' <summary>
    ''' Compares the name typed in column 0 with the option bound in the row's Tag. When they
    ''' differ, the row is rebound to the option with the typed name, and column 2 is redrawn
    ''' according to that option's type.
    ''' </summary>
    Private Sub xgprofopt_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgprofopt.CurrentCellChanged
        Dim row As DataRow
        Dim curroption As AQTOptionBase
        Dim wcmbo1 As New WinComboBox
        Try
            Dim option_name As String = ""

            row = xgprofopt.CurrentRow

            If row Is Nothing Then Exit Sub

            ' A row without a Tag leaves option_name empty, so any non-empty typed name counts as
            ' a change and triggers the lookup.
            curroption = CType(row.Tag, AQTOptionBase)
            If Not curroption Is Nothing Then option_name = curroption.name

            ModGrid.SelectCellColour(xgprofopt.CurrentCell, prevcell_xgprofopt, 1)

            ' Example: a row bound to option A whose first cell now reads B looks up B; if B
            ' exists the row is rebound, otherwise the old Tag stays and only the editor is
            ' rebuilt.
            If row.Cells(0).Value <> option_name Then
                curroption = opt.get_option_with_name(row.Cells(0).Value)
                If Not curroption Is Nothing Then
                    row.Cells(0).Value = curroption.name
                    row.Tag = curroption
                    Dim opttype As String = curroption.OptionType
                    row.Cells(1).Value = opttype
                    Select Case opttype
                        Case "color"
                            ' Colour options keep an ARGB integer as text in valueS and are shown
                            ' as the cell's background rather than as text.
                            row.Cells(2).BackColor = Drawing.Color.FromArgb(CInt(curroption.valueS))
                        Case "boolean"
                            row.Cells(2).ResetBackColor()
                            ' Shown as the True/False strings that the "b" combo editor offers, so
                            ' the value matches one of its items.
                            row.Cells(2).Value = is_yes(curroption.valueS).ToString
                        Case Else
                            row.Cells(2).ResetBackColor()
                            row.Cells(2).Value = curroption.valueS
                    End Select
                End If
                ' The old editor is cleared before the editor for the new option's DropDownType is
                ' attached.
                row.Cells(2).ResetCellEditorManager()
                set_profopt_celleditormanager()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Picks the editor for column 2 from the bound option's DropDownType. "s" gets a combo filled
    ''' by load_styles, and "b" gets a fixed True/False combo that rejects free text. "f" and "c"
    ''' show the font or colour button instead. Both buttons are hidden first, so they show only for
    ''' the matching type and stay hidden when there is no row. Other codes leave the cell editor
    ''' unchanged.
    ''' </summary>
    Public Sub set_profopt_celleditormanager()
        Try

            Dim row As DataRow
            Dim curroption As AQTOptionBase
            Dim wcmbo1 As WinComboBox

            row = xgprofopt.CurrentRow
            comfont.Visible = False
            comcolor.Visible = False
            If row Is Nothing Then Exit Sub

            curroption = CType(row.Tag, AQTOptionBase)
            If Not curroption Is Nothing Then
                Select Case curroption.DropDownType
                    Case "s"
                        wcmbo1 = New WinComboBox
                        row.Cells(2).CellEditorManager = New Editors.ComboBoxEditor(wcmbo1)
                        load_styles(Nothing, wcmbo1)
                    Case "f"
                        comfont.Visible = True
                    Case "b"
                        wcmbo1 = New WinComboBox
                        row.Cells(2).CellEditorManager = New Editors.ComboBoxEditor(wcmbo1)
                        wcmbo1.Items.Add(True.ToString)
                        wcmbo1.Items.Add(False.ToString)
                        wcmbo1.AllowFreeText = False
                    Case "c"
                        comcolor.Visible = True
                End Select
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub xgprofopt_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgprofopt.CurrentRowChanged
        set_profopt_celleditormanager()
    End Sub

    ''' <summary>
    ''' The chosen colour is stored only as the cell's BackColor, matching how colour options are
    ''' displayed; cancelling leaves it as it was.
    ''' </summary>
    Private Sub comcolor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comcolor.Click
        Dim row As DataRow
        If xgprofopt.CurrentRow Is Nothing Then Exit Sub

        Try
            row = xgprofopt.CurrentRow
            dlgColor.Color = row.Cells(2).BackColor
            If dlgColor.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            row.Cells(2).BackColor = dlgColor.Color
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Seeds the font dialog with the font named in the cell at size 8 and writes back only the
    ''' chosen font name; size and style are discarded.
    ''' </summary>
    Private Sub comfont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comfont.Click
        Dim row As DataRow
        Dim dbname As String
        If xgprofopt.CurrentRow Is Nothing Then Exit Sub
        Try
            row = xgprofopt.CurrentRow
            dbname = row.Cells(2).Value
            dlgFont.Font = New System.Drawing.Font(dbname, 8)

            If dlgFont.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            row.Cells(2).Value = dlgFont.Font.Name
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Walks the form's direct child controls; whether nested controls are reached depends on
    ''' set_control_name.
    ''' </summary>
    Private Sub mennames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mennames.Click
        For Each ctrl As Control In Controls
            set_control_name(ctrl)
        Next
        MsgBox("As you mouse-over each option you will see the internal option name (there are a few options this doesn't work for)")
    End Sub

    Private Sub xgprof_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgprof.CurrentCellChanged
        ModGrid.SelectCellColour(xgprof.CurrentCell, prevcell_xgprof, 1)
    End Sub

    Private Sub xgprof_DataRowsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgprof.DataRowsChanged
        ' In a single-line If, statements joined by a colon all fall under the condition, so the
        ' save button and label change together only outside loading.
        If Not loading_prof Then comprofsave.Enabled = True : lblprof.Visible = True
    End Sub

    Private Sub xgprofopt_DataRowsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgprofopt.DataRowsChanged
        ' Same single-line If pattern as for the profile grid, guarded by the option-grid loading
        ' flag.
        If Not loading_profopt Then composave.Enabled = True : lblprofopt.Visible = True
    End Sub

    Private Sub comeditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comeditor.Click
        txteditor.Text = get_open_file_name(txteditor.Text, "Executables (*.exe)|*.exe", 1, "Select Editor Program", Nothing, "")
    End Sub

    Private Sub ComEditor2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComEditor2.Click
        ' Resets the editor to notepad in the Windows directory and clears any arguments left from
        ' a previous editor.
        txteditor.Text = GetWinDir() & "\notepad.exe"
        txteditorargs.Text = ""
    End Sub

    ''' <summary>
    ''' Resets the syntax category selected in lstsyntc, or all eight when resetall is True. Each
    ''' category passes its four option objects (fore colour, back colour, bold, italic) to
    ''' default_colors and then saves them under its category name.
    ''' </summary>
    Private Sub set_default_colors(ByVal resetall As Boolean)
        Dim curtext As String = lstsyntc.Text

        loading_syntax_colors = True

        ' Example: with "Comment" selected and resetall False, only the Comment block runs; with
        ' resetall True every block runs whatever is selected.
        If curtext = "Text" Or resetall Then
            default_colors(opt.SQL_Text_ForeColor, opt.SQL_Text_BackColor, opt.SQL_Text_Bold, opt.SQL_Text_Italic)
            save_syntax_changes("Text")
        End If
        If curtext = "KeyWord" Or resetall Then
            default_colors(opt.SQL_Keyword_ForeColor, opt.SQL_Keyword_BackColor, opt.SQL_Keyword_Bold, opt.SQL_Keyword_Italic)
            save_syntax_changes("KeyWord")
        End If
        If curtext = "Comment" Or resetall Then
            default_colors(opt.SQL_Comment_ForeColor, opt.SQL_Comment_BackColor, opt.SQL_Comment_Bold, opt.SQL_Comment_Italic)
            save_syntax_changes("Comment")
        End If
        If curtext = "String" Or resetall Then
            default_colors(opt.SQL_String_ForeColor, opt.SQL_String_BackColor, opt.SQL_String_Bold, opt.SQL_String_Italic)
            save_syntax_changes("String")
        End If
        If curtext = "Number" Or resetall Then
            default_colors(opt.SQL_Number_ForeColor, opt.SQL_Number_BackColor, opt.SQL_Number_Bold, opt.SQL_Number_Italic)
            save_syntax_changes("Number")
        End If
        If curtext = "Operator" Or resetall Then
            default_colors(opt.SQL_Operator_ForeColor, opt.SQL_Operator_BackColor, opt.SQL_Operator_Bold, opt.SQL_Operator_Italic)
            save_syntax_changes("Operator")
        End If
        If curtext = "Column" Or resetall Then
            default_colors(opt.SQL_Col_ForeColor, opt.SQL_Col_BackColor, opt.SQL_Col_Bold, opt.SQL_Col_Italic)
            save_syntax_changes("Column")
        End If
        If curtext = "Table" Or resetall Then
            default_colors(opt.SQL_Tab_ForeColor, opt.SQL_Tab_BackColor, opt.SQL_Tab_Bold, opt.SQL_Tab_Italic)
            save_syntax_changes("Table")
        End If

        loading_syntax_colors = False
    End Sub

    ''' <summary>
    ''' Pushes the current syntax colours into every open SQL window among the main MDI form's
    ''' children; other child forms are skipped.
    ''' </summary>
    Private Sub apply_colors()
        Dim frm As Form
        Dim ssql As dbasql
        For Each frm In dbamdi.MdiChildren
            If TypeOf frm Is dbasql Then
                ssql = CType(frm, dbasql)
                ssql.apply_syntax_colors()
            End If
        Next
    End Sub

    Private Sub comsynap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comsynap.Click
        apply_colors()
    End Sub

    Private Sub btngodef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngodef.Click
        OpenDirectoryInExplorer(txtdefdir.Text)
    End Sub

    Private Sub btngosaved_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngosaved.Click
        OpenDirectoryInExplorer(txtquerydir.Text)
    End Sub

    Private Sub btngohist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngohist.Click
        Dim dir As String = txthistdir.Text
        ' An empty history directory falls back to the default directory.
        If dir = "" Then dir = txtdefdir.Text
        OpenDirectoryInExplorer(dir)
    End Sub

    Private Sub comsynreset2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comsynreset2.Click
        set_default_colors(True)
        ' The selection handler is called directly with Nothing for sender and event args, so it
        ' must not rely on either.
        lstsyntc_SelectedIndexChanged(Nothing, Nothing)
    End Sub


    Private Sub comtracclr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comtracclr.Click
        ' Deletes the trace file named in txtotrc. Any failure, such as a missing or locked file,
        ' jumps to the trap and shows Err.Description. On success the button caption flashes and
        ' Exit Sub skips the trap.
        On Error GoTo comtractrap
        Kill(txtotrc.Text)
        flash_caption(comtracclr)
        Exit Sub
comtractrap:
        MsgBox("Unable to clear file " & txtotrc.Text & ControlChars.CrLf & Err.Description)
    End Sub

    Private Sub chkodbc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkodbc.CheckedChanged
        ' Element 4 of the comallowc button array is usable only while the ODBC box is checked.
        comallowc(4).Enabled = (chkodbc.CheckState = CheckState.Checked)
    End Sub

    Private Sub menimp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menimp.Click
        Dim sf As String
        ' Proposes aqtoptions.txt in the default directory; an empty result is treated as a
        ' cancelled dialog.
        sf = get_open_file_name(opt.defdir.value & "\aqtoptions.txt", "Text Files (*.txt)|*.txt", 1, "Import AQT Options", Nothing, "")
        If sf = "" Then Exit Sub
        ' Answering Yes resets every option before loading, so the file's values are laid over
        ' defaults; No merges them into the current settings. load_options then refreshes the form
        ' from the options object.
        If MsgBox("Do you want to clear all your existing options before loading this?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            opt.ResetOptions()
        End If
        opt.LoadOptionsFromFile(sf)
        load_options()
    End Sub

    Private Sub menexpoptV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menexpoptV.Click
        msg_box((opt.ExportOptions), Me, "Non-Default Options", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub


    Private Sub _comsyned_0_Click(sender As System.Object, e As System.EventArgs) Handles _comsyned_0.Click
        edit_file(keywords1_file, Nothing)
    End Sub

    Private Sub drt_CellValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drt.CellValueChanged
        ' Any cell edit in drt marks the configuration as changed.
        changed_config = True
    End Sub

    Private Sub _comdbfont_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _comdbfont_2.Click
        Try
            Dim curfont As String = txtdbfont.Text
            Dim cursize As String = txtdbfsize.Text
            Dim curscript As String = txtdbscript.Text
            ' The dialog is seeded from three text boxes and, unless cancelled, its name, size and
            ' GDI character set are written back as text.
            dlgFont.Font = GetFont(curfont, cursize, curscript, False, False)

            If dlgFont.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

            txtdbfont.Text = dlgFont.Font.Name
            txtdbfsize.Text = dlgFont.Font.Size
            txtdbscript.Text = dlgFont.Font.GdiCharSet
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnerrs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnerrs.Click
        ' Len returns 0 for Nothing as well as for an empty string, so both cases show the
        ' no-errors message.
        If Len(global_errors) = 0 Then
            MsgBox("No errors have been encountered")
        Else

            msg_box(global_errors, Me, "System Errors", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)

        End If
    End Sub

    Private Sub btnsqlbc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsqlbc.Click
        Try
            dlgColor.Color = txtbcolor.BackColor
            ' The dialog result is ignored. ColorDialog.Color keeps the colour seeded above unless
            ' OK is pressed, so cancelling leaves the colour unchanged.
            Call dlgColor.ShowDialog()
            txtbcolor.BackColor = dlgColor.Color
        Catch ex As Exception

        End Try
    End Sub

    Private Sub chkSpecialChars_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Changes made while the form is loading do not mark the editor options as changed.
        If Not formload Then ed_options_changed = True
    End Sub

    Private Sub chksynttab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chksynttab.CheckedChanged
        ' The two text boxes are exclusive: txttabstop is editable when syntax tabbing is off,
        ' txtsynts when it is on.
        txttabstop.Enabled = Not chksynttab.Checked
        txtsynts.Enabled = chksynttab.Checked
    End Sub

#Region "show file associations"
    ''' <summary>
    ''' Fills two checkbox rows from the registry. The first row shows whether the AQT verb exists
    ''' for a type, and the second whether AQT is that type's default verb. The Access and Excel
    ''' boxes cover two extensions each. A default box can be changed only while its association box
    ''' is checked.
    ''' </summary>
    Private Sub show_file_associations()
        load_file_assoc = True
        Try

            chkasssql.Checked = has_file_assoc("sql")
            chkassddl.Checked = has_file_assoc("ddl")
            ' Example: .mdb associated but .accdb not gives an unchecked Access box; both must
            ' carry the AQT verb.
            chkassacc.Checked = has_file_assoc("mdb") And has_file_assoc("accdb")
            chkassdbf.Checked = has_file_assoc("dbf")
            chkassxl.Checked = has_file_assoc("xls") And has_file_assoc("xlsx")
            chkassxcf.Checked = has_file_assoc("xcf")
            chkassqry.Checked = has_file_assoc("qry")

            chkdefsql.Checked = has_default_assoc("sql")
            chkdefddl.Checked = has_default_assoc("ddl")
            chkdefmdb.Checked = has_default_assoc("mdb") And has_default_assoc("accdb")
            chkdefdbf.Checked = has_default_assoc("dbf")
            chkdefxls.Checked = has_default_assoc("xls") And has_default_assoc("xlsx")
            chkdefxcf.Checked = has_default_assoc("xcf")
            chkdefqry.Checked = has_default_assoc("qry")

            'change enable status of default checkboxes
            chkdefsql.Enabled = chkasssql.Checked
            chkdefddl.Enabled = chkassddl.Checked
            chkdefmdb.Enabled = chkassacc.Checked
            chkdefdbf.Enabled = chkassdbf.Checked
            chkdefxls.Enabled = chkassxl.Checked
            chkdefxcf.Enabled = chkassxcf.Checked
            chkdefqry.Enabled = chkassqry.Checked

        Catch ex As Exception
            err_msg_simple("dbaoptions > show_file_associations: ", ex.Message, "")
        End Try
        ' Cleared after the Try block, so the flag is reset even when an error was caught and
        ' reported.
        load_file_assoc = False
    End Sub

    Private Sub chkasssql_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkasssql.CheckedChanged
        ' SQL and DDL files are registered with the -e flag; the other types pass an empty flag.
        set_file_association("sql", chkasssql.Checked, "-e")
        show_file_associations()
    End Sub

    ''' <summary>
    ''' Resolves the class key that the extension points to and adds a shell verb named AQT,
    ''' labelled "Open with AQT". The verb's command quotes the executable path, then the flag, then
    ''' "%1". Example: flag "-e" gives the quoted path, a space, -e, a space and the quoted %1 with
    ''' a trailing space.
    ''' </summary>
    Private Sub set_file_association(ByVal filetype As String, ByVal setassoc As Boolean, ByVal flag As String)
        If load_file_assoc Or formload Then Exit Sub
        Try
            If setassoc = False Then
                remove_file_association(filetype)
            Else

                'check if extension exists
                Dim ext As String

                ' The extension key's value names the class key holding the shell verbs. If it is
                ' empty, the extension is pointed at a new class named after the bare type, for
                ' example ".xcf" to "xcf".
                ext = get_reg_value("." & filetype)
                If ext = "" Then
                    'make classesroot default value filetype
                    My.Computer.Registry.ClassesRoot.CreateSubKey("." & filetype).SetValue("", filetype)
                    ext = filetype
                End If
                'make aqt shell open
                Dim kopen As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey(ext & "\shell\open")
                Dim b1 As Boolean = kopen IsNot Nothing
                If kopen IsNot Nothing Then kopen.Close()
                Using kverb As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(ext & "\shell\AQT")
                    kverb.SetValue("", "Open with AQT")
                End Using
                Using kcmd As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(ext & "\shell\AQT\command")
                    kcmd.SetValue("", """" & Application.ExecutablePath & """ " & flag & " ""%1"" ", RegistryValueKind.String)
                End Using
            End If
        Catch ex As Exception
            err_msg_simple("dbaoptions > set_file_association: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Undoes set_file_association. It first clears any AQT default verb, then deletes the AQT
    ''' verb. If no other verbs remain, it deletes both the class key and the extension key. An
    ''' extension with no class is left alone.
    ''' </summary>
    Private Sub remove_file_association(ByVal filetype As String)
        If load_file_assoc Or formload Then Exit Sub
        Try

            Dim defaultaqt As Boolean
            Dim ext As String
            Dim resultstring As String = ""
            ext = get_reg_value("." & filetype)
            If ext = "" Then Exit Sub
            'remove default if default was set to aqt
            DefaultAss(filetype, False, ext)


            'remove aqt open
            If My.Computer.Registry.ClassesRoot.OpenSubKey(ext & "\shell\AQT") IsNot Nothing Then My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(ext & "\shell\AQT")
            'remove aqt shell if no other shell exists
            Dim k1 As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey(ext & "\shell")
            If k1 IsNot Nothing Then
                ' Emptiness is measured after the AQT verb is gone, and the key is closed before
                ' the tree is deleted.
                Dim emptyshell As Boolean = (k1.SubKeyCount = 0)
                k1.Close()
                If emptyshell Then
                    ' Example: a .ddl class whose only verb was AQT loses both its "ddl" class key
                    ' and its ".ddl" extension key, even if the class existed before AQT was
                    ' registered.
                    My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(ext)

                    My.Computer.Registry.ClassesRoot.DeleteSubKeyTree("." & filetype)
                End If
            End If
        Catch ex As Exception
            err_msg_simple("dbaoptions > remove_file_association: ", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' One checkbox drives both Access extensions, matching the combined check in
    ''' show_file_associations.
    ''' </summary>
    Private Sub chkassacc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkassacc.CheckedChanged
        set_file_association("mdb", chkassacc.Checked, "")
        set_file_association("accdb", chkassacc.Checked, "")
        show_file_associations()
    End Sub

    Private Sub chkassddl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkassddl.CheckedChanged
        set_file_association("ddl", chkassddl.Checked, "-e")
        show_file_associations()
    End Sub

    Private Sub chkassdbf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkassdbf.CheckedChanged
        set_file_association("dbf", chkassdbf.Checked, "")
        show_file_associations()
    End Sub

    Private Sub chkassxl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkassxl.CheckedChanged
        set_file_association("xls", chkassxl.Checked, "")
        set_file_association("xlsx", chkassxl.Checked, "")
        show_file_associations()
    End Sub

    ''' <summary>
    ''' True only when the extension maps to a class whose shell key has a subkey named exactly
    ''' "AQT"; Array.IndexOf compares case-sensitively. Any registry error yields False, and Finally
    ''' closes the opened key on every path.
    ''' </summary>
    Private Function has_file_assoc(ByVal filetype As String) As Boolean
        Dim k As Microsoft.Win32.RegistryKey = Nothing
        Try

            Dim ext As String

            ext = get_reg_value("." & filetype)
            If ext = "" Then Return False
            k = My.Computer.Registry.ClassesRoot.OpenSubKey(ext & "\shell")

            If k Is Nothing Then Return False
            If k.GetSubKeyNames.Length = 0 Then Return False

            If Array.IndexOf(k.GetSubKeyNames, "AQT") >= 0 Then Return True

            Return False
        Catch ex As Exception
            Return False
        Finally
            If k IsNot Nothing Then k.Close()
        End Try

    End Function

    ''' <summary>
    ''' The default value of a class's shell key names its default verb. This compares that value
    ''' with "aqt" ignoring case, and any exception, including a missing value, gives False.
    ''' </summary>
    Private Function has_default_assoc(ByVal filetype As String) As Boolean
        Try

            Dim ext As String

            ext = get_reg_value("." & filetype)
            If ext = "" Then Return False

            Return get_reg_value(ext & "\shell").ToString.ToLower = "aqt"
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Builds one report for sql, ddl, mdb, accdb, dbf, xls, xlsx and xcf and shows it in the
    ''' shared message box.
    ''' </summary>
    Private Sub btnassoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnassoc.Click
        Try

            Dim sb As String

            sb = show_file_association("sql")
            sb = sb & show_file_association("ddl")
            sb = sb & show_file_association("mdb")
            sb = sb & show_file_association("accdb")
            sb = sb & show_file_association("dbf")
            sb = sb & show_file_association("xls")
            sb = sb & show_file_association("xlsx")
            sb = sb & show_file_association("xcf")
            msg_box((sb), Me, "File Assocations", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the type name directly as the class key, without going through the extension key. Each
    ''' verb other than "open" adds its label (or key name if unlabelled), " - ", and its command
    ''' line with a line break.
    ''' </summary>
    Private Function show_file_association(ByVal filetype As String) As String
        Dim result As String
        Dim openshells As String = ""
        Dim sbl As String = ""
        Try
            sbl = "File association for " & filetype & ":" & ControlChars.CrLf
            ' A class with no shell key produces only the heading followed by blank lines.
            If My.Computer.Registry.ClassesRoot.OpenSubKey(filetype & "\shell") IsNot Nothing Then

                For Each keyname As String In My.Computer.Registry.ClassesRoot.OpenSubKey(filetype & "\shell").GetSubKeyNames
                    If keyname <> "open" Then
                        If My.Computer.Registry.ClassesRoot.OpenSubKey(filetype & "\shell\" & keyname).GetValue("") IsNot Nothing Then
                            openshells = openshells & My.Computer.Registry.ClassesRoot.OpenSubKey(filetype & "\shell\" & keyname).GetValue("") & " - "
                        Else
                            openshells = openshells & keyname & " - "
                        End If
                        If My.Computer.Registry.ClassesRoot.OpenSubKey(filetype & "\shell\" & keyname & "\command") IsNot Nothing Then
                            openshells = openshells & My.Computer.Registry.ClassesRoot.OpenSubKey(filetype & "\shell\" & keyname & "\command").GetValue("", "").ToString & ControlChars.CrLf
                        End If
                    End If
                Next
                openshells = openshells.TrimEnd
                If openshells.Length > 0 Then
                    ' Trailing whitespace, including the last line break, is trimmed first, so
                    ' only a comma at the very end is removed.
                    If openshells.LastIndexOf(",") = openshells.Length - 1 Then
                        openshells = openshells.Remove(openshells.Length - 1, 1)
                    End If
                End If
                sbl = sbl & openshells
            End If
            sbl = sbl & ControlChars.CrLf & ControlChars.CrLf
            Return sbl
        Catch ex As Exception
            ' On error the problem is reported and an empty string is returned, so the combined
            ' report still shows the other types.
            err_msg_simple("dbaoption > show_file_association: ", ex.Message, "")
            Return ""
        End Try
    End Function

#Region "default assoc"
    Private Sub chkdefsql_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdefsql.CheckedChanged
        ' Passes an empty third argument here, whereas remove_file_association passes the resolved
        ' class name.
        DefaultAss("sql", chkdefsql.Checked, "")
    End Sub
#End Region
End Class
