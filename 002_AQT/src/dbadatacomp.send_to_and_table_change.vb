' Refreshes parts of the form: build_sendto shows or hides up to ten send-to check boxes from the
' sendto array, and changed_table reloads column data for one table slot and optionally its
' primary key. Both pass any exception to err_msg_simple instead of raising it.
Imports System.Data.OleDb
Imports Syncfusion.Windows.Forms.Edit
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Data.Common
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools


Partial Friend Class dbadatacomp
    Inherits System.Windows.Forms.Form

    Public WithEvents _comfsel_4 As System.Windows.Forms.Button
    Public WithEvents _comfsel_3 As System.Windows.Forms.Button
    Public WithEvents _comfsel_2 As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents btnviewerrfile As System.Windows.Forms.Button
    Public WithEvents btnselerrfile As System.Windows.Forms.Button

#Region " functions for stuff that needs to be done when lots of things happen "
    Private Sub build_sendto()
        'add change sendto options
        Try

            Dim i As Short
            For i = 1 To 10
                ' Slots with an empty description are hidden, so only described entries appear.
                If Len(sendto(i).descr) > 0 Then
                    s(i).Text = sendto(i).descr
                    ' The tag holds the slot number as text, e.g. slot 3 gives "3".
                    s(i).Tag = CStr(Val(CStr(i)))
                    s(i).Visible = True
                    s(i).Checked = sendto(i).default_Renamed
                Else
                    s(i).Visible = False
                End If
            Next i

        Catch ex As System.Exception

            Call err_msg_simple("dbadatacomp > build_sendto: ", ex.Message, "")

        End Try

    End Sub

    Private Sub changed_table(ByRef index As Short, Optional ByRef get_pks As Boolean = True)
        ' this sub gets the column data for the passed table
        ' it also clears the primary key box and gets the primary key (if requested)
        Try
            Call load_xgcols(index)

            ' The key box is cleared and refetched only when the caller asks and dontgetpk is
            ' False; otherwise its text stays.
            If get_pks And Not dontgetpk Then
                Me.txtpk(index).Text = ""
                Call get_pk_for_table(index, True)
            End If

            ' Styling runs after the columns load, whether or not the key was fetched.
            Call set_xgcols_style()

        Catch ex As System.Exception

            Call err_msg_simple("dbadatacomp > changed_table: ", ex.Message, "")

        End Try

    End Sub
#End Region
End Class
