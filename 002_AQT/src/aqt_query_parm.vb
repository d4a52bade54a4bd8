Imports System.Windows.Forms

Class aqt_query_parm

    'Used to store value of a parm that is used on a query MyQuery(act) to obtain the value of the parm...
    'The parm is a value that needs to be specified by the user Or by the setparm command
    'or a batch file running with */MyQuery(act) declaration makes use of a Form to display/collect
    'the parm value

    ' The OLD style setparm is now created as a Query with a 
    ' Name and Value but no ID parm And no Dropdown

    ' Both will have a parmno reference to the org querry order sequence no
    Public Name As String = ""
    Public Desc As String = ""
    Public Value As String = ""

    Public pwd As Boolean = False
    Public dropdown As String = ""
    Public IsIDParm As Boolean = False
    Public parmno As Integer = 0
    Public idparm As String = ""                       'The parm that depends on another parm to set this parm value
    Public cmb As System.Windows.Forms.ComboBox = Nothing  'For drop down this stores the combo object
    Public txt As System.Windows.Forms.TextBox

    Public queryparms_value As String = ""
    Public dropdown_lastrun As String = ""          'Used to store the values last run so as to avoid running query again in for loops
    Public value_lastrun As String
    Public dropdown_depends_on_another_parm As Boolean = False
    Public value_depends_on_another_parm As Boolean = False

    Public IsQueryParm As Boolean = False
    Public IsSetParm As Boolean = False
    ''' <summary>
    ''' This is taken from the option once, when the object is created. Later changes to querydir do
    ''' not reach it.
    ''' </summary>
    Public default_filedir As String = opt.querydir.value
    Public default_filetype As String = "All Files (*.*)|*.*"
    Public filedir As String = default_filedir
    Public filetype As String = default_filetype

    Public AllowFreeText As Boolean = True

    Public idparmvalue As String

    Public parm_type As String = ""
    Public parm_len As Int32


    Public Sub SetDefaultFiledir()
        filedir = default_filedir
        filetype = default_filetype
    End Sub

    Public Function To_String(ByVal inc_value As Boolean,
                              ByVal inc_queryparm As Boolean) As String
        To_String = ""
        Try
            Dim x As String = ""
            If inc_queryparm Then
                x = "--aqt "
                If IsQueryParm Then x &= "queryparm" Else x &= "setparm"
                x &= ","
            End If
            x &= "parm=" & Name
            ' With the prefix, the setparm kind is already in "--aqt setparm". Without it,
            ' ",setparm=y" marks the kind.
            If Not IsQueryParm And Not inc_queryparm Then x &= ",setparm=y"


            If Desc <> "" And IsQueryParm Then x &= ",desc=" & ModString.enquote(Desc, ",", """", """")
            If queryparms_value <> "" Then
                x &= ",value=" & ModString.enquote(queryparms_value, ",", """", """")
            End If
            If IsQueryParm Then
                If dropdown <> "" Then
                    x &= ",select=" & dropdown
                    If IsFileSpec(dropdown) Then
                        ' Only non-default paths and filters are written, because reading "select"
                        ' puts the defaults back.
                        If filedir <> default_filedir Then x &= ",filedir=" & ModString.enquote(filedir, ",", """", """")
                        If filetype <> default_filetype Then x &= ",filetype=" & ModString.enquote(filetype, ",", """", """")
                    End If
                End If
                If pwd Then x &= ",pwd=y"
                If idparm <> "" Then
                    x &= ",idparm=" & idparm
                End If
                If IsIDParm Then
                    x &= ",isidparm=y"
                End If
                If Not AllowFreeText Then x &= ",freetext=n"
            End If
            If inc_value Then
                ' GetValue is used so a password value is written in encrypted form.
                x &= ",lastval=" & ModString.enquote(GetValue(), ",", """", """")
            End If
            To_String = x
        Catch ex As Exception

        End Try
    End Function

    Public Sub From_Stringxx(inline As String)
        Try
            inline = ModString.RemoveFromStart(inline, "--aqt").Trim
            inline = ModString.RemoveFromStart(inline, "queryparm").Trim
            inline = ModString.RemoveFromStart(inline, ",").Trim

            Dim arr As Collection = ModString.split_into_value_pairs(inline, ",", "=", True)
            For Each tv As ModString.twovals In arr
                Select Case tv.s1.ToLower
                    Case "parm"
                        Name = tv.s2
                    Case "desc"
                        Desc = ModString.dequote(tv.s2)
                    Case "value"
                        queryparms_value = tv.s2
                    Case "select"
                        dropdown = tv.s2
                        ' Choosing a file select resets filedir and filetype. To_String writes
                        ' select before them, so their saved values are applied after this reset.
                        If IsFileSpec(tv.s2) Then
                            filedir = default_filedir
                            filetype = default_filetype
                        End If
                    Case "filedir"
                        filedir = tv.s2
                    Case "filetype"
                        filetype = tv.s2
                    Case "idparm"
                        idparm = tv.s2
                    Case "lastval"
                        Value = ModString.dequote(tv.s2)
                    Case "freetext"
                        AllowFreeText = ModString.is_yes(tv.s2)

                End Select
            Next
        Catch ex As Exception

        End Try
    End Sub
    Friend Function IsFileSpec(s As String) As Boolean
        ' The comparison ignores case but does not trim: only "FILEOPEN" or "FILESAVE".
        Return (s.ToUpper = "FILEOPEN") Or (s.ToUpper = "FILESAVE")
    End Function
    Friend Sub GetDropdownValues(ByRef db As AQTDatabase, ByVal queryparms As Collection, ByVal OnlyIfParmsChanged As Boolean, ByVal stat As ToolStripStatusLabel)
        'Lookup the dropdown and extract a value from it
        Dim s As String
        Dim sel As String
        Dim parmrow As Collection
        Try
            ' Square brackets around the dropdown text are removed first, so "[select ...]" and
            ' "select ..." are handled the same way.
            sel = Trim(removebrak(dropdown))   'remove any brakets [] around select 

            ' Parameter substitution happens only when parms are enabled and not in batch mode.
            ' Batch jobs use the dropdown text as written.
            If opt_enable_parms And Not batchmode Then
                sel = parms_replace(sel, queryparms)
                sel = parms_replace(sel)    'Also a test may be that all global fixed parms are catered for
            End If

            If IsSelectStmt(sel) Then sel = dequote(sel)

            ' The comparison uses the text after substitution, so a dependent dropdown is rebuilt
            ' only when a parm it uses has changed.
            If OnlyIfParmsChanged Then
                If dropdown_lastrun = sel Then Exit Sub 'No change in dropdown value sel parms, so no need to redo it
            End If
            ' This is stored before the list is filled. If loading fails, a later call with
            ' OnlyIfParmsChanged and the same text still exits early.
            dropdown_lastrun = sel

            cmb.Items.Clear()

            If IsSelectStmt(sel) Then
                'use tests as DB connection to run this sql comes from Main connection
                get_data_cmb(db, opt.maxrows(db), cmb, sel, Nothing, stat, True, Nothing, idparm <> "", 1)
            Else
                ' A fixed list is comma separated. With an idparm, each entry is "ID:Value", so
                ' "1:Red" becomes twovals("1","Red").
                parmrow = splitup_line_coll(sel, ",", False, True, False, "", False, False, False, False, False, False, False, False)

                For Each s In parmrow
                    s = ModString.removechar(s, """", False)
                    'This section could be appended to the load_dropdown(db,opt.maxrows(db),cmb as function
                    'using a single value string, and ID:value loaded as two parms of the twolist structure
                    If idparm <> "" Then
                        Dim v1 As String = ""
                        Dim v2 As String = ""
                        ModString.split_two(s, ":", v1, v2, True)    'The value here is expected to be "ID:Value" - test if double query with command
                        Dim x As New twovals(v1, v2)
                        cmb.Items.Add(x)
                    Else
                        cmb.Items.Add(s)
                    End If
                Next
            End If
            ' The selection and text are cleared so no stale value shows. SetText puts the value
            ' back afterwards.
            cmb.SelectedItem = Nothing
            cmb.Text = ""

        Catch ex As Exception
            err_msg_simple("GetDropdownValues", ex.Message, "")
        End Try
    End Sub
    Friend Sub GetValue(ByVal db As AQTDatabase, ByVal OnlyIfParmsChanged As Boolean, ByVal queryparms As Collection, ByVal stat As ToolStripStatusLabel, ByVal parmmsg As Boolean, ByVal use_existing_parm_values As Boolean)
        Try
            Dim reply As String = ""
            Dim x As String
            ' A value from the query command takes priority over Value unless existing values are
            ' requested. The skip check runs on the substituted text, before
            ' interpret_aqtcomm_parmvalue.
            If queryparms_value <> "" And Not use_existing_parm_values Then 'got the queryparms value passed in the query command already
                x = queryparms_value
                If opt_enable_parms And Not batchmode Then
                    If queryparms IsNot Nothing Then x = parms_replace(x, queryparms)
                    x = parms_replace(x)
                End If
                If OnlyIfParmsChanged Then
                    If value_lastrun = x Then Exit Sub
                End If
                value_lastrun = x

                x = interpret_aqtcomm_parmvalue(db, x, parmmsg, reply)
            Else
                x = Value
            End If
            SetText(x)

        Catch ex As Exception

        End Try
    End Sub
    Private Sub SetText(parmval As String)

        Dim s As String
        Dim i As Int32
        Try

            'This code would eventually be done before the form, but this needs to be tried first in commandline and batch jobs
            'the value sent here are the plain text result (eventually id:value) so re-merge this
            'pick up values already loaded
            If cmb IsNot Nothing Then
                'this value includes the idparm value number in <> e.g. <13> is item 13 in the dropdown list
                If parmval.StartsWith("<") And parmval.EndsWith(">") Then
                    ' A value in angle brackets is a 1-based position in the list: "<13>" picks
                    ' Items(12). A number out of range clears the value, and non-numeric text
                    ' inside the brackets is kept as it is.
                    s = Mid(parmval, 2, Len(parmval) - 2)
                    i = CInt(Val(s))
                    If IsNumeric(s) Then
                        If i > 0 And i <= cmb.Items.Count Then
                            'This should be the 'ID:value' in the comboitem
                            parmval = CStr(cmb.Items(i - 1))
                        Else
                            parmval = ""
                        End If
                    End If
                End If

            End If
            If txt IsNot Nothing Then txt.Text = parmval
            If cmb IsNot Nothing Then
                cmb.Text = parmval
                'If the parmval came from the queryparms, then set the combox index to this
                If idparm <> "" And parmval <> "" Then
                    ' With an idparm the items are read as twovals and matched on s1. The matching
                    ' s2 becomes idparmvalue. Any exception is swallowed after the text has
                    ' already been set.
                    For Each t As twovals In cmb.Items
                        If t.s1 = parmval Then
                            cmb.SelectedItem = t
                            idparmvalue = t.s2
                            Exit For
                        End If
                    Next
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Friend Function DropDownIsQuery() As Boolean

        ' An empty dropdown, or any error while testing, counts as not a query.
        DropDownIsQuery = False
        Try
            If dropdown <> "" Then
                DropDownIsQuery = IsSelectStmt(Trim(removebrak(dropdown)))
            Else
                Exit Function
            End If
        Catch
            DropDownIsQuery = False
        End Try

    End Function

    Friend Sub SaveParmUnused()

    End Sub

    Friend Sub ResetParmUnused()

    End Sub
    Friend Function GetValue() As String
        If pwd Then
            ' The "<aqtenc>" prefix tells SetValue to decrypt.
            Return "<aqtenc>" & do_enc(Value, 2)
        Else
            Return Value
        End If
    End Function
    Friend Sub SetValue(s As String)
        If s.StartsWith("<aqtenc>") Then
            ' Mid from 9 skips the 8-character "<aqtenc>" prefix.
            queryparms_value = do_dec(Mid(s, 9))
        Else
            queryparms_value = s
        End If
    End Sub

End Class
