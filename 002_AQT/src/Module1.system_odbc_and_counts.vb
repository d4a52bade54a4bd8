' Builds the per-connection default configuration, runs table-content and row-count queries into
' an Xceed grid, and performs start-up initialisation. load_system_odbc fills the global
' default_ini collection with semicolon-delimited records for menus, catalog queries, column
' functions, constants, object types, keywords and data-search templates, choosing entries from
' the database's type and ODBC capability flags. get_tab_cont_xg and get_table_count both build
' SQL and pass it to do_sql_new, showing any non-empty result on the status label. init_AQT drives
' start-up: it reads settings and the recent-database list, handles the command line, and sets
' licensing limits such as DLIM.
Imports System
Imports VB = Microsoft.VisualBasic
Imports System.Data.Odbc
Imports Xceed.Grid
Imports Xceed.Grid.Export
Imports Xceed.Grid.Printing
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Chart
Imports System.IO.Ports
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports Xceed.Grid.Editors

Partial Module Module1

    ''' <summary>
    ''' Rebuilds default_ini on every call. The first field of each record names its kind: menuN,
    ''' queries, a numeric query id, func, const, obj, objval, keywords, disconnect or datafind.
    ''' Which records appear depends on db.aqt_type, the three supports_SQL* flags and
    ''' db.dbms_owner.
    ''' </summary>
    Sub load_system_odbc(ByRef db As AQTDatabase)

        ' Static locals keep their values between calls; m only carries the routine name for
        ' tracing.
        Static errmsg As String
        Static m As String

        On Error GoTo L0

        m = "load_system_odbc"
        mod_trace(m, get_dbname(db))
        'Let each application set-up this collection with its info
        'DO NOT REMOVE those containing Z (first item)
        default_ini = New Collection
        default_ini.Add("menu1;Show")      'menu1 is to define the menu - Z is is default
        ' An aqt_type of "L" gets its own top-level list ("All objects", "Ranges and Worksheets");
        ' every other type gets the table, view and system-table entries.
        If db.aqt_type <> "L" Then
            default_ini.Add("Tables and Views;1;1;Z;")
            default_ini.Add("System Tables;6;2;T;")
            default_ini.Add("menu2;1;Table List;")
            default_ini.Add("Tables and Views;1;")
            default_ini.Add("Tables only;11;")
            default_ini.Add("Views only;12;")
        Else
            default_ini.Add("All objects;6;1;Z;")
            default_ini.Add("menu2;1;Table List;")
            default_ini.Add("Ranges and Worksheets;6;")
            default_ini.Add("Ranges only;1;")
        End If
        default_ini.Add("menu2;2;System Table List;")
        default_ini.Add("Table Names;6;")
        default_ini.Add("menu3;1;Table Info;T;")   'but note, the menu1 in a toolbar refers to the size of the button
        default_ini.Add("Columns;3;")
        default_ini.Add("Contents (first 30 rows);5;")
        default_ini.Add("Primary Key;7;")

        If db.supports_SQLStatistics = True Then
            default_ini.Add("Indexes;10;1;")
        Else
            ' Without SQLStatistics an empty entry is added in place of the Indexes item, whereas
            ' the privilege and foreign-key items below are simply left out when unsupported.
            default_ini.Add("")
        End If

        If db.supports_SQLTablePrivileges = True Then
            default_ini.Add("Access List;4;")
        End If
        If db.supports_SQLForeignKeys = True Then
            default_ini.Add("Referenced Tables (foreign keys);8;1;")
            default_ini.Add("Dependent Tables;9;1;")
        End If
        default_ini.Add("menu3;2;View Info;V;")
        default_ini.Add("Columns;3;")
        default_ini.Add("Contents (first 30 rows);5;")
        If db.aqt_type = "A" Then
            default_ini.Add("-;1;")
            default_ini.Add("View Definition;14;")
            default_ini.Add("View Definition (formatted);16;")  'was 17 (not as good)
            default_ini.Add("View as Query;15;")
        End If
        default_ini.Add("menu3;3;Synonym Info;S;")
        default_ini.Add("Columns;3;")
        default_ini.Add("Contents (first 30 rows);5;")
        ' Everything after the "queries;" marker defines numbered queries: id, a letter, a title,
        ' a type filter, then pairs of column heading and width. The number after each menu label
        ' above matches a query id; for example "Columns;3;" pairs with "3;C;Column List for".
        default_ini.Add("queries;")
        '1-S                2 - S           3 - C               4-A
        '?                  Table1;TABLE;   Column List for     Access List for
        '5-D                6-S
        'First 30 rows of   Systemic Tables
        default_ini.Add("1;S;Tables and Views;TABLE,VIEW,ALIAS,SYNONYM;Name;10;Type;10;Desc;10;")
        default_ini.Add("2;S;Tables and Views;T;Name;10;Type;10;Desc;10;")
        default_ini.Add("3;C;Column List for;C;Name;10;Type;10;Length;10;Scale;10;Nulls;10;Desc;10;Default;10;")
        default_ini.Add("4;A;Access List for;A;Grantor;10;Grantee;10;Privilege;10;Grantable;10;")
        default_ini.Add("5;D;First 30 rows of;d;Column1;10;")
        default_ini.Add("6;S;System tables;SYSTEM TABLE;Name;10;Type;10;Desc;10;")
        default_ini.Add("7;P;Primary Key for;i;Column;10;")
        ' The two branches differ only in the Schema column width, which is 10 when a DBMS owner
        ' is known and 1 otherwise.
        If db.dbms_owner <> "" Then
            default_ini.Add("10;I;Indexes on;o;Index Schema;10;Index Name;10;Unique?;10;Columns;10;")
            default_ini.Add("8;R;Referenced Tables for;o;Schema;10;Table;10;Cols(PK);10;FK in Dep Tab;10;")
            default_ini.Add("9;F;Dependent tables;o;Schema;10;Table;10;Cols(FK);10;PK in Ref Tab;10;")
        Else
            default_ini.Add("10;I;Indexes on;o;Index Schema;1;Index Name;10;Unique?;10;Columns;10;")
            default_ini.Add("8;R;Referenced Tables for;o;Schema;1;Table;10;Cols(PK);10;FK in Dep Tab;10;")
            default_ini.Add("9;F;Dependent tables;o;Schema;1;Table;10;Cols(FK);10;PK in Ref Tab;10;")
        End If
        ' Queries 11 and 12 back the "Tables only" and "Views only" menu items, with the Type
        ' column narrowed to width 1.
        default_ini.Add("11;S;Tables;TABLE;Name;10;Type;1;Desc;10;")
        default_ini.Add("12;S;Views;VIEW;Name;10;Type;1;Desc;10;")

        'used to be that Table2 was lowercase in above (i) - not sure why
        '14 is a drill-in = text of view definition
        '15 - create a query for the view
        Dim tt As String
        tt = ""
        ' Queries 14 to 16 exist only for aqt_type "A", matching the View Definition and View as
        ' Query menu items added under the same condition.
        If db.aqt_type = "A" Then
            default_ini.Add("14;X;View definition;VIEW;Text;10;")   'not as practical as 16, which we used to get column defs
            default_ini.Add("15;Q;View definition;VIEW;Text;10;")   'not as practical as 16, which we used to get column defs
            default_ini.Add("16;V;View definition;VIEW;View Column;10;Column Definition;10;")
            'for analyse views, using tpt2 and tpt3, where fields are 0, 1.... for each column
            tt = "iif(: is null,'nullval',:) as :0;;"
        End If

        'not implemented or used (works though)
        default_ini.Add("func;CHAR;mid(:,1,5);;lcase(:);;ucase(:);;rcase(:);;left(:,5);;right(:,5);;instr(:,'x');INTEGER;trim(:);;len(:);INTEGER;" & tt)
        default_ini.Add("func;TEXT;mid(:,1,5);;lcase(:);;ucase(:);;rcase(:);;left(:,5);;right(:,5);;instr(:,'x');INTEGER;trim(:);;len(:);INTEGER;")

        default_ini.Add("func;DATE;dateadd('d',:,1);;datediff('d',:,now);;year(:);INTEGER;month(:);INTEGER;day(:);INTEGER;weekday(:);INTEGER;hour(:);INTEGER;minute(:);INTEGER;second(:);INTEGER;format(:,'yyyy-mm-dd');CHAR;")
        default_ini.Add("func;LONG;abs(:);;sgn(:);;str(:);char;")
        default_ini.Add("func;COUNTER;abs(:);;sgn(:);;str(:);char;")
        default_ini.Add("func;CURRENCY;abs(:);;sgn(:);;round(:,2);;")
        default_ini.Add("func;DOUBLE;abs(:);;sgn(:);;")
        default_ini.Add("func;INTEGER;abs(:);;sgn(:);;str(:);char;")
        default_ini.Add("func;SHORT;abs(:);;sgn(:);;str(:);char;")
        default_ini.Add("func;BIT;str(:);char;iif(:,'True','False');char;")
        ' const records list literal expressions offered for columns of the named type.
        default_ini.Add("const;CHAR;'value';chr(10);")
        default_ini.Add("const;TEXT;'value';chr(10);")
        default_ini.Add("const;DATE;date();now();dateserial(2001,1,23);")
        default_ini.Add("const;BIT;True;False;")
        ' The obj and objval records map object kinds to letters and numbers. The "L" type has no
        ' Synonym entry and maps W to V and R to T.
        If db.aqt_type = "L" Then
            default_ini.Add("obj;Table;T;1;")
            default_ini.Add("obj;View;V;2;")
            default_ini.Add("objval;1;2;W=V;R=T;")
        Else
            default_ini.Add("obj;Table;T;1;")
            default_ini.Add("obj;View;V;2;")
            default_ini.Add("obj;Synonym;S;3;")
            default_ini.Add("objval;1;2;T=T;V=V;SYS=T;S=S;")
        End If

        If db.aqt_type = "A" Then
            default_ini.Add("keywords;DATE,DATABASE,DESC;")
        Else
            default_ini.Add("keywords;DESC;")
        End If

        If db.aqt_type = "A" Then
            default_ini.Add("disconnect;Invalid database object reference,Disk or network error;")
        End If

        ' Shared prefix of every datafind record: it tags the type-name wildcard patterns that
        ' count as numeric. Each record then adds a search label, two "y" flags and an SQL
        ' template containing <colname> and <value>.
        Const datafind_numeric = "numeric;*int,*dec*,*num,*doub,counter;"
        Dim cc As String
        If db.aqt_type = "A" Then
            'dont search memo fields
            cc = "iif(<colname> is null,'',<colname>) like "
            default_ini.Add("datafind;" & datafind_numeric & "contains;y;y;" & cc & "'%<value>%';")
            default_ini.Add("datafind;" & datafind_numeric & "starts with;y;y;" & cc & "'<value>%';")
            default_ini.Add("datafind;" & datafind_numeric & "ends with;y;y;" & cc & "'%<value>';")
        End If
        ' These three searches are added for every aqt_type. Their <value> is not quoted in the
        ' template.
        default_ini.Add("datafind;" & datafind_numeric & "equals;y;y;<colname> = <value>;")
        default_ini.Add("datafind;" & datafind_numeric & "greater than;y;y;<colname> > <value>;")
        default_ini.Add("datafind;" & datafind_numeric & "less than;y;y;<colname> < <value>;")

        Exit Sub
