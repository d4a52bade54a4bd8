' Drives the connection form's side panels, which are local database files, file, user and system
' DSNs, the recent-database list and several menu commands. The labels on the left act as a menu:
' each one marks itself checked, slides its panel in and resets the button states through
' set_items_enabled. Picking an Access, Excel or SQLite file fills a connection string and the
' database name, while DSN actions call the ODBC installer API and then reload the data source
' lists. Recent databases live in the shared recentdbs collection and are written back to settings
' by save_recent; recent Access files are kept separately in numbered "Access1".."Access20"
' settings.
Option Explicit On
Imports System.Collections.Generic
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.IO
Imports System.Management
Imports Xceed.Grid
Imports Xceed.Grid.Reporting
Imports aqtdbinterface

Partial Friend Class dbaconnect2
    Inherits System.Windows.Forms.Form
#Region "***** DSN FILES *****"
    'edit the selected file type DSN in notepad
    Private Sub lbldsnedit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dsnfile As String
        ' The path is the DSN directory box joined to the selected list entry plus ".dsn", so a
        ' selected "sales" in "C:\dsn" opens "C:\dsn\sales.dsn".
        dsnfile = txtdsndir.Text & "\" & lstdsn.SelectedItem & ".dsn"
        edit_file(dsnfile, Nothing)
    End Sub
