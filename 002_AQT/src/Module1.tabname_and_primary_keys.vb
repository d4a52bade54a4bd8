' Builds qualified table names, loads a table's primary key columns from the database driver,
' rebuilds a database group's list of column types, opens web pages, compares pairs of values, and
' fills in and shows a shared message dialog. get_tabname gives the quoted, fully qualified name
' that both primary key loaders use as a cache key. The loaders write column names into the shared
' arrays indname(j, n), indnum(j) and indunique(j) for a caller-chosen slot j. getODBCprimaryindex
' keeps its cache per slot in index_tabname/index_dbname, while getODBCprimarykey keeps a single
' pk_tabname/pk_dbname pair. msg_box sets many properties on the single dbamsgbox form and then
' shows it modally, so settings left from an earlier call stay unless the call sets them again.
Partial Module Module1

    ' Max SQL object name lengths.


    Public Function get_tabname(ByRef db As AQTDatabase, ByVal creator As String, ByVal Tname As String, Optional ByRef quoted_name As Boolean = False, Optional ByRef dbname As String = "", Optional ByRef showfulloraclename As Boolean = False, Optional ByRef dontworryaboutcase As Boolean = False, Optional ByVal servername As String = "") As String
        Dim ctab As String
        Dim cname As String
        Dim a As String
        Dim acr As String
        Dim s As String
        Dim qual As String

        ' An empty table name returns "" before db or any option is read.
        get_tabname = ""
        If Len(Tname) = 0 Then
            Exit Function
        End If
        Tname = Trim(Tname)
        s = ""
        ' db may be Nothing; then the type code and owner stay empty, so no type-specific branch
        ' below matches.
        If Not (db Is Nothing) Then
            s = db.aqt_type
        End If
        acr = ""
        If Not (db Is Nothing) Then
            acr = db.dbms_owner
        End If
        If quoted_name Then
            ctab = format_col_name(db, Tname, dontworryaboutcase, False)
        Else
            ctab = Tname
        End If
        If quoted_name Then
            cname = format_col_name(db, creator, dontworryaboutcase, False)
        Else
            cname = creator
        End If
        ' The schema is added only when a creator is given and the option allows it. For example,
        ' creator "dbo" and table "T" give "dbo.T", or "dbo/T" for type "4" with system naming.
        If Len(cname) > 0 And opt.UseSchemasInTableNames(db) Then
            If s = "4" And opt.as400_sys_naming_convention(db) = True Then
                a = Trim(cname) & IIf(Len(ctab) > 0, "/", "") & ctab
            Else
                a = Trim(cname) & IIf(Len(ctab) > 0, ".", "") & ctab
            End If
            ' For type "O", a creator equal to AQT_PUBLIC is dropped and the bare table name is
            ' used, unless showfulloraclename asks for the full name.
            If Not db Is Nothing And Not showfulloraclename Then
                If s = "O" And cname = AQT_PUBLIC Then
                    a = ctab
                End If
            End If
        Else
            a = ctab
        End If
        ' Type "I" joins the database with ":" and uses it unquoted. Otherwise an empty creator
        ' with a known owner leaves an empty schema part, so dbname "sales", creator "" and table
        ' "T" give "sales..T".
        If Len(dbname) > 0 Then
            qual = format_col_name(db, dbname, False, False)
            If s = "I" Then
                a = dbname & ":" & a
            Else
                If Len(creator) = 0 And Len(acr) > 0 Then
                    a = qual & ".." & a
                Else
                    a = qual & "." & a
                End If
            End If
        End If

        ' The MySQL logon database is added only when no dbname was given. The StartsWith check
        ' stops it being added twice when the name already begins with it.
        If opt.Qualify_MySQL_Tables(db) And Not db Is Nothing And dbname = "" Then
            If db.MySQLType Then
                If db.logon_database <> "" And Not a.StartsWith(db.logon_database & ".") Then
                    a = db.logon_database & "." & a
                End If
            End If
        End If

        ' s is reused for the quoted server name because the type code is not needed past this
        ' point; ".." fills the empty database part when no dbname is given and an owner is known.
        If Len(servername) > 0 Then
            s = format_col_name(db, servername, False, False)
            If Len(dbname) = 0 And Len(acr) > 0 Then
                a = s & ".." & a
            Else
                a = s & "." & a
            End If
        End If
        get_tabname = a
    End Function

    ''' <summary>
    ''' Fills slot j with the primary key columns, skipping the driver call when checkcache is set
    ''' and this slot already holds the same table and database.
    ''' </summary>
    Public Sub getODBCprimaryindex(ByRef db As AQTDatabase, ByRef j As Short, ByRef creator As String, ByRef Tname As String, ByRef dbname As String, Optional ByRef checkcache As Boolean = False)
        Dim indtnum, tname1 As String
        Dim perrmsg, e1 As String
        Dim indi As Short
        Dim LIndexes As Collection

        On Error GoTo L1
        indtnum = ""
        perrmsg = ""
        e1 = "getODBCprimaryindex"
        If dbug Then mod_trace(e1, get_dbname(db), CStr(j), creator, Tname, dbname)
        ' A single-part name passed in creator is moved into Tname. Both are ByRef, so the
        ' caller's variables change as well.
        If Len(Tname) = 0 Then
            Tname = creator
            creator = ""
        End If
        ' The key is built quoted and with the full name (showfulloraclename True), so repeated
        ' calls for one table give the same cache key.
        indtnum = get_tabname(db, creator, Tname, True, dbname, True)
        If checkcache Then
            If index_tabname(j) = indtnum And index_dbname(j) = db.name Then
                If dbug Then mod_trace(e1, "PK in cache")
                Exit Sub
            End If
        End If
        ' The count is reset and the key recorded before the fetch, so after a failed fetch this
        ' slot reads as zero columns for this table.
        indnum(j) = 0
        index_tabname(j) = indtnum
        index_dbname(j) = db.name
        If Len(index_tabname(j)) = 0 Then
            indnum(j) = 0
            Exit Sub
        End If
        ' A MySQL-type driver takes the database (the schema here) as the catalog.
        Dim pk_cat As String = dbname, pk_schema As String = creator
        If db.is_mysql_type And pk_cat = "" Then pk_cat = pk_schema : pk_schema = ""
        ' db.UseSQLPrimaryKey chooses between the driver's primary key call and its primary index
        ' call; both return items with IndColName.
        If db.UseSQLPrimaryKey Then
            LIndexes = db.dbobj.GetPrimaryKey(pk_cat, pk_schema, Tname, perrmsg)
        Else
            LIndexes = db.dbobj.GetPrimaryIndex(pk_cat, pk_schema, Tname, perrmsg)
        End If
        ' A driver error message is reported and indnum(j) stays 0.
        If perrmsg <> "" Then
            err_msg_simple(e1, perrmsg)
        Else
            indi = 0
            If db.UseSQLPrimaryKey Then
                ' Columns are stored from index 1, so a key on (A, B) gives indname(j,1)="A",
                ' indname(j,2)="B" and indnum(j)=2.
                For Each LIndex As aqtdbinterface.aqtdb_PrimaryKey In LIndexes
                    indi = indi + 1
                    indname(j, indi) = LIndex.IndColName
                Next
            Else
                For Each LIndex As aqtdbinterface.aqtdb_PrimaryIndex In LIndexes
                    indi = indi + 1
                    indname(j, indi) = LIndex.IndColName
                Next
            End If
            indnum(j) = indi
            indunique(j) = True
        End If
