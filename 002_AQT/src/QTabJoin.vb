''' <summary>
''' Describes joins between query tables. QTabJoin records one relationship: the related table, the
''' foreign key name, the update and delete rules, the join type and source, and an ordered set of
''' QTabJoinCol pairs. Each pair links a column to its related column with an operator (default "=")
''' and an optional function on each side. The related table is stored as a schema and a name, and
''' get_tabname and split_tabname rebuild or split the full name using the database given to the
''' constructor. get_collist turns the pairs into a comma-separated list for either side of the
''' join.
''' </summary>
Friend Class QTabJoins
    Dim Cols As Collection
    Dim v_pk_dbname As String
    Dim v_pk_schema As String
    Dim v_pk_tabname As String
    Dim v_pk_name As String
    Dim v_pk_fullname As String
    Dim v_fk_dbname As String
    Dim v_fk_schema As String
    Dim v_fk_tabname As String
    Dim v_fk_name As String
    Dim v_fk_fullname As String
    Dim v_upd_rule As String
    Dim v_del_rule As String
    Dim v_numcols As Short
    Dim v_f_kname As String

    Public Sub New()

    End Sub
    Public Sub AddJoinCol(pk_colname As String, fk_colname As String)
    End Sub
End Class

Friend Class QTabJoin
    Public JoinCols As Microsoft.VisualBasic.Collection
    Private v_tab As QTab
    Private v_db As AQTDatabase
    Private v_dbname As String
    Private v_schema As String
    Private v_tname As String
    Private v_tabname As String
    Private v_upd_rule As String
    Private v_del_rule As String
    Private v_fkey_name As String
    Private v_join_type As String
    Private v_join_source As String
    Private v_Desc As String
    Private v_joinwhere As String
    Private v_isfkjoin As Boolean
    Private v_udralias As String

    ''' <summary>
    ''' Each pair gets a fresh key from the QTabJoinCol constructor, so adding the same pair twice
    ''' does not collide. Pairs keep their insertion order, which lets the two lists from
    ''' get_collist line up position by position.
    ''' </summary>
    Public Sub AddJoinCol(ByVal colname As String, ByVal related_colname As String)
        Dim ajoincol As New QTabJoinCol
        ajoincol.colname = colname
        ajoincol.rel_colname = related_colname
        JoinCols.Add(ajoincol, ajoincol.key)
    End Sub
    Public Property tab() As QTab
        Get
            Return v_tab
        End Get
        Set(ByVal Value As QTab)
            v_tab = Value

        End Set
    End Property
    Public Property rel_dbname() As String
        Get
            Return v_dbname
        End Get
        Set(ByVal Value As String)
            v_dbname = Value
        End Set
    End Property
    Public Property rel_schema() As String
        Get
            Return v_schema
        End Get
        Set(ByVal Value As String)
            v_schema = Value
        End Set
    End Property
    Public Property rel_tname() As String
        Get
            Return v_tname
        End Get
        Set(ByVal Value As String)
            v_tname = Value
        End Set
    End Property
    ''' <summary>
    ''' Get rebuilds the unquoted name from v_schema and v_tname. Set passes the given name,
    ''' v_schema and v_tname to split_tabname. rel_dbname and v_tabname play no part in this
    ''' property.
    ''' </summary>
    Public Property rel_tabname() As String
        Get
            Return get_tabname(v_db, v_schema, v_tname, False, "", False, False, "")
        End Get
        Set(ByVal Value As String)
            split_tabname(v_db, Value, v_schema, v_tname, False, "", "")
        End Set
    End Property
    ''' <summary>
    ''' Same as the rel_tabname getter except that the quoting flag is passed as True, so it uses
    ''' the database stored by the constructor.
    ''' </summary>
    Public ReadOnly Property rel_tabname_quoted(ByVal db As AQTDatabase) As String
        Get
            Return get_tabname(v_db, v_schema, v_tname, True, "", False, False, "")
        End Get
    End Property
    ''' <summary>
    ''' Built exactly like the rel_tabname getter, so both return the same text.
    ''' </summary>
    Public ReadOnly Property fullname() As String
        Get
            Return get_tabname(v_db, v_schema, v_tname, False, "", False, False, "")
        End Get
    End Property

    Public Property upd_rule() As String
        Get
            Return v_upd_rule
        End Get
        Set(ByVal Value As String)
            v_upd_rule = Value
        End Set
    End Property
    Public Property del_rule() As String
        Get
            Return v_del_rule
        End Get
        Set(ByVal Value As String)
            v_del_rule = Value
        End Set
    End Property
    ''' <summary>
    ''' Counts JoinCols directly, so it always matches the number of AddJoinCol calls made on this
    ''' instance.
    ''' </summary>
    Public ReadOnly Property numcols() As Short
        Get
            Return JoinCols.Count
        End Get
    End Property
    Public Property f_kname() As String
        Get
            Return v_fkey_name
        End Get
        Set(ByVal Value As String)
            v_fkey_name = Value
        End Set
    End Property
    Public Property join_type() As String
        Get
            Return v_join_type
        End Get
        Set(ByVal Value As String)
            v_join_type = Value
        End Set
    End Property
    Public Property join_source() As String
        Get
            Return v_join_source
        End Get
        Set(ByVal Value As String)
            v_join_source = Value
        End Set
    End Property
    Public Property Desc() As String
        Get
            Return v_Desc
        End Get
        Set(ByVal Value As String)
            v_Desc = Value
        End Set
    End Property
    Public Property joinwhere() As String
        Get
            Return v_joinwhere
        End Get
        Set(ByVal Value As String)
            v_joinwhere = Value
        End Set
    End Property
    Public Property isfkjoin() As Boolean
        Get
            Return v_isfkjoin
        End Get
        Set(ByVal Value As Boolean)
            v_isfkjoin = Value
        End Set
    End Property
    ''' <summary>
    ''' Shows the related table's name wherever a join is displayed as text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return rel_tabname
    End Function
    Public Property udralias() As String
        Get
            Return v_udralias
        End Get
        Set(ByVal Value As String)
            v_udralias = Value
        End Set
    End Property
    ''' <summary>
    ''' For pairs (a, x) and (b, y), colfrom True gives "a, b" and False gives "x, y". With no pairs
    ''' the result is "".
    ''' </summary>
    Public Function get_collist(ByVal colfrom As Boolean) As String
        Dim s As String = ""
        For Each j As QTabJoinCol In JoinCols
            If Len(s) > 0 Then s = s & ", "
            If colfrom Then
                s = s & j.colname
            Else
                s = s & j.rel_colname
            End If

        Next
        Return s
    End Function
    ''' <summary>
    ''' Stores db for all later name building and creates JoinCols so AddJoinCol works at once. The
    ''' string fields set here start as "", while join_type, join_source, Desc and joinwhere are not
    ''' set and start as Nothing.
    ''' </summary>
    Public Sub New(ByVal db As AQTDatabase)
        MyBase.New()
        v_db = db
        v_dbname = ""
        v_schema = ""
        v_tabname = ""
        v_fkey_name = ""
        v_upd_rule = ""
        v_del_rule = ""
        v_tname = ""
        v_udralias = ""
        JoinCols = New Microsoft.VisualBasic.Collection

    End Sub
End Class

''' <summary>
''' One column pair of a join. joinop defaults to "=", and func and relfunc default to "".
''' </summary>
Friend Class QTabJoinCol
    Dim v_colname As String = ""
    Dim v_rel_colname As String = ""
    Dim v_key As String
    Dim v_joinop As String = "="
    Public Property colname() As String
        Get
            Return v_colname
        End Get
        Set(ByVal Value As String)
            v_colname = Value
        End Set
    End Property
    Public Property rel_colname() As String
        Get
            Return v_rel_colname
        End Get
        Set(ByVal Value As String)
            v_rel_colname = Value
        End Set
    End Property
    Public ReadOnly Property key() As String
        Get
            Return v_key
        End Get
    End Property

    Public Property joinop() As String
        Get
            Return v_joinop
        End Get
        Set(ByVal Value As String)
            v_joinop = Value
        End Set
    End Property
    Private v_func As String = ""
    Public Property func() As String
        Get
            Return v_func
        End Get
        Set(ByVal Value As String)
            v_func = Value
        End Set
    End Property
    Private v_relfunc As String = ""
    Public Property relfunc() As String
        Get
            Return v_relfunc
        End Get
        Set(ByVal Value As String)
            v_relfunc = Value
        End Set
    End Property
    ''' <summary>
    ''' The key generated here is the Collection key used by QTabJoin.AddJoinCol.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        v_key = GetUniqueId()
    End Sub
End Class
