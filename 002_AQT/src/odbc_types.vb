''' <summary>
''' Plain data holders. ODBC_ColType describes a column data type, including its code, whether it
''' takes length and scale, its literal prefix and whether it came from configuration, and ToString
''' gives it as one line. pk_type holds a table's primary-key description, parsed by FromString from
''' a semicolon-separated line.
''' </summary>
Class ODBC_ColType
    Public Name As String = ""
    Public disp_name As String = ""
    Public dtype As Short = 0
    Public has_length As Boolean = False
    Public has_scale As Boolean = False
    Public literal_prefix As String = ""
    Public from_cfg As Boolean = False
    Public two_length_fields As Boolean = False 'used by netezza which instead of length and scale has char count and byte count

    Public Overrides Function tostring() As String
        Return CStr(dtype) & "=" & Name & " disp=" & disp_name & " len=" & CStr(has_length) & " scale=" & CStr(has_scale) & " literal=" & literal_prefix & " fromcfg=" & set_yn(from_cfg, False)
    End Function
End Class

Class pk_type
    Public Tname As String = ""
    Public dbname As String = ""
    Public cols As String = ""
    Public Sub FromString(ByVal inline As String)
        On Error GoTo pk_read_err
        Dim parmname As String = ""
        Dim parmval As String = ""
        ' For example, "table=T1;db=D;cols=A,B" sets Tname "T1", dbname "D" and cols "A,B".
        ' Unknown names are ignored, and any error is reported through err_msg_simple.
        words_count = splitup_line_simple(inline, ";", 3, words, True, False, False, False, "", False, False, False)
        Dim i As Short
        For i = 1 To words_count
            If inline = "" Then Exit Sub
            split_two(words(i), "=", parmname, parmval, True)
            Select Case parmname
                Case "table"
                    Tname = parmval
                Case "db"
                    dbname = parmval
                Case "cols"
                    cols = parmval
            End Select
        Next
        Exit Sub
pk_read_err:
        err_msg_simple("pk_read_st", Err.Description, "")
    End Sub
End Class
