''' <summary>
''' Checks a first run on a fresh install and a second start on the same folder. The first run opens
''' showing no boxes, lists three engines with SQL Server 2000 chosen, and Register from the Help
''' menu and the tray both show the trial record just written with 30 days left. The second start,
''' on the same day, reports the 30 days in a box and still shows the window.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FreshInstallOpensThenCountsTrialDays()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            Assert.True(frm.Visible)
            Assert.Equal({"SQL Server 2005", "SQL Server 2000", "Access 2000/2003"}, frm.cboJetEngines.Items.Cast(Of Object).Select(Function(o) o.ToString))
            Assert.Equal("SQL Server 2000", frm.cboJetEngines.Text)
            Assert.Empty(boxes.Seen)
            ' Register, from the Help menu and from the tray, shows the trial record just written.
            Dim shown As New List(Of String)
            boxes.Handler = Function(f)
                                If Not TypeOf f Is TrayDB.Register Then Return False
                                Dim reg As TrayDB.Register = CType(f, TrayDB.Register)
                                shown.Add(reg.Text & "|" & reg.txtEvaluationID.Text)
                                reg.btnQuit.PerformClick()
                                Return True
                            End Function
            frm.mnuRegisterToolStripMenuItem.PerformClick()
            frm.ctmnuRegister.PerformClick()
            ' The Evaluation ID shown is the first line of the record written at first run.
            Dim sEntry As String = "[Tray DB 2.2]  Evaluation days remain: 30|" & File.ReadAllLines(Path.Combine(sDir, "TrayDB.sys"))(0)
            Assert.Equal({sEntry, sEntry}, shown)
            Install.ExitProgram(frm)
        End Using

        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            ' Same day, so none of the 30 days are used yet.
            Assert.Equal({"Tray DB 2.2: 30 days remained."}, boxes.Seen)
            Assert.True(frm.Visible)
            Install.ExitProgram(frm)
        End Using
    End Sub

End Class
