' Holds one cell-highlight rule: column, operator, comparison value and back and fore colours.
' ToString writes the rule as key=value; pairs and FromString reads them back, with repldelim and
' repldelim2 escaping a value that would break that format. HighlightCell and HighlightOneCell
' test a grid cell's display text with MatchesVal and recolour the cell on a match. colindex
' starts at -1, which disables highlighting, and neither the string round trip nor the constructor
' sets it.
Option Strict Off
Option Explicit On

Imports Xceed.Grid
Imports Xceed.Grid.Persistence
Imports Syncfusion.Windows.Forms
Imports Microsoft.Win32
Imports System
Imports Xceed.Editors
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.XlsIO
Imports Syncfusion.Drawing
Imports Syncfusion.WinForms.Input
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.WinForms.DataGrid
Imports Syncfusion.WinForms.DataGrid.Enums
Friend Class aqtcellhigh
    Public colname As String = ""
    Public colindex As Short = -1
    Public colvalue As String = ""
    Public colop As String = ""
    Public isnumeric As Boolean = False
    Public highlight_color_back As Color = Color.Yellow
    Public highlight_color_fore As Color = Color.Black
    ''' <summary>
    ''' In numeric mode both sides go through Val, so text with no leading number counts as 0. For
    ''' example, colvalue "10" with op "&gt;" matches "12.5". StartsWith and Contains always compare
    ''' as text, ignoring case, and an unknown operator returns False.
    ''' </summary>
    Private Function MatchesVal(ByVal inval As String) As Boolean
        If Me.isnumeric = True Then
            Dim vinval As Double = Val(inval)
            Dim vcolvalue As Double = Val(Me.colvalue)
            Select Case Me.colop
                Case "="
                    Return vinval = vcolvalue
                Case "<>"
                    Return vinval <> vcolvalue
                Case ">"
                    Return vinval > vcolvalue
                Case "<"
                    Return vinval < vcolvalue
                Case ">="
                    Return vinval >= vcolvalue
                Case "<="
                    Return vinval <= vcolvalue
                Case "StartsWith"
                    Return inval.ToLower.StartsWith(Me.colvalue.ToLower)
                Case "Contains"
                    Return (InStr(inval, Me.colvalue, CompareMethod.Text) > 0)
            End Select
        Else
            ' Only "=" forces a case-insensitive comparison; the other operators use VB string
            ' operators, which follow the Option Compare setting.
            Select Case Me.colop
                Case "="
                    Return (StrComp(inval, Me.colvalue, CompareMethod.Text) = 0)
                Case "<>"
                    Return inval <> Me.colvalue
                Case ">"
                    Return inval > Me.colvalue
                Case "<"
                    Return inval < Me.colvalue
                Case ">="
                    Return inval >= Me.colvalue
                Case "<="
                    Return inval <= Me.colvalue
                Case "StartsWith"
                    Return inval.ToLower.StartsWith(Me.colvalue.ToLower)
                Case "Contains"
                    Return (InStr(inval, Me.colvalue, CompareMethod.Text) > 0)
            End Select
        End If
        Return False
    End Function
    ''' <summary>
    ''' Empty elements are skipped, such as the one after ToString's trailing ';' when split on ';'.
    ''' Unknown keys are ignored, and isnumeric and colindex are left unchanged.
    ''' </summary>
    Sub FromString(ByVal vals() As String)
        Dim v0 As String = ""
        Dim v1 As String = ""
        For Each vs In vals
            If vs = "" Then
                Continue For
            End If
            Call ModString.split_two(vs, "=", v0, v1, True)
            Select Case v0
                Case "colname"
                    Me.colname = v1
                Case "colval"
                    Me.colvalue = repldelim2(v1)
                Case "op"
                    Me.colop = v1
                Case "colorb"
                    ' Under Option Strict Off the text converts implicitly to an Integer ARGB
                    ' value, and non-numeric text throws.
                    highlight_color_back = Color.FromArgb(v1)
                Case "colorf"
                    highlight_color_fore = Color.FromArgb(v1)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Example: colname QTY, empty colvalue, op "=" and the default colours give
    ''' "colname=QTY;colval=&lt;b&gt;;op==;colorb=-256;colorf=-16777216;". Only colval is escaped.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim colvalue2 As String = repldelim(Me.colvalue)
        Return "colname=" + Me.colname + ";colval=" + colvalue2 + ";op=" + Me.colop + ";colorb=" + CStr(highlight_color_back.ToArgb()) + ";colorf=" + CStr(highlight_color_fore.ToArgb()) + ";"
    End Function
    ''' <summary>
    ''' Replaces only whole values, so "a;b" passes through unchanged.
    ''' </summary>
    Public Function repldelim(ByVal inval As String) As String
        Select Case inval
            Case ""
                Return "<b>"
            Case ";"
                Return "<s>"
            Case "="
                Return "<eq>"
        End Select
        Return inval
    End Function
    Public Function repldelim2(ByVal inval As String) As String
        Select Case inval
            Case "<b>"
                Return ""
            Case "<s>"
                Return ";"
            Case "<eq>"
                Return "="
        End Select
        Return inval
    End Function
    ''' <summary>
    ''' The DataRow is cast to an Xceed CellRow. On a match the colours are set, but they are never
    ''' reset otherwise, so earlier colours stay.
    ''' </summary>
    Public Function HighlightCell(ByVal dr As DataRow) As Boolean
        Dim col_high_now As Boolean = False
        Dim col_high_value As String
        If Me.colindex >= 0 Then
            col_high_value = CType(dr, CellRow).Cells(Me.colindex).GetDisplayText
            col_high_now = MatchesVal(col_high_value)
            If col_high_now Then
                CType(dr, CellRow).Cells(Me.colindex).BackColor = Me.highlight_color_back
                CType(dr, CellRow).Cells(Me.colindex).ForeColor = Me.highlight_color_fore
            End If
        End If
        Return col_high_now
    End Function
    ''' <summary>
    ''' Same test and recolouring for one cell, without returning the result.
    ''' </summary>
    Public Sub HighlightOneCell(ByVal c As Cell)
        Dim col_high_value As String
        Dim col_high_now As Boolean
        If Me.colindex >= 0 Then
            col_high_value = c.GetDisplayText
            col_high_now = MatchesVal(col_high_value)
            If col_high_now Then
                CType(c, GridElement).BackColor = Me.highlight_color_back
                CType(c, GridElement).ForeColor = Me.highlight_color_fore
            End If
        End If
    End Sub
End Class
