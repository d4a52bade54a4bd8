' Runs a multi-object comparison between two databases and fills the list of comparison options
' for the form. do_compare_mult copies the schemas, filter text, object name and both connections
' into the comparison object, then passes them to sysadmin.adm_compare_mult_xg, which gets the
' results grid and status label. load_compare_options makes sure adm(1) matches the current
' dbg(1), then lists each option title with its checked state. Errors in either routine are
' reported through err_msg_simple instead of propagating.
Imports Xceed.Grid
Imports System.Drawing.Color
Imports Microsoft.Win32
Imports System.IO
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Xceed.Grid.DataCard

Partial Class admcompare
    Inherits System.Windows.Forms.Form

    'functions in this file... 
    '   do_compare_mult
    '   load_compare_options
    '------------------------------------------------------

    Public WithEvents chkschema As System.Windows.Forms.CheckBox
    Private WithEvents xglegend As Xceed.Grid.GridControl
    Private WithEvents dataRowTemplate4 As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow4 As Xceed.Grid.ColumnManagerRow
    Private WithEvents xgresults As Xceed.Grid.GridControl
    Private WithEvents dataRowTemplate3 As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow3 As Xceed.Grid.ColumnManagerRow
    Private WithEvents xgsub As Xceed.Grid.GridControl
    Private WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Private WithEvents xgdetail As Xceed.Grid.GridControl
    Private WithEvents dataRowTemplate2 As Xceed.Grid.DataRow
    Private WithEvents ColumnManagerRow2 As Xceed.Grid.ColumnManagerRow
    Public WithEvents btnrscript As System.Windows.Forms.Button
    Public WithEvents btnvscript As System.Windows.Forms.Button
    Public WithEvents btnpause As System.Windows.Forms.Button
    Public WithEvents chkauto As System.Windows.Forms.CheckBox
    Public WithEvents chkredefname As System.Windows.Forms.CheckBox
    Public WithEvents chkredef As System.Windows.Forms.CheckBox

    Private Sub do_compare_mult(objcomp As aqtobjcomp)
        Try
            ' The abort flag is cleared before the run so an abort from an earlier comparison
            ' cannot stop this one.
            abort2 = False

            objcomp.schema(0) = Trim(creator(0))
            objcomp.schema(1) = Trim(creator(1))
            objcomp.filt = txtfilter.Text
            ' Only the second database name is filled in here; dbname(0) is left as the comparison
            ' object already holds it.
            objcomp.dbname(1) = dbname
            objcomp.objname = objname
            objcomp.db(0) = db(0)
            objcomp.db(1) = db(1)

            sysadmin.adm_compare_mult_xg(db, action_number, adm, xgresults, comabort, ToolStripStatusLabel1, compare_obj, objcomp)

            ' Cleared again after the run so an abort requested during this comparison does not
            ' carry into the next.
            abort2 = False

        Catch ex As Exception
            err_msg_simple("admcompare > do_compare_mult: ", ex.Message, "")
        End Try



    End Sub


    Private Sub load_compare_options()
        Try
            ' With no first admin object there is nothing to compare, so the existing list is left
            ' untouched.
            If adm(0) Is Nothing Then Exit Sub
            Dim i As Short
            Dim z1 As Short
            Dim xobj As sysadmin.compare_obj_type
            ' The second admin object is rebuilt only when dbg(1) is set and differs from the one
            ' last loaded; the same dbg(1) reuses adm(1).
            If (Not dbg(1) Is Nothing) And (Not Object.Equals(dbg(1), old_dbg)) Then       'AUTO
                ' A previously loaded second object is dropped before a fresh one is built for the
                ' new dbg(1).
                If Not old_dbg Is Nothing Then adm(1) = Nothing
                ' old_dbg is updated before get_parms and cleared again if the lookup fails, so a
                ' failed lookup is retried on a later call with the same dbg(1).
                old_dbg = dbg(1)
                adm(1) = New admobj
                If Not adm(1).get_parms(dbg(1), db(1), action_number(1), True, False, True, True, 0, True, "") Then
                    MsgBox("AQT admin component cannot find the definition of object " & objname & """ in " & db(1).name)
                    old_dbg = Nothing
                    Exit Sub
                End If
            End If
            compare_objects_list = sysadmin.adm_load_compare_options(adm, db, objname)
            lstcomp.Items.Clear()
            z1 = compare_objects_list.Count
            ' The list is read from index 1 to Count, so an empty list leaves the checklist empty.
            For i = 1 To z1
                xobj = compare_objects_list.Item(i)
                lstcomp.Items.Add(xobj.title)
                ' The new item is always the last one, so its index is Count - 1.
                lstcomp.SetItemChecked(lstcomp.Items.Count - 1, xobj.Do_Compare)
            Next
            If lstcomp.Items.Count > 0 Then Me.lstcomp.SelectedIndex = 0
        Catch ex As Exception
            err_msg_simple("admcompare > load_compare_options: ", ex.Message, "")
        End Try

    End Sub


End Class
