''' <summary>
''' Holds one pair of matching column names, one per side of a key relation.
''' </summary>
Friend Class fkcolobj
  Public pk_colname As String = ""
  Public fk_colname As String = ""

End Class
