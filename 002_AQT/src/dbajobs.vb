Imports System.IO.Path
Imports Microsoft.Win32

Imports Microsoft.Win32.TaskScheduler
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports Microsoft.VisualBasic.Devices
Imports System.Diagnostics.Eventing.Reader
Imports System.Linq.Expressions

Partial Class dbajobs
    ' BATCH JOBS 

    ' current_* is the *_History that is selected in the result grid for Jobs
    'selected_jh is the History item selected on the result for Download Button

    'HISTORY Tab

    ' Scheduler Tab

    Dim job_directory As String

    Dim gridselJ As GridSelection ' used by Xceed for row selection
    Dim gridselH As GridSelection ' used by Xceed for row selection
    Dim gridloading As Boolean
    Dim current_bj As Batch_Job
    Dim current_jh As Job_History ' current history record
    Dim current_sched As Sched_Task_Info
    Dim current_task As Microsoft.Win32.TaskScheduler.Task

    Dim hist_item_selected As String
    Dim job_item_selected As String
    Dim job_history_filename As String
    Dim displaymode As String ' mode of the screen

    ''' <summary>
    ''' Holds an Export_History, not a Job_History, despite sharing the "_jh" suffix with
    ''' current_jh.
    ''' </summary>
    Dim selected_jh As Export_History ' current download history 

    Dim sched_jobs As Collection ' current scheduler jobs
    Dim sched_readonly As Boolean

    Dim ms As ModSchedule
    ''' <summary>
    ''' The only Public field; every other field here is declared with Dim and so is private to this
    ''' form.
    ''' </summary>
    Public job_to_show As String
    Dim sched_enabled As Boolean ' status of scheduled flag
    Dim gridsel As GridSelection

End Class
