' Shows one query table's columns as a vertical list of labels, each with an include/exclude check
' box, and lets the user drag a column label onto a column in another table's window to add an
' inner join. Each label and check box carries its QTabCol in Tag, and every change is passed to
' fgui, which updates the query and regenerates SQL through gensql. set_info must run before
' loadform, because loadtxt reads tab and builds the txtboxes and chkboxes lists that
' apply_checkbox_filter, setchk and SetAll later walk. While a drag is in progress, the start
' column, label and form are held on fgui, so the window under the drop can read them.
Option Strict Off
Option Explicit On

Imports System.Drawing.Font
Imports Xceed.Grid
Imports Xceed.Grid.Editors

Friend Class dbaguitab
    Inherits System.Windows.Forms.Form

    Dim pictinn As Integer
    ''' <summary>
    ''' Label where the current join drag began; it is reset to white when the join is dropped or
    ''' when another mouse button cancels it.
    ''' </summary>
    Dim sel_col As System.Windows.Forms.Label
    Public fgui As dbagui
    Public numcols As Integer ' dimension of tab()
    ''' <summary>
    ''' Caption text returned by fgui.set_seltab, which set_caption writes to the status panel.
    ''' </summary>
    Dim guicap As String
    ''' <summary>
    ''' Table shown by this window, also stored in Me.Tag by set_info.
    ''' </summary>
    Dim tab As QTab
    Public QB As aqtQB
    Public db As AQTDatabase
    ''' <summary>
    ''' List view item currently highlighted in yellow by lv_ItemMouseHover.
    ''' </summary>
    Dim selected_item As System.Windows.Forms.ListViewItem
    Dim cols_sorted_by_name As Boolean


    ''' <summary>
    ''' Labels and check boxes are added in the same order with the same keys, so the two lists stay
    ''' parallel row by row.
    ''' </summary>
    Dim txtboxes As Collection
    Dim chkboxes As Collection

    ''' <summary>
    ''' When True, closing the window leaves the table in the query.
    ''' </summary>
    Public DoNotClearQTab As Boolean


    Public Sub set_caption()
        ' Errors are ignored, for example when fgui has not been set yet.
        On Error Resume Next
        fgui.statmsgp.Text = guicap
    End Sub

    Public Sub set_message(ByVal txt As String, Optional ByVal always_do_msg As Boolean = False)
        On Error Resume Next
        ' A message is written only while the status label has the ButtonFace background, or when
        ' always_do_msg forces it; any other background colour blocks unforced messages.
        If fgui.statmsg.BackColor = System.Drawing.SystemColors.ButtonFace Or always_do_msg = True Then
            fgui.statmsg.Text = txt
        End If
    End Sub

    Public Sub set_tabname(ByRef Tname As String, _
    ByRef tname_full As String, _
    ByRef correl As String, _
    ByVal show_correl_first As Boolean)

        ' Names starting with "(" use the short name alone. Otherwise tname_full "dbo.emp" with
        ' correl "e" gives "dbo.emp e", or "e dbo.emp" when show_correl_first is True.
        If strLeft(tname_full, 1) = "(" Then
            Me.Text = Tname
        Else
            If show_correl_first Then
                Me.Text = correl & " " & tname_full
            Else
                Me.Text = tname_full & " " & correl
            End If
        End If

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Must be called before loadform, since loadtxt and the event handlers all work through tab
    ''' and fgui.
    ''' </summary>
    Public Sub set_info(ByRef f As dbagui, ByRef t As QTab)
        fgui = f
        tab = t
        numcols = tab.Cols.Count
        Me.Tag = t

    End Sub

    Public Sub loadform()
        loadtxt()
        setchk()
    End Sub

    ''' <summary>
    ''' Rebuilds every row from scratch, in column order or by name. Rows start at 5 and are 18
    ''' apart, so the third row's top is 41, and with three columns the panel height becomes 5+54+10
    ''' = 69.
    ''' </summary>
    Public Sub loadtxt(Optional ByVal sortbyname As Boolean = False)

        On Error GoTo err_

        Dim ypos As Integer
        Dim col1 As QTabCol
        Dim txt As Label
        Dim chk1 As CheckBox

        Dim thefont As Font
        ypos = 5
        Me.Panel1.HorizontalScroll.Visible = False

        thefont = New Font("Arial", 8)

        ' Old controls are disposed before the collections are cleared, so that rebuilding does
        ' not leave orphaned window handles behind.
        For Each c As Control In Me.txtboxes
            c.Dispose()
        Next
        For Each c As Control In Me.chkboxes
            c.Dispose()
        Next
        Me.Panel2.Controls.Clear()
        Me.txtboxes.Clear()
        Me.chkboxes.Clear()

        Dim tt As String

        For Each col1 In tab.ColsSorted(sortbyname)
            txt = New System.Windows.Forms.Label
            txt.Top = ypos
            txt.Left = 20
            txt.Height = 18
            txt.Width = 500
            txt.BorderStyle = BorderStyle.None
            txt.Text = col1.Colname

            txt.AllowDrop = True


            txt.Tag = col1
            txt.Font = thefont

            ' Gives the column a reference back to its label, so code holding only the column can
            ' reach the label.
            col1.txtbox = txt

            ' Tooltip lines: quoted table name, column name, full type and description.
            tt = col1.Tab.tabname_quoted & ControlChars.CrLf & col1.Colname & ControlChars.CrLf & col1.coltypefull _
                & ControlChars.CrLf & col1.coldesc
            Me.tt.SetToolTip(txt, tt)

            ' Primary key columns are shown in blue.
            If col1.pkcol Then
                txt.ForeColor = Color.Blue
            Else
                txt.ForeColor = Color.Black
            End If

            Me.Panel2.Controls.Add(txt)
            ' The key is the row's ypos. It is unique within one build because ypos grows by 18 on
            ' each row.
            txtboxes.Add(txt, ypos.ToString)

            AddHandler txt.MouseDown, AddressOf T_MouseDown
            AddHandler txt.DragDrop, AddressOf T_DragDrop
            AddHandler txt.DragLeave, AddressOf T_DragLeave
            AddHandler txt.DragEnter, AddressOf T_DragEnter
            AddHandler txt.MouseEnter, AddressOf T_MouseEnter
            AddHandler txt.MouseLeave, AddressOf T_MouseLeave
            AddHandler txt.GiveFeedback, AddressOf t_GiveFeedBack


            ' add check box for include/exclude
            chk1 = New System.Windows.Forms.CheckBox
            chk1.Top = ypos
            chk1.Left = 3
            chk1.Height = 18
            ' Checked is set before the handler is attached, so the initial state does not fire
            ' Check1_CheckStateChanged.
            chk1.Checked = col1.insql

            chk1.Tag = col1
            Me.Panel2.Controls.Add(chk1)
            Me.chkboxes.Add(chk1, ypos.ToString)
            AddHandler chk1.CheckStateChanged, AddressOf Check1_CheckStateChanged


            ypos = ypos + 18
        Next col1

        Me.Panel2.Height = ypos + 10

        Exit Sub
' Any failure stops the loop, and rows added before it stay on the panel.
err_:

        err_msg_simple("guitab_loadtxt", Err.Description)

    End Sub
    ''' <summary>
    ''' Walks labels and check boxes in two passes with the same ypos sequence, so each visible
    ''' check box lines up with its label. Hidden rows take no space: with three columns and the
    ''' middle one filtered out, the visible rows sit at 5 and 23.
    ''' </summary>
    Public Sub apply_checkbox_filter(ByVal filt As String)

        On Error GoTo err_


        filt = filt.Trim

        Dim ypos As Integer

        'check that collections have been set up
        Dim col As QTabCol


        ypos = 5
        ' Exits quietly if loadtxt has not built the collections.
        If Me.txtboxes Is Nothing Or Me.chkboxes Is Nothing Then
            Exit Sub
        End If
        For Each txt As Label In txtboxes
            col = txt.Tag
            If matches_filter(filt, col.Colname) Then
                txt.Top = ypos
                txt.Visible = True
                ypos = ypos + 18
            Else
                txt.Visible = False
            End If
        Next

        ypos = 5
        For Each chk As CheckBox In chkboxes
            col = chk.Tag
            If matches_filter(filt, col.Colname) Then
                chk.Top = ypos
                chk.Visible = True
                ypos = ypos + 18
            Else
                chk.Visible = False
            End If
        Next

        Exit Sub

