<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrowserForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BrowserForm))
        Me.AdviseLabel = New System.Windows.Forms.Label
        Me.AddButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.PollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.StatusBar = New System.Windows.Forms.StatusStrip
        Me.StatusMessage = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusDetail = New System.Windows.Forms.ToolStripStatusLabel
        Me.SettingsGroup = New System.Windows.Forms.GroupBox
        Me.HiddenToggle = New System.Windows.Forms.CheckBox
        Me.BrowserToolCheck = New System.Windows.Forms.CheckBox
        Me.PageEndBox = New System.Windows.Forms.TextBox
        Me.PageStartBox = New System.Windows.Forms.TextBox
        Me.PageEndCheck = New System.Windows.Forms.CheckBox
        Me.PageStartCheck = New System.Windows.Forms.CheckBox
        Me.NameBox = New System.Windows.Forms.TextBox
        Me.NameLabel = New System.Windows.Forms.Label
        Me.NavForwardButton = New System.Windows.Forms.Button
        Me.NavBackButton = New System.Windows.Forms.Button
        Me.RefreshButton = New System.Windows.Forms.Button
        Me.ReadyTimer = New System.Windows.Forms.Timer(Me.components)
        Me.BrowserToolGroup = New System.Windows.Forms.GroupBox
        Me.HomeButton = New System.Windows.Forms.Button
        Me.UrlGoButton = New System.Windows.Forms.Button
        Me.AddressBox = New System.Windows.Forms.TextBox
        Me.AddressLabel = New System.Windows.Forms.Label
        Me.MainBrowser = New System.Windows.Forms.WebBrowser
        Me.StatusBar.SuspendLayout()
        Me.SettingsGroup.SuspendLayout()
        Me.BrowserToolGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'AdviseLabel
        '
        Me.AdviseLabel.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdviseLabel.ForeColor = System.Drawing.Color.Blue
        Me.AdviseLabel.Location = New System.Drawing.Point(9, 24)
        Me.AdviseLabel.Name = "lblAdvise"
        Me.AdviseLabel.Size = New System.Drawing.Size(636, 44)
        Me.AdviseLabel.TabIndex = 0
        Me.AdviseLabel.Text = "Advise.."
        '
        'AddButton
        '
        Me.AddButton.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddButton.Image = CType(resources.GetObject("cmdAdd.Image"), System.Drawing.Image)
        Me.AddButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddButton.Location = New System.Drawing.Point(725, 17)
        Me.AddButton.Name = "cmdAdd"
        Me.AddButton.Size = New System.Drawing.Size(90, 63)
        Me.AddButton.TabIndex = 61
        Me.AddButton.Text = "Add"
        Me.AddButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
        Me.CancelButton.Location = New System.Drawing.Point(821, 17)
        Me.CancelButton.Name = "cmdCancel"
        Me.CancelButton.Size = New System.Drawing.Size(115, 63)
        Me.CancelButton.TabIndex = 63
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'PollTimer
        '
        Me.PollTimer.Interval = 300
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusMessage, Me.StatusDetail})
        Me.StatusBar.Location = New System.Drawing.Point(0, 532)
        Me.StatusBar.Name = "stsMain"
        Me.StatusBar.Size = New System.Drawing.Size(989, 22)
        Me.StatusBar.SizingGrip = False
        Me.StatusBar.Stretch = False
        Me.StatusBar.TabIndex = 64
        Me.StatusBar.Text = "StatusStrip1"
        '
        'StatusMessage
        '
        Me.StatusMessage.Name = "slbMain"
        Me.StatusMessage.Size = New System.Drawing.Size(0, 17)
        '
        'StatusDetail
        '
        Me.StatusDetail.Name = "ToolStripStatusLabel1"
        Me.StatusDetail.Size = New System.Drawing.Size(0, 17)
        '
        'SettingsGroup
        '
        Me.SettingsGroup.Controls.Add(Me.HiddenToggle)
        Me.SettingsGroup.Controls.Add(Me.BrowserToolCheck)
        Me.SettingsGroup.Controls.Add(Me.PageEndBox)
        Me.SettingsGroup.Controls.Add(Me.PageStartBox)
        Me.SettingsGroup.Controls.Add(Me.PageEndCheck)
        Me.SettingsGroup.Controls.Add(Me.PageStartCheck)
        Me.SettingsGroup.Controls.Add(Me.NameBox)
        Me.SettingsGroup.Controls.Add(Me.NameLabel)
        Me.SettingsGroup.Controls.Add(Me.AdviseLabel)
        Me.SettingsGroup.Controls.Add(Me.CancelButton)
        Me.SettingsGroup.Controls.Add(Me.AddButton)
        Me.SettingsGroup.Location = New System.Drawing.Point(4, 1)
        Me.SettingsGroup.Name = "gpMain"
        Me.SettingsGroup.Size = New System.Drawing.Size(980, 87)
        Me.SettingsGroup.TabIndex = 65
        Me.SettingsGroup.TabStop = False
        '
        'HiddenToggle
        '
        Me.HiddenToggle.Appearance = System.Windows.Forms.Appearance.Button
        Me.HiddenToggle.Image = CType(resources.GetObject("chkPageStart.Image"), System.Drawing.Image)
        Me.HiddenToggle.Location = New System.Drawing.Point(942, 51)
        Me.HiddenToggle.Name = "chkPageStart"
        Me.HiddenToggle.Size = New System.Drawing.Size(31, 29)
        Me.HiddenToggle.TabIndex = 73
        Me.HiddenToggle.UseVisualStyleBackColor = True
        Me.HiddenToggle.Visible = False
        '
        'BrowserToolCheck
        '
        Me.BrowserToolCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me.BrowserToolCheck.Image = CType(resources.GetObject("chkPageEnd.Image"), System.Drawing.Image)
        Me.BrowserToolCheck.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BrowserToolCheck.Location = New System.Drawing.Point(942, 17)
        Me.BrowserToolCheck.Name = "chkPageEnd"
        Me.BrowserToolCheck.Size = New System.Drawing.Size(31, 29)
        Me.BrowserToolCheck.TabIndex = 72
        Me.BrowserToolCheck.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BrowserToolCheck.UseVisualStyleBackColor = True
        '
        'PageEndBox
        '
        Me.PageEndBox.Location = New System.Drawing.Point(652, 35)
        Me.PageEndBox.MaxLength = 6
        Me.PageEndBox.Name = "txtPageEnd"
        Me.PageEndBox.Size = New System.Drawing.Size(60, 26)
        Me.PageEndBox.TabIndex = 69
        '
        'PageStartBox
        '
        Me.PageStartBox.Location = New System.Drawing.Point(449, 35)
        Me.PageStartBox.MaxLength = 6
        Me.PageStartBox.Name = "txtPageStart"
        Me.PageStartBox.Size = New System.Drawing.Size(60, 26)
        Me.PageStartBox.TabIndex = 67
        '
        'PageEndCheck
        '
        Me.PageEndCheck.AutoSize = True
        Me.PageEndCheck.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PageEndCheck.ForeColor = System.Drawing.Color.Blue
        Me.PageEndCheck.Location = New System.Drawing.Point(538, 35)
        Me.PageEndCheck.Name = "chkBrowserTool"
        Me.PageEndCheck.Size = New System.Drawing.Size(111, 26)
        Me.PageEndCheck.TabIndex = 71
        Me.PageEndCheck.Text = "BrowserTool"
        Me.PageEndCheck.UseVisualStyleBackColor = True
        '
        'PageStartCheck
        '
        Me.PageStartCheck.AutoSize = True
        Me.PageStartCheck.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PageStartCheck.ForeColor = System.Drawing.Color.Blue
        Me.PageStartCheck.Location = New System.Drawing.Point(327, 35)
        Me.PageStartCheck.Name = "CheckBox1"
        Me.PageStartCheck.Size = New System.Drawing.Size(116, 26)
        Me.PageStartCheck.TabIndex = 70
        Me.PageStartCheck.Text = "PageEnd"
        Me.PageStartCheck.UseVisualStyleBackColor = True
        '
        'NameBox
        '
        Me.NameBox.Location = New System.Drawing.Point(67, 35)
        Me.NameBox.MaxLength = 64
        Me.NameBox.Name = "txtName"
        Me.NameBox.Size = New System.Drawing.Size(241, 26)
        Me.NameBox.TabIndex = 65
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameLabel.ForeColor = System.Drawing.Color.Blue
        Me.NameLabel.Location = New System.Drawing.Point(5, 35)
        Me.NameLabel.Name = "lblName"
        Me.NameLabel.Size = New System.Drawing.Size(60, 22)
        Me.NameLabel.TabIndex = 64
        Me.NameLabel.Text = "Name :"
        '
        'NavForwardButton
        '
        Me.NavForwardButton.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NavForwardButton.Image = CType(resources.GetObject("cmdNavBack.Image"), System.Drawing.Image)
        Me.NavForwardButton.Location = New System.Drawing.Point(898, 15)
        Me.NavForwardButton.Name = "cmdNavBack"
        Me.NavForwardButton.Size = New System.Drawing.Size(74, 28)
        Me.NavForwardButton.TabIndex = 74
        Me.NavForwardButton.UseVisualStyleBackColor = True
        '
        'NavBackButton
        '
        Me.NavBackButton.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NavBackButton.Image = CType(resources.GetObject("cmdNavForward.Image"), System.Drawing.Image)
        Me.NavBackButton.Location = New System.Drawing.Point(756, 15)
        Me.NavBackButton.Name = "cmdNavForward"
        Me.NavBackButton.Size = New System.Drawing.Size(74, 28)
        Me.NavBackButton.TabIndex = 73
        Me.NavBackButton.UseVisualStyleBackColor = True
        '
        'RefreshButton
        '
        Me.RefreshButton.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RefreshButton.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.RefreshButton.Location = New System.Drawing.Point(836, 15)
        Me.RefreshButton.Name = "Button1"
        Me.RefreshButton.Size = New System.Drawing.Size(56, 28)
        Me.RefreshButton.TabIndex = 72
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'ReadyTimer
        '
        Me.ReadyTimer.Interval = 2000
        '
        'BrowserToolGroup
        '
        Me.BrowserToolGroup.Controls.Add(Me.HomeButton)
        Me.BrowserToolGroup.Controls.Add(Me.UrlGoButton)
        Me.BrowserToolGroup.Controls.Add(Me.AddressBox)
        Me.BrowserToolGroup.Controls.Add(Me.AddressLabel)
        Me.BrowserToolGroup.Controls.Add(Me.NavForwardButton)
        Me.BrowserToolGroup.Controls.Add(Me.RefreshButton)
        Me.BrowserToolGroup.Controls.Add(Me.NavBackButton)
        Me.BrowserToolGroup.Location = New System.Drawing.Point(5, 82)
        Me.BrowserToolGroup.Name = "gpBrowserTool"
        Me.BrowserToolGroup.Size = New System.Drawing.Size(980, 49)
        Me.BrowserToolGroup.TabIndex = 75
        Me.BrowserToolGroup.TabStop = False
        '
        'HomeButton
        '
        Me.HomeButton.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HomeButton.Image = CType(resources.GetObject("cmdUrlHome.Image"), System.Drawing.Image)
        Me.HomeButton.Location = New System.Drawing.Point(694, 15)
        Me.HomeButton.Name = "cmdUrlHome"
        Me.HomeButton.Size = New System.Drawing.Size(56, 28)
        Me.HomeButton.TabIndex = 78
        Me.HomeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.HomeButton.UseVisualStyleBackColor = True
        '
        'UrlGoButton
        '
        Me.UrlGoButton.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UrlGoButton.Image = CType(resources.GetObject("cmdUrlGo.Image"), System.Drawing.Image)
        Me.UrlGoButton.Location = New System.Drawing.Point(632, 15)
        Me.UrlGoButton.Name = "cmdUrlGo"
        Me.UrlGoButton.Size = New System.Drawing.Size(56, 28)
        Me.UrlGoButton.TabIndex = 77
        Me.UrlGoButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.UrlGoButton.UseVisualStyleBackColor = True
        '
        'AddressBox
        '
        Me.AddressBox.Location = New System.Drawing.Point(86, 16)
        Me.AddressBox.MaxLength = 2048
        Me.AddressBox.Name = "txtNavigateAddress"
        Me.AddressBox.Size = New System.Drawing.Size(540, 26)
        Me.AddressBox.TabIndex = 76
        '
        'AddressLabel
        '
        Me.AddressLabel.AutoSize = True
        Me.AddressLabel.Font = New System.Drawing.Font("細明體", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddressLabel.ForeColor = System.Drawing.Color.Blue
        Me.AddressLabel.Location = New System.Drawing.Point(6, 16)
        Me.AddressLabel.Name = "Label1"
        Me.AddressLabel.Size = New System.Drawing.Size(82, 22)
        Me.AddressLabel.TabIndex = 75
        Me.AddressLabel.Text = "Address :"
        '
        'MainBrowser
        '
        Me.MainBrowser.AllowWebBrowserDrop = False
        Me.MainBrowser.Location = New System.Drawing.Point(5, 137)
        Me.MainBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.MainBrowser.Name = "wbMain"
        Me.MainBrowser.ScriptErrorsSuppressed = True
        Me.MainBrowser.Size = New System.Drawing.Size(979, 385)
        Me.MainBrowser.TabIndex = 62
        Me.MainBrowser.WebBrowserShortcutsEnabled = False
        '
        'BrowserForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(989, 554)
        Me.Controls.Add(Me.SettingsGroup)
        Me.Controls.Add(Me.BrowserToolGroup)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.MainBrowser)
        Me.Font = New System.Drawing.Font("細明體", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.Name = "LanlezaES"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.SettingsGroup.ResumeLayout(False)
        Me.SettingsGroup.PerformLayout()
        Me.BrowserToolGroup.ResumeLayout(False)
        Me.BrowserToolGroup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AdviseLabel As System.Windows.Forms.Label
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents MainBrowser As System.Windows.Forms.WebBrowser
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents PollTimer As System.Windows.Forms.Timer
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusDetail As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SettingsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PageEndBox As System.Windows.Forms.TextBox
    Friend WithEvents PageStartBox As System.Windows.Forms.TextBox
    Friend WithEvents NameBox As System.Windows.Forms.TextBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents PageStartCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PageEndCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ReadyTimer As System.Windows.Forms.Timer
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents NavForwardButton As System.Windows.Forms.Button
    Friend WithEvents NavBackButton As System.Windows.Forms.Button
    Friend WithEvents BrowserToolGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UrlGoButton As System.Windows.Forms.Button
    Friend WithEvents AddressBox As System.Windows.Forms.TextBox
    Friend WithEvents AddressLabel As System.Windows.Forms.Label
    Friend WithEvents BrowserToolCheck As System.Windows.Forms.CheckBox
    Friend WithEvents HiddenToggle As System.Windows.Forms.CheckBox
    Friend WithEvents HomeButton As System.Windows.Forms.Button

End Class
