Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.cboTables = New System.Windows.Forms.ComboBox
        Me.lstAvailableFields = New System.Windows.Forms.ListBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btnSelectDSN = New System.Windows.Forms.Button
        Me.cboJetEngines = New System.Windows.Forms.ComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlSQLServer = New System.Windows.Forms.Panel
        Me.cboServer = New System.Windows.Forms.ComboBox
        Me.lblDB = New System.Windows.Forms.Label
        Me.txtDB = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        Me.lblServer = New System.Windows.Forms.Label
        Me.lstSelectedFields = New System.Windows.Forms.ListBox
        Me.btnQuery = New System.Windows.Forms.Button
        Me.btnDone = New System.Windows.Forms.Button
        Me.btnGetPrimaryKey = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnClearFilter = New System.Windows.Forms.Button
        Me.btnAddCriteria = New System.Windows.Forms.Button
        Me.cboField = New System.Windows.Forms.ComboBox
        Me.cboConditional = New System.Windows.Forms.ComboBox
        Me.txtSelectFilter = New System.Windows.Forms.TextBox
        Me.cboAndOr = New System.Windows.Forms.ComboBox
        Me.txtCurrentFilter = New System.Windows.Forms.TextBox
        Me.chkUseFilter = New System.Windows.Forms.CheckBox
        Me.btnSelect = New System.Windows.Forms.Button
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.btnDeselect = New System.Windows.Forms.Button
        Me.btnDeselectAll = New System.Windows.Forms.Button
        Me.lstQueries = New System.Windows.Forms.ListBox
        Me.btnSaveAs = New System.Windows.Forms.Button
        Me.cboSelectFilter = New System.Windows.Forms.ComboBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.ctmnuContents = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.ctmnuPurchase = New System.Windows.Forms.MenuItem
        Me.ctmnuRegister = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.ctmnuAbout = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.ctmnuExit = New System.Windows.Forms.MenuItem
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.lblTables = New System.Windows.Forms.Label
        Me.lblFields = New System.Windows.Forms.Label
        Me.lblSelectedFields = New System.Windows.Forms.Label
        Me.pnlCriteria = New System.Windows.Forms.Panel
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.lblQueries = New System.Windows.Forms.Label
        Me.lblLoadingQuery = New System.Windows.Forms.Label
        Me.mnuFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAutoLoadLastQueryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuBackupAllQueriesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuChange = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPreviewSQLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCompactAccess200020022003MDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuChangeServerFor1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuChangeServer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuPurchaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAboutTrayDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.Panel1.SuspendLayout()
        Me.pnlSQLServer.SuspendLayout()
        Me.pnlCriteria.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboTables
        '
        Me.cboTables.Location = New System.Drawing.Point(16, 174)
        Me.cboTables.Name = "cboTables"
        Me.cboTables.Size = New System.Drawing.Size(130, 21)
        Me.cboTables.TabIndex = 0
        '
        'lstAvailableFields
        '
        Me.lstAvailableFields.ForeColor = System.Drawing.Color.Navy
        Me.lstAvailableFields.Location = New System.Drawing.Point(16, 251)
        Me.lstAvailableFields.Name = "lstAvailableFields"
        Me.lstAvailableFields.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAvailableFields.Size = New System.Drawing.Size(130, 134)
        Me.lstAvailableFields.TabIndex = 1
        '
        'btnSelectDSN
        '
        Me.btnSelectDSN.Location = New System.Drawing.Point(8, 48)
        Me.btnSelectDSN.Name = "btnSelectDSN"
        Me.btnSelectDSN.Size = New System.Drawing.Size(144, 23)
        Me.btnSelectDSN.TabIndex = 3
        Me.btnSelectDSN.Text = "Open DB"
        '
        'cboJetEngines
        '
        Me.cboJetEngines.Location = New System.Drawing.Point(8, 16)
        Me.cboJetEngines.Name = "cboJetEngines"
        Me.cboJetEngines.Size = New System.Drawing.Size(144, 21)
        Me.cboJetEngines.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.cboJetEngines)
        Me.Panel1.Controls.Add(Me.btnSelectDSN)
        Me.Panel1.Location = New System.Drawing.Point(16, 43)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(172, 88)
        Me.Panel1.TabIndex = 5
        '
        'pnlSQLServer
        '
        Me.pnlSQLServer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSQLServer.Controls.Add(Me.cboServer)
        Me.pnlSQLServer.Controls.Add(Me.lblDB)
        Me.pnlSQLServer.Controls.Add(Me.txtDB)
        Me.pnlSQLServer.Controls.Add(Me.txtPassword)
        Me.pnlSQLServer.Controls.Add(Me.txtUserName)
        Me.pnlSQLServer.Controls.Add(Me.lblPassword)
        Me.pnlSQLServer.Controls.Add(Me.lblUserName)
        Me.pnlSQLServer.Controls.Add(Me.lblServer)
        Me.pnlSQLServer.Location = New System.Drawing.Point(200, 43)
        Me.pnlSQLServer.Name = "pnlSQLServer"
        Me.pnlSQLServer.Size = New System.Drawing.Size(237, 120)
        Me.pnlSQLServer.TabIndex = 6
        '
        'cboServer
        '
        Me.cboServer.Items.AddRange(New Object() {"(local)"})
        Me.cboServer.Location = New System.Drawing.Point(80, 8)
        Me.cboServer.Name = "cboServer"
        Me.cboServer.Size = New System.Drawing.Size(142, 21)
        Me.cboServer.TabIndex = 0
        '
        'lblDB
        '
        Me.lblDB.Location = New System.Drawing.Point(8, 36)
        Me.lblDB.Name = "lblDB"
        Me.lblDB.Size = New System.Drawing.Size(64, 16)
        Me.lblDB.TabIndex = 7
        Me.lblDB.Text = "Database:"
        Me.lblDB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDB
        '
        Me.txtDB.Location = New System.Drawing.Point(80, 36)
        Me.txtDB.Name = "txtDB"
        Me.txtDB.Size = New System.Drawing.Size(142, 20)
        Me.txtDB.TabIndex = 1
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(80, 90)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(144, 20)
        Me.txtPassword.TabIndex = 3
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(80, 63)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(142, 20)
        Me.txtUserName.TabIndex = 2
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(8, 90)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(64, 16)
        Me.lblPassword.TabIndex = 3
        Me.lblPassword.Text = "Password:"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(8, 62)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(64, 16)
        Me.lblUserName.TabIndex = 2
        Me.lblUserName.Text = "User Name:"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(8, 8)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(64, 16)
        Me.lblServer.TabIndex = 1
        Me.lblServer.Text = "Server:"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lstSelectedFields
        '
        Me.lstSelectedFields.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lstSelectedFields.Location = New System.Drawing.Point(296, 251)
        Me.lstSelectedFields.Name = "lstSelectedFields"
        Me.lstSelectedFields.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSelectedFields.Size = New System.Drawing.Size(336, 134)
        Me.lstSelectedFields.TabIndex = 7
        '
        'btnQuery
        '
        Me.btnQuery.Font = New System.Drawing.Font("Arial Black", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnQuery.ForeColor = System.Drawing.Color.Red
        Me.btnQuery.Location = New System.Drawing.Point(344, 395)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(72, 32)
        Me.btnQuery.TabIndex = 13
        Me.btnQuery.Text = "Query"
        '
        'btnDone
        '
        Me.btnDone.Location = New System.Drawing.Point(574, 395)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(58, 23)
        Me.btnDone.TabIndex = 14
        Me.btnDone.Text = "Done"
        '
        'btnGetPrimaryKey
        '
        Me.btnGetPrimaryKey.Location = New System.Drawing.Point(16, 395)
        Me.btnGetPrimaryKey.Name = "btnGetPrimaryKey"
        Me.btnGetPrimaryKey.Size = New System.Drawing.Size(96, 23)
        Me.btnGetPrimaryKey.TabIndex = 19
        Me.btnGetPrimaryKey.Text = "Get Primary Key"
        '
        'btnUp
        '
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.Location = New System.Drawing.Point(256, 395)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(32, 32)
        Me.btnUp.TabIndex = 20
        '
        'btnDown
        '
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.Location = New System.Drawing.Point(296, 395)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(32, 32)
        Me.btnDown.TabIndex = 21
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(296, 192)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(128, 23)
        Me.btnAdd.TabIndex = 23
        Me.btnAdd.Text = "Save Selected Query"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(296, 221)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(128, 24)
        Me.btnDelete.TabIndex = 24
        Me.btnDelete.Text = "Delete Selected Query"
        '
        'btnClearFilter
        '
        Me.btnClearFilter.Location = New System.Drawing.Point(534, 35)
        Me.btnClearFilter.Name = "btnClearFilter"
        Me.btnClearFilter.Size = New System.Drawing.Size(80, 23)
        Me.btnClearFilter.TabIndex = 40
        Me.btnClearFilter.Text = "Clear Filter"
        '
        'btnAddCriteria
        '
        Me.btnAddCriteria.Location = New System.Drawing.Point(396, 37)
        Me.btnAddCriteria.Name = "btnAddCriteria"
        Me.btnAddCriteria.Size = New System.Drawing.Size(80, 23)
        Me.btnAddCriteria.TabIndex = 39
        Me.btnAddCriteria.Text = "Add Filter"
        '
        'cboField
        '
        Me.cboField.Location = New System.Drawing.Point(5, 8)
        Me.cboField.Name = "cboField"
        Me.cboField.Size = New System.Drawing.Size(208, 21)
        Me.cboField.TabIndex = 43
        '
        'cboConditional
        '
        Me.cboConditional.Items.AddRange(New Object() {"Whole Field", "Start of Field", "End of Field", "Any Part of Field", "=", "<>", ">", ">=", "<", "<=", "Is Null"})
        Me.cboConditional.Location = New System.Drawing.Point(246, 8)
        Me.cboConditional.Name = "cboConditional"
        Me.cboConditional.Size = New System.Drawing.Size(112, 21)
        Me.cboConditional.TabIndex = 44
        '
        'txtSelectFilter
        '
        Me.txtSelectFilter.Location = New System.Drawing.Point(396, 8)
        Me.txtSelectFilter.Name = "txtSelectFilter"
        Me.txtSelectFilter.Size = New System.Drawing.Size(218, 20)
        Me.txtSelectFilter.TabIndex = 45
        Me.txtSelectFilter.Visible = False
        '
        'cboAndOr
        '
        Me.cboAndOr.Items.AddRange(New Object() {"OR", "AND"})
        Me.cboAndOr.Location = New System.Drawing.Point(5, 37)
        Me.cboAndOr.Name = "cboAndOr"
        Me.cboAndOr.Size = New System.Drawing.Size(64, 21)
        Me.cboAndOr.TabIndex = 46
        '
        'txtCurrentFilter
        '
        Me.txtCurrentFilter.Location = New System.Drawing.Point(5, 64)
        Me.txtCurrentFilter.Multiline = True
        Me.txtCurrentFilter.Name = "txtCurrentFilter"
        Me.txtCurrentFilter.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCurrentFilter.Size = New System.Drawing.Size(617, 64)
        Me.txtCurrentFilter.TabIndex = 47
        '
        'chkUseFilter
        '
        Me.chkUseFilter.Location = New System.Drawing.Point(448, 395)
        Me.chkUseFilter.Name = "chkUseFilter"
        Me.chkUseFilter.Size = New System.Drawing.Size(72, 24)
        Me.chkUseFilter.TabIndex = 35
        Me.chkUseFilter.Text = "Use Filter"
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(168, 251)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(100, 23)
        Me.btnSelect.TabIndex = 8
        Me.btnSelect.Text = "Select ->"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(168, 283)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(100, 23)
        Me.btnSelectAll.TabIndex = 9
        Me.btnSelectAll.Text = "Select All ->>"
        '
        'btnDeselect
        '
        Me.btnDeselect.Location = New System.Drawing.Point(168, 331)
        Me.btnDeselect.Name = "btnDeselect"
        Me.btnDeselect.Size = New System.Drawing.Size(100, 23)
        Me.btnDeselect.TabIndex = 10
        Me.btnDeselect.Text = "<- De-Select"
        '
        'btnDeselectAll
        '
        Me.btnDeselectAll.Location = New System.Drawing.Point(168, 363)
        Me.btnDeselectAll.Name = "btnDeselectAll"
        Me.btnDeselectAll.Size = New System.Drawing.Size(100, 23)
        Me.btnDeselectAll.TabIndex = 11
        Me.btnDeselectAll.Text = "<<- De-Select All"
        '
        'lstQueries
        '
        Me.lstQueries.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lstQueries.Location = New System.Drawing.Point(443, 51)
        Me.lstQueries.Name = "lstQueries"
        Me.lstQueries.Size = New System.Drawing.Size(189, 186)
        Me.lstQueries.TabIndex = 36
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(296, 163)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(128, 23)
        Me.btnSaveAs.TabIndex = 37
        Me.btnSaveAs.Text = "Save Query As..."
        '
        'cboSelectFilter
        '
        Me.cboSelectFilter.Location = New System.Drawing.Point(396, 8)
        Me.cboSelectFilter.Name = "cboSelectFilter"
        Me.cboSelectFilter.Size = New System.Drawing.Size(221, 21)
        Me.cboSelectFilter.TabIndex = 48
        Me.cboSelectFilter.Visible = False
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ctmnuContents, Me.MenuItem12, Me.ctmnuPurchase, Me.ctmnuRegister, Me.MenuItem18, Me.ctmnuAbout, Me.MenuItem10, Me.ctmnuExit})
        '
        'ctmnuContents
        '
        Me.ctmnuContents.Index = 0
        Me.ctmnuContents.Text = "&Contents"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 1
        Me.MenuItem12.Text = "-"
        '
        'ctmnuPurchase
        '
        Me.ctmnuPurchase.Index = 2
        Me.ctmnuPurchase.Text = "&Purchase"
        '
        'ctmnuRegister
        '
        Me.ctmnuRegister.Index = 3
        Me.ctmnuRegister.Text = "&Register"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 4
        Me.MenuItem18.Text = "-"
        '
        'ctmnuAbout
        '
        Me.ctmnuAbout.Index = 5
        Me.ctmnuAbout.Text = "&About TrayDB"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 6
        Me.MenuItem10.Text = "-"
        '
        'ctmnuExit
        '
        Me.ctmnuExit.Index = 7
        Me.ctmnuExit.Text = "E&xit"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenu = Me.ContextMenu1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Tray DB"
        Me.NotifyIcon1.Visible = True
        '
        'lblTables
        '
        Me.lblTables.Location = New System.Drawing.Point(12, 150)
        Me.lblTables.Name = "lblTables"
        Me.lblTables.Size = New System.Drawing.Size(130, 23)
        Me.lblTables.TabIndex = 15
        Me.lblTables.Text = "TABLES"
        Me.lblTables.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFields
        '
        Me.lblFields.Location = New System.Drawing.Point(8, 227)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Size = New System.Drawing.Size(130, 23)
        Me.lblFields.TabIndex = 16
        Me.lblFields.Text = "AVAILABLE FIELDS"
        Me.lblFields.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSelectedFields
        '
        Me.lblSelectedFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedFields.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSelectedFields.Location = New System.Drawing.Point(152, 309)
        Me.lblSelectedFields.Name = "lblSelectedFields"
        Me.lblSelectedFields.Size = New System.Drawing.Size(138, 16)
        Me.lblSelectedFields.TabIndex = 18
        Me.lblSelectedFields.Text = "Selected Fields ->"
        Me.lblSelectedFields.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlCriteria
        '
        Me.pnlCriteria.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlCriteria.Controls.Add(Me.cboSelectFilter)
        Me.pnlCriteria.Controls.Add(Me.txtCurrentFilter)
        Me.pnlCriteria.Controls.Add(Me.cboAndOr)
        Me.pnlCriteria.Controls.Add(Me.txtSelectFilter)
        Me.pnlCriteria.Controls.Add(Me.cboConditional)
        Me.pnlCriteria.Controls.Add(Me.cboField)
        Me.pnlCriteria.Controls.Add(Me.btnClearFilter)
        Me.pnlCriteria.Controls.Add(Me.btnAddCriteria)
        Me.pnlCriteria.Location = New System.Drawing.Point(8, 435)
        Me.pnlCriteria.Name = "pnlCriteria"
        Me.pnlCriteria.Size = New System.Drawing.Size(624, 133)
        Me.pnlCriteria.TabIndex = 33
        '
        'lblQueries
        '
        Me.lblQueries.Location = New System.Drawing.Point(443, 37)
        Me.lblQueries.Name = "lblQueries"
        Me.lblQueries.Size = New System.Drawing.Size(189, 11)
        Me.lblQueries.TabIndex = 38
        Me.lblQueries.Text = "QUERIES"
        Me.lblQueries.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLoadingQuery
        '
        Me.lblLoadingQuery.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoadingQuery.ForeColor = System.Drawing.Color.Red
        Me.lblLoadingQuery.Location = New System.Drawing.Point(432, 115)
        Me.lblLoadingQuery.Name = "lblLoadingQuery"
        Me.lblLoadingQuery.Size = New System.Drawing.Size(182, 23)
        Me.lblLoadingQuery.TabIndex = 40
        Me.lblLoadingQuery.Text = "Loading query..."
        Me.lblLoadingQuery.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLoadingQuery.Visible = False
        '
        'mnuFileToolStripMenuItem
        '
        Me.mnuFileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAutoLoadLastQueryToolStripMenuItem, Me.mnuBackupAllQueriesToolStripMenuItem, Me.ToolStripSeparator3, Me.ExitToolStripMenuItem})
        Me.mnuFileToolStripMenuItem.Name = "mnuFileToolStripMenuItem"
        Me.mnuFileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.mnuFileToolStripMenuItem.Text = "&File"
        '
        'mnuAutoLoadLastQueryToolStripMenuItem
        '
        Me.mnuAutoLoadLastQueryToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.mnuAutoLoadLastQueryToolStripMenuItem.Name = "mnuAutoLoadLastQueryToolStripMenuItem"
        Me.mnuAutoLoadLastQueryToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.mnuAutoLoadLastQueryToolStripMenuItem.Text = "Auto Load Last Query"
        '
        'mnuBackupAllQueriesToolStripMenuItem
        '
        Me.mnuBackupAllQueriesToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.mnuBackupAllQueriesToolStripMenuItem.Image = CType(resources.GetObject("mnuBackupAllQueriesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuBackupAllQueriesToolStripMenuItem.Name = "mnuBackupAllQueriesToolStripMenuItem"
        Me.mnuBackupAllQueriesToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.mnuBackupAllQueriesToolStripMenuItem.Text = "&Backup All Queries"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(187, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.ExitToolStripMenuItem.Image = CType(resources.GetObject("ExitToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'mnuChange
        '
        Me.mnuChange.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPreviewSQLToolStripMenuItem, Me.mnuCompactAccess200020022003MDBToolStripMenuItem, Me.ToolStripSeparator4, Me.mnuChangeServerFor1, Me.mnuChangeServer})
        Me.mnuChange.Name = "mnuChange"
        Me.mnuChange.Size = New System.Drawing.Size(44, 20)
        Me.mnuChange.Text = "&Tools"
        '
        'mnuPreviewSQLToolStripMenuItem
        '
        Me.mnuPreviewSQLToolStripMenuItem.Image = CType(resources.GetObject("mnuPreviewSQLToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuPreviewSQLToolStripMenuItem.Name = "mnuPreviewSQLToolStripMenuItem"
        Me.mnuPreviewSQLToolStripMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.mnuPreviewSQLToolStripMenuItem.Text = "Preview &SQL"
        '
        'mnuCompactAccess200020022003MDBToolStripMenuItem
        '
        Me.mnuCompactAccess200020022003MDBToolStripMenuItem.Image = CType(resources.GetObject("mnuCompactAccess200020022003MDBToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuCompactAccess200020022003MDBToolStripMenuItem.Name = "mnuCompactAccess200020022003MDBToolStripMenuItem"
        Me.mnuCompactAccess200020022003MDBToolStripMenuItem.Size = New System.Drawing.Size(332, 22)
        Me.mnuCompactAccess200020022003MDBToolStripMenuItem.Text = "Compact Access 2000/2002/2003 MDB"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(329, 6)
        '
        'mnuChangeServerFor1
        '
        Me.mnuChangeServerFor1.Image = CType(resources.GetObject("mnuChangeServerFor1.Image"), System.Drawing.Image)
        Me.mnuChangeServerFor1.Name = "mnuChangeServerFor1"
        Me.mnuChangeServerFor1.Size = New System.Drawing.Size(332, 22)
        Me.mnuChangeServerFor1.Text = "Change SQL Server Connection For Selected Query"
        '
        'mnuChangeServer
        '
        Me.mnuChangeServer.Image = CType(resources.GetObject("mnuChangeServer.Image"), System.Drawing.Image)
        Me.mnuChangeServer.Name = "mnuChangeServer"
        Me.mnuChangeServer.Size = New System.Drawing.Size(332, 22)
        Me.mnuChangeServer.Text = "Change SQL &Server Connection For All Queries"
        '
        'mnuHelpToolStripMenuItem
        '
        Me.mnuHelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContentsToolStripMenuItem, Me.ToolStripSeparator1, Me.mnuPurchaseToolStripMenuItem, Me.mnuRegisterToolStripMenuItem, Me.ToolStripSeparator2, Me.mnuAboutTrayDBToolStripMenuItem})
        Me.mnuHelpToolStripMenuItem.Name = "mnuHelpToolStripMenuItem"
        Me.mnuHelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelpToolStripMenuItem.Text = "&Help"
        '
        'mnuContentsToolStripMenuItem
        '
        Me.mnuContentsToolStripMenuItem.Image = CType(resources.GetObject("mnuContentsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuContentsToolStripMenuItem.Name = "mnuContentsToolStripMenuItem"
        Me.mnuContentsToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.mnuContentsToolStripMenuItem.Text = "&Contents"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(152, 6)
        '
        'mnuPurchaseToolStripMenuItem
        '
        Me.mnuPurchaseToolStripMenuItem.Image = CType(resources.GetObject("mnuPurchaseToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuPurchaseToolStripMenuItem.Name = "mnuPurchaseToolStripMenuItem"
        Me.mnuPurchaseToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.mnuPurchaseToolStripMenuItem.Text = "&Purchase"
        '
        'mnuRegisterToolStripMenuItem
        '
        Me.mnuRegisterToolStripMenuItem.Image = CType(resources.GetObject("mnuRegisterToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuRegisterToolStripMenuItem.Name = "mnuRegisterToolStripMenuItem"
        Me.mnuRegisterToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.mnuRegisterToolStripMenuItem.Text = "&Register"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(152, 6)
        '
        'mnuAboutTrayDBToolStripMenuItem
        '
        Me.mnuAboutTrayDBToolStripMenuItem.Image = CType(resources.GetObject("mnuAboutTrayDBToolStripMenuItem.Image"), System.Drawing.Image)
        Me.mnuAboutTrayDBToolStripMenuItem.Name = "mnuAboutTrayDBToolStripMenuItem"
        Me.mnuAboutTrayDBToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.mnuAboutTrayDBToolStripMenuItem.Text = "&About Tray DB"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileToolStripMenuItem, Me.mnuChange, Me.mnuHelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(651, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(651, 585)
        Me.Controls.Add(Me.lblLoadingQuery)
        Me.Controls.Add(Me.lblQueries)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.lstQueries)
        Me.Controls.Add(Me.pnlCriteria)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnGetPrimaryKey)
        Me.Controls.Add(Me.lblFields)
        Me.Controls.Add(Me.lblTables)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.btnQuery)
        Me.Controls.Add(Me.btnDeselectAll)
        Me.Controls.Add(Me.btnDeselect)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.lstSelectedFields)
        Me.Controls.Add(Me.pnlSQLServer)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lstAvailableFields)
        Me.Controls.Add(Me.cboTables)
        Me.Controls.Add(Me.chkUseFilter)
        Me.Controls.Add(Me.lblSelectedFields)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Tray DB"
        Me.Panel1.ResumeLayout(False)
        Me.pnlSQLServer.ResumeLayout(False)
        Me.pnlSQLServer.PerformLayout()
        Me.pnlCriteria.ResumeLayout(False)
        Me.pnlCriteria.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
