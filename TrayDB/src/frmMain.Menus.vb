' Builds SQL filter conditions from the main form's controls and carries out its menu commands for
' help, registration, settings, backups and connection changes. btnAddCriteria_Click turns the
' chosen field, comparison and value into a bracketed condition and appends it to
' txtCurrentFilter, joined by the chosen AND/OR. For lookup fields, ForeignFieldLookup first fills
' cboSelectFilter with ID/text pairs read over olecn. Saved queries are .sql files in the
' ApplicationData folder, whose lines are copied or rewritten in place. Settings toggled here are
' stored in hshAppSettings, and several commands finish with ReStart, which launches a fresh copy
' of the program and ends this one.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Management
Imports ZALDEMEX_ClassLibrary
Imports Microsoft.Win32
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one condition and adds it to the filter text. The column comes from cboField, and the
    ''' value comes from the text box or from the lookup combo, depending on which one
    ''' ForeignFieldLookup left visible.
    ''' </summary>
    Private Sub btnAddCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCriteria.Click
        Dim sFilter, sCriteria As String
        Dim sFld As String = CStr(cboField.Items(cboField.SelectedIndex))

        'for a lookup field
        If sFld.IndexOf("->") > 0 Then       'sFld = UDT.LIBRARY_ID->Library.LIBRARY_ID{Library.LIBRARY_NAME}
            ' For a lookup entry, only the text before "->" is used as the column. The cut stops
            ' one character before the arrow.
            sCriteria = "[" & sFld.Substring(0, sFld.IndexOf("->") - 1) & "]"      'UDT.LIBRARY_ID
        Else
            sCriteria = "[" & sFld & "]"
        End If

        'get filter criteria value
        If txtSelectFilter.Visible = True Then
            sFilter = txtSelectFilter.Text
            ' Doubles each single quote so the typed value can sit inside a quoted SQL literal.
            ' For example, O'Brien becomes O''Brien.
            sFilter = sFilter.Replace("'", "''")
        Else
            ' A lookup that found no rows leaves nothing to pick.
            If cboSelectFilter.SelectedIndex = -1 Then MessageBox.Show("Please select a value!", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) : Exit Sub
            ' Lookup values are taken from the itemdata member of the chosen item.
            ' ForeignFieldLookup creates these items from the text column and the ID column.
            sFilter = cboSelectFilter.Items(cboSelectFilter.SelectedIndex).itemdata
        End If

        ' Maps cboConditional positions to operators. Positions 0 and 4 give "=", 1 gives
        ' starts-with, 2 ends-with, 3 contains, 5 "<>", 6 to 9 ">", ">=", "<", "<=", and 10 gives
        ' IS NULL. Any other index, including -1, adds no operator and leaves only "[field]".
        Select Case cboConditional.SelectedIndex
            Case 0, 4
                ' hshDataType is keyed by the full cboField entry. Type codes "129", "130" and
                ' "135" get the value wrapped in quotes, and every other code inserts it bare. For
                ' example, field Qty, value 5 and position 6 give "[Qty] > 5".
                Select Case hshDataType(sFld)
                    Case "129", "130", "135" : sCriteria += " = '" & sFilter.ToString & "'"
                    Case Else : sCriteria += " = " & sFilter.ToString
                End Select
            Case 1
                ' The '%' wildcard sits after the value, so "ab" at position 1 gives "[Name] LIKE
                ' 'ab%'". Positions 2 and 3 move it before the value or put it on both sides.
                sCriteria += " LIKE '" & sFilter.ToString & "%'"
            Case 2
                sCriteria += " LIKE '%" & sFilter.ToString & "'"
            Case 3
                sCriteria += " LIKE '%" & sFilter.ToString & "%'"
            Case 5
                Select Case hshDataType(sFld)
                    Case "129", "130", "135" : sCriteria += " <> '" & sFilter.ToString & "'"
                    Case Else : sCriteria += " <> " & sFilter.ToString
                End Select
            Case 6
                Select Case hshDataType(sFld)
                    Case "129", "130", "135" : sCriteria += " > '" & sFilter.ToString & "'"
                    Case Else : sCriteria += " > " & sFilter.ToString
                End Select
            Case 7
                Select Case hshDataType(sFld)
                    Case "129", "130", "135" : sCriteria += " >= '" & sFilter.ToString & "'"
                    Case Else : sCriteria += " >= " & sFilter.ToString
                End Select
            Case 8
                Select Case hshDataType(sFld)
                    Case "129", "130", "135" : sCriteria += " < '" & sFilter.ToString & "'"
                    Case Else : sCriteria += " < " & sFilter.ToString
                End Select
            Case 9
                Select Case hshDataType(sFld)
                    Case "129", "130", "135" : sCriteria += " <= '" & sFilter.ToString & "'"
                    Case Else : sCriteria += " <= " & sFilter.ToString
                End Select
            Case 10
                ' IS NULL ignores the filter value entirely, though the value is still read above.
                sCriteria += " IS NULL "
        End Select

        ' The first condition becomes the whole filter. Later ones need an AND/OR choice, or they
        ' are dropped after the warning. For example, "[A] = 1" followed by OR and "[B] IS NULL "
        ' gives "[A] = 1 OR [B] IS NULL ".
        If txtCurrentFilter.Text = "" Then              'start of the selection criteria
            txtCurrentFilter.Text = sCriteria
        Else
            If cboAndOr.SelectedIndex = -1 Then
                MessageBox.Show("Please select AND or OR!", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                txtCurrentFilter.Text &= " " & cboAndOr.Items(cboAndOr.SelectedIndex) & " " & sCriteria
            End If
        End If
    End Sub

    Private Sub btnClearFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearFilter.Click
        txtCurrentFilter.Clear()
    End Sub

    Private Sub mnuAutoLoadLastQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ctmnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmnuAbout.Click
        About()
    End Sub

    Private Sub mnuContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Opens the help file through the shell with winhlp32. sAppPath is joined directly to the file
    ''' name, so it has to end with a path separator.
    ''' </summary>
    Private Sub Contents()
        Dim myProcess As New System.Diagnostics.Process
        With myProcess.StartInfo
            'must set help.UseShellExecute to true when opening html doc
            .UseShellExecute = True
            .FileName = "winhlp32.exe"
            .Arguments = sAppPath & "TrayDB.hlp"
        End With
        ' WaitForExit blocks the form's thread until the help viewer closes.
        If myProcess.Start Then myProcess.WaitForExit()
    End Sub

    Private Sub mnuPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' An empty URL does nothing. The shell's default handler is tried first, then IEXPLORE.EXE,
    ''' and a message appears only if both attempts throw.
    ''' </summary>
    Private Sub LaunchWebBrowser(ByVal sURL As String)
        If sURL = "" Then Exit Sub
        Dim bErr As Boolean = False
        'Try to open the default browser first
        Try
            Process.Start(sURL)
        Catch ex As Exception
            bErr = True
        End Try
        'Open with MS IE next
        If bErr Then
            Try
                Process.Start("IEXPLORE.EXE", sURL)
            Catch ex As Exception
                MessageBox.Show("Default web browser is not set or Internet Explorer is not installed on this computer.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End Try
        End If
    End Sub

    Private Sub ctmnuContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmnuContents.Click
        Contents()
    End Sub

    Private Sub ctmnuPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmnuPurchase.Click
        LaunchWebBrowser("www.vendor.example/traydb.html")
    End Sub

    ''' <summary>
    ''' An empty answer, which is also what Cancel returns, changes nothing. The name is added only
    ''' if it isn't already listed, then selected, so that btnAdd's save runs against the new name.
    ''' That order matters: clicking before selecting would save under the previous query.
    ''' </summary>
    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Dim sNewName As String
        sNewName = InputBox("New query name?", "SAVE QUERY AS...", lstQueries.Text)
        If sNewName <> "" Then          'create new file
            If Not lstQueries.Items.Contains(sNewName) Then
                lstQueries.Items.Add(sNewName)
            End If
            lstQueries.SelectedIndex = lstQueries.Items.IndexOf(sNewName)
            btnAdd.PerformClick()       'save the query
            ' Refreshes the count label after a possible new entry.
            lblQueries.Text = "QUERIES (" & lstQueries.Items.Count.ToString() & ")"

            'initialize datagrid settings
            nPageSize = 5                   'default page size
            ' Resets the grid options kept in form fields and hshAppSettings to their defaults, so
            ' the new query starts clean.
            nColRecTitleFld = 0             'column title field
            nAutoFieldColumnNum = 0         'no AddNewRow field
            nDefaultImageColumnNum = 0
            nColToolTipFld = 0
            sAutoCompleteFlds = Nothing
            sMemoFlds = Nothing
            sImagePath = Nothing
            sImageFlds = Nothing
            sMemoFlds = Nothing
            sNoDupValFlds = Nothing
            bGotoLastRecAutomatically = False
            hshAppSettings.Item("DataGrid_AutoFillCurrentDate") = False
            hshAppSettings.Item("DataGrid_HideSortField") = False
            hshAppSettings.Item("DataGrid_AutoSizePreviewImage") = True
            hshAppSettings.Item("DataGrid_AllowMultiplePreviewImages") = False

            'clear all user-defined formulas
            Dim i As Integer
            ' Clears sColumnAprc only for indexes 0 to the number of selected fields minus one.
            For i = 0 To lstSelectedFields.Items.Count - 1
                sColumnAprc(i) = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' The list is hidden and the loading label shown while bLoadQuery runs. The clicked index is
    ''' kept in nCurrentIndex and applied again afterwards, so the clicked query stays selected.
    ''' </summary>
    Private Sub lstQueries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstQueries.Click
        lstQueries.Visible = False
        lblLoadingQuery.Visible = True
        nCurrentIndex = lstQueries.SelectedIndex        'user click
        lstQueries.SelectedIndex = nCurrentIndex
        ' bNoIdxChange stays True for the whole load, so a click arriving during loading skips
        ' bLoadQuery but still restores the selection and visibility.
        If Not bNoIdxChange Then                        'continue only if not locked
            bNoIdxChange = True                         'this line caused many headaches!!! see bNoIdxChange in Declarations region
            bLoadQuery()
            bNoIdxChange = False                        'ok to change index after loading query
        End If
        lstQueries.SelectedIndex = nCurrentIndex
        lblLoadingQuery.Visible = False
        lstQueries.Visible = True
        bSaveGrid = True
    End Sub

    Private Sub cboField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField.SelectedIndexChanged
        ' While bClick is False, changing the field does not refresh the lookup list.
        If Not bClick Then Exit Sub     'for returning from a btnAddCriteria_click
        ForeignFieldLookup()
    End Sub

    ''' <summary>
    ''' With no field selected, does nothing. For an entry containing "-&gt;", it switches the value
    ''' input to cboSelectFilter and fills it. Otherwise it shows the free-text box instead.
    ''' </summary>
    Private Sub ForeignFieldLookup()
        If cboField.SelectedIndex < 0 Then Exit Sub

        'for a lookup field
        Dim sFld As String
        sFld = cboField.Items(cboField.SelectedIndex)
        If sFld.IndexOf("->") > 0 Then       'sFld = UDT.LIBRARY_ID->Library.LIBRARY_ID{Library.LIBRARY_NAME}
            ' Lookup fields are forced to position 4, which means equality, because the combo
            ' supplies exact IDs.
            cboConditional.SelectedIndex = 4
            cboSelectFilter.Visible = True : txtSelectFilter.Visible = False

            Dim sIDFld, sRefTbl, sRefFld, sSQL, sNewItemID, sNewItemText As String, oDS As DataSet, nStartOfStr, nEndOfStr As Integer
            Dim oDA As OleDb.OleDbDataAdapter

            ' The entry is parsed by character positions. The table name lies between the first
            ' '[' and the first ']', the referenced field between the first and last '.', and the
            ' displayed field between '{' and '}'.
            sIDFld = sFld.Substring(0, sFld.IndexOf("->") - 1)        'UDT.LIBRARY_ID

            nStartOfStr = sFld.IndexOf("[") : nEndOfStr = sFld.IndexOf("]")
            sRefTbl = sFld.Substring(nStartOfStr + 1, nEndOfStr - nStartOfStr - 1)      'Library
            nStartOfStr = sFld.IndexOf(".") : nEndOfStr = sFld.LastIndexOf(".")
            sRefFld = sFld.Substring(nStartOfStr + 1, nEndOfStr - nStartOfStr - 1)      'LIBRARY_ID
            nStartOfStr = sFld.IndexOf("{") : nEndOfStr = sFld.IndexOf("}")
            '--------get the dictionary value to be displayed in the drop down combo box
            Dim sDictFld As String
            sDictFld = sFld.Substring(nStartOfStr + 1, nEndOfStr - nStartOfStr - 1)     'LIBRARY_NAME

            oDA = New OleDb.OleDbDataAdapter
            oDS = New DataSet

            ' The inner join keeps only referenced rows whose IDs actually occur in sPrimaryTable.
            ' GROUP BY collapses repeated ID/text pairs into one, and ORDER BY sorts the list by
            ' display text.
            sSQL = "SELECT [" & sRefTbl & "].[" & sRefFld & "], [" & sRefTbl & "].[" & sDictFld & "] "
            sSQL &= "FROM [" & sPrimaryTable & "] INNER JOIN [" & sRefTbl & "] ON [" & sPrimaryTable & "].[" & sIDFld & "] = [" & sRefTbl & "].[" & sRefFld & "] "
            sSQL &= "GROUP BY [" & sRefTbl & "].[" & sRefFld & "], [" & sRefTbl & "].[" & sDictFld & "] "
            sSQL &= "ORDER BY [" & sRefTbl & "].[" & sDictFld & "]"

            oDA.SelectCommand = New OleDb.OleDbCommand(sSQL, olecn)
            Try
                oDA.Fill(oDS)
                oDA.Dispose()
                ' Items are cleared only after Fill succeeds, so if the query throws, the earlier
                ' items stay in the combo.
                cboSelectFilter.Items.Clear()
                For i As Integer = 0 To oDS.Tables(0).Rows.Count - 1
                    ' A null display value or a null ID becomes an empty string before the item is
                    ' added.
                    If IsDBNull(oDS.Tables(0).Rows(i).Item(1)) Then
                        sNewItemText = ""
                    Else
                        sNewItemText = oDS.Tables(0).Rows(i).Item(1)
                    End If
                    If IsDBNull(oDS.Tables(0).Rows(i).Item(0)) Then
                        sNewItemID = ""
                    Else
                        sNewItemID = oDS.Tables(0).Rows(i).Item(0)
                    End If
                    cboSelectFilter.Items.Add(New ZALDEMEX_Libary(sNewItemText, sNewItemID))
                Next
                ' Preselects the first row. With no rows, SelectedIndex stays -1, and
                ' btnAddCriteria_Click then asks for a value.
                If oDS.Tables(0).Rows.Count > 0 Then
                    cboSelectFilter.SelectedIndex = 0
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ERROR (ForeignFieldLookup)", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End Try
        Else
            cboSelectFilter.Visible = False : txtSelectFilter.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' sKeyPress builds up the typed prefix across key presses, and Backspace removes its last
    ''' character. The first item that starts with the prefix, ignoring case, is selected, and its
    ''' remaining text is highlighted. For example, with items "Orders" and "Owners", typing "o"
    ''' then "w" selects Owners and highlights "ners".
    ''' </summary>
    Private Sub cboTables_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboTables.KeyPress
        'Auto complete a table name in the box given the supplied keystroke
        If e.KeyChar = ControlChars.Back And (sKeyPress Is Nothing Or sKeyPress = "") Then Exit Sub        'BACKSPACE
        If e.KeyChar = ControlChars.Back Then                  'user presses a BACKSPACE
            sKeyPress = sKeyPress.Remove(sKeyPress.Length - 1, 1)
        Else                                        'user presses a char
            sKeyPress &= e.KeyChar
        End If
        Dim i As Integer
        For i = 0 To cboTables.Items.Count - 1
            If cboTables.Items.Item(i).tolower.StartsWith(sKeyPress.ToLower) Then
                cboTables.SelectedIndex = i
                cboTables.SelectionStart = sKeyPress.Length
                cboTables.SelectionLength = cboTables.Text.Length - cboTables.SelectionStart
                ' Marks the key as handled only when a match is found. With no match, the combo
                ' processes the key normally, but the character stays in sKeyPress.
                e.Handled = True
                Exit Sub
            End If
        Next
    End Sub

    Private Sub mnuBackupAllQueries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub mnuRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Shows the Register dialog modally, then reads bCancelflag and sRegistrationID after it
    ''' closes. The program restarts only when the dialog was not cancelled and an ID is present.
    ''' </summary>
    Private Sub EnterRegistrationID()
        Dim frmRegister As New Register
        frmRegister.ShowDialog()
        If Not bCancelflag AndAlso sRegistrationID <> "" Then     'user entered a valid registration ID
            MsgBox("Thank you for registering " & sProgramName, MsgBoxStyle.Information, "Registration Complete")
            ReStart()
        End If
    End Sub

    Private Sub mnuAutoLoadLastQueryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoLoadLastQueryToolStripMenuItem.Click
        ' The new check state is both shown on the menu and stored under "Main_AutoLoadLastQuery".
        mnuAutoLoadLastQueryToolStripMenuItem.Checked = Not mnuAutoLoadLastQueryToolStripMenuItem.Checked
        hshAppSettings("Main_AutoLoadLastQuery") = mnuAutoLoadLastQueryToolStripMenuItem.Checked
    End Sub

    Private Sub mnuBackupAllQueriesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBackupAllQueriesToolStripMenuItem.Click
        FolderBrowserDialog1.Description = "Select Queries Backup Folder"
        ' The dialog opens at the last backup folder. A backslash is added to the chosen path
        ' before it is stored, so file names can be joined to it directly.
        FolderBrowserDialog1.SelectedPath = hshAppSettings("Main_BackupQueriesPath")
        Dim dlgRes As DialogResult = FolderBrowserDialog1.ShowDialog()
        If dlgRes = DialogResult.OK Then
            sBackupQueriesPath = FolderBrowserDialog1.SelectedPath & "\"
            hshAppSettings("Main_BackupQueriesPath") = sBackupQueriesPath

            'save the query into sfq
            Dim sDestFq, sFQ As String
            Try
                ' Copies each listed query's .sql file from ApplicationData to the backup folder,
                ' overwriting files of the same name. The first failure stops the loop, and files
                ' copied before it remain.
                For i As Integer = 0 To lstQueries.Items.Count - 1
                    sFQ = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & lstQueries.Items.Item(i) & ".sql"
                    sDestFq = sBackupQueriesPath & lstQueries.Items(i) & ".sql"
                    File.Copy(sFQ, sDestFq, True)
                Next
                MessageBox.Show("Done!", "QUERIES BACKUP", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ERROR! (SaveQuery)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub mnuPreviewSQLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreviewSQLToolStripMenuItem.Click
        ' PerformClick runs btnQuery's handler synchronously, so bPreviewSQL is True for that
        ' whole run and False again straight afterwards.
        bPreviewSQL = True
        btnQuery.PerformClick()
        bPreviewSQL = False
    End Sub

    Private Sub mnuCompactAccess200020022003MDBToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCompactAccess200020022003MDBToolStripMenuItem.Click
        ' The check state is mirrored in three places: the menu, hshAppSettings and
        ' bAutoCompactMDB.
        mnuCompactAccess200020022003MDBToolStripMenuItem.Checked = Not mnuCompactAccess200020022003MDBToolStripMenuItem.Checked
        hshAppSettings("Main_CompactMDB") = mnuCompactAccess200020022003MDBToolStripMenuItem.Checked
        bAutoCompactMDB = mnuCompactAccess200020022003MDBToolStripMenuItem.Checked
        If mnuCompactAccess200020022003MDBToolStripMenuItem.Checked Then
            MessageBox.Show("Compacting version of Access MDB earlier than 2000 will damage the MDB!", "WARNING!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub mnuContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContentsToolStripMenuItem.Click
        Contents()
    End Sub

    Private Sub mnuPurchaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPurchaseToolStripMenuItem.Click
        LaunchWebBrowser("www.vendor.example/traydb.html")
    End Sub

    Private Sub mnuRegisterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegisterToolStripMenuItem.Click, ctmnuRegister.Click
        EnterRegistrationID()
    End Sub

    Private Sub mnuAboutTrayDBToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAboutTrayDBToolStripMenuItem.Click
        About()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' TRUECLOSED is set first, so it is already True when Close raises the form's closing
        ' events.
        TRUECLOSED = True
        Me.Close()
    End Sub

    Private Sub mnuChangeServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeServer.Click
        Dim sResponse As Object, sDirFQ, sLine As String, Res As Integer, di As DirectoryInfo, arrFi() As FileInfo, aList As ArrayList, FsrFs As StreamReader, swFs As StreamWriter

        sResponse = "All query files containing SQL Server connection will be modified using" & vbCrLf & vbCrLf & "SERVER=" & cboServer.Text & vbCrLf & "DATABASE=" & txtDB.Text & _
                          vbCrLf & "USER NAME=" & txtUserName.Text & vbCrLf & "PASSWORD=" & txtPassword.Text
        ' The confirmation shows the exact values that will be written. Choosing No leaves every
        ' file untouched.
        Res = MessageBox.Show(sResponse, "WARNING!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If Res = DialogResult.No Then Exit Sub

        'go to the sql query path and get all sql query files
        di = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
        aList = New ArrayList
        arrFi = di.GetFiles("*.sql")
        For Each fi As FileInfo In arrFi
            sDirFQ = di.FullName & "\" & fi.Name
            fs = New FileStream(sDirFQ, FileMode.Open)
            FsrFs = New StreamReader(fs)
            sLine = FsrFs.ReadLine
            aList.Clear()
            Do While Not sLine Is Nothing
                aList.Add(sLine)
                sLine = FsrFs.ReadLine
            Loop
            fs.Close() : fs = Nothing
            If aList(5) <> "2" Then         'SQL Server, modify the password, user name, server, and db ref
                aList(6) = cboServer.Text
                aList(7) = txtDB.Text
                aList(8) = txtUserName.Text
                ' The password line stores the value returned by sProtectPassword, not the text as
                ' typed.
                aList(9) = sProtectPassword(txtPassword.Text)
                swFs = File.CreateText(sDirFQ)
                For i As Integer = 0 To aList.Count - 1
                    swFs.WriteLine(aList(i))
                Next
                swFs.Close() : swFs = Nothing
            End If
        Next
        ReStart()
    End Sub

    ''' <summary>
    ''' Works like mnuChangeServer_Click but for the selected query only. It also writes
    ''' cboJetEngines.SelectedIndex into index 5, and it restarts only if the file was actually
    ''' rewritten.
    ''' </summary>
    Private Sub mnuChangeServerFor1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChangeServerFor1.Click
        If lstQueries.SelectedIndex = -1 Then MessageBox.Show("Please select a query to change", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) : Exit Sub

        Dim sResponse As Object, sDirFQ, sLine As String, Res As Integer, di As DirectoryInfo, aList As ArrayList, FsrFs As StreamReader, swFs As StreamWriter
        sResponse = "SQL Server connection for query file " + Chr(34) + lstQueries.Items(lstQueries.SelectedIndex) + Chr(34) + " will be modified using" + vbCrLf + vbCrLf + "SERVER=" + cboServer.Text + vbCrLf + "DATABASE=" + txtDB.Text + _
                          vbCrLf + "USER NAME=" + txtUserName.Text + vbCrLf + "PASSWORD=" + txtPassword.Text
        Res = MessageBox.Show(sResponse, "WARNING!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If Res = DialogResult.No Then Exit Sub

        'go to the sql query path and get all sql query files
        di = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData))
        aList = New ArrayList
        sDirFQ = di.FullName + "\" + lstQueries.Items(lstQueries.SelectedIndex) + ".sql"
        ' A listed query whose file is missing is reported and left alone.
        If Not File.Exists(sDirFQ) Then MessageBox.Show("""" & sDirFQ & """ does not exist", "ERROR", MessageBoxButtons.OK) : Exit Sub

        fs = New FileStream(sDirFQ, FileMode.Open)
        FsrFs = New StreamReader(fs)
        sLine = FsrFs.ReadLine
        aList.Clear()
        Do While Not sLine Is Nothing
            aList.Add(sLine)
            sLine = FsrFs.ReadLine
        Loop
        fs.Close() : fs = Nothing
        If aList(5) <> "2" Then         'SQL Server, modify the password, user name, server, and db ref
            aList(5) = cboJetEngines.SelectedIndex
            aList(6) = cboServer.Text
            aList(7) = txtDB.Text
            aList(8) = txtUserName.Text
            aList(9) = sProtectPassword(txtPassword.Text)
            swFs = File.CreateText(sDirFQ)
            For i As Integer = 0 To aList.Count - 1
                swFs.WriteLine(aList(i))
            Next
            swFs.Close() : swFs = Nothing

            ReStart()
        Else
            MessageBox.Show("This query does not have a SQL Server connection!", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' The program path is built from the startup folder and the running module's file name, and a
    ''' new process is started from it. End then stops this process at once, without raising the
    ''' form's closing events.
    ''' </summary>
    Private Sub ReStart()
        Dim sAppName As String = Diagnostics.Process.GetCurrentProcess.MainModule.ModuleName
        Dim sAppFq As String = Application.StartupPath & Path.DirectorySeparatorChar & sAppName
        Process.Start(sAppFq)
        End
    End Sub

    Private Sub lstSelectedFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSelectedFields.SelectedIndexChanged

    End Sub

    Private Sub lstQueries_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstQueries.SelectedIndexChanged

    End Sub

    Private Sub lstAvailableFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAvailableFields.SelectedIndexChanged

    End Sub

End Class
