' Lays out the admsing form's controls when it is resized and keeps the editor's menus and toolbar
' in step with its state. do_resize stacks a header and content panel for each section of adm
' between the title area and the status line, optionally inside ss. resize_sc does the same for
' the code editor and column grid in the sctext split container. save_entry keeps the last ten
' flattened entries in a ring, and the error helpers prefix "admsing: " to the place name.
Imports System.Data.SqlClient

Imports Xceed.Grid
Imports Xceed.Grid.Editors

Partial Friend Class admsing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any runtime error jumps to the empty hell label, so a failed layout simply stops partway
    ''' with no message.
    ''' </summary>
    Public Sub do_resize()
        On Error GoTo hell

        If Width < 100 Then Exit Sub
        If adm Is Nothing Then Exit Sub

        Dim hgt2, toppos, wdt2 As Integer

        ' A 40-pixel margin is left. With ss shown, the inner controls are 20 narrower still, so a
        ' width of 800 gives ss 760 and pict 740.
        wdt2 = Width - 40
        If has_ss Then
            ss.Width = wdt2
            wdt2 = wdt2 - 20
        End If

        Dim i As Short
        For i = 0 To 2
            pict(i).Width = wdt2
            pict(i).Left = 10
            pict(i).Top = 5
        Next

        For i = 0 To 2
            If pictsg(i).Visible Then pictsg(i).Width = wdt2
        Next

        If formpict IsNot Nothing Then formpict.Width = wdt2

        maxtxtwidth = 150
        If maxtxtwidth < 600 Then maxtxtwidth = 600


        If Len(txtdesc.Text) > 0 Then
            toppos = txtdesc.Top + txtdesc.Height + 5
        Else
            toppos = lbltitle.Top + lbltitle.Height + 5
        End If
        If Not has_ss Then toppos = toppos + 10

        ' The height left for sections runs down to just above statmsg, or above frame1 when
        ' frame1 is visible, since frame1 is pinned to statmsg.
        hgt2 = statmsg.Top - toppos - 5

        If frame1_visible Then
            frame1.Top = statmsg.Top - frame1.Height - 5
            hgt2 = frame1.Top - toppos - 5
        End If

        If has_ss Then
            ss.Top = toppos
            ss.Height = hgt2
            hgt2 = hgt2 - 30
            ' Once ss takes the area, the inner height loses 30 and section tops restart at 10.
            toppos = 10
        End If

        If hgt2 < 30 Then Exit Sub

        Dim pn As System.Windows.Forms.Panel
        Dim vis As Boolean
        Dim phgt As Integer

        ' Section 1 uses formpict and later sections use pictsg. A visible panel sits under its
        ' header, or at the top if the header is hidden, and takes the remaining height. Otherwise
        ' the header fills that height.
        For i = 1 To adm.sections.Count
            If i = 1 Then
                pn = formpict
                vis = formpict IsNot Nothing
            Else
                pn = pictsg(i - 1)
                vis = pn.Visible
            End If
            pict(i - 1).Top = toppos
            If vis Then
                If pict(i - 1).Visible Then
                    phgt = pict(i - 1).Height
                    pn.Top = pict(i - 1).Top + phgt + 5
                Else
                    pn.Top = toppos
                    phgt = 0
                End If
                If hgt2 > phgt + 10 Then
                    pn.Height = hgt2 - phgt - 10
                End If
                pn.Left = 10
            Else
                pict(i - 1).Height = hgt2 - 10
            End If
        Next

        Exit Sub
hell:
    End Sub


    Public Sub resize_sc()
        On Error Resume Next
        Dim hgt2, toppos As Integer

        hgt2 = sctext.Height - 10

        'Text panel
        toppos = 5
        If ec.Visible Then
            If lblvt.Visible Then
                lblvt.Top = tsed.Height + 5
                toppos = lblvt.Top + lblvt.Height + 5
            Else
                toppos = tsed.Height + 5
            End If
            ec.Top = toppos
            ec.Left = 5
            ec.Height = hgt2 - ec.Top
            ec.Width = sctext.Panel2.Width - 10
        End If

        ' The grid shares the editor's top position but is skipped when Panel1 is collapsed or
        ' under 15 pixels remain.
        If sctext.Panel1Collapsed Then Exit Sub
        'xgcolumns
        If comcolref.Visible Then
            comcolref.Top = sctext.Panel1.Height - comcolref.Height - 10
            hgt2 = comcolref.Top - ec.Top - 5
        Else
            hgt2 = picttext.Height - ec.Top - 20
        End If

        If hgt2 < 15 Then Exit Sub

        If xgcols.Visible Then
            xgcols.Top = toppos
            xgcols.Left = 5
            xgcols.Height = hgt2 - 10
            xgcols.Width = sctext.Panel1.Width - 10
        End If


    End Sub


    Public Sub save_entry()
        ' The pointer wraps from 10 back to 1, so slots 1 to 10 always hold the ten newest
        ' snapshots. Reading restarts from the newest one.
        save_write_pointer = save_write_pointer + 1
        If save_write_pointer > 10 Then save_write_pointer = 1
        save_read_pointer = save_write_pointer
        save_entries(save_write_pointer) = sysadmin.flatten_entry_obj(adm, db, Mode)

    End Sub

    Public Sub set_line_numbers()
        ec.ShowLineNumbers = linenumbers
        men_setchecked(menline, linenumbers)
    End Sub

    Public Sub set_undoredo()
        Dim canS As Boolean = ec.CanRedo
        men_setenab(menredo, canS)
        butt_setenabled(tsed, "redo", canS)

        canS = ec.CanUndo
        men_setenab(menundo, canS)
        butt_setenabled(tsed, "undo", canS)

        On Error Resume Next
    End Sub

    Public Sub admsing_err_msg(ByRef place As String, ByRef errcode As Integer, Optional ByRef v As String = "")
        Dim place1 As String = "admsing: " & place
        err_msg_simple(place1, errcode, v)
    End Sub
    Public Sub admsing_err_msg(ByRef place As String, ByRef errmsg As String, Optional ByRef v As String = "")
        Dim place1 As String = "admsing: " & place
        err_msg_simple(place1, errmsg, v)
    End Sub

End Class
