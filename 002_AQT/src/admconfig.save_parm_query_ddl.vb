' Writes the admin configuration form's grids back into the in-memory action, query and DDL
' objects, and handles type-combo changes and form load. save_changes_parms walks seven grids
' (info, queries, sql, sections, subobjects, relations, monitors) and appends one "key=value"
' string per non-blank row to the action's ActionParms. save_query_changes and save_ddl_changes
' clear and rebuild collections under dbg.actions, so dbg must already be set, which the Load
' handler does. Changing the type combo first saves pending edits when somethingchanged is set,
' then reloads the action list and shows the first action.
Option Strict Off
Option Explicit On

Imports aqtdbinterface
Imports System.ComponentModel
Imports Xceed.Grid
Imports Xrpt = Xceed.Grid.Reporting
Imports Xceed.Editors
Partial Friend Class admconfig
    Inherits System.Windows.Forms.Form
	''******************************************************
	''*	                                                *
	''*	admconfig                                  *
	''*	Purpose: view config definitions        *
	''*                                                  *
	''******************************************************

	''***************************************************************
	''* Save the action parameters from the grid to the               *
	''* action object                                                *
	''***************************************************************
	Private Sub save_changes_parms(ByRef admact As admactionobj)
		' A runtime error in any row stops the rest of the save; entries already added stay in
		' ActionParms and the error is only reported through err_msg_simple.
		On Error GoTo err_Renamed
        Dim wstring As String
        Dim ivalue As String
        Dim newref As Boolean
		Dim ddse As Boolean
		
		''---------------------------------------------------------------
		''- save the parm values from the info table
		''---------------------------------------------------------------
        For Each grdl As Xceed.Grid.DataRow In xginfo.DataRows
            ' The row Tag is the key and column 1 the value; blank values are skipped so no bare
            ' "key=" entry is written. Example: Tag "authp" with value "a,b" becomes
            ' "authp=(a,b)".
            If Trim(CStr(grdl.Cells(1).Value)) <> "" Then
                ivalue = CStr(grdl.Cells(1).Value)
                If grdl.Tag = "authp" Then
                    ivalue = "(" & ivalue & ")"
                End If
                wstring = grdl.Tag & "=" & ivalue
                admact.ActionParms.Add(wstring)
            End If
        Next
        ''---------------------------------------------------------------
        ''- save the parms from the queries table
        ''---------------------------------------------------------------
        For Each grdl As Xceed.Grid.DataRow In xgqueries.DataRows
            ' Query rows are keyed on column 0, and each optional column adds its suffix only when
            ' non-blank. Example: name "q1", column 1 "x", column 4 "2" gives
            ' "query=q1(x),flag(2)".
            If Trim(CStr(grdl.Cells(0).Value)) <> "" Then
                wstring = "query=" & grdl.Cells(0).Value
                If Trim(CStr(grdl.Cells(1).Value)) <> "" Then
                    wstring = wstring & "(" & grdl.Cells(1).Value & ")"
                End If
                If Trim(CStr(grdl.Cells(2).Value)) <> "" Then
                    wstring = wstring & ",concat(" & grdl.Cells(2).Value & ")"
                End If
                If Trim(CStr(grdl.Cells(3).Value)) <> "" Then
                    wstring = wstring & ",concatd(" & grdl.Cells(3).Value & ")"
                End If
                If Trim(CStr(grdl.Cells(4).Value)) <> "" Then
                    wstring = wstring & ",flag(" & grdl.Cells(4).Value & ")"
                End If
                If Trim(CStr(grdl.Cells(5).Value)) <> "" Then
                    wstring = wstring & ",runif(" & grdl.Cells(5).Value & ")"
                End If
                admact.ActionParms.Add(wstring)
            End If
        Next
		''-----------------------------------------------------
		''- save the parm values from the sql table
		''-----------------------------------------------------
        For Each grdl As Xceed.Grid.DataRow In xgsql.DataRows
            If Trim(CStr(grdl.Cells(0).Value)) <> "" Then
                wstring = "sql="
                ' If any of columns 1 to 3 is filled, the entry uses the parenthesized form, with
                ' the description appended only when present; otherwise only column 0 is written.
                ' Example: "s1","a","" with description "d" gives "sql=(s1,a,,d)".
                If (Trim(CStr(grdl.Cells(1).Value)) <> "") Or (Trim(CStr(grdl.Cells(2).Value)) <> "") Or (Trim(CStr(grdl.Cells(3).Value)) <> "") Then
                    Dim wdesc As String
                    If grdl.Cells(3).Value <> "" Then
                        wdesc = "," & Trim(CStr(grdl.Cells(3).Value))
                    Else
                        wdesc = ""
                    End If
                    wstring = wstring & "(" & grdl.Cells(0).Value & "," & grdl.Cells(1).Value & "," & grdl.Cells(2).Value & wdesc & ")"
                Else
                    wstring = wstring & grdl.Cells(0).Value
                End If
                admact.ActionParms.Add(wstring)
            End If
        Next
        ' ddse is set once before the loop and never reset, so the "main"/"simple" row and every
        ' section row after it are left out.
        ddse = False
        For Each grdl As Xceed.Grid.DataRow In xgsect.DataRows
            If Trim(CStr(grdl.Cells(0).Value)) <> "" Or Trim(CStr(grdl.Cells(1).Value)) <> "" Then
                If grdl.Cells(0).Value = "main" And grdl.Cells(1).Value = "simple" Then
                    ddse = True
                End If
                wstring = "section=(" & grdl.Cells(0).Value
                ' Only "yyyy" in column 2 counts as no reference; anything else, blank included,
                ' sets newref and forces both column 1 and column 2 into the string. Example:
                ' "main","x","yyyy" gives "section=(main,x)", while "a","","" gives
                ' "section=(a,,)".
                newref = (Trim(CStr(grdl.Cells(2).Value)) <> "yyyy")
                If Trim(CStr(grdl.Cells(1).Value)) <> "" Or newref Then
                    wstring = wstring & "," & grdl.Cells(1).Value
                    If newref Then
                        wstring = wstring & "," & grdl.Cells(2).Value
                    End If
                End If
                wstring = wstring & ")"
                If Not ddse Then
                    admact.ActionParms.Add(wstring)
                End If
            End If
        Next
		''-----------------------------------------------------
		''- save the parm values from the subobj table
		''-----------------------------------------------------
        For Each grdl As Xceed.Grid.DataRow In xgsub.DataRows
            If Trim(CStr(grdl.Cells(0).Value)) <> "" Then
                ' Subobject entries always carry six positions; column 1 gets its own parentheses
                ' when present, else its position is left empty. Example: "o","","a","b","c","d"
                ' gives "subobj=(o,,a,b,c,d)".
                wstring = "subobj=(" & grdl.Cells(0).Value
                If Trim(CStr(grdl.Cells(1).Value)) <> "" Then
                    wstring = wstring & ",(" & grdl.Cells(1).Value & ")"
                Else
                    wstring = wstring & ","
                End If
                wstring = wstring & "," & grdl.Cells(2).Value
                wstring = wstring & "," & grdl.Cells(3).Value
                wstring = wstring & "," & grdl.Cells(4).Value
                wstring = wstring & "," & grdl.Cells(5).Value
                wstring = wstring & ")"
                admact.ActionParms.Add(wstring)
            End If
        Next
		''-----------------------------------------------------
		''- save the parm values from the rel table
		''-----------------------------------------------------
        For Each grdl As Xceed.Grid.DataRow In xgrel.DataRows
            If Trim(CStr(grdl.Cells(0).Value)) <> "" Then
                ' Column 2 is wrapped in parentheses directly after column 1, and column 3 gets
                ' its own parenthesized position.
                wstring = "relobj=(" & grdl.Cells(0).Value & "," & grdl.Cells(1).Value & "(" & grdl.Cells(2).Value & "),(" & grdl.Cells(3).Value & ")"
                ' A blank column 4 or the value "1234" both leave that position empty.
                If (Trim(CStr(grdl.Cells(4).Value)) <> "" And Trim(CStr(grdl.Cells(4).Value)) <> "1234") Then
                    wstring = wstring & ",(" & grdl.Cells(4).Value & ")"
                Else
                    wstring = wstring & ","
                End If
                ' Column 5 is compared with the text "0"; any other value writes "y".
                If grdl.Cells(5).Value <> "0" Then
                    wstring = wstring & ",y"
                Else
                    wstring = wstring & ","
                End If
                ' Columns 6 to 8 are evaluated as booleans by IIf, giving "y" when true and an
                ' empty position when false.
                wstring = wstring & "," & IIf(grdl.Cells(6).Value, "y", "")
                wstring = wstring & "," & IIf(grdl.Cells(7).Value, "y", "")
                wstring = wstring & "," & IIf(grdl.Cells(8).Value, "y", "")
                wstring = wstring & ")"
                admact.ActionParms.Add(wstring)
            End If
        Next
		''-----------------------------------------------------
		''- save the parm values from the mon table
		''-----------------------------------------------------
        For Each grdl As Xceed.Grid.DataRow In xgmon.DataRows
            If Trim(CStr(grdl.Cells(0).Value)) <> "" Then
                ' Columns 3, 5 and 7 are wrapped in double quotes and column 4 in parentheses; the
                ' two trailing flags come from set_yn on columns 8 and 9.
                wstring = "mon=(" & grdl.Cells(0).Value & "," & grdl.Cells(1).Value & "," & grdl.Cells(2).Value & "," & """" & grdl.Cells(3).Value & """" & ",(" & grdl.Cells(4).Value & ")," & """" & grdl.Cells(5).Value & """" & "," & grdl.Cells(6).Value & "," & """" & grdl.Cells(7).Value & """" & ","
                wstring = wstring & set_yn(grdl.Cells(8).Value, False) & ","
                wstring = wstring & set_yn(grdl.Cells(9).Value, False) & ")"
                admact.ActionParms.Add(wstring)
            End If
        Next
		
		' Keeps normal completion from falling through into the error handler.
		Exit Sub
