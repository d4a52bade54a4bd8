''' <summary>
''' One DDL statement of an admin action: its number within the action and its SQL text.
''' </summary>
Friend Class admddlobj
    Private mvarddlno As Short
    Private mvarsql As String = ""

    Public Property [ddlno]() As Short
        Get
            ddlno = mvarddlno
        End Get
        Set(ByVal Value As Short)
            mvarddlno = Value
        End Set
    End Property

    Public Property [sql]() As String
        Get
            sql = mvarsql
        End Get
        Set(ByVal Value As String)
            mvarsql = Value
        End Set
    End Property
End Class
