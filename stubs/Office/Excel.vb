' Stand-in for Microsoft Office Excel driven through COM (Microsoft.Office.Interop.Excel), which can't be had here:
' the types and members this program calls. It keeps what the code puts in cells and saves workbooks through the
' EPPlus package (4.5.3.3, served by NuGet); there is no Excel window and no macro engine.
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlCellType
        xlCellTypeLastCell = 11
    End Enum

    Public Enum XlFileFormat
        xlXMLSpreadsheet = 46
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDouble = -4119
    End Enum

    Public Enum XlBorderWeight
        xlMedium = -4138
        xlThick = 4
    End Enum

    Public Enum XlVAlign
        xlVAlignTop = -4160
    End Enum

    ''' <summary>The Excel application, found by its ProgId "Excel.Application".</summary>
    <System.Runtime.InteropServices.ProgId("Excel.Application")>
    <System.Runtime.InteropServices.Guid("00024500-0000-0000-C000-000000000046")>
    <System.Runtime.InteropServices.ComVisible(True)>
    Public Class Application
        Private ReadOnly m_books As Application_Workbooks
        Friend ActiveBook As Workbook
        Friend Selected As CellBlock

        Public Sub New()
            m_books = New Application_Workbooks(Me)
        End Sub

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                If ActiveBook Is Nothing Then Return Nothing
                Return ActiveBook.ActiveSheet
            End Get
        End Property

        Public Sub Quit()
            For Each wb As Workbook In m_books.ToList()
                wb.Close()
            Next
        End Sub

        ''' <summary>
        ''' Always throws in this stub, unlike Excel, which runs the named macro.
        ''' </summary>
        Public Function Run(macro As String) As Object
            Throw New System.Runtime.InteropServices.COMException("Cannot run the macro '" & macro & "': this Excel has no macro engine")
        End Function

        Public ReadOnly Property Selection As Application_Selection
            Get
                If Selected Is Nothing Then Return Nothing
                Return New Application_Selection(Selected)
            End Get
        End Property

        ''' <summary>
        ''' Only stores the value, as there is no window, unlike Excel, where True shows the
        ''' application.
        ''' </summary>
        Public Property Visible As Boolean

        Public ReadOnly Property Workbooks As Application_Workbooks
            Get
                Return m_books
            End Get
        End Property
    End Class

    Public Class Application_Workbooks
        Implements IEnumerable(Of Workbook)

        Private ReadOnly m_app As Application
        Private ReadOnly m_books As New List(Of Workbook)
        Private m_count As Integer

        Friend Sub New(app As Application)
            m_app = app
        End Sub

        Default Public ReadOnly Property Item(index As Object) As Workbook
            Get
                If TypeOf index Is String Then
                    For Each wb As Workbook In m_books
                        If String.Equals(wb.Name, CStr(index), StringComparison.OrdinalIgnoreCase) Then Return wb
                    Next
                    Throw New ArgumentException("No open workbook " & CStr(index))
                End If
                Return m_books(CInt(index) - 1)
            End Get
        End Property

        Public ReadOnly Property Add As Workbook
            Get
                m_count += 1
                Dim wb As New Workbook(m_app, New OfficeOpenXml.ExcelPackage(), "Book" & m_count)
                wb.Package.Workbook.Worksheets.Add("Sheet1")
                Register(wb)
                Return wb
            End Get
        End Property

        ''' <summary>
        ''' updateLinks is ignored, and the file is loaded by EPPlus, so only Open XML workbooks
        ''' open, unlike Excel, which also opens older binary and text formats.
        ''' </summary>
        Public Function Open(filename As String, Optional updateLinks As Object = Nothing, Optional [readOnly] As Boolean = False) As Workbook
            Dim full As String = Workbook.LocalPath(filename)
            If Not IO.File.Exists(full) Then Throw New System.Runtime.InteropServices.COMException("'" & filename & "' could not be found.")
            Dim pkg As New OfficeOpenXml.ExcelPackage()
            Using fs As New IO.FileStream(full, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                pkg.Load(fs)
            End Using
            Dim wb As New Workbook(m_app, pkg, full)
            wb.IsReadOnly = [readOnly]
            Register(wb)
            Return wb
        End Function

        Private Sub Register(wb As Workbook)
            m_books.Add(wb)
            m_app.ActiveBook = wb
        End Sub

        Friend Sub Remove(wb As Workbook)
            m_books.Remove(wb)
            If m_app.ActiveBook Is wb Then m_app.ActiveBook = If(m_books.Count > 0, m_books(m_books.Count - 1), Nothing)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Workbook) Implements IEnumerable(Of Workbook).GetEnumerator
            Return m_books.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly m_app As Application
        Private m_file As String
        Private m_sheets As Workbook_Sheets
        Friend Package As OfficeOpenXml.ExcelPackage
        Friend IsReadOnly As Boolean
        Friend AsXml As Boolean
        Friend Active As Worksheet

        Friend Sub New(app As Application, pkg As OfficeOpenXml.ExcelPackage, file As String)
            m_app = app
            Package = pkg
            m_file = file
            m_sheets = New Workbook_Sheets(Me)
        End Sub

        Friend ReadOnly Property App As Application
            Get
                Return m_app
            End Get
        End Property

        Friend Shared Function LocalPath(f As String) As String
            If IO.Path.DirectorySeparatorChar <> "\"c Then f = f.Replace("\"c, IO.Path.DirectorySeparatorChar)
            Return IO.Path.GetFullPath(f)
        End Function

        Friend ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(m_file)
            End Get
        End Property

        Public Sub Activate()
            m_app.ActiveBook = Me
        End Sub

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                If Active Is Nothing AndAlso Package.Workbook.Worksheets.Count > 0 Then
                    Active = m_sheets.Wrap(Package.Workbook.Worksheets(Package.Workbook.View.ActiveTab + 1))
                End If
                Return Active
            End Get
        End Property

        ''' <summary>Closes without saving (the code saves before it closes).</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            ' SaveChanges is ignored, unlike Excel, which saves the workbook first when it is
            ' True.
            If Package IsNot Nothing Then Package.Dispose()
            Package = Nothing
            m_app.Workbooks.Remove(Me)
        End Sub

        Public ReadOnly Property FullName As String
            Get
                Return m_file
            End Get
        End Property

        Public Sub Save()
            If Not IO.Path.IsPathRooted(m_file) Then Throw New System.Runtime.InteropServices.COMException("The workbook has no file name: use SaveAs")
            Write(m_file)
        End Sub

        Public Sub SaveAs(filename As String)
            AsXml = False
            Write(LocalPath(filename))
        End Sub

        ''' <summary>
        ''' Any format other than xlXMLSpreadsheet is written as an Open XML package whatever the
        ''' file name's extension, unlike Excel, which writes the format asked for.
        ''' </summary>
        Public Sub SaveAs(filename As String, fileFormat As XlFileFormat)
            AsXml = (fileFormat = XlFileFormat.xlXMLSpreadsheet)
            Write(LocalPath(filename))
        End Sub

        Private Sub Write(full As String)
            If IsReadOnly Then Throw New System.Runtime.InteropServices.COMException("The workbook is read-only")
            If AsXml Then
                SpreadsheetXml.Write(Package, full)
            Else
                Dim bytes() As Byte = Package.GetAsByteArray()
                IO.File.WriteAllBytes(full, bytes)
                ' GetAsByteArray closes the package: it is read back so the workbook stays usable
                Dim pkg As New OfficeOpenXml.ExcelPackage()
                Using ms As New IO.MemoryStream(bytes)
                    pkg.Load(ms)
                End Using
                Package = pkg
                m_sheets.Rebind()
            End If
            m_file = full
        End Sub

        Public ReadOnly Property Sheets As Workbook_Sheets
            Get
                Return m_sheets
            End Get
        End Property
    End Class

    Public Class Workbook_Sheets
        Implements IEnumerable(Of Worksheet)

        Private ReadOnly m_book As Workbook
        Private ReadOnly m_wrapped As New List(Of Worksheet)

        Friend Sub New(book As Workbook)
            m_book = book
        End Sub

        Friend Function Wrap(ws As OfficeOpenXml.ExcelWorksheet) As Worksheet
            For Each s As Worksheet In m_wrapped
                If s.Inner Is ws Then Return s
            Next
            Dim n As New Worksheet(m_book, ws)
            m_wrapped.Add(n)
            Return n
        End Function

        Friend Sub Rebind()
            For Each s As Worksheet In m_wrapped
                s.Inner = m_book.Package.Workbook.Worksheets(s.Inner.Name)
            Next
        End Sub

        Default Public ReadOnly Property Item(index As Object) As Worksheet
            Get
                Dim ws As OfficeOpenXml.ExcelWorksheet
                If TypeOf index Is String Then
                    ws = m_book.Package.Workbook.Worksheets(CStr(index))
                Else
                    ws = m_book.Package.Workbook.Worksheets(CInt(index))
                End If
                If ws Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Invalid index: no sheet " & CStr(index))
                Return Wrap(ws)
            End Get
        End Property

        ''' <summary>Adds a new sheet before the active one and makes it active.</summary>
        Public ReadOnly Property Add As Worksheet
            Get
                Dim sheets = m_book.Package.Workbook.Worksheets
                Dim n As Integer = sheets.Count + 1
                While sheets("Sheet" & n) IsNot Nothing
                    n += 1
                End While
                Dim before As Worksheet = m_book.ActiveSheet
                Dim ws = sheets.Add("Sheet" & n)
                If before IsNot Nothing Then sheets.MoveBefore(ws.Index, before.Inner.Index)
                m_book.Active = Wrap(ws)
                Return m_book.Active
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Worksheet) Implements IEnumerable(Of Worksheet).GetEnumerator
            Dim l As New List(Of Worksheet)
            For Each ws As OfficeOpenXml.ExcelWorksheet In m_book.Package.Workbook.Worksheets
                l.Add(Wrap(ws))
            Next
            Return l.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Protection
        Private ReadOnly m_sheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            m_sheet = sheet
        End Sub

        Public ReadOnly Property AllowDeletingRows As Boolean
            Get
                Return m_sheet.Inner.Protection.AllowDeleteRows
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Book As Workbook
        Friend Inner As OfficeOpenXml.ExcelWorksheet

        Friend Sub New(book As Workbook, ws As OfficeOpenXml.ExcelWorksheet)
            Me.Book = book
            Inner = ws
        End Sub

        ''' <summary>The block of cells between two corner cells (ranges or addresses).</summary>
        Default Public ReadOnly Property Item(cell1 As Object, cell2 As Object) As Worksheet_Item
            Get
                Return New Worksheet_Item(CellBlock.Between(Me, cell1, cell2))
            End Get
        End Property

        Public Sub Activate()
            Book.Active = Me
            Book.Package.Workbook.View.ActiveTab = Inner.Index - 1
        End Sub

        Public ReadOnly Property Cells As Worksheet_Cells
            Get
                Return New Worksheet_Cells(Me)
            End Get
        End Property

        Public ReadOnly Property Hyperlinks As Worksheet_Hyperlinks
            Get
                Return New Worksheet_Hyperlinks(Me)
            End Get
        End Property

        Public Sub Move(Optional before As Object = Nothing, Optional after As Worksheet = Nothing)
            Dim sheets = Book.Package.Workbook.Worksheets
            Dim b As Worksheet = TryCast(before, Worksheet)
            If b IsNot Nothing AndAlso b IsNot Me Then
                sheets.MoveBefore(Inner.Index, b.Inner.Index)
            ElseIf after IsNot Nothing AndAlso after IsNot Me Then
                sheets.MoveAfter(Inner.Index, after.Inner.Index)
            End If
        End Sub

        Public Property Name As String
            Get
                Return Inner.Name
            End Get
            Set(value As String)
                Inner.Name = value
            End Set
        End Property

        Public Function Protect(password As String) As Object
            Inner.Protection.IsProtected = True
            Inner.Protection.SetPassword(password)
            Return Nothing
        End Function

        Public ReadOnly Property ProtectContents As Boolean
            Get
                Return Inner.Protection.IsProtected
            End Get
        End Property

        Public ReadOnly Property Protection As Protection
            Get
                Return New Protection(Me)
            End Get
        End Property

        Public Function Range(cell1 As Object, Optional cell2 As Object = Nothing) As Worksheet_Range
            Return New Worksheet_Range(CellBlock.Between(Me, cell1, If(cell2, cell1)))
        End Function

        Public Sub [Select]()
            Activate()
        End Sub

        Public Sub Unprotect(password As String)
            ' The password is not checked, unlike Excel, which refuses to unprotect a sheet given
            ' the wrong password.
            Inner.Protection.IsProtected = False
        End Sub
    End Class

    Public Class Worksheet_Cells
        Private ReadOnly m_sheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            m_sheet = sheet
        End Sub

        ''' <summary>One cell, as a Range; setting it sets the cell's value.</summary>
        Default Public Property Item(row As Object, column As Object) As Object
            Get
                Return New Range(New CellBlock(m_sheet, CInt(row), CInt(column), CInt(row), CInt(column)))
            End Get
            Set(value As Object)
                CellBlock.SetValue(m_sheet.Inner.Cells(CInt(row), CInt(column)), value)
            End Set
        End Property

        Public Function SpecialCells(type As XlCellType, Optional value As Object = Nothing) As Object
            ' type and value are ignored, so this stub always gives the last used cell, which
            ' Excel does only for xlCellTypeLastCell.
            Dim d = m_sheet.Inner.Dimension
            If d Is Nothing Then Return New Range(New CellBlock(m_sheet, 1, 1, 1, 1))
            Return New Range(New CellBlock(m_sheet, d.End.Row, d.End.Column, d.End.Row, d.End.Column))
        End Function
    End Class

    Public Class Worksheet_Hyperlinks
        Private ReadOnly m_sheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            m_sheet = sheet
        End Sub

        Public Sub Add(anchor As Object, address As String, Optional subAddress As String = "", Optional screenTip As String = "", Optional textToDisplay As String = "")
            ' subAddress and screenTip are ignored, unlike Excel, which links to the given place
            ' in the document and shows the tip.
            Dim r As Range = CType(anchor, Range)
            Dim cell = m_sheet.Inner.Cells(r.Block.Row1, r.Block.Col1)
            Dim link As New OfficeOpenXml.ExcelHyperLink(address, UriKind.RelativeOrAbsolute)
            If textToDisplay <> "" Then link.Display = textToDisplay
            cell.Hyperlink = link
            If textToDisplay <> "" Then cell.Value = textToDisplay
        End Sub
    End Class

    Public Class Range
        Friend ReadOnly Block As CellBlock

        Friend Sub New(block As CellBlock)
            Me.Block = block
        End Sub

        Public ReadOnly Property HasFormula As Boolean
            Get
                Return Not String.IsNullOrEmpty(Block.First.Formula)
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return If(Block.First.Text, "")
            End Get
        End Property

        Public Property Value(Optional dataType As Object = Nothing) As Object
            Get
                Return Block.First.Value
            End Get
            Set(v As Object)
                ' dataType is ignored. A single value fills every cell, as in Excel, but an array
                ' is stored whole in each cell instead of being spread over the block.
                Block.SetAll(v)
            End Set
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return Block.Row1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return Block.Col1
            End Get
        End Property
    End Class

    Public Class Worksheet_Item
        Private ReadOnly m_block As CellBlock

        Friend Sub New(block As CellBlock)
            m_block = block
        End Sub

        Public Property NumberFormat As String
            Get
                Return m_block.First.Style.Numberformat.Format
            End Get
            Set(value As String)
                m_block.Cells.Style.Numberformat.Format = value
            End Set
        End Property

        Public Sub [Select]()
            m_block.Sheet.Book.App.Selected = m_block
        End Sub

        Public ReadOnly Property value As String
            Get
                Return Convert.ToString(m_block.First.Value)
            End Get
        End Property
    End Class

    Public Class Worksheet_Range
        Private ReadOnly m_block As CellBlock

        Friend Sub New(block As CellBlock)
            m_block = block
        End Sub

        Public Sub Clear()
            m_block.Cells.Clear()
        End Sub

        ''' <summary>The block's values; an array put in fills the block from its first element, as far as both reach.</summary>
        Public Property Value As String(,)
            Get
                Dim a(m_block.Row2 - m_block.Row1, m_block.Col2 - m_block.Col1) As String
                For r As Integer = 0 To a.GetUpperBound(0)
                    For c As Integer = 0 To a.GetUpperBound(1)
                        a(r, c) = Convert.ToString(m_block.Sheet.Inner.Cells(m_block.Row1 + r, m_block.Col1 + c).Value)
                    Next
                Next
                Return a
            End Get
            Set(value As String(,))
                If value Is Nothing Then Return
                Dim lr As Integer = value.GetLowerBound(0), lc As Integer = value.GetLowerBound(1)
                For r As Integer = 0 To Math.Min(m_block.Row2 - m_block.Row1, value.GetUpperBound(0) - lr)
                    For c As Integer = 0 To Math.Min(m_block.Col2 - m_block.Col1, value.GetUpperBound(1) - lc)
                        CellBlock.SetValue(m_block.Sheet.Inner.Cells(m_block.Row1 + r, m_block.Col1 + c), value(lr + r, lc + c))
                    Next
                Next
            End Set
        End Property
    End Class

    Public Class Application_Selection
        Private ReadOnly m_block As CellBlock

        Friend Sub New(block As CellBlock)
            m_block = block
        End Sub

        Public ReadOnly Property Borders As Application_Selection_Borders
            Get
                Return New Application_Selection_Borders(m_block)
            End Get
        End Property

        Public ReadOnly Property Columns As Application_Selection_Columns
            Get
                Return New Application_Selection_Columns(m_block)
            End Get
        End Property

        Public ReadOnly Property font As Application_Selection_font
            Get
                Return New Application_Selection_font(m_block)
            End Get
        End Property

        Public ReadOnly Property interior As Application_Selection_interior
            Get
                Return New Application_Selection_interior(m_block)
            End Get
        End Property

        ''' <summary>Pastes the clipboard's text (tab-separated rows) into the selection's top-left corner.</summary>
        Public Sub PasteSpecial(Optional Paste As Short = 0, Optional Operation As Short = 0)
            Dim text As String = ""
            Try
                ' Paste and Operation are ignored, and the clipboard's text is always put in as
                ' typed values, unlike Excel, which pastes formats, formulas or operations as
                ' asked. A clipboard that can't be read pastes nothing.
                text = System.Windows.Forms.Clipboard.GetText()
            Catch ex As Exception
            End Try
            If String.IsNullOrEmpty(text) Then Return
            Dim lines() As String = text.Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            For r As Integer = 0 To lines.Length - 1
                Dim fields() As String = lines(r).Split(ChrW(9))
                For c As Integer = 0 To fields.Length - 1
                    CellBlock.SetValue(m_block.Sheet.Inner.Cells(m_block.Row1 + r, m_block.Col1 + c), fields(c))
                Next
            Next
        End Sub
    End Class

    Public Class Application_Selection_Borders
        Private ReadOnly m_block As CellBlock

        Friend Sub New(block As CellBlock)
            m_block = block
        End Sub

        ''' <summary>One edge of the selection (index: 5 diagonal down, 6 diagonal up, 7 left, 8 top, 9 bottom, 10 right).</summary>
        Default Public ReadOnly Property Item(index As Integer) As Application_Selection_Borders_Item
            Get
                Return New Application_Selection_Borders_Item(m_block, index)
            End Get
        End Property

        ''' <summary>A line style for every cell edge of the selection (1 continuous, -4119 double, -4142 none).</summary>
        Public Property LineStyle As Integer
            Get
                Return Application_Selection_Borders_Item.ToLineStyle(m_block.First.Style.Border.Top.Style)
            End Get
            Set(value As Integer)
                Dim b = Application_Selection_Borders_Item.ToBorder(value, 2)
                For r As Integer = m_block.Row1 To m_block.Row2
                    For c As Integer = m_block.Col1 To m_block.Col2
                        With m_block.Sheet.Inner.Cells(r, c).Style.Border
                            .Top.Style = b : .Bottom.Style = b : .Left.Style = b : .Right.Style = b
                        End With
                    Next
                Next
            End Set
        End Property
    End Class

    Public Class Application_Selection_Borders_Item
        Private ReadOnly m_block As CellBlock
        Private ReadOnly m_index As Integer
        Private m_lineStyle As Integer = XlLineStyle.xlContinuous
        Private m_weight As Integer = 2

        Friend Sub New(block As CellBlock, index As Integer)
            m_block = block
            m_index = index
        End Sub

        Friend Shared Function ToBorder(lineStyle As Integer, weight As Integer) As OfficeOpenXml.Style.ExcelBorderStyle
            If lineStyle = -4142 Then Return OfficeOpenXml.Style.ExcelBorderStyle.None
            If lineStyle = XlLineStyle.xlDouble Then Return OfficeOpenXml.Style.ExcelBorderStyle.Double
            Select Case weight
                Case -4138 : Return OfficeOpenXml.Style.ExcelBorderStyle.Medium
                Case 4 : Return OfficeOpenXml.Style.ExcelBorderStyle.Thick
                Case 1 : Return OfficeOpenXml.Style.ExcelBorderStyle.Hair
            End Select
            Return OfficeOpenXml.Style.ExcelBorderStyle.Thin
        End Function

        Friend Shared Function ToLineStyle(b As OfficeOpenXml.Style.ExcelBorderStyle) As Integer
            If b = OfficeOpenXml.Style.ExcelBorderStyle.None Then Return -4142
            If b = OfficeOpenXml.Style.ExcelBorderStyle.Double Then Return XlLineStyle.xlDouble
            Return XlLineStyle.xlContinuous
        End Function

        Private Sub Apply()
            Dim b = ToBorder(m_lineStyle, m_weight)
            Dim border = m_block.Cells.Style.Border
            Select Case m_index
                Case 7 : border.Left.Style = b
                Case 8 : border.Top.Style = b
                Case 9 : border.Bottom.Style = b
                Case 10 : border.Right.Style = b
                Case 5 : border.DiagonalDown = True : border.Diagonal.Style = b
                Case 6 : border.DiagonalUp = True : border.Diagonal.Style = b
            End Select
        End Sub

        Public Property LineStyle As XlLineStyle
            Get
                Return CType(m_lineStyle, XlLineStyle)
            End Get
            Set(value As XlLineStyle)
                m_lineStyle = value
                Apply()
            End Set
        End Property

        ''' <summary>The line's weight (-4138 medium, 4 thick, 2 thin, 1 hairline).</summary>
        Public Property Weight As Integer
            Get
                Return m_weight
            End Get
            Set(value As Integer)
                m_weight = value
                Apply()
            End Set
        End Property
    End Class

    Public Class Application_Selection_Columns
        Private ReadOnly m_block As CellBlock

        Friend Sub New(block As CellBlock)
            m_block = block
        End Sub

        Public Sub Autofit()
            For c As Integer = m_block.Col1 To m_block.Col2
                Try
                    m_block.Sheet.Inner.Column(c).AutoFit()
                Catch ex As Exception
                    ' When EPPlus can't measure the text, the width is estimated from the longest
                    ' cell text plus 2, at least 8.43, unlike Excel, which measures the rendered
                    ' text.
                    Dim longest As Integer = 0
                    For r As Integer = m_block.Row1 To m_block.Row2
                        longest = Math.Max(longest, If(m_block.Sheet.Inner.Cells(r, c).Text, "").Length)
                    Next
                    m_block.Sheet.Inner.Column(c).Width = Math.Max(8.43, longest + 2)
                End Try
            Next
        End Sub

        Public Property VerticalAlignment As XlVAlign
            Get
                If m_block.First.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Top Then Return XlVAlign.xlVAlignTop
                Return CType(-4107, XlVAlign)
            End Get
            Set(value As XlVAlign)
                ' Only top alignment is applied; other values are ignored, unlike Excel, which
                ' sets them.
                If value = XlVAlign.xlVAlignTop Then m_block.Cells.Style.VerticalAlignment = OfficeOpenXml.Style.ExcelVerticalAlignment.Top
            End Set
        End Property
    End Class

    Public Class Application_Selection_font
        Private ReadOnly m_block As CellBlock

        Friend Sub New(block As CellBlock)
            m_block = block
        End Sub

        Public Property bold As Boolean
            Get
                Return m_block.First.Style.Font.Bold
            End Get
            Set(value As Boolean)
                m_block.Cells.Style.Font.Bold = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return m_block.First.Style.Font.Name
            End Get
            Set(value As String)
                m_block.Cells.Style.Font.Name = value
            End Set
        End Property

        Public Property size As Integer
            Get
                Return CInt(m_block.First.Style.Font.Size)
            End Get
            Set(value As Integer)
                m_block.Cells.Style.Font.Size = value
            End Set
        End Property
    End Class

    Public Class Application_Selection_interior
        Private ReadOnly m_block As CellBlock
        Private Shared ReadOnly Palette() As Integer = {&H0, &HFFFFFF, &HFF0000, &HFF00, &HFF, &HFFFF00, &HFF00FF, &HFFFF,
            &H800000, &H8000, &H80, &H808000, &H800080, &H8080, &HC0C0C0, &H808080,
            &H9999FF, &H993366, &HFFFFCC, &HCCFFFF, &H660066, &HFF8080, &H66CC, &HCCCCFF,
            &H80, &HFF00FF, &HFFFF00, &HFFFF, &H800080, &H800000, &H8080, &HFF,
            &HCCFF, &HCCFFFF, &HCCFFCC, &HFFFF99, &H99CCFF, &HFF99CC, &HCC99FF, &HFFCC99,
            &H3366FF, &H33CCCC, &H99CC00, &HFFCC00, &HFF9900, &HFF6600, &H666699, &H969696,
            &H3366, &H339966, &H3300, &H333300, &H993300, &H993366, &H333399, &H333333}

        Friend Sub New(block As CellBlock)
            m_block = block
        End Sub

        ''' <summary>A fill from Excel's default 56-colour palette (1-56); any other index removes the fill.</summary>
        Public Property colorindex As Integer
            Get
                Dim rgb As String = m_block.First.Style.Fill.BackgroundColor.Rgb
                ' A colour not exactly in the palette gives -4142 here, unlike Excel, which
                ' reports the nearest palette index.
                If String.IsNullOrEmpty(rgb) Then Return -4142
                Dim i As Integer = Array.IndexOf(Palette, Convert.ToInt32(rgb, 16) And &HFFFFFF)
                Return If(i >= 0, i + 1, -4142)
            End Get
            Set(value As Integer)
                Dim fill = m_block.Cells.Style.Fill
                If value >= 1 AndAlso value <= 56 Then
                    fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.Solid
                    fill.BackgroundColor.SetColor(System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(Palette(value - 1))))
                Else
                    fill.PatternType = OfficeOpenXml.Style.ExcelFillStyle.None
                End If
            End Set
        End Property
    End Class

    ''' <summary>A rectangular block of one sheet's cells.</summary>
    Friend Class CellBlock
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Row1, Col1, Row2, Col2 As Integer

        Friend Sub New(sheet As Worksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            Me.Sheet = sheet
            Me.Row1 = Math.Min(row1, row2) : Me.Row2 = Math.Max(row1, row2)
            Me.Col1 = Math.Min(col1, col2) : Me.Col2 = Math.Max(col1, col2)
        End Sub

        Friend Shared Function Between(sheet As Worksheet, cell1 As Object, cell2 As Object) As CellBlock
            Dim a = Corner(sheet, cell1), b = Corner(sheet, cell2)
            Return New CellBlock(sheet, Math.Min(a.Row1, b.Row1), Math.Min(a.Col1, b.Col1), Math.Max(a.Row2, b.Row2), Math.Max(a.Col2, b.Col2))
        End Function

        Private Shared Function Corner(sheet As Worksheet, cell As Object) As CellBlock
            If TypeOf cell Is Range Then Return CType(cell, Range).Block
            Dim addr As New OfficeOpenXml.ExcelAddress(CStr(cell))
            Return New CellBlock(sheet, addr.Start.Row, addr.Start.Column, addr.End.Row, addr.End.Column)
        End Function

        Friend ReadOnly Property First As OfficeOpenXml.ExcelRange
            Get
                Return Sheet.Inner.Cells(Row1, Col1)
            End Get
        End Property

        Friend ReadOnly Property Cells As OfficeOpenXml.ExcelRange
            Get
                Return Sheet.Inner.Cells(Row1, Col1, Row2, Col2)
            End Get
        End Property

        Friend Sub SetAll(v As Object)
            For r As Integer = Row1 To Row2
                For c As Integer = Col1 To Col2
                    SetValue(Sheet.Inner.Cells(r, c), v)
                Next
            Next
        End Sub

        ''' <summary>Puts a value in a cell as Excel takes a typed entry: "=..." is a formula, text that reads as a number is a number.</summary>
        Friend Shared Sub SetValue(cell As OfficeOpenXml.ExcelRange, v As Object)
            If TypeOf v Is String Then
                Dim s As String = CStr(v)
                Dim d As Double
                ' A string counts as a number only if it reads back unchanged in the invariant
                ' culture: "12" and "1.5" become numbers, but "1.50" or "007" stay text, unlike
                ' Excel, which converts them.
                If s.Length > 1 AndAlso s.StartsWith("=") Then
                    cell.Formula = s.Substring(1)
                    Return
                ElseIf Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) AndAlso
                    d.ToString(Globalization.CultureInfo.InvariantCulture) = s Then
                    cell.Value = d
                    Return
                End If
            End If
            cell.Value = v
        End Sub
    End Class

    ''' <summary>Writes a package's sheets as an XML Spreadsheet 2003 file (values only).</summary>
    Friend NotInheritable Class SpreadsheetXml
        Friend Shared Sub Write(pkg As OfficeOpenXml.ExcelPackage, path As String)
            Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
            Using w = System.Xml.XmlWriter.Create(path, New System.Xml.XmlWriterSettings With {.Indent = True})
                w.WriteStartDocument()
                w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                w.WriteStartElement("Workbook", ss)
                w.WriteAttributeString("xmlns", "ss", Nothing, ss)
                For Each ws As OfficeOpenXml.ExcelWorksheet In pkg.Workbook.Worksheets
                    w.WriteStartElement("Worksheet", ss)
                    w.WriteAttributeString("Name", ss, ws.Name)
                    w.WriteStartElement("Table", ss)
                    If ws.Dimension IsNot Nothing Then
                        For r As Integer = 1 To ws.Dimension.End.Row
                            w.WriteStartElement("Row", ss)
                            For c As Integer = 1 To ws.Dimension.End.Column
                                Dim v As Object = ws.Cells(r, c).Value
                                w.WriteStartElement("Cell", ss)
                                w.WriteAttributeString("Index", ss, c.ToString())
                                If v IsNot Nothing Then
                                    w.WriteStartElement("Data", ss)
                                    If TypeOf v Is Double OrElse TypeOf v Is Integer OrElse TypeOf v Is Decimal OrElse TypeOf v Is Long Then
                                        w.WriteAttributeString("Type", ss, "Number")
                                        w.WriteString(Convert.ToDouble(v).ToString(Globalization.CultureInfo.InvariantCulture))
                                    ElseIf TypeOf v Is Date Then
                                        w.WriteAttributeString("Type", ss, "DateTime")
                                        w.WriteString(CDate(v).ToString("yyyy-MM-ddTHH:mm:ss"))
                                    ElseIf TypeOf v Is Boolean Then
                                        w.WriteAttributeString("Type", ss, "Boolean")
                                        w.WriteString(If(CBool(v), "1", "0"))
                                    Else
                                        w.WriteAttributeString("Type", ss, "String")
                                        w.WriteString(Convert.ToString(v))
                                    End If
                                    w.WriteEndElement()
                                End If
                                w.WriteEndElement()
                            Next
                            w.WriteEndElement()
                        Next
                    End If
                    w.WriteEndElement()
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndDocument()
            End Using
        End Sub
    End Class

End Namespace