#End Region
#Region "**********MENUS************"
    Private Sub lblconn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblconn.Click
        reset_checked(lblconn)
        MovePanel(pnldirect, True)
        ' When pnldbs sits within 10 pixels of the left edge, the buttons are reset to the "a"
        ' state, which disables configure and delete and hides the recent-list actions.
        If pnldbs.Left < 10 Then set_items_enabled("a")
    End Sub
    Private Sub lbldsn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbldsn.Click
        ' The DSN directory is only defaulted once, while the box is still empty: first from the
        ' saved FileDSNDir setting, otherwise from the folder of the running executable.
        If txtdsndir.Text = "" Then
            Dim fdsnd As String
            fdsnd = Get_Setting("Settings", "FileDSNDir", "", False, False)
            If fdsnd = "" Then fdsnd = file_dir(Application.ExecutablePath)
            txtdsndir.Text = fdsnd
        End If
        reset_checked(lbldsn)
        MovePanel(pnldsn, True)
        If pnldbs.Left < 10 Then set_items_enabled("a")
    End Sub
    Private Sub lblpurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblpurge.Click
        If MsgBox("This function will purge from the Recent list entries from Databases that no longer exist. Do you want to proceed?", vbYesNo + vbQuestion) = vbNo Then Exit Sub
        purge_recent()
    End Sub
    ''' <summary>
    ''' Makes the seven menu labels behave like a radio group by unchecking every label other than
    ''' the one passed; it does not set the passed label's own Checked flag, and any error is
    ''' swallowed.
    ''' </summary>
    Private Sub reset_checked(ByVal lbl As userlabel)
        'turns off all the checked flags execpt the specified lbl
        Try
            If lbl IsNot lblacc Then lblacc.Checked = False
            If lbl IsNot lbldsn Then lbldsn.Checked = False
            If lbl IsNot lblconn Then lblconn.Checked = False
            If lbl IsNot lbldb2 Then lbldb2.Checked = False
            If lbl IsNot lbloracle Then lbloracle.Checked = False
            If lbl IsNot lblsqlserver Then lblsqlserver.Checked = False
            If lbl IsNot lblmysql Then lblmysql.Checked = False
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "********ACCESS AND EXCEL*********"
    Private Sub lblacc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblacc.Click
        txtacc.Text = ""
        GetRecentAccess()
        reset_checked(lblacc)
        MovePanel(pnlacc, True)
        If pnldbs.Left < 10 Then set_items_enabled("a")
    End Sub
#End Region
#Region "********NEW DATABASE*********"
    'Adds a new DB to the config
    Private Sub lblnew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblnew.Click
        Dim orig_list As Collection, dbs As String, new_list As Collection, lv As ListViewItem
        Dim oaqt_ds As aqtdb_DataSource, oaqt_ds2 As aqtdb_DataSource
        Try
            dbs = ""
            ' Takes a snapshot of the data sources before the add dialog so the newly added one
            ' can be found by comparing names afterwards.
            orig_list = dbenv.GetDataSources
            dbadbsnew.ShowDialog()
            new_list = dbenv.GetDataSources
            ' Finds the first name in the new list that is absent from the old one; the jump to L1
            ' acts as a "continue" for names already present. With old {A,B} and new {A,B,C}, dbs
            ' becomes "C"; if nothing was added, dbs stays "" and the name box is cleared.
            For Each oaqt_ds In new_list
                Dim newdbs = oaqt_ds.DataSourceName
                For Each oaqt_ds2 In orig_list
                    If oaqt_ds2.DataSourceName = newdbs Then GoTo L1
                Next
                dbs = newdbs
                Exit For
L1:
            Next

            GetDataSources(lvwall)
            ' Selects the new entry in the refreshed list and scrolls it to the top so the user
            ' sees it.
            For Each lv In lvwall.Items
                If lv.Text = dbs Then
                    lv.Selected = True
                    lvwall.TopItem = lv
                    Exit For
                End If
            Next

            txtdbs.Text = dbs
            ToolStripStatusLabel1.Text = default_msg
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "********NEW DSN*********"

    'configs a user or system DSN
    Private Sub lblconfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblconfig.Click
        Try
            Dim dsn = txtdbs.Text
            If dsn = "" Then Exit Sub
            Dim connstr As String, result As Short, doa As String
            doa = lbldbtype.Text
            ' The ODBC installer expects attribute strings ending in a double null character, so
            ' "DSN=name" is terminated with two vbNullChar.
            connstr = "DSN=" & dsn & vbNullChar & vbNullChar
            ' Passes request 5 (configure system DSN) or 2 (configure user DSN) to
            ' SQLConfigDataSource, with the form handle as parent for the driver's setup dialog;
            ' the result is not checked.
            If is_sys_dsn(dsn) Then
                result = ODBC.SQLConfigDataSource(Handle, 5, doa, connstr)
            Else
                result = ODBC.SQLConfigDataSource(Handle, 2, doa, connstr)
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "*****SYSTEM DSN or USER DSN********"
    'Returns true if the DSN is a system DSN
    Public Function is_sys_dsn(ByRef dsn As String) As Boolean
        ' A DSN counts as a user DSN only when it is listed under the current user's ODBC Data
        ' Sources key; anything not found there, including a name that does not exist at all, is
        ' reported as a system DSN.
        Dim key, ret As String

        key = "HKEY_CURRENT_USER\Software\ODBC\ODBC.INI\ODBC Data Sources"
        ' GetValue returns the "" default when the value is missing and Nothing when the key
        ' itself is missing, so both cases are tested.
        ret = My.Computer.Registry.GetValue(key, dsn, "")
        Return ret Is Nothing Or ret = ""
    End Function
#End Region
#Region "********RECENT********"
    'purge the recent list of files not in the database
    Private Sub purge_recent()
        On Error GoTo error_
        Dim x, count As Short
        Dim oDB As DB_list_type
        count = 0
        ' Walks the 1-based collection backwards so removing an item does not shift the indexes
        ' still to be visited.
        For x = recentdbs.Count To 1 Step -1
            oDB = recentdbs.Item(x)
            ' Only database-type entries ("d") with a name are checked; an entry is dropped when
            ' no driver can be found for its database name.
            If oDB.dbs <> "" And oDB.entrytype = "d" Then
                If get_driver_for_dbs(oDB.dbs) = "" Then
                    recentdbs.Remove(oDB.key)
                    count = count + 1
                End If
            End If
        Next
        MsgBox("Purged " & CStr(count) & " entries")
        ' Settings are rewritten only if something was removed, but the list is reloaded either
        ' way so the display matches recentdbs.
        If count > 0 Then save_recent(True)
        load_recent(False)
        Exit Sub
error_:
        err_msg_simple("purge", Err.Description, "")
    End Sub
    'Saves the recent database list
    Friend Shared Sub save_recent(ByRef purge_extra As Boolean)
        On Error GoTo error_
        Dim x As Short
        Dim oDB As DB_list_type
        x = 0
        ' Entries with an empty name are skipped and x only counts written ones, so the stored
        ' keys stay contiguous (dbs1, dbs2, ...) even if blanks sit between entries. With entries
        ' A, "", B, they are saved as dbs1=A and dbs2=B.
        For Each oDB In recentdbs
            If Len(oDB.dbs) > 0 Then
                x = x + 1
                Save_Setting(recent_signon_entry(), "dbs" & CStr(x), oDB.ToString, False, False, False)
            End If
        Next
        ' The number of entries actually written is handed to purge_database_list when purging is
        ' requested.
        If purge_extra Then purge_database_list(x)
        Exit Sub
error_:
        err_msg_simple("save_recent", Err.Description, "")
    End Sub
#End Region
#Region "*******Comsel*******"
    'selects a database file or a directory of files
    Private Sub comsel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comsel.Click
        Dim fname As String = "", drname As String = lstdrivers.Text
        ' filetype chooses the dialog: "A", "X", "A7" and "L" pick a file with a matching filter,
        ' while "T" and "D" pick a directory. Any other value leaves fname empty, and the method
        ' then exits without changing anything.
        Select Case filetype
            Case "A"
                fname = get_open_file_name(My.Application.Info.DirectoryPath, "MS Access Database (*.mdb)|*.mdb", 1, "Select Database", dbamdi.dlgOpen, "")
            Case "X"
                fname = get_open_file_name(My.Application.Info.DirectoryPath, "Excel Files (*.xls)|*.xls", 1, "Select File", dbamdi.dlgOpen, "")
            Case "T", "D"
                fname = get_directory("Select directory containing files", My.Application.Info.DirectoryPath, True)
            Case "A7"
                fname = get_open_file_name(My.Application.Info.DirectoryPath, "MS Access Database (*.mdb)|*.mdb|MS Access 2007 Database (*.accdb)|*.accdb", 1, "Select Database", dbamdi.dlgOpen, "")
            Case "L"
                fname = get_open_file_name(My.Application.Info.DirectoryPath, "SQLite Database (*.db)|*.db", 1, "Select Database", dbamdi.dlgOpen, "")
        End Select

        If fname = "" Then Exit Sub
        txtfname.Text = file_fname(fname)
        txtfname.Text = fname
        txtconn.Text = set_connection_string(drname, fname, filetype)
    End Sub
    Private Sub comselacc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comselacc.Click
        Try
            Dim fname As String = "", filters As String = "", startdir As String
            'if we don't have a cached drivers collection try and cache one now
            If drivers Is Nothing Then
                drivers = AQT.Database.GetDrivers()
            End If
            Dim mdb = Get_Driver_Name_for_File(".mdb", drivers) <> ""
            Dim accdb = Get_Driver_Name_for_File(".accdb", drivers) <> ""
            Dim xls = Get_Driver_Name_for_File(".xls", drivers) <> ""
            Dim xlsx = Get_Driver_Name_for_File(".xlsx", drivers) <> ""
            ' When only one Access driver exists the filter offers just that extension; if both
            ' are missing the filter stays empty for now.
            If mdb And accdb Then
                filters = "MS Access Database (*.mdb,*.accdb)|*.mdb;*.accdb"
            Else
                If mdb Then filters = "MS Access Database (*.mdb)|*.mdb"
                If accdb Then filters = "MS Access 2007 Database (*.accdb)|*.accdb"
            End If
            ' Excel filters are appended with "|" as the separator, so having only .mdb and .xls
            ' drivers gives two filter pairs, one for Access and one for Excel.
            If xls And xlsx Then
                filters = concat(filters, "Excel Files (*.xls,*.xlsx,*.xlsm,*.xlsb)|*.xls;*.xlsx;*.xlsm;*.xlsb", "|")
            Else
                If xls Then
                    filters = concat(filters, "Excel Files (*.xls)|*.xls", "|")
                End If
                If xlsx Then
                    filters = concat(filters, "Excel 2007 Files (*.xlsx,*.xlsm,*.xlsb)|*.xlsx;*.xlsm;*.xlsb", "|")
                End If
            End If
            ' With no usable driver for any of the four extensions there is nothing to open, so
            ' the user is told and the dialog is skipped.
            If filters = "" Then
                MsgBox("Cannot find any ODBC Drivers for MS Access or Excel")
                Exit Sub
            End If
            ' The start folder follows the current file if one is shown, then the most recent
            ' Access entry, and finally the application folder.
            If txtacc.Text <> "" Then
                startdir = file_dir(txtacc.Text)
            ElseIf lstacc.Items.Count > 0 Then
                startdir = file_dir(lstacc.Items(0))
            Else
                startdir = My.Application.Info.DirectoryPath
            End If
            fname = get_open_file_name(fname, filters, 1, "Select Database", dbamdi.dlgOpen, startdir)
            If fname = "" Then Exit Sub
            Select_Access_Excel(fname)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub Select_Access_Excel(ByVal fname As String)
        Dim dname As String
        Dim fext As String = file_ext(fname)
        'if we don't have a cached drivers collection try and cache one now
        If drivers Is Nothing Then
            drivers = AQT.Database.GetDrivers()
        End If
        dname = Get_Driver_Name_for_File(fext, drivers)
        ' A missing driver only triggers a warning; the fields are still filled so the user can
        ' see the chosen file.
        If dname = "" Then MsgBox("Cannot find an ODBC Driver for file") 'Just a warning
        txtacc.Text = fname
        ' The extension is compared without a dot, so "x.db" gives filetype "L" and every other
        ' extension, including Excel ones, uses "A" when the connection string is built.
        If fext = "db" Then
            filetype = "L"
        Else
            filetype = "A"
        End If

        txtconnacc.Text = set_connection_string(dname, fname, filetype)
        txtdbs.Text = file_fname(fname)
        txtuser.Text = ""
        txtpwd.Text = ""
        ToolStripStatusLabel1.Text = fname
        ' Any extension starting with "xl" (xls, xlsx, xlsm, xlsb) is labelled as Excel; any other
        ' extension except mdb or accdb leaves both type labels blank.
        If fext.StartsWith("xl") Then
            lbltype.Text = "x"
            lbldbtype.Text = "Excel file"
        ElseIf fext = "mdb" Or fext = "accdb" Then
            lbltype.Text = "a"
            lbldbtype.Text = "Access file"
        Else
            lbltype.Text = ""
            lbldbtype.Text = ""
        End If
        ' Records the "a" selection so set_items_enabled disables the DSN configure and delete
        ' actions and hides the recent-list buttons.
        selectiontype = "a"
        set_items_enabled(selectiontype)
    End Sub
    'gets the list of recent access database
    Private Sub GetRecentAccess()
        Dim recd_list As Collection
        lstacc.Items.Clear()
        Try
            recd_list = GetRecentAccessDB()
            For Each recdb As String In recd_list
                lstacc.Items.Add(recdb)
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Function GetRecentAccessDB() As Collection
        Dim recdb As String, recd_list As New Collection, x As Short
        Try
            ' Reads slots Access1 to Access20 and skips empty ones, so the returned collection is
            ' compacted; if reading fails, whatever was collected so far is returned.
            For x = 1 To 20
                recdb = Get_Setting("Save", "Access" & CStr(x), "", False, False)
                If recdb <> "" Then recd_list.Add(recdb)
            Next
        Catch ex As Exception
        End Try
        Return recd_list
    End Function
    Private Sub SaveRecentAccessDB(ByVal fname As String)
        Dim list1 As Collection, x As Short, y As Short, fname2 As String
        Try
            list1 = GetRecentAccessDB()
            'place the new recent item at the start of the list and move the rest down
            x = 1
            ' The new file always goes to slot 1 and older entries shift down one slot, with any
            ' older copy of the same name skipped to avoid duplicates. Saving A onto [B, A, C]
            ' stores A, B, C.
            Save_Setting("Save", "Access" & CStr(x), fname, False, False, False)
            For Each fname2 In list1
                If fname <> fname2 Then
                    x = x + 1
                    ' Entries that would land past slot 20 are dropped.
                    If x <= 20 Then Save_Setting("Save", "Access" & CStr(x), fname2, False, False, False)
                End If
            Next
            ' Clears the slots after the last one written so stale names from a longer earlier
            ' list do not reappear.
            For y = x + 1 To 20
                Delete_Setting("Zalvitra", "Save", "Access" & CStr(y), False)
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "********RECENT ACCESS********"
    Private Sub lstacc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstacc.SelectedIndexChanged
        Select_Access_Excel(lstacc.Text)
    End Sub
    Private Sub lblpurgeacc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblpurgeacc.Click
        If MsgBox("This will purge entries for files which no longer exist. Do you want to proceed?", vbYesNo + vbQuestion) = vbNo Then Exit Sub
        Dim purge_list As Collection, fname As String, x As Short, count_pos As Short, count_neg As Short
        Dim countall As Short
        Try
            purge_list = GetRecentAccessDB()
            ' Clears the first countall slots, then rewrites only the files that still exist,
            ' packed from slot 1. From [A (missing), B (exists)], B becomes Access1 and one entry
            ' is reported as purged.
            countall = purge_list.Count
            For x = 1 To countall
                Delete_Setting("Zalvitra", "Save", "Access" & CStr(x), False)
            Next
            count_pos = 0
            count_neg = 0
            For Each fname In purge_list
                If fileexists(fname, True) Then
                    count_pos = count_pos + 1
                    Save_Setting("Save", "Access" & CStr(count_pos), fname, False, False, False)
                Else
                    count_neg = count_neg + 1
                End If
            Next
            GetRecentAccess()
            MsgBox("Purged " & CStr(count_neg) & " entries")
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "********DEFAULT SIGNON********"
    Private Sub chkconn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkconn.CheckedChanged
        Try
            If lvrecent.SelectedItems.Count = 0 Then Exit Sub
            Dim lvi As ListViewItem = lvrecent.SelectedItems(0)
            Dim recdbs As DB_list_type
            ' Each recent list item carries its DB_list_type entry in Tag; changing that object
            ' changes the entry held in recentdbs, which is then saved.
            recdbs = lvi.Tag
            If recdbs Is Nothing Then Exit Sub
            recdbs.connect_on_start = chkconn.Checked
            save_recent(False)
            ' Blue text marks entries that connect on start, and black marks the rest.
            If recdbs.connect_on_start Then
                lvi.ForeColor = Color.Blue
            Else
                lvi.ForeColor = Color.Black
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "********BUTTONS GREY OR NOT********"
    Private Sub set_items_enabled(ByVal selectiontype As String, Optional ByVal recdbs As DB_list_type = Nothing)
        Dim boolval As Boolean
        Try
            ' Configure and delete are enabled only for a DSN selection ("d"), or for a recent
            ' entry ("r") that has no stored connection string. So "r" with connect_string ""
            ' enables them, "r" with a stored string disables them, and "a" always disables them.
            boolval = selectiontype = "d"
            If selectiontype = "r" And recdbs IsNot Nothing Then boolval = recdbs.connect_string = ""
            lblconfig.Enabled = boolval
            lbldeldb.Enabled = boolval
            ' The recent-entry delete and purge buttons are shown only while a recent entry is the
            ' selection.
            lblrecdel.Visible = selectiontype = "r"
            lblpurge.Visible = selectiontype = "r"
        Catch ex As Exception
        End Try
    End Sub
    Private Sub lblrecdel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblrecdel.Click
        Try
            If lvrecent.SelectedItems.Count = 0 Then Exit Sub
            Dim recdb As DB_list_type
            Dim lvi As ListViewItem = lvrecent.SelectedItems(0)
            recdb = lvi.Tag
            If MsgBox("Remove " & lvi.Text & " from the Recent list?", vbYesNo + vbQuestion) = vbNo Then Exit Sub
            ' The name is blanked before removal so save_recent would skip this entry even if the
            ' removal failed.
            recdb.dbs = ""
            recentdbs.Remove(recdb.key)
            ' Rewrites the remaining entries with purging, then removes the row from the list
            ' view.
            save_recent(True)
            lvi.Remove()
        Catch ex As Exception
            err_msg_ixsafen("lblrecdel_Click", ex.Message, "")
        End Try
    End Sub
    Private Sub lbldeldb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbldeldb.Click
        Try
            Dim dsn = txtdbs.Text
            If dsn = "" Then Exit Sub
            Dim connstr As String, result As Short, doa As String
            doa = lbldbtype.Text
            Dim sys = is_sys_dsn(dsn)
            connstr = "DSN=" & dsn & vbNullChar & vbNullChar
            If MsgBox("Delete " & IIf(sys, "System", "User") & "-Datasource " & dsn & "?", vbYesNo + vbQuestion) = vbNo Then Exit Sub
            If sys Then
                ' Request 6 removes a system DSN and 3 a user DSN; the list is reloaded afterwards
                ' whatever the result.
                result = ODBC.SQLConfigDataSource(Handle, 6, doa, connstr)
            Else
                result = ODBC.SQLConfigDataSource(Handle, 3, doa, connstr)
            End If
            load_datasources()
        Catch ex As Exception
        End Try

    End Sub
#End Region
#Region "********SETTINGS*******"
    'opens the odbcad32 app so that user can config
    Private Sub lblodbcmgr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblodbcmgr.Click
        On Error GoTo error_
        Dim odbc As String
        ' The ODBC Administrator is looked for in the Windows directory; the form blocks until
        ' that program closes.
        odbc = GetWinDir() & "\odbcad32.exe"
        If fileexists(odbc, True) Then
            ToolStripStatusLabel1.Text = "Waiting for the ODBC Administrator window to close"
            StartProcessAndWait(odbc, ProcessWindowStyle.Normal)
            ToolStripStatusLabel1.Text = default_msg
        Else
            MsgBox("Unable to locate the ODBC Administrator program on your system")
        End If
        ' Both the DSN and file DSN lists are reloaded even if the program was not found.
        load_datasources()
        load_filedsn()
        Exit Sub
error_:
        err_msg_simple("dbasign>menadd", Err.Description, "")
    End Sub
#End Region
#Region "******SET NUMBER OF RECENT DATABASES*******"
    Private Sub btnset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnset.Click
        On Error GoTo error_
        ' Val turns non-numeric text into 0, which then fails the 1 to 200 range check and
        ' restores the current value.
        Dim num As Integer = CInt(Val(txtrecent.Text))
        If num <> opt_num_recent_databases Then
            If num < 1 Or num > 200 Then
                MsgBox("Invalid value - must be between 1 and 200", vbExclamation)
                txtrecent.Text = CStr(opt_num_recent_databases)
                Exit Sub
            End If
            ' When shrinking below the current count, purge_database_list is called with a Short
            ' copy that it may change, and that value becomes the new limit. Entries past the
            ' limit are then removed from the end: with 10 entries and a limit of 5, items 10 down
            ' to 6 are removed.
            If num < recentdbs.Count Then
                Dim n As Short = num
                purge_database_list(n)
                num = n
                For x As Short = recentdbs.Count To num + 1 Step -1
                    Dim crdb As DB_list_type = recentdbs.Item(x)
                    recentdbs.Remove(crdb.key)
                Next
            End If
            ' The limit is stored both in memory and in the NumRecent option, and the list is
            ' reloaded to reflect it.
            opt_num_recent_databases = num
            Save_Setting("Options", "NumRecent", CStr(num), False, False, False)
            load_recent(False)
        End If
        ' The button caption flashes even when the value did not change.
        flash_caption(btnset)
        Exit Sub
error_:
        err_msg_debug("btset", Err.Description, "")
    End Sub
#End Region
#Region "********MENUS********"
    Private Sub mennew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mennew.Click
        show_help(1396, Me)
    End Sub
    Private Sub menhelp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menhelp1.Click
        show_help(1, Me)
    End Sub
    Private Sub menhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menhelp.Click
        ' Opens help for the topic chosen by showhelp() instead of a fixed topic.
        show_help(showhelp(), Me)
    End Sub
    Private Sub menreg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menreg.Click
        dbareg.ShowDialog()
        ' After the registration dialog the caption and status text are refreshed in case the
        ' registration state changed.
        do_caption()
        ToolStripStatusLabel1.Text = default_msg
    End Sub
    Private Sub mensite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensite.Click
        go_home("H")
    End Sub

#End Region

End Class
