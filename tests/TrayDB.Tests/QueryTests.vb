''' <summary>
''' Drives saved queries end to end inside the test host: saving, replacing, deleting, loading on
''' click, loading the last query at start, backing up, compacting an Access file on exit, tray
''' hiding with saved settings, and rewriting server queries. Prepared copies the sample file into
''' the install folder, answers the file prompt with it and selects Customers with all fields and a
''' filter, so each save has a full query to write. Queries are .sql files in the install folder;
''' Queries lists their names sorted so checks do not depend on directory order. Several tests start
''' the program more than once on one folder to check what persists.
''' </summary>
Public Class QueryTests

    ''' <summary>Opens a copy of the sample file and selects Customers with a lookup and a filter.</summary>
    Private Shared Function Prepared(ByVal boxes As Answers, ByVal sDir As String) As TrayDB.frmMain
        Dim sFile As String = Path.Combine(sDir, "Samples.MDB")
        ' Each test works on its own copy, so compacting or renaming tables never touches the
        ' installed sample.
        File.Copy(Install.ProgramFolder & "Databases/Samples.MDB", sFile)
        Dim frm As TrayDB.frmMain = Install.Start(boxes)
        ' Index 2 is Access 2000/2003 in the engine list StartTests checks.
        frm.cboJetEngines.SelectedIndex = 2
        ' The queued path answers the file prompt that Select DSN opens.
        boxes.Add(sFile)
        frm.btnSelectDSN.PerformClick()
        ' Index 1 is Customers, as ClickedQueryLoadsBackWhole checks after loading.
        frm.cboTables.SelectedIndex = 1
        frm.btnSelectAll.PerformClick()
        frm.chkUseFilter.Checked = True
        frm.txtCurrentFilter.Text = "[Active] = True"
        Return frm
    End Function

    Private Shared Function Queries(ByVal sDir As String) As String()
        ' Names without extension, sorted, so an empty folder gives an empty array.
        Return Directory.GetFiles(sDir, "*.sql").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n).ToArray
    End Function

    <Fact>
    Public Sub SaveSaveAsAndDeleteQueries()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Prepared(boxes, sDir)
            ' An empty name saves nothing: no .sql file appears.
            boxes.Add("")
            frm.btnSaveAs.PerformClick()
            Assert.Empty(Queries(sDir))
            boxes.Add("Active customers")
            frm.btnSaveAs.PerformClick()
            Assert.Equal({"Active customers"}, Queries(sDir))
            ' The count label follows the list: one query gives QUERIES (1).
            Assert.Equal("QUERIES (1)", frm.lblQueries.Text)
            frm.txtCurrentFilter.Text = "[Active] = False"
            ' Yes lets Add replace the saved query's file with the changed filter.
            boxes.Add(DialogResult.Yes)
            frm.btnAdd.PerformClick()
            Assert.Contains("[Active] = False", File.ReadAllLines(Path.Combine(sDir, "Active customers.sql")))
            ' Yes confirms the delete, which removes the file and drops the count to 0.
            boxes.Add(DialogResult.Yes)
            frm.btnDelete.PerformClick()
            Assert.Empty(Queries(sDir))
            Assert.Equal("QUERIES (0)", frm.lblQueries.Text)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub ClickedQueryLoadsBackWhole()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Prepared(boxes, sDir)
            boxes.Add("Active customers")
            frm.btnSaveAs.PerformClick()
            ' Auto-load is turned off so the second start begins empty and any fields seen later
            ' come only from the click.
            frm.mnuAutoLoadLastQueryToolStripMenuItem.PerformClick()
            Install.ExitProgram(frm)
        End Using
        ' An empty .sql file triggers the empty-query message.
        File.WriteAllText(Path.Combine(sDir, "Empty.sql"), "")
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            Assert.Equal(0, frm.lstSelectedFields.Items.Count)
            frm.lstQueries.SelectedIndex = frm.lstQueries.Items.IndexOf("Active customers")
            ' Setting SelectedIndex does not raise Click, so the event is raised directly.
            DataTests.Raise(frm.lstQueries, "Click")
            Assert.Equal("Customers", frm.cboTables.Text)
            ' All six Customers fields come back with the table and filter.
            Assert.Equal(6, frm.lstSelectedFields.Items.Count)
            Assert.True(frm.chkUseFilter.Checked)
            Assert.Equal("[Active] = True", frm.txtCurrentFilter.Text)
            frm.lstQueries.SelectedIndex = frm.lstQueries.Items.IndexOf("Empty")
            DataTests.Raise(frm.lstQueries, "Click")
            Assert.Contains(boxes.Seen, Function(s) s.StartsWith("EMPTY QUERY FILE! (bLoadQuery): "))
            ' A query whose table is no longer in the database is named in a warning.
            DataTests.Sqlite(Path.Combine(sDir, "Samples.MDB"), "ALTER TABLE Customers RENAME TO Clients")
            frm.lstQueries.SelectedIndex = frm.lstQueries.Items.IndexOf("Active customers")
            DataTests.Raise(frm.lstQueries, "Click")
            Assert.Contains("WARNING: Query ""Active customers"" contains table ""Customers"" which is not in the current database!", boxes.Seen)
            ' The failed load clears the field list and leaves the window open.
            Assert.Equal(0, frm.lstSelectedFields.Items.Count)
            Assert.True(frm.Visible)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub AutoLoadLastQueryAtNextStart()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Prepared(boxes, sDir)
            boxes.Add("Active customers")
            frm.btnSaveAs.PerformClick()
            ' The second query is saved without the filter, so loading the first is shown by the
            ' filter coming back.
            frm.chkUseFilter.Checked = False
            boxes.Add("All customers")
            frm.btnSaveAs.PerformClick()
            ' The query clicked last, listed here before the one saved after it, as by name.
            frm.lstQueries.SelectedIndex = 0
            DataTests.Raise(frm.lstQueries, "Click")
            Install.ExitProgram(frm)
        End Using
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            ' Auto-load is on at the next start and loads the query clicked last, with its six
            ' fields and filter.
            Assert.True(frm.mnuAutoLoadLastQueryToolStripMenuItem.Checked)
            Assert.Equal({"Active customers", "All customers"}, frm.lstQueries.Items.Cast(Of String))
            Assert.Equal(6, frm.lstSelectedFields.Items.Count)
            Assert.True(frm.chkUseFilter.Checked)
            ' Switching it off persists: the third start loads no fields.
            frm.mnuAutoLoadLastQueryToolStripMenuItem.PerformClick()
            Install.ExitProgram(frm)
        End Using
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            Assert.False(frm.mnuAutoLoadLastQueryToolStripMenuItem.Checked)
            Assert.Equal(0, frm.lstSelectedFields.Items.Count)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub BackupCopiesEveryQuery()
        Dim sDir As String = Install.Fresh()
        Dim sBackup As String = Path.Combine(sDir, "backup")
        Directory.CreateDirectory(sBackup)
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Prepared(boxes, sDir)
            For Each sName As String In {"One", "Two"}
                boxes.Add(sName)
                frm.btnSaveAs.PerformClick()
            Next
            ' The backup target is set in the shared settings table, and OK answers the box that
            ' follows.
            TrayDB.hshAppSettings("Main_BackupQueriesPath") = sBackup
            boxes.Add(DialogResult.OK)
            frm.mnuBackupAllQueriesToolStripMenuItem.PerformClick()
            ' Both saved queries are copied into the backup folder.
            Assert.Equal({"One", "Two"}, Queries(sBackup))
            Assert.Contains("QUERIES BACKUP: Done!", boxes.Seen)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub ExitCompactsAccessFileWhenSwitchedOn()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Prepared(boxes, sDir)
            ' Switching compact-on-exit on shows a warning first.
            frm.mnuCompactAccess200020022003MDBToolStripMenuItem.PerformClick()
            Assert.Contains(boxes.Seen, Function(s) s.StartsWith("WARNING!: Compacting"))
            Install.ExitProgram(frm)
        End Using
        ' On exit the original is kept as Samples.bak, NewDB.MDB is gone, and the compacted file
        ' still holds all 12 customers.
        Assert.True(File.Exists(Path.Combine(sDir, "Samples.bak")))
        Assert.False(File.Exists(Path.Combine(sDir, "NewDB.MDB")))
        Assert.Equal("12", DataTests.Sqlite(Path.Combine(sDir, "Samples.MDB"), "SELECT COUNT(*) FROM Customers"))
    End Sub

    <Fact>
    Public Sub TrayHidesWindowAndSettingsComeBack()
        Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            ' Done hides the window to the tray, and a left press on the tray icon shows it again.
            frm.btnDone.PerformClick()
            Assert.False(frm.Visible)
            DataTests.Raise(frm.NotifyIcon1, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.True(frm.Visible)
            ' Closing hides the window instead of disposing it.
            frm.Close()
            Assert.False(frm.Visible)
            Assert.False(frm.IsDisposed)
            frm.Visible = True
            ' Bounds and engine are set before exit so the next start can be checked for them.
            frm.SetBounds(120, 130, 700, 640)
            frm.cboJetEngines.SelectedIndex = 2
            frm.ctmnuExit.PerformClick()
            frm.Dispose()
        End Using
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            ' The second start restores the saved bounds and engine.
            Assert.Equal(New Drawing.Rectangle(120, 130, 700, 640), frm.Bounds)
            Assert.Equal("Access 2000/2003", frm.cboJetEngines.Text)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeServerRewritesServerQueriesAndRestarts()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            ' Engine 0 with database traydb, so the first query has a server connection.
            DataTests.Connect(frm, 0, "traydb")
            frm.cboTables.SelectedIndex = 1
            frm.btnSelectAll.PerformClick()
            boxes.Add("Server A")
            frm.btnSaveAs.PerformClick()
            ' The second query has the same table on localhost, so the two server queries differ.
            frm.cboServer.Text = "localhost"
            frm.btnSelectDSN.PerformClick()
            boxes.Add("Server B")
            frm.btnSaveAs.PerformClick()
            ' The third query uses the Access sample, so it has no server connection.
            frm.cboJetEngines.SelectedIndex = 2
            boxes.Add(DataTests.SampleFile(sDir))
            frm.btnSelectDSN.PerformClick()
            frm.cboTables.SelectedIndex = 1
            frm.btnSelectAll.PerformClick()
            boxes.Add("Access")
            frm.btnSaveAs.PerformClick()
            ' Change Server for one query, reached after the Access query is saved, warns that it
            ' has no server connection.
            frm.mnuChangeServerFor1.PerformClick()
            Assert.Contains("WARNING: This query does not have a SQL Server connection!", boxes.Seen)
            frm.lstQueries.SelectedIndex = frm.lstQueries.Items.IndexOf("Server A")
            Install.ExitProgram(frm)
        End Using
        ' Index 6 of each .sql file holds the server: (local) and localhost before the change.
        Dim aServers As String() = {"Server A", "Server B"}.Select(Function(q) File.ReadAllLines(Path.Combine(sDir, q & ".sql"))(6)).ToArray
        Assert.Equal({"(local)", "localhost"}, aServers)
        Dim sAccess As String = File.ReadAllText(Path.Combine(sDir, "Access.sql"))
        ' At the next start, by Mono, For All Queries gives every server query the connection in the
        ' window; the new copy starts while another Mono program runs.
        Using p As New Child("mono", Install.ProgramFolder & "TrayDB.exe", "", sDir), other As New Child("mono", Install.ProgramFolder & "DisplayImage.exe", """missing~True""", sDir)
            Dim w As String = Child.Window("^Tray DB 2.2$")
            Dim sz As Drawing.Size = Child.Size(w)
            Child.Click(w, sz.Width \ 2, sz.Height - 20)
            w = Child.Window("^Tray DB v")
            Threading.Thread.Sleep(3000)
            ' Fixed clicks into the main window's menu reach For All Queries.
            Child.Click(w, 80, 15)
            Child.Click(w, 250, 114)
            w = Child.Window("^WARNING!$")
            sz = Child.Size(w)
            ' Yes sits left of the centre of the box's bottom edge.
            Child.Click(w, sz.Width \ 2 - 45, sz.Height - 20)
            ' Answering Yes ends this copy and a new copy shows its opening box.
            Assert.True(p.Ended(10))
            Assert.NotEqual("", Child.Window("^Tray DB 2.2$"))
            ' Every TrayDB.exe process except the test host is killed, and each is waited on until
            ' /proc no longer lists it, up to 150 x 200 ms.
            For Each x As Process In Child.Commands.Where(Function(c) c.Value.Contains("TrayDB.exe") AndAlso c.Key.Id <> Process.GetCurrentProcess.Id).Select(Function(c) c.Key)
                x.Kill()
                ' It is gone once the system has reaped it; until then a copy started next would see it.
                For i As Integer = 1 To 150
                    If Not Directory.Exists("/proc/" & x.Id) Then Exit For
                    Threading.Thread.Sleep(200)
                Next
            Next
        End Using
        ' After For All Queries both server queries hold the same server.
        Assert.Equal(1, {"Server A", "Server B"}.Select(Function(q) File.ReadAllLines(Path.Combine(sDir, q & ".sql"))(6)).Distinct.Count)
        ' The Access query is left byte for byte as it was.
        Assert.Equal(sAccess, File.ReadAllText(Path.Combine(sDir, "Access.sql")))
    End Sub

End Class
