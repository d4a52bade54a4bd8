' Stand-in for Xceed Grid for WinForms (Exporting, Reporting and Printing parts), which can't be had here.
' Export to a spreadsheet file, a print document of the grid's rows and a report preview form.

Namespace Xceed.Grid

    ''' <summary>Prints the grid's columns and rows as shown (titles, then one line per row).</summary>
    Public Class GridPrintDocument
        Inherits System.Drawing.Printing.PrintDocument

        Private ReadOnly m_grid As GridControl
        Private m_table As List(Of String())
        Private m_next As Integer

        Public Sub New(ByVal grid As GridControl)
            m_grid = grid
        End Sub

        Protected Overrides Sub OnBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
            MyBase.OnBeginPrint(e)
            m_table = m_grid.DisplayedTable()
            m_next = 1
        End Sub

        ''' <summary>
        ''' Only cell text is drawn in this stub, in black, with each column as wide as its widest
        ''' text, and text that runs past the right margin is cut off. Xceed Grid's print document
        ''' renders the grid with its styles instead.
        ''' </summary>
        Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            Dim g As Graphics = e.Graphics
            Dim f As Font = m_grid.Font
            Dim bounds As Rectangle = e.MarginBounds
            Dim cols As Integer = m_table(0).Length
            Dim widths(cols - 1) As Single
            For c As Integer = 0 To cols - 1
                Dim ci As Integer = c
                widths(c) = m_table.Max(Function(r) g.MeasureString(r(ci), f).Width) + 6
            Next
            Dim lh As Single = f.GetHeight(g) + 2
            Dim y As Single = bounds.Top
            Using bold As New Font(f, FontStyle.Bold)
                DrawLine(g, m_table(0), widths, bounds.Left, y, bold, bounds.Right)
            End Using
            y += lh
            g.DrawLine(Pens.Black, bounds.Left, y - 1, bounds.Right, y - 1)
            While m_next < m_table.Count AndAlso y + lh <= bounds.Bottom
                DrawLine(g, m_table(m_next), widths, bounds.Left, y, f, bounds.Right)
                y += lh
                m_next += 1
            End While
            e.HasMorePages = m_next < m_table.Count
        End Sub

        Private Shared Sub DrawLine(ByVal g As Graphics, ByVal cells As String(), ByVal widths As Single(), ByVal x As Single, ByVal y As Single, ByVal f As Font, ByVal right As Single)
            For c As Integer = 0 To cells.Length - 1
                If x >= right Then Exit For
                g.DrawString(cells(c), f, Brushes.Black, New RectangleF(x, y, Math.Min(widths(c), right - x), f.GetHeight(g) + 2))
                x += widths(c)
            Next
        End Sub
    End Class

End Namespace

Namespace Xceed.Grid.Exporting

    ''' <summary>Writes the grid's rows as an Excel (SpreadsheetML) workbook.</summary>
    Public Class ExcelExporter
        Public Property IncludeColumnHeaders As Boolean = True
        Public Property IncludeGridStyles As Boolean = True

        Public Sub Export(ByVal grid As Xceed.Grid.GridControl, ByVal fileName As String)
            Dim cols As List(Of Xceed.Grid.Column) = grid.Columns.Displayable
            Dim xs As New System.Xml.XmlWriterSettings() With {.Indent = True}
            Using w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(fileName, xs)
                Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
                w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                w.WriteStartElement("Workbook", ss)
                w.WriteAttributeString("xmlns", "ss", Nothing, ss)
                If IncludeGridStyles Then
                    w.WriteStartElement("Styles", ss)
                    w.WriteStartElement("Style", ss)
                    w.WriteAttributeString("ID", ss, "h")
                    w.WriteStartElement("Font", ss)
                    w.WriteAttributeString("Bold", ss, "1")
                    w.WriteEndElement()
                    w.WriteEndElement()
                    w.WriteEndElement()
                End If
                w.WriteStartElement("Worksheet", ss)
                w.WriteAttributeString("Name", ss, "Sheet1")
                w.WriteStartElement("Table", ss)
                If IncludeColumnHeaders Then
                    w.WriteStartElement("Row", ss)
                    For Each c As Xceed.Grid.Column In cols
                        WriteCell(w, ss, c.Title, If(IncludeGridStyles, "h", Nothing))
                    Next
                    w.WriteEndElement()
                End If
                For Each r As Xceed.Grid.DataRow In grid.GetSortedRows()
                    w.WriteStartElement("Row", ss)
                    For Each c As Xceed.Grid.Column In cols
                        WriteCell(w, ss, r.Cells(c.Index).Value, Nothing)
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()
            End Using
        End Sub

        Private Shared Sub WriteCell(ByVal w As System.Xml.XmlWriter, ByVal ss As String, ByVal value As Object, ByVal style As String)
            w.WriteStartElement("Cell", ss)
            If style IsNot Nothing Then w.WriteAttributeString("StyleID", ss, style)
            If value IsNot Nothing AndAlso value IsNot DBNull.Value AndAlso Not TypeOf value Is Image Then
                w.WriteStartElement("Data", ss)
                Dim t As String = "String", s As String
                If TypeOf value Is Boolean Then
                    t = "Boolean" : s = If(CBool(value), "1", "0")
                ElseIf TypeOf value Is Date Then
                    t = "DateTime" : s = CDate(value).ToString("yyyy-MM-ddTHH:mm:ss")
                ElseIf TypeOf value Is IConvertible AndAlso IsNumeric(value) AndAlso Not TypeOf value Is String Then
                    t = "Number" : s = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
                Else
                    s = Convert.ToString(value)
                End If
                w.WriteAttributeString("Type", ss, t)
                w.WriteString(s)
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub
    End Class

End Namespace

Namespace Xceed.Grid.Reporting

    ''' <summary>Shows a print preview of the grid's rows under a title.</summary>
    Public Class GenerateReportForm
        Inherits Form

        Public Sub New(ByVal grid As Xceed.Grid.GridControl, ByVal title As String)
            Text = title
            Size = New Size(800, 600)
            StartPosition = FormStartPosition.CenterParent
            Dim doc As New Xceed.Grid.GridPrintDocument(grid)
            doc.DocumentName = title
            Dim preview As New PrintPreviewControl()
            preview.Dock = DockStyle.Fill
            preview.Document = doc
            Controls.Add(preview)
            Dim bar As New FlowLayoutPanel() With {.Dock = DockStyle.Top, .Height = 32}
            Dim print As New Button() With {.Text = "Print..."}
            AddHandler print.Click, Sub(s, e)
                                        Using dlg As New PrintDialog() With {.Document = doc}
                                            If dlg.ShowDialog(Me) = DialogResult.OK Then doc.Print()
                                        End Using
                                    End Sub
            Dim close As New Button() With {.Text = "Close", .DialogResult = DialogResult.Cancel}
            bar.Controls.Add(print)
            bar.Controls.Add(close)
            Controls.Add(bar)
            CancelButton = close
        End Sub
    End Class

End Namespace
