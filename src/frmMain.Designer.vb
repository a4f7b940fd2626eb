Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents _ctxMnuItem_3 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_4 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_5 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_6 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_7 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_8 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_9 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_10 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_11 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_12 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_13 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_14 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_15 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_16 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_17 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_18 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_19 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_20 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_21 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_22 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_23 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_24 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_25 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_26 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_27 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_28 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_29 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_30 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_31 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_32 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_33 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_34 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_35 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_36 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_37 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_38 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_39 As DataGridViewTextBoxColumn
    Friend WithEvents btnXChange As Button
    Friend WithEvents btnSearchClose As Button
    Friend WithEvents ToolTipSearch As ToolTip
    Friend WithEvents btnSearch As Button
    Friend WithEvents lblSearchCat As Label
    Friend WithEvents cboSearchCat As ComboBox
    Friend WithEvents lblSearchInfo As Label
    Friend WithEvents _ctxMnuItem_1 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_2 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_40 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_41 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_42 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_43 As DataGridViewTextBoxColumn
    Friend WithEvents _ctxMnuItem_44 As DataGridViewTextBoxColumn
    'Required by the Windows Form Designer: creates the controls that the code reads or writes.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuProject = New System.Windows.Forms.ToolStripMenuItem("&Project")
        Me.mnuProjectNew = New System.Windows.Forms.ToolStripMenuItem("&New project", Nothing, AddressOf mnuProjectNew_Click)
        Me.mnuProjectList = New System.Windows.Forms.ToolStripMenuItem("Project &list", Nothing, AddressOf mnuProjectList_Click)
        Me.mnuTool = New System.Windows.Forms.ToolStripMenuItem("&Tools")
        Me.mnuOptionsSettings = New System.Windows.Forms.ToolStripMenuItem("&Settings...", Nothing, AddressOf mnuOptionsSettings_Click)
        Me.mnuToolDuplicateRecord = New System.Windows.Forms.ToolStripMenuItem("Remove &duplicate records")
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem("&Help")
        Me.mnuUpgradePurchase = New System.Windows.Forms.ToolStripMenuItem("&Licence...", Nothing, AddressOf mnuUpgradePurchase_Click)
        Me.mnuHelpPCInfo = New System.Windows.Forms.ToolStripMenuItem("&PC info folder", Nothing, AddressOf mnuHelpPCInfo_Click)
        Me.mnuProject.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProjectNew, Me.mnuProjectList})
        Me.mnuTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptionsSettings, Me.mnuToolDuplicateRecord})
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUpgradePurchase, Me.mnuHelpPCInfo})
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProject, Me.mnuTool, Me.mnuHelp})
        Me.mnuToolDuplicateRecord.Visible = False
        '
        'buttons
        '
        Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 40}
        Me.cmdStart = New System.Windows.Forms.Button With {.Name = "cmdStart", .Text = TEXT_START, .AutoSize = True}
        Me.cmdOptions = New System.Windows.Forms.Button With {.Name = "cmdOptions", .Text = "Settings", .AutoSize = True}
        Me.cmdLicense = New System.Windows.Forms.Button With {.Name = "cmdLicense", .Text = "Licence", .AutoSize = True}
        Me.cmdKeywordsAdd = New System.Windows.Forms.Button With {.Name = "cmdKeywordsAdd", .Text = "Add keywords", .AutoSize = True}
        Me.picCompare = New System.Windows.Forms.PictureBox With {.Name = "picCompare", .Size = New System.Drawing.Size(32, 28), .BackColor = System.Drawing.Color.SteelBlue, .Cursor = Cursors.Hand}
        Me.tipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.tipMain.SetToolTip(Me.picCompare, "Compare the two ways to add keywords")
        Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdStart, Me.cmdOptions, Me.cmdLicense, Me.cmdKeywordsAdd, Me.picCompare})
        Me.btnStart = Me.cmdStart
        Me.btnProjectStartStop = Me.cmdStart
        Me.btnSettings = Me.cmdOptions
        '
        'tabs
        '
        Me.tabMain = New System.Windows.Forms.TabControl With {.Name = "tabMain", .Dock = DockStyle.Fill}
        Me.tpgInfoView = New System.Windows.Forms.TabPage("Info view")
        Me.tpgGridView = New System.Windows.Forms.TabPage("Records")
        Me.tpgProxyList = New System.Windows.Forms.TabPage("Proxies")
        Me.txtDisplay = New System.Windows.Forms.TextBox With {.Name = "txtDisplay", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill}
        Me.dgvMain = New System.Windows.Forms.DataGridView With {.Name = "dgvMain", .Dock = DockStyle.Top, .Height = 160, .AllowUserToAddRows = False, .ReadOnly = True}
        Me.colId = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colId", .HeaderText = "Id"}
        Me.colUrlBase = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colUrlBase", .HeaderText = "URL"}
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colName", .HeaderText = "Name"}
        Me.colPageStart = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colPageStart", .HeaderText = "Page start"}
        Me.colPageEnd = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colPageEnd", .HeaderText = "Page end"}
        Me.colStartTime = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colStartTime", .HeaderText = "Start time"}
        Me.colExpectedRecords = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colExpectedRecords", .HeaderText = "Expected"}
        Me.colRecordsExtracted = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colRecordsExtracted", .HeaderText = "Extracted"}
        Me.colRecordsExtractedUnique = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colRecordsExtractedUnique", .HeaderText = "Unique"}
        Me.colTotalRecords = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colTotalRecords", .HeaderText = "Total"}
        Me.colIndexPage = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colIndexPage", .HeaderText = "Next page"}
        Me.colStatus = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colStatus", .HeaderText = "Status"}
        Me.colLastUpdateTime = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colLastUpdateTime", .HeaderText = "Last update"}
        Me.dgvMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colId, Me.colUrlBase, Me.colName, Me.colPageStart, Me.colPageEnd, Me.colStartTime, Me.colExpectedRecords, Me.colRecordsExtracted, Me.colRecordsExtractedUnique, Me.colTotalRecords, Me.colIndexPage, Me.colStatus, Me.colLastUpdateTime})
        Me.dgExtractionStatus = Me.dgvMain
        Me.dgvProjects = Me.dgvMain
        Me.dgvDisplay = New System.Windows.Forms.DataGridView With {.Name = "dgvDisplay", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .ReadOnly = True}
        Me.colBusinessName = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colBusinessName", .HeaderText = "Business Name"}
        Me.colFullAddress = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colFullAddress", .HeaderText = "Full Address"}
        Me.colStreetAddress = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colStreetAddress", .HeaderText = "Street Address"}
        Me.colLocality = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colLocality", .HeaderText = "Locality"}
        Me.colProvince = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colProvince", .HeaderText = "Province"}
        Me.colPostalCode = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colPostalCode", .HeaderText = "Postal Code"}
        Me.colTelephone = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colTelephone", .HeaderText = "Telephone"}
        Me.colFax = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colFax", .HeaderText = "Fax"}
        Me.colMobile = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colMobile", .HeaderText = "Mobile"}
        Me.colEmail = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colEmail", .HeaderText = "Email"}
        Me.colWebsite = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWebsite", .HeaderText = "Website"}
        Me.colYPLink = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colYPLink", .HeaderText = "Y P Link"}
        Me.colDesc = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colDesc", .HeaderText = "Desc"}
        Me.colCategories = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colCategories", .HeaderText = "Categories"}
        Me.colServices = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colServices", .HeaderText = "Services"}
        Me.colPayment = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colPayment", .HeaderText = "Payment"}
        Me.colLanguages = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colLanguages", .HeaderText = "Languages"}
        Me.colHours = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colHours", .HeaderText = "Hours"}
        Me.colLatitude = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colLatitude", .HeaderText = "Latitude"}
        Me.colLongitude = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colLongitude", .HeaderText = "Longitude"}
        Me.colRating = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colRating", .HeaderText = "Rating"}
        Me.colReview = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colReview", .HeaderText = "Review"}
        Me.colUrlMap = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colUrlMap", .HeaderText = "Url Map"}
        Me.colWebMobileFriendly = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWebMobileFriendly", .HeaderText = "Web Mobile Friendly"}
        Me.colUrlMobile = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colUrlMobile", .HeaderText = "Url Mobile"}
        Me.colWebFlashBased = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWebFlashBased", .HeaderText = "Web Flash Based"}
        Me.colWebTitle = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWebTitle", .HeaderText = "Web Title"}
        Me.colWebMetaKeywords = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWebMetaKeywords", .HeaderText = "Web Meta Keywords"}
        Me.colWebMetaDesc = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWebMetaDesc", .HeaderText = "Web Meta Desc"}
        Me.colUrlFacebook = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colUrlFacebook", .HeaderText = "Url Facebook"}
        Me.colWhoIsWebsiteAvailable = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWhoIsWebsiteAvailable", .HeaderText = "Who Is Website Available"}
        Me.colWhoIsResult = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWhoIsResult", .HeaderText = "Who Is Result"}
        Me.colWhoIsRegistrant = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWhoIsRegistrant", .HeaderText = "Who Is Registrant"}
        Me.colWhoIsRegistrantContact = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colWhoIsRegistrantContact", .HeaderText = "Who Is Registrant Contact"}
        Me.colUrlTwitter = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colUrlTwitter", .HeaderText = "Url Twitter"}
        Me.dgvDisplay.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colBusinessName, Me.colFullAddress, Me.colStreetAddress, Me.colLocality, Me.colProvince, Me.colPostalCode, Me.colTelephone, Me.colFax, Me.colMobile, Me.colEmail, Me.colWebsite, Me.colYPLink, Me.colDesc, Me.colCategories, Me.colServices, Me.colPayment, Me.colLanguages, Me.colHours, Me.colLatitude, Me.colLongitude, Me.colRating, Me.colReview, Me.colUrlMap, Me.colWebMobileFriendly, Me.colUrlMobile, Me.colWebFlashBased, Me.colWebTitle, Me.colWebMetaKeywords, Me.colWebMetaDesc, Me.colUrlFacebook, Me.colWhoIsWebsiteAvailable, Me.colWhoIsResult, Me.colWhoIsRegistrant, Me.colWhoIsRegistrantContact, Me.colUrlTwitter})
        Me.dgvExportFields = Me.dgvDisplay
        Me.dgvProxyList = New System.Windows.Forms.DataGridView With {.Name = "dgvProxyList", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .ReadOnly = True}
        Me.colProxy = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colProxy", .HeaderText = "Proxy"}
        Me.colLastAccessWorker = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colLastAccessWorker", .HeaderText = "Worker"}
        Me.colLastAccessTime = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colLastAccessTime", .HeaderText = "Last access"}
        Me.colSuccessCount = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colSuccessCount", .HeaderText = "Success"}
        Me.colFailCount = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colFailCount", .HeaderText = "Fail"}
        Me.colSuccessRate = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colSuccessRate", .HeaderText = "Success rate"}
        Me.colProxyStatus = New System.Windows.Forms.DataGridViewTextBoxColumn With {.Name = "colProxyStatus", .HeaderText = "Status"}
        Me.dgvProxyList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colProxy, Me.colLastAccessWorker, Me.colLastAccessTime, Me.colSuccessCount, Me.colFailCount, Me.colSuccessRate, Me.colProxyStatus})
        Me.pnlProxyCounters = New System.Windows.Forms.FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
        Me.Label3 = New System.Windows.Forms.Label With {.Text = "Online", .AutoSize = True}
        Me.txtProxyOnline = New System.Windows.Forms.TextBox With {.Name = "txtProxyOnline", .ReadOnly = True, .Width = 60}
        Me.Label1 = New System.Windows.Forms.Label With {.Text = "Offline", .AutoSize = True}
        Me.txtProxyOffline = New System.Windows.Forms.TextBox With {.Name = "txtProxyOffline", .ReadOnly = True, .Width = 60}
        Me.Label5 = New System.Windows.Forms.Label With {.Text = "Total", .AutoSize = True}
        Me.txtProxyTotal = New System.Windows.Forms.TextBox With {.Name = "txtProxyTotal", .ReadOnly = True, .Width = 60}
        Me.pnlProxyCounters.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.txtProxyOnline, Me.Label1, Me.txtProxyOffline, Me.Label5, Me.txtProxyTotal})
        Me.tpgInfoView.Controls.Add(Me.txtDisplay)
        Me.tpgGridView.Controls.Add(Me.dgvDisplay)
        Me.tpgProxyList.Controls.Add(Me.dgvProxyList)
        Me.tpgProxyList.Controls.Add(Me.pnlProxyCounters)
        Me.tabMain.TabPages.AddRange(New System.Windows.Forms.TabPage() {Me.tpgInfoView, Me.tpgGridView, Me.tpgProxyList})
        '
        'status strip
        '
        Me.stsMain = New System.Windows.Forms.StatusStrip With {.Name = "stsMain"}
        Me.slbMain = New System.Windows.Forms.ToolStripStatusLabel With {.Name = "slbMain", .Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        Me.slbExtractMode = New System.Windows.Forms.ToolStripStatusLabel With {.Name = "slbExtractMode"}
        Me.slbProxy = New System.Windows.Forms.ToolStripStatusLabel With {.Name = "slbProxy"}
        Me.slbYPFreeRunner = New System.Windows.Forms.ToolStripStatusLabel With {.Name = "slbYPFreeRunner"}
        Me.stsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slbMain, Me.slbExtractMode, Me.slbProxy, Me.slbYPFreeRunner})
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(1000, 640)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.dgvMain)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.mnuMain)
        Me.Controls.Add(Me.stsMain)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmMain"
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuProject, mnuProjectNew, mnuProjectList, mnuTool, mnuOptionsSettings, mnuToolDuplicateRecord, mnuHelp, mnuUpgradePurchase, mnuHelpPCInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlButtons, pnlProxyCounters As System.Windows.Forms.FlowLayoutPanel
    Friend btnStart, btnProjectStartStop, btnSettings As System.Windows.Forms.Button
    Friend dgExtractionStatus, dgvProjects, dgvExportFields As System.Windows.Forms.DataGridView
End Class

