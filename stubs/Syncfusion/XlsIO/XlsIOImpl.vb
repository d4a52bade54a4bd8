' Stand-in for Syncfusion Essential XlsIO (Syncfusion.XlsIO.Implementation), which can't be had here: the workbook objects
' behind the interfaces, kept in an EPPlus package (OfficeOpenXml) that reads and writes the .xlsx file.
Namespace Syncfusion.XlsIO.Implementation

    Friend Class ApplicationImpl
        Implements IApplication, IApplication_Workbooks

        Private ReadOnly m_books As New List(Of IWorkbook)

        ''' <summary>
        ''' DefaultVersion is only stored and never read here, so every package is written as .xlsx,
        ''' whereas XlsIO uses this setting to pick the file format of workbooks it creates.
        ''' </summary>
        Public Property DefaultVersion As ExcelVersion = ExcelVersion.Excel2016 Implements IApplication.DefaultVersion

        Public ReadOnly Property Workbooks As IApplication_Workbooks Implements IApplication.Workbooks
            Get
                Return Me
            End Get
        End Property

        Public Function Create(sheetsNumber As Integer) As IWorkbook Implements IApplication_Workbooks.Create
            Dim wb As New WorkbookImpl(Me, New OfficeOpenXml.ExcelPackage(), "", False)
            For i As Integer = 1 To Math.Max(1, sheetsNumber)
                wb.Package.Workbook.Worksheets.Add("Sheet" & i)
            Next
            m_books.Add(wb)
            Return wb
        End Function

        Public Function Open(filename As String) As IWorkbook Implements IApplication_Workbooks.Open
            Return OpenFile(filename, False)
        End Function

        Public Function OpenReadOnly(filename As String) As IWorkbook Implements IApplication_Workbooks.OpenReadOnly
            Return OpenFile(filename, True)
        End Function

        Private Function OpenFile(filename As String, isReadOnly As Boolean) As IWorkbook
            Dim full As String = WorkbookImpl.LocalPath(filename)
            If Not IO.File.Exists(full) Then Throw New IO.FileNotFoundException("File not found: " & filename, filename)
            Dim pkg As New OfficeOpenXml.ExcelPackage()
            Using fs As New IO.FileStream(full, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                pkg.Load(fs)
            End Using
            Dim wb As New WorkbookImpl(Me, pkg, full, isReadOnly)
            m_books.Add(wb)
            Return wb
        End Function

        Friend Sub Remove(wb As IWorkbook)
            m_books.Remove(wb)
        End Sub

        Friend Sub CloseAll()
            For Each wb As IWorkbook In m_books.ToArray()
                wb.Close()
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of IWorkbook) Implements IEnumerable(Of IWorkbook).GetEnumerator
            Return m_books.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_books.GetEnumerator()
        End Function
    End Class

    ''' <summary>A workbook: an EPPlus package and the file it came from or goes to.</summary>
    Public Class WorkbookImpl
        Implements IWorkbook, IWorkbook_Names, IWorkbook_Styles, IWorkbook_Worksheets

        Private ReadOnly m_app As ApplicationImpl
        Private m_file As String
        Private ReadOnly m_readOnly As Boolean
        Private m_saved As Boolean = True
        Private ReadOnly m_sheets As New Dictionary(Of OfficeOpenXml.ExcelWorksheet, WorksheetImpl)
        Friend Package As OfficeOpenXml.ExcelPackage

        Friend Sub New(app As ApplicationImpl, pkg As OfficeOpenXml.ExcelPackage, file As String, isReadOnly As Boolean)
            m_app = app
            Package = pkg
            m_file = file
            m_readOnly = isReadOnly
        End Sub

        Friend Shared Function LocalPath(f As String) As String
            If IO.Path.DirectorySeparatorChar <> "\"c Then f = f.Replace("\"c, IO.Path.DirectorySeparatorChar)
            Return IO.Path.GetFullPath(f)
        End Function

        Friend Sub Changed()
            m_saved = False
        End Sub

        Friend Function Sheet(ws As OfficeOpenXml.ExcelWorksheet) As WorksheetImpl
            Dim s As WorksheetImpl = Nothing
            If Not m_sheets.TryGetValue(ws, s) Then
                s = New WorksheetImpl(Me, ws)
                m_sheets(ws) = s
            End If
            Return s
        End Function

        Public ReadOnly Property FullFileName As String
            Get
                Return m_file
            End Get
        End Property

        Private Property Author As String Implements IWorkbook.Author
            Get
                Return If(Package.Workbook.Properties.Author, "")
            End Get
            Set(value As String)
                Package.Workbook.Properties.Author = value
                Changed()
            End Set
        End Property

        Private Sub Close() Implements IWorkbook.Close
            If Package IsNot Nothing Then Package.Dispose()
            Package = Nothing
            m_app.Remove(Me)
        End Sub

        Private ReadOnly Property Names As IWorkbook_Names Implements IWorkbook.Names
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property Parent As WorkbookImpl Implements IWorkbook_Names.Parent
            Get
                Return Me
            End Get
        End Property

        Private Sub Save() Implements IWorkbook.Save
            If m_file = "" Then Throw New InvalidOperationException("The workbook has no file name: use SaveAs")
            SaveAs(m_file)
        End Sub

        Private Sub SaveAs(filename As String) Implements IWorkbook.SaveAs
            If m_readOnly Then Throw New UnauthorizedAccessException("The workbook was opened read-only")
            Dim full As String = LocalPath(filename)
            ' EPPlus writes the package to a stream; the file is written whole afterwards.
            Dim bytes() As Byte = Package.GetAsByteArray()
            IO.File.WriteAllBytes(full, bytes)
            ' GetAsByteArray closes the package: it is read back so the workbook stays usable.
            Dim pkg As New OfficeOpenXml.ExcelPackage()
            Using ms As New IO.MemoryStream(bytes)
                pkg.Load(ms)
            End Using
            Dim names As New List(Of String)
            For Each ws As OfficeOpenXml.ExcelWorksheet In pkg.Workbook.Worksheets
                names.Add(ws.Name)
            Next
            Package = pkg
            For Each s As WorksheetImpl In m_sheets.Values.ToList()
                Dim nw As OfficeOpenXml.ExcelWorksheet = pkg.Workbook.Worksheets(s.Name)
                If nw IsNot Nothing Then
                    m_sheets.Remove(s.Inner)
                    s.Inner = nw
                    m_sheets(nw) = s
                End If
            Next
            m_file = full
            m_saved = True
        End Sub

        Private ReadOnly Property Saved As Boolean Implements IWorkbook.Saved
            Get
                Return m_saved
            End Get
        End Property

        Private ReadOnly Property Styles As IWorkbook_Styles Implements IWorkbook.Styles
            Get
                Return Me
            End Get
        End Property

        Private Function FindStyle(name As String) As OfficeOpenXml.Style.XmlAccess.ExcelNamedStyleXml
            For Each ns As OfficeOpenXml.Style.XmlAccess.ExcelNamedStyleXml In Package.Workbook.Styles.NamedStyles
                If String.Equals(ns.Name, name, StringComparison.OrdinalIgnoreCase) Then Return ns
            Next
            Return Nothing
        End Function

        Private ReadOnly Property StyleItem(name As String) As IStyle Implements IWorkbook_Styles.Item
            Get
                Dim ns = FindStyle(name)
                If ns Is Nothing Then Throw New ArgumentException("No style named " & name)
                Return New StyleImpl(Me, ns.Style, ns.Name)
            End Get
        End Property

        Private Function AddStyle(name As String) As IStyle Implements IWorkbook_Styles.Add
            If FindStyle(name) IsNot Nothing Then Throw New ArgumentException("A style named " & name & " exists already")
            Dim ns = Package.Workbook.Styles.CreateNamedStyle(name)
            Changed()
            Return New StyleImpl(Me, ns.Style, ns.Name)
        End Function

        Private Function ContainsStyle(name As String) As Boolean Implements IWorkbook_Styles.Contains
            Return FindStyle(name) IsNot Nothing
        End Function

        Private Function TabSheets(index As Integer) As IWorksheet Implements IWorkbook.TabSheets
            Return Sheet(Package.Workbook.Worksheets(index + 1))
        End Function

        Private ReadOnly Property Worksheets As IWorkbook_Worksheets Implements IWorkbook.Worksheets
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property SheetItem(index As Object) As IWorksheet Implements IWorkbook_Worksheets.Item
            Get
                Dim ws As OfficeOpenXml.ExcelWorksheet
                If TypeOf index Is String Then
                    ws = Package.Workbook.Worksheets(CStr(index))
                Else
                    ws = Package.Workbook.Worksheets(CInt(index) + 1)
                End If
                If ws Is Nothing Then Return Nothing
                Return Sheet(ws)
            End Get
        End Property

        Private Function CreateSheet(Optional name As String = Nothing) As IWorksheet Implements IWorkbook_Worksheets.Create
            If String.IsNullOrEmpty(name) Then
                Dim n As Integer = Package.Workbook.Worksheets.Count + 1
                While Package.Workbook.Worksheets("Sheet" & n) IsNot Nothing
                    n += 1
                End While
                name = "Sheet" & n
            End If
            Changed()
            Return Sheet(Package.Workbook.Worksheets.Add(name))
        End Function

        Private Function SheetEnumerator() As IEnumerator(Of IWorksheet) Implements IEnumerable(Of IWorksheet).GetEnumerator
            Dim l As New List(Of IWorksheet)
            For Each ws As OfficeOpenXml.ExcelWorksheet In Package.Workbook.Worksheets
                l.Add(Sheet(ws))
            Next
            Return l.GetEnumerator()
        End Function

        Private Function SheetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return SheetEnumerator()
        End Function
    End Class

    Friend Class WorksheetImpl
        Implements IWorksheet, IWorksheet_Columns, IWorksheet_HyperLinks, IWorksheet_Range, IWorksheet_rows

        Friend ReadOnly Book As WorkbookImpl
        Friend Inner As OfficeOpenXml.ExcelWorksheet

        Friend Sub New(book As WorkbookImpl, ws As OfficeOpenXml.ExcelWorksheet)
            Me.Book = book
            Inner = ws
        End Sub

        Private ReadOnly Property Item(name As String) As IWorksheet Implements IWorksheet.Item
            Get
                Return CType(Book, IWorkbook).Worksheets(name)
            End Get
        End Property

        Public Sub Activate() Implements IWorksheet.Activate
            Book.Package.Workbook.View.ActiveTab = Inner.Index - 1
        End Sub

        Public Sub AutofitColumn(column As Integer) Implements IWorksheet.AutofitColumn
            Try
                Inner.Column(column).AutoFit()
            Catch ex As Exception
                ' measuring needs a graphics context: without one a width from the longest text is used
                Dim longest As Integer = 0
                If Inner.Dimension IsNot Nothing Then
                    For r As Integer = 1 To Inner.Dimension.End.Row
                        longest = Math.Max(longest, If(Inner.Cells(r, column).Text, "").Length)
                    Next
                End If
                Inner.Column(column).Width = Math.Max(8.43, longest + 2)
            End Try
            Book.Changed()
        End Sub

        Public Sub Clear() Implements IWorksheet.Clear
            If Inner.Dimension IsNot Nothing Then Inner.Cells(Inner.Dimension.Address).Clear()
            Book.Changed()
        End Sub

        Public ReadOnly Property Columns As IWorksheet_Columns Implements IWorksheet.Columns
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property ColumnsLength As Integer Implements IWorksheet_Columns.Length
            Get
                Return LastColumn
            End Get
        End Property

        Public ReadOnly Property HyperLinks As IWorksheet_HyperLinks Implements IWorksheet.HyperLinks
            Get
                Return Me
            End Get
        End Property

        Private Function AddHyperLink(range As IRange) As IHyperLink Implements IWorksheet_HyperLinks.Add
            Return New HyperLinkImpl(CType(range, RangeImpl))
        End Function

        Public Sub Move(index As Integer) Implements IWorksheet.Move
            Dim sheets = Book.Package.Workbook.Worksheets
            If index + 1 = Inner.Index Then Return
            If index <= 0 Then
                sheets.MoveToStart(Inner.Name)
            ElseIf index + 1 >= sheets.Count Then
                sheets.MoveToEnd(Inner.Name)
            ElseIf index + 1 < Inner.Index Then
                sheets.MoveBefore(Inner.Index, index + 1)
            Else
                sheets.MoveAfter(Inner.Index, index + 1)
            End If
            Book.Changed()
        End Sub

        Public Property Name As String Implements IWorksheet.Name
            Get
                Return Inner.Name
            End Get
            Set(value As String)
                Inner.Name = value
                Book.Changed()
            End Set
        End Property

        Public Function Protect(password As String) As Object Implements IWorksheet.Protect
            Inner.Protection.IsProtected = True
            Inner.Protection.SetPassword(password)
            Book.Changed()
            Return Nothing
        End Function

        Public ReadOnly Property ProtectContents As Boolean Implements ITabSheet.ProtectContents
            Get
                Return Inner.Protection.IsProtected
            End Get
        End Property

        Public Sub Unprotect(password As String) Implements IWorksheet.Unprotect
            Inner.Protection.IsProtected = False
            Book.Changed()
        End Sub

        Public ReadOnly Property Range As IWorksheet_Range Implements IWorksheet.Range
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property Cell(row As Integer, column As Integer) As IRange Implements IWorksheet_Range.Item
            Get
                Return New RangeImpl(Me, row, column, row, column)
            End Get
        End Property

        Private ReadOnly Property Cells(row As Integer, column As Integer, lastRow As Integer, lastColumn As Integer) As IRange Implements IWorksheet_Range.Item
            Get
                Return New RangeImpl(Me, row, column, lastRow, lastColumn)
            End Get
        End Property

        Public ReadOnly Property LastColumn As Integer Implements IWorksheet_Range.LastColumn
            Get
                If Inner.Dimension Is Nothing Then Return 0
                Return Inner.Dimension.End.Column
            End Get
        End Property

        Public ReadOnly Property LastRow As Integer Implements IWorksheet_Range.LastRow
            Get
                If Inner.Dimension Is Nothing Then Return 0
                Return Inner.Dimension.End.Row
            End Get
        End Property

        Public ReadOnly Property rows As IWorksheet_rows Implements IWorksheet.rows
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property RowsLength As Integer Implements IWorksheet_rows.length
            Get
                Return LastRow
            End Get
        End Property

        Public Sub SetColumnWidthInPixels(column As Integer, pixels As Integer) Implements IWorksheet.SetColumnWidthInPixels
            ' a column width counts characters of about 7 pixels, with 5 pixels of padding
            Inner.Column(column).Width = Math.Max(0, (pixels - 5) / 7.0)
            Book.Changed()
        End Sub

        Public Sub SetDefaultColumnStyle(column As Integer, style As IStyle) Implements IWorksheet.SetDefaultColumnStyle
            Dim st = TryCast(style, StyleImpl)
            If st IsNot Nothing AndAlso st.StyleName <> "" Then
                Inner.Column(column).StyleName = st.StyleName
            End If
            Book.Changed()
        End Sub
    End Class

    Friend Class RangeImpl
        Implements IRange, IRange_Borders

        Private ReadOnly m_sheet As WorksheetImpl
        Friend ReadOnly Row, Column, LastRow, LastColumn As Integer

        Friend Sub New(sheet As WorksheetImpl, row As Integer, column As Integer, lastRow As Integer, lastColumn As Integer)
            m_sheet = sheet
            Me.Row = row : Me.Column = column : Me.LastRow = lastRow : Me.LastColumn = lastColumn
        End Sub

        Friend ReadOnly Property Cells As OfficeOpenXml.ExcelRange
            Get
                Return m_sheet.Inner.Cells(Row, Column, LastRow, LastColumn)
            End Get
        End Property

        Private ReadOnly Property First As OfficeOpenXml.ExcelRange
            Get
                Return m_sheet.Inner.Cells(Row, Column)
            End Get
        End Property

        Private ReadOnly Property Raw As Object
            Get
                Return First.Value
            End Get
        End Property

        Private Shared Function IsNumber(v As Object) As Boolean
            Return TypeOf v Is Double OrElse TypeOf v Is Integer OrElse TypeOf v Is Decimal OrElse TypeOf v Is Single OrElse
                TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Byte
        End Function

        ' a number stands for a date when its format is a date format (built-in ids 14-22, 45-47, or d/m/y/h in the code)
        Private Function DateFormatted() As Boolean
            Dim nf = First.Style.Numberformat
            If (nf.NumFmtID >= 14 AndAlso nf.NumFmtID <= 22) OrElse (nf.NumFmtID >= 45 AndAlso nf.NumFmtID <= 47) Then Return True
            Dim f As String = If(nf.Format, "").ToLowerInvariant()
            If f = "" OrElse f = "general" OrElse f = "@" Then Return False
            f = System.Text.RegularExpressions.Regex.Replace(f, "\[[^\]]*\]|""[^""]*""|\\.", "")
            Return f.IndexOfAny("dmyhs".ToCharArray()) >= 0
        End Function

        Private Function AsDate(v As Object) As Date
            If TypeOf v Is Date Then Return CDate(v)
            If IsNumber(v) Then Return Date.FromOADate(Convert.ToDouble(v))
            Return Date.MinValue
        End Function

        Public ReadOnly Property Borders As IRange_Borders Implements IRange.Borders
            Get
                Return Me
            End Get
        End Property

        Private Property BordersLineStyle As ExcelLineStyle Implements IRange_Borders.LineStyle
            Get
                Return StyleImpl.FromBorder(First.Style.Border.Top.Style)
            End Get
            Set(value As ExcelLineStyle)
                Dim b = StyleImpl.ToBorder(value)
                ' every cell of the range gets the line on each of its edges
                For r As Integer = Row To LastRow
                    For c As Integer = Column To LastColumn
                        With m_sheet.Inner.Cells(r, c).Style.Border
                            .Top.Style = b : .Bottom.Style = b : .Left.Style = b : .Right.Style = b
                        End With
                    Next
                Next
                m_sheet.Book.Changed()
            End Set
        End Property

        Public ReadOnly Property CellStyle As IStyle Implements IRange.CellStyle
            Get
                Return New StyleImpl(m_sheet.Book, Cells.Style, "")
            End Get
        End Property

        Public ReadOnly Property DateTime As Date Implements IRange.DateTime
            Get
                If HasDateTime Then Return AsDate(Raw)
                Return Date.MinValue
            End Get
        End Property

        Public ReadOnly Property DisplayText As String Implements IRange.DisplayText
            Get
                If TypeOf Raw Is Boolean Then Return If(CBool(Raw), "TRUE", "FALSE")
                Return If(First.Text, "")
            End Get
        End Property

        Public ReadOnly Property HasFormula As Boolean Implements IRange.HasFormula
            Get
                Return Not String.IsNullOrEmpty(First.Formula)
            End Get
        End Property

        Public ReadOnly Property HasFormulaBoolValue As Boolean Implements IRange.HasFormulaBoolValue
            Get
                Return HasFormula AndAlso TypeOf Raw Is Boolean
            End Get
        End Property

        Public ReadOnly Property FormulaBoolValue As Boolean Implements IRange.FormulaBoolValue
            Get
                Return HasFormulaBoolValue AndAlso CBool(Raw)
            End Get
        End Property

        Public ReadOnly Property HasFormulaDateTime As Boolean Implements IRange.HasFormulaDateTime
            Get
                Return HasFormula AndAlso (TypeOf Raw Is Date OrElse (IsNumber(Raw) AndAlso DateFormatted()))
            End Get
        End Property

        Public ReadOnly Property FormulaDateTime As Date Implements IRange.FormulaDateTime
            Get
                If HasFormulaDateTime Then Return AsDate(Raw)
                Return Date.MinValue
            End Get
        End Property

        Public ReadOnly Property HasFormulaNumberValue As Boolean Implements IRange.HasFormulaNumberValue
            Get
                Return HasFormula AndAlso IsNumber(Raw) AndAlso Not DateFormatted()
            End Get
        End Property

        Public ReadOnly Property FormulaNumberValue As Double Implements IRange.FormulaNumberValue
            Get
                If IsNumber(Raw) Then Return Convert.ToDouble(Raw)
                Return 0
            End Get
        End Property

        Public ReadOnly Property HasFormulaStringValue As Boolean Implements IRange.HasFormulaStringValue
            Get
                Return HasFormula AndAlso TypeOf Raw Is String
            End Get
        End Property

        Public ReadOnly Property FormulaStringValue As String Implements IRange.FormulaStringValue
            Get
                If HasFormulaStringValue Then Return CStr(Raw)
                Return ""
            End Get
        End Property

        Public ReadOnly Property HasDateTime As Boolean Implements IRange.HasDateTime
            Get
                Return Not HasFormula AndAlso (TypeOf Raw Is Date OrElse (IsNumber(Raw) AndAlso DateFormatted()))
            End Get
        End Property

        Public Property NumberFormat As String Implements IRange.NumberFormat
            Get
                Return First.Style.Numberformat.Format
            End Get
            Set(value As String)
                Cells.Style.Numberformat.Format = value
                m_sheet.Book.Changed()
            End Set
        End Property

        Public Property Text As String Implements IRange.Text
            Get
                Return If(First.Text, "")
            End Get
            Set(value As String)
                Cells.Value = value
                m_sheet.Book.Changed()
            End Set
        End Property

        ' the stored value as text; a value that reads as a number or a date is stored as that value
        Public Property Value As String Implements IRange.Value
            Get
                Dim v As Object = Raw
                If v Is Nothing Then Return ""
                If HasFormula Then Return "=" & First.Formula
                If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
                If TypeOf v Is Date Then Return CDate(v).ToString()
                If IsNumber(v) Then Return Convert.ToDouble(v).ToString(Globalization.CultureInfo.InvariantCulture)
                Return Convert.ToString(v)
            End Get
            Set(value As String)
                If value IsNot Nothing AndAlso value.StartsWith("=") AndAlso value.Length > 1 Then
                    Cells.Formula = value.Substring(1)
                Else
                    Dim d As Double, dt As Date
                    If value IsNot Nothing AndAlso Double.TryParse(value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
                        Cells.Value = d
                    ElseIf value IsNot Nothing AndAlso Date.TryParse(value, dt) Then
                        Cells.Value = dt
                    Else
                        Cells.Value = value
                    End If
                End If
                m_sheet.Book.Changed()
            End Set
        End Property

        Friend Sub SetLink(address As String, display As String)
            If String.IsNullOrEmpty(address) Then Return
            Dim link As New OfficeOpenXml.ExcelHyperLink(address, UriKind.RelativeOrAbsolute)
            If Not String.IsNullOrEmpty(display) Then link.Display = display
            First.Hyperlink = link
            If Not String.IsNullOrEmpty(display) Then First.Value = display
            m_sheet.Book.Changed()
        End Sub
    End Class

    Friend Class HyperLinkImpl
        Implements IHyperLink

        Private ReadOnly m_range As RangeImpl
        Private m_address As String = ""
        Private m_text As String = ""

        Friend Sub New(range As RangeImpl)
            m_range = range
        End Sub

        Public Property Address As String Implements IHyperLink.Address
            Get
                Return m_address
            End Get
            Set(value As String)
                m_address = value
                m_range.SetLink(m_address, m_text)
            End Set
        End Property

        Public Property TextToDisplay As String Implements IHyperLink.TextToDisplay
            Get
                Return m_text
            End Get
            Set(value As String)
                m_text = value
                m_range.SetLink(m_address, m_text)
            End Set
        End Property

        ''' <summary>
        ''' Type is only kept here and plays no part in the link that SetLink writes, whereas in
        ''' XlsIO the type decides what kind of target the address names.
        ''' </summary>
        Public Property Type As ExcelHyperLinkType Implements IHyperLink.Type
    End Class

    Friend Class StyleImpl
        Implements IStyle, IStyle_Font, IStyle_Interior

        Private ReadOnly m_book As WorkbookImpl
        Private ReadOnly m_style As OfficeOpenXml.Style.ExcelStyle
        Friend ReadOnly StyleName As String
        Private m_colorIndex As Integer

        Friend Sub New(book As WorkbookImpl, style As OfficeOpenXml.Style.ExcelStyle, name As String)
            m_book = book
            m_style = style
            StyleName = name
        End Sub

        Friend Shared Function ToBorder(s As ExcelLineStyle) As OfficeOpenXml.Style.ExcelBorderStyle
            Select Case s
                Case ExcelLineStyle.Thin : Return OfficeOpenXml.Style.ExcelBorderStyle.Thin
                Case ExcelLineStyle.Medium : Return OfficeOpenXml.Style.ExcelBorderStyle.Medium
                Case ExcelLineStyle.Thick : Return OfficeOpenXml.Style.ExcelBorderStyle.Thick
                Case ExcelLineStyle.Double : Return OfficeOpenXml.Style.ExcelBorderStyle.Double
            End Select
            ' Any line style not matched above, such as dashed, dotted or hair, becomes no border
            ' in this stub, whereas XlsIO keeps each of those styles.
            Return OfficeOpenXml.Style.ExcelBorderStyle.None
        End Function

        Friend Shared Function FromBorder(s As OfficeOpenXml.Style.ExcelBorderStyle) As ExcelLineStyle
            Select Case s
                Case OfficeOpenXml.Style.ExcelBorderStyle.Medium : Return ExcelLineStyle.Medium
                Case OfficeOpenXml.Style.ExcelBorderStyle.Thick : Return ExcelLineStyle.Thick
                Case OfficeOpenXml.Style.ExcelBorderStyle.Double : Return ExcelLineStyle.Double
                Case OfficeOpenXml.Style.ExcelBorderStyle.None : Return CType(0, ExcelLineStyle)
            End Select
            ' Any EPPlus style not matched above, such as dashed or dotted, reads back here as
            ' Thin, whereas XlsIO reports the style the cell actually has.
            Return ExcelLineStyle.Thin
        End Function

        Public Function Borders(index As ExcelBordersIndex) As IStyle_Borders Implements IStyle.Borders
            Return New BorderImpl(m_book, m_style.Border, index)
        End Function

        Public Property Color As System.Drawing.Color Implements IStyle.Color
            Get
                Dim rgb As String = m_style.Fill.BackgroundColor.Rgb
                If String.IsNullOrEmpty(rgb) Then Return System.Drawing.Color.White
                Return System.Drawing.Color.FromArgb(Convert.ToInt32(rgb, 16))
            End Get
            Set(value As System.Drawing.Color)
                m_style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid
                m_style.Fill.BackgroundColor.SetColor(value)
                m_book.Changed()
            End Set
        End Property

        Public ReadOnly Property Font As IStyle_Font Implements IStyle.Font
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Interior As IStyle_Interior Implements IStyle.Interior
            Get
                Return Me
            End Get
        End Property

        Public Property NumberFormat As String Implements IStyle.NumberFormat
            Get
                Return m_style.Numberformat.Format
            End Get
            Set(value As String)
                m_style.Numberformat.Format = value
                m_book.Changed()
            End Set
        End Property

        Private Property Bold As Boolean Implements IStyle_Font.Bold
            Get
                Return m_style.Font.Bold
            End Get
            Set(value As Boolean)
                m_style.Font.Bold = value
                m_book.Changed()
            End Set
        End Property

        Private Property FontName As String Implements IStyle_Font.FontName
            Get
                Return m_style.Font.Name
            End Get
            Set(value As String)
                m_style.Font.Name = value
                m_book.Changed()
            End Set
        End Property

        Private Property Size As Integer Implements IStyle_Font.Size
            Get
                Return CInt(m_style.Font.Size)
            End Get
            Set(value As Integer)
                m_style.Font.Size = value
                m_book.Changed()
            End Set
        End Property

        ' Excel's default 56-colour palette, by colour index
        Friend Shared ReadOnly Palette() As Integer = {&H0, &HFFFFFF, &HFF0000, &HFF00, &HFF, &HFFFF00, &HFF00FF, &HFFFF,
            &H800000, &H8000, &H80, &H808000, &H800080, &H8080, &HC0C0C0, &H808080,
            &H9999FF, &H993366, &HFFFFCC, &HCCFFFF, &H660066, &HFF8080, &H66CC, &HCCCCFF,
            &H80, &HFF00FF, &HFFFF00, &HFFFF, &H800080, &H800000, &H8080, &HFF,
            &HCCFF, &HCCFFFF, &HCCFFCC, &HFFFF99, &H99CCFF, &HFF99CC, &HCC99FF, &HFFCC99,
            &H3366FF, &H33CCCC, &H99CC00, &HFFCC00, &HFF9900, &HFF6600, &H666699, &H969696,
            &H3366, &H339966, &H3300, &H333300, &H993300, &H993366, &H333399, &H333333}

        Private Property ColorIndex As Integer Implements IStyle_Interior.ColorIndex
            Get
                ' The getter gives back only what was set through this same object, starting at
                ' zero, and never reads the cell's fill, whereas XlsIO reads the colour index from
                ' the style itself. Each call to CellStyle makes a new object, so a value set
                ' through one is not seen through another.
                Return m_colorIndex
            End Get
            Set(value As Integer)
                m_colorIndex = value
                If value >= 1 AndAlso value <= 56 Then
                    m_style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid
                    m_style.Fill.BackgroundColor.SetColor(System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(Palette(value - 1))))
                Else
                    m_style.Fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.None
                End If
                m_book.Changed()
            End Set
        End Property
    End Class

    Friend Class BorderImpl
        Implements IStyle_Borders

        Private ReadOnly m_book As WorkbookImpl
        Private ReadOnly m_border As OfficeOpenXml.Style.Border
        Private ReadOnly m_index As ExcelBordersIndex

        Friend Sub New(book As WorkbookImpl, border As OfficeOpenXml.Style.Border, index As ExcelBordersIndex)
            m_book = book
            m_border = border
            m_index = index
        End Sub

        Private ReadOnly Property Edge As OfficeOpenXml.Style.ExcelBorderItem
            Get
                ' EdgeLeft, DiagonalUp, DiagonalDown and any other index all use the diagonal
                ' border here, whereas XlsIO gives each index its own border, including the left
                ' edge.
                Select Case m_index
                    Case ExcelBordersIndex.EdgeTop : Return m_border.Top
                    Case ExcelBordersIndex.EdgeBottom : Return m_border.Bottom
                    Case ExcelBordersIndex.EdgeRight : Return m_border.Right
                End Select
                Return m_border.Diagonal
            End Get
        End Property

        Public Property LineStyle As ExcelLineStyle Implements IStyle_Borders.LineStyle
            Get
                Return StyleImpl.FromBorder(Edge.Style)
            End Get
            Set(value As ExcelLineStyle)
                Edge.Style = StyleImpl.ToBorder(value)
                m_book.Changed()
            End Set
        End Property

        Public Property ShowDiagonalLine As Boolean Implements IStyle_Borders.ShowDiagonalLine
            Get
                If m_index = ExcelBordersIndex.DiagonalUp Then Return m_border.DiagonalUp
                If m_index = ExcelBordersIndex.DiagonalDown Then Return m_border.DiagonalDown
                Return False
            End Get
            Set(value As Boolean)
                If m_index = ExcelBordersIndex.DiagonalUp Then m_border.DiagonalUp = value
                If m_index = ExcelBordersIndex.DiagonalDown Then m_border.DiagonalDown = value
                m_book.Changed()
            End Set
        End Property
    End Class

End Namespace
