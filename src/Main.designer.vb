Partial Class Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.AppMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.menuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileSettingsTree = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileDeleteTransactions = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpReleaseNoteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpViewLogsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpAboutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.panSelection = New System.Windows.Forms.Panel()
        Me.cbCutoffDate = New System.Windows.Forms.CheckBox()
        Me.lblCutoffDate = New System.Windows.Forms.Label()
        Me.dtCutoffDate = New System.Windows.Forms.DateTimePicker()
        Me.lblAdjustTimeNote = New System.Windows.Forms.Label()
        Me.txtAdjustTime = New System.Windows.Forms.TextBox()
        Me.lblAdjustTime = New System.Windows.Forms.Label()
        Me.pbStatus = New System.Windows.Forms.ProgressBar()
        Me.lnkViewLogs = New System.Windows.Forms.LinkLabel()
        Me.cbSingleDate = New System.Windows.Forms.CheckBox()
        Me.lblExcelStatus = New System.Windows.Forms.Label()
        Me.dtInvAdjustment = New System.Windows.Forms.DateTimePicker()
        Me.dtCashDrop = New System.Windows.Forms.DateTimePicker()
        Me.dtVendorCredits = New System.Windows.Forms.DateTimePicker()
        Me.dtBills = New System.Windows.Forms.DateTimePicker()
        Me.lblSingleDate = New System.Windows.Forms.Label()
        Me.dtReceipts = New System.Windows.Forms.DateTimePicker()
        Me.btnProcessSelected = New System.Windows.Forms.Button()
        Me.cbProcessSelected = New System.Windows.Forms.CheckBox()
        Me.cbInvAdjustment = New System.Windows.Forms.CheckBox()
        Me.cbCashDrop = New System.Windows.Forms.CheckBox()
        Me.cbProcessVendorCredits = New System.Windows.Forms.CheckBox()
        Me.cbProcessBills = New System.Windows.Forms.CheckBox()
        Me.cbProcessReceipts = New System.Windows.Forms.CheckBox()
        Me.lblInvAdjustmentProcessed = New System.Windows.Forms.Label()
        Me.btnInvAdjustment = New System.Windows.Forms.Button()
        Me.lblVendorCreditsProcessed = New System.Windows.Forms.Label()
        Me.btnProcessVendorCredits = New System.Windows.Forms.Button()
        Me.lblDropProcessed = New System.Windows.Forms.Label()
        Me.lblBillsProcessed = New System.Windows.Forms.Label()
        Me.lblReceiptsProcessed = New System.Windows.Forms.Label()
        Me.lblLastProcessed = New System.Windows.Forms.Label()
        Me.btnCashDrop = New System.Windows.Forms.Button()
        Me.btnProcessBills = New System.Windows.Forms.Button()
        Me.lblQBFileStatus = New System.Windows.Forms.Label()
        Me.btnProcessReceipts = New System.Windows.Forms.Button()
        Me.cmbSelectLocation = New System.Windows.Forms.ComboBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.AppMenuStrip.SuspendLayout()
        Me.panSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'AppMenuStrip
        '
        Me.AppMenuStrip.BackColor = System.Drawing.SystemColors.Window
        Me.AppMenuStrip.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AppMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuFile, Me.HelpToolStripMenuItem})
        Me.AppMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.AppMenuStrip.Name = "AppMenuStrip"
        Me.AppMenuStrip.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.AppMenuStrip.Size = New System.Drawing.Size(598, 24)
        Me.AppMenuStrip.TabIndex = 85
        Me.AppMenuStrip.Text = "MenuStrip1"
        '
        'menuFile
        '
        Me.menuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuFileSettingsTree, Me.menuFileDeleteTransactions, Me.menuFileExit})
        Me.menuFile.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.menuFile.Name = "menuFile"
        Me.menuFile.Size = New System.Drawing.Size(37, 20)
        Me.menuFile.Text = "&File"
        '
        'menuFileSettingsTree
        '
        Me.menuFileSettingsTree.Name = "menuFileSettingsTree"
        Me.menuFileSettingsTree.Size = New System.Drawing.Size(175, 22)
        Me.menuFileSettingsTree.Text = "&Settings"
        '
        'menuFileDeleteTransactions
        '
        Me.menuFileDeleteTransactions.Name = "menuFileDeleteTransactions"
        Me.menuFileDeleteTransactions.Size = New System.Drawing.Size(175, 22)
        Me.menuFileDeleteTransactions.Text = "&Delete Transactions"
        '
        'menuFileExit
        '
        Me.menuFileExit.Name = "menuFileExit"
        Me.menuFileExit.Size = New System.Drawing.Size(175, 22)
        Me.menuFileExit.Text = "E&xit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpReleaseNoteMenuItem, Me.HelpViewLogsMenuItem, Me.HelpAboutMenuItem})
        Me.HelpToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpReleaseNoteMenuItem
        '
        Me.HelpReleaseNoteMenuItem.Name = "HelpReleaseNoteMenuItem"
        Me.HelpReleaseNoteMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.HelpReleaseNoteMenuItem.Text = "View Users Guide"
        '
        'HelpViewLogsMenuItem
        '
        Me.HelpViewLogsMenuItem.Name = "HelpViewLogsMenuItem"
        Me.HelpViewLogsMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.HelpViewLogsMenuItem.Text = "View Logs"
        '
        'HelpAboutMenuItem
        '
        Me.HelpAboutMenuItem.Name = "HelpAboutMenuItem"
        Me.HelpAboutMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.HelpAboutMenuItem.Text = "&About..."
        '
        'panSelection
        '
        Me.panSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.panSelection.Controls.Add(Me.cbCutoffDate)
        Me.panSelection.Controls.Add(Me.lblCutoffDate)
        Me.panSelection.Controls.Add(Me.dtCutoffDate)
        Me.panSelection.Controls.Add(Me.lblAdjustTimeNote)
        Me.panSelection.Controls.Add(Me.txtAdjustTime)
        Me.panSelection.Controls.Add(Me.lblAdjustTime)
        Me.panSelection.Controls.Add(Me.pbStatus)
        Me.panSelection.Controls.Add(Me.lnkViewLogs)
        Me.panSelection.Controls.Add(Me.cbSingleDate)
        Me.panSelection.Controls.Add(Me.lblExcelStatus)
        Me.panSelection.Controls.Add(Me.dtInvAdjustment)
        Me.panSelection.Controls.Add(Me.dtCashDrop)
        Me.panSelection.Controls.Add(Me.dtVendorCredits)
        Me.panSelection.Controls.Add(Me.dtBills)
        Me.panSelection.Controls.Add(Me.lblSingleDate)
        Me.panSelection.Controls.Add(Me.dtReceipts)
        Me.panSelection.Controls.Add(Me.btnProcessSelected)
        Me.panSelection.Controls.Add(Me.cbProcessSelected)
        Me.panSelection.Controls.Add(Me.cbInvAdjustment)
        Me.panSelection.Controls.Add(Me.cbCashDrop)
        Me.panSelection.Controls.Add(Me.cbProcessVendorCredits)
        Me.panSelection.Controls.Add(Me.cbProcessBills)
        Me.panSelection.Controls.Add(Me.cbProcessReceipts)
        Me.panSelection.Controls.Add(Me.lblInvAdjustmentProcessed)
        Me.panSelection.Controls.Add(Me.btnInvAdjustment)
        Me.panSelection.Controls.Add(Me.lblVendorCreditsProcessed)
        Me.panSelection.Controls.Add(Me.btnProcessVendorCredits)
        Me.panSelection.Controls.Add(Me.lblDropProcessed)
        Me.panSelection.Controls.Add(Me.lblBillsProcessed)
        Me.panSelection.Controls.Add(Me.lblReceiptsProcessed)
        Me.panSelection.Controls.Add(Me.lblLastProcessed)
        Me.panSelection.Controls.Add(Me.btnCashDrop)
        Me.panSelection.Controls.Add(Me.btnProcessBills)
        Me.panSelection.Controls.Add(Me.lblQBFileStatus)
        Me.panSelection.Controls.Add(Me.btnProcessReceipts)
        Me.panSelection.Controls.Add(Me.cmbSelectLocation)
        Me.panSelection.Controls.Add(Me.btnExit)
        Me.panSelection.Controls.Add(Me.lblStatus)
        Me.panSelection.Location = New System.Drawing.Point(14, 27)
        Me.panSelection.Name = "panSelection"
        Me.panSelection.Size = New System.Drawing.Size(570, 365)
        Me.panSelection.TabIndex = 98
        '
        'cbCutoffDate
        '
        Me.cbCutoffDate.AutoSize = True
        Me.cbCutoffDate.Location = New System.Drawing.Point(12, 140)
        Me.cbCutoffDate.Name = "cbCutoffDate"
        Me.cbCutoffDate.Size = New System.Drawing.Size(102, 17)
        Me.cbCutoffDate.TabIndex = 1051
        Me.cbCutoffDate.Text = "Use Cutoff Date"
        Me.cbCutoffDate.UseVisualStyleBackColor = True
        '
        'lblCutoffDate
        '
        Me.lblCutoffDate.AutoSize = True
        Me.lblCutoffDate.Location = New System.Drawing.Point(241, 141)
        Me.lblCutoffDate.Name = "lblCutoffDate"
        Me.lblCutoffDate.Size = New System.Drawing.Size(61, 13)
        Me.lblCutoffDate.TabIndex = 1050
        Me.lblCutoffDate.Text = "Cutoff Date"
        Me.lblCutoffDate.Visible = False
        '
        'dtCutoffDate
        '
        Me.dtCutoffDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtCutoffDate.Location = New System.Drawing.Point(355, 138)
        Me.dtCutoffDate.Name = "dtCutoffDate"
        Me.dtCutoffDate.Size = New System.Drawing.Size(118, 20)
        Me.dtCutoffDate.TabIndex = 1049
        Me.dtCutoffDate.Visible = False
        '
        'lblAdjustTimeNote
        '
        Me.lblAdjustTimeNote.AutoSize = True
        Me.lblAdjustTimeNote.Location = New System.Drawing.Point(389, 6)
        Me.lblAdjustTimeNote.Name = "lblAdjustTimeNote"
        Me.lblAdjustTimeNote.Size = New System.Drawing.Size(147, 13)
        Me.lblAdjustTimeNote.TabIndex = 1048
        Me.lblAdjustTimeNote.Text = "(+ is West and - is East of AZ)"
        Me.lblAdjustTimeNote.Visible = False
        '
        'txtAdjustTime
        '
        Me.txtAdjustTime.Location = New System.Drawing.Point(355, 3)
        Me.txtAdjustTime.Name = "txtAdjustTime"
        Me.txtAdjustTime.Size = New System.Drawing.Size(28, 20)
        Me.txtAdjustTime.TabIndex = 1047
        Me.txtAdjustTime.Text = "0"
        Me.txtAdjustTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtAdjustTime.Visible = False
        '
        'lblAdjustTime
        '
        Me.lblAdjustTime.AutoSize = True
        Me.lblAdjustTime.Location = New System.Drawing.Point(241, 6)
        Me.lblAdjustTime.Name = "lblAdjustTime"
        Me.lblAdjustTime.Size = New System.Drawing.Size(62, 13)
        Me.lblAdjustTime.TabIndex = 1046
        Me.lblAdjustTime.Text = "Adjust Time"
        Me.lblAdjustTime.Visible = False
        '
        'pbStatus
        '
        Me.pbStatus.Location = New System.Drawing.Point(44, 330)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(429, 23)
        Me.pbStatus.TabIndex = 1038
        Me.pbStatus.Visible = False
        '
        'lnkViewLogs
        '
        Me.lnkViewLogs.Location = New System.Drawing.Point(44, 28)
        Me.lnkViewLogs.Name = "lnkViewLogs"
        Me.lnkViewLogs.Size = New System.Drawing.Size(166, 21)
        Me.lnkViewLogs.TabIndex = 1037
        Me.lnkViewLogs.TabStop = True
        Me.lnkViewLogs.Text = "View Logs and Summaries"
        Me.lnkViewLogs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbSingleDate
        '
        Me.cbSingleDate.AutoSize = True
        Me.cbSingleDate.Location = New System.Drawing.Point(358, 33)
        Me.cbSingleDate.Name = "cbSingleDate"
        Me.cbSingleDate.Size = New System.Drawing.Size(15, 14)
        Me.cbSingleDate.TabIndex = 1014
        Me.cbSingleDate.UseVisualStyleBackColor = True
        '
        'lblExcelStatus
        '
        Me.lblExcelStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblExcelStatus.AutoSize = True
        Me.lblExcelStatus.Location = New System.Drawing.Point(41, 230)
        Me.lblExcelStatus.Name = "lblExcelStatus"
        Me.lblExcelStatus.Size = New System.Drawing.Size(79, 13)
        Me.lblExcelStatus.TabIndex = 1013
        Me.lblExcelStatus.Text = "Not Connected"
        '
        'dtInvAdjustment
        '
        Me.dtInvAdjustment.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtInvAdjustment.Location = New System.Drawing.Point(353, 270)
        Me.dtInvAdjustment.Name = "dtInvAdjustment"
        Me.dtInvAdjustment.ShowCheckBox = True
        Me.dtInvAdjustment.Size = New System.Drawing.Size(118, 20)
        Me.dtInvAdjustment.TabIndex = 1012
        Me.dtInvAdjustment.Visible = False
        '
        'dtCashDrop
        '
        Me.dtCashDrop.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtCashDrop.Location = New System.Drawing.Point(353, 250)
        Me.dtCashDrop.Name = "dtCashDrop"
        Me.dtCashDrop.ShowCheckBox = True
        Me.dtCashDrop.Size = New System.Drawing.Size(118, 20)
        Me.dtCashDrop.TabIndex = 1011
        Me.dtCashDrop.Visible = False
        '
        'dtVendorCredits
        '
        Me.dtVendorCredits.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtVendorCredits.Location = New System.Drawing.Point(353, 230)
        Me.dtVendorCredits.Name = "dtVendorCredits"
        Me.dtVendorCredits.ShowCheckBox = True
        Me.dtVendorCredits.Size = New System.Drawing.Size(118, 20)
        Me.dtVendorCredits.TabIndex = 1010
        Me.dtVendorCredits.Visible = False
        '
        'dtBills
        '
        Me.dtBills.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtBills.Location = New System.Drawing.Point(355, 93)
        Me.dtBills.Name = "dtBills"
        Me.dtBills.ShowCheckBox = True
        Me.dtBills.Size = New System.Drawing.Size(118, 20)
        Me.dtBills.TabIndex = 1009
        '
        'lblSingleDate
        '
        Me.lblSingleDate.AutoSize = True
        Me.lblSingleDate.Location = New System.Drawing.Point(376, 32)
        Me.lblSingleDate.Name = "lblSingleDate"
        Me.lblSingleDate.Size = New System.Drawing.Size(62, 13)
        Me.lblSingleDate.TabIndex = 1008
        Me.lblSingleDate.Text = "Single Date"
        '
        'dtReceipts
        '
        Me.dtReceipts.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtReceipts.Location = New System.Drawing.Point(355, 53)
        Me.dtReceipts.Name = "dtReceipts"
        Me.dtReceipts.ShowCheckBox = True
        Me.dtReceipts.Size = New System.Drawing.Size(118, 20)
        Me.dtReceipts.TabIndex = 1007
        '
        'btnProcessSelected
        '
        Me.btnProcessSelected.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnProcessSelected.Location = New System.Drawing.Point(44, 193)
        Me.btnProcessSelected.Name = "btnProcessSelected"
        Me.btnProcessSelected.Size = New System.Drawing.Size(166, 27)
        Me.btnProcessSelected.TabIndex = 1006
        Me.btnProcessSelected.Text = "Process Selected"
        Me.btnProcessSelected.UseVisualStyleBackColor = True
        '
        'cbProcessSelected
        '
        Me.cbProcessSelected.AutoSize = True
        Me.cbProcessSelected.Location = New System.Drawing.Point(12, 200)
        Me.cbProcessSelected.Name = "cbProcessSelected"
        Me.cbProcessSelected.Size = New System.Drawing.Size(15, 14)
        Me.cbProcessSelected.TabIndex = 1005
        Me.cbProcessSelected.UseVisualStyleBackColor = True
        '
        'cbInvAdjustment
        '
        Me.cbInvAdjustment.AutoSize = True
        Me.cbInvAdjustment.Location = New System.Drawing.Point(246, 277)
        Me.cbInvAdjustment.Name = "cbInvAdjustment"
        Me.cbInvAdjustment.Size = New System.Drawing.Size(15, 14)
        Me.cbInvAdjustment.TabIndex = 1004
        Me.cbInvAdjustment.UseVisualStyleBackColor = True
        Me.cbInvAdjustment.Visible = False
        '
        'cbCashDrop
        '
        Me.cbCashDrop.AutoSize = True
        Me.cbCashDrop.Location = New System.Drawing.Point(246, 257)
        Me.cbCashDrop.Name = "cbCashDrop"
        Me.cbCashDrop.Size = New System.Drawing.Size(15, 14)
        Me.cbCashDrop.TabIndex = 1003
        Me.cbCashDrop.UseVisualStyleBackColor = True
        Me.cbCashDrop.Visible = False
        '
        'cbProcessVendorCredits
        '
        Me.cbProcessVendorCredits.AutoSize = True
        Me.cbProcessVendorCredits.Location = New System.Drawing.Point(246, 237)
        Me.cbProcessVendorCredits.Name = "cbProcessVendorCredits"
        Me.cbProcessVendorCredits.Size = New System.Drawing.Size(15, 14)
        Me.cbProcessVendorCredits.TabIndex = 1002
        Me.cbProcessVendorCredits.UseVisualStyleBackColor = True
        Me.cbProcessVendorCredits.Visible = False
        '
        'cbProcessBills
        '
        Me.cbProcessBills.AutoSize = True
        Me.cbProcessBills.Location = New System.Drawing.Point(12, 100)
        Me.cbProcessBills.Name = "cbProcessBills"
        Me.cbProcessBills.Size = New System.Drawing.Size(15, 14)
        Me.cbProcessBills.TabIndex = 1001
        Me.cbProcessBills.UseVisualStyleBackColor = True
        '
        'cbProcessReceipts
        '
        Me.cbProcessReceipts.AutoSize = True
        Me.cbProcessReceipts.Location = New System.Drawing.Point(12, 60)
        Me.cbProcessReceipts.Name = "cbProcessReceipts"
        Me.cbProcessReceipts.Size = New System.Drawing.Size(15, 14)
        Me.cbProcessReceipts.TabIndex = 1000
        Me.cbProcessReceipts.UseVisualStyleBackColor = True
        '
        'lblInvAdjustmentProcessed
        '
        Me.lblInvAdjustmentProcessed.AutoSize = True
        Me.lblInvAdjustmentProcessed.Location = New System.Drawing.Point(327, 273)
        Me.lblInvAdjustmentProcessed.Name = "lblInvAdjustmentProcessed"
        Me.lblInvAdjustmentProcessed.Size = New System.Drawing.Size(80, 13)
        Me.lblInvAdjustmentProcessed.TabIndex = 115
        Me.lblInvAdjustmentProcessed.Text = "Last Processed"
        Me.lblInvAdjustmentProcessed.Visible = False
        '
        'btnInvAdjustment
        '
        Me.btnInvAdjustment.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInvAdjustment.Location = New System.Drawing.Point(278, 270)
        Me.btnInvAdjustment.Name = "btnInvAdjustment"
        Me.btnInvAdjustment.Size = New System.Drawing.Size(43, 27)
        Me.btnInvAdjustment.TabIndex = 60
        Me.btnInvAdjustment.Text = "Inventory Adjustments"
        Me.btnInvAdjustment.UseVisualStyleBackColor = True
        Me.btnInvAdjustment.Visible = False
        '
        'lblVendorCreditsProcessed
        '
        Me.lblVendorCreditsProcessed.AutoSize = True
        Me.lblVendorCreditsProcessed.Location = New System.Drawing.Point(327, 233)
        Me.lblVendorCreditsProcessed.Name = "lblVendorCreditsProcessed"
        Me.lblVendorCreditsProcessed.Size = New System.Drawing.Size(80, 13)
        Me.lblVendorCreditsProcessed.TabIndex = 113
        Me.lblVendorCreditsProcessed.Text = "Last Processed"
        Me.lblVendorCreditsProcessed.Visible = False
        '
        'btnProcessVendorCredits
        '
        Me.btnProcessVendorCredits.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnProcessVendorCredits.Location = New System.Drawing.Point(278, 230)
        Me.btnProcessVendorCredits.Name = "btnProcessVendorCredits"
        Me.btnProcessVendorCredits.Size = New System.Drawing.Size(43, 27)
        Me.btnProcessVendorCredits.TabIndex = 40
        Me.btnProcessVendorCredits.Text = "Vendor Credits"
        Me.btnProcessVendorCredits.UseVisualStyleBackColor = True
        Me.btnProcessVendorCredits.Visible = False
        '
        'lblDropProcessed
        '
        Me.lblDropProcessed.AutoSize = True
        Me.lblDropProcessed.Location = New System.Drawing.Point(327, 253)
        Me.lblDropProcessed.Name = "lblDropProcessed"
        Me.lblDropProcessed.Size = New System.Drawing.Size(80, 13)
        Me.lblDropProcessed.TabIndex = 111
        Me.lblDropProcessed.Text = "Last Processed"
        Me.lblDropProcessed.Visible = False
        '
        'lblBillsProcessed
        '
        Me.lblBillsProcessed.AutoSize = True
        Me.lblBillsProcessed.Location = New System.Drawing.Point(241, 99)
        Me.lblBillsProcessed.Name = "lblBillsProcessed"
        Me.lblBillsProcessed.Size = New System.Drawing.Size(80, 13)
        Me.lblBillsProcessed.TabIndex = 110
        Me.lblBillsProcessed.Text = "Last Processed"
        '
        'lblReceiptsProcessed
        '
        Me.lblReceiptsProcessed.AutoSize = True
        Me.lblReceiptsProcessed.Location = New System.Drawing.Point(241, 59)
        Me.lblReceiptsProcessed.Name = "lblReceiptsProcessed"
        Me.lblReceiptsProcessed.Size = New System.Drawing.Size(80, 13)
        Me.lblReceiptsProcessed.TabIndex = 109
        Me.lblReceiptsProcessed.Text = "Last Processed"
        '
        'lblLastProcessed
        '
        Me.lblLastProcessed.AutoSize = True
        Me.lblLastProcessed.Location = New System.Drawing.Point(241, 32)
        Me.lblLastProcessed.Name = "lblLastProcessed"
        Me.lblLastProcessed.Size = New System.Drawing.Size(80, 13)
        Me.lblLastProcessed.TabIndex = 108
        Me.lblLastProcessed.Text = "Last Processed"
        '
        'btnCashDrop
        '
        Me.btnCashDrop.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCashDrop.Location = New System.Drawing.Point(278, 250)
        Me.btnCashDrop.Name = "btnCashDrop"
        Me.btnCashDrop.Size = New System.Drawing.Size(43, 27)
        Me.btnCashDrop.TabIndex = 50
        Me.btnCashDrop.Text = "Cash Movements"
        Me.btnCashDrop.UseVisualStyleBackColor = True
        Me.btnCashDrop.Visible = False
        '
        'btnProcessBills
        '
        Me.btnProcessBills.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnProcessBills.Location = New System.Drawing.Point(44, 93)
        Me.btnProcessBills.Name = "btnProcessBills"
        Me.btnProcessBills.Size = New System.Drawing.Size(166, 27)
        Me.btnProcessBills.TabIndex = 30
        Me.btnProcessBills.Text = "Bills"
        Me.btnProcessBills.UseVisualStyleBackColor = True
        '
        'lblQBFileStatus
        '
        Me.lblQBFileStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblQBFileStatus.AutoSize = True
        Me.lblQBFileStatus.Location = New System.Drawing.Point(41, 255)
        Me.lblQBFileStatus.Name = "lblQBFileStatus"
        Me.lblQBFileStatus.Size = New System.Drawing.Size(151, 13)
        Me.lblQBFileStatus.TabIndex = 105
        Me.lblQBFileStatus.Text = "Not connected to QuickBooks"
        '
        'btnProcessReceipts
        '
        Me.btnProcessReceipts.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnProcessReceipts.Location = New System.Drawing.Point(44, 53)
        Me.btnProcessReceipts.Name = "btnProcessReceipts"
        Me.btnProcessReceipts.Size = New System.Drawing.Size(166, 27)
        Me.btnProcessReceipts.TabIndex = 20
        Me.btnProcessReceipts.Text = "Receipts"
        Me.btnProcessReceipts.UseVisualStyleBackColor = True
        '
        'cmbSelectLocation
        '
        Me.cmbSelectLocation.FormattingEnabled = True
        Me.cmbSelectLocation.Location = New System.Drawing.Point(44, 3)
        Me.cmbSelectLocation.Name = "cmbSelectLocation"
        Me.cmbSelectLocation.Size = New System.Drawing.Size(166, 21)
        Me.cmbSelectLocation.TabIndex = 10
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(44, 273)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(166, 27)
        Me.btnExit.TabIndex = 999
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(41, 308)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(57, 13)
        Me.lblStatus.TabIndex = 96
        Me.lblStatus.Text = "Status text"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(598, 406)
        Me.Controls.Add(Me.panSelection)
        Me.Controls.Add(Me.AppMenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Meadow to QuickBooks Integrator"
        Me.AppMenuStrip.ResumeLayout(False)
        Me.AppMenuStrip.PerformLayout()
        Me.panSelection.ResumeLayout(False)
        Me.panSelection.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents AppMenuStrip As MenuStrip
    Friend WithEvents menuFile As ToolStripMenuItem
    Friend WithEvents menuFileSettingsTree As ToolStripMenuItem
    Friend WithEvents menuFileDeleteTransactions As ToolStripMenuItem
    Friend WithEvents menuFileExit As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
End Class
