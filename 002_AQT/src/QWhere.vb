''' <summary>
''' One condition in the builder's where or having list. It holds a column with an optional
''' function, an operator and one or two values, or plain text in value1 when no column is set. It
''' also holds layout data: bracket counts, the preceding connector (default "AND"), indent level,
''' order and a commented-out flag. GenWhereClause renders only the condition itself; the connector
''' and brackets are not added there. It reads QOpt.keywords_case, so QOpt must be assigned first.
''' CloneIt duplicates a condition under a new Key, and value1U and value2U convert the stored
''' values back according to the column's type.
''' </summary>
Friend Class QWhere
    Public QOpt As QOptions
    Private vtabcol As QTabCol = Nothing
    Public Property tabcol() As QTabCol
        Get
            Return vtabcol
        End Get
        Set(ByVal Value As QTabCol)
            vtabcol = Value
        End Set
    End Property
    Private vfunc As String = ""
    Public Property func() As String
        Get
            Return vfunc
        End Get
        Set(ByVal Value As String)
            vfunc = Value
        End Set
    End Property
    Private vop As String = "="
    Public Property op() As String
        Get
            Return vop
        End Get
        Set(ByVal Value As String)
            vop = Value
        End Set
    End Property
    Private vvalue1 As String = ""
    Public Property value1() As String
        Get
            Return vvalue1
        End Get
        Set(ByVal Value As String)
            vvalue1 = Value
        End Set
    End Property
    Private vvalue2 As String = ""
    Public Property value2() As String
        Get
            Return vvalue2
        End Get
        Set(ByVal Value As String)
            vvalue2 = Value
        End Set
    End Property
    Private vexpression As String = ""
    Public Property expression() As String
        Get
            Return vexpression
        End Get
        Set(ByVal Value As String)
            vexpression = Value
        End Set
    End Property
    Private vwhereorder As Integer = 0
    Public Property whereorder() As Integer
        Get
            Return vwhereorder
        End Get
        Set(ByVal Value As Integer)
            vwhereorder = Value
        End Set
    End Property
    Private vhaving As Boolean = False
    Public Property having() As Boolean
        Get
            Return vhaving
        End Get
        Set(ByVal Value As Boolean)
            vhaving = Value
        End Set
    End Property
    Private vleftbrak As Short = 0
    Public Property leftbrak() As Short
        Get
            Return vleftbrak
        End Get
        Set(ByVal Value As Short)
            vleftbrak = Value
        End Set
    End Property
    Private vrightbrak As Short = 0
    Public Property rightbrak() As Short
        Get
            Return vrightbrak
        End Get
        Set(ByVal Value As Short)
            vrightbrak = Value
        End Set
    End Property
    Private vprevop As String = "AND"
    Public Property prevop() As String
        Get
            Return vprevop
        End Get
        Set(ByVal Value As String)
            vprevop = Value
        End Set
    End Property
    Private vparent As String = ""
    Public Property oparent() As String
        Get
            Return vparent
        End Get
        Set(ByVal Value As String)
            vparent = Value
        End Set
    End Property
    Private vpos As String = ""
    Public Property opos() As String
        Get
            Return vpos
        End Get
        Set(ByVal Value As String)
            vpos = Value
        End Set
    End Property
    Private vopnot As Boolean = False
    Public Property opnot() As Boolean
        Get
            Return vopnot
        End Get
        Set(ByVal Value As Boolean)
            vopnot = Value
        End Set
    End Property
    Private vjoin_clause As Boolean = False
    Public Property join_clause() As Boolean
        Get
            Return vjoin_clause
        End Get
        Set(ByVal Value As Boolean)
            vjoin_clause = Value
        End Set
    End Property
    Private vindentlevel As Integer = 0
    Public Property indentlevel() As Integer
        Get
            Return vindentlevel
        End Get
        Set(ByVal Value As Integer)
            vindentlevel = Value
        End Set
    End Property
    Private vkey As String = GetUniqueId()
    Public ReadOnly Property Key() As String
        Get
            Return vkey
        End Get
    End Property
    Private vCommentedOut As Boolean = False
    Public Property CommentedOut() As Boolean
        Get
            Return vCommentedOut
        End Get
        Set(ByVal Value As Boolean)
            vCommentedOut = Value
        End Set
    End Property
    Private vlbrak As Integer = 0
    Public Property lbrak() As Integer
        Get
            Return vlbrak
        End Get
        Set(ByVal Value As Integer)
            vlbrak = Value
        End Set
    End Property
    Private vrbrak As Integer = 0
    Public Property rbrak() As Integer
        Get
            Return vrbrak
        End Get
        Set(ByVal Value As Integer)
            vrbrak = Value
        End Set
    End Property
    ''' <summary>
    ''' Operator checks test the stored operator vop, not the rewritten op, so a later step still
    ''' sees, for example, "CONTAINS" after op has become "LIKE". Without a column, value1 is
    ''' returned unchanged.
    ''' </summary>
    Friend Function GenWhereClause() As String
        On Error GoTo ErrHandler
        Dim s As String
        If Not vtabcol Is Nothing Then
            Dim colname, value1, op, value3 As String
            op = vop
            colname = vtabcol.formatted_name(vfunc) + " "
            value1 = vvalue1
            ' The quotes and wildcards are added here, so the value is stored as bare text. For
            ' example, "abc" becomes "'%abc%'" with the operator LIKE. An empty value stays empty.
            If StrComp(vop, "CONTAINS", CompareMethod.Text) = 0 Then
                op = "LIKE"
                If value1 <> "" Then value1 = "'%" + value1 + "%'"
            End If
            ' For example, "ab" becomes "'ab%'" with the operator LIKE.
            If StrComp(vop, "STARTS WITH", CompareMethod.Text) = 0 Then
                op = "LIKE"
                If value1 <> "" Then value1 = "'" + value1 + "%'"
            End If
            ' The match on "null" ignores case. "<>" or "!=" becomes "IS NOT", and any other
            ' operator, including "=", becomes "IS".
            If StrComp(vvalue1, "null", CompareMethod.Text) = 0 Then
                If op = "<>" Or op = "!=" Then
                    op = "IS NOT"
                Else
                    op = "IS"
                End If
            End If
            ' EXISTS drops the column, so the text is the operator followed by value1, for example
            ' a subquery.
            If StrComp(vop, "EXISTS", CompareMethod.Text) = 0 Then
                colname = ""
            End If
            ' Negation tests the rewritten operator. "=" becomes "<>",
            ' "IS" becomes "IS NOT", and any other operator gets a "not " prefix, e.g. "not LIKE".
            If vopnot Then
                Select Case UCase(op)
                    Case "="
                        op = "<>"
                    Case "IS"
                        op = "IS NOT"
                    Case Else
                        op = "not " & op
                End Select
            End If
            ' Wraps the list in parentheses unless the trimmed value already starts with "(". For
            ' example, "1,2" becomes "(1,2)". A negated IN still reaches here because the test
            ' uses vop.
            If StrComp(vop, "IN", CompareMethod.Text) = 0 Then
                If strLeft(value1.Trim, 1) <> "(" Then
                    value1 = "(" & value1 & ")"
                End If
            End If

            ' For example, the column "t.a ", the operator "=" and the value "5" give "t.a = 5",
            ' with the operator's letters cased by keywords_case.
            value3 = colname + docase(op, Me.QOpt.keywords_case, False) + " " + value1
            ' The second value is appended only for BETWEEN with a non-empty value2. For example,
            ' "t.a BETWEEN 1 and 9".
            If StrComp(vop, "BETWEEN", CompareMethod.Text) = 0 And Len(vvalue2) > 0 Then
                value3 = value3 & docase(" and ", Me.QOpt.keywords_case, False) & vvalue2
            End If
            s = value3
        Else
            s = vvalue1
        End If
        Return s
