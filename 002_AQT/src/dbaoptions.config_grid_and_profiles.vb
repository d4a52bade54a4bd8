' Drives the configuration-grid and option-profile parts of the options form. The config grid is
' reordered and flagged as changed, options are exported to text files or saved and reset through
' `opt`, and color buttons edit header colors. Option profiles live in two grids. xgprof lists
' profiles, with database types mapped between display text and short codes through `dbxref`, and
' is saved as `EntryN` registry values. xgprofopt lists the option overrides of the profile chosen
' in `cmbprof` and is saved under that profile's registry subkey. Each setup routine builds its
' grid once and must run before the matching load routine; `loading_prof` and `loading_profopt`
' mark grid fills in progress.
Imports Xceed.Grid
Imports Xceed.Grid.Editors

Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by both header color buttons; it is seeded with the current color before each
    ''' `ShowDialog`.
    ''' </summary>
    Public dlgColor As System.Windows.Forms.ColorDialog
    ''' <summary>
    ''' While true, `cmbrows_TextChanged` shows no warning, so filling the controls programmatically
    ''' stays silent.
    ''' </summary>
    Private formload As Boolean
    ''' <summary>
    ''' Passed to `ModGrid.SelectCellColour` as the previously highlighted cell of xgconfig.
    ''' </summary>
    Private prevcell_xgconfig As Xceed.Grid.Cell
    ''' <summary>
    ''' Editor for the Id column of xgprofopt; it is created only when profiles are not locked, and
    ''' stays Nothing otherwise.
    ''' </summary>
    Private cmbprofopt As Xceed.Editors.WinComboBox
    ''' <summary>
    ''' True while xgprof is being set up or refilled.
    ''' </summary>
    Private loading_prof As Boolean
    ''' <summary>
    ''' True while `load_xgprofopt` fills the grid; both option-type handlers return immediately
    ''' while it is set.
    ''' </summary>
    Private loading_profopt As Boolean

    ''' <summary>
    ''' Rebuilds `dbxref` as a display-name to code table and lists the names in the combo in
    ''' insertion order. Profiles store the code, for example "O" for the "Oracle" entry.
    ''' `load_xgprof` turns codes into text with `GetText`, and `save_profiles` turns text back into
    ''' codes with `GetCode`. `On Error Resume Next` makes any failing step silently skipped.
    ''' </summary>
    Private Sub load_dbtypes(ByVal cmb As Xceed.Editors.WinComboBox)
        On Error Resume Next
        ' Replaces any earlier table, so each call starts from exactly the entries listed below.
        dbxref = New aqtxref
        dbxref.items.Clear()
        dbxref.additem("CA-IDMS", "C")
        dbxref.additem("Databricks", "DB")
        dbxref.additem("DB2 z/OS", "3")
        dbxref.additem("DB2 iSeries", "4")
        dbxref.additem("DB2 UDB", "D")
        dbxref.additem("EXASolution", "EX")
        dbxref.additem("Firebird/Interbase", "F")
        dbxref.additem("GreenPlum", "G")
        dbxref.additem("HP Nonstop SQL/MX", "H")
        dbxref.additem("HP Nonstop SQL/MP", "MP")
        dbxref.additem("Informix", "I")
        dbxref.additem("Ingres", "IN")
        dbxref.additem("MaxDB / SAPDB", "Z")
        dbxref.additem("MS Access", "A")
        dbxref.additem("MySQL", "Y")
        dbxref.additem("MariaDB", "YY")
        dbxref.additem("Netezza", "N")
        dbxref.additem("Oracle", "O")
        dbxref.additem("Pervasive.SQL", "V")
        dbxref.additem("PostgreSQL", "P")
        dbxref.additem("Progress", "PR")
        dbxref.additem("RedBrick", "RB")
        dbxref.additem("Redshift", "RS")
        dbxref.additem("SAP IQ", "SQ")
        dbxref.additem("Snowflake", "SF")
        dbxref.additem("SQL Server", "M")
        dbxref.additem("SQLBase", "B")
        dbxref.additem("SQLite", "SL")
        dbxref.additem("Sybase", "E")
        dbxref.additem("Sybase Anywhere", "S")
        dbxref.additem("Sybase IQ", "Q")
        dbxref.additem("Teradata", "R")
        dbxref.additem("Vertica", "VE")
        dbxref.additem("XDB", "X")
        dbxref.additem("1010data", "10")
        dbxref.additem("Other", "OTH")

        ' The combo holds only display text; the code is recovered from `dbxref` when the row is
        ' saved.
        cmb.Items.Clear()
        Dim it As aqtxref_item
        For Each it In dbxref.items
            cmb.Items.Add(it.text)
        Next
    End Sub
    Private Sub xgconfig_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xgconfig.CurrentCellChanged
        ModGrid.SelectCellColour(Me.xgconfig.CurrentCell, prevcell_xgconfig, 1)
    End Sub

    ''' <summary>
    ''' Has no `Handles` clause, so it runs only if it is attached elsewhere; any row change marks
    ''' the configuration for saving.
    ''' </summary>
    Private Sub xgconfig_DataRowsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        changed_config = True
    End Sub

    ''' <summary>
    ''' Row order is part of the configuration, so moving a row also sets the changed flag.
    ''' </summary>
    Private Sub comup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comup.Click
        ModGrid.xg_moveupdown(xgconfig, True)
        changed_config = True
    End Sub

    Private Sub comdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdown.Click
        ModGrid.xg_moveupdown(xgconfig, False)
        changed_config = True
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub menexpall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menexpall.Click
        Dim filename As String
        filename = opt.defdir.value + "\aqtoptions.txt"
        ' An empty return means the user cancelled the dialog, and nothing is written.
        filename = ModFile.get_save_file_name(filename, "Text Files (*.txt)|*.txt", 1, "Export all AQT Options", "", True)
        If filename = "" Then Exit Sub
        Dim t As String
        t = opt.ExportAllOptions
        ModFile.save_file(filename, t, False, True, False, False, False, False)

    End Sub

    ''' <summary>
    ''' Walks the panel's controls recursively and returns one text line per leaf control, such as
    ''' `txtA.tag = opt.x     'Hello` for a control named txtA showing "Hello". Nested panels and
    ''' group boxes are expanded through this function and `get_ctls_in_gbox`, each followed by a
    ''' blank line.
    ''' </summary>
    Public Function get_ctls_in_panel(ByVal p As System.Windows.Forms.Panel) As String
        Dim s As String = ""

        For Each c As System.Windows.Forms.Control In p.Controls
            If TypeOf c Is System.Windows.Forms.Panel Then
                s += get_ctls_in_panel(c)
                s += ControlChars.NewLine
            ElseIf TypeOf c Is System.Windows.Forms.GroupBox Then
                s += get_ctls_in_gbox(c)
                s += ControlChars.NewLine
            Else
                s += c.Name + ".tag = opt.x     '" + c.Text + ControlChars.NewLine
            End If
        Next
        Return s
    End Function
    ''' <summary>
    ''' Inside a group box, nested panels are expanded with no blank line after them, while any
    ''' other control, including a nested group box, produces a single line.
    ''' </summary>
    Public Function get_ctls_in_gbox(ByVal g As System.Windows.Forms.GroupBox) As String
        Dim s As String = ""

        For Each c As System.Windows.Forms.Control In g.Controls
            If TypeOf c Is System.Windows.Forms.Panel Then
                s += get_ctls_in_panel(c)
            Else
                s += c.Name + ".tag = opt.x     '" + c.Text + ControlChars.NewLine
            End If
        Next
        Return s
    End Function

    ''' <summary>
    ''' Same flow as the export-all handler, but the text comes from `opt.ExportOptions` instead of
    ''' `ExportAllOptions`.
    ''' </summary>
    Private Sub menexp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menexp.Click
        Dim filename As String
        filename = opt.defdir.value + "\aqtoptions.txt"
        filename = ModFile.get_save_file_name(filename, "Text Files (*.txt)|*.txt", 1, "Export Non-default AQT Options", "", True)
        If filename = "" Then Exit Sub
        Dim t As String
        t = opt.ExportOptions
        ModFile.save_file(filename, t, False, True, False, False, False, False)

    End Sub


    ''' <summary>
    ''' `save_options` copies the form's values into `opt` before `SaveOptions` persists them;
    ''' persisting first would store the old values. The changed flags are reset only after the
    ''' save.
    ''' </summary>
    Private Sub mensave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensave.Click
        save_options()
        Module1.opt.SaveOptions()
        Module1.opt.ResetChanged()
    End Sub

    ''' <summary>
    ''' The form is reloaded after the reset so that its controls show the reset values.
    ''' </summary>
    Private Sub mendefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mendefault.Click
        Module1.opt.ResetOptions()
        Me.load_options()
    End Sub

    Private Sub tvopt_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvopt.AfterSelect
        tvNodeChange(Me.tvopt.SelectedNode)
    End Sub

    Private Sub cmbcols_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbcols.SelectedIndexChanged

    End Sub

    Private Sub cmbrows_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbrows.TextChanged
        If formload Then Exit Sub
        ' Warns only when the user picks "No Limit" after the form has loaded.
        If cmbrows.Text = "No Limit" Then
            MsgBox("Warning: displaying an Unlimited number of rows can cause your machine to run out of memory. Use this option with caution")
        End If
    End Sub
    Private Sub comheader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comheader.Click
        ' The dialog result is not checked; on Cancel the dialog keeps the seeded color, so the
        ' header color stays the same.
        Me.dlgColor.Color = txtheader.BackColor
        Me.dlgColor.ShowDialog()
        Me.txtheader.BackColor = Me.dlgColor.Color
    End Sub

    Private Sub comheaderF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comheaderF.Click
        Me.dlgColor.Color = txtheader.ForeColor
        Me.dlgColor.ShowDialog()
        Me.txtheader.ForeColor = Me.dlgColor.Color
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Builds the profile grid once, with columns 0 Profile, 1 Datasource, 2 Type, 3 Dbs, 4 User
    ''' and 5 Priv. When profiles are unlocked it attaches combo editors to columns 1, 2 and 5 and
    ''' fills them with data sources, database type names and the two privilege values. The lock
    ''' flag also drives read-only mode, the button panel and the lock label.
    ''' </summary>
    Private Sub setup_xgprof()
        Dim cmbdsn As Xceed.Editors.WinComboBox
        Dim cmbdbs As Xceed.Editors.WinComboBox
        Dim cmbuser As Xceed.Editors.WinComboBox

        ' Existing columns mean setup has already run, so later calls do nothing.
        If xgprof.Columns.Count > 0 Then Exit Sub

        cmbdsn = New Xceed.Editors.WinComboBox
        cmbdbs = New Xceed.Editors.WinComboBox
        cmbuser = New Xceed.Editors.WinComboBox

        loading_prof = True

        ModGrid.grid_setup_xg(xgprof, True, True, "simple")
        ModGrid.grid_setcols_xg(xgprof, "Profile,Datasource,Type,Dbs,User,Priv", "", False, "", "", "", True, "", False, "")

        With xgprof
            .ReadOnly = Module1.OptionProfiles_Locked
            .RowSelectorPane.Visible = True
            If Module1.OptionProfiles_Locked = False Then
                .SingleClickEdit = True
                ' These column indexes follow the order of the header list passed to
                ' `grid_setcols_xg` above.
                .Columns(1).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cmbdsn)
                .Columns(2).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cmbdbs)
                .Columns(5).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cmbuser)
            End If
            .ShowFocusRectangle = True
        End With
        ' Sorting is disabled so that the row order on screen is the order in which
        ' `save_profiles` numbers the entries.
        cmrP.AllowSort = False

        If Module1.OptionProfiles_Locked = False Then
            drtp.FitHeightToEditors = True
            GetDataSources(Nothing, Nothing, cmbdsn)
            load_dbtypes(cmbdbs)
            cmbuser.Items.Clear()
            cmbuser.Items.Add("sysdba")
            cmbuser.Items.Add("sysoper")
        End If
        pnlprofb.Enabled = Not Module1.OptionProfiles_Locked
        lblprof.Visible = Module1.OptionProfiles_Locked
        loading_prof = False
    End Sub
    ''' <summary>
    ''' Refills xgprof with one row per profile in `Module1.OptionProfiles`. Each row's Tag holds
    ''' its profile object, so that `save_profiles` can delete hidden ones, and the name cell is
    ''' read-only. Five blank rows are added for new entries when unlocked. Any exception stops the
    ''' fill silently.
    ''' </summary>
    Private Sub load_xgprof()
        Dim i As Integer
        Dim j As Integer

        Try
            loading_prof = True
            xgprof.DataRows.Clear()
            For Each p As AQTOptionProfile In Module1.OptionProfiles
                Dim dr As Xceed.Grid.DataRow = xgprof.DataRows.AddNew
                dr.Cells(0).Value = p.ProfileName
                dr.Cells(0).ReadOnly = True
                dr.Cells(1).Value = p.DSN
                ' The stored type code is shown as its display name, so `dbxref` must already be
                ' built.
                dr.Cells(2).Value = dbxref.GetText(p.DBType)
                dr.Cells(3).Value = p.Database
                dr.Cells(4).Value = p.UserId
                dr.Cells(5).Value = p.OraclePriv
                dr.Tag = p
                dr.EndEdit()
            Next
            If Module1.OptionProfiles_Locked = False Then
                ' Blank rows set cells 1 to 5 only; cell 0 stays unset, which compares equal to ""
                ' in `save_profiles`, so an untouched blank row is never saved.
                For i = 1 To 5
                    With xgprof.DataRows.AddNew
                        For j = 1 To 5
                            .Cells(j).Value = ""
                        Next
                        .EndEdit()
                    End With
                Next
            End If
            ModGrid.GridSetColWidth(xgprof, 1000, False, -1, False, Nothing)
        Catch ex As Exception
        End Try
        ' These resets sit after the Try, so they run even when the fill fails.
        loading_prof = False
        comprofsave.Enabled = False
        lblprof.Visible = Module1.OptionProfiles_Locked


    End Sub

    Private Sub comprofreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comprofreset.Click
        load_xgprof()
    End Sub

    ''' <summary>
    ''' Writes the profiles to the registry, then reloads `OptionProfiles` from it and refills the
    ''' grid. The open database's profile and the name shown in `txtprof1` are then looked up again.
    ''' The option grid is cleared because its rows came from the profile objects loaded before.
    ''' </summary>
    Private Sub comprofsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comprofsave.Click
        save_profiles()
        profiles_changed = True
        LoadOptionProfiles()
        Me.load_xgprof()
        If db IsNot Nothing Then
            db.OptProfile = GetProfileForDbs(db)
            txtprof1.Text = GetProfileName(db)
        End If
        xgprofopt.DataRows.Clear()

    End Sub


    Private Sub comprofdel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comprofdel.Click
        If Me.xgprof.CurrentRow IsNot Nothing Then
            ' Deletion only hides the row; `save_profiles` deletes the profile, and Reset brings
            ' the row back.
            Me.xgprof.CurrentRow.Visible = False
        End If
    End Sub


    Private Sub comprofup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comprofup.Click
        ModGrid.xg_moveupdown(xgprof, True)
    End Sub

    Private Sub comprofdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comprofdown.Click
        ModGrid.xg_moveupdown(xgprof, False)
    End Sub
    ''' <summary>
    ''' First calls `DeleteProfile` for every hidden row that has a profile object, then runs
    ''' `DeleteOptionProfiles`. It then writes each visible row that has a name and at least one
    ''' other non-blank cell. Written rows are numbered consecutively (Entry1, Entry2, ...), so
    ''' hidden and blank rows leave no gaps.
    ''' </summary>
    Private Sub save_profiles()
        For Each dr2 As Xceed.Grid.DataRow In Me.xgprof.DataRows
            If dr2.Visible = False Then
                Dim p As AQTOptionProfile = dr2.Tag
                If p IsNot Nothing Then
                    p.DeleteProfile()
                End If

            End If
        Next

        DeleteOptionProfiles()

        Try

            Dim i As Short = 0
            For Each dr As Xceed.Grid.DataRow In Me.xgprof.DataRows
                If dr.Visible Then
                    ' VB treats an unset cell as equal to "", so such cells count as blank here.
                    If (dr.Cells(0).Value <> "" _
                        And (dr.Cells(1).Value <> "" _
                                 Or dr.Cells(2).Value <> "" _
                                 Or dr.Cells(3).Value <> "" _
                                 Or dr.Cells(4).Value <> "" _
                                 Or dr.Cells(5).Value <> "")) Then
                        i += 1
                        Dim name As String = "Entry" + i.ToString
                        ' Example: the row Prod, PRODDSN, Oracle, (blank), scott, (blank) becomes
                        ' "Prod;PRODDSN;O;;scott;;", with a trailing separator after the last
                        ' field.
                        Dim val As String = dr.Cells(0).Value & ";" & dr.Cells(1).Value & ";" & dbxref.GetCode(dr.Cells(2).Value) & ";" & dr.Cells(3).Value & ";" & dr.Cells(4).Value & ";" & dr.Cells(5).Value & ";"
                        If name <> "" Then
                            Dim regKey As Microsoft.Win32.RegistryKey
                            Dim keyname As String
                            keyname = CurrentUserRegName + "\Profiles"
                            ' `CreateSubKey` opens the key or creates it, and the key is opened
                            ' and closed again for every saved row.
                            regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyname)
                            regKey.SetValue(name, val)
                            regKey.Close()
                        End If

                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Replaces every named value under the profile's subkey with the visible rows of xgprofopt,
    ''' skipping rows with no Id. Values are converted by the Type cell: color is the cell's back
    ''' color as an ARGB integer; number passes through `Val`, so "12abc" is stored as "12"; boolean
    ''' is the `is_yes` result as "True" or "False". Blank numbers and booleans are skipped. Any
    ''' exception ends the save and closes the key.
    ''' </summary>
    Private Sub save_profile_options(ByVal profname As String)
        Dim keyname As String
        Dim regKey2 As Microsoft.Win32.RegistryKey = Nothing
        Dim name As String
        Dim optval As String
        Dim typ As String

        Dim regValues() As String
        Dim nValues As Short
        Dim i As Integer

        Try
            keyname = CurrentUserRegName + "Profiles\" + profname
            regKey2 = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyname)
            nValues = regKey2.ValueCount
            If nValues > 0 Then
                regValues = regKey2.GetValueNames
                For i = 0 To nValues - 1
                    ' The unnamed default value is left in place; every named value is removed
                    ' first, so options missing from the grid disappear from the profile.
                    If regValues(i) <> "" Then regKey2.DeleteValue(regValues(i))

                Next

            End If

            For Each dr As Xceed.Grid.DataRow In Me.xgprofopt.DataRows
                If dr.Visible Then

                    name = dr.Cells(0).Value
                    optval = dr.Cells(2).Value
                    If name <> "" Then
                        typ = dr.Cells(1).Value
                        Select Case typ
                            Case "color"
                                optval = dr.Cells(2).BackColor.ToArgb
                            Case "number"
                                If optval = "" Then Continue For
                                optval = Val(optval)
                            Case "boolean"
                                If optval = "" Then Continue For
                                optval = is_yes(optval).ToString
                            Case Else
                        End Select
                        ' A row whose Type cell was never set has a typ of Nothing, so it is not
                        ' written; this happens to names that `opt` does not recognize when the
                        ' grid is loaded.
                        If optval IsNot Nothing And typ IsNot Nothing Then
                            regKey2.SetValue(name, optval)
                        End If
                    End If
                End If
            Next


            regKey2.Close()

        Catch ex As Exception
            If regKey2 IsNot Nothing Then regKey2.Close()
        End Try
    End Sub

    Private Sub composave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles composave.Click
        If Me.cmbprof.SelectedItem Is Nothing Then Exit Sub
        If Not TypeOf cmbprof.SelectedItem Is ListItemObj Then Exit Sub

        Dim p As AQTOptionProfile
        Dim item As ListItemObj
        item = cmbprof.SelectedItem
        p = item.Data
        ' The profile's option list is reloaded from the registry just written before the grid is
        ' refilled from it.
        save_profile_options(p.ProfileName)
        p.LoadProfileOptions()
        load_xgprofopt()
        profiles_changed = True
    End Sub
    Private Sub comporef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comporef.Click
        load_xgprofopt()


    End Sub


    Private Sub compodel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles compodel.Click
        If Me.xgprofopt.CurrentRow IsNot Nothing Then
            ' Hiding the row is enough to delete it, because `save_profile_options` rewrites the
            ' subkey from visible rows only.
            Me.xgprofopt.CurrentRow.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Builds the override grid once, with columns Id, Type and Value. When unlocked, the Id column
    ''' gets a combo listing all options with free text disallowed, and Type becomes read-only,
    ''' since only the option-type handlers fill it.
    ''' </summary>
    Private Sub setup_xgprofopt()
        If xgprofopt.Columns.Count > 0 Then Exit Sub

        ModGrid.grid_setup_xg(xgprofopt, True, True, "simple")
        ModGrid.grid_setcols_xg(xgprofopt, "Id,Type,Value", "", False, "", "", "", True, "", False, "")
        With xgprofopt
            .ReadOnly = Module1.OptionProfiles_Locked
            .RowSelectorPane.Visible = True
            If Module1.OptionProfiles_Locked = False Then
                .SingleClickEdit = True
                cmbprofopt = New Xceed.Editors.WinComboBox
                .Columns(0).CellEditorManager = New Xceed.Grid.Editors.ComboBoxEditor(cmbprofopt)
                cmbprofopt.AllowFreeText = False
                .Columns(1).ReadOnly = True
            End If
        End With
        cmrO.AllowSort = False
        If Module1.OptionProfiles_Locked = False Then
            drtO.FitHeightToEditors = True
            opt.LoadWinCombo(cmbprofopt)
        End If
        pnlprofoptb.Enabled = Not Module1.OptionProfiles_Locked
        ' The column-count guard above means this line runs only once, so the handler is never
        ' attached twice.
        AddHandler drtO.CellValueChanged, AddressOf xgprofopt_CurrentCellChanged

    End Sub
    ''' <summary>
    ''' Has no `Handles` clause here. When an option is picked for the current row, it copies that
    ''' option's type into the Type cell, which decides how `save_profile_options` converts the
    ''' value. Errors, such as a selected value that is not a `ListItemObj`, are swallowed.
    ''' </summary>
    Private Sub cmbprofopt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If loading_profopt Then Exit Sub
            Dim c As Xceed.Editors.WinComboBox
            c = sender
            If Me.cmbprofopt.SelectedItem IsNot Nothing Then
                Dim item As ListItemObj = Me.cmbprofopt.SelectedValue
                Dim o As AQTOptionBase = item.Data

                Dim dr As Xceed.Grid.DataRow = Me.xgprofopt.CurrentRow
                If dr Is Nothing Then Exit Sub
                dr.Cells(1).Value = o.OptionType

            End If

        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Same steps as `cmbprofopt_SelectedIndexChanged`: the current combo choice sets the current
    ''' row's Type cell.
    ''' </summary>
    Private Sub xgprofopt_CellValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If loading_profopt Then Exit Sub
            Dim c As Xceed.Editors.WinComboBox
            c = sender
            If Me.cmbprofopt.SelectedItem IsNot Nothing Then
                Dim item As ListItemObj = Me.cmbprofopt.SelectedValue
                Dim o As AQTOptionBase = item.Data

                Dim dr As Xceed.Grid.DataRow = Me.xgprofopt.CurrentRow
                If dr Is Nothing Then Exit Sub
                dr.Cells(1).Value = o.OptionType


            End If
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Lists each distinct profile name once; for example, profiles A, B and A give the items A and
    ''' B. Selecting the first item raises `cmbprof_SelectedIndexChanged`, which loads that
    ''' profile's options.
    ''' </summary>
    Private Sub load_cmbprof()
        Try

            cmbprof.Items.Clear()
            For Each p As AQTOptionProfile In OptionProfiles
                Dim item As ListItemObj
                Dim s As String = p.ProfileName
                For Each item In cmbprof.Items
                    ' `GoTo` leaves the inner loop and skips the add when the name is already
                    ' present.
                    If item.Value = s Then GoTo skip_profile
                Next
                item = New ListItemObj(s, p)
                cmbprof.Items.Add(item)
