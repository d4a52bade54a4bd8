''' <summary>
''' Holds the settings, capabilities and cached state for one database connection (AQTDatabase), and
''' keeps a keyed list of these connections for lookup and combo-box display (AQTDatabases). Most
''' fields are plain settings, while the aqt_type code drives the type-test properties, DBTypeName
''' and the Oracle-only part of the disk cache path. NewCache opens two on-disk caches whose file
''' names come from dsn_name, dbms_user and logon_database, so it needs to be called again when
''' those change. Schema filters and the explain-table check are created or worked out on first use
''' and then reused. AQTDatabases indexes each entry by its key field, so that key must not change
''' after Add.
''' </summary>
Friend Class AQTDatabase
    Public vName As String = "" 'Used for comparing and sorting
    Public basename As String = "" 'part of name before the first " ("
    Public dsn_name As String = ""
    Public dbms_name As String = ""
    Public dbms_ver As String = ""
    Public dbms_user As String = ""
    Public Property name() As String
        Get
            name = vName
        End Get
        Set(ByVal Value As String)
            vName = Value
        End Set
    End Property
    Public aqt_type As String = ""
    Public txn_option As Short = 0
    Public txn_capable As Short = 0
    Public dbsasync As Boolean = False
    Public db2type As Boolean = False
    Public sqltype As Boolean = False
    Public getdata As Integer = 0
    Public getdata_anycolumn As Boolean = False
    Public supports_SQLDescribeParam As Boolean = False
    Public supports_SQLForeignKeys As Boolean = False
    Public supports_SQLPrimaryKey As Boolean = False
    Public supports_SQLStatistics As Boolean = False
    Public supports_SQLTablePrivileges As Boolean = False
    Public dformat As String = ""
    Public tformat As String = ""
    Public tsformat As String = ""
    Public tsdelim As String = ""
    Public driver_name As String = ""
    Public driver_ver As String = ""
    Public syntaxchk As Boolean = False
    Public showts As String = ""
    Public useodbc As Boolean = False
    Public dbinfo As String = ""
    Public dbms_owner As String = ""
    Public ver As Double = 0
    Public inifile As String = ""
    Public adm_inifile As String = ""
    Public adm_inifile_usr As String = ""
    Public dbsysowner As String = ""
    Public uid As String = ""
    Public pwd As String = ""
    Public dbms_char_left As String = ""
    Public dbms_char_right As String = ""
    ''' <summary>
    ''' Used as the Collection key in AQTDatabases.Add and Remove, so it has to differ between
    ''' entries in one list and stay fixed while the object is listed.
    ''' </summary>
    Public key As String = GetUniqueId()
    Public udr_filename As String = ""
    Public pk_filename As String = ""
    Public casenames As Short = 0
    Public switchdbs As String = ""
    Public datechar As String = ""
    'Oracle specific stuff: Does the datatype need length
    Public need_data_len As Boolean = False
    Public allow_update As Short = 0 'This is for Datawindows datasets
    Public allow_other As Short = 0
    Public rowid_name As String = ""
    Public prompt_type As Integer = 0
    'SQL Server specific stuff: database to logon to, ie "USE <database>"
    Public logon_database As String = ""
    ''' <summary>
    ''' Set when the object is created, not when a connection is made.
    ''' </summary>
    Public last_active As DateTime = Microsoft.VisualBasic.Now
    Public have_disconnected As Boolean = False
    Public doingquery As Boolean = False
    Public last_rowcount As Integer = 0
    Friend f As dbatab = Nothing
    Public oracleuser As String = ""
    Public fav_fname As String = ""
    Public db_group As AQTDBGroup = Nothing
    Public has_pkfile As Boolean = False
    Public connect_string As String = ""
    'Only if this is a DB2 database
    Public db2_instance As String = ""
    Public dbobj As aqtdbinterface.aqtdb = Nothing
    Public mode As String = ""
    'SQLMX
    Public sqlmx_node_catalog As String = ""
    Public sqlmx_catschema As String = ""
    'Saved
    Public schemalist As New Collection
    Public tablist As New Collection

    Public aqtopt As New aqtdbinterface.aqtoptions
    Public OptProfile As AQTOptionProfile = Nothing

    'Disk Caches
    Public CacheA As DiskCache
    Public CacheB As DiskCache
    Public UseSQLPrimaryKey As Boolean = False
    ''' <summary>
    ''' Closes and discards any existing caches, then opens a fresh A/B pair under the configured
    ''' cache directory. The path is the directory, the text_before_last part of dsn_name, an
    ''' Oracle-only suffix, and logon_database in brackets if set. For example, an Oracle connection
    ''' for user scott (no DBA tables) with logon_database "sales" gives DirName &amp; first part
    ''' &amp; "_SCOTT(sales)_A" and "..._B". Errors are only logged, so a failure after the close
    ''' step leaves CacheA and CacheB as Nothing.
    ''' </summary>
    Sub NewCache()
        Dim DirName As String
        Dim SubDirName As String
        Dim CacheFname As String
        Dim DBFirstPartName As String

        Try
            If CacheA IsNot Nothing Then
                CacheA.CloseCache()
                CacheA = Nothing
            End If
            If CacheB IsNot Nothing Then
                CacheB.CloseCache()
                CacheB = Nothing
            End If
            Create_Dir_If_Doesnt_Exist(AQT.opt.disk_cache_dir(Me), True)

            SubDirName = ""
            ' Oracle caches are kept apart by schema view: one shared "_DBA" cache, or one per
            ' upper-cased user.
            If aqt_type = "O" Then
                If OracleUseDBATables Then
                    SubDirName = "_DBA"
                Else
                    SubDirName = "_" & dbms_user.ToUpper
                End If
            End If
            'Cannot directly use date XX(nn) for cache name
            DirName = AQT.opt.disk_cache_dir(Me)
            ' Adds a trailing backslash so the file name is not joined onto the last folder name.
            If Not DirName.EndsWith("\") Then DirName &= "\"
            DBFirstPartName = text_before_last(dsn_name, " (")
            CacheFname = DirName & DBFirstPartName & SubDirName
            CacheFname = CacheFname & IIf(logon_database <> "", "(" & logon_database & ")", "")
            CacheA = New DiskCache(CacheFname & "_A", AQT.opt.disk_cache_num_entries(Me), 1)
            CacheB = New DiskCache(CacheFname & "_B", AQT.opt.disk_cache_num_entries(Me), 10)
        Catch ex As Exception
            err_msg_debug("AQTDatabase>NewCache", ex.Message)
        End Try
    End Sub
    Public ReadOnly Property is_oracle() As Boolean
        Get
            is_oracle = (aqt_type = "O")
        End Get
    End Property
    Public ReadOnly Property is_mysql_type() As Boolean
        Get
            is_mysql_type = aqt_type = "Y" Or aqt_type = "YY"
        End Get
    End Property
    Public ReadOnly Property is_postgresql_type() As Boolean
        Get
            is_postgresql_type = aqt_type = "P" Or aqt_type = "G"
        End Get
    End Property
    Public Overrides Function ToString() As String
        ToString = name
    End Function

    Private vExplainTablesExist As String = ""
    ''' <summary>
    ''' Runs the table_exists check only once per object and stores the result as "y" or "n". The
    ''' field starts as "" until the first call, so a later change in the database is not seen.
    ''' </summary>
    Public Function ExplainTablesExist() As Boolean
        If vExplainTablesExist = "" Then
            If table_exists(Me, "EXPLAIN_INSTANCE") Then
                vExplainTablesExist = "y"
            Else
                vExplainTablesExist = "n"
            End If
        End If
        Return (vExplainTablesExist = "y")
    End Function
    Public Sub err_msg_simple(ByRef place As String, ByRef erdesc As String, Optional ByRef errdata As String = "")
        Module1.err_msg_simple(place, erdesc, errdata)
    End Sub
    Public Sub New()

    End Sub
    Private schemafilters As dbaschemafilters = Nothing
    ''' <summary>
    ''' Builds the filter set on first use. OpenSavedFilters only has an effect on that first call,
    ''' because once the object exists, saved filters are never loaded later by this method or by
    ''' SetSchemaFilter. Any error gives "", which callers cannot tell apart from having no filter.
    ''' </summary>
    Public Function GetSchemaFilter(objecttype As String, OpenSavedFilters As Boolean) As String
        Try
            If schemafilters Is Nothing Then
                schemafilters = New dbaschemafilters(dsn_name)
                If OpenSavedFilters Then schemafilters.OpenFilters()
            End If
            Return schemafilters.GetFilterValue(logon_database, objecttype)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Unlike GetSchemaFilter, this always loads the saved filters when it creates the set. Values
    ''' are stored per logon_database and object type, and errors are silently ignored.
    ''' </summary>
    Public Sub SetSchemaFilter(objecttype As String, filtervalue As String)
        Try
            If schemafilters Is Nothing Then
                schemafilters = New dbaschemafilters(dsn_name)
                schemafilters.OpenFilters()
            End If
            schemafilters.SetFilter(logon_database, objecttype, filtervalue)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing if no filter was read or set, so a save call alone never creates a filter file.
    ''' </summary>
    Public Sub SaveSchemaFilters()
        Try
            If schemafilters IsNot Nothing Then
                schemafilters.SaveFilters()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public AllowCrossDatabaseQueries As Boolean = False
    Public OracleUseDBATables As Boolean

    ''' <summary>
    ''' True only for the codes listed here. Every other aqt_type, including empty, gives False.
    ''' </summary>
    Public ReadOnly Property TOPClauseAllowed
        Get
            Select Case aqt_type
                Case "M", "R", "E", "RS"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    ''' <summary>
    ''' This set ("P", "RS", "G", "YB") is wider than the one in is_postgresql_type, which checks
    ''' only "P" and "G", so the two properties can disagree.
    ''' </summary>
    Public ReadOnly Property PostgreSQLType As Boolean
        Get
            Select Case aqt_type
                Case "P", "RS", "G", "YB"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    Public ReadOnly Property MySQLType As Boolean
        Get
            Select Case aqt_type
                Case "Y", "YY"
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Maps aqt_type to a lower-case name, and any code not listed returns "other". For example,
    ''' "RS" gives "redshift" and "10" gives "1010data".
    ''' </summary>
    Public ReadOnly Property DBTypeName As String
        Get
            Select Case aqt_type
                Case "C" : Return "idms"
                Case "3" : Return "db2zos"
                Case "4" : Return "db2iseries"
                Case "D" : Return "db2luw"
                Case "EX" : Return "exasol"
                Case "F" : Return "firebird"
                Case "G" : Return "greenplum"
                Case "H" : Return "sqlmx"
                Case "MP" : Return "sqlmp"
                Case "I" : Return "informix"
                Case "IN" : Return "ingres"
                Case "Z" : Return "sapdb"
                Case "A" : Return "msaccess"
                Case "Y" : Return "mysql"
                Case "YY" : Return "mariadb"
                Case "N" : Return "netezza"
                Case "O" : Return "oracle"
                Case "V" : Return "pervasive"
                Case "P" : Return "postgresql"
                Case "PR" : Return "progress"
                Case "RB" : Return "redbrick"
                Case "RS" : Return "Redshift".ToLower
                Case "SQ" : Return "sapiq"
                Case "SF" : Return "snowflake"
                Case "M" : Return "sqlserver"
                Case "B" : Return "sqlbase"
                Case "SL" : Return "sqllite"
                Case "E" : Return "sybasee"
                Case "S" : Return "sybasea"
                Case "Q" : Return "sybaseiq"
                Case "R" : Return "teradata"
                Case "VE" : Return "vertica"
                Case "X" : Return "xdb"
                Case "10" : Return "1010data"
                Case "DB" : Return "Databricks".ToLower
                Case Else
                    Return "other"
            End Select
        End Get

    End Property
    ''' <summary>
    ''' Builds a one-line connect directive, leaving out any empty part. With dsn_name "Prod", uid
    ''' "u1", a password and logon_database "sales", it gives "--aqt
    ''' connect,dbs=Prod,user=u1,epwd=&lt;do_enc(pwd, 2) result&gt;,database=sales". The plain
    ''' password is never written out.
    ''' </summary>
    Public Function GetConnectScript() As String
        GetConnectScript = "--aqt connect,dbs=" & dsn_name
        If uid <> "" Then GetConnectScript = GetConnectScript & ",user=" & uid
        If pwd <> "" Then GetConnectScript = GetConnectScript & ",epwd=" & do_enc(pwd, 2)
        If logon_database <> "" Then GetConnectScript = GetConnectScript & ",database=" & logon_database
    End Function
    Public ProfilingIsActive As Boolean = False
    Public ODBCUseNTS As Boolean = False
    Public ODBCUseCat As Boolean = False
