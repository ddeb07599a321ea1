' Starts and shuts down the main window of a database query tool that also shows a
' notification-area icon. On load it lists the .sql files in the user's application-data folder as
' queries and stops the program if the registration or config file is missing. It then loads
' settings into hshAppSettings, checks the license or evaluation period, selects the database
' engine, and restores the last query and the window bounds. bOpenDB builds an OLE DB connection
' string from the chosen engine and the login fields, opens the shared olecn connection, and fills
' the table list from the schema. On a real close it closes the connection, can compact the Access
' file, and writes bounds and indexes back through SaveConfig; otherwise the close is cancelled
' and the form is only hidden.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports JRO
Imports System.Reflection
Imports System.IO
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Class-level Variables"
#End Region

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Appends a separator only when one is missing, so later paths such as sAppPath &
        ' "Databases" always join correctly.
        If Not sAppPath.EndsWith(Path.DirectorySeparatorChar.ToString) Then sAppPath &= Path.DirectorySeparatorChar
        Dim sMissing As String

        sProductURL = "www.vendor.example/TrayDB.html"
        sConfigFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & "TrayDB.cfg"
        sRegFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & "TrayDB.sys"
        ' Engine order matters: index 0 and 1 are the SQL Server entries and index 2 is Access,
        ' and bOpenDB chooses its connection string by these indexes.
        With cboJetEngines
            .Items.Add(New ZALDEMEX_ClassLibrary.ZALDEMEX_Libary("SQL Server 2005", "SQLOLEDB"))
            .Items.Add(New ZALDEMEX_ClassLibrary.ZALDEMEX_Libary("SQL Server 2000", "SQLOLEDB"))
            .Items.Add(New ZALDEMEX_ClassLibrary.ZALDEMEX_Libary("Access 2000/2003", "Microsoft.Jet.OLEDB.4.0"))
        End With
        sProgramName = "Tray DB"
        sVersion = "2.2"
        Text = sProgramName & " " & sVersion
        NotifyIcon1.Text = Text

        Dim sTableName As String
        Dim dirAppData As DirectoryInfo
        Dim fiscAllSQLFiles() As FileInfo
        Dim fiIndividualFiles As FileInfo
        dirAppData = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
        Me.lstQueries.Items.Clear()
        ' Only files directly in the application-data folder that match *.sql become queries; the
        ' list shows each file name without its extension.
        fiscAllSQLFiles = dirAppData.GetFiles("*.sql")
        ' Listed by name, as Windows lists a folder, so that Main_QueryIndex finds the same query.
        Array.Sort(fiscAllSQLFiles, Function(a As FileInfo, b As FileInfo) String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase))

        For Each fiIndividualFiles In fiscAllSQLFiles
            sTableName = Path.GetFileNameWithoutExtension(fiIndividualFiles.Name)
            Me.lstQueries.Items.Add(sTableName)
        Next
        ' This first selection is provisional; it is overridden below once Main_QueryIndex has
        ' been read from the settings.
        If Me.lstQueries.Items.Count > 0 Then
            Me.lstQueries.SelectedIndex = 0
        End If
        Me.lblQueries.Text = "QUERIES (" & Me.lstQueries.Items.Count.ToString & ")"

        ' Both files must exist before LoadConfig runs; if either is missing, End stops the whole
        ' process right after the message box, so no later startup step runs.
        If (Not File.Exists(sRegFile)) Or (Not File.Exists(sConfigFile)) Then
            sMissing = "Missing Files:" & ControlChars.CrLf & ControlChars.CrLf & """" & sRegFile & """" & ControlChars.CrLf & " or " & ControlChars.CrLf & """" & sConfigFile & """" & ControlChars.CrLf & ControlChars.CrLf & "Please contact support@vendor.example for further assistance!"
            MessageBox.Show(sMissing, "UNAUTHORIZED USAGE! (ERROR #1)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If
        LoadConfig()
        mnuCompactAccess200020022003MDBToolStripMenuItem.Checked = CBool(hshAppSettings.Item("Main_CompactMDB"))
        bAutoCompactMDB = mnuCompactAccess200020022003MDBToolStripMenuItem.Checked
        ' An empty FirstRun value marks the first start. InitializeAllSettings sets the
        ' placeholder customer name and writes FirstRun = "No" before SaveRegInfo runs, so later
        ' starts go through GetRegInfo instead.
        If hshAppSettings.Item("FirstRun") = vbNullString Then
            InitializeAllSettings()
            SaveRegInfo()
            ' The first start begins the 30-day evaluation.
            nDaysRemain = 30
        Else
            GetRegInfo()
        End If
        SelectConnectString()
        If Me.lstQueries.Items.Count = 0 Then
            Me.lstQueries.SelectedIndex = -1
        Else
            ' A stored index beyond the current list, for example 7 when only 5 .sql files remain,
            ' falls back to the first query instead of raising an out-of-range error.
            If hshAppSettings.Item("Main_QueryIndex") >= Me.lstQueries.Items.Count Then
                Me.lstQueries.SelectedIndex = 0
            Else
                Me.lstQueries.SelectedIndex = CInt(hshAppSettings.Item("Main_QueryIndex"))
                mnuAutoLoadLastQueryToolStripMenuItem.Checked = CBool(hshAppSettings.Item("Main_AutoLoadLastQuery"))
                If Me.lstQueries.Items.Count > 0 AndAlso Me.lstQueries.SelectedIndex = -1 Then Me.lstQueries.SelectedIndex = 0
            End If
            ' Loads the selected query at once only when the auto-load setting is on; with an
            ' empty query list this branch is never reached.
            If CBool(hshAppSettings.Item("Main_AutoLoadLastQuery")) Then bLoadQuery()
        End If
        bClick = False
        Dim sWinLeft As String
        Dim sWinTop As String
        Dim sWinWidth As String
        Dim sWinHeight As String
        sWinLeft = CStr(hshAppSettings.Item("Main_WindowsLeft"))
        sWinTop = CStr(hshAppSettings.Item("Main_WindowsTop"))
        sWinWidth = CStr(hshAppSettings.Item("Main_WindowsWidth"))
        sWinHeight = CStr(hshAppSettings.Item("Main_WindowsHeight"))
        ' Val reads the leading number of each stored string, and an empty setting gives 0.
        If sWinLeft = vbNullString Then
            Me.Left = 0
        Else
            Me.Left = Val(sWinLeft)
        End If
        If sWinTop = vbNullString Then
            Me.Top = 0
        Else
            Me.Top = Val(sWinTop)
        End If
        If sWinWidth = vbNullString Then
            Me.Width = 0
        Else
            Me.Width = Val(sWinWidth)
        End If
        If sWinHeight = vbNullString Then
            Me.Height = 0
        Else
            Me.Height = Val(sWinHeight)
        End If
        ' The flags are set again only after the bounds are restored, so the resize below sees the
        ' final window size.
        bClick = True
        bLoading = False
        bLoadqueryFlag = True
        ResizeMainForm()
    End Sub
#Region "GetRegInfo"
    ''' <summary>
    ''' Reads the first line of the registration file, decrypts it, and splits it on backquotes into
    ''' six fields: first-run date, program name, version, customer, license number and machine ID.
    ''' </summary>
    Public Sub GetRegInfo()
        Dim srdrReadReg As StreamReader
        Dim cRegInfo As String
        Dim sExpectedMachineID As String
        Dim sCompanyName As String
        If File.Exists(sRegFile) Then
            srdrReadReg = File.OpenText(sRegFile)
            sInitialRegLine = srdrReadReg.ReadLine
            cRegInfo = Decrypt(sInitialRegLine)
            Dim RegistrySettings() As String = ParseLine(cRegInfo, "`")
            srdrReadReg.Close()
            srdrReadReg = Nothing

            dtFirstRunDate = CDate(RegistrySettings(0)) 'Date program first run
            sCompanyName = RegistrySettings(1) 'Registered Program Name
            Dim sRegVersion As String = RegistrySettings(2) 'Registered Version Number
            sCustomerName = RegistrySettings(3)    'Customer Name
            sLicenseNumber = RegistrySettings(4)
            sMachineID = RegistrySettings(5)
            sExpectedMachineID = sGetMachineID()
            ' A machine ID that differs from this computer's shows both IDs, opens registration
            ' entry and then ends the process.
            If sExpectedMachineID <> sMachineID Then
                MessageBox.Show(sExpectedMachineID & ControlChars.CrLf & ControlChars.CrLf & sMachineID, "UNAUTHORIZED USAGE! (ERROR #2)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                EnterRegistrationID()
                End
            End If
            ' Counts as registered only when the customer is not the placeholder name set in
            ' InitializeAllSettings and both program name and version match the running program.
            If (sCustomerName <> "Pat Sample") And (sProgramName = sCompanyName) And (sVersion = sRegVersion) Then
                bRegistered = True
            Else
                ' Counts days since the first run. A first run 10 days ago leaves 20, 30 days ago
                ' leaves 0 and is still allowed, and 31 days ago gives -1, which expires the
                ' evaluation.
                nDaysRemain = CInt(30 - DateDiff(DateInterval.Day, dtFirstRunDate, Date.Today))
                If nDaysRemain < 0 Then
                    MessageBox.Show("Evaluation period has expired.  Please register " & Chr(34) & sProgramName & " " & sVersion & Chr(34), "EXPIRED EVALUATION VERSION!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    EnterRegistrationID()
                    End
                Else
                    MessageBox.Show(nDaysRemain.ToString & " days remained.", sProgramName & " " & sVersion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Else
            MessageBox.Show("Please contact support@vendor.example for further assistance!", "UNAUTHORIZED USAGE! (ERROR #3)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Writes default settings for a first start: window at 50,50 with size 670 by 600, engine
    ''' index 1 (the second SQL Server entry), auto-load on and compaction off.
    ''' </summary>
    Private Sub InitializeAllSettings()
        hshAppSettings.Item("Main_WindowsTop") = 50
        hshAppSettings.Item("Main_WindowsLeft") = 50
        hshAppSettings.Item("Main_WindowsWidth") = 670
        hshAppSettings.Item("Main_WindowsHeight") = 600
        hshAppSettings.Item("Main_SelectedTableIndex") = 0
        hshAppSettings.Item("Main_JetEngineIndex") = 1
        hshAppSettings.Item("Main_DBFile") = "C:\Program Files\Sample Vendor\Tray DB\Databases\Samples.MDB"
        hshAppSettings.Item("Main_DBFolder") = sAppPath & "Databases"
        hshAppSettings.Item("Main_AutoLoadLastQuery") = True
        mnuAutoLoadLastQueryToolStripMenuItem.Checked = CBool(hshAppSettings.Item("Main_AutoLoadLastQuery"))
        hshAppSettings.Item("Main_CompactMDB") = False
        mnuCompactAccess200020022003MDBToolStripMenuItem.Checked = CBool(hshAppSettings.Item("Main_CompactMDB"))
        hshAppSettings.Item("Main_BackupQueriesPath") = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        sCustomerName = "Pat Sample"
        sLicenseNumber = "TDB-XXXXX"
        hshAppSettings.Item("FirstRun") = "No"
        ' sVersion is swapped for "0.9" only while SaveConfig runs and is restored immediately
        ' afterwards, so the window title and the registration checks keep the real version.
        Dim xVersion As String = sVersion
        sVersion = "0.9"
        SaveConfig()
        sVersion = xVersion
    End Sub
    ''' <summary>
    ''' Warns when the current query's primary table is missing from the open database's table list
    ''' and then empties the selected-field list; it does nothing when no queries exist.
    ''' </summary>
    Private Sub SelectedFields()
        bClick = False
        If sPrimaryTable Is Nothing Then
            Me.lstSelectedFields.Items.Clear()
            Me.lstSelectedFields.SelectedIndex = -1
        Else
            If Me.lstQueries.Items.Count > 0 Then
                If Not Me.cboTables.Items.Contains(sPrimaryTable) Then
                    MessageBox.Show("Query " & Chr(34) & Me.lstQueries.Text & Chr(34) & " contains table " & Chr(34) & sPrimaryTable & Chr(34) & " which is not in the current database!", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.lstSelectedFields.Items.Clear()
                    Me.lstSelectedFields.SelectedIndex = -1
                End If
            End If
        End If
        bClick = True
    End Sub
    ''' <summary>
    ''' Selects the combo entry for sPrimaryTable, or falls back to the first table if that table is
    ''' absent. The result, -1 when there is no table, is stored as Main_SelectedTableIndex.
    ''' </summary>
    Private Sub SelectTableIndex()
        If sPrimaryTable Is Nothing Then
            cboTables.SelectedIndex = -1
        Else
            If cboTables.Items.IndexOf(sPrimaryTable) = -1 Then
                'DO NOT CLEAR THE FIELD LIST SINCE MAY BE SELECTED FOR A NEW QUERY
                If cboTables.Items.Count > 0 Then
                    cboTables.SelectedIndex = 0
                End If
            Else
                cboTables.SelectedIndex = cboTables.Items.IndexOf(sPrimaryTable)
            End If
        End If
        hshAppSettings.Item("Main_SelectedTableIndex") = cboTables.SelectedIndex
    End Sub
    Private Sub SelectConnectString()
        ' The Static flag makes a second call that arrives before the first one finishes return at
        ' once; for example, setting SelectedIndex below may lead back here.
        Static bNested As Boolean
        If bNested Then Exit Sub
        bNested = True
        ' Val turns a missing or empty engine setting into 0, which selects the first SQL Server
        ' entry.
        cboJetEngines.SelectedIndex = CInt(Val(hshAppSettings.Item("Main_JetEngineIndex")))
        bClick = False
        sJetEngine = CStr(cboJetEngines.Items.Item(cboJetEngines.SelectedIndex).itemdata)
        bClick = True
        SQLPanel()
        bNested = False
    End Sub
    ''' <summary>
    ''' Returns True only when a connection is open and the database has at least one table; every
    ''' early exit returns False.
    ''' </summary>
    Private Function bOpenDB(Optional ByVal sDB As String = Nothing) As Boolean
        ' Engine indexes follow the order of the list built in frmMain_Load: 0 and 1 are SQL Server,
        ' 2 is Access, and Access needs a file path, so without one this returns False.
        If (cboJetEngines.SelectedIndex > 1) And (sDB Is Nothing) Then Exit Function
        Me.Cursor = Cursors.WaitCursor
        bClick = False
        If cboJetEngines.SelectedIndex < 2 Then
            ' A server name typed by the user is added to the dropdown once, so it can be picked
            ' again later.
            If (cboServer.Items.Contains(cboServer.Text) = False) And (cboServer.Text <> vbNullString) Then
                cboServer.Items.Add(cboServer.Text)
            End If
            cboServer.SelectedIndex = cboServer.Items.IndexOf(cboServer.Text)
            If cboJetEngines.SelectedIndex = 0 Then
                sConnectString = "Provider=SQLOLEDB;Server=" & cboServer.Text & ";Initial Catalog=" & txtDB.Text & ";Persist Security Info=True;User ID=" & txtUserName.Text & ";PWD=" & txtPassword.Text
            Else
                sConnectString = "Provider=" & sJetEngine & ";Initial Catalog=" & txtDB.Text & ";Data Source=" & cboServer.Text & ";UID=" & txtUserName.Text & ";PWD=" & txtPassword.Text
            End If
            sWindowTitle = "Tray DB v." & sVersion & " [" & sShownConnectString() & "]"
            Me.Text = sWindowTitle
        Else
            ' For Access the string is just provider plus file, for example "Provider=" &
            ' sJetEngine & ";Data Source=C:\data\a.mdb".
            sConnectString = "Provider=" & sJetEngine & ";Data Source=" & sDB
            sWindowTitle = "Tray DB v." & sVersion & " [" & sDB & "]"
            Me.Text = sWindowTitle
        End If
        bClick = True
        ' Any open connection is closed first, so the new string takes effect. If closing fails,
        ' the state stays open and the open step below is skipped.
        If Not (olecn Is Nothing) Then
            If olecn.State And ConnectionState.Open = ConnectionState.Open Then
                Try
                    Me.Text = "BUSY: Closing connection (" & sShownConnectString() & ")"
                    Application.DoEvents()
                    olecn.Close()
                Catch exAll As Exception
                    MessageBox.Show(Err.Description, "ERROR (bOpenDB #1)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
        Try
            Me.Text = "BUSY: Opening connection (" & sShownConnectString() & ")"
            Application.DoEvents()
            ' A new connection object is created whenever none exists or the old one is closed.
            If olecn Is Nothing Then
                olecn = New OleDbConnection(sConnectString)
                olecn.Open()
            Else
                If olecn.State = ConnectionState.Closed Then
                    olecn = New OleDbConnection(sConnectString)
                    olecn.Open()
                End If
            End If
        Catch ex As Exception
            'DISPLAY ENTER PASSWORD DIALOG
            If Err.Description.ToLower.StartsWith("not a valid password") Then
                Try
                    Dim frmPWD As New frmEnterPassword
                    frmPWD.ShowDialog()
                    If bCancelflag Then
                        Me.Cursor = Cursors.Default
                        Exit Function
                    End If
                    If olecn.State = ConnectionState.Closed Then
                        olecn.ConnectionString = "Provider=" & sJetEngine & "; Data Source=" & sDB & ";Jet OLEDB:Database Password=" & sEnteredPWD
                        Me.Text = "BUSY: Opening connection (" & sShownConnectString() & ")"
                        Application.DoEvents()
                        olecn.Open()
                        sConnectString = olecn.ConnectionString
                    End If
                Catch exError As Exception
                    'DISPLAY OTHER ERROR MESSAGE BOXES FROM THE SECOND TRY BLOCK
                    MessageBox.Show(Err.Description, "ERROR (bOpenDB #3)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Cursor = Cursors.Default
                    Exit Function
                End Try
            Else
                Me.Cursor = Cursors.Default
                ' Error number 5 shows the masked connection string rather than the error text.
                If Err.Number = 5 Then
                    MessageBox.Show(sShownConnectString(), "ERROR CONNECTING TO DATABASE", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(Err.Description, "ERROR (bOpenDB #4)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                bOpenDB = False
                Exit Function
            End If
        End Try
        Dim dtTableList As DataTable
        ' The fourth restriction limits the schema rows to TABLE_TYPE "TABLE", so views and system
        ' tables are left out of the count and the list.
        dtTableList = olecn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        lblTables.Text = String.Format("TABLES ({0})", dtTableList.Rows.Count)
        Me.cboTables.Items.Clear()
        bClick = False
        Dim xy As Integer
        For xy = 0 To dtTableList.Rows.Count - 1
            cboTables.Items.Add(dtTableList.Rows(xy)("TABLE_NAME").ToString)
        Next xy
        If cboTables.Items.Count > 0 Then
            If sPrimaryTable Is Nothing Then
                cboTables.SelectedIndex = 0
            Else
                ' The query's primary table is kept when the new database has it. Otherwise the
                ' first table is chosen and the field list is cleared, because those fields
                ' belonged to the other table.
                If Me.cboTables.Items.Contains(sPrimaryTable) Then
                    cboTables.SelectedIndex = cboTables.Items.IndexOf(sPrimaryTable)
                Else
                    cboTables.SelectedIndex = 0
                    lstSelectedFields.Items.Clear()
                End If
            End If
            sPrimaryTable = CStr(cboTables.Items.Item(cboTables.SelectedIndex))
            bOpenDB = True
        Else
            bOpenDB = False
        End If
        bClick = True
        Me.Cursor = Cursors.Default
        Me.Text = sWindowTitle
    End Function
    ''' <summary>The connection string as the window shows it, with the typed password masked.</summary>
    Private Function sShownConnectString() As String
        ' Masks the password only where the exact text ";PWD=" followed by the typed password
        ' appears: with password abc, ";PWD=abc" becomes ";PWD=*****".
        Return Replace(sConnectString, ";PWD=" & txtPassword.Text, ";PWD=*****")
    End Function
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The window is hidden first. When TRUECLOSED is false the close is cancelled below, so
        ' the form stays alive and only hidden.
        Me.Visible = False
        If TRUECLOSED Then
            If Not (olecn Is Nothing) Then
                If olecn.State And ConnectionState.Open = ConnectionState.Open Then
                    olecn.Dispose()
                    olecn.Close()
                    ' Compaction runs only when a connection was open at close. For Main_DBFile
                    ' "D:\db\Samples.MDB", the old backup "D:\db\Samples.bak" is replaced, the
                    ' database is compacted into "D:\db\NewDB.MDB", and that copy then replaces
                    ' the original.
                    If bAutoCompactMDB Then
                        Dim sMDB As String = CStr(hshAppSettings.Item("Main_DBFile"))
                        Dim sNewDBName As String = Path.GetDirectoryName(sMDB) & "\" & "NewDB.MDB"
                        Dim sBakDBName As String = Path.GetDirectoryName(sMDB) & "\" & Path.GetFileNameWithoutExtension(sMDB) & ".bak"
                        Try
                            File.Delete(sBakDBName)
                            File.Copy(sMDB, sBakDBName)
                            Dim Engine As JRO.JetEngine
                            Engine = New JRO.JetEngine
                            Engine.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sMDB, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sNewDBName & ";Jet OLEDB:Engine Type=5")
                            File.Delete(sMDB)
                            File.Copy(sNewDBName, sMDB)
                            File.Delete(sNewDBName)
                        Catch xExAll As Exception
                            ' A failed compaction only shows a message; the settings below are
                            ' still saved and the close goes ahead.
                            MessageBox.Show(xExAll.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                End If
            End If
            'SAVE WINDOW HEIGHT, WINDOW WIDTH, AND WINDOW LOCATION
            hshAppSettings.Item("Main_WindowsLeft") = Me.Left
            hshAppSettings.Item("Main_WindowsTop") = Me.Top
            hshAppSettings.Item("Main_WindowsWidth") = Me.Width
            hshAppSettings.Item("Main_WindowsHeight") = Me.Height
            bClick = False
            hshAppSettings.Item("Main_JetEngineIndex") = cboJetEngines.SelectedIndex
            ' Read back in frmMain_Load to reselect the same query at the next start.
            hshAppSettings.Item("Main_QueryIndex") = lstQueries.SelectedIndex
            bClick = True
            ' SaveConfig persists everything gathered above, including the engine index read by
            ' SelectConnectString and the query index read at the next load.
            SaveConfig()
            e.Cancel = False
        Else
            e.Cancel = True
        End If
    End Sub
End Class
