''' <summary>
''' Exercises the program's licence checks: trial day counting, refusals for missing, expired or
''' foreign-machine records, the Register and About dialogs, the single-copy guard, and the Help and
''' Purchase actions. Trial writes a trial record through the program's own SaveRegInfo with a
''' back-dated first run and a chosen machine ID, and marks first run as done. In-process tests
''' start frmMain with Install.Start and an Answers object: Seen collects box texts and Handler
''' takes over chosen forms. Tests where the program ends itself run it as a separate process
''' through Program, finding its windows by title pattern and clicking at points scaled to each
''' window's size.
''' </summary>
Public Class LicenceTests

    ''' <summary>A trial record written by the program's own SaveRegInfo, first run nDaysAgo days ago.</summary>
    Private Shared Function Trial(ByVal nDaysAgo As Integer, ByVal sMachine As String) As String
        ' Each trial starts from a fresh install folder, so no record left by an earlier test can
        ' be read, and the record file is placed inside it.
        Dim sDir As String = Install.Fresh()
        TrayDB.sRegFile = Path.Combine(sDir, "TrayDB.sys")
        ' Back-dating the first run drives the days-left count against the 30-day trial these
        ' tests expect: 10 days ago leaves 20, 5 leaves 25, and 40 is past the end.
        TrayDB.dtFirstRunDate = Date.Today.AddDays(-nDaysAgo)
        ' A value other than sGetMachineID makes the record belong to another machine, which gives
        ' ERROR #2 in ExpiredTrialOrOtherMachineShowRegisterAndEnd.
        TrayDB.sMachineID = sMachine
        TrayDB.sProgramName = "Tray DB" : TrayDB.sVersion = "2.2"
        TrayDB.sCustomerName = "Pat Sample" : TrayDB.sLicenseNumber = "TDB-XXXXX"
        ' SaveRegInfo writes from the shared fields, so every field above must be set before this
        ' call.
        TrayDB.SaveRegInfo()
        ' With first run marked done, the next start counts trial days instead of taking the
        ' fresh-install path seen in StartTests.
        File.WriteAllText(Path.Combine(sDir, "TrayDB.cfg"), "FirstRun=No" & vbLf)
        Return sDir
    End Function

    ''' <summary>
    ''' Runs the built executable in its own process, with sConfigHome as the folder it reads, so a
    ''' program that ends itself does not end the test host.
    ''' </summary>
    Friend Shared Function Program(ByVal sConfigHome As String) As Child
        Return New Child(Install.ProgramFolder & "TrayDB", Install.ProgramFolder & "TrayDB.exe", "", sConfigHome)
    End Function

    <Fact>
    Public Sub MissingFilesEndProgram()
        ' A new empty folder holds neither the record nor the config.
        Dim sDir As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        Using p As Child = Program(sDir)
            ' The title is matched as a regular expression, so each dot matches any single
            ' character.
            Dim w As String = Child.Window("UNAUTHORIZED USAGE! .ERROR #1.")
            Dim sz As Drawing.Size = Child.Size(w)
            ' The box's OK button sits centred near its bottom edge.
            Child.Click(w, sz.Width \ 2, sz.Height - 20)
            ' Dismissing the error must end the process within the wait given.
            Assert.True(p.Ended(10))
        End Using
    End Sub

    <Fact>
    Public Sub LaterStartsCountDaysLeft()
        Trial(10, TrayDB.sGetMachineID)
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            ' Only the days-left box appears: 30 days less the 10 already used leaves 20.
            Assert.Equal({"Tray DB 2.2: 20 days remained."}, boxes.Seen)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub RegisterRefusesMissingOrInvalidIDs()
        ' sDir is kept to compare the record's first line with the Evaluation ID the dialog shows.
        Dim sDir As String = Trial(5, TrayDB.sGetMachineID)
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            Dim sTitle As String = Nothing, sEvaluationID As String = Nothing
            ' The dialog is opened once with an empty ID and once with text that is not an ID, so
            ' both refusals are recorded.
            For Each sID As String In {"", "not a registration ID"}
                ' The handler claims only the Register form and returns False for anything else,
                ' which leaves message boxes to Answers.
                boxes.Handler = Function(f)
                                    If Not TypeOf f Is TrayDB.Register Then Return False
                                    Dim reg As TrayDB.Register = CType(f, TrayDB.Register)
                                    sTitle = reg.Text
                                    sEvaluationID = reg.txtEvaluationID.Text
                                    ' How To is clicked first so its instructions box lands in
                                    ' Seen as well.
                                    reg.btnHowTo.PerformClick()
                                    reg.txtRID.Text = sID
                                    reg.btnRegister.PerformClick()
                                    Return True
                                End Function
                frm.mnuRegisterToolStripMenuItem.PerformClick()
            Next
            boxes.Handler = Function(f)
                                If Not TypeOf f Is TrayDB.Register Then Return False
                                CType(f, TrayDB.Register).btnQuit.PerformClick()
                                Return True
                            End Function
            ' After both refusals, the tray's Register entry opens the dialog again and Quit
            ' closes it without registering.
            frm.ctmnuRegister.PerformClick()
            ' Five days into the 30-day trial leaves 25 in the title.
            Assert.Equal("[Tray DB 2.2]  Evaluation days remain: 25", sTitle)
            Assert.Equal(File.ReadAllLines(Path.Combine(sDir, "TrayDB.sys"))(0), sEvaluationID)
            Assert.Contains("ERROR: Missing Registration ID", boxes.Seen)
            Assert.Contains("WARNING: Invalid registration ID", boxes.Seen)
            Assert.Contains(boxes.Seen, Function(s) s.StartsWith("How To Register Tray DB: The registered version can be purchased from:"))
            ' Neither refused ID registered the copy.
            Assert.False(TrayDB.bRegistered)
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsProgramAndUnregistered()
        Install.Fresh()
        ' About reads BaseDirectory & "traydb.bmp"; the test host's BaseDirectory lacks the trailing
        ' separator that the program's own has, so the blank art is put where About looks.
        For Each sArt As String In {"traydb.bmp", "traydb.ico"}
            File.Copy(Install.ProgramFolder & sArt, AppDomain.CurrentDomain.BaseDirectory & sArt, True)
        Next
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            ' The two items sit in an Object array, so PerformClick is reached through CallByName.
            For Each item As Object In {frm.mnuAboutTrayDBToolStripMenuItem, frm.ctmnuAbout}
                Dim sInfo As String = Nothing, bLogo As Boolean
                boxes.Handler = Function(f)
                                    If Not TypeOf f Is TrayDB.frmAbout Then Return False
                                    Dim about As TrayDB.frmAbout = CType(f, TrayDB.frmAbout)
                                    sInfo = about.Text & "|" & about.lblInfo.Text
                                    ' Both the picture and the product icon must have loaded from
                                    ' the copied art.
                                    bLogo = about.picLogo.Image IsNot Nothing AndAlso about.ProductIcon IsNot Nothing
                                    about.Close()
                                    Return True
                                End Function
                CallByName(item, "PerformClick", CallType.Method)
                Assert.Equal("About Tray DB|Tray DB" & vbCrLf & "Version 2.2" & vbCrLf & vbCrLf & "Quick Access To Your Databases From The System Tray " & vbCrLf & vbCrLf & "Copyright © 1995-2006 Example Software Ltd." & vbCrLf & vbCrLf & "Unregistered", sInfo)
                Assert.True(bLogo)
            Next
            ' Loading the art must raise no warning box.
            Assert.Empty(boxes.Seen.Where(Function(s) s.StartsWith("WARNING")))
            Install.ExitProgram(frm)
        End Using
    End Sub

    <Fact>
    Public Sub ExpiredTrialOrOtherMachineShowRegisterAndEnd()
        ' Case one is 40 days back on this machine, past the trial; case two is 5 days back under
        ' a foreign machine ID. Each has its own first box title.
        For Each c As Tuple(Of Integer, String, String) In {Tuple.Create(40, TrayDB.sGetMachineID, "^EXPIRED EVALUATION VERSION!$"), Tuple.Create(5, "another machine", "^UNAUTHORIZED USAGE! .ERROR #2.$")}
            Using p As Child = Program(Trial(c.Item1, c.Item2))
                Dim w As String = Child.Window(c.Item3)
                Dim sz As Drawing.Size = Child.Size(w)
                Child.Click(w, sz.Width \ 2, sz.Height - 20)
                ' Dismissing the first box leads on to the Register form, found by its title.
                w = Child.Window("Evaluation days remain")
                ' The pause lets the form finish showing before it is measured and clicked.
                Threading.Thread.Sleep(2000)
                ' Cancel, placed as the form lays it out at 646 x 387 and scaled with the window.
                sz = Child.Size(w)
                ' At 646 x 387 this clicks (604, 357); at 1292 x 774 it clicks (1292*604\646,
                ' 774*357\387) = (1208, 714).
                Child.Click(w, sz.Width * 604 \ 646, sz.Height * 357 \ 387)
                Assert.True(p.Ended(10))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SecondCopySaysActiveAndEnds()
        Dim sDir As String = Trial(5, TrayDB.sGetMachineID)
        Using first As Child = Program(sDir)
            ' The first copy's opening box, titled with name and version, is dismissed, and its
            ' main window is awaited, so it is fully running before the second copy starts.
            Dim w As String = Child.Window("^Tray DB 2.2$")
            Dim sz As Drawing.Size = Child.Size(w)
            Child.Click(w, sz.Width \ 2, sz.Height - 20)
            Child.Window("^Tray DB v")
            Using second As Child = Program(sDir)
                ' The second copy finds the first running and shows a WARNING box.
                w = Child.Window("^WARNING$")
                sz = Child.Size(w)
                Child.Click(w, sz.Width \ 2, sz.Height - 20)
                Assert.True(second.Ended(10))
            End Using
            ' Ending the second copy must leave the first running.
            Assert.False(first.Proc.HasExited)
        End Using
    End Sub

    <Fact>
    Public Sub ContentsShowsTheHelpFile()
        Install.Fresh()
        ' As the start command does, the help viewer's stand-in is found on the path.
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        ' A stubs folder five levels above the program folder goes ahead of PATH, joined with a
        ' colon as on Unix.
        Environment.SetEnvironmentVariable("PATH", Path.GetFullPath(Install.ProgramFolder & "../../../../../stubs") & ":" & sPath)
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            For Each item As Object In {frm.mnuContentsToolStripMenuItem, frm.ctmnuContents}
                ' The menu waits for the viewer, so it is closed from the side once it shows.
                Dim closer As Task(Of String) = Task.Run(Function()
                                                             Dim w As String = Child.Window("/TrayDB.hlp$")
                                                             For Each c As KeyValuePair(Of Process, String) In Child.Commands.Where(Function(x) x.Value.StartsWith("xmessage"))
                                                                 c.Key.Kill()
                                                             Next
                                                             Return w
                                                         End Function)
                CallByName(item, "PerformClick", CallType.Method)
                ' A non-empty title shows the viewer opened the help file.
                Assert.NotEqual("", closer.Result)
            Next
            Install.ExitProgram(frm)
        End Using
        ' PATH is put back so later tests do not find the stubs first.
        Environment.SetEnvironmentVariable("PATH", sPath)
    End Sub

    <Fact>
    Public Sub PurchaseHandsThePageToABrowserOrSaysThereIsNone()
        Dim sDir As String = Install.Fresh()
        Using boxes As New Answers
            Dim frm As TrayDB.frmMain = Install.Start(boxes)
            ' Mono hands a bare address to no default browser, and no Internet Explorer is here.
            frm.mnuPurchaseToolStripMenuItem.PerformClick()
            Assert.Contains("ERROR: Default web browser is not set or Internet Explorer is not installed on this computer.", boxes.Seen)
            ' A browser under the name the program tries next gets the page from the tray's Purchase.
            Dim sPage As String = Child.Recorder(Path.Combine(sDir, "IEXPLORE.EXE"))
            Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
            ' sDir is ahead on PATH only for the tray click, then PATH is restored.
            Environment.SetEnvironmentVariable("PATH", sDir & ":" & sPath)
            frm.ctmnuPurchase.PerformClick()
            Environment.SetEnvironmentVariable("PATH", sPath)
            Assert.Equal("www.vendor.example/traydb.html", Child.Recorded(sPage))
            ' Only the first attempt failed, so the tray click reached the browser.
            Assert.Single(boxes.Seen.Where(Function(s) s.StartsWith("ERROR")))
            Install.ExitProgram(frm)
        End Using
    End Sub

End Class
