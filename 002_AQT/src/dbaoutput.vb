' Drives the export options form: it checks the export settings, loads HTML style entries into
' their edit controls, and reconfigures the form when a node keyed by export type is chosen.
' nodeclick matches the key against the Tag of the six frmopt panels and maps it to a file
' extension and a delimiter code in export_options. It then enables controls, moves the matching
' panel under frmgen and rewrites the file name. CheckFileAppend runs after the delimiter code is
' stored. doing_nodeclick is True while nodeclick runs and is cleared on both its normal and error
' exits.
Imports System.windows.forms
Imports System.IO
Imports Xceed.Grid
Imports System.data.DataRowExtensions
Imports Microsoft.Win32.TaskScheduler


Partial Friend Class dbaoutput
	Inherits System.Windows.Forms.Form
    Public WithEvents chkxlnum As System.Windows.Forms.CheckBox
    Public WithEvents chkxlbulkdate As System.Windows.Forms.CheckBox
    Friend WithEvents chkhist As System.Windows.Forms.CheckBox
    Friend WithEvents menclose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menexph As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents btndefdir As System.Windows.Forms.Button
    Public WithEvents Label41 As System.Windows.Forms.Label
    Public WithEvents cmbexportfor As System.Windows.Forms.ComboBox
    Friend WithEvents menbat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtdbs As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents cmbfilemode As System.Windows.Forms.ComboBox
    Friend WithEvents lblmode As System.Windows.Forms.Label
    Friend WithEvents cmbnull As System.Windows.Forms.ComboBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents tp1 As System.Windows.Forms.TabPage
    Friend WithEvents tp2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tpdl As System.Windows.Forms.TabPage
    Friend WithEvents pnlsep As System.Windows.Forms.Panel
    Public WithEvents Label44 As Label
    Public WithEvents lblmodem As Label
    Friend WithEvents gphtml As GroupBox
    Friend WithEvents lbltodate As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents cmbaddate As System.Windows.Forms.ComboBox
    Public WithEvents chkadddate As System.Windows.Forms.CheckBox
    Public WithEvents chknorows As CheckBox
    Friend WithEvents cm As ContextMenuStrip
    Friend WithEvents mengselall As ToolStripMenuItem
    Friend WithEvents menselsep As ToolStripSeparator
    Friend WithEvents menmarksel As ToolStripMenuItem
    Friend WithEvents menmarkunsel As ToolStripMenuItem
    Friend WithEvents mengselnone As ToolStripMenuItem

    ''' <summary>
    ''' Returns an empty string when the settings pass, otherwise the first message found; On Error
    ''' Resume Next makes a failing step get skipped rather than abort the check.
    ''' </summary>
    Function check_info() As String
        Dim errmsg As String = ""
        On Error Resume Next
        If Len(export_options.filename) = 0 Then
            errmsg = "Enter a file name"
        Else
            ' The delimiter is only required while the first options panel is shown, and that
            ' failure returns at once with focus on txtdelim.
            If frmopt(0).Visible Then
                If export_options.delim = "" Then
                    errmsg = "Enter a Delimiter"
                    txtdelim.Focus()
                    Return errmsg
                End If
            End If
            ' "I" is the delimiter code nodeclick stores for the insert export, which needs a
            ' target table name.
            If export_options.delim = "I" Then
                If export_options.insert_tabname = "" Then
                    errmsg = "Enter a table name"
                    txttname.Focus()
                End If
            End If
        End If
        check_info = errmsg
    End Function
    ''' <summary>
    ''' itemno indexes output_html_style_options; html_style_item records which entry is being
    ''' edited, and the boolean flags become CheckState 1 or 0.
    ''' </summary>
    Sub load_style_info(ByRef itemno As Short)
        html_style_item = itemno
        txthfont.Text = output_html_style_options(itemno).fontname
        txthsize.Text = output_html_style_options(itemno).fontsize
        chkhbold.CheckState = IIf(output_html_style_options(itemno).fontbold, 1, 0)
        chkhital.CheckState = IIf(output_html_style_options(itemno).fontitalic, 1, 0)
        txthcolor(0).Text = format_html_color(output_html_style_options(itemno).forecolor)
        txthcolor(1).Text = format_html_color(output_html_style_options(itemno).backcolor)

        cmbhalign.Text = output_html_style_options(itemno).alignment
        show_html_example()
    End Sub

    Sub nodeclick(ByRef nodekey As String)
        On Error GoTo errout
        Dim vi As Short
        Dim fe As String
        Dim doing As Boolean
        Dim excelmode As String
        Dim yestxty As Boolean, isexcel As Boolean
        Dim frmtinsert As Boolean
        Dim selectedi As Integer, exd As String
        Dim nullidx As Integer
        Dim frmelev As GroupBox = Nothing

        ' "opt" is ignored before doing_nodeclick is set, so nothing changes for it.
        If nodekey = "opt" Then Exit Sub
        doing_nodeclick = True


        yestxty = False
        exd = ""
        selectedi = -1
        ' If several panels share the key, the last one wins; selectedi stays -1 when none match.
        For vi = 0 To 5
            If frmopt(vi).Tag = nodekey Then
                frmelev = frmopt(vi)
                selectedi = vi
            End If
        Next

        '********************************************************************
        '   turn off any open frmopt(x) boxes
        '********************************************************************
        For vi = 0 To 5
            ' Shows only the matched panel; with selectedi at -1 every panel is hidden.
            frmopt(vi).Visible = vi = selectedi
        Next

        '*************************************
        '   find the file extension for the mode used
        '   connect the tree key names to the file extension
        '*************************************
        exd = nodekey
        isexcel = False
        ' Keys with no case here, such as html, xml and json, keep the key itself as the
        ' extension.
        Select Case nodekey
            Case "del"
                exd = "csv"
                yestxty = True
            Case "fixed"
                exd = "txt"
                yestxty = True
            Case "excel"
                ' With filename "report.xlsx" the current extension is reused if IsExcelFile
                ' accepts it; with "report.txt" it falls back to LastExcelFileType.
                fe = file_extL(export_options.filename)
                If IsExcelFile(fe) Then
                    exd = fe
                Else
                    exd = LastExcelFileType
                End If

                isexcel = True
            Case "insert"
                exd = "sql"
                yestxty = True
            Case "grid"
                exd = "grd"
        End Select

        frmtinsert = False
        If isexcel Then
            excelmode = "Sheet"
        Else
            excelmode = "File"
        End If
        lblmode.Text = excelmode & " Mode"
        chkadddate.Text = "Append date to " & excelmode.ToLower & "name"

        'build the file mode drop down cmbfilemode
        build_filemode(isexcel)

        nullidx = 0
        ' Skipped while setting_up is True, leaving export_options.delim and cmbnull as they were.
        If setting_up = False Then
            fe = export_options.delim
            Select Case nodekey
                Case "del"
                    fe = export_options.csv_delim
                    ' String.Trim removes a tab, so the vbTab test keeps a tab delimiter from
                    ' being replaced by the default comma.
                    If fe.Trim = "" And fe <> vbTab Then fe = (",")
                    Select Case fe
                        Case Is = ","
                            optdelim0.Checked = True
                        Case Is = vbTab
                            optdelim1.Checked = True
                        Case Else
                            optdelim2.Checked = True
                    End Select
                Case "html"
                    fe = "H"
                    nullidx = 1
                Case "fixed"
                    fe = " "
                Case "excel"
                    fe = "X"
                    nullidx = 1
                    frmtinsert = True
                Case "insert"
                    fe = "I"
                    nullidx = 2
                    frmtinsert = True
                Case "xml"
                    fe = "M"
                    nullidx = 1
                    frmtinsert = True
                Case "json"
                    fe = "J"
                    nullidx = 2
                    frmtinsert = False
                Case "grid"
                    fe = "G"
                    exd = "grd"
                    nullidx = 0
            End Select
            ' nullidx is 0 for del, fixed and grid, 1 for html, excel and xml, and 2 for insert
            ' and json.
            cmbnull.SelectedIndex = nullidx
            export_options.delim = fe
            ' The delimiter code must be stored first, because CheckFileAppend tests it against
            ' the current file mode.
            CheckFileAppend(fe)
        End If

        Export_Load_dirs(cmbdir, cmbfile, nodekey)

        ' This assignment replaces any frmtinsert value set in the Select above, and it alone
        ' decides frmlobs and the chklobs caption below.
        frmtinsert = nodekey = "html" Or nodekey = "excel" Or nodekey = "insert" Or nodekey = "xml" Or nodekey = "del"
        chktunicode.Enabled = nodekey = "del"
        ' Encoding is offered for every type but excel, and only while chktunicode is unchecked.
        cmbencoding.Enabled = nodekey <> "excel" And chktunicode.Checked = False
        chknorows.Enabled = nodekey <> "excel"

        '*********************************
        '   turn on all freeform options
        '*********************************
        frmtext.Enabled = exd <> "sql" And exd <> "xml" And exd <> "json"
        chkheader.Enabled = exd <> "sql" And exd <> "xml" And exd <> "json"
        comhcol.Enabled = exd <> "sql"

        ' The grid export ("grd") turns off the null, space and header options; the And keeps
        ' controls that were already disabled above disabled.
        doing = exd = "grd"
        Label45.Enabled = Not doing
        cmbnull.Enabled = Not doing
        chkspace.Enabled = Not doing
        chkheader.Enabled = chkheader.Enabled And Not doing
        comhcol.Enabled = comhcol.Enabled And Not doing


        '   truncate lobs not available for grid export
        '   convert lobs to blobs not available for grid export
        frmlobs.Enabled = frmtinsert

        ' The chosen panel is moved onto frmgen's parent, 5 pixels below frmgen and at its width,
        ' so it stretches with the form.
        If Not (frmelev Is Nothing) Then
            With frmelev
                .Parent = frmgen.Parent
                .Top = frmgen.Top + frmgen.Height + 5
                .Width = frmgen.Width
                .Left = frmgen.Left
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            End With
        End If

        If frmtinsert Then
            If exd = "xml" Then
                chklobs.Text = "Write BLOBs to files"
            Else
                chklobs.Text = "Write LOBs to files"
            End If
        End If

        '***********************************************
        '   update filename extension
        '***********************************************
        fe = file_dir(export_options.filename)
        If IsExcelFile(exd) Then
            export_options.filename = fe & export_options.filename_excel
        Else
            export_options.filename = fe & default_filename
        End If

        chksaveatend.Visible = nodekey = "excel" And chkxlnative.Checked

        SetFileName(export_options.filename)
        set_filetype(exd)

        '*****************************************************
        '   don't select a tab unless not exporting all tables at one time
        '*****************************************************
        If export_all_tables_in_schema = False Then ss.SelectedTab = tpbasic
        doing_nodeclick = False
        Exit Sub
' The flag is cleared here too, so a failure does not leave doing_nodeclick stuck at True.
errout:
        doing_nodeclick = False
        err_msg_simple("nodeclick", Err.Description, "")

    End Sub

    ''' <summary>
    ''' When the third file mode entry is selected and the delimiter is H, M, J or G (html, xml,
    ''' json or grid), resets the mode to the first entry; exceptions are ignored.
    ''' </summary>
    Private Sub CheckFileAppend(ByVal delim As String)
        Try
            If cmbfilemode.SelectedIndex = 2 Then
                If delim = "H" Or delim = "M" Or delim = "J" Or delim = "G" Then
                    cmbfilemode.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
