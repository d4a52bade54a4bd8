''' <summary>
''' Components the designer piece creates but does not declare, and the form's state flags.
''' </summary>
Partial Class admtab
    Private components As System.ComponentModel.IContainer
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents dlgFont As System.Windows.Forms.FontDialog
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents dlgPrint As System.Windows.Forms.PrintDialog
    Private frame1_visible As Boolean
    Private loading_relobj_list As Boolean
    ''' <summary>
    ''' The drop-down of partition names for the partition grid, made on first use.
    ''' </summary>
    Private PartitionList_ComboBox As Xceed.Editors.WinComboBox
End Class