err_Renamed: 
		err_msg_simple("save_changes_parms", Err.Description, "")
	End Sub
	
    Private Sub save_query_changes()
        Dim qry As admqueryobj
        Try
            ' The query collection is emptied and rebuilt from the grid; rows with empty SQL in
            ' column 2 are dropped.
            dbg.actions.admqueries.Clear()
            For Each grdl As Xceed.Grid.DataRow In xgquery.DataRows
                If grdl.Cells(2).Value <> "" Then
                    qry = New admqueryobj()
                    qry.userentry = grdl.Cells(1).Value
                    qry.queryno = grdl.Cells(0).Value
                    qry.sql = grdl.Cells(2).Value
                    ' CompareMethod.Text makes the replacement case-insensitive, so any casing of
                    ' "DB2390V6" is rewritten to "SYSIBM".
                    qry.sql = Replace(qry.sql, "DB2390V6", "SYSIBM", , , CompareMethod.Text)
                    ' The parameter count is derived from the "?" placeholders in the SQL after
                    ' the replacement above.
                    qry.numparms = count_char(qry.sql, "?")
                    dbg.actions.admqueries.Add(qry)
                End If
            Next
        Catch ex As Exception
            err_msg_simple("admconfig > save_query_changes: ", ex.Message, "")
        End Try
    End Sub

    Private Sub save_ddl_changes()
        Dim wcol As Collection
        Dim wddl As admddlobj
        Try
            ' wcol refers to the collection held by dbg.actions, so clearing and adding through it
            ' changes that shared collection; unlike queries, every DDL row is copied, blank ones
            ' included.
            wcol = dbg.actions.admddls
            wcol.Clear()
            For Each grdl As Xceed.Grid.DataRow In xgddl.DataRows
                wddl = New admddlobj()
                wddl.ddlno = grdl.Cells(0).Value
                wddl.sql = grdl.Cells(1).Value
                wcol.Add(wddl)
            Next
        Catch ex As Exception
            err_msg_simple("admconfig > save_ddl_changes: ", ex.Message, "")
        End Try
    End Sub

    Private Sub showmodes()
        ' Sets the first status-bar item to explain the meaning of the flag columns.
        statmsg.Items.Item(0).Text = "Flags are for: Properties,New,Alt,Redef"
    End Sub
	
    Private Sub cmbotype_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim x2 As String
        Dim alisto As ListItemObj
        Dim objty As AQTCfgObjectTypes
        On Error GoTo err_Renamed
        ' Pending edits are saved under the current actionid before objtype changes, because
        ' load_actions_act reloads the list for the new type.
        If somethingchanged = True Then
            save_changes(actionid)
        End If
        If cmbotype.SelectedItem Is Nothing Then
            Exit Sub
        End If
        If TypeOf cmbotype.SelectedItem Is ListItemObj Then
            alisto = CType(cmbotype.SelectedItem, ListItemObj)
            If alisto.Data Is Nothing Then
                ' For items without Data, the first character of Value picks the type: "(" obj,
                ' "S" sql, "M" mon; any other character leaves objtype unchanged.
                x2 = Strings.Left(alisto.Value, 1)
                Select Case x2
                    Case "("
                        objtype = "obj"
                    Case "S"
                        objtype = "sql"
                    Case "M"
                        objtype = "mon"
                End Select
            Else
                ' Items carrying an AQTCfgObjectTypes take its type; any other Data clears
                ' objtype.
                If TypeOf alisto.Data Is AQTCfgObjectTypes Then
                    objty = CType(alisto.Data, AQTCfgObjectTypes)
                    objtype = objty.type
                Else
                    objtype = ""
                End If
            End If
            load_actions_act()

            ' After the reload the first action is selected and shown; an empty list leaves the
            ' detail panes as they were.
            If ((xgact.DataRows).Count > 0) Then
                xgact.CurrentRow = CType((xgact.DataRows)(0), Xceed.Grid.Row)
                display_action_details(xgact.CurrentRow)
            End If
        End If
        Exit Sub
err_Renamed:
        err_msg_simple("type_change", Err.Description, "")
    End Sub

    Private Sub cmbotype_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbotype.SelectedIndexChanged
        Try
            ' Selection changes are routed into the TextChanged logic, which has its own error
            ' handler.
            cmbotype_TextChanged(cmbotype, New System.EventArgs())
        Catch ex As Exception
            err_msg_simple("admconfig > cmbotype_SelectedIndexChanged: ", ex.Message, "")
        End Try

    End Sub
	
    Private Sub admconfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me, False)
            init_menubar(MainMenu1)

            do_caption()
            ' dbg has to be set here before init and before the save routines that read
            ' dbg.actions.
            dbg = db.db_group
            init(False)
            ' Both flags are cleared after init so the form starts with no pending changes.
            somethingchanged = False
            filechanged = False

        Catch ex As Exception
            err_msg_simple("admconfig > admconfig_Load: ", ex.Message, "")
        End Try
    End Sub

End Class
