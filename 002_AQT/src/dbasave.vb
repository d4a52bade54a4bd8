' Provides a file dialog that lists one directory so the user can pick a query file to retrieve,
' name a file to save, or pick a file to run directly, depending on smode. getFiles fills xg with
' an optional "..." parent row, then one row tagged "d" per subdirectory, then one row per file
' matching cmbpatt. In each row, cell 0's Tag holds the full path and cell 1's Tag holds a
' timestamp. ShowHideFiles then hides rows by filter text, the directory checkbox and age.
' Selecting a row puts a display name in txtfname and the real full path in txtfname.Tag. The OK
' and direct buttons copy that Tag into the shared dbasave_fname and dbasave_ok before closing.
' Load raises loadingform so that control changes made during setup do not trigger directory
' scans.
Option Strict Off
Option Explicit On
Partial Friend Class dbasave
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Comma-separated toolbar layout returned by get_toolbar_info, either the stored layout or
    ''' default_toollist.
    ''' </summary>
    Dim toollist As String
    ''' <summary>
    ''' Built in dbasave_Load; it includes optional directory buttons only when their directories
    ''' are configured or exist.
    ''' </summary>
    Dim default_toollist As String
    Dim toolbar_id As String
    ''' <summary>
    ''' While True, xg_CurrentRowChanged ignores row changes.
    ''' </summary>
    Dim doing_filter As Boolean
    ''' <summary>
    ''' gotdir and gotext record the directory and pattern last listed by getFiles, which returns
    ''' early when both match and ref is False.
    ''' </summary>
    Dim gotdir As String
	Dim gotext As String
    Dim gotshowdir As Boolean
    ''' <summary>
    ''' Last value applied by EnableFileMenuItems, so repeated calls with the same value do nothing;
    ''' Load sets it True so the first False call takes effect.
    ''' </summary>
    Dim oldmenuenab As Boolean
    ''' <summary>
    ''' The "..." row that leads to the parent directory, or Nothing at a root; row-change handling
    ''' skips it and FileCountsMessage does not count it.
    ''' </summary>
    Dim dirup_row As Xceed.Grid.DataRow
    ''' <summary>
    ''' Current selection-colour state; setup_grid sets it True so the following
    ''' SetSelectionColours(False) really applies the single-selection colours.
    ''' </summary>
    Dim highlighted As Boolean
    Dim norefresh As Boolean
	Public smode As String ' R=retrieve, S=save, F=save for file
    Dim fnamef As String
	Dim loadingform As Boolean
    ''' <summary>
    ''' Raised while code sets chkro, so chkro_CheckStateChanged does not treat the change as a user
    ''' request to flip the file's read-only attribute.
    ''' </summary>
    Dim setting_chkwrite As Boolean
    Public allow_multiselect As Boolean
    Public db As AQTDatabase
    Public dbname As String
    Public show_chart_files As Boolean
    Public retrieved_text As String
    Public retrieve_status As Boolean

    ''' <summary>
    ''' Directory currently listed; after getFiles it always ends with a backslash, which the path
    ''' concatenations elsewhere rely on.
    ''' </summary>
    Dim fdir As String
    ''' <summary>
    ''' Full path of the directory row that is current, or empty when a file row is current;
    ''' rename_files and delete_files branch on it.
    ''' </summary>
    Dim selected_dirname As String

    ''' <summary>
    ''' Sort column index and direction: Load reads them from settings, setup_grid applies them, and
    ''' FormClosed saves the grid's actual sort.
    ''' </summary>
    Dim sortcol As Short
    Dim sortorder As Xceed.Grid.SortDirection

    ''' <summary>
    ''' Clears the chosen name and path only in retrieve mode, so a stale selection is not returned;
    ''' in save and file modes a name the user typed survives navigation.
    ''' </summary>
    Private Sub clearfile()
        If smode = "R" Then
            txtfname.Text = ""
            txtfname.Tag = ""
        End If
    End Sub
    Private Sub do_sort_unused(ByRef sortcol As Short)
    End Sub
    ''' <summary>
    ''' An empty path blanks the preview. Otherwise it previews the file and syncs chkro to the
    ''' file's read-only attribute, with setting_chkwrite raised so the sync does not toggle the
    ''' attribute.
    ''' </summary>
    Private Sub filename_change(ByRef filename_full As String)

        Try
            If filename_full = "" Then
                Label1.Text = ""
                txtview.Text = ""
                Exit Sub

            End If
            preview_file(filename_full)
            setting_chkwrite = True
            chkro.CheckState = IIf(FileReadOnly(filename_full), 1, 0)
            chkro.Enabled = True
            setting_chkwrite = False
        Catch ex As Exception
            err_msg_simple("dbasave > filename_change - ", ex, "")
        End Try
    End Sub
	''' <summary>
	''' Fills the preview pane and its caption. Any error jumps to preview_error, which shows the
	''' path and error text in the pane instead of raising.
	''' </summary>
	Private Sub preview_file(ByVal filename_full As String)
		Dim a As String
		Dim filename_only As String
		On Error GoTo preview_error
		
		' With subdirectory search on, names from different directories can match, so the caption
		' shows the full path.
		If chksub.Checked Then
			filename_only = filename_full
		Else
			filename_only = file_fname(filename_full)
		End If
		Label1.Text = "Sample of file " & filename_only
		
		If Not fileexists(filename_full, True) Then
			txtview.Text = ""
			Label1.Text = Label1.Text & " (does not exist)"
            Exit Sub
		End If
		a = read_file(filename_full, 20000, False, True, False, True, False, "")
		txtview.Text = a
        Exit Sub
preview_error: 
		txtview.Text = "Unable to access file " & filename_full & vbNewLine & Err.Description

	End Sub
    ''' <summary>
    ''' Refills the shared dbasave_multfiles with the full paths of every selected row that is not a
    ''' directory. Callers run it only when allow_multiselect is set, just before closing.
    ''' </summary>
    Private Sub set_mult_files()
        dbasave_multfiles.Clear()
        For Each dr As Xceed.Grid.DataRow In xg.SelectedRows
            If dr.Tag <> "d" Then
                dbasave_multfiles.Add(CType(dr.Cells(0), Xceed.Grid.Cell).Tag)
            End If
        Next
    End Sub

	''' <summary>
	''' Sets the caption for modes S, R and F; any other smode leaves the title unchanged.
	''' </summary>
	Private Sub set_title(ByVal fdir As String)
        If smode = "S" Then
            Me.Text = "Save Query in " & fdir
        Else
            If smode = "R" Then
                Me.Text = "Retrieve Query from " & fdir
            Else
                If smode = "F" Then
                    Me.Text = "Save SQL Query Results from " & fdir
                End If
            End If
        End If

    End Sub
	''' <summary>
	''' A user click flips the read-only attribute of the file in txtfname.Tag. The checkbox is then
	''' reset from the attribute actually on disk, so it shows the real state even if the change
	''' failed.
	''' </summary>
	Private Sub chkro_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkro.CheckStateChanged
		
		If setting_chkwrite Then Exit Sub
		
		SetFileReadOnly((txtfname.Tag), Not FileReadOnly(txtfname.Tag))
        chkro.CheckState = IIf(FileReadOnly(txtfname.Tag), 1, 0)
	End Sub
	
	Private Sub cmbpatt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbpatt.TextChanged
        ' savepatt keeps the pattern beyond this form; Load uses it to preselect the same pattern
        ' next time.
        savepatt = cmbpatt.Text
		clearfile()
        ' Skipped during Load. ClearFilter=True also empties txtfilter so an old filter does not
        ' hide the new listing.
        If Not loadingform Then getFiles(fdir, , , , True)

    End Sub
	
	Private Sub cmbpatt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbpatt.SelectedIndexChanged
		
		savepatt = cmbpatt.Text
        getFiles(fdir, , , , True)

    End Sub
	Private Sub comcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcancel.Click
		
		Me.Close()
		
	End Sub
	Private Sub comdirect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comdirect.Click
		
		' return file name containing text to run, and run it
		Dim a As String
		
		On Error GoTo unable
		
		a = txtfname.Text
		If Not IsLicensed() Then
			MsgBox(unreg)
			Exit Sub
		End If
		If Len(a) = 0 Then
			MsgBox("Enter a file name")
			Exit Sub
		End If
		
		dbasave_fname = txtfname.Tag
		
        ' Multi-select results are gathered before closing, while xg's selection is still present.
        If Me.allow_multiselect Then set_mult_files()

        dbasave_ok = True
        set_save_history(file_dir(dbasave_fname), dbasave_fname)
        dbasave_runfromfile = True
        Me.Close()
        retrieved_text = "<file>" & dbasave_fname & " <startline>1"
        Me.retrieve_status = True
		Exit Sub
