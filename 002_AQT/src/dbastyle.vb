' Lets the user view and edit an Xceed grid stylesheet against a small sample grid. Choosing a
' style in the combo or opening a file loads it into the shared sheet ss, and load_stylesheet_info
' copies its settings into the form's swatches and checkboxes. Each colour button or checkbox
' change calls set_stylesheet_info, which rebuilds parts of ss from those controls and reapplies
' it to xg. The loading_info flag keeps the checkbox events raised during loading from writing
' half-loaded values back into ss. Save writes ss to filename, and Save As writes it to a new XML
' path.
Imports Xceed.Grid

Friend Class dbastyle
    Private stylesheetname As String
    ''' <summary>
    ''' The sheet being edited, shared by every handler. Loading replaces it, set_stylesheet_info
    ''' changes it in place, and the save buttons write it out.
    ''' </summary>
    Public ss As Xceed.Grid.StyleSheet
    ''' <summary>
    ''' Target path for comsave. It is set from a "&lt;"-prefixed combo entry or from the file
    ''' picked in comsel, and cleared for other entries.
    ''' </summary>
    Private filename As String
    ''' <summary>
    ''' Style name to preselect on load. Leave it empty to start on the first entry in the combo.
    ''' </summary>
    Public init_style As String
    ''' <summary>
    ''' True while load_stylesheet_info fills the controls, so that set_stylesheet_info ignores the
    ''' change events this triggers.
    ''' </summary>
    Private loading_info As Boolean

    Private Sub comcan_Click(sender As System.Object, e As System.EventArgs) Handles comcan.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The sample grid is built before any style is chosen, because choosing one applies the sheet
    ''' to xg. Setting Text or SelectedIndex raises SelectedIndexChanged when the selection changes,
    ''' and that loads the sheet. If the combo is empty, SelectedIndex = 0 throws.
    ''' </summary>
    Private Sub dbastyle_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        initialise_form(DirectCast(Me, System.Windows.Forms.Form), False)
        set_backcolor(Me, Nothing)
        load_sample_grid()
        load_styles(cmbstyle, Nothing)
        If init_style <> "" Then
            cmbstyle.Text = init_style
        Else
            cmbstyle.SelectedIndex = 0
        End If
    End Sub
    Private Sub cmbstyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbstyle.SelectedIndexChanged
        Dim builtin As Boolean
        On Error GoTo L0
        stylesheetname = cmbstyle.SelectedItem
        ss = New Xceed.Grid.StyleSheet
        ' GridStyleSheet resolves the name into a sheet and replaces the instance created on the
        ' line above. A Nothing result is treated as an invalid stylesheet and leaves the previous
        ' sheet on the grid.
        ss = GridStyleSheet(stylesheetname, "simple")
        If ss Is Nothing Then
            MsgBox("This file is not a valid stylesheet.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        xg.ApplyStyleSheet(ss)
        load_stylesheet_info(ss)
        ' Entries beginning with "<" are treated as stylesheet files that can be saved back. For
        ' those entries the extra label is hidden and Save is enabled.
        builtin = strLeft(stylesheetname, 1) = "<"
        Label11.Visible = Not builtin
        comsave.Enabled = builtin
        If builtin Then
            filename = Mid(stylesheetname, 7)
            If InStr(filename, "\") = 0 Then filename = opt.defdir.value & "\" & filename
        Else
            filename = ""
        End If
        Exit Sub
L0:
        err_msg_simple("cmbstyle", Err.Description, "")
    End Sub
    ''' <summary>
    ''' Fills xg with three columns and five rows of placeholder text so that style changes can be
    ''' seen. It also shows the row selector pane and the gbr and cmr controls.
    ''' </summary>
    Private Sub load_sample_grid()
        Dim i As Int16
        grid_setup_xg(xg, True, True, "simple")
        grid_setcols_xg(xg, "Col1,Col2,Col3", "", False, "", "", "", True, "", False, "")
        xg.ReadOnly = True
        With xg
            .ReadOnly = True
            .RowSelectorPane.Visible = True
            .BorderStyle = System.Windows.Forms.BorderStyle.None
        End With
        gbr.Visible = True
        cmr.Visible = True
        For i = 1 To 5
            xgaddrow("Col1", "Col2", "Col3")
        Next
    End Sub
    ''' <summary>
    ''' Copies the sheet into the form controls, which act as colour swatches. Each swatch's
    ''' BackColor or ForeColor holds a colour that set_stylesheet_info later reads back. Only the
    ''' first two gradient stops are read, and only when there are at least two.
    ''' </summary>
    Public Sub load_stylesheet_info(ByVal stylesheet As Xceed.Grid.StyleSheet)
        Dim gm As GradientMap
        Try
            loading_info = True
            ss = stylesheet
            If ss.Grid.Font IsNot Nothing Then
                txtfont.Text = ss.Grid.Font.Name
                txtfonts.Text = ss.Grid.Font.Size.ToString
            Else
                txtfont.Text = ""
                txtfonts.Text = ""
            End If
            If ss.DataRows.Count > 0 Then
                Try
                    ' A BackColor assignment that throws is swallowed here and in the similar
                    ' blocks below. The swatch then keeps its previous colour and loading
                    ' continues.
                    txtcolor1.BackColor = ss.DataRows(0).BackColor
                Catch ex As Exception
                End Try
                txtcolor1.ForeColor = ss.DataRows(0).ForeColor
            End If
            ' A second data-row style in the sheet turns on the two-colour option, and the second
            ' swatch is filled from it.
            chktwo.Checked = ss.DataRows.Count > 1
            If ss.DataRows.Count > 1 Then
                Try
                    txtcolor2.BackColor = ss.DataRows(1).BackColor
                Catch ex As Exception
                End Try
                txtcolor2.ForeColor = ss.DataRows(1).ForeColor
            End If
            'header
            txtheadb.ForeColor = ss.ColumnManagerRow.ForeColor
            gm = ss.ColumnManagerRow.GradientMap
            Try
                txtheadb.BackColor = ss.ColumnManagerRow.BackColor
            Catch ex As Exception
            End Try
            ' txthead mirrors the header back colour. When there is a gradient, the first stop
            ' colour is used instead.
            txthead.BackColor = txtheadb.BackColor
            chkgradh.Checked = False
            If ss.ColumnManagerRow.Font IsNot Nothing Then
                chkhead.Checked = ss.ColumnManagerRow.Font.Bold
            Else
                chkhead.Checked = False
            End If
            If Not gm Is Nothing Then
                If gm.GradientStops.Count > 1 Then
                    chkgradh.Checked = True
                    txtheadb.BackColor = gm.GradientStops(0).Color
                    txtheadg.BackColor = gm.GradientStops(1).Color
                    txthead.BackColor = txtheadb.BackColor
                    chkhv.Checked = gm.GradientMode = Xceed.UI.GradientMode.Vertical
                End If
            End If
            'gridlines
            If ss.Grid.GridLineColor.Name = "Transparent" Then
                txtline.BackColor = System.Drawing.Color.White
            Else
                txtline.BackColor = ss.Grid.GridLineColor
            End If
            txtback.BackColor = ss.Grid.BackColor
            'grid background
            gm = ss.Grid.GradientMap
            chkgradb.Checked = False
            txtback.BackColor = ss.Grid.BackColor
            If gm IsNot Nothing Then
                If gm.GradientStops.Count > 1 Then
                    chkgradb.Checked = True
                    txtback.BackColor = gm.GradientStops(0).Color
                    txtback2.BackColor = gm.GradientStops(1).Color
                    chkbv.Checked = gm.GradientMode = Xceed.UI.GradientMode.Vertical
                End If
            End If
            'row selector
            txtrowsel.BackColor = ss.RowSelectorPane.BackColor
            gm = ss.RowSelectorPane.GradientMap
            If gm IsNot Nothing Then
                If gm.GradientStops.Count > 1 Then
                    chkgradb.Checked = True
                    txtrowsel.BackColor = gm.GradientStops(0).Color
                    txtrowsel2.BackColor = gm.GradientStops(1).Color
                    ' The row-selector gradient option is ticked only when the two stop colours
                    ' differ by name. Two identical stops load as a solid colour.
                    chkgrdr.Checked = gm.GradientStops(0).Color.Name <> gm.GradientStops(1).Color.Name
                    chkrv.Checked = gm.GradientMode = Xceed.UI.GradientMode.Vertical
                End If
            End If
            'group manager
            Try
                txtgb.BackColor = ss.GroupManagerRow.BackColor
            Catch ex As Exception
            End Try
            txtgb.ForeColor = ss.GroupManagerRow.ForeColor
            'insertion row
            Try
                txtib.BackColor = ss.InsertionRow.BackColor
            Catch ex As Exception
            End Try
            txtib.ForeColor = ss.InsertionRow.ForeColor
            ' Cleared only when every step above succeeds.
            loading_info = False
        Catch ex As Exception
            err_msg_simple("load_stylesheet_info", ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the edited parts of ss from the controls and reapplies the sheet to xg. The font is
    ''' set only when txtfont is not blank. txtfonts.Text is converted to a size, so non-numeric
    ''' text raises an error and jumps to L0.
    ''' </summary>
    Private Sub set_stylesheet_info()
        Dim gm As GradientMap
        Dim gs As GradientStop
        Dim gs1 As GradientStop
        On Error GoTo L0
        If loading_info Then Exit Sub
        If txtfont.Text <> "" Then
            ss.Grid.Font = New System.Drawing.Font(txtfont.Text, txtfonts.Text)
            ss.ColumnManagerRow.Font = New System.Drawing.Font(ss.Grid.Font, IIf(chkhead.Checked, System.Drawing.FontStyle.Bold, System.Drawing.FontStyle.Regular))
        End If
        ' Data-row styles are rebuilt from scratch each time: one style from txtcolor1, plus a
        ' second from txtcolor2 when chktwo is ticked.
        ss.DataRows.Clear()
        ss.DataRows.Add(New Xceed.Grid.VisualGridElementStyle)
        ss.DataRows(0).BackColor = txtcolor1.BackColor
        ss.DataRows(0).ForeColor = txtcolor1.ForeColor
        If chktwo.Checked Then
            ss.DataRows.Add(New Xceed.Grid.VisualGridElementStyle)
            ss.DataRows(1).BackColor = txtcolor2.BackColor
            ss.DataRows(1).ForeColor = txtcolor2.ForeColor
        End If
        ss.ColumnManagerRow.ForeColor = txtheadb.ForeColor
        If chkgradh.Checked Then
            ' A gradient from the swatch colour at offset 0 to the second colour at offset 1,
            ' running vertically or horizontally according to chkhv. The grid background and the
            ' row selector below follow the same pattern.
            gm = New GradientMap
            gs = New GradientStop
            gs1 = New GradientStop
            gs.Color = txtheadb.BackColor
            gs1.Color = txtheadg.BackColor
            gs.Offset = 0
            gs1.Offset = 1
            If chkhv.Checked Then gm.GradientMode = Xceed.UI.GradientMode.Vertical Else gm.GradientMode = Xceed.UI.GradientMode.Horizontal
            gm.GradientStops.Add(gs)
            gm.GradientStops.Add(gs1)
            ss.ColumnManagerRow.GradientMap = gm
        Else
            ' With the gradient turned off, any existing stops are cleared so that the solid
            ' BackColor set next is used.
            If Not ss.ColumnManagerRow.GradientMap Is Nothing Then
                ss.ColumnManagerRow.GradientMap.GradientStops.Clear()
            End If
            ss.ColumnManagerRow.BackColor = txtheadb.BackColor
        End If
        ss.ColumnManagerRow.OverrideUIStyle = True
        ss.Grid.GridLineColor = txtline.BackColor
        If chkgradb.Checked Then
            gm = New GradientMap
            gs = New GradientStop
            gs1 = New GradientStop
            gs.Color = txtback.BackColor
            gs1.Color = txtback2.BackColor
            gs.Offset = 0
            gs1.Offset = 1
            If chkbv.Checked Then gm.GradientMode = Xceed.UI.GradientMode.Vertical Else gm.GradientMode = Xceed.UI.GradientMode.Horizontal
            gm.GradientStops.Add(gs)
            gm.GradientStops.Add(gs1)
            ss.Grid.GradientMap = gm
        Else
            If Not ss.Grid.GradientMap Is Nothing Then
                ss.Grid.GradientMap.GradientStops.Clear()
            End If
            ss.Grid.BackColor = txtback.BackColor
        End If
        ss.GroupManagerRow.BackColor = txtgb.BackColor
        ss.GroupManagerRow.ForeColor = txtgb.ForeColor
        ss.InsertionRow.BackColor = txtib.BackColor
        ss.InsertionRow.ForeColor = txtib.ForeColor
        'row selector
        If chkgrdr.Checked Then
            gm = New GradientMap
            gs = New GradientStop
            gs1 = New GradientStop
            gs.Color = txtrowsel.BackColor
            gs1.Color = txtrowsel2.BackColor
            gs.Offset = 0
            gs1.Offset = 1
            gm.GradientStops.Add(gs)
            gm.GradientStops.Add(gs1)
            If chkrv.Checked Then gm.GradientMode = Xceed.UI.GradientMode.Vertical Else gm.GradientMode = Xceed.UI.GradientMode.Horizontal
            ss.RowSelectorPane.GradientMap = gm
        Else
            ss.RowSelectorPane.BackColor = txtrowsel.BackColor
            If Not ss.RowSelectorPane.GradientMap Is Nothing Then ss.RowSelectorPane.GradientMap.GradientStops.Clear()
        End If
        ss.RowSelectorPane.OverrideUIStyle = True

        xg.ApplyStyleSheet(ss)
        Exit Sub
L0:
        err_msg_simple("set_stylesheet_info", Err.Description, "")
    End Sub
    ''' <summary>
    ''' AddNew creates the row, the cells are filled by index, and EndEdit commits the row to xg.
    ''' The grid needs at least three columns.
    ''' </summary>
    Private Sub xgaddrow(ByVal col1 As String, ByVal col2 As String, ByVal col3 As String)
        Dim dr As Xceed.Grid.DataRow
        dr = xg.DataRows.AddNew
        dr.Cells(0).Value = col1
        dr.Cells(1).Value = col2
        dr.Cells(2).Value = col3
        dr.EndEdit()
    End Sub

    ''' <summary>
    ''' Seeds the font dialog with the current grid font and applies the chosen font to the grid and
    ''' the footer. Bold copies go to the column headers, the fixed header and the grid header. The
    ''' form controls are then refreshed and the column widths recalculated, capped by opt.maxwidth.
    ''' </summary>
    Private Sub comfont_Click(sender As System.Object, e As System.EventArgs) Handles comfont.Click
        On Error GoTo L0
        If ss.Grid IsNot Nothing Then
            If ss.Grid.Font IsNot Nothing Then
                fd.Font = ss.Grid.Font
            End If
        End If
        fd.ShowDialog()
        ss.Grid.Font = fd.Font
        ss.ColumnManagerRow.Font = New System.Drawing.Font(fd.Font, System.Drawing.FontStyle.Bold)
        ss.FixedFooter.Font = fd.Font
        ss.FixedHeader.Font = New System.Drawing.Font(fd.Font, System.Drawing.FontStyle.Bold)
        ss.GridHeader.Font = New System.Drawing.Font(fd.Font, System.Drawing.FontStyle.Bold)
        load_stylesheet_info(ss)
        xg.ApplyStyleSheet(ss)
        GridSetColWidth(xg, opt.maxwidth.value, False, -1, False, Nothing)
        Exit Sub
L0:
        err_msg_simple("comfont", Err.Description, "")
    End Sub

    Private Sub comcolor1_Click(sender As System.Object, e As System.EventArgs) Handles comcolor1.Click
        set_colorf(txtcolor1)
        set_stylesheet_info()
    End Sub

    Private Sub comcolor2_Click(sender As System.Object, e As System.EventArgs) Handles comcolor2.Click
        set_colorf(txtcolor2)
        set_stylesheet_info()
    End Sub
    ''' <summary>
    ''' The dialog opens on the current colour, and the result is stored in the text box's
    ''' BackColor. A cancelled ColorDialog keeps the colour it was given, so the swatch stays
    ''' unchanged. set_colorf does the same for ForeColor.
    ''' </summary>
    Private Sub set_colorb(ByVal txt As TextBox)
        'set back color of textbox
        cd.Color = txt.BackColor
        cd.ShowDialog()
        txt.BackColor = cd.Color
    End Sub
    Private Sub set_colorf(ByVal txt As TextBox)
        'set fore color of text box
        cd.Color = txt.ForeColor
        cd.ShowDialog()
        txt.ForeColor = cd.Color
    End Sub

    Private Sub chktwo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chktwo.CheckedChanged
        set_stylesheet_info()
    End Sub

    ''' <summary>
    ''' Back colour of the second data-row style.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles comrf2.Click
        set_colorb(txtcolor2)
        set_stylesheet_info()
    End Sub

    Private Sub comhf_Click(sender As System.Object, e As System.EventArgs) Handles comhf.Click
        set_colorf(txtheadb)
        set_stylesheet_info()
    End Sub

    ''' <summary>
    ''' Header back colour. txthead is kept in step with it as a display swatch.
    ''' </summary>
    Private Sub comhb_Click(sender As System.Object, e As System.EventArgs) Handles comhb.Click
        set_colorb(txtheadb)
        txthead.BackColor = txtheadb.BackColor
        set_stylesheet_info()
    End Sub
    Private Sub comhf_ContextMenuChanged(sender As Object, e As EventArgs) Handles comhf.ContextMenuChanged
    End Sub
    Private Sub comrf_Click(sender As System.Object, e As System.EventArgs) Handles comrf.Click
        set_colorb(txtcolor1)
        set_stylesheet_info()
    End Sub
    Private Sub comline_Click(sender As System.Object, e As System.EventArgs) Handles comline.Click
        set_colorb(txtline)
        set_stylesheet_info()
    End Sub

    Private Sub comsel_Click(sender As System.Object, e As System.EventArgs) Handles comsel.Click
        Dim f, df, dr As String
        Dim s As String = ""
        On Error GoTo L0
        'load a style sheet from disk
        f = opt.defdir.value & "\style.xml"
        f = get_open_file_name(f, "Stylesheet Files (style_*.xml)|style_*.xml|All Styles (*.xml)|*.xml", 1, "", Nothing, "")
        If f = "" Then Exit Sub
        filename = f
        dr = file_dir(f)
        df = "\"
        ' The directory is compared without its trailing backslash and ignoring case. For example,
        ' "C:\Data\" matches a defdir of "c:\data".
        If StrComp(remove_last_char(dr, df), opt.defdir.value, vbTextCompare) = 0 Then
            s = "<file>" & file_fname(f)
            cmbstyle.Text = s
        Else
            cmbstyle.Text = f
        End If
        comsave.Enabled = True

        ss = Xceed.Grid.StyleSheet.Load(filename)

        load_stylesheet_info(ss)
        xg.ApplyStyleSheet(ss)
        Exit Sub
L0:
        err_msg_simple("Save_Stylesheet", Err.Description, "")
    End Sub

    ''' <summary>
    ''' Saves ss under a new name and always makes sure the path ends in ".xml". When s1 is 1 after
    ''' the dialog, "style_" is put in front of the file name.
    ''' </summary>
    Private Sub comsaveas_Click(sender As System.Object, e As System.EventArgs) Handles comsaveas.Click
        Dim f As String
        Dim i As Int32
        Dim s1 As Short = 1
        On Error GoTo L0
        'save the stylesheet in a new file
        f = ""
        f = get_save_file_name(f, "Stylesheet Files (style_*.xml)|style_*.xml|All Styles (*.xml)|*.xml", s1, "", opt.defdir.value, True)
        If f = "" Then Exit Sub
        If s1 = 1 Then
            i = f.LastIndexOf("\")
            ' i is the position of the last backslash. Below 13, the prefix is inserted without
            ' checking: "C:\d\blue.xml" becomes "C:\d\style_blue.xml". Otherwise the six
            ' characters after the backslash are checked first, and a file name shorter than six
            ' characters makes Substring throw, which sends control to L0.
            If (i < 13) Then
                f = f.Insert(i + 1, "style_")
            Else
                If f.Substring(i + 1, 6) <> "style_" Then f = f.Insert(i + 1, "style_")
            End If
        End If
        ' This comparison is case-sensitive, so a name ending in ".XML" gets another ".xml" added.
        If f.TrimEnd.Substring(f.Length - 4, 4) <> ".xml" Then
            f = f.TrimEnd & ".xml"
        End If
        Call ss.Save(f, True)
        flash_caption(comsave)
        Exit Sub
L0:
        err_msg_simple("Save_Stylesheet", Err.Description, "")
    End Sub


    ''' <summary>
    ''' Writes back to filename. The button is enabled only after a "&lt;"-prefixed combo entry or
    ''' an opened file has set that path.
    ''' </summary>
    Private Sub comsave_Click(sender As System.Object, e As System.EventArgs) Handles comsave.Click
        ss.Save(filename, True)
        flash_caption(comsave)
    End Sub

    Private Sub comback_Click(sender As System.Object, e As System.EventArgs) Handles comback.Click
        set_colorb(txtback)
        set_stylesheet_info()
    End Sub

    Private Sub comback2_Click(sender As System.Object, e As System.EventArgs) Handles comback2.Click
        set_colorb(txtback2)
        set_stylesheet_info()
    End Sub

    ''' <summary>
    ''' Second colour of the header gradient.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        set_colorb(txtheadg)
        set_stylesheet_info()
    End Sub

    Private Sub comrowsel_Click(sender As System.Object, e As System.EventArgs) Handles comrowsel.Click
        set_colorb(txtrowsel)
        set_stylesheet_info()
    End Sub

    Private Sub chkhv_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkhv.CheckedChanged
        set_stylesheet_info()
    End Sub

    Private Sub chkgradh_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkgradh.CheckedChanged
        set_stylesheet_info()
    End Sub

    Private Sub chkbv_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkbv.CheckedChanged
        set_stylesheet_info()
    End Sub

    Private Sub chkgradb_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkgradb.CheckedChanged
        set_stylesheet_info()
    End Sub

    Private Sub comgb_Click(sender As System.Object, e As System.EventArgs) Handles comgb.Click
        set_colorb(txtgb)
        set_stylesheet_info()
    End Sub

    Private Sub comgf_Click(sender As System.Object, e As System.EventArgs) Handles comgf.Click
        set_colorf(txtgb)
        set_stylesheet_info()
    End Sub

    Private Sub comib_Click(sender As System.Object, e As System.EventArgs) Handles comib.Click
        set_colorb(txtib)
        set_stylesheet_info()
    End Sub

    Private Sub comif_Click(sender As System.Object, e As System.EventArgs) Handles comif.Click
        set_colorf(txtib)
        set_stylesheet_info()
    End Sub

    Private Sub comrowsel2_Click(sender As System.Object, e As System.EventArgs) Handles comrowsel2.Click
        set_colorb(txtrowsel2)
        set_stylesheet_info()
    End Sub

    ''' <summary>
    ''' Turns the row-selector gradient on or off. When it is off, txtrowsel is used as a solid back
    ''' colour.
    ''' </summary>
    Private Sub chkgrdr_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkgrdr.CheckedChanged
        set_stylesheet_info()
    End Sub

    Private Sub chkrv_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkrv.CheckedChanged
        set_stylesheet_info()
    End Sub

    Private Sub chkhead_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkhead.CheckedChanged
        set_stylesheet_info()
    End Sub
End Class
