' Declares controls for the dbagui form: labels, text boxes, check boxes, buttons, three Xceed
' grid controls and one Xceed column manager row, all WithEvents so dbagui's handlers can respond
' to their events.
Partial Friend Class dbagui
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents chkviewcol As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents txtwrapper As System.Windows.Forms.TextBox
    Public WithEvents txtselinto As System.Windows.Forms.TextBox
    Public WithEvents txtviewname As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These two grids are Private, unlike the Public controls above, so only code inside dbagui
    ''' can reach them.
    ''' </summary>
    Private WithEvents xgcols As Xceed.Grid.GridControl
    Private WithEvents xgwhere As Xceed.Grid.GridControl
    Public WithEvents btneditwith As System.Windows.Forms.Button
    Public WithEvents btnresetwith As System.Windows.Forms.Button
    Public WithEvents chkallclause As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Dim at class level declares a Private field, so xgparms and cmrparms are visible only inside
    ''' dbagui.
    ''' </summary>
    Dim WithEvents xgparms As Xceed.Grid.GridControl
    Dim WithEvents cmrparms As Xceed.Grid.ColumnManagerRow
#End Region


End Class
