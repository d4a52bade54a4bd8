' Connects the query form's SQL editor and its visual WHERE diagram to the rest of the form. The
' editor menu item toggles word wrap, and context-menu items are passed by their tag to ModEdit.
' The chkvw checkbox opens or closes a dbaviswhere window built from QB's where collection.
' Diagram node events map a node back to its matching row in xgwhere and can trigger the modify
' handler.
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Edit
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Xceed.Grid
Imports Xceed.Grid.Reporting


Partial Friend Class dbagui
    Inherits System.Windows.Forms.Form

    Private Sub menwrap_Click(sender As Object, e As EventArgs) Handles menwrap.Click
        ec.WordWrap = menwrap.Checked
    End Sub

    Private Sub conec_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles conec.ItemClicked
        ' Menu items with an empty tag are ignored, so only tagged items reach ModEdit.
        If e.ClickedItem.Tag <> "" Then
            ModEdit.edit_item_clicked(db, ec, CStr(e.ClickedItem.Tag), statmsg, comabort, Nothing, Nothing)
        End If
    End Sub

    Private Sub ec_KeyDown(sender As Object, e As KeyEventArgs) Handles ec.KeyDown
        ' Ctrl+V is marked as suppressed, so the key press does not go on to ec's own handling.
        If e.Control And e.KeyCode = Keys.V Then e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Passes "change" to CanChangeQuery when the file already exists and "create" otherwise, and
    ''' returns its verdict unchanged.
    ''' </summary>
    Private Function CanSaveQuery(fname As String, showmsg As Boolean) As Boolean
        Dim result As Boolean = True
        Dim action As String
        If Module1.fileexists(fname, True) Then
            action = "change"
        Else
            action = "create"
        End If
        If Not Module1.CanChangeQuery(fname, action, showmsg) Then
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Must run before node events can reach SelectWhere. Any exception is discarded, so the form
    ''' still opens if setup fails.
    ''' </summary>
    Private Sub Init_Diagram()
        Try
            ModVisWhere.vwInitDiagram(diag, Nothing)
            vwopt = New ModVisWhere.vwOptions()
            AddHandler diag.EventSink.NodeSelected, AddressOf NodeSelected
            AddHandler diag.EventSink.NodeDoubleClick, AddressOf NodeDoubleClick
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkvw_CheckedChanged(sender As Object, e As EventArgs) Handles chkvw.CheckedChanged
        Try
            If chkvw.Checked Then
                ' The checked state of the second having option decides which collection QB
                ' returns.
                Dim wheres As Collection = QB.GetWhereColl(opthaving(1).Checked)
                vwOpen(wheres)
            Else
                vwClose()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub vwOpen(wheres As Collection)
        Try
            ' One window is reused until vwClose clears it. Its back-reference and SQL text are
            ' refreshed on every open.
            If fvw Is Nothing Then fvw = New dbaviswhere()
            fvw.dbag = Me
            fvw.whereSQL = txtwhere.Text
            fvw.DrawVisWhere(wheres, txtwhere.Text, GetTabname())
            fvw.Show()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub vwClose()
        Try
            If fvw IsNot Nothing Then
                fvw.Close()
                ' Clearing the field makes the next vwOpen build a fresh window rather than touch
                ' a closed one.
                fvw = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function GetTabname() As String
        Dim tabname As String = ""
        Try
            ' Exactly one table gives its quoted name. Zero or several give "Join", so a query
            ' with QTabs.Count 2 is labelled "Join".
            Select Case QB.QTabs.Count
                Case 1
                    tabname = CType(QB.QTabs(1), QTab).tabname_quoted
                Case Else
                    tabname = "Join"
            End Select
        Catch ex As Exception
        End Try
        Return tabname
    End Function

    ''' <summary>
    ''' Nodes whose tag is not a vwnode, or whose vwnode has no QWhere, change nothing.
    ''' </summary>
    Friend Sub SelectWhere(n As Node, modify As Boolean)
        Dim w As QWhere
        Try
            w = Nothing
            If TypeOf n.Tag Is ModVisWhere.vwnode Then w = CType(n.Tag, ModVisWhere.vwnode).w
            If w IsNot Nothing Then
                Dim match As Xceed.Grid.DataRow = Nothing
                For Each row As Xceed.Grid.DataRow In xgwhere.DataRows
                    If TypeOf row.Tag Is QWhere Then
                        ' A row holding the node's own QWhere is preferred. Otherwise the first row
                        ' whose generated clause text equals the node's is used, and the modify
                        ' handler runs at most once.
                        If row.Tag Is w Then
                            match = row
                            Exit For
                        End If
                        If match Is Nothing AndAlso CType(row.Tag, QWhere).GenWhereClause() = w.GenWhereClause() Then
                            match = row
                        End If
                    End If
                Next
                If match IsNot Nothing Then
                    xgwhere.CurrentRow = match
                    ' Calls the grid's modify handler with no sender, acting on the row just made
                    ' current.
                    If modify Then comwmod_Click(Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NodeSelected(e As NodeSelectedEventArgs)
        Try
            SelectWhere(e.Node, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnvwin_Click(sender As Object, e As EventArgs) Handles btnvwin.Click
        ' The second argument tells the zoom buttons apart: 0 here and 1 for btnvwout.
        ModVisWhere.vwZoom(diag, 0)
    End Sub

    Private Sub btnvwout_Click(sender As Object, e As EventArgs) Handles btnvwout.Click
        ModVisWhere.vwZoom(diag, 1)
    End Sub

    ''' <summary>
    ''' A double-click selects the matching row and also opens it for modification. A single
    ''' selection only moves the current row.
    ''' </summary>
    Private Sub NodeDoubleClick(e As NodeMouseEventArgs)
        Try
            SelectWhere(e.Node, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