unable: 
		err_msg_simple("comdirect_Click", Err.Description, "")
    End Sub
	
	Private Sub comhelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comhelp.Click
		show_help(8, Me)
	End Sub
	
	''' <summary>
	''' Needs a non-empty name and an existing fdir. dbasave_ok is set before branching, so the save
	''' branch can clear it again if the licence check fails. Every mode other than S, including F,
	''' goes through comret_Click.
	''' </summary>
	Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        Dim fname_full As String

        fname_full = txtfname.Text
        If Len(fname_full) = 0 Then
            MsgBox("Enter a file name")
            Exit Sub
        End If
        If Not My.Computer.FileSystem.DirectoryExists(fdir) Then
            MsgBox("Invalid Directory: " & fdir)
            dbasave_ok = False
            Exit Sub
        End If

        dbasave_ok = True
        dbasave_fname = txtfname.Tag

        If smode = "S" Then
            comsave_Click(dbasave_fname)
        Else
            comret_Click()
        End If
    End Sub
    ''' <summary>
    ''' Records the chosen file's directory in save history and closes. On error it only restores
    ''' the cursor, so dbasave_ok stays as comok_Click set it.
    ''' </summary>
    Private Sub comret_Click()
        Dim fname_full As String
        On Error GoTo unable
        If Me.allow_multiselect Then set_mult_files()

        fname_full = CStr(txtfname.Tag)
        set_save_history(file_dir(fname_full), fname_full)
        Me.Close()
        Cursor.Current = Cursors.Default
        Exit Sub
unable:
        Cursor.Current = Cursors.Default
    End Sub
	Private Sub comsave_Click(ByVal fname_full As String)
		Dim a As String
		
		a = ""
        ' Unlicensed save clears dbasave_ok so the caller does not write the file, and the dialog
        ' stays open.
        If Not IsLicensed() Then
            MsgBox(unreg2)
            dbasave_ok = False
            Exit Sub
        End If

        set_save_history(file_dir(fname_full), fname_full)
        Me.Close()
    End Sub
	Private Sub drvfile_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
	Private Sub getFiles_old(ByRef f As String, Optional ByRef ref As Boolean = False, Optional ByRef settext As Boolean = True, Optional ByVal search_text As String = "")
    End Sub
    ''' <summary>
    ''' Rebuilds xg's rows for dirname. ref=True forces a rescan of an already listed directory.
    ''' settext controls whether txtdirname is updated outside save mode. search_text keeps only
    ''' files containing it, and ClearFilter empties the filter box.
    ''' </summary>
    Private Sub getFiles(ByRef dirname As String, Optional ByRef ref As Boolean = False, Optional ByRef settext As Boolean = True, Optional ByVal search_text As String = "", Optional ByVal ClearFilter As Boolean = False)
        ' get list of files, and paste them to the array
        Dim i As Integer
        Dim htext As String
        Dim dummyd As Date
        Dim t As String ' temp variable
        Dim fext As String
        Dim ticks As Single
        Dim p As System.IO.DirectoryInfo
        Dim newdir As System.IO.DirectoryInfo
        Const unknown_ext As String = "unknown"
        Dim w As Integer
        Dim hidedir As Boolean
        Dim icon As System.Drawing.Icon
        Dim errcount As Short = 0
        Dim pic As Bitmap = Nothing

        ' An empty name, or a call during Load, leaves the existing rows untouched.
        If dirname = "" Then Exit Sub
        If loadingform Then Exit Sub

        Try
            ' hidedir is True when chkdir is unchecked, and rows use Visible = hidedir, so
            ' directory rows show only while chkdir is clear.
            hidedir = Not chkdir.Checked
            w = 0
            t = cmbpatt.Text
            fdir = dirname
            ' Normalising to a trailing backslash makes the cache check below compare "C:\q" and
            ' "C:\q\" as the same directory.
            If Not fdir.EndsWith("\") Then fdir = fdir & "\"
            EnableFileMenuItems(False)
            ' The cache check comes before the rows are cleared, so an early return keeps the
            ' current listing; calling again with "C:\q\", "*.sql" and ref False changes nothing.
            If gotdir = fdir And gotext = t And ref = False Then
                Exit Sub
            End If

            xg.DataRows.Clear()
            p = New System.IO.DirectoryInfo(fdir)
            ' A missing directory leaves the grid empty and the cache key unchanged, so a later
            ' call with the same name tries again.
            If Not p.Exists Then
                Exit Sub
            End If

            If search_text <> "" Then
                statmsg.Text = "Searching"
            Else
                statmsg.Text = "Fetching"
            End If
            statmsg.Text = statmsg.Text & " files - please wait"
            ' Lets the status text paint before a possibly long scan.
            DoEvents()

            ' The cache key is set before scanning, so a scan that fails part way still counts as
            ' loaded until a call with ref=True.
            gotdir = fdir
            gotext = t
            gotshowdir = hidedir

            set_title(fdir)
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            If ClearFilter Then txtfilter.Text = ""
            ticks = Microsoft.VisualBasic.DateAndTime.Timer
            fext = ""

            ' The image list is rebuilt from dbamdi's lists on each scan, so extension keys start
            ' fresh and per-file executable icons do not pile up.
            image1.Images.Clear()
            image1.Images.Add("closed", dbamdi.imagetab.Images.Item("closed"))
            image1.Images.Add("sql", dbamdi.imagetab.Images.Item("squery"))
            image1.Images.Add("xcf", dbamdi.imagetab.Images.Item("xcf"))
            image1.Images.Add("ddl", dbamdi.imglAQT.Images.Item("ddl"))
            image1.Images.Add("grd", dbamdi.imagetab.Images.Item("grd"))
            image1.Images.Add(unknown_ext, dbamdi.imagetab.Images.Item(unknown_ext))

            ' At a root, p.Parent is Nothing and no "..." row is added. Otherwise the row's cell 0
            ' Tag holds the parent path, so double-clicking it goes up through the normal
            ' directory branch.
            If p.Parent Is Nothing Then
                dirup_row = Nothing
            Else
                dirup_row = xg.DataRows.AddNew
                With dirup_row
                    grid_set_image(.Cells(0), "closed", pic)
                    .Cells(0).Value = ("     ...")
                    CType(.Cells(0), Xceed.Grid.Cell).Tag = p.Parent.FullName
                    .Cells(1).Value = Nothing
                    .Cells(2).Value = Nothing
                    CType(dirup_row, Xceed.Grid.GridElement).Tag = "d"
                    CType(dirup_row, Xceed.Grid.GridElement).Visible = hidedir
                    .EndEdit()
                End With
            End If

            ' Directory rows are tagged "d" and keep their last-write time in cell 1's Tag, with
            ' the cell value left empty. The timestamp is what FileCountsMessage counts and what
            ' the recent filter tests.
            For Each newdir In p.GetDirectories
                i = i + 1
                dummyd = newdir.LastWriteTime

                With xg.DataRows.AddNew
                    .Cells(0).Value = newdir.Name
                    CType(.Cells(0), Xceed.Grid.Cell).Tag = newdir.FullName
                    grid_set_image(.Cells(0), "closed", pic)

                    .Cells(0).Value = ("     " & newdir.Name)
                    .Cells(1).Value = Nothing
                    CType(.Cells(1), Xceed.Grid.Cell).Tag = newdir.LastWriteTime

                    .Cells(2).Value = Nothing
                    .Cells(3).Value = Nothing
                    .Tag = "d"
                    .Visible = hidedir
                    .EndEdit()
                End With
            Next

            ' i now numbers the files, giving each executable its own image key.
            i = 0
            Dim sthows As System.IO.SearchOption
            ' Subdirectory mode searches the whole tree and shows the Directory column, since
            ' matching files can come from many directories.
            If chksub.Checked Then sthows = System.IO.SearchOption.AllDirectories Else sthows = System.IO.SearchOption.TopDirectoryOnly
            xg.Columns(3).Visible = chksub.Checked
            For Each newfile As System.IO.FileInfo In p.GetFiles(t, sthows)
                Try
                    fext = newfile.Extension
                    ' Extension without its dot: "report.sql" gives "sql", and a file with no
                    ' extension gives "", which falls back to the "unknown" image.
                    If fext.StartsWith(".") Then fext = Mid(newfile.Extension, 2)
                    If fext = "sys" Then GoTo skip
                    i = i + 1
                    ' Executables carry their own icons, so each one gets a unique key such as
                    ' "icon7". Other extensions share one key, and their icon is extracted only
                    ' the first time.
                    If fext = "exe" Then
                        htext = "icon" & i
                    Else
                        htext = fext
                        If fext = "" Then htext = unknown_ext
                    End If
                    If image1.Images(htext) Is Nothing Or fext = "exe" Then
                        icon = System.Drawing.Icon.ExtractAssociatedIcon(newfile.FullName)
                        If Not icon Is Nothing Then
                            image1.Images.Add(htext, icon)
                        End If
                    End If

                    dummyd = newfile.LastWriteTime
                    ' Each candidate file is read in full. FileContainsText returns True on read
                    ' errors, so unreadable files stay listed.
                    If search_text <> "" Then
                        If Not FileContainsText(newfile.FullName, search_text) Then GoTo skip
                    End If

                    ' File rows leave the row Tag unset, so every dr.Tag <> "d" test treats them
                    ' as files. Size is stored as Decimal for the numeric format set in
                    ' setup_grid.
                    With xg.DataRows.AddNew
                        .Cells(0).Value = "    " & newfile.Name
                        CType(.Cells(0), Xceed.Grid.Cell).Tag = newfile.FullName
                        CType(.Cells(0), Xceed.Grid.VisualGridElement).BackgroundImage = image1.Images(htext)
                        CType(.Cells(0), Xceed.Grid.VisualGridElement).BackgroundImageAlignment = ContentAlignment.MiddleLeft
                        .Cells(1).Value = dummyd
                        CType(.Cells(1), Xceed.Grid.Cell).Tag = dummyd
                        .Cells(2).Value = CDec(newfile.Length)
                        .Cells(3).Value = newfile.DirectoryName
                        .EndEdit()
                    End With

                    w = w + 1
skip:
                Catch ex As Exception
                    ' Errors are counted per file. The eleventh aborts the listing, keeping the
                    ' rows already added, and no message box appears during Load.
                    errcount += 1
                    If errcount > 10 Then
                        Cursor.Current = Cursors.Default
                        If Not loadingform Then MsgBox("Error processing directory; display aborted. " & ex.Message)
                        Exit Sub
                    End If
                End Try
            Next
            ticks = CSng((Microsoft.VisualBasic.DateAndTime.Timer() - ticks))

            ' Save mode always shows the listed directory. Other modes update the box only when
            ' settext is True, so selecting from the dropdown does not rewrite its own text.
            If smode <> "S" Then
                If settext Then txtdirname.Text = fdir
            Else
                txtdirname.Text = fdir
            End If
            If dbug Then mod_trace("getfiles", dirname, xg.DataRows.Count().ToString, CStr(ticks), "", "", "", "", "")

            doing_filter = True
            doing_filter = False
            ' No row is left current, so no file is preselected in save mode. Other modes move to
            ' the first visible row, which fills txtfname through xg_CurrentRowChanged.
            xg.CurrentRow = Nothing
            FileCountsMessage()

            If smode <> "S" Then
                grid_set_first_visible_row_current(xg)
            End If

        Catch ex As Exception
            ' The status keeps the error text. ShowHideFiles preserves any status that starts with
            ' "Error" instead of replacing it with counts.
            statmsg.Text = "Error: " & ex.Message
        End Try
    End Sub

    Private Sub dbasave_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        txtfname.Focus()
    End Sub

    ''' <summary>
    ''' Saves layout and sort, and resets show_chart_files so each caller must set it again. Any
    ''' failure is swallowed so closing is never blocked.
    ''' </summary>
    Private Sub dbasave_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim col As Xceed.Grid.Column
        Dim pc As Short
        Dim s1 As String

        Try
            show_chart_files = False
            '----- save screen positions -------------------------------------------
            If SplitContainer1.Width > 0 Then
                ' Splitter position is stored as a percentage: 350 of a 500-pixel width gives 70.
                ' Values outside 20–90 are saved as 70, and a zero width avoids dividing by zero.
                pc = CShort(SplitContainer1.SplitterDistance * 100 / SplitContainer1.Width)
            Else
                pc = 0
            End If
            If pc < 20 Or pc > 90 Then pc = 70
            window_savepos_simple(Me, 3, 38, False, pc, 0)
            s1 = ""
            ' Widths are saved in column order, for example "150,130,80,150"; setup_grid applies
            ' them back by position.
            For Each col In xg.Columns
                s1 = ModString.concat(s1, col.Width.ToString, ",")
            Next
            Save_Setting("Screen Positions v11", "OpenSaveColWidths", s1, False, False, False)

            ' Only the first sorted column is kept. With no sort, column 0 ascending is saved,
            ' written as "+" or "-".
            If xg.SortedColumns.Count > 0 Then
                sortcol = xg.SortedColumns(0).Index
                sortorder = xg.SortedColumns(0).SortDirection
            Else
                sortcol = 0
                sortorder = Xceed.Grid.SortDirection.Ascending
            End If
            Save_Setting("Settings", "OpenSortCol", sortcol.ToString, False, False, False)
            Save_Setting("Settings", "OpenSortOrder", IIf(sortorder = Xceed.Grid.SortDirection.Ascending, "+", "-"), False, False, False)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub dbasave_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim savefile As String
        Dim pc As Integer
        Dim toolbar1 As String
        Dim toolbar3 As String
        Dim toolbar4 As String
        Dim toolbar5 As String

        On Error GoTo Dberror
        savefile = ""
        fdir = ""
        ' dbasave_fname, set by the caller, is split into the file part shown in txtfname and the
        ' starting directory.
        initialise_form(Me, False)
        split_filename(dbasave_fname, savefile, fdir)
        ' Raised before any control is filled, so TextChanged and similar handlers that call
        ' getFiles return at once until setup ends.
        loadingform = True
        tsSave.ImageList = dbamdi.imglAQT
        init_ts(tsSave)

        'some toolbar stuff to work out , then set tolbarlist for the future
        toolbar1 = ""
        ' Optional buttons join the list only when their directory is configured or exists. With
        ' only the documents directory present, the list becomes
        ' "dirnew,home,mydocs,homeset,refresh,,editfile,rename,cancel,fav".
        If Not opt.SharedQueryDirectory.IsBlank Then toolbar1 = "homeS" & ","
        toolbar3 = ""
        If direxists(opt.OneDriveDirectory.value) Then toolbar3 = "oned" & ","
        toolbar4 = ""
        If direxists(opt.GoogleDriveDirectory.value) Then toolbar4 = "googled" & ","
        toolbar5 = ""
        If direxists(opt.MyDocsDirectory.value) Then toolbar5 = "mydocs" & ","

        default_toollist = "dirnew,home," & toolbar1 & toolbar3 & toolbar4 & toolbar5 & "homeset,refresh,,editfile,rename,cancel,fav"

        toolbar_id = "save"

        ' pc starts at 0 and holds the saved splitter percentage when one exists. For example, 60
        ' on an 800-pixel split gives 480; outside 20–90 it falls back to 50.
        window_setpos_simple(Me, 3, 38, "OpenSave", False, False, pc, 0, 0, 0, False, False)
        If pc Then
            If pc < 20 Or pc > 90 Then pc = 50
            Me.SplitContainer1.SplitterDistance = CInt((Me.SplitContainer1.Width * pc) / 100)
        End If
        show_toolbar()
        If fdir = "" Then fdir = opt.querydir.value
        ' Set True so the EnableFileMenuItems(False) call that follows actually disables the file
        ' buttons.
        oldmenuenab = True
        If savefile = "" Then
            EnableFileMenuItems(False)
        End If
		txtfname.Text = savefile
		norefresh = False
        gotdir = ""
        gotext = ""
        ' Shared results start cleared, so closing by the window box or Cancel reports nothing
        ' chosen.
        dbasave_ok = False
        dbasave_runfromfile = False
        Me.retrieve_status = False
        Me.retrieved_text = ""
        chkdir.Checked = False
        txtfilter.Text = ""
        chkrecent.Checked = False
        tsSave.Items("fav").Text = "Add to Favorites"
        tsSave.Items("fav").ToolTipText = tsSave.Items("fav").Text

        tsSave.Items("editfile").Text = "Edit File"
        tsSave.Items("rename").Text = "Rename File"
        tsSave.Items("rename").ToolTipText = tsSave.Items("rename").Text
        tsSave.Items("cancel").Text = "Delete File"

        SetViewButtons(True)
        dbasave_multfiles.Clear()
        If allow_multiselect Then lblmsg.Text = "Note: you can select multiple files (use Ctrl or Shift)"

        txtdirname.Visible = True

        ' The starting file's directory is recorded in the savedirs history that fills the
        ' directory dropdown.
        If dbasave_fname <> "" Then
            set_list_value(file_dir(dbasave_fname), savedirs, 10)
        End If

        ' Sort settings must be read before setup_grid, which applies them.
        sortcol = CShort(Get_Setting("Settings", "OpenSortCol", "0", False, False))
        sortorder = IIf(Get_Setting("Settings", "OpenSortOrder", "+", False, False) = "+", Xceed.Grid.SortDirection.Ascending, Xceed.Grid.SortDirection.Descending)

        ' Guarantees savedirs has at least one entry, so savedirs(1) (the Collection is 1-based)
        ' is valid further down.
        If (savedirs.Count = 0) Then
            savedirs.Add(opt.querydir)
        End If
        txtdirname.Items.Clear()
        Dim enumerator As IEnumerator
        enumerator = savedirs.GetEnumerator
        Dim s As String : While enumerator.MoveNext
            s = CStr(enumerator.Current)
            txtdirname.Items.Add(s)
        End While
        ' Disposes the enumerator when it supports IDisposable, as For Each would do.
        If TypeOf enumerator Is IDisposable Then CType(enumerator, IDisposable).Dispose()

        '-------------------------------------------------------------------
        ' create list of prospective files masks for select file dialog
        cmbpatt.Items.Clear()
        cmbpatt.Items.Add("*.sql")
        cmbpatt.Items.Add("*.txt")
        cmbpatt.Items.Add("*.ddl")
        ' "*.qry" is offered only in retrieve mode, and chart patterns only when the caller set
        ' show_chart_files.
        If smode = "R" Then
            cmbpatt.Items.Add("*.qry")
        End If
        If Me.show_chart_files Then
            cmbpatt.Items.Add("*.xcf") ' AQT chart file
            cmbpatt.Items.Add("*.grd") ' graph file
        End If
        cmbpatt.Items.Add("*.*")

        ' Setting cmbpatt.Text raises TextChanged, which saves the pattern and clears the name,
        ' but its scan is suppressed while loadingform is set.
        If Len(savepatt) > 0 Then
            cmbpatt.Text = savepatt
        Else
            cmbpatt.Text = "*.sql"
        End If

        setup_grid()
        ' This call returns immediately because loadingform is still True; the real listing is
        ' produced after setup from savedirs(1).
        getFiles(fdir, , True, , True)

        AcceptButton = comok

		' When the saved file's extension matches the pattern, file_name's form of it is shown.
		' Setting Text recomputes the Tag, so the caller's full path is restored into the Tag
		' right after.
		If file_ext(savefile) = file_ext((cmbpatt.Text)) Then
			txtfname.Text = file_name(savefile)
		Else
			txtfname.Text = savefile
		End If
        txtfname.Tag = dbasave_fname
        If savedirs.Count > 0 Then
            If smode = "S" Then
                lblsave.Text = savedirs(1)
            Else
                txtdirname.Text = savedirs(1)
            End If
        End If
        set_title(fdir)

        ' Save mode lets the user type a name and hides the run button. Retrieve mode makes the
        ' name read-only, shows the run button and collapses Panel1.
        If smode = "S" Then
            lbltit.Text = "Save in:"
            comdirect.Visible = False
            lblsave.Text = savesql
            SplitContainer2.Panel1Collapsed = False

            txtfname.Enabled = True
            SetButtonPositions(New Button() {comok, comcancel, comhelp}, 10)

        ElseIf smode = "R" Then
            lbltit.Text = "Look in:"
            txtfname.Enabled = False
            comdirect.Visible = True
            SplitContainer2.Panel1Collapsed = True
            txtview.Height = xg.Height - 5
            SetButtonPositions(New Button() {comok, comcancel, comdirect, comhelp}, 10)

        Else
            If smode = "F" Then
                lblsave.Text = savesql
            End If
            SetButtonPositions(New Button() {comok, comcancel, comhelp}, 10)

        End If
        ' Handlers work normally from here, so this getFiles call, unlike the earlier one, lists
        ' files.
        loadingform = False
        If (savedirs.Count > 0) Then getFiles(CStr(savedirs(1)), , True, , True)

        If smode = "S" Then txtfname.Focus()
        Exit Sub

' The error path also clears loadingform, otherwise every later getFiles call would return without
' listing.
Dberror:
        err_msg_simple("dbasave_load", Err.Description, "")
        loadingform = False
        Exit Sub
    End Sub

    Private Sub show_toolbar()
        Try
            ' Uses the stored toolbar layout for the "save" id, or default_toollist; failures
            ' leave the toolbar as it was.
            toollist = get_toolbar_info(toolbar_id, default_toollist, 1, 1)
            setup_toolbar_ts(tsSave, toolbar_id, toollist, 1)
        Catch ex As Exception
            Exit Sub
        End Try
        Exit Sub

    End Sub
    Private Sub unused_lstfiles_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs)
    End Sub
    Private Sub unused_lstfiles_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    Private Sub unused_lstfiles_ItemClick(ByVal Item As System.Windows.Forms.ListViewItem)
        Dim itemfull As String
        Dim e As String
        On Error GoTo nolist

        ' Builds the full path from fdir. A directory disables the read-only box; a file name has
        ' its extension dropped when it matches the pattern. Any error, such as a missing path, is
        ' ignored.
        If Strings.Right(fdir, 1) = "\" Then
            itemfull = fdir & Item.Text
        Else
            itemfull = fdir & "\" & Item.Text
        End If

        If (GetAttr(itemfull) And FileAttribute.Directory) Then
            chkro.CheckState = CheckState.Unchecked
            chkro.Enabled = False
        Else
            itemfull = Item.Text
            e = Item.Text
            If file_ext(e) = file_ext((cmbpatt.Text)) Then
                txtfname.Text = file_name((Item.Text))
            Else
                txtfname.Text = Item.Text
            End If
        End If
        Exit Sub