' After the error message the function reaches its end without a Return, so it returns Nothing.
ErrHandler:
        err_msg_simple("gen_where_clause", Err.Description, "")
    End Function
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The clone shares the same tabcol and QOpt objects but gets a new Key, so it can sit beside
    ''' the original in a keyed collection.
    ''' </summary>
    Public Function CloneIt() As QWhere
        Dim clone As New QWhere
        With clone
            .QOpt = Me.QOpt
            .vtabcol = Me.vtabcol
            .vfunc = Me.vfunc
            .vop = Me.vop
            .vvalue1 = Me.vvalue1
            .vvalue2 = Me.vvalue2
            .vexpression = Me.vexpression
            .vwhereorder = Me.vwhereorder
            .vhaving = Me.vhaving
            .vleftbrak = Me.vleftbrak
            .vrightbrak = Me.vrightbrak
            .vprevop = Me.vprevop
            .vparent = Me.vparent
            .vpos = Me.vpos
            .vopnot = Me.vopnot
            .vjoin_clause = Me.vjoin_clause
            .vindentlevel = Me.vindentlevel
            .vCommentedOut = Me.vCommentedOut
            .vlbrak = Me.vlbrak
            .vrbrak = Me.vrbrak
            .vkey = GetUniqueId()
        End With
        Return clone
    End Function
    Friend Function value1U(ByVal db As AQTDatabase, Optional ByRef have_removed_char As Boolean = False) As String
        Return unformat_value(db, vvalue1, have_removed_char)
    End Function
    Public Function value2U(ByVal db As AQTDatabase, Optional ByRef have_removed_char As Boolean = False) As String
        Return unformat_value(db, vvalue2, have_removed_char)
    End Function
    ''' <summary>
    ''' The column type comes from tabcol.coltype, or "" when no column is set. Any exception
    ''' returns the stored value unchanged, and have_removed_char is passed through to
    ''' unformat_literal.
    ''' </summary>
    Private Function unformat_value(ByVal db As AQTDatabase, ByVal v As String, ByRef have_removed_char As Boolean) As String
        Try
            Dim t As String = ""
            If Not Me.tabcol Is Nothing Then
                t = Me.tabcol.coltype
            End If
            Return unformat_literal(db, t, v, have_removed_char)
        Catch
            Return v
        End Try

    End Function
End Class
