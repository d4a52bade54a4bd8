''' <summary>
''' Reading the user-defined relationships file of a database (db.udr_filename), one rule a line
''' as udr_type.ToString writes it.
''' </summary>
Friend Class udr_code

    ''' <summary>
    ''' Opens the file for reading and returns its file number, or 0 when there is no file.
    ''' </summary>
    Public Shared Function udr_open(ByVal db As AQTDatabase) As Short
        Try
            If db Is Nothing OrElse db.udr_filename = "" Then Return 0
            If Not fileexists(db.udr_filename, False) Then Return 0
            Dim h As Short = FreeFile()
            FileOpen(h, db.udr_filename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
            Return h
        Catch ex As Exception
            err_msg_simple("udr_open", ex.Message, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reads the next rule into u. Returns True when there are no more rules (and closes the
    ''' file), False when u holds a rule.
    ''' </summary>
    Public Shared Function udr_read_one(ByVal db As AQTDatabase, ByVal h As Short, ByVal u As udr_type) As Boolean
        If h = 0 Then Return True
        Try
            Do While Not EOF(h)
                Dim line As String = LineInput(h)
                If u.FromString(line) Then Return False
            Loop
        Catch ex As Exception
            err_msg_simple("udr_read_one", ex.Message, "")
        End Try
        Try
            FileClose(h)
        Catch
        End Try
        Return True
    End Function

    ''' <summary>
    ''' True when the table tabname is one side of the rule. un_reversed is True when it is the
    ''' "from" side. With ignore_schema only the table parts of the names are compared.
    ''' </summary>
    Public Shared Function udr_check_match(ByVal db As AQTDatabase, ByVal tabname As String, ByVal u As udr_type,
                                           ByRef un_reversed As Boolean, ByVal tabfrom As String, ByVal tabto As String) As Boolean
        un_reversed = False
        If same_table(db, tabname, tabfrom, CBool(u.ignore_schema)) Then
            un_reversed = True
            Return True
        End If
        If same_table(db, tabname, tabto, CBool(u.ignore_schema)) Then
            Return True
        End If
        Return False
    End Function

    Private Shared Function same_table(ByVal db As AQTDatabase, ByVal t1 As String, ByVal t2 As String, ByVal ignore_schema As Boolean) As Boolean
        Dim c1 As String = "", n1 As String = "", c2 As String = "", n2 As String = ""
        If t1 Is Nothing Or t2 Is Nothing Then Return False
        split_tabname(db, t1, c1, n1)
        split_tabname(db, t2, c2, n2)
        If LCase(n1) <> LCase(n2) Then Return False
        If ignore_schema Then Return True
        Return LCase(c1) = LCase(c2) Or c1 = "" Or c2 = ""
    End Function

    ''' <summary>
    ''' True when joins already holds a join to the same table on the same column pairs.
    ''' </summary>
    Public Shared Function join_already_in_table(ByVal db As AQTDatabase, ByVal joins As Collection, ByVal jn As QTabJoin) As Boolean
        For Each j As QTabJoin In joins
            If LCase(j.rel_tabname) = LCase(jn.rel_tabname) AndAlso
               LCase(j.get_collist(True)) = LCase(jn.get_collist(True)) AndAlso
               LCase(j.get_collist(False)) = LCase(jn.get_collist(False)) Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
