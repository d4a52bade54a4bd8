' Lets the user customise a monitor display's parameters and query SQL in an Xceed grid and a text
' box, keeping the changes as user entries beside the system ones. On load, the form takes its
' database group from db, builds the grid columns, fills the rows from adm and records the
' starting SQL, so the caller must set adm and db before the form is shown. Saving runs save_parms
' and then save_sql. Each of these sets parms_have_changed when it alters the in-memory action or
' query lists, and only then are the lists written to the user admin file and changed set. Revert
' loads the system entry's parameters and default SQL into the screen without saving them.
Option Strict Off
Option Explicit On

Imports Xceed.Grid

Friend Class admmoncust
	Inherits System.Windows.Forms.Form
    '-----instance declarations for superclasses-------------
    'need to do my own headers here, since grid does not enjoy common definition

    Public adm As admobj
    ''' <summary>
    ''' Assigned from db.db_group during Load; db itself must be set by the caller.
    ''' </summary>
    Public dbg As AQTDBGroup
    Public db As AQTDatabase
    ''' <summary>
    ''' Set True after a save writes the admin file, so the caller can tell that the display
    ''' definition changed.
    ''' </summary>
    Public changed As Boolean

    ''' <summary>
    ''' SQL text as first loaded; save_sql does nothing unless the box differs from it.
    ''' </summary>
    Dim initsql As String
    ''' <summary>
    ''' Raised by save_parms or save_sql when they alter the in-memory lists; mensave_Click writes
    ''' the file only when it is set, then clears it.
    ''' </summary>
    Dim parms_have_changed As Boolean
    ''' <summary>
    ''' Set by do_revert and cleared by any grid edit, row change or SQL edit.
    ''' </summary>
    Dim has_reverted_to_default As Boolean

    Private Sub do_revert()
        'this will actually read the original default parameters into the screen
        On Error GoTo eh

        Dim cno As Short
        Dim aono As Short
        Dim aot As admactionobj
        Dim admrv As admobj
        Dim qno As Short
        Dim qt As admqueryobj
        Dim q As admquery


        aono = adm.ActionNo
        aot = sysadmin.adm_get_action(dbg, aono)
        If aot Is Nothing Then Exit Sub

        ' Without a system entry, cno stays 0 and the grid keeps its current rows; only the SQL is
        ' reverted.
        If aot.system_entry Is Nothing Then
            cno = 0
        Else
            cno = aot.system_entry.actionno
        End If

        If cno > 0 Then
            admrv = New admobj
            ' The system parameters are read into a separate object, so adm keeps its current
            ' action number.
            If Not admrv.get_parms(dbg, db, cno, False, False, True, True, 0, True, "") Then
                admrv = Nothing
                MsgBox("AQT admin component cannot find the definition of object ")
                Exit Sub
            End If
            ' show_def_query True asks load_data for the default SQL; the rows are tagged with the
            ' system parameters, so a later save rebuilds the user copy from them.
            Call load_data(admrv, True)
            admrv = Nothing
        End If
        qno = adm.queries.Item(1).query 'assume query no is 1, default
        qt = sysadmin.adm_get_query(dbg, qno, True)
        If Not qt Is Nothing Then
            ' Blanking the user SQL in memory also makes the user-query text check in setup_window
            ' see empty text.
            qt.sql = ""
        End If

        q = adm.queries.Item(1)
        txtsql.Text = q.get_sql(db, dbg, True)
        setup_window()

        ' Set after the text box is reloaded, because that assignment fires txtsql_TextChanged,
        ' which clears this flag.
        has_reverted_to_default = True
        Exit Sub
eh:
        err_msg_simple("do_revert", Err.Description, "")
    End Sub

    Private Sub load_data(ByRef admshow As admobj, ByRef show_def_query As Boolean)


        ' This local dbg hides the field but holds the same db.db_group value that Load assigns.
        Dim dbg As AQTDBGroup = db.db_group
        Dim row As Xceed.Grid.DataRow
        Dim parm As admparm
        Dim l As String
        Dim parmtype As String = ""
        Dim s As String
        Dim parm2 As String = ""
        Dim q As admquery

        Try
            If admshow.queries.Count > 0 Then
                q = admshow.queries.Item(1)
                txtsql.Text = q.get_sql(db, dbg, show_def_query)
                ' The tag keeps the query number that save_sql and setup_window read back with
                ' Val.
                txtsql.Tag = q.Query
            Else
                txtsql.Text = ""
            End If


            ' Clear the grid before we start
            xg.DataRows.Clear()

            ' The grid stays hidden while rows are added and reappears after the last one.
            xg.Visible = False

            For Each parm In admshow.Parameters

                parm2 = ""
                parmtype = ""
                row = xg.DataRows.AddNew
                ' The tag keeps the parameter object, so save_parms can copy the fields the grid
                ' does not show.
                row.Tag = parm
                row.Cells(0).Value = parm.id
                row.Cells(1).Value = parm.parmname
                s = parm.source
                If s.Length > 0 Then
                    ' Only a source wrapped in angle brackets is split, at the colon, into query
                    ' column and function, and a leading Q1. is dropped; any other source leaves
                    ' both cells blank.
                    If s.Substring(0, 1) = "<" And s.Substring(s.Length - 1, 1) = ">" Then
                        s = Mid(s, 2, Len(s) - 2)
                        split_two(s, ":", parm2, parmtype, True)
                        If Microsoft.VisualBasic.Left(parm2, 3) = "Q1." Then parm2 = Mid(parm2, 4)
                    End If
                Else
                    s = ""
                End If
                row.Cells(2).Value = parm2
                row.Cells(3).Value = parmtype
                ' Codes map to the Display Type combo labels from set_grid: c is check box, ed is
                ' text box, anything else is normal. save_parms maps them back.
                Select Case parm.ParmType
                    Case "c"
                        l = "check box"
                    Case "ed"
                        l = "text box"
                    Case Else
                        l = "normal"
                End Select
                row.Cells(4).Value = l
                ' Any data type other than c or n shows as perc, and save_parms writes perc back
                ' as p.
                Select Case parm.DataType
                    Case "c"
                        l = "char"
                    Case "n"
                        l = "num"
                    Case Else
                        l = "perc"
                End Select
                row.Cells(5).Value = l

                Dim cb As Boolean
                ' Hidden is ticked only when showparm is exactly nnnn.
                cb = IIf(parm.showparm = "nnnn", True, False)
                row.Cells(6).Value = cb
                row.Cells(7).Value = parm.warn
                row.Cells(8).Value = parm.crit
                row.EndEdit()
                row = Nothing

            Next
            xg.Visible = True
        Catch ex As Exception
            err_msg_simple("admmoncust > load_data: ", ex.Message, "")
        End Try
    End Sub

    Private Sub save_parms()

        On Error GoTo eh

        Dim i As Short
        Dim j As Short
        Dim q As Short
        Dim parmno As String
        Dim chg As Boolean
        Dim aono As Short
        Dim ao As admactionobj
        Dim nao As admactionobj
        Dim pcode As String
        Dim pcust As String
        Dim cust As Boolean = False
        Dim row As Xceed.Grid.DataRow
        Dim parm As admparm
        Dim ptype As String
        Dim v As String
        Dim c As String

        aono = adm.ActionNo
        ao = sysadmin.adm_get_action(dbg, aono)
        If ao Is Nothing Then Exit Sub

        ' A system action is not edited in place. A copy gets a new action number, is flagged as a
        ' user entry and links to the original through system_entry, and cust records that the
        ' copy is not yet in the action list.
        If Not ao.user_entry Then
            nao = New admactionobj
            nao.actionno = sysadmin.adm_get_new_action_no(dbg)
            cust = True
            sysadmin.adm_copy_action_obj(ao, nao)
            nao.user_entry = True
            nao.system_entry = ao
        Else
            nao = ao

        End If

        '---- check if there are any differences between the customised and system entry

        chg = False
        q = nao.ActionParm_Count

        ' Entries starting with ( are dropped and rebuilt from the grid below; counting down keeps
        ' the remaining indexes valid as items are removed.
        For j = q To 1 Step -1
            pcust = nao.ActionParms(j)
            If strLeft(pcust, 1) = "(" Then
                nao.ActionParms.Remove(j)
            End If
        Next


        parmno = "("

        q = xg.DataRows.Count
        For i = 1 To q
            row = xg.DataRows(i - 1)
            ' Column used with function sum gives <Q1.used:sum>, column used alone gives
            ' <Q1.used>, and an empty column gives an empty source.
            pcode = row.Cells(2).Value
            If pcode <> "" Then
                pcode = "<Q1." & pcode
                If row.Cells(3).Value <> "" Then
                    pcode = pcode & ":" & row.Cells(3).Value
                End If
                pcode = pcode & ">"
            End If
            If row.Cells(6).Value Then
                pcust = "nnnn"
            Else
                pcust = ""
            End If
            Select Case row.Cells(4).Value
                Case "check box"
                    ptype = "c"
                Case "text box"
                    ptype = "ed"
                Case Else
                    ptype = ""
            End Select
            Select Case row.Cells(5).Value
                Case "char"
                    v = "c"
                Case "num"
                    v = "n"
                Case Else
                    v = "p"
            End Select
            ' Fields not shown in the grid come from the parameter object that load_data tagged on
            ' the row.
            parm = row.Tag
            c = row.Cells(1).Value
            ' The string adm_save_parm returns is what goes into the action's parameter list.
            parmno = sysadmin.adm_save_parm(c, row.Cells(0).Value, pcode, ptype, parm.DataVals, parm.DefaultVal, parm.mand, parm.ReadOnly_Renamed, v, parm.SectionNo, parm.Desc, parm.Format_Parm, parm.Alter_SQL, pcust, parm.Special_Type, parm.showif, parm.Enabled, parm.Alt_Enabled, parm.Do_Compare, row.Cells(7).Value, row.Cells(8).Value, False)
            nao.ActionParms.Add(parmno)

        Next

        If nao.ActionParm_Count <> ao.ActionParm_Count Then
            chg = True
        End If

        ' When the rebuilt action compares equal to its system entry, it is discarded. adm returns
        ' to the system action only if it already pointed at this user entry, since a fresh copy
        ' has a new number that never equals aono. Otherwise adm points at the user copy.
        If sysadmin.adm_compare_action_obj(nao, nao.system_entry, False) Then
            dbg.actions.RemoveAction(nao)
            If aono = nao.actionno Then
                adm.ActionNo = nao.system_entry.actionno
                parms_have_changed = True
            End If
        Else
            adm.ActionNo = nao.actionno
            parms_have_changed = True
        End If

        ' A fresh copy joins the action list only when it was kept.
        If parms_have_changed And cust Then
            dbg.actions.admactions.Add(nao)
        End If

        setup_window()

        Exit Sub
eh:
        err_msg_simple("save_parms", Err.Description, "")
    End Sub

    Private Sub save_sql()

        Try
            Dim qord As Short
            Dim qo As admqueryobj
            Dim qc As admqueryobj

            ' qo is the query fetched with False and qc the one fetched with True; a qc created
            ' here is flagged userentry.
            qord = Val(txtsql.Tag)
            qo = sysadmin.adm_get_query(dbg, qord, False)
            qc = sysadmin.adm_get_query(dbg, qord, True)
            ' Text equal to qo's SQL removes any user query. Other text is stored in a user query,
            ' created if missing with qo's number and parameter count.
            If initsql <> txtsql.Text And Not qo Is Nothing Then
                If qo.sql = txtsql.Text Then
                    If Not qc Is Nothing Then dbg.actions.RemoveQuery(qc)
                Else
                    If qc Is Nothing Then
                        qc = New admqueryobj
                        qc.userentry = True
                        qc.queryno = qord
                        qc.numparms = qo.numparms
                        dbg.actions.admqueries.Add(qc)
                    End If
                    qc.sql = txtsql.Text
                End If
                parms_have_changed = True
            End If
            Exit Sub

        Catch ex As Exception
            err_msg_simple("admmoncust > save_sql: ", ex.Message, "")
        End Try
    End Sub

    Private Sub set_grid()


        Dim ed As Xceed.Grid.Editors.ComboBoxEditor

        Try
            '-----------------------------------------------------------------------------------
            '  set up the formatting for the grid
            '-----------------------------------------------------------------------------------
            'set up the basic formatting
            grid_setup_xg(xg, True, True, "simple")

            ' Columns are rebuilt here in the order load_data and save_parms index by position,
            ' from 0 Id to 8 Critical.
            xg.Columns.Clear()

            InsertionRow1.BackColor = Color.Yellow


            'set up the column formatting

            grid_setcols_xg(xg, "Id,Caption,Query Col,Function,Display Type,Data Type,Hidden,Warning,Critical", "", False, "s,s,s,s,s,s,b", "f", "t,f,f,f,f,f,f,f,f,f,f", True, "", False, "")

            xg.Columns("Caption").Width = "160"

            ' Combo labels must match the strings load_data writes and save_parms reads; any other
            ' label falls into their default branches and saves as an empty type or p.
            ed = New Xceed.Grid.Editors.ComboBoxEditor

            ed.Items.Add(New Object() {"normal"})
            ed.Items.Add(New Object() {"check box"})
            ed.Items.Add(New Object() {"text box"})

            xg.Columns("Display Type").CellEditorManager = ed
            xg.Columns("Display Type").ReadOnly = False

            ed = New Xceed.Grid.Editors.ComboBoxEditor

            ed.Items.Add(New Object() {"char"})
            ed.Items.Add(New Object() {"num"})
            ed.Items.Add(New Object() {"perc"})

            xg.Columns("Data Type").CellEditorManager = ed
            xg.Columns("Data Type").ReadOnly = False
        Catch ex As Exception
            err_msg_simple("admmoncust > set_grid: ", ex.Message, "")
        End Try
    End Sub

    Private Sub setup_window()
        Dim aono As Short
        Dim ao As admactionobj
        Dim uentry As Boolean
        Dim qno As Short


        Try

            Me.Text = "Customize Display  (" & adm.title & ")"


            aono = adm.ActionNo
            qno = Val(txtsql.Tag)
            ao = sysadmin.adm_get_action(dbg, aono)
            If ao Is Nothing Then Exit Sub
            uentry = ao.user_entry
            ' Revert is offered for a user-entry action or, with a positive query number, when
            ' user query text is non-empty.
            If qno > 0 Then uentry = uentry Or (sysadmin.adm_get_query_text(db.db_group, qno, True) <> "")

            comrevert.Enabled = uentry
            menrevert.Enabled = uentry
            lblcust.Visible = uentry
            If ao.user_entry And Not ao.system_entry Is Nothing Then
                ' For a customised action, the button's tag holds the system action number.
                comrevert.Tag = ao.system_entry.actionno
            End If

        Catch ex As Exception
            err_msg_simple("admmoncust > setup_window: ", ex.Message, "")
        End Try
    End Sub

    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click

        ' Saves through the menu handler, then closes.
        Call mensave_Click(mensave, New System.EventArgs())
        Me.Close()

    End Sub

    Private Sub comreload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comreload.Click
        Call menreload_Click(menreload, New System.EventArgs())
    End Sub

    Private Sub comrevert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comrevert.Click
        Call do_revert()
    End Sub

    ''' <summary>
    ''' set_grid must define columns before load_data fills them, load_data sets txtsql.Tag before
    ''' setup_window reads it, and initsql is taken last so the loaded SQL is the baseline.
    ''' </summary>
    Private Sub admmoncust_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

            initialise_form(Me, False)

            dbg = db.db_group

            Call set_grid()

            Call load_data(adm, False)

            Call setup_window()

            initsql = txtsql.Text
            Exit Sub
        Catch ex As Exception

            err_msg_simple("admmoncust > admmoncust_Load: ", ex.Message, "")
        End Try

    End Sub

    Private Sub menc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menc.Click
        Me.Close()

    End Sub


    Private Sub menclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menclose.Click
        Me.Close()

    End Sub

    Private Sub menh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menh.Click
        show_help(701, Me)

    End Sub

    Private Sub menreload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menreload.Click
        ' Refills the grid and SQL from adm, but initsql keeps its value from load.
        Call load_data(adm, False)

    End Sub

    Private Sub menrem_Click()

    End Sub

    Private Sub menrevert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menrevert.Click

        do_revert()
    End Sub

    Private Sub mensave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mensave.Click
        Try
            ' save_parms runs first, so adm.ActionNo names the kept action before the file is
            ' written.
            Call save_parms()

            Call save_sql()

            If parms_have_changed Then
                sysadmin.write_admin_info(dbg.actions, db.adm_inifile_usr, True, True, True)
                changed = True
                parms_have_changed = False
            End If
        Catch ex As Exception
            err_msg_simple("admmoncust > mensave_click: ", ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Grid edits, row moves and SQL edits clear the flag that do_revert sets.
    ''' </summary>
    Private Sub dataRowTemplate1_EditEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataRowTemplate1.EditEnded
        has_reverted_to_default = False
    End Sub

    Private Sub txtsql_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtsql.TextChanged
        has_reverted_to_default = False
    End Sub
    Private Sub xg_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xg.CurrentRowChanged
        has_reverted_to_default = False
    End Sub

End Class
