' Manages the MDI form's toolbar strip ts: it creates a button for a child form, keeps buttons
' ordered by name, and builds a window-list dropdown from them. add_button derives a name from a
' prefix and a zero-padded sequence, optionally prefixed by a parent id, and inserts the button
' before the first button whose name sorts higher, so string order is display order. MoveButton
' reapplies that rule to an existing button. Each button carries a buttontag holding its form,
' which build_window_list_ts passes to get_button_db to group buttons by database.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Partial Friend Class dbamdi
    Inherits System.Windows.Forms.Form

    Private Sub setRemoting_unused(ByVal hostname As String)

    End Sub


    Function unused_add_button_ts(ByRef f As Form, ByRef icon_Renamed As String, ByRef cap As String, ByRef pref As String, ByRef ctlafter As String, ByRef butt As ToolStripButton) As Short

    End Function
    Public Function add_button(ByRef f As Form, ByRef icon_id As String, ByRef cap As String, ByRef button_pref As String, button_seq As Short, ByRef butt As ToolStripButton, Optional ByVal parent_button_id As String = "") As String

        ' Add generic navbar button based on tab, report, and sql pages
        ' This navbar button is not reassociated with db as db switches, but stays put
        ' since it technically is associated only with page object.

        ' Add Toolstrip Button
        ' This toolbar button is not reassociated with db as db switches, but stays put

        Try
            Dim insertpos As Short = -1
            Dim newname As String
            If opt.GroupWindowList.value Then
                ' Example: parent "T1", prefix "sql", sequence 7 gives "T1.sql000007", which sorts
                ' after "T1" itself. The six-digit padding keeps string order equal to numeric
                ' order, so "sql000010" follows "sql000009", whereas unpadded "sql10" would sort
                ' before "sql9".
                newname = IIf(parent_button_id <> "", parent_button_id & ".", "") & button_pref & (button_seq.ToString("000000"))
            Else
                newname = button_pref & (button_seq.ToString("000000"))
            End If
            add_button = newname

            'add based on sequence order
            Dim seq As Short
            seq = 0
            ' seq counts every item, including non-buttons, so seq - 1 is the zero-based index of
            ' the current item; only ToolStripButtons are compared, and the new button goes before
            ' the first one whose name is greater.
            For Each i As ToolStripItem In ts.Items
                seq = seq + 1
                If TypeOf i Is ToolStripButton Then
                    If newname < i.Name Then
                        insertpos = seq - 1
                        Exit For
                    End If
                End If
            Next

            ' keypress_Renamed stays True across the setup steps below and is reset only after
            ' set_button_checked_ts has run.
            keypress_Renamed = True

            Dim newbutt As ToolStripButton = New ToolStripButton
            ' A position of -1 makes the new button go to the end of the strip.
            If insertpos = -1 Then
                ts.Items.Add(newbutt)
                insertpos = ts.Items.Count
            Else
                ts.Items.Insert(insertpos, newbutt)
            End If
            newbutt.AutoSize = True
            newbutt.ImageKey = icon_id
            newbutt.Text = cap
            newbutt.Name = newname
            newbutt.TextAlign = System.Drawing.ContentAlignment.TopLeft
            newbutt.ImageAlign = System.Drawing.ContentAlignment.TopLeft
            newbutt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
            ' An optmdisize of 0 stacks the image above the text; any other value puts the image
            ' beside the text.
            If optmdisize = 0 Then
                newbutt.TextImageRelation = TextImageRelation.ImageAboveText
            Else
                newbutt.TextImageRelation = TextImageRelation.ImageBeforeText
            End If

            newbutt.Visible = True

            AddHandler newbutt.MouseDown, AddressOf ts_MouseDown
            AddHandler newbutt.MouseMove, AddressOf tb_MouseMove
            AddHandler newbutt.MouseLeave, AddressOf tb_MouseLeave

            ' create buttontag object to attach to the button
            Dim btt As buttontag = New buttontag(f)
            ' build_window_list_ts reads the form back from this tag (btt.f) to find the button's
            ' database, and uses the tag's flag1 to mark buttons already listed.
            newbutt.Tag = btt
            ' butt is ByRef, so the caller receives the new button.
            butt = newbutt

            Dim textwidth As System.Drawing.Size = TextRenderer.MeasureText(cap, ts.Font)

            ' Auto sizing is switched off once setup is done, so the strip no longer sizes the
            ' button from its text; set_button_caption and check_toolbar_size_ts handle the
            ' sizing.
            newbutt.AutoSize = False

            set_button_caption(newbutt, cap, False)

            set_button_checked_ts(f)
            keypress_Renamed = False

            ' CType gives Nothing the AQTDatabase type for this call.
            set_caption(CType(Nothing, AQTDatabase))
            check_toolbar_size_ts()

        Catch ex As Exception
            ' On any exception the result is an empty string, and the error is shown only when
            ' philc is set.
            If philc Then err_msg_simple("add_button", ex, "")
            add_button = ""
        End Try

    End Function

    ''' <summary>
    ''' Removes the button first so it is not compared with itself, then reinserts it before the
    ''' first button whose name is greater. For example, with "a000001" and "a000003" present, a
    ''' button renamed to "a000002" lands between them. Exceptions are swallowed.
    ''' </summary>
    Friend Sub MoveButton(ByVal butt As ToolStripButton)
        Dim insertpos As Integer = -1
        Try
            ts.Items.Remove(butt)
            Dim seq As Integer = 0
            For Each item As ToolStripItem In ts.Items
                seq = seq + 1
                If TypeOf item Is ToolStripButton Then
                    If item.Name > butt.Name Then
                        insertpos = seq - 1
                        Exit For
                    End If
                End If
            Next
            If insertpos = -1 Then
                ts.Items.Add(butt)
                insertpos = ts.Items.Count
            Else
                ts.Items.Insert(insertpos, butt)
            End If
        Catch ex As Exception

        End Try
        Exit Sub
    End Sub

    Sub change_toolbar_size(ByRef ratio As Double)
        Exit Sub

    End Sub

    Public Sub set_caption_length_ts(ByRef tsb As ToolStripButton)

        Exit Sub

    End Sub
    Sub build_window_list_ts(ByRef tsd As ToolStripDropDownButton)

        ' fills in window list menu with names of buttons and figures
        ' that contain select data
        Dim addmenu As ToolStripMenuItem
        Dim actdb As AQTDatabase
        Dim sepneed As Boolean, firstitem As Boolean
        Dim j As Short

        ' The menu is rebuilt from scratch on each call, in three passes: clear the flags, list
        ' buttons grouped by database, then list the remaining tagged buttons.
        tsd.DropDownItems.Clear()

        j = 0
        sepneed = False
        firstitem = False

        ' initialization loop
        ' clears all db flags for every toolbaritem
        For Each id As ToolStripItem In ts.Items
            ' Clearing flag1 first means the final pass sees only buttons that were not matched to
            ' a database on this call.
            If TypeOf id.Tag Is buttontag Then
                DirectCast(id.Tag, buttontag).flag1 = False
            End If
        Next

        ' for each db, find any toolitems that are associated with that db
        For Each db As AQTDatabase In Databases.Databases

            ' A separator precedes a database's group only if the previous database added items,
            ' so empty databases add nothing and the first group has no leading separator.
            sepneed = firstitem
            firstitem = False

            For Each id As ToolStripItem In ts.Items
                Dim btt As buttontag = Nothing
                If TypeOf id.Tag Is buttontag Then
                    btt = id.Tag
                    actdb = get_button_db(btt.f)
                Else
                    actdb = Nothing
                End If
                ' VB's And evaluates both sides, so get_button_db has already run for every tagged
                ' item, whether or not it is a button.
                If TypeOf id Is ToolStripButton And Equals(db, actdb) Then
                    Dim id1 As ToolStripButton = id
                    If sepneed Then

                        add_toolbar_dropdown_separator(tsd, "sep" + id1.Name, True, False)

                        sepneed = False
                    End If
                    ' The "x" and "sep" prefixes keep menu item names distinct from the toolbar
                    ' button names; the shared Tag lets a menu item reach the same form.
                    addmenu = add_toolbar_dropdownitem(tsd, id1.Text, id1.ImageKey, "x" + id1.Name, False, id1.ToolTipText, True, "")
                    addmenu.Tag = id.Tag
                    firstitem = True

                    If Not btt Is Nothing Then
                        btt.flag1 = True
                    End If
                End If
            Next
        Next

        ' Starting True puts a separator before the first database-independent item, even when no
        ' database group was added above.
        sepneed = True
        ' this loop adds db independent toolbaritems to the window list menu
        ' if connected objects exist
        For Each id As ToolStripItem In ts.Items

            Dim btt As buttontag
            btt = Nothing
            If TypeOf id.Tag Is buttontag Then
                ' Only tagged buttons that were not flagged in the database pass are listed here.
                If Not DirectCast(id.Tag, buttontag).flag1 And TypeOf id Is ToolStripButton Then
                    Dim id1 As ToolStripButton = id

                    If sepneed Then

                        add_toolbar_dropdown_separator(tsd, "sep" + id1.Name, True, False)

                        sepneed = False
                    End If
                    addmenu = add_toolbar_dropdownitem(tsd, id1.Text, id1.ImageKey, "x" + id1.Name, False, id1.ToolTipText, True, "")
                    addmenu.Tag = id.Tag

                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns the db field for the known form types; any other form, including Nothing, yields
    ''' Nothing, because TypeOf is False for Nothing.
    ''' </summary>
    Private Function get_button_db(ByVal f As Form) As AQTDatabase
        Dim get_db As AQTDatabase = Nothing
        If TypeOf f Is dbatab Then
            get_db = DirectCast(f, dbatab).db
        ElseIf TypeOf f Is dbadata Then
            get_db = DirectCast(f, dbadata).db
        ElseIf TypeOf f Is dbagui Then
            get_db = DirectCast(f, dbagui).db
        ElseIf TypeOf f Is dbasql Then
            get_db = DirectCast(f, dbasql).db
        ElseIf TypeOf f Is admmon Then
            get_db = DirectCast(f, admmon).db
        ElseIf TypeOf f Is dbaoraout Then
            get_db = DirectCast(f, dbaoraout).db
        End If
        Return get_db
    End Function

    Sub check_toolbar_size_ts()

        ' recalculate button widths
        set_button_widths()

    End Sub

    Sub redraw_buttons()
        ' Reapplies each visible item's caption and repaints it; hidden items are left as they
        ' are.
        For Each id As ToolStripItem In ts.Items
            If id.Visible Then
                set_button_caption(id, id.Text, False)
                id.Invalidate()
            End If
        Next
    End Sub

    Sub unused_check_toolbar_size()

    End Sub


End Class
