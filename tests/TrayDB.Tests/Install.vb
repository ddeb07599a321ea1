<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh install in a folder of its own: the ApplicationData folder with the empty TrayDB.cfg and
''' TrayDB.sys that the installer leaves, and the program's folder where the build put it.
''' </summary>
Public Module Install

    Public ReadOnly ProgramFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../TrayDB/src/bin/Debug/net48/"))

    Public Function Fresh() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath, "traydb-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        File.WriteAllText(Path.Combine(sDir, "TrayDB.cfg"), "")
        File.WriteAllText(Path.Combine(sDir, "TrayDB.sys"), "")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sDir)
        TrayDB.sAppPath = ProgramFolder
        ' A new process starts with no licence fields set.
        TrayDB.dtFirstRunDate = Nothing : TrayDB.sMachineID = Nothing : TrayDB.bRegistered = False
        ' Nor the grid settings of an earlier query, which a new query (Save As) does not all clear.
        TrayDB.nPageSize = 0 : TrayDB.nColRecTitleFld = 0 : TrayDB.nColToolTipFld = 0 : TrayDB.nAutoFieldColumnNum = 0 : TrayDB.nDefaultImageColumnNum = 0
        TrayDB.bGotoLastRecAutomatically = False : TrayDB.nGridRowHeight = 0 : TrayDB.nRow = 0 : TrayDB.bGoToLastRow = False
        TrayDB.sImageFlds = Nothing : TrayDB.sImageFields = Nothing : TrayDB.sImagePath = Nothing : TrayDB.sMemoFlds = Nothing : TrayDB.sMemoFields = Nothing
        TrayDB.sNoDupValFlds = Nothing : TrayDB.sAutoCompleteFlds = Nothing : TrayDB.sColNames = Nothing : TrayDB.sColumnNames = Nothing
        TrayDB.sAttachFlds = Nothing : TrayDB.sAttachmentFields = Nothing : ReDim TrayDB.sColumnAprc(0)
        TrayDB.sAttachmentEXE = Enumerable.Repeat("", 256).ToArray : TrayDB.sAttachmentPath = Enumerable.Repeat("", 256).ToArray
        Return sDir
    End Function

    ''' <summary>Starts the main window as the program does, answering its boxes.</summary>
    Public Function Start(ByVal answers As Answers) As TrayDB.frmMain
        Dim frm As New TrayDB.frmMain
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Leaves the program through File > Exit, which saves its settings.</summary>
    Public Sub ExitProgram(ByVal frm As TrayDB.frmMain)
        frm.ExitToolStripMenuItem.PerformClick()
        frm.Dispose()
    End Sub

End Module