End Class
Friend Class AQTDatabases
    Private dbslist As New Collection
    Public ReadOnly Property Databases() As Collection
        Get
            Databases = dbslist
        End Get
    End Property
    Private lastdb As AQTDatabase = Nothing
    Public Sub Add(db As AQTDatabase)
        ' Collection.Add throws if another entry already uses the same key, and in that case
        ' lastdb is not updated.
        dbslist.Add(db, db.key)
        lastdb = db
    End Sub
    ''' <summary>
    ''' Gives the most recently added database, even if it has since been passed to Remove.
    ''' </summary>
    Public Function GetLastDB() As AQTDatabase
        GetLastDB = lastdb
    End Function
    'Look for a DB with "dbname" in either basename or database name
    Public Function GetDBWithName(ByVal dbname As String) As AQTDatabase
        If dbname Is Nothing Then Return Nothing
        ' Trims spaces so padded input still matches the stored names.
        dbname = dbname.Trim
        Try
            'Compare to the basename
            For Each db As AQTDatabase In dbslist
                If StrComp(db.basename, dbname, CompareMethod.Text) = 0 Then
                    Return db
                End If
            Next
            'Compare to the full name
            For Each db As AQTDatabase In dbslist
                If StrComp(db.name, dbname, CompareMethod.Text) = 0 Then
                    Return db
                End If
            Next
            'Lastly, compare to the DSN
            For Each db As AQTDatabase In dbslist
                If StrComp(db.dsn_name, dbname, CompareMethod.Text) = 0 Then
                    Return db
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills a fixed drop-down list, shows each database by its full name and keeps the object in
    ''' the item. AQTDatabase does not override Equals, so selection uses the object reference, and
    ''' nothing is selected if selecteddb is not in the list.
    ''' </summary>
    Public Sub LoadComboBox(cmb As ComboBox, selecteddb As AQTDatabase, Optional OnlyLoadThoseWithMon As Boolean = False)
        cmb.DropDownStyle = ComboBoxStyle.DropDownList
        cmb.Items.Clear()
        Dim cmbitem As ListItemObj
        For Each db As AQTDatabase In dbslist
            ' With the monitor filter on, skips databases whose group has no monitor action,
            ' reading db_group for every entry.
            If OnlyLoadThoseWithMon AndAlso Not db.db_group.actions.has_monitor Then GoTo mycontinue

            cmbitem = New ListItemObj(db.name, db)
            cmb.Items.Add(cmbitem)
            If db.Equals(selecteddb) Then cmb.SelectedItem = cmbitem
