Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System
Imports System.Environment
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.IO
Imports System.IO.Path
Imports System.Management
Imports Xceed.Grid
Imports Syncfusion
Imports Xceed.Editors
Imports System.Reflection
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Web

Imports System.Drawing.Drawing2D

Imports System.Security.Cryptography

Partial Friend Module ModGrid
    ''' <summary>
    ''' Resolves a style name to a StyleSheet in stages. The file prefix comes first. Then friendly
    ''' names become AQT codes, and the system-colour option can override the result. Finally one
    ''' branch builds or selects the sheet. A file that exists but fails to load returns Nothing, so
    ''' callers must handle Nothing. A missing file swaps in default_stylesheet and carries on with
    ''' name matching. That replacement is not checked for the file prefix again.
    ''' </summary>
    Public Function GridStyleSheet(ByVal stylesheetname As String, ByVal default_stylesheet As String) As Xceed.Grid.StyleSheet
        Dim ss As New Xceed.Grid.StyleSheet
        If strLeft(stylesheetname, 6) = "<file>" Then
            Dim fn As String = Mid(stylesheetname, 7)
            If InStr(fn, "\") = Nothing Then
                fn = opt.defdir.value & "\" + fn
            End If
            If fileexists(fn, True) Then
                Try
                    Return Xceed.Grid.StyleSheet.Load(fn)
                Catch ex As Exception
                    Return Nothing
                End Try
            Else
                stylesheetname = default_stylesheet
            End If
        End If

        ' Friendly names are compared case-insensitively and turned into the codes that the Select
        ' Case below reads by their fourth character. For example, "Blue" becomes "AQTB", which
        ' picks case "B".
        If stylesheetname.ToLower = "default" Then stylesheetname = "AQT0"
        If stylesheetname.ToLower = "blue" Then stylesheetname = "AQTB"
        If stylesheetname.ToLower = "grey" Then stylesheetname = "AQTG"
        If stylesheetname.ToLower = "plain" Then stylesheetname = "AQTP"
        If stylesheetname.ToLower = "green" Then stylesheetname = "AQTR"

        If stylesheetname.ToLower = "default" Then stylesheetname = "AQT0"
        ' When UseSystemColors is on, every requested name becomes "AQTS", including "simple",
        ' "DB…" and the library presets. The option therefore overrides whatever style the caller
        ' asked for.
        If (stylesheetname.ToLower = "windowssystem") Or (opt.UseSystemColors.value) Then
            stylesheetname = "AQTS"
        End If
        ' The match is case-sensitive on the first three characters. The defaults below are white
        ' rows with black text, a single data-row style and grey grid lines; cases that don't set
        ' a value keep these.
        If strLeft(stylesheetname, 3) = "AQT" Then
            ' The font is set here and set again after the Select, because cases "4" and "5"
            ' replace ss with a predefined sheet, which would drop this font.
            ss.Grid.Font = GetFont(opt.dbadata_fontname.value, opt.dbadata_fontsize.value, opt.dbadata_fontscript.value, False, False)
            Dim bs As BorderStyle = BorderStyle.None
            Dim show_rowsep As Boolean
            show_rowsep = False
            ' backcol and forecol style the first data row, and the "_pri" pair style the second,
            ' alternating row. backcol_rowsep becomes the grid-line colour. forecol_rowsep colours
            ' the column header text and the group-by cell text.
            Dim backcol, backcol_pri, backcol_rowsep As Color
            Dim forecol, forecol_pri, forecol_rowsep As Color
            backcol = Color.White
            forecol = Color.Black
            backcol_pri = backcol
            forecol_pri = forecol
            backcol_rowsep = Color.LightGray
            forecol_rowsep = Color.Black

            ' mhback is the background of the column header, the row selector pane and the
            ' group-by cells. ls_back is the grid's own background, mmback is the group-by row
            ' background, and ssfcolor is the row selector text colour.
            Dim mhback As Color = Color.LightGray

            Dim ls_back As Color = Color.Gray

            Dim mmback As Color = Color.FromArgb(161, 161, 161)

            Dim mfont_style As FontStyle = FontStyle.Bold
            ' styleovr makes the function return right after the fonts are set, leaving a
            ' predefined sheet as the library built it. ovr becomes OverrideUIStyle on the column
            ' header and the row selector pane, so that their colours are used.
            Dim styleovr, ovr As Boolean
            Dim ssfcolor As Color = Color.Black
            styleovr = False : ovr = False
            If opt.UseSystemColors.value Then
                stylesheetname = "AQTS"
            End If
            ' The fourth character picks the scheme. Codes "2", "8", any other unmatched
            ' character, and the bare name "AQT" (Mid returns an empty string) all keep the
            ' defaults above.
            Select Case Mid(stylesheetname, 4, 1)
                Case "0"
                    show_rowsep = True
                    backcol = Color.FromArgb(255, 255, 210)
                    backcol_pri = Color.White
                    forecol_rowsep = Color.FromArgb(136, 53, 1)
                    mhback = Color.FromArgb(230, 230, 230)
                    ls_back = Color.FromArgb(244, 244, 244)
                    ovr = True
                Case "1"
                    show_rowsep = True
                    backcol = Color.FromArgb(255, 255, 221)
                    backcol_pri = Color.White
                    forecol_rowsep = Color.Black
                Case "2"
                Case "3" ' office2003
                    ' Setting the grid lines to white, the same as the default row colour, makes
                    ' them blend into the rows.
                    bs = BorderStyle.None
                    backcol_rowsep = Color.White
                    ls_back = Color.White
                ' ss is replaced by a predefined sheet, and styleovr skips every colour assignment
                ' after the Select.
                Case "4"
                    ' blues office2007
                    ss = StyleSheet.Office2007Blue
                    mfont_style = FontStyle.Regular
                    styleovr = True
                Case "5"
                    ' grey office2007
                    ss = StyleSheet.Office2007Gray
                    mfont_style = FontStyle.Regular
                    styleovr = True
                Case "6"
                    show_rowsep = True
                    backcol = Color.FromArgb(254, 235, 200)
                    backcol_pri = Color.White
                    forecol_rowsep = Color.FromArgb(136, 53, 1)
                    ls_back = Color.LightGray
                    ovr = False
                Case "7" '?? ice-mist
                    show_rowsep = True
                    backcol = Color.FromArgb(255, 255, 221)
                    backcol_pri = Color.White
                    forecol_rowsep = Color.FromArgb(136, 53, 1)


                    ' Three gradients are built. The column header gets a vertical white-to-grey
                    ' gradient, the row selector pane a horizontal one, and the grid background a
                    ' vertical gradient ending in white. gs1 and gs2 are added to both gm and gm2.
                    Dim gm As New Xceed.Grid.GradientMap
                    Dim gs1 As New Xceed.Grid.GradientStop
                    Dim gs2 As New Xceed.Grid.GradientStop
                    gs1.Color = Color.White
                    gs2.Color = Color.FromArgb(211, 211, 211)
                    gs1.Offset = 0
                    gs2.Offset = 1
                    gm.GradientStops.Add(gs1)
                    gm.GradientStops.Add(gs2)
                    gm.GradientMode = Xceed.UI.GradientMode.Vertical
                    ss.ColumnManagerRow.GradientMap = gm
                    ss.ColumnManagerRow.OverrideUIStyle = True

                    Dim gm2 As New Xceed.Grid.GradientMap
                    gm2.GradientMode = Xceed.UI.GradientMode.Horizontal
                    ' The same stop objects as gm are added, so both maps share gs1 and gs2.
                    gm2.GradientStops.Add(gs1)
                    gm2.GradientStops.Add(gs2)
                    ss.RowSelectorPane.GradientMap = gm2

                    Dim gm3 As New Xceed.Grid.GradientMap
                    Dim gs3 As New Xceed.Grid.GradientStop
                    Dim gs4 As New Xceed.Grid.GradientStop
                    gs3.Color = Color.FromArgb(193, 255, 255)
                    gs4.Color = Color.White
                    gs3.Offset = 0
                    gs4.Offset = 1
                    gm3.GradientStops.Add(gs3)
                    gm3.GradientStops.Add(gs4)
                    gm3.GradientMode = Xceed.UI.GradientMode.Vertical
                    ss.Grid.GradientMap = gm3
                    ovr = True
                Case "8"
                Case "9" ' office2007
                    ' backcol stays white here, and the second row style and the grid lines share
                    ' the same light tint, so only every other row shows the tint.
                    show_rowsep = True
                    backcol_pri = Color.FromArgb(242, 243, 244)
                    backcol_rowsep = backcol_pri
                Case "B"
                    show_rowsep = True
                    backcol = Color.FromArgb(204, 229, 255)
                    backcol_pri = Color.White
                    forecol_rowsep = Color.DarkBlue

                    mhback = Color.FromArgb(230, 230, 230)
                    ls_back = Color.FromArgb(244, 244, 244)

                    ovr = True
                Case "G"
                    show_rowsep = True
                    backcol = Color.FromArgb(224, 224, 224)
                    backcol_pri = Color.White
                    forecol_rowsep = Color.Black

                    mhback = Color.FromArgb(230, 230, 230)
                    ls_back = Color.FromArgb(244, 244, 244)

                    ovr = True
                ' show_rowsep is False, so only one data-row style is added and backcol_pri is
                ' never used.
                Case "P"
                    show_rowsep = False
                    backcol = Color.White
                    forecol_rowsep = Color.Black

                    mhback = Color.FromArgb(230, 230, 230)
                    ls_back = Color.FromArgb(244, 244, 244)

                    ovr = True
                Case "R"
                    show_rowsep = True
                    backcol = Color.FromArgb(204, 255, 229)
                    backcol_pri = Color.White
                    forecol_rowsep = Color.DarkGreen

                    mhback = Color.FromArgb(230, 230, 230)
                    ls_back = Color.FromArgb(244, 244, 244)

                    ovr = True
                ' Colours are taken from SystemColors, so this scheme follows the Windows colour
                ' settings at the time the sheet is built.
                Case "S"
                    show_rowsep = False
                    backcol = SystemColors.Window
                    forecol = SystemColors.WindowText

                    forecol_rowsep = SystemColors.WindowText
                    mhback = SystemColors.Window
                    ls_back = SystemColors.Window
                    ssfcolor = SystemColors.ButtonShadow

                    ovr = True
            End Select

            ss.Grid.Font = GetFont(opt.dbadata_fontname.value, opt.dbadata_fontsize.value, opt.dbadata_fontscript.value, False, False)
            ' The column header font is bold, except in cases "4" and "5", where mfont_style was
            ' set to regular.
            ss.ColumnManagerRow.Font = New System.Drawing.Font(ss.Grid.Font, mfont_style)

            If styleovr Then
                Return ss
            End If

            ss.Grid.BorderStyle = bs
            ss.Grid.BackColor = ls_back
            ' The grid's fore colour is white, and the next two lines copy it into the footer and
            ' header backgrounds, so those are white as well.
            ss.Grid.ForeColor = Color.White
            ss.Grid.ShowFocusRectangle = True
            ss.Grid.GridLineColor = backcol_rowsep

            ss.GridFooter.BackColor = ss.Grid.ForeColor
            ss.GridHeader.BackColor = ss.GridFooter.BackColor

            ' These fixed selection colours are replaced by the system highlight colours at the
            ' end of this branch when UseSystemColors is on.
            ss.Grid.SelectionBackColor = Color.FromArgb(87, 104, 169)
            ss.Grid.SelectionForeColor = Color.White

            ss.Grid.InactiveSelectionBackColor = Color.FromArgb(87, 104, 169)
            ss.Grid.InactiveSelectionForeColor = Color.White

            ss.Grid.ClipCurrentCellSelection = True

            ss.ColumnManagerRow.BackColor = mhback
            ss.ColumnManagerRow.ForeColor = forecol_rowsep
            ss.ColumnManagerRow.OverrideUIStyle = ovr

            ss.RowSelectorPane.BackColor = ss.ColumnManagerRow.BackColor
            ss.RowSelectorPane.ForeColor = ssfcolor
            ss.RowSelectorPane.OverrideUIStyle = ovr

            ' Clearing makes sure the styles added next sit at indexes 0 and 1, which the
            ' following lines address directly.
            ss.DataRows.Clear() ' just to make sure
            ss.DataRows.Add(New VisualGridElementStyle)
            ss.DataRows(0).BackColor = backcol
            ss.DataRows(0).ForeColor = forecol
            ' A second entry in DataRows gives the alternating row style. With show_rowsep off,
            ' every row uses index 0.
            If show_rowsep Then
                ss.DataRows.Add(New VisualGridElementStyle)
                ss.DataRows(1).BackColor = backcol_pri
                ss.DataRows(1).ForeColor = forecol_pri
            End If

            ss.InsertionRow.BackColor = Color.Yellow
            ss.InsertionRow.ForeColor = Color.Black

            ' The group-by row uses the darker mmback, while its cells use the column-header
            ' background and text colour so that they look like headers.
            ss.GroupByRow.BackColor = mmback
            ss.GroupByRow.ForeColor = System.Drawing.Color.White
            ss.GroupByRow.CellBackColor = mhback
            ss.GroupByRow.CellForeColor = forecol_rowsep

            ss.GroupMargin.BackColor = Color.FromArgb(235, 234, 219)
            ss.GroupManagerRow.BackColor = ss.GroupMargin.BackColor
            ss.GroupManagerRow.ForeColor = Color.Black
            ss.GroupFooter.BackColor = Color.FromArgb(224, 224, 224)
            ss.GroupFooter.ForeColor = Color.Black

            ss.FixedHeader.Font = New Font(ss.Grid.Font, FontStyle.Bold)
            ss.FixedHeader.ForeColor = Color.FromArgb(23, 40, 111)
            ss.FixedHeader.BackColor = Color.FromArgb(246, 246, 251)
            ss.FixedFooter.ForeColor = ss.FixedHeader.ForeColor
            ss.FixedFooter.BackColor = ss.FixedHeader.BackColor
            ' This can only be true when the sheet is "AQTS", because the option forced that name
            ' earlier. Selections then use the system highlight colours.
            If opt.UseSystemColors.value Then
                ss.Grid.InactiveSelectionBackColor = System.Drawing.SystemColors.Highlight
                ss.Grid.InactiveSelectionForeColor = System.Drawing.SystemColors.HighlightText
                ss.Grid.SelectionBackColor = System.Drawing.SystemColors.Highlight
                ss.Grid.SelectionForeColor = System.Drawing.SystemColors.HighlightText
            End If
        ElseIf stylesheetname = "simple" Then
            ss.Grid.BorderStyle = BorderStyle.FixedSingle
            ss.Grid.BackColor = Color.White
            ss.Grid.ForeColor = Color.Black
            ss.Grid.Font = New Font("Verdana", 8.25)

            ss.Grid.SelectionBackColor = Color.LightGray
            ss.Grid.SelectionForeColor = Color.Black

            ss.Grid.InactiveSelectionBackColor = Color.Gray
            ss.Grid.InactiveSelectionForeColor = Color.Black

            ss.Grid.GridLineColor = Color.LightGray

            ss.FixedHeader.ForeColor = Color.Black

            ss.FixedHeader.BackColor = Color.FromArgb(246, 246, 251)
            ss.FixedHeader.Font = New Font(ss.Grid.Font, FontStyle.Bold)

            ss.GridFooter.BackColor = Color.FromArgb(246, 246, 251)
            ss.GridHeader.BackColor = ss.GridFooter.BackColor

            ss.ColumnManagerRow.BackColor = Color.LightGray
            ss.ColumnManagerRow.ForeColor = Color.Black
            ss.ColumnManagerRow.Font = New Font(ss.Grid.Font, FontStyle.Bold)

            ss.RowSelectorPane.BackColor = Color.LightGray

            ss.ColumnManagerRow.OverrideUIStyle = True
            ss.RowSelectorPane.OverrideUIStyle = True
        ElseIf strLeft(stylesheetname, 2) = "DB" Then
            ss.Grid.BorderStyle = BorderStyle.None
            ss.Grid.BackColor = Color.White
            ss.Grid.ForeColor = Color.Black
            ss.Grid.Font = New Font("Verdana", 8.25)

            ss.Grid.SelectionBackColor = Color.LightGray
            ss.Grid.SelectionForeColor = Color.White
            ss.Grid.ShowFocusRectangle = True
            ss.Grid.InactiveSelectionBackColor = Color.White
            ss.Grid.InactiveSelectionForeColor = Color.Blue

            ss.FixedHeader.ForeColor = Color.Black

            ss.FixedHeader.BackColor = Color.FromArgb(246, 246, 251)
            ss.FixedHeader.Font = New Font(ss.Grid.Font, FontStyle.Bold)

            ss.GridFooter.BackColor = Color.FromArgb(246, 246, 251)
            ss.GridHeader.BackColor = ss.GridFooter.BackColor
            ss.ColumnManagerRow.ForeColor = Color.Black
            ss.ColumnManagerRow.Font = New Font(ss.Grid.Font, FontStyle.Bold)
            ss.ColumnManagerRow.BackColor = Color.FromArgb(230, 230, 230)
            ss.ColumnManagerRow.OverrideUIStyle = True
            ss.DataRows.Add(New VisualGridElementStyle)
            ss.DataRows(0).ForeColor = Color.FromArgb(23, 40, 111)
            ss.DataRows(0).BackColor = Color.White
            Dim add_alt_style As Boolean = False
            Select Case Mid(stylesheetname, 3, 1)
                Case "1" ' no separators
                    ss.Grid.GridLineColor = Color.Transparent
                Case "2" ' no separators alternative lightblue
                    ss.Grid.GridLineColor = Color.Transparent
                    add_alt_style = True

                Case "3"
                    'gridlines separators lightgrey
                    ss.Grid.GridLineColor = Color.LightGray
                Case "4" ' separators + alternative row style
                    ss.Grid.GridLineColor = Color.LightGray
                    add_alt_style = True
                Case Else

            End Select


            ' The second style has only a back colour set. Its text colour comes from the sheet
            ' rather than the dark blue of index 0.
            If add_alt_style Then
                ss.DataRows.Add(New VisualGridElementStyle)
                ss.DataRows(1).BackColor = Color.FromArgb(242, 243, 244)
            End If
        ElseIf stylesheetname = "row" Then
            ' A single data-row style is used, the opt font is applied, and the grid background is
            ' left as the new sheet has it.
            ss.Grid.BorderStyle = BorderStyle.FixedSingle
            ss.Grid.ForeColor = Color.Black
            ss.Grid.Font = GetFont(opt.dbadata_fontname.value, opt.dbadata_fontsize.value, opt.dbadata_fontscript.value, False, False)

            ss.Grid.SelectionBackColor = Color.LightBlue
            ss.Grid.SelectionForeColor = Color.Black

            ss.Grid.InactiveSelectionBackColor = Color.LightBlue
            ss.Grid.InactiveSelectionForeColor = Color.Black


            ss.Grid.GridLineColor = Color.LightGray

            ss.ColumnManagerRow.BackColor = Color.LightGray
            ss.ColumnManagerRow.ForeColor = Color.Black
            ss.ColumnManagerRow.Font = New Font(ss.Grid.Font, FontStyle.Bold)
            ss.ColumnManagerRow.OverrideUIStyle = True
            ss.RowSelectorPane.BackColor = ss.ColumnManagerRow.BackColor
            ss.RowSelectorPane.OverrideUIStyle = True

            ss.DataRows.Add(New VisualGridElementStyle)
            ss.DataRows(0).ForeColor = Color.Black
            ss.DataRows(0).BackColor = Color.White
        ElseIf stylesheetname = "Default" Then
            ss = Xceed.Grid.StyleSheet.Default
        ElseIf stylesheetname = "WinForm" Then
            ss = Xceed.Grid.StyleSheet.WinForm
        ElseIf stylesheetname = "Tan" Then
            ss = Xceed.Grid.StyleSheet.Tan
        ElseIf stylesheetname = "Classic" Then
            ss = Xceed.Grid.StyleSheet.Classic
        ElseIf stylesheetname = "Document" Then
            ss = Xceed.Grid.StyleSheet.Document
        ElseIf stylesheetname = "Gradient" Then
            ss = Xceed.Grid.StyleSheet.Gradient
        ElseIf stylesheetname = "Army" Then
            ss = Xceed.Grid.StyleSheet.Army
        ElseIf stylesheetname = "InverseGreen" Then
            ss = Xceed.Grid.StyleSheet.InverseGreen

        ElseIf stylesheetname = "Sunshine" Then
            ss = Xceed.Grid.StyleSheet.Sunshine

        ElseIf stylesheetname = "Terminal" Then
            ss = Xceed.Grid.StyleSheet.Terminal

        ElseIf stylesheetname = "TheBlues" Then
            ss = Xceed.Grid.StyleSheet.TheBlues

        ElseIf stylesheetname = "TheLargeBlues" Then
            ss = Xceed.Grid.StyleSheet.TheLargeBlues

        ElseIf stylesheetname = "Office2007Blue" Then
            ss = Xceed.Grid.StyleSheet.Office2007Blue

        ElseIf stylesheetname = "Office2007Gray" Then
            ss = Xceed.Grid.StyleSheet.Office2007Gray

        End If
        ' Any name that matches no branch returns the new sheet unchanged, with library defaults.
        ' For example, "Foo" and "DB" with no third character both reach this point.
        Return ss
    End Function

    ''' <summary>
    ''' Fills coltypes with one entry per column in the order the grid enumerates them. Entries
    ''' start at index 1, so index 0 stays empty. With no columns the sub exits early and leaves the
    ''' caller's array as it was.
    ''' </summary>
    Public Sub grid_coltype_info(ByVal xg As Xceed.Grid.GridControl, ByRef coltypes() As String)
        ' Both counters are Short, so a column count above 32767 causes an overflow error when it
        ' is assigned.
        Dim i, ncols As Short
        ncols = xg.Columns.Count
        If ncols = 0 Then Exit Sub

        ' ReDim takes an upper bound, so three columns give indexes 0 to 3, and the loop fills 1
        ' to 3.
        ReDim coltypes(ncols)
        i = 0
        For Each c As Xceed.Grid.Column In xg.Columns
            i = i + 1
            coltypes(i) = grid_get_coltype(c)
        Next

    End Sub

End Module
