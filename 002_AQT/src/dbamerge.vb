' Designer-generated part of a partial form that declares its controls (two check boxes and a menu
' strip with four menu items) and its working state: a table name, an AQTDatabase, three column
' collections, query text, an aqtmerge, a dbasql form and several Boolean flags.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dbamerge
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles-declared handlers attach to these controls; assigning a new control
    ''' to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents chktopP As System.Windows.Forms.CheckBox
    Friend WithEvents chkoradel As System.Windows.Forms.CheckBox
    Friend WithEvents mn As System.Windows.Forms.MenuStrip
    Friend WithEvents menfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menexit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menht As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menhelp As System.Windows.Forms.ToolStripMenuItem

    Public tabname As String
    Public db As AQTDatabase
    Dim dontgetpk As Boolean
    ''' <summary>
    ''' These Collection fields start as Nothing, so each must be created with New before items are
    ''' added.
    ''' </summary>
    Dim cols1 As Collection
    Dim cols2 As Collection
    Dim cols3 As Collection
    Dim querytext As String
    Dim mrg As aqtmerge
    Dim SettingText As Boolean
    Dim dbasql_form As dbasql
    Dim loading_grid As Boolean
    Dim setting_up As Boolean
    Dim has_colnames As Boolean

End Class
