' Applies the finishing formatting to an exported worksheet and then saves, and optionally closes,
' the export, through either Syncfusion XlsIO (the native path, xsI and xwI) or Excel COM interop
' (xs and xw). export_format_excel_data runs once the data rows are written: it styles the header
' row, sets per-column number formats (COM fast mode only), styles a total row, sets fonts and
' autofits, runs a macro and protects the sheet. export_save_close_excel comes after it, and on
' the native path it calls SaveExcelFile before saving and closing every workbook the engine
' holds. Both export_format_excel_data and export_save_close_excel use On Error Resume Next, so a
' failing step is skipped and the rest still runs.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Module ModExport
    Private Sub export_format_excel_data(ByRef export_options As export_options_type, ByVal xs As Excel.Worksheet, ByVal xsI As Syncfusion.XlsIO.IWorksheet,
                       ByVal xl_use_native_export As Boolean, ByRef xlrowno As Integer, ByVal xlstartcol As Integer, ByVal num_rows_written As Integer, ByVal visibleColNum As Integer, ByVal numcols As Integer,
                       ByVal ct() As String, ByVal xlheader_row As Integer, ByVal xlstartrow As Integer, ByVal excelfmt() As String,
                       ByVal has_total_row As Boolean, ByVal HaveSetColWidths As Boolean, ByVal Native_Error As Boolean)

        Const pname As String = "export_format_excel_data"

        ' Any failing statement is skipped and execution continues, so a missing sheet or a failed
        ' COM call leaves the formatting partly applied without raising an error.
        On Error Resume Next

        If xl_use_native_export Then
            If xsI IsNot Nothing Then
                xsI.Activate()
            End If
        Else
            If xs IsNot Nothing Then
                xs.Activate()
            End If
        End If


        ' The header row spans visibleColNum columns from xlstartcol, e.g. xlstartcol 2 and
        ' visibleColNum 5 styles columns 2 to 6 of xlheader_row.
        If export_options.inc_colheaders Then


            ' Native styling: light yellow fill, thin borders with both diagonals hidden, and bold
            ' text.
            If xl_use_native_export Then
                If xsI IsNot Nothing Then
                    Dim rn As Syncfusion.XlsIO.IRange
                    rn = xsI.Range(xlheader_row, xlstartcol, xlheader_row, xlstartcol + visibleColNum - 1)  '18/01/2018 changed from xs.pagesetup.printtitlerows() which was causing Excel to fail
                    rn.CellStyle.Color = Color.LightYellow
                    rn.Borders.LineStyle = Syncfusion.XlsIO.ExcelLineStyle.Thin
                    rn.CellStyle.Borders(Syncfusion.XlsIO.ExcelBordersIndex.DiagonalDown).ShowDiagonalLine = False
                    rn.CellStyle.Borders(Syncfusion.XlsIO.ExcelBordersIndex.DiagonalUp).ShowDiagonalLine = False
                    rn.CellStyle.Font.Bold = True
                    If rn IsNot Nothing And xa IsNot Nothing Then
                        xs(xs.Cells(xlheader_row, xlstartcol), xs.Cells(xlheader_row, xlstartcol + visibleColNum - 1)).Select()
                        xa.Selection.interior.colorindex = 36
                        xa.Selection.Borders.LineStyle = 1
                        xa.Selection.font.bold = True
                    End If
                End If
            Else
                ' COM styling works on the selection, so the range is selected first and then
                ' coloured, bordered and made bold.
                If xs IsNot Nothing And xa IsNot Nothing Then
                    xs(xs.Cells(xlheader_row, xlstartcol), xs.Cells(xlheader_row, xlstartcol + visibleColNum - 1)).Select()
                    xa.Selection.interior.colorindex = 36
                    xa.Selection.Borders.LineStyle = 1
                    xa.Selection.font.bold = True
                End If
            End If

        End If

        Dim k, c, r As Integer

        ' Column k indexes excelfmt from 1, and number formats are set here only on the COM path
        ' in fast mode; the native path skips the body of this loop.
        For k = 1 To visibleColNum

            If xl_use_native_export = False Then 'using COM interop

                'unicode ending 03/09/2012 - for large exports only maybe use the PasteSpecial at end of code href ModExport.vb#export_set_date_format_after

                If export_options.xl_fastmode Then

                    If xs IsNot Nothing Then
                        ' With headers included the data starts one row below xlstartrow,
                        ' otherwise at xlstartrow itself.
                        If export_options.inc_colheaders Then
                            r = xlstartrow + 1 '1st data row
                        Else
                            r = xlstartrow '1st data row is header
                        End If
                        c = xlstartcol + k - 1

                        Dim j As Integer
                        ' Any column whose format string contains "yyyy" is handled as a date
                        ' column.
                        If excelfmt(k).Contains("yyyy") Then

                            'DATE
                            If export_options.xl_bulk_date_formatting Then
                                ' Bulk mode samples at most the first 100 rows from r to find the
                                ' longest cell text that IsDate accepts, then sets one format for
                                ' the whole column.
                                Dim maxlen, row As Integer
                                maxlen = 0
                                row = 0
                                For j = r To xlrowno
                                    Dim t As String
                                    t = CStr(xs(xs.Cells(j, c), xs.Cells(j, c)).value)
                                    Dim l As Integer
                                    l = Len(t)
                                    If l >= maxlen And IsDate(t) Then
                                        maxlen = l
                                    End If
                                    row += 1
                                    If row >= 100 Then Exit For
                                Next
                                ' The format is cut to that length, e.g. "dd/mm/yyyy hh:mm:ss"
                                ' with a longest date text of "01/02/2020" (10 characters) gives
                                ' "dd/mm/yyyy". If nothing of 10 or more characters passes IsDate,
                                ' the column is left unformatted.
                                If maxlen >= 10 Then
                                    xs(xs.Cells(r, c), xs.Cells(xlrowno, c)).NumberFormat = Left(excelfmt(k), maxlen) 'also mod in gmex_format_columns(); "& ".00" removed as per bug report S16691.
                                End If
                            Else
                                ' Per-cell mode trims the format to each cell's own text length,
                                ' so a cell holding only a date and one holding a date and time
                                ' get different formats.
                                For j = r To xlrowno
                                    Dim t As String
                                    t = CStr(xs(xs.Cells(j, c), xs.Cells(j, c)).value)
                                    Dim l As Integer
                                    l = Len(t)
                                    If l >= 10 And IsDate(t) Then
                                        xs(xs.Cells(j, c), xs.Cells(j, c)).NumberFormat = Left(excelfmt(k), l) 'also mod in gmex_format_columns(); "& ".00" removed as per bug report S16691.
                                    End If
                                Next
                            End If
                        Else
                            If export_options.xl_format_numbers_as_numeric Then
                                'If excelfmt is "@" then look at cell contents & if number then format cell as General. Don't want to convert data.
                                If excelfmt(k) = "@" Then
                                    ' Each cell of an "@" (text) column whose text IsNumeric gets
                                    ' "General", and the rest keep "@", so numeric-looking values
                                    ' are shown as numbers while the cell values themselves are
                                    ' not rewritten.
                                    For j = r To xlrowno
                                        Dim t As String
                                        Dim tempfmt As String
                                        tempfmt = excelfmt(k)
                                        t = CStr(xs(xs.Cells(j, c), xs.Cells(j, c)).value)
                                        If IsNumeric(t) Then
                                            tempfmt = "General"
                                        End If
                                        xs(xs.Cells(j, c), xs.Cells(j, c)).NumberFormat = tempfmt
                                    Next
                                Else
                                    xs(xs.Cells(r, c), xs.Cells(xlrowno, c)).NumberFormat = excelfmt(k)
                                End If
                            Else
                                xs(xs.Cells(r, c), xs.Cells(xlrowno, c)).NumberFormat = excelfmt(k)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        If xl_use_native_export = False And export_options.xl_fastmode Then
            ' The Copy below replaces the clipboard contents, so the current clipboard text is
            ' kept here and put back at the end of this block.
            Dim copy_buff As String = clipboard_get()

            'This pastespecial copies the value from the last cell of data so that null cells which already have the correct number format pick it ups an replicate when next nums are entered.

            xs.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Offset(0, 1).Copy()

            ' This pass covers all numcols columns, whereas the formatting loop above covered only
            ' visibleColNum.
            For k = 1 To numcols

                c = xlstartcol + k - 1

                'The "N" datatype type may be removed once all sections have been updated to dba_getdataXD and num cols are passed as string type
                'The "C" type should be converted to string for numeric excel data but must be pasted back in as string afterwards also, otherwise removes leading zeros. 
                If ct(k) = "N" Or ct(k) = "D" Or ct(k) = "T" Or ct(k) = "S" Then
                    xs(xs.Cells(xlstartrow, c), xs.Cells(xlrowno, c)).Select()
                    xa.Selection.PasteSpecial(Paste:=CShort(-4163), Operation:=CShort(2)) ' (xlPasteValuesAndNumberFormats, xlPasteSpecialOperationMultiply)
                End If

                ' Text columns with the "@" format get the same paste only on cells whose text
                ' IsNumeric, one cell at a time.
                If ct(k) = "C" And export_options.xl_format_numbers_as_numeric And excelfmt(k) = "@" Then
                    Dim j As Integer
                    For j = r To xlrowno
                        Dim t As String
                        t = CStr(xs(xs.Cells(j, c), xs.Cells(j, c)).value)
                        If IsNumeric(t) Then
                            xs(xs.Cells(j, c), xs.Cells(j, c)).Select()
                            xa.Selection.PasteSpecial(Paste:=CShort(-4163), Operation:=CShort(2)) ' (xlPasteValuesAndNumberFormats, xlPasteSpecialOperationMultiply)
                        End If
                    Next

                End If

            Next k

            clipboard_copy(copy_buff)
        End If

        ' The total row is taken to be the last written row, xlrowno, across the visible columns.
        If has_total_row Then
            If xl_use_native_export Then
                If xsI IsNot Nothing Then
                    Dim rn As Syncfusion.XlsIO.IRange
                    rn = xsI.Range(xlrowno, xlstartcol, xlrowno, xlstartcol + visibleColNum - 1)
                    Dim st As Syncfusion.XlsIO.IStyle
                    st = rn.CellStyle
                    st.Font.Bold = True
                    ' Native total row: bold text, a thin top edge and a double bottom edge.
                    st.Borders(Syncfusion.XlsIO.ExcelBordersIndex.EdgeTop).LineStyle = Syncfusion.XlsIO.ExcelLineStyle.Thin
                    st.Borders(Syncfusion.XlsIO.ExcelBordersIndex.EdgeBottom).LineStyle = Syncfusion.XlsIO.ExcelLineStyle.Double
                    st = Nothing

                End If
            Else
                If xs IsNot Nothing And xa IsNot Nothing Then
                    xs(xs.Cells(xlrowno, xlstartcol), xs.Cells(xlrowno, xlstartcol + visibleColNum - 1)).Select()
                    ' COM total row: bold text, a medium continuous top edge and a thick double
                    ' bottom edge.
                    xa.Selection.font.bold = True
                    With xa.Selection.Borders(Syncfusion.XlsIO.ExcelBordersIndex.EdgeTop)
                        .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                        .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                    End With
                    With xa.Selection.Borders(Syncfusion.XlsIO.ExcelBordersIndex.EdgeBottom)
                        .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDouble
                        .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                    End With
                End If
            End If
        End If

        If xl_use_native_export Then

            Dim rn2 As Syncfusion.XlsIO.IRange
            rn2 = Nothing
            ' When Native_Error is set, the native autofit step is skipped entirely.
            If Not Native_Error Then
                If xsI IsNot Nothing Then

                    rn2 = xsI.Range(xlstartrow, xlstartcol, xlrowno, xlstartcol + numcols - 1)

                    ' Column autofit runs only when widths were not already set, and then on every
                    ' column in the worksheet's Columns collection.
                    If Not HaveSetColWidths Then 'AutoFit columns
                        Dim i As Integer
                        For i = 1 To xsI.Columns.Length
                            xsI.AutofitColumn(i)
                        Next
                    End If

                    If rn2 IsNot Nothing Then
                        rn2 = Nothing
                    End If

                End If

            End If

        Else

            If xs IsNot Nothing And xa IsNot Nothing Then
                ' The range covers all numcols columns from xlstartrow to xlrowno. It gets the
                ' configured data font and size, top vertical alignment, and autofitted columns.
                xs(xs.Cells(xlstartrow, xlstartcol), xs.Cells(xlrowno, xlstartcol + numcols - 1)).Select()
                xa.Selection.font.Name = opt.dbadata_fontname.value
                xa.Selection.font.size = opt.dbadata_fontsize.value
                xa.Selection.Columns.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                xa.Selection.Columns.Autofit() '21 Aug 2018
            End If


        End If


        ' A macro named in the options runs only on the COM path; the native export never runs it.
        If export_options.run_macro <> "" Then
            If Not xl_use_native_export Then
                xa?.Run(export_options.run_macro)
            End If
        End If

        ' Protection is applied after all the formatting steps above, so those steps act on a
        ' sheet that is not yet protected.
        If export_options.worksheet_password <> "" Then
            If xl_use_native_export Then
                xsI?.Protect(export_options.worksheet_password)
            Else
                xs?.Protect(export_options.worksheet_password)
            End If
        End If

        ' 15 Aug 2021
        If xl_use_native_export = False Then
            ' Selecting the first row at the start column leaves the COM sheet positioned at the
            ' top of the export.
            xs?.Cells(1, xlstartcol).Select()
        End If

    End Sub

    ''' <summary>
    ''' The references are ByRef so that the native path can clear the caller's worksheet and engine
    ''' variables once the workbooks are closed.
    ''' </summary>
    Private Sub export_save_close_excel(ByRef excelEngine As Syncfusion.XlsIO.ExcelEngine, ByRef xwI As Syncfusion.XlsIO.IWorkbook, ByRef xsI As Syncfusion.XlsIO.IWorksheet, ByRef xsmI As Syncfusion.XlsIO.IWorksheet, ByRef xw As Excel.Workbook, ByRef xa As Excel.Application, ByRef xs As Excel.Worksheet, ByVal xl_use_native_export As Boolean, ByVal close_excel_engine As Boolean)

        Const pname As String = "export_save_close_excel"

        On Error Resume Next

        If xl_use_native_export Then

            ' The main native workbook is saved first through SaveExcelFile, which catches and
            ' reports its own exceptions.
            SaveExcelFile(xwI)

            ' Every workbook the engine holds is first gathered into a separate collection, so the
            ' loop that saves and closes them does not iterate the engine's own Workbooks
            ' collection.
            Dim wworkbooks As Collection
            wworkbooks = New Collection

            Dim cwb As Syncfusion.XlsIO.IWorkbook

            If Not excelEngine Is Nothing Then
                For Each cwb In excelEngine.Excel.Workbooks

                    wworkbooks.Add(cwb)
                Next cwb
            End If

            For Each cwb In wworkbooks
                With cwb
                    ' Only unsaved workbooks are saved, but every workbook is closed.
                    If .Saved = False Then
                        If dbug Then mod_trace(pname, "Saving native export file", "", "", "", "", "", "", "")
                        .Save()
                    End If
                    .Close()
                End With
            Next

            If Not xsI Is Nothing Then xsI = Nothing
            If Not xsmI Is Nothing Then xsmI = Nothing

            ' The engine is disposed only when the caller asks for it. ThrowNotSavedOnDestroy is
            ' cleared first so that disposing does not raise over unsaved workbooks.
            If Not excelEngine Is Nothing And close_excel_engine Then
                excelEngine.ThrowNotSavedOnDestroy = False
                excelEngine.Dispose()
                excelEngine = Nothing
            End If


        Else

            ' The COM path only saves the workbook and leaves the application, workbook and sheet
            ' open and still referenced.
            xw.Save()  'shows save changes msg box

        End If


    End Sub

    ''' <summary>
    ''' A null workbook does nothing. An exception from Save is reported through err_msg_simple (an
    ''' error window, or the batch log in batch mode).
    ''' </summary>
    Private Sub SaveExcelFile(ByRef xwI As Syncfusion.XlsIO.IWorkbook)

        Const pname As String = "SaveExcelFile"

        Try
            If xwI IsNot Nothing Then
                If dbug Then mod_trace(pname, "Saving native export file", "", "", "", "", "", "", "")
                xwI.Save()
            End If
        Catch ex As Exception
            err_msg_simple(pname, ex, "")
        End Try

    End Sub

End Module
