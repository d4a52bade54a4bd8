' Prepares a batch-job window when it loads. It initialises the form and menu, creates a
' ModSchedule only when none exists, restores the window position and splitter, and reads the job
' directory from options. It then builds the toolbar, shows the main grid, sets button and menu
' images, gates the scheduling controls on an option, and attaches a selection helper to the jobs
' grid. setup_ts rebuilds a toolbar holding only a refresh entry. Exceptions in either routine go
' to err_msg_simple instead of propagating.
Imports Microsoft.Win32
Imports Xceed.Grid
Imports Microsoft.Win32.TaskScheduler
Imports System.IO.Path
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Friend Class dbajobs
    Inherits System.Windows.Forms.Form

    Private WithEvents lstdaysofm As System.Windows.Forms.CheckedListBox




#Disable Warning BC42009 ' The 'ByVal' keyword is redundant because parameters are passed by value by default.
    Private Sub dbajobs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim p As String
        Dim k As Integer
        Try

            p = Application.ExecutablePath
            initialise_form(Me, False)
            init_menubar(MenuStrip1)
            ' An existing ms is kept, so a new one is created only while it is still Nothing.
            If ms Is Nothing Then
                ms = New ModSchedule
            End If

            window_setpos_simple(Me, 3, 43, "BatchJobs", True, False, k, 0, 0, 0, False, False)
            ' Zero after the call keeps the designer's splitter distance; any other value replaces
            ' it.
            If k <> 0 Then
                sc1.SplitterDistance = k
            End If

            job_directory = opt.job_directory.value
            job_history_filename = history_filename_jobs

            init_ts_simple(ts)
            setup_toolbar_ts(ts, "job", "job,history,sched,,help", 1)
            butt_setimage(ts, "history", "clock")

            set_caption()
            ShowMainGrid("j", job_to_show)

            SetButtonImage(btnrun, "job", Nothing, False)
            SetButtonImage(btnsched, "sched", Nothing, False)
            SetButtonImage(btndeljob, "cancel", Nothing, False)
            SetButtonImage(btnsadd, "sched", "ovadd", False)
            SetButtonImage(btnsdisable, "schedDIS", Nothing, False)
            SetButtonImage(btnsdel, "sched", "ovdel", False)
            SetButtonPositions(New Button() {btnsadd, btnsdisable, btnsdel}, 10)
            SetButtonImage(btnbig, "fontbig", Nothing, False)
            SetButtonImage(btnsmall, "fontsmall", Nothing, False)

            ' The option is inverted here, so setting DisableCreateSchedule to True disables
            ' btnsched, rb2 and rb3 together.
            sched_enabled = Not opt.DisableCreateSchedule.value
            btnsched.Enabled = sched_enabled
            rb2.Enabled = sched_enabled
            rb3.Enabled = sched_enabled

            menjobs.Image = dbamdi.imglAQT.Images.Item("job")
            menhist.Image = dbamdi.imglAQT.Images.Item("history")
            menscheduler.Image = dbamdi.imglAQT.Images.Item("sched")


            ' The selection helper is bound after ShowMainGrid has run for xgJobs.
            gridsel = New GridSelection(True)
            gridsel.SetGrid(xgJobs)

        Catch ex As Exception
            err_msg_simple("dbajobs > dbajobs_Load: ", ex.Message, "")

        End Try


    End Sub

    Private Sub ShowAddJob_unused(ByVal sqltext As String)
    End Sub

    Private Sub setup_ts(ByVal ts As ToolStrip, ByVal toolbar_id As String)
        Try
            Dim n As String = 0
            init_ts_simple(ts)
            ts.Items.Clear()
            setup_toolbar_ts(ts, toolbar_id, "refresh", n)
            ' This needs at least one toolbar item; with none, the indexer throws and the Catch
            ' reports it.
            ts.Items(0).Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)

        Catch ex As Exception
            err_msg_simple("dbajobs > setup_ts: ", ex.Message, "")

        End Try

    End Sub


#Enable Warning BC42009 ' The 'ByVal' keyword is redundant because parameters are passed by value by default.


End Class