err_:
        err_msg_simple("apply_checkbox_filter", Err.Description)

    End Sub

    ''' <summary>
    ''' Re-syncs the boxes from each column's insql after fgui changes the query. Each change fires
    ''' Check1_CheckStateChanged, but the box and insql then agree, so nothing more happens.
    ''' </summary>
    Public Sub setchk()
        On Error Resume Next

        Dim col1 As QTabCol

        For Each chk1 As CheckBox In chkboxes
            col1 = chk1.Tag
            chk1.Checked = col1.insql
        Next chk1
    End Sub

    Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim chk1 As CheckBox
        Dim col1 As QTabCol

        chk1 = eventSender
        col1 = chk1.Tag

        ' fgui is called only when the box and insql disagree. A user click therefore reaches
        ' fgui, while a programmatic resync does not.
        If chk1.Checked = True And col1.insql = False Then
            fgui.set_col_include(col1)

        End If
        If chk1.Checked = False And col1.insql = True Then
            fgui.set_col_exclude(col1)
        End If

    End Sub

    Private Sub dbaguitab_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error Resume Next
        If fgui Is Nothing Then
        Else
            ' Activating the window makes its table the current one in fgui.
            guicap = fgui.set_seltab(tab, db)
        End If

    End Sub

    Private Sub dbaguitab_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        init_menubar(Me.MainMenu1)
        menfilter.Text = "Filter"
    End Sub

    Private Sub dbaguitab_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        fgui.set_seltab(tab, db)
    End Sub

    Private Sub dbaguitab_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        set_caption()
    End Sub

    Private Sub dbaguitab_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        If Not fgui Is Nothing Then
            fgui.SetCanvasSize()
        End If

    End Sub

    ''' <summary>
    ''' DoNotClearQTab skips all cleanup. The global sql_gui_closing flag marks a shutdown of the
    ''' whole builder. Otherwise the table is removed, the SQL is regenerated, the selection is
    ''' cleared and the table's QBWindow is closed.
    ''' </summary>
    Private Sub dbaguitab_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' if the window is closing and removing this table, then delete the tab from the qb
        ' if the whole qb is closing then do not do anything

        If Me.DoNotClearQTab Then Exit Sub

        If sql_gui_closing = False Then
            fgui.sql_delete_table(tab)
            fgui.gensql(fgui.db)
            If Not fgui Is Nothing Then
                guicap = fgui.set_seltab(Nothing, db)
            End If
            If Not tab.QBWindow Is Nothing Then
                tab.QBWindow.Close()
            End If
        End If
    End Sub

    Private Sub pictinner_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        fgui.set_seltab(tab, db)
    End Sub



    Private Sub txtcol_DragDrop(ByRef index As Short, ByRef source As Control, ByRef x As Single, ByRef y As Single)

    End Sub

    Private Sub txtcol_DragOver(ByRef index As Short, ByRef source As Control, ByRef x As Single, ByRef y As Single, ByRef State As Short)

    End Sub


    Private Sub T_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        On Error GoTo err_


        Exit Sub

err_:
        err_msg_simple("MouseMove", Err.Description)
    End Sub


    Private Sub T_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)

        ' While a join drag is in progress, hovering neither switches the current table nor
        ' highlights labels.
        On Error Resume Next
        'Don't change tables while doing a join
        If fgui.sql_startjoin_form IsNot Nothing Then Exit Sub

        If Not fgui Is Nothing Then
            guicap = fgui.set_seltab(tab, db)
        End If

        Dim txt As System.Windows.Forms.Label
        txt = CType(sender, System.Windows.Forms.Label)

        Dim col As QTabCol
        col = txt.Tag
        ' Shows the column's details in the status bar unless that is blocked, see set_message.
        set_message(fgui.set_col_msg(col, " "))


        txt.BackColor = System.Drawing.Color.Yellow
        fgui.HideToolTip()

    End Sub

    Private Sub T_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)

        On Error Resume Next

        'Don't change tables while doing a join
        If fgui.sql_startjoin_form IsNot Nothing Then Exit Sub


        Dim txt As System.Windows.Forms.Label
        txt = CType(sender, System.Windows.Forms.Label)
        txt.BackColor = System.Drawing.Color.White

    End Sub


    ''' <summary>
    ''' The left button starts a join. The start column, label and form are stored on fgui before
    ''' DoDragDrop, which does not return until the drop or cancel, so the target window's DragEnter
    ''' and DragDrop can read them. Any other button clears the highlight and cancels the join.
    ''' </summary>
    Private Sub T_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' records the source of the join

        On Error GoTo err_


        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim txt As System.Windows.Forms.Label

            txt = CType(sender, System.Windows.Forms.Label)
            txt.BackColor = System.Drawing.Color.Yellow
            sel_col = txt

            fgui.sql_startjoin = txt.Tag
            fgui.sql_startjoin_txtbox = txt
            fgui.sql_startjoin_form = Me
            set_message("Joining " & fgui.sql_startjoin.Colname, True)


            ' The label itself is the drag data. T_DragEnter fetches it by the Label type.
            txt.DoDragDrop(txt, System.Windows.Forms.DragDropEffects.Link)
        Else
            If sel_col IsNot Nothing Then
                sel_col.BackColor = System.Drawing.Color.White
            End If

            fgui.reset_doing_join()
        End If
        Exit Sub

