Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.data
Imports System.data.OleDb
Imports System.IO
Imports System.Configuration.ConfigurationSettings
Imports TrayDB.modGeneral
Imports TrayDB.modDynamicUC

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Load last query "

    Private Function bLoadQuery() As Boolean

        bClick = False

        If lstQueries.Items.Count = 0 Then
            MessageBox.Show("No query available!", "ERROR #1 (LoadQuery)", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Function
        ElseIf lstQueries.SelectedIndex < 0 Then
            ' No choice selected...
            Exit Function

        Else
            sQueryFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & lstQueries.Items(lstQueries.SelectedIndex) & ".sql"
        End If

        If File.Exists(sQueryFile) Then

            'If the file indexed from the listbox exists then open the file
            'here we are by-passing the try/catch if the process cannot
            'access a file. In which case, when it encounters this type
            'of error, it closes the file being accessed and opens it again
            Try
                fs = New FileStream(sQueryFile, FileMode.Open)

            Catch ex As Exception
                ' The retry matches on message text, so it only triggers when the framework
                ' message begins with this wording.
                If ex.Message.StartsWith("The process cannot access the file") Then
                    If Not fs Is Nothing Then fs.Close()
                    fs = New FileStream(sQueryFile, FileMode.Open)

                Else
                    MessageBox.Show(ex.Message, "ERROR #2 (LoadQuery)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Function

                End If
            End Try

            ' An empty file is rejected before any line is read.
            If fs.Length = 0 Then
                MessageBox.Show(sQueryFile, "EMPTY QUERY FILE! (bLoadQuery)", MessageBoxButtons.OK, MessageBoxIcon.Error)

                fs.Close()
                fs = Nothing

                Exit Function
            End If

            Dim sTmp As Object
            Dim a As Integer
            Dim n As Integer
            Dim sRead As StreamReader

            Try
                'Open a stream reader to the file
                sRead = New StreamReader(fs)

                'Each line is separated by CR line feed
                'Read each line whilst not the end of file
                sTmp = sRead.ReadLine()
                ' The file is read line by line in a fixed order; every line below must stay in
                ' the same position as when it was written. An empty line gives the default, e.g.
                ' 100 for left and top, 600 for width, 400 for height. Val returns 0 for
                ' non-numeric text.
                If sTmp = "" Then
                    nDataGridWindowsLeft = 100
                Else
                    nDataGridWindowsLeft = Val(sTmp)
                End If

                'Move to the next line
                sTmp = sRead.ReadLine()
                If sTmp = "" Then
                    nDataGridWindowsTop = 100
                Else
                    nDataGridWindowsTop = Val(sTmp)
                End If

                'Move to the next line
                sTmp = sRead.ReadLine()
                If sTmp = "" Then
                    nDataGridWindowsWidth = 600
                Else
                    nDataGridWindowsWidth = Val(sTmp)
                End If

                'Move to the next line
                sTmp = sRead.ReadLine()
                If sTmp = "" Then
                    nDataGridWindowsHeight = 400
                Else
                    nDataGridWindowsHeight = Val(sTmp)
                End If

                'Move to the next line
                sTmp = sRead.ReadLine()
                sColNames = sTmp
                sColumnNames = ParseLine(sColNames, ",")

                'Move to the next line
                hshAppSettings("Main_JetEngineIndex") = sRead.ReadLine()

                'Move to the next line
                sTmp = sRead.ReadLine()
                ' Server and database lines are always read to keep the line order, but only
                ' applied for engine indexes 0 and 1.
                If Val(hshAppSettings("Main_JetEngineIndex")) < 2 Then
                    If Not cboServer.Items.Contains(sTmp) Then cboServer.Items.Add(sTmp)
                    cboServer.SelectedIndex = cboServer.Items.IndexOf(sTmp)
                End If

                'Move to the next line
                sTmp = sRead.ReadLine()
                If Val(hshAppSettings("Main_JetEngineIndex")) < 2 Then
                    txtDB.Text = sTmp
                End If

                'Move to the next line
                sTmp = sRead.ReadLine()
                txtUserName.Text = sTmp

                'Move to the next line
                sTmp = sRead.ReadLine()
                txtPassword.Text = sUnprotectPassword(sTmp)

                'Move to the next line
                sTmp = sRead.ReadLine()
                sPrimaryTable = sTmp

                ' Select last JET engine
                cboJetEngines.SelectedIndex = Val(hshAppSettings("Main_JetEngineIndex"))

                sJetEngine = cboJetEngines.Items(cboJetEngines.SelectedIndex).itemdata

                SQLPanel()
                SelectConnectString()

                ' The connection must open before tables and fields are filled. On failure the
                ' stream is closed here, and Finally still runs on the way out.
                If Not bOpenDB(hshAppSettings("Main_DBFile")) Then
                    fs.Close()
                    fs = Nothing
                    If cboJetEngines.SelectedIndex < 2 Then
                        MessageBox.Show(sQueryFile, "ERROR #3 (bLoadQuery)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show(sQueryFile & vbCrLf & vbCrLf & hshAppSettings("Main_DBFile"), "ERROR #3 (bLoadQuery)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    Exit Function
                End If
                ' bOpenDB names the first table when the query's own is not in the database; the
                ' query's table is kept so that SelectedFields warns of it.
                sPrimaryTable = sTmp

                ' !!IMPORTANT!! Load cboTables with LAST table name used
                bClick = False
                ' Keep this order with bClick False. The table index is set without
                ' cboTables_SelectedIndexChanged clearing fields, then fields are loaded, then
                ' bClick is restored.
                SelectTableIndex()
                SelectedFields()
                PopulateFields()
                bClick = True

                'Move to the next line
                sTmp = sRead.ReadLine()
                lstSelectedFields.Items.Clear()
                ' This count line gives how many selected-field lines follow. Reusing sTmp inside
                ' the loop is harmless because a For loop evaluates its bounds once; a count of 0
                ' gives an empty array and no iterations.
                ReDim sColumnAprc(sTmp - 1)
                For a = 0 To sTmp - 1
                    'Get the number of list items
                    sTmp = sRead.ReadLine()

                    'Search for a delimiter (|) in the field name to indicate
                    'that the field is a concatenated field
                    n = sTmp.IndexOf("|")

                    'If delimiter found
                    If n > 0 Then
                        ' Get substring before delimeter, and add to listbox
                        'Add the first portion of the field to the list
                        lstSelectedFields.Items.Add(sTmp.substring(0, n))

                        ' Collect the alterations made to the fields
                        'Add the altered portion of the field to an array
                        sColumnAprc(a) = sTmp.substring(n + 1)
                    Else
                        'If normal field, add the field to the list
                        lstSelectedFields.Items.Add(sTmp)
                    End If
                Next

                'Move to the next line
                sTmp = sRead.ReadLine()
                nSearchIndex = Val(sTmp)    'Retrieve the search index

                'Move to the next line
                sTmp = sRead.ReadLine()
                nOperatorIndex = Val(sTmp)  'Retrieve the operator index

                'Move to the next line
                sTmp = sRead.ReadLine()
                nPageSize = Val(sTmp)    'Retrieve the number of records per page

                'Move to the next line
                sTmp = sRead.ReadLine()
                sImageFlds = sTmp
                sImageFields = ParseLine(sImageFlds, ",")

                'Move to the next line
                sTmp = sRead.ReadLine()
                nColRecTitleFld = Val(sTmp)

                'Move to the next line
                sTmp = sRead.ReadLine()
                nColToolTipFld = Val(sTmp)

                sTmp = sRead.ReadLine()
                nAutoFieldColumnNum = Val(sTmp)

                sTmp = sRead.ReadLine()
                nDefaultImageColumnNum = Val(sTmp)

                sTmp = sRead.ReadLine()
                ' Text is converted to Boolean; anything but True or False throws and is reported
                ' as ERROR #4.
                bGotoLastRecAutomatically = sTmp

                sTmp = sRead.ReadLine()
                sImagePath = sTmp

                'Move to the next line (EXE file paths for attachments)
                sTmp = sRead.ReadLine()
                sAttachmentEXE = ParseLine(sTmp, ",")
                ' Padded to 256 entries (0 to 255) however many paths the line held, so indexes up
                ' to 255 are valid.
                ReDim Preserve sAttachmentEXE(255)

                sTmp = sRead.ReadLine()
                sAttachFlds = sTmp
                sAttachmentFields = ParseLine(sAttachFlds, ",")


                'Move to the next line (Attachment path fields)
                sTmp = sRead.ReadLine()
                sAttachmentPath = ParseLine(sTmp, ",")
                ' Padded to 256 entries like sAttachmentEXE.
                ReDim Preserve sAttachmentPath(255)

                sTmp = sRead.ReadLine()
                sMemoFlds = sTmp
                sMemoFields = ParseLine(sMemoFlds, ",")

                sTmp = sRead.ReadLine()
                nGridRowHeight = Val(sTmp)
                ' Row height is never below 5, which also covers a missing or non-numeric line
                ' (Val gives 0).
                If nGridRowHeight < 5 Then nGridRowHeight = 5

                ' No Dup field saving
                sTmp = sRead.ReadLine()
                sNoDupValFlds = sTmp

                sTmp = sRead.ReadLine()
                sAutoCompleteFlds = sTmp

                'Load 'Use Filter' checkbox
                sTmp = sRead.ReadLine()
                chkUseFilter.Checked = sTmp
                bClick = False
                LoadFieldsToFilter()
                ' The five filter lines exist only when this checkbox line is True, so the file is
                ' one line shorter or five longer depending on it.
                If chkUseFilter.Checked Then
                    sTmp = sRead.ReadLine()
                    ' A stored field index beyond the current field list falls back to the first
                    ' field.
                    If Val(sTmp) >= cboField.Items.Count Then
                        cboField.SelectedIndex = 0
                    Else
                        cboField.SelectedIndex = Val(sTmp)
                    End If

                    sTmp = sRead.ReadLine()
                    cboConditional.SelectedIndex = Val(sTmp)

                    sTmp = sRead.ReadLine()
                    txtSelectFilter.Text = sTmp

                    sTmp = sRead.ReadLine()
                    cboAndOr.SelectedIndex = Val(sTmp)

                    sTmp = sRead.ReadLine()
                    txtCurrentFilter.Text = sTmp

                    pnlCriteria.Enabled = True

                Else
                    pnlCriteria.Enabled = False
                End If

                lblSelectedFields.Text = String.Format("Selected Fields ({0}) ->", lstSelectedFields.Items.Count)


                ' True only when every line was read; all exits above return False.
                bLoadQuery = True

                bClick = True

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ERROR #4 (LoadQuery)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                bLoadQuery = False

            Finally
                Try
                    fs.Close()
                    fs = Nothing
                Catch ex As Exception
                    ' Error 91 is expected when fs was already closed and set to Nothing by the
                    ' failed-open path, so only other closing errors are shown.
                    If Err.Number <> 91 Then
                        MessageBox.Show(ex.Message, "FILE CLOSING ERROR #5 (LoadQuery)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End Try

            End Try

        End If

    End Function

#End Region

#Region " LoadConfig "
    Private Sub LoadConfig()

        Try
            'Load configuration file
            hshAppSettings = CDSSLIB.LOADHASHFILE(sConfigFile)

            ' A failed load is reported through an "ERROR" key in the returned table.
            If hshAppSettings.Item("ERROR") IsNot Nothing Then
                MessageBox.Show(hshAppSettings.Item("ERROR"), "ERROR LOADING """ & sConfigFile & """", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR (LoadConfig)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region

#Region " SaveConfig "
    Private Sub SaveConfig()
        sT = CDSSLIB.SAVEHASHFILE(sConfigFile, hshAppSettings)

        ' A result starting with "1" signals failure; the rest of the text is the message.
        If sT.StartsWith(1) Then
            MessageBox.Show(sT.Substring(1), "ERROR SAVING """ & sConfigFile & """", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
#End Region

#Region " Populate database fields when a new table is selected "
    ' When a new table is selected...
    Private Sub cboTables_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTables.SelectedIndexChanged
        ' bClick is False while tables are filled by code, so loading a query does not clear its
        ' fields and filter.
        If Not bClick Then Exit Sub

        sColumnNames = Nothing
        sColNames = Nothing
        sPrimaryTable = CStr(cboTables.SelectedItem)

        PopulateFields()

        ' Clear fields and filters
        cboField.Items.Clear()
        lstSelectedFields.Items.Clear()
        txtCurrentFilter.Clear()

        'Uncheck filter checkbox
        chkUseFilter.Checked = False

        bClick = True


        ' Set bSaveGrid to false so that next time a table is added to a 
        ' datagrid, it will get all records, not those that satisfy the
        ' proc call, because this is a new table selection.
        bSaveGrid = False

    End Sub
#End Region

#Region " PopulateFields "
    Private Sub PopulateFields()
        Dim dSelectedTbl As DataTable
        Dim a As Integer

        Try

            'Extract fields
            dSelectedTbl = olecn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, cboTables.Items(cboTables.SelectedIndex), Nothing})
            lblFields.Text = String.Format("FIELDS ({0})", dSelectedTbl.Rows.Count)

            lstAvailableFields.Items.Clear()

            For a = 0 To dSelectedTbl.Rows.Count - 1
                'Add field name to listbox.
                lstAvailableFields.Items.Add(dSelectedTbl.Rows(a).Item("COLUMN_NAME").ToString)
                'Add data type to hashtable, hashed by field name. This holds the data type of each field so that it need not be searched for or parsed again.
                hshDataType.Item(dSelectedTbl.Rows(a).Item("COLUMN_NAME").ToString) = dSelectedTbl.Rows(a).Item("DATA_TYPE").ToString
            Next

            ' Get a table's PRIMARY field. GetPrimaryKey sets bClick to True, so its value is
            ' taken first.
            Dim bUserChange As Boolean = bClick
            GetPrimaryKey()

            ' The table index is stored only for user-driven changes, not while a query is being
            ' loaded.
            If bUserChange Then hshAppSettings.Item("Main_SelectedTableIndex") = cboTables.SelectedIndex

        Catch myErr As Exception
            MessageBox.Show(Err.Description, "ERROR (PopulateFields)", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        '******************************************************************************

        ' Retrieve information on the fields.
        Dim dt As DataTable
        Dim sColumnName As String = ""
        Dim olecmd As New OleDbCommand
        ' Create a SQL command to query information for every table based on olecn.
        'This is to gather information about each table's PRIMARY KEY field
        olecmd.Connection = olecn
        ' Any "]" in the name is doubled so it stays inside the brackets, e.g. a]b becomes [a]]b].
        olecmd.CommandText = "SELECT TOP 1 * FROM [" & Replace(sPrimaryTable, "]", "]]") & "]"

        ' Initialize the adapter and table object.
        Dim oleReader As OleDbDataReader = olecmd.ExecuteReader(CommandBehavior.KeyInfo)
        dt = oleReader.GetSchemaTable()

        ' Schema-table columns are visited in order and ColumnName comes first, so sColumnName is
        ' set before ColumnSize, IsUnique, IsKey and IsAutoIncrement for the same row.
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                Select Case dc.ColumnName
                    Case "ColumnName"
                        sColumnName = (dr(dc).ToString)

                    Case "ColumnSize"
                        'Add column size to hashtable. Hash using field name.
                        hshColumnSize.Item(sColumnName) = dr(dc)

                    Case "DataType"

                    Case "ColumnOrdinal"

                    Case "NumericPrecision"

                    Case "NumericScale"

                    Case "ProviderType"

                    Case "IsLong"

                    Case "AllowDBNull"

                    Case "IsReadOnly"

                    Case "IsRowVersion"

                    Case "IsUnique"

                        ' Add unique flag to hashtable
                        hshUniqueField.Item(sColumnName) = dr(dc)

                    Case "IsKey"

                        ' Add primary key to hashtable
                        hshKeyField.Item(sColumnName) = dr(dc)

                    Case "IsAutoIncrement"

                        ' Add AutoIncrement to hashtable
                        hshAutoIncrement.Item(sColumnName) = dr(dc)

                    Case "BaseSchemaName"

                    Case "BaseCatalogName"

                    Case "BaseTableName"

                    Case "BaseColumnName"

                End Select
            Next
        Next

        ' Close the DataReader and free the Command's resources.
        oleReader.Close()
        oleReader = Nothing
        olecmd.Dispose()
        olecmd = Nothing

    End Sub
#End Region

#Region " FindPrimaryKey "
    Private Sub GetPrimaryKey()
        bClick = False
        Dim q As Integer

        Try
            ' Get the PRIMARY field of the table selected.
            ' Select a PRIMARY COLUMN from first DataTale 
            If cboJetEngines.SelectedIndex < 2 Then
                ' Column 3 of the Primary_Keys schema is COLUMN_NAME. Only the first row is read,
                ' so a multi-column key yields just its first column. A table with no key keeps
                ' none, and the button is disabled, as for Access.
                Dim tblPrimaryKey As DataTable = olecn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Primary_Keys, New Object() {txtDB.Text, "dbo", cboTables.Items(cboTables.SelectedIndex)})
                sPrimaryKey = Nothing
                If tblPrimaryKey.Rows.Count > 0 Then sPrimaryKey = tblPrimaryKey.Rows(0).Item(3).ToString
                btnGetPrimaryKey.Enabled = sPrimaryKey IsNot Nothing

            Else

                Dim tblPrimaryKey As DataTable = olecn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Primary_Keys, New Object() {Nothing, Nothing, cboTables.Items(cboTables.SelectedIndex)})

                Try
                    ' Cleared first so a previous table's key is not kept when this table has
                    ' none.
                    sPrimaryKey = Nothing
                    sPrimaryKey = tblPrimaryKey.Rows(0).Item(3).ToString

                    btnGetPrimaryKey.Enabled = True

                Catch ex As Exception
                    ' Having no row means the table has no primary key; the button is disabled
                    ' only in that case.
                    If ex.Message.ToLower.StartsWith("there is no row at position 0") Then
                        ' No problem. No primary key field.
                        btnGetPrimaryKey.Enabled = False
                    Else
                        btnGetPrimaryKey.Enabled = True
                        MessageBox.Show(ex.Message, "ERROR (GetPrimaryKey #1)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End Try
            End If

            bClick = True

            lstAvailableFields.SelectedIndex = -1

            ' If a primary key field is found, then select that field in the listbox, otherwise ignore.
            For q = 0 To lstAvailableFields.Items.Count - 1
                ' No match leaves nothing selected, since SelectedIndex was reset to -1 above.
                If lstAvailableFields.Items(q) = sPrimaryKey Then
                    lstAvailableFields.SelectedIndex = q
                End If
            Next

        Catch ex As Exception

            If ex.Message.ToLower.StartsWith("there is no row at position 0") Then
                'This is not a reason to be alarmed.
            Else
                MessageBox.Show(ex.Message, "ERROR (GetPrimaryKey #2)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

    End Sub
#End Region

    Private Sub btnGetPrimaryKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetPrimaryKey.Click
        ' Get the PRIMARY field of the table selected.
        GetPrimaryKey()
    End Sub

#Region " Obtain Data Source Name and initiate the connection. "
    ' Get connection string and MDB file
    Private Sub btnSelectDSN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectDSN.Click
        Me.Cursor = Cursors.WaitCursor
        Text = "BUSY: Accessing database..."

        bLoadqueryFlag = False

        'If ODBC selected

        If cboJetEngines.SelectedIndex < 2 Then
            lstQueries.SelectedIndex = -1
            lstSelectedFields.Items.Clear()

            ' With an ODBC engine no file is passed. The handler stops early only when the open
            ' fails and bSuccess is also False.
            If Not bOpenDB(Nothing) Then
                If Not bSuccess Then
                    Me.Cursor = Cursors.Default
                    Text = sWindowTitle
                    Exit Sub
                End If
            Else
                PopulateFields()
            End If

        Else
            'If JET selected

            OpenFileDialog1.Filter = "Microsoft Access|*.MDB"
            ' The file dialog starts in the last folder recorded in the settings.
            OpenFileDialog1.InitialDirectory = hshAppSettings.Item("Main_DBFolder")

            'Open the dialog box and select the database to be opened
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

                If bOpenDB(OpenFileDialog1.FileName) Then
                    ' Folder and file are stored only after a successful open.
                    hshAppSettings.Item("Main_DBFolder") = Path.GetDirectoryName(OpenFileDialog1.FileName)
                    hshAppSettings.Item("Main_DBFile") = OpenFileDialog1.FileName

                    'Reset flags
                    bClick = False

                    'Populate tables and fields
                    Me.Cursor = Cursors.WaitCursor
                    Text = "BUSY: Accessing database..."

                    SelectTableIndex()
                    SelectedFields()
                    PopulateFields()

                    bClick = True


                    ' Set flag to true to indicate that an MDB file has been loaded 
                    ' to allow those procdure calls to be run, for example, Gather table backup.
                    bLoadqueryFlag = True
                    bSuccess = True

                Else
                    bSuccess = False
                End If
            End If
        End If

        Me.Cursor = Cursors.Default
        Text = sWindowTitle

    End Sub
#End Region

    Private Sub NotifyIcon1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDown

        ' Only the left button brings the window back.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Visible = True

        End If

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ctmnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctmnuExit.Click
        ' TRUECLOSED is set before Close() so it is already True while the form closes.
        TRUECLOSED = True
        Close()

    End Sub

End Class
