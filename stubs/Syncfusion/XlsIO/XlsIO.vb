' Stand-in for Syncfusion Essential XlsIO (Syncfusion.XlsIO), which can't be had here: the types and members this program calls,
' reading and writing .xlsx workbooks through the EPPlus package (4.5.3.3, served by NuGet).
Namespace Syncfusion.XlsIO

    ''' <summary>
    ''' This stub names five border indexes, while the library's enum also has EdgeLeft (7) and the
    ''' inside borders, which cannot be named here.
    ''' </summary>
    Public Enum ExcelBordersIndex
        DiagonalDown = 5
        DiagonalUp = 6
        EdgeBottom = 9
        EdgeRight = 10
        EdgeTop = 8
    End Enum

    ''' <summary>
    ''' This stub names only Url and File, while the library's enum also has None, Unc and Workbook.
    ''' </summary>
    Public Enum ExcelHyperLinkType
        Url = 1
        File = 2
    End Enum

    ''' <summary>
    ''' This stub names four line styles, while the library's enum also has None (0), Dashed, Dotted
    ''' and Hair, which cannot be named here.
    ''' </summary>
    Public Enum ExcelLineStyle
        Thin = 1
        Medium = 2
        [Double] = 6
        Thick = 5
    End Enum

    Public Enum ExcelVersion
        Excel97to2003 = 0
        Excel2007 = 1
        Excel2010 = 2
        Excel2013 = 3
        Excel2016 = 4
    End Enum

    Public Interface IApplication
        Property DefaultVersion As ExcelVersion
        ReadOnly Property Workbooks As IApplication_Workbooks
    End Interface

    Public Interface IApplication_Workbooks
        Inherits IEnumerable(Of IWorkbook)
        Function Create(sheetsNumber As Integer) As IWorkbook
        Function Open(filename As String) As IWorkbook
        Function OpenReadOnly(filename As String) As IWorkbook
    End Interface

    Public Interface IHyperLink
        Property Address As String
        Property TextToDisplay As String
        Property Type As ExcelHyperLinkType
    End Interface

    Public Interface IRange
        ReadOnly Property Borders As IRange_Borders
        ReadOnly Property CellStyle As IStyle
        ReadOnly Property DateTime As Date
        ReadOnly Property DisplayText As String
        ReadOnly Property FormulaBoolValue As Boolean
        ReadOnly Property FormulaDateTime As Date
        ReadOnly Property FormulaNumberValue As Double
        ReadOnly Property FormulaStringValue As String
        ReadOnly Property HasDateTime As Boolean
        ReadOnly Property HasFormula As Boolean
        ReadOnly Property HasFormulaBoolValue As Boolean
        ReadOnly Property HasFormulaDateTime As Boolean
        ReadOnly Property HasFormulaNumberValue As Boolean
        ReadOnly Property HasFormulaStringValue As Boolean
        Property NumberFormat As String
        Property Text As String
        Property Value As String
    End Interface

    Public Interface IRange_Borders
        Property LineStyle As ExcelLineStyle
    End Interface

    Public Interface IStyle
        Function Borders(index As ExcelBordersIndex) As IStyle_Borders
        Property Color As System.Drawing.Color
        ReadOnly Property Font As IStyle_Font
        ReadOnly Property Interior As IStyle_Interior
        Property NumberFormat As String
    End Interface

    Public Interface IStyle_Borders
        Property LineStyle As ExcelLineStyle
        Property ShowDiagonalLine As Boolean
    End Interface

    Public Interface IStyle_Font
        Property Bold As Boolean
        Property FontName As String
        Property Size As Integer
    End Interface

    Public Interface IStyle_Interior
        Property ColorIndex As Integer
    End Interface

    Public Interface ITabSheet
        ReadOnly Property ProtectContents As Boolean
    End Interface

    Public Interface IWorkbook
        Property Author As String
        Sub Close()
        ReadOnly Property Names As IWorkbook_Names
        Sub Save()
        Sub SaveAs(filename As String)
        ReadOnly Property Saved As Boolean
        ReadOnly Property Styles As IWorkbook_Styles
        Function TabSheets(index As Integer) As IWorksheet
        ReadOnly Property Worksheets As IWorkbook_Worksheets
    End Interface

    Public Interface IWorkbook_Names
        ReadOnly Property Parent As Implementation.WorkbookImpl
    End Interface

    Public Interface IWorkbook_Styles
        Default ReadOnly Property Item(name As String) As IStyle
        Function Add(name As String) As IStyle
        Function Contains(name As String) As Boolean
    End Interface

    Public Interface IWorkbook_Worksheets
        Inherits IEnumerable(Of IWorksheet)
        Default ReadOnly Property Item(index As Object) As IWorksheet
        Function Create(Optional name As String = Nothing) As IWorksheet
    End Interface

    Public Interface IWorksheet
        Inherits ITabSheet
        Default ReadOnly Property Item(name As String) As IWorksheet
        Sub Activate()
        Sub AutofitColumn(column As Integer)
        Sub Clear()
        ReadOnly Property Columns As IWorksheet_Columns
        ReadOnly Property HyperLinks As IWorksheet_HyperLinks
        Sub Move(index As Integer)
        Property Name As String
        Function Protect(password As String) As Object
        ReadOnly Property Range As IWorksheet_Range
        ReadOnly Property rows As IWorksheet_rows
        Sub SetColumnWidthInPixels(column As Integer, pixels As Integer)
        Sub SetDefaultColumnStyle(column As Integer, style As IStyle)
        Sub Unprotect(password As String)
    End Interface

    Public Interface IWorksheet_Columns
        ReadOnly Property Length As Integer
    End Interface

    Public Interface IWorksheet_HyperLinks
        Function Add(range As IRange) As IHyperLink
    End Interface

    Public Interface IWorksheet_Range
        Default ReadOnly Property Item(row As Integer, column As Integer) As IRange
        Default ReadOnly Property Item(row As Integer, column As Integer, lastRow As Integer, lastColumn As Integer) As IRange
        ReadOnly Property LastColumn As Integer
        ReadOnly Property LastRow As Integer
    End Interface

    Public Interface IWorksheet_rows
        ReadOnly Property length As Integer
    End Interface

    ''' <summary>The engine: gives the application object that opens and creates workbooks.</summary>
    Public Class ExcelEngine
        Implements IDisposable

        Private ReadOnly m_app As New Implementation.ApplicationImpl()

        Public ReadOnly Property Excel As IApplication
            Get
                Return m_app
            End Get
        End Property

        ''' <summary>When set, disposing the engine while a workbook has unsaved changes is an error.</summary>
        Public Property ThrowNotSavedOnDestroy As Boolean

        Public Sub Dispose() Implements IDisposable.Dispose
            Dim unsaved As Boolean = m_app.Workbooks.Any(Function(wb) Not wb.Saved)
            m_app.CloseAll()
            If ThrowNotSavedOnDestroy AndAlso unsaved Then Throw New InvalidOperationException("A workbook was closed without saving its changes")
        End Sub
    End Class

End Namespace
