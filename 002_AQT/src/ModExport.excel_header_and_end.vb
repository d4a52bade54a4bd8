' Writes the opening and closing parts of an export, either to an Excel worksheet or to a text
' stream. For Excel, the header routine writes the start-text rows, the per-column font styles and
' the column-name row, and the end routine writes the end-text rows, both starting at the starting
' column. The shared ByRef xlrowno is advanced once per row written, so the caller's next write
' lands below. The text-stream routine emits closing tags for the HTML, JSON and XML formats
' around the end text. Each routine catches its own errors and reports them through err_msg_debug
' instead of rethrowing.
Option Strict Off
Option Explicit On

Imports Syncfusion.XlsIO
Imports Microsoft.Win32

Partial Module ModExport

	Public Sub export_write_header_Excel(ByRef export_options As export_options_type, ByVal xs As Microsoft.Office.Interop.Excel.Worksheet, ByRef xwI As IWorkbook, ByVal xsI As IWorksheet, ByVal xl_use_native_export As Boolean, ByRef xlrowno As Integer, ByVal xlstartcol As Integer, ByVal smode As String, ByRef rowno As Integer, ByVal numcols As Integer, ByVal colnames As Collection, ByVal excelfmt() As String, ByVal fileappend As Boolean)
		
		Dim s As String
		Dim colno As Integer
		Dim aStyle As IStyle
		Dim s2 As String
		
		Dim coll As Collection
		
		Try
			' In "W" mode the start text is not written, but styles and column headers still are.
			If export_options.start_text <> "" And smode <> "W" Then
				s = export_options.start_text
				' In HTML mode ENDDELIM becomes <br>, so multi-line start text collapses into one
				' cell instead of one row per line.
				If export_options.delim = "H" Then ' Replace <cr> with <br> tags
					s = Replace(s, ENDDELIM, "<br>")
				End If
				' The trailing ENDDELIM terminates the last line like the others before the text
				' is split into lines.
				s = s & ENDDELIM
				coll = splitup_line_coll(s, ENDDELIM, True, False, False, "", False, False, False, False, False, False, False, False)
				For Each s In coll
					' Zero is passed as the row count because no data rows exist yet.
					s = export_replace_text(export_options, s, 0).Trim
					xlrowno = xlrowno + 1
					If xl_use_native_export Then
						xsI.Range(xlrowno, xlstartcol).Text = s
					Else
						xs.Cells(xlrowno, xlstartcol) = s
					End If
				Next 
			End If
			
			
			' Column styles are only created for a new file; when appending, the existing
			' workbook's column formatting is left as it is.
			If xl_use_native_export And fileappend = False Then
				For colno = 1 To numcols
					
					' Each column gets a new uniquely named style, so the Contains branch only
					' reuses a style if that name already exists.
					Dim colclassname As String = "aqt_" & GetUniqueId()
					If xwI.Styles.Contains(colclassname) Then
						aStyle = xwI.Styles(colclassname)
					Else
						aStyle = xwI.Styles.Add(colclassname)
					End If
					aStyle.Font.FontName = opt.dbadata_fontname.value
					aStyle.Font.Size = opt.dbadata_fontsize.value
					' colno runs from 1, so column 1 maps to xlstartcol, e.g. start 3 and colno 2
					' give column 4.
					xsI.SetDefaultColumnStyle(xlstartcol + colno - 1, aStyle)
				Next
			End If
			
			If export_options.inc_colheaders Then
				xlrowno = xlrowno + 1
				For colno = 1 To numcols
					' colnames is indexed from 1, matching the loop.
					s2 = colnames.Item(colno)
					If xl_use_native_export Then
                        xsI.Range(xlrowno, xlstartcol + colno - 1).Value = Trim(s2)
                    Else
                        xs.Cells(xlrowno, xlstartcol + colno - 1) = Trim(s2)
                    End If
                Next colno
			End If
			
		Catch ex As Exception
            err_msg_debug("export_write_header_Excel", ex.Message, "")
        End Try


    End Sub
    ''' <summary>
    ''' The order of writes matters: the table and JSON closers come before the end text, and
    ''' &lt;/body&gt;&lt;/html&gt; come after it.
    ''' </summary>
    Private Sub export_write_endstuff(ByRef export_options As export_options_type, ByVal export_file As System.IO.StreamWriter, ByVal num_rows_written As Integer, ByVal xml_export_type As String, ByVal smode As String)
		
		Dim s As String
		
        Dim coll As Collection
		
		Try
			
			If export_options.delim = "H" Then
				s = "</table>"
				export_file.WriteLine(s)
			End If
			
			If export_options.delim = "J" Then
				s = "]}"
				export_file.WriteLine(s)
			End If
			
			' End text is skipped in "W" mode and for the I, M and J formats.
			If export_options.end_text <> "" And export_options.delim <> "I" And export_options.delim <> "M" And export_options.delim <> "J" And smode <> "W" Then
				s = export_options.end_text
				If export_options.delim = "H" Then ' Replace <cr> with <br> tags
					s = Replace(s, ENDDELIM, "<br>")
				End If
				s = s & ENDDELIM
				
                coll = splitup_line_coll(s, ENDDELIM, True, False, False, "", False, False, False, False, False, False, False, False)
                For Each s In coll
                    ' The final row count replaces placeholders in the end text.
                    s = export_replace_text(export_options, s, CStr(num_rows_written))
                    export_file.WriteLine(s)
                Next s
            End If

            If export_options.delim = "H" Then
                s = "</body>"
                export_file.WriteLine(s)
                s = "</html>"
                export_file.WriteLine(s)
            End If

            If export_options.delim = "M" And export_file IsNot Nothing Then
                Select Case xml_export_type
                    ' Only XML type 2 has an enclosing table element to close before </dataset>.
                    Case 2
                        s = "</table>"
                        export_file.WriteLine(s)
                    Case Else
                End Select
                s = "</dataset>"

                export_file.WriteLine(s)
            End If

        Catch ex As Exception
            err_msg_debug("export_write_endstuff", ex.Message, "")
        End Try

    End Sub
    Private Sub export_write_endstuff_excel(ByRef export_options As export_options_type, ByVal xs As Microsoft.Office.Interop.Excel.Worksheet, ByVal xsI As IWorksheet, ByVal xl_use_native_export As Boolean, ByRef xlrowno As Integer, ByVal xlstartcol As Integer, ByVal num_rows_written As Integer)
        Dim s As String
        Dim coll As Collection

        Try

            s = export_options.end_text
            ' Blank or whitespace-only end text writes nothing and leaves xlrowno unchanged.
            If s.Trim = "" Then Exit Sub

            If export_options.delim = "H" Then ' Replace <cr> with <br>
                s = Replace(s, ENDDELIM, "<br>")
            End If
            s = s & ENDDELIM

            coll = splitup_line_coll(s, ENDDELIM, True, False, False, "", False, False, False, False, False, False, False, False)


            For Each s In coll
                s = export_replace_text(export_options, s, CStr(num_rows_written)).Trim
                xlrowno = xlrowno + 1

                If xl_use_native_export Then
                    ' In the native path an empty line is written as a single space rather than as
                    ' empty text.
                    If s = "" Then s = " "
                    xsI.Range(xlrowno, xlstartcol).Text = s
                Else
                    xs.Cells(xlrowno, xlstartcol) = s
                End If
            Next s

        Catch ex As Exception
            err_msg_debug("export_write_endstuff_excel", ex.Message, "")
        End Try
    End Sub


End Module
