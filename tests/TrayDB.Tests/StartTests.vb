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
            Install.ExitProgram(frm)
        End Using
        Assert.NotEqual("", File.ReadAllText(Path.Combine(sDir, "TrayDB.sys")))

        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            Assert.Equal({"Tray DB 2.2: 30 days remained."}, boxes.Seen)
            Assert.True(frm.Visible)
            Install.ExitProgram(frm)
        End Using
    End Sub

End Class
