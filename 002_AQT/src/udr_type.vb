''' <summary>
''' One user-defined relationship (a join rule of the database's .udr file): the two tables, up to
''' MAXCOLS pairs of join columns with their functions and operators, the join type and the rest.
''' ToString gives the file line; udr_code.udr_read_one reads one back.
''' </summary>
Friend Class udr_type
    Public Const MAXCOLS As Short = 100
    Public Const SEP As String = ";"

    Public udralias As String = ""
    Public tabfrom As String = ""
    Public tabto As String = ""
    Public numcols As Short
    Public jtype As String = ""
    Public database As String = ""
    Public isfkjoin As Object = False
    Public Desc As String = ""
    Public ignore_schema As Object = False
    Public joinwhere As String = ""

    Private v_colsfrom(MAXCOLS) As String
    Private v_colsto(MAXCOLS) As String
    Private v_colsfromfunc(MAXCOLS) As String
    Private v_colstofunc(MAXCOLS) As String
    Private v_joinoperator(MAXCOLS) As String

    Public Property colsfrom(ByVal i As Short) As String
        Get
            Return v_colsfrom(i)
        End Get
        Set(ByVal value As String)
            v_colsfrom(i) = value
        End Set
    End Property

    Public Property colsto(ByVal i As Short) As String
        Get
            Return v_colsto(i)
        End Get
        Set(ByVal value As String)
            v_colsto(i) = value
        End Set
    End Property

    ''' <summary>
    ''' Function applied to each from-column (1-based, "" for none). The array itself is returned,
    ''' so setvalues fills it in place.
    ''' </summary>
    Public ReadOnly Property colsfromfunc() As Object
        Get
            Return v_colsfromfunc
        End Get
    End Property

    Public ReadOnly Property colstofunc() As Object
        Get
            Return v_colstofunc
        End Get
    End Property

    ''' <summary>
    ''' Join operator of each column pair ("" means "=").
    ''' </summary>
    Public ReadOnly Property joinoperator() As Object
        Get
            Return v_joinoperator
        End Get
    End Property

    ''' <summary>
    ''' Joins entries 1 to numcols of a per-column array with commas.
    ''' </summary>
    Public Function flatten_array(ByVal a As Object) As Object
        Dim s As String = ""
        Dim i As Short
        Dim arr() As String = a
        For i = 1 To numcols
            If i > 1 Then s = s & ","
            If arr(i) IsNot Nothing Then s = s & add_delim(arr(i), ",")
        Next
        Return s
    End Function

    ''' <summary>
    ''' Splits a comma list (as flatten_array writes it) into a per-column array from entry 1 on;
    ''' the entries after the list are cleared.
    ''' </summary>
    Public Sub setvalues(ByVal s As Object, ByVal a As Object)
        Dim arr() As String = a
        Dim i As Short
        For i = 0 To MAXCOLS
            arr(i) = ""
        Next
        If s Is Nothing OrElse IsDBNull(s) OrElse CStr(s) = "" Then Exit Sub
        splitup_line(CStr(s), ",", True, True)
        Dim n As Short = words_count
        For i = 1 To minI(n, MAXCOLS)
            arr(i) = words(i)
        Next
    End Sub

    Public Sub Clear()
        udralias = "" : tabfrom = "" : tabto = "" : numcols = 0 : jtype = "" : database = ""
        isfkjoin = False : Desc = "" : ignore_schema = False : joinwhere = ""
        setvalues("", v_colsfrom)
        setvalues("", v_colsto)
        setvalues("", v_colsfromfunc)
        setvalues("", v_colstofunc)
        setvalues("", v_joinoperator)
    End Sub

    ''' <summary>
    ''' The file line: alias;from;to;numcols;fromcols;tocols;jtype;database;isfk;desc;ignoreschema;
    ''' fromfuncs;tofuncs;operators;joinwhere. The join condition is last, so it may hold ";".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return udralias & SEP & tabfrom & SEP & tabto & SEP & numcols.ToString & SEP &
            flatten_array(v_colsfrom) & SEP & flatten_array(v_colsto) & SEP & jtype & SEP & database & SEP &
            IIf(CBool(isfkjoin), "1", "0") & SEP & Desc & SEP & IIf(CBool(ignore_schema), "1", "0") & SEP &
            flatten_array(v_colsfromfunc) & SEP & flatten_array(v_colstofunc) & SEP & flatten_array(v_joinoperator) & SEP &
            joinwhere
    End Function

    ''' <summary>
    ''' Reads a line written by ToString. Returns False when the line is not a rule.
    ''' </summary>
    Public Function FromString(ByVal line As String) As Boolean
        Clear()
        If line Is Nothing OrElse line.Trim = "" Then Return False
        Dim parts() As String = line.Split(New String() {SEP}, 15, StringSplitOptions.None)
        If parts.Length < 6 Then Return False
        udralias = parts(0)
        tabfrom = parts(1)
        tabto = parts(2)
        numcols = CShort(Val(parts(3)))
        setvalues(parts(4), v_colsfrom)
        setvalues(parts(5), v_colsto)
        If parts.Length > 6 Then jtype = parts(6)
        If parts.Length > 7 Then database = parts(7)
        If parts.Length > 8 Then isfkjoin = (parts(8) = "1")
        If parts.Length > 9 Then Desc = parts(9)
        If parts.Length > 10 Then ignore_schema = (parts(10) = "1")
        If parts.Length > 11 Then setvalues(parts(11), v_colsfromfunc)
        If parts.Length > 12 Then setvalues(parts(12), v_colstofunc)
        If parts.Length > 13 Then setvalues(parts(13), v_joinoperator)
        If parts.Length > 14 Then joinwhere = parts(14)
        If jtype = "" Then jtype = "Inner"
        Return tabfrom <> "" And tabto <> ""
    End Function
End Class
