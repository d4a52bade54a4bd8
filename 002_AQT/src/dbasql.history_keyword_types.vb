' Declares nested helper types for the dbasql form: a history record, a keyword/format pair, and
' enumerations for SQL keyword kinds and editor contexts. SetCellEvents attaches mouse-move
' handling to a grid's template cells when drag selection is on.
Imports System.Data.OleDb
Imports Xceed.Grid
Imports Syncfusion.Windows.Forms.Edit
Imports Xceed.Grid.Editors
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Management
Imports System.Net.Mail
Imports Xceed.Grid.Reporting
Imports Microsoft.Win32.TaskScheduler
Imports System.Data.SqlClient

Partial Class dbasql
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One history entry: query text, a cursor position, a query name and a change counter.
    ''' </summary>
    Private Class Hist
        Public txt As String
        Public cpos As Short
        Public qname As String
        Public change_no As Integer
    End Class
    Public Class AddKeywords
        Public keyword As String
        Public format As String
        Public Sub New(ByVal key_word As String, ByVal fmt As String)
            keyword = key_word
            format = fmt
        End Sub
    End Class
    ''' <summary>
    ''' NotFound is zero, so an unset value means no keyword.
    ''' </summary>
    Public Enum KeywordType
        NotFound = 0
        Sel = 1
        OrderBY = 2
        GroupBy = 3
        SetStmt = 4
        Where = 5
        From = 6
        Update = 7
        Into = 8
        OnStmt = 9
        Jon = 10
    End Enum
    Public Enum ShowContextType
        Keyword = 1
        Column = 2
        Schema = 3
        WhereDialog = 4
        AliasCol = 5
        None = 6
        Table = 7
        Vals = 8
        BlankSQL = 9
        From = 10
        OrderGroup = 11
        AfterTable = 12
        AfterTableU = 13
        AfterSelect = 14
        AfterSelect2 = 15
        AscDesc = 16
    End Enum
    ''' <summary>
    ''' Each call adds another handler per template cell, so a second call on one grid attaches
    ''' duplicates; exceptions are ignored.
    ''' </summary>
    Private Sub SetCellEvents(ByVal xg As GridControl)
        Try

            If opt.enable_drag_select.value And xg IsNot Nothing Then
                For Each c As Cell In CType(xg.DataRowTemplate, CellRow).Cells
                    AddHandler c.MouseMove, AddressOf xg_Cell_MouseMove
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
