''' <summary>
''' Holds one column's name, type and description plus two flags, all defaulted to empty or False.
''' </summary>
Friend Class sqlcolumn_type
    Public colname As String
    Public coltype As String
    Public coldesc As String
    Public pkcol As Boolean
    Public insql As Boolean

    Public Sub New()
        Me.colname = ""
        Me.coltype = ""
        Me.coldesc = ""
        Me.pkcol = False
        Me.insql = False
    End Sub
End Class
