Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports LaMarvin.Windows.Forms.AutoComplete
Imports RustemSoft.DataGridColumns
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the chosen engine index in the shared settings table under "Main_JetEngineIndex",
    ''' rebuilds the connection string through SelectConnectString and then moves focus to the
    ''' server box.
    ''' </summary>
    Private Sub cboJetEngines_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboJetEngines.SelectedIndexChanged

        ' bClick works as a re-entry guard: other methods set it to False while they change
        ' controls in code, so changes made that way return here without touching settings.
        If Not bClick Then Exit Sub
        hshAppSettings("Main_JetEngineIndex") = cboJetEngines.SelectedIndex
        SelectConnectString()
        cboServer.Focus()

    End Sub

    ' // Add the highlighted available fields to the selected fields
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        ' Copies every highlighted available field to the end of the selected list, then refreshes
        ' the count label and clears the highlight.
        Dim I As Integer

        ' Added 03/16/2006 allowing for multi-selection of fields
        For I = 0 To lstAvailableFields.SelectedItems.Count - 1
            ' Contains stops duplicates. For example, highlighting A and B when A is already
            ' selected adds only B.
            If Not lstSelectedFields.Items.Contains(lstAvailableFields.SelectedItems(I)) Then
                lstSelectedFields.Items.Add(lstAvailableFields.SelectedItems(I))
            End If
        Next

        ' The label shows the full size of the selected list, not how many were just added. Three
        ' selected items give "Selected Fields (3) ->".
        lblSelectedFields.Text = String.Format("Selected Fields ({0}) ->", lstSelectedFields.Items.Count)
        ' Clearing the highlight means the next Select click only acts on fields the user picks
        ' again.
        lstAvailableFields.SelectedIndex = -1
        lstQueries.Focus()

    End Sub

    '########   Remove the highlighted selected fields  ##################
    Private Sub btnDeselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeselect.Click

        Dim I As Integer

        ' Added 03/16/2006 allowing for multi- de-selection of fields
        Dim aSelected() As Object = lstSelectedFields.SelectedItems.Cast(Of Object).ToArray
        ' The loop walks a snapshot of the highlighted items taken before any removal. Removing
        ' items changes SelectedItems itself, so looping over the live collection could skip
        ' entries.
        For I = 0 To aSelected.Length - 1
            lstSelectedFields.Items.Remove(aSelected(I))
        Next

        lblSelectedFields.Text = String.Format("Selected Fields ({0}) ->", lstSelectedFields.Items.Count)
        lstSelectedFields.SelectedIndex = -1
        lstQueries.Focus()

    End Sub

    ' // Select a field by double-clicking on the value in the listbox
    Private Sub lstAvailableFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableFields.DoubleClick

        ' Double-clicking goes through the Select button, so the same duplicate check and label
        ' update apply.
        btnSelect.PerformClick()

    End Sub

    ' Use an existing table as a lookup table
    Private Sub lstSelectedFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelectedFields.DoubleClick

        ' Links the highlighted selected field to a lookup table. It gathers every table's column
        ' names from the open connection olecn and lets the user pick in frmSchema. It then
        ' rewrites the item text into the "field -> [table].key.{display}" form that
        ' btnQuery_Click later parses.
        If Not bClick Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Me.Text = "BUSY: Querying database schema..."

        Dim frmSchema As frmSchema
        ' SCHEMA is jagged, with one row per table in cboTables. Each row holds the table name at
        ' index 0 and its column names from index 1 on. With no tables the upper bound is -1 and
        ' the array is empty.
        Dim SCHEMA(cboTables.Items.Count - 1)() As String
        Dim dt As DataTable
        Dim ex As Exception
        Dim J As Integer
        Dim iCnt As Integer
        Dim sObjectName As String
        Dim sTable As String
        Dim sField As String
        Dim sFieldToDisplay As String
        Dim sNewObjectName As String
        Dim lArrowPos As Integer

        Try

            ' // Add each table with its respective fields in SCHEMA
            For J = 0 To cboTables.Items.Count - 1
                ' The restriction array follows the catalog, schema, table, column order of the
                ' Columns schema. Only the table name is filled, so the result holds just that
                ' table's columns.
                dt = olecn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, cboTables.Items(J), Nothing})
                SCHEMA(J) = New String() {cboTables.Items(J)}
                ' Each column grows the row by one, and Preserve keeps the table name at index 0.
                ' A table with three columns ends with indices 0 to 3.
                For iCnt = 1 To dt.Rows.Count
                    ReDim Preserve SCHEMA(J)(iCnt)
                    SCHEMA(J)(iCnt) = dt.Rows(iCnt - 1).Item("COLUMN_NAME").ToString()
                Next
                ' DoEvents lets the window repaint between tables while the schema is read.
                Application.DoEvents()
            Next

        Catch ex
            ' After an error the dialog still opens with the rows already filled; rows for tables
            ' not reached stay Nothing.
            MessageBox.Show(Err.Description, "ERROR (lstSelectedFields_DoubleClick)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        frmSchema = New frmSchema
        frmSchema.SCHEMA = SCHEMA
        frmSchema.ShowDialog()

        ' bCancelflag is a shared flag read after the dialog closes; when it is set, the list is
        ' left as it was.
        If Not bCancelflag Then 'Double-check that user hasn't accidentally cancelled

            ' // User's choices are stored here
            sTable = frmSchema.TABLE
            sField = frmSchema.FIELD
            sFieldToDisplay = frmSchema.FIELD_TO_DISPLAY

            ' When no table came back from the dialog, nothing is changed and the cleanup at the
            ' end runs.
            If Not sTable Is Nothing Then

                ' Linking a field to the primary table itself is refused. This early exit restores
                ' the cursor and title itself, because it skips the shared cleanup below.
                If sTable = cboTables.Items(cboTables.SelectedIndex) Then
                    MessageBox.Show("Cannot link to the same table!", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.Cursor = Cursors.Default
                    Me.Text = sWindowTitle
                    Exit Sub
                End If 'table

                ' // // Alter the current text so the ID column is replaced by the table name and display field from the user's input
                sObjectName = lstSelectedFields.Items(lstSelectedFields.SelectedIndex)

                ' An existing arrow means the item is already linked. IndexOf returns -1 when
                ' there is none.
                lArrowPos = sObjectName.IndexOf("->")

                ' // If one already exists, don't concatenate another one
                If lArrowPos > 0 Then
                    ' Substring up to lArrowPos - 1 drops the space before the arrow, so relinking
                    ' replaces the old suffix instead of stacking another. With "Status_Id ->
                    ' [T].Id.{Name}" the arrow is at 10, and the first 9 characters "Status_Id"
                    ' are kept.
                    sNewObjectName = sObjectName.Substring(0, lArrowPos - 1) & " -> [" & sTable & "]." & sField & ".{" & sFieldToDisplay & "}"
                Else
                    ' On a first link, "Status_Id" becomes, for example, "Status_Id ->
                    ' [Iz_Lookup].Lookup_Id.{Description}".
                    sNewObjectName = lstSelectedFields.Items(lstSelectedFields.SelectedIndex) & " -> [" & sTable & "]." & sField & ".{" & sFieldToDisplay & "}"
                End If

                ' bClick stays False while the item text is replaced, so guarded handlers ignore
                ' the change. It is set back to True after the cleanup.
                bClick = False
                lstSelectedFields.Items(lstSelectedFields.SelectedIndex) = sNewObjectName

            End If 'schema

        End If 'cancelflag

        Me.Cursor = Cursors.Default
        Me.Text = sWindowTitle
        bClick = True

    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' The form is hidden rather than closed, so its controls and field state stay in place for
        ' the next time it is shown.
        Me.Visible = False 'changed 4/28/2005
    End Sub

    ''' <summary>
    ''' Engine indices 0 and 1 use the server panel with a Connect button. Any higher index disables
    ''' the panel and the button selects an Access MDB file instead. bClick is cleared around the
    ''' changes.
    ''' </summary>
    Private Sub SQLPanel()

        bClick = False

        If cboJetEngines.SelectedIndex < 2 Then
            pnlSQLServer.Enabled = True
            btnSelectDSN.Text = "Connect"
        Else
            pnlSQLServer.Enabled = False
            btnSelectDSN.Text = "Select Access MDB"
        End If

        bClick = True

    End Sub

    ' // Allow querying only if some items are selected
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click

        ' Builds the bracketed column list, the list of lookup suffixes and a per-field lookup
        ' flag from the selected fields. It then hands these and the shared schema tables to a new
        ' frmDataGrid shown modally.
        If lstSelectedFields.Items.Count = 0 Then
            MessageBox.Show("No fields selected!", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        ' Obtain max field count 
        ReDim Preserve sColumnNames(lstSelectedFields.Items.Count)
        ' One column appearance a field, also for a query that was never saved or loaded.
        ReDim Preserve sColumnAprc(lstSelectedFields.Items.Count - 1)

        ' sLookupTables gets one entry per lookup field only, while iIsLookUp gets one entry per
        ' selected field. iIsLookUp is what maps list positions onto the compact lookup array.
        Dim sLookupTables() As String
        Dim LicGen As New ActivateAssembly
        Dim Frm_New_Datagrid As frmDataGrid
        Dim iIsLookUp() As Boolean
        Dim sCurrProp As String
        Dim idxCnt As Integer
        Dim sCurrLookUpField As String
        Dim FldDispEndPos As Integer
        Dim sLookupTable As String
        Dim sSelectString As String
        Dim I As Integer
        Dim PrimaryKeyIndex As Integer
        Dim sSortField As String

        ' Activate license to use the FS_DataGrid class
        LicGen.LicenseeName = "Sample Licensee"
        LicGen.CompanyName = "Example Software Ltd. info@example-software.example, Springfield, 555-0100"
        LicGen.Activate()

        ' Default page size
        If nPageSize <= 0 Then nPageSize = 5

        ' Load Iz_Lookup, find Highest value of selected fields
        ' The purpose for this effort is to emulate MS Jet combo boxes usage
        ' Which is: any Jet "lookup" field starts with the format "|Id}.{Description Field of Lookup Table}"
        ' For example, from the starting point:
        ' Select a.Contact_Id, a.Description, b.Description from MyTable as a Inner Join Iz_Lookup
        ' b on a.Status_Id = b.Lookup_Id
        ' The result of user-end action will have something like this:
        ' Select "," + [Contact_Id],[Description] [Status_Id] & ".{Description of Iz_Lookup}"
        '
        ' Jet-specific (Access) dialect was used to emulate Jet combo boxes (ala dropdowns).
        ' I did not want to broach into "T-SQL" dialect for MS SQL server to implement this
        ' feature, with the extra time and effort involved.
        For I = 0 To lstSelectedFields.Items.Count - 1 'max field
            ' Growing iIsLookUp by one each pass keeps its index equal to the field's position in
            ' lstSelectedFields.
            ReDim Preserve iIsLookUp(I)
            sCurrProp = lstSelectedFields.Items(I)
            ' An arrow at position 0 does not count as a lookup, since the test needs a field name
            ' before it.
            If sCurrProp.IndexOf("->") > 0 Then 'there's a lookup table here

                ' Cutting 4 characters before "[" removes " -> ". In "Status_Id ->
                ' [Iz_Lookup].Lookup_Id.{Description}" the bracket is at 13, and Substring(0, 9)
                ' gives "Status_Id".
                sCurrLookUpField = sCurrProp.Substring(0, sCurrProp.IndexOf("[") - 4)
                ' Retrieve the lookup table part of the field
                FldDispEndPos = sCurrProp.IndexOf("[")
                ' The stored suffix runs from "[" to the end, for example
                ' "[Iz_Lookup].Lookup_Id.{Description}". The grid receives these in the order the
                ' lookup fields appear.
                sLookupTable = sCurrProp.Substring(FldDispEndPos)
                ReDim Preserve sLookupTables(idxCnt)
                sLookupTables(idxCnt) = sLookupTable
                idxCnt += 1

                ' Only the first column omits the comma. Fields "Contact_Id" and the lookup above
                ' build "[Contact_Id],[Status_Id]".
                If I = 0 Then
                    sSelectString &= "[" & sCurrLookUpField & "]"
                Else
                    sSelectString &= ",[" & sCurrLookUpField & "]"
                End If
                iIsLookUp(I) = True
            Else 'there's no lookup table here
                If I = 0 Then
                    ' A plain field goes into the list with its full item text in brackets.
                    sSelectString += "[" & lstSelectedFields.Items(I) & "]"
                Else
                    sSelectString += ",[" & lstSelectedFields.Items(I) & "]"
                End If
                iIsLookUp(I) = False
            End If
            ' Determine Primary Key's index
            If sCurrProp = sPrimaryKey Then PrimaryKeyIndex = I
        Next

        ' Everything the grid needs is passed as properties before ShowDialog: the connection
        ' string, primary table and key, the shared type, size, unique, key and auto-increment
        ' tables, and the strings built above.
        Frm_New_Datagrid = New frmDataGrid
        Frm_New_Datagrid.CONNECT_STRING = sConnectString
        Frm_New_Datagrid.PRIMARY_TABLE = cboTables.Items(cboTables.SelectedIndex)
        Frm_New_Datagrid.PRIMARY_KEY = sPrimaryKey
        Frm_New_Datagrid.DATA_TYPE = hshDataType 'added 06/01/2006
        Frm_New_Datagrid.FIELD_SIZE = hshColumnSize 'added 06/01/2006
        ' PrimaryKeyIndex stays 0 unless some item's full text equals sPrimaryKey. A key field
        ' carrying a lookup suffix therefore never matches.
        Frm_New_Datagrid.PRIMARY_KEY_INDEX = PrimaryKeyIndex
        Frm_New_Datagrid.UNIQUE_COLUMN = hshUniqueField
        Frm_New_Datagrid.KEY_COLUMN = hshKeyField
        Frm_New_Datagrid.AUTOINCREMENT_COLUMN = hshAutoIncrement
        ' The first selected item is passed as the primary field with its full text, including any
        ' lookup suffix.
        Frm_New_Datagrid.PRIMARY_FIELD = lstSelectedFields.Items(0)
        Frm_New_Datagrid.SELECT_STRING = sSelectString
        ' When no field is a lookup, sLookupTables was never dimensioned and Nothing is passed.
        Frm_New_Datagrid.LOOKUP_TABLES = sLookupTables
        Frm_New_Datagrid.IS_LOOKUP_FIELD = iIsLookUp '01/11/2006

        ' Added 05/19/2006
        ' Pass the currently selected query to be opened
        If lstQueries.SelectedIndex >= 0 Then
            ' The selected query's name is used as both the grid file and the query name. With no
            ' query selected, neither property is set.
            Frm_New_Datagrid.DATAGRID_FILE = lstQueries.Items(lstQueries.SelectedIndex)
            Frm_New_Datagrid.QUERY_NAME = lstQueries.Items(lstQueries.SelectedIndex)
        End If

        ' Pass any currently active filters
        If chkUseFilter.Checked Then
            Frm_New_Datagrid.FILTER = txtCurrentFilter.Text
        Else
            ' With the filter box unchecked, the literal "N" is passed instead of the filter text.
            Frm_New_Datagrid.FILTER = "N"
        End If

        sSortField = lstSelectedFields.Items(0)
        ' A lookup first field is cut back to its bare name for sorting, and grid sorting is
        ' switched off. For "Status_Id -> [...]" the arrow is at 10 and the sort field is
        ' "Status_Id".
        If sSortField.IndexOf("->") > 0 Then
            Frm_New_Datagrid.SORT_FIELD = sSortField.Substring(0, sSortField.IndexOf("->") - 1)
            Frm_New_Datagrid.Datagrid1.AllowSorting = False
        Else
            Frm_New_Datagrid.SORT_FIELD = lstSelectedFields.Items(0)
            Frm_New_Datagrid.Datagrid1.AllowSorting = True
        End If

        ' The dialog is modal, so the lines below run only after the grid closes.
        Frm_New_Datagrid.ShowDialog()

        ' bRestartGrid is a shared flag checked after the grid closes. When true it is cleared
        ' first, so the repeat does not loop, and the query runs again from the current list.
        If bRestartGrid Then
            bRestartGrid = False
            btnQuery.PerformClick()
        End If

        Me.Cursor = Cursors.Arrow

    End Sub 'btnQuery_Click

    ' // Select all the items on the list
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click

        Dim I As Integer

        ' Appends every available field not already selected, keeping the available list's order
        ' after any items already selected.
        For I = 0 To lstAvailableFields.Items.Count - 1
            If Not lstSelectedFields.Items.Contains(lstAvailableFields.Items(I)) Then
                lstSelectedFields.Items.Add(lstAvailableFields.Items(I))
            End If
        Next I

        lblSelectedFields.Text = String.Format("Selected Fields ({0}) ->", lstSelectedFields.Items.Count)
        lstAvailableFields.SelectedIndex = -1
        lstQueries.Focus()

    End Sub

    ' // Unselect all the items on the list
    Private Sub btnDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeselectAll.Click

        ' Clearing the list needs no loop, and the label is set straight to zero.
        lstSelectedFields.Items.Clear()
        lblSelectedFields.Text = "Selected Fields (0) ->"
        lstQueries.Focus()

    End Sub


    ''' <summary>
    ''' Lays out the window from its current size. Some controls take a share of the client area:
    ''' the available list gets 20% of the width and 30% of the height, so 800 by 600 gives 160 by
    ''' 180. Most positions are derived from controls placed earlier, so the order of these
    ''' assignments matters.
    ''' </summary>
    Private Sub ResizeMainForm()
        ' Single width/height locations are set here
        lstAvailableFields.Width = CType((0.2 * Me.ClientSize.Width), Integer)
        lstAvailableFields.Height = CType((0.3 * Me.ClientSize.Height), Integer)
        pnlCriteria.Width = Me.ClientSize.Width - 25
        btnGetPrimaryKey.Top = lstAvailableFields.Top + lstAvailableFields.Height + 10
        btnGetPrimaryKey.Width = lstAvailableFields.Width
        cboField.Width = CType((0.4 * Me.ClientSize.Width), Integer)
        cboConditional.Left = cboField.Left + cboField.Width + 10
        cboConditional.Width = CType((0.2 * Me.ClientSize.Width), Integer)
        txtSelectFilter.Width = CType((0.3 * Me.ClientSize.Width), Integer)
        cboSelectFilter.Width = CType((0.3 * Me.ClientSize.Width), Integer)
        txtSelectFilter.Left = cboConditional.Left + cboConditional.Width + 10
        cboSelectFilter.Left = cboConditional.Left + cboConditional.Width + 10
        pnlCriteria.Left = btnGetPrimaryKey.Left
        pnlCriteria.Top = btnGetPrimaryKey.Top + btnGetPrimaryKey.Height + 10
        ' The criteria panel fills the height left below the primary key button, minus a 20-pixel
        ' margin.
        pnlCriteria.Height = Me.ClientSize.Height - (btnGetPrimaryKey.Top + btnGetPrimaryKey.Height) - 20

        cboAndOr.Top = cboField.Top + cboField.Height + 5
        cboAndOr.Left = 5
        btnAddCriteria.Top = cboAndOr.Top
        txtCurrentFilter.Top = cboAndOr.Top + cboAndOr.Height + 5
        txtCurrentFilter.Left = 5
        txtCurrentFilter.Height = pnlCriteria.Height - (cboAndOr.Top + cboAndOr.Height + 10)
        txtCurrentFilter.Width = pnlCriteria.Width - 20
        btnClearFilter.Top = cboAndOr.Top
        btnClearFilter.Left = txtCurrentFilter.Left + txtCurrentFilter.Width - btnClearFilter.Width - 3
        btnAddCriteria.Left = btnClearFilter.Left - btnAddCriteria.Width - 10


        btnDone.Left = Me.Width - 95
        btnDone.Top = btnGetPrimaryKey.Top

        ' Play with horizontal and vertical shifts here
        btnSelect.Left = lstAvailableFields.Width + 30
        ' The middle buttons use a sixth of the full window width through integer division; a
        ' 670-pixel window gives 111.
        btnSelect.Width = Me.Width \ 6
        btnSelect.Height = 23

        btnSelectAll.Left = btnSelect.Left
        btnSelectAll.Top = btnSelect.Top + btnSelect.Height + 5
        btnSelectAll.Width = Me.Width \ 6
        btnSelectAll.Height = 23

        lblSelectedFields.Left = lstAvailableFields.Left + lstAvailableFields.Width + 10
        lblSelectedFields.Top = btnSelectAll.Top + btnSelectAll.Height + 15

        btnDeselect.Left = btnSelect.Left
        btnDeselect.Top = btnSelectAll.Top + btnSelectAll.Height + 50
        btnDeselect.Width = Me.Width \ 6
        btnDeselect.Height = 23

        btnDeselectAll.Left = btnSelect.Left
        btnDeselectAll.Top = btnDeselect.Top + btnDeselect.Height + 5
        btnDeselectAll.Width = Me.Width \ 6
        btnDeselectAll.Height = 23

        ' Right Column Width Based on Remainder
        lstSelectedFields.Left = btnSelect.Left + btnSelect.Width + 10
        ' The selected list takes whatever width remains to the right of the buttons, less 20
        ' pixels.
        lstSelectedFields.Width = Me.Width - lstSelectedFields.Left - 20
        lstSelectedFields.Height = lstAvailableFields.Height

        ' This aligns the Done button's right edge with the selected list's right edge.
        btnDone.Left = lstSelectedFields.Left + lstSelectedFields.Width - btnDone.Width
        btnUp.Left = lstSelectedFields.Left
        btnUp.Top = btnGetPrimaryKey.Top - 3
        btnDown.Left = btnUp.Left + btnUp.Width + 10
        btnDown.Top = btnUp.Top
        btnQuery.Left = btnDown.Left + btnDown.Width + 10
        btnQuery.Top = btnDown.Top
        chkUseFilter.Left = btnQuery.Left + btnQuery.Width + 10
        chkUseFilter.Top = btnQuery.Top + 4
        pnlSQLServer.Left = Panel1.Left + Panel1.Width + 10

        lstQueries.Left = pnlSQLServer.Left + pnlSQLServer.Width + 30
        lstQueries.Width = Me.ClientSize.Width - lstQueries.Left - 10

        lblLoadingQuery.Left = lstQueries.Left
        lblLoadingQuery.Width = lstQueries.Width
        ' The label's top is half of the query list's bottom edge. Top 20 and height 100 put it at
        ' 60.
        lblLoadingQuery.Top = CInt(0.5 * (lstQueries.Top + lstQueries.Height))

    End Sub

    ' Resize the application window dynamically
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Layout is skipped while bLoading is set.
        If bLoading Then Exit Sub

        ' The window is held to at least 670 by 600. Setting Width or Height raises Resize again,
        ' and that nested call does the layout, so this call just exits.
        If Me.Width < 670 Then
            Me.Width = 670
            Exit Sub
        End If
        If Me.Height < 600 Then
            Me.Height = 600
            Exit Sub
        End If

        ResizeMainForm()

    End Sub

    ' // Go up
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click

        Dim sString As String
        Dim nTemp As Integer

        ' Swaps the highlighted item with the one above it and keeps the moved item highlighted.
        If lstSelectedFields.SelectedIndex = -1 Then
            MessageBox.Show("Please select an item to move.", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' // Check if at top, exit the subroutine if true
        If lstSelectedFields.SelectedIndex = 0 Then Exit Sub

        ' // Get the item above and the selected index
        sString = lstSelectedFields.Items(lstSelectedFields.SelectedIndex - 1)
        ' The original index is saved so the selection can follow the item after the swap.
        nTemp = lstSelectedFields.SelectedIndex

        ' // Swap selected item with item above
        lstSelectedFields.Items(lstSelectedFields.SelectedIndex - 1) = lstSelectedFields.Items(lstSelectedFields.SelectedIndex)
        ' The saved neighbour text goes into the old position, which completes the swap.
        lstSelectedFields.Items(lstSelectedFields.SelectedIndex) = sString

        ' // Set selected index
        lstSelectedFields.SelectedIndex = -1
        ' The selection is cleared first, then set to the new position, so the moved item ends up
        ' highlighted.
        lstSelectedFields.SelectedIndex = nTemp - 1
        ' With sColumnNames set to Nothing, the ReDim Preserve in btnQuery_Click starts an empty
        ' array instead of keeping names in the old order.
        sColumnNames = Nothing

    End Sub

    ' // Go down
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click

        Dim sString As String
        Dim nTemp As Integer

        ' Mirrors btnUp_Click but swaps with the item below. The bottom item cannot move further
        ' down.
        If lstSelectedFields.SelectedIndex = -1 Then
            MessageBox.Show("Please select an item to move.", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' // Check if at bottom, exit the subroutine if true
        If lstSelectedFields.SelectedIndex = lstSelectedFields.Items.Count - 1 Then Exit Sub

        ' // Get the item below and the selected index
        sString = lstSelectedFields.Items(lstSelectedFields.SelectedIndex + 1)
        nTemp = lstSelectedFields.SelectedIndex

        ' // Swap selected item with item below
        lstSelectedFields.Items(lstSelectedFields.SelectedIndex + 1) = lstSelectedFields.Items(lstSelectedFields.SelectedIndex)
        lstSelectedFields.Items(lstSelectedFields.SelectedIndex) = sString

        ' // Set selected index
        lstSelectedFields.SelectedIndex = -1
        lstSelectedFields.SelectedIndex = nTemp + 1
        ' Resets sColumnNames for the same reason as in btnUp_Click.
        sColumnNames = Nothing

    End Sub

    ' Add an item to the repository (if it doesn't exist)
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim bSaveFile As Boolean

        ' bClick is cleared so the selection change made below is ignored by guarded handlers.
        bClick = False

        ' A blank query name saves nothing, but bSaveGrid is still set to True at the end.
        If lstQueries.Text <> "" Then
            If Not lstQueries.Items.Contains(lstQueries.Text) Then
                lstQueries.Items.Add(lstQueries.Text)
            End If 'contains
            lstQueries.SelectedIndex = lstQueries.Items.IndexOf(lstQueries.Text)
            ' The shared sSQLFile is set to the user's application data folder plus the query name
            ' and ".sql", so "Orders" becomes "...\Orders.sql".
            sSQLFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & lstQueries.Text & ".sql"
            bSaveFile = True
            ' Overwrite warning message
            If File.Exists(sSQLFile) Then
                ' Answering No keeps the existing file, but the name stays in the list and stays
                ' selected.
                If MessageBox.Show("Overwrite """ & sSQLFile & """?", "WARNING!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    bSaveFile = False
                End If
            End If
            If bSaveFile Then SaveQuery(sSQLFile)
            lblQueries.Text = "QUERIES (" & lstQueries.Items.Count.ToString() & ")"
        End If 'lstQueries

        bClick = True

        ' bSaveGrid is set whether or not a file was written.
        bSaveGrid = True

    End Sub

    ''' <summary>
    ''' Writes one value per line in a fixed order: grid window bounds, connection settings, table,
    ''' fields with their appearance strings, then criteria and display options. Any reader of these
    ''' files must consume the lines in exactly this order.
    ''' </summary>
    Private Sub SaveQuery(ByVal sSQLFile As String)
        Dim I As Integer
        ' CreateText creates the file or replaces its contents.
        Dim objWriter As System.IO.StreamWriter = File.CreateText(sSQLFile)

        ' // Add gridview currently displaying
        objWriter.WriteLine(nDataGridWindowsLeft)
        objWriter.WriteLine(nDataGridWindowsTop)
        objWriter.WriteLine(nDataGridWindowsWidth)
        objWriter.WriteLine(nDataGridWindowsHeight)
        objWriter.WriteLine(sColNames)

        ' The engine index is written first among the connection lines. Server and database are
        ' kept only for indices 0 and 1; otherwise blank lines hold their places so later lines
        ' keep the same positions.
        objWriter.WriteLine(cboJetEngines.SelectedIndex)
        ' 03/14/2006 only save SQL Server settings if ODBC server is selected
        If cboJetEngines.SelectedIndex < 2 Then
            objWriter.WriteLine(cboServer.Text)
            objWriter.WriteLine(txtDB.Text)
        Else
            objWriter.WriteLine("") 'replace cboServer
            objWriter.WriteLine("") 'replace txtDB
        End If

        objWriter.WriteLine(txtUserName.Text)
        ' The password goes through sProtectPassword before it is written.
        objWriter.WriteLine(sProtectPassword(txtPassword.Text))

        objWriter.WriteLine(cboTables.Text)

        ' grab number of columns 2/5/2006
        objWriter.WriteLine(lstSelectedFields.Items.Count)

        ' sColumnAprc is resized to the field count so the loop below cannot run past its end.
        ' Preserve keeps existing entries, and any added ones are Nothing.
        ReDim Preserve sColumnAprc(lstSelectedFields.Items.Count - 1)

        ' The count written just before this loop tells a reader how many field lines follow.
        For I = 0 To lstSelectedFields.Items.Count - 1

            If sColumnAprc(I) Is Nothing Then
                objWriter.WriteLine(lstSelectedFields.Items(I))
            Else
                ' An appearance string is appended after "|" only when it is longer than 5
                ' characters. A shorter or missing one leaves the bare field text.
                If sColumnAprc(I).Length > 5 Then
                    objWriter.WriteLine(lstSelectedFields.Items(I) & "|" & sColumnAprc(I))
                Else
                    objWriter.WriteLine(lstSelectedFields.Items(I))
                End If
            End If
            ' 2/5/2006 Save Column Alias, Column Order, Column Size, etc. (if any)

        Next I

        ' 4-05-2005 Save the index and operator for your search criteria
        objWriter.WriteLine(nSearchIndex)
        objWriter.WriteLine(nOperatorIndex)

        ' Page size and the record title, tooltip, auto field and default image column numbers
        ' follow, one per line.
        objWriter.WriteLine(nPageSize)
        objWriter.WriteLine(sImageFlds)
        objWriter.WriteLine(nColRecTitleFld) 'Set Record Title
        objWriter.WriteLine(nColToolTipFld)

        objWriter.WriteLine(nAutoFieldColumnNum)
        objWriter.WriteLine(nDefaultImageColumnNum)
        objWriter.WriteLine(bGotoLastRecAutomatically)
        objWriter.WriteLine(sImagePath)

        ' Save the individual attachment exe
        Dim sAttachmentEXE_string As String
        Dim sAttachmentPath_string As String
        ' Each attachment array is joined with commas. {"a.exe","b.exe"} becomes "a.exe,b.exe",
        ' and a Nothing array writes an empty line.
        If Not sAttachmentEXE Is Nothing Then
            For I = 0 To sAttachmentEXE.GetLength(0) - 1
                If I = 0 Then
                    sAttachmentEXE_string &= sAttachmentEXE(I)
                Else
                    sAttachmentEXE_string &= "," & sAttachmentEXE(I)
                End If
            Next
        End If

        objWriter.WriteLine(sAttachmentEXE_string)
        objWriter.WriteLine(sAttachFlds)
        If Not sAttachmentPath Is Nothing Then
            For I = 0 To sAttachmentPath.GetLength(0) - 1
                If I = 0 Then
                    sAttachmentPath_string &= sAttachmentPath(I)
                Else
                    sAttachmentPath_string &= "," & sAttachmentPath(I)
                End If
            Next
        End If

        objWriter.WriteLine(sAttachmentPath_string)

        objWriter.WriteLine(sMemoFlds)
        ' Memo fields and grid row height come next, then the no-duplicate and auto-complete field
        ' lists.
        objWriter.WriteLine(nGridRowHeight)

        ' 03/26/2006 Implemented to save non-duplicate/auto-complete values
        objWriter.WriteLine(sNoDupValFlds)
        objWriter.WriteLine(sAutoCompleteFlds)

        ' Query criterias
        objWriter.WriteLine(chkUseFilter.Checked)
        ' The filter state is saved as the checkbox value, combo indices and the raw text of both
        ' filter boxes. Restoring cboField's index depends on the field order at the time of
        ' saving.
        objWriter.WriteLine(cboField.SelectedIndex)
        objWriter.WriteLine(cboConditional.SelectedIndex)
        objWriter.WriteLine(txtSelectFilter.Text)
        objWriter.WriteLine(cboAndOr.SelectedIndex)
        objWriter.WriteLine(txtCurrentFilter.Text)

        ' // Close file
        objWriter.Close()
    End Sub

    Private Sub cboServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboServer.SelectedIndexChanged
        ' Picking a server moves focus straight to the database box.
        txtDB.Focus()
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Fills and shows the About dialog. Logo and icon come from the application's base folder. A
    ''' missing file only raises a warning, and the dialog still opens without it.
    ''' </summary>
    Private Sub About()

        Dim F_about As New frmAbout
        Dim bmp As String
        Dim ico As String

        With F_about
            .TitleBarText = "About " & sProgramName
            .ApplicationInfo = sProgramName
            .VersionInfo = "Version " & sVersion
            .ProductDescription = "Quick Access To Your Databases From The System Tray "
            .CopyrightInfo = "Copyright © 1995-2006 Example Software Ltd."
            ' Registered copies show the license number with the customer name; others show
            ' "Unregistered".
            If bRegistered Then
                .RegistrationID = sLicenseNumber & " (" & sCustomerName & ")"
            Else
                .RegistrationID = "Unregistered"
            End If

            bmp = System.AppDomain.CurrentDomain.BaseDirectory() & "traydb.bmp"
            If File.Exists(bmp) Then
                .ProductLogo = New Bitmap(bmp)
            Else
                MessageBox.Show("Missing """ & bmp & """", "WARNING")
            End If

            ico = System.AppDomain.CurrentDomain.BaseDirectory() & "traydb.ico"
            If File.Exists(ico) Then
                .ProductIcon = New Icon(ico)
            Else
                MessageBox.Show("Missing """ & ico & """", "WARNING")
            End If

            .ShowDialog(Me)
        End With

    End Sub

    ''' <summary>
    ''' The path is built from the query box text, while the prompt names the selected list item.
    ''' With nothing selected, Items(-1) throws and the Catch reports it.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Dim sSQLFile As String
        Dim ex As Exception

        ' Get file path just for deletion
        sSQLFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & lstQueries.Text & ".sql"

        Try
            If MessageBox.Show("Are you sure you want to remove """ & lstQueries.Items(lstQueries.SelectedIndex) & """?", "WARNING", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' The file is deleted only if it exists, but the list entry is removed either way.
                If File.Exists(sSQLFile) Then File.Delete(sSQLFile)
                lstQueries.Items.RemoveAt(lstQueries.SelectedIndex)
                ' After a removal the first remaining query is selected, so a non-empty list never
                ' stays without a selection.
                If lstQueries.Items.Count > 0 Then lstQueries.SelectedIndex = 0
                lblQueries.Text = "QUERIES (" & lstQueries.Items.Count.ToString() & ")"
            End If
        Catch ex
            MessageBox.Show(ex.Message, "ERROR (btnDelete_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub chkUseFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseFilter.CheckedChanged

        ' Checking the box reloads the field choices before the criteria panel is enabled;
        ' unchecking only disables the panel.
        If chkUseFilter.Checked Then
            LoadFieldsToFilter()
            pnlCriteria.Enabled = True
        Else
            pnlCriteria.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Copies the selected fields, in order, into the filter field combo. cboField indices
    ''' therefore match lstSelectedFields positions at the time of loading.
    ''' </summary>
    Private Sub LoadFieldsToFilter()

        Dim I As Integer

        cboField.Items.Clear()
        ' Load field filters; field, fieldname, etc
        For I = 0 To lstSelectedFields.Items.Count - 1
            cboField.Items.Add(lstSelectedFields.Items(I))
        Next

        ' With no selected fields the combo stays empty and has no selection.
        If cboField.Items.Count > 0 Then cboField.SelectedIndex = 0

    End Sub

End Class
