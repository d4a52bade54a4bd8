' Manages the options form's controls for file-type handlers, colours, fonts, folders and locked
' settings. File-type check boxes and buttons pass an extension and a tick state to DefaultAss,
' which reads the extension's file-type name through get_reg_value and then writes or clears that
' type's shell, DefaultIcon and description values under HKEY_CLASSES_ROOT. Colour and font
' buttons use sample text boxes to hold the pending value: the dialog starts from the box, and the
' choice is written back to it. Folder buttons forward a fixed index to SelectDirectory or
' SetDefaultDirectory, using the same indices 0–9 that GetDirTextBox maps to text boxes, and small
' indexed accessors return one of several numbered controls. LockSetting confirms with the user,
' stores a control's value in the option object kept in its Tag and saves it as a locked value,
' disabling the controls when that save returns 0.
Partial Friend Class dbaoptions
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes or clears the entries that make AQT the default handler for one extension. When
    ''' fileTypeName is not given, it is looked up from the extension. For example, fileType "dbf"
    ''' reads the default value of HKCR\.dbf and then works on the key that value names. Errors are
    ''' reported through err_msg_simple rather than thrown, so callers such as btnassrem_Click carry
    ''' on with the next extension.
    ''' </summary>
    Private Sub DefaultAss(ByVal fileType As String, ByVal setAss As Boolean, Optional ByVal fileTypeName As String = "")

        'local variables
        Dim iconFile As String
        Try
            'no file association will be allowed when the form is loaded
            If load_file_assoc Or formload Then Exit Sub

            If fileTypeName = "" Then fileTypeName = get_reg_value("." & fileType)

            ' An extension with no registered file type has no key to point at, so nothing is
            ' created for it.
            If fileTypeName = "" Then Exit Sub

            If setAss Then
                'set this app as the default
                My.Computer.Registry.ClassesRoot.CreateSubKey(fileTypeName & "\shell").SetValue("", "AQT")

                ' Only xcf gets a separate icon file next to the executable, joined to file_dir's
                ' result with no separator added. Other types use the first icon resource inside
                ' the executable, written in the "path,0" form.
                If fileType = "xcf" Then
                    iconFile = file_dir(Application.ExecutablePath) & fileType & ".ico"
                Else
                    iconFile = Application.ExecutablePath & ",0"
                End If
                My.Computer.Registry.ClassesRoot.CreateSubKey(fileTypeName & "\DefaultIcon").SetValue("", iconFile)

                ' Only xcf gets a description on its file-type key. Removal clears that
                ' description when it contains "aqt", which this text does.
                If fileType = "xcf" Then My.Computer.Registry.ClassesRoot.CreateSubKey(fileTypeName).SetValue("", "AQT Chart File")

            Else
                'remove this app as the default. Remove added items created by this app
                If get_reg_value(fileTypeName & "\shell").ToString.ToLower = "aqt" Then
                    ' The shell default is cleared only when it still names this application, so a
                    ' handler set by another program is left alone.
                    My.Computer.Registry.ClassesRoot.CreateSubKey(fileTypeName & "\shell").SetValue("", "")
                End If

                ' The value is lower-cased so both tests are case-insensitive. An icon path
                ' containing "aqt" or the "<ext>.ico" name written above counts as this
                ' application's. Passing False to DeleteSubKey means a key that is already gone
                ' raises no error.
                iconFile = get_reg_value(fileTypeName & "\DefaultIcon").ToString.ToLower
                If iconFile.Contains("aqt") Or iconFile.Contains(fileType & ".ico") Then
                    My.Computer.Registry.ClassesRoot.DeleteSubKey(fileTypeName & "\DefaultIcon", False)
                End If

                ' The type's description is cleared only if it mentions aqt, which matches the
                ' "AQT Chart File" text written for xcf.
                If get_reg_value(fileTypeName).ToString.ToLower.Contains("aqt") Then
                    My.Computer.Registry.ClassesRoot.CreateSubKey(fileTypeName).SetValue("", "")
                End If

            End If
        Catch ex As Exception
            err_msg_simple("dbaoptions > DefaultAss: ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the default (unnamed) value of a key under HKEY_CLASSES_ROOT. It returns an empty
    ''' string when the key is missing, has no default value (GetValue's fallback argument) or
    ''' cannot be read. Callers therefore compare against "" rather than Nothing.
    ''' </summary>
    Public Function get_reg_value(ByVal registry_key As String) As String

        Try
            Dim regkey As Microsoft.Win32.RegistryKey

            regkey = My.Computer.Registry.ClassesRoot.OpenSubKey(registry_key)

            If regkey Is Nothing Then
                Return ""
            Else
                get_reg_value = regkey.GetValue("", "")
                ' The key is closed only on the found path, because the Nothing branch has no
                ' handle to release.
                regkey.Close()
            End If


        Catch ex As Exception
            get_reg_value = ""
        End Try
    End Function

    Private Sub chkdefddl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdefddl.CheckedChanged

        ' Unlike the other default boxes, this one runs on CheckedChanged, so setting Checked from
        ' code also reaches DefaultAss, where the loading flags filter it out.
        DefaultAss("ddl", chkdefddl.Checked)

    End Sub

    Private Sub chkdefmdb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdefmdb.Click

        ' One box covers both Access extensions, so each one is set or cleared with the same
        ' state.
        DefaultAss("mdb", chkdefmdb.Checked)
        DefaultAss("accdb", chkdefmdb.Checked)

    End Sub

    Private Sub chkdefxls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdefxls.Click

        ' One box covers both Excel extensions, so each one is set or cleared with the same state.
        DefaultAss("xls", chkdefxls.Checked)
        DefaultAss("xlsx", chkdefxls.Checked)


    End Sub

    Private Sub chkdefdbf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdefdbf.Click

        DefaultAss("dbf", chkdefdbf.Checked)

    End Sub

    Private Sub chkassxcf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkassxcf.Click

        ' The empty third argument differs from the "-e" that chkassqry_CheckedChanged passes for
        ' qry.
        set_file_association("xcf", chkassxcf.Checked, "")
        show_file_associations()

    End Sub

    Private Sub chkdefxcf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdefxcf.Click
        DefaultAss("xcf", chkdefxcf.Checked)
    End Sub

    ''' <summary>
    ''' For each extension, clears the default-handler entries first and then calls
    ''' remove_file_association. DefaultAss catches its own errors, so one failing extension does
    ''' not stop the others. Only an exception from remove_file_association or from the check-box
    ''' assignments ends the sequence early.
    ''' </summary>
    Private Sub btnassrem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnassrem.Click

        Try
            DefaultAss("sql", False)
            remove_file_association("sql")

            DefaultAss("ddl", False)
            remove_file_association("ddl")

            DefaultAss("mdb", False)
            remove_file_association("mdb")

            DefaultAss("accdb", False)
            remove_file_association("accdb")

            DefaultAss("dbf", False)
            remove_file_association("dbf")

            DefaultAss("xls", False)
            remove_file_association("xls")

            DefaultAss("xlsx", False)
            remove_file_association("xlsx")

            DefaultAss("xcf", False)
            remove_file_association("xcf")

            DefaultAss("qry", False)
            remove_file_association("qry")

            ' chkassqry is wired to CheckedChanged, so setting it to False here calls
            ' set_file_association for qry once more. chkassxcf reacts to Click, so its handler
            ' does not run from this assignment.
            chkasssql.Checked = False
            chkassddl.Checked = False
            chkassacc.Checked = False
            chkassdbf.Checked = False
            chkassxl.Checked = False
            chkassxcf.Checked = False
            chkassqry.Checked = False

        Catch ex As Exception

            err_msg_simple("dbaoptions > btnassrem_Click: ", ex.Message)

        End Try

    End Sub
    Private Sub chkgridformat_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkgridformat.CheckedChanged
        ' The dependent box can be changed only while chkgridformat is ticked, and its own value
        ' is kept as it is.
        chkgridformatD.Enabled = chkgridformat.Checked
    End Sub
    Private Sub dbaoptions_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The sizing is skipped while panel_being_displayed is unset, for example if Resize fires
        ' before any panel has been shown.
        If panel_being_displayed Is Nothing = False Then
            ' The panel takes the tree view's height minus the caption label's height, and the
            ' caption's width.
            panel_being_displayed.Height = tvopt.Height - lblcaption.Height
            panel_being_displayed.Width = lblcaption.Width
        End If

    End Sub

    ''' <summary>
    ''' The dialog starts from the sample box's colour and writes its result back to the box.
    ''' ShowDialog's result is not checked, so Cancel writes back the unchanged starting colour. The
    ''' same pattern is repeated for the other colour buttons below.
    ''' </summary>
    Private Sub btnselfore_Click(sender As Object, e As EventArgs) Handles btnselfore.Click
        Try
            dlgColor.Color = txtsel.ForeColor
            dlgColor.ShowDialog()
            txtsel.ForeColor = dlgColor.Color
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnselback_Click(sender As Object, e As EventArgs) Handles btnselback.Click
        Try
            dlgColor.Color = txtsel.BackColor
            dlgColor.ShowDialog()
            txtsel.BackColor = dlgColor.Color
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Pushes the selection colour to every form returned by dbamdi.GetDataForms and GetSQLForms,
    ''' and each form applies it through its own SetSelectionColor. An error in either loop ends the
    ''' whole method without a message.
    ''' </summary>
    Private Sub change_selection_color()
        Try

            For Each d As dbadata In dbamdi.GetDataForms
                d.SetSelectionColor()
            Next

            For Each s As dbasql In dbamdi.GetSQLForms
                s.SetSelectionColor()
            Next

        Catch ex As Exception

        End Try


    End Sub

    Private Sub btnseldef_Click(sender As Object, e As EventArgs) Handles btnseldef.Click
        Try
            ' Only the sample box is reset to the option defaults. Nothing is saved to the options
            ' here.
            txtsel.BackColor = opt.grid_selection_back.DefaultColor
            txtsel.ForeColor = opt.grid_selection_fore.DefaultColor
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btncfback_Click(sender As Object, e As EventArgs) Handles btncfback.Click
        Try
            dlgColor.Color = txtcolorf.BackColor
            dlgColor.ShowDialog()
            txtcolorf.BackColor = dlgColor.Color
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btncfdef_Click(sender As Object, e As EventArgs) Handles btncfdef.Click
        Try
            txtcolorf.BackColor = opt.grid_fixedcols_back.DefaultColor
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btncolorh_Click(sender As Object, e As EventArgs) Handles btncolorh.Click
        Try
            dlgColor.Color = txtcolorh.BackColor
            dlgColor.ShowDialog()
            txtcolorh.BackColor = dlgColor.Color
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btndefh_Click(sender As Object, e As EventArgs) Handles btndefh.Click
        Try
            txtcolorh.BackColor = opt.grid_highlighted_row_color.DefaultColor
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnfontdef_Click(sender As Object, e As EventArgs) Handles btnfontdef.Click
        Try
            txtfont.Text = opt.dbadata_fontname.defaultval
            txtfontS.Text = opt.dbadata_fontsize.defaultval
            ' The script box goes back to 0 along with the default name and size. btnfont_Click
            ' stores the chosen font's GdiCharSet in this same box.
            txtfontscript.Text = "0"
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds the dialog's starting font from the three text boxes through GetFont. Any error,
    ''' including one from GetFont, jumps to L0 and leaves the boxes unchanged.
    ''' </summary>
    Private Sub btnfont_Click(sender As Object, e As EventArgs) Handles btnfont.Click

        On Error GoTo L0
        dlgFont.Font = GetFont(txtfont.Text, txtfontS.Text, txtfontscript.Text, False, False)
        If dlgFont.ShowDialog() = DialogResult.Cancel Then Exit Sub

        txtfont.Text = dlgFont.Font.Name
        ' Size and GdiCharSet are numbers and reach the text boxes through implicit conversion to
        ' text.
        txtfontS.Text = dlgFont.Font.Size
        txtfontscript.Text = dlgFont.Font.GdiCharSet
        Exit Sub
L0:
    End Sub

    Private Sub chksyntb_CheckedChanged(sender As Object, e As EventArgs) Handles chksyntb.CheckedChanged
        synt_set_font()
    End Sub
    ''' <summary>
    ''' Rebuilds the sample box's font from its current family and size, adding bold and italic from
    ''' the two boxes. FontStyle.Regular is zero, so ORing it in adds nothing. For example, bold
    ''' alone gives Bold, and both ticked give Bold Or Italic.
    ''' </summary>
    Public Sub synt_set_font()
        Try
            txtsyntfor.Font = New Font(txtsyntfor.Font, IIf(chksyntb.Checked, Drawing.FontStyle.Bold, Drawing.FontStyle.Regular) Or
                                           IIf(chksyntit.Checked, Drawing.FontStyle.Italic, Drawing.FontStyle.Regular))
        Catch ex As Exception

        End Try


    End Sub

    Private Sub chksyntit_CheckedChanged(sender As Object, e As EventArgs) Handles chksyntit.CheckedChanged

        synt_set_font()
    End Sub

    ''' <summary>
    ''' Shows every loaded assembly as "full name,location", sorted through collection_sort and
    ''' joined with line breaks, in a message box owned by this form. Any error is reported under
    ''' "LoadedAssemblies".
    ''' </summary>
    Private Sub btnass_Click(sender As Object, e As EventArgs) Handles btnass.Click
        Dim msg As String = ""

        Try

            Dim sortedlist As New Collection

            Dim s As String

            For Each ass As System.Reflection.Assembly In My.Application.Info.LoadedAssemblies

                Dim p As String
                ' Location is read in its own Try, so an assembly whose location cannot be read
                ' still appears in the list with an empty path.
                Try
                    p = ass.Location 'get the path of the assembly
                Catch ae As Exception
                    p = "" 'won't work for asemblies that were built with 32BITONLY flag on x64 compilations
                End Try

                'for sorting purposes, put the full name of the assemblies at the start of the string that we add to the collection
                s = ass.FullName & "," & p

                'add the assembly information to the collection
                sortedlist.Add(s)

            Next

            'sort the collection
            sortedlist = collection_sort(sortedlist, True)

            'convert the sorted collection into a list for display
            msg = collection_tostring(sortedlist, vbCrLf)


            'display the list of loaded assemblies
            msg_box(msg, Me, "AQT Assemblies")

        Catch ex As Exception
            err_msg_simple("LoadedAssemblies", ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' The second argument to SelectDirectory is True for indices 1–4 and 7, and False for 0, 5, 6,
    ''' 8 and 9.
    ''' </summary>
    Private Sub comdirc0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdirc0.Click
        SelectDirectory(0, False)
    End Sub

    Private Sub comdirc1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdirc1.Click
        SelectDirectory(1, True)
    End Sub

    Private Sub comdirc2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdirc2.Click
        SelectDirectory(2, True)
    End Sub

    Private Sub comdirc3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdirc3.Click
        SelectDirectory(3, True)
    End Sub

    Private Sub comdirc4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdirc4.Click
        SelectDirectory(4, True)
    End Sub

    ''' <summary>
    ''' The buttons here call SetDefaultDirectory for indices 0–5 and 8.
    ''' </summary>
    Private Sub comdefdir0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdefdir0.Click
        SetDefaultDirectory(0)
    End Sub

    Private Sub comdefdir1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdefdir1.Click
        SetDefaultDirectory(1)
    End Sub

    Private Sub comdefdir2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdefdir2.Click
        SetDefaultDirectory(2)
    End Sub

    Private Sub comdefdir3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdefdir3.Click
        SetDefaultDirectory(3)
    End Sub

    Private Sub comdefdir4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdefdir4.Click
        SetDefaultDirectory(4)
    End Sub


    ''' <summary>
    ''' Indices 0–9 each map to one text box. Any other value falls back to txtdefdir, the same box
    ''' as index 0, so the function never returns Nothing.
    ''' </summary>
    Public Function GetDirTextBox(ByVal index As Integer) As TextBox

        Select Case index
            Case 0
                Return txtdefdir
            Case 1
                Return txtcfgdir
            Case 2
                Return txtquerydir
            Case 3
                Return txthistdir
            Case 4
                Return txtlayoutdir
            Case 5
                Return txtstyledir
            Case 6
                Return txtcachedir
            Case 7
                Return txtshareddir
            Case 8
                Return txtjobdir
            Case 9
                Return txtexpdir
            Case Else
                Return txtdefdir
        End Select

    End Function
    Private Sub chkcomm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkcomm.CheckedChanged
        ' chkcomm2 can be changed only while chkcomm is clear.
        chkcomm2.Enabled = Not chkcomm.Checked
    End Sub

    Private Sub comdirc5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdirc5.Click
        SelectDirectory(5, False)
    End Sub

    Private Sub btngotolayout_Click(sender As Object, e As EventArgs) Handles btngotolayout.Click
        ' An empty layout folder falls back to the current value of the query folder option.
        Dim s As String = txtlayoutdir.Text
        If s = "" Then s = opt.querydir.value
        OpenDirectoryInExplorer(s)
    End Sub

    Private Sub btngotostyle_Click(sender As Object, e As EventArgs) Handles btngotostyle.Click
        Dim s As String = txtstyledir.Text
        ' An empty style folder falls back to ReportStyles under the executable's folder, joined
        ' to file_dir's result with no separator.
        If s = "" Then s = file_dir(Application.ExecutablePath) & "ReportStyles"
        OpenDirectoryInExplorer(s)
    End Sub

    Private Sub comdefdir5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdefdir5.Click
        SetDefaultDirectory(5)
    End Sub

    Private Sub comdirc6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comdirc6.Click
        SelectDirectory(6, False)
    End Sub

    Private Sub chknative_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chknative.CheckedChanged
        ' chkbindts is available only while chknative is clear.
        chkbindts.Enabled = Not chknative.Checked
    End Sub

    Private Sub chkteradatasample_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkteradatasample.CheckedChanged
        ' Together with the next handler, this makes the two boxes mutually exclusive. The nested
        ' CheckedChanged raised by clearing the other box does nothing, because that box is now
        ' unchecked.
        If chkteradatasample.Checked Then chkteradatatop.Checked = False
    End Sub

    Private Sub chkteradatatop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkteradatatop.CheckedChanged
        If chkteradatatop.Checked Then chkteradatasample.Checked = False
    End Sub

    Private Sub chkmultenab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkmultenab.CheckedChanged
        chkmultresult.Enabled = chkmultenab.Checked
    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub
    'Get the debug file name
    Private Sub btndebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndebug.Click

        'local variables
        Dim strname As String
        Dim strfilter As String
        Dim shfilterindex As Short
        Dim strtitle As String

        strname = txtdbug.Text
        strfilter = "Text Files (*.txt)|*.txt"
        shfilterindex = 1
        strtitle = "Set Debug File name"

        ' An empty result is treated as no choice and leaves the debug file unchanged.
        strname = get_save_file_name(strname, strfilter, shfilterindex, strtitle)
        If strname = "" Then Exit Sub

        ' Unlike the folder pickers, this handler writes the option value itself as well as the
        ' text box, and calls set_debug_file straight away.
        txtdbug.Text = strname
        opt.DebugFileName.value = strname
        set_debug_file()
    End Sub
    Private Sub btndldir_Click(sender As Object, e As EventArgs) Handles btndldir.Click

        Try
            Dim s As String
            Dim cur As String
            ' The picker starts at the saved option value, not at the text box, so an unsaved edit
            ' in txtdldir is not used as the starting point.
            cur = opt.DLLocalDir.value
            s = get_directory("Local File Directory", cur)
            If s = "" Then Exit Sub
            txtdldir.Text = s
        Catch ex As Exception
        End Try
    End Sub


    Private Sub chkenabledl_CheckedChanged(sender As Object, e As EventArgs) Handles chkenabledl.CheckedChanged
        build_tv(chkenabledl.Checked)
    End Sub
    Private Sub comdldef_Click(sender As Object, e As EventArgs) Handles comdldef.Click
        ' Only the text box is reset to the option's default value.
        txtdldir.Text = opt.DLLocalDir.defaultval
    End Sub

    Private Sub chkassqry_CheckedChanged(sender As Object, e As EventArgs) Handles chkassqry.CheckedChanged
        ' qry is registered with "-e" as the third argument, where xcf passes an empty string.
        set_file_association("qry", chkassqry.Checked, "-e")
        show_file_associations()
    End Sub

    Private Sub btnhighcolor_Click(sender As Object, e As EventArgs) Handles btnhighcolor.Click
        Try
            dlgColor.Color = txthicolor.BackColor
            dlgColor.ShowDialog()
            txthicolor.BackColor = dlgColor.Color
        Catch ex As Exception
        End Try


    End Sub

    Private Sub btngoshared_Click(sender As Object, e As EventArgs) Handles btngoshared.Click
        ' Unlike the layout and export buttons, this button uses no fallback when the shared
        ' folder box is empty.
        OpenDirectoryInExplorer(txtshareddir.Text)

    End Sub

    ''' <summary>
    ''' Asks for confirmation with LOCKWARNING, copies the box's state into the AQTOptionBoolean
    ''' held in its Tag, and saves it through SaveLockedValue under "Options". A return of 0
    ''' disables both the box and its lock button, so the locked value cannot be changed on this
    ''' form. Any other return shows the permission message and leaves both controls enabled.
    ''' </summary>
    Public Sub LockSetting(chk As CheckBox, btn As Button)

        Dim ob As AQTOptionBoolean


        Dim g As Short
        Try

            If MsgBox(LOCKWARNING, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                ' The control's Tag is expected to hold the option object, and the assignment
                ' converts it implicitly.
                ob = chk.Tag

                If ob Is Nothing = False Then

                    ob.value = chk.Checked

                    g = ob.SaveLockedValue("Options")

                End If

                If g = 0 Then
                    btn.Enabled = False
                    chk.Enabled = False
                Else
                    MsgBox("You are unable to save this setting" & vbCrLf &
                           "This setting is held in the LOCAL_MACHINE part of the Windows Registry. " &
                           "You may not have permission to update this")
                End If

            End If
        Catch ex As Exception
            err_msg_simple("dbaoptions > LockSetting: ", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Follows the same flow for a combo box, storing SelectedIndex as the option value. Errors are
    ''' reported as LockSetting2 so the two overloads can be told apart.
    ''' </summary>
    Public Sub LockSetting(cmb As ComboBox, btn As Button)

        Dim ob As AQTOptionBoolean


        Dim g As Short
        Try

            If MsgBox(LOCKWARNING, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                ob = cmb.Tag

                If ob Is Nothing = False Then

                    ob.value = cmb.SelectedIndex

                    g = ob.SaveLockedValue("Options")

                End If

                If g = 0 Then
                    btn.Enabled = False
                    cmb.Enabled = False
                Else
                    MsgBox("You are unable to save this setting" & vbCrLf &
                           "This setting is held in the LOCAL_MACHINE part of the Windows Registry. " &
                           "You may not have permission to update this")
                End If

            End If
        Catch ex As Exception
            err_msg_simple("dbaoptions > LockSetting2: ", ex.Message)
        End Try

    End Sub


    Private Sub comlockshared_Click(sender As Object, e As EventArgs) Handles comlockshared.Click
        LockSetting(cmbsharedqueries, comlockshared)
    End Sub

    Private Sub comdirc7_Click(sender As Object, e As EventArgs) Handles comdirc7.Click
        SelectDirectory(7, True)
    End Sub

    Private Sub cmbsharedqueries_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbsharedqueries.SelectedIndexChanged
        ' Locking is offered only from the third entry onward (index 2 and above). Index 0, index
        ' 1 or no selection (-1) keep the lock button disabled.
        comlockshared.Enabled = cmbsharedqueries.SelectedIndex >= 2
    End Sub

    Private Sub comlockshowpwd_Click(sender As Object, e As EventArgs) Handles comlockshowpwd.Click
        LockSetting(chkshowpwd, comlockshowpwd)
    End Sub

    Private Sub chkshowpwd_CheckedChanged(sender As Object, e As EventArgs) Handles chkshowpwd.CheckedChanged
        ' The password option can be locked only while it is ticked.
        comlockshowpwd.Enabled = chkshowpwd.Checked
    End Sub

    ''' <summary>
    ''' Stands in for an indexed group of controls. Indices 0 and 1 return their own buttons, and
    ''' any other index, including a negative one, returns the last button.
    ''' </summary>
    Private Function opt_bin(index As Short) As RadioButton
        Select Case index
            Case 0
                Return _opt_bin_0
            Case 1
                Return _opt_bin_1
            Case Else
                Return _opt_bin_2
        End Select
    End Function
    ''' <summary>
    ''' Two-control accessors like this one treat every index other than 0 as index 1.
    ''' </summary>
    Private Function opt_num(index As Short) As RadioButton
        Select Case index
            Case 0
                Return _opt_num_0
            Case Else
                Return _opt_num_1
        End Select
    End Function
    Private Function opt_back(index As Short) As RadioButton
        Select Case index
            Case 0
                Return _opt_back_0
            Case 1
                Return _opt_back_1
            Case Else
                Return _opt_back_2
        End Select
    End Function
    ''' <summary>
    ''' Each back button passes itself and its index to opt_back_CheckedChanged, which handles all
    ''' three.
    ''' </summary>
    Private Sub _opt_back_0_CheckedChanged(sender As Object, e As EventArgs) Handles _opt_back_0.CheckedChanged
        opt_back_CheckedChanged(_opt_back_0, 0)
    End Sub

    Private Sub _opt_back_1_CheckedChanged(sender As Object, e As EventArgs) Handles _opt_back_1.CheckedChanged
        opt_back_CheckedChanged(_opt_back_1, 1)
    End Sub

    Private Sub _opt_back_2_CheckedChanged(sender As Object, e As EventArgs) Handles _opt_back_2.CheckedChanged
        opt_back_CheckedChanged(_opt_back_2, 2)
    End Sub

    Private Function optbuttcap(index As Short) As RadioButton
        Select Case index
            Case 0
                Return _optbuttcap_0
            Case Else
                Return _optbuttcap_1
        End Select
    End Function

    Private Function optsafeo(index As Short) As RadioButton
        Select Case index
            Case 0
                Return _optsafeo_0
            Case Else
                Return _optsafeo_1
        End Select
    End Function


    Private Function optcat(index As Short) As RadioButton
        Select Case index
            Case 0
                Return _optcat_0
            Case Else
                Return _optcat_1
        End Select
    End Function

    Private Function optcan(index As Short) As RadioButton
        Select Case index
            Case 0
                Return _optcan_0
            Case 1
                Return _optcan_1
            Case Else
                Return _optcan_2
        End Select
    End Function

    Private Function optenline(index As Short) As RadioButton
        Select Case index
            Case 0
                Return _optenline_0
            Case Else
                Return _optenline_1
        End Select
    End Function

    Private Function txtdateformat(index As Short) As TextBox
        Select Case index
            Case 0
                Return _txtdateformat_0
            Case Else
                Return _txtdateformat_1
        End Select
    End Function

    Private Function txttimeformat(index As Short) As TextBox
        Select Case index
            Case 0
                Return _txttimeformat_0
            Case Else
                Return _txttimeformat_1
        End Select
    End Function



    ''' <summary>
    ''' The date and time Leave handlers pass only the box's index to the shared routine.
    ''' </summary>
    Private Sub _txtdateformat_0_Leave(sender As Object, e As EventArgs) Handles _txtdateformat_0.Leave
        txtdateformat_Leave(0)
    End Sub

    Private Sub _txtdateformat_1_Leave(sender As Object, e As EventArgs) Handles _txtdateformat_1.Leave
        txtdateformat_Leave(1)
    End Sub

    Private Sub _txttimeformat_0_Leave(sender As Object, e As EventArgs) Handles _txttimeformat_0.Leave
        txttimeformat_Leave(0)
    End Sub

    Private Sub _txttimeformat_1_Leave(sender As Object, e As EventArgs) Handles _txttimeformat_1.Leave
        txttimeformat_Leave(1)
    End Sub

    ''' <summary>
    ''' Indices 0–4 return their own buttons, and any other value returns _comallowc_5.
    ''' </summary>
    Private Function comallowc(index As Short) As Button
        Select Case index
            Case 0
                Return _comallowc_0
            Case 1
                Return _comallowc_1
            Case 2
                Return _comallowc_2
            Case 3
                Return _comallowc_3
            Case 4
                Return _comallowc_4
            Case Else
                Return _comallowc_5
        End Select
    End Function

    ''' <summary>
    ''' Each numbered button forwards its index to comallowc_Click.
    ''' </summary>
    Private Sub _comallowc_0_Click(sender As Object, e As EventArgs) Handles _comallowc_0.Click
        comallowc_Click(0)
    End Sub

    Private Sub _comallowc_1_Click(sender As Object, e As EventArgs) Handles _comallowc_1.Click
        comallowc_Click(1)
    End Sub

    Private Sub _comallowc_2_Click(sender As Object, e As EventArgs) Handles _comallowc_2.Click
        comallowc_Click(2)
    End Sub

    Private Sub _comallowc_3_Click(sender As Object, e As EventArgs) Handles _comallowc_3.Click
        comallowc_Click(3)
    End Sub

    Private Sub _comallowc_4_Click(sender As Object, e As EventArgs) Handles _comallowc_4.Click
        comallowc_Click(4)
    End Sub

    Private Sub _comallowc_5_Click(sender As Object, e As EventArgs) Handles _comallowc_5.Click
        comallowc_Click(5)
    End Sub

    Private Sub txthistexport_TextChanged(sender As Object, e As EventArgs) Handles txthistexport.TextChanged
        ' Any edit to the history export text or box sets opthist_changed, and no code here clears
        ' it again.
        opthist_changed = True
    End Sub

    Private Sub chkhistexport_CheckStateChanged(sender As Object, e As EventArgs) Handles chkhistexport.CheckStateChanged
        opthist_changed = True
    End Sub

    Private Sub comdirc8_Click(sender As Object, e As EventArgs) Handles comdirc8.Click
        SelectDirectory(8, False)
    End Sub

    Private Sub comdefdir8_Click(sender As Object, e As EventArgs) Handles comdefdir8.Click
        SetDefaultDirectory(8)
    End Sub

    Private Sub btngotojob_Click(sender As Object, e As EventArgs) Handles btngotojob.Click
        Try
            OpenDirectoryInExplorer(txtjobdir.Text)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub chkexphist_CheckedChanged(sender As Object, e As EventArgs) Handles chkexphist.CheckedChanged
        ' Enabling or disabling the panel switches all of its child controls together.
        pnlexphist.Enabled = chkexphist.Checked
    End Sub

    Private Sub condirc9_Click(sender As Object, e As EventArgs) Handles condirc9.Click
        SelectDirectory(9, False)
    End Sub

    Private Sub btngotoexp_Click(sender As Object, e As EventArgs) Handles btngotoexp.Click
        Try
            Dim dir As String
            If txtexpdir.Text = "" Then
                ' With no export folder set, opens "Export" under the query folder text as it is
                ' currently typed.
                dir = txtquerydir.Text & "\Export"
            Else
                dir = txtexpdir.Text
            End If

            OpenDirectoryInExplorer(dir)

        Catch ex As Exception

        End Try

    End Sub
    Private Sub btnhighmod_Click(sender As Object, e As EventArgs) Handles btnhighmod.Click
        Try
            dlgColor.Color = txthimod.BackColor
            dlgColor.ShowDialog()
            txthimod.BackColor = dlgColor.Color
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnlockdissched_Click(sender As Object, e As EventArgs) Handles btnlockdissched.Click
        ' Calls comallowc_Click with index 7, an index that none of the numbered _comallowc
        ' buttons send.
        comallowc_Click(7)
    End Sub

    Private Sub chkdisablesched_CheckedChanged(sender As Object, e As EventArgs) Handles chkdisablesched.CheckedChanged
        ' The schedule lock button is available only while chkdisablesched is ticked.
        btnlockdissched.Enabled = chkdisablesched.Checked
    End Sub

    Private Sub btncapfont_Click(sender As Object, e As EventArgs) Handles btncapfont.Click
        Try
            ' Bold and italic for the dialog's starting font come from the caption check boxes,
            ' and an empty script argument is passed to GetFont. After OK, the name, size and
            ' styles are copied back before SetCaptionSample is called. Cancel leaves every box
            ' unchanged.
            dlgFont.Font = GetFont(txtcapfont.Text, txtcapfonts.Text, "", chkcapB.Checked, chkcapI.Checked)

            If dlgFont.ShowDialog() = DialogResult.Cancel Then Exit Sub
            txtcapfont.Text = dlgFont.Font.Name
            txtcapfonts.Text = dlgFont.Font.Size.ToString
            chkcapB.Checked = dlgFont.Font.Bold
            chkcapI.Checked = dlgFont.Font.Italic
            SetCaptionSample()
        Catch ex As Exception

        End Try
    End Sub
End Class
