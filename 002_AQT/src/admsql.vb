''' <summary>
''' Stores several SQL-related strings for one object as plain properties with no logic: the main
''' statement, DDL text, redefinition text, a title, a generated value and a GenIf string. Each
''' property reads and writes its own private field. Only GenIf starts as an empty string, so the
''' others are Nothing until set. Nothing here runs or checks the SQL.
''' </summary>
Friend Class admsql
    Private mvarSQL As String
    Private mvarsqlddl As String
    Private mvarsqlredef As String
    Private mvargenned_value As String
    Private mvartitle As String

    Dim mvarGenIf As String = ""

    Public Property title As String
        Get
            title = mvartitle
        End Get
        Set(value As String)
            mvartitle = value
        End Set
    End Property

    Public Property genned_value As String
        Get
            genned_value = mvargenned_value
        End Get
        Set(value As String)
            mvargenned_value = value
        End Set
    End Property

    Public Property sqlredef As String
        Get
            sqlredef = mvarsqlredef
        End Get
        Set(value As String)
            mvarsqlredef = value
        End Set
    End Property

    Public Property sqlddl As String
        Get
            sqlddl = mvarsqlddl
        End Get
        Set(value As String)
            mvarsqlddl = value
        End Set
    End Property

    Public Property sql As String
        Get
            sql = mvarSQL
        End Get
        Set(value As String)
            mvarSQL = value
        End Set
    End Property

    Public Property GenIf As String
        Get
            Return mvarGenIf
        End Get
        Set(value As String)
            mvarGenIf = value
        End Set
    End Property
End Class
