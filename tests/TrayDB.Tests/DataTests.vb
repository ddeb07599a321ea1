Imports System.Reflection

''' <summary>
''' xUnit facts that drive the program's main window through its controls, in the order a user would
''' use them. Each fact starts with Install.Fresh, works on its own copy of the sample file, lets an
''' Answers instance answer every modal window that opens, and calls Install.ExitProgram inside the
''' Using block, so the Answers timer is stopped only after the program is gone. PerformClick on a
''' button that opens a modal window returns only when that window closes, because ShowDialog runs a
''' nested message loop in which the Answers timer keeps ticking.
''' </summary>
Public Class DataTests

    ''' <summary>A copy of the sample Access file for the test to work on.</summary>
    Friend Shared Function SampleFile(ByVal sDir As String) As String
        Dim sFile As String = Path.Combine(sDir, "Samples.MDB")
        ' File.Copy does not overwrite, so this is called once per fresh directory. Later steps
        ' change this copy with sqlite3 through the same path, Path.Combine(sDir, "Samples.MDB").
        File.Copy(Install.ProgramFolder & "Databases/Samples.MDB", sFile)
        Return sFile
    End Function

    ''' <summary>Opens the Access file as a new user does: engine, Select Access MDB, the file.</summary>
    Friend Shared Function OpenAccess(ByVal boxes As Answers, ByVal sFile As String) As TrayDB.frmMain
        Dim frm As TrayDB.frmMain = Install.Start(boxes)
        ' Index 2 is the engine entry whose button reads "Select Access MDB", and the assert stops
        ' the test there if the list order changes.
        frm.cboJetEngines.SelectedIndex = 2
        Assert.Equal("Select Access MDB", frm.btnSelectDSN.Text)
        ' The name is queued before the click. The button opens a file dialog with no text box, so
        ' Answers types the first queued String into the dialog's editable combo box and presses
        ' Open.
        boxes.Add(sFile)
        frm.btnSelectDSN.PerformClick()
        Return frm
    End Function

    ''' <summary>Connects to the test server (PostgreSQL, loaded by .ci/run) as a new user does.</summary>
    Friend Shared Sub Connect(ByVal frm As TrayDB.frmMain, ByVal nEngine As Integer, ByVal sPassword As String)
        ' The chosen engine index must turn the button into "Connect". The tests use 0 and 1.
        frm.cboJetEngines.SelectedIndex = nEngine
        Assert.Equal("Connect", frm.btnSelectDSN.Text)
        ' Typed into the box's own text field, as a user types it, which selects no listed item.
        CType(GetType(ComboBox).GetField("textbox_ctrl", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm.cboServer), TextBox).Text = "(local)"
        frm.txtDB.Text = "traydb"
        frm.txtUserName.Text = "traydb"
        frm.txtPassword.Text = sPassword
        ' Any error box raised by the connection is answered with its first button and recorded in
        ' boxes.Seen, so callers check Seen rather than an exception.
        frm.btnSelectDSN.PerformClick()
    End Sub

    ''' <summary>Raises the event of a control or the tray icon as the user's action would, with its arguments or none.</summary>
    Friend Shared Sub Raise(ByVal ctl As Object, ByVal sEvent As String, Optional ByVal e As EventArgs = Nothing)
        ' For a control, OnX is looked up on Control and invoked on the instance. Invoke
        ' dispatches virtually, so the control's own override still runs. Other objects, such as
        ' the tray icon, are searched on their own type.
        Dim t As Type = If(TypeOf ctl Is Control, GetType(Control), ctl.GetType)
        ' The On method must take exactly one argument. With e omitted, EventArgs.Empty is passed.
        t.GetMethod("On" & sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>Runs SQL on the test server as its owner.</summary>
    Friend Shared Sub Server(ByVal sSQL As String)
        ' sSQL is wrapped in double quotes without escaping, so it must not contain a double
        ' quote.
        Dim psi As New ProcessStartInfo("psql", "-q -h localhost -U traydb traydb -c """ & sSQL & """") With {.UseShellExecute = False}
        ' The password is given through the environment so psql never stops to prompt for it.
        psi.EnvironmentVariables("PGPASSWORD") = "traydb"
        ' The wait ensures the change is in place before the next step. The exit code is not
        ' checked.
        Process.Start(psi).WaitForExit()
    End Sub

    ''' <summary>
    ''' Runs SQL on the file with sqlite3 and returns its trimmed output. A SELECT that finds no row
    ''' returns "", which the edit test relies on.
    ''' </summary>
    Friend Shared Function Sqlite(ByVal sFile As String, ByVal sSQL As String) As String
        ' Double quotes inside the SQL are escaped with a backslash so the whole statement stays
        ' one argument.
        Dim psi As New ProcessStartInfo("sqlite3", """" & sFile & """ """ & sSQL.Replace("""", "\""") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            Return p.StandardOutput.ReadToEnd.Trim
        End Using
    End Function

    ''' <summary>Selects fields of the Customers table and runs Query; the test drives the grid.</summary>
    Friend Shared Sub Query(ByVal frm As TrayDB.frmMain, ByVal boxes As Answers, ByVal drive As Action(Of TrayDB.frmDataGrid))
        ' Answers calls the Handler only for modal windows it has not yet answered, so this relies
        ' on the grid being shown modally. Returning True stops Answers from also giving the grid
        ' a default answer.
        boxes.Handler = Function(f)
                            If Not TypeOf f Is TrayDB.frmDataGrid Then Return False
                            drive(CType(f, TrayDB.frmDataGrid))
                            ' drive may close the grid itself. Otherwise it is closed here so that
                            ' PerformClick on Query can return.
                            If f.Visible Then f.Close()
                            Return True
                        End Function
        frm.btnQuery.PerformClick()
        ' Reset so that windows opened later get the default answers again.
        boxes.Handler = Nothing
    End Sub

    Friend Shared Function Page(ByVal grid As TrayDB.frmDataGrid) As String
        ' The grid is expected to bind a DataSet holding a table named Customers.
        Dim dt As Data.DataTable = CType(grid.Datagrid1.DataSource, Data.DataSet).Tables("Customers")
        ' Joins the first column of each loaded row, for example the first page of five customers
        ' gives "1,2,3,4,5".
        Return String.Join(",", dt.Rows.Cast(Of Data.DataRow).Select(Function(r) r(0).ToString))
    End Function

    <Fact>
    Public Sub OpenAccessFillsTablesFieldsAndKey()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = OpenAccess(boxes, SampleFile(sDir))
            Assert.Equal("TABLES (2)", frm.lblTables.Text)
            Assert.Equal("Cities", frm.cboTables.Text)
            Assert.Equal("FIELDS (2)", frm.lblFields.Text)
            Assert.Equal("CityID", frm.lstAvailableFields.Text)
            ' Index 1 is Customers, with six fields.
            frm.cboTables.SelectedIndex = 1
            Assert.Equal("FIELDS (6)", frm.lblFields.Text)
            Assert.Equal("CustomerID", frm.lstAvailableFields.Text)
            frm.cboTables.SelectedIndex = 0
            ' The keys "c" then "u" go through the combo box's own KeyPress handling, which is
            ' expected to land on Customers while starting from Cities.
            For Each c As Char In "cu"
                Dim e As New KeyPressEventArgs(c)
                Raise(frm.cboTables, "KeyPress", e)
            Next
            Assert.Equal("Customers", frm.cboTables.Text)
            ' Only the file dialog was seen. It has no message text, hence the empty part after
            ' the colon.
            Assert.Equal({"Open: "}, boxes.Seen)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectToSqlServerAddsServerOrShowsError()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = OpenAccess(boxes, SampleFile(sDir))
            ' Both engines connect to the same server. After the second connect the list still
            ' holds one "(local)", so a typed server already listed is not added twice.
            For Each nEngine As Integer In {0, 1}
                Connect(frm, nEngine, "traydb")
                Assert.Equal("TABLES (2)", frm.lblTables.Text)
                Assert.Equal("FIELDS (2)", frm.lblFields.Text)
                Assert.Equal("CityID", frm.lstAvailableFields.Text)
                Assert.Equal({"(local)"}, frm.cboServer.Items.Cast(Of String))
                ' The title shows the connection string with the password masked.
                Assert.EndsWith(";PWD=*****]", frm.Text)
            Next
            ' The server typed again, already in the list, is the one the query keeps, and the
            ' password is not kept as it was typed.
            frm.btnSelectAll.PerformClick()
            ' "Cities" is typed into the first text box of the window Save As opens.
            boxes.Add("Cities")
            frm.btnSaveAs.PerformClick()
            ' The saved query is read from the fresh directory.
            Dim aSaved As String() = File.ReadAllLines(Path.Combine(sDir, "Cities.sql"))
            Assert.Equal("(local)", aSaved(6))
            Assert.NotEqual("traydb", aSaved(9))
            ' A table with no primary key has none to get.
            Server("CREATE TABLE dbo.notes (note VARCHAR(50))")
            ' Finally drops the table even when an assert fails, so later tests on the shared
            ' server don't list it.
            Try
                ' Reconnecting is needed for the new table to appear in the tables list.
                Connect(frm, 0, "traydb")
                frm.cboTables.SelectedIndex = frm.cboTables.Items.IndexOf("notes")
                Assert.False(frm.btnGetPrimaryKey.Enabled)
            Finally
                Server("DROP TABLE dbo.notes")
            End Try
            ' Split keeps only the caption, so exactly one error window with that caption must
            ' have been seen in the whole test.
            Connect(frm, 0, "wrong")
            Assert.Equal({"ERROR (bOpenDB #4)"}, boxes.Seen.Where(Function(s) s.StartsWith("ERROR")).Select(Function(s) s.Split(":"c)(0)))
            Assert.Contains("password", boxes.Seen.Last)
            ' A failed connect leaves the main window open.
            Assert.True(frm.Visible)
            ' The saved query connects with its password again.
            frm.lstQueries.SelectedIndex = frm.lstQueries.Items.IndexOf("Cities")
            ' Clicking a saved query restores its password and reconnects, which the tables label
            ' confirms.
            Raise(frm.lstQueries, "Click")
            Assert.Equal("traydb", frm.txtPassword.Text)
            Assert.Equal("TABLES (2)", frm.lblTables.Text)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub AccessFileWithPasswordAsksForIt()
        Dim sDir As String = Install.Fresh()
        Dim sFile As String = SampleFile(sDir)
        ' Adds a password table to the copy. The program is then expected to ask for a password
        ' when opening it.
        Sqlite(sFile, "CREATE TABLE MSysPassword (Password TEXT); INSERT INTO MSysPassword VALUES ('secret');")
        Using boxes As New Answers
            ' Typed into the password window and OK pressed, or Cancel pressed while this is Nothing.
            Dim sTyped As String = Nothing
            ' While sTyped is Nothing the handler declines, so Answers falls back to pressing
            ' Cancel in the password window.
            boxes.Handler = Function(f)
                                If Not TypeOf f Is TrayDB.frmEnterPassword OrElse sTyped Is Nothing Then Return False
                                CType(f, TrayDB.frmEnterPassword).txtPassword.Text = sTyped
                                CType(f, TrayDB.frmEnterPassword).btnOK.PerformClick()
                                Return True
                            End Function
            ' The first open is cancelled at the password window.
            Dim frm As TrayDB.frmMain = OpenAccess(boxes, sFile)
            Assert.Equal({"Open: ", "ENTER DATABASE PASSWORD: "}, boxes.Seen)
            Assert.True(frm.Visible)
            ' For Each assigns to the sTyped declared above, which the handler lambda captures, so
            ' each opening types the current value.
            For Each sTyped In {"wrong", "secret"}
                boxes.Add(sFile)
                frm.btnSelectDSN.PerformClick()
            Next
            ' Seen runs: Open, password (cancelled), Open, password "wrong", error, Open, password
            ' "secret". That puts the error at index 4 and makes 7 entries in all.
            Assert.Equal("ERROR (bOpenDB #3): Not a valid password.", boxes.Seen(4))
            Assert.Equal(7, boxes.Seen.Count)
            Assert.Equal({"Cities", "Customers"}, frm.cboTables.Items.Cast(Of String))
            frm.cboTables.SelectedIndex = 1
            frm.btnSelectAll.PerformClick()
            Dim sRows As String = Nothing
            ' With five rows per page, the first page of Customers gives "1,2,3,4,5".
            Query(frm, boxes, Sub(grid) sRows = Page(grid))
            Assert.Equal("1,2,3,4,5", sRows)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub FieldButtonsMoveFields()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = OpenAccess(boxes, SampleFile(sDir))
            frm.cboTables.SelectedIndex = 1
            ' The selection is cleared first so that only the entry at index 1 is selected.
            frm.lstAvailableFields.ClearSelected()
            frm.lstAvailableFields.SelectedIndex = 1
            frm.btnSelect.PerformClick()
            frm.lstAvailableFields.SelectedIndex = 2
            Raise(frm.lstAvailableFields, "DoubleClick")
            Assert.Equal({"Name", "Joined"}, frm.lstSelectedFields.Items.Cast(Of String))
            ' After Up the selection follows the moved entry to index 0. Without that, Down would
            ' act on the last entry and the order would stay swapped.
            frm.lstSelectedFields.SelectedIndex = 1
            frm.btnUp.PerformClick()
            Assert.Equal({"Joined", "Name"}, frm.lstSelectedFields.Items.Cast(Of String))
            frm.btnDown.PerformClick()
            Assert.Equal({"Name", "Joined"}, frm.lstSelectedFields.Items.Cast(Of String))
            ' Select All keeps Name and Joined at the front, so removing the entries at 2 and 4
            ' leaves the four listed.
            frm.btnSelectAll.PerformClick()
            Assert.Equal("Selected Fields (6) ->", frm.lblSelectedFields.Text)
            frm.lstSelectedFields.ClearSelected()
            frm.lstSelectedFields.SetSelected(2, True)
            frm.lstSelectedFields.SetSelected(4, True)
            frm.btnDeselect.PerformClick()
            Assert.Equal({"Name", "Joined", "Active", "Picture"}, frm.lstSelectedFields.Items.Cast(Of String))
            frm.btnDeselectAll.PerformClick()
            Assert.Equal(0, frm.lstSelectedFields.Items.Count)
            frm.lstAvailableFields.SelectedIndex = 3
            ' Get Primary Key moves the selection from index 3 to the key field.
            frm.btnGetPrimaryKey.PerformClick()
            Assert.Equal("CustomerID", frm.lstAvailableFields.Text)
            Install.ExitProgram(frm)
        End Using
    End Sub

    ''' <summary>Picks table, field and display field in the Database Schema window.</summary>
    Private Shared Function Schema(ByVal sTable As String, ByVal sField As String, ByVal sDisplay As String) As Func(Of Form, Boolean)
        ' Returns a Handler for the Database Schema window. First throws if the table or a field
        ' is missing, which fails the test inside the window's queue.
        Return Function(f)
                   If Not TypeOf f Is TrayDB.frmSchema Then Return False
                   Dim trv As TreeView = CType(f, TrayDB.frmSchema).trvSchema
                   Dim node As TreeNode = trv.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = sTable)
                   ' The first selection picks the linked field and the second the field to
                   ' display. The window's "Select Field To Display" box, which the lookup test
                   ' expects, is answered by Answers in turn.
                   trv.SelectedNode = node.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = sField)
                   trv.SelectedNode = node.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = sDisplay)
                   Return True
               End Function
    End Function

    ''' <summary>Opens a sample copy, selects every Customers field and links CityID to Cities.</summary>
    Private Shared Function CustomersWithLookup(ByVal boxes As Answers, ByVal sDir As String) As TrayDB.frmMain
        Dim frm As TrayDB.frmMain = OpenAccess(boxes, SampleFile(sDir))
        frm.cboTables.SelectedIndex = 1
        frm.btnSelectAll.PerformClick()
        ' Index 4 is CityID in the full Customers list. Double-clicking it opens the schema
        ' window.
        frm.lstSelectedFields.SelectedIndex = 4
        boxes.Handler = Schema("Cities", "CityID", "CityName")
        Raise(frm.lstSelectedFields, "DoubleClick")
        ' Reset so later windows are answered by default.
        boxes.Handler = Nothing
        Return frm
    End Function

    <Fact>
    Public Sub LookupLinksFieldToAnotherTable()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = CustomersWithLookup(boxes, sDir)
            Assert.Equal("CityID -> [Cities].CityID.{CityName}", frm.lstSelectedFields.Items(4))
            Assert.Contains("DISPLAY NAME: Select Field To Display.", boxes.Seen)
            frm.lstSelectedFields.SelectedIndex = 1
            ' pick is wrapped so the field names under the second table node can be captured
            ' before the link is chosen.
            Dim pick As Func(Of Form, Boolean) = Schema("Customers", "CustomerID", "Name"), aFields As String() = Nothing
            boxes.Handler = Function(f)
                                If TypeOf f Is TrayDB.frmSchema Then aFields = CType(f, TrayDB.frmSchema).trvSchema.Nodes(1).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray
                                Return pick(f)
                            End Function
            ' Linking Name to its own table is refused with a warning, and the entry stays
            ' unchanged.
            Raise(frm.lstSelectedFields, "DoubleClick")
            Assert.Equal({"CustomerID", "Name", "Joined", "Active", "CityID", "Picture"}, aFields)
            Assert.Equal("Name", frm.lstSelectedFields.Items(1))
            Assert.Contains("WARNING: Cannot link to the same table!", boxes.Seen)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub FilterBuildsCriteria()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = CustomersWithLookup(boxes, sDir)
            frm.chkUseFilter.Checked = True
            Assert.Equal(6, frm.cboField.Items.Count)
            frm.cboField.SelectedIndex = 1
            ' Condition index 1 yields LIKE with the text as a prefix, as in 'A%'.
            frm.cboConditional.SelectedIndex = 1
            frm.txtSelectFilter.Text = "A"
            frm.btnAddCriteria.PerformClick()
            Assert.Equal("[Name] LIKE 'A%'", frm.txtCurrentFilter.Text)
            ' Index 4 is the lookup field, so the value box switches to a list of city names from
            ' the linked table.
            frm.cboField.SelectedIndex = 4
            Assert.True(frm.cboSelectFilter.Visible)
            Assert.Equal({"Ogdenville", "Shelbyville", "Springfield"}, frm.cboSelectFilter.Items.Cast(Of Object).Select(Function(o) o.ToString))
            ' A second criterion without AND or OR is refused with a warning, and the filter is
            ' left as it was.
            frm.btnAddCriteria.PerformClick()
            Assert.Contains("WARNING: Please select AND or OR!", boxes.Seen)
            ' Index 0 is OR, as the resulting filter shows.
            frm.cboAndOr.SelectedIndex = 0
            frm.btnAddCriteria.PerformClick()
            Assert.Equal("[Name] LIKE 'A%' OR [CityID] = 3", frm.txtCurrentFilter.Text)
            frm.btnClearFilter.PerformClick()
            Assert.Equal("", frm.txtCurrentFilter.Text)
            ' A lookup that finds no rows gives nothing to add.
            Sqlite(Path.Combine(sDir, "Samples.MDB"), "UPDATE Customers SET CityID = 9")
            ' Switching the field away and back makes the value list load again from the changed
            ' file.
            frm.cboField.SelectedIndex = 1
            frm.cboField.SelectedIndex = 4
            Assert.Equal(0, frm.cboSelectFilter.Items.Count)
            frm.btnAddCriteria.PerformClick()
            Assert.Equal("WARNING: Please select a value!", boxes.Seen.Last)
            Assert.Equal("", frm.txtCurrentFilter.Text)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub GridPagesThroughRecordsOnBothEngines()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = OpenAccess(boxes, SampleFile(sDir))
            ' The same pass runs on the Access file, then on the server after connecting with
            ' engine 0.
            For Each bServer As Boolean In {False, True}
                If bServer Then Connect(frm, 0, "traydb")
                frm.cboTables.SelectedIndex = 1
                frm.btnSelectAll.PerformClick()
                Dim pages As New List(Of String)
                Query(frm, boxes, Sub(grid)
                                      pages.Add(grid.Text & grid.lblRecords.Text)
                                      pages.Add(Page(grid))
                                      grid.btnNext.PerformClick() : pages.Add(Page(grid))
                                      grid.btnLast.PerformClick() : pages.Add(Page(grid))
                                      grid.btnPrevious.PerformClick() : pages.Add(Page(grid))
                                      grid.btnFirst.PerformClick() : pages.Add(Page(grid))
                                      ' Twelve records at five per page make three pages: 1-5,
                                      ' 6-10 and 11-12. So Go to page 3 gives "11,12".
                                      grid.txtPageNum.Text = "3" : grid.btnGoto.PerformClick() : pages.Add(Page(grid))
                                      ' An empty page number and page 4 are each refused with a
                                      ' warning, and the page shown does not change.
                                      grid.txtPageNum.Text = "" : grid.btnGoto.PerformClick()
                                      grid.txtPageNum.Text = "4" : grid.btnGoto.PerformClick()
                                      grid.mnuShowSQL.PerformClick()
                                  End Sub)
                Assert.Equal({" [12 records] of 3", "1,2,3,4,5", "6,7,8,9,10", "11,12", "6,7,8,9,10", "1,2,3,4,5", "11,12"}, pages)
                Assert.Contains("WARNING: Please enter a page number!", boxes.Seen)
                Assert.Contains("WARNING: Page # must be in the range [1,3]", boxes.Seen)
            Next
            ' With an OR filter, Go to Page reaches the rows that Last and First reach.
            frm.chkUseFilter.Checked = True
            ' The filter matches eight rows, so Last and page 2 both show the last three and page
            ' 1 the first five.
            frm.txtCurrentFilter.Text = "[CityID] = 1 OR [CityID] = 3"
            Dim filtered As New List(Of String)
            Query(frm, boxes, Sub(grid)
                                  grid.btnLast.PerformClick() : filtered.Add(Page(grid))
                                  grid.txtPageNum.Text = "2" : grid.btnGoto.PerformClick() : filtered.Add(Page(grid))
                                  grid.txtPageNum.Text = "1" : grid.btnGoto.PerformClick() : filtered.Add(Page(grid))
                              End Sub)
            ' With a lookup field first, Previous pages by that field.
            frm.lstSelectedFields.SelectedIndex = 4
            boxes.Handler = Schema("Cities", "CityID", "CityName")
            Raise(frm.lstSelectedFields, "DoubleClick")
            ' Four Up presses move the lookup field from index 4 to 0. Page then reads its values
            ' instead of the customer ids.
            For i As Integer = 1 To 4
                frm.btnUp.PerformClick()
            Next
            Query(frm, boxes, Sub(grid)
                                  grid.btnLast.PerformClick()
                                  grid.btnPrevious.PerformClick() : filtered.Add(Page(grid))
                              End Sub)
            Assert.Equal({"9,10,12", "9,10,12", "1,3,4,6,7", "1,1,1,1"}, filtered)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub GridWritesEditsNewRowsDeletesAndCopies()
        Dim sDir As String = Install.Fresh()
        Dim sFile As String = SampleFile(sDir)
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = OpenAccess(boxes, sFile)
            ' Queued for the window Copy Row opens, recorded as "COLUMN WITH UNIQUE VALUE", whose
            ' text box receives the new key.
            boxes.Add("100")
            frm.cboTables.SelectedIndex = 1
            frm.btnSelectAll.PerformClick()
            Dim nGrids As Integer = 0
            Query(frm, boxes, Sub(grid)
                                  nGrids += 1
                                  ' A second grid opens during this run. It is left untouched and
                                  ' closed by the Query handler, and the assert after the run
                                  ' expects exactly two.
                                  If nGrids > 1 Then Exit Sub
                                  Dim dt As Data.DataTable = CType(grid.Datagrid1.DataSource, Data.DataSet).Tables("Customers")
                                  dt.Rows(0)("Name") = "Alice Archer"
                                  ' Row 0 is edited and row 1 deleted in the DataSet. Only Update
                                  ' writes both to the file.
                                  dt.Rows(1).Delete()
                                  grid.btnUpdate.PerformClick()
                                  grid.btnCopyRow.PerformClick()
                              End Sub)
            Assert.Equal(2, nGrids)
            Assert.Equal("Alice Archer", Sqlite(sFile, "SELECT Name FROM Customers WHERE CustomerID = 1"))
            Assert.Equal("", Sqlite(sFile, "SELECT Name FROM Customers WHERE CustomerID = 2"))
            Assert.Equal("Alice Archer", Sqlite(sFile, "SELECT Name FROM Customers WHERE CustomerID = 100"))
            Assert.Contains(boxes.Seen, Function(s) s.StartsWith("COLUMN WITH UNIQUE VALUE: "))
            Query(frm, boxes, Sub(grid)
                                  Dim dt As Data.DataTable = CType(grid.Datagrid1.DataSource, Data.DataSet).Tables("Customers")
                                  ' Rows.Add fills columns in order, here the key and the name.
                                  dt.Rows.Add(200, "Zed Zane")
                                  grid.btnUpdate.PerformClick()
                              End Sub)
            Assert.Equal("Zed Zane", Sqlite(sFile, "SELECT Name FROM Customers WHERE CustomerID = 200"))
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub GridSearchesLooksUpAndFilters()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = CustomersWithLookup(boxes, sDir)
            Sqlite(Path.Combine(sDir, "Samples.MDB"), "UPDATE Customers SET Picture = 'd.png' WHERE CustomerID = 4")
            frm.chkUseFilter.Checked = True
            ' The filter keeps eight customers, two pages of five.
            frm.txtCurrentFilter.Text = "[Active] = True"
            Dim sTitle As String = Nothing, nRow As Integer, aLookup() As String = Nothing, sAfterEmpty As String = Nothing
            Query(frm, boxes, Sub(grid)
                                  sTitle = grid.Text & grid.lblRecords.Text
                                  grid.cboField.SelectedIndex = 1
                                  grid.cboConditional.SelectedIndex = 1
                                  ' Typing into the grid's search moves the current row to the
                                  ' first match, row 4.
                                  grid.txtSelectFilter.Text = "gre"
                                  nRow = grid.Datagrid1.CurrentRowIndex
                                  ' Empty cells come before the match in the Picture column.
                                  grid.cboField.SelectedIndex = 5
                                  grid.txtSelectFilter.Text = "d"
                                  ' The row, title and enabled state are packed into one string so
                                  ' a single assert checks all three.
                                  sAfterEmpty = grid.Datagrid1.CurrentRowIndex & grid.Text & grid.txtSelectFilter.Enabled
                                  ' Column 4 is the lookup field. Its editing text box offers the
                                  ' lookup values for completion.
                                  Dim col As DataGridTextBoxColumn = CType(grid.Datagrid1.TableStyles(0).GridColumnStyles(4), DataGridTextBoxColumn)
                                  aLookup = col.TextBox.AutoCompleteCustomSource.Cast(Of String).ToArray
                              End Sub)
            Assert.Equal(" [8 records] of 2", sTitle)
            Assert.Equal(4, nRow)
            Assert.Equal("2 [8 records]True", sAfterEmpty)
            Assert.Equal({"3", "2", "1"}, aLookup)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub PreviewSqlShowsFirstPageWithoutConnecting()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = OpenAccess(boxes, SampleFile(sDir))
            frm.cboTables.SelectedIndex = 1
            frm.lstAvailableFields.ClearSelected()
            frm.lstAvailableFields.SelectedIndex = 1
            frm.btnSelect.PerformClick()
            Dim sSQL As String = Nothing
            ' The handler reads the SQL and closes the window itself. Returning True keeps Answers
            ' from answering it.
            boxes.Handler = Function(f)
                                If Not TypeOf f Is TrayDB.frmSQL Then Return False
                                sSQL = CType(f, TrayDB.frmSQL).txtSQL.Text
                                f.Close()
                                Return True
                            End Function
            frm.mnuPreviewSQLToolStripMenuItem.PerformClick()
            ' The preview shows the first page only, five rows ordered by the one selected field.
            Assert.Equal("SELECT TOP 5 [Name] FROM [Customers] ORDER BY [Name]", sSQL)
            Install.ExitProgram(frm)
        End Using
    End Sub

End Class
