' Builds an ODBC connection string from the login form's fields according to the current
' selectiontype, and previews it. GenConnectionString checks required fields with checkfield, sets
' signon_dbs as a name for the connection, and reports through its ByRef arguments whether the
' caller must append credentials and how to prompt. btnshowconn_Click calls it with fresh locals,
' appends the user id with a masked password, and shows the result in a message box.
Partial Friend Class dbaconnect2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns "" when any checkfield call fails, since the result is preset to "" and Exit
    ''' Function skips the final assignment; an unmatched selectiontype also yields "". The "c" case
    ''' raises prompt_type 0 to 1 and "mysql" sets it to 0, while DB2, Oracle and MySQL set
    ''' adduserpwd True and SQL Server sets it only without a trusted connection.
    ''' </summary>
    Public Function GenConnectionString(ByRef prompt_type As Short, ByRef adduserpwd As Boolean) As String

        Dim result As String
        Dim connstring As String = ""
        GenConnectionString = ""

        Select Case selectiontype

            Case "f"  'odbc file dsn  >>>
                connstring = "FILEDSN=" & txtdsndir.Text & "\" & lstdsn.Text & ".dsn"
                ' Credentials go into the string only when both signon_uid and signon_pwd are
                ' nonempty.
                If signon_uid <> "" And signon_pwd <> "" Then connstring = connstring & ";UID=" & signon_uid & ";PWD=" & signon_pwd & ";"
                signon_dbs = txtdbs.Text
                If signon_dbs = "" Then signon_dbs = lstdsn.Text

            Case "c"  'odbc connection string  >>>
                connstring = txtconn.Text
                If prompt_type = 0 Then prompt_type = 1
                signon_dbs = txtdbs.Text
                ' With no database name typed, one is derived from the first ";" segment: the text
                ' inside braces, cut before any "(", with a leading "dsn=" removed, falling back
                ' to "Connection".
                If signon_dbs = "" Then
                    result = text_before(connstring, ";")
                    signon_dbs = text_between(result, "{", "}")
                    signon_dbs = text_before(signon_dbs, "(")
                    ' Mid is 1-based, so starting at 5 drops the four characters of "dsn=".
                    If signon_dbs.StartsWith("dsn=", System.StringComparison.OrdinalIgnoreCase) Then signon_dbs = Mid(signon_dbs, 5)
                    If signon_dbs = "" Then signon_dbs = "Connection"
                End If

            Case "a"  'access  >>>
                connstring = txtconnacc.Text
                signon_dbs = file_fname(txtacc.Text)

            Case "db2"  'DB2 >>>

                ' An alias replaces the HOSTNAME, PORT and DATABASE keywords, so those fields are
                ' required only when the alias is blank.
                If txtdb2alias.Text = "" Then
                    If Not checkfield(txtdbs, "Database") Then Exit Function
                    If Not checkfield(txtdb2host, "Machine Name") Then Exit Function
                    If Not checkfield(txtdb2port, "Port") Then Exit Function
                    If Not checkfield(txtdb2db, "Database") Then Exit Function
                    connstring = "Driver={" & cmbdb2.Text & "};" & "HOSTNAME=" & txtdb2host.Text & ";PORT=" & txtdb2port.Text & ";DATABASE=" & txtdb2db.Text & ";PROTOCOL=TCPIP;"
                Else
                    connstring = "Driver={" & cmbdb2.Text & "};" & "DBALIAS=" & txtdb2alias.Text & ";"
                End If
                If Not checkfield(txtuser, "Userid") Then Exit Function
                If Not checkfield(txtpwd, "Password") Then Exit Function

                adduserpwd = True

            Case "o"  'Oracle  >>>

                Dim oracledriver = cmbora.Text
                ' A driver name containing "microsoft" in any case takes the ServerName keyword;
                ' any other takes DBQ.
                Dim keyword = If(oracledriver.ToLower.Contains("microsoft"), "ServerName", "DBQ")
                If Not checkfield(txtdbs, "Database") Then Exit Function
                connstring = "Driver={" & oracledriver & "};" & keyword & "="
                ' A TNS entry wins; otherwise the template is filled, e.g. host db1, port 1521,
                ' service orcl gives "DBQ=db1:1521/orcl;".
                If txtoratns.Text <> "" Then
                    connstring = connstring & txtoratns.Text & ";"
                Else
                    If Not checkfield(txtorahost, "Machine Name") Then Exit Function
                    If Not checkfield(txtoraport, "Port") Then Exit Function
                    If Not checkfield(txtoraserv, "Service") Then Exit Function
                    connstring = connstring & "[h]:[p]/[s];"
                    connstring = Replace(connstring, "[h]", txtorahost.Text)
                    connstring = Replace(connstring, "[p]", txtoraport.Text)
                    connstring = Replace(connstring, "[s]", txtoraserv.Text)
                End If
                If Not checkfield(txtuser, "Userid") Then Exit Function
                If Not checkfield(txtpwd, "Password") Then Exit Function

                adduserpwd = True

            Case "sql"  'SQL Server  >>>

                If Not checkfield(txtdbs, "Database") Then Exit Function
                If Not checkfield(txtsqlmach, "Machine Name") Then Exit Function
                ' DATABASE is added only when txtsqldbs is filled, and both endings close with ";"
                ' so an appended UID follows a separator.
                connstring = "Driver={" & cmbsqlserver.Text & "}" & ";SERVER=" & txtsqlmach.Text & IIf(txtsqldbs.Text <> "", ";DATABASE=" & txtsqldbs.Text, "") & IIf(chksqltrust.Checked, ";TRUSTED_CONNECTION=YES;", ";")
                adduserpwd = Not (chksqltrust.Checked)

            Case "mysql"  'MySQL  >>>
                If Not checkfield(txtdbs, "Database") Then Exit Function
                If Not checkfield(txtmysqlhost, "Machine Name") Then Exit Function
                connstring = "Driver={" & cmbmysql.Text & "}" & ";SERVER=" & txtmysqlhost.Text & IIf(txtsqldbs.Text <> "", ";DATABASE=" & txtsqldbs.Text, "") & IIf(txtmysqlport.Text <> "", ";PORT=" & txtmysqlport.Text, "") & ";OPTION=3;"
                adduserpwd = Not (chksqltrust.Checked)
                prompt_type = 0   'do not include dbs attribute - SQE bug 11/11/14
                adduserpwd = True   'should have uid and pwd for my sql

        End Select

        GenConnectionString = connstring

    End Function

    Private Sub btnshowconn_Click(sender As Object, e As EventArgs) Handles btnshowconn.Click
        ' The ByRef outputs land in these locals and are not used after the call.
        Dim dbs_win_type As Short = 0, adduserpwd As Boolean = False
        Dim connstring = GenConnectionString(dbs_win_type, adduserpwd)
        If connstring <> "" Then
            ' UID and a masked password are added only when both boxes are filled, relying on the
            ' string already ending in ";".
            If txtuser.Text <> "" And txtpwd.Text <> "" Then connstring = connstring & "UID=" & txtuser.Text & ";PWD=******;"
            ' For MySQL the preview shows PASSWORD in place of PWD.
            If selectiontype = "mysql" Then connstring = Replace(connstring, ";PWD=", ";PASSWORD=")
            msg_box(connstring, Me, "Connection String", True)
        End If
    End Sub

End Class