L0:
        ' The trace shows only the first three column slots.
        If dbug Then mod_trace(e1 & END_MODULE, index_tabname(j), "Num=" & CStr(indi), "Cols=" & indname(j, 1) & " " & indname(j, 2) & " " & indname(j, 3))
        Exit Sub
' The error handler reports Err.Description and jumps back to L0, so the exit trace still runs.
L1:
        tname1 = ""
        Call err_msg_simple(e1, Err.Description, tname1)
        GoTo L0
    End Sub
    ''' <summary>
    ''' Same loading as getODBCprimaryindex, but its cache is one pk_tabname/pk_dbname pair shared
    ''' by every slot. It passes dbname and creator to the driver as given, with no catalog swap,
    ''' and it also stores the key name in pkname(j).
    ''' </summary>
    Public Sub getODBCprimarykey(ByRef db As AQTDatabase, ByRef j As Short, ByRef creator As String, ByRef Tname As String, ByRef dbname As String, Optional ByRef checkcache As Boolean = False)
        Dim i As Short
        Dim indtnum As String

        On Error GoTo L1
        i = 0
        indtnum = ""
        Dim LIndexes As Collection
        Dim tname1, e1 As String

        e1 = "getODBCprimarykey"
        If dbug Then mod_trace(e1, get_dbname(db), CStr(j), creator, Tname, dbname)
        If Len(Tname) = 0 Then Tname = creator : creator = ""
        indtnum = get_tabname(db, creator, Tname, True, dbname, True)
        If checkcache Then
            If pk_tabname = indtnum And pk_dbname = db.name Then Exit Sub
        End If
        indnum(j) = 0
        pk_tabname = indtnum
        pk_dbname = db.name
        If Len(pk_tabname) = 0 Then indnum(j) = 0 : Exit Sub

        LIndexes = db.dbobj.GetPrimaryKey(dbname, creator, Tname, errmsg)

        For Each LIndex As aqtdbinterface.aqtdb_PrimaryKey In LIndexes
            i = i + 1
            indname(j, i) = LIndex.IndColName
            ' pkname(j) is overwritten on each row, so it holds the name from the last row
            ' returned.
            pkname(j) = LIndex.PKName
        Next

        indnum(j) = i
        indunique(j) = True
L0:
        If dbug Then mod_trace(e1, pk_tabname, "Num=" & CStr(i), "Cols=" & indname(j, 1) & " " & indname(j, 2) & " " & indname(j, 3))
        Exit Sub
L1:
        tname1 = ""
        Call err_msg_simple(e1, Err.Description, tname1)
        GoTo L0
    End Sub

    Public Sub getODBC_Coltypes(ByRef db As AQTDatabase)
        Dim cdata As ODBC_ColType
        Dim name As String
        Dim parms As String
        Dim trid2 As String
        Dim e1 As String
        Dim cfg_types As Collection
        Dim LTypes As Collection
        Dim grp As AQTDBGroup

        On Error GoTo L0

        e1 = "getODBCcoltypes"
        ' The type list belongs to the database's group, so rebuilding it here changes it for
        ' every database in that group.
        grp = db.db_group
        name = Space(255)
        If dbug Then mod_trace(e1, get_dbname(db))

        ' Entries that came from configuration are set aside before the clear and added back after
        ' the driver types, so they come last in the rebuilt list.
        cfg_types = New Collection
        For Each cdata In grp.ODBC_ColTypes
            If cdata.from_cfg Then cfg_types.Add(cdata)
        Next
        grp.ODBC_ColTypes.Clear()

        LTypes = db.dbobj.GetTypes(errmsg)

        For Each LType As aqtdbinterface.aqtdb_Type In LTypes
            cdata = New ODBC_ColType
            cdata.from_cfg = False
            name = LType.TypeName
            ' Type names are uppercased, limited to 200 characters and stripped of "%D". For every
            ' type code except "W", the display name also goes through removeinbrak.
            name = clean_text3(UCase(name), 200)
            name = Replace(name, "%D", "")
            cdata.Name = name
            cdata.two_length_fields = False
            If db.aqt_type <> "W" Then name = removeinbrak(name)
            cdata.disp_name = clean_text3(name, 200)
            cdata.dtype = LType.DataType
            cdata.literal_prefix = LType.LiteralPrefix
            parms = LType.TypeParms
            ' Length and scale flags come from a case-insensitive search of the parameter text.
            ' For example, "precision,scale" sets both flags, and "max length" sets only
            ' has_length.
            If parms = "" Then
                cdata.has_scale = False
                cdata.has_length = False
            Else
                cdata.has_scale = InStr(1, parms, "scale", CompareMethod.Text) > 0
                cdata.has_length = InStr(1, parms, "length", CompareMethod.Text) > 0 Or InStr(1, parms, "precision", CompareMethod.Text) > 0
            End If
            grp.ODBC_ColTypes.Add(cdata)
        Next

        For Each cdata In cfg_types
            grp.ODBC_ColTypes.Add(cdata)
        Next

        trid2 = ""

        If dbug Then
            For Each cdata In grp.ODBC_ColTypes
                trid2 += cdata.ToString + ";"
            Next
            mod_trace("GetColTypes", "DB=" & db.name & " Num=" & CStr(grp.ODBC_ColTypes.Count), "Types=" & trid2)
        End If
        Exit Sub
' An error after the clear leaves the list holding only the entries added before the failure.
L0:
        Call err_msg_simple(e1, Err.Description, "")

    End Sub
    ''' <summary>
    ''' Maps a one-letter code to a web address or mail link and hands it to the shell. "R" and "U"
    ''' also build a registration query string, and any unknown code opens a mail link.
    ''' </summary>
    Public Sub go_home(ByRef itype As String)
        Dim tem As String
        Dim j As Integer
        Dim ret As String
        Dim appver As String
        ' The version parts are joined with no separators, so major 11, minor 2 and build 3 give
        ' "1123".
        appver = My.Application.Info.Version.Major & My.Application.Info.Version.Minor & My.Application.Info.Version.Build

        If dbug Then mod_trace("go_home")
        If itype = "H" Then
            tem = "www.vendor.example"
        ElseIf itype = "F" Then
            tem = "https://www.vendor.example/support.html#forum"
        ElseIf itype = "R" Or itype = "U" Then ' Reg or updated into Registered
            ' The id3 value is created once from today's date and the seconds since midnight, then
            ' saved, so later calls reuse the stored value.
            ret = Get_Setting(REGISTER, "id3", "")
            If ret = "" Then
                ret = Date.Today.ToString("yyyyMMdd-") & CInt(DateAndTime.Timer)
                Save_Registration_Key("id3", ret)
            End If

            If itype = "R" Then
                tem = "https://www.vendor-portal.example/cgi-bin/trialover.pl?&" & ret & "&" & regtdays & "&" & reg_start_date & "&" & appver
            Else
                ' For "U", nothing is opened when update checks are turned off.
                If Not opt.EnableCheckForUpdates.value Then Return
                tem = "https://www.vendor-portal.example/cgi-bin/checkupd.pl?&" & appver & "&" & ret & "&" & _
                    encrypt_name(regname) & "&" & reghash & "&" & reg_start_date 'note version here is the internal version
            End If

        ElseIf itype = "D" Then
            tem = "https://www.vendor.example/download.html"
        ElseIf itype = "W" Then
            tem = "https://www.vendor.example/features/whatsnew.html"
        ElseIf itype = "A" Then
            tem = GetActivationURL(True, False, False)
        ElseIf itype = "P" Then
            tem = "https://www.vendor.example/purchase.html"
        Else
            tem = "mailto:comment@vendor.example"
        End If


        ' Process.Start opens the address with the system's default handler; a failure shows a
        ' message instead of raising an error.
        Try
            System.Diagnostics.Process.Start(tem)
        Catch ex As Exception
            If j <= 32 Then MsgBox("Couldn't start browser")
        End Try
    End Sub
    ''' <summary>
    ''' On a tie the second argument B is returned; the same holds for every min and max helper
    ''' below.
    ''' </summary>
    Function minL(ByRef a As Int32, ByRef B As Int32) As Integer
        If Val(a) < Val(B) Then
            minL = Val(a)
            Exit Function
        End If
        minL = Val(B)
        Exit Function

    End Function
    Function minS(ByRef a As Single, ByRef B As Single) As Integer
        If Val(a) < Val(B) Then
            minS = Val(a)
            Exit Function
        End If
        minS = Val(B)
        Exit Function

    End Function

    ''' <summary>
    ''' Strings are compared with the "&lt;" operator; if the comparison throws, a is returned.
    ''' </summary>
    Function min(ByRef a As String, ByRef b As String) As String

        Try
            If (a < b) Then min = a Else min = b
        Catch ex As Exception
            min = a
        End Try
    End Function
    Function minI(ByRef a As Int16, ByRef B As Int16) As Int16
        If Val(a) < Val(B) Then
            minI = Val(a)
            Exit Function
        End If
        minI = Val(B)
        Exit Function

    End Function
    Function maxl(ByRef a As Int32, ByRef B As Int32) As Integer
        If Val(a) > Val(B) Then
            maxl = Val(a)
            Exit Function
        End If
        maxl = Val(B)
        Exit Function

    End Function
    Function maxS(ByRef a As Single, ByRef B As Single) As Integer
        If Val(a) > Val(B) Then
            maxS = Val(a)
            Exit Function
        End If
        maxS = Val(B)
        Exit Function

    End Function
    Function maxI(ByRef a As Int16, ByRef B As Int16) As Int16
        If Val(a) > Val(B) Then
            maxI = Val(a)
            Exit Function
        End If
        maxI = Val(B)
        Exit Function

    End Function
    Public Sub msg_box(ByRef mess As String, ByRef frm As Form, Optional ByRef title As String = "", _
    Optional ByRef dowrap As Boolean = True, Optional ByRef savefileflag As Boolean = False, Optional ByRef simplestyle As Boolean = False, Optional ByRef showmsglen As Boolean = False, Optional ByRef xg As Xceed.Grid.GridControl = Nothing, _
    Optional ByRef showsendsql As Boolean = False, Optional ByRef db As AQTDatabase = Nothing, Optional ByRef show_mono As Boolean = False, Optional ByRef min_width As Int16 = 0, Optional ByRef cannot_copy_text As Boolean = False, Optional ByVal show_xml As Boolean = False, Optional ByVal filename As String = "", Optional ByVal viewhex As Boolean = False, Optional ByVal show_json As Boolean = False, Optional ByVal jsondata As Collection = Nothing)

        ' Line endings are normalized, so "a" CR LF "b" first becomes "a" CR CR LF "b", and the
        ' CR-pair collapse turns it back into one CR LF.
        mess = Replace(mess, vbLf, vbCrLf)
        mess = Replace(mess, vbCr & vbCr, vbCr)

        ' title defaults to "", so the fixed caption is used only when the caller passes Nothing
        ' explicitly.
        If IsNothing(title) Then title = "Advanced Query Tool"

        If IsNothing(xg) Then xgPG = Nothing Else xgPG = xg

        dbamsgwrap = dowrap
        ' NUL characters appear as "^" in the text box unless hex view is on, while displaytext
        ' keeps the raw message.
        If InStr(mess, Chr(0)) > 0 And Not viewhex Then
            dbamsgbox.txtmsg.Text = Replace(mess, Chr(0), "^")
        Else
            dbamsgbox.txtmsg.Text = mess
        End If
        dbamsgbox.displaytext = mess
        dbamsgbox.mensave.Visible = savefileflag
        dbamsgbox.mencopysql.Visible = showsendsql
        dbamsgbox.fname = filename
        dbamsgbox.db = db
        dbamsgbox.cannot_copy = cannot_copy_text
        ' When copying is blocked, the copy and save entries and up to the first five toolstrip
        ' items are hidden, limited by how many items exist.
        If cannot_copy_text Then
            dbamsgbox.txtmsg.ReadOnly = True
            dbamsgbox.mencopyt.Visible = False
            dbamsgbox.mensave.Visible = False
            For i As Int16 = 0 To 4
                If i < dbamsgbox.ts.Items.Count Then
                    dbamsgbox.ts.Items(i).Visible = False
                End If
            Next
        End If
        If Len(title) > 0 Then dbamsgbox.Text = title
        ' min_width can only widen the dialog, never narrow it.
        If min_width > 0 And min_width > dbamsgbox.Width Then dbamsgbox.Width = min_width
        ' The simple style swaps the text box for a label and hides toolstrip items 9 and 10, but
        ' only when there are more than ten items.
        If simplestyle Then
            dbamsgbox.txtmsg.Visible = False
            dbamsgbox.lblmsg.Visible = True
            dbamsgbox.lblmsg.Text = mess
            If dbamsgbox.ts.Items.Count > 10 Then
                If dbamsgbox.ts.Items.Item(9) IsNot Nothing Then dbamsgbox.ts.Items.Item(9).Visible = False
                If dbamsgbox.ts.Items.Item(10) IsNot Nothing Then dbamsgbox.ts.Items.Item(10).Visible = False
            End If
            dbamsgbox.menwrapt.Visible = False
            dbamsgbox.mencr.Visible = False
        End If
        msgboxshowlen = showmsglen

        If show_mono Then
            dbamsgbox.set_mono()
            dbamsgbox.fontSet = True
        End If

        dbamsgbox.ShowXML = show_xml
        dbamsgbox.view_hex = viewhex
        dbamsgbox.ShowJSON = show_json

        dbamsgbox.jsondata = jsondata

        ' Any error while showing the dialog is ignored; ShowDialog blocks until the user closes
        ' it, with frm as the owner.
        On Error Resume Next
        dbamsgbox.ShowDialog(frm)

    End Sub

End Module
