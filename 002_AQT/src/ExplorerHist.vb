''' <summary>
''' Records one explorer history entry: a tree node, data, row count, column definition, caption,
''' menu item, query number, creator and image. Its read-only itemkey is set once, at construction,
''' from the milliseconds elapsed since midnight.
''' </summary>
Friend Class ExplorerHist
    Public nd As TreeNode
    Public Data As String = ""
    Public numrows As Integer = 0
    Public coldef As String = ""
    Public Caption As String = ""
    Public menu2_item As Short = 0
    Public queryno As Short = 0                                     'the query that was ran
    Public creator As String = ""
    Public creator_id As String = ""
    Public image As String = ""
    Public ReadOnly itemkey As String
    Public Sub New()
        itemkey = Now.TimeOfDay.TotalMilliseconds.ToString
        nd = Nothing
    End Sub
End Class
