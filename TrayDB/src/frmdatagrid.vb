' A Windows Forms grid that shows one table from an OLE DB connection a page at a time, lets the
' user edit, copy and import rows, and keeps per-column display settings and widths between
' openings. The write-only properties are set before Load runs. Load splits the selected field
' list, reads saved widths and appearance, builds the first-page query into sSQL and runs
' bInitialPage, which fills the lookup tables and the primary table into ds and derives the update
' commands; GetPageNumber then counts records and pages. Each navigation button writes a new query
' into sSQL and calls DisplayPage, which refills ds and, on its first call after Load, builds the
' column styles through SetupGrid. Many settings handlers store a new value, set bRestartGrid and
' close the form, and Closing writes row height, window placement and column widths back when
' saving is on.
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Diagnostics
Imports System.Windows.Forms
Imports RustemSoft.DataGridColumns
Imports System.Reflection

''' <summary>
''' Paging is keyset based: Next, Previous, Last and Goto pick rows by comparing or ranking values
''' of sSortField and match them back with IN subqueries, so the sort field's values have to be
''' distinct and non-null for each page to hold exactly its own rows. Page state lives in lCurrPage,
''' lPageCount and lRecCount, and sSQL holds the query of the page last requested.
''' </summary>
Public Class frmDataGrid

    ''' <summary>
    ''' Arrays declared with this bound have indexes 0 to 10, so up to 11 lookup tables and lookup
    ''' columns fit in arrSQL, sLTB, sLkF, sDpF and Column.
    ''' </summary>
    Const NUMDATASETS As Int32 = 10

    Private oda As OleDbDataAdapter
    Private oda2(NUMDATASETS) As System.Data.OleDb.OleDbDataAdapter
    Private ocb As OleDbCommandBuilder
    Private lRecCount As Int32
    Private lPageCount As Int32
    Private sFirstPage As String

    Private ocn As OleDbConnection

    Private ds As New DataSet
    Private ds2(NUMDATASETS) As System.Data.DataSet

    ''' <summary>
    ''' One text column style per lookup field, numbered in the order lookup fields occur in the
    ''' selected list rather than by grid column position; SetupGrid fills it.
    ''' </summary>
    Private Column(NUMDATASETS) As System.Windows.Forms.DataGridTextBoxColumn

    ''' <summary>
    ''' Parallel arrays where index i matches sLookupTables(i): the lookup query, the table name,
    ''' the key field and the display field. bInitialPage fills them, and DisplayPage reruns arrSQL
    ''' on every page change.
    ''' </summary>
    Private arrSQL(NUMDATASETS) As String
    Private sLTB(NUMDATASETS) As String
    Private sLkF(NUMDATASETS) As String
    Private sDpF(NUMDATASETS) As String

    ''' <summary>
    ''' Selected field names with surrounding spaces and brackets stripped, index 0 being grid
    ''' column 1; SetupGrid, btnCopyRow and the row-filling code look fields up here by column
    ''' position.
    ''' </summary>
    Private sField() As String
    ''' <summary>
    ''' Raw entries of sSelectedFields split at commas; its length sets the number of grid columns
    ''' and the sizes of the per-column arrays below.
    ''' </summary>
    Private sFieldValues() As String


    Private TblStyle As New DataGridTableStyle
    Private sPrimaryFieldName As String
    ''' <summary>
    ''' The same split as sFieldValues but left untouched, brackets included; Load copies it into
    ''' empty header names and mnuClearCurrentColumnName restores headers from it.
    ''' </summary>
    Private sColN() As String

    ''' <summary>
    ''' Saved width per column, taken from the widths file or 100 when there is none; Closing writes
    ''' back the entry here for a sort column hidden at width 0.
    ''' </summary>
    Private nColumnWidth() As Int32

    ''' <summary>
    ''' Image preview window reused by MouseMove's auto preview; one instance serves the whole life
    ''' of this form.
    ''' </summary>
    Private PICT As New frmPicture

    ''' <summary>
    ''' True from Load until the first DisplayPage, so SetupGrid builds the column styles once per
    ''' opening and only after ds holds the lookup and primary tables.
    ''' </summary>
    Private bSetupGrid As Boolean

    ''' <summary>
    ''' Per-column appearance by 0-based column: font name, size, style, fore color as an ARGB
    ''' integer in text, and back color. A column whose font name stays Nothing keeps the grid's
    ''' default look in FormatGridCells.
    ''' </summary>
    Private sFontName() As String
    Private fFontSize() As Single
    Private FontStyle() As System.Drawing.FontStyle
    Private sFontColor() As String
    Private sBackColor() As String
    ''' <summary>
    ''' Set when the command builder cannot derive the update commands or the first fill fails;
    ''' Closing then skips saving widths and placement.
    ''' </summary>
    Private bQryError As Boolean

    Private sCN As String
    Private sDB As String
    Private sPrimaryTable As String
    Private sAllF As System.Array
    Private sSelectedFields As String
    Private sPrimaryField As String
    Private sPrimaryKey As String
    ''' <summary>
    ''' Keyed by field name; btnCopyRow asks for a fresh value in a field when UniqueColumn or
    ''' KeyColumn gives True for it, unless AutoIncColumn does.
    ''' </summary>
    Private UniqueColumn As System.Collections.Hashtable
    Private KeyColumn As System.Collections.Hashtable
    Private AutoIncColumn As System.Collections.Hashtable
    Private nPrimaryKeyIndex As Int32
    Private sSortField As String
    ''' <summary>
    ''' Keyed by field name; its values are compared with numeric type codes in text in the paging
    ''' handlers and with OleDbType members in the row-filling code.
    ''' </summary>
    Private FieldDataType As System.Collections.Hashtable
    Private FieldSize As System.Collections.Hashtable
    Private sQueryName As String
    Private sLookupTables() As String
    Private bLkUpFields() As Boolean
    Private sDataGridFile As String
    Private sFilter As String

    Private sSQL As String

    ''' <summary>
    ''' Number of rows in the page table when Load finished; btnUpdate reads a higher count after
    ''' editing as rows having been added.
    ''' </summary>
    Private lLastNumRec As Long

    ''' <summary>
    ''' Last picture column built by SetupGrid; its PicturesPath prefixes the cell's file name when
    ''' an image is previewed or replaced, and a grid without image columns leaves it Nothing.
    ''' </summary>
    Private WithEvents PictureColumn As DataGridPictureColumn

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reloads a page: rebuilds the adapter and command builder, clears ds, refills each lookup
    ''' table with its arrSQL query, then fills the primary table with sSQL and regenerates update,
    ''' insert and delete commands from it. Callers put the page query into sSQL first. Afterwards
    ''' nP becomes the current page and the navigation buttons follow it: with nP = 1 and lPageCount
    ''' = 5, First and Previous turn off while Next and Last stay on.
    ''' </summary>
    Private Sub DisplayPage(ByVal nP As Int32, ByVal sql As String)
        oda = New OleDb.OleDbDataAdapter(sSQL, ocn)

        ocb = New OleDb.OleDbCommandBuilder(oda)
        ocb.QuotePrefix = "["
        ocb.QuoteSuffix = "]"

        ' Clearing removes rows but keeps the tables, so the grid's binding to sPrimaryTable and
        ' the lookup tables that SetupGrid reads stay valid across pages.
        ds.Clear()

        Dim cmd As New System.Data.OleDb.OleDbCommand

        If Not sLookupTables Is Nothing Then
            For i As Int32 = 0 To sLookupTables.GetLength(0) - 1
                oda.TableMappings.Add("Table", sLTB(i))
                cmd = New OleDbCommand(arrSQL(i), ocn)
                cmd.CommandType = CommandType.Text
                oda.SelectCommand = cmd
                oda.Fill(ds)
                oda.Dispose()
            Next

        End If

        Try

            ' The adapter's default result name "Table" is mapped to sPrimaryTable so the fill
            ' lands in the table the grid is bound to.
            oda.TableMappings.Add("Table", sPrimaryTable)


            cmd = New OleDbCommand(sSQL, ocn)
            cmd.CommandType = CommandType.Text
            oda.SelectCommand = cmd

            ' The builder reads the select command assigned just above; these three commands are
            ' what btnUpdate, btnCopyRow, UpdateCellImage and the imports send through oda.Update.
            oda.UpdateCommand = ocb.GetUpdateCommand
            oda.InsertCommand = ocb.GetInsertCommand
            oda.DeleteCommand = ocb.GetDeleteCommand
            oda.Fill(ds)

        Catch ex As Exception
            ' A failed fill is reported but not rethrown, so the page label and buttons below
            ' still move to page nP.
            MessageBox.Show(ex.Message, "ERROR (DisplayPage)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        If bSetupGrid = True Then
            bSetupGrid = False
            SetupGrid()
        End If

        ' lCurrPage is what Previous and Next step from, and what Load reopens through btnGoto
        ' when bGoToLastRow is set.
        lCurrPage = nP

        lblCurrPage.Text = nP.ToString

        btnFirst.Enabled = (nP > 1)
        btnPrevious.Enabled = (nP > 1)
        btnNext.Enabled = (nP < lPageCount)
        btnLast.Enabled = (nP < lPageCount)


    End Sub

    ''' <summary>
    ''' Runs once from Load before any page is shown: it parses each lookup spec, fills the lookup
    ''' tables, then prepares the primary-table adapter over the first-page query and fills it. It
    ''' returns False when a lookup fill fails, after closing the form, or when no update command
    ''' can be derived; a failure after that point only sets bQryError and still returns True, so
    ''' Load goes on to count pages.
    ''' </summary>
    Private Function bInitialPage() As Boolean
        oda = New OleDb.OleDbDataAdapter()
        ocb = New OleDb.OleDbCommandBuilder(oda)
        ocb.QuotePrefix = "["
        ocb.QuoteSuffix = "]"


        Dim cmd As New System.Data.OleDb.OleDbCommand
        If Not sLookupTables Is Nothing Then
            For i As Int32 = 0 To sLookupTables.GetLength(0) - 1

                ' A lookup spec holds "[table]", two dots around the key field and "{display}";
                ' for "[T].K.{D}" the three Substrings give T, K and D.
                Dim n1 As Int32 = sLookupTables(i).IndexOf("[")
                Dim n2 As Int32 = sLookupTables(i).IndexOf("]")
                sLTB(i) = sLookupTables(i).Substring(n1 + 1, n2 - n1 - 1)

                n1 = sLookupTables(i).IndexOf(".")
                n2 = sLookupTables(i).IndexOf(".", n1 + 1)
                sLkF(i) = sLookupTables(i).Substring(n1 + 1, n2 - n1 - 1)

                n1 = sLookupTables(i).IndexOf("{")
                n2 = sLookupTables(i).IndexOf("}", n1 + 1)
                sDpF(i) = sLookupTables(i).Substring(n1 + 1, n2 - n1 - 1)

                ' The lookup table carries only the key and display fields, ordered by the display
                ' field; SetupGrid offers the key values as auto-complete entries.
                arrSQL(i) = "SELECT [" & sLkF(i) & "], [" & sDpF(i) & "] FROM [" & sLTB(i) & "] ORDER BY [" & sDpF(i) & "]"

                oda.TableMappings.Add("Table", sLTB(i))
                cmd = New OleDbCommand(arrSQL(i), ocn)
                cmd.CommandType = CommandType.Text
                oda.SelectCommand = cmd
                Try
                    oda.Fill(ds)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "ERROR (bInitialPage #1)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                    Return False
                End Try

                oda.Dispose()

            Next

        End If

        oda.TableMappings.Add("Table", sPrimaryTable)

        cmd = New OleDbCommand(sSQL, ocn)
        cmd.CommandType = CommandType.Text
        oda.SelectCommand = cmd

        Try
            ' The update command is checked on its own: its failure message is lower-cased and
            ' matched against the builder's two texts for a select without key or base-table
            ' information, and either one gets a shorter warning. Returning False here makes Load
            ' close the form.
            Try
                oda.UpdateCommand = ocb.GetUpdateCommand
                bQryError = False
            Catch ex As Exception
                If ex.Message.ToLower.StartsWith("dynamic sql generation for the updatecommand is not supported against a selectcommand that does not return any key column information") = True Or ex.Message.ToLower.StartsWith("dynamic sql generation is not supported against a selectcommand that does not return any base table information") = True Then
                    MessageBox.Show("Query does not include any identity column!", "WARNING!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(ex.Message, "ERROR (bInitialPage #2)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                bQryError = True
                Return False
            End Try

            ' Insert and delete commands and the fill share the outer Catch, which sets bQryError
            ' but lets the function return True.
            oda.InsertCommand = ocb.GetInsertCommand
            oda.DeleteCommand = ocb.GetDeleteCommand
            oda.Fill(ds)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR (bInitialPage #3)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bQryError = True
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Adds a formattable text column for field sMName at grid position nC and routes its cell
    ''' painting to FormatGridCells, which receives nC as e.Column and indexes the appearance arrays
    ''' with it. Width, alignment and null text are then set by position nC, so this relies on
    ''' SetupGrid adding exactly one style per field in field order.
    ''' </summary>
    Private Sub FormattedColumn(ByVal TBS As DataGridTableStyle, ByVal sMName As String, ByVal sHText As String, ByVal nColWidth As Int32, ByVal nC As Int32)

        Dim aColumn As New DataGridFormattableTextBoxColumn(nC)

        aColumn.MappingName = sMName
        aColumn.HeaderText = sHText
        AddHandler aColumn.SetCellFormat, New FormatCellEventHandler(AddressOf Me.FormatGridCells)

        Try

            TBS.GridColumnStyles.Add(aColumn)
        Catch ex As Exception
            ' A second style with the same mapping name is rejected by the collection; that case
            ' is passed over silently and any other failure is reported.
            If ex.Message.StartsWith("The data grid column styles collection already contains a column style with the same mapping name") Then
                'no action required
            Else
                MessageBox.Show(ex.Message, "ERROR (FormattedColumn)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

        TBS.GridColumnStyles(nC).Width = nColWidth
        TBS.GridColumnStyles(nC).Alignment = HorizontalAlignment.Center
        TBS.GridColumnStyles(nC).NullText = String.Empty

    End Sub

    ''' <summary>
    ''' Builds one column style per selected field, in field order, from the grid settings, and
    ''' binds the grid to the primary table. Column lists hold 1-based column numbers.
    ''' </summary>
    Private Sub SetupGrid()
        ' nLookup counts the lookup columns met so far, so the k-th lookup field in the selected
        ' list pairs with the k-th parsed lookup table, and the two lists must be in the same
        ' order.
        Dim nLookup As Int32 = 0
        TblStyle.MappingName = sPrimaryTable
        For n As Int32 = 0 To sFieldValues.GetLength(0) - 1
            ' Column lists hold 1-based numbers as text, so field n = 2 matches an entry "3".
            If bArrayItemHit((n + 1).ToString, sImageFields) Then
                PictureColumn = New DataGridPictureColumn
                PictureColumn.MappingName = sField(n)
                PictureColumn.HeaderText = sColumnNames(n)
                PictureColumn.Width = nColumnWidth(n)
                PictureColumn.PicturesPath = sImagePath
                TblStyle.GridColumnStyles.Add(PictureColumn)
            ElseIf bLkUpFields IsNot Nothing AndAlso bLkUpFields(n) Then
                ' A lookup column offers the values of its lookup table's key field.
                Column(nLookup) = New DataGridTextBoxColumn
                Column(nLookup).MappingName = sField(n)
                Column(nLookup).HeaderText = sColumnNames(n)
                Column(nLookup).Width = nColumnWidth(n)
                Column(nLookup).NullText = String.Empty
                Dim acValues As New AutoCompleteStringCollection
                ' Reads the lookup table already filled into ds; only key values go into the
                ' auto-complete list, not display values.
                For Each dr As DataRow In ds.Tables(sLTB(nLookup)).Rows
                    acValues.Add(dr(sLkF(nLookup)).ToString)
                Next
                Column(nLookup).TextBox.AutoCompleteCustomSource = acValues
                Column(nLookup).TextBox.AutoCompleteSource = AutoCompleteSource.CustomSource
                Column(nLookup).TextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                TblStyle.GridColumnStyles.Add(Column(nLookup))
                nLookup += 1
            Else
                FormattedColumn(TblStyle, sField(n), sColumnNames(n), nColumnWidth(n), n)
                ' The style at position n is the one FormattedColumn just added, which holds
                ' because each earlier field added exactly one style.
                Dim txtCell As TextBox = CType(TblStyle.GridColumnStyles(n), DataGridTextBoxColumn).TextBox
                If bArrayItemHit((n + 1).ToString, sMemoFields) Then
                    txtCell.Multiline = True
                    txtCell.ScrollBars = ScrollBars.Vertical
                End If
                If bArrayItemHit((n + 1).ToString, sAutoCompleteFields) Then FormManager1.SetNamespace(txtCell, sPrimaryTable & "." & sField(n))
            End If
            ' Hiding the sort column sets its width to 0; Closing writes nColumnWidth for such a
            ' column, so the width the user had comes back when it is shown again.
            If mnuHideSortField.Checked And sField(n) = sSortField Then TblStyle.GridColumnStyles(n).Width = 0
        Next
        ' A row height of 0 or less, as before any height has been saved, leaves the grid's
        ' default row height.
        If nGridRowHeight > 0 Then TblStyle.PreferredRowHeight = nGridRowHeight
        ' Clearing first leaves a single table style, since the styles collection takes one style
        ' per mapping name.
        Datagrid1.TableStyles.Clear()
        Datagrid1.TableStyles.Add(TblStyle)
        Datagrid1.SetDataBinding(ds, sPrimaryTable)
    End Sub

    ''' <summary>
    ''' Exact, case-sensitive match of sItem against the list, and a Nothing list gives False: "3"
    ''' against {"1","3"} gives True, but " 3" gives False.
    ''' </summary>
    Private Function bArrayItemHit(ByVal sItem As String, ByVal sArray() As String) As Boolean
        If Not sArray Is Nothing Then
            For i As Int32 = 0 To sArray.GetUpperBound(0)
                If sItem = sArray(i) Then
                    Return True
                End If
            Next
        End If
        Return False

    End Function

    Private Sub frmDataGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clears the setup flag as the form closes; Load sets it again for the next opening.
        bSetupGrid = False

    End Sub

    Private Sub frmDataGrid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Showing the form and pumping messages first lets the busy label paint before the slow
        ' queries and file reading below, which run on the UI thread.
        Me.Show()
        Application.DoEvents()

        Me.Cursor = Cursors.WaitCursor
        Datagrid1.Visible = False
        lbBusylMessage.Visible = True


        bSetupGrid = True

        ' Fields are split at commas, so entries of the selected list map one to one, in order, to
        ' grid columns.
        sFieldValues = ParseLine(sSelectedFields, ",")

        ' ReDim with the field count leaves one spare slot: for 4 fields, indexes 0 to 4 exist and
        ' 0 to 3 are used.
        ReDim sFontName(sFieldValues.GetLength(0))
        ReDim fFontSize(sFieldValues.GetLength(0))
        ReDim FontStyle(sFieldValues.GetLength(0))
        ReDim sFontColor(sFieldValues.GetLength(0))
        ReDim sBackColor(sFieldValues.GetLength(0))
        ReDim Preserve sField(sFieldValues.GetLength(0))


        ' Trims spaces, a "[", spaces again, then "]", so " [Name] " ends as "Name".
        For i As Int32 = 0 To sFieldValues.GetLength(0) - 1
            sField(i) = Trim(sFieldValues(i))
            sField(i) = sField(i).Trim(New Char() {"["c})
            sField(i) = Trim(sField(i))
            sField(i) = sField(i).Trim(New Char() {"]"c})

            ' Saved appearance is applied only when there is one entry per field; otherwise every
            ' column keeps the default look because its font name stays Nothing.
            If sFieldValues.GetLength(0) = sColumnAprc.GetLength(0) Then
                If sColumnAprc(i) <> "" Then
                    sColumnAppearance = ParseLine(sColumnAprc(i), ",")
                    ' An entry holds font name, size, FontStyle as an integer (1 is Bold), fore
                    ' color and back color; mnuFontName_Click writes the same five parts in this
                    ' order.
                    sFontName(i) = sColumnAppearance(0)
                    fFontSize(i) = CType(sColumnAppearance(1), Single)
                    FontStyle(i) = CType(sColumnAppearance(2), System.Drawing.FontStyle)
                    sFontColor(i) = sColumnAppearance(3)
                    If sFontColor(i) = "0" Then sFontColor(i) = "-16777216" 'black
                    sBackColor(i) = sColumnAppearance(4)
                End If
            End If
        Next

        ReDim Preserve nColumnWidth(sFieldValues.GetLength(0))
        ' The widths file lives under the user's application data folder; DATAGRID_FILE has
        ' already appended ".dat" to its name.
        sDataGridFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & sDataGridFile

        If File.Exists(sDataGridFile) Then

            Try

                Dim fs As New FileStream(sDataGridFile, FileMode.Open)
                ' An existing but empty file gives 100 for each column; otherwise one width per
                ' line is read in field order, the order Closing writes them.
                If fs.Length = 0 Then
                    For i As Int32 = 0 To sFieldValues.GetLength(0) - 1
                        nColumnWidth(i) = 100
                    Next
                Else
                    Dim sr As New StreamReader(fs)
                    For i As Int32 = 0 To sFieldValues.GetLength(0) - 1

                        nColumnWidth(i) = CInt(sr.ReadLine)

                    Next

                End If
                fs.Close()
                fs = Nothing
            Catch ex As Exception
                MessageBox.Show(ex.Message, "ERROR (frmDataGrid_Load #1)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Else

            For i As Int32 = 0 To sFieldValues.GetLength(0) - 1

                nColumnWidth(i) = 100

            Next i

        End If

        ' A filter of "N" or empty means no WHERE clause, the same test every paging handler and
        ' GetPageNumber use. With nPageSize 50 the first page holds the 50 lowest sort values.
        If sFilter = "N" Or sFilter = "" Then
            sFirstPage = String.Format("SELECT TOP {0} {1} FROM [{2}] ORDER BY [{3}]", nPageSize, sSelectedFields, sPrimaryTable, sSortField)
        Else
            sFirstPage = String.Format("SELECT TOP {0} {1} FROM [{2}] WHERE ({3}) ORDER BY [{4}]", nPageSize, sSelectedFields, sPrimaryTable, sFilter, sSortField)

        End If

        sSQL = sFirstPage

        ' Preview mode shows the first-page SQL and closes before any connection is made, which is
        ' why Closing checks ocn for Nothing.
        If bPreviewSQL = True Then
            Me.Visible = False
            mnuShowSQL.PerformClick()
            Me.Close()
            Exit Sub
        End If
        ocn = New OleDbConnection(sCN)

        Try
            ' An open failure is only reported; the queries that follow then fail in their own
            ' handlers.
            If ocn.State = ConnectionState.Closed Then ocn.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR (frmDataGrid_Load #2)", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        sNoDupValFields = ParseLine(sNoDupValFlds, ",")
        sAutoCompleteFields = ParseLine(sAutoCompleteFlds, ",")

        ' Menu check marks come back from the shared settings table; the toggle handlers write to
        ' the same keys.
        mnuAutoPreview.Checked = CType(hshAppSettings("DataGrid_AutoPreview"), Boolean)
        mnuPreviewWinTopMost.Checked = CType(hshAppSettings("DataGrid_PreviewWindowsTopMost"), Boolean)
        mnuHideSortField.Checked = CType(hshAppSettings("DataGrid_HideSortField"), Boolean)
        mnuAutoFillCurrentDate.Checked = CType(hshAppSettings("DataGrid_AutoFillCurrentDate"), Boolean)
        mnuAllowMultiplePreviewImages.Checked = CType(hshAppSettings("DataGrid_AllowMultiplePreviewImages"), Boolean)
        mnuAutoSizePreviewImage.Checked = CType(hshAppSettings("DataGrid_AutoSizePreviewImage"), Boolean)
        mnuGoToLastRec.Checked = bGotoLastRecAutomatically
        ' nCol is still -1 here, so sAttachmentPath(nCol + 1) shows the path stored at index 0.
        mnuSetAttachPath.Text = "Set Attachment &Path [" & sAttachmentPath(nCol + 1).ToString & "]"
        mnuSetAttachField.Text = "Set Attachment &Columns [" & sAttachFlds & "]"
        mnuSetAttachmenLauncher.Text = "Set Attachment &Launcher [" & sAttachmentEXE(nCol + 1) & "]"
        mnuSetImageField.Text = "Set Image &Columns [" & sImageFlds & "]"
        mnuSetMemoFields.Text = "Set &Memo Columns [" & sMemoFlds & "]"

        mnuPageSize.Text = "Set &Page Size [" & nPageSize.ToString & "]"
        mnuAutoFillColumn.Text = "&Auto Fill Column [" & (nAutoFieldColumnNum + 1).ToString & "] When Import Image"
        mnuDefaultImageColumn.Text = "&Default Image/Attachment Column [" & (nDefaultImageColumnNum + 1).ToString & "] When Import Image/Attachment"

        mnuColToDisplayAsRecTitle.Text = "Column [" & (nColRecTitleFld + 1).ToString & "] To Display As Record &Title"
        mnuEnableToolTipInColumn.Text = "Enable &Tooltip In Column [" & (nColToolTipFld + 1).ToString & "]"
        mnuColWithUniqueValue.Text = "Columns [" & sNoDupValFlds & "] With &Unique Values"

        ' With no auto-complete list the label shows 0, the value the prompt text uses for
        ' disabled.
        If sAutoCompleteFlds Is Nothing Then
            sAutoCompleteFlds = 0
            mnuEnableAutoComplete.Text = "Enable Auto&Complete On Text Columns [" & sAutoCompleteFlds.ToString & "]"
        Else
            mnuEnableAutoComplete.Text = "Enable Auto&Complete On Text Columns [" & sAutoCompleteFlds.ToString & "]"
        End If


        mnuUpdateImageInCurrentRow.Text = "&Update Image In Current Row (" & (nRow + 1).ToString & ") x Column (" & (nCol + 1).ToString & ")"
        mnuColumnApperance.Text = "Set Column [" & CStr(nCol) & "] Appearance"
        mnuResetColumnAppearance.Text = "Reset Column [" & CStr(nCol) & "] Appearance"

        ' Empty header names default to the raw field text; the search box lists the names without
        ' brackets, which the search then uses as column names of the page table.
        sColN = ParseLine(sSelectedFields, ",")
        For i As Int32 = 0 To sColN.GetLength(0) - 1
            If sColumnNames(i) = "" Or sColumnNames(i) Is Nothing Then
                sColumnNames(i) = sColN(i)
            End If
            Dim sTmp As String = sColN(i).Replace("[", "")
            sTmp = sTmp.Replace("]", "")
            cboField.Items.Add(sTmp)
        Next

        ' A saved search index past the end of this field list falls back to the first field.
        If nSearchIndex >= cboField.Items.Count Then
            cboField.SelectedIndex = 0
        Else
            cboField.SelectedIndex = nSearchIndex
        End If

        cboConditional.SelectedIndex = nOperatorIndex

        ' Pages are counted before any page button runs, because DisplayPage and the Last and Goto
        ' handlers read lPageCount and lRecCount.
        If bInitialPage() = True Then

            GetPageNumber()

            Me.Left = nDataGridWindowsLeft
            Me.Top = nDataGridWindowsTop
            Me.Width = nDataGridWindowsWidth
            Me.Height = nDataGridWindowsHeight
            ' bGoToLastRow is set by UpdateCellImage before it closes the form, so this opening
            ' returns to page lCurrPage and reselects row nRow; clearing the flag makes it act
            ' once.
            If bGoToLastRow Then
                bGoToLastRow = False
                txtPageNum.Text = lCurrPage
                btnGoto.PerformClick()

                Datagrid1.CurrentRowIndex = nRow
                Datagrid1.UnSelect(nPreviousRow)
                Datagrid1.Select(nRow)

                nPreviousRow = nRow

            ElseIf mnuGoToLastRec.Checked Then

                ' Goes to the last page and selects its final row; with 120 records at 50 per page
                ' that is page 3 and row index 19.
                btnLast.PerformClick()

                If ds.Tables(sPrimaryTable).Rows.Count > 0 Then
                    nRow = ds.Tables(sPrimaryTable).Rows.Count - 1
                    Datagrid1.CurrentRowIndex = nRow
                    Datagrid1.UnSelect(nPreviousRow)
                    Datagrid1.Select(nRow)

                    nPreviousRow = nRow
                End If
            Else
                ' As on the two paths above, this reaches DisplayPage, whose first call builds the
                ' column styles.
                btnFirst.PerformClick()
            End If

            If ds.Tables(sPrimaryTable).Rows.Count > 0 Then
                ' The caption shows column nColRecTitleFld of row nRow when that row exists on
                ' this page and isn't null.
                If nRow < ds.Tables(sPrimaryTable).Rows.Count AndAlso Not IsDBNull(ds.Tables(sPrimaryTable).Rows(nRow).Item(nColRecTitleFld)) Then _
                    Datagrid1.CaptionText = CStr(ds.Tables(sPrimaryTable).Rows(nRow).Item(nColRecTitleFld))

                ' This page's row count becomes the baseline btnUpdate compares against.
                lLastNumRec = ds.Tables(sPrimaryTable).Rows.Count

            End If
        Else
            Me.Close()
        End If

        PICT.TopMost = CType(hshAppSettings("DataGrid_PreviewWindowsTopMost"), Boolean)

        lbBusylMessage.Visible = False
        Datagrid1.Visible = True
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub mnuResetColumnAppearance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuResetColumnAppearance.Click
        ' An empty entry makes the next Load leave this column's font name Nothing, so it paints
        ' with the defaults.
        sColumnAprc(nCol) = Nothing
        bRestartGrid = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Opens the font dialog seeded with the column's current font and color; on OK it stores font,
    ''' size, style and color, gives a default back color when none is set, writes the five-part
    ''' entry Load parses and closes with bRestartGrid set. nCol below 0 means no cell has been
    ''' clicked yet.
    ''' </summary>
    Private Sub mnuFontName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFontName.Click

        If nCol < 0 Then
            MessageBox.Show("Please click to select a column first.", "COLUMN APPEARANCE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            With FontDialog1
                .ShowColor = True

                If sFontName(nCol) Is Nothing = False And fFontSize(nCol) > 0 Then
                    .Font = New Font(sFontName(nCol), fFontSize(nCol), FontStyle(nCol))
                End If
                .Color = Color.FromArgb(CType(sFontColor(nCol), Int32))
                If .ShowDialog = DialogResult.OK Then
                    sFontName(nCol) = .Font.Name
                    fFontSize(nCol) = .Font.Size
                    FontStyle(nCol) = .Font.Style


                    sFontColor(nCol) = Convert.ToString(.Color.ToArgb)
                    If sFontColor(nCol) = "0" Then sFontColor(nCol) = "-16777216" 'black

                    If sBackColor(nCol) Is Nothing Then sBackColor(nCol) = "-256"

                    sColumnAprc(nCol) = sFontName(nCol) & "," & fFontSize(nCol) & "," & CType(FontStyle(nCol), Int32) & "," & sFontColor(nCol) & "," & sBackColor(nCol)

                    bRestartGrid = True
                    Me.Close()


                End If
            End With

        End If

    End Sub
    ''' <summary>
    ''' Raised for each cell the formattable columns paint; e.Column is the position passed to
    ''' FormattedColumn, so it indexes the appearance arrays directly. A new Font and two brushes
    ''' are made per call, and a column with no font name keeps the grid's defaults.
    ''' </summary>
    Private Sub FormatGridCells(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)


        If sFontName(e.Column) Is Nothing = False Then

            e.TextFont = New Font(sFontName(e.Column), fFontSize(e.Column), FontStyle(e.Column))
            e.ForeBrush = New SolidBrush(Color.FromArgb(CType(sFontColor(e.Column), Int32)))
            e.BackBrush = New SolidBrush(Color.FromArgb(CType(sBackColor(e.Column), Int32)))

        End If

    End Sub

    ''' <summary>
    ''' The chosen back color goes only into sColumnAprc, combined with the column's current font
    ''' parts, and takes effect when the next Load parses it; cancelling changes nothing.
    ''' </summary>
    Private Sub mnuBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBackColor.Click

        If nCol < 0 Then
            MessageBox.Show("Please click to select a column first.", "COLUMN APPEARANCE", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else


            With ColorDialog1

                .Color = Color.FromArgb(CType(sBackColor(nCol), Int32))


                If .ShowDialog = DialogResult.OK Then

                    ' The entry needs all five parts, so a column without a font name or size is
                    ' refused here.
                    If sFontName(nCol) = Nothing Or fFontSize(nCol) = 0 Then
                        MessageBox.Show("Please set font name, size, and style first.", "COLUMN BACKGROUND COLOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        sColumnAprc(nCol) = sFontName(nCol) & "," & fFontSize(nCol) & "," & CType(FontStyle(nCol), Int32) & "," & sFontColor(nCol) & "," & Convert.ToString(.Color.ToArgb)

                        bRestartGrid = True
                        Me.Close()
                    End If
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Counts the primary table's rows under the same filter the pages use, then rounds the page
    ''' count up: 101 records at 50 per page give (101 + 49) \ 50 = 3, and 0 records give 0 pages.
    ''' If the count fails, lRecCount keeps its previous value and the page count is recomputed from
    ''' that.
    ''' </summary>
    Private Sub GetPageNumber()

        Dim cmd As OleDbCommand
        If sFilter = "N" Or sFilter = "" Then
            cmd = New OleDbCommand("SELECT COUNT(*) FROM [" & sPrimaryTable & "]", ocn)
        Else
            cmd = New OleDbCommand("SELECT COUNT(*) FROM [" & sPrimaryTable & "]" & " WHERE (" & sFilter & ")", ocn)

        End If

        Try
            lRecCount = CType(cmd.ExecuteScalar, Int32)
        Catch ex As Exception
            MessageBox.Show(Err.Description, "ERROR (GetPageNumber)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        lPageCount = (lRecCount + nPageSize - 1) \ nPageSize

        Me.Text = sGridTitle()

    End Sub

    ''' <summary>
    ''' Builds the window title and, as a side effect, sets the " of N" page label. The "#,###"
    ''' format shows 1234 as "1,234" and 0 as an empty string, and counts of 0 or 1 take the
    ''' singular word.
    ''' </summary>
    Private Function sGridTitle() As String

        lblRecords.Text = " of " & lPageCount.ToString

        Dim sTmp As String
        If lRecCount > 1 Then
            sTmp = String.Format("{0} [{1:#,###} records]", sQueryName, lRecCount)
        Else
            sTmp = String.Format("{0} [{1:#,###} record]", sQueryName, lRecCount)

        End If
        ' DoEvents lets the updated label repaint while the search or import that called this is
        ' still running.
        Application.DoEvents()
        Return sTmp

    End Function
    ''' <summary>
    ''' Saves grid state only when bSaveGrid is on, the query loaded without error and the page has
    ''' rows: it reads the height of the first data row, stores window placement, closes the
    ''' connection and writes one width per field to the file Load reads.
    ''' </summary>
    Private Sub frmDataGrid_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing


        If bSaveGrid Then
            If Not bQryError Then
                If ds.Tables.Count > 0 Then
                    If ds.Tables(sPrimaryTable).Rows.Count > 0 Then
                        Try


                            Dim prop As PropertyInfo
                            Dim oDataGridRows As System.Array

                            Dim oAL As New ArrayList
                            ' The actual row height is read through the grid's non-public
                            ' DataGridRows getter by reflection; rows whose type name ends in
                            ' DataGridRelationshipRow are collected, and the first one's Height
                            ' becomes nGridRowHeight, which SetupGrid applies on the next opening.
                            Dim mtd As MethodInfo = Me.Datagrid1.GetType().GetMethod("get_DataGridRows", BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy)
                            oDataGridRows = CType(mtd.Invoke(Datagrid1, Nothing), System.Array)

                            For Each oRow As Object In oDataGridRows
                                If oRow.ToString.EndsWith("DataGridRelationshipRow") = True Then
                                    oAL.Add(oRow)
                                End If
                            Next
                            prop = oAL(0).GetType().GetProperty("Height")
                            nGridRowHeight = CType(prop.GetValue(oAL(0), Nothing), Int32)

                            nDataGridWindowsLeft = Me.Left
                            nDataGridWindowsTop = Me.Top
                            nDataGridWindowsWidth = Me.Width
                            nDataGridWindowsHeight = Me.Height


                            ' The connection is closed before the widths file is written, since
                            ' nothing reads from it once the form is closing.
                            ocn.Close()
                            ocn.Dispose()

                            Dim sw As StreamWriter
                            sw = File.CreateText(sDataGridFile)

                            Dim nColumnCount As Int32 = sFieldValues.GetLength(0)


                            ' Lines go in field order, one width each, matching the order Load
                            ' reads them back.
                            For i As Int32 = 0 To nColumnCount - 1

                                ' The sort column, hidden by a width of 0, keeps the width it had.
                                sw.WriteLine(If(sField(i) = sSortField And TblStyle.GridColumnStyles(i).Width = 0, nColumnWidth(i), TblStyle.GridColumnStyles(i).Width))

                            Next

                            sw.Close()
                            sw = Nothing

                        Catch ex As Exception
                            MessageBox.Show(ex.Message, "ERROR (frmDataGrid_Closing)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                End If
            End If
        End If
        ' The connection is closed on every way out; a preview of the SQL never opened one.
        If Not ocn Is Nothing Then ocn.Dispose()


    End Sub

    ''' <summary>
    ''' Keeps the form at least 700 by 300. Setting Width or Height raises Resize again, so the
    ''' layout below runs in that nested call: a width of 650 becomes 700 and the second Resize
    ''' places the controls.
    ''' </summary>
    Private Sub frmDataGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Width < 700 Then
            Me.Width = 700
            Exit Sub
        ElseIf Me.Height < 300 Then
            Me.Height = 300
            Exit Sub
        End If
        ' The grid fills the client area less 20 pixels across and 80 down for the controls; the
        ' busy label is centred and the exit button kept 70 pixels from the right edge.
        Datagrid1.Width = Me.ClientSize.Width - 20
        Datagrid1.Height = Me.ClientSize.Height - 80
        lbBusylMessage.Left = CInt(0.5 * (Me.ClientSize.Width - lbBusylMessage.Width))
        lbBusylMessage.Top = CInt(0.5 * Me.ClientSize.Height)
        btnExit.Left = Me.ClientSize.Width - 70


    End Sub


    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.Close()
    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Write-only settings assigned before the form loads; Load and the handlers read the backing
    ''' fields as they are, with no checks here.
    ''' </summary>
    Public WriteOnly Property CONNECT_STRING() As String
        Set(ByVal Value As String)
            sCN = Value
        End Set
    End Property
    Public WriteOnly Property DB_NAME() As String
        Set(ByVal Value As String)
            sDB = Value
        End Set
    End Property
    Public WriteOnly Property PRIMARY_TABLE() As String
        Set(ByVal Value As String)
            sPrimaryTable = Value
        End Set
    End Property
    Public WriteOnly Property ALL_FIELDS() As System.Array
        Set(ByVal Value As System.Array)
            sAllF = Value
        End Set
    End Property
    Public WriteOnly Property SELECT_STRING() As String
        Set(ByVal Value As String)
            sSelectedFields = Value
        End Set
    End Property
    Public WriteOnly Property PRIMARY_FIELD() As String
        Set(ByVal Value As String)
            sPrimaryField = Value
        End Set
    End Property
    Public WriteOnly Property PRIMARY_KEY() As String
        Set(ByVal Value As String)
            sPrimaryKey = Value
        End Set
    End Property
    Public WriteOnly Property UNIQUE_COLUMN() As System.Collections.Hashtable
        Set(ByVal Value As System.Collections.Hashtable)
            UniqueColumn = Value
        End Set
    End Property
    Public WriteOnly Property KEY_COLUMN() As System.Collections.Hashtable
        Set(ByVal Value As System.Collections.Hashtable)
            KeyColumn = Value
        End Set
    End Property

    Public WriteOnly Property AUTOINCREMENT_COLUMN() As System.Collections.Hashtable
        Set(ByVal Value As System.Collections.Hashtable)
            AutoIncColumn = Value
        End Set
    End Property
    Public WriteOnly Property PRIMARY_KEY_INDEX() As Int32
        Set(ByVal Value As Int32)
            nPrimaryKeyIndex = Value
        End Set
    End Property

    Public WriteOnly Property SORT_FIELD() As String
        Set(ByVal Value As String)
            sSortField = Value
        End Set
    End Property
    Public WriteOnly Property DATA_TYPE() As System.Collections.Hashtable
        Set(ByVal Value As System.Collections.Hashtable)
            FieldDataType = Value
        End Set
    End Property
    Public WriteOnly Property FIELD_SIZE() As System.Collections.Hashtable
        Set(ByVal Value As System.Collections.Hashtable)
            FieldSize = Value
        End Set
    End Property

    Public WriteOnly Property QUERY_NAME() As String
        Set(ByVal Value As String)
            sQueryName = Value
        End Set
    End Property

    ''' <summary>
    ''' The value has to be a String array; each entry is a lookup spec in the form bInitialPage
    ''' parses.
    ''' </summary>
    Public WriteOnly Property LOOKUP_TABLES() As System.Array
        Set(ByVal Value As System.Array)
            sLookupTables = CType(Value, String())

        End Set
    End Property
    ''' <summary>
    ''' Needs a Boolean array with one flag per selected field, since SetupGrid reads it by column
    ''' index.
    ''' </summary>
    Public WriteOnly Property IS_LOOKUP_FIELD() As System.Array
        Set(ByVal Value As System.Array)
            bLkUpFields = CType(Value, Boolean())

        End Set
    End Property
    Public WriteOnly Property DATAGRID_FILE() As String
        Set(ByVal Value As String)
            ' Stored with ".dat" added; Load prefixes the application data folder.
            sDataGridFile = Value & ".dat"
        End Set
    End Property
    Public WriteOnly Property FILTER() As String
        Set(ByVal Value As String)
            ' Text of a WHERE condition, or "N" or empty for none; the queries place it inside
            ' parentheses.
            sFilter = Value
        End Set
    End Property

    Private Sub btnFirstPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click

        ' Restores the first-page query built in Load and shows page 1.
        sSQL = sFirstPage

        DisplayPage(1, sSQL)
    End Sub

    ''' <summary>
    ''' Builds the previous page from the first row's sort value: the inner query takes the
    ''' nPageSize values just below it in descending order, and the outer query returns those rows
    ''' ascending. A page showing sort values 51 to 100 at 50 per page gets 50 down to 1 inside,
    ''' shown as 1 to 50. The value goes into the SQL as a literal, so single quotes are doubled
    ''' first.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Dim s As String = CStr(ds.Tables(sPrimaryTable).Rows(0).Item(sSortField))
        s = s.Replace("'", "''")
        If sFilter = "N" Or sFilter = "" Then
            Dim dt As Object = FieldDataType(sSortField)
            ' The sort field's type code picks the literal form: quoted for the codes marked
            ' character and timestamp, inside #...# for date time, and bare for any other type,
            ' such as numbers.
            If dt = "129" OrElse dt = "130" Then 'character
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE [{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE [{6}] < '{7}' ORDER BY [{8}] DESC) ORDER BY [{9}]", sSelectedFields, sPrimaryTable, sSortField, nPageSize, sSortField, sPrimaryTable, sSortField, s, sSortField, sSortField)
            ElseIf dt = "7" Then 'date time
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE [{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE [{6}] < #{7}# ORDER BY [{8}] DESC) ORDER BY [{9}]", sSelectedFields, sPrimaryTable, sSortField, nPageSize, sSortField, sPrimaryTable, sSortField, s, sSortField, sSortField)
            ElseIf dt = "135" Then 'timestamp
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE [{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE [{6}] < '{7}' ORDER BY [{8}] DESC) ORDER BY [{9}]", sSelectedFields, sPrimaryTable, sSortField, nPageSize, sSortField, sPrimaryTable, sSortField, s, sSortField, sSortField)
            Else
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE [{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE [{6}] < {7} ORDER BY [{8}] DESC) ORDER BY [{9}]", sSelectedFields, sPrimaryTable, sSortField, nPageSize, sSortField, sPrimaryTable, sSortField, s, sSortField, sSortField)
            End If
        Else

            ' A filter applies both inside, so the previous nPageSize matching rows are chosen,
            ' and outside, so only matching rows come back.
            Dim dt As Object = FieldDataType(sSortField)
            If dt = "129" OrElse dt = "130" Then 'character
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE ([{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE [{6}] < '{7}' AND ({8}) ORDER BY [{9}] DESC)) AND ({10}) ORDER BY [{11}]", sSelectedFields, sPrimaryTable, sSortField, nPageSize, sSortField, sPrimaryTable, sSortField, s, sFilter, sSortField, sFilter, sSortField)
            ElseIf dt = "7" Then 'date time
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE ([{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE [{6}] < #{7}# AND ({8}) ORDER BY [{9}] DESC)) AND ({10}) ORDER BY [{11}]", sSelectedFields, sPrimaryTable, sSortField, nPageSize, sSortField, sPrimaryTable, sSortField, s, sFilter, sSortField, sFilter, sSortField)
            ElseIf dt = "135" Then 'timestamp
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE ([{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE [{6}] < '{7}' AND ({8}) ORDER BY [{9}] DESC)) AND ({10}) ORDER BY [{11}]", sSelectedFields, sPrimaryTable, sSortField, nPageSize, sSortField, sPrimaryTable, sSortField, s, sFilter, sSortField, sFilter, sSortField)
            Else
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE ([{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE [{6}] < {7} AND ({8}) ORDER BY [{9}] DESC)) AND ({10}) ORDER BY [{11}]", sSelectedFields, sPrimaryTable, sSortField, nPageSize, sSortField, sPrimaryTable, sSortField, s, sFilter, sSortField, sFilter, sSortField)
            End If

        End If

        DisplayPage(lCurrPage - 1, sSQL)

    End Sub

    ''' <summary>
    ''' Builds the next page as the nPageSize rows whose sort value follows the last row's value on
    ''' this page, ordered ascending; literal forms follow the same type codes as btnPrevious_Click.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Reads the last row of the current page, so the page has to hold at least one row.
        Dim s As String = CStr(ds.Tables(sPrimaryTable).Rows(ds.Tables(sPrimaryTable).Rows.Count - 1).Item(sSortField))

        s = s.Replace("'", "''")
        If sFilter = "N" Or sFilter = "" Then
            Dim dt As Object = FieldDataType(sSortField)
            If dt = "129" OrElse dt = "130" Then 'character
                sSQL = String.Format("SELECT TOP {0} {1} FROM [{2}] WHERE [{3}] > '{4}' ORDER BY [{5}]", nPageSize, sSelectedFields, sPrimaryTable, sSortField, s, sSortField)
            ElseIf dt = "7" Then 'date time
                sSQL = String.Format("SELECT TOP {0} {1} FROM [{2}] WHERE [{3}] > #{4}# ORDER BY [{5}]", nPageSize, sSelectedFields, sPrimaryTable, sSortField, s, sSortField)
            ElseIf dt = "135" Then 'timestamp
                sSQL = String.Format("SELECT TOP {0} {1} FROM [{2}] WHERE [{3}] > '{4}' ORDER BY [{5}]", nPageSize, sSelectedFields, sPrimaryTable, sSortField, s, sSortField)
            Else
                sSQL = String.Format("SELECT TOP {0} {1} FROM [{2}] WHERE [{3}] > {4} ORDER BY [{5}]", nPageSize, sSelectedFields, sPrimaryTable, sSortField, s, sSortField)
            End If
        Else
            Dim dt As Object = FieldDataType(sSortField)
            If dt = "129" OrElse dt = "130" Then 'character
                sSQL = String.Format("SELECT TOP {0} {1} FROM [{2}] WHERE [{3}] > '{4}' AND ({5}) ORDER BY [{6}]", nPageSize, sSelectedFields, sPrimaryTable, sSortField, s, sFilter, sSortField)
            ElseIf dt = "7" Then 'date time
                sSQL = String.Format("SELECT TOP {0} {1} FROM [{2}] WHERE [{3}] > #{4}# AND ({5}) ORDER BY [{6}]", nPageSize, sSelectedFields, sPrimaryTable, sSortField, s, sFilter, sSortField)
            ElseIf dt = "135" Then 'timestamp
                sSQL = String.Format("SELECT TOP {0} {1} FROM [{2}] WHERE [{3}] > '{4}' AND ({5}) ORDER BY [{6}]", nPageSize, sSelectedFields, sPrimaryTable, sSortField, s, sFilter, sSortField)
            Else
                sSQL = String.Format("SELECT TOP {0} {1} FROM [{2}] WHERE [{3}] > {4} AND ({5}) ORDER BY [{6}]", nPageSize, sSelectedFields, sPrimaryTable, sSortField, s, sFilter, sSortField)
            End If
        End If

        DisplayPage(lCurrPage + 1, sSQL)


    End Sub

    ''' <summary>
    ''' Takes only the rows on the last page: n = lRecCount - nPageSize * (lPageCount - 1), so 120
    ''' records at 50 per page give 120 - 100 = 20; the inner query takes the 20 highest sort values
    ''' and the outer one reorders them ascending.
    ''' </summary>
    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        Dim n As Int32 = lRecCount - nPageSize * (lPageCount - 1)
        If sFilter = "N" Or sFilter = "" Then
            sSQL = String.Format("SELECT {0} FROM [{1}] WHERE [{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] ORDER BY [{6}] DESC) ORDER BY [{7}]", sSelectedFields, sPrimaryTable, sSortField, n, sSortField, sPrimaryTable, sSortField, sSortField)
        Else
            sSQL = String.Format("SELECT {0} FROM [{1}] WHERE ([{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE ({6}) ORDER BY [{7}] DESC)) AND ({8}) ORDER BY [{9}]", sSelectedFields, sPrimaryTable, sSortField, n, sSortField, sPrimaryTable, sFilter, sSortField, sFilter, sSortField)
        End If
        DisplayPage(lPageCount, sSQL)

    End Sub

    ''' <summary>
    ''' Jumps to page n by taking the first nPageSize * n sort values ascending, then the top nTop
    ''' of those descending, then reordering ascending. For page 2 at 50 per page that is the first
    ''' 100 values, then the highest 50 of them, which are rows 51 to 100.
    ''' </summary>
    Private Sub btnGoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGoto.Click
        If txtPageNum.Text = "" Then
            MessageBox.Show("Please enter a page number!", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Text that isn't a whole number makes this conversion throw before the range check.
        Dim n As Int32 = CType(txtPageNum.Text, Int32)
        If n < 1 Or n > lPageCount Then
            MessageBox.Show("Page # must be in the range [1," & lPageCount.ToString & "]", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The last page holds only the rows that remain, as btnLast_Click takes them.
        Dim nTop As Int32 = Math.Min(nPageSize, lRecCount - nPageSize * (n - 1))
        Try
            If sFilter = "N" Or sFilter = "" Then
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE [{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE [{6}] IN (SELECT TOP {7} [{8}] FROM [{9}] ORDER BY [{10}]) ORDER BY [{11}] DESC) ORDER BY [{12}]", sSelectedFields, sPrimaryTable, sSortField, nTop, sSortField, sPrimaryTable, sSortField, nPageSize * n, sSortField, sPrimaryTable, sSortField, sSortField, sSortField)
            Else
                ' The filtered form reuses placeholder {6} for the filter in both subqueries, so
                ' ranking and final selection count only matching rows.
                sSQL = String.Format("SELECT {0} FROM [{1}] WHERE [{2}] IN (SELECT TOP {3} [{4}] FROM [{5}] WHERE ({6}) AND [{7}] IN (SELECT TOP {8} [{9}] FROM [{10}] WHERE ({6}) ORDER BY [{11}]) ORDER BY [{12}] DESC) ORDER BY [{13}]", sSelectedFields, sPrimaryTable, sSortField, nTop, sSortField, sPrimaryTable, sFilter, sSortField, nPageSize * n, sSortField, sPrimaryTable, sSortField, sSortField, sSortField)

            End If
            DisplayPage(n, sSQL)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR (btnGoto_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Sends all pending changes in ds through the adapter's generated commands. The local
    ''' lRecCount, which hides the field, is the page table's row count before the update; a count
    ''' above lLastNumRec closes the form with bRestartGrid set, otherwise only the record and page
    ''' counts are refreshed. For example 50 loaded rows plus one new row give 51 &gt; 50 and a
    ''' restart.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Dim lRecCount As Int64 = ds.Tables(sPrimaryTable).Rows.Count

        Try
            oda.Update(ds)
            If lRecCount > lLastNumRec Then

                bRestartGrid = True
                Me.Close()
                Exit Sub
            End If

            GetPageNumber()


        Catch ex As Exception
            MessageBox.Show(Err.Description, "ERROR (btnUpdate_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub frmDataGrid_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        btnExit.Focus()

    End Sub

    ''' <summary>
    ''' Copies the clicked row into a new row. Columns marked unique or key, or listed as
    ''' no-duplicate by 1-based number, need a new value and are prompted for with the old one as
    ''' default; auto-increment columns among them stay empty for the database, and other columns
    ''' are copied. Cancelling or clearing a prompt abandons the whole copy before anything is
    ''' added.
    ''' </summary>
    Private Sub btnCopyRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyRow.Click

        Dim dr As DataRow = ds.Tables(sPrimaryTable).Rows(nRow)
        Dim dNewRow As DataRow = ds.Tables(sPrimaryTable).NewRow

        Dim sUniqueVal As String
        For n As Int32 = 0 To ds.Tables(sPrimaryTable).Columns.Count - 1
            ' Table columns are matched to sField by position, so the table's column order has to
            ' follow the selected field list.
            Dim bResult As Object = UniqueColumn.Item(sField(n)) Or KeyColumn.Item(sField(n))
            If CBool(bResult Or bArrayItemHit((n + 1).ToString, sNoDupValFields)) Then
                If Not AutoIncColumn.Item(sField(n)) Then
                    sUniqueVal = InputBox("Enter unique value for """ & ds.Tables(sPrimaryTable).Columns(n).ToString & """" _
                        & " (must be different than " & """" & ds.Tables(sPrimaryTable).Rows(nRow).Item(n) & ControlChars.Quote, "COLUMN WITH UNIQUE VALUE", CType(dr(n), String))


                    If sUniqueVal = "" Then
                        Exit Sub
                    End If
                    dNewRow(n) = sUniqueVal
                End If
            Else
                dNewRow(n) = dr(n)
            End If
        Next n


        Try
            ' nRow is refreshed from the grid's current row; the update then sends the new row and
            ' the form closes with bRestartGrid set.
            nRow = Datagrid1.CurrentRowIndex
            ds.Tables(sPrimaryTable).Rows.Add(dNewRow)

            oda.Update(ds)

            bRestartGrid = True
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Err.Description, "ERROR (btnCopyRow_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub mnuHideSortField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHideSortField.Click
        ' The new state goes to the settings table and the form closes, because the width 0 is
        ' applied only when SetupGrid builds the styles.
        mnuHideSortField.Checked = Not mnuHideSortField.Checked
        hshAppSettings("DataGrid_HideSortField") = mnuHideSortField.Checked
        bRestartGrid = True
        Me.Close()
    End Sub

    Private Sub Datagrid1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Datagrid1.MouseDown


    End Sub

    ''' <summary>
    ''' -1 until a cell is clicked; menu handlers check for a negative value, and the import
    ''' handlers substitute the default image column.
    ''' </summary>
    Private nCol As Int32 = -1
    Private nPreviousRow As Int32

    ''' <summary>
    ''' On a left click it records the current cell and refreshes the column-dependent menu labels;
    ''' for a cell click it either prepares the add-new row or, on an existing row, sets the
    ''' caption, opens an attachment and flips a Boolean. Image columns then preview their file or
    ''' ask for one. Any other button goes straight to UpdateCellImage.
    ''' </summary>
    Private Sub Datagrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Datagrid1.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then

            Dim hti As System.Windows.Forms.DataGrid.HitTestInfo = Datagrid1.HitTest(e.X, e.Y)
            nRow = Datagrid1.CurrentCell.RowNumber
            nCol = Datagrid1.CurrentCell.ColumnNumber


            mnuColumnApperance.Text = "Set Column [" & CType(nCol, String) & "] Appearance"
            mnuResetColumnAppearance.Text = "Reset Column [" & CType(nCol, String) & "] Appearance"

            If Not sAttachmentPath(nCol) Is Nothing Then
                mnuSetAttachPath.Text = "Set Attachment &Path [" & sAttachmentPath(nCol).ToString & "]"
            End If


            If hti.Type = DataGrid.HitTestType.Cell Then


                ' A row index equal to the table's row count is the grid's add-new line; with 50
                ' rows that is index 50, and only there, with auto-fill on, is a prefilled row
                ' added.
                If nRow >= ds.Tables(sPrimaryTable).Rows.Count Then 'add row
                    If mnuAutoFillCurrentDate.Checked Then
                        If nRow <> -1 Then
                            Dim dr As DataRow = ds.Tables(sPrimaryTable).NewRow
                            For n As Int32 = 0 To ds.Tables(sPrimaryTable).Columns.Count - 1
                                ' Date-typed columns (Date and DBTimeStamp) get today's date and
                                ' Boolean columns get False, so the new row starts with these filled.
                                If FieldDataType(sField(n)) = OleDbType.Date Or FieldDataType(sField(n)) = OleDbType.DBTimeStamp Then
                                    dr(n) = Format(Now, "M/d/yyyy")
                                ElseIf FieldDataType(sField(n)) = OleDbType.Boolean Then
                                    dr(n) = False
                                End If
                            Next n
                            ds.Tables(sPrimaryTable).Rows.Add(dr)
                        End If
                    End If
                Else 'EDIT row

                    If IsDBNull(ds.Tables(sPrimaryTable).Rows(nRow).Item(nColRecTitleFld)) Then
                        Datagrid1.CaptionText = ""
                    Else
                        Datagrid1.CaptionText = CStr(ds.Tables(sPrimaryTable).Rows(nRow).Item(nColRecTitleFld))
                    End If

                    If bArrayItemHit((nCol + 1).ToString, sAttachmentFields) = True Then
                        ' An attachment's full path is the column's attachment folder plus the
                        ' cell text. When that file is missing the user picks one; the cell gets
                        ' only its file name, while the chosen full path is what gets opened.
                        Dim sAttachment As String = sAttachmentPath(nCol) & ds.Tables(sPrimaryTable).Rows(nRow).Item(nCol)
                        If Not File.Exists(sAttachment) Then
                            OpenFileDialog1.Title = "Select Attachment File To Open"
                            OpenFileDialog1.Filter = "All Files|*.*"
                            OpenFileDialog1.InitialDirectory = sAttachmentPath(nCol)
                            If OpenFileDialog1.ShowDialog = DialogResult.OK Then
                                sAttachment = OpenFileDialog1.FileName
                                ds.Tables(sPrimaryTable).Rows(nRow).Item(nCol) = Path.GetFileName(sAttachment)

                            End If
                        End If

                        If File.Exists(sAttachment) Then

                            ' With no launcher set for the column, the file is opened by the shell
                            ' through Process.Start; otherwise the launcher runs with the file
                            ' path as its argument, provided the launcher file exists.
                            If sAttachmentEXE(nCol) Is Nothing = True Or sAttachmentEXE(nCol) = "" Then
                                Try
                                    Process.Start(sAttachment)
                                Catch ex As Exception
                                    MessageBox.Show(ex.Message, "ERROR (Datagrid1_MouseUp)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub
                                End Try

                            Else
                                If File.Exists(sAttachmentEXE(nCol)) = True Then
                                    Process.Start(sAttachmentEXE(nCol), sAttachment)

                                Else
                                    MessageBox.Show("""" & sAttachmentEXE(nCol) & """ not exists!" & vbCrLf & "Please select a valid attachment launcher" & " or clear the attachment launcher.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If


                            End If

                        End If


                    End If

                    ' Boolean columns flip on each click, and a null cell becomes True.
                    If FieldDataType(sField(nCol)) = OleDbType.Boolean Then
                        If IsDBNull(Datagrid1(hti.Row, nCol)) Then
                            Datagrid1(hti.Row, nCol) = True
                        Else
                            Datagrid1(hti.Row, nCol) = Not CBool(Datagrid1(hti.Row, nCol))
                        End If
                    End If
                End If

                mnuUpdateImageInCurrentRow.Text = "&Update Image In Current Row (" & (nRow + 1).ToString & ") x Column (" & (nCol + 1).ToString & ")"
            End If


            ' Image columns are listed by 1-based number. An existing image is shown through
            ' DisplayImage.exe in the application folder, given the quoted path, "~" and True or
            ' False for auto-size; a missing image opens the replace-image dialog instead.
            If bArrayItemHit((nCol + 1).ToString, sImageFields) Then


                Dim sImageLauncher As String = sAppPath & "DisplayImage.exe"
                Dim sPreviewImage As String = PictureColumn.PicturesPath & Datagrid1(Datagrid1.CurrentRowIndex, nCol)
                If File.Exists(sPreviewImage) Then
                    Dim sCmdParameters As String = """" & sPreviewImage & """" & "~" & mnuAutoSizePreviewImage.Checked.ToString
                    If File.Exists(sImageLauncher) Then
                        Dim myProcess As Process = Process.Start(sImageLauncher, sCmdParameters)

                        ' Unless multiple previews are allowed, the handler waits here until the
                        ' preview program exits, and the grid does not respond meanwhile.
                        If mnuAllowMultiplePreviewImages.Checked = False Then myProcess.WaitForExit()

                    Else
                        MessageBox.Show("""" & sImageLauncher & """ does not exist!", "ERROR (PictureColumn_Click)", MessageBoxButtons.OK)


                    End If

                Else
                    mnuUpdateImageInCurrentRow.PerformClick()
                    Exit Sub
                End If
            End If

        Else
            UpdateCellImage()
        End If


    End Sub

    Private Sub mnuAutoFillCurrentDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoFillCurrentDate.Click

        mnuAutoFillCurrentDate.Checked = Not mnuAutoFillCurrentDate.Checked
        ' Read when rows are added by MouseUp, btnImportImage_Click and ImportFolders.
        hshAppSettings("DataGrid_AutoFillCurrentDate") = mnuAutoFillCurrentDate.Checked
    End Sub

    Private Sub mnuSetImageField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetImageField.Click
        Dim sImgField As String

        ' A list of "-1" offers the clicked column's 1-based number as the default, otherwise the
        ' current list is offered; a new list closes the form with bRestartGrid set.
        If sImageFlds = "-1" Then
            sImgField = InputBox("Column numbers to set as image colums?" & vbNewLine & "(Use , for multiple columns; Use 0 to disable image columns)", "SET IMAGE COLUMNS", CType(nCol + 1, String))
        Else
            sImgField = InputBox("Column numbers to set as image colums?" & vbNewLine & "(Use , for multiple columns; Use 0 to disable image columns)", "SET IMAGE COLUMNS", sImageFlds)

        End If
        If sImgField <> "" Then
            sImageFlds = sImgField
            sImageFields = ParseLine(sImageFlds, ",")

            bRestartGrid = True
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Replaces the image file name in the selected cell. It needs an image path of 4 or more
    ''' characters and a picture column, then a row and a column. The dialog starts at the existing
    ''' image when that file exists; the chosen file's name is stored and sent with oda.Update, and
    ''' the form closes with bRestartGrid and bGoToLastRow set so the next Load returns to this page
    ''' and row.
    ''' </summary>
    Private Sub UpdateCellImage()
        Try
            If sImagePath.Length < 4 Or PictureColumn.PicturesPath = Nothing Then
                MessageBox.Show("Please set a valid image path first!", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If nRow < 0 Then
                MessageBox.Show("Please select a row!", "WARNING!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf nCol < 0 Then
                MessageBox.Show("Please select a column!", "WARNING!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else

                Dim sExistingImage As String = PictureColumn.PicturesPath & Datagrid1(Datagrid1.CurrentRowIndex, nCol)
                OpenFileDialog1.Filter = "Image Files|*.gif;*.jpg;*.bmp"
                If File.Exists(sExistingImage) Then
                    OpenFileDialog1.FileName = sExistingImage
                End If
                OpenFileDialog1.InitialDirectory = sImagePath
                If OpenFileDialog1.ShowDialog = DialogResult.OK Then
                    sExistingImage = OpenFileDialog1.FileName
                    ' Only the file name is stored, because the picture column joins PicturesPath
                    ' to the cell text, so the file is expected in that folder.
                    sExistingImage = Path.GetFileName(sExistingImage)
                    Dim dr As DataRow = ds.Tables(sPrimaryTable).Rows(nRow)

                    Try

                        dr.Item(sField(nCol)) = sExistingImage

                        oda.Update(ds)

                        bRestartGrid = True
                        bGoToLastRow = True

                        Me.Close()
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "ERROR #1 (UpdateCellImage)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                    Me.Close()
                End If
            End If
        Catch ex As Exception
            If Err.Number = 91 Then
                MessageBox.Show("Please set a valid image path first!", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else

                MessageBox.Show(ex.Message, "ERROR #2 (UpdateCellImage)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub
    Private Sub mnuUpdateImageInCurrentRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdateImageInCurrentRow.Click
        UpdateCellImage()
    End Sub

    Private Sub mnuAllowMultiplePreviewImages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAllowMultiplePreviewImages.Click
        ' Read by MouseUp: when off, opening a preview waits for the preview program to exit.
        mnuAllowMultiplePreviewImages.Checked = Not mnuAllowMultiplePreviewImages.Checked
        hshAppSettings("DataGrid_AllowMultiplePreviewImages") = mnuAllowMultiplePreviewImages.Checked
    End Sub

    Private Sub mnuAutoSizePreviewImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoSizePreviewImage.Click
        ' Passed to the preview program as the True or False after "~".
        mnuAutoSizePreviewImage.Checked = Not mnuAutoSizePreviewImage.Checked
        hshAppSettings("DataGrid_AutoSizePreviewImage") = mnuAutoSizePreviewImage.Checked
    End Sub

    Private Sub mnuShowSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowSQL.Click
        Dim frm As New frmSQL
        ' Shows the query behind the current page, which right after Load is the first-page query.
        frm.txtSQL.Text = sSQL
        frm.ShowDialog()

    End Sub

    Private Sub mnuSetImagePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetImagePath.Click
        FolderBrowserDialog1.Description = "Select Image Folder"
        sImagePath = CStr(hshAppSettings("ImagePath"))
        FolderBrowserDialog1.SelectedPath = sImagePath
        Dim nReturn As DialogResult = FolderBrowserDialog1.ShowDialog
        If nReturn = DialogResult.OK Then
            ' A separator is appended because the path is later joined directly to file names.
            sImagePath = FolderBrowserDialog1.SelectedPath & Path.DirectorySeparatorChar
            hshAppSettings("ImagePath") = sImagePath
        End If

    End Sub

    Private Sub mnuPageSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPageSize.Click
        Dim sPageSize As String
        sPageSize = InputBox("How many rows per page?", "SET PAGE SIZE", nPageSize.ToString)
        If sPageSize <> "" Then
            ' The answer goes through Convert.ToInt16, so it must be a whole number no larger than
            ' 32767; the form then closes so paging restarts with the new size.
            nPageSize = Convert.ToInt16(sPageSize)
            bRestartGrid = True
            Me.Close()
        End If


    End Sub

    Private Sub mnuSetMemoFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetMemoFields.Click
        Dim sMemoFld As String
        ' The current column is offered added to the list, which changes only on OK.
        If sMemoFlds Is Nothing Or sMemoFlds = "" Then
            sMemoFld = (nCol + 1).ToString

        Else
            sMemoFld = sMemoFlds & "," & (nCol + 1).ToString
        End If

        sMemoFld = InputBox("Column numbers to set as memo colums?" & vbNewLine & "(Use , for multiple columns; Use 0 to disable memo columns)", "SET MEMO COLUMNS", sMemoFld)
        If sMemoFld <> "" Then

            sMemoFlds = sMemoFld
            sMemoFields = ParseLine(sMemoFlds, ",")
            bRestartGrid = True
            Me.Close()
        End If
    End Sub

    Private Sub mnuEnableAutoComplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnableAutoComplete.Click
        Dim sAutoCompFlds As String
        ' As for memo columns, the clicked column's 1-based number is appended to the offered
        ' list, and the list changes only when the prompt returns text.
        If sAutoCompleteFlds Is Nothing Or sAutoCompleteFlds = "" Then
            sAutoCompFlds = (nCol + 1).ToString

        Else
            sAutoCompFlds = sAutoCompleteFlds & "," & (nCol + 1).ToString
        End If

        sAutoCompFlds = InputBox("Enable auto-complete on column numbers?" & vbNewLine & "(Use , for multiple columns; Use 0 to disable auto-complete)" & vbNewLine & "WARNING: Enable auto-complete on tables with large number of records will significantly affect performance!", "SET MEMO COLUMNS", sAutoCompFlds)
        If sAutoCompFlds <> "" Then
            sAutoCompleteFlds = sAutoCompFlds
            sAutoCompleteFields = ParseLine(sAutoCompleteFlds, ",")
            bRestartGrid = True
            Me.Close()
        End If
    End Sub

    Private Sub mnuGoToLastRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGoToLastRec.Click
        mnuGoToLastRec.Checked = Not mnuGoToLastRec.Checked 'toggle
        ' Kept in bGotoLastRecAutomatically rather than the settings table; Load reads it to open
        ' at the last page.
        bGotoLastRecAutomatically = mnuGoToLastRec.Checked

    End Sub


    Private Sub mnuSetAttachPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetAttachPath.Click
        FolderBrowserDialog1.Description = "Select Attachment Folder"
        If nCol = -1 Then
            MessageBox.Show("Please click a column first.", "COLUMN ATTACHMENT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else
            If sAttachmentPath(nCol) Is Nothing = False Then FolderBrowserDialog1.SelectedPath = sAttachmentPath(nCol)
            Dim nReturn As DialogResult = FolderBrowserDialog1.ShowDialog
            If nReturn = DialogResult.OK Then
                ' Folders are kept per column by 0-based index; the separator is appended because
                ' MouseUp joins the folder directly to the cell text.
                sAttachmentPath(nCol) = FolderBrowserDialog1.SelectedPath & Path.DirectorySeparatorChar

                mnuSetAttachPath.Text = "Set Attachment &Path [" & sAttachmentPath(nCol).ToString & "]"

            End If
        End If

    End Sub

    Private Sub mnuSetAttachField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetAttachField.Click
        Dim sAttchField As String
        ' An empty list offers the clicked column's number, otherwise the current list; a new list
        ' closes the form with bRestartGrid set.
        If sAttachFlds = "" Then
            sAttchField = InputBox("Column numbers to set as attachment fields?" & vbNewLine & "(Use , for multiple columns; Use 0 to disable image columns)", "SET ATTACHMENT COLUMNS", CType(nCol + 1, String))
        Else
            sAttchField = InputBox("Column numbers to set as attachment fields?" & vbNewLine & "(Use , for multiple columns; Use 0 to disable image columns)", "SET ATTACHMENT COLUMNS", sAttachFlds)

        End If
        If sAttchField <> "" Then
            sAttachFlds = sAttchField
            sAttachmentFields = ParseLine(sAttachFlds, ",")

            bRestartGrid = True
            Me.Close()
        End If
    End Sub

    Private Sub mnuSetAttachmenLauncher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetAttachmenLauncher.Click
        ' The launcher is stored for the clicked column, and MouseUp runs it in place of the shell
        ' when it is set.
        OpenFileDialog1.FileName = sAttachmentEXE(nCol)
        OpenFileDialog1.Filter = "All Files|*.*"
        OpenFileDialog1.InitialDirectory = sAttachmentPath(nCol)
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            sAttachmentEXE(nCol) = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub mnuClearAttachmentLauncher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearAttachmentLauncher.Click
        ' With the launcher cleared, MouseUp opens this column's attachments through the shell
        ' again.
        sAttachmentEXE(nCol) = Nothing

    End Sub

    Private Sub mnuSetCurrentColumnName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetCurrentColumnName.Click
        ' Renames the clicked column's header, reloads the page so the grid repaints it, and
        ' rebuilds sColNames as the comma-joined names: {"Id", "Title"} gives "Id,Title". An empty
        ' answer changes nothing.
        Dim sNewColName As String = InputBox("Enter name for column #" & (nCol + 1).ToString, "SET CURRENT COLUMN NAME", sColumnNames(nCol))
        If sNewColName = "" Then
            Exit Sub
        Else
            sColumnNames(nCol) = sNewColName
            TblStyle.GridColumnStyles(nCol).HeaderText = sColumnNames(nCol)
            DisplayPage(lCurrPage, sSQL)
            sColNames = sColumnNames(0)
            For i As Int32 = 1 To sColumnNames.GetLength(0) - 1
                sColNames &= "," & sColumnNames(i)
            Next

        End If
    End Sub

    Private Sub mnuClearCurrentColumnName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearCurrentColumnName.Click
        If MessageBox.Show("Clear """ & sColumnNames(nCol) & """?", "CLEAR CURRENT COLUMN NAME", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' The raw selected-list text comes back, brackets included if the list had them.
            sColumnNames(nCol) = sColN(nCol)
            TblStyle.GridColumnStyles(nCol).HeaderText = sColumnNames(nCol)

            sColNames = sColumnNames(0)
            For i As Int32 = 1 To sColumnNames.GetLength(0) - 1
                sColNames &= "," & sColumnNames(i)
            Next

            DisplayPage(lCurrPage, sSQL)

        End If

    End Sub

    ''' <summary>
    ''' Adds one row for a chosen image: the image column, the clicked one or else the default, gets
    ''' the file name, and column nAutoFieldColumnNum (0-based) gets the name without extension, so
    ''' "cat.jpg" gives "cat.jpg" and "cat". Date columns get the current time when auto-fill is on.
    ''' The form closes with bRestartGrid set whether or not the update succeeded.
    ''' </summary>
    Private Sub btnImportImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportImage.Click
        If nCol < 0 Then
            nCol = nDefaultImageColumnNum
        End If
        OpenFileDialog1.Filter = "GIF files (*.gif)|*.gif|JPEG files (*.jpg)|*.jpg|Bitmap files (*.bmp)|*.bmp|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 4


        OpenFileDialog1.InitialDirectory = sImagePath

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then

            Try

                Dim sExistingImage As String = OpenFileDialog1.FileName
                Dim dr As DataRow = ds.Tables(sPrimaryTable).NewRow

                dr.Item(sField(nCol)) = Path.GetFileName(sExistingImage)
                dr.Item(nAutoFieldColumnNum) = Path.GetFileNameWithoutExtension(sExistingImage)


                ds.Tables(sPrimaryTable).Rows.Add(dr)
                If mnuAutoFillCurrentDate.Checked Then
                    For i As Int32 = 0 To ds.Tables(sPrimaryTable).Columns.Count - 1
                        If FieldDataType(sField(i)) = OleDbType.Date Or FieldDataType(sField(i)) = OleDbType.DBTimeStamp Then
                            dr(i) = Now
                        End If

                    Next i
                End If

                oda.Update(ds)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ERROR (btnImportImage_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            bRestartGrid = True
            Me.Close()
        End If

    End Sub

    Private Sub mnuAutoFillColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoFillColumn.Click
        Dim sAutoFillColumn As String
        ' The prompt shows and takes a 1-based number that is stored 0-based: an answer of 3
        ' becomes 2.
        sAutoFillColumn = InputBox("Column number to auto fill when import image?", "COLUMN NUMBER TO AUTO FILL WHEN IMPORT IMAGE", (nAutoFieldColumnNum + 1).ToString)
        If sAutoFillColumn <> "" Then
            nAutoFieldColumnNum = Convert.ToInt16(sAutoFillColumn) - 1
            mnuAutoFillColumn.Text = "&Auto Fill Column [" & (nAutoFieldColumnNum + 1).ToString & "] When Import Image"
        End If

    End Sub

    ''' <summary>
    ''' Runs on each change of the search text and scans only the rows of the current page,
    ''' comparing the chosen field case-insensitively: mode 0 matches the start, any other mode a
    ''' substring anywhere. The first hit is selected and the caption shows its column 0.
    ''' </summary>
    Private Sub txtSelectFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSelectFilter.TextChanged
        Dim sTmp As String

        ' Input is disabled during the scan and restored afterwards, with the title rebuilt by
        ' sGridTitle.
        txtSelectFilter.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Me.Text = "BUSY: Searching record..."
        Datagrid1.Enabled = False

        For i As Int32 = 0 To ds.Tables(sPrimaryTable).Rows.Count - 1
            Dim dr As DataRow = ds.Tables(sPrimaryTable).Rows(i)
            sTmp = dr.Item(cboField.Items.Item(cboField.SelectedIndex)).ToString
            If cboConditional.SelectedIndex = 0 Then 'start of field
                If sTmp.ToLower.StartsWith(txtSelectFilter.Text.ToLower) Then
                    nRow = i
                    Datagrid1.CurrentRowIndex = nRow

                    If Not IsDBNull(ds.Tables(sPrimaryTable).Rows(nRow).Item(0)) Then Datagrid1.CaptionText = CStr(ds.Tables(sPrimaryTable).Rows(nRow).Item(0))
                    Datagrid1.UnSelect(nPreviousRow)
                    Datagrid1.Select(nRow)

                    nPreviousRow = nRow

                    Exit For
                End If
            Else
                If sTmp.ToLower.IndexOf(txtSelectFilter.Text.ToLower) >= 0 Then
                    nRow = i
                    Datagrid1.CurrentRowIndex = nRow

                    If Not IsDBNull(ds.Tables(sPrimaryTable).Rows(nRow).Item(0)) Then Datagrid1.CaptionText = CStr(ds.Tables(sPrimaryTable).Rows(nRow).Item(0))
                    Datagrid1.UnSelect(nPreviousRow)
                    Datagrid1.Select(nRow)

                    nPreviousRow = nRow

                    Exit For

                End If

            End If
        Next

        Me.Cursor = Cursors.Default
        Me.Text = sGridTitle()
        txtSelectFilter.Enabled = True
        txtSelectFilter.Focus()
        Datagrid1.Enabled = True

    End Sub

    Private Sub cboField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField.SelectedIndexChanged
        ' Saved so the next opening preselects the same search field; Load falls back to the first
        ' field when the index is out of range.
        nSearchIndex = cboField.SelectedIndex
    End Sub

    Private Sub cboConditional_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConditional.SelectedIndexChanged
        ' Saved so the next opening restores the same match mode.
        nOperatorIndex = cboConditional.SelectedIndex
    End Sub

    Private Sub mnuColToDisplayAsRecTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColToDisplayAsRecTitle.Click
        Dim sNewTitleFld As String
        ' Takes a 1-based column number and stores it 0-based for the caption code in Load and
        ' MouseUp.
        sNewTitleFld = InputBox("Column number to display as record title?", "SET IMAGE COLUMN", CType(nCol + 1, String))
        If sNewTitleFld <> "" Then
            nColRecTitleFld = Convert.ToInt16(sNewTitleFld) - 1
            mnuColToDisplayAsRecTitle.Text = "Column [" & (nColRecTitleFld + 1).ToString & "] To Display As Record &Title"
        End If
    End Sub

    Private Sub mnuColWithUniqueValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColWithUniqueValue.Click
        Dim sNewNodupeField As String

        ' Replaces the list of 1-based column numbers btnCopyRow treats as needing a new value; no
        ' restart follows because the list is read when a row is copied.
        sNewNodupeField = InputBox("Column numbers with unique values" & vbNewLine & "(Use , for multiple columns; Use 0 to disable)", "SET COLUMNS WITH NO DUPLICATE VALUES", CType(nCol + 1, String))
        If sNewNodupeField <> "" Then
            sNoDupValFlds = sNewNodupeField
            sNoDupValFields = ParseLine(sNoDupValFlds, ",")
            mnuColWithUniqueValue.Text = "Columns [" & sNoDupValFlds & "] With Unique Value"
        End If

    End Sub


    Private Sub Datagrid1_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles Datagrid1.Navigate

    End Sub


    ''' <summary>
    ''' Last cell the pointer was over, so the tooltip and the preview change only when the pointer
    ''' reaches another row or cell.
    ''' </summary>
    Private nHitRow As Int32
    Private nHitCol As Int32

    ''' <summary>
    ''' Shows column nColToolTipFld of the hovered row as the tooltip and, with auto preview on,
    ''' loads the hovered cell's file from that column's attachment folder into the preview window.
    ''' Any exception, such as a cell whose text isn't a loadable image, is caught and only resets
    ''' the cursor; nHitRow and nHitCol then keep their old values, so the same cell is tried again
    ''' on the next move.
    ''' </summary>
    Private Sub Datagrid1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Datagrid1.MouseMove
        With Datagrid1

            Dim HitTestResult As DataGrid.HitTestInfo = .HitTest(New Point(e.X, e.Y))

            Try
                Dim bindingManager As BindingManagerBase = Me.BindingContext(.DataSource, .DataMember)
                ' Comparing with the bound list's count keeps the add-new line and the area below
                ' the rows from indexing the grid.
                If HitTestResult.Row < bindingManager.Count Then
                    ' A tooltip column of -1 (disabled) shows no tooltip.
                    If HitTestResult.Type = DataGrid.HitTestType.Cell AndAlso HitTestResult.Row <> nHitRow AndAlso nColToolTipFld >= 0 Then
                        If Not ToolTip1 Is Nothing Then
                            If ToolTip1.Active Then
                                ToolTip1.Active = False
                            End If
                        End If
                        Dim sToolTip As String = Datagrid1(HitTestResult.Row, nColToolTipFld).ToString
                        If sToolTip <> "" Then
                            ToolTip1.SetToolTip(Datagrid1, sToolTip)
                            ToolTip1.Active = True
                        Else
                            nHitRow = -1
                        End If
                    End If

                End If

                ' The setting is read on each move, so toggling auto preview takes effect without
                ' reopening the form.
                If CBool(hshAppSettings("DataGrid_AutoPreview")) Then
                    If HitTestResult.Column >= 0 Then
                        If HitTestResult.Column <> nHitCol Or HitTestResult.Row <> nHitRow Then
                            Me.Cursor = Cursors.WaitCursor

                            Dim sImgFile As String = Datagrid1(HitTestResult.Row, HitTestResult.Column).ToString
                            ' The previous image is disposed only after the new one is in place,
                            ' which releases its file.
                            Dim imgShown As Image = PICT.picPreview.Image
                            PICT.picPreview.Image = Image.FromFile(sAttachmentPath(HitTestResult.Column) & sImgFile)
                            If Not imgShown Is Nothing Then imgShown.Dispose()
                            PICT.IMAGE_FILE = sAttachmentPath(HitTestResult.Column) & sImgFile
                            PICT.AUTO_FIT = True
                            PICT.bResize = True

                            PICT.Display_Image()
                            PICT.Show()
                            Me.Cursor = Cursors.Default
                        End If
                    End If
                End If

                nHitCol = HitTestResult.Column
                nHitRow = HitTestResult.Row
            Catch ex As Exception
                Me.Cursor = Cursors.Default
            End Try


        End With

    End Sub

    Private Sub mnuEnableToolTipInColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnableToolTipInColumn.Click
        Dim sToolTipFld As String
        sToolTipFld = InputBox("Enable toolTip in column number?" & vbNewLine & "(Use 0 to disable column tooltip)", "ENABLE COLUMN TOOLTIP", CType(nCol + 1, String))
        If sToolTipFld <> "" Then
            ' An answer of 0 stores -1, which MouseMove treats as disabled; other answers are
            ' 1-based and stored 0-based.
            nColToolTipFld = Convert.ToInt16(sToolTipFld) - 1
            mnuEnableToolTipInColumn.Text = "Enable &Tooltip In Column [" & (nColToolTipFld + 1).ToString & "]"
        End If
    End Sub

    Private Sub mnuDefaultImageColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDefaultImageColumn.Click
        Dim sDefaultImageColumn As String
        sDefaultImageColumn = InputBox("Default image column when import image?", "DEFAULT COLUMN NUMBER WHEN IMPORT IMAGE", (nDefaultImageColumnNum + 1).ToString)
        If sDefaultImageColumn <> "" Then
            ' Stored 0-based; the import handlers use it when no column has been clicked.
            nDefaultImageColumnNum = Convert.ToInt16(sDefaultImageColumn) - 1
            mnuDefaultImageColumn.Text = "&Default Image/Attachment Column [" & (nDefaultImageColumnNum + 1).ToString & "] When Import Image/Attachment"
        End If

    End Sub

    ''' <summary>
    ''' Adds one row per file in the chosen folder. nType 1 fills the auto-fill column with the file
    ''' name without extension; nType 2 uses the file's last-write time formatted as
    ''' "yyyyMMddHHmmss". All rows go to the database in a single oda.Update after the loop.
    ''' </summary>
    Private Sub ImportFolders(ByVal nType As Byte)

        ' With no clicked column, file names go into the default image column.
        If nCol < 0 Then
            nCol = nDefaultImageColumnNum
        End If
        Me.Cursor = Cursors.WaitCursor

        FolderBrowserDialog1.Description = "Select Folder To Import Images From"
        FolderBrowserDialog1.SelectedPath = CStr(hshAppSettings("ImageImportPath"))
        Dim nFileCount As Long
        Dim nReturn As DialogResult = FolderBrowserDialog1.ShowDialog
        Dim oneFile As FileInfo
        If nReturn = DialogResult.OK Then

            sImportPath = FolderBrowserDialog1.SelectedPath
            hshAppSettings("ImageImportPath") = sImportPath

            Dim oNewFile As System.IO.FileInfo
            Dim oFile As System.IO.DirectoryInfo
            Dim bImportError As Boolean

            Dim sNewFileName As String

            oFile = New System.IO.DirectoryInfo(FolderBrowserDialog1.SelectedPath)
            If Not sImportPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString) Then
                sImportPath = sImportPath & Path.DirectorySeparatorChar
            End If

            Try

                For Each oneFile In oFile.GetFiles
                    nFileCount += 1
                    sNewFileName = sImportPath & oneFile.Name

                    ' For type 2 the name becomes the folder plus the last-write time in the
                    ' format below, so the auto-fill column gets that timestamp text rather than
                    ' the file name.
                    If nType = 2 Then

                        oNewFile = New System.IO.FileInfo(sNewFileName)
                        Dim sDateTime As String = Format(oNewFile.LastWriteTime, "yyyyMMddHHmmss")
                        sNewFileName = sImportPath & sDateTime
                    End If

                    Me.Text = "BUSY: Importing " & sNewFileName & "  (" & nFileCount.ToString & ")..."
                    ' DoEvents lets the title repaint and lets an Escape key press set bCancel
                    ' between files.
                    System.Windows.Forms.Application.DoEvents()


                    ' Cancelling returns before oda.Update, so rows already added in this run stay
                    ' in ds without being sent to the database.
                    If bCancel Then
                        Me.Cursor = Cursors.Default
                        bCancel = False
                        MessageBox.Show("Importing cancelled!", "IMPORT FOLDER", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    Dim dr As System.Data.DataRow = ds.Tables(sPrimaryTable).NewRow
                    dr.Item(sField(nCol)) = Path.GetFileName(sImportPath & oneFile.Name)
                    dr.Item(nAutoFieldColumnNum) = Path.GetFileNameWithoutExtension(sNewFileName)


                    ds.Tables(sPrimaryTable).Rows.Add(dr)
                    If mnuAutoFillCurrentDate.Checked Then
                        For i As Int32 = 0 To ds.Tables(sPrimaryTable).Columns.Count - 1
                            If FieldDataType(sField(i)) = OleDbType.Date Or FieldDataType(sField(i)) = OleDbType.DBTimeStamp Then
                                dr(i) = Now
                            End If

                        Next i
                    End If


                Next

                oda.Update(ds)
                GetPageNumber()
                bImportError = False

            Catch ex As Exception
                Me.Cursor = Cursors.Default
                If Err.Number <> 5 Then
                    MessageBox.Show(ex.Message, "ERROR (btnImportImage_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                bImportError = True
            End Try

            Me.Cursor = Cursors.Default

            If bImportError Then
                MessageBox.Show("Error Importing Files!", "IMPORT IMAGES FROM FOLDER", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(nFileCount.ToString & " files imported.", "IMPORT IMAGES FROM FOLDER", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        End If
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub mnuImportUsingDateTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportUsingDateTime.Click

        ImportFolders(2)

    End Sub

    Private Sub mnuImportUsingFileName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportUsingFileName.Click

        ImportFolders(1)

    End Sub
    ''' <summary>
    ''' Set by Escape in KeyDown and checked once per file by ImportFolders, which clears it.
    ''' </summary>
    Private bCancel As Boolean
    Private Sub frmDataGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyValue = Keys.Escape Then
            bCancel = True
        End If
    End Sub

    Private Sub mnuAutoPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoPreview.Click
        mnuAutoPreview.Checked = Not mnuAutoPreview.Checked

        hshAppSettings("DataGrid_AutoPreview") = mnuAutoPreview.Checked

    End Sub

    Private Sub mnuPreviewWinTopMost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreviewWinTopMost.Click
        mnuPreviewWinTopMost.Checked = Not mnuPreviewWinTopMost.Checked
        hshAppSettings("DataGrid_PreviewWindowsTopMost") = mnuPreviewWinTopMost.Checked
        ' Applies the new setting to the open preview window at once, besides storing it for later
        ' openings.
        PICT.TopMost = CBool(hshAppSettings("DataGrid_PreviewWindowsTopMost"))
    End Sub
End Class
