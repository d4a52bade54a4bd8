Partial Module sysadmin
    ' Separators of a sub-object grid written as text (grid_export_xg): FIELDSEP between the
    ' columns of a row, ENTRYSEP after each row.
    Public Const FIELDSEP As String = ChrW(3)
    Public Const ENTRYSEP As String = ChrW(4)
End Module