nolist:
    End Sub
    Private Sub txtdirname_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdirname.TextChanged
        '  checking for backspace at end to allow change to dir above
        On Error GoTo exists
        ' Acts only when the typed text ends with a backslash. Typing "C:\data\" lists that
        ' directory, and a missing path makes GetAttr raise, which the handler silently skips.
        If Strings.Right(txtdirname.Text, 1) = "\" Then
            If Not (FileSystem.GetAttr((txtdirname.Text)) And FileAttribute.Directory) = FileAttribute.Directory Then Exit Sub
            getFiles(txtdirname.Text)
            ' Re-runs the name logic so txtfname.Tag is rebuilt against the newly listed
            ' directory.
            txtfname_TextChanged(Nothing, Nothing)
        End If
exists:
    End Sub

    Private Sub txtdirname_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdirname.SelectedIndexChanged
        ' An empty selection restores the current directory's text; otherwise it lists the choice
        ' without rewriting the box (settext False).
        If txtdirname.Text = "" Then
            txtdirname.Text = fdir
        Else
            getFiles((txtdirname.Text), , False)
        End If
    End Sub
    Private Sub txtdirname_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtdirname.Leave
        ' Lists whatever directory was typed, then reapplies the filter, directory and recent
        ' options to the new rows.
        getFiles((txtdirname.Text), , True)
        ShowHideFiles()
    End Sub

    Private Sub txtfname_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtfname.KeyUp
    End Sub

    Private Sub unused_lstfiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub item_clicked(ByVal s As String)
        Dim pos As Short
        On Error GoTo canceled
        Dim paramcnt As Integer = 0
        Dim def As String = ""
        Dim d2 As String
        Dim ref As Boolean = False
        ' Dispatches toolbar buttons by item name. Directory-jump cases set fdir and ref, and
        ' share the listing code after the Select.
        Select Case s

            Case "help" : show_help(8, Me)

            Case "dirup"
                ' Drops the trailing backslash and cuts at the previous one. "C:\a\b\" becomes
                ' "C:\a" and is listed as "C:\a\", while "C:\" has no earlier backslash and stays
                ' put.
                pos = InStrRev(Strings.Left(fdir, Len(fdir) - 1), "\")
                If pos > 0 Then fdir = Strings.Left(fdir, pos - 1)
                clearfile()
                ' get data from a higher local directory
                getFiles((fdir))

            Case "refresh"
                ' ref=True forces a rescan even when fdir and the pattern are unchanged.
                getFiles(fdir, True, True)
                ShowHideFiles()

            Case "rename" : rename_files()

            Case "dirnew" ' create a new directory in existing one
                Dim dirnam As String
                ' A separate handler so a failure reports the path it tried to create. On success
                ' the new, empty directory becomes the listed one.
                On Error GoTo create_dir_failed
                ' check directory can be changed
                If Not CanChangeQuery(fdir, "createdir", True) Then Exit Sub

                ' get name of new directory
                dirnam = InputBox("Enter directory name", "Create new directory within " & fdir)
                If Len(dirnam) > 0 Then
                    If Strings.Right(fdir, 1) = "\" Then
                        d2 = fdir & dirnam
                    Else
                        d2 = fdir & "\" & dirnam
                    End If
                    My.Computer.FileSystem.CreateDirectory(d2)
                    getFiles(d2, , True, , True)
                End If
                Exit Sub

            Case "home"
                fdir = opt.querydir.value
                ref = True

            Case "homeS"
                fdir = opt.SharedQueryDirectory.value
                ref = True

            Case "homeset"
                ' The trailing backslash is removed before comparing, so "C:\shared\" matches a
                ' configured "C:\shared". The home directory may not equal the shared directory.
                Dim homedir As String = remove_last_char(fdir, "\")
                If homedir = opt.SharedQueryDirectory.value And homedir <> "" Then
                    MsgBox("Cannot set Home directory to Shared directory")
                    Exit Sub
                End If
                opt.querydir.value = remove_last_char(fdir, "\")
                Save_Setting("Options", "QueryDir", opt.querydir.value, False, False, False)
                MsgBox("Home Directory now set to " & opt.querydir.value)

            Case "editfile"
                If Not IsLicensed() Then
                    MsgBox(unreg)
                    Exit Sub
                End If
                If Len(txtfname.Text) = 0 Then Exit Sub
                If Not CanChangeQuery(txtfname.Tag, "edit", True) Then Exit Sub

                If fileexists(opt.EditorProgram.value, True) Then
                    Dim StartInfo As New ProcessStartInfo

                    ' Filename should contain the file to load with path
                    Dim sFilename As String = txtfname.Tag
                    ' Set the Process to execute, with the correct parameters
                    StartInfo.FileName = opt.EditorProgram.value
                    ' The path is quoted so names with spaces reach the editor as a single
                    ' argument.
                    StartInfo.Arguments = """" & sFilename & """"
                    ' Run normally
                    StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    ' Now start the editor to display the file
                    Dim p As System.Diagnostics.Process
                    p = Process.Start(StartInfo)
                Else
                    MsgBox("Editor program " & opt.EditorProgram.value & " not found. Set this in Options")
                End If

            Case "cancel" : delete_files()
                '------------------------------------------------------------
            Case "fav"
                If Len(txtfname.Text) = 0 Then
                    MsgBox("Select a file first")
                    Exit Sub
                End If
                ' Passes db and the selected file's full path from txtfname.Tag to the favorites
                ' dialog; db.logon_database is read, so db must be set when this button is
                ' enabled.
                dbafavadd.db = db
                dbafavadd.dbname = db.logon_database
                dbafavadd.objname = txtfname.Tag
                dbafavadd.objtype = "query"
                dbafavadd.cannot_change_query = True
                dbafavadd.ShowDialog()

            Case "oned"
                fdir = opt.OneDriveDirectory.value
                ref = True

            Case "googled"
                fdir = opt.GoogleDriveDirectory.value
                ref = True

            Case "mydocs"
                fdir = opt.MyDocsDirectory.value
                ref = True

        End Select

        ' The jump is listed with ref False, so a jump to the directory already shown with the
        ' same pattern does not rescan.
        If ref Then
            norefresh = True
            clearfile()
            getFiles(fdir, False, True)
            norefresh = False
        End If
        Exit Sub

' Any other error in the handler shows the error number's text and stops.
canceled: MsgBox("Error during processing " & vbNewLine & ErrorToString(Err.Number))
        Exit Sub
create_dir_failed:
        MsgBox("Error creating directory " & d2 & vbNewLine & ErrorToString(Err.Number))

    End Sub

    Private Sub tsSave_ItemClicked_1(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsSave.ItemClicked
        item_clicked(e.ClickedItem.Name)

    End Sub

    Private Sub btnsearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsearch.Click
        getFiles(fdir, True, True, txtsearch.Text, True)
    End Sub

    Private Function FileContainsText(ByVal fname As String, ByVal txt As String) As Boolean
        Try
            Dim s As String
            ' Reads the whole file and matches case-insensitively, so searching "select" finds
            ' "SELECT".
            s = read_file(fname, 0, False, True, False, True, True, "")
            FileContainsText = InStr(s, txt, CompareMethod.Text) > 0
        Catch ex As Exception
            ' A file that cannot be read counts as a match, so search results never silently drop
            ' it.
            Return True
        End Try
    End Function
    Public Sub EnableFileMenuItems(ByVal enab As Boolean)
        ' Skips work when the state is unchanged, which matters because CanChangeQuery runs on
        ' every call.
        If enab = oldmenuenab Then Exit Sub
        oldmenuenab = enab
        Dim caneditthis As Boolean = CanChangeQuery(fdir)

        ' Favorites need db to be set. Edit, rename and delete also need CanChangeQuery on the
        ' current directory, and "dirnew" depends only on that check.
        butt_setenabled(tsSave, "fav", enab And db IsNot Nothing)
        butt_setenabled(tsSave, "editfile", enab And caneditthis)
        butt_setenabled(tsSave, "rename", enab And caneditthis)
        butt_setenabled(tsSave, "cancel", enab And caneditthis)
        butt_setenabled(tsSave, "dirnew", caneditthis)

    End Sub
    Public Sub SetFileMenuItems(ByVal IsFile As Boolean)
        ' Unlike EnableFileMenuItems this always applies. Rename and delete stay available for
        ' directory rows, with captions switched to "Directory".
        Dim caneditthis As Boolean = CanChangeQuery(fdir)
        butt_setenabled(tsSave, "fav", IsFile And db IsNot Nothing)
        butt_setenabled(tsSave, "editfile", IsFile And caneditthis)
        butt_setenabled(tsSave, "rename", caneditthis)
        butt_setenabled(tsSave, "cancel", caneditthis)
        butt_setenabled(tsSave, "dirnew", caneditthis)

        Dim s As String
        If IsFile Then s = "File" Else s = "Directory"
        butt_settext(tsSave, "rename", "Rename " & s)
        butt_settext(tsSave, "cancel", "Delete " & s)
    End Sub

    Private Sub txtfname_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfname.TextChanged
        ' Turns the typed name into a full path in txtfname.Tag, then previews it and shows it in
        ' the status bar.
        EnableFileMenuItems(txtfname.Text <> "")
        Dim fn As String = Trim(txtfname.Text)
        Dim fnamef As String
        Dim fext As String
        Dim ext As String
        fnamef = fn
        If Len(fn) > 0 Then
            ' Extension from the pattern: "*.sql" gives "sql", and "*.*" gives "*", which adds
            ' nothing.
            ext = Mid(cmbpatt.Text, 3)
            ' A name with a drive letter, like "D:\x\y.sql", is used as typed and not joined to
            ' fdir.
            If Mid(fn, 2, 1) <> ":" Then ' check for drive name
                If ext <> "*" Then
                    fext = file_ext(fn)
                    ' Only a 3-character extension counts as present. With "*.sql", "notes.txt"
                    ' stays as is, "report" and "report." both become "report.sql", and "a.json"
                    ' becomes "a.json.sql".
                    If fext.Length = 3 Then
                        ' probably fine, may be another file type
                    ElseIf fn.EndsWith(".") Then
                        fn = fn & ext
                    Else
                        fn = fn & "." & ext
                    End If
                End If
                If fdir.EndsWith("\") Then
                    fnamef = fdir & fn
                Else
                    fnamef = fdir & "\" & fn
                End If
            End If
        End If
        filename_change(fnamef)
        ' The Tag is the path the OK, direct, edit, delete and favorites actions all use.
        txtfname.Tag = fnamef
        statmsg.Text = fnamef
    End Sub

    Private Sub SetViewButtons(ByVal listviewchecked As Boolean)
    End Sub

    Private Sub lbltit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbltit.Click

    End Sub
    Private Sub txtfilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        ShowHideFiles()
    End Sub

    Private Sub chkdir_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkdir.CheckedChanged
        ShowHideFiles()
    End Sub

    Private Sub xg_CurrentRowChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged
        On Error GoTo row_error

        ' Row changes drive txtfname and the menus. The parent row is ignored so it never becomes
        ' the selected file or directory.
        If doing_filter Then Exit Sub
        Dim fd As String
        Dim dr As Xceed.Grid.DataRow = xg.CurrentRow
        If dr Is Nothing Then Exit Sub
        If dr Is dirup_row Then Exit Sub
        SetFileMenuItems(dr.Tag <> "d")
        ' A directory row only records its path for rename and delete, and disables the read-only
        ' box.
        If dr.Tag = "d" Then
            chkro.Checked = False
            chkro.Enabled = False
            selected_dirname = CStr(CType(dr.Cells(0), Xceed.Grid.Cell).Tag)
        Else
            selected_dirname = ""
            fd = CType(dr.Cells(0), Xceed.Grid.Cell).Tag
            Dim f As String
            f = file_fname(fd)
            ' Subdirectory mode shows the full path, which txtfname_TextChanged keeps as typed
            ' because it has a drive letter.
            If chksub.Checked Then
                txtfname.Text = fd
            Else
                Dim ext As String = file_ext(f).ToLower()
                ' The match ignores case: "A.SQL" with "*.sql" shows file_name's form, while any
                ' file under "*.*" shows its full name with extension.
                If ext = file_ext(cmbpatt.Text).ToLower() And cmbpatt.Text <> "*.*" Then
                    txtfname.Text = file_name(f)
                Else
                    txtfname.Text = f
                End If
            End If
            ' Set after Text, because Text's change handler rebuilds the Tag from fdir; this
            ' restores the file's real path, which matters for rows found in subdirectories.
            txtfname.Tag = fd
        End If
        Exit Sub
row_error:
    End Sub

    Private Sub xg_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xg.MouseDoubleClick
        Try
            Dim dr As Xceed.Grid.DataRow = xg.CurrentRow
            If dr Is Nothing Then Exit Sub
            dr = xg.CurrentRow
            If dr Is Nothing Then Exit Sub
            ' Directory rows, including "...", are entered; retrieve mode first drops the chosen
            ' file. A file row behaves like pressing OK.
            If dr.Tag = "d" Then
                fdir = CStr(CType(dr.Cells(0), Xceed.Grid.Cell).Tag)
                If smode = "R" Then clearfile()
                getFiles((fdir))
                ShowHideFiles()
            Else
                comok_Click(Nothing, Nothing)
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub xg_SelectedRowsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.SelectedRowsChanged
        Dim i As Integer
        Dim t As String
        Dim dr As Xceed.Grid.DataRow = Nothing
        i = 0 : t = ""
        ' Counts only selected file rows; the last one found supplies the status text when exactly
        ' one is selected.
        For Each dr2 As Xceed.Grid.DataRow In xg.SelectedRows
            If dr2.Tag <> "d" Then
                dr = dr2
                i = i + 1
            End If
        Next
        If i > 1 Then
            t = "s"
            statmsg.Text = format_word("file", i, False) & " selected"
        ElseIf i = 1 And dr IsNot Nothing Then
            statmsg.Text = CStr(CType(dr.Cells(0), Xceed.Grid.Cell).Tag)
        End If
        ' Two or more selected files switch to the yellow highlight so a multi-selection is
        ' obvious.
        SetSelectionColours(i > 1)
    End Sub

    Private Sub chkrecent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkrecent.CheckedChanged
        ShowHideFiles()
    End Sub
    Private Sub FileCountsMessage()
        Dim files, dirs As Integer
        ' Counts visible rows only. A directory counts only if cell 1's Tag holds a date, which
        ' excludes the "..." row.
        For Each dr As Xceed.Grid.DataRow In xg.DataRows
            If dr.Visible Then
                If dr.Tag = "d" Then
                    If CType(dr.Cells(1), Xceed.Grid.Cell).Tag IsNot Nothing Then
                        dirs += 1
                    End If
                Else
                    files += 1
                End If
            End If
        Next
        statmsg.Text = format_word("file", files, False) & IIf(dirs > 0, " and " & format_word("directory", dirs, False), "") & " displayed"

    End Sub

    Private Sub btndir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndir.Click
        Dim dname As String
        ' The browse dialog starts at fdir; choosing the same directory or cancelling leaves the
        ' listing alone.
        dname = get_directory("Select Directory", fdir, True)
        If dname <> "" And dname <> fdir Then
            clearfile()
            getFiles(dname)
        End If
    End Sub
    Public Sub setup_grid()
        Dim DateTimeFormat As System.Globalization.DateTimeFormatInfo = New System.Globalization.DateTimeFormatInfo()
        Try
            ' Four columns with keys "s,d,n,s"; column widths here are defaults that saved widths
            ' replace below.
            grid_setup_xg(xg, True, True, "DB1")
            grid_setcols_xg(xg, "Name,Modified,Size,Directory", "150,130,80,150", _
            False, "s,d,n,s", "t,t,t,f", "t,t,t,t", True, "", False, "")
            With xg
                .Trimming = System.Drawing.StringTrimming.EllipsisCharacter
                ' The "d" specifier uses the provider's ShortDatePattern. That pattern is set on
                ' the same DateTimeFormatInfo object afterwards, so dates still show as
                ' "yyyy-MM-dd (HH:mm)".
                .Columns(1).FormatSpecifier = "d"
                .Columns(1).FormatProvider = DateTimeFormat
                DateTimeFormat.ShortDatePattern = "yyyy-MM-dd (HH:mm)"
                ' Sizes get group separators: 1234567 shows as "1,234,567" and 0 as "0".
                .Columns(2).FormatSpecifier = "###,###,###,###,###,##0"

                xg.SortedColumns.Clear()
                ' An out-of-range saved column leaves the grid unsorted instead of failing.
                If sortcol >= 0 And sortcol < xg.Columns.Count Then
                    xg.SortedColumns.Add(xg.Columns(sortcol))
                    xg.SortedColumns(0).SortDirection = sortorder
                End If

                If Me.allow_multiselect Then .SelectionMode = SelectionMode.MultiExtended
                .OverrideUIStyle = True
                .BorderStyle = BorderStyle.FixedSingle

            End With
            ' highlighted is set to True first, so the following call with False is not skipped by
            ' SetSelectionColours' early exit.
            highlighted = True
            SetSelectionColours(False)
            GridSetHotStyle(xg)

            Dim s As String
            s = Get_Setting("Screen Positions v11", "OpenSaveColWidths", "", False, False)
            Dim c As Microsoft.VisualBasic.Collection
            Dim w As Integer
            Dim i As Integer
            ' Saved widths apply by position, and only numeric values from 21 to 499 are used:
            ' "150,abc,600,90" sets column 0 to 150 and column 3 to 90.
            c = splitup_line_coll(s, ",", True, False, False, "", False, False, False, False, False, False, False, False)
            For i = 1 To c.Count
                If IsNumeric(c.Item(i)) Then
                    w = CInt(c.Item(i))
                    If w > 20 And w < 500 Then
                        If i <= xg.Columns.Count Then xg.Columns(i - 1).Width = w
                    End If
                End If
            Next
        Catch ex As Exception
            Const msg As String = "OpenSave>setup_grid"
            err_msg_simple(msg, ex, "")
        End Try
    End Sub
    Private Sub ShowHideFiles()
        Dim fl As String
        Try

            ' Clears the chosen file and current row, because rows that get hidden could otherwise
            ' stay selected.
            clearfile()
            xg.CurrentRow = Nothing
            ' Keeps the status text so an "Error..." message from getFiles is not replaced by
            ' counts at the end.
            fl = statmsg.Text

            do_filter_xg(txtfilter.Text, xg, statmsg, 0, 0, "file", -1, -1, "")

            '----- now loop through and hide directories ------------------
            If dirup_row IsNot Nothing Then dirup_row.Visible = Not chkdir.Checked
            ' The parent row follows the directory checkbox. A checked chkdir hides every "d" row
            ' but never unhides one here.
            For Each dr As Xceed.Grid.DataRow In xg.DataRows
                If dr.Tag = "d" Then
                    If chkdir.Checked Then
                        dr.Visible = False
                    End If
                End If

                ' The recent option hides any row, file or directory, with a timestamp more than 7
                ' days old. The "..." row has no timestamp and stays.
                If chkrecent.Checked Then
                    If CType(dr.Cells(1), Xceed.Grid.Cell).Tag IsNot Nothing Then
                        Dim dtt As Date
                        dtt = CType(CType(dr.Cells(1), Xceed.Grid.Cell).Tag, Date)
                        If DateDiff(DateInterval.Day, dtt, Now) > 7 Then
                            dr.Visible = False
                        End If
                    End If
                End If
            Next
            ' Status errors survive; otherwise the visible counts are shown.
            If fl.StartsWith("Error", System.StringComparison.CurrentCultureIgnoreCase) Then
                statmsg.Text = fl
            Else
                FileCountsMessage()
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub chksub_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chksub.CheckedChanged
        ' Changing subdirectory mode needs a full rescan, since the file set differs; filters are
        ' reapplied only when one is active.
        getFiles(fdir, True, True)
        If chkrecent.Checked Or txtfilter.Text <> "" Then ShowHideFiles()
    End Sub

    Public Function getfilename(ByVal fname As String) As String
        ' check for empty filename, drive names and for default extensions
        If fname = "" Then
            getfilename = ""
            Exit Function
        End If
        ' Same rules as txtfname_TextChanged, but a name already ending in the pattern's extension
        ' (compared without case) gets nothing added. With "*.sql", "report" becomes fdir &
        ' "report.sql".
        If Mid(fname, 2, 1) = ":" Then
            getfilename = fname
            Exit Function
        End If

        If cmbpatt.Text <> "*.*" Then
            Dim ext As String
            ext = "." & ModString.text_after_last(cmbpatt.Text, ".")
            If Not fname.ToLower.EndsWith(ext.ToLower) Then fname = fname & ext
        End If
        If Strings.Right(fdir, 1) = "\" Then
            getfilename = fdir & fname
        Else
            getfilename = fdir & "\" & fname
        End If
    End Function

    Private Sub delete_files()
        Dim delfiles As Collection
        Dim sfname, sfname_full As String
        Dim xrowcount As Short
        Dim fnm As String
        Dim continue_deleting As Boolean
        Try
            delfiles = New Collection
            sfname = txtfname.Text
            sfname_full = txtfname.Tag
            ' Deletion first needs CanChangeQuery on the listed directory. A current directory row
            ' goes to Delete_Directory instead of file deletion.
            If Not CanChangeQuery(fdir, "delete", True) Then Exit Sub

            If selected_dirname <> "" Then
                Delete_Directory(selected_dirname)
                Exit Sub
            End If

            If Len(sfname) = 0 Then Exit Sub
            If xg.SelectedRows.Count = 0 Then Exit Sub
            ' A single selection deletes the path in txtfname.Tag after one confirmation.
            If xg.SelectedRows.Count = 1 Then
                If MsgBox("Delete file " & sfname & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
                If DeleteFile(sfname_full, False) Then delfiles.Add(xg.SelectedRows(0))
            Else
                ' A multi-selection asks once with the count, then deletes each file row.
                ' DeleteFile offers to continue on failure except for the last row, and the loop
                ' ends whenever continue_deleting comes back False.
                If MsgBox("Delete these " & xg.SelectedRows.Count & " files?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
                For Each dr As Xceed.Grid.DataRow In xg.SelectedRows
                    xrowcount = xrowcount + 1
                    If dr.Tag <> "d" Then
                        fnm = CStr(CType(dr.Cells(0), Xceed.Grid.Cell).Tag)

                        If DeleteFile(fnm, (xrowcount < xg.SelectedRows.Count), continue_deleting) Then delfiles.Add(dr)
                        If Not continue_deleting Then Exit For
                    End If
                Next
            End If

            ' The preview is refreshed for the old path, so it reports the file as no longer
            ' existing.
            preview_file(sfname_full)
            clearfile()
            ' Rows are removed after the loop so SelectedRows is not altered while it is being
            ' enumerated.
            For Each o As Xceed.Grid.DataRow In delfiles
                xg.DataRows.Remove(o)
            Next
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    Private Sub Delete_Directory(ByVal dirname As String)
        ' check for sub-directories or files
        Try
            If MsgBox("Delete directory " & dirname & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
            ' Asks once; if the directory holds files or subdirectories, asks again listing how
            ' many before deleting it with its contents.
            Dim files As Short = CShort(GetFilesInDir(dirname, "*.*").Count)
            Dim dirs As Short = CShort(GetDirectoriesInDir(dirname).Count)
            Dim msg As String = ""
            If files > 0 Then msg = format_word("file", files, False)
            If dirs > 0 Then msg = concat(msg, format_word("sub-directory", dirs, False), " and ")
            If msg <> "" Then
                If MsgBox("Directory " & dirname & " has " & msg & ". Still want to delete?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
            End If
            ' The parent listing is rescanned with ref=True so the deleted directory's row
            ' disappears.
            DeleteDirectory(dirname, True, True)
            getFiles(fdir, True, True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rename_files()
        Dim files As New Collection
        Dim dr As Xceed.Grid.DataRow
        Dim continue_renaming As Boolean
        Dim rowcount As Integer
        Dim newnamefull As String
        Dim renamed As Boolean
        Dim oldname, oldnam, fnam_full As String
        Dim nam3, nam2 As String
        Dim ext As String
        Dim msg As String
        Dim rn As ModGrid.rowclass

        Try
            oldname = txtfname.Text
            oldnam = txtfname.Tag
            ' Renaming needs CanChangeQuery on the listed directory. A current directory row goes
            ' to rename_directory.
            If Not CanChangeQuery(fdir, "rename", True) Then Exit Sub

            If selected_dirname <> "" Then
                rename_directory(selected_dirname)
                Exit Sub
            End If

            If Len(oldname) = 0 Then Exit Sub ' non-existent name
            If xg.SelectedRows.Count = 0 Then Exit Sub

            If xg.SelectedRows.Count = 1 Then
                If Len(oldname) = 0 Then
                Else
                    ' The shared dbarename_file carries the name into and out of the rename
                    ' dialog. The original extension is kept: renaming "C:\q\a.sql" to "b" gives
                    ' "C:\q\b.sql".
                    dbarename_file = file_fname(oldname)
                    dbarename.ShowDialog()
                    If dbarename_file <> oldname And dbarename_file <> "" Then
                        newnamefull = file_dir(oldnam) & dbarename_file & "." & file_ext(oldnam)
                        If RenameFile(oldnam, newnamefull, False, continue_renaming) Then
                            dr = xg.SelectedRows(0)
                            files.Add(New ModGrid.rowclass(dr, oldnam, newnamefull))
                            txtfname.Text = dbarename_file
                            txtfname.Tag = newnamefull
                            renamed = True
                        End If
                    End If
                End If
            Else
                ' multiple files are selected
                newnamefull = "<name>"
                ' "<name>" seeds the dialog as a mask; getting "<name>" back unchanged means
                ' nothing is renamed.
                dbarename_file = newnamefull
                dbarename.ShowDialog() ' will use mask to show new name
                If dbarename_file <> newnamefull Then
                    files = New Collection ' clear rowcoll
                    msg = "Files will be renamed to:"
                    rowcount = 0
                    For Each dr In xg.SelectedRows
                        rowcount = rowcount + 1
                        If dr.Tag <> "d" Then
                            fnam_full = dr.Cells(0).Tag
                            nam3 = file_dir(fnam_full)
                            nam2 = ModString.file_name(ModString.file_fname(fnam_full))
                            ext = ModString.file_ext(fnam_full)
                            ' The mask is applied to each file's base name, keeping its directory
                            ' and extension.
                            newnamefull = nam3 & ModLoad.load_replace_mask(dbarename_file, "", nam2) & "." & ext
                            ' The preview lists rows 1–9, then a note at row 10; rowcount counts
                            ' every selected row, directories included.
                            If rowcount < 10 Then msg = msg & vbNewLine & newnamefull
                            If rowcount = 10 Then msg = msg & vbNewLine & "(others not shown)"

                            files.Add(New ModGrid.rowclass(dr, fnam_full, newnamefull))
                        End If

                    Next
                    If MsgBox(msg & vbNewLine & vbNewLine & "Proceeed with rename?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        rowcount = 0
                        For Each rn In files
                            rowcount = rowcount + 1
                            ' Only the last rename skips the continue prompt. A failed rename
                            ' blanks s2 so its row keeps the old name below.
                            If RenameFile(rn.s1, rn.s2, rowcount < files.Count, continue_renaming) Then
                                renamed = True
                                clearfile()
                            Else
                                rn.s2 = ""
                            End If
                            If Not continue_renaming Then Exit For
                        Next
                    End If
                End If
            End If
            If renamed Then

                ' we have to rename the list items
                For Each rn In files
                    ' Rows are updated in place instead of rescanning, so the listing keeps its
                    ' order and filters.
                    If rn.s2 <> "" Then
                        rn.dr.Cells(0).Value = ("    " & file_fname(rn.s2))
                        CType(rn.dr.Cells(0), Xceed.Grid.Cell).Tag = rn.s2
                    End If
                Next
                ' A multi-selection is cleared afterwards; a single renamed row stays selected.
                If xg.SelectedRows.Count > 1 Then xg.SelectedRows.Clear()
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    Private Sub rename_directory(ByVal dirname As String)
        Try

            Dim fnam_full As String
            Dim oldname As String
            ' The directory name comes from file_fname of the path. The new path joins file_dir of
            ' the old path with the name typed, and the listing is rescanned afterwards.
            oldname = file_fname(dirname)
            If Len(oldname) = 0 Then Exit Sub
            dbarename_file = oldname
            dbarename.ShowDialog()
            If dbarename_file <> oldname And dbarename_file <> "" Then
                fnam_full = file_dir(dirname) & dbarename_file
                RenameFile(dirname, fnam_full, False)
                getFiles(fdir, True, True)
            End If
            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub txtsearch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsearch.Enter
        ' While the search box has focus, Enter runs the search instead of OK; leaving restores OK
        ' as the accept button.
        Me.AcceptButton = btnsearch
    End Sub
    Private Sub txtsearch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsearch.Leave
        Me.AcceptButton = Me.comok
    End Sub
    Private Function DeleteFile(ByVal [filename] As String, ByVal prompt_to_continue As Boolean, Optional ByRef continue_deleting As Boolean = False) As Boolean
        Dim msg As String
        Try
            ' Returns True on success without touching continue_deleting. On failure it sets it
            ' True, and asks whether to go on only when prompt_to_continue is set; answering No
            ' sets it False.
            Kill([filename])
            Return True
        Catch ex As Exception
            continue_deleting = True
            msg = "Unable to delete " & [filename] & " for reason " & ex.Message
            If prompt_to_continue Then
                If MsgBox(msg & vbNewLine & vbNewLine & "Continue deleting files?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then continue_deleting = False
            Else
                MsgBox(msg)
            End If
            Return False
        End Try
    End Function
    Private Function RenameFile(ByVal oldname As String, ByVal newname As String, ByVal prompt_to_continue As Boolean, Optional ByRef continue_renaming As Boolean = False) As Boolean
        Dim msg As String
        Try
            Rename(oldname, newname)
            ' Unlike DeleteFile, success also sets the continue flag True, so a multi-rename loop
            ' carries on after each success.
            continue_renaming = True
            Return True
        Catch ex As Exception
            continue_renaming = True
            msg = "Unable to rename " & oldname & " to " & newname & " for reason " & ex.Message
            If prompt_to_continue Then
                If MsgBox(msg & vbNewLine & vbNewLine & "Continue renaming files?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                    continue_renaming = False
                End If
            Else
                MsgBox(msg)
            End If
            Return False
        End Try
    End Function
    Private Sub SetSelectionColours(ByVal highlight As Boolean)
        ' Does nothing when the state is unchanged. Multi-selection uses yellow with black text,
        ' and single selection uses transparent with blue text.
        If highlighted = highlight Then Exit Sub
        If highlight Then
            xg.InactiveSelectionBackColor = Color.Yellow
            xg.SelectionBackColor = Color.Yellow
            xg.InactiveSelectionForeColor = Color.Black
            xg.SelectionForeColor = Color.Black
        Else
            xg.InactiveSelectionBackColor = Color.Transparent
            xg.SelectionBackColor = Color.Transparent
            xg.InactiveSelectionForeColor = Color.Blue
            xg.SelectionForeColor = Color.Blue
        End If
        highlighted = highlight
    End Sub

    Private Sub btnup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnup.Click
        ' Goes up from the text in the directory box, not from fdir, then lists and filters the
        ' parent.
        fdir = txtdirname.Text
        fdir = parent_dir(fdir)
        If smode = "R" Then
            clearfile()
        End If
        getFiles((fdir))
        ShowHideFiles()
    End Sub

    Private Sub xg_SortedColumnsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.SortedColumnsChanged
    End Sub

    'Handle F1 key to call help
    Protected Overloads Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' F1 opens the same help page as the help button and is consumed; other keys get normal
        ' form handling.
        If keyData = Keys.F1 Then
            show_help(8, Me)
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    Private Sub statmsg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles statmsg.TextChanged
        ' The status strip's colour is updated on every status text change, including the counts
        ' and error messages set elsewhere.
        set_toolstrip_color(statmsg)

    End Sub
End Class
