''' <summary>
''' Holds four grid display settings as strings, each defaulting to empty.
''' </summary>
Public Class aqtGridOptions
    Public ShowGroupBy As String = ""
    Public ShowRowNumbers As String = ""
    Public VarHeight As String = ""
    Public ShowTotals As String = ""
End Class
