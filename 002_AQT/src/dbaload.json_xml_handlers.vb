' Keeps the form's load options and change flags in step with its controls, and drives choosing a
' JSON or XML source. Naming a JSON or XML file parses the whole file into a full element tree and
' lists the arrays it holds in a second combo. Choosing an array there pulls that array out of the
' tree, infers its column datatypes and resets the source. Most option handlers set
' something_changed and redo_source_data so later steps know the source data must be rebuilt.
' While loading_table_list or do_not_load_tab_cols is set, the file combo handlers skip parsing.
Imports System.Collections.ObjectModel
Imports System.Data.OleDb
Imports System.IO
Imports Xceed.Chart.Server
Imports Xceed.Grid
Imports Xceed.Editors
Imports Xceed.Utils.ImportExport
Imports Syncfusion.Windows.Forms.Edit
Imports System.IO.Compression
Imports aqtdbinterface
Partial Friend Class dbaload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, the file and element combo handlers return at once, so filling those combos from
    ''' code does not start a parse or an array extraction.
    ''' </summary>
    Dim loading_table_list As Boolean


    ''' <summary>
    ''' Only marks the source data for rebuilding; load_options is not changed here.
    ''' </summary>
    Private Sub chkxldates_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkxldates.CheckedChanged
        redo_source_data = True
    End Sub
    ''' <summary>
    ''' Validates the options first and stops if set_options rejects them. For table ("T") or query
    ''' ("Q") sources, the source database is passed as a second database only when it is a
    ''' different object from the target db. The options travel to the batch entry as the string
    ''' from load_options.ToString().
    ''' </summary>
    Private Sub menbatch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menbatch.Click
        Try
            Dim ok As Boolean = True
            If Not set_options(ok) Then Return
            Dim olddb As AQTDatabase = Nothing
            If load_options.source_type = "T" Or load_options.source_type = "Q" Then
                If Not Object.Equals(db, source_db) Then olddb = source_db
            End If
            Dim s As String = load_options.ToString()
            ShowBatchAdd(db, olddb, s, "")

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves four checkboxes and the ignore text box. Whichever control fires, it
    ''' copies the blank, comma-removal, right-trim and ignore-if values together, so those options
    ''' always match the controls.
    ''' </summary>
    Private Sub chkfblank_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkfblank.CheckedChanged, chkcommadec.CheckedChanged, chkrtrim.CheckedChanged, chkremcom.CheckedChanged, txtignore.TextChanged
        something_changed = True
        redo_source_data = True

        load_options.ignoreblank = chkfblank.Checked
        load_options.remove_commas = chkremcom.Checked
        load_options.right_trim_strings = chkrtrim.Checked

        load_options.IgnoreIf = txtignore.Text


    End Sub

    ''' <summary>
    ''' Rebuilds colfunctions from the paired coltypes and colfuncs text box collections, which are
    ''' 1-based. A pair is kept only when both boxes hold text, so a type with no function is
    ''' dropped. The bound comes from colfuncs.Count, so coltypes must have at least that many
    ''' items.
    ''' </summary>
    Private Sub SaveColumnFunctions()
        load_options.colfunctions.Clear()
        For i As Int16 = 1 To colfuncs.Count
            If CType(coltypes.Item(i), TextBox).Text <> "" And CType(colfuncs.Item(i), TextBox).Text <> "" Then
                Dim colfunc As New AQTLoadOptions.colfunction_type
                colfunc.coltype = CType(coltypes.Item(i), TextBox).Text
                colfunc.colfunction = CType(colfuncs.Item(i), TextBox).Text
                load_options.colfunctions.Add(colfunc)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Mirrors the native setting into the raw checkbox. When this changes its state, chkxlraw's
    ''' handler runs and updates load_options.
    ''' </summary>
    Private Sub chkxlnative_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkxlnative.CheckedChanged
        chkxlraw.Checked = chkxlnative.Checked
    End Sub
    Private Sub chkxlraw_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkxlraw.CheckedChanged
        something_changed = True
        redo_source_data = True

        load_options.xl_use_raw_value = chkxlraw.Checked


    End Sub

    ''' <summary>
    ''' Fills the output boxes from the defaults: index 2 gets the report file, 0 the duplicate file
    ''' and 1 the error file. Exceptions are swallowed.
    ''' </summary>
    Private Sub btndef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btndef.Click
        Try
            If Not load_options Is Nothing Then
                _txtoutfile_2.Text = load_options.default_reportfile
                _txtoutfile_0.Text = load_options.default_dupfile
                _txtoutfile_1.Text = load_options.default_errorfile
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The dialog opens at the current combo text. An empty result (cancel) leaves the combo alone.
    ''' Setting the combo text fires cmbjson_TextChanged, which parses the chosen file.
    ''' </summary>
    Private Sub btnseljson_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnseljson.Click
        Try
            Dim mask As String = "JSON Files (*.json)|*.json|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            Dim s As String = cmbjson.Text
            Dim suggested_file_name As String = get_open_file_name(s, mask, 1, "", Nothing, "")
            If suggested_file_name = "" Then Return
            cmbjson.Text = suggested_file_name
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btneditjson_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btneditjson.Click
        EditFile(cmbjson.Text)
    End Sub
    ''' <summary>
    ''' Whole parsed trees of the current files, kept so an array can be pulled out again without
    ''' rereading the file; the JSON tree is also handed to the file viewer.
    ''' </summary>
    Dim jsonelements_full As Collection
    Dim xmlelements_full As Collection

    ''' <summary>
    ''' jsoncolinfo is cleared before the error check, so a failed parse leaves no stale column
    ''' types behind. cmbjsonE ends up showing the fullpath value left by JSON_Get_Arrays, and
    ''' setting its text fires cmbjsonE_TextChanged, which extracts that array.
    ''' </summary>
    Private Sub cmbjson_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbjson.TextChanged
        Dim errmsg As String = ""
        Dim arrays As Collection
        Try
            If loading_table_list Or do_not_load_tab_cols Then Return

            cmbjsonE.Items.Clear()
            jsonelements_full = JSON_ReadFile(cmbjson.Text, Nothing, ToolStripStatusLabel1, comabort, errmsg)
            jsoncolinfo = Nothing
            If errmsg <> "" Then
                ToolStripStatusLabel1.Text = errmsg
                Return
            End If

            If jsonelements_full Is Nothing Then Return
            Dim fullpath As String = ""
            arrays = JSON_Get_Arrays(jsonelements_full, fullpath)

            cmbjsonE.Items.Clear()
            For Each item As ModString.twovals In arrays
                cmbjsonE.Items.Add(item)
            Next item

            cmbjsonE.Text = fullpath
            ' An empty collection means the parser found no array to load from.
            If arrays.Count = 0 Then
                ToolStripStatusLabel1.Text = "Cannot find data in your JSON file"
            End If

        Catch ex As Exception
            ToolStripStatusLabel1.Text = ex.Message
        End Try
    End Sub

    Private Sub btnviewjson_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnviewjson.Click

        Try
            Dim s1 As String
            s1 = read_file(cmbjson.Text, 0, False, True, False, True, True, "")
            ' The title notes the length when the text runs past 49000 characters; the parsed JSON
            ' tree goes to the viewer along with the raw text.
            msg_box(s1, Me, cmbjson.Text & IIf(Len(s1) > 49000, " (first " & Len(s1) & " bytes)", ""), True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, True, jsonelements_full)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' SelectedItem is Nothing when the text was typed or set without picking a list entry, so the
    ''' label is cleared. The array is still looked up by the combo text, its datatypes are
    ''' inferred, and reset_source rebuilds the source from it.
    ''' </summary>
    Private Sub cmbjsonE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbjsonE.TextChanged
        Try
            If loading_table_list Then Return
            Dim jj As ModString.twovals = cmbjsonE.SelectedItem
            If jj Is Nothing Then
                lbljson.Text = ""
            Else
                lbljson.Text = jj.s2 & " items"
            End If

            jsonelements = JSON_Get_One_Array(jsonelements_full, cmbjsonE.Text)
            jsoncolinfo = JSON_Get_Datatypes(jsonelements)
            reset_source()


            something_changed = True
            ToolStripStatusLabel1.Text = "JSON file has " & format_word("element", jsonelements.Count, False)
        Catch ex As Exception
            ToolStripStatusLabel1.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the JSON picker: setting cmbxml.Text fires cmbxml_TextChanged, which parses the
    ''' file.
    ''' </summary>
    Private Sub btnselxml_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnselxml.Click
        Try
            Dim mask As String = "XML Files (*.xml)|*.xml|Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            Dim s As String = cmbxml.Text
            Dim suggested_file_name As String = get_open_file_name(s, mask, 1, "", Nothing, "")
            If suggested_file_name = "" Then Return
            cmbxml.Text = suggested_file_name
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btneditxml_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btneditxml.Click
        EditFile(cmbxml.Text)
    End Sub
    Private Sub btnviewxml_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnviewxml.Click

        Try
            Dim s1 As String
            s1 = read_file(cmbxml.Text, 0, False, True, False, True, True, "")
            ' Unlike the JSON view, this passes no parsed tree, so only the raw text is shown.
            msg_box(s1, Me, cmbxml.Text & IIf(Len(s1) > 49000, " (first " & Len(s1) & " bytes)", ""), True, False, False, False, Nothing, False, Nothing, False, 0, False, True, "", False, False, Nothing)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The parsed XML goes through the same JSON_Get_Arrays helper as JSON, so both formats share
    ''' the array listing and later extraction. xmlcolinfo is cleared before the error check for the
    ''' same reason as jsoncolinfo.
    ''' </summary>
    Private Sub cmbxml_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbxml.TextChanged
        Dim errmsg As String = ""
        Dim tablerootname As String = ""
        Dim arrays As Collection
        Try
            If loading_table_list Or do_not_load_tab_cols Then Return

            ToolStripStatusLabel1.Text = ""
            cmbxmlE.Items.Clear()
            xmlelements_full = XML_ReadFile(cmbxml.Text, tablerootname, errmsg)
            xmlcolinfo = Nothing
            If errmsg <> "" Then
                ToolStripStatusLabel1.Text = errmsg
                Return
            End If
            If xmlelements_full Is Nothing Then Return
            Dim fullpath As String = ""
            arrays = JSON_Get_Arrays(xmlelements_full, fullpath)

            cmbxmlE.Items.Clear()
            For Each item As ModString.twovals In arrays
                cmbxmlE.Items.Add(item)
            Next item

            cmbxmlE.Text = fullpath
            If arrays.Count = 0 Then
                ToolStripStatusLabel1.Text = ("Cannot find data in your XML file")
            End If
        Catch ex As Exception
            ToolStripStatusLabel1.Text = ex.Message
        End Try
    End Sub


    ''' <summary>
    ''' Mirrors cmbjsonE_TextChanged for XML. The chosen array is pulled from xmlelements_full by
    ''' the combo text and typed with JSON_Get_Datatypes before the source is reset.
    ''' </summary>
    Private Sub cmbxmlE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbxmlE.TextChanged
        Try
            If loading_table_list Then Return
            Dim jj As ModString.twovals = cmbxmlE.SelectedItem
            If jj Is Nothing Then
                lblxml.Text = ""
            Else
                lblxml.Text = jj.s2 & " items"
            End If
            xmlelements = JSON_Get_One_Array(xmlelements_full, cmbxmlE.Text)
            xmlcolinfo = JSON_Get_Datatypes(xmlelements)
            reset_source()


            something_changed = True
            ToolStripStatusLabel1.Text = "XML file has " & format_word("element", xmlelements.Count, False)
        Catch ex As Exception
            ToolStripStatusLabel1.Text = ex.Message
        End Try
    End Sub

End Class
