''' <summary>
''' Describes a relation between a referenced (pk_) and a referencing (fk_) table, with names,
''' update and delete rules, and its column pairs in cols. The pklist and fklist properties join the
''' pair names with ", " in collection order, for example "a, b". They return an empty string when
''' cols is empty, and cols must hold only fkcolobj items for the loop casts to succeed.
''' </summary>
Friend Class fkobj
  Public pk_dbname As String = ""
  Public pk_schema As String = ""
  Public pk_tabname As String = ""
  Public pk_name As String = ""
  Public pk_fullname As String = ""

  Public fk_dbname As String = ""
  Public fk_schema As String = ""
  Public fk_tabname As String = ""
  Public fk_name As String = ""
  Public fk_fullname As String = ""

  Public upd_rule As String = ""
  Public del_rule As String = ""

  Public f_kname As String = ""

  Public cols As New Collection()

  ReadOnly Property pklist() As String
    Get
      Dim str As String = ""
      For Each c As fkcolobj In cols
        If Len(str) > 0 Then str += ", "
        str += c.pk_colname
      Next
      Return str
    End Get
  End Property

  ReadOnly Property fklist() As String
    Get
      Dim str As String = ""
      For Each c As fkcolobj In cols
        If Len(str) > 0 Then str += ", "
        str += c.fk_colname
      Next
      Return str
    End Get
  End Property

End Class
