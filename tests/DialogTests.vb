''' <summary>The dialogs that the main window opens: chooser, settings, licence, new project, browser, help.</summary>
<TestFixture, NonParallelizable>
Public Class DialogTests

    Private m_szSettings As String

    <SetUp>
    Public Sub KeepSettings()
        m_szSettings = File.ReadAllText(StartupFile(PATH_OPTIONS_FILE))
        m_eAppState = EAppState.EAS_READY
        m_oLicense.m_eAppEdition = EAppEdition.Lite
    End Sub

    <TearDown>
    Public Sub RestoreSettings()
        File.WriteAllText(StartupFile(PATH_OPTIONS_FILE), m_szSettings)
        ReadOptionsFile()
    End Sub

    Private Shared Sub ClickCell(ByVal d As Form, ByVal iColumn As Integer, ByVal iRow As Integer)
        CallPrivate(CType(d, YelloCore.frmTrialEdition).dgvEdition, "OnCellClick", New DataGridViewCellEventArgs(iColumn, iRow))
    End Sub

    <Test>
    Public Sub ChooseEdition_EditionColumnSetsTheEdition()
        Using f As frmMain = LoadedMainWindow()
            Answer(Function(d) TypeOf d Is YelloCore.frmTrialEdition, Sub(d) ClickCell(d, 1, 2))
            CallPrivate(f, "ChooseEdition")
            Assert.That(m_oLicense.m_eAppEdition, [Is].EqualTo(EAppEdition.Pro))
        End Using
    End Sub

    <Test>
    Public Sub ChooseEdition_PreLicenceOpensTheSettingsThenAsksAgainWhileInTrial()
        Dim bSettingsShown As Boolean = False
        Using f As frmMain = LoadedMainWindow()
            Answer(Function(d) TypeOf d Is YelloCore.frmTrialEdition,
                   Sub(d)
                       Answer(Function(o) TypeOf o Is YelloCore.frmOptions,
                              Sub(o)
                                  bSettingsShown = True
                                  Answer(Function(d2) TypeOf d2 Is YelloCore.frmTrialEdition, Sub(d2) ClickCell(d2, 1, 1))
                                  CType(o, YelloCore.frmOptions).cmdCancel.PerformClick()
                              End Sub)
                       ClickCell(d, 0, 3)
                   End Sub)
            CallPrivate(f, "ChooseEdition")
            Assert.That(bSettingsShown)
            Assert.That(m_oLicense.m_eAppEdition, [Is].EqualTo(EAppEdition.Pro))
            Assert.That(f.Text, Does.Contain(FORMAT_LBL_TRIAL_VERSION_OF))
        End Using
    End Sub

    <Test>
    Public Sub ChooseEdition_TheFilesWorkerCountIsHeldToTheEditionsTable()
        ' Edition, count in the file, count held: Lite's table has no 50, Pro's has 8.
        For Each aCase() As Integer In New Integer()() {New Integer() {EAppEdition.Lite, 50, 2}, New Integer() {EAppEdition.Pro, 8, 8}}
            File.WriteAllText(StartupFile(PATH_OPTIONS_FILE), m_szSettings & vbCrLf & "MaxConcurrentWorker=" & aCase(1) & vbCrLf)
            DeleteAllYPCacheFiles()
            Using f As frmMain = LoadedMainWindow()
                ShownChoosingEdition(f, CType(aCase(0), EAppEdition))
                WaitFor(Function() GetPrivate(f, "aryThreadYP") IsNot Nothing, 5)
                Assert.That(m_iMaxConcurrentWorker, [Is].EqualTo(aCase(2)))
                Assert.That(CType(GetPrivate(f, "aryThreadYP"), Array).Length, [Is].EqualTo(aCase(2)))
            End Using
        Next
    End Sub

    <Test>
    Public Sub Settings_CancelLeavesTheExportChoiceAsSaved()
        Dim iShown As Integer = -1
        Using f As frmMain = LoadedMainWindow()
            Answer(Function(d) TypeOf d Is YelloCore.frmOptions,
                   Sub(d)
                       CType(d, YelloCore.frmOptions).cboExportTo.SelectedIndex = 2
                       CType(d, YelloCore.frmOptions).cmdCancel.PerformClick()
                   End Sub)
            CallPrivate(f, "mnuOptionsSettings_Click", Nothing, Nothing)
            Answer(Function(d) TypeOf d Is YelloCore.frmOptions,
                   Sub(d)
                       iShown = CType(d, YelloCore.frmOptions).cboExportTo.SelectedIndex
                       CType(d, YelloCore.frmOptions).cmdCancel.PerformClick()
                   End Sub)
            CallPrivate(f, "mnuOptionsSettings_Click", Nothing, Nothing)
        End Using
        Assert.That(iShown, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub Settings_OkSavesAndTheNextStartReadsThemAgain()
        Using f As frmMain = LoadedMainWindow()
            Answer(Function(d) TypeOf d Is YelloCore.frmOptions,
                   Sub(d)
                       Dim o As YelloCore.frmOptions = CType(d, YelloCore.frmOptions)
                       o.optTotalRecordsMax.Checked = True
                       o.txtTotalRecordsMax.Text = "25"
                       o.txtFilterEmails.Text = "a@x.test; a@x.test;;b@x.test"
                       o.tbrPcPower.Value = 3
                       o.cmdOK.PerformClick()
                   End Sub)
            CallPrivate(f, "mnuOptionsSettings_Click", Nothing, Nothing)
        End Using
        m_iOptionRecordsToExtractMax = -1
        m_iMaxConcurrentWorker = 2
        Using f As frmMain = LoadedMainWindow()
            Assert.That(m_iOptionRecordsToExtractMax, [Is].EqualTo(25))
            Assert.That(m_alFilterEmails.ToArray(), [Is].EqualTo(New Object() {"a@x.test", "b@x.test"}))
            Assert.That(m_iMaxConcurrentWorker, [Is].EqualTo(5))
            Assert.That(m_bOptionExtractIndexPageOnly, [Is].True)
            Dim szShown As String = Nothing
            Answer(Function(d) TypeOf d Is YelloCore.frmOptions,
                   Sub(d)
                       Dim o As YelloCore.frmOptions = CType(d, YelloCore.frmOptions)
                       szShown = o.txtTotalRecordsMax.Text & " " & o.txtFilterEmails.Text
                       o.txtTotalRecordsMax.Text = "7"
                       o.cmdCancel.PerformClick()
                   End Sub)
            CallPrivate(f, "mnuOptionsSettings_Click", Nothing, Nothing)
            Assert.That(szShown, [Is].EqualTo("25 a@x.test,b@x.test"))
            Assert.That(m_iOptionRecordsToExtractMax, [Is].EqualTo(25))
        End Using
    End Sub

    <Test>
    Public Sub Licence_ShowsThePcIdAndRefusesAMadeUpKey()
        Dim szPcId As String = Nothing
        Dim szMessage As String = Nothing
        Using f As frmMain = LoadedMainWindow()
            Answer(Function(d) TypeOf d Is YelloCore.frmLicense,
                   Sub(d)
                       Dim l As YelloCore.frmLicense = CType(d, YelloCore.frmLicense)
                       szPcId = l.txtPcId.Text
                       l.txtLicenseKey.Text = "ABCD-EFGH-1234-5678"
                       Answer(Function(m) m IsNot l AndAlso m IsNot f, Sub(m)
                                                                       szMessage = MessageText(m)
                                                                       m.Close()
                                                                   End Sub)
                       l.cmdInstallKey.PerformClick()
                       l.Close()
                   End Sub)
            CallPrivate(f, "mnuUpgradePurchase_Click", Nothing, Nothing)
        End Using
        Assert.That(szPcId, [Is].EqualTo(m_oLicense.GeneratePcIdEnc()))
        Assert.That(szMessage, Does.Contain("not valid"))
        Assert.That(m_oLicense.m_eLicenseMode, [Is].EqualTo(ELicenseMode.Trial))
    End Sub

    <Test>
    Public Sub NewProject_AsksThenEmptiesTheGridsAndResetsTheDatabase()
        Using f As frmMain = LoadedMainWindow()
            Dim oItem As New clsKeywordItem With {.SearchKeyword = "k", .SearchLocation = "l"}
            m_moDatabase.InsertOutputRecord(oItem, "", "", "", "")
            File.WriteAllText(StartupFile(PATH_TEMP_PROJECT_FILE), "")
            f.dgvMain.Rows.Add(1)
            f.dgvDisplay.Rows.Add()
            Answer(Function(d) d IsNot f, Sub(d)
                                              For Each c As Control In d.Controls
                                                  If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = "Yes" Then CType(c, Button).PerformClick()
                                              Next
                                          End Sub)
            CallPrivate(f, "mnuProjectNew_Click", Nothing, Nothing)
            Assert.That(f.dgvMain.Rows.Count, [Is].EqualTo(0))
            Assert.That(f.dgvDisplay.Rows.Count, [Is].EqualTo(0))
            Assert.That(File.Exists(StartupFile(PATH_TEMP_PROJECT_FILE)), [Is].False)
            Dim iCount As Integer
            m_moDatabase.GetTempOutputRecordCount(False, iCount)
            Assert.That(iCount, [Is].EqualTo(0))
            Assert.That(m_eAppState, [Is].EqualTo(EAppState.UserIdle))
        End Using
    End Sub

    <Test>
    Public Sub ArchiveBrowser_OpensFromAddKeywordsAndCancelAddsNoRow()
        Dim szTitle As String = Nothing
        Dim bToolbarShown, bLetterRefused, bDigitTaken As Boolean
        Using f As frmMain = LoadedMainWindow()
            ' A proxy setting of three fields (a user with no password) opens the browser without one.
            m_szProxyInUseAddress = "127.0.0.1:3128:user"
            Answer(Function(d) TypeOf d Is BrowserForm,
                   Sub(d)
                       Dim b As BrowserForm = CType(d, BrowserForm)
                       szTitle = b.Text
                       b.BrowserToolCheck.Checked = True
                       bToolbarShown = b.BrowserToolGroup.Visible
                       Dim kLetter As New KeyEventArgs(Keys.A), kDigit As New KeyEventArgs(Keys.D7)
                       CallPrivate(b, "txtPageNumber_KeyDown", b.PageStartBox, kLetter)
                       CallPrivate(b, "txtPageNumber_KeyDown", b.PageStartBox, kDigit)
                       bLetterRefused = kLetter.SuppressKeyPress
                       bDigitTaken = Not kDigit.SuppressKeyPress
                       b.CancelButton.PerformClick()
                   End Sub)
            CallPrivate(f.cmdKeywordsAdd, "OnClick", EventArgs.Empty)
            Assert.That(szTitle, Does.Contain("Direct to Internet"))
            Assert.That(bToolbarShown And bLetterRefused And bDigitTaken)
            Assert.That(f.dgvMain.Rows.Count, [Is].EqualTo(0))
            Assert.That(f.Enabled, [Is].True)
        End Using
    End Sub

    <Test>
    Public Sub HelpComparison_ShowsFourRowsSizedToItsGrid()
        Dim iRows As Integer = 0
        Dim bSized As Boolean = False
        Using f As frmMain = LoadedMainWindow()
            Answer(Function(d) TypeOf d Is frmHelpAdd,
                   Sub(d)
                       Dim h As frmHelpAdd = CType(d, frmHelpAdd)
                       iRows = h.dgvCompare.Rows.Count
                       bSized = h.Width = h.dgvCompare.Width + 20 + SystemInformation.BorderSize.Width * 2
                       h.Close()
                   End Sub)
            CallPrivate(f.picCompare, "OnClick", EventArgs.Empty)
        End Using
        Assert.That(iRows, [Is].EqualTo(4))
        Assert.That(bSized)
    End Sub

End Class
