' Declares the controls and form-level state of a partial Windows Forms class that the designer's
' other part lays out. The controls are grouped into panels (pnloracle, pnlsqlserver, pnlmysql,
' pnlother), each with its own text boxes, combo boxes and labels, and the private fields hold
' state for the form's code. Nothing here runs; every field starts at its type's default value
' until other code in the class sets it.
Imports Microsoft.Win32
Imports Syncfusion.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dbaconnect2
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so methods in the class can attach to its events
    ''' through Handles clauses; Friend lets other code in the same assembly reach the control
    ''' directly.
    ''' </summary>
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents cmbdb2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    ''' <summary>
    ''' The userlabel type is defined elsewhere in this program, not in the Windows Forms library.
    ''' </summary>
    Friend WithEvents lbloracle As AQT.userlabel
    Friend WithEvents pnloracle As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents txtoraserv As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents txtoraport As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents txtorahost As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents txtoratns As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents cmbora As System.Windows.Forms.ComboBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents lblother As AQT.userlabel
    Friend WithEvents pnlother As System.Windows.Forms.Panel
    Friend WithEvents pnlotherdb As System.Windows.Forms.Panel
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents btncloseother As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlsqlserver As System.Windows.Forms.Panel
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents txtsqldbs As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents txtsqlmach As System.Windows.Forms.TextBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents cmbsqlserver As System.Windows.Forms.ComboBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents lblmysql As AQT.userlabel
    Friend WithEvents lblsqlserver As AQT.userlabel
    ''' <summary>
    ''' A CheckBox starts unchecked unless the designer part sets Checked.
    ''' </summary>
    Friend WithEvents chksqltrust As System.Windows.Forms.CheckBox
    Friend WithEvents lblsqlhint As System.Windows.Forms.Label
    Friend WithEvents pnlmysql As System.Windows.Forms.Panel
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents txtmysqlport As System.Windows.Forms.TextBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents txtmysqldbs As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents txtmysqlhost As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents cmbmysql As System.Windows.Forms.ComboBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents txtdb2alias As System.Windows.Forms.TextBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents btnshowconn As System.Windows.Forms.Button

    ''' <summary>
    ''' There are two separate sorter instances, so each list view they serve keeps its own sort
    ''' column and order.
    ''' </summary>
    Private lvdbs_so As ListViewColumnSorter
    Private lvrecent_so As ListViewColumnSorter

    ''' <summary>
    ''' Being a String field, this starts as Nothing, not as an empty string, until it is assigned.
    ''' </summary>
    Private sflags As String

    Private sqldbs As String           'list of dbs for sql server 
    Private SetPwd As Boolean           'sets whether selected db has a password or not

    ''' <summary>
    ''' The value is a compile-time constant, so any comparison against it depends on this exact
    ''' text.
    ''' </summary>
    Private Const DISPLAY_PWD As String = "--Pwd hidden--"

    Private signedonok As Boolean       'if signon was ok or not

    Dim have_had_pwd_locked As Boolean   'remember if shown password active warning

    Private datasources() As String      ' array holding datasources
    Private drivernames() As String      ' array holding drivers

    ''' <summary>
    ''' A Short tops out at 32,767, so a count held here cannot go past that without an overflow.
    ''' </summary>
    Private num_datasources As Short     'number of items in aray


    'having a moving panel
    Dim pnl_moving As Panel

    Private filetype As String          ' A, W, X, B

    Private selectiontype As String     ' C=Connect   D=DSN

    Dim default_msg As String           ' default form label

    ''' <summary>
    ''' Public, unlike the other state fields, so the code that creates the form can set it before
    ''' the form is shown.
    ''' </summary>
    Public dbamdi_subform As Boolean     'whether being opened from dbamdi or not

    Dim haveshownpanelmsg As Boolean    'have we shown the  'open db'

    ''' <summary>
    ''' Microsoft.VisualBasic.Collection indexes from 1, not 0, and stays Nothing until it is
    ''' created.
    ''' </summary>
    Private drivers As Collection

    Private pnlother_visible As Boolean     'whether the pnlother is visible or not

    ''' <summary>
    ''' A Date field defaults to 1 January 0001 at midnight, so any time comparison made before the
    ''' first assignment sees that minimum value.
    ''' </summary>
    Private last_signon As Date
    ''' <summary>
    ''' Starts as False, like every Boolean field declared here.
    ''' </summary>
    Private signing_on As Boolean

End Class