' On error the cursor is reset and the error code and description are shown; default_ini keeps
' whatever entries were added before the failure.
L0:
        Cursor.Current = Cursors.Default
        errmsg = "Error while loading system info in file " &
          "Code=" & Str(Err.Number) & " Desc=" & Err.Description
        err_msg(errmsg)
    End Sub

    ''' <summary>
    ''' Sets DLIM from the license state, clears query_sql and appends four character-column search
    ''' definitions to dbg.datafind_types. Each entry after the first starts from
    ''' searchtypeobj.Clone and changes only searchtype and searchstring. Any error is skipped by
    ''' Resume Next.
    ''' </summary>
    Sub load_system_init_unused(ByRef dbg As AQTDBGroup)
        'Probably no need for this unless choose to do searching differently (global options would change this)

        On Error GoTo L0

        If ModLicense.IsLicensed = True Then
            DLIM = 500000
        Else
            DLIM = 1000
        End If
        query_sql = ""

        Dim nonnumeric As String = "character"
        Dim coltypes As String = "*char"
        Dim searchtypeobj As New AQTDBGroup.datafind_column_type
        Dim tobj As New AQTDBGroup.datafind_column_type
        searchtypeobj.displayname = nonnumeric
        searchtypeobj.coltypes.Add(coltypes)
        searchtypeobj.searchtype = "Contains"
        searchtypeobj.CanDoCaseIndependentSearch = True
        searchtypeobj.searchstring = "<colname> like '%<value>%'"
        dbg.datafind_types.Add(searchtypeobj)
        tobj = searchtypeobj.Clone
        tobj.searchtype = "Equals"
        tobj.searchstring = "<colname> = '<value>'"
        dbg.datafind_types.Add(tobj)

        tobj = searchtypeobj.Clone
        tobj.searchtype = "Starts with"
        tobj.searchstring = "<colname> like '<value>%'"
        dbg.datafind_types.Add(tobj)
        tobj = searchtypeobj.Clone
        tobj.searchtype = "Ends with"
        tobj.searchstring = "<colname> like '%<value>'"
        dbg.datafind_types.Add(tobj)

        Exit Sub
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' Gets the SQL from get_tabsql, sets the grid font, then runs the query through do_sql_new
    ''' into xg. The return value is a caption ("Sample contents of" or "Contents of" plus the table
    ''' name), replaced by do_sql_new's result text whenever that is non-empty. With an empty name2
    ''' nothing runs and the function returns "".
    ''' </summary>
    Function get_tab_cont_xg(ByRef xg As Xceed.Grid.GridControl,
                         ByRef db As AQTDatabase,
                         ByRef showmode As String, ByRef colgroup As Short,
                         tabname As String,
                         ByRef name1 As String,
                         ByRef name2 As String,
                         ByRef dbname As String,
                         ByRef result As String, ByRef numrows As Integer,
                         button_id As String,
                         ByRef stat As ToolStripStatusLabel,
                         ByRef ca As Button, ByRef name1_id As String, ByRef name2_id As String, Optional ByVal abortbutton As ToolStripButton = Nothing, Optional ByVal pausebutton As ToolStripButton = Nothing,
                         Optional tabtype As String = "") As String

        Dim errmsg As String
        Const m As String = "get_tab_cont_xg"
        Dim confirm As Boolean
        Dim c As Integer
        Dim sql As String
        Dim include_num_rows As Boolean

        On Error GoTo L0

        confirm = False
        result = ""
        sql = ""
        include_num_rows = False
        Dim SQ = New AQTQueryReq
        SQ.button_id = button_id
        get_tab_cont_xg = ""

        Cursor.Current = Cursors.WaitCursor

        If dbug Then mod_trace("get_tab_cont", name1, name2, dbname, showmode)
        ' An empty name2 skips all query work but still leaves result cleared and the return value
        ' empty for the caller to test.
        If Len(name2) = 0 Then
            'don't exit sub because we need results or aborted check this when in use
        Else
            abort = False
            result = ""

            ' tabname is passed ByVal, so filling it in from name1 and name2 here does not change
            ' the caller's variable.
            If tabname = "" Then
                tabname = get_tabname(db, name1, name2, True)
            End If
            sql = get_tabsql(db, tabname, name1, name2, dbname, name1_id, name2_id, stat, ca, abortbutton, tabtype)

            'sql is used in datacol/getasql so cant pass button in query_sql

            If numrows = SQL_MAX_COLUMN_NAME_LEN Then
                get_tab_cont_xg = "Sample contents of " & tabname
                include_num_rows = False
            Else
                get_tab_cont_xg = "Contents of " & tabname
                include_num_rows = True
            End If

            ' The data font is applied before do_sql_new fills the grid.
            If Not xg Is Nothing Then  'pn for xg
                set_font_xg(xg, opt.dbadata_fontname.value, opt.dbadata_fontsize.value, False, True, opt.dbadata_fontscript.value)
            End If

            Call do_sql_new(db, sql, "get_tab_cont_xg", numrows, opt.maxcol(db), xg, showmode, confirm, result, c, False, stat, ca, Nothing, False, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, include_num_rows, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, pausebutton, SQ, "", Nothing, True)

            If result <> "" Then
                get_tab_cont_xg = result
                stat.Text = result
            End If
        End If

        Cursor.Current = Cursors.Default
        Exit Function
