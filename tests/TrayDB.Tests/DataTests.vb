Public Class DataTests

    ''' <summary>A copy of the sample Access file for the test to work on.</summary>
    Private Shared Function SampleFile(ByVal sDir As String) As String
        Dim sFile As String = Path.Combine(sDir, "Samples.MDB")
        File.Copy(Install.ProgramFolder & "Databases/Samples.MDB", sFile)
        Return sFile
    End Function

    ''' <summary>Opens the Access file as a new user does: engine, Select Access MDB, the file.</summary>
    Private Shared Function OpenAccess(ByVal boxes As Answers, ByVal sFile As String) As TrayDB.frmMain
        Dim frm As TrayDB.frmMain = Install.Start(boxes)
        frm.cboJetEngines.SelectedIndex = 2
        Assert.Equal("Select Access MDB", frm.btnSelectDSN.Text)
        boxes.Add(sFile)
        frm.btnSelectDSN.PerformClick()
        Return frm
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
            frm.cboTables.SelectedIndex = 1
            Assert.Equal("FIELDS (6)", frm.lblFields.Text)
            Assert.Equal("CustomerID", frm.lstAvailableFields.Text)
            Assert.Equal({"Open: "}, boxes.Seen)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub QueryOpensGridOnFirstPage()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = OpenAccess(boxes, SampleFile(sDir))
            frm.cboTables.SelectedIndex = 1
            frm.btnSelectAll.PerformClick()
            Dim sTitle As String = Nothing, nRows As Integer
            boxes.Handler = Function(f)
                                If Not TypeOf f Is TrayDB.frmDataGrid Then Return False
                                Dim grid As TrayDB.frmDataGrid = CType(f, TrayDB.frmDataGrid)
                                sTitle = grid.Text & grid.lblRecords.Text
                                nRows = CType(grid.Datagrid1.DataSource, Data.DataSet).Tables("Customers").Rows.Count
                                grid.Close()
                                Return True
                            End Function
            frm.btnQuery.PerformClick()
            Assert.Equal(" [12 records] of 3", sTitle)
            Assert.Equal(5, nRows)
            Install.ExitProgram(frm)
        End Using
    End Sub

End Class
