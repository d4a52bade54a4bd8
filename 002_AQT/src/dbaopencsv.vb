' Dialog for choosing delimited text from a file or from the clipboard and for setting how it is
' parsed. Each change to the source, delimiter, string delimiter, encoding, header, data-type or
' multiple-delimiter option re-runs Show_file_sample, which shows the raw text and a grid of up to
' 100 rows. Clipboard text is first written to a temporary file, so both sources go through the
' same file readers. On OK the settings are copied into the public fields and returnOK is set to
' True before the form closes, so the caller should read those fields only after the form has
' closed.
Imports Xceed.Grid
Public Class dbaopencsv

    Public returnOK As Boolean           'set to true if the form returns with a sucessfull set of data
    Public filename As String            'filename selected, with path
    Public shortname As String           'short file name, withou path
    Public delim As String               'delimiter
    Public enc As String                 'encoding
    Public sdelim As String              'string delimiter
    Public hascolnames As Boolean
    Public maxrows As Integer
    Public use_correct_datatypes_in_grid As Boolean
    Public mult_delim As Boolean
    ''' <summary>
    ''' Path under the default directory that receives the clipboard text; both the preview and the
    ''' OK result point at it in clipboard mode.
    ''' </summary>
    Dim tempfilename As String

    Private Sub dbaopencsv_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            initialise_form(Me, False)
            window_setpos_simple(Me, 3, 46, "OpenCSV")
            setup_grid()
            set_backcolor(Me, Nothing)
            set_menu_image(menh, "help")
            ModString.LoadEncoding(cmbencoding, "")
            filename = ""                                'initialise
            tempfilename = opt.defdir.value & "\tempcsv.txt"

            ' Starts False so that closing the form any way other than OK reports no data.
            returnOK = False
            With cmbdelim
                .Items.Clear()
                .Items.Add("Comma")
                .Items.Add("Tab")
                .Items.Add("Space")
                .Items.Add("Semicolon")
            End With

            ' Defaults are applied only when no file name is set and file mode is selected;
            ' setting the delimiter index here also triggers a preview refresh through its
            ' TextChanged handler.
            If txtfname.Text = "" And rb1.Checked Then        'new object. set defaults 
                txtmaxlines.Text = opt.maxrows.value
                txtsdelim.Text = ControlChars.Quote
                cmbdelim.SelectedIndex = 0
                chktypes.Checked = False

            End If

            ' When unlicensed, the row limit cannot be edited and stays at the default from
            ' opt.maxrows.
            txtmaxlines.Enabled = ModLicense.IsLicensed()

        Catch ex As Exception

        End Try

    End Sub

    Sub setup_grid()
        Try

            grid_setup_xg(xg, True, True, "simple")
            xg.BorderStyle = BorderStyle.FixedSingle
            grid_add_column_manager_row(xg)
            Grid_Add_Numbers(xg)
            xg.RowSelectorPane.Visible = True
            GridApplyStyle(xg, "", "AQT1")

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnsel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsel.Click
        Try
            Dim fn As String = get_open_file_name(txtfname.Text, "csv Files (*.csv)|*.csv|Text Files (*.txt)|*.txt|All Files (*.*)|*.*")
            If fn = "" Then Return
            txtfname.Text = fn
            Show_file_sample()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Show_file_sample()
        Try

            Dim fn As String = txtfname.Text
            ' Preview row limit, which is separate from the maxrows returned to the caller.
            Dim max As Integer = 100
            Dim numcorrected As Integer = 0
            Dim msg As String = ""

            ' The clipboard is saved again on every refresh, so the preview follows the current
            ' clipboard contents; a non-empty message from save_file stops the refresh.
            If rb2.Checked Then            'from clipboard
                fn = tempfilename
                msg = save_file(fn, Clipboard.GetText)
                If msg <> "" Then
                    statmsg.Text = "Unable to process data from the clipboard. " & msg
                    Return
                End If
            End If

            ' A missing file clears both the text view and the grid, so no preview from an earlier
            ' file remains.
            If Not fileexists(fn) Then
                txtfile.Text = ""
                xg.DataRows.Clear()
                xg.Columns.Clear()
                Return
            End If

            txtfile.Text = readfile_with_encoding(fn, cmbencoding.Text, 100)
            readfile_into_grid(fn, xg, cmbencoding.Text, max, cmbdelim.Text, txtsdelim.Text, chkcolnames.Checked, True, chktypes.Checked, numcorrected, chkmult.Checked)

            If rb2.Checked Then
                statmsg.Text = "Text from clipboard"
            ElseIf xg.DataRows.Count = max Then
                statmsg.Text = "First " & max & " records from file " & fn
            Else
                statmsg.Text = "File " & fn

            End If


            ' numcorrected is filled in by readfile_into_grid, and this message replaces whichever
            ' status was set above.
            If numcorrected > 0 And chktypes.Checked Then
                statmsg.Text = "Note: " & format_word("value", numcorrected) & " could not be loaded due to errors. You may wish to delselect " & chktypes.Text
            End If


            xg.BorderStyle = BorderStyle.FixedSingle

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Like the handlers that follow, this rebuilds the whole preview with the current settings.
    ''' </summary>
    Private Sub txtdelim_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbdelim.TextChanged
        Show_file_sample()
    End Sub

    Private Sub txtsdelim_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsdelim.TextChanged
        Show_file_sample()
    End Sub

    Private Sub cmbencoding_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbencoding.SelectedIndexChanged
        Show_file_sample()
    End Sub

    Private Sub chkcolnames_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkcolnames.CheckedChanged
        Show_file_sample()
    End Sub

    Private Sub btncan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncan.Click
        returnOK = False
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            ' In clipboard mode the caller receives the temporary file path, with "Clipboard" as
            ' the short name.
            If rb2.Checked Then
                filename = tempfilename
                shortname = "Clipboard"
            Else
                filename = txtfname.Text
                shortname = file_fname(filename)
            End If
            delim = cmbdelim.Text
            enc = cmbencoding.Text
            sdelim = txtsdelim.Text
            hascolnames = chkcolnames.Checked
            ' The text box value is converted to Integer implicitly; if it is not numeric the
            ' exception is swallowed, so the form stays open and returnOK stays False even though
            ' the fields above have already been assigned.
            maxrows = txtmaxlines.Text
            use_correct_datatypes_in_grid = chktypes.Checked
            mult_delim = chkmult.Checked
            returnOK = True
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both radio buttons are handled here, so a single switch can refresh the preview once for
    ''' each button whose state changes.
    ''' </summary>
    Private Sub rb1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb1.CheckedChanged, rb2.CheckedChanged
        Try
            ' The file panel is usable only in file mode.
            pnlfile.Enabled = rb1.Checked
            Show_file_sample()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub chktypes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chktypes.CheckedChanged, chkmult.CheckedChanged
        Show_file_sample()
    End Sub

    Private Sub dbaopencsv_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The position is saved under the same keys (3, 46) that the load handler restores from.
        window_savepos_simple(Me, 3, 46)
    End Sub

    Private Sub statmsg_TextChanged(sender As Object, e As EventArgs) Handles statmsg.TextChanged
        set_toolstrip_color(statmsg)
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub
    Private Sub menh_Click(sender As Object, e As EventArgs) Handles menh.Click
        show_help(2599, Me)
    End Sub


End Class
