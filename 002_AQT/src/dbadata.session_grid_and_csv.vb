''' <summary>
''' Session save and restore of the data window, opening a delimited file into its grid, the
''' text search started from the find dialog, the grid display options and the re-run after a
''' change of the query parameters.
''' </summary>
Partial Class dbadata

    ''' <summary>
    ''' Writes the main grid (grid number 0) or, with linked, the related grid (number 1) with
    ''' its layout to the data session's folder, where SessLoadGrid reads it back.
    ''' </summary>
    Private Sub SessionSaveGrid(ByVal main As Boolean, ByVal data_session As datasession, ByVal linked As Boolean)
        Try
            If data_session Is Nothing Then Exit Sub
            data_session.CreateSessionDir()
            Dim gridno As Short = IIf(linked, 1, 0)
            Dim xg As Xceed.Grid.GridControl = IIf(linked, xgRel, xgData)
            Dim gridfile As String = data_session.GetDataGridFileName(gridno)
            Dim layoutfile As String = data_session.GetDataGridLayoutFileName(gridno)
            If Not linked Then save_layout(layoutfile, False)
            Dim flockedtype As Integer = 0
            Dim flocked As Boolean = False
            If linked Then AreExportingLinkedGRid = True
            grid_export_to_file(dbadata_dbname, xg, 0, gridfile, layoutfile, stylesheet, ToolStripStatusLabel1, Nothing, False, qinfo,
                                dbadata_rtime, flockedtype, flocked, sbutt.Text, "", "", False, dbadata_elap, False, abortbutton)
        Catch ex As Exception
            err_msg_debug("dbadata > SessionSaveGrid", ex.Message, "")
        Finally
            If linked Then AreExportingLinkedGRid = False
        End Try
    End Sub

    ''' <summary>
    ''' Puts the window back as the data session saved it: the caption, the related query and
    ''' the current row.
    ''' </summary>
    Friend Sub SessSetWindowFromSession(ByVal data_session As datasession)
        Try
            With data_session
                If .caption.parmvalue <> "" Then dbadata_button_caption = .caption.parmvalue
                If is_yes(.show_related.parmvalue) And .related_query.parmvalue <> "" And Not show_related Then
                    show_related = True
                    Setup_Related_Items(True)
                    cmbrel.Text = .related_query.parmvalue
                End If
                If IsNumeric(.Currentrow.parmvalue) Then
                    Dim r As Integer = CInt(.Currentrow.parmvalue)
                    If r >= 0 And r < xgData.DataRows.Count Then
                        xgData.CurrentRow = xgData.DataRows(r)
                        xgData.CurrentRow.BringIntoView()
                    End If
                End If
            End With
        Catch ex As Exception
            err_msg_debug("dbadata > SessSetWindowFromSession", ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid from a delimited file with the delimiter, string delimiter, encoding,
    ''' heading and row limit chosen in dbaopencsv. nrows returns the number of rows read and
    ''' elapsed the time taken.
    ''' </summary>
    Friend Sub OpenCSVFile(ByVal filename As String, ByVal shortname As String, ByVal append As Boolean, ByRef elapsed As String, ByRef nrows As Integer)
        Dim starttime As Single = DateAndTime.Timer
        Dim sr As System.IO.StreamReader = Nothing
        nrows = 0
        Try
            Dim delim As String = load_delim_decode(dbaopencsv.delim)
            If delim = "" Then delim = ","
            Dim sdelim As String = dbaopencsv.sdelim & ""
            Dim enc = Get_Encoding(dbaopencsv.enc)
            If enc IsNot Nothing Then
                sr = New System.IO.StreamReader(filename, enc)
            Else
                sr = New System.IO.StreamReader(filename)
            End If
            xgData.BeginInit()
            If Not append Then
                xgData.DataRows.Clear()
                xgData.Columns.Clear()
            End If
            Dim first As Boolean = True
            Do While Not sr.EndOfStream
                Dim line As String = sr.ReadLine()
                Do While sdelim <> "" AndAlso ((line.Length - line.Replace(sdelim, "").Length) \ sdelim.Length) Mod 2 = 1 AndAlso Not sr.EndOfStream
                    line = line & vbCrLf & sr.ReadLine()
                Loop
                Dim fields() As String = ModLoad.load_source_reader.split_fields(line, delim, sdelim)
                If first Then
                    first = False
                    If xgData.Columns.Count = 0 Then
                        For i As Integer = 0 To fields.Length - 1
                            Dim n As String = IIf(dbaopencsv.hascolnames AndAlso fields(i) <> "", fields(i), "Col" & (i + 1).ToString)
                            Dim k As Integer = 1
                            Dim name As String = n
                            Do While xgData.Columns(name) IsNot Nothing
                                k += 1
                                name = n & "_" & k
                            Loop
                            xgData.Columns.Add(New Xceed.Grid.Column(name, GetType(String)))
                            xgData.Columns(name).Title = n
                        Next
                    End If
                    If dbaopencsv.hascolnames Then Continue Do
                End If
                ' a longer line gets more columns
                Do While xgData.Columns.Count < fields.Length
                    Dim name As String = "Col" & (xgData.Columns.Count + 1).ToString
                    xgData.Columns.Add(New Xceed.Grid.Column(name, GetType(String)))
                Loop
                Dim r As Xceed.Grid.DataRow = xgData.DataRows.AddNew()
                For i As Integer = 0 To fields.Length - 1
                    r.Cells(i).Value = fields(i)
                Next
                r.EndEdit()
                nrows += 1
                If dbaopencsv.maxrows > 0 And nrows >= dbaopencsv.maxrows Then Exit Do
            Loop
        Catch ex As Exception
            err_msg_simple("dbadata > OpenCSVFile", ex.Message, "")
        Finally
            If sr IsNot Nothing Then sr.Close()
            Try
                xgData.EndInit()
            Catch
            End Try
        End Try
        Dim t As Single = DateAndTime.Timer - starttime
        elapsed = format_elapsed(t)
        ToolStripStatusLabel1.Text = format_word("row", nrows) & " read from " & shortname
    End Sub

    ''' <summary>
    ''' Starts a new search for the find dialog's text from the first cell.
    ''' </summary>
    Private Sub FindText()
        If xgData.DataRows.Count = 0 Or xgData.Columns.Count = 0 Then Exit Sub
        If datasearch_style = 0 Then
            findit(0, 0, False, False, True)
        Else
            findit2(0, 0, datasearch_style)
        End If
    End Sub

    ''' <summary>
    ''' Applies the display options (column widths, row heights, row numbers, group-by row) to
    ''' the data grid.
    ''' </summary>
    Friend Sub GridSetOptionsD()
        GridSetOptions(xgData, True, True)
    End Sub

    ''' <summary>
    ''' The query parameters were changed in the parameters panel: runs the query again with them.
    ''' </summary>
    Friend Sub RunChangedParms()
        refresh_data(1, False, True, True, True)
    End Sub
End Class
