Partial Class admquery
    ''' <summary>
    ''' Parameter text i (1 to 4), as Parms(i).
    ''' </summary>
    Public Function Item(ByVal i As Short) As String
        Return Parms(i)
    End Function

    ''' <summary>
    ''' The query's SQL for the database, as get_sql gives it.
    ''' </summary>
    Public Function sql(ByVal db As AQTDatabase, ByVal dbg As AQTDBGroup, ByVal show_def_query As Boolean) As String
        Return get_sql(db, dbg, show_def_query)
    End Function
End Class