skip_profile:
            Next
            If cmbprof.Items.Count > 0 Then cmbprof.SelectedIndex = 0
        Catch ex As Exception

        End Try



    End Sub
    ''' <summary>
    ''' Fills xgprofopt from the selected profile's `OptionList`, looking up each option by name to
    ''' get its type. A color value is shown as the Value cell's back color, and any other value as
    ''' text. Five blank rows follow when unlocked. The save button is disabled after every load,
    ''' and any exception ends the fill silently.
    ''' </summary>
    Private Sub load_xgprofopt()
        Dim dt As Xceed.Grid.DataRow
        Dim o As AQTOptionBase
        Dim i As Integer

        Try
            If Me.cmbprof.SelectedItem Is Nothing Then Exit Sub
            If Not TypeOf cmbprof.SelectedItem Is ListItemObj Then Exit Sub
            Dim item As ListItemObj = cmbprof.SelectedItem
            Dim p As AQTOptionProfile = item.Data
            xgprofopt.DataRows.Clear()
            loading_profopt = True
            For Each pv As AQTOptionProfValue In p.OptionList
                dt = xgprofopt.DataRows.AddNew
                o = opt.get_option_with_name(pv.OptionName)
                dt.Cells(0).Value = pv.OptionName
                ' An unknown option name still gets a row, but its Type cell and Tag stay empty.
                If o IsNot Nothing Then
                    dt.Cells(1).Value = o.OptionType
                    Select Case o.OptionType
                        Case "color"
                            ' Color values are ARGB integers, the same form in which
                            ' `save_profile_options` writes them.
                            dt.Cells(2).BackColor = System.Drawing.Color.FromArgb(pv.OptionValue)
                        Case Else
                            dt.Cells(2).Value = pv.OptionValue.ToString
                    End Select
                    dt.Tag = o
                End If

                dt.EndEdit()
            Next

            If Me.xgprofopt.DataRows.Count > 0 Then
                ' Column widths are fitted only when there are loaded rows to measure.
                ModGrid.GridSetColWidth(xgprofopt, 200, False, -1, False, Nothing)
            End If

            If OptionProfiles_Locked = False Then
                For i = 1 To 5
                    dt = xgprofopt.DataRows.AddNew
                    dt.Cells(0).Value = ""
                    dt.Cells(2).Value = ""
                    dt.EndEdit()
                Next
            End If
        Catch ex As Exception

        End Try
        ' These resets run even when the load failed, so the handlers are not left blocked.
        loading_profopt = False
        composave.Enabled = False
        lblprofopt.Visible = Module1.OptionProfiles_Locked
    End Sub

    Private Sub cmbprof_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbprof.SelectedIndexChanged
        ' Changing profiles rebuilds the grid, so any unsaved edits to the previous profile's
        ' options are lost.
        load_xgprofopt()

    End Sub
End Class
