Partial Class frmDataGrid
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Datagrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblRecords As System.Windows.Forms.Label
    Friend WithEvents lblCurrPage As System.Windows.Forms.TextBox
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents btnGoto As System.Windows.Forms.Button
    Friend WithEvents txtPageNum As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnCopyRow As System.Windows.Forms.Button
    Friend WithEvents mnuAllowMultiplePreviewImages As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetImageField As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAutoSizePreviewImage As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAutoFillCurrentDate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPageSize As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUpdateImageInCurrentRow As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuSetImagePath As System.Windows.Forms.MenuItem
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetMemoFields As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGoToLastRec As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetAttachPath As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetAttachField As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearAttachmentLauncher As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetAttachmenLauncher As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHideSortField As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetCurrentColumnName As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClearCurrentColumnName As System.Windows.Forms.MenuItem
    Friend WithEvents btnImportImage As System.Windows.Forms.Button
    Friend WithEvents mnuAutoFillColumn As System.Windows.Forms.MenuItem
    Friend WithEvents cboField As System.Windows.Forms.ComboBox
    Friend WithEvents txtSelectFilter As System.Windows.Forms.TextBox
    Friend WithEvents cboConditional As System.Windows.Forms.ComboBox
    Friend WithEvents mnuColToDisplayAsRecTitle As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnableAutoComplete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents FormManager1 As LaMarvin.Windows.Forms.AutoComplete.FormManager
    Friend WithEvents lbBusylMessage As System.Windows.Forms.Label
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColWithUniqueValue As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnableToolTipInColumn As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowSQL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuColumnApperance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFontName As System.Windows.Forms.MenuItem
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents mnuBackColor As System.Windows.Forms.MenuItem
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents mnuResetColumnAppearance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDefaultImageColumn As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImportUsingFileName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImportUsingDateTime As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAutoPreview As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPreviewWinTopMost As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDataGrid))
        Me.Datagrid1 = New System.Windows.Forms.DataGrid
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuColToDisplayAsRecTitle = New System.Windows.Forms.MenuItem
        Me.mnuEnableToolTipInColumn = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuAutoFillCurrentDate = New System.Windows.Forms.MenuItem
        Me.mnuAutoFillColumn = New System.Windows.Forms.MenuItem
        Me.mnuDefaultImageColumn = New System.Windows.Forms.MenuItem
        Me.mnuHideSortField = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.mnuEnableAutoComplete = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.mnuPageSize = New System.Windows.Forms.MenuItem
        Me.mnuGoToLastRec = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuSetCurrentColumnName = New System.Windows.Forms.MenuItem
        Me.mnuClearCurrentColumnName = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.mnuSetImagePath = New System.Windows.Forms.MenuItem
        Me.mnuSetImageField = New System.Windows.Forms.MenuItem
        Me.mnuAllowMultiplePreviewImages = New System.Windows.Forms.MenuItem
        Me.mnuUpdateImageInCurrentRow = New System.Windows.Forms.MenuItem
        Me.mnuAutoSizePreviewImage = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuSetAttachPath = New System.Windows.Forms.MenuItem
        Me.mnuSetAttachField = New System.Windows.Forms.MenuItem
        Me.mnuSetAttachmenLauncher = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.mnuClearAttachmentLauncher = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.mnuAutoPreview = New System.Windows.Forms.MenuItem
        Me.mnuPreviewWinTopMost = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.mnuColumnApperance = New System.Windows.Forms.MenuItem
        Me.mnuFontName = New System.Windows.Forms.MenuItem
        Me.mnuBackColor = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.mnuResetColumnAppearance = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.mnuSetMemoFields = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.mnuColWithUniqueValue = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuShowSQL = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuImportUsingFileName = New System.Windows.Forms.MenuItem
        Me.mnuImportUsingDateTime = New System.Windows.Forms.MenuItem
        Me.btnFirst = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnLast = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnGoto = New System.Windows.Forms.Button
        Me.lblCurrPage = New System.Windows.Forms.TextBox
        Me.txtPageNum = New System.Windows.Forms.TextBox
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnCopyRow = New System.Windows.Forms.Button
        Me.btnImportImage = New System.Windows.Forms.Button
        Me.cboField = New System.Windows.Forms.ComboBox
        Me.txtSelectFilter = New System.Windows.Forms.TextBox
        Me.cboConditional = New System.Windows.Forms.ComboBox
        Me.lblRecords = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.FormManager1 = New LaMarvin.Windows.Forms.AutoComplete.FormManager(Me.components)
        Me.lbBusylMessage = New System.Windows.Forms.Label
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        CType(Me.Datagrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Datagrid1
        '
        Me.Datagrid1.DataMember = ""
        Me.Datagrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.Datagrid1.Location = New System.Drawing.Point(8, 72)
        Me.Datagrid1.Name = "Datagrid1"
        Me.Datagrid1.Size = New System.Drawing.Size(688, 152)
        Me.Datagrid1.TabIndex = 0
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem7, Me.MenuItem3, Me.mnuTools})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2})
        Me.MenuItem1.Text = "&File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "&Exit"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuColToDisplayAsRecTitle, Me.mnuEnableToolTipInColumn, Me.MenuItem6, Me.mnuAutoFillCurrentDate, Me.mnuAutoFillColumn, Me.mnuDefaultImageColumn, Me.mnuHideSortField, Me.MenuItem14, Me.mnuEnableAutoComplete, Me.MenuItem13, Me.mnuPageSize, Me.mnuGoToLastRec})
        Me.MenuItem7.Text = "&Options"
        '
        'mnuColToDisplayAsRecTitle
        '
        Me.mnuColToDisplayAsRecTitle.Index = 0
        Me.mnuColToDisplayAsRecTitle.Text = "Column To Display As Record &Title"
        '
        'mnuEnableToolTipInColumn
        '
        Me.mnuEnableToolTipInColumn.Index = 1
        Me.mnuEnableToolTipInColumn.Text = "Enable &Tool Tip In Column []"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "-"
        '
        'mnuAutoFillCurrentDate
        '
        Me.mnuAutoFillCurrentDate.Index = 3
        Me.mnuAutoFillCurrentDate.Text = "Auto Fill All Date Columns With Current &Date"
        '
        'mnuAutoFillColumn
        '
        Me.mnuAutoFillColumn.Index = 4
        Me.mnuAutoFillColumn.Text = "&Auto Fill Designated Column When Import Image"
        '
        'mnuDefaultImageColumn
        '
        Me.mnuDefaultImageColumn.Index = 5
        Me.mnuDefaultImageColumn.Text = "Default &Image/Attachment Column When Import Image/Attachment"
        '
        'mnuHideSortField
        '
        Me.mnuHideSortField.Index = 6
        Me.mnuHideSortField.Text = "&Hide Sort Column"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 7
        Me.MenuItem14.Text = "-"
        '
        'mnuEnableAutoComplete
        '
        Me.mnuEnableAutoComplete.Index = 8
        Me.mnuEnableAutoComplete.Text = "Enable Auto&Complete On Text Columns"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 9
        Me.MenuItem13.Text = "-"
        '
        'mnuPageSize
        '
        Me.mnuPageSize.Index = 10
        Me.mnuPageSize.Text = "Set &Page Size"
        '
        'mnuGoToLastRec
        '
        Me.mnuGoToLastRec.Index = 11
        Me.mnuGoToLastRec.Text = "Go To &Last Record Automatically"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4, Me.MenuItem5, Me.MenuItem15, Me.MenuItem9, Me.MenuItem12, Me.mnuColumnApperance, Me.mnuResetColumnAppearance, Me.MenuItem16, Me.mnuSetMemoFields, Me.MenuItem10, Me.mnuColWithUniqueValue})
        Me.MenuItem3.Text = "&Columns"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 0
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSetCurrentColumnName, Me.mnuClearCurrentColumnName})
        Me.MenuItem4.Text = "Name"
        '
        'mnuSetCurrentColumnName
        '
        Me.mnuSetCurrentColumnName.Index = 0
        Me.mnuSetCurrentColumnName.Text = "&Set Current Column Name"
        '
        'mnuClearCurrentColumnName
        '
        Me.mnuClearCurrentColumnName.Index = 1
        Me.mnuClearCurrentColumnName.Text = "&Clear Current Column Name"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "-"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 2
        Me.MenuItem15.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSetImagePath, Me.mnuSetImageField, Me.mnuAllowMultiplePreviewImages, Me.mnuUpdateImageInCurrentRow, Me.mnuAutoSizePreviewImage})
        Me.MenuItem15.Text = "Image"
        '
        'mnuSetImagePath
        '
        Me.mnuSetImagePath.Index = 0
        Me.mnuSetImagePath.Text = "Set Image &Path"
        '
        'mnuSetImageField
        '
        Me.mnuSetImageField.Index = 1
        Me.mnuSetImageField.Text = "Set& Image Columns"
        '
        'mnuAllowMultiplePreviewImages
        '
        Me.mnuAllowMultiplePreviewImages.Index = 2
        Me.mnuAllowMultiplePreviewImages.Text = "Allow &Multiple Preview Images"
        '
        'mnuUpdateImageInCurrentRow
        '
        Me.mnuUpdateImageInCurrentRow.Index = 3
        Me.mnuUpdateImageInCurrentRow.Text = "&Update Image In Current Row/Column"
        '
        'mnuAutoSizePreviewImage
        '
        Me.mnuAutoSizePreviewImage.Index = 4
        Me.mnuAutoSizePreviewImage.Text = "Auto &Size Preview Image"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 3
        Me.MenuItem9.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSetAttachPath, Me.mnuSetAttachField, Me.mnuSetAttachmenLauncher, Me.MenuItem11, Me.mnuClearAttachmentLauncher, Me.MenuItem18, Me.mnuAutoPreview, Me.mnuPreviewWinTopMost})
        Me.MenuItem9.Text = "Attachment"
        '
        'mnuSetAttachPath
        '
        Me.mnuSetAttachPath.Index = 0
        Me.mnuSetAttachPath.Text = "Set &Attachment Path"
        '
        'mnuSetAttachField
        '
        Me.mnuSetAttachField.Index = 1
        Me.mnuSetAttachField.Text = "Set Attachment &Columns"
        '
        'mnuSetAttachmenLauncher
        '
        Me.mnuSetAttachmenLauncher.Index = 2
        Me.mnuSetAttachmenLauncher.Text = "Set Attachment &Launcher"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 3
        Me.MenuItem11.Text = "-"
        '
        'mnuClearAttachmentLauncher
        '
        Me.mnuClearAttachmentLauncher.Index = 4
        Me.mnuClearAttachmentLauncher.Text = "&Clear Attachment Launcher"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 5
        Me.MenuItem18.Text = "-"
        '
        'mnuAutoPreview
        '
        Me.mnuAutoPreview.Index = 6
        Me.mnuAutoPreview.Text = "Auto &Preview JPG, BMP, GIF"
        '
        'mnuPreviewWinTopMost
        '
        Me.mnuPreviewWinTopMost.Index = 7
        Me.mnuPreviewWinTopMost.Text = "Make Preview Window &TopMost"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 4
        Me.MenuItem12.Text = "-"
        '
        'mnuColumnApperance
        '
        Me.mnuColumnApperance.Index = 5
        Me.mnuColumnApperance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFontName, Me.mnuBackColor, Me.MenuItem21})
        Me.mnuColumnApperance.Text = "Set Column [] Appearance"
        '
        'mnuFontName
        '
        Me.mnuFontName.Index = 0
        Me.mnuFontName.Text = "Font Name/Size/Style/Color"
        '
        'mnuBackColor
        '
        Me.mnuBackColor.Index = 1
        Me.mnuBackColor.Text = "Background Color"
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 2
        Me.MenuItem21.Text = "Horizontal Offset"
        '
        'mnuResetColumnAppearance
        '
        Me.mnuResetColumnAppearance.Index = 6
        Me.mnuResetColumnAppearance.Text = "Reset Column [] Apperance"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 7
        Me.MenuItem16.Text = "-"
        '
        'mnuSetMemoFields
        '
        Me.mnuSetMemoFields.Index = 8
        Me.mnuSetMemoFields.Text = "Set &Memo Columns"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 9
        Me.MenuItem10.Text = "-"
        '
        'mnuColWithUniqueValue
        '
        Me.mnuColWithUniqueValue.Index = 10
        Me.mnuColWithUniqueValue.Text = "Columns With &Unique Index Value"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 3
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuShowSQL, Me.MenuItem8, Me.mnuImportUsingFileName, Me.mnuImportUsingDateTime})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuShowSQL
        '
        Me.mnuShowSQL.Index = 0
        Me.mnuShowSQL.Text = "Show &SQL"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 1
        Me.MenuItem8.Text = "-"
        '
        'mnuImportUsingFileName
        '
        Me.mnuImportUsingFileName.Index = 2
        Me.mnuImportUsingFileName.Text = "Import All Images From Folder Using &File Name"
        '
        'mnuImportUsingDateTime
        '
        Me.mnuImportUsingDateTime.Index = 3
        Me.mnuImportUsingDateTime.Text = "Import All Images From Folder Using  &Date/Time"
        '
        'btnFirst
        '
        Me.btnFirst.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFirst.Location = New System.Drawing.Point(8, 9)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(40, 23)
        Me.btnFirst.TabIndex = 1
        Me.btnFirst.Text = "<<"
        Me.ToolTip1.SetToolTip(Me.btnFirst, "First Page")
        '
        'btnPrevious
        '
        Me.btnPrevious.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrevious.Location = New System.Drawing.Point(57, 9)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(40, 23)
        Me.btnPrevious.TabIndex = 2
        Me.btnPrevious.Text = "<"
        Me.ToolTip1.SetToolTip(Me.btnPrevious, "Previous Page")
        '
        'btnNext
        '
        Me.btnNext.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.Location = New System.Drawing.Point(168, 9)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(40, 23)
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = ">"
        Me.ToolTip1.SetToolTip(Me.btnNext, "Next Page")
        '
        'btnLast
        '
        Me.btnLast.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLast.Location = New System.Drawing.Point(216, 8)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(40, 24)
        Me.btnLast.TabIndex = 4
        Me.btnLast.Text = ">>"
        Me.ToolTip1.SetToolTip(Me.btnLast, "Last Page")
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(738, 8)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(40, 23)
        Me.btnExit.TabIndex = 5
        Me.btnExit.Text = "Exit"
        Me.ToolTip1.SetToolTip(Me.btnExit, "Exit Data Grid")
        '
        'btnGoto
        '
        Me.btnGoto.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGoto.Location = New System.Drawing.Point(264, 8)
        Me.btnGoto.Name = "btnGoto"
        Me.btnGoto.Size = New System.Drawing.Size(88, 24)
        Me.btnGoto.TabIndex = 6
        Me.btnGoto.Text = "Go to Page"
        Me.ToolTip1.SetToolTip(Me.btnGoto, "Go direcly to page")
        '
        'lblCurrPage
        '
        Me.lblCurrPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrPage.Location = New System.Drawing.Point(104, 10)
        Me.lblCurrPage.Name = "lblCurrPage"
        Me.FormManager1.SetNamespace(Me.lblCurrPage, "lblCurrPage")
        Me.lblCurrPage.Size = New System.Drawing.Size(56, 22)
        Me.lblCurrPage.TabIndex = 7
        Me.lblCurrPage.Text = ""
        Me.lblCurrPage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.lblCurrPage, "Current page #")
        '
        'txtPageNum
        '
        Me.txtPageNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPageNum.Location = New System.Drawing.Point(360, 10)
        Me.txtPageNum.Name = "txtPageNum"
        Me.FormManager1.SetNamespace(Me.txtPageNum, "txtPageNum")
        Me.txtPageNum.Size = New System.Drawing.Size(56, 22)
        Me.txtPageNum.TabIndex = 8
        Me.txtPageNum.Text = ""
        Me.txtPageNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtPageNum, "Page # to go to")
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(552, 8)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(56, 23)
        Me.btnUpdate.TabIndex = 10
        Me.btnUpdate.Text = "Update"
        Me.ToolTip1.SetToolTip(Me.btnUpdate, "Update Changes")
        '
        'btnCopyRow
        '
        Me.btnCopyRow.Location = New System.Drawing.Point(504, 8)
        Me.btnCopyRow.Name = "btnCopyRow"
        Me.btnCopyRow.Size = New System.Drawing.Size(40, 23)
        Me.btnCopyRow.TabIndex = 11
        Me.btnCopyRow.Text = "Copy"
        Me.ToolTip1.SetToolTip(Me.btnCopyRow, "Copy Selected Row")
        '
        'btnImportImage
        '
        Me.btnImportImage.Location = New System.Drawing.Point(616, 8)
        Me.btnImportImage.Name = "btnImportImage"
        Me.btnImportImage.Size = New System.Drawing.Size(112, 23)
        Me.btnImportImage.TabIndex = 12
        Me.btnImportImage.Text = "Import Attachment"
        Me.ToolTip1.SetToolTip(Me.btnImportImage, "Import Attachment")
        '
        'cboField
        '
        Me.cboField.Location = New System.Drawing.Point(8, 40)
        Me.cboField.Name = "cboField"
        Me.FormManager1.SetNamespace(Me.cboField, "cboField")
        Me.cboField.Size = New System.Drawing.Size(208, 21)
        Me.cboField.TabIndex = 44
        Me.ToolTip1.SetToolTip(Me.cboField, "Select Field To Find")
        '
        'txtSelectFilter
        '
        Me.txtSelectFilter.Location = New System.Drawing.Point(360, 40)
        Me.txtSelectFilter.Name = "txtSelectFilter"
        Me.FormManager1.SetNamespace(Me.txtSelectFilter, "txtSelectFilter")
        Me.txtSelectFilter.Size = New System.Drawing.Size(184, 20)
        Me.txtSelectFilter.TabIndex = 47
        Me.txtSelectFilter.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtSelectFilter, "Smart Finder")
        '
        'cboConditional
        '
        Me.cboConditional.Items.AddRange(New Object() {"Start of Field", "Any Part of Field"})
        Me.cboConditional.Location = New System.Drawing.Point(232, 40)
        Me.cboConditional.Name = "cboConditional"
        Me.FormManager1.SetNamespace(Me.cboConditional, "cboConditional")
        Me.cboConditional.Size = New System.Drawing.Size(112, 21)
        Me.cboConditional.TabIndex = 46
        Me.ToolTip1.SetToolTip(Me.cboConditional, "Select Operator")
        '
        'lblRecords
        '
        Me.lblRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecords.Location = New System.Drawing.Point(424, 9)
        Me.lblRecords.Name = "lblRecords"
        Me.lblRecords.Size = New System.Drawing.Size(64, 23)
        Me.lblRecords.TabIndex = 9
        Me.lblRecords.Text = "Label1"
        Me.lblRecords.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbBusylMessage
        '
        Me.lbBusylMessage.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbBusylMessage.ForeColor = System.Drawing.Color.Red
        Me.lbBusylMessage.Location = New System.Drawing.Point(16, 240)
        Me.lbBusylMessage.Name = "lbBusylMessage"
        Me.lbBusylMessage.Size = New System.Drawing.Size(120, 23)
        Me.lbBusylMessage.TabIndex = 48
        Me.lbBusylMessage.Text = "Please wait..."
        '
        'frmDataGrid
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(816, 273)
        Me.Controls.Add(Me.lbBusylMessage)
        Me.Controls.Add(Me.txtSelectFilter)
        Me.Controls.Add(Me.txtPageNum)
        Me.Controls.Add(Me.lblCurrPage)
        Me.Controls.Add(Me.cboConditional)
        Me.Controls.Add(Me.cboField)
        Me.Controls.Add(Me.btnImportImage)
        Me.Controls.Add(Me.btnCopyRow)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.lblRecords)
        Me.Controls.Add(Me.btnGoto)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnLast)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.btnFirst)
        Me.Controls.Add(Me.Datagrid1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "frmDataGrid"
        Me.Text = "Data Grid"
        CType(Me.Datagrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