' On error the description is reported and written back to Err. The return value keeps whatever
' caption had been set before the failure.
L0:
        errmsg = Err.Description
        Call err_msg_simple(m, errmsg, "")
        Err.Description = errmsg
    End Function

    ''' <summary>
    ''' Runs a single count query whose column is aliased "#Rows" in double quotes; for a table
    ''' named orders the SQL is: Select count(*) as "#Rows" from orders. tabname is concatenated
    ''' exactly as given, so any quoting the name needs must already be in it.
    ''' </summary>
    Sub get_table_count(ByRef xg As Xceed.Grid.GridControl, ByRef db As AQTDatabase, tabname As String, ByRef dbname As String,
                    ByRef result As String, ByRef stat As ToolStripStatusLabel, ByRef ca As Button, Optional ByVal abortbutton As ToolStripButton = Nothing, Optional ByVal pausebutton As ToolStripButton = Nothing)

        Dim numrows As Integer
        Dim confirm As Boolean
        Dim sql As String
        Dim include_num_rows As Boolean
        Const m As String = "get_table_count"

        On Error GoTo L0

        confirm = False
        result = ""
        sql = ""
        include_num_rows = False
        Dim SQ = New AQTQueryReq

        Cursor.Current = Cursors.WaitCursor
        If dbug Then mod_trace(m, tabname, dbname)
        abort = False
        result = ""
        sql = "Select count(*) as " & Chr(34) & "#Rows" & Chr(34) & " from " & tabname
        include_num_rows = False

        If Not xg Is Nothing Then  'pn for xg
            set_font_xg(xg, opt.dbadata_fontname.value, opt.dbadata_fontsize.value, False, True, opt.dbadata_fontscript.value)
        End If
        Call do_sql_new(db, sql, m, SQL_ODBC_VER, opt.maxcol(db), xg, "Y", confirm, result, numrows, False, stat, ca, Nothing, False, False, False, False, True, Nothing, Nothing, False, False, 1, False, 1, False, False, False, False, include_num_rows, False, False, False, Nothing, False, False, Nothing, Nothing, Nothing, abortbutton, pausebutton, SQ, "", Nothing, True)

        If result <> "" Then
            stat.Text = result
        End If
        Cursor.Current = Cursors.Default
        Exit Sub
L0:
        Dim errmsg As String
        errmsg = Err.Description
        Call err_msg_simple(m, errmsg, "")
        Err.Description = errmsg
    End Sub

    ''' <summary>
    ''' The order matters. init_var runs first and appdir is set before the options object is
    ''' created. dbug is read after LoadOptions so that set_debug_file sees it. Then aqtoptions.txt
    ''' in the application folder, if present, is loaded on top of the stored options.
    ''' </summary>
    Public Sub init_Options() 'prev 11.0.7.41014
        'moved to initialise variables in separate module
        init_var()

        appdir = GetAppDir()
        opt = New AQTGlobalOptions(OPTIONS)
        opt.LoadOptions()
        LoadOptionProfiles()
        dbug = opt.dbug_mode.value
        'this sets the global debug file

        set_debug_file() 'moved to subroutine - also appdir exists
        opt.AQTOptions_File = My.Application.Info.DirectoryPath & "\aqtoptions.txt"

        If fileexists(opt.AQTOptions_File, True) Then
            Dim nopts As Integer
            ' dbug is read again before and after loading the file, because the file itself may
            ' change dbug_mode.
            dbug = opt.dbug_mode.value 'redo it
            If dbug Then mod_trace("Loading options from file " & opt.AQTOptions_File)
            nopts = opt.LoadOptionsFromFile(opt.AQTOptions_File)
            dbug = opt.dbug_mode.value 'redo it
            opt.NumOptions_FromAQTOptions = nopts
        End If

    End Sub

    ''' <summary>Fills recentdbs from the saved entries, as each start does.</summary>
    Public Sub read_recentdbs()
        Dim str1 As String
        On Error GoTo L0
        Dim s2 As String
        Dim i As Short
        s2 = ""
        recentdbs = New Collection
        Dim rk As String
        Dim db As DB_list_type
        ' Keys are dbs1 to dbsN, where N is opt_num_recent_databases; empty settings are skipped.
        ' If recentdbs.Add fails, for instance on a key already present, the handler traces it and
        ' Resume Next carries on, so that entry's dbs is still added to the trace string.
        For i = 1 To opt_num_recent_databases
            rk = "dbs" & CStr(CInt(i))
            str1 = Get_Setting(recent_signon_entry, rk, "", False, False)
            If str1 <> "" Then
                db = New DB_list_type
                db.FromString(str1)
                db.registry_key = rk 'switch to storing this, always having it globally
                db.driver = get_driver_for_dbs(db.dbs)
                recentdbs.Add(db, db.key)
                s2 = s2 & db.dbs & ";"
            End If
        Next
        If dbug Then mod_trace("init_AQT", s2)
        Exit Sub
L0:
        If dbug Then mod_trace("Init_AQT", Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Start-up sequence. The recent-database count is clamped before read_recentdbs uses it.
    ''' LastDate is read for the first-run check before it is overwritten. A deferred command-line
    ''' command runs only after init and then ends the program. DLIM is set from the license state
    ''' near the end.
    ''' </summary>
    Public Sub init_AQT()   'moved to own file
        'get and set global values - this should be done once at start up - to (a) improve speed (regkeys can be slow)
        'and each of these vars should be set once only at start up immediately hereafter - this can be simplified/cleaned up
        Dim cmd As String = ""
        Dim str1 As String

        On Error GoTo L0

        Dim st As System.TimeSpan = Now.TimeOfDay

        batchmode = False
        days_left_in_ee_trial = -1

        opt_use_xp_toolbar = Get_Setting("Toolbars", "XPStyle", "x", False, False)

        'Moved here on 20041007 so view code can find these
        dbenv = New aqtdbinterface.aqtdbenv()

        dbenv.SetLicense(ZALVITRA, 416960)
        If dbug Then
            init_dbug()
            dbenv.SetDebug(dbug, dbugfile)
        End If
        FirstTimeAQTRun = False
        ' A missing LastDate setting marks the first run and shows the dbalic dialog. LastDate is
        ' saved further down, so later starts are not treated as first runs.
        If Get_Setting(SETTINGS, "LastDate", "", False, False) = "" Then FirstTimeAQTRun = True : dbalic.ShowDialog()

        ' The stored count is clamped to 1..100; for example, 0 becomes 1 and 250 becomes 100.
        opt_num_recent_databases = Get_Setting(OPTIONS, "NumRecent", "10", False, False)
        If opt_num_recent_databases < 1 Then opt_num_recent_databases = 1
        If opt_num_recent_databases > 100 Then opt_num_recent_databases = 100

        read_recentdbs()

        get_options_hist()

        str1 = Command()
        If Len(str1) > 0 Then

            'see if command is to get database created
            If str1.StartsWith("-") And Not str1.StartsWith("-e") Then 'it might startup with a param for startup file 
                cmd = str1
            Else
                check_startup_command(str1)
            End If

            ' A startup file, a startup database or either batch flag turns SessionOpenClose off.
            If startupfile <> "" Or startup_dbs <> "" Or batchmode Or batchmode_mode_online Then
                SessionOpenClose = False
            End If
        End If

        'So this used to be stored in top section of odbc ini file,
        'used by file dialog - store it in registry and have a function to retrieve it
        realuser = Environment.UserName
        signon_uid = Get_Setting("Signon", "Uid", realuser, False, False)
        signon_dbs = Get_Setting("Signon", "Dbs", "", False, False)
        signon_pwd = ""

        str1 = Now.ToString(AQT_YMD)
        Call Save_Setting(SETTINGS, "LastDate", str1, False, False, False)

        check_stuff()
        regtype = "?"
        get_options()
        'this gets options (incl command logging, trace logging, any other things that require more than one connection to the odbc driver rather than the one that uses the dsn
        get_options_load()
        init()
        ' End terminates the application after the command runs, so check_reg and the licensing
        ' steps below never run in that path.
        If cmd <> "" Then
            batchmode = True
            Call run_startup_command(cmd)
            End
        End If
        check_reg()
        date_expiry_checked = Today()
        str1 = aqt_edition(False) : Call Save_Setting(SETTINGS, "RegType", str1, False, False, False)
        Call Save_Setting(SETTINGS, "RegV11", set_yn(regmode = "R", False), False, False, False)
        If IsLicensed() Then
            DLIM = 500000
        Else
            DLIM = 1000
        End If
        mdimax = (Get_Setting(SCREENPOS, "ChildFormsMaximised", "Y", False, False) = "Y")
        ' NOCONTACT2 is the license-server message with each AQTLF marker replaced by CRLF, or
        ' empty when no message is set.
        If opt.LicenseServerMessage1.value = "" Then
            NOCONTACT2 = ""
        Else
            NOCONTACT2 = Replace(opt.LicenseServerMessage1.value, AQTLF, vbCrLf)
        End If
        Exit Sub
' Each failing step is traced when debugging and skipped by Resume Next, so start-up continues
' with the next statement.
L0:
        If dbug Then mod_trace("Init_AQT", Err.Description)
        Resume Next
    End Sub


End Module
