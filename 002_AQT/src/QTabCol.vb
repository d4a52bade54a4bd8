''' <summary>
''' Holds one column of a table placed in the query builder: its name, type, length and scale, an
''' optional alias, and flags for whether it is in the select list, in a where condition or part of
''' the primary key. Assigning Tab also copies that table's QOpt, so Tab must be set before
''' formatted_name or coltypefull is used. formatted_name builds the SQL reference that
''' QWhere.GenWhereClause puts in front of the operator. QueryCol goes through the builder's QCols
''' to find the query column that wraps this column.
''' </summary>
Friend Class QTabCol
    Private vtab As QTab = Nothing
    Public Property Tab() As QTab
        Get
            Return vtab
        End Get
        Set(ByVal value As QTab)
            vtab = value
            ' Reads value.QOpt, so assigning Nothing to Tab throws here.
            QOpt = value.QOpt
        End Set
    End Property
    Private vcolname As String = ""
    Public Property Colname() As String
        Get
            Return vcolname
        End Get
        Set(ByVal Value As String)
            vcolname = Value
        End Set
    End Property
    Private vinwhere As Boolean = False
    Public Property InWhere() As Boolean
        Get
            Return vinwhere
        End Get
        Set(ByVal Value As Boolean)
            vinwhere = Value
        End Set
    End Property
    ''' <summary>
    ''' The Integer literal 0 is converted implicitly, so the initial type code is the string "0",
    ''' not an empty string.
    ''' </summary>
    Private vcoltype As String = 0
    Public Property coltype() As String
        Get
            Return vcoltype
        End Get
        Set(ByVal Value As String)
            vcoltype = Value
        End Set
    End Property
    Private vcollen As Integer = 0
    Public Property collen() As Integer
        Get
            Return vcollen
        End Get
        Set(ByVal Value As Integer)
            vcollen = Value
        End Set
    End Property
    Private vscale As Short = 0
    Public Property scale() As Short
        Get
            Return vscale
        End Get
        Set(ByVal Value As Short)
            vscale = Value
        End Set
    End Property

    Public ReadOnly Property coltypefull() As String
        Get
            ' Dereferences vtab.db, so Tab must be set before this is read. Combines the type,
            ' length and scale through format_col_type_new for the table's database.
            Return format_col_type_new(vtab.db, vcoltype, vcollen, vscale)
        End Get
    End Property
    Private vcoldesc As String = ""
    Public Property coldesc() As String
        Get
            Return vcoldesc
        End Get
        Set(ByVal Value As String)
            vcoldesc = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigned once per instance from GetUniqueId. There is no setter, so the key never changes.
    ''' </summary>
    Private vkey As String = GetUniqueId()
    Public ReadOnly Property key() As String
        Get
            Return vkey
        End Get
    End Property
    Friend intab As Boolean
    Private vinsql As Boolean = False
    Public Property insql() As Boolean
        Get
            Return vinsql
        End Get
        Set(ByVal Value As Boolean)
            vinsql = Value
        End Set
    End Property
    Private vpkcol As Boolean = False
    Public Property pkcol() As Boolean
        Get
            Return vpkcol
        End Get
        Set(ByVal Value As Boolean)
            vpkcol = Value
        End Set
    End Property
    Private vcolno As Short
    Public Property colno() As Short
        Get
            Return vcolno
        End Get
        Set(ByVal Value As Short)
            vcolno = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds a Label even though the property is named txtbox.
    ''' </summary>
    Private vtextbox As Windows.Forms.Label = Nothing
    Public Property txtbox() As Windows.Forms.Label
        Get
            Return vtextbox
        End Get
        Set(ByVal Value As Windows.Forms.Label)
            vtextbox = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the alias, marked as qualified, only when one is set and the builder is a WITH query.
    ''' Otherwise it uses the column name. Formats the name for the database and applies the
    ''' column-name case option. It then prefixes the table's correlation name or, when QualCol is
    ''' on, there is no correlation and numtabs exceeds 1, the quoted table name. Returns "" when
    ''' Tab is not set.
    ''' </summary>
    Public Function formatted_name() As String
        Dim s As String = ""
        Try
            Dim colname As String
            Dim tabname As String
            Dim qualified As Boolean = False
            Dim n As String
            ' A Nothing alias compares equal to "" in VB, so an unset alias falls through to the
            ' column name.
            If Me.AliasName <> "" And qb.IsWith Then
                n = Me.AliasName
                qualified = True
            Else
                n = vcolname
            End If
            If Not vtab Is Nothing Then
                Dim db As AQTDatabase = vtab.db
                colname = docase(format_col_name(db, n, qualified, False), Me.QOpt.colnames_case, False)
                tabname = vtab.Correl_formatted()
                If QOpt.QualCol Then
                    If Len(tabname) = 0 And numtabs > 1 Then
                        tabname = vtab.tabname_quoted
                    End If
                End If
                If Len(tabname) > 0 Then
                    If db.aqt_type = "O" Then
                        ' For an "O" database, a "@" suffix on the table name moves after the
                        ' column. For example, with tabname "emp@lnk", i is 4, the column gets
                        ' "@lnk" and tabname becomes "emp", giving "emp.ename@lnk".
                        Dim i As Short = InStr(tabname, "@")
                        If i > 0 Then
                            colname = colname & Mid(tabname, i)
                            tabname = strLeft(tabname, i - 1)
                        End If
                    End If
                    s = tabname + "." + colname
                Else
                    s = colname
                End If
            End If
        Catch ex As Exception
            ' Errors are only logged, and whatever s holds at that point (usually "") is returned.
            err_msg_debug("QTabCol>formatted_name", Err.Description, "")
        End Try
        Return s
    End Function
    ''' <summary>
    ''' A non-empty func is merged with the formatted name through replace_colon. An empty func
    ''' returns the plain formatted name.
    ''' </summary>
    Public Function formatted_name(ByVal func As String) As String
        Dim s As String = ""
        Dim t As String = formatted_name()
        If Len(func) > 0 Then
            s = replace_colon(func, t)
        Else
            s = t
        End If
        Return s
    End Function
    Private vdisplayname As String = ""
    Public Property DisplayName() As String
        Get
            Return vdisplayname
        End Get
        Set(ByVal Value As String)
            vdisplayname = Value
        End Set
    End Property
    Private vdisplayfunc As String = ""
    Public Property DisplayFunc() As String
        Get
            Return vdisplayfunc
        End Get
        Set(ByVal Value As String)
            vdisplayfunc = Value

        End Set
    End Property
    Private vHiddenCol As Boolean = False
    Public Property HiddenCol() As Boolean
        Get
            Return vHiddenCol
        End Get
        Set(ByVal Value As Boolean)
            vHiddenCol = Value
        End Set
    End Property
    Private vColNoExclHidden As Short
    Public Property ColNoExclHidden() As Short
        Get
            Return vColNoExclHidden
        End Get
        Set(ByVal Value As Short)
            vColNoExclHidden = Value
        End Set
    End Property
    Public QOpt As QOptions = Nothing
    Private valias As String
    Public Property AliasName As String
        Get
            Return valias
        End Get
        Set(value As String)
            valias = value
        End Set
    End Property
    ''' <summary>
    ''' Searched only when insql is set. Returns the first QCol whose TabCol is this instance, or
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property QueryCol As QCol
        Get
            Dim s As QCol = Nothing
            If vinsql Then
                For Each q As QCol In qb.QCols
                    ' QTabCol does not override Equals, so this is a reference comparison.
                    If Equals(q.TabCol, Me) Then
                        s = q
                        Exit For
                    End If
                Next
            End If
            Return s
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return vcolname
    End Function
    Private qb As aqtQB
    ''' <summary>
    ''' The builder is kept for formatted_name, which checks IsWith, and for QueryCol, which
    ''' searches its QCols.
    ''' </summary>
    Public Sub New(inqb As aqtQB)
        MyBase.New()
        qb = inqb
    End Sub

End Class