mycontinue:
        Next

    End Sub
    ''' <summary>
    ''' Same as LoadComboBox but shows basename and has no monitor filter. Two entries with the same
    ''' basename look the same in the list.
    ''' </summary>
    Public Sub LoadComboBoxB(cmb As ComboBox, selecteddb As AQTDatabase) 'Loads the ComboBox with the name as the basename for use in switchdb
        cmb.DropDownStyle = ComboBoxStyle.DropDownList
        cmb.Items.Clear()
        Dim cmbitem As ListItemObj
        For Each db As AQTDatabase In dbslist
            cmbitem = New ListItemObj(db.basename, db)
            cmb.Items.Add(cmbitem)
            If db.Equals(selecteddb) Then cmb.SelectedItem = cmbitem
        Next

    End Sub
    ''' <summary>
    ''' Returns Nothing when nothing is selected, the item is not a ListItemObj, or the cast fails,
    ''' because the error is caught and db stays Nothing.
    ''' </summary>
    Public Function GetComboItem(ByVal cmb As ComboBox) As AQTDatabase
        Dim li As ListItemObj
        Dim db As AQTDatabase = Nothing
        'Gets the Database for the selected item of the comboBox
        'Return Nothing if nothing selected
        Try
            If cmb.SelectedItem Is Nothing Then Exit Function
            If Not TypeOf cmb.SelectedItem Is ListItemObj Then Exit Function
            li = DirectCast(cmb.SelectedItem, ListItemObj)
            db = DirectCast(li.Data, AQTDatabase)
        Catch ex As Exception
        End Try
        GetComboItem = db
    End Function
    ''' <summary>
    ''' Returns the index of the item holding this database by reference. If there is no match or an
    ''' error occurs it returns 0, which is the same as a match on the first item.
    ''' </summary>
    Public Function GetComboItemForDB(cmb As ComboBox, db As AQTDatabase) As Integer
        Dim li As ListItemObj

        GetComboItemForDB = 0
        Dim cmbitem As Short
        Try
            For cmbitem = 0 To cmb.Items.Count - 1
                If TypeOf cmb.Items(cmbitem) Is ListItemObj Then
                    li = DirectCast(cmb.Items(cmbitem), ListItemObj)
                    If Equals(li.Data, db) Then
                        GetComboItemForDB = cmbitem
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Removes by key, and Collection.Remove throws if that key is not present.
    ''' </summary>
    Public Sub Remove(db As AQTDatabase)
        dbslist.Remove(db.key)
    End Sub
End Class
