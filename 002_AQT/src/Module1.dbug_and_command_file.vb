' Writes diagnostics and handles administrative tasks for the module. init_dbug writes the
' program's environment to the trace, one mod_trace call per fact. read_license_file and
' read_command_file parse plain text files from the executable's directory, and each "delkey" line
' in the command file becomes a call to read_command_deactivate, which removes matching
' registration entries from the registry. OpenDbarowWindow opens or reuses a row display window
' for a grid's current row, taking the table name from the grid's query when none is given.
' GetTableCollection and GetTableCollection2 fetch table lists, column_function picks a per-column
' select expression by database type and options, and GetFont builds a Font from stored text
' settings. Most routines catch exceptions without rethrowing, so a failure partway leaves earlier
' side effects in place.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports aqtdbinterface
Imports Xceed.Grid
Imports Xceed.Grid.Collections
Imports Xceed.Grid.Printing
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports Xceed
Imports System.Data.Odbc
Imports System.Drawing
Imports Xceed.Chart
Partial Module Module1


    ''' <summary>
    ''' Writes a fixed sequence of trace entries covering versions, registration, options, each
    ''' configured database and each screen. A thrown exception ends the sequence silently, so the
    ''' trace then lacks every entry after the failing one.
    ''' </summary>
    Sub init_dbug()
        'trace the invoking of AQT/Aqtadm - env info write 
        Dim ss, s1, s2 As String, s3 As String
        Dim s4, s5, s6, s7, s8, s9 As String
        Try


            ss = New String("-", 20) & "Trace On" & New String("-", 20)
            s1 = ""
            s2 = ""
            s3 = ""
            s4 = ""
            s5 = ""
            s6 = ""
            s7 = ""
            s8 = ""
            ' Every mod_trace call here passes the message first and eight empty strings. The
            ' calls alternate between the orders ss,s1..s8 and s8,s7..ss, so the variable that was
            ' just filled is always the first argument.
            mod_trace(ss, s1, s2, s3, s4, s5, s6, s7, s8)
            s8 = "AQT   Version"
            s7 = Application.ExecutablePath

            s6 = AQT_Version(True)
            s5 = ""
            s4 = ""
            s3 = ""
            s2 = ""
            s1 = ""
            ss = ""
            mod_trace(s8, s7, s6, s5, s4, s3, s2, s1, ss)

            ss = "AQTDB Version"
            s1 = dbenv.GetVersion()
            s2 = ""
            s3 = ""
            s4 = ""
            s5 = ""
            s6 = ""
            s7 = ""
            s8 = ""
            mod_trace(ss, s1, s2, s3, s4, s5, s6, s7, s8)


            ' Registration lines are written only when their values are set. The info line joins
            ' both hash values with "+" even when one of them is empty.
            If regname <> "" Then
                s8 = "Reg Name is " & regname
                s7 = ""
                s6 = ""
                s5 = ""
                s4 = ""
                s3 = ""
                s2 = ""
                s1 = ""
                ss = ""
                mod_trace(s8, s7, s6, s5, s4, s3, s2, s1, ss)
            End If
            If reghash <> "" Or reghashU <> "" Then
                ss = "Reg Info is " & reghash & "+" & reghashU
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = ""
                s5 = ""
                s6 = ""
                s7 = ""
                s8 = ""
                mod_trace(ss, s1, s2, s3, s4, s5, s6, s7, s8)
            End If
            s8 = "Loaded " & opt.NumOptionsFound & " options from the registry"
            s7 = ""
            s6 = ""
            s5 = ""
            s4 = ""
            s3 = ""
            s2 = ""
            s1 = ""
            ss = ""
            mod_trace(s8, s7, s6, s5, s4, s3, s2, s1, ss)
            ' The file-options line appears only when at least one option came from the options
            ' file.
            If opt.NumOptions_FromAQTOptions > 0 Then
                ss = "Loaded " & opt.NumOptions_FromAQTOptions & " options from file " & opt.AQTOptions_File
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = ""
                s5 = ""
                s6 = ""
                s7 = ""
                s8 = ""
                mod_trace(ss, s1, s2, s3, s4, s5, s6, s7, s8)
            End If
            s8 = OPTIONS
            ' Option export lines are joined with ";" so the whole set fits in one trace entry,
            ' e.g. "a=1" CRLF "b=2" becomes "a=1;b=2".
            s7 = Replace(opt.ExportOptions(), vbCrLf, ";")
            s6 = ""
            s5 = ""
            s4 = ""
            s3 = ""
            s2 = ""
            s1 = ""
            ss = ""
            mod_trace(s8, s7, s6, s5, s4, s3, s2, s1, ss)
            Dim cdt As ODBC_ColType
            Dim db1 As AQTDatabase
            ' Each database gets a dashed divider, then its info, config, optional profile,
            ' options and column types, in that order.
            For Each db1 In Databases.Databases
                ss = New String("-", 20)
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = ""
                s5 = ""
                s6 = ""
                s7 = ""
                s8 = ""
                mod_trace(ss, s1, s2, s3, s4, s5, s6, s7, s8)
                s8 = "DatabaseInfo;" & db1.dbobj.DisplayDBInfo
                s7 = ""
                s6 = ""
                s5 = ""
                s4 = ""
                s3 = ""
                s2 = ""
                s1 = ""
                ss = ""
                mod_trace(s8, s7, s6, s5, s4, s3, s2, s1, ss)
                ss = "Config=" & db1.aqt_type & ";" & db1.inifile & ";" & db1.adm_inifile & ";"
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = ""
                s5 = ""
                s6 = ""
                s7 = ""
                s8 = ""
                mod_trace(ss, s1, s2, s3, s4, s5, s6, s7, s8)
                If Not db1.OptProfile Is Nothing Then
                    s8 = "OptionProfile=" & db1.OptProfile.ProfileName
                    s7 = ""
                    s6 = ""
                    s5 = ""
                    s4 = ""
                    s3 = ""
                    s2 = ""
                    s1 = ""
                    ss = ""
                    mod_trace(s8, s7, s6, s5, s4, s3, s2, s1, ss)
                End If
                ss = "DatabaseOptions;" & db1.aqtopt.GetOptions
                s1 = ""
                s2 = ""
                s3 = ""
                s4 = ""
                s5 = ""
                s6 = ""
                s7 = ""
                s8 = ""
                mod_trace(ss, s1, s2, s3, s4, s5, s6, s7, s8)
                s9 = ""
                ' Column types are concatenated with a ";" after each, so two types give "T1;T2;"
                ' and an empty list gives just "DataTypes;".
                For Each cdt In db1.db_group.ODBC_ColTypes
                    s9 = s9 & cdt.ToString & ";"
                Next
                s8 = "DataTypes;" & s9
                s7 = ""
                s6 = ""
                s5 = ""
                s4 = ""
                s3 = ""
                s2 = ""
                s1 = ""
                ss = ""
                mod_trace(s8, s7, s6, s5, s4, s3, s2, s1, ss)
            Next
            Dim aa As Screen
            ' Writes one entry per attached display, using Screen.ToString as the detail text.
            For Each aa In Screen.AllScreens
                ss = "screen info: "
                s1 = aa.ToString
                s2 = ""
                s3 = ""
                s4 = ""
                s5 = ""
                s6 = ""
                s7 = ""
                s8 = ""
                mod_trace(ss, s1, s2, s3, s4, s5, s6, s7, s8)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reports the bitness of the running process: IntPtr.Size is 4 only in a 32-bit process, and
    ''' any other size is taken as 64-bit.
    ''' </summary>
    Function is_64bit_mode() As Boolean
        Return (IntPtr.Size <> 4)
    End Function

    ''' <summary>
    ''' Opens a row display window for the grid's current row in the mode chosen by upmoden, reusing
    ''' the passed window while it is alive. Errors raised before label L0 jump to L1 and are
    ''' reported through err_msg_simple.
    ''' </summary>
    Sub OpenDbarowWindow(ByRef upmoden As Short, db As AQTDatabase, ByVal xg As GridControl, ByVal dbarow_window As dbarownew, ByVal f As Form, Optional ByVal tabname As String = "", Optional ByVal is_external_file As Boolean = False, Optional ByVal is_proc_query As Boolean = False)

        On Error GoTo L1

        Dim nodb As Boolean
        ' Without an active connection only mode 0 may proceed. It continues with nodb set, which
        ' is then handed to setvars.
        If Not Database.check_db_active(db, False) Then
            If upmoden <> 0 Then
                MsgBox("There is no connection to the database - you can only display the row.")
                Return
                
            Else
                nodb = True
            End If
        End If

        If TypeOf xg.CurrentRow Is GroupManagerRow Then
            MsgBox("Option not valid on Group-by header")
            Return
        End If

        If TypeOf xg.CurrentRow Is InsertionRow Then
            MsgBox("Option not valid on InsertionRow")
            Return
        End If

        'Check if you have something selected - menu options are disabled - worth doing anyway.
        If xg.CurrentRow Is Nothing Then
            ' A missing current row is tolerated only in mode 4; every other mode stops here.
            If upmoden <> 4 Then
                MsgBox("Please select a row first")
                Return
            End If
        End If


        Dim allow_update As Boolean = True
        If Not db Is Nothing Then
            ' Updates are disabled when the database's allow_update is 2, when the read-only
            ' option is on for it, or when no database is given at all.
            If db.allow_update = 2 Or opt.readonlymode(db) Then
                allow_update = False ' If you have chosen readonly option then don't allow update
            End If
        Else
            allow_update = False
        End If
        Dim upmode As String
        ' Maps upmoden to one character by position: 0 gives "*", 1 "U", 2 "D", 3 "I" and 4 "N".
        ' Values above 4 give an empty string, because Mid starting past the end returns "".
        upmode = Mid("*UDIN", upmoden + 1, 1)

        Dim g As QTab

        Dim f1 As aqtsqlgridinfo
        ' The grid's Tag is expected to hold its aqtsqlgridinfo, which supplies the grid SQL and
        ' any query already parsed from it.
        f1 = xg.Tag
        Dim QB As aqtQB

        Dim is_base As Boolean
        Dim s As String
        Dim tabnum As Short

        ' When the caller names no table and the source is neither an external file nor a
        ' procedure query, the table comes from the grid's SQL. If the grid holds no parsed query,
        ' the SQL is parsed into a new aqtQB; a query with no tables leaves the name empty.
        If tabname = "" And Not is_external_file And Not is_proc_query Then
            s = f1.grid_sql
            QB = f1.QB
            If QB Is Nothing Then
                QB = New aqtQB
                QB.InterpretSQL(db, s, False)
            End If
            If QB.QTabs.Count > 0 Then
                ' QTabs is indexed from 1, so this is the first table of the query.
                g = QB.QTabs(1)
                tabname = g.tabname_quoted
            Else
                tabname = ""
            End If
        End If

        ' A disposed window cannot be shown again, so it is dropped and a new one is created
        ' below.
        If Not dbarow_window Is Nothing Then
            If dbarow_window.IsDisposed Then dbarow_window = Nothing
        End If
        If dbarow_window Is Nothing Then
            dbarow_window = New dbarownew
        Else
            ' we already have a window - is it allowed to open another?
            If dbarow_window.has_made_changes Then
                If MsgBox("You have a Data Display window open with unsaved changes. Do you want to continue and lose the changes?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.No Then
                    ' Answering No keeps the existing window and its unsaved changes. The jump
                    ' skips reloading it and only brings it forward.
                    GoTo L0
                End If
            End If

        End If

        dbarow_window.SetUpdbaLoad(xg, db, Nothing, Nothing, is_external_file)
        Dim s7 As String
        ' The database name handed to setvars is empty when no database is given.
        If db Is Nothing Then s7 = "" Else s7 = db.name
        dbarow_window.setvars(f, xg, db, tabname, upmode, upmoden, True, s7, nodb, tabname, allow_update, is_proc_query, Nothing)

        dbarow_window.Show()

L0:
        On Error Resume Next ' found occasional uses getting error something like "window must be visible" in the below.. 
        dbarow_window.BringToFront()
        If dbarow_window.WindowState = FormWindowState.Minimized Then dbarow_window.WindowState = FormWindowState.Normal

        Exit Sub
L1:
        ' Reached only for errors raised before L0, because after L0 errors are ignored.
        err_msg_simple("OpenDbarowWindow", Err.Description, "")

    End Sub

    ''' <summary>
    ''' Loads every .lic file in the executable's directory, recording each file in aqtlic_files and
    ''' its name/value pairs in aqtlic_coll. With no such files the routine exits before either
    ''' collection is replaced, so earlier contents stay.
    ''' </summary>
    Sub read_license_file()
        Dim s22, s23 As String
        Dim colin As Collection
        Try
            Dim ss2 As String

            ss2 = My.Application.Info.DirectoryPath

            Dim lfile, ss As String
            Dim col1 As Microsoft.VisualBasic.Collection
            Dim sz As String
            sz = "*.lic"
            col1 = GetFilesInDir(ss2, sz)
            If col1.Count = 0 Then Exit Sub
            s22 = ""
            s23 = ""
            ' Both collections are recreated once per call, so pairs from all files accumulate in
            ' a single aqtlic_coll, in file order.
            aqtlic_files = New Collection
            aqtlic_coll = New Collection
            For Each lfile In col1
                ' The per-file trace entry is written only when dbug is set, before that file is
                ' read.
                If dbug Then
                    sz = "Reading license file " & lfile
                    ss = ""
                    ss2 = ""
                    Dim s6, s5, s4, s3, s2, s1 As String
                    s6 = ""
                    s5 = ""
                    s4 = ""
                    s3 = ""
                    s2 = ""
                    s1 = ""
                    mod_trace(sz, ss, ss2, s6, s5, s4, s3, s2, s1)
                End If
                aqtlic_files.Add(lfile)
                ss = lfile
                Dim aaa As aqtlic_parm
                ss2 = ""
                colin = read_file_lines(ss, ss2, 0)
                For Each s As String In colin
                    'colin seems like empty lines at end
                    If s = "" Or s.StartsWith("'") Then
                        Continue For
                    End If

                    ss2 = "="
                    ' Splits the line on "=" into s22 and s23. Every line adds a new entry, even
                    ' when its name repeats an earlier one.
                    split_two(s, ss2, s22, s23, True)
                    aaa = New aqtlic_parm
                    aaa.parmname = s22
                    aaa.parmval = s23
                    aqtlic_coll.Add(aaa)
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads aqt_command1.txt from the executable's directory. Each line holds a command followed
    ''' by comma-separated key=value settings, e.g. "delkey,include=K1,user=u1". Only delkey is
    ''' acted on; other command names are read and ignored.
    ''' </summary>
    Sub read_command_file()

        'Exclude, Include, User

        'filename name set below
        Try
            Dim ss As String
            ss = My.Application.Info.DirectoryPath & "\aqt_command1.txt"
            Dim ss2, ss9, ss10, ss11, ss12, ss13 As String
            ss9 = ""
            ss10 = ""
            Dim colin As Collection
            ss2 = ""
            colin = read_file_lines(ss, ss2, 0)
            For Each ss12 In colin
                ss12 = ss12.Trim
                ' Lines are trimmed before the blank and comment checks, so indented comment lines
                ' are skipped too.
                If ss12 = "" Or ss12.StartsWith("'") Then
                    Continue For
                End If
                ss13 = ""
                Dim ss14, ss15, ss16, ss17 As String
                ' The three settings are reset for every line, so no value carries over from one
                ' command line to the next.
                ss15 = ""
                ss16 = ""
                ss17 = ""
                Dim colin2, colin3 As Collection
                colin2 = splitup_line_coll(ss12, ",", True, False, False, "", False, False, False, False, False, False, False, False)
                For Each ss14 In colin2
                    ' The first field that is not empty becomes the command name. If the leading
                    ' field is empty, ss13 stays empty and the next field is taken as the command
                    ' instead.
                    If ss13 = "" Then
                        ss13 = ss14
                        Continue For
                    End If
                    ss2 = "="
                    split_two(ss14, ss2, ss9, ss10, True)
                    ' Setting names are matched case-insensitively after trimming. Unknown names
                    ' are ignored, and a repeated name keeps its last value.
                    Select Case ss9.Trim.ToLower
                        Case "include"
                            ss15 = ss10

                        Case "exclude"
                            ss16 = ss10
                        Case "user"
                            ss17 = ss10
                    End Select
                Next

                Select Case ss13.Trim.ToLower
                    Case "delkey"
                        ' An empty include, exclude or user value means no restriction of that
                        ' kind.
                        read_command_deactivate(ss15, ss16, ss17)
                End Select
            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Removes up to three registration entries, the k, u and v slots, from the registry,
    ''' optionally filtered by user and by exact full key. A slot that has an activation entry is
    ''' first passed to reg_deactivate_one.
    ''' </summary>
    Private Sub read_command_deactivate(ByVal inc As String, ByVal exc As String, ByVal usr As String)
        Try
            Dim s1, s2, s3, s1s, s2s, s3s, sf As String
            Dim s4 As String
            Dim allow As Boolean
            Dim aaa As Boolean
            Dim ss2 As String
            ss2 = My.User.Name
            ' Only the part after the last backslash of the Windows user name is compared,
            ' case-insensitively, so "DOMAIN\name" matches a usr of "NAME".
            s4 = text_after_last(ss2, "\")
            aaa = False
            If usr <> "" And s4.ToLower <> usr.ToLower Then
                Exit Sub
            End If

            s1 = Get_Registration_Key("Name4", True, False)
            s2 = Get_Registration_Key("NameU", True, False)
            s3 = Get_Registration_Key("NameV", True, False)
            ' A slot is processed only when its name entry is non-empty. The stored key is
            ' descrambled and combined with its hash entry by reg_full_key, giving the value
            ' compared with include and exclude.
            If s1 <> "" Then

                s1s = Get_Registration_Key("Key4", True, False)
                ss2 = descramble(s1s)
                sf = Get_Registration_Key("Keyh", True, False)
                s1s = reg_full_key(ss2, sf)
                allow = True
                ' Include demands an exact match and exclude rejects an exact match. With both
                ' empty, every present slot is removed.
                If inc <> "" And s1s <> inc Then allow = False
                If exc <> "" And s1s = exc Then allow = False
                If allow Then
                    ' Deactivation runs only when the activation entry exists, and always before
                    ' the slot's entries are deleted, using the slot name and full key read above.
                    If Get_Registration_Key("KeyA", True, False) <> "" Then
                        reg_deactivate_one(s1, "", "k", "", s4, AUTO_Renamed, False, s1s)
                        aaa = True
                    End If
                    Delete_Registration_Key("Key4")
                    Delete_Registration_Key("Name4")
                    Delete_Registration_Key("Keyh")
                    Call reg_del_activation_code_all("k")
                End If

            End If
            ' Same steps as the first slot, using the U-suffixed entries and type "u". Here sf and
            ' ss2 swap roles but still hold the descrambled key and the hash.
            If s2 <> "" Then

                s2s = Get_Registration_Key("KeyU", True, False)
                sf = descramble(s2s)
                ss2 = Get_Registration_Key("KeyhU", True, False)
                s2s = reg_full_key(sf, ss2)
                allow = True
                If inc <> "" And s2s <> inc Then allow = False
                If exc <> "" And s2s = exc Then allow = False
                If allow Then
                    If Get_Registration_Key("KeyAU", True, False) <> "" Then
                        reg_deactivate_one(s2, "", "u", "", s4, AUTO_Renamed, False, s2s)
                        aaa = True
                    End If
                    Delete_Registration_Key("NameU")
                    Delete_Registration_Key("KeyU")
                    Delete_Registration_Key("KeyhU")
                    Call reg_del_activation_code_all("u")
                End If

            End If
            ' Same steps again, using the V-suffixed entries and type "v".
            If s3 <> "" Then

                s3s = Get_Registration_Key("KeyV", True, False)
                ss2 = descramble(s3s)
                sf = Get_Registration_Key("KeyhV", True, False)
                s3s = reg_full_key(ss2, sf)
                allow = True
                If inc <> "" And s3s <> inc Then allow = False
                If exc <> "" And s3s = exc Then allow = False
                If allow Then
                    If Get_Registration_Key("KeyAV", True, False) <> "" Then
                        reg_deactivate_one(s3, "", "v", "", s4, AUTO_Renamed, False, s3s)
                        aaa = True
                    End If
                    Delete_Registration_Key("NameV")
                    Delete_Registration_Key("KeyV")
                    Delete_Registration_Key("KeyhV")
                    Call reg_del_activation_code_all("v")
                End If
            End If
            If aaa Then
                ' Pauses one second only when at least one reg_deactivate_one call was made.
                Sleep(1000)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the table list for a schema. A database without a dbms_owner uses the cached
    ''' db.tablist, filling it when it is missing or empty or when refresh is requested; otherwise
    ''' the schema object supplies the list. Returns Nothing when the schema object is missing or an
    ''' error occurs.
    ''' </summary>
    Function GetTableCollection(db As AQTDatabase, schema As String, Optional refresh As Boolean = False) As Collection
        Dim s1 As String
        s1 = "GetTableCollection"
        Dim schobj As schemaobj
        GetTableCollection = Nothing
        Dim REFRE As Boolean
        Try
            If db.dbms_owner = "" Then
                If db.tablist Is Nothing Then
                    REFRE = True
                Else
                    REFRE = (db.tablist.Count = 0)
                End If
                If refresh Then REFRE = True
                If REFRE Then
                    ' The fetch requests tables, views, aliases and synonyms, and the result is
                    ' then read back from db.tablist.
                    GetODBCTables_xg(db, Nothing, "", "TABLE,VIEW,ALIAS,SYNONYM", "Z", "")
                End If
                Return db.tablist
            End If


            schobj = get_schemaobj(db, schema)
            If schobj Is Nothing Then
                err_msg_debug(s1, "schobj is nothing", "")
                Return Nothing
            End If

            ' The schema object is invoked through its default member with DLIM, True and refresh.
            GetTableCollection = schobj(DLIM, True, refresh)

        Catch ex As Exception
            err_msg_debug(s1, ex.Message, "")
        End Try

    End Function
    ''' <summary>
    ''' Returns only table names. With tablesonly it keeps entries whose imagename is "table" in any
    ''' case, otherwise all entries. The result is never Nothing, just empty when the lookup fails.
    ''' </summary>
    Public Function GetTableCollection2(db As AQTDatabase, schema As String, Optional refresh As Boolean = False, Optional tablesonly As Boolean = True) As Collection
        Dim col1 As New Collection
        Dim col2 As Collection
        Dim ttt As schematab
        Try
            col2 = GetTableCollection(db, schema, refresh)
            Dim b1 As Boolean
            If col2 IsNot Nothing Then
                For Each ttt In col2
                    If tablesonly Then
                        b1 = ttt.imagename.ToLower = "table"
                    Else
                        b1 = True
                    End If
                    If b1 Then col1.Add(ttt.tabname)
                Next
            End If
        Catch ex As Exception
            err_msg_debug("GetTableCollection2", ex.Message, "")
        End Try
        Return col1
    End Function


    ''' <summary>
    ''' Lists the group's column types one per line, each ending in ";" and CRLF; an empty list
    ''' gives "".
    ''' </summary>
    Function ShowColtypes(ByVal dbg As AQTDBGroup) As String
        ShowColtypes = ""
        For Each cdt As ODBC_ColType In dbg.ODBC_ColTypes
            ShowColtypes = ShowColtypes & cdt.ToString & ";" & vbCrLf
        Next
    End Function

    ''' <summary>
    ''' Chooses a select expression for one column. The first matching rule wins, and the result
    ''' stays Nothing when no rule applies or an exception is caught.
    ''' </summary>
    Function column_function(ByVal db As AQTDatabase, ByVal cinfo As column_type, cname As String) As Column_function_type
        Dim dc As display_coltype
        Dim cn2 As String

        column_function = Nothing
        Try

            Dim u As String

            u = cinfo.type
            ' Every later comparison in this function uses u rather than cinfo.type.
            If db.aqt_type = "O" Then u = removeinbrak(u) 'Get rid of trailing '(10,2)' etc...

            ' When the exclude-blob option is on, LOB columns are replaced by a literal text
            ' before any other rule is tried.
            If opt.exclude_blob(db) Then
                If islobtype(db, u, cinfo.len_Renamed) Then
                    column_function = New Column_function_type("'(LOB value, not displayed)'", cname, False)
                    GoTo column_function_end
                End If
            End If
            Dim ss1 As String

            For Each dc In db.db_group.display_coltypes
                'TIMESTAMP (13) WITH TIME ZONE.
                If StrComp(u, dc.coltype, CompareMethod.Text) = 0 Then
                    Dim i As Short
                    i = findstring(dc.func, 1, outlen, " as ", True, "", False, "", False, False, False, False, True)
                    ' A func without " as " is used whole, with ":" as the second argument.
                    ' Otherwise it is split around " as ": e.g. "to_char(:) as x" has i = 11,
                    ' giving "to_char(:)", and reading from position 15 gives "x".
                    If i = 0 Then
                        column_function = New Column_function_type(dc.func, ":", False)
                        GoTo column_function_end
                    Else
                        column_function = New Column_function_type(Left(dc.func, i).Trim, Mid(dc.func, i + 4).Trim, False)
                        GoTo column_function_end
                    End If

                End If
            Next
            If db.aqt_type = "O" Then

                If StrComp(u, "nclob", CompareMethod.Text) = 0 Then
                    column_function = New Column_function_type("to_clob(:)", cname, False)
                    GoTo column_function_end
                End If
                ' Timestamp and interval types go through to_char only when the
                ' oracle_tochar_tstamp option is on. Matching is by substring of the type name, so
                ' longer type names containing either text also qualify.
                If opt.oracle_tochar_tstamp(db) Then
                    If InStr(1, u, AQT_TIMESTAMP, CompareMethod.Text) > 0 Or InStr(1, u, "interval", CompareMethod.Text) > 0 Then
                        ' Fix timestamp
                        column_function = New Column_function_type("to_char(:)", cname, False)
                        GoTo column_function_end
                    End If

                End If
                If StrComp(u, "xmltype", CompareMethod.Text) = 0 Then
                    ' The xmltype expression is the column name prefixed with "z." and followed by
                    ' getClobval(). It is the only case here that passes True as the third
                    ' argument.
                    column_function = New Column_function_type("z." & cname & ".getClobval()", cname, True)
                    GoTo column_function_end
                End If
                ' Any remaining Oracle type that has a type_schema is replaced by a literal text.
                If cinfo.type_schema <> "" Then
                    column_function = New Column_function_type("'(user-defined type, not displayed)'", cname, False)
                    GoTo column_function_end
                End If

                If opt.OracleNumberFix(db) Then
                    If StrComp(u, "decimal", CompareMethod.Text) = 0 Or StrComp(u, "number", CompareMethod.Text) = 0 Then
                        ' With OracleNumberFix on, DECIMAL or NUMBER columns whose LenScaleNull is
                        ' set are converted with to_char.
                        If cinfo.LenScaleNull Then
                            ' OK - it is too small - force conversion to character to avoid ODBC driver error
                            column_function = New Column_function_type("to_char(:)", cname, False)
                            GoTo column_function_end
                        End If
                    End If
                End If
            End If

            ' For AS400 ("4") with headers enabled, the header text comes from type_schema,
            ' falling back to Desc when that is empty or equals the column name. It is used only
            ' when it differs from the column name, after passing through clean_text3 with
            ' SQL_MAX_COLUMN_NAME_LEN.
            If db.aqt_type = "4" And opt.as400_show_headers(db) Then
                cn2 = cinfo.type_schema
                If cn2 = "" Or cn2 = cname Then cn2 = cinfo.Desc

                If cn2 <> "" And cn2 <> cname Then
                    column_function = New Column_function_type(":", clean_text3(cn2, SQL_MAX_COLUMN_NAME_LEN, False), False)
                    GoTo column_function_end
                End If

            End If
        Catch ex As Exception
        End Try

column_function_end:

    End Function

    ''' <summary>
    ''' Builds a Font from text settings. Bold and italic combine into one style, and a script other
    ''' than "" or "0" is passed as the GDI character set.
    ''' </summary>
    Function GetFont(ByVal fontname As String, ByVal fontsize As String, ByVal fontscript As String, ByVal fontbold As Boolean, Optional fontitalic As Boolean = False) As Font
        Dim i As Byte
        Dim fs1 As Single
        Dim fs2 As FontStyle

        ' Val reads the leading number of the text, e.g. "10.5pt" gives 10.5.
        fs1 = Val(fontsize)
        If fontbold Then
            fs2 = FontStyle.Bold
        Else
            fs2 = FontStyle.Regular
        End If
        If fontitalic Then fs2 = (fs2 Or FontStyle.Italic)
        If fontscript <> "" And fontscript <> "0" Then
            i = CByte(fontscript)
            ' With a script, the size is in points (GraphicsUnit.Point), the same unit as the
            ' default used without one, so the same fontsize gives the same size on both paths.
            GetFont = New Font(fontname, fs1, fs2, GraphicsUnit.Point, i)
        Else
            GetFont = New Font(fontname, fs1, fs2)

        End If
    End Function

End Module
