' Turns an Xceed grid's layout into semicolon-delimited text lines and rebuilds the layout from
' that text, and puts image-list pictures behind grid cells. grid_save_state_net writes one line
' per column, then tagged lines such as <headerrow>, <groupcols> and <Font>. grid_set_state_net
' splits the text back into lines and fields and applies each line to the grid or to its ByRef
' arguments. SetTextRow builds the heading text row from a <headerrow> line, and the column and
' header field positions written by the saver must match the indexes the loader reads.
Imports Xceed.Grid
Imports Xceed.Grid.Reporting
Imports Xceed.Grid.Printing
Imports Syncfusion.XlsIO
Imports System.Text
Imports Syncfusion.Diagram.Windows
Imports Syncfusion.Diagram.Enums
Imports Syncfusion.Diagram.Base
Imports Syncfusion.Diagram

Partial Module ModGrid


#Region "save grid state"

    ''' <summary>
    ''' Builds the saved text from the grid's columns and rows plus caller-held state (group
    ''' calculations, style sheet name, display flags, highlights), writing column lines first and
    ''' tagged lines after, each ended by vbCrLf.
    ''' </summary>
    Public Function grid_save_state_net(ByVal xg As Xceed.Grid.GridControl, ByVal GroupCals As Microsoft.VisualBasic.Collection, ByVal gcalsTextRow As Boolean, ByVal gcalsTxt As String, _
    ByVal stylesheet As String, ByVal GroupRowVis As Boolean, ByVal RowSelectorVis As Boolean, ByVal rowheight As Boolean, _
    ByVal GroupSummVisWhenCollapsed As Boolean, _
    ByVal cellhighlights As Collection, ByVal cellhighlight_onlyshow As Boolean) As Object

        '********************
        ' -- copy fields ---
        '********************


        '   "hobsdescr";2;1324;y;1

        ' - columnname
        ' - column.visibleindex
        ' - column.with in twips (inch / 1440)
        ' - visible (biit convert True/False)
        ' - horalign
        ' - one of these (y if it is a Y, empty if note)
        '      if DataType = System.Boolean then only want Y for those csv that contain it (x && Yes fields)
        ' - greater than zero if Reversed


        Dim outstr As String
        ' The loader splits on vbLf and trims a trailing vbCr from each line, so the vbCrLf
        ' endings here round-trip.
        Dim sb As New System.Text.StringBuilder

        For Each c As Column In xg.Columns

            Dim vis As Boolean = Not c.Visible ' need to reverse visibility setting, because when loading need to turn on when not set
            ' Converts width to twips at 15 per pixel, so a 100-pixel column is saved as 1500 and
            ' loaded back as 1500 / 15 = 100.
            Dim w As Integer = c.Width * 15
            Dim sorted As String = ""
            ' An unsorted column leaves this field empty, which the loader maps to
            ' SortDirection.None.
            If c.SortDirection = Xceed.Grid.SortDirection.Ascending Then sorted = "1"
            If c.SortDirection = Xceed.Grid.SortDirection.Descending Then sorted = "2"
            Dim horal As String
            ' The loader maps codes 1 to 3 back to Left, Center and Right.
            Select Case c.HorizontalAlignment
                Case Xceed.Grid.HorizontalAlignment.Left
                    horal = "1"
                Case Xceed.Grid.HorizontalAlignment.Center
                    horal = "2"
                Case Xceed.Grid.HorizontalAlignment.Right
                    horal = "3"
                Case Else
                    horal = "4" 'some other case = general
            End Select

            ' A column at VisibleIndex 2 is saved as 3 and restored as 3 - 1 = 2, and a saved 0
            ' leaves the position alone on load.
            Dim i As Integer = c.VisibleIndex + 1 ' want to store as if based at 1
            Dim fxd As Boolean = c.Fixed
            Dim fmt As String = c.FormatSpecifier

            ' After splitting on ";" the loader reads these as c(1) name, c(2) position, c(3)
            ' width, c(4) inverted visibility, c(5) alignment, c(9) sort, c(11) fixed and c(12)
            ' format.
            outstr = Chr(34) & c.FieldName & Chr(34) & ";" & i.ToString & ";" & w.ToString & ";" & vis.ToString & ";" & horal & ";" & c.DataType.ToString & ";" & Chr(34) & Chr(34) & ";" & _
             IIf(c.DataType.ToString = "System.Boolean", "y", "") & ";" & sorted & ";" & _
             c.GetType.ToString & ";" & fxd.ToString & ";" & fmt & ";"

            sb = sb.Append(outstr & vbCrLf)

        Next

        ' now add headerfooter info for any non-empty rows  
        Dim tr As New TextRow
        Dim txt As String = ""
        ' Only a visible text row carrying the GridHeading accessible name is saved, which is the
        ' name SetTextRow gives the rows it builds.
        tr = grid_get_textrow(xg)
        If Not tr Is Nothing Then
            If tr.Visible Then
                If tr.AccessibleName = GridHeaderFooterRows.GridHeading.ToString Then
                    txt = "<headerrow>;"
                    ' Fields after the tag are joined with "; ", so SetTextRow trims each one; the
                    ' text goes through replace_delimitersQ here and unreplace_delimitersQ on
                    ' load.
                    txt = txt & replace_delimitersQ(tr.Text) & "; " & tr.HorizontalAlignment.ToString & "; " & tr.Font.Size.ToString & "; " & tr.ForeColor.ToArgb.ToString & "; " & tr.BackColor.ToArgb.ToString
                End If
            End If
        End If
        If txt <> "" Then sb = sb.Append(txt & vbCrLf)

        Dim i2 As Integer
        txt = ""
        ' All group titles are quoted and comma-separated inside one ";" field, so the loader
        ' receives the whole list as c(2).
        If xg.GroupTemplates.Count > 0 Then
            txt = "<groupcols>; "
            For i2 = 0 To xg.GroupTemplates.Count - 1
                txt = txt & Chr(34) & xg.GroupTemplates(i2).GroupByRowTitle & Chr(34) & ", "
            Next
        End If
        If txt <> "" Then sb = sb.Append(txt & vbCrLf)

        txt = ""
        If Not GroupCals Is Nothing Then
            If GroupCals.Count > 0 Then
                ' Layout is tag, text-row flag, text, then name/statistic pairs in that single
                ' last field, which SetCalc receives in the split array.
                txt = "<groupcalc>; " & gcalsTextRow.ToString & "; " & gcalsTxt & "; "
                For Each gcal As GroupCalc In GroupCals
                    txt = txt & Chr(34) & gcal.colname & Chr(34) & ", " & gcal.statistic.ToString & ", "
                Next
                sb = sb.Append(txt & vbCrLf)
            End If
        End If

        ' Only the presence of a total row is recorded; the loader just sets ShowTot.
        If Not grid_get_total_row(xg) Is Nothing Then
            txt = "<totalrow>;" & "true"
            sb = sb.Append(txt & vbCrLf)
        End If

        ' A single <filterrow> line is written however many filter rows exist.
        For i2 = 0 To xg.FixedHeaderRows.Count - 1
            If TypeOf xg.FixedHeaderRows(i2) Is FilterRow Then
                txt = "<filterrow>;" & "true"
                sb = sb.Append(txt & vbCrLf)
                Exit For
            End If
        Next

        ' An empty style sheet name writes no line, so the loader leaves the style untouched.
        If stylesheet <> "" Then
            txt = "<stylesheet>;" & stylesheet
            sb = sb.Append(txt & vbCrLf)
        End If

        ' display options
        txt = "<grouprow>;" & set_yn(GroupRowVis, False)
        sb = sb.Append(txt & vbCrLf)
        txt = "<rowselector>;" & set_yn(RowSelectorVis, False)
        sb = sb.Append(txt & vbCrLf)
        txt = "<rowheight>;" & set_yn(rowheight, False)
        sb = sb.Append(txt & vbCrLf)
        txt = "<GroupSummVisWhenCollapsed>;" & set_yn(GroupSummVisWhenCollapsed, False)
        sb = sb.Append(txt & vbCrLf)

        ' Font name and size are loaded together by set_font_xg as c(2) and c(3).
        txt = "<Font>;" & xg.Font.Name & ";" & xg.Font.Size
        sb = sb.Append(txt & vbCrLf)

        ' Each highlight writes its own ToString form, which aqtcellhigh.FromString reads back
        ' from the split array; <highonly> is written only when a collection was passed.
        If Not cellhighlights Is Nothing Then
            ' this is a collection of aqtcellhigh
            For Each ch As aqtcellhigh In cellhighlights
                txt = "<high>;" + ch.ToString
                sb = sb.Append(txt & vbCrLf)
            Next
            txt = "<highonly>;" + set_yn(cellhighlight_onlyshow, False)
            sb = sb.Append(txt & vbCrLf)
        End If

        ' Returns a String even though the declared type is Object.
        Return sb.ToString

    End Function


#End Region


#Region "save image on cell"

    ''' <summary>
    ''' Puts a named image from dbamdi.imagetab behind the cell's text, falling back to the "Table"
    ''' image when the name is not in the list. bm is ByRef: when the caller passes Nothing a new
    ''' Bitmap is made and handed back, and passing it again on later cells reuses it instead of
    ''' building one per cell.
    ''' </summary>
    Public Sub grid_set_image(c As Cell, imgName As String, ByRef bm As Bitmap)
        If bm Is Nothing Then
            Dim imglist As ImageList = dbamdi.imagetab
            If imglist.Images.Item(imgName) Is Nothing Then
                If ralmevel Then MsgBox("grid_set_image: image """ & imgName & """ not found in dbamdi.imagetab imagelist")
                imgName = "Table"
            End If
            ' The Bitmap is built from the list image and stored in bm for the caller to reuse.
            bm = New Bitmap(imglist.Images.Item(imgName))
        End If
        c.BackgroundImage = bm
        c.BackgroundImageAlignment = ContentAlignment.MiddleLeft
        Try
            ' Four leading spaces push the text right of the left-aligned image, and errors from
            ' assigning the padded text are ignored so the image stays set; each call adds four
            ' more spaces.
            c.Value = "    " & c.Value
        Catch ex As Exception


        End Try


    End Sub

    ''' <summary>
    ''' Same as grid_set_image but takes images from dbamdi.imglAQT, and an error while padding the
    ''' cell value is not caught here.
    ''' </summary>
    Public Sub grid_set_image_imglAQT(c As Cell, imgName As String, ByRef bm As Bitmap)
        If bm Is Nothing Then
            Dim imglist As ImageList = dbamdi.imglAQT
            If imglist.Images.Item(imgName) Is Nothing Then
                If ralmevel Then MsgBox("Image " & imgName & " not found in imagelist")
                imgName = "Table"
            End If
            bm = New Bitmap(imglist.Images.Item(imgName))
        End If
        c.BackgroundImage = bm
        c.BackgroundImageAlignment = ContentAlignment.MiddleLeft

        c.Value = "    " & c.Value


    End Sub

#End Region

#Region "set state"
    ''' <summary>
    ''' Applies text made by grid_save_state_net to xg line by line. Flags and values found in the
    ''' text come back through the ByRef arguments (ShowTot, showFilter, stylesheet, group calcs,
    ''' highlights) for the caller to act on.
    ''' </summary>
    Public Sub grid_set_state_net(ByRef xg As GridControl, ByRef saved_state As String, ByRef GBRow As GroupByRow, ByRef groupcals As Collection, ByRef groupcalsText As String, _
     ByRef groupcalsTxtRow As Boolean, ByRef ShowTot As Boolean, ByRef showFilter As Boolean, ByRef stylesheet As String, ByVal refresh As Boolean, ByRef varRowHeight As Boolean, db As AQTDatabase, _
        Optional ByVal v8 As Boolean = False, _
        Optional ByVal apply_column_widths As Boolean = True, Optional ByRef groupcalsShowWhenCollapsed As Boolean = False, _
        Optional ByRef cellhighlights As Microsoft.VisualBasic.Collection = Nothing, Optional ByRef cellhighlight_onlyshow As Boolean = False)

        Dim idx As Integer



        Try

            ' Exiting on an empty column list also keeps cl set when the column search below runs.
            If xg.Columns.Count < 1 Then Exit Sub

            ' Thirteen slots so the split fields can be read 1-based as c(1) to c(12).
            Dim c() As String = New String(12) {}
            Dim ha As Xceed.Grid.HorizontalAlignment
            Dim so As Xceed.Grid.SortDirection
            Dim TextRowApplied As Boolean = False ' whether text row has been applied
            Dim tr As Xceed.Grid.TextRow = Nothing
            ' Maps column index to alignment so alignments can be applied again after every line
            ' has run.
            Dim ht As New Hashtable


            Dim col As Column

            Dim strlines As Microsoft.VisualBasic.Collection
            Dim line As String

            Dim divider As String
            Dim failonblank As Boolean = True ' whether to return a collection with a single empty value if line is empty
            Dim failonquote As Boolean = False ' if line contains quote, then fail. 
            Dim failifcontains As Boolean = False ' if contains failifcontainsstring then fail
            Dim failifcontainsstring As String

            ' The whole state is first split into lines on LF, then each line on ";".
            divider = vbLf
            failonblank = True
            failonquote = False
            failifcontains = False
            failifcontainsstring = ""

            Dim failcollif_a_contains_b As Boolean
            Dim failcoll_extra As Boolean

            failcollif_a_contains_b = False
            failcoll_extra = False

            Dim replace_delimiters As Boolean = False
            Dim replace_simple_spacers As Boolean = False

            Dim handlequotes As Boolean = False
            Dim handlequotes_old As Boolean = False
            Dim NoCommasWithinQuotes As Boolean = False
            strlines = splitup_line_coll(saved_state.Trim, divider, failonblank, failonquote, failifcontains, failifcontainsstring, failcollif_a_contains_b, failcoll_extra, handlequotes, handlequotes_old, NoCommasWithinQuotes, replace_delimiters, replace_simple_spacers, False)

            Dim hdrvisible As Boolean
            For Each line In strlines

                ' Removes the CR left over from the vbCrLf line endings.
                failifcontainsstring = vbCr
                line = remove_last_char(line, failifcontainsstring)

                ' The first blank line stops the load and any lines after it are ignored.
                If line = "" Then
                    'something wrong, so exit with current details
                    Exit For
                End If

                ' some saved files got XML appended to the end
                If line.Contains("<?xml") Then
                    Exit For
                End If

                divider = ";"
                ' Twelve fields cover the widest line, the column line with its format specifier
                ' in c(12).
                Dim maxparams As Short = 12
                failonblank = True ' whether to return a collection with a single empty value if line is empty
                failonquote = True
                failifcontains = True
                failcollif_a_contains_b = False
                failifcontainsstring = ""
                replace_delimiters = False
                replace_simple_spacers = False

                splitup_line_simple(line, divider, maxparams, c, failonblank, failonquote, failifcontains, failcollif_a_contains_b, failifcontainsstring, replace_delimiters, replace_simple_spacers, False)
                ' Column names are saved quoted, so the quotes are stripped before matching
                ' against tags and field names.
                c(1) = removechar(c(1), Chr(34), False)

                Select Case c(1) ' for each one init the current column params
                    Case "<headerrow>"
                        ' A header line with empty text leaves TextRowApplied False, so any
                        ' existing text row is removed after the loop.
                        If c(2) <> "" Then ' property
                            tr = New TextRow
                            SetTextRow(xg, c, tr)
                            TextRowApplied = True
                        End If
                    Case "<groupcols>"
                        If c(2).Trim <> "" Then
                            SetGrouping(xg, c(2).Trim, GBRow)
                        End If
                    Case "<groupcalc>"
                        SetCalc(c, groupcals, groupcalsText, groupcalsTxtRow)
                    Case "<totalrow>"
                        ShowTot = True
                    Case "<filterrow>"
                        showFilter = True
                    Case "<stylesheet>"
                        stylesheet = c(2).Trim
                        ' The style sheet is applied as soon as its line is read, after the column
                        ' lines saved before it.
                        GridApplyStyle(xg, stylesheet, "AQT1")
                    Case "<grouprow>"
                        If Not (GBRow Is Nothing) Then
                            GBRow.Visible = is_yes(c(2))
                        End If
                    Case "<rowselector>"
                        xg.RowSelectorPane.Visible = is_yes(c(2))
                    Case "<rowheight>"
                        grid_set_rowheights_xg(xg, is_yes(c(2)), opt.minheight(db), opt.maxheight(db))
                    Case "<GroupSummVisWhenCollapsed>"
                        groupcalsShowWhenCollapsed = is_yes(c(2))

                    Case "<Font>"
                        set_font_xg(xg, c(2), c(3), False, True, 0)
                    Case "<high>"
                        ' A missing collection is created here and, being ByRef, handed back to
                        ' the caller.
                        If cellhighlights Is Nothing Then
                            cellhighlights = New Collection
                        End If
                        Dim ch As New aqtcellhigh
                        ch.FromString(c)
                        cellhighlights.Add(ch)
                    Case "<highonly>"
                        cellhighlight_onlyshow = is_yes(c(2))
                    Case Else
                        ' Any untagged line is treated as a column line, and hdrvisible records
                        ' whether a column with that field name exists.
                        hdrvisible = False

                        Dim cl As Xceed.Grid.Column = Nothing
                        For Each col In xg.Columns
                            cl = col
                            If col.FieldName = c(1) Then
                                hdrvisible = True
                                idx = col.Index
                                Exit For
                            End If
                        Next
                        ' Columns with no title and names not found in the grid are skipped.
                        If (cl.Title <> "") And (hdrvisible = True) Then

                            If CInt(c(2).Trim) >= 0 Then
                                If CInt(c(2).Trim) > 0 Then xg.Columns(idx).VisibleIndex = CInt(c(2).Trim) - 1 ' set column position in grid
                            End If

                            ' On a refresh the width is only set by the apply_column_widths step
                            ' below.
                            If Not refresh Then
                                If IsNumeric(c(3).Trim) Then xg.Columns(idx).Width = CInt(c(3).Trim) / 15 ' set column width in grid
                            End If
                            ' Saved value is inverted, so "False" makes the column visible.
                            xg.Columns(idx).Visible = Not CBool(c(4).Trim) ' set column visibility in grid

                            Select Case c(5).Trim
                                Case "1"
                                    ha = Xceed.Grid.HorizontalAlignment.Left
                                Case "2"
                                    ha = Xceed.Grid.HorizontalAlignment.Center
                                Case "3"
                                    ha = Xceed.Grid.HorizontalAlignment.Right
                                Case Else
                                    ha = 3
                            End Select

                            ' If a column appears twice, the first alignment read is the one
                            ' reapplied at the end.
                            If Not ht.Contains(idx) Then
                                ht.Add(idx, ha)
                            End If

                            xg.Columns(idx).HorizontalAlignment = ha ' set column horizontal alignment in grid

                            Select Case c(9).Trim
                                Case "1"
                                    so = Xceed.Grid.SortDirection.Ascending
                                Case "2"
                                    so = Xceed.Grid.SortDirection.Descending
                                Case Else
                                    so = Xceed.Grid.SortDirection.None
                            End Select
                            xg.Columns(idx).SortDirection = so

                            If IsNumeric(c(3)) And apply_column_widths Then xg.Columns(idx).Width = CInt(c(3).Trim) / 15 ' set column width in grid

                            ' Any value other than "true", compared ignoring case, unfixes the
                            ' column.
                            If c(11).ToLower = "true" Then xg.Columns(idx).Fixed = True Else xg.Columns(idx).Fixed = False
                            If c(12) <> "" Then xg.Columns(idx).FormatSpecifier = c(12)
                        End If
                End Select

            Next

            ' The new heading row is inserted at index 0 so it sits above other fixed header rows.
            If TextRowApplied Then
                If Not tr Is Nothing Then
                    xg.FixedHeaderRows.Insert(0, tr)
                End If
            Else
                ' With no header line applied, the last text row among the fixed headers is
                ' removed.
                For Each hr As Xceed.Grid.Row In xg.FixedHeaderRows
                    If TypeOf hr Is Xceed.Grid.TextRow Then
                        tr = hr
                    End If
                Next
                If Not tr Is Nothing Then
                    xg.FixedHeaderRows.Remove(tr)
                End If
            End If

            ' Reapplies the saved alignments once every line has run, so a later step such as the
            ' style sheet cannot leave a different alignment.
            For Each de As DictionaryEntry In ht
                xg.Columns(CInt(de.Key)).HorizontalAlignment = de.Value
            Next

        Catch ex As Exception

            ' Any error ends the load and reports it, leaving whatever lines were applied before
            ' it in place.
            err_msg_simple("grid_set_state_net", ex.Message, "")

        End Try

    End Sub

    ''' <summary>
    ''' Returns the text between the first pair of double quotes after v, matched ignoring case, for
    ''' example txt = width="120" and v = width= gives 120.
    ''' </summary>
    Private Function GetGridValue(txt As String, v As String) As String


        Try
            If txt Is Nothing Then
                Return ""
            End If

            ' A txt shorter than v cannot contain it, so "" is returned.
            If Len(txt) < Len(v) Then
                Return ""
            End If

            ' InStr is 1-based, so subtracting 1 gives a 0-based start for Substring.
            Dim idx As Integer = InStr(txt, v, CompareMethod.Text) - 1
            Dim intmp As String = txt.Substring(idx + v.Length, txt.Length - idx - v.Length)
            Dim idx1 As Integer = intmp.IndexOf(Chr(34))
            Dim idx2 As Integer = intmp.IndexOf(Chr(34), idx1 + 1)
            Dim retstr As String = intmp.Substring(idx1 + 1, idx2 - idx1 - 1)

            Return retstr

        Catch ex As Exception

            ' Any failure while extracting gives "".
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' With ReapplytextRow False, removes any existing text row and builds a new heading row from a
    ''' split &lt;headerrow&gt; line (text in vals(2), alignment name in vals(3), size in vals(4),
    ''' ARGB colours in vals(5) and vals(6)), returning it in tr without inserting it. With
    ''' ReapplytextRow True, puts the given tr at the top of the fixed header rows.
    ''' </summary>
    Sub SetTextRow(ByRef xg As GridControl, vals() As String, ByRef tr As Xceed.Grid.TextRow, Optional ByVal ReapplytextRow As Boolean = False)

        Dim TextRowApplied As Boolean
        Dim size As New Single
        ' The font size stays 12 when vals(4) is not numeric.
        size = 12

        Try


            If ReapplytextRow = False Then
                Dim trcHeading As Xceed.Grid.TextRow = Nothing
                ' we need to remove any existing text row
                If IsNumeric(vals(4)) Then
                    size = CSng(vals(4).Trim)
                End If
                ' If several text rows exist, the last one found is the one removed.
                For Each hr As Xceed.Grid.Row In xg.FixedHeaderRows
                    If TypeOf hr Is Xceed.Grid.TextRow Then
                        trcHeading = hr
                        TextRowApplied = True
                    End If
                Next

                If TextRowApplied = True Then
                    ' Removal is done after the loop, not during the For Each over the same
                    ' collection.
                    xg.FixedHeaderRows.Remove(trcHeading)
                End If

                trcHeading = New Xceed.Grid.TextRow

                trcHeading.CanBeCurrent = False
                trcHeading.Font = New System.Drawing.Font(trcHeading.Font.Name, size, FontStyle.Bold)
                ' Colours are the ToArgb integers written by the saver.
                trcHeading.ForeColor = Color.FromArgb(CInt(vals(5).Trim))
                trcHeading.BackColor = Color.FromArgb(CInt(vals(6).Trim))

                trcHeading.Text = unreplace_delimitersQ(vals(2).Trim)
                trcHeading.AccessibleName = GridHeaderFooterRows.GridHeading.ToString
                ' Matches the alignment ToString names written by the saver, ignoring case; any
                ' other value gives Right.
                Select Case vals(3).ToLower.Trim
                    Case "center"
                        trcHeading.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center
                    Case "left"
                        trcHeading.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Left
                    Case "right"
                        trcHeading.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
                    Case Else
                        trcHeading.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right
                End Select
                tr = trcHeading
            Else
                ' The last existing text row is replaced by tr at index 0, and tr is inserted when
                ' no text row exists.
                Dim oldRow As Xceed.Grid.Row = Nothing
                For Each hr As Xceed.Grid.Row In xg.FixedHeaderRows
                    If TypeOf hr Is Xceed.Grid.TextRow Then
                        If Not tr Is Nothing Then
                            oldRow = hr
                            TextRowApplied = True
                        End If
                    End If

                Next

                If Not oldRow Is Nothing Then
                    xg.FixedHeaderRows.Remove(oldRow)
                    xg.FixedHeaderRows.Insert(0, tr)
                End If

                If Not TextRowApplied Then
                    xg.FixedHeaderRows.Insert(0, tr)
                End If

            End If


        Catch ex As Exception
            ' Errors are reported and tr keeps whatever value it had.
            err_msg_simple("SetTextRow", ex.Message, "")

        End Try

    End Sub


#End Region

End Module
