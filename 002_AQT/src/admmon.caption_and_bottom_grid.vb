' Sets the window caption and fills the form's bottom grid. do_caption writes the caption and
' database name to the title, tooltip, label and MDI button. get_data_bot takes the monitor object
' chosen in lstbot, checks the matching conb menu item and passes the object to get_data_sub to
' fill xgBot. It relies on form state: adm, xgMon's current row and the xgmon_loading and
' xgmon_sorting flags.
Imports Xceed.Grid
Imports System.Math
Imports Xceed.Grid.Interop
Imports Microsoft.VisualBasic
Imports System.Threading
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Edit
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Drawing.Printing
Imports Syncfusion.XlsIO
Imports Xceed.Chart
Imports Xceed.Chart.Utils
Imports Xceed.Chart.Core
Imports Xceed.Chart.Standard
Imports Xceed.Chart.Utilities
Imports Syncfusion.XlsIO.Implementation.XmlSerialization
Partial Friend Class admmon
    Inherits System.Windows.Forms.Form

    Public WithEvents picbotx As System.Windows.Forms.PictureBox
    Public WithEvents lstbot As System.Windows.Forms.ComboBox
    Public WithEvents lbldescb As System.Windows.Forms.Label
    Public WithEvents pictrefr As System.Windows.Forms.PictureBox
    Public WithEvents pictrefB As System.Windows.Forms.PictureBox
    Private WithEvents xgMon As Xceed.Grid.GridControl
    Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Private WithEvents xgmon_colmgr As Xceed.Grid.ColumnManagerRow
    Private WithEvents xgDet As Xceed.Grid.GridControl
    Private WithEvents dataRowTemplate2 As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow2 As Xceed.Grid.ColumnManagerRow
    Private WithEvents dataRowTemplate3 As Xceed.Grid.DataRow
    Private WithEvents GroupByRow1 As Xceed.Grid.GroupByRow
    Private WithEvents ColumnManagerRow3 As Xceed.Grid.ColumnManagerRow
    Private WithEvents xgBot As Xceed.Grid.GridControl

    Private Sub do_caption(ByRef cap As String)
        Try
            Me.Text = cap & " for " & db.name

            Me.sbutt.ToolTipText = Me.Text

            Me.Label1.Text = cap

            ' The MDI button uses adm.Caption when it is non-empty and falls back to cap
            ' otherwise, always followed by the database name in brackets.
            Dim CP As String = adm.Caption

            If CP = "" Then CP = cap

            dbamdi.set_button_caption(Me.sbutt, CP & " (" & db.name & ")", False)
        Catch ex As Exception
            err_msg_simple("admmon > do_caption: ", ex.Message, "")
        End Try
    End Sub
    Private Sub do_close_msg(ByRef gridname As String)
        If monclosemsg = False Then    ' Show this message once per invocation
            MsgBox("You can reopen this window with View > Show " & gridname & " Grid", MsgBoxStyle.Information)
            ' Once set, the flag keeps later closes silent until monclosemsg is set back to False.
            monclosemsg = True
        End If
    End Sub
    Private Sub get_data_bot(ByRef setupgrid As Boolean)

        Dim j As Int32
        Dim rc As Short

        On Error GoTo get_data_b_err

        ' With no adm or no current row in xgMon the bottom grid is emptied; loading, sorting, no
        ' connection or no selection instead leave its rows as they are.
        If adm Is Nothing Then GoTo bclear
        If xgMon.CurrentRow Is Nothing Then GoTo bclear
        If xgmon_loading Or xgmon_sorting Then
            Exit Sub
        End If

        If is_connected() = False Then Exit Sub

        If lstbot.SelectedIndex < 0 Then Exit Sub
        Dim SI As ListItemObj = lstbot.SelectedItem
        ' Only the menu item whose position equals the list's selected index is checked, so conb's
        ' items are taken to be in lstbot's order.
        For i As Int16 = 0 To conb.DropDownItems.Count - 1
            DirectCast(conb.DropDownItems(i), ToolStripMenuItem).Checked = (i = lstbot.SelectedIndex)
        Next
        Dim ao As admmonobj = SI.Data

        admbot = ao.monobj
        lbldescb.Text = admbot.Desc

        get_data_sub(xgBot, ao, setupgrid, admbot, j, ec)
        ' Repeated after each load so xgBot's column manager row stays wired to
        ' xgbot_colmgr_MouseDown.
        ModGrid.grid_set_colmgr_mousedown_event(xgBot, New System.Windows.Forms.MouseEventHandler(AddressOf xgbot_colmgr_MouseDown))

        Exit Sub


get_data_b_err:

        err_msg_simple("admmon_getdata_b", Err.Description, "")
        Exit Sub

bclear:

        xgBot.DataRows.Clear()

        Exit Sub

    End Sub


End Class
