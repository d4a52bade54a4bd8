' Handles a dialog about Oracle access. The checkbox saves the HideOracleMsg setting, and the
' access button runs each system query listed in db.db_group.check_oracle_access and reports the
' result for each. The combo sets opt.UseOracleDBATablesNew, saving and applying it only when the
' value changes. The caller must set db before showing the dialog; if it is Nothing, the access
' button is disabled.
Option Strict Off
Option Explicit On
Imports System.Security.Permissions

Public Class dbaoramsg
    Friend db As AQTDatabase
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub chkmsg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkmsg.CheckedChanged
        Try
            ' Saved immediately on every toggle rather than when OK is pressed.
            Save_Setting("Settings", "HideOracleMsg", set_yn(chkmsg.Checked, False), False, False, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnacc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnacc.Click
        Try
            Dim a As Integer
            Dim s As String
            Dim es As ExSysQuery
            Dim Msg As String

            s = ""
            If db Is Nothing Then Exit Sub

            For Each a In db.db_group.check_oracle_access
                es = Get_System_Query(db, a)
                ' Only a Nothing result is reported as no access; any returned value, even an
                ' empty one, counts as access.
                Msg = disp_colinfo_oneval(db, es.text, Nothing, Nothing, 0, 1, False, True, Nothing, "")
                If s <> "" Then s = s & vbCrLf
                s = s & es.label & ": you "
                If Msg Is Nothing Then s = s & "do not "
                s = s & "have access"
            Next
            MsgBox(s)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub dbaoramsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            initialise_form(Me, False)
            ' AndAlso stops db_group from being read when db is Nothing.
            btnacc.Enabled = db IsNot Nothing AndAlso db.db_group.check_oracle_access IsNot Nothing
            SetButtonImage(btnOK, "OK", Nothing, False)
            SetButtonImage(btnhelp, "help", Nothing, False)
            ' Assigning SelectedIndex can raise cmbdba_SelectedIndexChanged.
            cmbdba.SelectedIndex = opt.UseOracleDBATablesNew.value

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnhelp.Click
        show_help(2395, Me)
    End Sub

    Private Sub cmbdba_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbdba.SelectedIndexChanged
        Try
            ' ResetChanged runs before the assignment so that changed reflects only this
            ' selection. The save and Set_Oracle_DBA_Option_All run only when the value differs.
            opt.UseOracleDBATablesNew.ResetChanged()
            opt.UseOracleDBATablesNew.value = cmbdba.SelectedIndex
            If opt.UseOracleDBATablesNew.changed Then
                opt.UseOracleDBATablesNew.SaveValue("Options")
                Set_Oracle_DBA_Option_All()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
