' Exports the result of the query in sql, run against db, into a table chosen on this form, by
' filling the shared ModLoad.load_options from the controls and then calling load_data. The
' options object is shared, so set_load_options runs before each load, before the options are
' shown and before handing over to the full loader form. The Load handler replaces that object
' with fresh defaults and copies its tablespace and database names into the text boxes. While a
' load runs, only the abort button is enabled. Picking a table through dbanewtab fills the table
' name and target database fields.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop

Friend Partial Class dbatabexp
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Source database. It must be set before the form is shown, because Load passes it to
    ''' load_cmbdbs and set_load_options reads its name and its row limit.
    ''' </summary>
    Public db As AQTDatabase
    Public sql As String
	
	
    Sub set_load_options()
        'creates load options for this export
        ModLoad.load_options.SetDefaults()
        ModLoad.load_options.dbname = cmbdbs.Text
        ModLoad.load_options.Tname = txttable.Text
        ModLoad.load_options.numrows = 0
        ' This overwrites the 0 above, so the row limit used is the one stored in opt.maxrows for
        ' this source database.
        ModLoad.load_options.numrows = opt.maxrows.Item(db)
        ModLoad.load_options.todate = True
        ModLoad.load_options.create_table = (chknew.CheckState = System.Windows.Forms.CheckState.Checked)
        ModLoad.load_options.create_table_prompt = False 'do this later
        ModLoad.load_options.tablespace_name = txtspace.Text
        ModLoad.load_options.database_name = txtdbname.Text
        ModLoad.load_options.drop_table = (chkdrop.CheckState = System.Windows.Forms.CheckState.Checked)
        ' This later assignment replaces the False set above, so the preview checkbox decides the
        ' prompt.
        ModLoad.load_options.create_table_prompt = (chkprev.CheckState = System.Windows.Forms.CheckState.Checked)
        ModLoad.load_options.insert_mode = False 'do later
        ModLoad.load_options.update_mode = False
        ModLoad.load_options.gen_script = False
        ModLoad.load_options.source_type = "Q"
        ModLoad.load_options.querytext = sql
        ModLoad.load_options.source_dbname = db.name
        ' The spec strings are cleared so that column mappings left in the shared options by an
        ' earlier load are not reused.
        ModLoad.load_options.column_spec = ""
        ModLoad.load_options.column_spec_types = ""
        ModLoad.load_options.column_null = ""
        ModLoad.load_options.load_spec = ""
        ModLoad.load_options.load_spec_names = ""
        ModLoad.load_options.load_spec_types = ""
        ModLoad.load_options.delete_contents = chkdel.Checked
    End Sub

    ''' <summary>
    ''' When creating a new table, the name is editable and drop and preview are allowed. For an
    ''' existing table, only delete contents is allowed. The back colour makes the read-only name
    ''' box look like the form.
    ''' </summary>
    Private Sub chknew_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chknew.CheckStateChanged
        chkdrop.Enabled = chknew.Checked
        chkdel.Enabled = Not chknew.Checked
        txttable.ReadOnly = Not chknew.Checked
        chkprev.Enabled = chknew.Checked
        If txttable.ReadOnly Then
            txttable.BackColor = Me.BackColor
        Else
            txttable.BackColor = txtspace.BackColor
        End If
    End Sub

    Private Sub comabort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comabort.Click
        ' The abort button is enabled only while comok_Click is running load_data, so this flag is
        ' set only during a load.
        abort = True
    End Sub

    Private Sub comcan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comcan.Click
        Me.Close()
    End Sub


    Private Sub comok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comok.Click
        ' Both arrays have indices 0 and 1. They are passed to load_data, and this method does not
        ' read them afterwards.
        Dim numrows(1) As String
        Dim tablenames(1) As String

        'first, define the variables for the loader
        set_load_options()

        'now call the data loader
        comabort.Enabled = True
        comok.Enabled = False
        comcan.Enabled = False
        Dim committed As Boolean, num_committed As Integer
        Dim msg As String
        Dim warning As Boolean = False 'just a normal load, but do abort if > 100 rows for standard users
        ' The Excel arguments stay Nothing because the source is a query, not a worksheet.
        Dim app As Excel.Application = Nothing 'dummy var not used for this
        Dim wkbook As Excel.Workbook = Nothing
        Dim wksheet As Excel.Worksheet = Nothing
        Dim sheet_col As Short = 0
        Dim sheet_row As String = ""
        msg = load_data(tsl1, comabort, warning, numrows, tablenames, committed, num_committed, app, wkbook, wksheet, sheet_col, sheet_row, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' Line breaks are flattened so the message fits the status strip. The full text goes to
        ' load_show_msg.
        tsl1.Text = Replace(msg, vbCrLf, " ")
        comabort.Enabled = False
        comok.Enabled = True
        comcan.Enabled = True
        load_show_msg(msg, num_committed)

    End Sub

    Private Sub comsel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comsel.Click

        On Error GoTo L0
        dbanewtab_tabonly = True
        dbanewtab_schemaonly = False
        dbanewtab_comfrom = "T"
        dbanewtab.db = db
        dbanewtab.dbg = db.db_group
        dbanewtab.set_table_list(txttable.Text)
        dbanewtab.title = "Select table to be loaded"
        dbanewtab.showdblist = True
        dbanewtab.allow_diffdb = True
        dbanewtab.showcopy = False
        dbanewtab_type = "" 'do not want to see triggers only etc
        dbanewtab.ShowDialog()


        ' A count of 0 means nothing was selected, so the current fields are left unchanged.
        If seltabsnum = 0 Then
            Exit Sub
        End If

        ' write selected table and database to screen
        txttable.Text = seltabs(1).tabname_quoted
        cmbdbs.Text = dbanewtab_db.name

        Exit Sub

L0:
        err_msg_simple("comsel", Err.Description, "")

    End Sub

    Private Sub dbatabexp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        initialise_form(Me, False)
        dbatabexp_ok = False
        ' Label6 is shown only when the extended licence check fails.
        Label6.Visible = Not IsLicensedExtended()
        'initialize from parameters
        load_cmbdbs(cmbdbs, db)
        init_menubar(MainMenu1)
        ' A new options object replaces the shared one, so values left by earlier exports do not
        ' fill the fields.
        load_options = New AQTLoadOptions(False)
        txtspace.Text = load_options.tablespace_name
        txtdbname.Text = load_options.database_name
        chknew.Checked = True
        chkdrop.Checked = False
        chkprev.Checked = False
        tsl1.Text = ""

    End Sub
    Private Sub dbatabexp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        ' Undoes the hover highlight that Label5_MouseMove sets. The check avoids creating a new
        ' font on every mouse move over the form.
        If Label5.BackColor <> Me.BackColor Then
            Label5.BackColor = Me.BackColor
            Label5.Font = New System.Drawing.Font(Label5.Font, System.Drawing.FontStyle.Regular)
        End If

    End Sub

    Private Sub Label5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label5.Click
        'started the loader in full screen
        Try
            Dim tabowner As String = ""
            Dim tabname As String = ""
            Dim db As AQTDatabase
            ' The options are filled before the form closes, so the loader form starts with this
            ' export's settings. The local db is the target chosen in cmbdbs, not the source
            ' field.
            set_load_options()
            'set starting values ins the loader, and
            Me.Close()
            db = Databases.GetComboItem(cmbdbs)

            ' Splits the typed table name into owner and name for the loader.
            Module2.split_tabname(db, txttable.Text, tabowner, tabname, False, "", "")
            dbaload.setvars(db, tabowner, tabname, True)
            dbaload.Show()
            dbaload.Activate()
        Catch ex As Exception
            err_msg_simple("Label5_Click", ex.Message, "")
        End Try
    End Sub

    Private Sub Label5_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Label5.MouseMove
        Label5.Font = New System.Drawing.Font(Label5.Font, System.Drawing.FontStyle.Underline)
        Label5.BackColor = System.Drawing.Color.Cyan

    End Sub


    Sub menviewc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles menviewc.Click
        Dim outs As String
        set_load_options()
        ' The options are refreshed first, so the text shown matches the current controls.
        outs = load_options.ToString
        msg_box(outs, Me, "Table Export Options", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
    End Sub

    Private Sub tsl1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsl1.Click

        ' Only texts longer than 30 characters open a box, since the status strip may cut them
        ' off.
        If Len(tsl1.Text) > 30 Then
            msg_box(tsl1.Text, Me, "", True, False, False, False, Nothing, False, Nothing, False, 0, False, False, "", False, False, Nothing)
        End If

    End Sub

    Private Sub menclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menclose.Click
        Me.Close()
    End Sub
End Class
