' Holds the form's field declarations for two buttons, a menu item, four Xceed grids and their
' column-manager and data rows, with no logic. Each field is WithEvents, so handlers declared with
' Handles anywhere in this partial class attach to whatever object the field holds.
Imports Xceed.Grid

Imports Syncfusion.XlsIO

Partial Friend Class dbagui
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These two buttons and the menu item are Public, reachable from outside the form, while every
    ''' grid member below is Private.
    ''' </summary>
    Public WithEvents comexpqb As System.Windows.Forms.Button
    Public WithEvents comexpedqb As System.Windows.Forms.Button

    Public WithEvents menunion As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents xgunion As Xceed.Grid.GridControl
    Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    ''' <summary>
    ''' Assigning a new row to a WithEvents field moves its Handles-bound handlers from the old
    ''' object to the new one.
    ''' </summary>
    Private WithEvents xgjoin_drt As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow2 As Xceed.Grid.ColumnManagerRow
    Private WithEvents xgcols_drt As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow3 As Xceed.Grid.ColumnManagerRow
    Private WithEvents cmrunion As Xceed.Grid.ColumnManagerRow
    Private WithEvents cmrunioncols As Xceed.Grid.ColumnManagerRow
    Private WithEvents xgwhere_drt As Xceed.Grid.DataRow
    Private WithEvents xgunion_drt As Xceed.Grid.DataRow
    Private WithEvents xgw_cmr As Xceed.Grid.ColumnManagerRow
    Private WithEvents xgtabs As Xceed.Grid.GridControl
    Private WithEvents xgjoins As Xceed.Grid.GridControl
    Private WithEvents xgtabs_drt As Xceed.Grid.DataRow
    Private WithEvents xgunioncols As Xceed.Grid.GridControl
End Class
