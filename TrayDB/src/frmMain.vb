' Declares the main window's controls and its class-level connection, query and column-metadata
' state, and blocks a second running copy of the program. The constructor runs designer setup,
' ties disposal of the tray icon to process exit, then counts processes that share this
' executable's name; if there is more than one, it warns and ends the process. Dispose releases
' the designer's component container before the base form tears itself down.
Option Explicit On 

Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports JRO
Imports Helper = ZALDEMEX_ClassLibrary.LastConnection_ClassLibrary.Helper
Imports LaMarvin.Windows.Forms.AutoComplete
Imports System.Management
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds non-control components created during designer setup; it may be Nothing, which is why
    ''' Dispose checks it before disposing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets handlers bind through Handles clauses; assigning a new control to one
    ''' of these fields moves those handlers onto the new control.
    ''' </summary>
    Friend WithEvents cboTables As System.Windows.Forms.ComboBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnSelectDSN As System.Windows.Forms.Button
    Friend WithEvents cboJetEngines As System.Windows.Forms.ComboBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lstAvailableFields As System.Windows.Forms.ListBox
    Friend WithEvents lstSelectedFields As System.Windows.Forms.ListBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnDeselect As System.Windows.Forms.Button
    Friend WithEvents btnDeselectAll As System.Windows.Forms.Button
    Friend WithEvents lblTables As System.Windows.Forms.Label
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents pnlSQLServer As System.Windows.Forms.Panel
    Friend WithEvents lblSelectedFields As System.Windows.Forms.Label
    Friend WithEvents txtDB As System.Windows.Forms.TextBox
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents btnGetPrimaryKey As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents cboServer As System.Windows.Forms.ComboBox
    Friend WithEvents pnlCriteria As System.Windows.Forms.Panel
    Friend WithEvents btnAddCriteria As System.Windows.Forms.Button
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents cboField As System.Windows.Forms.ComboBox
    Friend WithEvents cboAndOr As System.Windows.Forms.ComboBox
    Friend WithEvents btnClearFilter As System.Windows.Forms.Button
    Friend WithEvents txtCurrentFilter As System.Windows.Forms.TextBox
    Friend WithEvents chkUseFilter As System.Windows.Forms.CheckBox
    Friend WithEvents txtSelectFilter As System.Windows.Forms.TextBox
    Friend WithEvents cboConditional As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents ctmnuContents As System.Windows.Forms.MenuItem
    Friend WithEvents ctmnuPurchase As System.Windows.Forms.MenuItem
    Friend WithEvents ctmnuRegister As System.Windows.Forms.MenuItem
    Friend WithEvents ctmnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents ctmnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents lstQueries As System.Windows.Forms.ListBox
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents FormManager1 As LaMarvin.Windows.Forms.AutoComplete.FormManager
    Friend WithEvents cboSelectFilter As System.Windows.Forms.ComboBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblQueries As System.Windows.Forms.Label
    Friend WithEvents mnuFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAutoLoadLastQueryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBackupAllQueriesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuChange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPreviewSQLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCompactAccess200020022003MDBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPurchaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRegisterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAboutTrayDBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuChangeServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuChangeServerFor1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblLoadingQuery As System.Windows.Forms.Label

    ''' <summary>
    ''' A single OLE DB connection kept at form level rather than opened per call.
    ''' </summary>
    Private olecn As OleDbConnection
    ''' <summary>
    ''' Dim at class level makes these Private fields, just like the fields declared with Private.
    ''' </summary>
    Dim sJetEngine, sT, sSQL As String
    Dim bAutoCompactMDB As Boolean
    Dim bClick As Boolean
    Dim sPrimaryTable As String
    Private sConnectString As String
    Private TRUECLOSED As Boolean
    Private fs As FileStream
    ''' <summary>
    ''' The five hashtables are created with the instance, before the constructor body runs, so they
    ''' are not Nothing unless something reassigns them.
    ''' </summary>
    Private hshDataType As New Hashtable
    Private hshColumnSize As New Hashtable
    Private hshUniqueField As New Hashtable
    Private hshKeyField As New Hashtable
    Private hshAutoIncrement As New Hashtable

    Private sPrimaryKey As String
    Private bSuccess As Boolean
    Dim bLoadqueryFlag As Boolean
    ''' <summary>
    ''' Starts True instead of the Boolean default of False.
    ''' </summary>
    Private bLoading As Boolean = True
    Private sSQLFile As String
    Private nCurrentIndex As Integer
    Private bNoIdxChange As Boolean

    Private sKeyPress As String

    Private sBackupQueriesPath As String

    ''' <summary>
    ''' Order matters here: controls first, then the exit hook, then the duplicate-instance check,
    ''' which may end the process before the constructor returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The tray icon goes with the process, also on End; left to the finalizer, Mono's docked
        ' icon keeps the process from ending.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() NotifyIcon1.Dispose()

        ' ModuleName is the executable's file name; for example, TrayDB.exe becomes TrayDB on the
        ' next line, which is the form GetProcessesByName matches.
        Dim TrayDBEXE As String = Process.GetCurrentProcess.MainModule.ModuleName
        Dim TrayDBName As String = System.IO.Path.GetFileNameWithoutExtension(TrayDBEXE)


        ' The current process is in the returned list, so a count above one means another process
        ' with the same name is running; any program that shares that file name also counts.
        If Process.GetProcessesByName(TrayDBName).Length > 1 Then

            ' End stops the process at once, with no normal form shutdown; the ProcessExit handler
            ' registered above still gets to dispose the tray icon.
            MessageBox.Show(TrayDBName & " is currently active.", "WARNING", MessageBoxButtons.OK, _
             MessageBoxIcon.Exclamation)
            End

        End If

    End Sub

    ''' <summary>
    ''' When disposing is False the call comes from finalization, so managed components are left
    ''' alone and only the base class runs its cleanup.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Base disposal runs last, after the components this form owns have been released.
        MyBase.Dispose(disposing)
    End Sub

End Class
