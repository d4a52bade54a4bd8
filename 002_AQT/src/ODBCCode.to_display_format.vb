Partial Module ODBCCode
    ''' <summary>
    ''' The companion of do_disp_nondisp: dates, times and timestamps in the database's own format
    ''' are written in the display format (as the row editor does when it switches mode),
    ''' True/False become 1/0 and the null text becomes NULL.
    ''' </summary>
    Public Function do_nondisp_disp(ByVal s As Object, ByVal dtype As Object, ByVal dlen As Double, ByVal db As AQTDatabase) As Object
        Dim v As String
        If s Is Nothing OrElse IsDBNull(s) Then Return s
        v = CStr(s)
        If v = "?" Then Return v
        If v = opt.null_display(db) Then Return "NULL"
        Dim date_dud As Boolean
        Dim t As Short = CShort(Val(CStr(dtype)))
        Dim l As Integer = CInt(dlen)
        Select Case t
            Case SQL_DATE
                Dim ddt As New Database.date_type
                Return format_date_change(v, db.dformat, False, date_dud, ddt, db)
            Case SQL_TIME
                Dim ttt As New Database.time_type
                Return format_time_change(v, db.tformat, False, date_dud, ttt, db)
            Case SQL_TIMESTAMP
                Return format_timestamp_change(v, db.dformat, db.tformat, opt.date_format(db), opt.time_format(db), False, l, db.showts = "A", db)
            Case SQL_BIT
                Select Case LCase(v)
                    Case "false"
                        Return "0"
                    Case "true"
                        Return "1"
                End Select
        End Select
        Return v
    End Function
End Module
