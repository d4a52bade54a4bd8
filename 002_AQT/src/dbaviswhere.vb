' Shows a WHERE clause as a diagram next to its SQL text, and sends node selections back to the
' owning dbagui window. On load the form sets up the diagram, attaches node event handlers and
' copies whereSQL into the text box; a caller then draws the clause through DrawVisWhere.
' Selecting a FilledPath node shows its tooltip text and asks dbag to select that clause, while a
' double-click passes any node on. Closing unchecks the owner's chkvw, clears dbag.fvw and saves
' the window position.
Imports Syncfusion.Windows.Forms.Diagram

Public Class dbaviswhere

    ''' <summary>
    ''' Normally created in Init_Diagram; DrawVisWhere creates one itself if that has not happened,
    ''' for example when Init_Diagram failed first.
    ''' </summary>
    Private vwopt As vwOptions
    Friend dbag As dbagui
    Private showingTT As Boolean

    ''' <summary>
    ''' Read only in the Load handler, so it must be set before the form is shown; later changes do
    ''' not reach txtsql.
    ''' </summary>
    Public whereSQL As String

    Private Sub dbaviswhere_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        initialise_form(Me, False)

        Init_Diagram()

        txtsql.Text = whereSQL

        ' Uses the same 3 and 49 arguments as window_savepos_simple in the Closed handler, so the
        ' restored position is the one saved there.
        window_setpos_simple(Me, 3, 49, "VisWhere", False, False, 0, 0, 0, 0, False, False)

    End Sub

    Public Sub Init_Diagram()

        Try

            ' Errors are swallowed, so if this call fails the node handlers below are never
            ' attached and vwopt stays Nothing.
            vwInitDiagram(diag, oc)

            vwopt = New vwOptions

            AddHandler diag.EventSink.NodeSelected, AddressOf NodeSelected

            AddHandler diag.EventSink.NodeDeselected, AddressOf NodeDeSelected

            AddHandler diag.EventSink.NodeDoubleClick, AddressOf NodeDoubleClick

        Catch ex As Exception

        End Try

    End Sub


    Public Sub DrawVisWhere(ByVal Qwheres As Collection, ByVal sql As String, ByVal tabname As String)

        Try

            If vwopt Is Nothing Then vwopt = New vwOptions

            ' Turned off on every draw, overriding whatever the options held before.
            vwopt.UseAutoLayout = False

            DrawVisualWhere(diag, Qwheres, vwopt, tabname)


        Catch ex As Exception

        End Try


    End Sub


    Private Sub dbaviswhere_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed

        Try
            ' The owner may already be closed, so the form touches it only while it is alive.
            If Not dbag Is Nothing Then
                If Not dbag.IsDisposed Then
                    dbag.chkvw.Checked = False
                    dbag.fvw = Nothing
                End If
            End If

            window_savepos_simple(Me, 3, 49, False, 0, 0)


        Catch ex As Exception

        End Try

    End Sub


    Private Sub NodeSelected(e As NodeSelectedEventArgs)

        Try

            ' Other node types are ignored on single selection, and the label keeps its last text.
            If TypeOf e.Node Is FilledPath Then

                Dim np As FilledPath = e.Node

                lblclause.Text = np.ToolTipText

                If Not dbag Is Nothing Then
                    ' False here and True for a double-click are the only difference between the
                    ' two calls into dbag.
                    dbag.SelectWhere(np, False)
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub NodeDeSelected(e As NodeSelectedEventArgs)

        Try

            lblclause.Text = ""

        Catch ex As Exception

        End Try

    End Sub


    Private Sub NodeDoubleClick(e As NodeMouseEventArgs)

        Try

            If Not dbag Is Nothing Then
                dbag.SelectWhere(e.Node, True)
            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub btnclose_Click(sender As Object, e As EventArgs) Handles btnclose.Click

        Close()

    End Sub


    Private Sub ZoomIn(sender As Object, e As EventArgs) Handles mni.Click, btnin.Click
        ' The zoom handlers differ only in the mode passed to vwZoom, and each serves both a menu
        ' item and a button.
        vwZoom(diag, 0)
    End Sub

    Private Sub ZoomOut(sender As Object, e As EventArgs) Handles mno.Click, bnto.Click
        vwZoom(diag, 1)
    End Sub

    Private Sub ZoomN(sender As Object, e As EventArgs) Handles mnn.Click, btnn.Click
        vwZoom(diag, 2)
    End Sub

    Private panModeTool As Tool
    Private Sub Pan(sender As Object, e As EventArgs) Handles mnp.Click
        Try

            ' The tool is created once and reused, so deactivation targets the same instance that
            ' was activated.
            If panModeTool Is Nothing Then panModeTool = New PanTool(diag.Controller)

            ' The menu item's Checked flag is the only record of whether panning is active, and it
            ' is flipped here by hand.
            If mnp.Checked Then
                diag.Controller.DeactivateTool(panModeTool)
                mnp.Checked = False
            Else
                diag.Controller.ActivateTool(panModeTool)
                mnp.Checked = True
            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub menc_Click(sender As Object, e As EventArgs) Handles menc.Click

        Close()

    End Sub

    Private Sub menpp_Click(sender As Object, e As EventArgs) Handles menpp.Click

        Try

            Dim prtdoc = diag.CreatePrintDocument
            prtdoc.DocumentName = "Visual Where"

            Dim dlg = New PrintPreviewDialog()
            dlg.Document = prtdoc

            dlg.ShowDialog(Me)
            ' The dialog and document are released only after the modal preview returns.
            dlg.Dispose()
            prtdoc.Dispose()


        Catch ex As Exception
            ' Unlike the diagram handlers, the print and export errors are shown to the user
            ' instead of being swallowed.
            err_msg_simple("dbavw > PrintPrev", ex.Message, "")
        End Try

    End Sub

    Private Sub menp_Click(sender As Object, e As EventArgs) Handles menp.Click

        Try

            Dim prtdoc = diag.CreatePrintDocument
            prtdoc.DocumentName = "Visual Where"

            Dim printSetup = New PrintDialog()
            With printSetup
                .Document = prtdoc
                .AllowSomePages = True
                .AllowCurrentPage = True
            End With

            If (printSetup.ShowDialog(Me) = DialogResult.OK) Then
                prtdoc.Print()
            End If


        Catch ex As Exception
            err_msg_simple("dbavw > Print", ex.Message, "")
        End Try

    End Sub


    Private Sub mene_Click(sender As Object, e As EventArgs) Handles mene.Click

        Try

            Dim fname As String = appdir & "\VisualWhere.jpg"
            Dim filetext As String = "jpg files (*.jpg)|*.jpg"
            Dim filetype As Short = 1
            Dim initialdir As String = ""

            fname = get_save_file_name(fname, filetext, filetype, initialdir, "", True)

            ' An empty name ends the export without writing a file.
            If fname = "" Then Exit Sub

            ' The Using block disposes the exported image once it is saved as JPEG.
            Using img = diag.ExportDiagramAsImage(True)

                img.Save(fname, System.Drawing.Imaging.ImageFormat.Jpeg)

            End Using

        Catch ex As Exception
            err_msg_simple("dbavw > export", ex.Message, "")
        End Try

    End Sub
End Class
