Partial Class admtab
    ''' <summary>
    ''' Fills the window from the object: a new object (newobj) starts from the defaults, unless it
    ''' is a copy (copying), which reads the definition of the object copied from (copy_from_db);
    ''' otherwise the existing definition is read from the database. Then the grids and the
    ''' sub-objects are filled, and with load_relobjs the related-object lists too (from the copied
    ''' object when copying).
    ''' </summary>
    Private Sub populate_window_data(ByVal newobj As Boolean, ByVal copying As Boolean, ByVal load_relobjs As Boolean)
        Try
            If newobj And Not copying Then
                admin_get_object_defaults_obj(db, adm, True, False)
            ElseIf copying And copy_from_db IsNot Nothing Then
                adm_get_object_values_obj(copy_from_db, adm, tsstatmsg, comabort, True, True, False, "", False, True)
            Else
                adm_get_object_values_obj(db, adm, tsstatmsg, comabort, True, True, False, "", False, True)
            End If
            populate_data(adm, Mode, modeindex, False)
            If Not newobj Or copying Then adm_populate_subobjects_obj(db, adm, Mode)
            If load_relobjs Then
                If copying And copy_adm IsNot Nothing Then
                    populate_relobjects_copyfrom(True)
                Else
                    populate_relobjects(Not newobj)
                End If
            End If
            For Each p As admparm In adm.Parameters
                p.changed = False
                p.Original_Value = p.Value
            Next
            tsstatmsg.Text = ""
        Catch ex As Exception
            err_msg_simple(ADM_TAB & "populate_window_data", ex.Message, "")
        End Try
    End Sub
End Class
