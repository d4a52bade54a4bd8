' Shows a dialog for printing the grid in xg, letting the user pick the printer, orientation and
' page range, then preview or print it. On load a single grid print document is built over xg and
' kept in oPrintDoc, which every button then uses. showdata copies that document's settings into
' the controls, and set_printer_options copies the controls back into it. So set_printer_options
' runs before each print, preview or printer dialog, and the controls always reflect the latest
' user choices.
Imports System.Windows.Forms
Imports System.Drawing.Printing
Public Class dbaxgprint

    Private oPrintDoc As Xceed.Grid.GridPrintDocument
    Public xg As Xceed.Grid.GridControl

    Private Sub btnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnclose.Click
        Me.Close()
    End Sub

    Private Sub btnprint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnprint.Click
        Try
            set_printer_options()

            oPrintDoc.Print()
            ' The form closes only when Print returns without throwing; on an error the message is
            ' shown and the form stays open for another try.
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnprev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnprev.Click
        Try
            ' For a grid print preview

            Using csprintpreview As New PrintPreviewDialog
                set_printer_options()
                csprintpreview.Document = oPrintDoc
                csprintpreview.ShowDialog()
            End Using

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub

    Private Sub dbaxgprint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call initialise_form(Me, False)
            ' xg must be assigned before the form loads, because the print document wraps whatever
            ' grid it holds at this point.
            oPrintDoc = New Xceed.Grid.GridPrintDocument(xg)
            showdata()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnprinter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnprinter.Click
        Try

            Dim xPrint As New PrintDialog
            xPrint.Document = dbamdi.psd.Document
            xPrint.AllowCurrentPage = True
            xPrint.AllowSomePages = True
            xPrint.UseEXDialog = True
            set_printer_options()

            ' The dialog opens with the settings just pushed from the controls; on OK its edited
            ' settings replace the document's and the controls are refreshed.
            xPrint.PrinterSettings = Me.oPrintDoc.PrinterSettings

            If xPrint.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.oPrintDoc.PrinterSettings = xPrint.PrinterSettings
                showdata()

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub showdata()
        Dim xok As Boolean
        Try
            txtprinter.Text = oPrintDoc.PrinterSettings.PrinterName
            chkland.Checked = oPrintDoc.DefaultPageSettings.Landscape
            xok = (oPrintDoc.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.AllPages)
            chkall.Checked = xok
            txtfrompage.Enabled = Not xok
            txttopage.Enabled = Not xok
            ' Zero page bounds are replaced so the boxes show a usable range; e.g. ToPage 0
            ' becomes 9999, displaying 1 to 9999.
            If oPrintDoc.PrinterSettings.FromPage = 0 Then
                oPrintDoc.PrinterSettings.FromPage = 1
            End If
            If oPrintDoc.PrinterSettings.ToPage = 0 Then
                oPrintDoc.PrinterSettings.ToPage = 9999
            End If
            txttopage.Text = oPrintDoc.PrinterSettings.ToPage
            txtfrompage.Text = oPrintDoc.PrinterSettings.FromPage

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This only toggles the boxes; the range itself is applied when set_printer_options runs at
    ''' print time.
    ''' </summary>
    Private Sub chkall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkall.Click
        txtfrompage.Enabled = Not chkall.Checked
        txttopage.Enabled = Not chkall.Checked
    End Sub

    Private Sub set_printer_options()
        Dim xpage As Integer

        Me.oPrintDoc.DefaultPageSettings.Landscape = Me.chkland.Checked
        If chkall.Checked Then
            Me.oPrintDoc.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.AllPages
        Else
            Me.oPrintDoc.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.SomePages
            ' Val reads leading digits, so "3x" gives 3 while "abc" gives 0, which leaves the
            ' stored page unchanged.
            xpage = Val(txtfrompage.Text)
            If xpage > 0 Then
                Me.oPrintDoc.PrinterSettings.FromPage = xpage
            End If
            xpage = Val(txttopage.Text)
            If xpage > 0 Then
                Me.oPrintDoc.PrinterSettings.ToPage = xpage
            End If

        End If


    End Sub
End Class

''' <summary>
''' Holds the public fields objecttype, objecttype_queries and objecttype_schemas, and has no
''' methods.
''' </summary>
Class DBObject
    Public objecttype As AQTCfgObjTree
    Public objecttype_queries As Collection
    Public objecttype_schemas As Collection

End Class