err_:
        err_msg_simple("MouseMove", Err.Description)

    End Sub
    ''' <summary>
    ''' Validates the drop, warns on mismatched types, then adds an inner join through QB,
    ''' regenerates the SQL and repaints.
    ''' </summary>
    Private Sub T_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' figures out what txt box was dropped on and adds the join


        On Error GoTo err_


        Dim txt As System.Windows.Forms.Label
        txt = CType(sender, System.Windows.Forms.Label)

        Dim col2 As QTabCol
        col2 = txt.Tag




        ' A drop anywhere on the start window, its own column or another one, cancels the join.
        If fgui.sql_startjoin_form Is Me Then
            ' we have dropped a field over itself
            ' last parameter "true" to force setting message

            fgui.sql_startjoin_txtbox.BackColor = Color.White
            fgui.reset_selected_join()
            set_message("", True)
            Exit Sub
        End If

        'If not doing a join then do not do anything 
        If fgui.sql_startjoin Is Nothing Then
            Exit Sub
        End If

        Dim msg As String
        ' Types are compared without regard to case. "INT" with "int" passes silently, while "int"
        ' with "varchar" asks the user first.
        If fgui.sql_startjoin.coltype.ToLower <> col2.coltype.ToLower Then
            msg = "Warning: you are joining columns of different types." & ControlChars.CrLf & _
                  fgui.sql_startjoin.Colname & " is of type """ & fgui.sql_startjoin.coltype & """" & ControlChars.CrLf & _
                  col2.Colname & " is of type """ & col2.coltype & """" & ControlChars.CrLf & _
                  "Do you wish to join these?"

            If MsgBox(msg, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                fgui.reset_selected_cols()
                Exit Sub
            End If
        End If
        set_message("Created join from " & fgui.sql_startjoin.Colname & " (" & fgui.sql_startjoin.coltype & ") to " & col2.Colname & " (" & col2.coltype & ")", True)


        ' set source color to white
        If Not sel_col Is Nothing Then
            sel_col.BackColor = System.Drawing.Color.White
        End If


        fgui.sql_startjoin_txtbox.BackColor = System.Drawing.Color.White
        QB.sql_addjoin_onecol(fgui.sql_startjoin, col2, "Inner")

        txt.BackColor = System.Drawing.Color.White
        fgui.reset_doing_join()
        fgui.gensql(fgui.db)
        fgui.do_repaint()

        ' If fgui still holds a start label after reset_doing_join, that label is painted yellow
        ' again.
        If Not fgui.sql_startjoin_txtbox Is Nothing Then
            fgui.sql_startjoin_txtbox.BackColor = System.Drawing.Color.Yellow
        End If
        fgui.sql_startjoin = Nothing


        Exit Sub

err_:
        err_msg_simple("txtcol_dragdrop", Err.Description)


    End Sub

    ''' <summary>
    ''' Link is allowed onto any column of a different table, and onto the start column itself,
    ''' whose drop then cancels in T_DragDrop. Other columns of the same table get None, so the
    ''' cursor refuses the drop.
    ''' </summary>
    Private Sub T_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' gets triggered when an object is dragged over the textbox
        ' if the drag object gets dropped over the textbox, control passes to DragDrop

        On Error GoTo err_


        Dim txt As System.Windows.Forms.Label ' destination textbox
        Dim txt1 As System.Windows.Forms.Label 'source textbox
        Dim col1 As QTabCol
        Dim col2 As QTabCol
        txt = CType(sender, System.Windows.Forms.Label)
        col2 = txt.Tag


        If (e.Data().GetDataPresent(GetType(System.Windows.Forms.Label)) = False) Then
            e.Effect = DragDropEffects.None
        Else
            'figure out what label is being dragged
            txt1 = e.Data.GetData(GetType(System.Windows.Forms.Label))
            col1 = txt1.Tag

            ' Tables are compared by reference, so two windows on the same table name but
            ' different QTab objects count as different tables.
            If col1.Tab Is col2.Tab Then
                If col1 Is col2 Then
                    e.Effect = DragDropEffects.Link
                Else
                    e.Effect = DragDropEffects.None
                End If
            Else
                e.Effect = DragDropEffects.Link

                txt.BackColor = System.Drawing.Color.Yellow
                set_message("Joining " & col1.Colname & "(" & col1.coltype & ") to " & col2.Colname & "(" & col2.coltype & ")", True)

            End If
        End If
        Exit Sub

err_:
        err_msg_simple("DragEnter", Err.Description)
    End Sub

    Private Sub T_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        '  gets triggered when a drag object is dragged out of the scope of the textbox without dropping it


        Dim txt As System.Windows.Forms.Label
        txt = CType(sender, System.Windows.Forms.Label)

        ' Keeps the start label highlighted, and puts back the "Joining" message that T_DragEnter
        ' replaced with the source-to-target text.
        If txt IsNot fgui.sql_startjoin_txtbox Then
            txt.BackColor = System.Drawing.Color.White
        End If

        If fgui.sql_startjoin IsNot Nothing Then
            set_message("Joining " & fgui.sql_startjoin.Colname, True)
        End If

    End Sub

    Private Sub t_GiveFeedBack(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs)

        ' While a link drop is possible, the form's icon is used as the cursor; otherwise the
        ' default cursor is shown.
        e.UseDefaultCursors = False
        If (e.Effect And DragDropEffects.Link) = DragDropEffects.Link Then
            System.Windows.Forms.Cursor.Current = New System.Windows.Forms.Cursor(Me.Icon.Handle)
        Else
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub


    Private Sub VScroll1_Change(ByVal newScrollValue As Integer)
        fgui.do_repaint()
    End Sub

    Public Sub menselall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menselall.Click
        ' With no filter text, or only the "Filter" placeholder, fgui selects every column.
        ' Otherwise SetAll includes only the rows the filter left visible.
        If menfilter.Text.Trim = "" Or menfilter.Text.Trim = "Filter" Then
            fgui.colselall(fgui.db, tab)
        Else
            SetAll()
        End If
        fgui.gensql(fgui.db)
        ' Re-syncs the boxes after fgui has changed insql.
        setchk()

    End Sub

    Public Sub menselnone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menselnone.Click
        ' Clears every column whatever the filter shows.
        fgui.sql_colselnone(tab)
        fgui.gensql(fgui.db)
        setchk()

    End Sub

    Private Sub lv_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        set_message("Dropped & " & e.AllowedEffect.ToString, True)
    End Sub

    Private Sub lv_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)

    End Sub

    Private Sub lv_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        Dim lvi As System.Windows.Forms.ListViewItem

        lvi = e.Item
        set_message("Dragging & " & lvi.Name, True)

    End Sub

    Private Sub lv_ItemMouseHover(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemMouseHoverEventArgs)

        ' Moves the yellow highlight from the last hovered list view item to the new one.
        If selected_item Is Nothing = False Then
            selected_item.BackColor = System.Drawing.Color.White
        End If
        selected_item = e.Item
        selected_item.BackColor = System.Drawing.Color.Yellow

    End Sub


    Private Sub Panel1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Panel1.Scroll
        ' Scrolling moves the labels, so fgui repaints.
        fgui.do_repaint()
    End Sub

    Private Sub Panel1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Resize
    End Sub

    Private Sub Panel2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseMove
        set_caption()
        If Not fgui Is Nothing Then
            fgui.SetCanvasSize()
            ' Moving over the panel's empty area shows table-level details rather than column
            ' details.
            set_message(fgui.set_tab_msg(tab))
        End If
    End Sub


    Private Sub dbaguitab_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        If Not fgui Is Nothing Then
            ' Moving the window can change the canvas size that fgui needs; the tooltip is shown
            ' for this window.
            fgui.SetCanvasSize()
            fgui.ShowToolTip(Me)
        End If
    End Sub

    Private Sub dbaguitab_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Me.Scroll
        If Not fgui Is Nothing Then
            fgui.do_repaint()
        End If
    End Sub

    Private Sub mensortc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensortc.Click
        'sorts the list of checkboxes by column number
        loadtxt(False)
        ' The rebuilt controls all start visible, so any filter text is applied again.
        If Me.menfilter.Text <> "" Then
            Me.apply_checkbox_filter(menfilter.Text)
        End If

    End Sub

    Private Sub mensortn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mensortn.Click
        loadtxt(True)
        'Apply filter if any text
        If Me.menfilter.Text <> "" Then
            Me.apply_checkbox_filter(menfilter.Text)
        End If

    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)

        ' 0xA0 is WM_NCMOUSEMOVE and a wParam of 2 is HTCAPTION, so the tooltip shows only while
        ' the mouse is over the title bar. The base call always runs, so the window still handles
        ' the message normally.
        If m.Msg = &HA0 Then ' NCMOUSEMOVE
            If m.WParam.ToInt32 = 2 Then ' HTCAPTION
                fgui.SetToolTip(Me)
            Else
                fgui.HideToolTip()
            End If
        End If
        MyBase.WndProc(m)
    End Sub


    Private Sub menfilter_Enter(sender As Object, e As System.EventArgs) Handles menfilter.Enter

        ' Shared helpers manage the "Filter" placeholder text on entering and leaving the box.
        FilterEnter(Me.menfilter, "Filter")
    End Sub
    Private Sub menfilter_Leave(sender As Object, e As System.EventArgs) Handles menfilter.Leave
        FilterReset(Me.menfilter, "Filter")
    End Sub


    Private Sub menfilter_TextChanged(sender As Object, e As System.EventArgs) Handles menfilter.TextChanged

        ' Re-filters on every text change, including the placeholder being set or cleared.
        apply_checkbox_filter(menfilter.Text)

        Call SetFilterColour(Me.menfilter)

    End Sub
    ''' <summary>
    ''' Includes only the visible, filter-matching columns not already in the query. Any exception
    ''' is swallowed, which stops the loop at that row.
    ''' </summary>
    Private Sub SetAll()
        Dim col As QTabCol
        Try
            For Each item As Windows.Forms.Label In Me.txtboxes
                If item.Visible = True Then
                    col = item.Tag
                    If Not col.insql Then
                        fgui.set_col_include(col)
                    End If
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
