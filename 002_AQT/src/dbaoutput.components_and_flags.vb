''' <summary>
''' Components the designer pieces create but do not declare, and the form's state flags.
''' </summary>
Partial Class dbaoutput
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private doing_nodeclick As Boolean
    Private loading_grid As Boolean
    Private running_export As Boolean
End Class
