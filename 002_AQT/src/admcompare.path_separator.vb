Partial Class admcompare
    ''' <summary>
    ''' A one-character backslash string, the Windows directory separator.
    ''' </summary>
    Private Const PATH_SEP As String = "\"
End Class
