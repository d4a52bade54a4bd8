' Shows the details of the current row of a parent dbatab grid, either in the xgDetail grid or in
' the ec text editor. The caller sets f, db, ObjDetailEntry, query_flag, objtype and button_id.
' do_prev_next reads the parent's current row and derives two names and two ids from it. It then
' runs the configured system query and fills the display. The previous/next menus move the
' parent's current row and call do_prev_next again. Copy, print and select-all act on ec while it
' is visible and on the grid otherwise.
Option Strict Off
Option Explicit On
#Region "Imports"
Imports Xceed.Grid
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Edit
#End Region
Partial Friend Class dbadetail
    Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Parent form whose grid's current row supplies the detail values; when it is Nothing,
    ''' set_prev_next disables the previous/next menus.
    ''' </summary>
    Public f As dbatab
	Public db As AQTDatabase
    Public dbg As AQTDBGroup
    Public ObjDetailEntry As AQTCfgObjDetailEntry
	''' <summary>
	''' The values "*", "@" and "$" change how do_prev_next picks names and ids from the parent row.
	''' </summary>
	Public query_flag As String
	Public objtype As String
    ''' <summary>
    ''' Created in Load and bound to xgDetail; it supports select-all, copy and shift-extended
    ''' selection.
    ''' </summary>
    Private gridsel As GridSelection
	''' <summary>
	''' The four detail fields are refilled from the parent row on each do_prev_next call and passed
	''' on to the query functions.
	''' </summary>
	Private detail1_id As String
	Private detail1 As String
	Private detail2 As String
	Private detail2_id As String
	Public button_id As String
	
	Private Sub do_prev_next()
        On Error GoTo err_handler
        ToolStripStatusLabel1.Text = ""
        Dim qid As Short
        Dim qstr As String
        Dim msg As String
        Dim extra_owner As Boolean
        Dim objown As String = ""
        msg = ""
        Dim r As DataRow
        r = CType(f.getxgdata.CurrentRow, DataRow)
        If r Is Nothing Then Exit Sub
        ' With datamaxcol = 3, detail1 is the trimmed cell 0, detail2 is cell 1, detail1_id is
        ' cell 2 and detail2_id is cell 3; with datamaxcol = 0, cell 0 supplies both detail1 and
        ' detail1_id.
        detail1 = LTrim(CStr(r.Cells.Item(0).Value))
        If f.datamaxcol > 0 Then
            detail2 = CStr(r.Cells.Item(1).Value)
            detail1_id = CStr(r.Cells.Item(f.datamaxcol - 1).Value)
            detail2_id = CStr(r.Cells.Item(f.datamaxcol).Value)
        Else
            detail1_id = CStr(r.Cells.Item(f.datamaxcol).Value)
            detail2_id = ""
            detail2 = ""
        End If
        ' "*" drops the second name and moves the second id into the first slot.
        If query_flag = "*" Then
            detail2 = ""
            detail1_id = detail2_id
            detail2_id = ""
        End If
        If query_flag = "@" Then
            detail2 = ""
        End If
        ' "$" takes both names from the parent's creator and Tname and both ids from the first two
        ' cells; an empty second id becomes "0".
        If query_flag = "$" Then
            detail1 = f.creator
            detail2 = f.Tname
            detail1_id = r.Cells.Item(0).Value.trim
            detail2_id = r.Cells.Item(1).Value
            If detail2_id = "" Or detail2_id Is Nothing Then detail2_id = "0"
        End If
        qid = ObjDetailEntry.query
        Dim sq As ExSysQuery
        sq = Get_System_Query(db, qid)
        Dim tp As String
        ' When no system query is found the type is empty, so the code falls through to the
        ' get_system_info_xg branch.
        If sq Is Nothing Then
            tp = ""
        Else
            tp = sq.type
        End If
        extra_owner = True
        ' The owner is passed as an extra value only when the database defines a dbms_owner.
        If db.dbms_owner = "" Then extra_owner = False
        If tp = "D" Then
            ' Redraw is suppressed while the grid is refilled and restored afterwards.
            xgDetail.SuppressRedraw = True
            Me.Text = get_tab_cont_xg(xgDetail, db, "Y", 3, "", detail1, detail2, "", _
             msg, 30, button_id, ToolStripStatusLabel1, _
             comabort, detail1_id, detail2_id)
            xgDetail.SuppressRedraw = False
            ToolStripStatusLabel1.Text = msg
        Else
            Me.Text = get_system_info_xg(xgDetail, 4, qid, db, objown, detail1, detail2, _
             "", extra_owner, ToolStripStatusLabel1, comabort, _
             ec, detail1_id, detail2_id, objtype)
            ' If objown is still empty after the call, the status line shows a row count instead,
            ' e.g. the count of xgDetail rows followed by "displayed".
            If Len(objown) = 0 Then
                ToolStripStatusLabel1.Text = format_word("object", xgDetail.DataRows.Count, False) & " displayed"
            Else
                ToolStripStatusLabel1.Text = objown
            End If
            ' The editor is shown only for query types X, W and Q; the Activated handler then
            ' matches the file and wrap menus to it.
            If tp = "X" Or tp = "W" Or tp = "Q" Then
                ec.Visible = True
            Else
                ec.Visible = False
            End If
        End If
        Exit Sub
' Errors are reported under the tag "detail_dpn" rather than raised.
err_handler:
        Dim msg1 As String = "detail_dpn"
        Dim msg2 As String = ErrorToString()
        Dim msg3 As String = ""
        err_msg_simple(msg1, msg2, msg3)
    End Sub
    Private Sub set_prev_next()
        On Error GoTo err_handler
        If f Is Nothing Then
            menprev.Enabled = False
            mennext.Enabled = False
            Exit Sub
        End If
        Dim i As Integer
        ' At index 0 previous is disabled; with 5 rows and index 4, next is disabled because 4 is
        ' not below 5 - 1.
        i = f.getxgdata.DataRows.IndexOf(f.getxgdata.CurrentRow)
        menprev.Enabled = (i > 0)
        mennext.Enabled = (i < f.getxgdata.DataRows.Count - 1)
        Exit Sub
err_handler:
        Dim msg1 As String = "detail_spn"
        Dim msg2 As String = ErrorToString()
        Dim msg3 As String = ""
        err_msg_simple(msg1, msg2, msg3)
    End Sub
	
	
    ''' <summary>
    ''' Refreshes the menu state each time the form is activated, since the parent row and editor
    ''' visibility may have changed in the meantime.
    ''' </summary>
    Private Sub dbadetail_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        set_prev_next()
        menefile.Visible = ec.Visible
        menedw.Visible = ec.Visible
    End Sub
	
    Private Sub dbadetail_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Resume Next lets the remaining setup steps run even if one of them fails.
        On Error Resume Next
        initialise_form(Me)
        ' Restores the window position saved by FormClosed under the same 3, 10 arguments.
        window_setpos_simple(Me, 3, 10, "ShowDetail")
        gridsel = New GridSelection(False)
        gridsel.SetGrid(xgDetail)
        init_ec(ec)
        set_backcolor(Me, db)
        menefile.Visible = ec.Visible
        menedw.Visible = ec.Visible
        init_menubar(MainMenu1)
        set_menu_image(menecopy, "copy")
        set_menu_image(menep, "print")
        set_menu_image(menedw, "wrap")
        set_menu_image(tsmCopy, "copy")
        set_menu_image(tsmPrint, "print")
        set_prev_next()
    End Sub
	
    Private Sub dbadetail_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        window_savepos_simple(Me, 3, 10)
    End Sub
	
    ''' <summary>
    ''' Copy goes to the editor when it is visible and to the grid selection otherwise; exceptions
    ''' are swallowed.
    ''' </summary>
    Public Sub menecopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menecopy.Click, tsmCopy.Click
        Try
            If ec.Visible = True Then
                ec.Copy()
                do_copy_msg(ToolStripStatusLabel1)
            Else
                do_copy_new_xg(xgDetail, ToolStripStatusLabel1, Me, False, gridsel)
            End If
        Catch ex As Exception
        End Try
    End Sub
	
    ''' <summary>
    ''' Toggles the check mark and applies the new state to editor word wrap.
    ''' </summary>
    Public Sub menedw_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menedw.Click
        menedw.Checked = Not menedw.Checked
        ec.WordWrap = menedw.Checked
    End Sub
	
    Public Sub menefile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menefile.Click
        ec_copy_file(ec, dlgSave)
    End Sub
	
    Public Sub menep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menep.Click, tsmPrint.Click
        Try
            If ec.Visible = True Then
                ec.PrintPreview()
            Else
                Grid_Print(xgDetail)
            End If
        Catch ex As Exception
        End Try
    End Sub
	
    Public Sub menexit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menexit.Click
        Me.Close()
    End Sub
	
	
    ''' <summary>
    ''' Advances the parent's current row, refreshes the menu enablement, then reloads the detail
    ''' for the new row.
    ''' </summary>
    Public Sub mennext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mennext.Click
        Dim i As Integer

        i = f.getxgdata.DataRows.IndexOf(f.getxgdata.CurrentRow)

        If i < f.getxgdata.DataRows.Count - 1 Then
            f.getxgdata.CurrentRow = f.getxgdata.DataRows.Item(i + 1)
            set_prev_next()
            do_prev_next()
        End If


    End Sub

    ''' <summary>
    ''' Mirror of mennext_Click: steps the parent's current row back by one.
    ''' </summary>
    Public Sub menprev_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menprev.Click
        Dim i As Integer

        i = f.getxgdata.DataRows.IndexOf(f.getxgdata.CurrentRow)
        If i > 0 Then
            f.getxgdata.CurrentRow = f.getxgdata.DataRows.Item(i - 1)
            set_prev_next()
            do_prev_next()
        End If


    End Sub
	
    Public Sub mensall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensall.Click, tsmSelectAll.Click
        Try
            If ec.Visible = True Then
                ec.SelectAll()
            Else
                gridsel.SelectAll()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the full status text in a message box, which helps when the label is cut off.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToolStripStatusLabel1.Click
        msg_box(ToolStripStatusLabel1.Text, Me)
    End Sub

 
    ''' <summary>
    ''' With Shift held, the selection is extended to the new cell; otherwise a new selection anchor
    ''' starts there.
    ''' </summary>
    Private Sub xgDetail_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles xgDetail.CurrentCellChanged
        Try
            If gridsel IsNot Nothing Then
                If My.Computer.Keyboard.ShiftKeyDown Then
                    gridsel.EndSelection()
                Else
                    gridsel.StartSel()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub xgDetail_CurrentColumnChanged(ByVal sender As Object, ByVal e As EventArgs) Handles xgDetail.CurrentColumnChanged
        Try
            If xgDetail.CurrentColumn Is Nothing Then Exit Sub
            Dim i As Short
            i = CType(xgDetail.Columns.IndexOf(xgDetail.CurrentColumn), Short)
            If i = 0 Then Exit Sub
        Catch ex As Exception
        End Try
    End Sub
End Class
